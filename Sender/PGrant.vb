Imports System.Data.SqlClient

''' <summary>
''' Public fields hold one grant rule's settings. The shared methods read rules and names from SQL
''' Server over connections built by DBConnect.GetConnectString.
''' </summary>
Public Class PGrant
    Public TargetId As Integer
    Public TargetName As String
    Public AreaCode As String
    Public AreaId As Integer
    Public GroupId As Integer
    Public UnitId As Integer
    Public UnitNo As Integer
    Public MemberCode As String
    Public KindCode As String
    Public KindName As String
    Public Keyword As String
    Public Enabled As Boolean
    Public ModeId As Integer
    Public OptionFlag As Integer

    ''' <summary>
    ''' Appends groupId to the a.l.쯵챉 query and collects column 0 of every row. On SqlException it
    ''' logs and returns whatever was read before the error, possibly an empty list. GetPID uses the
    ''' list for a membership test.
    ''' </summary>
    Private Shared Function GetPIDList(groupId As Integer)
        Dim strQuery As String = a.l.쯵챉 & groupId

        Dim strConnectString As String = DBConnect.GetConnectString()
        Dim con As New SqlConnection(strConnectString)
        Dim dataReader As SqlDataReader

        'ID取得
        Dim PIDList As New List(Of Integer)

        Try
            Dim cmd As SqlCommand

            cmd = con.CreateCommand()
            cmd.CommandText = strQuery

            con.Open()

            dataReader = cmd.ExecuteReader()

            While dataReader.Read() = True
                PIDList.Add(dataReader.GetSqlInt32(0))
            End While

            dataReader.Dispose()
            con.Dispose()

            Return PIDList

        Catch ex As Data.SqlClient.SqlException
            Log(a.l.쯵찙 + ex.ToString())
            con.Close()
            Return PIDList
        Finally
            con.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Reads candidate rules from a query built with GtHelper.TranslateCode on two fields of row.
    ''' It returns the a.l.쯵찃 column of the first candidate that passes every filter, in the order
    ''' the query returns them. If none passes, or on any exception, it returns False, so callers
    ''' get either that value or False.
    ''' </summary>
    Public Shared Function GetPID(ByRef row As DataRow)
        Dim PIDList As New List(Of Integer)
        Dim strQuery = a.l.쯵찏 & GtHelper.TranslateCode(row(a.l.챖), row(a.l.쯵찤)) & a.l.쯵쯲

        Dim strConnectString As String = DBConnect.GetConnectString()
        Dim dt As New DataTable
        Try

            Using con As New SqlConnection(strConnectString)
                Using cmd As New SqlCommand(strQuery, con)
                    con.Open()

                    Using dataReader As SqlDataReader = cmd.ExecuteReader()
                        While dataReader.Read() = True
                            ' Filter pattern: a positive candidate value that differs from the
                            ' row's value rejects the candidate, while DBNull on either side or a
                            ' candidate value of zero or less acts as a wildcard. Example: 3
                            ' against 5 skips; 0 against 5 passes.
                            If Not IsDBNull(dataReader(a.l.쯵쯭)) AndAlso Not IsDBNull(row(a.l.쯵쯱)) AndAlso (dataReader(a.l.쯵쯭) > 0) AndAlso (dataReader(a.l.쯵쯭) <> row(a.l.쯵쯱)) Then
                                Continue While
                            End If
                            If Not IsDBNull(dataReader(a.l.쯵찺)) AndAlso Not IsDBNull(row(a.l.쯵찋)) AndAlso (dataReader(a.l.쯵찺) > 0) AndAlso (dataReader(a.l.쯵찺) <> row(a.l.쯵찋)) Then
                                Continue While
                            End If

                            ' These checks apply only when the row's a.l.쯵챗 is not DBNull;
                            ' otherwise candidates skip all of them.
                            If Not IsDBNull(row(a.l.쯵챗)) Then
                                If Not IsDBNull(dataReader(a.l.쯵챈)) AndAlso Not IsDBNull(row(a.l.쯵쯷)) AndAlso (dataReader(a.l.쯵챈) > 0) AndAlso (dataReader(a.l.쯵챈) <> row(a.l.쯵쯷)) Then
                                    Continue While
                                End If
                                ' The list is queried again for every candidate that reaches this
                                ' point, one extra database round trip per candidate.
                                PIDList = GetPIDList(row(a.l.쯵챗))
                                ' A positive candidate a.l.쯵쯯 must appear in the list returned for
                                ' the row's a.l.쯵챗.
                                If dataReader(a.l.쯵쯯) > 0 AndAlso Not (PIDList.Contains(dataReader(a.l.쯵쯯))) Then
                                    Continue While
                                End If
                                ' The candidate is rejected when a positive a.l.쯵찮 differs from
                                ' the row's a.l.쯵쯰, or when its non-blank a.l.쯵쯦 text is not
                                ' contained in the row's a.l.쯵챇. That containment check ignores
                                ' case and trims the candidate text, so " Ab " matches "xABy".
                                If (dataReader(a.l.쯵찮) > 0 AndAlso Not (dataReader(a.l.쯵찮) = row(a.l.쯵쯰))) OrElse (dataReader(a.l.쯵쯦).ToString().Trim().Length > 0 AndAlso Not row(a.l.쯵챇).ToString.ToLower.Contains(dataReader(a.l.쯵쯦).ToString.ToLower.Trim)) Then
                                    Continue While
                                End If
                            End If

                            ' After removing the double negation, this proceeds when the
                            ' candidate's a.l.쯵챃 equals a.l.찾 or equals the row's a.l.찴.
                            If Not (Not (dataReader(a.l.쯵챃) = a.l.찾()) AndAlso Not (dataReader(a.l.쯵챃) = row(a.l.찴))) Then
                                ' This proceeds unless the candidate's a.l.쯵챋 is True while the
                                ' row's a.l.찒 is not True.
                                If Not (dataReader(a.l.쯵챋) = True AndAlso Not (row(a.l.찒) = True)) Then
                                    ' When a.l.쯵찥 is set and not a.l.쯵찞, the source row decides.
                                    ' Each of the six listed values requires its paired KRow
                                    ' column to be non-null and non-zero. Any other value passes.
                                    If Not IsDBNull(dataReader(a.l.쯵찥)) AndAlso dataReader(a.l.쯵찥).ToString <> a.l.쯵찞 Then
                                        Dim KRow As DataRow = SelectDocument.GetSourceRow(row(a.l.찈))
                                        If dataReader(a.l.쯵찥) = a.l.쯵쯤 And (IsDBNull(KRow(a.l.찻)) OrElse KRow(a.l.찻) = 0) Then
                                            Continue While
                                        End If
                                        If dataReader(a.l.쯵찥) = a.l.쯵챎 And (IsDBNull(KRow(a.l.찊)) OrElse KRow(a.l.찊) = 0) Then
                                            Continue While
                                        End If
                                        If dataReader(a.l.쯵찥) = a.l.쯵찴 And (IsDBNull(KRow(a.l.찳)) OrElse KRow(a.l.찳) = 0) Then
                                            Continue While
                                        End If
                                        If dataReader(a.l.쯵찥) = a.l.쯵쯺 And (IsDBNull(KRow(a.l.찿)) OrElse KRow(a.l.찿) = 0) Then
                                            Continue While
                                        End If
                                        If dataReader(a.l.쯵찥) = a.l.쯵찳 And (IsDBNull(KRow(a.l.찃)) OrElse KRow(a.l.찃) = 0) Then
                                            Continue While
                                        End If
                                        If dataReader(a.l.쯵찥) = a.l.쯵챡 And (IsDBNull(KRow(a.l.찑)) OrElse KRow(a.l.찑) = 0) Then
                                            Continue While
                                        End If
                                    End If

                                    Log(a.l.쯵찊 & row(a.l.찅) & a.l.쯵찻 & GetPGrantName(dataReader(a.l.쯵찃)))

                                    Return dataReader(a.l.쯵찃)
                                End If
                            End If
                        End While
                    End Using
                End Using
            End Using
        Catch ex As Data.SqlClient.SqlException
            ' Both catch branches only log. The scan stops, and the method falls through to return
            ' False.
            Log(a.l.쯵찿 + ex.ToString())
        Catch ex As Exception
            Log(ex.Message + ex.StackTrace)
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Appends pid to the a.l.쯵챛 query and returns its scalar result. If a SqlException occurs, it
    ''' returns the initial a.l.쯵찑 value instead.
    ''' </summary>
    Public Shared Function GetPGrantName(pid As Integer)
        Dim strQuery As String = a.l.쯵챛 & pid

        Dim strConnectString As String = DBConnect.GetConnectString()
        Dim con As SqlConnection
        Dim cmd As SqlCommand
        Dim maxId As String = a.l.쯵찑

        Try
            con = New SqlConnection(strConnectString)
            cmd = con.CreateCommand()
            cmd.CommandText = strQuery

            con.Open()

            maxId = cmd.ExecuteScalar()

            con.Dispose()

            Return maxId

        Catch ex As Data.SqlClient.SqlException
            Log(a.l.쯵찙 + ex.ToString())
        Finally
            ' The null-conditional call covers the case where the SqlConnection constructor threw
            ' before con was assigned.
            con?.Dispose()
        End Try

        Return maxId
    End Function

    ''' <summary>
    ''' Runs four fixed commands in order on one command object, closing and reopening the
    ''' connection between them. It returns True only if all four succeed. The first exception is
    ''' logged, the commands after it are skipped, and the method returns False.
    ''' </summary>
    Public Shared Function ExecuteMaintenance() As Object
        Dim strConnectString As String = DBConnect.GetConnectString()
        Dim con As SqlConnection
        Dim cmd As SqlCommand

        Try
            con = New SqlConnection(strConnectString)
            cmd = con.CreateCommand()

            con.Open()

            cmd.CommandText = a.l.쯵쯫
            cmd.ExecuteNonQuery()

            con.Close()

            con.Open()

            cmd.CommandText = a.l.쯵책
            cmd.ExecuteNonQuery()

            con.Close()

            con.Open()

            cmd.CommandText = a.l.쯵쯹
            cmd.ExecuteNonQuery()

            con.Close()

            con.Open()

            cmd.CommandText = a.l.쯵찒
            cmd.ExecuteNonQuery()

            con.Close()

            con.Dispose()

        Catch ex As Exception
            Log(a.l.쯵쯳 + ex.Message)
            con?.Dispose()
            Return False
        End Try

        Return True
    End Function
End Class

Public Class DBConnect

    ''' <summary>
    ''' Builds the connection string from five configuration items.
    ''' </summary>
    Public Shared Function GetConnectString() As String
        Dim sServer As String = Config.Item(a.l.쯵챟)
        Dim sSecurity As String = Config.Item(a.l.쯵찄)
        Dim sUserID As String = Config.Item(a.l.쯵챐)
        Dim sPassword As String = Config.Item(a.l.쯵찝)
        Dim sDatabase As String = Config.Item(a.l.쯵찠)

        Dim strConnect As String
        ' The security item is a String used as a Boolean, so Visual Basic converts text such as
        ' "True" or "False"; other text throws InvalidCastException. The integrated branch leaves
        ' out the user and password.
        If sSecurity Then
            strConnect = a.l.쯵찹 + sServer + a.l.쯵착 + sDatabase + a.l.쯵챔

        Else
            strConnect = a.l.쯵찹 + sServer + a.l.쯵착 + sDatabase + a.l.쯵찔 + sUserID + a.l.쯵챁 + sPassword + a.l.쯵찟

        End If

        Return strConnect
    End Function

    ''' <summary>
    ''' This overload builds the same two forms without a database part.
    ''' </summary>
    Public Shared Function GetConnectString(server As String, userID As String, password As String, integratedSecurity As Boolean) As String
        If integratedSecurity Then
            Return a.l.쯵찹 + server + a.l.쯵챔
        Else
            Return a.l.쯵찹 + server + a.l.쯵찔 + userID + a.l.쯵챁 + password + a.l.쯵찟
        End If
    End Function
    ''' <summary>
    ''' Same rules as the configuration-based version, but the caller supplies every piece and the
    ''' security flag is already a Boolean.
    ''' </summary>
    Public Shared Function GetConnectString(server As String, userID As String, password As String, database As String, integratedSecurity As Boolean) As String
        If integratedSecurity Then
            Return a.l.쯵찹 + server + a.l.쯵착 + database + a.l.쯵챔
        Else
            Return a.l.쯵찹 + server + a.l.쯵착 + database + a.l.쯵찔 + userID + a.l.쯵챁 + password + a.l.쯵찟
        End If
    End Function
End Class
