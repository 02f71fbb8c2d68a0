' Records a job in a database log table. LogJob first runs PrepareJobLog, which executes a cleanup
' command only when three configuration settings are all non-empty. It then builds a description
' text and inserts one row whose parameters come from the data row, the session and configuration.
' Database errors in either method are written to the log instead of being thrown.
Imports 찰
Imports System.Data.SqlClient

Namespace Global.Helpers
Public Class JobHelper

    Public Shared Function LogJob(row As DataRow, values As String(), Optional kind As String = "email", Optional note As String = "") As Object
        PrepareJobLog()
        ' The cleanup has already run by this point; a null row is the only case where LogJob
        ' returns False.
        If row Is Nothing Then Return False

        Dim text As String = Literals.Text.DefaultText()
        If values(0) = Literals.Text.KindA() Then text = Literals.Text.KindA() Else text = Literals.Text.KindB()
        ' The text is KindA or KindB, chosen by whether values(0) equals KindA, then the
        ' separator, the kind (default "email") and the suffix.
        text = text + Literals.Text.Separator() + kind + Literals.Text.Suffix()

        Dim connection As SqlConnection
        Try
            Dim connectionString As String = DBConnect.GetConnectString()

            connection = New SqlConnection(connectionString)
            connection.Open()

            Dim command As SqlCommand = connection.CreateCommand()
            ' This preparation command runs on the same open connection as the insert that
            ' follows, so both share one session.
            command.CommandText = Literals.Text.CommandPrepare()
            command.ExecuteNonQuery()

            command = connection.CreateCommand()
            command.CommandText = Literals.Text.CommandInsert()

            Dim parameters As SqlParameterCollection = command.Parameters
            parameters.Add(New SqlParameter(Literals.Text.Param1(), Glowny.Session.Id))
            parameters.Add(New SqlParameter(Literals.Text.Param2(), System.DateTime.Now.ToString(Literals.Text.DateFormat())))
            parameters.Add(New SqlParameter(Literals.Text.Param3(), GtHelper.TranslateCode(CStr(row(Literals.Text.Column1())), Literals.Text.DefaultText())))
            parameters.Add(New SqlParameter(Literals.Text.Param4(), text))
            parameters.Add(New SqlParameter(Literals.Text.Param5(), row(Literals.Text.Column2())))
            parameters.Add(New SqlParameter(Literals.Text.Param6(), row(Literals.Text.Column3()).ToString()))
            ' In demo mode the setting is not read; otherwise a value CBool cannot convert is caught
            ' and logged below.
            parameters.Add(New SqlParameter(Literals.Text.Param7(), If(Glowny.DemoMode OrElse CBool(Glowny.Config.Item(Literals.Text.SettingFlag())), Literals.Text.AltValue(), note)))
            parameters.Add(New SqlParameter(Literals.Text.Param8(), row(Literals.Text.Column4())))
            parameters.Add(New SqlParameter(Literals.Text.Param9(), Glowny.ComputerName))

            ' If anything from opening the connection onward fails, no row is inserted, the
            ' message is logged, and the method still returns True.
            command.ExecuteNonQuery()
            connection.Close()
        Catch ex As Exception
            Glowny.Log(Literals.Text.ErrorPrefixLog() + ex.Message)
        Finally
            connection?.Dispose()
        End Try

        Return True
    End Function

    Public Shared Function PrepareJobLog() As Object
        ' Or evaluates all three settings; if any one is empty, the cleanup is skipped and True is
        ' returned.
        If (Glowny.Config.Item(Literals.Text.SettingKey1()).Length = 0 Or Glowny.Config.Item(Literals.Text.SettingKey2()).Length = 0 Or Glowny.Config.Item(Literals.Text.SettingKey3()).Length = 0) Then Return True

        Dim connection As SqlConnection
        Try
            Dim connectionString As String = DBConnect.GetConnectString()

            connection = New SqlConnection(connectionString)

            Dim command As SqlCommand = connection.CreateCommand()
            command.CommandText = Literals.Text.CommandCleanup()
            connection.Open()
            command.ExecuteNonQuery()
            connection.Close()
        Catch ex As Exception
            Glowny.Log(Literals.Text.ErrorPrefixCleanup() + ex.Message)
            ' LogJob ignores this False result and goes on to insert anyway.
            Return False
        Finally
            connection?.Dispose()
        End Try

        Return True
    End Function

End Class
End Namespace
