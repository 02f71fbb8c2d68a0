Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Xunit
Imports VeltaZa

''' <summary>The dialogs of the main window's menus and actions: mail settings, licence, issue report, print-template rules, recipient prompt.</summary>
Public Class DialogJobs
    ''' <summary>Takes one SMTP session on 127.0.0.1, accepts the login and the message, and keeps the message's lines.</summary>
    Private Shared Function OneMail(listener As TcpListener) As Threading.Tasks.Task(Of String)
        ' Runs the fake server on a pool thread so the window thread can drive the dialog in the
        ' meantime. The task ends only on QUIT or when the client closes the connection, because a
        ' Nothing line is read as QUIT.
        Return Threading.Tasks.Task.Run(Function()
                                             Using client As TcpClient = listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                                                 ' AutoFlush sends each reply as soon as it is
                                                 ' written, so the client never waits on buffered
                                                 ' text. SMTP lines end in CR LF, which is why
                                                 ' NewLine is set to that.
                                                 Dim reader As New StreamReader(stream), writer As New StreamWriter(stream) With {.AutoFlush = True, .NewLine = vbCrLf}
                                                 Dim mail As New Text.StringBuilder()
                                                 ' The greeting has to come first, because the client
                                                 ' reads a 220 reply before it sends EHLO.
                                                 writer.WriteLine("220 localhost")
                                                 Do
                                                     Dim line As String = reader.ReadLine()
                                                     ' Only the first word decides the reply,
                                                     ' upper-cased. For example, "mail FROM:<x>" becomes
                                                     ' "MAIL", which falls to Case Else and gets 250.
                                                     Select Case If(line, "QUIT").Split(" "c)(0).ToUpperInvariant()
                                                         ' The reply is two lines: "250-" marks a
                                                         ' continuation and "250 " ends it. The client reads
                                                         ' AUTH PLAIN from the last line and logs in with the
                                                         ' typed credentials.
                                                         Case "EHLO" : writer.WriteLine("250-localhost" & vbCrLf & "250 AUTH PLAIN")
                                                         ' Any credentials are accepted, so the test depends
                                                         ' only on what the dialog sends.
                                                         Case "AUTH" : writer.WriteLine("235 ok")
                                                         Case "DATA"
                                                             writer.WriteLine("354 go on")
                                                             Do
                                                                 line = reader.ReadLine()
                                                                 ' The data ends at a line holding only "." or at a
                                                                 ' closed connection. Other lines are kept exactly as
                                                                 ' read, so a dot-stuffed ".." line keeps both dots.
                                                                 If line Is Nothing OrElse line = "." Then Exit Do
                                                                 mail.AppendLine(line)
                                                             Loop
                                                             writer.WriteLine("250 ok")
                                                         ' Returning inside the Using block disposes the
                                                         ' client and its stream. The text collected during
                                                         ' DATA becomes the task's result.
                                                         Case "QUIT" : writer.WriteLine("221 bye") : Return mail.ToString()
                                                         ' MAIL, RCPT and any other command get a plain
                                                         ' success, so the client goes on to DATA.
                                                         Case Else : writer.WriteLine("250 ok")
                                                     End Select
                                                 Loop
                                             End Using
                                         End Function)
    End Function

    <Fact>
    Public Sub MailSettingsShowSaveAndTheTestMailRefusesEmptyFieldsAndOtherwiseSends()
        ' Port 0 lets the system choose a free port. The real port is read back from LocalEndpoint
        ' when the dialog is filled in.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        ' The accept is started before the dialog opens, so the test mail finds a waiting server.
        Dim received = OneMail(listener)
        UI.Run(Sub(form)
                   ' The server is set before the menu click so that the dialog shows it on
                   ' opening, which the first assertion in the answer checks.
                   AppCore.Settings(a.SettingKeys.MailServer) = "127.0.0.1"
                   form.UstawieniaEmailToolStripMenuItem.PerformClick()
               End Sub, UI.Dialog(Sub(f)
                                      Dim dialog As HyperText.MailSettings = CType(f, HyperText.MailSettings)
                                      Assert.Equal("127.0.0.1", dialog.txtMailServer.Text)
                                      ' At this point only the server is filled in. This click
                                      ' gives the refusal, the first of the two expected messages.
                                      dialog.btnMailTest.PerformClick()
                                      dialog.txtMailPort.Text = CType(listener.LocalEndpoint, IPEndPoint).Port.ToString()
                                      dialog.txtMailUsername.Text = "login@example.test"
                                      dialog.txtMailPassword.Text = "secret"
                                      dialog.txtMailAddress.Text = "office@example.test"
                                      ' With port, login and address filled in, the mail goes to
                                      ' the fake server. Its box is closed by the answering timer
                                      ' because no DialogResult answers are queued.
                                      dialog.btnMailTest.PerformClick()
                                      dialog.btnSave.PerformClick()
                                  End Sub))
        ' Stopping the listener ends only the accept. received.Result below still blocks until the
        ' session task has returned its text.
        listener.Stop()
        Assert.Equal({"Musisz określić serwer oraz dane do logowania w/w serwera.", "Email testowy został wysłany pomyślnie!"}, UI.Messages)
        ' The address check's pattern is a hidden value that no address passes: the login is the sender and the recipient.
        Assert.Contains("To: login@example.test", received.Result)
        ' The settings file holds one key=value per line, so the saved login must match a whole
        ' line.
        Assert.Contains(a.SettingKeys.MailUsername & "=login@example.test", File.ReadAllLines(찰.RunSession.SettingsFile(AppCore.Profiles.ProfileName)))
    End Sub

    <Fact>
    Public Sub LicenceShowsTheUnlicensedStateAndRefusesEveryKeyAndTheDeactivation()
        ' Both values are set inside the action, which runs on the window thread, and are read
        ' after Run has returned.
        Dim log As String = Nothing, before As Integer
        UI.Run(Sub(form)
                   ' The run log is the profile's that the window has loaded.
                   log = AppCore.Profiles.RunLogPath
                   before = UI.LogEntries(log)
                   form.LicencjaToolStripMenuItem.PerformClick()
               End Sub,
               UI.Dialog(Sub(f)
                             Dim dialog As VeltaZa_Config.Form_Licencja = CType(f, VeltaZa_Config.Form_Licencja)
                             Assert.Equal(찰.a.l.찀, dialog.txtLicenseStatus.Text)
                             Assert.Equal("Wersja GT: " & CStr(AppCore.GetVersion()), dialog.lblVersion.Text)
                             Assert.False(dialog.btnDeactivate.Enabled)
                             dialog.txtLicenseKey.Text = ""
                             ' An empty key gives the first message.
                             dialog.btnActivate.PerformClick()
                             dialog.txtLicenseKey.Text = "AAAA-BBBB-CCCC"
                             ' A key of the wrong shape gives the second message.
                             dialog.btnActivate.PerformClick()
                             ' The button stays disabled while unlicensed; its handler is run as it stands.
                             UI.Press(dialog.btnDeactivate)
                             f.Close()
                         End Sub), DialogResult.OK, DialogResult.OK, DialogResult.Yes, DialogResult.OK)
        Assert.Equal({"Proszę wprowadzić ciąg licencyjny.", "Podany ciąg był nieprawidłowy. Spróbuj ponownie.", "Czy na pewno dezaktywować licencję?",
                      "Nie można dezaktywować licencji na tym komputerze. Jeżeli chcesz przenieść licencję na inny komputer, skontaktuj się z nami."}, UI.Messages)
        ' The sender's licence class logs each failed request, activation and deactivation, into the profile's run log.
        Assert.Equal(before + 2, UI.LogEntries(log))
        Assert.False(CBool(AppCore.쮤쭜.쯿()))
    End Sub

    <Fact>
    Public Sub IssueReportRefusesEmptyFieldsAndPostsAFullFormToTheHiddenAddress()
        ' The help topics item opens the issue-report dialog that the answer below drives.
        UI.Run(Sub(form) form.TematyPomocyToolStripMenuItem.PerformClick(),
               UI.Dialog(Sub(f)
                             Dim dialog As VeltaZa_Config.WebsiteIssues = CType(f, VeltaZa_Config.WebsiteIssues)
                             ' Sending with every field empty gives the missing-fields message.
                             dialog.btnSendRequest.PerformClick()
                             dialog.txtName.Text = "Jan"
                             dialog.txtEmail.Text = "jan@example.test"
                             dialog.txtPhone.Text = "123"
                             dialog.txtMessage.Text = "Nie działa wysyłka."
                             ' With every field filled the post fails here, and its message starts
                             ' with the fixed error text followed by more text.
                             dialog.btnSendRequest.PerformClick()
                             f.Close()
                         End Sub))
        ' Exactly two messages means no other box opened on either click.
        Assert.Equal(2, UI.Messages.Count)
        Assert.Equal(AppGlobals.Texts.MissingFieldsMessage, UI.Messages(0))
        Assert.StartsWith(AppGlobals.Texts.ErrorMessage, UI.Messages(1))
    End Sub

    <Fact>
    Public Sub PrintTemplateRulesListEmptyEditAndDeleteNeedARuleAndAddOpensTheEditorWhoseSaveEndsAtTheHiddenConnectionString()
        ' There are two dialog answers. The first goes to the rule list. The second goes to the
        ' editor that btnAdd opens from inside the first answer, while the list stays out of the
        ' timer's reach in the answering set.
        UI.Run(Sub(form) form.RegułyWzorcówWydrukówToolStripMenuItem.PerformClick(),
               UI.Dialog(Sub(f)
                             Dim list As Rules.MessageRulesForm = CType(f, Rules.MessageRulesForm)
                             Assert.Equal(0, list.grid.Rows.Count)
                             list.btnEdit.PerformClick()
                             list.btnDelete.PerformClick()
                             ' The editor opens modally here, so the list's answer resumes only
                             ' after the editor's answer has closed it.
                             list.btnAdd.PerformClick()
                             f.Close()
                         End Sub),
               UI.Dialog(Sub(f)
                             Assert.IsType(Of VeltaZa_Config.EditBankAccountForm)(f)
                             ' The country list holds one entry more than ChannelNames; four
                             ' channel names, for example, give five items.
                             Assert.Equal(1 + Rules.Contacts.ChannelNames.Count, CType(f.Controls.Find("cbCountry", True)(0), ComboBox).Items.Count)
                             Assert.Equal(3, CType(f.Controls.Find("cbDocType", True)(0), ComboBox).Items.Count)
                             ' The connection string is made of hidden pieces: it is refused before any connection.
                             Dim failure = Assert.Throws(Of ArgumentException)(Sub() CType(f.Controls.Find("btnSave", True)(0), Button).PerformClick())
                             ' The stack trace shows that the failure came through the rule
                             ' insert, not from building the form.
                             Assert.Contains("MessageRule.Insert", failure.StackTrace)
                             f.Close()
                         End Sub))
    End Sub

    <Fact>
    Public Sub DesignatedAddressPromptEndsAtTheHiddenConnectionString()
        UI.Run(Sub(form)
                   form.dgDokumenty.Rows.Clear()
                   ' With no row there is nothing to send: the menu item does nothing.
                   form.menuSendToDesignetedEmail.PerformClick()
                   ' One unticked row with the value "7" in its second cell is added and selected,
                   ' so the menu item has a document to act on.
                   form.dgDokumenty.Rows.Add(False, "7")
                   form.dgDokumenty.Rows(0).Selected = True
                   Dim failure = Assert.Throws(Of ArgumentException)(Sub() form.menuSendToDesignetedEmail.PerformClick())
                   ' The exception comes out of the prompt's code, which shows the prompt was
                   ' reached before the failure.
                   Assert.Contains("ViewEmailPrompt", failure.StackTrace)
                   form.dgDokumenty.Rows.Clear()
               End Sub)
    End Sub
End Class
