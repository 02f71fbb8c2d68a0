Namespace VeltaZa
Public Class FtpSettingsForm
    Private Sub BayFTP_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' A value that fails to load or convert is skipped, leaving the designer default, such as
        ' port 21.
        On Error Resume Next

        txtFTPServer.Text = AppCore.Settings(u.쮥쭲)
        txtFTPUsername.Text = AppCore.Settings(u.쮥쮅)
        txtFTPPassword.Text = AppCore.Settings(u.쮥쮞)
        txtFTPPort.Text = AppCore.Settings(u.쮥쮴)
        txtFTPFolder.Text = AppCore.Settings(u.쮥쮁)
        chkFTPS.Checked = AppCore.Settings(u.쮥쮀)
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' A failing assignment is skipped; the later ones and Close still run.
        On Error Resume Next

        AppCore.Settings(u.쮥쭲) = txtFTPServer.Text
        AppCore.Settings(u.쮥쮅) = txtFTPUsername.Text
        AppCore.Settings(u.쮥쮞) = txtFTPPassword.Text
        AppCore.Settings(u.쮥쮴) = txtFTPPort.Text
        AppCore.Settings(u.쮥쮁) = txtFTPFolder.Text
        AppCore.Settings(u.쮥쮀) = chkFTPS.Checked

        AppCore.Config.Save(False)

        Close()
    End Sub

    Private Sub BayFTP_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' Seen here because KeyPreview is on.
        If e.KeyCode = Keys.Escape Then Close()
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Close()
    End Sub
End Class
End Namespace
