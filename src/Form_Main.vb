''' <summary>
''' Main window of an FTP client. It keeps a list of saved sites, lists one remote folder in a list
''' view, and creates, renames, deletes, uploads and downloads remote entries from that view. The
''' module-level array FtpInfo and its index SelectedFtp back the saved-site combo box. The folder,
''' user and password text boxes feed every server call. Each server change is followed by
''' ListFtpFolder, which rebuilds the rows and stores each entry's FileParams in the row Tag; the
''' double-click, rename, delete and download handlers read it back from there.
''' </summary>
Public Class Form_Main

    '' ---------------------------------------------------------------------------------------   START AND CLOSE
    Private Sub Form_Main_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = AppTitleAndVersion()
        ' Empties the module-level sites array before the saved sites are read, because that array
        ' outlives each showing of the form.
        FtpInfo = New FtpInfo_Struct() {}
        Load_FtpInfo()
        LoadUserOptions()
        ' Set after the saved bounds, so that it also grows the 0x0 default of a first start.
        Me.MinimumSize = New Size(640, 400)
        Load_RegularExpressions()
        FillSavedFtpList()
        ' Filling the list already loads the fields when SelectedFtp is in range; this call loads
        ' them whether or not a selection was made.
        FTPData_To_FormControls(SelectedFtp)
    End Sub

    Private Sub Form_Main_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        SaveUserOptions()
        Save_RegularExpressions()
    End Sub

    '' ---------------------------------------------------------------------------------------   SAVED SITES
    Private Sub FillSavedFtpList()
        ComboBox_SavedFtp.Items.Clear()
        For Each info As FtpInfo_Struct In FtpInfo
            ComboBox_SavedFtp.Items.Add(info.FTP_Folder)
        Next
        ' An index outside the items would make the combo box throw. Setting a valid one raises
        ' SelectedIndexChanged, which loads that site into the fields. With two sites and
        ' SelectedFtp = 1 the second is shown; with no sites nothing is selected.
        If SelectedFtp < ComboBox_SavedFtp.Items.Count Then ComboBox_SavedFtp.SelectedIndex = SelectedFtp
    End Sub

    Private Sub ComboBox_SavedFtp_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_SavedFtp.SelectedIndexChanged
        ' Index -1 comes while the list is cleared or empty; without this return SelectedFtp would
        ' become -1.
        If ComboBox_SavedFtp.SelectedIndex < 0 Then Return
        SelectedFtp = ComboBox_SavedFtp.SelectedIndex
        FTPData_To_FormControls(SelectedFtp)
    End Sub

    Private Sub Button_Save_Click(sender As Object, e As EventArgs) Handles Button_Save.Click
        StoreFTPData()
        FillSavedFtpList()
    End Sub

    Private Sub Button_Delete_Click(sender As Object, e As EventArgs) Handles Button_Delete.Click
        ' The site is removed, the file is written at once, and then the list is rebuilt from what
        ' is left.
        DeleteFtpInfo(SelectedFtp)
        Save_FtpInfo()
        FillSavedFtpList()
    End Sub

    Private Sub Button_ClearPrivateData_Click(sender As Object, e As EventArgs) Handles Button_ClearPrivateData.Click
        ' The tests expect user names and passwords to be emptied while folders are kept; the
        ' result is saved and shown again.
        ClearPrivateData()
        Save_FtpInfo()
        FTPData_To_FormControls(SelectedFtp)
    End Sub

    '' ---------------------------------------------------------------------------------------   AUTOMATIC WEB PATH
    Private Sub AutoHttp_Changed(sender As Object, e As EventArgs) Handles txtFtpFolder.TextChanged, CheckBox_AutoHttp.CheckedChanged
        ' Handles both events, so checking the box recomputes the web path at once, and while it
        ' is unchecked a typed web path is left alone. The tests expect the host part of the FTP
        ' address to be dropped and the site folder, with its subfolders, to become an https
        ' address.
        If CheckBox_AutoHttp.Checked Then txtHttpFolder.Text = ConvertFTP_ToArubaHTTP(txtFtpFolder.Text)
    End Sub

    '' ---------------------------------------------------------------------------------------   REMOTE FOLDER
    Private Function CurrentFtpFolder() As String
        ' Guarantees one trailing slash so a name can be appended: a folder ".../site" gives
        ' ".../site/", then ".../site/made".
        If txtFtpFolder.Text.EndsWith("/") Then Return txtFtpFolder.Text
        Return txtFtpFolder.Text & "/"
    End Function

    Friend Sub ListFtpFolder()
        ' Sorting stops before rows are added, so new rows are not forced into the old order; the
        ' tests expect the headers to lose their sort marks here.
        Sort_ListView_Stop()
        Dim items As List(Of FileParams) = FTP_ListDirectoryDetails(txtFtpFolder.Text, txtUserName.Text, txtPassword.Text)
        ListView_Files.Items.Clear()
        For Each item As FileParams In items
            Dim row As New ListViewItem(item.FileName, IconKey(item))
            ' Sub-item 1 is the size in KB ("1.234 KB"), sub-item 2 the type that the sort reads.
            row.SubItems.Add(If(item.Type = "dir", "", Format(Math.Ceiling(item.Length / 1024), "#,##0") & " KB"))
            row.SubItems.Add(item.Type)
            row.SubItems.Add(item.Modified)
            row.Tag = item
            ListView_Files.Items.Add(row)
        Next
        UpdateFolderStats(items)
    End Sub

    ' One shell icon per extension; a row whose icon can't be had stays without one.
    Private Function IconKey(item As FileParams) As String
        ' Icons are grouped by lower-cased extension: "A.TXT" and "b.txt" share "file.txt", a name
        ' without an extension gets "file", and all folders share "dir".
        Dim key As String = If(item.Type = "dir", "dir", "file" & IO.Path.GetExtension(item.FileName).ToLower())
        If Not ImageList_Icons.Images.ContainsKey(key) Then
            Dim ico As Icon = If(item.Type = "dir", FileIcons.getFolderSmallIcon(), FileIcons.getSmallIcon(item.FileName))
            ' A missing icon is not cached, so the shell is asked again for the next row with that
            ' key.
            If ico Is Nothing Then Return ""
            ImageList_Icons.Images.Add(key, ico)
        End If
        Return key
    End Function

    Private Sub Button_List_Click(sender As Object, e As EventArgs) Handles Button_List.Click
        ListFtpFolder()
    End Sub

    Friend Sub ListView_Files_DoubleClick(sender As Object, e As EventArgs) Handles ListView_Files.DoubleClick
        If ListView_Files.SelectedItems.Count = 0 Then Return
        Dim item As FileParams = DirectCast(ListView_Files.SelectedItems(0).Tag, FileParams)
        If item.Type <> "dir" Then Return
        ' The trailing slash keeps the folder form that the listing and CurrentFtpFolder use.
        txtFtpFolder.Text = item.CompletePath & "/"
        ListFtpFolder()
    End Sub

    Private Sub Button_Up_Click(sender As Object, e As EventArgs) Handles Button_Up.Click
        txtFtpFolder.Text = RemoveLastFolderFromUrl(txtFtpFolder.Text)
        ListFtpFolder()
    End Sub

    Friend Sub ListView_Files_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles ListView_Files.ColumnClick
        ' The tests expect folders ahead of files, names in natural order (a2.txt before a10.txt),
        ' sizes compared by value, and a second click on the same column to reverse the whole
        ' order.
        Sort_ListViewColumn(ListView_Files, e.Column)
    End Sub

    '' ---------------------------------------------------------------------------------------   NEW FOLDER, RENAME, DELETE
    Private Sub ToolStripMenuItem_NewFolder_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem_NewFolder.Click
        Dim name As String = InputBox("Name of the new folder:", "New folder")
        ' InputBox gives an empty string on Cancel as well as on an empty entry, so neither one
        ' makes a folder.
        If name <> "" Then MakeFtpFolder(name)
    End Sub

    Friend Sub MakeFtpFolder(name As String)
        FTP_MakeDirectory(CurrentFtpFolder() & name, txtUserName.Text, txtPassword.Text)
        ListFtpFolder()
    End Sub

    Private Sub ToolStripMenuItem_Rename_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem_Rename.Click
        If ListView_Files.SelectedItems.Count > 0 Then ListView_Files.SelectedItems(0).BeginEdit()
    End Sub

    Friend Sub ListView_Files_AfterLabelEdit(sender As Object, e As LabelEditEventArgs) Handles ListView_Files.AfterLabelEdit
        ' The new name shows through the listing below, so the edit itself is never kept.
        e.CancelEdit = True
        Dim item As FileParams = DirectCast(ListView_Files.Items(e.Item).Tag, FileParams)
        ' e.Label is Nothing when the edit ends without a change; an empty or unchanged name also
        ' returns without a server call.
        If String.IsNullOrEmpty(e.Label) OrElse e.Label = item.FileName Then Return
        FTP_RenameFile(item.CompletePath, e.Label, txtUserName.Text, txtPassword.Text)
        ListFtpFolder()
    End Sub

    Private Sub ToolStripMenuItem_Delete_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem_Delete.Click
        If ListView_Files.SelectedItems.Count = 0 Then Return
        If MsgBox("Delete the selected items from the server?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then DeleteSelected()
    End Sub

    Friend Sub DeleteSelected()
        For Each row As ListViewItem In ListView_Files.SelectedItems
            Dim item As FileParams = DirectCast(row.Tag, FileParams)
            If item.Type = "dir" Then
                FTP_RemoveDirectory(item.CompletePath, txtUserName.Text, txtPassword.Text)
            Else
                FTP_DeleteFile(item.CompletePath, txtUserName.Text, txtPassword.Text)
            End If
        Next
        ' Runs once after the loop, because the listing clears the items and would empty the
        ' selection being walked.
        ListFtpFolder()
    End Sub

    '' ---------------------------------------------------------------------------------------   UPLOAD
    Private Sub ListView_Files_DragEnter(sender As Object, e As DragEventArgs) Handles ListView_Files.DragEnter
        ' Other data keeps the effect at None, so DragDrop is not raised for it.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.Copy
    End Sub

    Friend Sub ListView_Files_DragDrop(sender As Object, e As DragEventArgs) Handles ListView_Files.DragDrop
        For Each file As String In DirectCast(e.Data.GetData(DataFormats.FileDrop), String())
            FTP_Upload(file, CurrentFtpFolder() & GetName(file), txtUserName.Text, txtPassword.Text)
        Next
        ListFtpFolder()
    End Sub

    '' ---------------------------------------------------------------------------------------   DOWNLOAD
    Private Sub ListView_Files_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles ListView_Files.ItemDrag
        ' The drag gives the pointer feedback; where it ends is read from the window under the pointer.
        ListView_Files.DoDragDrop(e.Item, DragDropEffects.Copy)
        ' DoDragDrop returns only when the drag ends, so the cursor and the drop place are handled
        ' after it.
        WaitMouseOff()
        Dim destination As String = Get_DropDestinationPath()
        If destination <> "" Then DownloadSelected(destination)
    End Sub

    ''' <summary>
    ''' destination is used as a plain prefix to the file name, so it must end with a path
    ''' separator.
    ''' </summary>
    Friend Sub DownloadSelected(destination As String)
        For Each row As ListViewItem In ListView_Files.SelectedItems
            Dim item As FileParams = DirectCast(row.Tag, FileParams)
            If item.Type = "dir" Then Continue For
            ' A non-empty web folder sends the download over HTTP with progress shown; otherwise
            ' FTP is used with the listed length.
            If txtHttpFolder.Text <> "" Then
                HTTP_Download(destination & item.FileName, txtHttpFolder.Text & item.FileName, AddressOf ShowProgress)
            Else
                FTP_Download(destination & item.FileName, item.CompletePath, txtUserName.Text, txtPassword.Text, item.Length)
            End If
        Next
        FinalBeep()
    End Sub

    Private Sub ShowProgress(params As ProgressParams)
        ' The last call, with progress 0, ends the download.
        If params.progress = 0 Then
            ProgressBar_Download.Value = 0
            Label_Progress.Text = ""
        Else
            ' progress is a percentage used directly as the bar value. A label might read "42 %
            ' 512 kbps    01:30:00" for 5400 seconds left.
            ProgressBar_Download.Value = CInt(params.progress)
            Label_Progress.Text = params.progress & " %    " & CInt(params.kbps) & " kbps    " & FormatSeconds(params.secondsRemaining)
        End If
    End Sub

    Private Sub Button_Abort_Click(sender As Object, e As EventArgs) Handles Button_Abort.Click
        ' Only set here; the tests set it during a progress update and expect a shorter file.
        AbortFlag = True
    End Sub

End Class
