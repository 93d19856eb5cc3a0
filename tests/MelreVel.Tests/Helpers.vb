<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The program's own default instance of the main window and its data folder.</summary>
Module Helpers

    Friend Function MainForm() As Form_Main
        Return Global.MelreVel.My.MyProject.Forms.Form_Main
    End Function

    Friend Function DataFile(name As String) As String
        Return Path.Combine(Global.MelreVel.My.MyProject.Application.Info.DirectoryPath, name)
    End Function

    ''' <summary>Shows the main window from clean saved files, as on a first start.</summary>
    Friend Function StartClean() As Form_Main
        For Each name As String In {"UserOptions.txt", "RegExp.txt", "FtpInfo.txt"}
            File.Delete(DataFile(name))
        Next
        Return Start()
    End Function

    Friend Function Start() As Form_Main
        Dim f As Form_Main = MainForm()
        f.Show()
        Application.DoEvents()
        Return f
    End Function

End Module
