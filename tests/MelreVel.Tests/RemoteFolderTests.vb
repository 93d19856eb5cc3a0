''' <summary>
''' Checks remote-folder browsing against a local FTP server whose root is also a local folder, so
''' each test creates files on disk and checks results both through the form and on disk. Prepare
''' builds three files, a folder holding a nested folder and a file, and an empty folder. The tests
''' list that tree, open and leave a subfolder, sort the columns, and change the tree with new
''' folder, rename and delete.
''' </summary>
Public Class RemoteFolderTests

    Private Function Prepare(ByRef local As String) As String
        Dim url As String = NewServerFolder(local)
        ' Sizes 12000, 3000 and 500 bytes sort differently as text and as numbers, and a10/a2 tell
        ' natural order from plain name order.
        File.WriteAllBytes(Path.Combine(local, "a10.txt"), New Byte(11999) {})
        File.WriteAllBytes(Path.Combine(local, "a2.txt"), New Byte(2999) {})
        File.WriteAllBytes(Path.Combine(local, "b.dat"), New Byte(499) {})
        Directory.CreateDirectory(Path.Combine(local, "sub", "deep"))
        File.WriteAllText(Path.Combine(local, "sub", "inner.txt"), "x")
        Directory.CreateDirectory(Path.Combine(local, "c10"))
        Return url
    End Function

    <Fact>
    Public Sub List_OpenSubFolder_GoUp()
        Dim local As String = Nothing
        Dim url As String = Prepare(local)
        Dim f As Form_Main = StartOn(url)
        f.Button_List.PerformClick()
        ' Sorted before comparing, since the server's listing order is not fixed.
        Assert.Equal({"a10.txt", "a2.txt", "b.dat", "c10", "sub"}, RowNames(f).OrderBy(Function(n) n, StringComparer.Ordinal).ToArray())
        Assert.Equal("2 Folders / 3 Files", f.GroupBox_Advancement.Text)
        Dim subRow As ListViewItem = Row(f, "sub")
        Assert.Equal("dir", subRow.SubItems(2).Text)
        Assert.Equal("", subRow.SubItems(1).Text)
        Assert.True(f.ImageList_Icons.Images.ContainsKey(subRow.ImageKey))
        ' 12000 / 1024 = 11.72, rounded up to 12.
        Assert.Equal("12 KB", Row(f, "a10.txt").SubItems(1).Text)

        SelectRow(f, "sub")
        f.ListView_Files_DoubleClick(f.ListView_Files, EventArgs.Empty)
        Assert.Equal(url & "sub/", f.txtFtpFolder.Text)
        Assert.Equal({"deep", "inner.txt"}, RowNames(f).OrderBy(Function(n) n).ToArray())
        Assert.Equal("1 Folders / 1 Files", f.GroupBox_Advancement.Text)

        f.Button_Up.PerformClick()
        Assert.Equal(url, f.txtFtpFolder.Text)
        Assert.Equal(5, f.ListView_Files.Items.Count)
        f.Close()
    End Sub

    <Fact>
    Public Sub Sort_FoldersFirst_NaturalNames_SizeByValue_Reverse()
        Dim local As String = Nothing
        Dim f As Form_Main = StartOn(Prepare(local))
        f.Button_List.PerformClick()

        f.ListView_Files_ColumnClick(f.ListView_Files, New ColumnClickEventArgs(0))
        ' Ascending by name: folders first, then files with a2.txt ahead of a10.txt.
        Assert.Equal({"c10", "sub", "a2.txt", "a10.txt", "b.dat"}, RowNames(f))
        Assert.Equal("> Name", f.ColumnHeader_Name.Text)
        f.ListView_Files_ColumnClick(f.ListView_Files, New ColumnClickEventArgs(0))
        ' The second click reverses everything, folders included.
        Assert.Equal({"b.dat", "a10.txt", "a2.txt", "sub", "c10"}, RowNames(f))
        Assert.Equal("< Name", f.ColumnHeader_Name.Text)

        f.ListView_Files_ColumnClick(f.ListView_Files, New ColumnClickEventArgs(1))
        ' Skip(2) passes the two folders; the order 500, 3000, 12000 bytes shows that sizes
        ' compare by value.
        Assert.Equal({"b.dat", "a2.txt", "a10.txt"}, RowNames(f).Skip(2).ToArray())
        ' The name header loses its mark once another column is sorted.
        Assert.Equal("Name", f.ColumnHeader_Name.Text)

        f.Button_List.PerformClick()
        ' A new listing resets the size header to its plain text.
        Assert.Equal("Size", f.ColumnHeader_Size.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub NewFolder_Rename_Delete_ChangeTheServer()
        Dim local As String = Nothing
        Dim f As Form_Main = StartOn(Prepare(local))
        f.Button_List.PerformClick()

        f.MakeFtpFolder("made")
        Assert.True(Directory.Exists(Path.Combine(local, "made")))
        Assert.Contains("made", RowNames(f))

        Dim index As Integer = Array.IndexOf(RowNames(f), "b.dat")
        f.ListView_Files_AfterLabelEdit(f.ListView_Files, New LabelEditEventArgs(index, ""))
        ' An empty label and a Nothing label both leave the file in place.
        f.ListView_Files_AfterLabelEdit(f.ListView_Files, New LabelEditEventArgs(index, Nothing))
        Assert.True(File.Exists(Path.Combine(local, "b.dat")))
        f.ListView_Files_AfterLabelEdit(f.ListView_Files, New LabelEditEventArgs(index, "renamed.dat"))
        Assert.False(File.Exists(Path.Combine(local, "b.dat")))
        Assert.Equal(500, New FileInfo(Path.Combine(local, "renamed.dat")).Length)
        Assert.Contains("renamed.dat", RowNames(f))

        SelectRow(f, "a2.txt")
        ' Adds a second row to the selection, so one file and one non-empty folder are deleted
        ' together.
        Row(f, "sub").Selected = True
        f.DeleteSelected()
        Assert.False(File.Exists(Path.Combine(local, "a2.txt")))
        Assert.False(Directory.Exists(Path.Combine(local, "sub")))
        Assert.Equal({"a10.txt", "c10", "made", "renamed.dat"}, RowNames(f).OrderBy(Function(n) n).ToArray())
        f.Close()
    End Sub

End Class
