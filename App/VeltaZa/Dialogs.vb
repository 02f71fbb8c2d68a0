Namespace VeltaZa
''' <summary>The options: the profile's settings, one key and value a row, saved through the settings store.</summary>
Public Class OptionsForm
    Inherits Form
    Friend ReadOnly grid As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .RowHeadersVisible = False,
        .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
    Friend WithEvents btnSave As New Button With {.Text = NameOf(btnSave), .Dock = DockStyle.Bottom}

    Public Sub New()
        grid.Columns.Add(NameOf(AppCore.Settings), NameOf(AppCore.Settings))
        grid.Columns.Add(NameOf(KeyValuePair(Of String, String).Value), NameOf(KeyValuePair(Of String, String).Value))
        grid.Columns(0).ReadOnly = True
        For Each setting As KeyValuePair(Of String, String) In AppCore.Settings
            grid.Rows.Add(setting.Key, setting.Value)
        Next
        Controls.Add(grid)
        Controls.Add(btnSave)
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        For Each row As DataGridViewRow In grid.Rows
            AppCore.Settings(CStr(row.Cells(0).Value)) = If(CStr(row.Cells(1).Value), a.u.쮯())
        Next
        AppCore.Config.Save(False)
        DialogResult = DialogResult.OK
    End Sub
End Class

''' <summary>
''' The message templates: the definitions of Ustawienia with their descriptions, each one's value
''' and text, saved through Zapisz and given back the shipped template through Przywroc.
''' </summary>
Public Class TemplatesForm
    Inherits Form
    Friend WithEvents lstTemplates As New ListBox With {.Dock = DockStyle.Left, .Width = 220, .DisplayMember = NameOf(KeyValuePair(Of String, String).Value),
        .ValueMember = NameOf(KeyValuePair(Of String, String).Key)}
    Friend ReadOnly txtValue As New TextBox With {.Dock = DockStyle.Top}
    Friend ReadOnly txtText As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ScrollBars = ScrollBars.Both}
    Friend WithEvents btnSave As New Button With {.Text = NameOf(btnSave), .Dock = DockStyle.Bottom}
    Friend WithEvents btnRestore As New Button With {.Text = NameOf(btnRestore), .Dock = DockStyle.Bottom}

    Public Sub New()
        Controls.AddRange({txtText, txtValue, btnRestore, btnSave, lstTemplates})
        lstTemplates.DataSource = New BindingSource(Ustawienia.Opisy(), Nothing)
    End Sub

    Private Sub ShowTemplate() Handles lstTemplates.SelectedIndexChanged
        If lstTemplates.SelectedValue Is Nothing Then Exit Sub
        Dim template As Dictionary(Of String, String) = Ustawienia.Pobierz(CStr(lstTemplates.SelectedValue))
        txtValue.Text = template(a.u.쮤쭠())
        txtText.Text = template(a.u.쮤쭎())
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        If lstTemplates.SelectedValue IsNot Nothing Then Ustawienia.Zapisz(CStr(lstTemplates.SelectedValue), txtValue.Text, txtText.Text)
    End Sub

    Private Sub btnRestore_Click(sender As Object, e As EventArgs) Handles btnRestore.Click
        If lstTemplates.SelectedValue Is Nothing Then Exit Sub
        Ustawienia.Przywroc(CStr(lstTemplates.SelectedValue))
        ShowTemplate()
    End Sub
End Class

''' <summary>The log window: the last lines of the profile's log file.</summary>
Public Class oLogi
    Inherits Form
    Friend ReadOnly txtLog As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both}

    Public Sub New()
        txtLog.Text = CStr(AppCore.ReadLastLines(AppCore.Profiles.RunLogPath, 1000))
        Controls.Add(txtLog)
    End Sub
End Class

''' <summary>The history window: every run that the history store keeps.</summary>
Public Class oHistoria
    Inherits Form
    Friend ReadOnly grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}

    Public Sub New()
        grid.DataSource = Common.MailLog.Search(Data.SqlTypes.SqlDateTime.MinValue.Value, Data.SqlTypes.SqlDateTime.MaxValue.Value, a.u.쮯(), a.u.쮯())
        Controls.Add(grid)
    End Sub
End Class

''' <summary>The template chooser: the print templates of the document's type; Wzorzec is the chosen one's id.</summary>
Public Class FormWzorce
    Inherits Form
    Public Wzorzec As String
    Friend ReadOnly lstWzorce As New ListBox With {.Dock = DockStyle.Fill, .DisplayMember = NameOf(KeyValuePair(Of Integer, String).Value),
        .ValueMember = NameOf(KeyValuePair(Of Integer, String).Key)}
    Friend WithEvents btnOK As New Button With {.Text = NameOf(btnOK), .Dock = DockStyle.Bottom}

    Public Sub New(ByVal typ As String)
        Dim templates As Dictionary(Of Integer, String) = Rules.MessageRule.GetOptions(typ)
        If templates.Count > 0 Then lstWzorce.DataSource = New BindingSource(templates, Nothing)
        Controls.Add(lstWzorce)
        Controls.Add(btnOK)
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If lstWzorce.SelectedValue Is Nothing Then Exit Sub
        Wzorzec = CStr(lstWzorce.SelectedValue)
        DialogResult = DialogResult.OK
    End Sub
End Class

''' <summary>The entries of one of the window's filters, as the window has loaded them.</summary>
Public Class FilterEntriesForm
    Inherits Form
    Friend ReadOnly lstEntries As New ListBox With {.Dock = DockStyle.Fill}

    Public Sub New(ByVal filter As PresentationControls.CheckBoxComboBox)
        For Each entry As CheckBox In filter.CheckBoxItems
            lstEntries.Items.Add(entry.Text)
        Next
        Controls.Add(lstEntries)
    End Sub
End Class

''' <summary>The contractors: the entries of the contractor filter.</summary>
Public Class oKontakty
    Inherits FilterEntriesForm
    Public Sub New()
        MyBase.New(My.Forms.FormMain.cbFilterGroup)
    End Sub
End Class

''' <summary>The groups: the entries of the category filter.</summary>
Public Class oGrupy
    Inherits FilterEntriesForm
    Public Sub New()
        MyBase.New(My.Forms.FormMain.cbFilterTrait)
    End Sub
End Class
End Namespace
