' Runs one send job from the command line. It reads the arguments, checks the license, loads and
' opens a session, connects to the ERP through GtHelper and builds a DataTable of documents,
' either from a list given as the third argument or from Documents.GetDocuments. After
' Documents.GenerateFiles writes the files, up to four actions run in a fixed order: email through
' SendIndividually or SendGrouped, FTP upload, copy to a folder, and a web call. Module fields
' such as Config, Variables, Session, Documents, EmailOverride and ListProvided are set in Main
' and read by the send methods, so those methods depend on Main having filled them first. Each
' action records its results through Documents.ClearLock, Helpers.JobHelper.LogJob and
' Mailer.Report, and the run ends with Mailer.SendReport, Session.Close and TrimLog.
Imports System.IO
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports InsERT

Public Module Glowny

    ''' <summary>
    ''' Every switch in this module is read as CBool(Config.Item(key)), so each such value must
    ''' convert to Boolean. A value that does not makes CBool throw, and during a run that ends in
    ''' Main's outer catch.
    ''' </summary>
    Public Config As New KolejkaSlownikow(Of String, String)
    ''' <summary>
    ''' Stays Nothing until Main assigns it from GtHelper.GetCompanyData. Both send methods pass it
    ''' to their template calls, so they must run after that assignment.
    ''' </summary>
    Public Variables As Dictionary(Of String, String)
    Public Encoder As New Crypto
    Public Session As New RunSession
    Public License As New 쯾
    ''' <summary>
    ''' Only Main sets this, and only to True, when the license check fails. It blocks the FTP,
    ''' folder and web actions but not the email action, which has no DemoMode test.
    ''' </summary>
    Public DemoMode As Boolean = False
    Public Documents As New SelectDocument
    Public ComputerName As String = Environment.MachineName
    ''' <summary>
    ''' Taken from the fourth argument only when exactly four arguments are given. With five, the
    ''' fourth argument is not read and this keeps its start value.
    ''' </summary>
    Public ExtraArgument As String = a.l.찾()
    ''' <summary>
    ''' Filled from the fifth argument. When its length is above zero, it replaces the recipient of
    ''' every mail in both SendIndividually and SendGrouped.
    ''' </summary>
    Public EmailOverride As String = a.l.찾()
    ''' <summary>
    ''' Main sets this whenever a third argument is given. SendGrouped then skips its send limit.
    ''' </summary>
    Public ListProvided As Boolean = False
    Public GtApp As Object = Nothing
    Public oGT As Reflection.Assembly
    Public GTObj As Object
    Public Addins As Dodatki
    ' Set only where the ERP is reached through Navireo; Connect then logs in with it.
    Public NavireoParameter As String = Nothing
    ' FTP uploads of one run share this connection group.
    Public ConnectionGroup As String = Nothing

    ''' <summary>
    ''' The process exits with code 1 here, so that a caller can tell it from a normal end.
    ''' </summary>
    Public Sub OnUnhandledException(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        Dim ex As Exception = CType(e.ExceptionObject, Exception)
        GtHelper.NotifyKlerk(ex.Message, ex.StackTrace)
        Environment.Exit(1)
    End Sub

    ''' <summary>
    ''' Disconnects from the ERP and closes the session before exiting with code 0. The report is
    ''' not sent. Because Main sets Console.TreatControlCAsInput to True, Ctrl+C is read as input
    ''' and does not raise this event, while Ctrl+Break still does.
    ''' </summary>
    Public Sub OnCancelKeyPress(ByVal sender As Object, ByVal e As ConsoleCancelEventArgs)
        Log(a.l.챝찚())
        GtHelper.Disconnect()
        Session.Close()
        Log(a.l.챝찍())
        Environment.Exit(0)
        End
    End Sub

    ''' <summary>
    ''' STAThread makes the main thread a single-threaded COM apartment, which governs how COM
    ''' objects created on it are called.
    ''' </summary>
    <STAThread>
    Public Sub Main(ByVal args As String())
        ' Setting TreatControlCAsInput throws an IOException when the process has no console
        ' input, for example when input is redirected. Both handlers are already attached by then,
        ' and the empty catch lets the run continue.
        Try
            AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf OnUnhandledException
            AddHandler Console.CancelKeyPress, AddressOf OnCancelKeyPress
            Console.TreatControlCAsInput = True
        Catch ex As Exception
        End Try
        Dim tabela As DataTable
        License.챙()
        ' Only a False result turns demo mode on. Nothing else in the module resets DemoMode.
        If License.쯿() = False Then
            DemoMode = True
        End If
        ' With fewer than two arguments, only the usage text and the assembly version are printed.
        ' Main then ends without touching the session or calling GtHelper.Disconnect.
        If args.Length < 2 Then
            Console.WriteLine(a.l.챝챏 & Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString())
            Console.WriteLine(a.l.챝챉)
            Console.WriteLine(a.l.찾)
            Console.WriteLine(a.l.챝찙 & Path.GetFileName(Diagnostics.Process.GetCurrentProcess().MainModule.FileName) & a.l.챝찏)
            If DemoMode
                Console.WriteLine(a.l.챝찤)
            End If
        Else
            If args.Length >= 2
                ' When the first argument equals this constant and the second is non-empty, Main
                ' only prints Encoder.Encrypt of the second argument. Nothing is loaded or
                ' connected.
                If args(0) = a.l.챝쯲 AndAlso args(1).Length > 0
                    Console.WriteLine(Encoder.Encrypt(args(1)))
                    ' Returning here skips the GtHelper.Disconnect() call at the end of Main.
                    Return
                Else
                    Try
                        ' The run goes on only when Session.Load accepts the second argument. Any
                        ' other first argument does nothing but reach GtHelper.Disconnect().
                        If args(0) = a.l.챝쯭 AndAlso Session.Load(args(1))
                            Session.Open()
                            Log(a.l.챝쯱 & Session.Id)
                            ' Variables must be filled before the send methods run, because their
                            ' templates read it.
                            Variables = GtHelper.GetCompanyData()
                            Dim wersja As String = GtHelper.LoadXmlSettings()
                            ' The part of the version string before the first dot is read as a
                            ' whole number. "10.4" gives 10, which is below 11 and only logs a
                            ' warning, while "11.0" logs nothing; in both cases the run continues.
                            ' A first part that is not a number makes CInt throw into the outer
                            ' catch, which stops the run.
                            If wersja <> a.l.찾 AndAlso CInt(wersja.Split("."c)(0)) < 11 Then
                                Log(a.l.챝찺)
                            End If
                            ' A failed connection disconnects and leaves Main at once, so no
                            ' documents are read and the final Disconnect is not reached.
                            If GtHelper.Connect() = False
                                Log(a.l.챝찋)
                                GtHelper.Disconnect()
                                Exit Sub
                            End If
                            If args.Length >= 3
                                ' The third argument is read as a file path only when it lacks a
                                ' certain substring and names an existing file. Otherwise the
                                ' argument text itself goes to SearchDocuments. Either way
                                ' ListProvided is set, and an existing file at that path is
                                ' deleted at the end of a completed run.
                                If args(2).Contains(a.l.쯵()) = False AndAlso File.Exists(args(2)) = True
                                    tabela = Documents.SearchDocuments(File.ReadAllText(args(2)))
                                Else
                                    tabela = Documents.SearchDocuments(args(2))
                                End If
                                ListProvided = True
                            Else
                                tabela = Documents.GetDocuments()
                            End If

                            ' Related documents are merged in, and the table is reordered by where
                            ' a column value stands in kolejnosc. Array.IndexOf gives that
                            ' position, so the comparison ranks a row with 6 (position 0) before
                            ' one with 14 (position 1). A value absent from the array gets -1 and
                            ' ranks before all listed ones. Merge appends the related rows when
                            ' tabela has no primary key and combines rows that share a key when it
                            ' has one.
                            If CBool(Config.Item(a.l.챝챗)) AndAlso tabela.Rows.Count > 0
                                Dim powiazane As DataTable = Documents.GetRelatedDocuments(tabela)
                                tabela.Merge(powiazane)
                                Dim kolejnosc As Integer() = {6, 14, 67, 2, 62, 21, 4, 16, 11}
                                tabela = SortowanieTabel.Sort(tabela, Function(x As DataRow, y As DataRow) Array.IndexOf(kolejnosc, x(a.l.챖)).CompareTo(Array.IndexOf(kolejnosc, y(a.l.챖)))).ToTable()
                            End If
                            If args.Length = 4 AndAlso args(3).ToLower() <> a.l.챝챈
                                ExtraArgument = args(3)
                            End If
                            If args.Length = 5
                                EmailOverride = args(4)
                            End If
                            ' The number of enabled actions (email, FTP, folder, web) is written
                            ' to the console before any work starts. The count does not steer
                            ' anything else.
                            Dim wlaczone As Integer = 0
                            If CBool(Config.Item(a.l.챙챕))
                                wlaczone += 1
                            End If
                            If CBool(Config.Item(a.l.챙챍))
                                wlaczone += 1
                            End If
                            If CBool(Config.Item(a.l.챙찓))
                                wlaczone += 1
                            End If
                            If CBool(Config.Item(a.l.챝쯷))
                                wlaczone += 1
                            End If
                            Console.WriteLine(wlaczone)
                            ' The flag tested here affects the FTP, folder and web actions the
                            ' same way DemoMode does, since each of them requires it to be False.
                            ' Either condition writes one log line here.
                            If CBool(Config.Item(a.l.챝찱)) Or DemoMode
                                Log(a.l.챝쯯)
                            End If
                            ' When no action is enabled, the preparation through
                            ' Session.MakeRunFolder and Documents.GenerateFiles(tabela) is skipped
                            ' as well.
                            If Not CBool(Config.Item(a.l.챙챕)) And Not CBool(Config.Item(a.l.챙챍)) And Not CBool(Config.Item(a.l.챙찓)) And Not CBool(Config.Item(a.l.챝쯷))
                                Log(a.l.챝찮)
                            Else
                                Log(a.l.챝쯰)
                                ' Session.MakeRunFolder runs before Documents.GenerateFiles. The
                                ' FTP and folder actions later read the generated files through
                                ' Documents.UnsentFilePaths or through a path built from
                                ' Session.OutputFolder and Session.Id.
                                Session.MakeRunFolder()
                                Log(a.l.챝쯦 & tabela.Rows.Count & a.l.챝챇)
                                Console.WriteLine(a.l.챝챃)
                                PGrant.ExecuteMaintenance()
                                Documents.GenerateFiles(tabela)
                            End If

                            ' Only two delivery modes are matched. A configured mode that matches
                            ' neither sends no mail, though the report section is still opened and
                            ' closed.
                            If CBool(Config.Item(a.l.챙챕))
                                Log(a.l.챝챋 & Config.Item(a.l.챝찥))
                                Mailer.BeginSection(a.l.챝찞)
                                Console.WriteLine(a.l.챝쯤)
                                If Config.Item(a.l.챝찥) = a.l.챝챎
                                    SendIndividually(tabela)
                                End If

                                If Config.Item(a.l.챝찥) = a.l.챝찴
                                    SendGrouped(tabela)
                                End If

                                Mailer.EndSection()
                            End If
                            ' Each entry of Documents.UnsentFilePaths pairs a document id, stored
                            ' as text and converted back with CInt, with a local file path. The
                            ' remote path comes from the configured template filled with that
                            ' document's row, or keeps the start value of sciezka_plikow when the
                            ' template is blank.
                            If CBool(Config.Item(a.l.챙챍)) And Not DemoMode And Not CBool(Config.Item(a.l.챝찱))
                                Log(a.l.챝쯺 & Config.Item(a.l.챝찳) & a.l.찟)
                                Mailer.BeginSection(a.l.챝챡)
                                Console.WriteLine(a.l.챝찊())
                                Console.WriteLine(Documents.UnsentFilePaths.Count)
                                Dim licznik As Integer = 1
                                Dim zaznaczone As New List(Of Integer)
                                For Each pozycja As KeyValuePair(Of String, String) In Documents.UnsentFilePaths
                                    Dim wiersz As DataRow = Documents.FindRow(tabela, CInt(pozycja.Key))

                                    Dim sciezka_plikow As String = a.l.찾
                                    If Config.Item(a.l.챝찻).Trim().Length > 0
                                        sciezka_plikow = GtHelper.FillTemplate(Config.Item(a.l.챝찻).Trim(), wiersz, True)
                                    End If
                                    Try
                                        ' A False result is turned into a WebException so that it
                                        ' takes the same catch path as a network error. The
                                        ' failure is then logged, recorded through JobHelper and
                                        ' added to the report, and ClearLock is not called.
                                        If Not GtHelper.UploadFtp(pozycja.Value, sciezka_plikow) Then Throw New WebException(a.l.찖챈())
                                        Documents.ClearLock(CInt(pozycja.Key), a.l.챝찃)
                                        Helpers.JobHelper.LogJob(wiersz, {a.l.쯵찦, a.l.찾}, (a.l.챝찃), Config.Item(a.l.챝찳))
                                        Mailer.Report.Add(Szablon.Wypelnij(a.l.챝찿, wiersz, Nothing))
                                        ' Only documents whose upload succeeded get their id into
                                        ' zaznaczone, so the list exported below covers successful
                                        ' uploads only.
                                        zaznaczone.Add(wiersz(a.l.찈))
                                    Catch ex As Exception
                                        Log(a.l.챝챛 & pozycja.Value & a.l.쯵찻 & ex.Message)
                                        Helpers.JobHelper.LogJob(wiersz, {a.l.쯵챂, a.l.찾}, (a.l.챝찃), (a.l.찾))
                                        Mailer.Report.Add(Szablon.Wypelnij(a.l.챝찑, wiersz, Nothing))

                                    End Try
                                    Console.WriteLine(licznik)

                                    licznik += 1
                                Next
                                Mailer.EndSection()
                                If CBool(Config.Item(a.l.챝쯫))
                                    ' The list file name joins Session.OutputFolder, Session.Id,
                                    ' the current time in a fixed format and the export method in
                                    ' lower case as the extension. The upload result of this list
                                    ' file is neither checked nor reported.
                                    Dim metoda As String = Config.Item(a.l.챝책)
                                    Dim sciezka_listy As String = (Session.OutputFolder & a.l.챙찐 & Session.Id & a.l.챝쯹 & DateTime.Now.ToString(a.l.챝찒) & a.l.찞 & metoda.ToLower())
                                    Log(a.l.챝쯳 & metoda)
                                    Select Case metoda
                                        Case (a.l.챝챟)
                                            ' The exported file is passed on only when the
                                            ' exporter reports success. Any method name not
                                            ' matched above falls to Eksport_CSV.
                                            If Eksport_XML.xml_t(sciezka_listy, zaznaczone) Then
                                                GtHelper.UploadFtp(sciezka_listy, a.l.찾)
                                            End If
                                        Case (a.l.챝찄)
                                            If OrderXmlExporter.ExportOrders(sciezka_listy, zaznaczone) Then
                                                GtHelper.UploadFtp(sciezka_listy, a.l.찾)
                                            End If
                                        Case Else
                                            If Eksport_CSV.CSV_Tabele_towar(sciezka_listy, zaznaczone) Then
                                                GtHelper.UploadFtp(sciezka_listy, a.l.찾)
                                            End If
                                    End Select
                                End If
                            End If
                            If CBool(Config.Item(a.l.챙찓)) And Not DemoMode And Not CBool(Config.Item(a.l.챝찱))

                                Log(a.l.챝챐 & Config.Item(a.l.챝찝))
                                Mailer.BeginSection(a.l.챝찠)
                                Console.WriteLine(a.l.챝찹)
                                Console.WriteLine(Documents.UnsentFileNames.Count)
                                Dim licznik As Integer = 1
                                Dim sciezka As String = Config.Item(a.l.챝찝)
                                ' Regex.Match returns a match of length 0 when the pattern fails,
                                ' so the length tests below mean the configured path matched. In
                                ' that case the path is rebuilt from one named group, and the
                                ' share is connected with the values of two further groups.
                                Dim match As Match = Regex.Match(sciezka, a.l.챝착, RegexOptions.IgnoreCase)

                                Try
                                    If match.Length > 0 Then
                                        ' sciezka is reassigned before the NetworkShare calls, so
                                        ' if they fail, the rewritten path is still used for the
                                        ' copies below.
                                        sciezka = a.l.챝챔 & match.Groups(a.l.챝찔).Value
                                        NetworkShare.DisconnectRemote(sciezka, True)
                                        NetworkShare.ConnectToRemote(sciezka, match.Groups(a.l.챝챁).Value, match.Groups(a.l.챝찟).Value)
                                    End If

                                Catch ex As Exception
                                    Log(a.l.챝찗 & ex.Message)
                                End Try
                                For Each pozycja As KeyValuePair(Of String, String) In Documents.UnsentFileNames
                                    Dim wiersz As DataRow = Documents.FindRow(tabela, CInt(pozycja.Key))
                                    ' The target folder is filled from the template for each
                                    ' document, so documents can land in different folders, and a
                                    ' missing folder is created. CopyFile is called with overwrite
                                    ' True, so a file of the same name already there is replaced.
                                    Dim katalog As String = GtHelper.FillTemplate(sciezka, wiersz, True)
                                    Try

                                        If Not Directory.Exists(katalog) Then
                                            Directory.CreateDirectory(katalog)
                                        End If
                                        FileIO.FileSystem.CopyFile(Session.OutputFolder & a.l.챙찐 & Session.Id & a.l.챙찐 & pozycja.Value, katalog & a.l.챙찐 & pozycja.Value, True)
                                        ' On success, the lock is cleared with a value that
                                        ' differs from the FTP action's, and the full target path
                                        ' is recorded. A failure records no path and leaves the
                                        ' lock.
                                        Documents.ClearLock(CInt(pozycja.Key), a.l.챝챀)
                                        Helpers.JobHelper.LogJob(wiersz, {a.l.쯵찦, a.l.찾}, (a.l.챝찢), (katalog & a.l.챙찐 & pozycja.Value))
                                        Mailer.Report.Add(Szablon.Wypelnij(a.l.챝찿, wiersz, Nothing))
                                    Catch ex As Exception
                                        Log(a.l.챝쯮 & pozycja.Value & a.l.쯵찻 & ex.Message)
                                        Helpers.JobHelper.LogJob(wiersz, {a.l.쯵챂, a.l.찾}, (a.l.챝찢), (a.l.찾))
                                        Mailer.Report.Add(Szablon.Wypelnij(a.l.챝찀, wiersz, Nothing))
                                    End Try
                                    Console.WriteLine(licznik)

                                    licznik += 1
                                Next
                                ' The same path used before the loop is passed to DisconnectRemote
                                ' again once copying ends.
                                If match.Length > 0 Then
                                    NetworkShare.DisconnectRemote(sciezka, True)
                                End If
                                Mailer.EndSection()

                            End If


                            ' A configured address starting with one of two prefixes gets a web
                            ' request. Any other value goes to Process.Start, which opens it
                            ' through the shell as a file or program. Only the response status is
                            ' logged.
                            If CBool(Config.Item(a.l.챝쯷)) And Not DemoMode And Not CBool(Config.Item(a.l.챝찱))
                                Log(a.l.챝찜 & Config.Item(a.l.챝챊))

                                Console.WriteLine(a.l.챝쯴)
                                If Config.Item(a.l.챝챊).StartsWith(a.l.챝쯽) Or Config.Item(a.l.챝챊).StartsWith(a.l.챝챠)
                                    Dim sciezka_jso As String = a.l.찾
                                    ' Unlike the FTP list, this export covers the id of every row
                                    ' in tabela, not only successful ones. Its result is not
                                    ' checked; the File.Exists test below decides whether a body
                                    ' is sent.
                                    If CBool(Config.Item(a.l.챝챞))
                                        Dim metoda As String = Config.Item(a.l.챝찡)
                                        sciezka_jso = (Session.OutputFolder & a.l.챙찐 & Session.Id & a.l.챝챌 & DateTime.Now.ToString(a.l.챝찒) & a.l.찞 & metoda.ToLower())

                                        Log(a.l.챝쯬 & metoda)
                                        Dim identyfikatory As New List(Of Integer)
                                        For Each wiersz As DataRow In tabela.Rows
                                            identyfikatory.Add(wiersz(a.l.찈))
                                        Next
                                        Select Case metoda
                                            Case (a.l.챝챟)
                                                Eksport_XML.xml_t(sciezka_jso, identyfikatory)
                                            Case (a.l.챝찄)
                                                OrderXmlExporter.ExportOrders(sciezka_jso, identyfikatory)
                                            Case Else
                                                Eksport_CSV.CSV_Tabele_towar(sciezka_jso, identyfikatory)
                                        End Select
                                    End If
                                    ' With an export file, the method, content type and
                                    ' ContentLength are set before the request stream is opened,
                                    ' and the file text is sent as UTF-8 bytes. Without one, the
                                    ' request goes out with WebRequest's default method and no
                                    ' body.
                                    Dim zadanie As WebRequest = WebRequest.Create(Config.Item(a.l.챝챊()))

                                    If sciezka_jso.Length > 0 AndAlso File.Exists(sciezka_jso)
                                        zadanie.Method = a.l.쯵쯶()
                                        Dim bajty As Byte() = System.Text.Encoding.UTF8.GetBytes(File.ReadAllText(sciezka_jso))
                                        zadanie.ContentType = a.l.쯵찛()
                                        zadanie.ContentLength = bajty.Length
                                        Dim strumien As Stream = zadanie.GetRequestStream()

                                        strumien.Write(bajty, 0, bajty.Length)
                                        strumien.Close()
                                    End If

                                    ' GetResponse throws a WebException for an error status. That
                                    ' ends the run in the outer catch, which skips the report,
                                    ' Session.Close and TrimLog.
                                    Dim odpowiedz As HttpWebResponse = CType(zadanie.GetResponse(), HttpWebResponse)
                                    Log(a.l.챝쯼 & odpowiedz.StatusDescription)
                                    odpowiedz.Close()
                                Else
                                    Diagnostics.Process.Start(Config.Item(a.l.챝챊))
                                End If

                            End If
                            ' The closing steps run in this order: the report is sent, a
                            ' one-second pause, the session is closed, the log is trimmed. TrimLog
                            ' follows a Log call, so the log file it reads exists.
                            Console.WriteLine(a.l.챝쯻)
                            Mailer.SendReport()
                            Console.WriteLine(a.l.챝찭)
                            Threading.Thread.Sleep(1000)
                            Console.WriteLine(a.l.챝찇)
                            Log(a.l.챝찵)
                            Session.Close()
                            TrimLog()
                            ' The list file is deleted only on a run that reaches this point. Any
                            ' exception jumps to the catch below and skips these shutdown steps.
                            If args.Length >= 3 AndAlso File.Exists(args(2)) = True
                                File.Delete(args(2))
                            End If
                            Log(a.l.챝찍)
                        End If

                    Catch ex As Exception
                        ' Any failure inside the run lands here, with its message and source
                        ' logged. Main still reaches GtHelper.Disconnect and returns normally, so
                        ' the exit code is 0 and OnUnhandledException is not involved.
                        Log(a.l.챝찕 & ex.Message & a.l.채찰 & ex.Source)
                    End Try


                End If

            End If
            ' Reached by every run with two or more arguments except the encryption mode and a
            ' failed connection, which already disconnected.
            GtHelper.Disconnect()
        End If
    End Sub

    ''' <summary>
    ''' Sends one mail per document, optionally bundling documents linked to it through a link
    ''' column, and records each result. przetworzone holds the ids already mailed or bundled, so
    ''' the outer loop skips them. A row is used only when one column is DBNull and, with the filter
    ''' switch on, another column is True. licznik counts every handled document, bundled ones
    ''' included, and is printed after each mail, measured against the row total printed first.
    ''' </summary>
    Public Sub SendIndividually(ByVal tabela As DataTable)
        Dim przetworzone As New List(Of Integer)
        Dim licznik As Integer = 0
        Dim wyslane As Integer = 0
        Console.WriteLine(tabela.Rows.Count)
        For Each wiersz As DataRow In tabela.Rows
            Dim temat As String
            Dim tresc As String
            Dim wynik As String() = New String() {}
            Dim zalaczniki As New List(Of String)
            Dim idlaczad As New List(Of Integer)
            Dim sciezki As New List(Of String)
            Dim tablicazmieniona As New Dictionary(Of String, String)
            If Not przetworzone.Contains(wiersz(a.l.찈)) Then
                Dim nazwa As Object = IIf(IsDBNull(wiersz(a.l.채쯵)), a.l.채챙, wiersz(a.l.채쯵))
                Dim adresat As String = a.l.찾

                If EmailOverride.Length() > 0
                    adresat = EmailOverride
                Else
                    adresat = IIf(IsDBNull(wiersz(a.l.챝찶)), a.l.찾, wiersz(a.l.챝찶).ToString())
                End If
                If IsDBNull(wiersz(a.l.챝쯥))
                    If Not (CBool(Config.Item(a.l.챙찙)) AndAlso Not (wiersz(a.l.채챝) = True))
                        ' The subject's config key and the body template file name both come from
                        ' one property, read late-bound by name through CallByName, of
                        ' GtHelper.TranslateCode's result for the row's value in the column also
                        ' used for sorting.
                        temat = Szablon.Wypelnij(Config.Item(a.l.채채 & CallByName(GtHelper.TranslateCode(CStr(wiersz(a.l.챖)), a.l.찾), a.l.채찖, CallType.Get)), wiersz, Variables)
                        tresc = Szablon.WypelnijZPliku(CallByName(GtHelper.TranslateCode(CStr(wiersz(a.l.챖)), a.l.찾), a.l.채찖, CallType.Get) & a.l.채쯿, wiersz, Variables)
                        ' A row without a generated file is only logged. It is not added to
                        ' przetworzone, and it cannot be bundled elsewhere either, because
                        ' bundling also requires a file.
                        If Documents.FilePaths.ContainsKey(wiersz(a.l.찈)) = False
                            Log(a.l.채찶 & wiersz(a.l.찅) & a.l.채쯾)
                        Else

                            zalaczniki.Add(Documents.FilePaths(wiersz(a.l.찈)))
                            sciezki.Add(wiersz(a.l.찅))
                            idlaczad.Add(wiersz(a.l.찈))
                            If CBool(Config.Item(a.l.챝챗))
                                ' Bundling reaches one level only: the row whose id equals this
                                ' row's link value, and rows whose link value equals this row's
                                ' id. With A=5 unlinked, B=7 linking to 5 and C=9 linking to 7, in
                                ' that order, A's mail carries B. C is mailed alone, because B is
                                ' already processed.
                                For Each inny As DataRow In tabela.Rows()
                                    If Not przetworzone.Contains(inny(a.l.찈))
                                        If Not IsDBNull(wiersz(a.l.챝쯢)) AndAlso inny(a.l.찈) = wiersz(a.l.챝쯢) AndAlso Documents.FilePaths.ContainsKey(inny(a.l.찈))
                                            zalaczniki.Add(Documents.FilePaths(inny(a.l.찈)))
                                            przetworzone.Add(inny(a.l.찈))
                                            idlaczad.Add(inny(a.l.찈))
                                            sciezki.Add(inny(a.l.찅))
                                            licznik += 1
                                        End If
                                        If Not IsDBNull(inny(a.l.챝쯢)) AndAlso inny(a.l.챝쯢) = wiersz(a.l.찈) AndAlso Documents.FilePaths.ContainsKey(inny(a.l.찈))
                                            zalaczniki.Add(Documents.FilePaths(inny(a.l.찈)))
                                            przetworzone.Add(inny(a.l.찈))

                                            idlaczad.Add(inny(a.l.찈))
                                            sciezki.Add(inny(a.l.찅))
                                            licznik += 1
                                        End If
                                    End If
                                Next

                            End If

                            If CBool(Config.Item(a.l.채찼))
                                Dim rodzaj As String = Config.Item(a.l.채찬)

                                ' The per-mail export covers every id in the bundle and is
                                ' attached only when the exporter returns True. Its file name
                                ' comes from a template filled with the main row.
                                Dim sciezka_jso As String = Session.OutputFolder & a.l.챙찐 & Session.Id & a.l.챙찐 & GtHelper.FillTemplate(a.l.채찦 & rodzaj.ToLower, wiersz, False)


                                Select Case rodzaj
                                    Case (a.l.챝챟)
                                        If Eksport_XML.xml_t(sciezka_jso, idlaczad) Then zalaczniki.Add(sciezka_jso)
                                    Case (a.l.챝찄)
                                        If OrderXmlExporter.ExportOrders(sciezka_jso, idlaczad) Then zalaczniki.Add(sciezka_jso)
                                    Case Else
                                        If Eksport_CSV.CSV_Tabele_towar(sciezka_jso, idlaczad) Then zalaczniki.Add(sciezka_jso)
                                End Select

                            End If
                            ' Every file in Session.AttachmentsFolder is attached to every mail.
                            ' The folder is not emptied here.
                            If CBool(Config.Item(a.l.채쯢)) AndAlso Directory.Exists(Session.AttachmentsFolder) Then
                                For Each plik As String In Directory.GetFiles(Session.AttachmentsFolder)
                                    If File.Exists(plik) Then
                                        zalaczniki.Add(plik)
                                    End If
                                Next
                            End If
                            ' tablicazmieniona carries only the bundle's joined file paths into
                            ' the report template.
                            tablicazmieniona.Add(a.l.채챓, String.Join(a.l.쯵, sciezki))

                            ' wyslane counts send attempts, not successes, so a failed send also
                            ' counts toward the limit below. Only a result whose first element
                            ' equals the success constant clears the locks of every bundled id.
                            If adresat.Length > 0
                                wynik = Mailer.Send(adresat, nazwa.ToString(), temat, tresc, zalaczniki)
                                wyslane += 1
                                Dim status As String
                                If wynik(0) = a.l.쯵찦
                                    status = (a.l.채챂)
                                    For Each id As Integer In idlaczad
                                        Documents.ClearLock(id, a.l.채창)
                                    Next
                                Else
                                    status = a.l.채찧
                                End If
                                Mailer.Report.Add(Szablon.Wypelnij(a.l.채쯥 & wynik(0).ToLower() & a.l.채쯣 & status & a.l.채찌, wiersz, tablicazmieniona))
                                ' The path column is overwritten with all bundled paths before the
                                ' record is written, and given back its own value after it.
                                Dim numer As Object = wiersz(a.l.찅)
                                wiersz(a.l.찅) = (String.Join(a.l.쯵, sciezki))

                                Helpers.JobHelper.LogJob(wiersz, wynik, (a.l.챝찶), adresat)
                                wiersz(a.l.찅) = numer
                            Else
                                Mailer.Report.Add(Szablon.Wypelnij(a.l.채찐, wiersz, tablicazmieniona))
                                Log(a.l.채챒 & nazwa.ToString())
                            End If
                            przetworzone.Add(wiersz(a.l.찈))

                            licznik += 1
                            Console.WriteLine(licznik)
                            Try
                                ' When the limit switch is on and wyslane reaches the configured
                                ' number, the method returns and leaves the remaining rows unsent.
                                ' CDbl lets a text such as "3" compare equal to 3. The pause lasts
                                ' the configured seconds times 1000 milliseconds and also follows
                                ' rows that had no recipient. A value that fails to convert ends
                                ' the Try early and skips any check after it for that row.
                                If CBool(Config.Item(a.l.채찫)) AndAlso wyslane = CDbl(Config.Item(a.l.채찉))
                                    Log(a.l.채찆)
                                    Return
                                End If
                                If CBool(Config.Item(a.l.채찱))
                                    Threading.Thread.Sleep(CInt(Config.Item(a.l.채쯶)) * 1000)
                                End If
                            Catch ex As Exception
                            End Try
                        End If

                    End If

                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Sends one mail per group of rows that share a group column value. The first row seen for
    ''' each value represents the group and supplies the recipient, name and template fields. Every
    ''' group then scans all rows again, so the work grows with groups times rows. Rows must pass
    ''' the same DBNull and filter tests as in SendIndividually, and the files of all matching rows
    ''' go into one mail.
    ''' </summary>
    Public Sub SendGrouped(ByVal tabela As DataTable)
        Dim grupy As New Dictionary(Of Integer, DataRow)
        For Each wiersz As DataRow In tabela.Rows

            ' The group value is used as an Integer key, so the column value must convert to
            ' Integer.
            If Not grupy.ContainsKey(wiersz(a.l.채찛)) Then
                grupy.Add(wiersz(a.l.채찛), wiersz)
            End If
        Next
        Console.WriteLine(grupy.Count)
        Dim licznik As Integer = 0
        Dim wyslane As Integer = 0
        For Each grupa As KeyValuePair(Of Integer, DataRow) In grupy

            Dim podsumowania As New List(Of String)
            Dim sciezki As New List(Of String)
            Dim data As New List(Of String)
            Dim idzbioru As New List(Of Integer)
            Dim tablica As New Dictionary(Of String, String)
            Dim temat As String
            Dim tresc As String
            Dim wynik As String() = New String() {}
            Dim zalaczniki As New List(Of String)
            Dim idlaczad As New List(Of Integer)

            Dim nazwa As Object = IIf(IsDBNull(grupa.Value(a.l.채쯵)), a.l.채챙, grupa.Value(a.l.채쯵))
            Dim adresat As String = a.l.찾

            If EmailOverride.Length() > 0
                adresat = EmailOverride
            Else
                adresat = IIf(IsDBNull(grupa.Value(a.l.챝찶)), a.l.찾, grupa.Value(a.l.챝찶).ToString())
            End If
            For Each wiersz As DataRow In tabela.Rows
                If IsDBNull(wiersz(a.l.챝쯥))
                    If Not (CBool(Config.Item(a.l.챙찙)) AndAlso Not (wiersz(a.l.채챝) = True))
                        ' The attachment check comes before the group test. A row without
                        ' an attachment is therefore logged once for every group, not once
                        ' overall.
                        If Documents.FilePaths.ContainsKey(wiersz(a.l.찈)) = False
                            Log(a.l.채쯸 & wiersz(a.l.찅) & a.l.채차)
                        Else
                            ' For each member, sciezki, data, idzbioru, podsumowania and idlaczad
                            ' grow together, so one index refers to the same document in every
                            ' list.
                            If wiersz(a.l.채찛) = grupa.Key
                                podsumowania.Add(Szablon.Wypelnij(a.l.채챆, wiersz, Nothing))
                                sciezki.Add(wiersz(a.l.찅))

                                data.Add(wiersz(a.l.챎) & a.l.찏 & wiersz(a.l.찴))
                                idzbioru.Add(wiersz(a.l.챖))
                                zalaczniki.Add(Documents.FilePaths(wiersz(a.l.찈)))
                                idlaczad.Add(wiersz(a.l.찈))
                            End If
                        End If
                    End If
                End If
            Next
            ' The export file is named from the current time in a fixed format plus the cleaned
            ' group name and method. It is attached only when the exporter returns True.
            If CBool(Config.Item(a.l.채찼))
                Dim rodzaj As String = Config.Item(a.l.채찬)
                Dim sciezka_jso As String = (Session.OutputFolder & a.l.챙찐 & Session.Id & a.l.챙찐 & DateTime.Now.ToString(a.l.채찂) & GtHelper.CleanText(CStr(nazwa & a.l.찞 & rodzaj.ToLower)))
                Select Case rodzaj
                    Case (a.l.챝챟)
                        If Eksport_XML.xml_t(sciezka_jso, idlaczad) Then zalaczniki.Add(sciezka_jso)
                    Case (a.l.챝찄)
                        If OrderXmlExporter.ExportOrders(sciezka_jso, idlaczad) Then zalaczniki.Add(sciezka_jso)
                    Case Else
                        If Eksport_CSV.CSV_Tabele_towar(sciezka_jso, idlaczad) Then zalaczniki.Add(sciezka_jso)
                End Select

            End If
            If CBool(Config.Item(a.l.채쯢)) And Directory.Exists(Session.AttachmentsFolder) Then
                For Each plik As String In Directory.GetFiles(Session.AttachmentsFolder)
                    If File.Exists(plik) Then
                        zalaczniki.Add(plik)
                    End If
                Next
            End If
            tablica.Add(a.l.채찪, (a.l.채찯 & String.Join(a.l.채챑, podsumowania) & a.l.챝찓))
            tablica.Add(a.l.채챓, (String.Join(a.l.쯵, sciezki)))
            ' Union followed by ToDictionary rejects a key that appears in both tablica and
            ' Variables with different values, so the two keys added here must not be Variables
            ' keys.
            temat = Szablon.Wypelnij(Config.Item(a.l.채쯩), grupa.Value, tablica.Union(Variables).ToDictionary(Function(p) p.Key, Function(p) p.Value))
            tresc = Szablon.WypelnijZPliku(a.l.채쯪, grupa.Value, tablica.Union(Variables).ToDictionary(Function(p) p.Key, Function(p) p.Value))

            ' A group with no member that has a file sends nothing, writes no report line, does
            ' not add to licznik and gets no pause.
            If sciezki.Count <> 0 Then
                If adresat.Length > 0
                    wynik = Mailer.Send(adresat, nazwa.ToString(), temat, tresc, zalaczniki)
                    wyslane += 1
                    Dim status As String = a.l.찾


                    If wynik(0) = a.l.쯵찦
                        status = (a.l.채챂)
                        For Each id As Integer In idlaczad
                            Documents.ClearLock(id, a.l.채창)
                        Next

                    Else
                        status = a.l.채찧
                    End If
                    ' The report gets one line per document, and the first line also carries the
                    ' document count, twice, and the send result and status. Three documents give
                    ' three lines, the first showing 3 and the outcome.
                    Dim pozycja As Integer = 0
                    Dim wartosci As Object() = grupa.Value.ItemArray
                    For Each sc As String In sciezki
                        If pozycja = 0
                            Mailer.Report.Add(Szablon.Wypelnij(a.l.채찎 & GtHelper.TranslateCode(CStr(idzbioru(pozycja)), a.l.찾) & a.l.채쯨 & sc & a.l.채찲 & data(pozycja) & a.l.채챕 & sciezki.Count & a.l.채찷 & sciezki.Count & a.l.채챍 & wynik(0).ToLower() & a.l.채쯣 & status & a.l.채찌, grupa.Value, tablica))
                        Else
                            Mailer.Report.Add(Szablon.Wypelnij(a.l.채찎 & GtHelper.TranslateCode(CStr(idzbioru(pozycja)), a.l.찾) & a.l.채쯨 & sc & a.l.채찲 & data(pozycja) & a.l.채찌, grupa.Value, tablica))
                        End If
                        ' The group's representative row is overwritten in place with each
                        ' document's values before it is recorded. After the loop it gets its
                        ' own values back.
                        grupa.Value(a.l.챖) = idzbioru(pozycja)
                        grupa.Value(a.l.찅) = sc
                        ' Splitting on a single space must give back the two values joined above.
                        ' The first value must therefore contain no space, or czesci(1) picks up
                        ' the wrong part.
                        Dim czesci() As String = data(pozycja).Split(" "c)
                        grupa.Value(a.l.챎) = czesci(0)
                        grupa.Value(a.l.찴) = czesci(1)

                        Helpers.JobHelper.LogJob(grupa.Value, wynik, (a.l.챝찶), adresat)
                        pozycja += 1
                    Next
                    ' Assigning the saved ItemArray puts back every column value of the
                    ' representative row.
                    grupa.Value.ItemArray = wartosci
                Else

                    ' Without a recipient, only log entries are written. No record is written
                    ' through JobHelper and no status changes.
                    Dim pozycja As Integer = 0
                    For Each sc As String In sciezki
                        If pozycja = 0
                            Mailer.Report.Add(Szablon.Wypelnij(a.l.채찎 & GtHelper.TranslateCode(CStr(idzbioru(pozycja)), a.l.찾) & a.l.채쯨 & sc & a.l.채찲 & data(pozycja) & a.l.채챕 & sciezki.Count & a.l.채찷 & sciezki.Count & a.l.채찁, grupa.Value, tablica))
                        Else
                            Mailer.Report.Add(Szablon.Wypelnij(a.l.채찎 & GtHelper.TranslateCode(CStr(idzbioru(pozycja)), a.l.찾) & a.l.채쯨 & sc & a.l.채찲 & data(pozycja) & a.l.채찌, grupa.Value, tablica))
                        End If
                        pozycja += 1
                    Next
                    Log(a.l.채챒 & nazwa.ToString())
                End If
                licznik += 1
                Console.WriteLine(licznik)
                Try
                    ' Unlike in SendIndividually, the send limit is ignored here when a list was
                    ' given on the command line, so every group is mailed.
                    If Not ListProvided AndAlso CBool(Config.Item(a.l.채찫)) AndAlso wyslane = CDbl(Config.Item(a.l.채찉))
                        Log(a.l.채찆)
                        Return
                    End If
                    If CBool(Config.Item(a.l.채찱))
                        Threading.Thread.Sleep(CInt(Config.Item(a.l.채쯶)) * 1000)
                    End If
                Catch ex As Exception
                End Try
            End If

        Next
    End Sub

    ' A console program has no message box: the message goes to the log.
    Public Sub ShowMessage(ByVal tekst As String)
        Log(tekst)
    End Sub

    ''' <summary>
    ''' Each call opens the file, appends one line with time, date and text, and closes it, so the
    ''' line is written before the call returns. File.AppendText creates a missing file but needs
    ''' its folder to exist.
    ''' </summary>
    Public Sub Log(ByVal tekst As String)
        Using writer As StreamWriter = File.AppendText(Session.ProfileFolder & a.l.채찓)
            writer.WriteLine(a.l.채찈, DateTime.Now.ToLongTimeString(), DateTime.Now.ToLongDateString(), tekst)
        End Using

    End Sub
    ''' <summary>
    ''' Keeps the newest 10000 lines, so a log of 10250 lines loses its first 250. The file is read
    ''' a second time to build the list, and a log at or below the limit is left untouched.
    ''' </summary>
    Public Sub TrimLog()
        Dim sciezkaLogu As String = Session.ProfileFolder & a.l.채찓
        Dim lines As Integer = File.ReadAllLines(sciezkaLogu).Length
        If lines > 10000
            Dim toRemove As Integer = lines - 10000
            Dim linie As New List(Of String)(File.ReadAllLines(sciezkaLogu))
            linie.RemoveRange(0, toRemove)
            File.WriteAllLines(sciezkaLogu, linie.ToArray())
        End If
    End Sub

End Module
