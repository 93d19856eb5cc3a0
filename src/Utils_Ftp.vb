Imports System.Net
Imports System.Text
Imports System.IO

Module Utils_FTP

    ''' <summary>
    ''' One listing entry as built by FTP_ListDirectoryDetails, where Type is set to "dir" or "file"
    ''' and users and permissions are left empty.
    ''' </summary>
    Friend Structure FileParams
        Public CompletePath As String
        Public FileName As String
        Public Length As Long
        Public Type As String
        Public Modified As String
        Public users As String
        Public permissions As String
    End Structure

    ''' <summary>
    ''' Progress snapshot handed to callbacks. HTTP_Download fills the non-obsolete fields, while
    ''' FtpProgressTo sets only progress, bytesTransferred, kbps and secondsRemaining, so the rest
    ''' stay zero. Each download that has a callback also sends one final snapshot with progress 0.
    ''' </summary>
    Friend Structure ProgressParams
        ''' <summary>
        ''' Percent; in HTTP_Download a whole number, because it comes from integer division.
        ''' </summary>
        Public progress As Double                 ' stats
        Public fileLength As Long                 ' file length 
        Public bytesRead As Integer               ' read from stream last time
        Public bytesTransferred As Long           ' total bytes transferred so far
        Public secondsTotal As Double             ' estimated total seconds
        Public secondsElapsed As Double           ' elapsed seconds since start
        Public secondsRemaining As Double         ' estimated remaining seconds
        Public kbps As Double                     ' current speed
        Public timeStart As Date                  ' time at beginning
        ' obsoleti
        Public elapsedTime As Double              ' Obsolete! useconds 
        Public totalTime As Double                ' Obsolete! 
    End Structure

    Friend Delegate Sub ProgressCallBack(params As ProgressParams)

    ''' <summary>
    ''' Busy guard shared by the server calls in this module: each returns at once while it is True
    ''' and clears it when done, including after an error, since the catch blocks do not rethrow.
    ''' Application.DoEvents in HTTP_Download lets UI events try to start another call mid-transfer,
    ''' and this flag turns such calls away.
    ''' </summary>
    Friend Working As Boolean = False
    ''' <summary>
    ''' Nothing in this module sets it True; HTTP_Download polls it after each buffer read, and the
    ''' upload and download routines reset it to False on entry.
    ''' </summary>
    Friend AbortFlag As Boolean


    ' #################   FTP FUNCTIONS   ############################

    Friend Function FTP_ListDirectoryDetails(ServerDirectory As String, UserName As String, Password As String) As List(Of FileParams)
        ' Returned empty when another call is running or the listing throws.
        Dim allFiles As New List(Of FileParams)
        If Working Then Return allFiles
        Working = True
        Application.UseWaitCursor = True
        Cursor.Current = Cursors.WaitCursor
        Try
            Dim ftpDir As String = ServerDirectory
            If Not ftpDir.EndsWith("/") Then ftpDir &= "/"
            Dim ftpPath As String = FtpPathToRelative(ftpDir)
            Using ftp As New FluentFTP.FtpClient("ftp.hosting-server.example", UserName, Password)
                ftp.Encoding = Encoding.UTF8
                Dim listing() As FluentFTP.FtpListItem = ftp.GetListing(ftpPath)

                For Each file As FluentFTP.FtpListItem In listing
                    Dim item As New FileParams()
                    item.FileName = file.Name
                    item.CompletePath = ftpDir & file.Name
                    item.Length = file.Size
                    ' "g" is the current culture's short date plus short time, so the text depends
                    ' on the machine's regional settings.
                    item.Modified = file.Modified.ToString("g")
                    ' Anything that is not a directory, links included, is recorded as "file".
                    If file.Type = FluentFTP.FtpFileSystemObjectType.Directory Then
                        item.Type = "dir"
                    Else
                        item.Type = "file"
                    End If
                    item.permissions = ""
                    item.users = ""
                    ' Drops the current and parent folder entries if the server lists them.
                    If (item.FileName <> ".") AndAlso (item.FileName <> "..") Then
                        allFiles.Add(item)
                    End If
                Next
            End Using

        Catch ex As Exception
            MsgBox("FTP Error: " & ex.Message)
        End Try
        Application.UseWaitCursor = False
        Cursor.Current = Cursors.Default
        Working = False
        Return allFiles
    End Function


    '' #########################################################################
    Friend Sub UpdateFolderStats(items As List(Of FileParams))
        ' Counts by Type alone, so any entry whose Type is not "dir" counts as a file. The result
        ' is written as, for example, "2 Folders / 7 Files" into the main form's group box
        ' caption.
        Dim NumFolders As Integer = 0
        Dim NumFiles As Integer = 0
        For Each item As FileParams In items
            If item.Type = "dir" Then NumFolders += 1 Else NumFiles += 1
        Next
        Form_Main.GroupBox_Advancement.Text = NumFolders & " Folders / " & NumFiles & " Files"
    End Sub


    '' #########################################################################
    Friend Sub FTP_Upload(LocalFile As String, ServerFile As String, UserName As String, Password As String, Optional Callback As ProgressCallBack = Nothing)
        AbortFlag = False
        If Working Then Return
        Working = True
        Application.UseWaitCursor = True
        Cursor.Current = Cursors.WaitCursor
        Try
            Dim ftpPath As String = FtpPathToRelative(ServerFile)
            Using ftp As New FluentFTP.FtpClient("ftp.hosting-server.example", UserName, Password)
                ftp.Encoding = Encoding.UTF8
                ' Overwrites an existing remote file, creates missing remote folders (the True
                ' argument), skips verification, and routes progress through FtpProgressTo. A
                ' non-success status is shown but does not throw.
                Dim status As FluentFTP.FtpStatus = ftp.UploadFile(LocalFile, ftpPath, FluentFTP.FtpRemoteExists.Overwrite, True, FluentFTP.FtpVerify.None, FtpProgressTo(Callback))
                If status <> FluentFTP.FtpStatus.Success Then
                    MsgBox("Upload failed with status: " & status.ToString())
                End If
            End Using
        Catch ex As Exception
            Dim msg As String = "FTP Error: " & ex.Message
            ' Appends the inner exception's message, which carries the underlying cause when the
            ' outer message is generic.
            If ex.InnerException IsNot Nothing Then
                msg &= vbCrLf & vbCrLf & "Inner: " & ex.InnerException.Message
            End If
            MsgBox(msg)
        End Try
        Application.UseWaitCursor = False
        Cursor.Current = Cursors.Default
        Working = False
    End Sub


    '' #########################################################################
    Friend Sub FTP_Download(LocalFile As String, ServerFile As String, UserName As String, Password As String, Optional Length As Long = -1, Optional Callback As ProgressCallBack = Nothing)
        AbortFlag = False
        If Working Then Return
        Working = True
        Application.UseWaitCursor = True
        Cursor.Current = Cursors.WaitCursor
        Try
            Dim ftpPath As String = FtpPathToRelative(ServerFile)
            Using ftp As New FluentFTP.FtpClient("ftp.hosting-server.example", UserName, Password)
                ftp.Encoding = Encoding.UTF8
                ' An existing local file with the same name is overwritten.
                Dim status As FluentFTP.FtpStatus = ftp.DownloadFile(LocalFile, ftpPath, FluentFTP.FtpLocalExists.Overwrite, FluentFTP.FtpVerify.None, FtpProgressTo(Callback))
                If status <> FluentFTP.FtpStatus.Success Then
                    MsgBox("Download failed with status: " & status.ToString())
                End If
            End Using
        Catch ex As Exception
            Dim msg As String = "FTP Error: " & ex.Message
            If ex.InnerException IsNot Nothing Then
                msg &= vbCrLf & vbCrLf & "Inner: " & ex.InnerException.Message
            End If
            MsgBox(msg)
        End Try
        ' As after an HTTP download, one last callback with progress 0 marks the end.
        If Callback IsNot Nothing Then Callback(New ProgressParams)
        Application.UseWaitCursor = False
        Cursor.Current = Cursors.Default
        Working = False
    End Sub

    ' Hands FluentFTP's progress reports on to a ProgressCallBack; Nothing when there is none.
    Private Function FtpProgressTo(Callback As ProgressCallBack) As Action(Of FluentFTP.FtpProgress)
        ' Nothing is passed straight on as FluentFTP's progress argument, meaning no progress
        ' reports.
        If Callback Is Nothing Then Return Nothing
        ' TransferSpeed is in bytes per second, so multiplying by 0.008 gives kilobits per second:
        ' 250000 B/s becomes 2000 kbps. Progress and ETA are copied as FluentFTP reports them.
        Return Sub(p) Callback(New ProgressParams With {.progress = p.Progress, .bytesTransferred = p.TransferredBytes, .kbps = 0.008 * p.TransferSpeed, .secondsRemaining = p.ETA.TotalSeconds})
    End Function


    '' #########################################################################
    Friend Sub FTP_DeleteFile(FileName_WithPath As String, UserName As String, Password As String)
        If Working Then Return
        Working = True
        Application.UseWaitCursor = True
        Cursor.Current = Cursors.WaitCursor
        Try
            Dim ftpPath As String = FtpPathToRelative(FileName_WithPath)
            Using ftp As New FluentFTP.FtpClient("ftp.hosting-server.example", UserName, Password)
                ftp.Encoding = Encoding.UTF8
                ftp.DeleteFile(ftpPath)
            End Using
        Catch ex As Exception
            MsgBox("FTP Error: " & ex.Message)
        End Try
        Application.UseWaitCursor = False
        Cursor.Current = Cursors.Default
        Working = False
    End Sub

    '' #########################################################################
    Friend Sub FTP_RemoveDirectory(DirectoryPath As String, UserName As String, Password As String)
        If Working Then Return
        Working = True
        Application.UseWaitCursor = True
        Cursor.Current = Cursors.WaitCursor

        Try
            Dim ftpPath As String = FtpPathToRelative(DirectoryPath)
            Using ftp As New FluentFTP.FtpClient("ftp.hosting-server.example", UserName, Password)
                ftp.Encoding = Encoding.UTF8
                ' The recursive option removes the folder together with everything inside it.
                ftp.DeleteDirectory(ftpPath, FluentFTP.FtpListOption.Recursive)
            End Using
        Catch ex As Exception
            MsgBox("FTP Error: " & ex.Message)
        End Try
        Application.UseWaitCursor = False
        Cursor.Current = Cursors.Default
        Working = False
    End Sub

    '' #########################################################################
    Friend Sub FTP_MakeDirectory(Directory As String, UserName As String, Password As String)
        If Working Then Return
        Working = True
        Application.UseWaitCursor = True
        Cursor.Current = Cursors.WaitCursor
        Try
            Dim ftpPath As String = FtpPathToRelative(Directory)
            Using ftp As New FluentFTP.FtpClient("ftp.hosting-server.example", UserName, Password)
                ftp.Encoding = Encoding.UTF8
                ' True makes FluentFTP create any missing parent folders as well. Exceptions here
                ' are caught with no message, so a failed create is silent.
                ftp.CreateDirectory(ftpPath, True)
            End Using
        Catch ex As Exception
        End Try
        Application.UseWaitCursor = False
        Cursor.Current = Cursors.Default
        Working = False
    End Sub

    '' #########################################################################

    Friend Sub FTP_RenameFile(OldFileName_WithPath As String, NewFileName_WithoutPath As String, UserName As String, Password As String)
        If Working Then Return
        Working = True
        Application.UseWaitCursor = True
        Cursor.Current = Cursors.WaitCursor
        Try
            Dim ftpPath As String = FtpPathToRelative(OldFileName_WithPath)
            Dim ftpDir As String = Path.GetDirectoryName(ftpPath).Replace("\", "/")
            Dim newftpPath As String = ftpDir & "/" & NewFileName_WithoutPath
            Using ftp As New FluentFTP.FtpClient("ftp.hosting-server.example", UserName, Password)
                ftp.Encoding = Encoding.UTF8
                ftp.Rename(ftpPath, newftpPath)
            End Using
        Catch ex As Exception
            MsgBox("FTP Error: " & ex.Message)
        End Try
        Application.UseWaitCursor = False
        Cursor.Current = Cursors.Default
        Working = False
    End Sub

    '' ##########   HTTP --   NETWORK FUNCTIONS --   copy file to localhost

    Friend Sub HTTP_Download(LocalFile As String, ServerFile As String, Optional Callback As ProgressCallBack = Nothing)
        AbortFlag = False
        If Working Then Return
        Working = True
        Application.UseWaitCursor = True
        Cursor.Current = Cursors.WaitCursor
        '
        Dim wReq As System.Net.WebRequest = Nothing
        Dim wFile As System.Net.WebResponse = Nothing
        Dim sReader As System.IO.Stream = Nothing
        Dim sWriter As System.IO.FileStream = Nothing ' Output files comes to local computer

        Dim prg As ProgressParams
        Try
            Const bufferSize As Integer = 4096
            Dim buffer(bufferSize - 1) As Byte

            wReq = WebRequest.Create(ServerFile)
            ' Applies to connections opened afterwards, so it must be set before GetResponse; at
            ' this point the request has only been created.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
            wFile = wReq.GetResponse()
            Try
                ' ContentLength is -1 when the server sends no length; fileLength then stays
                ' non-positive and the percentage below is never computed.
                prg.fileLength = wFile.ContentLength
            Catch ex As Exception
                prg.fileLength = 0
            End Try
            sReader = wFile.GetResponseStream()
            sWriter = New System.IO.FileStream(LocalFile, IO.FileMode.Create, IO.FileAccess.Write)

            prg.bytesTransferred = 0
            prg.timeStart = Date.Now
            Dim secondsPrevious As Double = 0
            Do
                prg.bytesRead = sReader.Read(buffer, 0, buffer.Length)
                If prg.bytesRead > 0 Then
                    prg.bytesTransferred += prg.bytesRead
                    sWriter.Write(buffer, 0, prg.bytesRead)
                    If Callback IsNot Nothing Then
                        ' Integer division gives whole percent: 5000 of 12000 bytes yields 500000
                        ' \ 12000 = 41.
                        If prg.fileLength > 0 Then prg.progress = prg.bytesTransferred * 100 \ prg.fileLength
                        Dim timeSpan As TimeSpan = Date.Now - prg.timeStart
                        prg.secondsElapsed = timeSpan.TotalSeconds
                        ' Moves the total-time estimate 30% of the way toward the latest
                        ' projection, elapsed × length ÷ transferred. With 2 s elapsed and 4000 of
                        ' 10000 bytes the projection is 5 s, so from 0 the estimate becomes 1.5;
                        ' if the next projection is also 5 it moves to 2.55.
                        prg.secondsTotal += 0.3 * (prg.secondsElapsed * prg.fileLength / prg.bytesTransferred - prg.secondsTotal)
                        prg.secondsRemaining = prg.secondsTotal - prg.secondsElapsed
                        ' Bytes per second times 0.008 gives kilobits per second, based on the
                        ' smoothed total: 10000 bytes over 5 s is 16 kbps.
                        If prg.secondsTotal > 0 Then prg.kbps = 0.008 * prg.fileLength / prg.secondsTotal
                        ' Throttles callbacks to at most one per 0.1 s of elapsed time, so fast
                        ' links do not flood the UI.
                        If prg.secondsElapsed >= (secondsPrevious + 0.1) Then
                            secondsPrevious = prg.secondsElapsed
                            Callback(prg)
                        End If
                    End If
                End If
                ' Abort closes the request; leaving the loop goes to Finally, which still sends
                ' the closing callback and closes the partly written local file.
                If AbortFlag Then
                    wReq.Abort()
                    Exit Do
                End If
                ' Lets pending UI events run between buffers, which is how a UI handler gets a
                ' chance to set AbortFlag; the loop ends when Read returns 0 at end of stream.
                Application.DoEvents()
            Loop While prg.bytesRead > 0
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If (Callback IsNot Nothing) Then
                prg.progress = 0
                Callback(prg)
            End If
            If sWriter IsNot Nothing Then sWriter.Close()
            If sReader IsNot Nothing Then sReader.Close()
            If wFile IsNot Nothing Then wFile.Close()
        End Try
        Application.UseWaitCursor = False
        Cursor.Current = Cursors.Default
        Working = False
    End Sub

End Module
