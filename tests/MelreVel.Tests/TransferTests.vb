Imports System.Net
Imports System.Threading

''' <summary>
''' Checks upload by drop, download by FTP and by HTTP with progress and abort, and where a drop
''' outside the window lands.
''' </summary>
Public Class TransferTests

    ''' <summary>
    ''' Seeding Random with the count makes the same count give the same bytes, so a second call
    ''' rebuilds the expected content.
    ''' </summary>
    Private Shared Function RandomBytes(count As Integer) As Byte()
        Dim data(count - 1) As Byte
        Call New Random(count).NextBytes(data)
        Return data
    End Function

    Private Shared Function TempFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "melrevel-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>Serves one file on 127.0.0.1, 4 KB every 20 ms, so that the download takes a while.</summary>
    Private Shared Function ServeSlowly(data As Byte(), ByRef url As String) As HttpListener
        Dim port As Integer = New Random().Next(20000, 40000)
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        url = "http://127.0.0.1:" & port & "/"
        ' Serves one request and then ends. Bytes go out in 4096-byte pieces with a 20 ms pause,
        ' so 400000 bytes take about 98 pieces, close to 2 seconds. Errors are ignored, so a
        ' client that closes early only ends the thread.
        Dim server As New Thread(
            Sub()
                Try
                    Dim context As HttpListenerContext = listener.GetContext()
                    ' The announced length lets the client work out a percentage.
                    context.Response.ContentLength64 = data.Length
                    For offset As Integer = 0 To data.Length - 1 Step 4096
                        context.Response.OutputStream.Write(data, offset, Math.Min(4096, data.Length - offset))
                        context.Response.OutputStream.Flush()
                        Thread.Sleep(20)
                    Next
                    context.Response.Close()
                Catch
                End Try
            End Sub)
        ' A background thread does not keep the test process alive.
        server.IsBackground = True
        server.Start()
        Return listener
    End Function

    <Fact>
    Public Sub Upload_DroppedFileArrivesOnServer()
        Dim local As String = Nothing
        Dim f As Form_Main = StartOn(NewServerFolder(local))
        Dim source As String = Path.Combine(TempFolder(), "up.bin")
        File.WriteAllBytes(source, RandomBytes(70000))
        Dim data As New DataObject(DataFormats.FileDrop, New String() {source})
        ' Calls the drop handler directly with a file-drop data object, as a dropped file would
        ' give.
        f.ListView_Files_DragDrop(f.ListView_Files, New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
        Assert.Equal(RandomBytes(70000), File.ReadAllBytes(Path.Combine(local, "up.bin")))
        ' The new listing shows only the uploaded file.
        Assert.Equal({"up.bin"}, RowNames(f))
        f.Close()
    End Sub

    <Fact>
    Public Sub Download_ByFtp_WithoutWebFolder()
        Dim local As String = Nothing
        Dim f As Form_Main = StartOn(NewServerFolder(local))
        File.WriteAllBytes(Path.Combine(local, "down.bin"), RandomBytes(90000))
        Directory.CreateDirectory(Path.Combine(local, "folder"))
        f.Button_List.PerformClick()
        ' Selects the file and the folder; only the file may arrive, since folders are skipped.
        f.ListView_Files.Items.Cast(Of ListViewItem)().ToList().ForEach(Sub(r) r.Selected = True)
        Dim destination As String = TempFolder()
        ' The trailing backslash is needed because the handler joins destination and name
        ' directly.
        f.DownloadSelected(destination & "\")
        Assert.Equal(RandomBytes(90000), File.ReadAllBytes(Path.Combine(destination, "down.bin")))
        Assert.Equal({"down.bin"}, Directory.GetFileSystemEntries(destination).Select(Function(p) Path.GetFileName(p)).ToArray())
        f.Close()
    End Sub

    <Fact>
    Public Sub DropDestination_OutsideTheWindow_IsTheDesktop()
        ' With no folder window found under the pointer, the drop place is the desktop.
        Assert.Equal(GetDesktopPath(), Get_DropDestinationPath())
    End Sub

    ''' <summary>Downloads a listed file by HTTP from a slow web folder; each progress text goes to onProgress.</summary>
    Private Function DownloadByHttp(data As Byte(), onProgress As Action(Of Form_Main), ByRef downloaded As String) As Form_Main
        Dim local As String = Nothing
        Dim f As Form_Main = StartOn(NewServerFolder(local))
        ' The small server file only provides a row to select. The content comes from the web
        ' server, so the result is compared with the served bytes.
        File.WriteAllBytes(Path.Combine(local, "web.bin"), New Byte(9) {})
        f.Button_List.PerformClick()
        SelectRow(f, "web.bin")
        Dim url As String = Nothing
        Dim destination As String = TempFolder()
        ' Using stops the listener once the download is done.
        Using ServeSlowly(data, url)
            f.txtHttpFolder.Text = url
            ' Each change of the progress label is passed to the test's callback.
            AddHandler f.Label_Progress.TextChanged, Sub() onProgress(f)
            f.DownloadSelected(destination & "\")
        End Using
        downloaded = Path.Combine(destination, "web.bin")
        Return f
    End Function

    <Fact>
    Public Sub Download_ByHttp_ShowsProgress()
        Dim shown As New List(Of String)
        Dim downloaded As String = Nothing
        Dim f As Form_Main = DownloadByHttp(RandomBytes(100000), Sub(form) shown.Add(form.Label_Progress.Text), downloaded)
        Assert.Equal(RandomBytes(100000), File.ReadAllBytes(downloaded))
        ' At least one text shows a percentage and a rate.
        Assert.Contains(shown, Function(t) t.Contains(" %") AndAlso t.Contains("kbps"))
        ' After the final call, the label and the bar are cleared.
        Assert.Equal("", f.Label_Progress.Text)
        Assert.Equal(0, f.ProgressBar_Download.Value)
        f.Close()
    End Sub

    <Fact>
    Public Sub Download_AbortedFromProgress_LeavesShorterFile()
        Dim downloaded As String = Nothing
        ' Aborts at the first progress text shown, long before all 400000 bytes have been served.
        Dim f As Form_Main = DownloadByHttp(RandomBytes(400000), Sub(form) If form.Label_Progress.Text <> "" Then form.Button_Abort.PerformClick(), downloaded)
        ' The file exists but is shorter than the full data.
        Assert.InRange(New FileInfo(downloaded).Length, 1, 399999)
        f.Close()
    End Sub

End Class
