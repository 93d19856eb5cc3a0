''' <summary>
''' Checks storing, choosing, deleting and clearing sites through the form's buttons, reading them
''' back from the saved file, and that the web path follows the FTP folder only while its box is
''' checked.
''' </summary>
Public Class SavedSiteTests

    Private Sub TypeSite(f As Form_Main, folder As String, user As String, password As String)
        f.txtFtpFolder.Text = folder
        f.txtUserName.Text = user
        f.txtPassword.Text = password
    End Sub

    <Fact>
    Public Sub SavedSites_StoreChooseDeleteClear()
        Dim f As Form_Main = StartClean()
        TypeSite(f, "ftp://ftp.hosting-server.example/www.a.example/", "userA", "passA")
        f.Button_Save.PerformClick()
        TypeSite(f, "ftp://ftp.hosting-server.example/www.b.example/", "userB", "passB")
        f.Button_Save.PerformClick()
        Assert.Equal(2, f.ComboBox_SavedFtp.Items.Count)
        ' The site saved last is the selected one.
        Assert.Equal(1, f.ComboBox_SavedFtp.SelectedIndex)

        ' Setting the index raises SelectedIndexChanged, which loads that site into the fields.
        f.ComboBox_SavedFtp.SelectedIndex = 0
        Assert.Equal("userA", f.txtUserName.Text)
        Assert.Equal("ftp://ftp.hosting-server.example/www.a.example/", f.txtFtpFolder.Text)

        ' Deletes the selected first site; the file must then hold only the second one.
        f.Button_Delete.PerformClick()
        Load_FtpInfo()
        Assert.Single(FtpInfo)
        Assert.Equal("passB", FtpInfo(0).Password)

        ' Clearing keeps the folder but empties user and password, both in the fields and in the
        ' file.
        f.Button_ClearPrivateData.PerformClick()
        Assert.Equal("", f.txtUserName.Text)
        Load_FtpInfo()
        Assert.Equal("", FtpInfo(0).Password)
        Assert.Equal("ftp://ftp.hosting-server.example/www.b.example/", FtpInfo(0).FTP_Folder)
        f.Close()

        f = Start()
        ' After a restart the only remaining site is selected and shown.
        Assert.Equal(0, f.ComboBox_SavedFtp.SelectedIndex)
        Assert.Equal("ftp://ftp.hosting-server.example/www.b.example/", f.txtFtpFolder.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub AutoHttp_FollowsFtpFolderOnlyWhileChecked()
        Dim f As Form_Main = StartClean()
        f.CheckBox_AutoHttp.Checked = True
        f.txtFtpFolder.Text = "ftp://ftp.hosting-server.example/www.mysite.example/sub/"
        Assert.Equal("https://www.mysite.example/sub/", f.txtHttpFolder.Text)

        ' While the box is unchecked, a typed web path survives a folder change; checking it again
        ' recomputes the path from the current folder.
        f.CheckBox_AutoHttp.Checked = False
        f.txtHttpFolder.Text = "http://localhost/typed/"
        f.txtFtpFolder.Text = "ftp://ftp.hosting-server.example/www.other.example/"
        Assert.Equal("http://localhost/typed/", f.txtHttpFolder.Text)

        f.CheckBox_AutoHttp.Checked = True
        Assert.Equal("https://www.other.example/", f.txtHttpFolder.Text)
        f.Close()
    End Sub

End Class
