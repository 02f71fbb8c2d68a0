' Lets the user edit, test and save the SMTP mail settings kept in VeltaZa.AppCore.Settings. Load
' copies each stored setting into its control, and Save writes them back and persists them through
' Config.Save before closing. The test button builds and sends a real message with MimeKit and
' MailKit, using the values currently typed in the form rather than the saved ones. The one
' exception is the report recipient list, which the test reads from the stored ReportEmail
' setting.
Imports MimeKit
Imports MailKit.Net.Smtp
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security

Namespace HyperText
Public Class MailSettings
    ''' <summary>
    ''' Sends one test message and reports the outcome both in a message box and in the application
    ''' log.
    ''' </summary>
    Private Sub btnMailTest_Click(sender As Object, e As EventArgs) Handles btnMailTest.Click
        Dim validator As New 찰.MailValidator
        Dim recipients As New List(Of String)

        If txtMailUsername.Text.Length = 0 Or txtMailPassword.Text.Length = 0 Or txtMailPort.Text.Length = 0 Or txtMailServer.Text.Length = 0 Then
            MsgBox("Musisz określić serwer oraz dane do logowania w/w serwera.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If VeltaZa.AppCore.Settings(SettingKeys.ReportEmail).Length > 0 Then
            For Each address In VeltaZa.AppCore.Settings(SettingKeys.ReportEmail).Split({" "c, ";"c, ","c})
                If validator.IsEmail(address.Trim) Then recipients.Add(address.Trim)
            Next
        ElseIf recipients.Count = 0 AndAlso validator.IsEmail(txtMailAddress.Text) Then
            recipients.Add(txtMailAddress.Text)
        Else
            recipients.Add(txtMailUsername.Text)
        End If
        ' This can only happen when ReportEmail has text but none of its pieces pass validation.
        If recipients.Count = 0 Then
            MsgBox("Musisz podać email dodatkowego adresata!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        ' Assigned only inside Try, so if building the message fails first, client is still
        ' Nothing and the ?. in Finally skips disposal.
        Dim client As SmtpClient
        Try
            Dim app As New MimeMessage
            ' The display name comes from txtMailFrom, and the address falls back to the username
            ' when txtMailAddress is not a valid email. The MDN header below uses the same
            ' fallback.
            app.From.Add(New MailboxAddress(txtMailFrom.Text, If(validator.IsEmail(txtMailAddress.Text), txtMailAddress.Text, txtMailUsername.Text)))
            For Each s In recipients
                app.To.Add(MailboxAddress.Parse(s.Trim))
            Next
            If txtMailRespondTo.Text.Length > 0 AndAlso validator.IsEmail(txtMailRespondTo.Text) Then app.ReplyTo.Add(MailboxAddress.Parse(txtMailRespondTo.Text))
            If txtMailCC.Text.Length > 0 Then
                For Each s In txtMailCC.Text.Split({" "c, ";"c, ","c})
                    If validator.IsEmail(s.Trim) Then app.Cc.Add(MailboxAddress.Parse(s.Trim))
                Next
            End If
            If chkRequireMDN.Checked Then app.Headers(MimeKit.HeaderId.DispositionNotificationTo) = MailboxAddress.Parse(If(validator.IsEmail(txtMailAddress.Text), txtMailAddress.Text, txtMailUsername.Text)).ToString
            app.Subject = "Gonieci - Test ustawień serwera"
            Dim builder As New BodyBuilder With {.HtmlBody = "<h2 style=""color: #e44c65; font-size: 2em;"">Test działania pocztowych ustawień serwera dla serwera Gonieci GT.</h2>" + txtMailFrom.Text + "<p style=""font-size:2em;"">Gonieci</p>"}
            app.Body = builder.ToMessageBody

            ' Index 0 leaves the MimeKit defaults, index 1 sets the lowest priority, and any
            ' higher index sets the highest.
            If cmbMailPriority.SelectedIndex > 0 Then
                app.Priority = IIf(cmbMailPriority.SelectedIndex = 1, MessagePriority.NonUrgent, MessagePriority.Urgent)
                app.XPriority = IIf(cmbMailPriority.SelectedIndex = 1, XMessagePriority.Lowest, XMessagePriority.Highest)
            End If

            ' A DSN-capable client is chosen only when delivery status notifications are
            ' requested. Both branches assign client, so the later calls always have an instance.
            If chkRequireDSN.Checked Then
                client = New 찰.DsnSmtpClient
            Else
                client = New SmtpClient
            End If

            ' The certificate is accepted only when the SSL check reports no policy errors at all.
            client.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(Function(server, certificate, chain, errors) errors = SslPolicyErrors.None)

            ' The encryption value uses the keys built in Load: 0 gives None, 1 gives StartTls,
            ' and 2 (or any other positive value) gives SslOnConnect. A non-numeric port makes
            ' CInt throw, and the general Catch reports it.
            client.Connect(txtMailServer.Text, CInt(txtMailPort.Text), If(cmbMailEncryption.SelectedValue > 0, If(cmbMailEncryption.SelectedValue = 1, MailKit.Security.SecureSocketOptions.StartTls, MailKit.Security.SecureSocketOptions.SslOnConnect), MailKit.Security.SecureSocketOptions.None))
            ' The calls must run in this order: Connect, then Authenticate, then Send.
            ' Disconnect(True) closes the session politely before the client is disposed.
            client.Authenticate(txtMailUsername.Text, txtMailPassword.Text)
            client.Send(app)
            client.Disconnect(True)
            MsgBox("Email testowy został wysłany pomyślnie!", MsgBoxStyle.Information)
            VeltaZa.AppCore.WriteLog("Wysłano testowy email do: " & String.Join(", ", recipients) & ".")
        Catch ex As MailKit.Security.AuthenticationException
            MsgBox("Nieprawidłowe dane uwierzytelnienia pocztowego.", MsgBoxStyle.Critical)
            VeltaZa.AppCore.WriteLog("Błąd uwierzytelnienia podczas testu poczty: " & ex.ToString)
        Catch ex As MailKit.Security.SslHandshakeException
            MsgBox("Serwer SMTP odrzucił próbę połączenia. Należy przejrzeć certyfikat serwera oraz port połączenia.", MsgBoxStyle.Critical)
            VeltaZa.AppCore.WriteLog("Błąd połączenia SSL podczas testu poczty: " & ex.ToString)
        Catch ex As Exception
            MsgBox("Wystąpił wyjątek w procesie wysyłania emailu, szczegóły: " & ex.Message, MsgBoxStyle.Critical)
            VeltaZa.AppCore.WriteLog("Błąd wysyłania testowego emaila: " & ex.ToString)
        Finally
            client?.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Procedura zaczytania obecnego Emaila do okna dialogowego
    ''' </summary>
    Private Sub MailSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Any setting that fails to convert or assign is skipped, and loading continues with the
        ' next line. That control keeps its designer default.
        On Error Resume Next

        Dim encryptions As New Dictionary(Of Integer, String)
        encryptions.Add(0, "Żadne")
        encryptions.Add(1, "TLS")
        encryptions.Add(2, "SSL")
        ' The data source has to be bound before SelectedValue is set on the next lines, so the
        ' stored number can match one of the Key values.
        cmbMailEncryption.DataSource = New BindingSource(encryptions, Nothing)
        cmbMailEncryption.ValueMember = "Key"
        cmbMailEncryption.DisplayMember = "Value"
        txtMailServer.Text = VeltaZa.AppCore.Settings(SettingKeys.MailServer)
        txtMailPort.Text = VeltaZa.AppCore.Settings(SettingKeys.MailPort)
        txtMailUsername.Text = VeltaZa.AppCore.Settings(SettingKeys.MailUsername)
        txtMailPassword.Text = VeltaZa.AppCore.Settings(SettingKeys.MailPassword)
        txtMailFrom.Text = VeltaZa.AppCore.Settings(SettingKeys.MailFrom)
        cmbMailEncryption.SelectedValue = CInt(VeltaZa.AppCore.Settings(SettingKeys.MailEncryption))
        ' The priority is stored as a combo index, so its meaning depends on the order of the
        ' items in cmbMailPriority.
        cmbMailPriority.SelectedIndex = VeltaZa.AppCore.Settings(SettingKeys.MailPriority)
        txtMailAddress.Text = VeltaZa.AppCore.Settings(SettingKeys.MailAddress)
        txtMailRespondTo.Text = VeltaZa.AppCore.Settings(SettingKeys.MailRespondTo)
        txtMailCC.Text = VeltaZa.AppCore.Settings(SettingKeys.MailCC)
        chkRequireDSN.Checked = VeltaZa.AppCore.Settings(SettingKeys.RequireDSN)
        chkRequireMDN.Checked = VeltaZa.AppCore.Settings(SettingKeys.RequireMDN)
        numMailInterval.Value = VeltaZa.AppCore.Settings(SettingKeys.MailInterval)
        numMailLimit.Value = VeltaZa.AppCore.Settings(SettingKeys.MailLimit)
        chkMailInterval.Checked = VeltaZa.AppCore.Settings(SettingKeys.MailIntervalEnabled)
        chkMailLimit.Checked = VeltaZa.AppCore.Settings(SettingKeys.MailLimitEnabled)
        txtReportEmail.Text = VeltaZa.AppCore.Settings(SettingKeys.ReportEmail)
    End Sub


    ''' <summary>
    ''' Procedura zapisania nowych ustawień poczty
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' Writes every control back to the same key that Load read it from, so the two lists must
        ' stay in step when a setting is added.
        VeltaZa.AppCore.Settings(SettingKeys.MailServer) = txtMailServer.Text
        VeltaZa.AppCore.Settings(SettingKeys.MailUsername) = txtMailUsername.Text
        VeltaZa.AppCore.Settings(SettingKeys.MailPassword) = txtMailPassword.Text
        VeltaZa.AppCore.Settings(SettingKeys.MailFrom) = txtMailFrom.Text
        VeltaZa.AppCore.Settings(SettingKeys.MailEncryption) = cmbMailEncryption.SelectedValue
        VeltaZa.AppCore.Settings(SettingKeys.MailPort) = txtMailPort.Text
        VeltaZa.AppCore.Settings(SettingKeys.MailPriority) = cmbMailPriority.SelectedIndex
        VeltaZa.AppCore.Settings(SettingKeys.MailAddress) = txtMailAddress.Text
        VeltaZa.AppCore.Settings(SettingKeys.MailRespondTo) = txtMailRespondTo.Text
        VeltaZa.AppCore.Settings(SettingKeys.MailCC) = txtMailCC.Text
        VeltaZa.AppCore.Settings(SettingKeys.RequireDSN) = chkRequireDSN.Checked
        VeltaZa.AppCore.Settings(SettingKeys.RequireMDN) = chkRequireMDN.Checked
        VeltaZa.AppCore.Settings(SettingKeys.MailLimitEnabled) = chkMailLimit.Checked
        VeltaZa.AppCore.Settings(SettingKeys.MailIntervalEnabled) = chkMailInterval.Checked
        VeltaZa.AppCore.Settings(SettingKeys.MailInterval) = numMailInterval.Value
        VeltaZa.AppCore.Settings(SettingKeys.MailLimit) = numMailLimit.Value
        VeltaZa.AppCore.Settings(SettingKeys.ReportEmail) = txtReportEmail.Text
        ' The settings dictionary is only changed in memory until this call persists it. The form
        ' is closed only after saving.
        VeltaZa.AppCore.Config.Save(False)
        Me.Close()
    End Sub


    ''' <summary>
    ''' Procedura sprawdzania przycisków naciśniętych przez użytkownika
    ''' </summary>
    Private Sub MailSettings_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' Escape closes the form without writing anything, just like Cancel.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    ''' <summary>
    ''' Discards all edits, because settings are written only by btnSave_Click.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
End Namespace
