Public Class Form_Main

    '' ---------------------------------------------------------------------------------------   START AND CLOSE
    Private Sub Form_Main_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = AppTitleAndVersion()
        FtpInfo = New FtpInfo_Struct() {}
        Load_FtpInfo()
        LoadUserOptions()
        ' Set after the saved bounds, so that it also grows the 0x0 default of a first start.
        Me.MinimumSize = New Size(640, 400)
        Load_RegularExpressions()
        FillSavedFtpList()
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
        If SelectedFtp < ComboBox_SavedFtp.Items.Count Then ComboBox_SavedFtp.SelectedIndex = SelectedFtp
    End Sub

    Private Sub ComboBox_SavedFtp_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_SavedFtp.SelectedIndexChanged
        If ComboBox_SavedFtp.SelectedIndex < 0 Then Return
        SelectedFtp = ComboBox_SavedFtp.SelectedIndex
        FTPData_To_FormControls(SelectedFtp)
    End Sub

    Private Sub Button_Save_Click(sender As Object, e As EventArgs) Handles Button_Save.Click
        StoreFTPData()
        FillSavedFtpList()
    End Sub

    Private Sub Button_Delete_Click(sender As Object, e As EventArgs) Handles Button_Delete.Click
        DeleteFtpInfo(SelectedFtp)
        Save_FtpInfo()
        FillSavedFtpList()
    End Sub

    Private Sub Button_ClearPrivateData_Click(sender As Object, e As EventArgs) Handles Button_ClearPrivateData.Click
        ClearPrivateData()
        Save_FtpInfo()
        FTPData_To_FormControls(SelectedFtp)
    End Sub

    '' ---------------------------------------------------------------------------------------   AUTOMATIC WEB PATH
    Private Sub AutoHttp_Changed(sender As Object, e As EventArgs) Handles txtFtpFolder.TextChanged, CheckBox_AutoHttp.CheckedChanged
        If CheckBox_AutoHttp.Checked Then txtHttpFolder.Text = ConvertFTP_ToArubaHTTP(txtFtpFolder.Text)
    End Sub

End Class
