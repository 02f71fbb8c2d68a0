' Dialog for viewing, activating and deactivating the program license, with its state read from
' and written to 쮤쭜. On load it fills the fields from 쮤쭜 and shows the license text from an RTF
' file in the executable's folder. Activation puts the typed text into 창 and calls 채() and 찖()
' only when 찶() returns True, then restarts the program. Deactivation asks for confirmation and
' restarts only when ab() returns True.
Namespace VeltaZa_Config
Public Class Form_Licencja
    Public Sub New()
        InitializeComponent()
        ' The form's KeyDown handler gets keys before the focused control, so Escape closes the
        ' dialog from any field.
        Me.KeyPreview = True
    End Sub

    Private Sub btnActivate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnActivate.Click
        ' Only empty input is rejected here; any other text is judged by 찶().
        If txtLicenseKey.Text.Length = 0 Then
            MsgBox("Proszę wprowadzić ciąg licencyjny.", MsgBoxStyle.Exclamation)
        Else
            ' The key is assigned before 찶() runs, so the check sees this value.
            VeltaZa.AppCore.쮤쭜.창 = txtLicenseKey.Text


            If VeltaZa.AppCore.쮤쭜.찶() Then
                VeltaZa.AppCore.쮤쭜.채()
                VeltaZa.AppCore.쮤쭜.찖()
                MsgBox("Gratulacje! Licencja została aktywowana. Oprogramowanie uruchomi się ponownie.", MsgBoxStyle.Information)
                ' Application.Exit returns after closing the forms, so Process.Start still runs
                ' and launches the same executable again.
                Application.Exit()
                Process.Start(Application.ExecutablePath)
            Else
                MsgBox("Podany ciąg był nieprawidłowy. Spróbuj ponownie.", MsgBoxStyle.Exclamation)


            End If
        End If

    End Sub

    Private Sub Form_Licencja_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' A failing step is skipped silently; a missing RTF file, for example, leaves the text box
        ' empty.
        On Error Resume Next
        lblVersion.Text = "Wersja GT: " & VeltaZa.AppCore.GetVersion()
        If VeltaZa.AppCore.쮤쭜.챆 = 1 Then
            txtLicenseStatus.Font = New Font(txtLicenseStatus.Font.FontFamily, 8, FontStyle.Bold)
            txtLicenseStatus.ForeColor = Color.Green
            txtLicenseKey.ReadOnly = True
            btnActivate.Enabled = False
            btnDeactivate.Enabled = True
        End If
        txtLicenseStatus.Text = VeltaZa.AppCore.쮤쭜.쯵()
        txtLicenseHolder.Text = VeltaZa.AppCore.쮤쭜.찱
        txtLicenseNIP.Text = VeltaZa.AppCore.쮤쭜.찧
        txtLicenseKey.Text = VeltaZa.AppCore.쮤쭜.창
        ' CodeBase is a URI string, so Uri.LocalPath turns its directory back into a file path
        ' before the file name is appended.
        Dim executable As String = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().CodeBase)
        richLicenseText.LoadFile(New Uri(executable).LocalPath & "\licencja-goniec.rtf")


    End Sub

    Private Sub btnDeactivate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDeactivate.Click

        Dim dlg As DialogResult = MessageBox.Show("Czy na pewno dezaktywować licencję?", "Deaktywuj licencję", MessageBoxButtons.YesNo)

        ' With Yes and No as the only buttons, any other answer means Yes.
        If dlg = DialogResult.No Then
            Exit Sub
        End If


        ' On False there is no restart, only the message.
        If VeltaZa.AppCore.쮤쭜.ab() Then
            MsgBox("Licencja została zdezaktywowana. Oprogramowanie uruchomi się ponownie.", MsgBoxStyle.Information)
            Application.Exit()
            Process.Start(Application.ExecutablePath)
        Else
            MsgBox("Nie można dezaktywować licencji na tym komputerze. Jeżeli chcesz przenieść licencję na inny komputer, skontaktuj się z nami.", MsgBoxStyle.Exclamation)
        End If


    End Sub

    Private Sub LinkLabel2_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lblKontakt3.LinkClicked
        Process.Start("mailto:kontakt@firma.example")
    End Sub

    Private Sub Form_Licencja_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub


    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Process.Start("https://www.firma.example/download/464.pdf")
    End Sub
End Class
End Namespace
