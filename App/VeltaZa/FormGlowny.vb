' Lets the user act on the documents in the grid dgDokumenty: reset stored send and payment
' statuses, generate PDFs (optionally signed) and send them. Checkbox column 0 is the shared
' input. Most handlers first uncheck every row and then check the selected ones, so the checked
' set equals the selection before GenerujIWyslijPdf or WyslijZaznaczone reads it. The template
' handlers open FormWzorce, put the chosen template in WybranyWzorzec for a single call, and then
' reset it to Nothing. GenerujIWyslijPdf loads the signing certificate, opens an external COM
' session, reads the checked document ids back from SQL, saves each as a PDF, signs some of them
' with iTextSharp and passes the file list to a KOLEKCJA.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.Runtime.InteropServices
Imports iTextSharp.text.pdf
Imports Org.BouncyCastle.Crypto.Parameters
Imports Org.BouncyCastle.Pkcs
Imports Org.BouncyCastle.X509

Namespace VeltaZa
Partial Public Class FormMain

    ''' <summary>
    ''' Template chosen in FormWzorce. When it is not Nothing, GenerujIWyslijPdf uses it for every
    ''' row instead of calling FindTemplate for each row. The template handlers set it only around
    ''' one call and clear it afterwards.
    ''' </summary>
    Public WybranyWzorzec As String

    ''' <summary>
    ''' For each selected row, clears the stored status of the id in column 1 and resets column 19
    ''' to 0 in white and black. The column is writable only during the loop, so an exception inside
    ''' the loop leaves it writable.
    ''' </summary>
    Private Sub CofnijWyslanie(ByVal sender As Object, ByVal e As EventArgs)
        Dim rozrachunek = 19
        dgDokumenty.Columns(rozrachunek).ReadOnly = False
        For Each wiersz As DataGridViewRow In dgDokumenty.SelectedRows
            Rejestr.ZapiszStatus(wiersz.Cells(1).Value, "")
            wiersz.Cells(rozrachunek).Value = 0
            wiersz.Cells(rozrachunek).Style.BackColor = Color.White
            wiersz.Cells(rozrachunek).Style.ForeColor = Color.Black
        Next
        dgDokumenty.Columns(rozrachunek).ReadOnly = True
    End Sub

    ''' <summary>
    ''' Clears the stored payment status of each selected id. In the grid, column 17 is blanked and
    ''' greyed only when it does not already show Rozrachunki.Opłacono, so a paid row keeps its
    ''' display even though its stored status is cleared.
    ''' </summary>
    Private Sub CofnijRozrachunek(ByVal sender As Object, ByVal e As EventArgs)
        Dim rozrachunek = 17
        dgDokumenty.Columns(rozrachunek).ReadOnly = False
        For Each wiersz As DataGridViewRow In dgDokumenty.SelectedRows
            Rejestr.ZapiszStatusPlatnosci(wiersz.Cells(1).Value, "")
            If Not wiersz.Cells(rozrachunek).Value = Rozrachunki.Opłacono Then
                wiersz.Cells(rozrachunek).Value = ""
                wiersz.Cells(rozrachunek).Style.BackColor = Color.FromArgb(194, 194, 194)
                wiersz.Cells(rozrachunek).Style.ForeColor = Color.FromArgb(100, 100, 100)
            End If
        Next
        dgDokumenty.Columns(rozrachunek).ReadOnly = True
    End Sub

    ''' <summary>
    ''' Same steps as CofnijRozrachunek, but it tests and greys column 19, the column that
    ''' CofnijWyslanie resets to 0.
    ''' </summary>
    Private Sub CofnijStatus(ByVal sender As Object, ByVal e As EventArgs)
        Dim rozrachunek = 19
        dgDokumenty.Columns(rozrachunek).ReadOnly = False
        For Each wiersz As DataGridViewRow In dgDokumenty.SelectedRows
            Rejestr.ZapiszStatusPlatnosci(wiersz.Cells(1).Value, "")
            If Not wiersz.Cells(rozrachunek).Value = Rozrachunki.Opłacono Then
                wiersz.Cells(rozrachunek).Value = ""
                wiersz.Cells(rozrachunek).Style.BackColor = Color.FromArgb(194, 194, 194)
                wiersz.Cells(rozrachunek).Style.ForeColor = Color.FromArgb(100, 100, 100)
            End If
        Next
        dgDokumenty.Columns(rozrachunek).ReadOnly = True
    End Sub

    ''' <summary>
    ''' Does nothing with an empty selection. Otherwise it makes the checked rows equal the selected
    ''' rows before handing over to WyslijZaznaczone.
    ''' </summary>
    Private Sub WyslijWybrane(ByVal sender As Object, ByVal e As EventArgs)
        If dgDokumenty.SelectedRows.Count > 0 Then
            For Each wiersz As DataGridViewRow In dgDokumenty.Rows
                wiersz.Cells(0).Value = False
            Next
            For Each wiersz As DataGridViewRow In dgDokumenty.SelectedRows
                wiersz.Cells(0).Value = True
            Next
            Me.WyslijZaznaczone(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' The selection is copied into column 0 even when it is empty. listFilesXL then stays empty,
    ''' and the method stops with a message before any COM or SQL work.
    ''' </summary>
    Private Sub GenerujIWyslijPdf(ByVal sender As Object, ByVal e As EventArgs)
        For Each wiersz As DataGridViewRow In dgDokumenty.Rows
            wiersz.Cells(0).Value = False
        Next

        For Each wiersz As DataGridViewRow In dgDokumenty.SelectedRows
            wiersz.Cells(0).Value = True
        Next

        Dim GT As New InsERT.GT

        Dim GetInsert As Object
        Dim dodatki As InsERT.Dodatki
        Dim listFilesXL As New List(Of String)

        ' Output folder under the profile folder. It is created if missing, after the current user
        ' is given full control of the profile folder.
        Dim startupPath As String = AppCore.Profiles.ProfileFolder & IO_file() & Konfiguracja.KatalogPdf
        Dim listPDF As New List(Of String)

        AppCore.GrantCurrentUserFullControl(AppCore.Profiles.ProfileFolder)
        If Not (Directory.Exists(startupPath)) Then Directory.CreateDirectory(startupPath)

        Dim sqlcon As SqlConnection = Nothing
        Dim signPDFenabled As Boolean = True
        Dim privateKey As RsaPrivateCrtKeyParameters = Nothing
        Dim cCert As ICollection(Of X509Certificate) = New List(Of X509Certificate)

        Try
            ' The key and certificate chain are loaded only when signing is on and provider mode
            ' is off. Any failure here, such as a missing file or a wrong password, is logged and
            ' sets signPDFenabled to False, so the documents are still produced but left unsigned.
            If (CBool(AppCore.Settings(optionEnable.PodpisPdf))) And (Not CBool(AppCore.Settings(optionEnable.Provider))) Then
                Dim sPKCS12 As Pkcs12Store
                Using plikPfx As New FileStream(path:=AppCore.Settings(optionProv.CertyfikatPlik),
                                                mode:=FileMode.Open,
                                                access:=FileAccess.Read)
                    sPKCS12 = New Pkcs12StoreBuilder().Build()
                sPKCS12.Load(plikPfx, CStr(AppCore.Settings(optionProv.CertyfikatHaslo)).ToCharArray())
                End Using
                Dim aliasPFX As String = mailTyp.you
                Dim keyPFX As AsymmetricKeyEntry
                ' Picks the first alias that holds a private key. If none matches, the alias keeps
                ' its initial value.
                For Each al As String In sPKCS12.Aliases
                    If (sPKCS12.IsKeyEntry(al) AndAlso sPKCS12.GetKey(al).Key.IsPrivate) Then
                        aliasPFX = al
                        Exit For
                    End If
                Next
                keyPFX = sPKCS12.GetKey(aliasPFX)
                ' The whole certificate chain goes into cCert because SetCrypto takes the chain as
                ' an array.
                Dim x509crtEntry() As X509CertificateEntry = sPKCS12.GetCertificateChain(aliasPFX)
                For Each x509crtEntryDP As X509CertificateEntry In x509crtEntry
                    cCert.Add(x509crtEntryDP.Certificate)
                Next
                privateKey = keyPFX.Key
            End If
        Catch ex As Exception
            AppCore.WriteLog(mailTyp.the & ex.Message & mailTyp.certError)
            signPDFenabled = False
        End Try

        Try
            ' Column 1 of each checked row goes through CInt before ToString, so a cell holding
            ' "0042" becomes "42". Rows whose checkbox value is Nothing are skipped.
            For Each wiersz As DataGridViewRow In dgDokumenty.Rows
                Dim cb As DataGridViewCheckBoxCell = CType(wiersz.Cells(0), DataGridViewCheckBoxCell)
                If cb.Value IsNot Nothing Then
                    If cb.Value = True Then
                        listFilesXL.Add(CInt(wiersz.Cells(1).Value).ToString)
                    End If
                End If
            Next

            If listFilesXL.Count = 0 Then
                MsgBox(mailTyp.nothingSel, MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            Me.Cursor = Cursors.WaitCursor

            Dim connectionString As String = 찰.DBConnect.GetConnectString()

            ' The ids are joined with mailTyp.semicolon between two fixed parts. For example, ids
            ' 12 and 15 become 12, then the separator, then 15, inside one statement.
            Dim Query As String = mailTyp.tosend _
                & String.Join(mailTyp.semicolon, listFilesXL) _
                & mailTyp.sendmail

            Dim licznik As Integer = 0
            Dim cnt_sent As Integer = 0

            ' When NavireoParameter is set, that session type is started with it. Otherwise GT is
            ' filled from settings, with both passwords passed through dodatki.Szyfruj, and then
            ' started.
            GT = CreateObject(ProgIdGT)
            dodatki = CreateObject(ProgIdDodatki)

            If 찰.Glowny.NavireoParameter IsNot Nothing Then
                GetInsert = New InsERT.Navireo
                GetInsert.Uruchom(찰.Glowny.NavireoParameter)

            Else
                If GT Is Nothing Then
                    AppCore.WriteLog(mailTyp.no_insert)
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
                GT.Produkt = InsERT.ProduktEnum.gtaProduktSubiekt
                GT.Serwer = AppCore.Settings(optionProv.Serwer)
                GT.Baza = AppCore.Settings(optionProv.Baza)
                GT.Autentykacja = InsERT.AutentykacjaEnum.gtaAutentykacjaMieszana
                GT.Uzytkownik = AppCore.Settings(optionProv.Uzytkownik)
                GT.UzytkownikHaslo = dodatki.Szyfruj(AppCore.Settings(optionProv.UzytkownikHaslo))
                GT.Operator = AppCore.Settings(optionProv.Operator)
                GT.OperatorHaslo = dodatki.Szyfruj(AppCore.Settings(optionProv.Password))
                GetInsert = GT.Uruchom(0, 6)
            End If

            ' Either start path can leave GetInsert as Nothing. That case is logged, the cursor is
            ' restored and the method exits before any SQL connection is opened.
            If GetInsert Is Nothing Then
                AppCore.WriteLog(mailTyp.error_conn)
                Me.Cursor = Cursors.Default
                Exit Sub
            End If

            GetInsert.Okno.Widoczne = False

            sqlcon = New SqlConnection(connectionString)
            Dim sqlcmd As SqlCommand = sqlcon.CreateCommand()
            sqlcmd.CommandText = Query
            sqlcon.Open()
            Dim ssqlread As SqlDataReader = sqlcmd.ExecuteReader()
            ' Each result row supplies a string key (column 0) for Towary, a data source id
            ' (column 1) and an integer (column 2) for the signing test. The whole row also fills
            ' the file name template.
            While ssqlread.Read()
                GetInsert.ZrodloDanych = ssqlread.GetInt32(1)
                Dim towar = GetInsert.ZrodloDanych.Towary(ssqlread.GetString(0))

                Dim filename As String = AppCore.FillTemplate(AppCore.Settings(optionProv.NazwaPliku), ssqlread)
                ' Any old file with the same name is deleted first, so the saved document replaces
                ' it.
                If IO.File.Exists(startupPath & IO_file() & filename) Then
                    My.Computer.FileSystem.DeleteFile(startupPath & IO_file() & filename)
                End If

                Dim sign As String = False

                ' Template choice: WybranyWzorzec when set, otherwise a per-row lookup. When sign
                ' converts to False the document is saved without a template; otherwise the
                ' overload that takes the template is used.
                If WybranyWzorzec IsNot Nothing Then
                    sign = WybranyWzorzec

                Else
                    sign = Rules.MessageRule.FindTemplate(ssqlread)
                End If

                If Not CBool(sign) Then
                    towar.ZapiszDokument(startupPath & IO_file() & filename, 0)

                Else

                    towar.ZapiszDokument(sign, startupPath & IO_file() & filename, 0)

                End If

                cnt_sent += 1
                licznik += 1

                ' Signing needs all of these: signing switched on, the certificate loaded,
                ' provider mode off, and the row's column 2 value in the comma-separated
                ' Sign_cond_provider list. IO_array() is first replaced there by mailTyp.Minvidx,
                ' and the row value goes through AppCore.TranslateCode with the same Minvidx, so both
                ' sides compare in the same form.
                If (CBool(AppCore.Settings(optionEnable.PodpisPdf))) And (signPDFenabled) And (Not CBool(AppCore.Settings(optionEnable.Provider))) And (AppCore.Settings(optionProv.Sign_cond_provider).Replace(IO_array(), mailTyp.Minvidx).Split(New Char() {","c}).Contains(CStr(AppCore.TranslateCode(CStr(ssqlread.GetInt32(2)), mailTyp.Minvidx)))) Then

                    ' iTextSharp cannot write into the file that PdfReader is reading, so the
                    ' signed copy goes to a path built with mailTyp.sufix. After the Using block
                    ' closes both streams, MoveFile with overwrite True puts it over the original.
                    Dim existingFile As String = startupPath & IO_file() & filename
                    Dim newFile As String = startupPath & mailTyp.sufix & filename

                    Using reader As New PdfReader(existingFile), outputStream As New FileStream(newFile, FileMode.Create)

                        ' NullChar keeps the source PDF version, and False writes a full copy
                        ' rather than appending.
                        Dim stamper As PdfStamper = PdfStamper.CreateSignature(reader, outputStream, ControlChars.NullChar, Nothing, False)

                        Dim appearance As PdfSignatureAppearance = stamper.SignatureAppearance

                        appearance.Reason = AppCore.Settings(optionProv.PodpisPowod)
                        appearance.Location = AppCore.Settings(optionProv.PodpisMiejsce)
                        appearance.SignDate = DateTime.Now
                        appearance.SetCrypto(privateKey, cCert.ToArray(), Nothing, PdfSignatureAppearance.WincerSigned)

                        ' Certifies the document so that later changes invalidate the signature.
                        appearance.CertificationLevel = PdfSignatureAppearance.CERTIFIED_NO_CHANGES_ALLOWED

                        stamper.Close()
                    End Using
                    FileIO.FileSystem.MoveFile(
                        newFile,
                        existingFile,
                        True
                    )

                End If

                ' Every generated file is listed, whether signed or not.
                listPDF.Add(startupPath & IO_file() & filename)
            End While

            ' The collected paths go to a KOLEKCJA. A nonzero AdjustMax result is reported as an
            ' error, but the loop's files remain on disk.
            Dim cColl As New KOLEKCJA()
            For Each sendPDF As String In listPDF
                cColl.Dodaj(sendPDF)
            Next

            If cColl.AdjustMax(mailTyp.licznik,
                               mailTyp.next) <> 0D Then
                MessageBox.Show(mailTyp.countDF, mailTyp.the_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            ' On success: close the connection, uncheck all rows, end the COM session and restore
            ' the cursor. The Catch below repeats the cleanup that still applies, then shows and
            ' logs the message.
            sqlcon.Close()
            For Each wiersz As DataGridViewRow In dgDokumenty.Rows
                wiersz.Cells(0).Value = False
            Next

            GetInsert.Zakoncz()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            sqlcon?.Dispose()
            If GetInsert IsNot Nothing Then GetInsert.Zakoncz()
            Me.Cursor = Cursors.Default
            MsgBox(a.message.MailMsg & ex.Message, MsgBoxStyle.Exclamation)
            AppCore.WriteLog(mailTyp.send_error & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the options dialog modally and disposes of it after it closes.
    ''' </summary>
    Private Sub PokazOpcje(ByVal sender As Object, ByVal e As EventArgs)
        Dim okno = New OptionsForm()
        okno.ShowDialog()
        okno.Dispose()
    End Sub

    Private Sub Formularz_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Opens FormWzorce with column 2 of the first selected row. On OK the template is stored and
    ''' GenerujIWyslijPdf runs. WybranyWzorzec is reset whatever the dialog result, so later runs
    ''' fall back to per-row lookup.
    ''' </summary>
    Private Sub DrukujZWzorcem(ByVal sender As Object, ByVal e As EventArgs)
        If dgDokumenty.SelectedRows.Count > 0 Then

            For Each wiersz As DataGridViewRow In dgDokumenty.Rows
                wiersz.Cells(0).Value = False
            Next

            For Each wiersz As DataGridViewRow In dgDokumenty.SelectedRows
                wiersz.Cells(0).Value = True
            Next

            Dim file_row As String = dgDokumenty.SelectedRows(0).Cells(2).Value.ToString
            Dim Part2 = New FormWzorce(file_row)

            If Part2.ShowDialog = DialogResult.OK Then
                WybranyWzorzec = Part2.Wzorzec
                GenerujIWyslijPdf(sender, e)
            End If

            WybranyWzorzec = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Enables the template menu only when all checked rows, and also all selected rows, share one
    ''' column 2 value. buf starts at mailTyp.Minvidx to mean that no value has been seen yet. For
    ''' example, checked values A, A, B disable the menu at the third row. Once the first loop
    ''' disables the menu, the second loop can only keep it disabled, never enable it again.
    ''' </summary>
    Private Sub UstawDostepnoscWzorca(ByVal sender As Object, ByVal e As EventArgs) 
        menuUseTemplateAnd.Enabled = True
        Dim buf = mailTyp.Minvidx
        For Each wiersz As DataGridViewRow In dgDokumenty.Rows
            Dim cb As DataGridViewCheckBoxCell = CType(wiersz.Cells(0), DataGridViewCheckBoxCell)
            If cb.Value IsNot Nothing Then
                If cb.Value = True Then
                    If (Not buf = mailTyp.Minvidx) And (Not buf = wiersz.Cells(2).Value.ToString) Then
                        menuUseTemplateAnd.Enabled = False
                        Exit For
                    End If
                    buf = wiersz.Cells(2).Value.ToString
                End If
            End If
        Next

        buf = mailTyp.Minvidx
        For Each wiersz As DataGridViewRow In dgDokumenty.SelectedRows
            If (Not buf = mailTyp.Minvidx) And (Not buf = wiersz.Cells(2).Value.ToString) Then
                menuUseTemplateAnd.Enabled = False
                Exit Sub
            End If
            buf = wiersz.Cells(2).Value.ToString
        Next
    End Sub

    ''' <summary>
    ''' Same steps as DrukujZWzorcem: selection to column 0, template dialog, then
    ''' GenerujIWyslijPdf.
    ''' </summary>
    Private Sub GenerujPdfZWzorcem(ByVal sender As Object, ByVal e As EventArgs)
        If dgDokumenty.SelectedRows.Count > 0 Then

            For Each wiersz As DataGridViewRow In dgDokumenty.Rows
                wiersz.Cells(0).Value = False
            Next

            For Each wiersz As DataGridViewRow In dgDokumenty.SelectedRows
                wiersz.Cells(0).Value = True
            Next

            Dim file_row As String = dgDokumenty.SelectedRows(0).Cells(2).Value.ToString
            Dim Part2 = New FormWzorce(file_row)

            If Part2.ShowDialog = DialogResult.OK Then
                WybranyWzorzec = Part2.Wzorzec
                Me.GenerujIWyslijPdf(sender, e)
            End If

            WybranyWzorzec = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Like the other template handlers, but it passes the chosen template to WyslijZaznaczone
    ''' instead of generating PDFs here.
    ''' </summary>
    Private Sub WyslijZWzorcem(ByVal sender As Object, ByVal e As EventArgs)
        If dgDokumenty.SelectedRows.Count > 0 Then

            For Each wiersz As DataGridViewRow In dgDokumenty.Rows
                wiersz.Cells(0).Value = False
            Next

            For Each wiersz As DataGridViewRow In dgDokumenty.SelectedRows
                wiersz.Cells(0).Value = True
            Next

            Dim file_row As String = dgDokumenty.SelectedRows(0).Cells(2).Value.ToString
            Dim Part2 = New FormWzorce(file_row)

            If Part2.ShowDialog = DialogResult.OK Then
                WybranyWzorzec = Part2.Wzorzec
                Me.WyslijZaznaczone(sender, e)
            End If

            WybranyWzorzec = Nothing
        End If
    End Sub

End Class
End Namespace
