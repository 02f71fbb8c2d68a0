Imports a

Namespace VeltaZa
Public Class DB
    ''' <summary>
    ''' Upper row bound put in the limit clause when GetMailsInFolder gets a positive limit. A limit
    ''' of 0 uses 200 instead, and a negative limit adds no limit clause at all.
    ''' </summary>
    Private Const MAX_MESSAGES_COUNT As Integer = 100

    ''' <summary>
    ''' The count of all disk messages.
    ''' </summary>
    Public DiskMessagesCount As Integer = 0

    Public DataTable As DataTable = New DataTable()

    Public DataTable_Threads As DataTable = New DataTable()

    Public DataBinding As System.Windows.Forms.BindingSource = New System.Windows.Forms.BindingSource()

    ''' <summary>
    ''' Shared by every instance. Keys are boxed Integers 0–3, 5 and 8–14, with no entry for 4, 6 or
    ''' 7. Because the key type is Object, a lookup must pass an Integer: a Long 1 or the string "1"
    ''' is a different key, and the indexer then throws KeyNotFoundException.
    ''' </summary>
    Public Shared ColumnsDB_MailTable As Dictionary(Of Object, Object) = New Dictionary(Of Object, Object) From {
        {0, u.쮮쮈()},
        {1, u.쮮쮌()},
        {2, u.쮮쭠()},
        {3, u.쮮쭎()},
        {5, u.쮮쭑()},
        {8, u.쮮쭀()},
        {9, u.쮮쮬()},
        {10, u.쮮쮲()},
        {11, u.쮮쭒()},
        {12, u.쮮쭓()},
        {13, u.쮮쭩()},
        {14, u.쮮쮓()}
        }

    ''' <summary>
    ''' Shared by every instance. Its six keys are the same six values that GetMailsInFolder
    ''' searches for in the priority setting, each paired here with another value.
    ''' </summary>
    Public Shared ColumnsDB_MailTable_Inverted As Dictionary(Of Object, Object) = New Dictionary(Of Object, Object) From {
        {u.쮠쭄(), u.쮮쬺()},
        {u.쮠쭍(), u.쮮쭷()},
        {u.쮠쭈(), u.쮮쭿()},
        {u.쮠쭚(), u.쮮쮵()},
        {u.쮠쮪(), u.쮮쭊()},
        {u.쮠쭯(), u.쮮쮕()}
        }

#Region "Mail - Read from Database"

    ''' <summary>
    ''' Gets all mails from the database as DataTable.
    ''' </summary>
    Public Function GetAllMails()

        ' Opens a connection, runs one command for its side effect and disposes the connection.
        ' Any failure along the way is only reported in a critical message box, and the method
        ' then carries on below.
        Try
            Dim AdoAllMails As String = 찰.DBConnect.GetConnectString()

            Dim dtAllMails As DataTable = New DataTable()

            Dim AllMailsConnection As SqlClient.SqlConnection
            Dim AllMailsCommand As SqlClient.SqlCommand

            AllMailsConnection = New SqlClient.SqlConnection(AdoAllMails)
            AllMailsCommand = AllMailsConnection.CreateCommand()
            AllMailsCommand.CommandText = u.쮮쭋()

            AllMailsConnection.Open()
            ' The affected-row count from ExecuteNonQuery is discarded, and nothing from this
            ' command is read back into the class.
            AllMailsCommand.ExecuteNonQuery()
            AllMailsConnection.Dispose()

        Catch ex As Exception
            MsgBox(u.쮮쭣(), MsgBoxStyle.Critical)
        End Try
        ' This call sits outside the Try, so it runs whether or not the command above succeeded.
        ' The function returns True either way unless this call itself throws.
        DBM.CheckWebDB()
        Return True
    End Function

    ''' <summary>
    ''' Builds a row query and a count query from the arguments and many AppCore.Settings values,
    ''' runs them, and reshapes the rows into a 22-column table for display. Each filter is a string
    ''' piece that keeps its initial value unless its condition applies. All pieces are joined in a
    ''' fixed order further down. A failed prerequisite check returns the empty dtMails, and a
    ''' result with no rows returns a table with no columns.
    ''' </summary>
    Public Function GetMailsInFolder(Optional ByRef searchTitle As String = "",
                                     Optional ByRef searchBody As String = "",
                                     Optional ByVal dateFilter As String = "FS,KFS,RS,FM,KFM,ZW,ZK,PA",
                                     Optional ByRef wherePanel As String = "",
                                     Optional ByRef whereRelations As String = "",
                                     Optional ByVal searchSender As String = "",
                                     Optional ByVal searchRecipient As String = "",
                                     Optional ByVal limit As Integer = -1,
                                     Optional ByVal orderBy As String = Nothing,
                                     Optional ByVal orderByState As System.ComponentModel.ListSortDirection = System.ComponentModel.ListSortDirection.Ascending)

        Dim adoMails As String = 찰.DBConnect.GetConnectString()
        Dim sqlMails As String = u.쮯()
        Dim sqlMailsCount As String = u.쮯()

        Dim command As SqlClient.SqlCommand
        Dim dtMails As New DataTable()

        ' And binds tighter than Or, so this reads A Or (B And Not C) Or D Or not connected. The
        ' method quits when the first setting is empty, when the second is empty and the boolean
        ' setting is False, when the third is empty, or when AppCore is not connected. Or and And
        ' do not short-circuit, so every setting is read and CBool always runs. This check sits
        ' outside any Try, so a value CBool cannot convert throws out of the method.
        If AppCore.Settings(u.쭡쭂()).Length = 0 Or AppCore.Settings(u.쭡쮈()).Length = 0 And Not CBool(AppCore.Settings(u.쭡쮧())) Or AppCore.Settings(u.쭡쭠()).Length = 0 Or AppCore.IsConnected = False Then
            Return dtMails
        End If

        ' Runs before every search. Its True result is ignored, and any failure it hits is shown
        ' in its own message box without stopping this method.
        Me.GetAllMails()
        Dim connection As SqlClient.SqlConnection

        Dim sql_showonly As String = u.쮯()
        Dim sql_sender As String = u.쮯()
        Dim sql_relations As String = u.쮯()
        Dim sql_date As String = u.쮯()
        Dim sql_mailbox As String = u.쮯()
        Dim sql_check_visible_column As String = u.쮯()
        Dim sql_title As String = u.쮯()
        Dim sql_body As String = u.쮯()
        Dim sql_recipient As String = u.쮯()
        Dim sql_folder_type As String = u.쮯()
        Dim sql_markers_filter As String = u.쮯()
        Dim sql_category_filter As String = u.쮯()
        Dim sql_read_state As String = u.쮯()
        Dim sql_markers_list As String = u.쮯()
        Dim sql_kind As String = u.쮯()
        Dim sql_priority As String = u.쮯()
        Dim sql_operator As String = u.쮯()
        Dim sql_string As String = u.쮯()
        Dim sql_state_filter As String = u.쮯()
        Dim sql_attachment_filter As String = u.쮯()
        Dim sql_limit As String = u.쮯()
        Dim mailOrder As String = u.쮯()

        ' An exception anywhere in this block is only logged, and the query further down still
        ' runs. sqlMails and sqlMailsCount keep their initial value if the failure came before
        ' they were assembled.
        Try
            ' A Nothing passed for searchTitle or the other ByRef text arguments throws on
            ' .Length, which lands in this block's Catch.
            If searchTitle.Length > 0 Then
                sql_title = u.쮮쮏() + searchTitle + u.쮮쮳()
            End If

            If searchBody.Length > 0 Then
                sql_body = u.쮮쭉() + searchBody + u.쮮쮟()
            End If

            ' Only the trimmed text is tested, but the untrimmed wherePanel is inserted. A value
            ' made only of spaces adds nothing.
            If wherePanel.Trim.Length > 0 Then
                sql_showonly = u.쮮쮯() + wherePanel + u.쭇쮛()
            End If

            ' A value equal to u.쮮쮄() counts as no filter; the same value is checked for
            ' whereRelations below.
            If searchSender.Length > 0 AndAlso searchSender.ToString() <> u.쮮쮄() Then
                sql_sender = u.쮮쮒() + searchSender + u.쭇쮛()
            End If

            If whereRelations.Length > 0 AndAlso whereRelations.ToString() <> u.쮮쮄() Then
                sql_relations = u.쮮쮦() + whereRelations + u.쮮쭱()
            End If

            ' The date condition comes from this setting, not from the dateFilter parameter, which
            ' instead feeds the visible-column list further down.
            If AppCore.Settings(u.쭡쭀()) IsNot Nothing AndAlso AppCore.Settings(u.쭡쭀()) <> u.쮯() Then
                sql_date = u.쮮쮦() + AppCore.Settings(u.쭡쭀()) + u.쮮쮎()
            End If

            If searchRecipient.Length > 0 Then
                ' The same recipient text is inserted three times, between four fixed pieces.
                sql_recipient = u.쮮쮰() + searchRecipient + u.쮮쮂() + searchRecipient + u.쮮쭛() + searchRecipient + u.쮮쭨()
            End If

            ' A blank or whitespace-only list is replaced with u.쮮쮩() before splitting.
            If dateFilter.Trim.Length = 0 Then
                dateFilter = u.쮮쮩()
            End If
            ' The list is split on commas without trimming, so "FS, KFS" yields " KFS" with its
            ' leading space. For each code, the TranslateCode result is asked for the property
            ' named by u.쮮쮃(), late-bound through CallByName. Only results where that value is
            ' above 0 are kept, and the list stores the translated value, not the code. With the
            ' default argument, eight codes are tried.
            Dim columnList() As String = dateFilter.Split(","c)
            Dim columnListToSort As New List(Of String)
            For Each column In columnList
                Dim count As Object = AppCore.TranslateCode(column, u.쮯())
                If CallByName(count, u.쮮쮃(), CallType.Get) > 0 Then
                    columnListToSort.Add(count)
                End If
            Next
            ' Kept values are joined with u.쮣쭐() between them. If none were kept, String.Join
            ' yields an empty string.
            sql_check_visible_column = String.Join(u.쮣쭐(), columnListToSort.ToArray())

            ' CBool throws on a setting it cannot convert, and this block catches and logs that.
            If CBool(AppCore.Settings(u.쮣쭞())) Then
                sql_folder_type = u.쮮쭧()
            Else
                sql_folder_type = u.쮮쭼()
            End If

            ' The setting picks one of seven read-state pieces for values 0 to 6; any other value
            ' leaves sql_read_state at its initial value. UpdateSelectedData reads the same
            ' setting and takes its sender path only for 1.
            If AppCore.Settings(u.쮣쭦()) = 0 Then
                sql_read_state = u.쮮쬾()
            ElseIf AppCore.Settings(u.쮣쭦()) = 1 Then
                sql_read_state = u.쮮쮫()
            ElseIf AppCore.Settings(u.쮣쭦()) = 2 Then
                sql_read_state = u.쮮쮔()
            ElseIf AppCore.Settings(u.쮣쭦()) = 3 Then
                sql_read_state = u.쮮쮚()
            ElseIf AppCore.Settings(u.쮣쭦()) = 4 Then
                sql_read_state = u.쮮쮋()
            ElseIf AppCore.Settings(u.쮣쭦()) = 5 Then
                sql_read_state = u.쮮쭏()
            ElseIf AppCore.Settings(u.쮣쭦()) = 6 Then
                sql_read_state = u.쮮쭶()
            End If

            ' A comma list such as "a,b" becomes the opening piece, "a", the separator u.쮭쭂(),
            ' "b", then the closing piece u.쮮쭗(). The category and attachment filters below follow
            ' the same pattern with the same separator and closing piece.
            If AppCore.Settings(u.쭡쮕()) <> Nothing AndAlso AppCore.Settings(u.쭡쮕()).ToString().Length > 0 Then
                Dim listdate_filter As New List(Of String)
                listdate_filter = AppCore.Settings(u.쭡쮕()).ToString().Split(","c).ToList
                sql_markers_filter = u.쮮쮜() + String.Join(u.쮭쭂(), listdate_filter) + u.쮮쭗()
            End If

            If AppCore.Settings(u.쭡쭋()) <> Nothing AndAlso AppCore.Settings(u.쭡쭋()).ToString().Length > 0 Then
                Dim listcategory_filter As New List(Of String)
                listcategory_filter = AppCore.Settings(u.쭡쭋()).ToString().Split(","c).ToList
                sql_category_filter = u.쮮쭌() + String.Join(u.쮭쭂(), listcategory_filter) + u.쮮쭗()
            End If

            If AppCore.Settings(u.쭡쮓()) <> Nothing AndAlso AppCore.Settings(u.쭡쮓()).ToString().Length > 0 Then
                Dim listattachment_filter As New List(Of String)
                listattachment_filter = AppCore.Settings(u.쭡쮓()).ToString().Split(","c).ToList
                sql_attachment_filter = u.쮮쮗() + String.Join(u.쮭쭂(), listattachment_filter) + u.쮮쭗()
            End If

            ' Only values 1 and 2 choose a state piece. Zero, negative values and values above 2
            ' leave this filter off.
            If AppCore.Settings(u.쭡쬺()) > 0 Then
                If AppCore.Settings(u.쭡쬺()) = 1 Then
                    sql_state_filter = u.쮮쮢()
                End If
                If AppCore.Settings(u.쭡쬺()) = 2 Then
                    sql_state_filter = u.쮮쭽()
                End If
            End If

            ' Each of twelve recognised codes found in the comma list adds its own piece to
            ' kindcodeList. The pieces always come in this fixed order, not the order in the
            ' setting. List.Contains needs an exact match, so unknown or space-padded codes are
            ' ignored.
            If AppCore.Settings(u.쭡쭒()) <> Nothing AndAlso AppCore.Settings(u.쭡쭒()).ToString().Length > 0 Then
                Dim listkind_filter As New List(Of String)
                listkind_filter = AppCore.Settings(u.쭡쭒()).ToString().Split(","c).ToList
                Dim kindcodeList As New List(Of String)

                If listkind_filter.Contains(u.쭡쮗()) Then
                    kindcodeList.Add(u.쮮쮇())
                End If
                If listkind_filter.Contains(u.쭡쭽()) Then
                    kindcodeList.Add(u.쮮쮐())
                End If
                If listkind_filter.Contains(u.쬹쭲()) Then
                    kindcodeList.Add(u.쮮쭁())
                End If
                If listkind_filter.Contains(u.쬹쮴()) Then
                    kindcodeList.Add(u.쮮쭘())
                End If
                If listkind_filter.Contains(u.쬹쮁()) Then
                    kindcodeList.Add(u.쮮쭸())
                End If
                If listkind_filter.Contains(u.쬹쭭()) Then
                    kindcodeList.Add(u.쮮쭰())
                End If
                If listkind_filter.Contains(u.쬹쭬()) Then
                    kindcodeList.Add(u.쮮쭟())
                End If
                If listkind_filter.Contains(u.쬹쮊()) Then
                    kindcodeList.Add(u.쮮쮅())
                End If
                If listkind_filter.Contains(u.쭹쮞()) Then
                    kindcodeList.Add(u.쮮쮞())
                End If
                If listkind_filter.Contains(u.쮮쭲()) Then
                    kindcodeList.Add(u.쮮쮴())
                End If
                If listkind_filter.Contains(u.쮮쮀()) Then
                    kindcodeList.Add(u.쮮쮁())
                End If
                If listkind_filter.Contains(u.쭹쮴()) Then
                    kindcodeList.Add(u.쮮쮛())
                End If

                ' If no code matched, kindcodeList is empty and the wrapper pieces are still added
                ' with nothing between them.
                sql_kind = u.쮮쭕() + String.Join(u.쮮쭭(), kindcodeList) + u.쭇쮛()
            End If

            ' Unlike the lists above, this setting is not split: String.Contains tests for each
            ' code as a substring anywhere in the text. The six codes are the keys of
            ' ColumnsDB_MailTable_Inverted. Matches are joined with u.쮮쭺(), not the kind filter's
            ' separator.
            If AppCore.Settings(u.쭡쮲()) <> Nothing AndAlso AppCore.Settings(u.쭡쮲()).ToString().Length > 0 Then
                Dim prioritycodeList As New List(Of String)

                If AppCore.Settings(u.쭡쮲()).Contains(u.쮠쭄()) Then
                    prioritycodeList.Add(u.쮮쭬())
                End If
                If AppCore.Settings(u.쭡쮲()).Contains(u.쮠쭍()) Then
                    prioritycodeList.Add(u.쮮쮊())
                End If
                If AppCore.Settings(u.쭡쮲()).Contains(u.쮠쭈()) Then
                    prioritycodeList.Add(u.쮮쬽())
                End If
                If AppCore.Settings(u.쭡쮲()).Contains(u.쮠쭚()) Then
                    prioritycodeList.Add(u.쮮쭞())
                End If
                If AppCore.Settings(u.쭡쮲()).Contains(u.쮠쭯()) Then
                    prioritycodeList.Add(u.쮮쭝())
                End If
                If AppCore.Settings(u.쭡쮲()).Contains(u.쮠쮪()) Then
                    prioritycodeList.Add(u.쮮쬸())
                End If

                sql_priority = u.쮮쭕() + String.Join(u.쮮쭺(), prioritycodeList) + u.쭇쮛()
            End If

            ' The setting text is inserted unchanged between an opening piece and the shared
            ' closing piece u.쭇쮛().
            If AppCore.Settings(u.쭡쭩()) <> Nothing AndAlso AppCore.Settings(u.쭡쭩()).ToString().Length > 0 Then
                sql_operator = u.쮮쭃() + AppCore.Settings(u.쭡쭩()) + u.쭇쮛()
            End If

            If AppCore.Settings(u.쭡쭓()) <> Nothing AndAlso AppCore.Settings(u.쭡쭓()).Length > 0 Then
                sql_string = u.쮮쭅() + AppCore.Settings(u.쭡쭓()) + u.쭇쮛()
            End If

            ' Only an opening piece is added, and the setting text follows directly with no
            ' closing piece.
            If AppCore.Settings(u.쮥쭟()).Length > 0 Then
                sql_markers_list = u.쮮쭤() + AppCore.Settings(u.쮥쭟())
            End If

            ' With limit 5 the clause is the first piece, 5, the middle piece, 100, then the
            ' closing piece. Limit 0 gives 0 and 200, and the default -1 skips the clause.
            If limit >= 0 Then
                sql_limit = u.쮮쬿() & limit & u.쮮쬷() & If(limit = 0, 200, MAX_MESSAGES_COUNT) & u.쮮쭻()
            End If

            ' orderBy is a display column name, mapped back through
            ' ConvertColumnNamesFromSentToOutbox; an unknown name maps to u.쮯(). The same
            ' direction piece follows each of the three ordering parts, so all three sort the same
            ' way.
            If orderBy IsNot Nothing Then
                mailOrder = u.쮮쭖() & Me.ConvertColumnNamesFromSentToOutbox(orderBy) & u.쮣쭚() & If(orderByState = System.ComponentModel.ListSortDirection.Ascending, u.쮮쮆(), u.쮮쭦()) & u.쮮쮉() & If(orderByState = System.ComponentModel.ListSortDirection.Ascending, u.쮮쮆(), u.쮮쭦()) & u.쮮쭳() & If(orderByState = System.ComponentModel.ListSortDirection.Ascending, u.쮮쮆(), u.쮮쭦())
            Else
                mailOrder = u.쮮쮡()
            End If

            ' The folder-type piece appears twice. Pieces are concatenated in a fixed order, so a
            ' new filter must go between the right neighbours here. If it should also restrict the
            ' count, it must be added to the count query too.
            sqlMails = u.쮮쭆() + sql_read_state + u.쮮쭐() + sql_folder_type + u.쮮쭥() + sql_folder_type + u.쮮쭄() + sql_mailbox + u.쮮쭔() + sql_check_visible_column + u.쮮쭍() + sql_markers_filter + sql_priority + sql_category_filter + sql_kind + sql_showonly + sql_sender + sql_relations + sql_date + sql_operator + sql_string + sql_state_filter + sql_attachment_filter + sql_title + sql_body + sql_recipient + sql_markers_list + mailOrder + sql_limit + u.쮤쮕()
            ' The count query reuses the filter pieces, in a slightly different order. It leaves
            ' out the read-state, priority, ordering and limit pieces, so those do not narrow
            ' DiskMessagesCount.
            sqlMailsCount = u.쮮쭵() + sql_folder_type + u.쮮쭥() + sql_folder_type + u.쮮쭈() + sql_mailbox + u.쮮쬻() + sql_check_visible_column + u.쮮쭚() + sql_markers_filter + sql_category_filter + sql_kind + sql_showonly + sql_sender + sql_relations + sql_date + sql_operator + sql_title + sql_body + sql_string + sql_state_filter + sql_attachment_filter + sql_recipient + sql_markers_list + u.쮤쮕()

        Catch ex As Exception
            AppCore.WriteLog(u.쮮쭢() + ex.Message)
        End Try

        Try

            connection = New SqlClient.SqlConnection(adoMails)
            connection.Open()
            ' The count runs only when limit is 0, the same case in which the limit clause uses
            ' 200.
            If limit = 0 Or limit = 0 Then
                command = connection.CreateCommand()
                command.CommandText = sqlMailsCount
                ' ExecuteScalar returns Object, which is converted implicitly to Integer. A result
                ' that cannot convert, such as DBNull, throws into the Catch below, and the rows
                ' are then not fetched.
                DiskMessagesCount = command.ExecuteScalar

            End If

            command = connection.CreateCommand()
            command.CommandText = sqlMails
            ' The adapter builds its own command from sqlMails on the already open connection.
            ' Fill leaves an open connection open, so it is disposed explicitly afterwards.
            Using adapter As New SqlClient.SqlDataAdapter(sqlMails, connection)
                adapter.Fill(dtMails)
            End Using
            connection.Dispose()

            ' If no rows came back, dtMailsFiltered is returned with no columns at all, so callers
            ' cannot rely on its schema when it is empty.
            Dim sqlView As New DataView(dtMails)
            Dim dtMailsFiltered As New DataTable

            If sqlView.Count > 0 Then
                ' Projects 22 named columns in this order, keeping duplicates. The row loop reads
                ' them by position 0–21, so this list and the column definitions below must stay
                ' aligned. A name missing from the result throws.
                Dim newdata As DataTable = sqlView.ToTable(False, u.쮠쭥(), u.쮠쮊(), u.쭹쭋(), u.쭹쮬(), u.쭹쮓(), u.쮮쭯(), u.쮮쭮(), u.쮠쭳(), u.쮮쮪(), u.쮮쭜(), u.쭫쭀(), u.쭫쭂(), u.쭫쮈(), u.쮠쭖(), u.쮮쮖(), u.쮨쬶(), u.쮨쭡(), u.쮨쮣(), u.쮨쮤(), u.쮨쮠(), u.쮨쬹(), u.쮨쮥())

                ' Position 0 is Integer, 7 and 9 are Boolean, 11, 12, 14 and 15 are Double, and
                ' all others are String. Dates in 2, 10 and 19–21 are stored as formatted text, so
                ' a bound grid sorts them by their text.
                dtMailsFiltered.Columns.Add(u.쮣쭳(), GetType(Integer))
                dtMailsFiltered.Columns.Add(u.쬹쮑(), GetType(String))
                dtMailsFiltered.Columns.Add(u.쮭쮋(), GetType(String))
                dtMailsFiltered.Columns.Add(u.쮭쭶(), GetType(String))
                dtMailsFiltered.Columns.Add(u.쮭쮲(), GetType(String))
                dtMailsFiltered.Columns.Add(u.쮭쭌(), GetType(String))
                dtMailsFiltered.Columns.Add(u.쮭쮢(), GetType(String))
                dtMailsFiltered.Columns.Add(u.쮭쮇(), GetType(Boolean))
                dtMailsFiltered.Columns.Add(u.쮤쭘(), GetType(String))
                dtMailsFiltered.Columns.Add(u.쮭쭘(), GetType(Boolean))
                dtMailsFiltered.Columns.Add(u.쭻(), GetType(String))
                dtMailsFiltered.Columns.Add(u.쮭쭟(), GetType(Double))
                dtMailsFiltered.Columns.Add(u.쮭쭲(), GetType(Double))
                dtMailsFiltered.Columns.Add(u.쮔(), GetType(String))
                dtMailsFiltered.Columns.Add(u.쮭쮛(), GetType(Double))
                dtMailsFiltered.Columns.Add(u.쮭쭬(), GetType(Double))
                dtMailsFiltered.Columns.Add(u.쮭쭞(), GetType(String))
                dtMailsFiltered.Columns.Add(u.쮭쬸(), GetType(String))
                dtMailsFiltered.Columns.Add(u.쮭쭃(), GetType(String))
                dtMailsFiltered.Columns.Add(u.쮭쭤(), GetType(String))
                dtMailsFiltered.Columns.Add(u.쮭쬷(), GetType(String))
                dtMailsFiltered.Columns.Add(u.쮭쭖(), GetType(String))

                For Each newRow As DataRow In newdata.Rows
                    ' Positions 16, 17 and 18 are mapped the same way. The code u.쭡쭽() becomes
                    ' u.쬼(), u.쭡쮗() becomes u.쭇쮟(), and DBNull or any other value becomes u.쭇쮐().
                    ' Both codes also appear among the kind-filter codes.
                    Dim replyForwardState As String = u.쭇쮐()
                    If Not IsDBNull(newRow(16)) AndAlso newRow(16) = u.쭡쭽() Then
                        replyForwardState = u.쬼()
                    End If
                    If Not IsDBNull(newRow(16)) AndAlso newRow(16) = u.쭡쮗() Then
                        replyForwardState = u.쭇쮟()
                    End If
                    Dim waitMainSend As String = u.쭇쮐()
                    If Not IsDBNull(newRow(17)) AndAlso newRow(17) = u.쭡쭽() Then
                        waitMainSend = u.쬼()
                    End If
                    If Not IsDBNull(newRow(17)) AndAlso newRow(17) = u.쭡쮗() Then
                        waitMainSend = u.쭇쮟()
                    End If

                    Dim waitReplySend As String = u.쭇쮐()
                    If Not IsDBNull(newRow(18)) AndAlso newRow(18) = u.쭡쭽() Then
                        waitReplySend = u.쬼()
                    End If
                    If Not IsDBNull(newRow(18)) AndAlso newRow(18) = u.쭡쮗() Then
                        waitReplySend = u.쭇쮟()
                    End If

                    ' Position 1 is replaced by the AppCore.TranslateCode result. Positions 2 and
                    ' 10 go through CStr, Date.Parse and a reformat with u.쭹쭣(), and a DBNull
                    ' there throws. Positions 19–21 use u.쮨쭙() and fall back to u.쭇쮐() when null.
                    ' All other positions are copied unchanged.
                    dtMailsFiltered.Rows.Add(newRow(0), AppCore.TranslateCode(CStr(newRow(1)), u.쮯()), Date.Parse(CStr(newRow(2))).ToString(u.쭹쭣()), newRow(3), newRow(4), newRow(5), newRow(6), newRow(7), newRow(8), newRow(9), Date.Parse(CStr(newRow(10))).ToString(u.쭹쭣()), newRow(11), newRow(12), newRow(13), newRow(14), newRow(15), replyForwardState, waitMainSend, waitReplySend, If(Not IsDBNull(newRow(19)), Date.Parse(CStr(newRow(19))).ToString(u.쮨쭙()), u.쭇쮐()), If(Not IsDBNull(newRow(20)), Date.Parse(CStr(newRow(20))).ToString(u.쮨쭙()), u.쭇쮐()), If(Not IsDBNull(newRow(21)), Date.Parse(CStr(newRow(21))).ToString(u.쮨쭙()), u.쭇쮐()))
                Next
                ' ReadOnly is set only after all rows are added. Only positions 8, 9, 16, 17 and
                ' 18 stay editable in a bound grid.
                dtMailsFiltered.Columns(0).ReadOnly = True
                dtMailsFiltered.Columns(1).ReadOnly = True
                dtMailsFiltered.Columns(2).ReadOnly = True
                dtMailsFiltered.Columns(3).ReadOnly = True
                dtMailsFiltered.Columns(4).ReadOnly = True
                dtMailsFiltered.Columns(5).ReadOnly = True
                dtMailsFiltered.Columns(6).ReadOnly = True
                dtMailsFiltered.Columns(7).ReadOnly = True
                dtMailsFiltered.Columns(8).ReadOnly = False
                dtMailsFiltered.Columns(9).ReadOnly = False
                dtMailsFiltered.Columns(10).ReadOnly = True
                dtMailsFiltered.Columns(11).ReadOnly = True
                dtMailsFiltered.Columns(12).ReadOnly = True
                dtMailsFiltered.Columns(13).ReadOnly = True
                dtMailsFiltered.Columns(14).ReadOnly = True
                dtMailsFiltered.Columns(15).ReadOnly = True
                dtMailsFiltered.Columns(16).ReadOnly = False
                dtMailsFiltered.Columns(17).ReadOnly = False
                dtMailsFiltered.Columns(18).ReadOnly = False
                dtMailsFiltered.Columns(19).ReadOnly = True
                dtMailsFiltered.Columns(20).ReadOnly = True
                dtMailsFiltered.Columns(21).ReadOnly = True

            End If
            Return dtMailsFiltered

        Catch ex As Exception
            ' Shows a critical message, then logs the assembled row query and the full exception.
            ' The method then returns dtMails. If the failure came after Fill, for example during
            ' row conversion, that table still holds the raw, unshaped rows.
            MsgBox(u.쮨쭹(), MsgBoxStyle.Critical)
            AppCore.WriteLog(u.쮨쮭() + sqlMails)
            AppCore.WriteLog(u.쬹쭓() + ex.ToString)
            Return dtMails
        End Try

    End Function

    ''' <summary>
    ''' The map is rebuilt on every call. Keys are the names of columns 1–21 of the table
    ''' GetMailsInFolder returns, in the same order. Most values are the source columns projected at
    ''' the same positions, and column 0 has no entry. An unknown name returns u.쮯() instead of
    ''' throwing.
    ''' </summary>
    Public Function ConvertColumnNamesFromSentToOutbox(ByVal cell_name As String)
        Dim CellName = New Dictionary(Of String, String) From {
           {u.쬹쮑(), u.쮠쮊()},
           {u.쮭쮋(), u.쭹쭋()},
           {u.쮭쭶(), u.쮨쭪()},
           {u.쮭쮲(), u.쭹쮓()},
           {u.쮭쭌(), u.쮮쭯()},
           {u.쮭쮢(), u.쮮쭮()},
           {u.쮭쮇(), u.쮠쭳()},
           {u.쮤쭘(), u.쮮쮪()},
           {u.쮭쭘(), u.쮮쭜()},
           {u.쭻(), u.쭫쭀()},
           {u.쮭쭟(), u.쭫쭂()},
           {u.쮭쭲(), u.쭫쮈()},
           {u.쮔(), u.쮠쭖()},
           {u.쮭쮛(), u.쮮쮖()},
           {u.쮭쭬(), u.쮨쬶()},
           {u.쮭쭞(), u.쮨쭡()},
           {u.쮭쬸(), u.쮨쮣()},
           {u.쮭쭃(), u.쮨쮤()},
           {u.쮭쭤(), u.쮨쮠()},
           {u.쮭쬷(), u.쮨쬹()},
           {u.쮭쭖(), u.쮨쮥()}
       }

        If CellName.ContainsKey(cell_name) Then
            Return CellName(cell_name)
        End If
        Return u.쮯()
    End Function

    ''' <summary>
    ''' Gets mail information with the specified identifier.
    ''' </summary>
    Public Shared Function GetMailData(mailId As Integer)

        ' Shared, so no instance is needed. Fill opens the closed connection itself and closes it
        ' again. Rows(0) throws when no mail has this identifier, so callers must pass an existing
        ' one.
        Dim adoConnectionString As String = 찰.DBConnect.GetConnectString()
        Dim connection As SqlClient.SqlConnection
        Dim mail As New DataTable

        Dim sql As String = u.쮨쭇() & mailId
        connection = New SqlClient.SqlConnection(adoConnectionString)
        Using adapter As New SqlClient.SqlDataAdapter(sql, connection)

            adapter.Fill(mail)
        End Using
        connection.Close()
        connection.Dispose()
        Return mail.Rows(0)

    End Function

#End Region

#Region "Mail - Update the database"

    ''' <summary>
    ''' Updates an identified mail message.
    ''' </summary>
    ''' <param name="mailId">The mail identifier.</param>
    Public Function UpdateMailData(mailId As Integer)

        ' Reads one row by mailId, takes its u.쮠쬿() column, and runs a second command keyed on
        ' that value. There is no Try, so database errors reach the caller. Otherwise it returns
        ' True, even when no row matched.
        Dim adoConnectionString As String = 찰.DBConnect.GetConnectString()

        Dim connection As SqlClient.SqlConnection
        Dim command As SqlClient.SqlCommand
        connection = New SqlClient.SqlConnection(adoConnectionString)
        command = connection.CreateCommand()
        command.CommandText = u.쮨쭫() & mailId

        connection.Open()
        Dim reader As SqlClient.SqlDataReader = command.ExecuteReader
        ' And does not short-circuit, so Read is called even when HasRows is False, and it then
        ' just returns False.
        If reader.HasRows And reader.Read Then
            Dim msgUID As Object = reader(u.쮠쬿())
            ' Disposing the first connection also closes the reader that still holds it. A fresh
            ' connection carries the second command.
            connection.Dispose()
            connection = New SqlClient.SqlConnection(adoConnectionString)
            command = connection.CreateCommand()
            command.CommandText = u.쮨쮮() & msgUID
            connection.Open()
            command.ExecuteNonQuery()

        End If
        connection.Close()
        Return True

    End Function

    ''' <summary>
    ''' Uses the same lookup and column as UpdateMailData; only the follow-up command differs. It
    ''' returns True whenever nothing throws.
    ''' </summary>
    Public Function MarkMailAsUnread(mailId As Integer)

        Dim adoConnectionString As String = 찰.DBConnect.GetConnectString()

        Dim connection As SqlClient.SqlConnection
        Dim command As SqlClient.SqlCommand
        connection = New SqlClient.SqlConnection(adoConnectionString)
        command = connection.CreateCommand()
        command.CommandText = u.쮨쭫() & mailId

        connection.Open()
        Dim reader As SqlClient.SqlDataReader = command.ExecuteReader
        If reader.HasRows And reader.Read Then
            Dim msgUID As Object = reader(u.쮠쬿())
            connection.Dispose()
            connection = New SqlClient.SqlConnection(adoConnectionString)
            command = connection.CreateCommand()
            command.CommandText = u.쮨쮨() & msgUID
            connection.Open()
            command.ExecuteNonQuery()
        End If
        reader.Dispose()
        connection.Dispose()

        Return True

    End Function

    ''' <summary>
    ''' Adds the marker with value 0, and the kind defaults to "sent". AddMarkerToMail does nothing
    ''' when the marker already exists, so an existing marker keeps its old value.
    ''' </summary>
    Public Function MarkMailAs(mailId As Integer, Optional kind_of_marker As String = "sent")
        Return Me.AddMarkerToMail(mailId, kind_of_marker, 0)
    End Function

    ''' <summary>
    ''' Passes the identifier as text because RemoveMarkerFromMail takes a String.
    ''' </summary>
    Public Function UnMarkMailAs(mailId As Integer, Optional kind_of_marker As String = "sent")
        Return Me.RemoveMarkerFromMail(CStr(mailId), kind_of_marker)
    End Function

    ''' <summary>
    ''' First checks whether this mail already has this kind of marker, and writes only when the
    ''' check returns no rows. Calling it with value 3 and then 7 leaves 3, because the second call
    ''' finds a row and stops. mailId and kind_of_marker each appear twice in the write command.
    ''' </summary>
    Public Function AddMarkerToMail(mailId As Integer, ByVal kind_of_marker As String, ByVal markerValue As Integer)
        Dim adoConnectionString As String = 찰.DBConnect.GetConnectString()

        Dim command As SqlClient.SqlCommand
        Dim connection As SqlClient.SqlConnection
        connection = New SqlClient.SqlConnection(adoConnectionString)
        command = connection.CreateCommand()
        command.CommandText = u.쮨쬼() & mailId & u.쮮쭤() & kind_of_marker & u.쮨쭴()
        connection.Open()
        Dim reader As SqlClient.SqlDataReader = command.ExecuteReader

        ' Only HasRows is checked and the reader is never advanced. Disposing the connection
        ' closes the reader before the write runs on a new connection.
        If reader.HasRows = False Then
            connection.Dispose()
            connection = New SqlClient.SqlConnection(adoConnectionString)
            command = connection.CreateCommand()
            command.CommandText = u.쮨쮘() & kind_of_marker & u.쮨쮱() & markerValue & u.쮨쭾() & mailId & u.쮨쮑() & kind_of_marker & u.쮨쮍() & mailId & u.쭹쭙() & markerValue & u.쭇쮛()
            connection.Open()
            command.ExecuteNonQuery()
        End If
        reader.Dispose()
        connection.Dispose()

        Return True
    End Function

    ''' <summary>
    ''' Runs one command built from the marker kind and the identifier, whether or not such a marker
    ''' exists. It returns True whenever nothing throws.
    ''' </summary>
    Public Function RemoveMarkerFromMail(mailID As String, ByVal kind_of_marker As String)

        Dim adoConnectionString As String = 찰.DBConnect.GetConnectString()
        Dim connection As SqlClient.SqlConnection
        Dim command As SqlClient.SqlCommand
        connection = New SqlClient.SqlConnection(adoConnectionString)
        command = connection.CreateCommand()
        command.CommandText = u.쮨쮘() & kind_of_marker & u.쮨쮙() & mailID
        connection.Open()
        command.ExecuteNonQuery()
        connection.Dispose()

        Return True
    End Function

#End Region

#Region "Mail - Update the database"

    ''' <summary>
    ''' Updates the sender or recipient data of an identified mail message.
    ''' </summary>
    ''' <param name="mailId">The mail identifier.</param>
    Public Function UpdateSelectedData(mailId As Integer, select_type As String)

        ' The same setting that picks the read-state piece in GetMailsInFolder chooses the path: 1
        ' goes to the sender update, every other value to the recipient update. select_type is
        ' trimmed first.
        If AppCore.Settings(u.쮣쭦()) = 1 Then
            Return GetSenderIdAndUpdate(mailId, select_type.Trim)
        Else
            Return GetRecipientIdAndUpdate(mailId, select_type.Trim)
        End If

    End Function

    ''' <summary>
    ''' Looks up the mail's group and message identifiers and updates the message with select_type.
    ''' It then looks up a row for the group: if one exists, that row is updated by its identifier;
    ''' otherwise a different command runs with the group identifier and select_type. Returns True
    ''' whenever nothing throws, even when no mail matched.
    ''' </summary>
    Public Function GetRecipientIdAndUpdate(mailId As Integer, select_type As String)
        Dim adoConnectionString As String = 찰.DBConnect.GetConnectString()
        Dim command2 As SqlClient.SqlCommand
        Dim connection As SqlClient.SqlConnection
        Dim command As SqlClient.SqlCommand
        connection = New SqlClient.SqlConnection(adoConnectionString)
        command = connection.CreateCommand()
        command.CommandText = u.쮨쮝() & mailId & u.쮨쭂()
        connection.Open()
        Dim reader As SqlClient.SqlDataReader = command.ExecuteReader
        If reader.HasRows And reader.Read Then
            Dim msgGroupUID As Object = reader(u.쮨쮧())
            Dim msgUID As Object = reader(u.쮨쮈())
            connection.Dispose()
            connection = New SqlClient.SqlConnection(adoConnectionString)
            command = connection.CreateCommand()
            command.CommandText = u.쮨쮌() & select_type & u.쮨쭠() & msgUID
            connection.Open()
            command.ExecuteNonQuery()

            connection.Dispose()
            connection = New SqlClient.SqlConnection(adoConnectionString)
            command = connection.CreateCommand()
            command.CommandText = u.쮨쭎() & msgGroupUID & u.쮨쭑()
            connection.Open()

            Dim reader2 As SqlClient.SqlDataReader = command.ExecuteReader

            ' A second connection is needed because reader2 still holds the first one open.
            ' Without multiple active result sets, a connection cannot run another command while a
            ' reader is open on it.
            Dim connection2 As New SqlClient.SqlConnection(adoConnectionString)
            command2 = connection2.CreateCommand()
            connection2.Open()

            If reader2.HasRows And reader2.Read Then
                Dim idUserGroup As Object = reader2(u.쮨쭀())

                command2.CommandText = u.쮨쮬() & select_type & u.쮨쮲() & idUserGroup
                command2.ExecuteNonQuery()
            Else

                command2.CommandText = u.쮨쭒() & msgGroupUID & u.쮨쭓() & select_type & u.쮨쭩()
                command2.ExecuteNonQuery()
            End If
            reader2.Dispose()
            connection2.Dispose()

        End If
        reader.Dispose()
        connection.Dispose()
        Return True
    End Function

    ''' <summary>
    ''' select_type is split on spaces, semicolons and commas without removing empty entries, so "a;
    ''' b" gives "a", "" and "b". Only the first word is written to the message itself. Every word,
    ''' empty ones included, is then written for the group.
    ''' </summary>
    Public Function GetSenderIdAndUpdate(mailId As Integer, select_type As String)
        Dim words As List(Of String) = select_type.Split(New Char() {" "c, ";"c, ","c}).ToList
        Dim adoConnectionString As String = 찰.DBConnect.GetConnectString()
        Try
            Dim command2 As SqlClient.SqlCommand
            Dim connection As SqlClient.SqlConnection
            Dim command As SqlClient.SqlCommand
            connection = New SqlClient.SqlConnection(adoConnectionString)
            command = connection.CreateCommand()
            command.CommandText = u.쮨쮝() & mailId & u.쮨쭂()
            connection.Open()
            Dim connection2 As SqlClient.SqlConnection
            Dim reader As SqlClient.SqlDataReader = command.ExecuteReader
            If reader.HasRows And reader.Read Then
                Dim msgGroupUID As Object = reader(u.쮨쮧())
                Dim msgUID As Object = reader(u.쮨쮈())
                connection.Dispose()
                connection = New SqlClient.SqlConnection(adoConnectionString)
                command = connection.CreateCommand()
                command.CommandText = u.쮨쮌() & words(0) & u.쮨쭠() & msgUID
                connection.Open()
                command.ExecuteNonQuery()
                connection.Dispose()

                connection = New SqlClient.SqlConnection(adoConnectionString)
                command = connection.CreateCommand()
                ' This command, keyed on the group, runs once before the per-word loop.
                command.CommandText = u.쮨쮓() & msgGroupUID
                connection.Open()
                command.ExecuteNonQuery()
                connection.Dispose()

                connection2 = New SqlClient.SqlConnection(adoConnectionString)
                command2 = connection2.CreateCommand()
                connection2.Open()

                Dim tx_keywords As Boolean = True
                For indexWord = 0 To words.Count - 1
                    ' {0}, {1} and {2} take the group identifier, the word, and a flag that is 1
                    ' for the first word and 0 for the rest. For "a; b", the three commands get 1,
                    ' 0 and 0.
                    command2.CommandText = String.Format(u.쮨쬺(), msgGroupUID, words(indexWord), If(tx_keywords = True, 1, 0))
                    command2.ExecuteNonQuery()
                    tx_keywords = False
                Next

                connection2.Dispose()

            Else

                ' No matching mail yields False, and so does any exception caught below. True
                ' means the lookup matched and every command ran.
                Return False

            End If
            reader.Dispose()
            connection.Dispose()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Same pattern as GetRecipientIdAndUpdate, but with its own lookup query and columns, keyed on
    ''' the message identifier rather than the group. The message is updated with select_type. Then
    ''' a row found for the message is updated by its own identifier; if none is found, a different
    ''' command runs with the message identifier and select_type.
    ''' </summary>
    Public Function UpdateSelectedSender(mailId As Integer, select_type As String)

        Dim adoConnectionString As String = 찰.DBConnect.GetConnectString()
        Dim command2 As SqlClient.SqlCommand
        Dim connection As SqlClient.SqlConnection
        Dim command As SqlClient.SqlCommand
        connection = New SqlClient.SqlConnection(adoConnectionString)
        command = connection.CreateCommand()
        command.CommandText = u.쮨쭷() & mailId

        connection.Open()
        Dim reader As SqlClient.SqlDataReader = command.ExecuteReader
        If reader.HasRows And reader.Read Then
            Dim msgUID As Object = reader(u.쮨쭿())
            Dim msgGroupUID As Object = reader(u.쮨쮵())
            connection.Dispose()
            connection = New SqlClient.SqlConnection(adoConnectionString)
            command = connection.CreateCommand()
            command.CommandText = u.쮨쭊() & select_type & u.쮨쮕() & msgUID
            connection.Open()
            command.ExecuteNonQuery()

            connection.Dispose()
            connection = New SqlClient.SqlConnection(adoConnectionString)
            command = connection.CreateCommand()
            command.CommandText = u.쮨쭋() & msgUID & u.쮨쭣()
            connection.Open()

            Dim reader2 As SqlClient.SqlDataReader = command.ExecuteReader

            Dim connection2 As New SqlClient.SqlConnection(adoConnectionString)
            command2 = connection2.CreateCommand()
            connection2.Open()

            ' Exactly one of the two commands runs, on connection2, because reader2 still holds
            ' the first connection.
            If reader2.HasRows And reader2.Read Then
                Dim idUser As Object = reader2(u.쮨쮏())

                command2.CommandText = u.쮨쮳() & select_type & u.쮨쭉() & idUser
                command2.ExecuteNonQuery()
            Else

                command2.CommandText = u.쮨쮟() & msgUID & u.쮨쭓() & select_type & u.쮨쮯()
                command2.ExecuteNonQuery()
            End If
            reader2.Dispose()
            connection2.Dispose()

        End If

        reader.Dispose()
        connection.Dispose()
        Return True

    End Function

    ''' <summary>
    ''' Uses the same lookup as UpdateSelectedSender but issues only one command, keyed on the group
    ''' identifier rather than the message identifier. Returns True whenever nothing throws, whether
    ''' or not a row matched.
    ''' </summary>
    Public Function UpdateSelectedRecipient(mailid As Integer, select_type As String)

        Dim adoConnectionString As String = 찰.DBConnect.GetConnectString()
        Dim connection As SqlClient.SqlConnection
        Dim command As SqlClient.SqlCommand
        connection = New SqlClient.SqlConnection(adoConnectionString)
        command = connection.CreateCommand()
        command.CommandText = u.쮨쭷() & mailid

        connection.Open()
        Dim reader As SqlClient.SqlDataReader = command.ExecuteReader
        If reader.HasRows And reader.Read Then
            Dim msgUID As Object = reader(u.쮨쭿())
            Dim msgGroupUID As Object = reader(u.쮨쮵())
            connection.Dispose()
            connection = New SqlClient.SqlConnection(adoConnectionString)

            command = connection.CreateCommand()
            command.CommandText = u.쮨쮄() & select_type & u.쮨쮒() & msgGroupUID
            connection.Open()
            command.ExecuteNonQuery()
            reader.Dispose()
            connection.Dispose()

        End If

        Return True

    End Function

#End Region

End Class
End Namespace
