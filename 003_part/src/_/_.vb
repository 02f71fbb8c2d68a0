Namespace 쬶
Public Class 쭊
    Private Sub BayFTP_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' A value that fails to load or convert is skipped, leaving the designer default, such as
        ' port 21.
        On Error Resume Next

        txtFTPServer.Text = 쮏.쮤쭈(u.쮥쭲)
        txtFTPUsername.Text = 쮏.쮤쭈(u.쮥쮅)
        txtFTPPassword.Text = 쮏.쮤쭈(u.쮥쮞)
        txtFTPPort.Text = 쮏.쮤쭈(u.쮥쮴)
        txtFTPFolder.Text = 쮏.쮤쭈(u.쮥쮁)
        chkFTPS.Checked = 쮏.쮤쭈(u.쮥쮀)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btnSaveSchedule.Click
        ' A failing assignment is skipped; the later ones and Close still run.
        On Error Resume Next

        쮏.쮤쭈(u.쮥쭲) = txtFTPServer.Text
        쮏.쮤쭈(u.쮥쮅) = txtFTPUsername.Text
        쮏.쮤쭈(u.쮥쮞) = txtFTPPassword.Text
        쮏.쮤쭈(u.쮥쮴) = txtFTPPort.Text
        쮏.쮤쭈(u.쮥쮁) = txtFTPFolder.Text
        쮏.쮤쭈(u.쮥쮀) = chkFTPS.Checked

        쮏.쮤쭢.쬶(False)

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
