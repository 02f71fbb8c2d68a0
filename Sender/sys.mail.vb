' Builds HTML mail with MimeKit and sends it over SMTP with MailKit, either as a single message or
' as a report assembled from collected sections. Send and SendReport follow the same path: pick a
' sender address checked by MailValidator, add recipients by splitting address lists on spaces,
' semicolons and commas, build the body with BodyBuilder, then connect, authenticate, send and
' disconnect. BeginSection and EndSection append lines to the shared Report list, and SendReport
' joins those lines into a template file; nothing in this class clears the list. DsnSmtpClient
' replaces the plain client when a configuration flag is set.
Imports MailKit.Net.Smtp
Imports MailKit.Security
Imports System.Net.Security
Imports System.Text.RegularExpressions
Imports MailKit
Imports MimeKit

Public Class Mailer
    ''' <summary>
    ''' Shared by all callers; SendReport joins the entries in the order they were added.
    ''' </summary>
    Public Shared Report As New List(Of String)
    ''' <summary>
    ''' Returns a two-element array rather than a Boolean, and the first element differs between
    ''' success and failure. Exceptions raised inside the Try are logged, not rethrown.
    ''' </summary>
    Public Shared Function Send(toAddress As String,
                              unused As String,
                              subject As String,
                              body As String,
                              attachments As List(Of String)) As Object
        ' Starts as the failure value, so any path that does not reach the end of the Try reports
        ' failure.
        Dim at = {쯥.챂, 쯥.찾}
        Dim arElse As String
        Dim validator As New MailValidator
        ' The sender falls back to the login address when the preferred address is empty or fails
        ' validation.
        If validator.IsEmail(Config.Item(쯥.챝찫)) Then
            arElse = Config.Item(쯥.챝찫)
        Else
            arElse = Config.Item(쯥.챝찉)
        End If

        Dim message As New MimeMessage
        Dim client As SmtpClient
        Try
            message.From.Add(New MailboxAddress(Config.Item(쯥.챝찆), arElse))
            ' When this flag or DemoMode is set, toAddress is ignored. Mail goes to the configured
            ' list, or failing that to the preferred sender or login address.
            If Config.Item(쯥.챝찱) Or DemoMode Then
                If Config.Item(쯥.챝쯶).Length > 0 Then
                    For Each address As String In Config.Item(쯥.챝쯶).Split({" "c, ";"c,
                                                                    ","c})
                        If validator.IsEmail(address.Trim) Then
                            message.To.Add(MailboxAddress.Parse(address.Trim))
                        End If

                    Next
                Else
                    If Config.Item(쯥.챝찫).Length > 0 Then
                        message.To.Add(MailboxAddress.Parse(Config.Item(쯥.챝찫)))
                    Else
                        message.To.Add(MailboxAddress.Parse(Config.Item(쯥.챝찉)))
                    End If
                End If
            Else
                ' When Teksty.Contains matches, the address is split like a list. Otherwise it is
                ' parsed whole, and MailboxAddress.Parse throws on a malformed address, which the
                ' generic Catch logs.
                If Teksty.Contains(toAddress, {쯥.챝찛, 쯥.찏, 쯥.영}) Then
                    For Each address As String In toAddress.Split({" "c, ";"c,
                                                    ","c})
                        If validator.IsEmail(address.Trim) Then
                            message.To.Add(MailboxAddress.Parse(address.Trim))
                        End If
                    Next
                Else
                    message.To.Add(MailboxAddress.Parse(toAddress))
                End If
            End If

            ' An invalid reply-to value is skipped without any log entry.
            If Config.Item(쯥.챝쯸).Length > 0 Then
                If validator.IsEmail(Config.Item(쯥.챝쯸)) Then
                    message.ReplyTo.Add(MailboxAddress.Parse(Config.Item(쯥.챝쯸)))
                End If
            End If
            If Config.Item(쯥.챝차).Length > 0 Then
                If Config.Item(쯥.챝차).Length > 0 Then
                    For Each address As String In Config.Item(쯥.챝차).Split({" "c, ";"c,
                                                                    ","c})
                        If validator.IsEmail(address.Trim) Then
                            message.Cc.Add(MailboxAddress.Parse(address.Trim))
                        End If

                    Next
                End If
            End If
            ' Adds a read-receipt request that points back to the sender address.
            If Config.Item(쯥.챝챆) Then
                message.Headers(MimeKit.HeaderId.DispositionNotificationTo) = MailboxAddress.Parse(arElse).ToString
            End If
            Dim builder = New BodyBuilder
            builder.HtmlBody = body

            ' Each path is read as a file; a missing file throws and the message is not sent.
            For Each attachmentPath As String In attachments
                builder.Attachments.Add(attachmentPath)
            Next
            message.Body = builder.ToMessageBody

            message.Subject = subject
            ' A value of 1 maps to low priority, any value above 1 to urgent, and 0 or less leaves
            ' the defaults. For example, 2 gives Urgent with X-Priority Highest.
            If Config.Item(쯥.챝찂) > 0 Then
                message.Priority = IIf(Config.Item(쯥.챝찂) = 1, MessagePriority.NonUrgent, MessagePriority.Urgent)
                message.XPriority = IIf(Config.Item(쯥.챝찂) = 1, XMessagePriority.Lowest, XMessagePriority.Highest)
            End If

            ' Send
            If Config.Item(쯥.챝찪) Then
                ' The subclass asks the server for delivery status notifications on every
                ' recipient.
                client = New DsnSmtpClient()
            Else
                client = New SmtpClient()
            End If
            ' The server certificate is accepted only when validation reported no errors.
            client.ServerCertificateValidationCallback =
                    Function(sender, certificate, chain, errors) errors = SslPolicyErrors.None
            ' A security value of 1 selects STARTTLS, any other positive value TLS from the start,
            ' and 0 or below no encryption. For example, 2 uses SslOnConnect.
            client.Connect(Config.Item(쯥.챝찯),
                               CInt(Config.Item(쯥.챝챑)), If(Config.Item(쯥.챝쯩) > 0,
                                                   If(Config.Item(쯥.챝쯩) = 1, SecureSocketOptions.StartTls, SecureSocketOptions.SslOnConnect),
                                                   SecureSocketOptions.None))
            client.Authenticate(Config.Item(쯥.챝찉), Config.Item(쯥.챝쯪))
            client.Send(message)
            client.Disconnect(True)
            Log(쯥.챝찎 & toAddress & 쯥.챝쯨)
            ' Reached only after Disconnect returns, so the success value means the server
            ' accepted the message.
            at = {쯥.성, 쯥.찾}
        Catch x As AuthenticationException
            ' Authentication and TLS handshake failures each get their own log entry; any other
            ' exception logs its message.
            Log(쯥.챝찲)
            at = {쯥.챂, 쯥.찾}
        Catch x As SslHandshakeException
            Log(쯥.챝챕)
            at = {쯥.챂, 쯥.찾}
        Catch ex As Exception
            Log(쯥.챝찷 & ex.Message)
            at = {쯥.챂, 쯥.찾}
        Finally
            ' client is still Nothing if an exception occurs before it is created, hence the
            ' null-conditional Dispose.
            client?.Dispose()
        End Try
        Return at
    End Function
    ''' <summary>
    ''' Call this before EndSection so the joined report gets matching opening and closing lines.
    ''' </summary>
    Public Shared Sub BeginSection(text As String)
        Report.Add(쯥.챝챍 & text & 쯥.챝찁)
    End Sub
    Public Shared Sub EndSection()
        Report.Add(쯥.챝찓)
    End Sub
    ''' <summary>
    ''' Returns False without sending when no report recipient list is configured. Unlike Send, it
    ''' ignores demo mode and always uses that list.
    ''' </summary>
    Public Shared Function SendReport() As Object
        Dim validator = New MailValidator
        If Config.Item(쯥.챝쯶).Length = 0 Then
            Log(쯥.챝찈)
            Return False
        End If
        Dim fromAddress As String
        If validator.IsEmail(Config.Item(쯥.챝찫)) Then
            fromAddress = Config.Item(쯥.챝찫)
        Else
            fromAddress = Config.Item(쯥.챝찉)
        End If
        Dim templatecontents As String = String.Empty
        ' The template is read before the Try, so a missing or unreadable file throws to the
        ' caller instead of returning False.
        templatecontents = My.Computer.FileSystem.OpenTextFileReader(New Uri(Session.ProfileFolder & 쯥.챝챖).LocalPath).ReadToEnd
        ' Every Report line is joined with a separator and put in place of the placeholder.
        templatecontents = templatecontents.Replace(쯥.챝찾, String.Join(쯥.찾, Report))
        Dim client As SmtpClient
        Try
            Dim message As New MimeMessage
            message.From.Add(New MailboxAddress(Config.Item(쯥.챝찆), fromAddress))


            For Each address As String In Config.Item(쯥.챝쯶).Split({" "c, ";"c,
                                                                    ","c})
                If validator.IsEmail(address.Trim) Then
                    message.To.Add(MailboxAddress.Parse(address.Trim))
                End If

            Next

            Dim builder = New BodyBuilder
            builder.HtmlBody = templatecontents
            message.Body = builder.ToMessageBody

            message.Subject = 쯥.챝챘

            ' Send
            If Config.Item(쯥.챝찪) Then
                client = New DsnSmtpClient()
            Else
                client = New SmtpClient()
            End If
            client.ServerCertificateValidationCallback =
                    Function(sender, certificate, chain, errors) errors = SslPolicyErrors.None
            client.Connect(Config.Item(쯥.챝찯),
                               CInt(Config.Item(쯥.챝챑)), If(Config.Item(쯥.챝쯩) > 0,
                                                   If(Config.Item(쯥.챝쯩) = 1, SecureSocketOptions.StartTls, SecureSocketOptions.SslOnConnect),
                                                   SecureSocketOptions.None))
            client.Authenticate(Config.Item(쯥.챝찉), Config.Item(쯥.챝쯪))
            client.Send(message)
            client.Disconnect(True)
            Log(쯥.챝찅)
            Return True
        Catch x As AuthenticationException
            Log(쯥.챝찘)
        Catch x As SslHandshakeException
            Log(쯥.챝찣)
        Catch ex As Exception
            Log(쯥.챝쯧 & ex.Message)
        Finally
            client?.Dispose()
        End Try
        Return False
    End Function
End Class

Public Class DsnSmtpClient
    Inherits SmtpClient

    ''' <summary>
    ''' Requests failure, delay and success notifications for every recipient of every message.
    ''' </summary>
    Protected Overrides Function GetDeliveryStatusNotifications(
            message As MimeMessage,
            mailbox As MailboxAddress) As DeliveryStatusNotification?
        Return DeliveryStatusNotification.Failure Or DeliveryStatusNotification.Delay Or DeliveryStatusNotification.Success
    End Function
End Class

''' <summary>
''' Checks an address in two regex passes, each with a timeout. The first rewrites the domain to its
''' ASCII form, and the second matches the result against the address pattern.
''' </summary>
Public Class MailValidator
    ''' <summary>
    ''' Set by MapDomain during Regex.Replace and reset at the start of each IsEmail call, so an
    ''' earlier failure does not carry over.
    ''' </summary>
    Dim invalidDomain As Boolean = False
    Public Function IsEmail(address As String) As Boolean
        invalidDomain = False
        If String.IsNullOrEmpty(address) Then
            Return False
        End If

        Try
            address = Regex.Replace(address, 쯥.챝참, AddressOf MapDomain, RegexOptions.None,
                                    TimeSpan.FromMilliseconds(200))
        Catch e As RegexMatchTimeoutException
            ' A timeout counts as an invalid address.
            Return False
        End Try

        ' A domain that IdnMapping rejected makes the address invalid even though Replace itself
        ' succeeded.
        If invalidDomain Then
            Return False
        End If
        Try
            Return Regex.IsMatch(address, 쯥.챝챜,
                                 RegexOptions.IgnoreCase,
                                 TimeSpan.FromMilliseconds(250))
        Catch e As RegexMatchTimeoutException
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns group 1 followed by the ASCII form of group 2. For example, a group 2 of
    ''' "bücher.example" becomes "xn--bcher-kva.example". Any matched text outside the two groups is
    ''' dropped.
    ''' </summary>
    Private Function MapDomain(found As System.Text.RegularExpressions.Match) As String
        Dim domainName As String = found.Groups(2).Value
        Dim mapping As New System.Globalization.IdnMapping
        Try
            domainName = mapping.GetAscii(domainName)
        Catch ex As Exception
            invalidDomain = True
        End Try
        Return found.Groups(1).Value + domainName
    End Function

End Class
