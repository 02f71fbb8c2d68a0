' Collects a support request from the form's text boxes and posts it as multipart form data to
' Texts.RequestUrl, optionally with a zip of three profile files. When the checkbox is ticked, the
' files are copied into a temporary folder, zipped to a temporary file, and the folder is removed
' before the upload. The server's reply decides the outcome: only an exact match with
' Texts.SuccessResponse counts as sent and disposes the form.
Imports System.IO
Imports System.IO.Compression
Imports System.Net.Http
Imports Localization

Namespace VeltaZa_Config
Public Class WebsiteIssues

    Private Async Sub btnSendRequest_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSendRequest.Click
        ' All four fields must be non-empty, but whitespace-only input still passes because only
        ' the length is checked.
        If txtName.Text.Length = 0 Or txtEmail.Text.Length = 0 Or txtPhone.Text.Length = 0 Or txtMessage.Text.Length = 0 Then
            MsgBox(Texts.MissingFieldsMessage, MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' The cursor is reset after the Try block, so it is restored even when an exception is
        ' caught.
        Me.Cursor = Cursors.WaitCursor

        Try

            ' The random names are appended straight to GetTempPath, which ends with a separator,
            ' giving paths directly under the temp folder.
            Dim tempFolderName As String = Path.GetRandomFileName()
            Dim zipFileName As String = Path.GetRandomFileName()

            If chkAttachServiceData.Checked Then
                ' Any leftover folder or file with the same random name is removed first, so the
                ' copy and zip steps do not collide with old data.
                If Directory.Exists(Path.GetTempPath() & tempFolderName) Then
                    Directory.Delete(Path.GetTempPath() & tempFolderName, True)
                End If

                If File.Exists(Path.GetTempPath() & zipFileName) Then
                    File.Delete(Path.GetTempPath() & zipFileName)
                End If

                Directory.CreateDirectory(Path.GetTempPath() & tempFolderName)

                ' The entry strings are appended directly to the folder name, so they must carry
                ' their own leading separator for the copies to land inside it.
                File.Copy(VeltaZa.AppCore.Profiles.ProfileFolder & Texts.ConfigFileEntry, Path.GetTempPath() & tempFolderName & Texts.ConfigFileEntry)
                File.Copy(VeltaZa.AppCore.Profiles.ProfileSettingsFile, Path.GetTempPath() & tempFolderName & Texts.SettingsFileEntry)
                File.Copy(VeltaZa.AppCore.Profiles.ProfileCommandLineFile, Path.GetTempPath() & tempFolderName & Texts.ProfilesFileEntry)

                ' With includeBaseDirectory False, the copied files sit at the root of the
                ' archive.
                ZipFile.CreateFromDirectory(Path.GetTempPath() & tempFolderName, Path.GetTempPath() & zipFileName, CompressionLevel.Optimal, False)
                Directory.Delete(Path.GetTempPath() & tempFolderName, True)
            End If

            ' This default is kept when the status is not successful, so it appears in the failure
            ' message.
            Dim responseText As String = Texts.DefaultResponse

            Using client As New HttpClient, formContent As New MultipartFormDataContent
                formContent.Add(New StringContent(txtName.Text), Texts.FieldName)
                formContent.Add(New StringContent(txtEmail.Text), Texts.FieldEmail)
                formContent.Add(New StringContent(txtPhone.Text), Texts.FieldPhone)
                formContent.Add(New StringContent(txtMessage.Text), Texts.FieldMessage)
                formContent.Add(New StringContent(Texts.ProductName), Texts.FieldProduct)
                ' Three values from VeltaZa.AppCore.쮤쭜 are posted under the license field names.
                formContent.Add(New StringContent(VeltaZa.AppCore.쮤쭜.창), Texts.FieldLicenseKey)
                formContent.Add(New StringContent(VeltaZa.AppCore.쮤쭜.찱), Texts.FieldLicenseOwner)
                formContent.Add(New StringContent(VeltaZa.AppCore.쮤쭜.찉), Texts.FieldLicenseEdition)
                formContent.Add(New StringContent(VeltaZa.AppCore.IsConnected.ToString), Texts.FieldConnection)
                formContent.Add(New StringContent(System.Net.Dns.GetHostName()), Texts.FieldComputerName)
                formContent.Add(New StringContent(My.Computer.Info.OSFullName & Texts.Separator & My.Computer.Info.OSVersion & Texts.Separator & If(Environment.Is64BitOperatingSystem = True, Texts.Bits64Text, Texts.Bits32Text)), Texts.FieldOperatingSystem)

                If chkAttachServiceData.Checked = True Then
                    ' The whole zip is read into memory and sent as a file part named
                    ' Texts.AttachmentFileName.
                    formContent.Add(New ByteArrayContent(File.ReadAllBytes(Path.GetTempPath() & zipFileName)), Texts.FieldAttachment(), Texts.AttachmentFileName)
                End If

                Dim responseMessage As HttpResponseMessage = Await client.PostAsync(Texts.RequestUrl, formContent)

                If responseMessage.IsSuccessStatusCode Then
                    Dim responseBody As String = Await responseMessage.Content.ReadAsStringAsync
                    responseText = responseBody
                End If

                ' File.Delete does not throw for a missing file, so this also runs safely when no
                ' attachment was built.
                File.Delete(Path.GetTempPath() & zipFileName)

                If responseText = Texts.SuccessResponse Then
                    MsgBox(Texts.SentMessage, MsgBoxStyle.Information)
                    Dispose()
                Else
                    MsgBox(Texts.SendFailedMessage & responseText, MsgBoxStyle.Exclamation)
                End If
            End Using

        Catch sException As Exception
            ' Any failure is reported with the exception's message, and the form stays open.
            MsgBox(Texts.ErrorMessage & sException.Message)
        End Try

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub WebsiteIssues_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        ' Pressing Escape closes the form without sending.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub WebsiteIssues_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Close()
    End Sub
End Class
End Namespace
