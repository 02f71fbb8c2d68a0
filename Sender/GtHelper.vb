' Helper routines for a program that drives an InsERT GT application over COM, reads settings and
' reference data from SQL Server, turns DataRow values into text, maps codes through fixed lookup
' tables, posts a notification over HTTP and uploads files over FTP. The module-level GtApp, GTObj
' and Addins references are shared state: Connect creates them and Disconnect releases them, so
' Connect must succeed before any code that uses GtApp. FillTemplate builds its text from
' TranslateCode and Replace_, and CleanText runs Replace_ plus the same removal steps. Most
' failures are caught here and reported through ShowMessage, a False result or a fallback value
' rather than rethrown.
Imports System.Text
Imports System.Xml
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Web
Imports InsERT
Imports System.Data.SqlClient
Module GtHelper


    ''' <summary>
    ''' Returns True or False boxed in Object because no return type is declared. One branch opens
    ''' the session from NavireoParameter, the other through a GT object filled from Config. Both
    ''' branches share the Nothing check and the final property write, and any exception shows two
    ''' messages and returns False.
    ''' </summary>
    Public Function Connect() ' As Object

        Try
            ' Addins is created before either branch because the GT branch needs it to pass the
            ' configured passwords through Szyfruj.
            Addins = CreateObject(a.l.채쯭(), a.l.찾())
            If NavireoParameter IsNot Nothing Then

                GtApp = New Navireo()
                ' The method name is resolved at run time, so a wrong name surfaces as an
                ' exception in the Catch below.
                CallByName(GtApp, a.l.채찺(), CallType.Method, NavireoParameter)
            Else
                GTObj = CreateObject(a.l.채찋(), a.l.찾())


                ' This guard handles a Nothing result; exceptions from CreateObject go to the
                ' Catch instead.
                If GTObj Is Nothing Then
                    ShowMessage(a.l.채챗())
                    Return False
                End If

                GTObj.Produkt = ProduktEnum.gtaProduktSubiekt
                GTObj.Serwer = Config.Item(a.l.쯵챟())
                GTObj.Baza = Config.Item(a.l.쯵찠())
                ' IIf evaluates both enum values before choosing. A true setting selects mixed
                ' authentication and false selects Windows authentication. A value that CBool
                ' cannot convert throws and is caught below.
                GTObj.Autentykacja = IIf(CBool(Config.Item(a.l.쯵찄())), AutentykacjaEnum.gtaAutentykacjaMieszana, AutentykacjaEnum.gtaAutentykacjaWindows)
                GTObj.Uzytkownik = Config.Item(a.l.쯵챐())
                GTObj.UzytkownikHaslo = Addins.Szyfruj(Config.Item(a.l.쯵찝()))
                GTObj.Operator = Config.Item(a.l.채챈())
                GTObj.OperatorHaslo = Addins.Szyfruj(Config.Item(a.l.채쯷()))


                ' The cast to _GT exposes Uruchom, and its result becomes the shared GtApp used by
                ' every later late-bound call.
                GtApp = CType(GTObj, _GT).Uruchom(0, 6)
            End If

            If GtApp Is Nothing Then
                ShowMessage(a.l.채쯯())
                Return False
            End If

            ' Reads a property of GtApp by name, then sets a property on the returned object to
            ' False. This runs only after GtApp is known to be non-Nothing.
            CallByName(CallByName(GtApp, a.l.채찮(), CallType.Get), a.l.채쯰(), CallType.Let, False)

        Catch ex As Exception

            ShowMessage(a.l.채쯦())
            ShowMessage(ex.Message)
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Exceptions are swallowed and True is returned in every case. GC.Collect runs after the three
    ''' references are cleared so the released COM wrappers can be collected.
    ''' </summary>
    Public Function Disconnect()
        Try
            CallByName(GtApp, a.l.채챇(), CallType.Method)

            GtApp = Nothing
            GTObj = Nothing
            Addins = Nothing
            GC.Collect()
        Catch ex As Exception

        End Try

        Return True

    End Function
    ''' <summary>
    ''' Returns the first column of the first row as text, or the fallback from a.l.찾() when the
    ''' connection fails or is not open. An empty result set also ends there: Read returns False, so
    ''' GetValue throws and the Catch returns the fallback. A NULL value becomes the text that
    ''' DBNull.ToString gives.
    ''' </summary>
    Public Function LoadXmlSettings()
        Dim xml As String
        Dim sql As String = a.l.채챃()
        Dim conStr As String = DBConnect.GetConnectString()
        Try
            Using con As New SqlConnection(conStr)
                Using cmd As New SqlCommand(sql, con)
                    con.Open()
                    If con.State <> ConnectionState.Open Then Return a.l.찾()

                    Using dr = cmd.ExecuteReader
                        dr.Read()
                        xml = dr.GetValue(0).ToString
                    End Using

                End Using
            End Using
        Catch ex As Exception
            Return a.l.찾()
        End Try
        Return xml
    End Function
    ''' <summary>
    ''' Makes two positional passes, each replacing oldChars(i) with newChars(i). The second pass
    ''' works on the output of the first, so their order matters. Each replacement string must be at
    ''' least as long as its source or the loop indexes past its end. For example, pairs a→x and b→y
    ''' turn "abc" into "xyc". Two substrings are then removed.
    ''' </summary>
    Public Function Replace_(ByVal s As String)


        Dim oldChars As Char() = a.l.채챋().ToCharArray()
        Dim newChars As Char() = a.l.채찥().ToCharArray()
        Dim i As Integer
        For i = 0 To oldChars.GetUpperBound(0)
            s = s.Replace(oldChars(i), newChars(i))
        Next

        oldChars = a.l.채찞().ToCharArray()
        newChars = a.l.채쯤().ToCharArray()

        For i = 0 To oldChars.GetUpperBound(0)
            s = s.Replace(oldChars(i), newChars(i))
        Next
        s = s.Replace(a.l.챘(), a.l.찾())
        s = s.Replace(a.l.채챎(), a.l.찾())
        Return s
    End Function
    ''' <summary>
    ''' Sends the application version, the URL-encoded License.창 value, the login joined with the
    ''' file name, and the OS version with its bitness as one UTF-8 body. The call waits at most
    ''' 1000 ms. The response is read and discarded, and every error is swallowed, so the result is
    ''' always True.
    ''' </summary>
    Public Function NotifyKlerk(ByVal LoginKlerk As String, ByVal filename As String)

        Try
            Dim http As HttpWebRequest = DirectCast(WebRequest.Create(a.l.채찴()), HttpWebRequest)
            Dim postData As String = a.l.채쯺() & AppVersion() & a.l.채찳() & HttpUtility.UrlEncode(License.창) & a.l.채챡() & HttpUtility.UrlEncode(LoginKlerk & a.l.채챑() & filename) & a.l.채찊() & HttpUtility.UrlEncode(Environment.OSVersion.VersionString & a.l.챉() & If(Environment.Is64BitOperatingSystem, a.l.채찃(), a.l.채찻()))
            Dim postBytes As Byte() = Encoding.UTF8.GetBytes(postData)

            http.Timeout = 1000
            http.UserAgent = a.l.채찿()
            http.Method = a.l.쯵쯶()
            http.ContentType = a.l.쯵찛()
            ' ContentLength must equal the encoded byte count and has to be set before
            ' GetRequestStream is called.
            http.ContentLength = postBytes.Length

            Dim requestStream As Stream = http.GetRequestStream()

            requestStream.Write(postBytes, 0, postBytes.Length)
            requestStream.Close()

            Dim responseStream As Stream = DirectCast(http.GetResponse(), HttpWebResponse).GetResponseStream()
            Using reader As New StreamReader(responseStream)
                reader.ReadToEnd()
            End Using
        Catch
        End Try
        Return True
    End Function

    Public Function AppVersion()
        Dim parts As String() = My.Application.Info.Version.ToString().Split(New Char() {"."c})
        Return parts(0) & a.l.찞() & parts(1) & a.l.찞() & parts(2)
    End Function

    ''' <summary>
    ''' Seeds key 0 with a default entry, then adds one id-to-name pair per row. A row with id 0 or
    ''' a repeated id makes Dictionary.Add throw ArgumentException. That is not a SqlException, so
    ''' it propagates, although Finally still disposes the connection.
    ''' </summary>
    Public Function GetIdNameList()
        Dim sql As String = a.l.채챛()
        Dim conStr As String = DBConnect.GetConnectString()
        Dim con As SqlConnection
        Dim dr As SqlDataReader
        Dim list As New Dictionary(Of Integer, String)
        list.Add(0, a.l.채찑())
        Try
            con = New SqlConnection(conStr)
            Dim cmd As SqlCommand = con.CreateCommand()
            cmd.CommandText = sql
            con.Open()
            dr = cmd.ExecuteReader()
            While dr.Read()
                list.Add(CInt(dr.GetSqlInt32(0).ToString()), dr.GetString(1))
            End While
            con.Close()
            Return list
        Catch ex As SqlException
            ' After a SqlException the caller still gets the seeded entry plus any rows already
            ' read.
            ShowMessage(a.l.쯵찙() & ex.ToString())
        Finally
            ' The null-conditional call covers the case where the SqlConnection constructor threw
            ' before con was assigned.
            con?.Dispose()
        End Try
        Return list
    End Function

    ''' <summary>
    ''' All six keys are pre-filled, so the returned dictionary always contains them, even after a
    ''' SqlException. With no row, or a NULL in any read column, the indexer or CStr throws a
    ''' non-SQL exception that this method does not catch.
    ''' </summary>
    Public Function GetCompanyData()
        Dim conStr As String = DBConnect.GetConnectString()
        Dim sql As String = a.l.찾()
        Dim data As New Dictionary(Of String, String)
        data.Add(a.l.채쯫(), a.l.찾())
        data.Add(a.l.채책(), a.l.찾())
        data.Add(a.l.채쯹(), a.l.찾())
        data.Add(a.l.채찒(), a.l.찾())
        data.Add(a.l.채쯳(), a.l.찾())
        data.Add(a.l.채챟(), a.l.찾())
        sql = a.l.채찄()
        Try
            Using con As New SqlConnection(conStr)
                Using cmd As New SqlCommand(sql, con)
                    con.Open()
                    Using dr As SqlDataReader = cmd.ExecuteReader()
                        dr.Read()
                        data(a.l.채쯫()) = CStr(dr(a.l.채쯵()))
                        data(a.l.채책()) = CStr(dr(a.l.쯵챇()))
                        data(a.l.채쯹()) = CStr(dr(a.l.채챐()))
                        data(a.l.채찒()) = CStr(dr(a.l.채찝()))
                        data(a.l.채쯳()) = CStr(dr(a.l.채찠()))
                        data(a.l.채챟()) = CStr(dr(a.l.채찹()))
                    End Using
                End Using
            End Using
        Catch ex As SqlException
            ShowMessage(a.l.쯵찙() & ex.ToString())
            Return data
        End Try
        Return data
    End Function

    ''' <summary>
    ''' Substitutes placeholders in a fixed order, then strips a set of substrings. The stripping
    ''' runs after substitution, so it also affects inserted values. Columns wrapped in IsDBNull
    ''' fall back to a fixed string, while the others go straight to CStr, which throws on DBNull.
    ''' row is passed ByRef but is only read.
    ''' </summary>
    Public Function FillTemplate(ByVal template As String, ByRef row As DataRow, Optional ByVal raw As Boolean = False)
        Dim text As String = a.l.찾()
        text = template
        text = text.Replace(a.l.채착(), CStr(row(a.l.찅())))
        text = text.Replace(a.l.채챔(), CStr(If(IsDBNull(row(a.l.채찔())), a.l.채챁(), row(a.l.채찔()))))
        text = text.Replace(a.l.채찟(), CStr(If(IsDBNull(row(a.l.채쯵())), a.l.채챁(), row(a.l.채쯵()))))
        text = text.Replace(a.l.채찗(), CStr(If(IsDBNull(row(a.l.쯵챇())), a.l.채챁(), row(a.l.쯵챇()))))
        text = text.Replace(a.l.채챀(), CStr(If(IsDBNull(row(a.l.채찹())), a.l.채챁(), row(a.l.채찹()))))
        text = text.Replace(a.l.채찢(), CStr(row(a.l.찝())))
        ' The date column is converted to text and parsed back under the current culture. Each of
        ' these four lines then formats the parsed date with its own pattern for its own
        ' placeholder.
        text = text.Replace(a.l.채쯮(), DateTime.Parse(CStr(row(a.l.찘()))).ToString(a.l.챙챑()))
        text = text.Replace(a.l.채찀(), DateTime.Parse(CStr(row(a.l.찘()))).ToString(a.l.채찜()))
        text = text.Replace(a.l.채챊(), DateTime.Parse(CStr(row(a.l.찘()))).ToString(a.l.채쯴()))
        text = text.Replace(a.l.채쯽(), DateTime.Parse(CStr(row(a.l.찘()))).ToString(a.l.채챠()))
        text = text.Replace(a.l.채챞(), CStr(row(a.l.채찡())))
        text = text.Replace(a.l.채챌(), CStr(row(a.l.찈())))
        text = text.Replace(a.l.채쯬(), CStr(row(a.l.찄())))
        ' This call uses the no-kind table of TranslateCode. The next line looks up the same code
        ' in the table keyed by another column of the row.
        text = text.Replace(a.l.채쯼(), CStr(TranslateCode(CStr(row(a.l.챖())), a.l.찾())))
        text = text.Replace(a.l.채쯻(), CStr(TranslateCode(CStr(row(a.l.챖())), CStr(row(a.l.쯵찤())))))
        text = text.Replace(a.l.챘(), a.l.찾())
        text = text.Replace(a.l.챙쯩(), a.l.찾())
        text = text.Replace(a.l.쯵(), a.l.찾())
        text = text.Replace(a.l.채챎(), a.l.찾())
        text = text.Replace(a.l.채찭(), a.l.찾())
        text = text.Replace(a.l.채찇(), a.l.찾())
        text = text.Replace(a.l.채찵(), a.l.찾())
        text = text.Replace(a.l.채찕(), a.l.찾())
        ' When raw is True, the two replacements, the Replace_ character mapping and the
        ' case-insensitive regex removal are all skipped.
        If Not raw Then
            text = text.Replace(a.l.찏(), a.l.챜())
            text = text.Replace(a.l.찖찰(), a.l.챜())
            text = CStr(Replace_(text))
            text = New Regex(a.l.찖쯵(), RegexOptions.IgnoreCase).Replace(text, a.l.찾())
        End If
        Return text
    End Function

    ''' <summary>
    ''' Runs the same cleanup as FillTemplate's non-raw path but in a different order: Replace_
    ''' comes first here, and the removals follow it. Results can therefore differ from FillTemplate
    ''' for the same input.
    ''' </summary>
    Public Function CleanText(ByVal s As String)
        s = CStr(Replace_(s))
        s = s.Replace(a.l.찏(), a.l.챜())
        s = s.Replace(a.l.찖찰(), a.l.챜())
        s = s.Replace(a.l.찖찰(), a.l.챜())
        s = s.Replace(a.l.챘(), a.l.찾())
        s = s.Replace(a.l.챙쯩(), a.l.찾())
        s = s.Replace(a.l.쯵(), a.l.찾())
        s = s.Replace(a.l.채챎(), a.l.찾())
        s = s.Replace(a.l.채찭(), a.l.찾())
        s = s.Replace(a.l.채찇(), a.l.찾())
        s = s.Replace(a.l.채찵(), a.l.찾())
        s = s.Replace(a.l.채찕(), a.l.찾())
        s = New Regex(a.l.찖쯵(), RegexOptions.IgnoreCase).Replace(s, a.l.찾())
        Return s
    End Function

    ''' <summary>
    ''' Unmatched codes return the initial value of result. Codes are trimmed before matching.
    ''' </summary>
    Public Function TranslateCode(ByVal code As String, Optional ByVal kind As String = "")
        Dim result As String = a.l.찾()
        ' In this branch the table is a two-way swap: each of nine codes maps to a partner, and
        ' the next nine cases map each partner back. Translating a result a second time therefore
        ' restores the original code.
        If kind.Length = 0 OrElse kind = a.l.찾() OrElse kind = a.l.쯵찞() Then
            Select Case code.Trim()
                Case a.l.찖챙()
                    result = a.l.챙쯹()
                Case a.l.찖챝()
                    result = a.l.찖찦()
                Case a.l.찖채()
                    result = a.l.찖쯢()
                Case a.l.찖찖()
                    result = a.l.찖챓()
                Case a.l.찖쯿()
                    result = a.l.찖챂()
                Case a.l.찖찶()
                    result = a.l.챙챁()
                Case a.l.찖쯾()
                    result = a.l.찖창()
                Case a.l.찖찼()
                    result = a.l.찖찧()
                Case a.l.찖찬()
                    result = a.l.챙찀()
                Case a.l.챙쯹()
                    result = a.l.찖챙()
                Case a.l.찖찦()
                    result = a.l.찖챝()
                Case a.l.찖쯢()
                    result = a.l.찖채()
                Case a.l.찖챓()
                    result = a.l.찖찖()
                Case a.l.찖챂()
                    result = a.l.찖쯿()
                Case a.l.챙챁()
                    result = a.l.찖찶()
                Case a.l.찖창()
                    result = a.l.찖쯾()
                Case a.l.찖찧()
                    result = a.l.찖찼()
                Case a.l.챙찀()
                    result = a.l.찖찬()
            End Select
        Else
            ' The kind selects a sub-table. For the last two kinds the result is fixed and does
            ' not depend on code.
            Select Case kind.Trim()
                Case a.l.챙쯫()
                    Select Case code.Trim()
                        Case a.l.챙쯫()
                            result = a.l.찖쯥()
                        Case a.l.챙쯹()
                            result = a.l.찖쯣()
                        Case a.l.챙찄()
                            result = a.l.찖찌()
                        Case a.l.찖찦()
                            result = a.l.찖찐()
                        Case a.l.챙챔()
                            result = a.l.찖챒()
                        Case a.l.챙챁()
                            result = a.l.찖찫()
                        Case a.l.챙찀()
                            result = a.l.찖찉()
                        Case a.l.찖찧()
                            result = a.l.찖찆()
                    End Select
                Case a.l.챙쯹()
                    Select Case code.Trim()
                        Case a.l.챙쯫()
                            result = a.l.찖찱()
                        Case a.l.챙쯹()
                            result = a.l.찖쯶()
                        Case a.l.챙챔()
                            result = a.l.찖찛()
                        Case a.l.챙챁()
                            result = a.l.찖쯸()
                        Case a.l.찖찧()
                            result = a.l.찖차()
                    End Select
                Case a.l.챙쯳()
                    Select Case code.Trim()
                        Case a.l.챙쯹()
                            result = a.l.찖챆()
                        Case a.l.챙챔()
                            result = a.l.찖찂()
                        Case a.l.챙챁()
                            result = a.l.찖찪()
                        Case a.l.찖찧()
                            result = a.l.찖찯()
                    End Select
                Case a.l.찖쯢()
                    result = a.l.찖챑()
                Case a.l.챙찄()
                    result = a.l.찖쯩()
            End Select
        End If
        Return result
    End Function

    ''' <summary>
    ''' Uses the same code and kind combinations as the keyed tables of TranslateCode, but returns
    ''' different strings. The no-kind table here is keyed by the partner codes from TranslateCode's
    ''' swap table. Only a zero-length kind selects that table; the two extra kind values that
    ''' TranslateCode also accepts are not tested here.
    ''' </summary>
    Public Function TranslateName(ByVal code As String, Optional ByVal kind As String = "")
        Dim result As String = a.l.찾()
        If kind.Length = 0 Then
            Select Case code.Trim()
                Case a.l.챙쯹()
                    result = a.l.찖쯪()
                Case a.l.찖찦()
                    result = a.l.찖찎()
                Case a.l.찖쯢()
                    result = a.l.찖쯨()
                Case a.l.찖챓()
                    result = a.l.찖찲()
                Case a.l.찖챂()
                    result = a.l.찖챕()
                Case a.l.챙챁()
                    result = a.l.찖찷()
                Case a.l.찖창()
                    result = a.l.찖챍()
                Case a.l.찖찧()
                    result = a.l.찖찁()
                Case a.l.챙찀()
                    result = a.l.찖찓()
            End Select
        Else
            Select Case kind.Trim()
                Case a.l.챙쯫()
                    Select Case code.Trim()
                        Case a.l.챙쯫()
                            result = a.l.찖찈()
                        Case a.l.챙쯹()
                            result = a.l.찖챖()
                        Case a.l.챙찄()
                            result = a.l.찖찾()
                        Case a.l.찖찦()
                            result = a.l.찖챘()
                        Case a.l.챙챔()
                            result = a.l.찖찅()
                        Case a.l.챙챁()
                            result = a.l.찖찘()
                        Case a.l.챙찀()
                            result = a.l.찖찣()
                        Case a.l.찖찧()
                            result = a.l.찖쯧()
                    End Select
                Case a.l.챙쯹()
                    Select Case code.Trim()
                        Case a.l.챙쯫()
                            result = a.l.찖참()
                        Case a.l.챙쯹()
                            result = a.l.찖챜()
                        Case a.l.챙챔()
                            result = a.l.찖챚()
                        Case a.l.챙챁()
                            result = a.l.찖찚()
                        Case a.l.찖찧()
                            result = a.l.찖찍()
                    End Select
                Case a.l.챙쯳()
                    Select Case code.Trim()
                        Case a.l.챙쯹()
                            result = a.l.찖챏()
                        Case a.l.챙챔()
                            result = a.l.찖챉()
                        Case a.l.챙챁()
                            result = a.l.찖찙()
                        Case a.l.찖찧()
                            result = a.l.찖찏()
                    End Select
                Case a.l.찖쯢()
                    result = a.l.찖찤()
                Case a.l.챙찄()
                    result = a.l.찖쯲()
            End Select
        End If
        Return result
    End Function

    ''' <summary>
    ''' Normalises folder to begin and end with the separator: an empty folder becomes the separator
    ''' alone, and with separator S, "data" becomes S + "data" + S. Only the file name part of
    ''' fileName goes into the URL.
    ''' </summary>
    Public Function UploadFtp(ByVal fileName As String, Optional ByVal folder As String = "") As Boolean
        If folder.Length = 0 Then
            folder = a.l.찖찰()
        End If
        If folder.Length > 0 AndAlso folder.Substring(0, 1) <> a.l.찖찰() Then
            folder = a.l.찖찰() & folder
        End If
        If folder.Length > 0 AndAlso folder.Substring(folder.Length - 1, 1) <> a.l.찖찰() Then
            folder &= a.l.찖찰()
        End If
        ' This call sits outside Try, so a malformed address throws to the caller instead of
        ' returning False.
        Dim request As FtpWebRequest = DirectCast(WebRequest.Create(a.l.찖쯭() & Config.Item(a.l.챝찳()) & folder & Path.GetFileName(fileName.ToString())), FtpWebRequest)
        Try
            request.Method = a.l.찖쯱()
            request.Credentials = New NetworkCredential(Config.Item(a.l.찖찺()).ToString(), Config.Item(a.l.찖찋()).ToString())
            request.KeepAlive = True
            ' Uploads that share ConnectionGroup reuse kept-alive connections. The ServicePoint
            ' limit caps concurrent connections to that host at 4.
            request.ConnectionGroupName = ConnectionGroup
            request.ServicePoint.ConnectionLimit = 4
            request.UsePassive = True
            request.UseBinary = True
            ' A value that CBool cannot convert throws inside the Try and ends in the False path.
            If CBool(Config.Item(a.l.찖챗())) Then
                request.EnableSsl = True
            End If
            ' The whole file is read into memory so ContentLength can be set before the request
            ' stream is opened.
            Dim bytes As Byte() = File.ReadAllBytes(fileName.ToString())
            request.ContentLength = bytes.Length
            Using requestStream As Stream = request.GetRequestStream()
                requestStream.Write(bytes, 0, bytes.Length)
                requestStream.Close()
            End Using
        Catch ex As Exception
            ' Errors are shown and not rethrown; False tells the caller the upload failed.
            ShowMessage(a.l.찖챈() & ex.Message)
            Return False
        End Try
        Return True
    End Function

End Module
