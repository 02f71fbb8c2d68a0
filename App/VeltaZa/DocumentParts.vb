Imports System.ComponentModel
Imports System.Data.SqlClient

Namespace VeltaZa
''' <summary>
''' The documents' status marks, kept by the document store (AppCore.DocumentStore): an empty status takes the
''' mark off, another puts it on. The store needs the database; where it fails, the failure is logged.
''' </summary>
Public Class Rejestr
    Public Shared Sub ZapiszStatus(ByVal id As Object, ByVal status As String)
        Zapisz(id, status, Nothing)
    End Sub

    Public Shared Sub ZapiszStatusPlatnosci(ByVal id As Object, ByVal status As String)
        Zapisz(id, status, Rozrachunki.Opłacono)
    End Sub

    Private Shared Sub Zapisz(ByVal id As Object, ByVal status As String, ByVal kind As String)
        Try
            If kind Is Nothing AndAlso status.Length = 0 Then
                AppCore.DocumentStore.UnMarkMailAs(CInt(id))
            ElseIf kind Is Nothing Then
                AppCore.DocumentStore.MarkMailAs(CInt(id))
            ElseIf status.Length = 0 Then
                AppCore.DocumentStore.UnMarkMailAs(CInt(id), kind)
            Else
                AppCore.DocumentStore.MarkMailAs(CInt(id), kind)
            End If
        Catch ex As Exception
            AppCore.WriteLog(ex.Message)
        End Try
    End Sub
End Class

''' <summary>The PDF files made for one send; AdjustMax gives how many of them are not on disk.</summary>
Public Class KOLEKCJA
    Inherits List(Of String)

    Public Sub Dodaj(ByVal file As String)
        Add(file)
    End Sub

    Public Function AdjustMax(ByVal counter As String, ByVal [next] As String) As Decimal
        Return Me.Where(Function(f) Not IO.File.Exists(f)).Count()
    End Function
End Class

''' <summary>
''' The next page of the document list: its filters are copied on the window thread, the page is
''' read on a worker thread (the ten arguments of DocumentStore.GetMailsInFolder), and appended to the grid's
''' table on the window thread.
''' </summary>
Public Class ObiektSprawa1
    Public Okno As FormMain
    Public DataOd As String
    Public DataDo As String
    Public Status As String
    Public Magazyn As String
    Public Kategoria As Object
    Public Kontrahent As Object
    Public Szukaj As String
    Public LiczbaWierszy As Integer
    Public KolumnaSortowania As String
    Public KierunekSortowania As ListSortDirection

    Public Sub New(ByVal okno As FormMain)
        Me.Okno = okno
    End Sub

    Public Sub JakaKolwiekNazwaMetodyDlaZabawyElokwencji()
        Dim page As DataTable = Nothing
        Try
            page = CType(AppCore.DocumentStore.GetMailsInFolder(DataOd, DataDo, Status, Magazyn, CStr(Kategoria), CStr(Kontrahent), Szukaj, LiczbaWierszy, KolumnaSortowania, KierunekSortowania), DataTable)
        Catch ex As Exception
            AppCore.WriteLog(ex.Message)
        End Try
        Okno.BeginInvoke(Sub()
                             If page IsNot Nothing Then AppCore.DocumentStore.DataTable.Merge(page)
                             Okno.TrwaLadowanie = False
                             Okno.dgDokumenty.Cursor = Cursors.Default
                         End Sub)
    End Sub
End Class
End Namespace

Namespace Common
Public Module Status
    ''' <summary>The item name of one of the sender's status lines.</summary>
    Public Function ReadStatusName(ByVal line As String) As String
        Return line.Trim()
    End Function
End Module

''' <summary>The history store: the runs that the sender's job log keeps in the database.</summary>
Public Class MailLog
    Public Shared Function Search(ByVal fromDate As Date, ByVal toDate As Date, ByVal status As String, ByVal text As String) As DataTable
        Dim table As New DataTable
        Run(StringTable.Entries.HistoryQuery(), Sub(c)
                                                    c.Parameters.AddWithValue("@from", fromDate)
                                                    c.Parameters.AddWithValue("@to", toDate)
                                                    c.Parameters.AddWithValue("@status", status)
                                                    c.Parameters.AddWithValue("@text", text)
                                                    Call New SqlDataAdapter(c).Fill(table)
                                                End Sub)
        Return table
    End Function

    Public Shared Sub Clear()
        Run(StringTable.Entries.HistoryClear(), Sub(c) c.ExecuteNonQuery())
    End Sub

    Private Shared Sub Run(ByVal query As String, ByVal work As Action(Of SqlCommand))
        Try
            Using connection As New SqlConnection(찰.DBConnect.GetConnectString())
                Using command As New SqlCommand(query, connection)
                    connection.Open()
                    work(command)
                End Using
            End Using
        Catch ex As Exception
            VeltaZa.AppCore.WriteLog(ex.Message)
        End Try
    End Sub
End Class

''' <summary>The scheduler's tasks by number (named as VeltaZa.Scheduler names them), switched on or off.</summary>
Public Class Tasks
    Public Shared Sub Activate(ByVal id As Integer)
        Switch(id, True)
    End Sub

    Public Shared Sub Deactivate(ByVal id As Integer)
        Switch(id, False)
    End Sub

    Private Shared Sub Switch(ByVal id As Integer, ByVal enabled As Boolean)
        Using service As New Microsoft.Win32.TaskScheduler.TaskService()
            service.GetTask(a.u.쮨쭏() & id).Enabled = enabled
        End Using
    End Sub
End Class
End Namespace

Namespace Rules
''' <summary>The contact channels a rule can name, each under its own value.</summary>
Public Module Contacts
    Public ReadOnly ChannelNames As Dictionary(Of String, String) = {Texts.FirstChannel(), Texts.SecondChannel(), Texts.ThirdChannel(),
        Texts.FourthChannel(), Texts.FifthChannel(), Texts.SixthChannel()}.ToDictionary(Function(c) c)
End Module
End Namespace
