' Shows a dialog listing a contact's stored email addresses in a combobox and checks the chosen or
' typed recipient before closing. The constructor counts the contact's rows in Contact_Email,
' then, only if there are any, reads each address with its type into a dictionary bound to the
' combobox. Send reads the combobox text, turns line breaks and tabs into semicolons, and
' validates every part. It sets EmailRecipient and an OK result only when all parts pass, so
' callers should read EmailRecipient after an OK result.
Imports System.ComponentModel
Imports Common

Namespace Common
Public Class ViewEmailPrompt

    Public Property EmailRecipient As String

    ''' <summary>
    ''' Constructor sets up the email addresses into a combobox.
    ''' </summary>
    Public Sub New(ByVal contactID As Integer)
        ' This call is required by the designer.
        InitializeComponent()

        ' Get the email addresses.
        Dim emailAddressCount As Integer = 0
        Dim connString As String = 찰.DBConnect.GetConnectString()
        Dim oSqlCmd As SqlClient.SqlCommand
        Dim oConnection As SqlClient.SqlConnection
        Dim oReader As SqlClient.SqlDataReader
        ' Keyed by address with the email type as value; the "Select..." placeholder is added
        ' first so the list always has at least one entry.
        Dim emailAddressMap As New Dictionary(Of String, String)
        emailAddressMap.Add("Select...", "Select...")

        Try
            oConnection = New SqlClient.SqlConnection(connString)
            oSqlCmd = oConnection.CreateCommand
            oSqlCmd.CommandText = "SELECT COUNT([Contact_ID]) FROM [Contact_Email] " &
                                  "WHERE [Contact_ID] = @ContactID"
            oSqlCmd.Parameters.AddWithValue("@ContactID", contactID)
            oConnection.Open()
            oReader = oSqlCmd.ExecuteReader
            oReader.Read()
            ' A DBNull count is treated as 0, which skips the second query.
            emailAddressCount = If(IsDBNull(oReader.GetValue(0)), 0, oReader.GetValue(0))
            oConnection.Close()

            If (emailAddressCount > 0) Then
                oConnection = New SqlClient.SqlConnection(connString)
                oSqlCmd = oConnection.CreateCommand
                oSqlCmd.CommandText = "SELECT [Email_Address], [Email_Type] FROM [Contact_Email] E " &
                                      "JOIN (SELECT MAX([Activity_Date])[Activity_Date], MAX([Activity_History_ID]) [Activity_History_ID], MAX([Contact_Email_ID]) [Contact_Email_ID] FROM [Contact_Email] " &
                                      "WHERE Contact_ID = @ContactID GROUP BY [Contact_Email_ID]) A " &
                                      "ON A.[Contact_Email_ID] = E.Contact_Email_ID " &
                                      "WHERE [Contact_ID] = @ContactID"
                oSqlCmd.Parameters.AddWithValue("@ContactID", contactID)
                oConnection.Open()
                oReader = oSqlCmd.ExecuteReader()

                While (oReader.Read())
                    ' The same address may come back on several rows; only the first row's type is
                    ' kept, since a repeated dictionary key would throw.
                    If (Not emailAddressMap.ContainsKey(oReader.GetString(0).ToString())) Then
                        emailAddressMap.Add(oReader.GetString(0).ToString(), oReader.GetString(1))
                    End If
                End While

                oConnection.Close()
            End If
        Catch ex As SqlClient.SqlException
            ' Only SQL errors are caught; the combobox is still bound below with whatever entries
            ' were read, at least the placeholder.
            VeltaZa.AppCore.WriteLog("Error occurred building view email addresses control: " & ex.ToString())
        Finally
            oConnection?.Dispose()
        End Try

        ' The display shows each address (Key), while SelectedValue gives its email type (Value).
        Me.cbEmail.DataSource = New BindingSource(emailAddressMap, Nothing)
        Me.cbEmail.DisplayMember = "Key"
        Me.cbEmail.ValueMember = "Value"
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        ' The result is set before disposing so the caller still sees Cancel.
        Me.Dispose()
    End Sub

    Private Sub btnSend_Click(sender As Object, e As EventArgs) Handles btnSend.Click
        ' The address is the text shown: the chosen entry's address, or the typed text.
        Me.EmailRecipient = cbEmail.Text
        Me.EmailRecipient = Me.EmailRecipient.Replace(";", ";")
        ' After this and the next two lines, multi-line or tab-separated input becomes a semicolon
        ' list for the split below.
        Me.EmailRecipient = Me.EmailRecipient.Replace(vbNewLine, ";")
        Me.EmailRecipient = Me.EmailRecipient.Replace(vbCrLf, ";")
        Me.EmailRecipient = Me.EmailRecipient.Replace(vbTab, ";")

        If (Me.EmailRecipient.Contains(";")) Then
            Dim emails As String() = Me.EmailRecipient.Split(";")

            For Each email As String In emails
                ' Empty parts are passed over. The first invalid part shows a message and leaves the
                ' dialog open with no result set.
                If (email.Trim.Length > 0 AndAlso Not VeltaZa.AppCore.EmailValidator.IsEmail(email.Trim)) Then MsgBox("One of the email addresses is invalid.", MsgBoxStyle.Exclamation) : Exit Sub
            Next
        Else
            ' A single address is checked as typed, without trimming.
            If (Not VeltaZa.AppCore.EmailValidator.IsEmail(Me.EmailRecipient)) Then MsgBox("Email address is invalid", MsgBoxStyle.Exclamation) : Exit Sub
        End If

        ' Reached only when every check above passed.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Dispose()
    End Sub

    Private Sub EmailExportPrompt_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub
End Class
End Namespace
