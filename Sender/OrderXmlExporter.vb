' Writes selected orders from a SQL Server database into an indented XML file, and supplies a
' 32-bit FNV-1a string hash. ExportOrders loads all requested orders with one query. For each row
' it writes a flat set of fields, four nested groups, and a list of print lines fetched by a
' second query that depends on the order's translated code. The writer and the connection stay
' open for the whole export, so elements must be closed in strict nesting order, and the per-order
' queries reuse the same connection. Fnv1aHash shares no state with the exporter.
Imports System.Data.SqlClient

Public Class OrderXmlExporter

    ''' <summary>
    ''' Returns True on every normal path. Database, file or conversion failures surface as
    ''' exceptions, and the file then holds only what was written before the failure.
    ''' </summary>
    Public Shared Function ExportOrders(filePath As String, orderIds As List(Of Integer)) As Object
        ' An empty ID list returns before the writer is created, so no file is produced. A null
        ' list throws here on Count.
        If orderIds.Count = 0 Then Return True

        Dim connectionString As String = DBConnect.GetConnectString()
        ' The IDs are joined into the query text itself, between a fixed prefix and suffix. The
        ' query's contents therefore depend entirely on the list passed in.
        Dim query As String = a.l.쯿찝 & String.Join(a.l.쯵, orderIds) & a.l.챙
        Dim orders As DataTable = Nothing
        Dim printings As DataTable = Nothing

        Dim settings As Xml.XmlWriterSettings = New Xml.XmlWriterSettings()
        settings.Indent = True

        ' The file is created before any database work, so a failed connection or query still
        ' leaves a created file behind.
        Using writer As Xml.XmlWriter = Xml.XmlWriter.Create(filePath, settings)
            writer.WriteStartDocument()
            writer.WriteStartElement(a.l.쯿찠)
            Using connection As New SqlConnection(connectionString)
                connection.Open()
                Using adapter As New SqlDataAdapter(query, connection)
                    orders = New DataTable()
                    adapter.Fill(orders)
                End Using

                ' Each order row becomes one element. Columns written without a null check must be
                ' non-null, because converting DBNull to String throws. Columns read through
                ' ToString turn DBNull into an empty element instead.
                For Each order As DataRow In orders.Rows
                    writer.WriteStartElement(a.l.쯿찹)
                    writer.WriteElementString(a.l.챝, order(a.l.찈))
                    ' The same translated code, with the same fallback, is computed again below to
                    ' choose the print-line query.
                    writer.WriteElementString(a.l.쯿착, GtHelper.TranslateCode(order(a.l.챖), a.l.찾))
                    writer.WriteElementString(a.l.쯿챔, order(a.l.찅))
                    ' A null column is written as the same fallback value that TranslateCode
                    ' receives; otherwise the column's own value is converted to text.
                    writer.WriteElementString(a.l.쯿찔, CStr(IIf(IsDBNull(order(a.l.쯿챁)), a.l.찾, order(a.l.쯿챁))))
                    writer.WriteElementString(a.l.쯿찟, order(a.l.찘))
                    writer.WriteElementString(a.l.쯿찗, order(a.l.찣))
                    writer.WriteElementString(a.l.쯿챀, order(a.l.찥))
                    writer.WriteElementString(a.l.쯿찢, order(a.l.쯤))
                    writer.WriteElementString(a.l.쯿쯮, order(a.l.챎))
                    writer.WriteElementString(a.l.쯿찀, order(a.l.찴))
                    writer.WriteElementString(a.l.쯿찜, order(a.l.쯺))
                    writer.WriteElementString(a.l.쯿챊, CStr(IIf(IsDBNull(order(a.l.책)), a.l.찾, order(a.l.책))))
                    writer.WriteElementString(a.l.쯿쯴, CStr(IIf(IsDBNull(order(a.l.쯹)), a.l.찾, order(a.l.쯹))))
                    writer.WriteElementString(a.l.쯿쯽, CStr(IIf(IsDBNull(order(a.l.쯳)), a.l.찾, order(a.l.쯳))))
                    writer.WriteElementString(a.l.쯿챠, order(a.l.챐))
                    writer.WriteElementString(a.l.쯿챞, order(a.l.찝))
                    writer.WriteElementString(a.l.쯿찡, order(a.l.찠))
                    writer.WriteElementString(a.l.쯿챌, order(a.l.찳))
                    writer.WriteElementString(a.l.쯿쯬, order(a.l.찊).ToString)
                    writer.WriteElementString(a.l.쯿쯼, order(a.l.찻).ToString)
                    writer.WriteElementString(a.l.쯿쯻, order(a.l.찃).ToString)
                    writer.WriteElementString(a.l.쯿찭, order(a.l.찿).ToString)
                    writer.WriteElementString(a.l.쯿찇, order(a.l.챛).ToString)
                    writer.WriteElementString(a.l.쯿찵, order(a.l.찑).ToString)
                    writer.WriteElementString(a.l.쯿찕, order(a.l.쯫).ToString)
                    writer.WriteElementString(a.l.찶찰, order(a.l.챡).ToString)
                    writer.WriteElementString(a.l.찶쯵, order(a.l.찒))

                    ' The groups below reuse several child element names with different source
                    ' columns, so only their nesting tells a reader which group a value belongs
                    ' to.
                    writer.WriteStartElement(a.l.찶챙)
                    writer.WriteElementString(a.l.챝, order(a.l.찚))
                    writer.WriteElementString(a.l.찶챝, order(a.l.찍))
                    writer.WriteElementString(a.l.찶채, order(a.l.쯧))
                    writer.WriteElementString(a.l.찶찖, order(a.l.참).ToString)
                    writer.WriteElementString(a.l.찶쯿, order(a.l.찺).ToString)
                    writer.WriteElementString(a.l.찶찶, order(a.l.챏))
                    writer.WriteElementString(a.l.찶쯾, order(a.l.찤))
                    writer.WriteElementString(a.l.찶찼, order(a.l.찙))
                    writer.WriteElementString(a.l.찶찬, order(a.l.찶찦).ToString)
                    writer.WriteElementString(a.l.찶쯢, order(a.l.쯲).ToString)
                    writer.WriteEndElement()

                    writer.WriteStartElement(a.l.찶챓)
                    writer.WriteElementString(a.l.챝, order(a.l.찋))
                    writer.WriteElementString(a.l.찶챝, order(a.l.챗))
                    writer.WriteElementString(a.l.찶채, order(a.l.쯭))
                    writer.WriteElementString(a.l.찶찖, order(a.l.쯱).ToString)
                    writer.WriteElementString(a.l.찶쯿, order(a.l.찺).ToString)
                    writer.WriteElementString(a.l.찶찶, order(a.l.챈))
                    writer.WriteElementString(a.l.찶쯾, order(a.l.쯯))
                    writer.WriteElementString(a.l.찶찼, order(a.l.쯷))
                    writer.WriteElementString(a.l.찶찬, order(a.l.찶챂).ToString)
                    writer.WriteElementString(a.l.찶쯢, order(a.l.찮).ToString)
                    writer.WriteEndElement()

                    writer.WriteStartElement(a.l.찶창)
                    writer.WriteElementString(a.l.찶채, order(a.l.쯰).ToString)
                    writer.WriteElementString(a.l.찶찶, order(a.l.쯦).ToString)
                    writer.WriteElementString(a.l.찶쯾, order(a.l.챃).ToString)
                    writer.WriteElementString(a.l.찶찼, order(a.l.챇).ToString)
                    writer.WriteElementString(a.l.찶찬, order(a.l.찶찧).ToString)
                    writer.WriteElementString(a.l.찶쯢, order(a.l.챋).ToString)
                    writer.WriteEndElement()

                    writer.WriteStartElement(a.l.찶쯥)
                    writer.WriteElementString(a.l.찶챝, order(a.l.챟))
                    writer.WriteElementString(a.l.찶채, order(a.l.찄))
                    writer.WriteEndElement()

                    ' This element stays open across the print-line query and loop. The first end
                    ' call after the loop closes it, and the second closes the order element.
                    writer.WriteStartElement(a.l.찶쯣)

                    Dim printQuery As String
                    ' Five translated codes select one query prefix, and every other code selects
                    ' the other. Both filter on the order's key column and share the same suffix.
                    ' Each order costs one extra round trip on the open connection.
                    If {a.l.찖찶, a.l.찶찌, a.l.찶찐, a.l.찶챒, a.l.채찜}.Contains(CStr(GtHelper.TranslateCode(order(a.l.챖), a.l.찾))) Then
                        printQuery = a.l.찶찫 & order(a.l.찈) & a.l.찶찉
                    Else
                        printQuery = a.l.찶찆 & order(a.l.찈) & a.l.찶찉
                    End If

                    Using printAdapter As New SqlDataAdapter(printQuery, connection)
                        ' A fresh table per order keeps print lines from earlier orders out of
                        ' this one.
                        printings = New DataTable()
                        printAdapter.Fill(printings)
                    End Using

                    For Each printing As DataRow In printings.Rows
                        writer.WriteStartElement(a.l.찶찱)

                        writer.WriteElementString(a.l.쯿챔, printing(a.l.찶쯶))
                        writer.WriteElementString(a.l.찶채, IIf(IsDBNull(printing(a.l.챙챝)), a.l.찾, printing(a.l.챙챝)))
                        writer.WriteElementString(a.l.찶찛, IIf(IsDBNull(printing(a.l.쯵찭)), a.l.찾, printing(a.l.쯵찭)))
                        writer.WriteElementString(a.l.쯿착, IIf(IsDBNull(printing(a.l.찶쯸)), a.l.찾, printing(a.l.찶쯸)))
                        ' Several values are scaled by the same column before writing; for
                        ' example, 2.5 times 4 writes 10. The product is computed late-bound, so a
                        ' DBNull in either operand fails here.
                        writer.WriteElementString(a.l.찶차, printing(a.l.쯵찇) * printing(a.l.쯵찵))
                        writer.WriteElementString(a.l.찶챆, printing(a.l.챙찖))
                        writer.WriteElementString(a.l.찶찂, IIf(IsDBNull(printing(a.l.찶찪)), a.l.찾, printing(a.l.찶찪)))
                        writer.WriteElementString(a.l.찶찯, IIf(IsDBNull(printing(a.l.찶챑)), a.l.찾, printing(a.l.찶챑)))
                        writer.WriteElementString(a.l.찶쯩, IIf(IsDBNull(printing(a.l.찶쯪)), a.l.찾, printing(a.l.찶쯪)))
                        writer.WriteElementString(a.l.찶찎, printing(a.l.찶쯨) * printing(a.l.쯵찵))
                        writer.WriteElementString(a.l.찶찲, printing(a.l.찶챕) * printing(a.l.쯵찵))
                        writer.WriteElementString(a.l.찶찷, IIf(IsDBNull(printing(a.l.찶챍)), a.l.찾, printing(a.l.찶챍)))
                        writer.WriteElementString(a.l.쯿챀, printing(a.l.쯵찕) * printing(a.l.쯵찵))
                        writer.WriteElementString(a.l.쯿찢, printing(a.l.찶찁) * printing(a.l.쯵찵))
                        writer.WriteElementString(a.l.쯿쯮, printing(a.l.챙찰) * printing(a.l.쯵찵))
                        writer.WriteElementString(a.l.찶찓, printing(a.l.챙쯾))
                        writer.WriteElementString(a.l.찶찈, IIf(IsDBNull(printing(a.l.찶챖)), a.l.찾, printing(a.l.찶챖)))
                        writer.WriteElementString(a.l.찶찾, IIf(IsDBNull(printing(a.l.찶챘)), a.l.찾, printing(a.l.찶챘)))
                        writer.WriteEndElement()
                    Next

                    writer.WriteEndElement()
                    writer.WriteEndElement()
                Next
            End Using

            ' The root is closed only after every order has been written and the connection has
            ' been disposed.
            writer.WriteEndElement()
            writer.WriteEndDocument()
        End Using

        Return True
    End Function

End Class

''' <summary>
''' Computes the 32-bit FNV-1a hash of a string, mixing in its UTF-16 chars rather than bytes.
''' </summary>
Friend NotInheritable Class Fnv1aHash
    Friend Shared Function Compute(text As String) As UInt32
        ' This is the FNV offset basis. Null or empty text skips the loop and returns it
        ' unchanged, so both hash to 2166136261.
        Dim hash As UInt32 = 2166136261UI
        If Not text Is Nothing Then

            For index As Integer = 0 To text.Length - 1
                ' Each char code is XORed in first, then multiplied by the FNV prime in 64-bit
                ' arithmetic. The product stays below 2^56 and cannot overflow, and the mask
                ' reduces it to 32 bits; for example, "a" gives 0xE40C292C. Because whole chars
                ' are mixed in, results match byte-based FNV-1a over UTF-8 only when every char is
                ' below code 128.
                hash = CUInt(((Convert.ToUInt32(text(index)) Xor hash) * 16777619UL) And &HFFFFFFFFUL)
            Next

        End If

        Return hash
    End Function

End Class
