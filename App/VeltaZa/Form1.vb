' Exports the documents ticked in dgDokumenty to an XML file the user picks, reading each
' document's header and item lines from SQL Server. menuSaveSelectedKsef does the work: it gathers
' ids from column 1 of checked rows, parses the filter setting and, when it matches, calls the
' NetworkShare connect steps, then runs one query for all headers and one item query per header on
' the same open connection, writing nested elements as it goes. The two menu handlers turn the
' grid's row selection into checkbox marks before delegating, so the export reads only the column
' 0 checkboxes. Element names, column names and SQL fragments all come from the Texts helper.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Xml

Namespace VeltaZa
Partial Public Class FormMain


    ''' <summary>
    ''' Values follow the Windows console control event codes, which is why 3 and 4 are absent;
    ''' HandlerRoutine below has the matching callback shape, taking the code as UInteger and
    ''' returning Boolean.
    ''' </summary>
    Public Enum CtrlTypes
        CTRL_C_EVENT = 0
        CTRL_BREAK_EVENT = 1
        CTRL_CLOSE_EVENT = 2
        CTRL_LOGOFF_EVENT = 5
        CTRL_SHUTDOWN_EVENT = 6
    End Enum

    Friend Delegate Function HandlerRoutine(CtrlType As UInteger) As Boolean

    Public TextMap As Dictionary(Of String, String)
    Public IdMap As Dictionary(Of Integer, String)

    ''' <summary>
    ''' Requires column 0 of dgDokumenty to hold checkbox cells and column 1 a non-null document id.
    ''' Every exception raised after the cursor changes ends in the outer Catch, which resets the
    ''' cursor, shows the message and writes the log.
    ''' </summary>
    Private Sub menuSaveSelectedKsef(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim selectedRows As New List(Of String)
        Dim path As String = Texts.DefaultText()
        Try
            For Each row As DataGridViewRow In dgDokumenty.Rows
                Dim cell As DataGridViewCheckBoxCell = row.Cells(0)
                ' Value is Object and is Nothing for a checkbox never set, so AndAlso tests that
                ' first and skips the comparison for such cells.
                If (cell.Value IsNot Nothing AndAlso cell.Value = True) Then
                    selectedRows.Add(row.Cells(1).Value.ToString)
                End If
            Next

            ' With nothing ticked the method stops before touching the filter setting, the dialog
            ' or the database.
            If selectedRows.Count = 0 Then
                MsgBox(Texts.MsgNoSelection(), vbExclamation)
                Exit Sub
            End If

            'wyciagniecie listy faktur z filtra
            Dim qFilter As String = AppCore.Settings(Texts.KeyFilter())
            ' Length is 0 when the pattern finds nothing, so HasFilter.Length > 0 is the match
            ' test here and again after the export; groups A, B and C supply the three values
            ' passed to the NetworkShare calls.
            Dim HasFilter As Match = Regex.Match(qFilter, Texts.FilterPattern(), RegexOptions.IgnoreCase)
            Me.Cursor = Cursors.WaitCursor
            ' This inner Try only logs failures from the NetworkShare calls, so the export goes on
            ' either way and the cursor is restored at 52 in both cases.
            Try
                If HasFilter.Length > 0 Then
                    qFilter = Texts.FilterPrefix() + HasFilter.Groups(Texts.FilterGroupA()).Value
                    찰.NetworkShare.DisconnectRemote(qFilter, True)
                    찰.NetworkShare.ConnectToRemote(qFilter, HasFilter.Groups(Texts.FilterGroupB()).Value, HasFilter.Groups(Texts.FilterGroupC()).Value)
                End If
            Catch ex As Exception
                AppCore.WriteLog(Texts.LogFilterError() + ex.Message)
            End Try
            Me.Cursor = Cursors.Default

            'zapis do pliku
            Dim saveFile As New SaveFileDialog With {
                    .Filter = Texts.SaveDialogFilter(),
                    .Title = Texts.SaveDialogTitle()}
            ' Cancel, or a FileName equal to the DefaultText value, exits before any database
            ' work, with no file written and the checkboxes left as they were.
            If saveFile.ShowDialog() = System.Windows.Forms.DialogResult.OK And saveFile.FileName <> Texts.DefaultText() Then
                path = saveFile.FileName
            Else
                Exit Sub
            End If
            Me.Cursor = Cursors.WaitCursor
            Dim connString As String = 찰.DBConnect.GetConnectString()
            ' The ids gathered at 30 are joined by the separator text between the head and tail,
            ' so one query returns all selected headers; for example ids 17 and 42 give head +
            ' "17" + separator + "42" + tail.
            Dim query As String = Texts.QueryHead() & String.Join(Texts.QuerySeparator(), selectedRows) & Texts.QueryTail()
            Dim DT As DataTable = Nothing
            Dim DT2 As DataTable = Nothing
            Dim dok As String
            'xml writer settings
            Dim settings As New XmlWriterSettings
            settings.Indent = True
            ' Using closes the writer on any exit; when a query or conversion throws partway,
            ' control reaches the outer Catch after that, and the file holds only what was written
            ' before the exception.
            Using xmlWriter As XmlWriter = XmlWriter.Create(path, settings)
                xmlWriter.WriteStartDocument()
                xmlWriter.WriteStartElement(Texts.ElemRoot())

                ' One open connection serves the header query and every item query at 159; Fill
                ' leaves an already open connection open, so it closes only when this Using ends.
                Using connection As New SqlConnection(connString)
                    connection.Open()
                    Using dataAdapter As New SqlDataAdapter(query, connection)
                        DT = New DataTable
                        dataAdapter.Fill(DT)
                    End Using
                    ' Each header row becomes one document element holding its fields, four fixed
                    ' blocks and the item list, in that order.
                    For Each row As DataRow In DT.Rows
                        xmlWriter.WriteStartElement(Texts.ElemDocument())
                        ' Values passed as row(...) without ToString are converted to String
                        ' implicitly; those with ToString turn a database null into an empty
                        ' string; the IIf with IsDBNull ones write DefaultText instead.
                        xmlWriter.WriteElementString(Texts.Field01(), row(Texts.ColId()))
                        ' The same Nz expression is used at 153 to pick the item query, so the
                        ' type written here and the query chosen for the items agree.
                        xmlWriter.WriteElementString(Texts.Field02(), Nz(row(Texts.ColDocType()), Texts.DefaultText()))
                        xmlWriter.WriteElementString(Texts.Field03(), row(Texts.Col03()))
                        xmlWriter.WriteElementString(Texts.Field04(), IIf(IsDBNull(row(Texts.Col04())), Texts.DefaultText(), row(Texts.Col04())))
                        xmlWriter.WriteElementString(Texts.Field05(), row(Texts.Col05()))
                        xmlWriter.WriteElementString(Texts.Field06(), row(Texts.Col06()))
                        xmlWriter.WriteElementString(Texts.Field07(), row(Texts.Col07()))
                        xmlWriter.WriteElementString(Texts.Field08(), row(Texts.Col08()))
                        xmlWriter.WriteElementString(Texts.Field09(), row(Texts.Col09()))
                        xmlWriter.WriteElementString(Texts.Field10(), row(Texts.Col10()))
                        xmlWriter.WriteElementString(Texts.Field11(), row(Texts.Col11()))
                        xmlWriter.WriteElementString(Texts.Field12(), IIf(IsDBNull(row(Texts.Col12())), Texts.DefaultText(), row(Texts.Col12())))
                        xmlWriter.WriteElementString(Texts.Field13(), IIf(IsDBNull(row(Texts.Col13())), Texts.DefaultText(), row(Texts.Col13())))
                        xmlWriter.WriteElementString(Texts.Field14(), IIf(IsDBNull(row(Texts.Col14())), Texts.DefaultText(), row(Texts.Col14())))
                        xmlWriter.WriteElementString(Texts.Field15(), row(Texts.Col15()))
                        xmlWriter.WriteElementString(Texts.Field16(), row(Texts.Col16()))
                        xmlWriter.WriteElementString(Texts.Field17(), row(Texts.Col17()))
                        xmlWriter.WriteElementString(Texts.Field18(), row(Texts.Col18()))
                        xmlWriter.WriteElementString(Texts.Field19(), row(Texts.Col19()).ToString)
                        xmlWriter.WriteElementString(Texts.Field20(), row(Texts.Col20()).ToString)
                        xmlWriter.WriteElementString(Texts.Field21(), row(Texts.Col21()).ToString)
                        xmlWriter.WriteElementString(Texts.Field22(), row(Texts.Col22()).ToString)
                        xmlWriter.WriteElementString(Texts.Field23(), row(Texts.Col23()).ToString)
                        xmlWriter.WriteElementString(Texts.Field24(), row(Texts.Col24()).ToString)
                        xmlWriter.WriteElementString(Texts.Field25(), row(Texts.Col25()).ToString)
                        xmlWriter.WriteElementString(Texts.Field26(), row(Texts.Col26()).ToString)
                        xmlWriter.WriteElementString(Texts.Field27(), row(Texts.Col27()))

                        ' Blocks 1 and 2 reuse the same element names for different columns, kept
                        ' apart by their wrapping element; each WriteEndElement must come before
                        ' the next WriteStartElement, or the following block would nest inside
                        ' this one.
                        xmlWriter.WriteStartElement(Texts.ElemBlock1())
                        xmlWriter.WriteElementString(Texts.Field01(), row(Texts.Col28()))
                        xmlWriter.WriteElementString(Texts.Field28(), row(Texts.Col29()))
                        xmlWriter.WriteElementString(Texts.Field29(), row(Texts.Col30()))
                        xmlWriter.WriteElementString(Texts.Field30(), row(Texts.Col31()).ToString)
                        xmlWriter.WriteElementString(Texts.Field31(), row(Texts.Col32()).ToString)
                        xmlWriter.WriteElementString(Texts.Field32(), row(Texts.Col33()))
                        xmlWriter.WriteElementString(Texts.Field33(), row(Texts.Col34()))
                        xmlWriter.WriteElementString(Texts.Field34(), row(Texts.Col35()))
                        xmlWriter.WriteElementString(Texts.Field35(), row(Texts.Col36()).ToString)
                        xmlWriter.WriteElementString(Texts.Field36(), row(Texts.Col37()).ToString)
                        xmlWriter.WriteEndElement()

                        xmlWriter.WriteStartElement(Texts.ElemBlock2())
                        xmlWriter.WriteElementString(Texts.Field01(), row(Texts.Col38()))
                        xmlWriter.WriteElementString(Texts.Field28(), row(Texts.Col39()))
                        xmlWriter.WriteElementString(Texts.Field29(), row(Texts.Col40()))
                        xmlWriter.WriteElementString(Texts.Field30(), row(Texts.Col41()).ToString)
                        xmlWriter.WriteElementString(Texts.Field31(), row(Texts.Col32()).ToString)
                        xmlWriter.WriteElementString(Texts.Field32(), row(Texts.Col42()))
                        xmlWriter.WriteElementString(Texts.Field33(), row(Texts.Col43()))
                        xmlWriter.WriteElementString(Texts.Field34(), row(Texts.Col44()))
                        xmlWriter.WriteElementString(Texts.Field35(), row(Texts.Col45()).ToString)
                        xmlWriter.WriteElementString(Texts.Field36(), row(Texts.Col46()).ToString)
                        xmlWriter.WriteEndElement()

                        ' Every column in block 3 goes through ToString, so a null here gives an
                        ' empty element rather than DefaultText.
                        xmlWriter.WriteStartElement(Texts.ElemBlock3())
                        xmlWriter.WriteElementString(Texts.Field29(), row(Texts.Col47()).ToString)
                        xmlWriter.WriteElementString(Texts.Field32(), row(Texts.Col48()).ToString)
                        xmlWriter.WriteElementString(Texts.Field33(), row(Texts.Col49()).ToString)
                        xmlWriter.WriteElementString(Texts.Field34(), row(Texts.Col50()).ToString)
                        xmlWriter.WriteElementString(Texts.Field35(), row(Texts.Col51()).ToString)
                        xmlWriter.WriteElementString(Texts.Field36(), row(Texts.Col52()).ToString)
                        xmlWriter.WriteEndElement()

                        xmlWriter.WriteStartElement(Texts.ElemBlock4())
                        xmlWriter.WriteElementString(Texts.Field28(), row(Texts.Col53()))
                        xmlWriter.WriteElementString(Texts.Field29(), row(Texts.Col54()))
                        xmlWriter.WriteEndElement()

                        ' The items element stays open across the item query and its loop and is
                        ' closed at 185.
                        xmlWriter.WriteStartElement(Texts.ElemItems())
                        ' The five type codes select ItemQueryHeadA; any other type, including the
                        ' value Nz returns for a null, selects ItemQueryHeadB; both get the header
                        ' id and the same tail.
                        If {Texts.TypeCode1(), Texts.TypeCode2(), Texts.TypeCode3(), Texts.TypeCode4(), Texts.TypeCode5()}.Contains(Nz(row(Texts.ColDocType()), Texts.DefaultText())) Then
                            dok = Texts.ItemQueryHeadA() & row(Texts.ColId()) & Texts.ItemQueryTail()
                        Else
                            dok = Texts.ItemQueryHeadB() & row(Texts.ColId()) & Texts.ItemQueryTail()
                        End If

                        ' The header rows were already copied into DT by Fill, so this second
                        ' query can run on the same connection while the outer loop is still
                        ' going.
                        Using dataAdapter As New SqlDataAdapter(dok, connection)
                            DT2 = New DataTable
                            dataAdapter.Fill(DT2)
                        End Using
                        ' A document whose item query returns no rows still gets an empty items
                        ' element.
                        For Each row2 As DataRow In DT2.Rows
                            xmlWriter.WriteStartElement(Texts.ElemItem())
                            xmlWriter.WriteElementString(Texts.Field03(), row2(Texts.Col55()))
                            xmlWriter.WriteElementString(Texts.Field29(), IIf(IsDBNull(row2(Texts.Col56())), Texts.DefaultText(), row2(Texts.Col56())))
                            xmlWriter.WriteElementString(Texts.Field37(), IIf(IsDBNull(row2(Texts.Col57())), Texts.DefaultText(), row2(Texts.Col57())))
                            xmlWriter.WriteElementString(Texts.Field02(), IIf(IsDBNull(row2(Texts.Col58())), Texts.DefaultText(), row2(Texts.Col58())))
                            ' Amount columns are multiplied by the row's ColFactor value before
                            ' being written; for example 12.5 with factor 2 writes 25, and with
                            ' factor -1 writes -12.5.
                            xmlWriter.WriteElementString(Texts.Field38(), row2(Texts.Col59()) * row2(Texts.ColFactor()))
                            xmlWriter.WriteElementString(Texts.Field39(), row2(Texts.Col60()))
                            xmlWriter.WriteElementString(Texts.Field40(), IIf(IsDBNull(row2(Texts.Col61())), Texts.DefaultText(), row2(Texts.Col61())))
                            xmlWriter.WriteElementString(Texts.Field41(), IIf(IsDBNull(row2(Texts.Col62())), Texts.DefaultText(), row2(Texts.Col62())))
                            xmlWriter.WriteElementString(Texts.Field42(), IIf(IsDBNull(row2(Texts.Col63())), Texts.DefaultText(), row2(Texts.Col63())))
                            xmlWriter.WriteElementString(Texts.Field43(), row2(Texts.Col64()) * row2(Texts.ColFactor()))
                            xmlWriter.WriteElementString(Texts.Field44(), row2(Texts.Col65()) * row2(Texts.ColFactor()))
                            xmlWriter.WriteElementString(Texts.Field45(), IIf(IsDBNull(row2(Texts.Col66())), Texts.DefaultText(), row2(Texts.Col66())))
                            xmlWriter.WriteElementString(Texts.Field07(), row2(Texts.Col67()) * row2(Texts.ColFactor()))
                            xmlWriter.WriteElementString(Texts.Field08(), row2(Texts.Col68()) * row2(Texts.ColFactor()))
                            xmlWriter.WriteElementString(Texts.Field09(), row2(Texts.Col69()) * row2(Texts.ColFactor()))
                            xmlWriter.WriteElementString(Texts.Field46(), row2(Texts.Col70()))
                            xmlWriter.WriteElementString(Texts.Field47(), IIf(IsDBNull(row2(Texts.Col71())), Texts.DefaultText(), row2(Texts.Col71())))
                            xmlWriter.WriteElementString(Texts.Field48(), IIf(IsDBNull(row2(Texts.Col72())), Texts.DefaultText(), row2(Texts.Col72())))
                            xmlWriter.WriteEndElement()
                        Next
                        ' These two calls close the items element from 152 and then the document
                        ' element from 83, in the reverse of their opening order.
                        xmlWriter.WriteEndElement()
                        xmlWriter.WriteEndElement()
                    Next
                End Using

                ' The root opened at 74 is closed only after the connection's Using has ended,
                ' once every document is written.
                xmlWriter.WriteEndElement() 'root
                xmlWriter.WriteEndDocument()
            End Using

            ' Checkboxes are cleared only after the file is complete; on the error path they stay
            ' ticked, so the same selection can be exported again.
            For Each row As DataGridViewRow In dgDokumenty.Rows
                row.Cells(0).Value = False
            Next
            ' qFilter already holds the prefixed form built before the export, so this call gets
            ' the same argument as the first DisconnectRemote.
            If HasFilter.Length > 0 Then
                찰.NetworkShare.DisconnectRemote(qFilter, True)
            End If
            GC.Collect()
            Me.Cursor = Cursors.Default
            MsgBox(Texts.MsgSaved(), vbInformation)
        Catch ex As Exception
            ' The cursor must be reset here because the exception can come after the wait cursor
            ' set at 63.
            Me.Cursor = Cursors.Default
            MsgBox(Texts.MsgError() + ex.Message, vbExclamation)
            AppCore.WriteLog(Texts.LogError() + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Turns the grid's row selection into checkbox marks: all column 0 cells are cleared first,
    ''' then the selected rows are ticked, so the export sees exactly the selection. With no
    ''' selected rows nothing changes and no export runs.
    ''' </summary>
    Private Sub menuSaveSelected(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If dgDokumenty.SelectedRows.Count > 0 Then
            For Each row As DataGridViewRow In dgDokumenty.Rows
                row.Cells(0).Value = False
            Next
            For Each row As DataGridViewRow In dgDokumenty.SelectedRows
                row.Cells(0).Value = True
            Next
            menuSaveSelectedKsef(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Same steps as menuSaveSelected: it clears every mark, ticks the selected rows and runs the
    ''' same export; with no selection it does nothing.
    ''' </summary>
    Private Sub menuSaveSelectedTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If dgDokumenty.SelectedRows.Count > 0 Then
            For Each row As DataGridViewRow In dgDokumenty.Rows
                row.Cells(0).Value = False
            Next
            For Each row As DataGridViewRow In dgDokumenty.SelectedRows
                row.Cells(0).Value = True
            Next
            menuSaveSelectedKsef(sender, e)
        End If
    End Sub

    Private Sub btnDokFilter_Click(sender As Object, e As EventArgs)

        ' ShowDialog is modal, so this handler waits until the form closes, and its dialog result
        ' is not read.
        Dim formularz As New FastSearchSettingsForm
        formularz.ShowDialog()
    End Sub

    Private Sub IconButton1_Click(sender As Object, e As EventArgs)

    End Sub
End Class

End Namespace
