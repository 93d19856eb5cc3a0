<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The program's own default instance of the main window and its data folder.</summary>
Module Helpers

    ''' <summary>
    ''' Every test uses this one default instance, so the form and module-level state are shared;
    ''' this is why test parallelization is off for the assembly.
    ''' </summary>
    Friend Function MainForm() As Form_Main
        Return Global.MelreVel.My.MyProject.Forms.Form_Main
    End Function

    Friend Function DataFile(name As String) As String
        Return Path.Combine(Global.MelreVel.My.MyProject.Application.Info.DirectoryPath, name)
    End Function

    ''' <summary>Shows the main window from clean saved files, as on a first start.</summary>
    Friend Function StartClean() As Form_Main
        For Each name As String In {"UserOptions.txt", "RegExp.txt", "FtpInfo.txt"}
            ' Removing the saved files makes the next load start from defaults; File.Delete does
            ' not fail when a file is absent.
            File.Delete(DataFile(name))
        Next
        Return Start()
    End Function

    Friend Function Start() As Form_Main
        Dim f As Form_Main = MainForm()
        f.Show()
        ' Lets queued window messages run before the test reads the controls.
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>A new folder on the local FTP server (user and password melrevel); its FTP url.</summary>
    Friend Function NewServerFolder(ByRef localPath As String) As String
        ' A Guid gives each test its own folder below the local FTP server's root.
        Dim name As String = "www.test.example/t" & Guid.NewGuid().ToString("N")
        localPath = Path.Combine(Environment.GetEnvironmentVariable("MELREVEL_FTP_ROOT"), name)
        Directory.CreateDirectory(localPath)
        Return "ftp://ftp.hosting-server.example/" & name & "/"
    End Function

    Friend Function StartOn(ftpFolder As String) As Form_Main
        Dim f As Form_Main = StartClean()
        ' With auto web path off and no web folder, downloads take the FTP branch unless a test
        ' sets a web folder.
        f.CheckBox_AutoHttp.Checked = False
        f.txtHttpFolder.Text = ""
        f.txtFtpFolder.Text = ftpFolder
        f.txtUserName.Text = "melrevel"
        f.txtPassword.Text = "melrevel"
        Return f
    End Function

    Friend Function RowNames(f As Form_Main) As String()
        Return f.ListView_Files.Items.Cast(Of ListViewItem)().Select(Function(r) r.Text).ToArray()
    End Function

    Friend Function Row(f As Form_Main, name As String) As ListViewItem
        ' First throws when no row has that name, so the test fails at once.
        Return f.ListView_Files.Items.Cast(Of ListViewItem)().First(Function(r) r.Text = name)
    End Function

    Friend Sub SelectRow(f As Form_Main, name As String)
        f.ListView_Files.SelectedItems.Clear()
        Row(f, name).Selected = True
    End Sub

End Module
