' Creates or edits a Rules.MessageRule through a form of lookup combo boxes. Load fills each list
' from Database or Globals; the payment, stash, trait, group and category lists each get a first
' "Nie przydzielono" row with ID 0, meaning no choice. If EditMode is set, Load reads the rule
' EditID into the controls. Changing the document type reloads the printing-scheme list through
' GetOptions. Save copies the controls back into a new rule and calls Update(EditID) or Insert,
' then closes.
Namespace VeltaZa_Config
Public Class EditBankAccountForm

    ''' <summary>
    ''' Read in Load and Save, so the caller sets it and EditID before showing the form. When True,
    ''' the form loads EditID and Save updates that row instead of inserting.
    ''' </summary>
    Public EditMode As Boolean = False
    Public EditID As Integer = 0

    Private Sub EditBankAccountForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        cbCountry.DataSource = New BindingSource(Database.GetCountries(), Nothing)
        cbCountry.ValueMember = "ID"
        cbCountry.DisplayMember = "Value"

        cbCurrency.DataSource = New BindingSource(Database.GetCurrencies(), Nothing)
        cbCurrency.ValueMember = "ID"
        cbCurrency.DisplayMember = "Value"

        Dim t As DataTable = New DataTable

        t.Columns.Add("ID", GetType(String))
        t.Columns.Add("Value", GetType(String))
        ' The ID column is String, so the placeholder 0 is kept as "0", matching the CStr read of
        ' cbPayment in Save.
        t.Rows.Add(0, "Nie przydzielono")

        For Each i In Globals.PaymentMethods
            t.Rows.Add(i.Key, i.Value)
        Next

        cbPayment.DataSource = New BindingSource(t, Nothing)
        cbPayment.ValueMember = "ID"
        cbPayment.DisplayMember = "Value"

        ' All four lookups get the same five settings. The last one goes through CBool, so a value
        ' it cannot convert throws before any list is bound.
        Dim l1 As DataTable = Database.GetStashes(Database.Settings("C_doNazwy%"), Database.Settings("C_doNazwyIStarNazwe%"), Database.Settings("C_doNazwyZOpisem%"), Database.Settings("C_doOpisuPrzelewu%"), CBool(Database.Settings("C_doIdentyfikateraPrzelewu%")))
        Dim l2 As DataTable = Database.GetTraits(Database.Settings("C_doNazwy%"), Database.Settings("C_doNazwyIStarNazwe%"), Database.Settings("C_doNazwyZOpisem%"), Database.Settings("C_doOpisuPrzelewu%"), CBool(Database.Settings("C_doIdentyfikateraPrzelewu%")))
        Dim l3 As DataTable = Database.GetGroups(Database.Settings("C_doNazwy%"), Database.Settings("C_doNazwyIStarNazwe%"), Database.Settings("C_doNazwyZOpisem%"), Database.Settings("C_doOpisuPrzelewu%"), CBool(Database.Settings("C_doIdentyfikateraPrzelewu%")))
        Dim l4 As DataTable = Database.GetCategories(Database.Settings("C_doNazwy%"), Database.Settings("C_doNazwyIStarNazwe%"), Database.Settings("C_doNazwyZOpisem%"), Database.Settings("C_doOpisuPrzelewu%"), CBool(Database.Settings("C_doIdentyfikateraPrzelewu%")))

        ' Each InsertAt at index 0 puts the "no choice" row first, so a new rule starts with all
        ' four lists unassigned.
        Dim p1 As DataRow = l1.NewRow()
        p1("ID") = 0
        p1("Value") = "Nie przydzielono"
        l1.Rows.InsertAt(p1, 0)

        Dim p2 As DataRow = l2.NewRow()
        p2("ID") = 0
        p2("Value") = "Nie przydzielono"
        l2.Rows.InsertAt(p2, 0)

        Dim p3 As DataRow = l3.NewRow()
        p3("ID") = 0
        p3("Value") = "Nie przydzielono"
        l3.Rows.InsertAt(p3, 0)

        Dim p4 As DataRow = l4.NewRow()
        p4("ID") = 0
        p4("Value") = "Nie przydzielono"
        l4.Rows.InsertAt(p4, 0)

        cbStash.DataSource = New BindingSource(l1, Nothing)
        cbTrait.DataSource = New BindingSource(l2, Nothing)
        cbGroup.DataSource = New BindingSource(l3, Nothing)
        cbCategory.DataSource = New BindingSource(l4, Nothing)

        cbStash.DisplayMember = "Value"
        cbStash.ValueMember = "ID"
        cbTrait.DisplayMember = "Value"
        cbTrait.ValueMember = "ID"
        cbGroup.DisplayMember = "Value"
        cbGroup.ValueMember = "ID"
        cbCategory.DisplayMember = "Value"
        cbCategory.ValueMember = "ID"

        ' No data source is set here. The list is filled by cbDocType_SelectedIndexChanged once
        ' cbDocType has items.
        cbPrintingScheme.DisplayMember = "Value"
        cbPrintingScheme.ValueMember = "ID"

        cbDocType.DataSource = New List(Of String)("x,Spółka,Osoba prywatna".Split(","))
        cbPriority.SelectedIndex = 0
        cbDocType.Enabled = True

        If EditMode Then
            Dim c As New Rules.MessageRule
            ' Controls are filled only when Load returns True. If it fails, the form stays blank,
            ' but EditMode still makes Save call Update(EditID).
            If (c.Load(EditID) <> False) Then
                txtTitle.Text = c.Name
                txtNameContains.Text = c.Keyword
                cbCountry.SelectedValue = c.Channel
                ' Currency is matched by text, not SelectedValue, just as Save reads it back with
                ' cbCurrency.Text.
                cbCurrency.Text = c.Code
                ' Setting the document type reloads the printing-scheme options, so the TemplateId
                ' set below is chosen from the list for this type. Disabling the box keeps that
                ' type fixed while editing.
                cbDocType.Text = c.Description
                cbDocType.Enabled = False
                cbGroup.SelectedValue = c.GroupId
                cbTrait.SelectedValue = c.TypeId
                cbStash.SelectedValue = c.StatusId
                cbCategory.SelectedValue = c.CategoryId
                cbPayment.SelectedValue = c.OwnerId
                cbPrintingScheme.SelectedValue = c.TemplateId
                ' Position is stored as the list index of cbPriority, the same way Save writes it.
                cbPriority.SelectedIndex = c.Position
                chkAssignment.Checked = c.OnlyFlagged
                btnSave.Text = "Edytuj"
                Me.Text = "Edytuj konto"
            End If
        End If
    End Sub

    Private Sub cbDocType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbDocType.SelectedIndexChanged
        cbPrintingScheme.DataSource = New BindingSource(Rules.MessageRule.GetOptions(cbDocType.Text), Nothing)
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim z As New Rules.MessageRule
        z.Name = txtTitle.Text
        ' CInt turns a placeholder row into 0. A Nothing SelectedValue, for example when no item
        ' is selected, also becomes 0.
        z.StatusId = CInt(cbStash.SelectedValue)
        z.TypeId = CInt(cbTrait.SelectedValue)
        z.GroupId = CInt(cbGroup.SelectedValue)
        z.CategoryId = CInt(cbCategory.SelectedValue)
        z.Code = cbCurrency.Text
        z.Channel = CStr(cbCountry.SelectedValue)
        z.OwnerId = CStr(cbPayment.SelectedValue)
        z.Keyword = txtNameContains.Text
        z.Description = cbDocType.Text
        z.OnlyFlagged = chkAssignment.Checked
        ' If the options for the chosen type are empty, SelectedValue is Nothing and TemplateId
        ' becomes 0.
        z.TemplateId = CInt(cbPrintingScheme.SelectedValue)
        z.Position = cbPriority.SelectedIndex

        If EditMode Then
            z.Update(EditID)
        Else
            z.Insert()
        End If

        Me.Close()
    End Sub

    Private Sub EditBankAccountForm_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' Escape closes the form without saving anything.
        If (e.KeyCode = Keys.Escape) Then
            Me.Close()
        End If
    End Sub

    Private Sub cbPrintingScheme_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPrintingScheme.SelectedIndexChanged

    End Sub
End Class
End Namespace
