''' <summary>
''' Checks that a first start shows the title and eight default patterns, and that closing writes
''' options and patterns so the window returns with the same bounds.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartAndClose_SaveAndRestoreWindowAndPatterns()
        Dim f As Form_Main = StartClean()
        Assert.Equal(AppTitleAndVersion(), f.Text)
        Assert.Equal(8, RegExp.Length)
        f.Bounds = New Rectangle(40, 30, 700, 450)
        f.Close()
        Assert.True(File.Exists(DataFile("UserOptions.txt")))
        Assert.True(File.Exists(DataFile("RegExp.txt")))

        f = Start()
        Assert.Equal(New Rectangle(40, 30, 700, 450), f.Bounds)
        Assert.Equal(8, RegExp.Length)
        f.Close()
    End Sub

End Class
