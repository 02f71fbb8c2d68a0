' Shows a topmost progress window whose interrupt button, after a Yes confirmation, asks one of
' FormMain's two background workers to cancel, chosen by RunKind. Load enables the button only
' when RunKind differs from its default value.
Namespace VeltaZa
Public Class ProgressForm

    ''' <summary>
    ''' The default is the value that disables the interrupt button.
    ''' </summary>
    Public RunKind As String = a.u.쮯()

    Private Sub Form_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        TopMost = True
        ' Set RunKind before showing the form; Load reads it once, so later changes leave the button as
        ' is.
        If RunKind = a.u.쮯() Then
            btnInterrupt.Enabled = False
        Else
            btnInterrupt.Enabled = True
        End If
    End Sub

    Private Sub btnInterrupt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnInterrupt.Click
        ' And evaluates both operands, so the confirmation always appears; with the default
        ' RunKind, Yes changes nothing.
        If MessageBox.Show(a.u.쮮쭂(), a.u.쭡쮴(), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes And RunKind <> a.u.쮯() Then
            If RunKind = a.u.쭇쭶() Then
                My.Forms.FormMain.bgSendNow.CancelAsync()
            ElseIf RunKind = a.u.쭇쮢() Then
                My.Forms.FormMain.bgSendSelected.CancelAsync()
            End If
            ' CancelAsync only requests cancellation, so the button is disabled and the label
            ' updated to block repeated requests.
            btnInterrupt.Enabled = False
            lblCurrent.Text = a.u.쮮쮧()
        End If
    End Sub

    Private Sub Form_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles MyBase.Paint
        ' Outlines the client area in gray on every repaint.
        ControlPaint.DrawBorder(e.Graphics, Me.ClientRectangle, Color.Gray, ButtonBorderStyle.Solid)
    End Sub

End Class
End Namespace
