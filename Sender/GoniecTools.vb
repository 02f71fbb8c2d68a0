''' <summary>
''' Writes chosen documents out to files and offers two small helpers. The delimited-text export
''' builds one query from integer ids, fills a DataTable, then writes a header line and one line per
''' result row with the same separator. The XML export turns ids given as a string, integer or list
''' into one joined text, fetches a document collection late-bound through GtApp and saves it to the
''' target path. Both exports return True at once for an empty id collection.
''' </summary>
Public Class Eksport_CSV


    ''' <summary>
    ''' Returns an Object that becomes True once every row is written; file and database errors are
    ''' not caught, so they reach the caller as exceptions.
    ''' </summary>
    Public Shared Function CSV_Tabele_towar(plik As String, identyfikatory As List(Of Integer))
        CSV_Tabele_towar = False


        Dim connectionString_tw As String = DBConnect.GetConnectString()
        Dim Sq As String


        ' With no documents chosen, the export succeeds without creating or emptying the file.
        If identyfikatory.Count = 0 Then


            CSV_Tabele_towar = True
            Exit Function
        End If
        ' For ids 3 and 17 the middle part is 3, a.l.쯵(), then 17, placed between a.l.찰() and
        ' a.l.챙(); only Integers go in, so each id's text is digits with at most a leading minus
        ' sign.
        Sq = a.l.찰()
        Sq = Sq & String.Join(a.l.쯵(), identyfikatory)
        Sq = Sq & a.l.챙()

        ' The writer overwrites plik before the query runs, so a failing query still leaves the
        ' file truncated.
        Using sw As New IO.StreamWriter(plik)


            Using connection As New SqlClient.SqlConnection(connectionString_tw)
                connection.Open()
                Dim dokumenty As DataTable = Nothing
                Using adapter As New SqlClient.SqlDataAdapter(Sq, connection)
                    dokumenty = New DataTable
                    adapter.Fill(dokumenty)
                End Using


                'naglowki
                Dim pola As New List(Of String)

                ' 42 header names, in the same order as the 42 fields each data row adds; a column
                ' change must touch both lists.
                pola.Add(a.l.챝())
                pola.Add(a.l.채())
                pola.Add(a.l.찖())
                pola.Add(a.l.쯿())
                pola.Add(a.l.찶())
                pola.Add(a.l.쯾())
                pola.Add(a.l.찼())
                pola.Add(a.l.찬())
                pola.Add(a.l.찦())
                pola.Add(a.l.쯢())
                pola.Add(a.l.챓())
                pola.Add(a.l.챂())
                pola.Add(a.l.창())
                pola.Add(a.l.찧())
                pola.Add(a.l.쯥())
                pola.Add(a.l.쯣())
                pola.Add(a.l.찌())
                pola.Add(a.l.찐())
                pola.Add(a.l.챒())
                pola.Add(a.l.찫())
                pola.Add(a.l.찉())
                pola.Add(a.l.찆())
                pola.Add(a.l.찱())
                pola.Add(a.l.쯶())
                pola.Add(a.l.찛())
                pola.Add(a.l.쯸())
                pola.Add(a.l.차())
                pola.Add(a.l.챆())
                pola.Add(a.l.찂())
                pola.Add(a.l.찪())
                pola.Add(a.l.찯())
                pola.Add(a.l.챑())
                pola.Add(a.l.쯩())
                pola.Add(a.l.쯪())
                pola.Add(a.l.찎())
                pola.Add(a.l.쯨())
                pola.Add(a.l.찲())
                pola.Add(a.l.챕())
                pola.Add(a.l.찷())
                pola.Add(a.l.챍())
                pola.Add(a.l.찁())
                pola.Add(a.l.찓())
                sw.WriteLine(String.Join(a.l.쯵(), pola.ToArray))


                For Each poz As DataRow In dokumenty.Rows
                    pola = New List(Of String)

                    ' Columns added straight from poz.Item are converted to String implicitly,
                    ' which fails on DBNull; those passed through ToString or an IsDBNull check
                    ' tolerate nulls.
                    pola.Add(poz.Item(a.l.찈()))
                    pola.Add(GtHelper.TranslateCode(poz.Item(a.l.챖()), a.l.찾()))


                    pola.Add(a.l.챘() & poz.Item(a.l.찅()) & a.l.챘())
                    pola.Add(poz.Item(a.l.찘()))
                    pola.Add(a.l.챘() & poz.Item(a.l.찣()) & a.l.챘())
                    pola.Add(a.l.챘() & poz.Item(a.l.쯧()) & a.l.챘())
                    pola.Add(poz.Item(a.l.참).ToString.Replace(a.l.챜(), a.l.찾()))
                    pola.Add(poz.Item(a.l.챚).ToString.Replace(a.l.챜(), a.l.찾()))
                    pola.Add(poz.Item(a.l.찚()))
                    pola.Add(poz.Item(a.l.찍()))
                    ' Four columns merge into one field: a.l.챏() and a.l.찙() joined by a.l.챉(),
                    ' then a.l.찏(), then a.l.찤() and a.l.쯲() joined by a.l.챉(), all enclosed in
                    ' a.l.챘().
                    pola.Add(a.l.챘() & poz.Item(a.l.챏()) & a.l.챉() & poz.Item(a.l.찙()) & a.l.찏() & poz.Item(a.l.찤()) & a.l.챉() & poz.Item(a.l.쯲()) & a.l.챘())
                    pola.Add(a.l.챘() & poz.Item(a.l.쯭()) & a.l.챘())
                    pola.Add(poz.Item(a.l.쯱).ToString.Replace(a.l.챜(), a.l.찾()))
                    pola.Add(poz.Item(a.l.찺).ToString.Replace(a.l.챜(), a.l.찾()))
                    pola.Add(poz.Item(a.l.찋()))
                    pola.Add(poz.Item(a.l.챗()))
                    pola.Add(a.l.챘() & poz.Item(a.l.챈()) & a.l.챉() & poz.Item(a.l.쯷()) & a.l.찏() & poz.Item(a.l.쯯()) & a.l.챉() & poz.Item(a.l.찮()) & a.l.챘())
                    pola.Add(poz.Item(a.l.쯰).ToString)
                    ' The null test is on a.l.쯰, the column written just above; IIf evaluates both
                    ' branches, so the composite text is built even when a.l.쯰 is null.
                    pola.Add(IIf(IsDBNull(poz.Item(a.l.쯰)), a.l.찾(), a.l.챘() & poz.Item(a.l.쯦).ToString & a.l.챉() & poz.Item(a.l.챇).ToString & a.l.찏() & poz.Item(a.l.챃).ToString & a.l.챉() & poz.Item(a.l.챋).ToString & a.l.챘()))
                    ' Fields are joined with a.l.쯵(), the same separator as the headers. Replacing it
                    ' inside the text keeps one field from splitting into extra columns.
                    pola.Add(poz.Item(a.l.찥).ToString.Replace(a.l.쯵(), a.l.찞()))
                    pola.Add(poz.Item(a.l.쯤).ToString.Replace(a.l.쯵(), a.l.찞()))
                    pola.Add(poz.Item(a.l.챎).ToString.Replace(a.l.쯵(), a.l.찞()))
                    pola.Add(poz.Item(a.l.찴()))
                    pola.Add(poz.Item(a.l.쯺).ToString.Replace(a.l.쯵(), a.l.찞()))
                    pola.Add(poz.Item(a.l.찳).ToString.Replace(a.l.쯵(), a.l.찞()))
                    pola.Add(a.l.챘() & IIf(IsDBNull(poz.Item(a.l.챡())), a.l.찾(), poz.Item(a.l.챡())) & a.l.챘())
                    pola.Add(poz.Item(a.l.찊).ToString.Replace(a.l.쯵(), a.l.찞()))
                    pola.Add(poz.Item(a.l.찻).ToString.Replace(a.l.쯵(), a.l.찞()))
                    pola.Add(poz.Item(a.l.찃).ToString.Replace(a.l.쯵(), a.l.찞()))
                    pola.Add(poz.Item(a.l.찿).ToString.Replace(a.l.쯵(), a.l.찞()))
                    pola.Add(poz.Item(a.l.챛).ToString.Replace(a.l.쯵(), a.l.찞()))
                    pola.Add(poz.Item(a.l.찑).ToString.Replace(a.l.쯵(), a.l.찞()))
                    pola.Add(poz.Item(a.l.쯫).ToString.Replace(a.l.쯵(), a.l.찞()))
                    pola.Add(IIf(IsDBNull(poz.Item(a.l.책())), a.l.찾(), poz.Item(a.l.책())))
                    pola.Add(IIf(IsDBNull(poz.Item(a.l.쯹())), a.l.찾(), poz.Item(a.l.쯹())))
                    pola.Add(poz.Item(a.l.찒()))
                    pola.Add(IIf(IsDBNull(poz.Item(a.l.쯳())), a.l.찾(), poz.Item(a.l.쯳())))
                    pola.Add(poz.Item(a.l.챟()))
                    pola.Add(a.l.챘() & poz.Item(a.l.찄()) & a.l.챘())
                    pola.Add(a.l.챘() & poz.Item(a.l.챐()) & a.l.챘())
                    pola.Add(a.l.챘() & poz.Item(a.l.찝()) & a.l.챘())
                    pola.Add(a.l.챘() & poz.Item(a.l.찠()) & a.l.챘())

                    sw.WriteLine(String.Join(a.l.쯵(), pola.ToArray))

                Next


            End Using
        End Using
        ' Reached only after both Using blocks have closed the writer and the connection.
        CSV_Tabele_towar = True
    End Function



End Class

Module SortowanieTabel
    ''' <summary>
    ''' Clone copies only the schema, so the source table is untouched and the view holds new rows
    ''' in comparison order. List.Sort is not stable, so rows that compare equal may swap places.
    ''' </summary>
    Public Function Sort(table As DataTable, comparison As Comparison(Of DataRow)) As DataView
        ' ... Copy the DataTable.
        Dim tableCopy As DataTable = table.Clone()
        ' ... Copy the DataRows.
        Dim rowList As List(Of DataRow) = New List(Of DataRow)()
        For Each r As DataRow In table.Rows
            rowList.Add(r)
        Next
        ' ... Sort the copied rows.
        rowList.Sort(comparison)
        For Each l As DataRow In rowList
            ' Adding l itself would throw because it already belongs to table, so a new row is
            ' built from its values.
            tableCopy.Rows.Add(l.ItemArray)
        Next
        ' ... Return the sorted view.
        Return tableCopy.DefaultView
    End Function
End Module


    Public Class Eksport_XML
    ''' <summary>
    ''' Shared by every call; holds the fetched collection between the late-bound fetch and the
    ''' save.
    ''' </summary>
    Private Shared Docs As InsERT.SuDokumentyKolekcja

    Public Shared Function xml_t(PLIKDOCELOWY As String, identyfikatory As Object) As Object
        xml_t = False
        Dim xDef = a.l.찾()

        ' The a.l.찹() property is read late-bound on a collection; a single id goes on to the type
        ' checks. Zero means nothing was chosen, so the call counts as success and no file is written.
        If TypeOf identyfikatory Is ICollection AndAlso CallByName(identyfikatory, a.l.찹(), CallType.Get) = 0 Then
            xml_t = True
            Exit Function
        End If


        ' Type checks are exact, so any other type, such as an Integer array, keeps the starting
        ' a.l.찾(). A List(Of Integer) of 5 and 9 becomes 5, a.l.쯵(), 9. Passing Nothing throws
        ' here.
        If identyfikatory.GetType() Is GetType(String) Then xDef = identyfikatory
        If identyfikatory.GetType() Is GetType(Integer) Then xDef = identyfikatory.ToString
        If identyfikatory.GetType() Is GetType(List(Of String)) Then xDef = String.Join(a.l.쯵(), CType(identyfikatory, List(Of String)))
        If identyfikatory.GetType() Is GetType(List(Of Integer)) Then
            Dim collector As New List(Of String)

            For Each s As Integer In identyfikatory
                collector.Add(s.ToString)
            Next
            xDef = String.Join(a.l.쯵(), collector)

        End If

        ' Id text that is blank after Trim ends the call with the False set at the start.
        If xDef.Trim.Length = 0 Then
            Exit Function
        End If


        Try
            ' Reads the a.l.착() property of GtApp, then calls a.l.챔() on it with a text containing
            ' xDef twice.
            Docs = CallByName(CallByName(GtApp, a.l.착(), CallType.Get), a.l.챔(), CallType.Get, a.l.찔() & xDef & a.l.챁() & xDef & a.l.찟(), a.l.찾())


            Docs.ZapiszDoPliku(PLIKDOCELOWY, False, a.l.찾())
        Catch ex As Exception
            ' The message goes to Log prefixed with a.l.찗(), and the caller gets False.
            Log(a.l.찗() & ex.Message)
            Return False
        End Try
        Docs = Nothing
        ' Dropping the shared reference and forcing a collection lets the fetched collection be
        ' reclaimed now instead of staying held in Docs.
        GC.Collect()
        xml_t = True

    End Function
End Class


Module Teksty
    'Wystąpienie samego ciągu.
    Public Function Contains(value As String, ParamArray values As String()) As Boolean
        ' Ordinal, case-sensitive matching that stops at the first hit; no values gives False, and
        ' an empty string in values matches any value.
        Return values.Any(Function(s) value.Contains(s))
    End Function
End Module
