Namespace VeltaZa_Config
''' <summary>
''' What the print-template rule editor (EditBankAccountForm) lists, as ID and Value rows: the
''' statuses, types, groups and categories through the list getters of module AppCore, read with the
''' profile's settings (AppCore.Settings); the channels and the codes as the rules name them.
''' </summary>
Public Module Database
    Public ReadOnly Property Settings As Dictionary(Of String, String)
        Get
            Return VeltaZa.AppCore.Settings
        End Get
    End Property

    Public Function GetStashes(server As String, database As String, user As String, password As String, integrated As Boolean) As DataTable
        Return ById(VeltaZa.AppCore.GetStashes(server, database, user, password, integrated))
    End Function

    Public Function GetTraits(server As String, database As String, user As String, password As String, integrated As Boolean) As DataTable
        Return ById(VeltaZa.AppCore.GetTraits(server, database, user, password, integrated))
    End Function

    Public Function GetGroups(server As String, database As String, user As String, password As String, integrated As Boolean) As DataTable
        Return ById(VeltaZa.AppCore.GetGroups(server, database, user, password, integrated))
    End Function

    Public Function GetCategories(server As String, database As String, user As String, password As String, integrated As Boolean) As DataTable
        Return ById(VeltaZa.AppCore.GetCategories(server, database, user, password, integrated))
    End Function

    ''' <summary>The channels a rule can name: none, or one of Rules.Contacts.ChannelNames.</summary>
    Public Function GetCountries() As DataTable
        Dim table As DataTable = NewList()
        table.Rows.Add(Texts.NoChannelValue(), Texts.NoChannelValue())
        For Each channel In Rules.Contacts.ChannelNames
            table.Rows.Add(channel.Key, channel.Value)
        Next
        Return table
    End Function

    ''' <summary>The codes a rule can name: the any-code choice, which Insert and Update store as empty.</summary>
    Public Function GetCurrencies() As DataTable
        Dim table As DataTable = NewList()
        table.Rows.Add(Texts.AnyCodeText(), Texts.AnyCodeText())
        Return table
    End Function

    Private Function NewList() As DataTable
        Dim table As New DataTable
        table.Columns.Add("ID")
        table.Columns.Add("Value")
        Return table
    End Function

    Private Function ById(table As DataTable) As DataTable
        table.Columns(0).ColumnName = "ID"
        table.Columns(1).ColumnName = "Value"
        Return table
    End Function
End Module

Public Module Globals
    ''' <summary>The owners a rule can name: the users from AppCore's user list, read as the other lists are.</summary>
    Public Function PaymentMethods() As Dictionary(Of Integer, String)
        Return VeltaZa.AppCore.쭪(Database.Settings("C_doNazwy%"), Database.Settings("C_doNazwyIStarNazwe%"), Database.Settings("C_doNazwyZOpisem%"), Database.Settings("C_doOpisuPrzelewu%"), CBool(Database.Settings("C_doIdentyfikateraPrzelewu%")))
    End Function
End Module
End Namespace

Namespace Rules
''' <summary>
''' The print-template rules (MessageRule.GetRulesTable) in a list: Add opens the rule editor,
''' Edit opens it on the chosen rule, Delete removes that rule; the list is read again after each.
''' </summary>
Public Class MessageRulesForm
    Inherits Form
    Friend ReadOnly grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .MultiSelect = False}
    Friend ReadOnly btnAdd As New Button With {.Text = "Dodaj", .Dock = DockStyle.Left}
    Friend ReadOnly btnEdit As New Button With {.Text = "Edytuj", .Dock = DockStyle.Left}
    Friend ReadOnly btnDelete As New Button With {.Text = "Usuń", .Dock = DockStyle.Left}

    Public Sub New()
        Dim bar As New Panel With {.Dock = DockStyle.Bottom, .Height = 30}
        bar.Controls.AddRange({btnDelete, btnEdit, btnAdd})
        Controls.Add(grid)
        Controls.Add(bar)
        Size = New Size(800, 400)
        AddHandler btnAdd.Click, Sub() Edit(False, 0)
        AddHandler btnEdit.Click, Sub() If grid.CurrentRow IsNot Nothing Then Edit(True, CInt(grid.CurrentRow.Cells(0).Value))
        AddHandler btnDelete.Click, Sub()
                                        If grid.CurrentRow Is Nothing Then Exit Sub
                                        Call New MessageRule().Delete(CInt(grid.CurrentRow.Cells(0).Value))
                                        Reload()
                                    End Sub
        Reload()
    End Sub

    Private Sub Edit(ByVal editMode As Boolean, ByVal id As Integer)
        Using editor As New VeltaZa_Config.EditBankAccountForm With {.EditMode = editMode, .EditID = id}
            editor.ShowDialog(Me)
        End Using
        Reload()
    End Sub

    Private Sub Reload()
        grid.DataSource = MessageRule.GetRulesTable()
    End Sub
End Class
End Namespace
