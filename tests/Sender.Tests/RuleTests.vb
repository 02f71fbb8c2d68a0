Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Xunit
Imports 찰

''' <summary>
''' A local SMTP listener: it takes the login and the message, records them, and then refuses
''' the message, so that the sender takes its failed-send path, which needs no database.
''' </summary>
Public Class SmtpListener
    Implements IDisposable
    ''' <summary>
    ''' Port 0 lets the operating system choose a free loopback port, and the Port property reads
    ''' the chosen one back from LocalEndpoint once Start has run.
    ''' </summary>
    Private ReadOnly listener As New TcpListener(IPAddress.Loopback, 0)
    ''' <summary>
    ''' Each entry pairs the recipients gathered from RCPT lines with the DATA body of one message.
    ''' Serving threads add to it under SyncLock Messages.
    ''' </summary>
    Public ReadOnly Messages As New List(Of KeyValuePair(Of List(Of String), String))

    ''' <summary>
    ''' Start runs before the accept thread begins, so Port is valid as soon as the constructor
    ''' returns. The thread is a background thread, so it does not keep the test process alive.
    ''' </summary>
    Public Sub New()
        listener.Start()
        Dim t As New Thread(AddressOf Accept) With {.IsBackground = True}
        t.Start()
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    ''' <summary>
    ''' The loop only ends when Dispose calls Stop, which makes AcceptTcpClient throw; the empty
    ''' Catch then lets the thread finish quietly.
    ''' </summary>
    Private Sub Accept()
        Try
            While True
                Dim client As TcpClient = listener.AcceptTcpClient()
                ' Each connection gets its own background thread, so one client that stays open
                ' does not hold up the next.
                Dim t As New Thread(Sub() Serve(client)) With {.IsBackground = True}
                t.Start()
            End While
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Plays a minimal SMTP server, one reply per command, until QUIT or until the client closes
    ''' the stream and ReadLine returns Nothing.
    ''' </summary>
    Private Sub Serve(client As TcpClient)
        Try
            Using stream As NetworkStream = client.GetStream()
                Dim reader As New StreamReader(stream)
                Dim writer As New StreamWriter(stream) With {.AutoFlush = True, .NewLine = vbCrLf}
                Dim recipients As New List(Of String)
                ' The 220 greeting has to come first, because the client waits for it before it
                ' sends EHLO.
                writer.WriteLine("220 localhost")
                Do
                    Dim line As String = reader.ReadLine()
                    If line Is Nothing Then Exit Do
                    ' The verb is the first space-separated token in upper case, so "rcpt
                    ' TO:<a@b>" gives "RCPT".
                    Dim verb As String = line.Split(" "c)(0).ToUpperInvariant()
                    Select Case verb
                        Case "EHLO", "HELO"
                            writer.WriteLine("250-localhost")
                            writer.WriteLine("250 AUTH PLAIN")
                        Case "AUTH"
                            writer.WriteLine("235 ok")
                        Case "RCPT"
                            recipients.Add(line.Substring(line.IndexOf("<"c) + 1).TrimEnd(">"c))
                            writer.WriteLine("250 ok")
                        Case "DATA"
                            writer.WriteLine("354 go on")
                            Dim body As New Text.StringBuilder()
                            Do
                                Dim d As String = reader.ReadLine()
                                ' A line holding a single dot ends the message body, and Nothing
                                ' means the stream closed first.
                                If d Is Nothing OrElse d = "." Then Exit Do
                                body.AppendLine(d)
                            Loop
                            SyncLock Messages
                                Messages.Add(New KeyValuePair(Of List(Of String), String)(recipients, body.ToString()))
                            End SyncLock
                            recipients = New List(Of String)
                            ' The message is captured first and then refused, so the sender sees a
                            ' failed send.
                            writer.WriteLine("554 refused")
                        Case "QUIT"
                            writer.WriteLine("221 bye")
                            Exit Do
                        ' MAIL FROM and any other command are simply accepted.
                        Case Else
                            writer.WriteLine("250 ok")
                    End Select
                Loop
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stopping the listener ends the accept loop. Connections already open end when their clients
    ''' close them.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Stop()
    End Sub
End Class

''' <summary>
''' Runs the grouped send against a live SmtpListener.
''' </summary>
Public Class MailStage
    Inherits InSandbox
    ''' <summary>A profile with the mail settings, loaded through the sender's Session, and three documents in two groups.</summary>
    Private Function Prepare(port As Integer, limit As String) As DataTable
        ' With limit Nothing, the limit flag is "False" and its value "0". With "1", the flag is
        ' "True" and the value "1".
        Dim name As String = NewProfile(New Dictionary(Of String, String) From {
            {쯥.챝찫, "sender@example.test"}, {쯥.챝찉, "login@example.test"}, {쯥.챝찆, "Sender"}, {쯥.챝쯪, "pass"},
            {a.l.챝찱, "False"}, {쯥.챝쯸, ""}, {쯥.챝차, ""}, {쯥.챝챆, "False"}, {쯥.챝찂, "0"}, {쯥.챝찪, "False"},
            {쯥.챝찯, "127.0.0.1"}, {쯥.챝챑, port.ToString()}, {쯥.챝쯩, "0"},
            {a.l.챙찙, "False"}, {a.l.채찼, "False"}, {a.l.채쯢, "False"}, {a.l.채쯩, "Subject"},
            {a.l.채찫, If(limit Is Nothing, "False", "True")}, {a.l.채찉, If(limit, "0")}, {a.l.채찱, "False"},
            {Literals.Text.SettingKey1, ""}, {Literals.Text.SettingKey2, ""}, {Literals.Text.SettingKey3, ""}, {Literals.Text.SettingFlag, "False"}})
        ' The sender's state is shared and outlives each test in this process, so every field a
        ' previous test may have set is reset before the run.
        Glowny.Config.Clear()
        Assert.True(Glowny.Session.Load(name))
        Glowny.Variables = New Dictionary(Of String, String)
        Glowny.EmailOverride = ""
        Glowny.DemoMode = False
        Glowny.ListProvided = False
        Glowny.Documents = New SelectDocument()

        Dim table As New DataTable()
        ' Three of the columns are Integer and the rest are String.
        For Each column As String In {a.l.찈, a.l.채찛, a.l.채쯵, a.l.챝찶, a.l.챝쯥, a.l.찅, a.l.챎, a.l.찴, a.l.챖}
            table.Columns.Add(column, If(column = a.l.찈 OrElse column = a.l.채찛 OrElse column = a.l.챖, GetType(Integer), GetType(String)))
        Next
        ' The date and the value are joined and split again on a space: the first holds one.
        table.Rows.Add(1, 10, "Alfa", "alfa@example.test", DBNull.Value, "FV 1", "2026-12-01 x", "100", 2)
        ' Rows 1 and 3 share the values 10 and "Alfa" while row 2 differs in both, which gives the
        ' two groups.
        table.Rows.Add(2, 20, "Beta", "beta@example.test", DBNull.Value, "FV 2", "2026-12-02 x", "200", 2)
        table.Rows.Add(3, 10, "Alfa", "other@example.test", DBNull.Value, "FV 3", "2026-12-03 x", "300", 2)
        For Each row As DataRow In table.Rows
            ' Each row gets a small file named after its id, for example doc1.pdf, registered in
            ' FilePaths under the id as a string key.
            Dim file As String = Path.Combine(Glowny.Session.ProfileFolder, "doc" & row(a.l.찈) & ".pdf")
            IO.File.WriteAllText(file, "document " & row(a.l.찈))
            Glowny.Documents.FilePaths.Add(CStr(row(a.l.찈)), file)
        Next
        Return table
    End Function

    <Fact>
    Public Sub GroupedSendMailsEachGroupToItsFirstRowWithAllItsDocuments()
        ' The listener records each mail even though it refuses it, so the test can check who
        ' received it and which file names appear in the body.
        Using smtp As New SmtpListener()
            Dim table As DataTable = Prepare(smtp.Port, Nothing)
            Glowny.SendGrouped(table)
            Assert.Equal(2, smtp.Messages.Count)
            Assert.Equal({"alfa@example.test"}, smtp.Messages(0).Key)
            Assert.Contains("doc1.pdf", smtp.Messages(0).Value)
            Assert.Contains("doc3.pdf", smtp.Messages(0).Value)
            Assert.DoesNotContain("doc2.pdf", smtp.Messages(0).Value)
            Assert.Equal({"beta@example.test"}, smtp.Messages(1).Key)
            Assert.Contains("doc2.pdf", smtp.Messages(1).Value)
            ' The group's first row keeps its own values for the stages after the mail.
            Assert.Equal({"FV 1", "2026-12-01 x"}, {table.Rows(0)(a.l.찅), table.Rows(0)(a.l.챎)})
        End Using
    End Sub

    <Fact>
    Public Sub AnOverrideAddressTakesEveryMailAndTheLimitStopsTheRun()
        Using smtp As New SmtpListener()
            ' With the limit set to "1" only one of the two groups is mailed, and the override
            ' address replaces the row's own.
            Dim table As DataTable = Prepare(smtp.Port, "1")
            Glowny.EmailOverride = "override@example.test"
            Glowny.SendGrouped(table)
            Assert.Equal(1, smtp.Messages.Count)
            Assert.Equal({"override@example.test"}, smtp.Messages(0).Key)
        End Using
    End Sub
End Class

Public Class SenderRules
    Inherits InSandbox
    <Fact>
    Public Sub TemplateFillsRowValuesThenTheExtraPairs()
        ' Both columns are untyped String columns, and the row is added with their two values.
        Dim table As New DataTable()
        table.Columns.Add(a.l.찅)
        table.Columns.Add(a.l.찄)
        Dim row As DataRow = table.Rows.Add("FV 7/2026", "Nabywca")
        Dim pairs As New Dictionary(Of String, String) From {{"[extra]", "value"}}
        ' Both column placeholders take the row's values and [extra] takes its pair. [other] has
        ' neither, so it is left as written.
        Assert.Equal("FV 7/2026 Nabywca value [other]",
                     Szablon.Wypelnij(a.l.쯿찛 & " " & a.l.쯿찱 & " [extra] [other]", row, pairs))
    End Sub

    <Fact>
    Public Sub TrimLogKeepsTheNewestTenThousandLines()
        Dim name As String = NewProfile(New Dictionary(Of String, String))
        Assert.True(Glowny.Session.Load(name))
        Dim log As String = Glowny.Session.ProfileFolder & a.l.채찓
        ' The log gets 10250 lines, "1" to "10250". Keeping the newest 10000 drops the first 250,
        ' so "251" comes first. A second trim of exactly 10000 lines changes nothing.
        File.WriteAllLines(log, Enumerable.Range(1, 10250).Select(Function(i) i.ToString()))
        Glowny.TrimLog()
        Dim lines As String() = File.ReadAllLines(log)
        Assert.Equal(10000, lines.Length)
        Assert.Equal("251", lines(0))
        Glowny.TrimLog()
        Assert.Equal(10000, File.ReadAllLines(log).Length)
    End Sub

    <Fact>
    Public Sub AFailedPrintLeavesTheDocumentOutOfTheFilesToSend()
        ' Config is cleared so that only this profile's three settings apply.
        Glowny.Config.Clear()
        Assert.True(Glowny.Session.Load(NewProfile(New Dictionary(Of String, String) From {{a.l.챙쯣, "doc.pdf"}, {a.l.챙챓, "False"}, {a.l.챙찌, ""}})))
        Glowny.Documents = New SelectDocument()
        Dim table As New DataTable()
        For Each column As String In {a.l.찅, a.l.채찔, a.l.채쯵, a.l.쯵챇, a.l.채찹, a.l.찝, a.l.채찡, a.l.찈, a.l.찄, a.l.챖, a.l.쯵찤, a.l.쯵쯱}
            ' Every column defaults to "1", so the empty Rows.Add creates one row filled with
            ' defaults. The last two columns have no default and hold DBNull.
            table.Columns.Add(column).DefaultValue = "1"
        Next
        table.Columns.Add(a.l.찘).DefaultValue = "2026-12-01"
        table.Columns.Add(a.l.챙찆)
        table.Columns.Add(a.l.챙찱)
        table.Rows.Add()
        ' No ERP is reached here, so the print fails and so does the reconnection.
        Glowny.Documents.GenerateFiles(table)
        ' When generation fails, the document is added neither to the files to send nor to the
        ' unsent list.
        Assert.Empty(Glowny.Documents.FilePaths)
        Assert.Empty(Glowny.Documents.UnsentFilePaths)
    End Sub

    <Fact>
    Public Sub TheXmlExportTakesASingleIdAndEndsAtTheErp()
        Assert.True(Glowny.Session.Load(NewProfile(New Dictionary(Of String, String))))
        ' The export returns False and leaves exactly one line in the new profile's log.
        Assert.False(Eksport_XML.xml_t(Path.Combine(Glowny.Session.ProfileFolder, "list.xml"), 5))
        Assert.Equal(1, File.ReadAllLines(Glowny.Session.ProfileFolder & a.l.채찓).Length)
    End Sub

    <Fact>
    Public Sub Fnv1aHashKeepsTheLowThirtyTwoBits()
        ' The UI suffix makes the expected value a UInteger, so it compares with Compute's
        ' unsigned result.
        Assert.Equal(&HE40C292CUI, Fnv1aHash.Compute("a"))
    End Sub

    <Fact>
    Public Sub WithoutALicenceFileTheLicenceIsNotValid()
        Dim licence As New 쯾()
        ' The same instance is checked before and after the file is written. The file is deleted
        ' afterwards, so tests later in this process do not find it.
        Assert.False(licence.쯿())
        Assert.Equal(a.l.찀, licence.쯵())
        File.WriteAllText(Glowny.Session.찢 & a.l.쯵챙, "not a licence")
        Assert.False(licence.쯿())
        File.Delete(Glowny.Session.찢 & a.l.쯵챙)
    End Sub
End Class
