''' <summary>
''' Finds documents in an SQL database according to configuration settings, prints each one to a PDF
''' file through the GtApp document object, optionally signs those PDFs with a key loaded from a
''' PKCS#12 store, and records where each file went. GetDocuments (filters built from Config) or
''' SearchDocuments (a caller-supplied condition) return a DataTable of candidate rows.
''' GenerateFiles takes such a table, calls PrintToFile for each row, signs the file when the rules
''' allow, and adds entries to the three dictionaries keyed by the row's id column. The dictionaries
''' are created empty once, in the constructor, and only GenerateFiles adds to them, so they build
''' up across calls on the same instance. Every query method opens its own connection from
''' DBConnect.GetConnectString, and none of them share state beyond Config, Session and GtApp.
''' </summary>
Public Class SelectDocument
    ''' <summary>
    ''' Id column value of each generated row mapped to the full path of its PDF under the output
    ''' folder and the session subfolder; every row that prints gets an entry here.
    ''' </summary>
    Public FilePaths As Dictionary(Of String, String)
    ''' <summary>
    ''' Same key as FilePaths, but the value is only the file name, and an entry is added only when
    ''' one particular column of the row is DBNull.
    ''' </summary>
    Public UnsentFileNames As Dictionary(Of String, String)
    ''' <summary>
    ''' Same key and full path as FilePaths, but added only when a different column from the one
    ''' tested for UnsentFileNames is DBNull, so the two Unsent dictionaries can hold different sets
    ''' of rows.
    ''' </summary>
    Public UnsentFilePaths As Dictionary(Of String, String)
    Public Sub New()
        ' All three dictionaries exist from construction on, so GenerateFiles can add to them
        ' without null checks.
        FilePaths = New Dictionary(Of String, String)
        UnsentFileNames = New Dictionary(Of String, String)
        UnsentFilePaths = New Dictionary(Of String, String)
    End Sub

    'Czyszczenie z blokady
    Public Function ClearLock(ByVal documentId As Integer, Optional ByVal tabela As String = "sent") As Object
        ' Runs one non-query command built from tabela (default "sent"), which is placed twice,
        ' and documentId, also placed twice. It returns True on success and False only after an
        ' SqlException has been logged; any other exception reaches the caller.
        Dim constring As String = DBConnect.GetConnectString()
        Dim zapytanie As String = a.l.찾()
        Dim connection As New SqlClient.SqlConnection(constring)
        Dim cmd As SqlClient.SqlCommand
        zapytanie = a.l.쯵쯮() + tabela + a.l.쯵찀() + CStr(documentId) + a.l.쯵찜() + tabela + a.l.쯵챊() + CStr(documentId) + a.l.쯵쯴()

        Try
            cmd = connection.CreateCommand()
            cmd.CommandText = zapytanie
            connection.Open()
            cmd.ExecuteNonQuery()
            ' The connection is disposed on both the success path and the SqlException path,
            ' because no Using block covers it.
            connection.Dispose()
        Catch ex As SqlClient.SqlException
            Log(a.l.쯵찙() & ex.ToString)
            connection.Dispose()
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Fills a table from a query that ends with the id and returns its first row. No Try is
    ''' present, so SQL errors reach the caller, and when no row matches, Rows(0) throws; callers
    ''' must pass an id that exists.
    ''' </summary>
    Public Shared Function GetSourceRow(ByVal id As Integer) As Object
        Dim constring As String = DBConnect.GetConnectString()
        Dim connection As SqlClient.SqlConnection
        Dim tablica_zrodlo As New DataTable
        Dim zapytanie_zrodlo As String = a.l.쯵쯽() & CStr(id)

        connection = New SqlClient.SqlConnection(constring)
        Using sdaKontrahent As New SqlClient.SqlDataAdapter(zapytanie_zrodlo, connection)
            ' Fill opens and closes the still-closed connection by itself, so the Close and
            ' Dispose below only release it.
            sdaKontrahent.Fill(tablica_zrodlo)
        End Using
        connection.Close()
        connection.Dispose()
        Return tablica_zrodlo.Rows(0)
    End Function

    ''' <summary>
    ''' Reads the item rows of a document with a query that uses documentId twice, then turns them
    ''' into one block of text: an opening piece, a simple or full header piece, another piece, one
    ''' formatted piece per item, and a closing piece. With no item rows it returns the value its
    ''' locals start with, instead of a block.
    ''' </summary>
    Public Shared Function BuildItemsQuery(ByVal documentId As Integer, Optional ByVal simple As Boolean = False) As Object
        Dim zapytanie_sql As String = a.l.찾()
        Dim constring As String = DBConnect.GetConnectString()
        Dim zapytanie As String = a.l.찾()
        Dim dataset As New DataTable

        zapytanie = String.Format(
           a.l.쯵챠(),
           documentId, documentId
           )

        Try
            Using sql As New SqlClient.SqlConnection(constring)
                Using da As New SqlClient.SqlDataAdapter(zapytanie, sql)
                    da.Fill(dataset)
                End Using
            End Using
        Catch ex As SqlClient.SqlException
            ' On an SqlException the query and error are logged and the table stays empty, so the
            ' caller gets the no-rows result rather than an exception.
            Log(a.l.쯵챞() & zapytanie)
            Log(a.l.쯵찙() & ex.ToString)
        End Try
        If dataset.Rows.Count = 0 Then
            Return a.l.찾()
        Else
            zapytanie_sql &= a.l.쯵찡()
            If simple = True Then
                zapytanie_sql &= a.l.쯵챌()
            Else
                zapytanie_sql &= a.l.쯵쯬()
            End If
            zapytanie_sql &= a.l.쯵쯼()

            For Each row As DataRow In dataset.Rows
                Try
                    ' For an item whose one column is not null and whose other column equals 1,
                    ' the document row named by the first column is fetched, and three of its
                    ' values are added to this item's values multiplied by a quantity column.
                    ' Example: a fetched value of 10, an item value of 2 and a quantity of 3 give
                    ' 10 + 2 × 3 = 16. Any exception here, the lookup included, is swallowed by
                    ' the empty Catch, and the item keeps its own values.
                    If (Not IsDBNull(row.Item(a.l.쯵쯻())) And row.Item(a.l.쯵찭()) = 1) Then
                        ' SelectDocumentRow returns Nothing when the row is missing or the query
                        ' failed, hence the IsNothing check before the row is used.
                        Dim grupuj As DataRow = CType(SelectDocumentRow(CInt(row.Item(a.l.쯵쯻()))), DataRow)
                        If Not IsNothing(grupuj) Then
                            row.Item(a.l.쯵찇()) = grupuj.Item(a.l.쯵찇()) + (row.Item(a.l.쯵찇()) * row.Item(a.l.쯵찵()))
                            row.Item(a.l.쯵찕()) = grupuj.Item(a.l.쯵찕()) + (row.Item(a.l.쯵찕()) * row.Item(a.l.쯵찵()))
                            row.Item(a.l.챙찰()) = grupuj.Item(a.l.챙찰()) + (row.Item(a.l.챙찰()) * row.Item(a.l.쯵찵()))
                        End If
                    End If
                Catch ex As Exception
                End Try

                ' The simple form writes four fields; the full form adds three decimal values,
                ' each with its own format. In both forms the first amount is converted with CDbl
                ' before formatting, so a null there throws here, outside any Try.
                If simple = True Then
                    zapytanie_sql &= String.Format(
                                      a.l.챙쯵(),
                                      row.Item(a.l.챙챙()), row.Item(a.l.챙챝()), CDbl(row.Item(a.l.쯵찇())).ToString(a.l.챙채()), row.Item(a.l.챙찖())
                                      )
                Else
                    zapytanie_sql &= String.Format(
                                      a.l.챙쯿(),
                                      row.Item(a.l.챙챙()), row.Item(a.l.챙챝()), CDbl(row.Item(a.l.쯵찇())).ToString(a.l.챙채()), row.Item(a.l.챙찖()), CDec(row.Item(a.l.쯵찕())).ToString(a.l.챙찶()), CDec(row.Item(a.l.챙쯾())).ToString(a.l.챙찼()) & a.l.챙찬(), CDec(row.Item(a.l.챙찰())).ToString(a.l.챙찶())
                                      )
                End If

            Next
            ' The closing piece is added once, after every item, so the block is complete only
            ' when the loop finishes.
            zapytanie_sql &= a.l.챙찦()
            Return zapytanie_sql

        End If
    End Function

    ' SELECT DOKUMENT
    Public Shared Function SelectDocumentRow(ByVal documentId As Integer) As Object
        ' Returns the first row of a query formatted with documentId, or Nothing when there is no
        ' row. After an SqlException, which is logged, it also returns Nothing, so callers cannot
        ' tell a missing row from a failed query.
        Dim constring As String = DBConnect.GetConnectString()
        Dim zapytanie As String = a.l.찾()
        Dim wynik As New DataTable
        zapytanie = String.Format(
           a.l.챙쯢(),
           documentId)
        Try
            Using sql As New SqlClient.SqlConnection(constring)
                Using da As New SqlClient.SqlDataAdapter(zapytanie, sql)
                    da.Fill(wynik)
                End Using
            End Using
        Catch ex As SqlClient.SqlException
            Log(a.l.쯵챞() & zapytanie)
            Log(a.l.쯵찙() & ex.ToString)
        End Try
        If wynik.Rows.Count > 0 Then
            Return wynik.Rows(0)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Works in two phases. First it prepares signing material once for the whole batch. Then, for
    ''' each row, it prints the file, signs it when allowed, and records the paths. It always
    ''' returns True; callers learn which rows succeeded only from the dictionaries.
    ''' </summary>
    Public Function GenerateFiles(ByVal dokumenty As DataTable) As Object
        Dim katalog As String = CStr(Session.OutputFolder)
        Dim nazwa_pliku As String
        Dim podpis_gotowy As Boolean = False
        Dim privateKey As Org.BouncyCastle.Crypto.Parameters.RsaPrivateCrtKeyParameters = Nothing
        Dim certChain As ICollection(Of Org.BouncyCastle.X509.X509Certificate) = New List(Of Org.BouncyCastle.X509.X509Certificate)()
        Dim licznik As Integer
        Try
            ' Signing material is loaded only when the signing flag is set and DemoMode is off.
            ' The store file path and its password both come from Config, and the password is cast
            ' to Char() as Pkcs12Store.Load needs.
            If (CBool(Config.Item(a.l.챙챓())) And Not DemoMode) Then
                Dim magazyn As Org.BouncyCastle.Pkcs.Pkcs12Store
                Using plik_certyfikatu As New System.IO.FileStream(Config.Item(a.l.챙챂()), System.IO.FileMode.Open, System.IO.FileAccess.Read)
                    magazyn = New Org.BouncyCastle.Pkcs.Pkcs12StoreBuilder().Build()
                    magazyn.Load(plik_certyfikatu, CType(Config.Item(a.l.챙창()), Char()))
                End Using
                Dim keyAlias As String = a.l.찾()

                ' The first alias that is a key entry holding a private key is taken. If none
                ' matches, keyAlias keeps its initial value, and the lookups below run with it.
                For Each n As String In magazyn.Aliases
                    If magazyn.IsKeyEntry(n) AndAlso magazyn.GetKey(n).Key.IsPrivate Then
                        keyAlias = n
                        Exit For
                    End If
                Next

                Dim pk As Org.BouncyCastle.Pkcs.AsymmetricKeyEntry = magazyn.GetKey(keyAlias)
                Dim ce As Org.BouncyCastle.Pkcs.X509CertificateEntry() = magazyn.GetCertificateChain(keyAlias)

                For Each k As Org.BouncyCastle.Pkcs.X509CertificateEntry In ce
                    certChain.Add(k.Certificate)
                Next

                ' DirectCast accepts only an RSA CRT private key. Any other key type, like any
                ' other failure in this block, lands in the Catch, which logs it and leaves
                ' podpis_gotowy False, so every file in the batch is still produced, just
                ' unsigned.
                privateKey = DirectCast(pk.Key, Org.BouncyCastle.Crypto.Parameters.RsaPrivateCrtKeyParameters)
                podpis_gotowy = True

            End If

        Catch ex As Exception

            Log(a.l.챙찧() & ex.Message & a.l.챙쯥())
            podpis_gotowy = False
        End Try

        ' Writes the number of input rows; the counter written at the end of each iteration counts
        ' only rows that reached that point.
        Console.WriteLine((dokumenty.Rows.Count))

        licznik = 1
        For Each row As DataRow In dokumenty.Rows
            Try

                ' The file name comes from a Config template filled with this row's values, so two
                ' rows giving the same name would write the same file.
                nazwa_pliku = CStr(GtHelper.FillTemplate(Config.Item(a.l.챙쯣()), row, False))

                ' When printing fails even after PrintToFile's single retry, the row is skipped
                ' entirely: no signing, no dictionary entries, no counter step.
                If Not CBool(PrintToFile(row, nazwa_pliku, katalog, False)) Then Continue For

                ' Signs only when the flag is on, the key is loaded, and the row's type code,
                ' translated by GtHelper.TranslateCode, appears in a comma-separated Config list
                ' after one piece has been removed from that list. And does not short-circuit, so
                ' every Config lookup here runs even when the flag is off.
                If CBool(Config.Item(a.l.챙챓())) And podpis_gotowy And Config.Item(a.l.챙찌()).Replace(a.l.찏(), a.l.찾()).Split(","c).Contains(CStr(GtHelper.TranslateCode(CStr(row.Item(a.l.챖())), a.l.찾()))) Then
                    ' Folder, separator, Session.Id, separator, name: the same layout PrintToFile
                    ' writes to, so both places must change together.
                    Dim path As String = katalog &
                        a.l.챙찐() &
                        Session.Id &
                        a.l.챙찐() &
                        nazwa_pliku

                    ' The signed output goes to a sibling name built with a different piece before
                    ' the file name, because the file being read cannot be overwritten while the
                    ' reader holds it.
                    Using reader As New iTextSharp.text.pdf.PdfReader(path), os As New System.IO.FileStream(katalog &
                        a.l.챙찐() &
                        Session.Id &
                        a.l.챙챒() &
                        nazwa_pliku, System.IO.FileMode.Create)

                        ' Creates a signing stamper; NullChar keeps the source PDF version, and
                        ' False writes a full new file instead of appending a revision.
                        Dim stamper As iTextSharp.text.pdf.PdfStamper = iTextSharp.text.pdf.PdfStamper.CreateSignature(reader, os, ControlChars.NullChar, Nothing, False)
                        Dim appearance As iTextSharp.text.pdf.PdfSignatureAppearance = stamper.SignatureAppearance
                        appearance.Reason = Config.Item(a.l.챙찫())
                        appearance.Location = Config.Item(a.l.챙찉())
                        appearance.SignDate = Date.Now

                        ' Uses the RSA key and the whole certificate chain taken from the store,
                        ' with the WINCER_SIGNED filter, so each signature carries the chain.
                        appearance.SetCrypto(privateKey, certChain.ToArray(), Nothing, iTextSharp.text.pdf.PdfSignatureAppearance.WincerSigned)

                        ' Certifies the document so that no further changes are allowed after
                        ' signing.
                        appearance.CertificationLevel = iTextSharp.text.pdf.PdfSignatureAppearance.CERTIFIED_NO_CHANGES_ALLOWED

                        ' Close writes the signature. It must run before the Using block disposes
                        ' the reader and stream and before the move below.
                        stamper.Close()
                    End Using

                    ' Moves the signed copy over the printed file with overwrite True, so
                    ' FilePaths below points to the signed version.
                    Microsoft.VisualBasic.FileIO.FileSystem.MoveFile(katalog & a.l.챙찐() & Session.Id & a.l.챙챒() & nazwa_pliku, katalog & a.l.챙찐() & Session.Id & a.l.챙찐() & nazwa_pliku, True)
                End If

                ' Dictionary.Add throws on a repeated id. The Catch below logs that, and the
                ' Unsent additions for this row are then skipped.
                FilePaths.Add(CStr(row.Item(a.l.찈())), katalog & a.l.챙찐() & Session.Id & a.l.챙찐() & nazwa_pliku)
                If IsDBNull(row.Item(a.l.챙찆())) Then
                    UnsentFilePaths.Add(CStr(row.Item(a.l.찈())), katalog & a.l.챙찐() & Session.Id & a.l.챙찐() & nazwa_pliku)
                End If
                If IsDBNull(row.Item(a.l.챙찱())) Then
                    UnsentFileNames.Add(CStr(row.Item(a.l.찈())), nazwa_pliku)
                End If

                Console.WriteLine(licznik)
                licznik += 1
            Catch ex As Exception
                ' A failing row is logged with another of its columns plus the message and stack
                ' trace, and the loop goes on with the next row.
                Log(a.l.챙쯶() & row.Item(a.l.찅()) & a.l.챙찛() & ex.Message)
                Log(ex.StackTrace)
            End Try

        Next
        Return True

    End Function

    Private Function PrintToFile(ByVal row As DataRow, ByVal nazwa_pliku As String, ByVal katalog As String, Optional ByVal ponowienie As Boolean = False) As Object
        Try
            ' Sets a GtApp property, chosen by name at run time, to the integer in one column of
            ' the row; this happens before the document is loaded.
            CallByName(GtApp, a.l.챙쯸(), CallType.Set, Integer.Parse(CStr(row.Item(a.l.쯵쯱()))))

            ' Loads the document whose id is in the row's id column through the document manager
            ' of GtApp cast to its application type.
            Dim dokument As InsERT.SuDokument = CType(DirectCast(GtApp, InsERT.Subiekt).SuDokumentyManager.Wczytaj(Convert.ToInt32(row.Item(a.l.찈()))), InsERT.SuDokument)

            Dim wzorzec_dokumentu As String = CStr(False)
            ' ExtraArgument, when not empty, overrides the per-row template that PGrant.GetPID
            ' would give.
            If ExtraArgument.Length > 0 Then
                wzorzec_dokumentu = ExtraArgument
            Else
                wzorzec_dokumentu = CStr(PGrant.GetPID(row))
            End If

            ' CBool on the string decides the path. "False" or "0" prints without a template,
            ' while a number such as "12" prints with template 12. Any other text makes the
            ' conversion throw, and that is handled like a print failure.
            If Not CBool(wzorzec_dokumentu) Then
                dokument.DrukujDoPliku(katalog & a.l.챙찐() & Session.Id & a.l.챙찐() & nazwa_pliku, InsERT.TypPlikuEnum.gtaTypPlikuPDF)
            Else
                dokument.DrukujDoPlikuWgWzorca(CInt(wzorzec_dokumentu), katalog & a.l.챙찐() & Session.Id & a.l.챙찐() & nazwa_pliku, InsERT.TypPlikuEnum.gtaTypPlikuPDF)
            End If

            ' The document is closed and a garbage collection is forced after every print, before
            ' the next row is loaded.
            dokument.Zamknij()
            GC.Collect()

        Catch ex As Exception
            Log(a.l.챙차() & row.Item(a.l.찅()) & a.l.쯵찻() & ex.HResult & a.l.챙챆() & ex.Message)
            ' On a first failure the connection is dropped and rebuilt, and the print is retried
            ' once with ponowienie True. A second failure, or a failed reconnect, returns False,
            ' so the recursion never goes deeper than one level.
            If (ponowienie = False) Then
                Log(a.l.챙찂())
                GtHelper.Disconnect()
                If (CBool(GtHelper.Connect())) Then
                    Return PrintToFile(row, nazwa_pliku, katalog, True)
                End If
            End If
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Linear scan that returns the first row whose id column equals id under late-bound
    ''' comparison, or Nothing.
    ''' </summary>
    Public Function FindRow(ByVal tabela As DataTable, ByVal id As Integer) As Object
        For Each row As DataRow In tabela.Rows
            If (row.Item(a.l.찈()) = id) Then Return row
        Next
        Return Nothing

    End Function

    ''' <summary>
    ''' Builds one query from many optional fragments. Each starts empty and is filled only when its
    ''' Config setting applies, and they are joined in a fixed order near the end. Several settings
    ''' below are used without a null check, so the Config keys are expected to exist.
    ''' </summary>
    Public Function GetDocuments() As Object
        Dim constring As String = DBConnect.GetConnectString()
        Dim query As String = a.l.찾()
        Dim dataset As New DataTable

        Dim warunek_1 As String = a.l.찾()
        Dim warunek_2 As String = a.l.찾()
        Dim warunek_3 As String = a.l.찾()
        Dim warunek_4 As String = a.l.찾()
        Dim lista_id As String = a.l.찾()
        Dim warunek_daty As String = a.l.찾()
        Dim warunek_flagi As String = a.l.찾()
        Dim dodatek As String = a.l.찾()
        Dim array_types As New List(Of String)
        Dim warunek_typow As String = a.l.찾()
        Dim warunek_5 As String = a.l.찾()
        Dim wariant As String = a.l.찾()
        Dim warunek_lista1 As String = a.l.찾()
        Dim warunek_lista2 As String = a.l.찾()
        Dim poziom_kolumna As String = a.l.찾()
        Dim warunek_6 As String = a.l.찾()
        Dim ograniczenie_definiowane_join As String = a.l.찾()
        Dim warunek_wyrazenie As String = a.l.찾()
        Dim warunek_7 As String = a.l.찾()
        Dim warunek_8 As String = a.l.찾()
        Dim warunek_lista3 As String = a.l.찾()
        Dim warunek_9 As String = a.l.찾()

        ' A non-empty date setting gives a lower date bound, formatted with a fixed format before
        ' it goes into the query.
        If Config.Item(a.l.챙찪()) <> a.l.찾() Then
            warunek_daty = a.l.챙찯() & Date.Parse(Config.Item(a.l.챙찪())).ToString(a.l.챙챑()) & a.l.챙쯩()
        End If

        ' With the rolling-window flag on and a numeric day count N, the bound becomes today minus
        ' N days, or today when N is 0 or less, but only if that is later than the configured
        ' date. Example: N = 30 with a configured start 60 days ago uses today minus 30 days,
        ' while a start 10 days ago is kept. The date setting is parsed here unconditionally, so
        ' it must be filled whenever this flag is on.
        If CBool(Config.Item(a.l.챙쯪())) Then
            If IsNumeric(Config.Item(a.l.챙찎())) Then
                Dim min_data As Date = Date.Parse(Date.Today.ToString(a.l.챙챑()))
                If CDbl(Config.Item(a.l.챙찎())) > 0 Then
                    min_data = Date.Today.AddDays(-CDbl(Config.Item(a.l.챙찎())))
                End If
                Dim data_od As Date = Date.Parse(Config.Item(a.l.챙찪()))
                If min_data > data_od Then
                    warunek_daty = a.l.챙찯() & min_data.ToString(a.l.챙챑()) & a.l.챙쯩()
                End If
            End If
        End If
        If CBool(Config.Item(a.l.챙쯨())) Then
            warunek_flagi = a.l.챙찲()
        End If

        ' Each of the three type flags adds one value. One selected value uses a single-value
        ' fragment, two or three are joined in a list fragment, and none adds no type condition.
        If CBool(Config.Item(a.l.챙챕())) Then
            array_types.Add(a.l.챙찷())
        End If
        If CBool(Config.Item(a.l.챙챍())) Then
            array_types.Add(a.l.챙찁())
        End If
        If CBool(Config.Item(a.l.챙찓())) Then
            array_types.Add(a.l.챙찈())
        End If
        If array_types.Count = 1 Then
            warunek_typow = a.l.챙챖() & array_types(0)
        End If
        If (array_types.Count > 1) Then
            warunek_typow = a.l.챙찾() & String.Join(a.l.챙챘(), array_types) & a.l.챙찅()
        End If

        ' Skipped when the setting is blank after trimming or equals a sentinel piece; the next
        ' three checks compare with another sentinel and do not trim.
        If (Config.Item(a.l.챙찘()).Trim).Length > 0 Then
            If Config.Item(a.l.챙찘()) <> a.l.쯵찞() Then
                warunek_1 = a.l.챙찣() & Config.Item(a.l.챙찘()) & a.l.찟()
            End If
        End If

        If Config.Item(a.l.챙쯧()).Length > 0 Then
            If Config.Item(a.l.챙쯧()) <> a.l.챙참() Then
                warunek_2 = a.l.챙챜() & Config.Item(a.l.챙쯧()) & a.l.찟()
            End If
        End If
        If Config.Item(a.l.챙챚()).Length > 0 Then
            If Config.Item(a.l.챙챚()) <> a.l.챙참() Then
                warunek_3 = a.l.챙찚() & Config.Item(a.l.챙챚()) & a.l.챙찍()
            End If
        End If
        If Config.Item(a.l.챙챏()).Length > 0 Then
            If Config.Item(a.l.챙챏()) <> a.l.챙참() Then
                warunek_4 = a.l.챙찚() & Config.Item(a.l.챙챏()) & a.l.챙챉()
            End If
        End If
        If CBool(Config.Item(a.l.챙찙())) Then
            warunek_5 = a.l.챙찏()
        End If

        ' The document-code list is required: when it is blank, the method logs and returns the
        ' empty table without running any query.
        If Config.Item(a.l.챙찤()).Trim.Length = 0 Then
            Log(a.l.챙쯲())

            Return dataset
        Else
            ' Level values 0 to 6 each pick a column. Any other value leaves poziom_kolumna at its
            ' initial value. SearchDocuments and GetColumnValue use the same mapping, so the three
            ' must be kept in step.
            If CDbl(Config.Item(a.l.챙쯭())) = 0 Then
                poziom_kolumna = a.l.챙쯱()
            ElseIf CDbl(Config.Item(a.l.챙쯭())) = 1 Then
                poziom_kolumna = a.l.챙찺()
            ElseIf CDbl(Config.Item(a.l.챙쯭())) = 2 Then
                poziom_kolumna = a.l.챙찋()
            ElseIf CDbl(Config.Item(a.l.챙쯭())) = 3 Then
                poziom_kolumna = a.l.챙챗()
            ElseIf CDbl(Config.Item(a.l.챙쯭())) = 4 Then
                poziom_kolumna = a.l.챙챈()
            ElseIf CDbl(Config.Item(a.l.챙쯭())) = 5 Then
                poziom_kolumna = a.l.챙쯷()
            ElseIf CDbl(Config.Item(a.l.챙쯭())) = 6 Then
                poziom_kolumna = a.l.챙쯯()
            End If
            ' Comparing a String with Nothing in VB treats Nothing as empty, so an empty setting
            ' and a missing value both skip this fragment.
            If Config.Item(a.l.챙찮()) <> Nothing Then
                If Config.Item(a.l.챙찮()).ToString.Length > 0 Then
                    warunek_8 = a.l.챙쯰() & Config.Item(a.l.챙찮()) & a.l.찟()
                End If
            End If

            If Config.Item(a.l.챙쯦()) <> Nothing Then
                If Config.Item(a.l.챙쯦()).ToString.Length > 0 Then
                    Dim glebya_wyr_lista As New List(Of String)
                    glebya_wyr_lista = Config.Item(a.l.챙쯦()).ToString.Split(","c).ToList
                    warunek_lista3 = a.l.챙챇() & String.Join(a.l.챙챃(), glebya_wyr_lista) & a.l.챙챋()
                End If
            End If
            ' A value of 1 or 2 picks one of two fixed fragments; any other value adds nothing.
            If CDbl(Config.Item(a.l.챙찥())) > 0 Then
                If CDbl(Config.Item(a.l.챙찥())) = 1 Then
                    warunek_9 = a.l.챙찞()
                End If
                If CDbl(Config.Item(a.l.챙찥())) = 2 Then
                    warunek_9 = a.l.챙쯤()
                End If
            End If

            If Config.Item(a.l.챙챎()).Length > 0 Then
                warunek_6 = a.l.챙챖() & Config.Item(a.l.챙챎())
            End If

            ' Each code is translated by GtHelper.TranslateCode and kept only when a property of
            ' the result, read by name, is above zero; codes that fail this test are dropped
            ' without a log entry.
            Dim id_docs_arr As String() = Config.Item(a.l.챙찤()).Split(","c)
            Dim numbers_as_string_lista As New List(Of String)
            For Each d As String In id_docs_arr
                Dim numer As Object = GtHelper.TranslateCode(d, a.l.찾())
                If (CallByName(numer, a.l.챙찴(), CallType.Get) > 0) Then
                    numbers_as_string_lista.Add(CStr(numer))
                End If
            Next
            lista_id = String.Join(a.l.쯵(), numbers_as_string_lista.ToArray)

            ' The chosen variant is inserted twice into the query, in the same places
            ' SearchDocuments uses.
            If CBool(Config.Item(a.l.챙쯺())) Then
                wariant = a.l.챙찳()
            Else
                wariant = a.l.챙챡()
            End If
            If Config.Item(a.l.챙찊()) <> Nothing Then
                If Config.Item(a.l.챙찊()).ToString.Length > 0 Then
                    Dim lista As New List(Of String)
                    lista = Config.Item(a.l.챙찊()).ToString.Split(","c).ToList
                    warunek_lista1 = a.l.챙찻() & String.Join(a.l.챙챃(), lista) & a.l.챙챋()
                End If
            End If
            If Config.Item(a.l.챙찃()) <> Nothing Then
                If Config.Item(a.l.챙찃()).ToString.Length > 0 Then
                    Dim lista As New List(Of String)
                    lista = Config.Item(a.l.챙찃()).ToString.Split(","c).ToList
                    warunek_lista2 = a.l.챙찿() & String.Join(a.l.챙챃(), lista) & a.l.챙챋()
                End If
            End If

            ' Only recognised tokens add their fixed fragment; unknown tokens are ignored.
            If Config.Item(a.l.챙챛()) <> Nothing Then
                If Config.Item(a.l.챙챛()).ToString.Length > 0 Then
                    Dim filtry_array As New List(Of String)
                    filtry_array = Config.Item(a.l.챙챛()).ToString.Split(","c).ToList
                    Dim lista_warunkow As New List(Of String)
                    If (filtry_array.Contains(a.l.쯵찞())) Then lista_warunkow.Add(a.l.챙찑())
                    If (filtry_array.Contains(a.l.챙쯫())) Then lista_warunkow.Add(a.l.챙책())
                    If (filtry_array.Contains(a.l.챙쯹())) Then lista_warunkow.Add(a.l.챙찒())
                    If (filtry_array.Contains(a.l.챙쯳())) Then lista_warunkow.Add(a.l.챙챟())
                    If (filtry_array.Contains(a.l.챙찄())) Then lista_warunkow.Add(a.l.챙챐())
                    If (filtry_array.Contains(a.l.챙찝())) Then lista_warunkow.Add(a.l.챙찠())
                    If (filtry_array.Contains(a.l.챙찹())) Then lista_warunkow.Add(a.l.챙착())
                    If (filtry_array.Contains(a.l.챙챔())) Then lista_warunkow.Add(a.l.챙찔())
                    If (filtry_array.Contains(a.l.챙챁())) Then lista_warunkow.Add(a.l.챙찟())
                    If (filtry_array.Contains(a.l.챙찗())) Then lista_warunkow.Add(a.l.챙챀())
                    If (filtry_array.Contains(a.l.챙찢())) Then lista_warunkow.Add(a.l.챙쯮())
                    If (filtry_array.Contains(a.l.챙찀())) Then lista_warunkow.Add(a.l.챙찜())
                    ograniczenie_definiowane_join = a.l.챙챊() & String.Join(a.l.챙챘(), lista_warunkow) & a.l.찟()
                End If
            End If

            ' Uses substring Contains on the raw setting rather than split tokens, so a token that
            ' occurs inside a longer one also matches.
            If Config.Item(a.l.챙쯴()) <> Nothing Then
                If Config.Item(a.l.챙쯴()).ToString.Length > 0 Then
                    Dim wyrazenie_LIST As New List(Of String)
                    If Config.Item(a.l.챙쯴()).Contains(a.l.쯵쯤()) Then
                        wyrazenie_LIST.Add(a.l.챙쯽())
                    End If
                    If Config.Item(a.l.챙쯴()).Contains(a.l.쯵챎()) Then
                        wyrazenie_LIST.Add(a.l.챙챠())
                    End If
                    If Config.Item(a.l.챙쯴()).Contains(a.l.쯵찴()) Then
                        wyrazenie_LIST.Add(a.l.챙챞())
                    End If
                    If Config.Item(a.l.챙쯴()).Contains(a.l.쯵쯺()) Then
                        wyrazenie_LIST.Add(a.l.챙찡())
                    End If
                    If Config.Item(a.l.챙쯴()).Contains(a.l.쯵찳()) Then
                        wyrazenie_LIST.Add(a.l.챙챌())
                    End If
                    If Config.Item(a.l.챙쯴()).Contains(a.l.쯵챡()) Then
                        wyrazenie_LIST.Add(a.l.챙쯬())
                    End If
                    warunek_wyrazenie = a.l.챙챊() & String.Join(a.l.챙쯼(), wyrazenie_LIST) & a.l.찟()

                End If
            End If
            If Config.Item(a.l.챙쯻()) <> Nothing Then
                If Config.Item(a.l.챙쯻()).Length > 0 Then
                    warunek_7 = a.l.챙찭() & Config.Item(a.l.챙쯻()) & a.l.찟()
                End If
            End If
            ' The fragment order here is fixed; the query is the fixed pieces with whichever
            ' fragments were filled, empty ones adding nothing.
            query = a.l.챙찇() & poziom_kolumna & a.l.챙찵() & wariant & a.l.챙찕() & wariant & a.l.챝찰() & dodatek & a.l.챝쯵() & lista_id & a.l.챝챙() & warunek_lista1 & warunek_lista2 &
                warunek_1 & ograniczenie_definiowane_join & warunek_wyrazenie & warunek_2 & warunek_3 & warunek_4 & warunek_8 & warunek_7 & warunek_lista3 &
                warunek_9 & warunek_daty & warunek_flagi & warunek_typow & warunek_5 & warunek_6 & a.l.챝챝()
            Try

                Using sql As New SqlClient.SqlConnection(constring)
                    Using da As New SqlClient.SqlDataAdapter(query, sql)
                        da.Fill(dataset)
                    End Using
                End Using

                ' When the mode setting matches and a level list is configured, each row whose
                ' target column is null or empty gets a value from GetValueFromColumns, which
                ' tries the listed levels in order.
                If (Config.Item(a.l.챝채()) = a.l.챝찖()) Then
                    If Config.Item(a.l.챝쯿()).Split(","c).Count() > 0 Then
                        For Each row As DataRow In dataset.Rows
                            If IsDBNull(row.Item(a.l.챝찶())) OrElse row.Item(a.l.챝찶()) = a.l.찾() Then
                                row.Item(a.l.챝찶()) = GetValueFromColumns(CInt(row.Item(a.l.쯵챗())), Config.Item(a.l.챝쯿()).Split(","c))
                            End If
                        Next
                    End If
                End If
                Return dataset
            Catch ex As SqlClient.SqlException
                Log(a.l.쯵챞() & query)
                Log(a.l.쯵찙() & ex.ToString)

            Catch ex As Exception
                Log(a.l.챝쯾() & ex.ToString)
            End Try
        End If

        Return dataset

    End Function

    ''' <summary>
    ''' Uses the same level column and variant as GetDocuments, but the condition text comes from
    ''' the caller and goes into the query unchanged. Only SqlException is caught here, so other
    ''' errors, including those from the fill-in loop, reach the caller.
    ''' </summary>
    Public Function SearchDocuments(ByVal warunek As String) As Object
        Dim constring As String = DBConnect.GetConnectString()
        Dim zapytanie As String = a.l.찾()
        Dim wynik As New DataTable
        Dim wariant As String = a.l.찾()
        Dim poziom_kolumna As String = a.l.찾()
        If CBool(Config.Item(a.l.챙쯺())) Then
            wariant = a.l.챙찳()
        Else
            wariant = a.l.챙챡()
        End If
        If CDbl(Config.Item(a.l.챙쯭())) = 0 Then
            poziom_kolumna = a.l.챙쯱()
        ElseIf CDbl(Config.Item(a.l.챙쯭())) = 1 Then
            poziom_kolumna = a.l.챙찺()
        ElseIf CDbl(Config.Item(a.l.챙쯭())) = 2 Then
            poziom_kolumna = a.l.챙찋()
        ElseIf CDbl(Config.Item(a.l.챙쯭())) = 3 Then
            poziom_kolumna = a.l.챙챗()
        ElseIf CDbl(Config.Item(a.l.챙쯭())) = 4 Then
            poziom_kolumna = a.l.챙챈()
        ElseIf CDbl(Config.Item(a.l.챙쯭())) = 5 Then
            poziom_kolumna = a.l.챙쯷()
        ElseIf CDbl(Config.Item(a.l.챙쯭())) = 6 Then
            poziom_kolumna = a.l.챙쯯()
        End If

        zapytanie = a.l.챝찼() & poziom_kolumna & a.l.챙찵() & wariant & a.l.챙찕() & wariant & a.l.챝찬() & warunek & a.l.챝찦()

        Try

            Using sql As New SqlClient.SqlConnection(constring)
                Using da As New SqlClient.SqlDataAdapter(zapytanie, sql)
                    da.Fill(wynik)
                End Using
            End Using

            If (Config.Item(a.l.챝채()) = a.l.챝찖()) Then
                If Config.Item(a.l.챝쯿()).Split(","c).Count() > 0 Then
                    For Each row As DataRow In wynik.Rows
                        If IsDBNull(row.Item(a.l.챝찶())) OrElse row.Item(a.l.챝찶()) = a.l.찾() Then
                            row.Item(a.l.챝찶()) = GetValueFromColumns(CInt(row.Item(a.l.쯵챗())), Config.Item(a.l.챝쯿()).Split(","c))
                        End If
                    Next
                End If
            End If

            Return wynik
        Catch ex As SqlClient.SqlException
            Log(a.l.쯵챞() & zapytanie)
            Log(a.l.쯵찙() & ex.ToString)

        End Try

        Return wynik

    End Function

    ''' <summary>
    ''' Collects the distinct non-null values of one column and the distinct ids of the input rows,
    ''' then queries for documents matching either set. Rows already in the input are removed from
    ''' the result, and one column is cleared on the rest. The id column is read with CInt outside
    ''' any Try, so it must not be null.
    ''' </summary>
    Public Function GetRelatedDocuments(ByVal dokumenty As DataTable) As Object
        Dim lista_fk As New List(Of Integer)
        Dim lista_firm As New List(Of Integer)
        For Each row As DataRow In dokumenty.Rows
            If (Not IsDBNull(row.Item(a.l.챝쯢()))) Then
                If (Not lista_fk.Contains(CInt(row.Item(a.l.챝쯢())))) Then
                    lista_fk.Add(CInt(row.Item(a.l.챝쯢())))
                End If
            End If
            If (Not lista_firm.Contains(CInt(row.Item(a.l.찈())))) Then
                lista_firm.Add(CInt(row.Item(a.l.찈())))
            End If

        Next

        Dim constring As String = DBConnect.GetConnectString()
        Dim zapytanie As String = a.l.찾()
        Dim wynik As New DataTable
        Dim id_fk As String = a.l.찾()
        Dim id_firm As String = a.l.찾()
        If lista_fk.Count > 0 Then
            id_fk = String.Join(a.l.쯵(), lista_fk.ToArray)
        End If

        If lista_firm.Count > 0 Then
            id_firm = String.Join(a.l.쯵(), lista_firm.ToArray)
        End If

        Dim Ograniczenie_ID As String = a.l.찾()
        If id_fk.Trim.Length > 0 Then
            Ograniczenie_ID &= a.l.챝챓() & id_fk.Trim & a.l.찟()
        End If
        ' The joining piece is added only when both id lists are present; with an empty input
        ' table, both are empty and the query is the two outer pieces alone.
        If id_fk.Trim.Length > 0 AndAlso id_firm.Trim.Length > 0 Then
            Ograniczenie_ID &= a.l.챙챘()
        End If
        If id_firm.Trim.Length > 0 Then
            Ograniczenie_ID &= a.l.챝챂() & id_firm.Trim & a.l.찟()
        End If
        zapytanie = a.l.챝창() & Ograniczenie_ID & a.l.챝찧()
        Try

            Using sql As New SqlClient.SqlConnection(constring)
                Using da As New SqlClient.SqlDataAdapter(zapytanie, sql)
                    da.Fill(wynik)
                End Using
            End Using
            For it As Integer = wynik.Rows.Count - 1 To 0 Step -1
                If (lista_firm.Contains(CInt(wynik.Rows.Item(it).Item(a.l.찈())))) Then

                    ' Delete only marks the row; AcceptChanges below removes marked rows, so the
                    ' returned table holds only documents that were not in the input.
                    wynik.Rows.Item(it).Delete()

                Else
                    wynik.Rows.Item(it).Item(a.l.챝쯥()) = DBNull.Value
                End If

            Next

            wynik.AcceptChanges()

            Return wynik

        Catch ex As SqlClient.SqlException
            Log(a.l.쯵챞() & zapytanie)
            Log(a.l.쯵찙() & ex.ToString)

        End Try

        Return wynik

    End Function

    ''' <summary>
    ''' Tries each level in the order given and returns the first non-empty value. Example: with
    ''' "3,1", level 1 is read only when level 3 gives an empty value. A non-numeric entry or a
    ''' failed read is logged and the next entry is tried; when none gives a value, the method
    ''' returns the value its locals start with.
    ''' </summary>
    Public Function GetValueFromColumns(ByVal documentId As Integer, ByVal kolumny As String()) As Object
        For Each p As String In kolumny
            Try
                Dim wartosc As String = CStr(GetColumnValue(documentId, CInt(p)))
                If wartosc.Length > 0 Then

                    Return wartosc

                End If
            Catch ex As Exception
                Log(a.l.챝쯣() & ex.Message)
            End Try

        Next
        Return a.l.찾()

    End Function

    ''' <summary>
    ''' Maps the level to a column the same way GetDocuments does; a level outside 0 to 6 leaves the
    ''' column empty. The query uses documentId twice, and the method returns the first field of the
    ''' first row as text.
    ''' </summary>
    Public Function GetColumnValue(ByVal documentId As Integer, ByVal poziom As Integer) As Object
        Dim constring As String = DBConnect.GetConnectString()
        Dim query As String = a.l.찾()
        Dim kolumna As String = a.l.찾()
        If (poziom = 0) Then
            kolumna = a.l.챙쯱()
        ElseIf (poziom = 1) Then
            kolumna = a.l.챙찺()
        ElseIf (poziom = 2) Then
            kolumna = a.l.챙찋()
        ElseIf (poziom = 3) Then
            kolumna = a.l.챙챗()
        ElseIf (poziom = 4) Then
            kolumna = a.l.챙챈()
        ElseIf (poziom = 5) Then
            kolumna = a.l.챙쯷()
        ElseIf (poziom = 6) Then
            kolumna = a.l.챙쯯()
        End If
        query = a.l.챝찌() & kolumna & a.l.챝찐() & CStr(documentId) & a.l.챝챒() & CStr(documentId)
        Using connection As New SqlClient.SqlConnection(constring)
            Using command As New SqlClient.SqlCommand(query, connection)
                connection.Open()
                Using reader As SqlClient.SqlDataReader = command.ExecuteReader()
                    ' The result of Read is not checked. With no row, GetValue throws, and
                    ' GetValueFromColumns logs that and moves on. A DBNull value becomes an empty
                    ' string through ToString, so the next level is tried.
                    reader.Read()
                    Return reader.GetValue(0).ToString
                End Using
            End Using
        End Using
    End Function

End Class
