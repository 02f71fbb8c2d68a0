' Keeps message rules in a SQL Server database and chooses which template a document gets. Each
' instance holds one rule: Load fills its public fields from a row by id, Insert and Update write
' them back through named parameters, and Delete removes a row. FindTemplate reads candidate rules
' for a document and tests each one against the document's status, type, category, group, code,
' owner, flag, keyword and contact channel. It returns the template id of the first rule that
' passes every test. GetRulesTable runs PrepareTables before each listing and folds each rule's
' conditions into one summary column for display, and each method opens its own connection and
' mostly logs errors through WriteLog rather than throwing them.
Namespace Rules
''' <summary>
''' The public fields mirror one rule row. Shared methods need no instance, while Insert, Load,
''' Update and Delete work on these fields.
''' </summary>
Public Class MessageRule
    Public Id As Integer
    Public Name As String
    Public Description As String
    ''' <summary>
    ''' Channel stays a string because FindTemplate and GetRulesTable compare it with NoChannelValue
    ''' and the channel texts. Load turns a null channel into the text "0".
    ''' </summary>
    Public Channel As String
    Public GroupId As Integer
    Public StatusId As Integer
    Public TypeId As Integer
    Public CategoryId As Integer
    ''' <summary>
    ''' A code equal to AnyCodeText or NoChannelValue is stored as EmptyText, and FindTemplate reads
    ''' EmptyText as matching any document code.
    ''' </summary>
    Public Code As String
    Public Keyword As String
    ''' <summary>
    ''' OwnerId is a string here, but it is written as 0 when empty, and FindTemplate compares the
    ''' stored value numerically with zero.
    ''' </summary>
    Public OwnerId As String
    Public OnlyFlagged As Boolean
    Public TemplateId As Integer
    ''' <summary>
    ''' Position is written and listed, but FindTemplate never reads it.
    ''' </summary>
    Public Position As Integer

    ''' <summary>
    ''' Returns an Object holding a List(Of Integer) with the first column of the group query, which
    ''' is built by appending sourceId to GroupIdsQuery. On a SqlException the error is logged and
    ''' the ids read so far are returned, so callers get an empty or partial list instead of an
    ''' exception. The Finally block disposes the connection on both paths.
    ''' </summary>
    Private Shared Function GetGroupIds(ByVal sourceId As Integer)
        Dim query As String = Texts.GroupIdsQuery() & sourceId
        Dim connectionString As String = 찰.DBConnect.GetConnectString()
        Dim connection As SqlClient.SqlConnection
        Dim reader As SqlClient.SqlDataReader
        Dim groupIds As New List(Of Integer)
        Try
            connection = New SqlClient.SqlConnection(connectionString)
            Dim command As SqlClient.SqlCommand = connection.CreateCommand()
            command.CommandText = query
            connection.Open()
            reader = command.ExecuteReader()
            While reader.Read()
                ' A null in this column makes the conversion from SqlInt32 throw
                ' SqlNullValueException, which the SqlException handler below does not catch.
                groupIds.Add(CType(reader.GetSqlInt32(0), Integer))
            End While
            connection.Close()
            Return groupIds
        Catch ex As SqlClient.SqlException
            VeltaZa.AppCore.WriteLog(Texts.SqlErrorText() & ex.ToString)
        Finally
            connection?.Dispose()
        End Try
        Return groupIds
    End Function

    ''' <summary>
    ''' The caller must pass a reader already positioned on a row; this method only reads it and
    ''' never advances it. The candidate rules come from a query built around TranslateCode of the
    ''' document's key and kind columns, and they are tested in the order that query returns them.
    ''' The first rule that passes every test below returns its template id. If no rule passes, or
    ''' an error is logged, the result is False, so callers tell the two outcomes apart by type.
    ''' </summary>
    Public Shared Function FindTemplate(ByRef document As SqlClient.SqlDataReader)
        Dim groupIds As New List(Of Integer)
        Dim query As Object = Texts.RulesQueryStart() & VeltaZa.AppCore.TranslateCode(document(Texts.DocKeyColumn()), document(Texts.DocKindColumn())) & Texts.RulesQueryEnd()
        Dim connectionString As String = 찰.DBConnect.GetConnectString()
        Dim table As New DataTable
        Try
            Using connection As New SqlClient.SqlConnection(connectionString)
                Using command As New SqlClient.SqlCommand(query, connection)
                    connection.Open()
                    Using rule As SqlClient.SqlDataReader = command.ExecuteReader()
                        While rule.Read()
                            ' Status, type and category all follow one pattern. A null on either
                            ' side, or a rule value of zero or less, means no condition; otherwise
                            ' the two values must be equal. Example: a rule with status 0 accepts
                            ' any document, and a rule with status 4 accepts only documents with
                            ' status 4.
                            If (IsDBNull(rule(Texts.StatusIdColumn())) OrElse IsDBNull(document(Texts.DocStatusIdColumn()))) OrElse rule(Texts.StatusIdColumn()) <= 0 OrElse rule(Texts.StatusIdColumn()) = document(Texts.DocStatusIdColumn()) Then
                                If (IsDBNull(rule(Texts.TypeIdColumn())) OrElse IsDBNull(document(Texts.DocTypeIdColumn()))) OrElse rule(Texts.TypeIdColumn()) <= 0 OrElse rule(Texts.TypeIdColumn()) = document(Texts.DocTypeIdColumn()) Then
                                    If (IsDBNull(rule(Texts.CategoryIdColumn())) OrElse IsDBNull(document(Texts.DocCategoryIdColumn()))) OrElse rule(Texts.CategoryIdColumn()) <= 0 OrElse rule(Texts.CategoryIdColumn()) = document(Texts.DocCategoryIdColumn()) Then
                                        ' Group ids are fetched again, from the document's group
                                        ' source column, for each rule that reaches this point, so
                                        ' every candidate costs one extra query.
                                        groupIds = GetGroupIds(CInt(document(Texts.DocGroupSourceColumn())))
                                        ' A rule group of zero or less matches any document;
                                        ' otherwise it must be among the document's ids. Example:
                                        ' ids {3, 7} accept rule group 7 and reject rule group 5.
                                        If rule(Texts.GroupIdColumn()) <= 0 OrElse groupIds.Contains(rule(Texts.GroupIdColumn())) Then
                                            ' An empty rule code matches any document code; any
                                            ' other code must equal the document's code exactly.
                                            If If((Not rule(Texts.CodeColumn()) = Texts.EmptyText()) AndAlso (Not rule(Texts.CodeColumn()) = document(Texts.DocCodeColumn())), False, True) Then
                                                ' An owner id above zero must equal the document's
                                                ' owner. Zero, which Insert and Update write for a
                                                ' missing owner, matches anyone.
                                                If If((rule(Texts.OwnerIdColumn()) > 0) AndAlso (Not rule(Texts.OwnerIdColumn()) = document(Texts.DocOwnerIdColumn())), False, True) Then
                                                    ' A rule flagged True accepts only flagged
                                                    ' documents, while an unflagged rule accepts both
                                                    ' kinds.
                                                    If If((rule(Texts.FlagColumn()) = True) AndAlso (Not document(Texts.DocFlagColumn()) = True), False, True) Then
                                                        ' The keyword test is a case-insensitive substring
                                                        ' search after trimming the rule's keyword. Example:
                                                        ' the keyword " Late " becomes "late" and matches
                                                        ' the document text "Delivery LATE today". A blank
                                                        ' keyword matches every document.
                                                        If (rule(Texts.KeywordColumn()).ToString.Trim.Length <= 0) OrElse (document(Texts.DocTextColumn()).ToString.ToLower.Contains(rule(Texts.KeywordColumn()).ToString.ToLower.Trim)) Then
                                                            ' Any channel other than NoChannelValue requires the
                                                            ' document's contact row, looked up by the contact
                                                            ' column, to hold a nonzero value in that channel's
                                                            ' column.
                                                            If (Not IsDBNull(rule(Texts.ChannelColumn()))) AndAlso (Not rule(Texts.ChannelColumn()).ToString() = Texts.NoChannelValue()) Then
                                                                Dim contact As DataRow = 찰.SelectDocument.GetSourceRow(CInt(document(Texts.DocContactColumn())))
                                                                ' Continue While skips only this rule and moves on
                                                                ' to the next candidate, so a rule for a channel the
                                                                ' contact lacks never blocks later rules. Example: a
                                                                ' FirstChannel rule is passed over when the
                                                                ' contact's first channel column is 0 or null. A
                                                                ' channel text that matches none of the six channels
                                                                ' falls through to the return.
                                                                If (rule(Texts.ChannelColumn()) = Texts.FirstChannel() And (IsDBNull(contact(Texts.FirstChannelContactColumn())) OrElse contact(Texts.FirstChannelContactColumn()) = 0)) Then : Continue While
                                                                ElseIf (rule(Texts.ChannelColumn()) = Texts.SecondChannel() And (IsDBNull(contact(Texts.SecondChannelContactColumn())) OrElse contact(Texts.SecondChannelContactColumn()) = 0)) Then : Continue While
                                                                ElseIf (rule(Texts.ChannelColumn()) = Texts.ThirdChannel() And (IsDBNull(contact(Texts.ThirdChannelContactColumn())) OrElse contact(Texts.ThirdChannelContactColumn()) = 0)) Then : Continue While
                                                                ElseIf (rule(Texts.ChannelColumn()) = Texts.FourthChannel() And (IsDBNull(contact(Texts.FourthChannelContactColumn())) OrElse contact(Texts.FourthChannelContactColumn()) = 0)) Then : Continue While
                                                                ElseIf (rule(Texts.ChannelColumn()) = Texts.FifthChannel() And (IsDBNull(contact(Texts.FifthChannelContactColumn())) OrElse contact(Texts.FifthChannelContactColumn()) = 0)) Then : Continue While
                                                                ElseIf (rule(Texts.ChannelColumn()) = Texts.SixthChannel() And (IsDBNull(contact(Texts.SixthChannelContactColumn())) OrElse contact(Texts.SixthChannelContactColumn()) = 0)) Then : Continue While
                                                                End If
                                                            End If
                                                            ' Returning from inside the Using blocks still
                                                            ' closes the reader, the command and the connection.
                                                            Return rule(Texts.TemplateIdColumn())
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End While
                    End Using
                End Using
            End Using
        Catch ex As SqlClient.SqlException
            ' SQL errors log the full exception text. Any other error, such as a failed comparison
            ' or conversion in the tests above, logs the message and stack trace instead. Both
            ' cases fall through to return False.
            VeltaZa.AppCore.WriteLog(Texts.SqlErrorText() & ex.ToString)
        Catch ex As Exception
            VeltaZa.AppCore.WriteLog(ex.Message & ex.StackTrace)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Maps a kind text to its numeric id and splices that id into the options query twice. It
    ''' returns a Dictionary(Of Integer, String) built from the query's first two columns. A kind
    ''' that matches no case leaves the id at 0, and the query still runs. On a SqlException the
    ''' error is logged and the entries read so far are returned.
    ''' </summary>
    Public Shared Function GetOptions(ByVal kind As String)
        Dim kindId As Integer = 0
        Select Case kind
            Case Texts.Kind101() : kindId = 101
            Case Texts.Kind117() : kindId = 117
            Case Texts.Kind118() : kindId = 118
            Case Texts.Kind107() : kindId = 107
            Case Texts.Kind102() : kindId = 102
            Case Texts.Kind185() : kindId = 185
            Case Texts.Kind188() : kindId = 188
            Case Texts.Kind121() : kindId = 121
            Case Texts.Kind122() : kindId = 122
            Case Texts.Kind106() : kindId = 106
            Case Texts.Kind103() : kindId = 103
            Case Texts.Kind104() : kindId = 104
            Case Texts.Kind105() : kindId = 105
        End Select
        Dim query As String = Texts.OptionsQueryStart() & kindId & Texts.OptionsQueryMiddle() & kindId & Texts.OptionsQueryEnd()
        Dim connectionString As String = 찰.DBConnect.GetConnectString()
        Dim options As New Dictionary(Of Integer, String)
        Dim connection As SqlClient.SqlConnection
        Dim reader As SqlClient.SqlDataReader
        Try
            connection = New SqlClient.SqlConnection(connectionString)
            Dim command As SqlClient.SqlCommand = connection.CreateCommand()
            command.CommandText = query
            connection.Open()
            reader = command.ExecuteReader
            While reader.Read
                ' Dictionary.Add throws ArgumentException on a repeated id, and GetInt32 and
                ' GetString throw on a null. Neither error is caught here, though Finally still
                ' disposes the connection.
                options.Add(reader.GetInt32(0), reader.GetString(1))
            End While
            reader.Dispose()
            connection.Dispose()
            Return options
        Catch ex As SqlClient.SqlException
            VeltaZa.AppCore.WriteLog(Texts.SqlErrorText() & ex.ToString)
        Finally
            connection?.Dispose()
        End Try
        Return options
    End Function

    ''' <summary>
    ''' Returns a display table of all rules. When the settings or the connection state rule out a
    ''' database call, it returns an empty DataTable instead.
    ''' </summary>
    Public Shared Function GetRulesTable()
        Dim connectionString As String = 찰.DBConnect.GetConnectString()
        Dim query As String = Texts.EmptyText()
        Dim rulesTable As New DataTable()
        ' And binds tighter than Or in Visual Basic, so a missing user name blocks the listing
        ' only when integrated security is off. For example, with the server and database set, the
        ' user name empty and integrated security on, the listing goes ahead. Any other missing
        ' setting, or AppCore.IsConnected being False, returns an empty table without touching the
        ' database.
        If (VeltaZa.AppCore.Settings(Texts.ServerSettingKey()).Length = 0) Or (VeltaZa.AppCore.Settings(Texts.UserSettingKey()).Length = 0) And (VeltaZa.AppCore.Settings(Texts.IntegratedSecurityKey()) = False) Or (VeltaZa.AppCore.Settings(Texts.DatabaseSettingKey()).Length = 0) Or (VeltaZa.AppCore.IsConnected = False) Then : Return rulesTable
        Else
            ' PrepareTables logs and reports its own failures, and the listing continues
            ' afterwards even if one of its steps failed.
            PrepareTables()
            query = Texts.RulesListQuery()
            Dim connection As SqlClient.SqlConnection = Nothing
            Try
                connection = New SqlClient.SqlConnection(connectionString)
                Dim command As SqlClient.SqlCommand = connection.CreateCommand()
                command.CommandText = query
                connection.Open()
                ' Fill leaves an already open connection open, so the explicit Close below is
                ' still needed.
                Using adapter As New SqlClient.SqlDataAdapter(query, connection)
                    adapter.Fill(rulesTable)
                End Using
                connection.Close()
                Dim view As DataView = New DataView(rulesTable)
                Dim result As New DataTable()
                ' When there are no rules, the result comes back with no columns at all rather
                ' than six empty ones.
                If view.Count > 0 Then
                    ' The column order here fixes the positional indices used below: 0 id, 1 name,
                    ' 2 description, 3 status name, 4 type name, 5 category name, 6 code, 7
                    ' keyword, 8 flag, 9 owner name, 10 template name, 11 position, 12 channel and
                    ' 13 group name. Inserting or reordering a column shifts every later index.
                    Dim selected As DataTable = view.ToTable(False, Texts.IdColumn(), Texts.NameColumn(), Texts.DescriptionColumn(), Texts.StatusNameColumn(), Texts.TypeNameColumn(), Texts.CategoryNameColumn(), Texts.CodeColumn(), Texts.KeywordColumn(), Texts.FlagColumn(), Texts.OwnerNameColumn(), Texts.TemplateNameColumn(), Texts.PositionColumn(), Texts.ChannelColumn(), Texts.GroupNameColumn())
                    result.Columns.Add(Texts.IdHeader(), GetType(Integer))
                    result.Columns.Add(Texts.NameHeader(), GetType(String))
                    result.Columns.Add(Texts.DescriptionHeader(), GetType(String))
                    result.Columns.Add(Texts.ConditionsHeader(), GetType(String))
                    result.Columns.Add(Texts.TemplateHeader(), GetType(String))
                    result.Columns.Add(Texts.PositionHeader(), GetType(Integer))
                    For Each row As DataRow In selected.Rows
                        ' Each condition that is present adds a label, its value and a Separator,
                        ' in the order status, type, category, group, code, keyword, flag,
                        ' channel, owner. Example: status "Open" with keyword "late" gives
                        ' StatusLabel, "Open", Separator, KeywordLabel, "late", Separator.
                        Dim summary As String = Texts.EmptyText()
                        If Not IsDBNull(row(3)) Then : summary &= Texts.StatusLabel() & row(3).ToString & Texts.Separator()
                        End If
                        If Not IsDBNull(row(4)) Then : summary &= Texts.TypeLabel() & row(4).ToString & Texts.Separator()
                        End If
                        If Not IsDBNull(row(5)) Then : summary &= Texts.CategoryLabel() & row(5).ToString & Texts.Separator()
                        End If
                        If Not IsDBNull(row(13)) Then : summary &= Texts.GroupLabel() & row(13).ToString & Texts.Separator()
                        End If
                        If (Not IsDBNull(row(6))) AndAlso (row(6).ToString.Length > 0) Then : summary &= Texts.CodeLabel() & row(6).ToString & Texts.Separator()
                        End If
                        If (Not IsDBNull(row(7))) AndAlso (row(7).ToString.Length > 0) Then : summary &= Texts.KeywordLabel() & row(7).ToString & Texts.Separator()
                        End If
                        ' The flag is listed only when it is True, so the inner If always yields
                        ' YesText.
                        If (Not IsDBNull(row(8))) AndAlso (row(8) = True) Then : summary &= Texts.FlagLabel() & If(row(8) = True, Texts.YesText(), Texts.NoText()) & Texts.Separator()
                        End If
                        ' Channels appear by their name from Contacts.ChannelNames rather than by
                        ' the stored value.
                        If (Not IsDBNull(row(12))) AndAlso (Not row(12).ToString = Texts.NoChannelValue()) Then : summary &= Texts.ChannelLabel() & Contacts.ChannelNames(row(12).ToString) & Texts.Separator()
                        End If
                        If Not IsDBNull(row(9)) Then : summary &= Texts.OwnerLabel() & row(9).ToString & Texts.Separator()
                        End If
                        ' Each row carries the id, name, description, built summary, template name
                        ' and position into the six display columns.
                        result.Rows.Add(row(0), row(1), row(2), summary, row(10), row(11))
                    Next
                    ' Every display column is set read-only, so the table rejects edits to its
                    ' values.
                    result.Columns(0).ReadOnly = True
                    result.Columns(1).ReadOnly = True
                    result.Columns(2).ReadOnly = True
                    result.Columns(3).ReadOnly = True
                    result.Columns(4).ReadOnly = True
                    result.Columns(5).ReadOnly = True
                End If
                Return result
            Catch ex As Exception
                ' Any failure shows the exception in a message box and logs it. It then returns
                ' rulesTable, which may already hold raw, unformatted rows from Fill.
                MsgBox(ex.ToString, MsgBoxStyle.Critical)
                VeltaZa.AppCore.WriteLog(Texts.RulesListErrorText() & ex.ToString())
                Return rulesTable
            Finally
                connection?.Dispose()
            End Try
        End If
    End Function

    ''' <summary>
    ''' Writes this instance's fields as a new rule row through named parameters. It returns True on
    ''' success, or False after logging a SqlException; other exceptions leave the method. Code and
    ''' OwnerId are normalised the same way as in Update, so FindTemplate reads both methods' rows
    ''' alike.
    ''' </summary>
    Public Function Insert()
        Dim query As String = Texts.InsertRuleQuery()
        Using connection As SqlClient.SqlConnection = New SqlClient.SqlConnection(찰.DBConnect.GetConnectString())
            Using command As SqlClient.SqlCommand = New SqlClient.SqlCommand()
                command.Connection = connection
                command.CommandType = CommandType.Text
                command.CommandText = query
                With command
                    .Parameters.AddWithValue(Texts.NameParameter(), Name)
                    .Parameters.AddWithValue(Texts.DescriptionParameter(), Description)
                    .Parameters.AddWithValue(Texts.StatusIdParameter(), StatusId)
                    .Parameters.AddWithValue(Texts.ChannelParameter(), Channel)
                    .Parameters.AddWithValue(Texts.GroupIdParameter(), GroupId)
                    .Parameters.AddWithValue(Texts.TypeIdParameter(), TypeId)
                    .Parameters.AddWithValue(Texts.CategoryIdParameter(), CategoryId)
                    ' Or evaluates both comparisons, and a match on either one stores EmptyText.
                    .Parameters.AddWithValue(Texts.CodeParameter(), If((Code = Texts.AnyCodeText() Or Code = Texts.NoChannelValue()), Texts.EmptyText(), Code))
                    .Parameters.AddWithValue(Texts.KeywordParameter(), Keyword)
                    .Parameters.AddWithValue(Texts.FlagParameter(), OnlyFlagged)
                    ' In Visual Basic a String compared with Nothing is also equal when it is
                    ' empty, so both a missing and an empty owner write 0.
                    .Parameters.AddWithValue(Texts.OwnerIdParameter(), If(OwnerId = Nothing, 0, OwnerId))
                    .Parameters.AddWithValue(Texts.TemplateIdParameter(), TemplateId)
                    .Parameters.AddWithValue(Texts.PositionParameter(), Position)
                End With
                Try
                    connection.Open()
                    command.ExecuteNonQuery()
                Catch ex As SqlClient.SqlException
                    VeltaZa.AppCore.WriteLog(ex.Message)
                    Return False
                End Try
            End Using
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Fills this instance's fields from the row with ruleId, turning nulls into defaults. Nothing
    ''' converts to 0 for the integer fields, the channel becomes the text "0", and code, keyword
    ''' and owner stay Nothing. StatusId, OnlyFlagged and TemplateId are read without a null check,
    ''' so a null in any of them raises an exception that the SqlException handler does not catch.
    ''' The nested Finally blocks dispose the command and then the connection on every exit.
    ''' </summary>
    Public Function Load(ByVal ruleId As Integer)
        Dim Command As SqlClient.SqlCommand
        Dim Connection As SqlClient.SqlConnection
        Dim Reader As SqlClient.SqlDataReader
        Dim SqlString As String = Texts.SelectRuleQuery()
        Connection = New SqlClient.SqlConnection(찰.DBConnect.GetConnectString())
        Try
            Command = New SqlClient.SqlCommand()
            Try
                Command.Connection = Connection
                Command.CommandType = CommandType.Text
                Command.CommandText = SqlString
                Command.Parameters.AddWithValue(Texts.IdParameter(), ruleId)
                Try
                    Connection.Open()
                    Reader = Command.ExecuteReader()
                    ' If several rows come back, each one overwrites the fields and the last one
                    ' wins.
                    While Reader.Read()
                        If Reader.HasRows Then
                            Name = CType(Reader(Texts.NameColumn()), String)
                            Description = CType(Reader(Texts.DescriptionColumn()), String)
                            StatusId = CType(Reader(Texts.StatusIdColumn()), Integer)
                            Channel = CType(If(IsDBNull(Reader(Texts.ChannelColumn())), 0, Reader(Texts.ChannelColumn())), String)
                            GroupId = CType(If(IsDBNull(Reader(Texts.GroupIdColumn())), Nothing, Reader(Texts.GroupIdColumn())), Integer)
                            TypeId = CType(If(IsDBNull(Reader(Texts.TypeIdColumn())), Nothing, Reader(Texts.TypeIdColumn())), Integer)
                            CategoryId = CType(If(IsDBNull(Reader(Texts.CategoryIdColumn())), Nothing, Reader(Texts.CategoryIdColumn())), Integer)
                            Code = CType(If(IsDBNull(Reader(Texts.CodeColumn())), Nothing, Reader(Texts.CodeColumn())), String)
                            Keyword = CType(If(IsDBNull(Reader(Texts.KeywordColumn())), Nothing, Reader(Texts.KeywordColumn())), String)
                            OnlyFlagged = Reader(Texts.FlagColumn())
                            OwnerId = CType(If(IsDBNull(Reader(Texts.OwnerIdColumn())), Nothing, Reader(Texts.OwnerIdColumn())), String)
                            TemplateId = Reader(Texts.TemplateIdColumn())
                            Position = CType(If(IsDBNull(Reader(Texts.PositionColumn())), Nothing, Reader(Texts.PositionColumn())), Integer)
                        Else : Return False
                        End If
                    End While
                Catch ex As SqlClient.SqlException
                    VeltaZa.AppCore.WriteLog(ex.Message)
                    Return False
                End Try
            Finally
                If Not Command Is Nothing Then
                    CType(Command, IDisposable).Dispose()
                End If
            End Try
        Finally
            If Not Connection Is Nothing Then
                CType(Connection, IDisposable).Dispose()
            End If
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Overwrites the row with ruleId from this instance's fields, using the same parameters and
    ''' normalisation as Insert. It returns True, or False after logging a SqlException.
    ''' </summary>
    Public Function Update(ByVal ruleId As Integer)
        Dim query As String = Texts.UpdateRuleQuery()
        Using connection As SqlClient.SqlConnection = New SqlClient.SqlConnection(찰.DBConnect.GetConnectString())
            Using command As SqlClient.SqlCommand = New SqlClient.SqlCommand()
                command.Connection = connection
                command.CommandType = CommandType.Text
                command.CommandText = query
                With command
                    .Parameters.AddWithValue(Texts.IdParameter(), ruleId)
                    .Parameters.AddWithValue(Texts.NameParameter(), Name)
                    .Parameters.AddWithValue(Texts.DescriptionParameter(), Description)
                    .Parameters.AddWithValue(Texts.StatusIdParameter(), StatusId)
                    .Parameters.AddWithValue(Texts.GroupIdParameter(), GroupId)
                    .Parameters.AddWithValue(Texts.TypeIdParameter(), TypeId)
                    .Parameters.AddWithValue(Texts.CategoryIdParameter(), CategoryId)
                    .Parameters.AddWithValue(Texts.ChannelParameter(), Channel)
                    .Parameters.AddWithValue(Texts.CodeParameter(), If((Code = Texts.AnyCodeText() Or Code = Texts.NoChannelValue()), Texts.EmptyText(), Code))
                    .Parameters.AddWithValue(Texts.KeywordParameter(), Keyword)
                    .Parameters.AddWithValue(Texts.FlagParameter(), OnlyFlagged)
                    ' A missing or empty owner is written as 0, as Insert writes it.
                    .Parameters.AddWithValue(Texts.OwnerIdParameter(), If(OwnerId = Nothing, 0, OwnerId))
                    .Parameters.AddWithValue(Texts.TemplateIdParameter(), TemplateId)
                    .Parameters.AddWithValue(Texts.PositionParameter(), Position)
                End With
                Try
                    connection.Open()
                    command.ExecuteNonQuery()
                Catch ex As SqlClient.SqlException
                    VeltaZa.AppCore.WriteLog(ex.Message)
                    Return False
                End Try
            End Using
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Removes the row with ruleId. It returns True whenever the statement runs without a
    ''' SqlException, even if no row matched, and False after logging one.
    ''' </summary>
    Public Function Delete(ByVal ruleId As Integer)
        Dim query As String = Texts.DeleteRuleQuery()
        Using connection As SqlClient.SqlConnection = New SqlClient.SqlConnection(찰.DBConnect.GetConnectString())
            Using command As SqlClient.SqlCommand = New SqlClient.SqlCommand()
                command.Connection = connection
                command.CommandType = CommandType.Text
                command.CommandText = query
                command.Parameters.AddWithValue(Texts.IdParameter(), ruleId)
                Try
                    connection.Open()
                    command.ExecuteNonQuery()
                Catch ex As SqlClient.SqlException
                    VeltaZa.AppCore.WriteLog(ex.Message)
                    Return False
                End Try
            End Using
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Runs four preparation statements in a fixed order, reopening the connection for each one. A
    ''' failure in any step skips the remaining steps, logs the message and shows PrepareErrorText.
    ''' The method returns True either way.
    ''' </summary>
    Public Shared Function PrepareTables()
        Dim sqlConnection As SqlClient.SqlConnection = Nothing
        Try
            Dim SqlString As String = 찰.DBConnect.GetConnectString()
            sqlConnection = New SqlClient.SqlConnection(SqlString)
            Dim dbCommand As SqlClient.SqlCommand = sqlConnection.CreateCommand
            sqlConnection.Open()
            ' All four steps share one command object, and only its CommandText changes between
            ' them.
            dbCommand.CommandText = Texts.PrepareStep1Query()
            dbCommand.ExecuteNonQuery()
            sqlConnection.Close()
            sqlConnection.Open()
            dbCommand.CommandText = Texts.PrepareStep2Query()
            dbCommand.ExecuteNonQuery()
            sqlConnection.Close()
            sqlConnection.Open()
            dbCommand.CommandText = Texts.PrepareStep3Query()
            dbCommand.ExecuteNonQuery()
            sqlConnection.Close()
            sqlConnection.Open()
            dbCommand.CommandText = Texts.PrepareStep4Query()
            dbCommand.ExecuteNonQuery()
            sqlConnection.Close()
            sqlConnection.Dispose()
        Catch ex As Exception
            VeltaZa.AppCore.WriteLog(ex.Message)
            MsgBox(Texts.PrepareErrorText(), MsgBoxStyle.Critical)
        Finally
            sqlConnection?.Dispose()
        End Try
        Return True
    End Function

End Class
End Namespace
