Namespace 쬶
Public Class 쮯

    Public 쬹쮳 As String = a.u.쮯()

    Private Sub Form_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        TopMost = True
        ' Set 쬹쮳 before showing the form; Load reads it once, so later changes leave the button as
        ' is.
        If 쬹쮳 = a.u.쮯() Then
            btnInterrupt.Enabled = False
        Else
            btnInterrupt.Enabled = True
        End If
    End Sub

    Private Sub btnInterrupt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnInterrupt.Click
        If MessageBox.Show(a.u.쮮쭂(), a.u.쭡쮴(), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes And 쬹쮳 <> a.u.쮯() Then
            If 쬹쮳 = a.u.쭇쭶() Then
                My.Forms.o.bgSendNow.CancelAsync()
            ElseIf 쬹쮳 = a.u.쭇쮢() Then
                My.Forms.o.bgSendSelected.CancelAsync()
            End If
            btnInterrupt.Enabled = False
            lblDescription.Text = a.u.쮮쮧()
        End If
    End Sub

    Private Sub Form_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles MyBase.Paint
        ' The form has no border style, so this paints a gray outline.
        ControlPaint.DrawBorder(e.Graphics, Me.ClientRectangle, Color.Gray, ButtonBorderStyle.Solid)
    End Sub

End Class
End Namespace
