' Exports the documents ticked in the dgDokumenty grid to a delimited text file chosen by the
' user. The handler collects identifiers from the checked rows and may connect to a network share
' taken from the settings. It then runs one SQL query for those identifiers through a
' SqlDataAdapter and writes a header line and one line per result row. Before reporting success,
' it clears the ticks and disconnects the share if it connected to one. The three 쬶 overloads bind
' kernel32 entry points that the export handler does not call.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Runtime.InteropServices
Imports MimeKit
Imports System.Text.RegularExpressions

Namespace VeltaZa
Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

    Public 쬹쮱 As Dictionary(Of String, String)
    Public 쬹쮑 As Boolean

    ''' <summary>
    ''' Overloads of 쬶 differ only in their parameter lists, so each call resolves by its arguments
    ''' to its own kernel32 entry point.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="GenerateConsoleCtrlEvent")>
    Private Shared Function 쬶(ByVal ctrlEvent As CtrlTypes, ByVal processGroupId As Integer) As Boolean
    End Function

    <DllImport("kernel32.dll", EntryPoint:="AttachConsole")>
    Private Shared Function 쬶(ByVal processId As Integer) As Boolean
    End Function

    <DllImport("kernel32.dll", EntryPoint:="SetConsoleCtrlHandler")>
    Private Shared Function 쬶(ByVal handlerRoutine As HandlerRoutine, ByVal add As Boolean) As Boolean
    End Function

    ''' <summary>
    ''' Runs the export. A failure after the share step reaches the outer Catch, which resets the
    ''' cursor, shows the error and logs it.
    ''' </summary>
    Private Sub menuitemSaveAsCSV_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim l_GUID As New List(Of String)
        Dim filePath As String = a.u.쮯()
        Try
            ' Column 0 must be a checkbox cell, or DirectCast throws. Column 1 holds the value
            ' that is collected, with single quotes doubled so it can sit inside a quoted SQL
            ' literal.
            For Each r As DataGridViewRow In dgDokumenty.Rows
                Dim cell = DirectCast(r.Cells(0), DataGridViewCheckBoxCell)
                If cell.Value IsNot Nothing AndAlso cell.Value = True Then
                    l_GUID.Add(r.Cells(1).Value.ToString.Replace("'", "''"))
                End If
            Next
            ' With nothing ticked, the method warns and returns before touching the share, the
            ' dialog or the database.
            If l_GUID.Count = 0 Then
                MsgBox("Zaznacz co najmniej jeden dokument.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
                Exit Sub
            End If
            ' The share path is the settings value stored under the key from a.u.쮣쮊(). The regex
            ' groups from it supply the share path and two more arguments for ConnectToRemote.
            Dim sharePath As String = AppCore.Settings(a.u.쮣쮊())
            ' When the pattern does not match, m.Length is 0, so the share calls here and the
            ' second DisconnectRemote call after the export are both skipped.
            Dim m As Match = Regex.Match(sharePath, a.u.쭇쮎(), RegexOptions.IgnoreCase)
            Me.Cursor = Cursors.WaitCursor
            ' Connection errors are only logged here. The export goes on, so a failed connect
            ' shows up later as a write or query error, if at all.
            Try
                If m.Length > 0 Then
                    sharePath = a.u.쭇쮰() & m.Groups(a.u.쭇쮂()).Value
                    찰.NetworkShare.DisconnectRemote(sharePath, True)
                    찰.NetworkShare.ConnectToRemote(sharePath, m.Groups(a.u.쮥쭑()).Value, m.Groups(a.u.쭡쭌()).Value)
                End If
            Catch ex As Exception
                AppCore.WriteLog(a.u.쭇쭛() & ex.Message)
            End Try
            Me.Cursor = Cursors.Default
            Dim saveDialog As New SaveFileDialog
            saveDialog.Filter = a.u.쭇쮊()
            saveDialog.Title = a.u.쭇쬽()
            ' The user must confirm the dialog, and the chosen name must differ from a.u.쮯().
            ' Otherwise the share is released and nothing is written.
            If saveDialog.ShowDialog = DialogResult.OK And saveDialog.FileName <> a.u.쮯() Then
                filePath = saveDialog.FileName
            Else
                If m.Length > 0 Then 찰.NetworkShare.DisconnectRemote(sharePath, True)
                Exit Sub
            End If
            Me.Cursor = Cursors.WaitCursor
            Dim connString As String = 찰.DBConnect.GetConnectString()
            ' The identifiers are joined into one SQL text. For example, {"x","y"} becomes x','y,
            ' placed between the strings from a.u.쭇쭞() and a.u.쭇쭝().
            Dim obieg_sql As String = a.u.쭇쭞() & String.Join("','", l_GUID) & a.u.쭇쭝()
            ' The file is opened for writing before the connection opens, so it is already created
            ' or overwritten even if the query then fails.
            Using wr As New StreamWriter(filePath)
                Using conn As New SqlConnection(connString)
                    conn.Open()
                    Dim obieg_dokumenty_dataTable As DataTable = Nothing
                    Using adapter As New SqlDataAdapter(obieg_sql, conn)
                        obieg_dokumenty_dataTable = New DataTable()
                        adapter.Fill(obieg_dokumenty_dataTable)
                    End Using
                    ' The header holds 42 names in a fixed order. The per-row list below adds 42
                    ' values that must stay in the same order, or columns shift.
                    Dim fields As New List(Of String)
                    fields.Add(a.u.쮣쭳())
                    fields.Add(a.u.쬹쮑())
                    fields.Add(a.u.쮭쭶())
                    fields.Add(a.u.쮭쮋())
                    fields.Add(a.u.쭇쬸())
                    fields.Add(a.u.쮭쭌())
                    fields.Add(a.u.쭇쭺())
                    fields.Add(a.u.쭇쭃())
                    fields.Add(a.u.쭇쭅())
                    fields.Add(a.u.쭇쭤())
                    fields.Add(a.u.쭇쬿())
                    fields.Add(a.u.쮭쮢())
                    fields.Add(a.u.쭇쬷())
                    fields.Add(a.u.쭇쭻())
                    fields.Add(a.u.쭇쭖())
                    fields.Add(a.u.쭇쭦())
                    fields.Add(a.u.쭇쮆())
                    fields.Add(a.u.쭇쮉())
                    fields.Add(a.u.쭇쭳())
                    fields.Add(a.u.쮭쮅())
                    fields.Add(a.u.쭇쮡())
                    fields.Add(a.u.쮭쮴())
                    fields.Add(a.u.쮔())
                    fields.Add(a.u.쭇쭆())
                    fields.Add(a.u.쭇쭐())
                    fields.Add(a.u.쭇쭥())
                    fields.Add(a.u.쭇쭄())
                    fields.Add(a.u.쭇쭔())
                    fields.Add(a.u.쭇쭍())
                    fields.Add(a.u.쭇쭵())
                    fields.Add(a.u.쭇쭈())
                    fields.Add(a.u.쭇쬻())
                    fields.Add(a.u.쭇쭚())
                    fields.Add(a.u.쭻())
                    fields.Add(a.u.쭇쭢())
                    fields.Add(a.u.쬹쭌())
                    fields.Add(a.u.쭇쭯())
                    fields.Add(a.u.쭇쭮())
                    fields.Add(a.u.쭇쮪())
                    fields.Add(a.u.쭼())
                    fields.Add(a.u.쭇쭜())
                    fields.Add(a.u.쭇쮖())
                    ' a.u.쮣쭐() is the field separator for the header and for every data line.
                    wr.WriteLine(String.Join(a.u.쮣쭐(), fields.ToArray))
                    For Each row As DataRow In obieg_dokumenty_dataTable.Rows
                        fields = New List(Of String)
                        fields.Add(row(a.u.쮠쭥()))
                        fields.Add(AppCore.TranslateCode(row(a.u.쮠쮊()), a.u.쮯()))
                        ' a.u.쭡쭞() wraps a value on both sides. The same wrapping is used for
                        ' every quoted field below.
                        fields.Add(a.u.쭡쭞() & row(a.u.쭹쮬()) & a.u.쭡쭞())
                        fields.Add(row(a.u.쭹쭋()))
                        fields.Add(a.u.쭡쭞() & row(a.u.쭫쬶()) & a.u.쭡쭞())
                        fields.Add(a.u.쭡쭞() & row(a.u.쭫쭡()) & a.u.쭡쭞())
                        fields.Add(row(a.u.쭫쮣()).ToString.Replace(a.u.쭹쭨(), a.u.쮯()))
                        fields.Add(row(a.u.쭫쮤()).ToString.Replace(a.u.쭹쭨(), a.u.쮯()))
                        fields.Add(row(a.u.쭫쮠()))
                        fields.Add(row(a.u.쭫쬹()))
                        fields.Add(a.u.쭡쭞() & row(a.u.쭫쮥()) & a.u.쭹쭙() & row(a.u.쭫쭙()) & a.u.쮣쭚() & row(a.u.쭫쭹()) & a.u.쭹쭙() & row(a.u.쭫쮭()) & a.u.쭡쭞())
                        fields.Add(a.u.쭡쭞() & row(a.u.쭫쭪()) & a.u.쭡쭞())
                        fields.Add(row(a.u.쭫쭇()).ToString.Replace(a.u.쭹쭨(), a.u.쮯()))
                        fields.Add(row(a.u.쭫쭫()).ToString.Replace(a.u.쭹쭨(), a.u.쮯()))
                        fields.Add(row(a.u.쭫쮮()))
                        fields.Add(row(a.u.쭫쮨()))
                        fields.Add(a.u.쭡쭞() & row(a.u.쭫쬼()) & a.u.쭹쭙() & row(a.u.쭫쭴()) & a.u.쮣쭚() & row(a.u.쭫쮘()) & a.u.쭹쭙() & row(a.u.쭫쮱()) & a.u.쭡쭞())
                        fields.Add(row(a.u.쭫쭾()).ToString)
                        ' IIf evaluates both branches, so every column lookup in the second branch
                        ' runs even when the tested value is DBNull.
                        fields.Add(IIf(IsDBNull(row(a.u.쭫쭾())), a.u.쮯(), a.u.쭡쭞() & row(a.u.쭫쮑()).ToString & a.u.쭹쭙() & row(a.u.쭫쮍()).ToString & a.u.쮣쭚() & row(a.u.쭫쮙()).ToString & a.u.쭹쭙() & row(a.u.쭫쮝()).ToString & a.u.쭡쭞()))
                        ' Any separator inside this text is replaced by a.u.쭹쭫(), so the value
                        ' cannot split into extra columns. The same applies on the following
                        ' lines.
                        fields.Add(row(a.u.쭫쭂()).ToString.Replace(a.u.쮣쭐(), a.u.쭹쭫()))
                        fields.Add(row(a.u.쭫쮧()).ToString.Replace(a.u.쮣쭐(), a.u.쭹쭫()))
                        fields.Add(row(a.u.쭫쮈()).ToString.Replace(a.u.쮣쭐(), a.u.쭹쭫()))
                        fields.Add(row(a.u.쮠쭖()))
                        fields.Add(row(a.u.쭫쮌()).ToString.Replace(a.u.쮣쭐(), a.u.쭹쭫()))
                        fields.Add(row(a.u.쮠쬻()).ToString.Replace(a.u.쮣쭐(), a.u.쭹쭫()))
                        fields.Add(a.u.쭡쭞() & IIf(IsDBNull(row(a.u.쭫쭠())), a.u.쮯(), row(a.u.쭫쭠())) & a.u.쭡쭞())
                        fields.Add(row(a.u.쮠쭵()).ToString.Replace(a.u.쮣쭐(), a.u.쭹쭫()))
                        fields.Add(row(a.u.쮠쭔()).ToString.Replace(a.u.쮣쭐(), a.u.쭹쭫()))
                        fields.Add(row(a.u.쮠쭮()).ToString.Replace(a.u.쮣쭐(), a.u.쭹쭫()))
                        fields.Add(row(a.u.쮠쭢()).ToString.Replace(a.u.쮣쭐(), a.u.쭹쭫()))
                        fields.Add(row(a.u.쭫쭎()).ToString.Replace(a.u.쮣쭐(), a.u.쭹쭫()))
                        fields.Add(row(a.u.쮠쭜()).ToString.Replace(a.u.쮣쭐(), a.u.쭹쭫()))
                        fields.Add(row(a.u.쭫쭑()).ToString.Replace(a.u.쮣쭐(), a.u.쭹쭫()))
                        ' DBNull values are written as a.u.쮯() instead of the raw database value.
                        fields.Add(IIf(IsDBNull(row(a.u.쭫쭀())), a.u.쮯(), row(a.u.쭫쭀())))
                        fields.Add(IIf(IsDBNull(row(a.u.쭫쮬())), a.u.쮯(), row(a.u.쭫쮬())))
                        fields.Add(row(a.u.쮠쭳()))
                        fields.Add(IIf(IsDBNull(row(a.u.쭫쮲())), a.u.쮯(), row(a.u.쭫쮲())))
                        fields.Add(row(a.u.쭫쭒()))
                        fields.Add(a.u.쭡쭞() & row(a.u.쬹쭫()) & a.u.쭡쭞())
                        fields.Add(a.u.쭡쭞() & row(a.u.쬹쮱()) & a.u.쭡쭞())
                        fields.Add(a.u.쭡쭞() & row(a.u.쭹쭊()) & a.u.쭡쭞())
                        fields.Add(a.u.쭡쭞() & row(a.u.쭫쭓()) & a.u.쭡쭞())
                        wr.WriteLine(String.Join(a.u.쮣쭐(), fields.ToArray))
                    Next
                End Using
            End Using
            ' Ticks are cleared only after the file has been written, so a failed export leaves
            ' the selection in place for a retry.
            For Each r As DataGridViewRow In dgDokumenty.Rows
                r.Cells(0).Value = False
            Next
            ' The same regex result guards the disconnect, so the share is released only when the
            ' connect step was attempted.
            If m.Length > 0 Then
                찰.NetworkShare.DisconnectRemote(sharePath, True)
            End If
            GC.Collect()
            Me.Cursor = Cursors.Default
            MsgBox(a.u.쭫쭩(), MsgBoxStyle.Information + MsgBoxStyle.OkOnly)
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(a.u.쭇쮚() & ex.Message, MsgBoxStyle.Exclamation)
            AppCore.WriteLog(a.u.쭫쮓() & ex.Message)
        End Try
    End Sub
End Class
End Namespace
