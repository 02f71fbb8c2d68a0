Imports System.ComponentModel

Namespace VeltaZa
''' <summary>
''' The document window of FormMain.Fields.vb, which has no designer: the document grid and its
''' filters, the history grid, the log box, the menus and the workers. The window that
''' InitializeComponent (FormMain.Designer.vb) builds stays under it.
''' </summary>
Partial Public Class FormMain

    ''' <summary>The document grid's columns, as the column chooser lists them.</summary>
    Public ColumnSelection As PresentationControls.ListSelectionWrapper(Of IColumn)

    ''' <summary>
    ''' InitializeComponent runs first because InitializeDocumentWindow changes Panel4 and
    ''' MenuStrip2 and adds to components when it already exists. Reversing the two calls would
    ''' leave those fields unset when they are first used.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        InitializeDocumentWindow()
    End Sub

    ''' <summary>
    ''' Builds a captioned menu item whose drop-down holds the children in argument order. With no
    ''' children the ParamArray is an empty array, so the item gets no drop-down entries. It is used
    ''' for every nested menu below: Profile, Settings, Help, the template submenu, save-to,
    ''' mark-ignored and clear-mark.
    ''' </summary>
    Private Function Item(text As String, ParamArray children As ToolStripItem()) As ToolStripMenuItem
        Dim menuItem As New ToolStripMenuItem(text)
        menuItem.DropDownItems.AddRange(children)
        Return menuItem
    End Function

    ''' <summary>
    ''' The panel docks to the top and lays the controls out left to right in argument order.
    ''' AutoSize with GrowAndShrink makes its height follow its contents, so the row grows when the
    ''' flow wraps and shrinks back when it does not.
    ''' </summary>
    Private Function Row(ParamArray controls As Control()) As FlowLayoutPanel
        Dim panel As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink}
        panel.Controls.AddRange(controls)
        Return panel
    End Function

    ''' <summary>
    ''' Sets up the same label it is given and returns it, so it can sit inline in a Row argument
    ''' list. The 7-pixel top margin is the one given to lblNaleznosciCount, lblHistoryCount and
    ''' lblProfile, so every caption in a row sits at the same height.
    ''' </summary>
    Private Function Caption(label As Label, text As String) As Label
        label.Text = text
        label.AutoSize = True
        label.Margin = New Padding(3, 7, 0, 0)
        Return label
    End Function

    ''' <summary>
    ''' Each control is assigned before anything refers to it. Order of work: menus, the document
    ''' grid, the filter row, three tabs, the form's docking order, then the handlers. AddHandler on
    ''' a field that is still Nothing throws NullReferenceException.
    ''' </summary>
    Private Sub InitializeDocumentWindow()
        ' The ToolTip, Timer and ContextMenuStrips below register with components, so they are
        ' disposed along with the form.
        If components Is Nothing Then components = New Container()
        ToolTip1 = New ToolTip(components)
        ' Both send workers can report progress and be cancelled. Without
        ' WorkerSupportsCancellation, the CancelAsync behind the progress window's Interrupt would
        ' throw InvalidOperationException.
        bgSendNow = New BackgroundWorker With {.WorkerReportsProgress = True, .WorkerSupportsCancellation = True}
        bgSendSelected = New BackgroundWorker With {.WorkerReportsProgress = True, .WorkerSupportsCancellation = True}
        ' Neither flag is set, so calling ReportProgress or CancelAsync on this worker would throw
        ' InvalidOperationException.
        UpdateCheckWorker = New BackgroundWorker()
        ' The timer starts disabled, and nothing in this method enables it or attaches a Tick
        ' handler.
        UpdateCheck = New Timer(components)

        ' The menus
        NowyToolStripMenuItem = New ToolStripMenuItem(NameOf(NowyToolStripMenuItem))
        UsunToolStripMenuItem = New ToolStripMenuItem(NameOf(UsunToolStripMenuItem))
        ' Form_Load later adds one entry per profile after these two items.
        ProfileToolStripMenuItem = Item(NameOf(ProfileToolStripMenuItem), NowyToolStripMenuItem, UsunToolStripMenuItem)
        BazaDanychToolStripMenuItem = New ToolStripMenuItem(NameOf(BazaDanychToolStripMenuItem))
        ParametryPracyToolStripMenuItem = New ToolStripMenuItem(NameOf(ParametryPracyToolStripMenuItem))
        SzablonyWiadomościToolStripMenuItem = New ToolStripMenuItem(NameOf(SzablonyWiadomościToolStripMenuItem))
        UstawieniaEmailToolStripMenuItem = New ToolStripMenuItem(NameOf(UstawieniaEmailToolStripMenuItem))
        UstawieniaFTPToolStripMenuItem = New ToolStripMenuItem(NameOf(UstawieniaFTPToolStripMenuItem))
        HarmonogramToolStripMenuItem = New ToolStripMenuItem(NameOf(HarmonogramToolStripMenuItem))
        RegułyWzorcówWydrukówToolStripMenuItem = New ToolStripMenuItem(NameOf(RegułyWzorcówWydrukówToolStripMenuItem))
        ManagerProfiliToolStripMenuItem = New ToolStripMenuItem(NameOf(ManagerProfiliToolStripMenuItem))
        menuListSettings = New ToolStripMenuItem(NameOf(menuListSettings))
        UstawieniaToolStripMenuItem = Item(NameOf(UstawieniaToolStripMenuItem), BazaDanychToolStripMenuItem, ParametryPracyToolStripMenuItem,
            SzablonyWiadomościToolStripMenuItem, UstawieniaEmailToolStripMenuItem, UstawieniaFTPToolStripMenuItem, HarmonogramToolStripMenuItem,
            RegułyWzorcówWydrukówToolStripMenuItem, menuListSettings, ManagerProfiliToolStripMenuItem)
        TematyPomocyToolStripMenuItem = New ToolStripMenuItem(NameOf(TematyPomocyToolStripMenuItem))
        IndexToolStripMenuItem = New ToolStripMenuItem(NameOf(IndexToolStripMenuItem))
        toolStripSeparator5 = New ToolStripSeparator()
        LicencjaToolStripMenuItem = New ToolStripMenuItem(NameOf(LicencjaToolStripMenuItem))
        AktualizacjaMenuItem = New ToolStripMenuItem(NameOf(AktualizacjaMenuItem))
        ToolStripSeparator1 = New ToolStripSeparator()
        AboutToolStripMenuItem = New ToolStripMenuItem(NameOf(AboutToolStripMenuItem))
        HelpToolStripMenuItem = Item(NameOf(HelpToolStripMenuItem), TematyPomocyToolStripMenuItem, IndexToolStripMenuItem, toolStripSeparator5,
            LicencjaToolStripMenuItem, AktualizacjaMenuItem, ToolStripSeparator1, AboutToolStripMenuItem)
        MenuStrip1 = New MenuStrip()
        ' Top-level order on the strip is Profile, Settings, Help.
        MenuStrip1.Items.AddRange({ProfileToolStripMenuItem, UstawieniaToolStripMenuItem, HelpToolStripMenuItem})

        ' The document grid, its columns and its context menu
        dgDokumenty = New SortableGrid With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
            .AutoGenerateColumns = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, .RowHeadersVisible = False}
        ' Has no DataPropertyName, so the ticks are held in the grid's cells and not in the bound
        ' data. It is not read-only, so the user can tick it.
        Checked = New DataGridViewCheckBoxColumn With {.Name = NameOf(Checked)}
        ' Like colZgoda, this column shows a bound flag that the user cannot change.
        colCesja = New DataGridViewCheckBoxColumn With {.Name = NameOf(colCesja), .DataPropertyName = NameOf(colCesja), .HeaderText = NameOf(colCesja), .ReadOnly = True}
        colZgoda = New DataGridViewCheckBoxColumn With {.Name = NameOf(colZgoda), .DataPropertyName = NameOf(colZgoda), .HeaderText = NameOf(colZgoda), .ReadOnly = True}
        colId = TextColumn(NameOf(colId)) : colTyp = TextColumn(NameOf(colTyp)) : colData = TextColumn(NameOf(colData))
        colNumer = TextColumn(NameOf(colNumer)) : colKlient = TextColumn(NameOf(colKlient)) : colPlatnik = TextColumn(NameOf(colPlatnik))
        colOdbiorca = TextColumn(NameOf(colOdbiorca)) : colEmail = TextColumn(NameOf(colEmail)) : colTermin = TextColumn(NameOf(colTermin))
        colWartoscWaluta = TextColumn(NameOf(colWartoscWaluta)) : colWartoscBruttoWaluta = TextColumn(NameOf(colWartoscBruttoWaluta))
        colWaluta = TextColumn(NameOf(colWaluta)) : colWartoscPLN = TextColumn(NameOf(colWartoscPLN)) : colWartoscBruttoPLN = TextColumn(NameOf(colWartoscBruttoPLN))
        colMAIL = TextColumn(NameOf(colMAIL)) : colFTP = TextColumn(NameOf(colFTP)) : colPLIK = TextColumn(NameOf(colPLIK))
        colDataMAIL = TextColumn(NameOf(colDataMAIL)) : colDataFTP = TextColumn(NameOf(colDataFTP)) : colDataPlik = TextColumn(NameOf(colDataPlik))
        ' With this line, Checked and colEmail are the only columns the user can edit. CellEndEdit
        ' and CellValidated, bound further on, deal with the edited value.
        colEmail.ReadOnly = False
        ' Column indexes come from this order: Checked is 0, colId is 1, colTyp is 2, and so on to
        ' colDataPlik at 22. That is 23 columns. Inserting or moving a column here shifts every
        ' later index.
        dgDokumenty.Columns.AddRange({Checked, colId, colTyp, colData, colNumer, colKlient, colPlatnik, colOdbiorca, colCesja, colEmail, colZgoda,
            colTermin, colWartoscWaluta, colWartoscBruttoWaluta, colWaluta, colWartoscPLN, colWartoscBruttoPLN, colMAIL, colFTP, colPLIK,
            colDataMAIL, colDataFTP, colDataPlik})
        For Each column As DataGridViewColumn In dgDokumenty.Columns
            ' Indexes 0 and 1 (Checked and colId) are left out, so the chooser lists 21 columns,
            ' colTyp to colDataPlik. Each entry stores the grid index it came from. Entries are
            ' appended to AppCore.DocumentGridColumns without clearing it first.
            If column.Index >= 2 Then AppCore.DocumentGridColumns.Add(New Column(column.Index, column.HeaderText))
        Next
        ' The chooser shows each entry by its Name property.
        ColumnSelection = New PresentationControls.ListSelectionWrapper(Of IColumn)(AppCore.DocumentGridColumns, NameOf(IColumn.Name))
        For Each choice As PresentationControls.ObjectSelectionWrapper(Of IColumn) In ColumnSelection
            ' choice.Item.Id is used directly as a grid column index, which assumes it is the
            ' index passed in above. A new column's Visible defaults to True, so at this point
            ' every choice starts ticked.
            choice.Selected = dgDokumenty.Columns(choice.Item.Id).Visible
        Next

        menuSendSelected = New ToolStripMenuItem(NameOf(menuSendSelected))
        menuSendToDesignetedEmail = New ToolStripMenuItem(NameOf(menuSendToDesignetedEmail))
        menuSendByDefaultMail = New ToolStripMenuItem(NameOf(menuSendByDefaultMail))
        menuTemplateSend = New ToolStripMenuItem(NameOf(menuTemplateSend))
        menuTemplateEmailApp = New ToolStripMenuItem(NameOf(menuTemplateEmailApp))
        menuTemplatePDF = New ToolStripMenuItem(NameOf(menuTemplatePDF))
        ' Builds the template submenu with its three actions. BindHandlers binds each one to its
        ' own handler.
        menuUseTemplateAnd = Item(NameOf(menuUseTemplateAnd), menuTemplateSend, menuTemplateEmailApp, menuTemplatePDF)
        menuSaveSelectedToPDF = New ToolStripMenuItem(NameOf(menuSaveSelectedToPDF))
        menuSaveSelectedToEPP = New ToolStripMenuItem(NameOf(menuSaveSelectedToEPP))
        menuSaveSelectedToCSV = New ToolStripMenuItem(NameOf(menuSaveSelectedToCSV))
        menuSaveSelectedToXML = New ToolStripMenuItem(NameOf(menuSaveSelectedToXML))
        menuSaveSelectedTo = Item(NameOf(menuSaveSelectedTo), menuSaveSelectedToPDF, menuSaveSelectedToEPP, menuSaveSelectedToCSV, menuSaveSelectedToXML)
        menuIgnoreAll = New ToolStripMenuItem(NameOf(menuIgnoreAll))
        menuIgnoreEmail = New ToolStripMenuItem(NameOf(menuIgnoreEmail))
        menuIgnoreFTP = New ToolStripMenuItem(NameOf(menuIgnoreFTP))
        menuIgnoreSave = New ToolStripMenuItem(NameOf(menuIgnoreSave))
        ToolStripSeparator4 = New ToolStripSeparator()
        menuMarkAsIgnored = Item(NameOf(menuMarkAsIgnored), menuIgnoreAll, ToolStripSeparator4, menuIgnoreEmail, menuIgnoreFTP, menuIgnoreSave)
        menuClearAll = New ToolStripMenuItem(NameOf(menuClearAll))
        menuClearEmail = New ToolStripMenuItem(NameOf(menuClearEmail))
        menuClearFTP = New ToolStripMenuItem(NameOf(menuClearFTP))
        menuClearSave = New ToolStripMenuItem(NameOf(menuClearSave))
        ToolStripSeparator3 = New ToolStripSeparator()
        menuClearMark = Item(NameOf(menuClearMark), menuClearAll, ToolStripSeparator3, menuClearEmail, menuClearFTP, menuClearSave)
        menuRefresh = New ToolStripMenuItem(NameOf(menuRefresh))
        ToolStripSeparator2 = New ToolStripSeparator()
        ToolStripSeparator6 = New ToolStripSeparator()
        ToolStripSeparator7 = New ToolStripSeparator()
        ' The grid's context menu. BindHandlers attaches an Opening handler that runs before it is
        ' shown.
        dgDokumentyContextStrip = New ContextMenuStrip(components)
        dgDokumentyContextStrip.Items.AddRange({menuSendSelected, menuSendToDesignetedEmail, menuSendByDefaultMail, ToolStripSeparator6,
            menuUseTemplateAnd, menuSaveSelectedTo, ToolStripSeparator2, menuMarkAsIgnored, menuClearMark, ToolStripSeparator7, menuRefresh})
        dgDokumenty.ContextMenuStrip = dgDokumentyContextStrip

        ' The document filters, the run and save-as buttons
        dtDokFilterFrom = New DateTimePicker With {.Format = DateTimePickerFormat.Short, .Width = 100}
        dtDokFilterTo = New DateTimePicker With {.Format = DateTimePickerFormat.Short, .Width = 100}
        ' DropDownList allows only listed entries. The list stays empty until BindHandlers adds
        ' the six period names.
        cbPeriod = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 120}
        cbDokFilterType = New PresentationControls.CheckBoxComboBox With {.Width = 140}
        cbFilterStash = New PresentationControls.CheckBoxComboBox With {.Width = 140}
        cbFilterTrait = New PresentationControls.CheckBoxComboBox With {.Width = 140}
        cbFilterGroup = New PresentationControls.CheckBoxComboBox With {.Width = 140}
        txtFilterDocument = New TextBox With {.Width = 140}
        btnDokFilter = New FontAwesome.Sharp.IconButton With {.Text = NameOf(btnDokFilter), .AutoSize = True}
        menuRun = New ToolStripMenuItem(NameOf(menuRun))
        menuRunForSelected = New ToolStripMenuItem(NameOf(menuRunForSelected))
        btnRunContextMenu = New ContextMenuStrip(components)
        btnRunContextMenu.Items.AddRange({menuRun, menuRunForSelected})
        ' In BindHandlers, a click on the button face and menuRun both go to WyslijWszystkie.
        ' menuRunForSelected goes to WyslijWybrane.
        SplitButton1 = New SplitButton.SplitButton With {.Text = NameOf(SplitButton1), .AutoSize = True, .ContextMenuStrip = btnRunContextMenu}
        menuitemSaveAsPDF = New ToolStripMenuItem(NameOf(menuitemSaveAsPDF))
        menuitemSaveAsEPP = New ToolStripMenuItem(NameOf(menuitemSaveAsEPP))
        menuitemSaveAsCSV = New ToolStripMenuItem(NameOf(menuitemSaveAsCSV))
        menuitemSaveAsXML = New ToolStripMenuItem(NameOf(menuitemSaveAsXML))
        btnSaveAsContextMenu = New ContextMenuStrip(components)
        btnSaveAsContextMenu.Items.AddRange({menuitemSaveAsPDF, menuitemSaveAsEPP, menuitemSaveAsCSV, menuitemSaveAsXML})
        btnSaveAs = New SplitButton.SplitButton With {.Text = NameOf(btnSaveAs), .AutoSize = True, .ContextMenuStrip = btnSaveAsContextMenu}
        btnSettlementsExport = New FontAwesome.Sharp.IconButton With {.Text = NameOf(btnSettlementsExport), .AutoSize = True}
        btnRefreshSettlements = New FontAwesome.Sharp.IconButton With {.Text = NameOf(btnRefreshSettlements), .AutoSize = True}
        lblNaleznosciCount = New Label With {.AutoSize = True, .Margin = New Padding(3, 7, 0, 0)}
        ' These labels are created bare; Caption gives them text and layout when the row is built.
        Label22 = New Label() : Label13 = New Label() : Label29 = New Label() : Label9 = New Label() : Label8 = New Label() : Label7 = New Label() : Label30 = New Label()
        ' Controls appear left to right in this order and wrap onto further lines when the window
        ' is narrower than the row.
        PanelDokumenty = Row(Caption(Label22, NameOf(dtDokFilterFrom)), dtDokFilterFrom, Caption(Label13, NameOf(dtDokFilterTo)), dtDokFilterTo,
            cbPeriod, Caption(Label29, NameOf(cbDokFilterType)), cbDokFilterType, Caption(Label9, NameOf(cbFilterStash)), cbFilterStash,
            Caption(Label8, NameOf(cbFilterTrait)), cbFilterTrait, Caption(Label7, NameOf(cbFilterGroup)), cbFilterGroup,
            Caption(Label30, NameOf(txtFilterDocument)), txtFilterDocument, btnDokFilter, SplitButton1, btnSaveAs, btnSettlementsExport,
            btnRefreshSettlements, lblNaleznosciCount)
        TabPage5 = New TabPage(NameOf(TabPage5))
        ' The grid is added before the panel. Docking is laid out from the back of the z-order, so
        ' the panel, added later, takes the top band first and the Fill grid takes what is left.
        ' Adding them the other way round would put the grid under the panel.
        TabPage5.Controls.Add(dgDokumenty)
        TabPage5.Controls.Add(PanelDokumenty)

        ' The history
        dgHistoria = New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .ReadOnly = True,
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, .RowHeadersVisible = False}
        datHistoryFrom = New DateTimePicker With {.Format = DateTimePickerFormat.Short, .Width = 100}
        datHistoryTo = New DateTimePicker With {.Format = DateTimePickerFormat.Short, .Width = 100}
        cbHistoryFilterType = New PresentationControls.CheckBoxComboBox With {.Width = 140}
        txtHistoryFilter = New TextBox With {.Width = 140}
        btnHistoryFilter = New Button With {.Text = NameOf(btnHistoryFilter), .AutoSize = True}
        ' BindHandlers sends this button and btnHistoryFilter to the same btnLogFilter_Click.
        btnHistoryRefresh = New FontAwesome.Sharp.IconButton With {.Text = NameOf(btnHistoryRefresh), .AutoSize = True}
        btnHistoryExport = New FontAwesome.Sharp.IconButton With {.Text = NameOf(btnHistoryExport), .AutoSize = True}
        btnFlushHistory = New FontAwesome.Sharp.IconButton With {.Text = NameOf(btnFlushHistory), .AutoSize = True}
        lblHistoryCount = New Label With {.AutoSize = True, .Margin = New Padding(3, 7, 0, 0)}
        Label26 = New Label() : Label27 = New Label() : Label28 = New Label() : Label21 = New Label()
        Panel3 = Row(Caption(Label26, NameOf(datHistoryFrom)), datHistoryFrom, Caption(Label27, NameOf(datHistoryTo)), datHistoryTo,
            Caption(Label28, NameOf(cbHistoryFilterType)), cbHistoryFilterType, Caption(Label21, NameOf(txtHistoryFilter)), txtHistoryFilter,
            btnHistoryFilter, btnHistoryRefresh, btnHistoryExport, btnFlushHistory, lblHistoryCount)
        TabPage6 = New TabPage(NameOf(TabPage6))
        ' Same order as the document tab: the Fill grid first, then the top panel, so the filters
        ' sit above the grid.
        TabPage6.Controls.Add(dgHistoria)
        TabPage6.Controls.Add(Panel3)

        ' The log
        txtLogFile = New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False}
        btnGetLog = New FontAwesome.Sharp.IconButton With {.Text = NameOf(btnGetLog), .AutoSize = True}
        btn_FlushLog = New FontAwesome.Sharp.IconButton With {.Text = NameOf(btn_FlushLog), .AutoSize = True}
        PanelLog = Row(btnGetLog, btn_FlushLog)
        TabPage2 = New TabPage(NameOf(TabPage2))
        ' The Fill text box is added before its button row so that the row docks at the top.
        TabPage2.Controls.Add(txtLogFile)
        TabPage2.Controls.Add(PanelLog)

        ' TabControl1 is added to the form before Panel2 and MenuStrip1. The menu, added last, is
        ' docked first at the very top, with Panel2 under it.
        TabControl1 = New TabControl With {.Dock = DockStyle.Fill}
        TabControl1.TabPages.AddRange({TabPage5, TabPage6, TabPage2})
        cbColumns = New CheckBox With {.AutoSize = True, .Text = NameOf(cbColumns)}
        lblProfile = New Label With {.AutoSize = True, .Margin = New Padding(3, 7, 0, 0)}
        Panel2 = Row(lblProfile, cbColumns)
        Controls.Add(TabControl1)
        Controls.Add(Panel2)
        Controls.Add(MenuStrip1)
        ' The designer's banner docks under the menu and above the profile row, which lies over
        ' the designer's own tabs. Its own menu, for which MenuStrip1 stands, stays out of sight.
        Panel4.Dock = DockStyle.Top
        ' Hiding MenuStrip2 leaves MenuStrip1 as the only visible menu.
        MenuStrip2.Visible = False
        ' Calling SendToBack on Panel4 and then on MenuStrip1 makes the menu the back-most
        ' control, so it docks first, at the very top, with the banner under it. Swapping the two
        ' calls would put the banner above the menu. BringToFront on TabControl1 last keeps the
        ' Fill control docked after all top-docked ones.
        Panel4.SendToBack()
        MenuStrip1.SendToBack()
        Panel2.BringToFront()
        TabControl1.BringToFront()
        ' Tells the form which menu strip is its main one, so that menu merging and Alt-key
        ' activation use MenuStrip1.
        MainMenuStrip = MenuStrip1

        ' The handlers of FormMain.Handlers.vb and Obieg_dokumentow.vb
        AddHandler btnGetLog.Click, AddressOf btnGetLog_Click
        AddHandler btn_FlushLog.Click, AddressOf btn_FlushLog_Click
        AddHandler NowyToolStripMenuItem.Click, AddressOf NowyToolStripMenuItem_Click
        AddHandler UsunToolStripMenuItem.Click, AddressOf UsunToolStripMenuItem_Click
        ' The filter button only rebuilds the list. The filter controls themselves have no handler
        ' here except cbPeriod and the two date pickers, which BindHandlers binds.
        AddHandler btnDokFilter.Click, AddressOf OdswiezListe
        AddHandler btnSettlementsExport.Click, AddressOf btnSettlementsExport_Click
        AddHandler dgDokumenty.CellContentClick, AddressOf dgDokumenty_CellContentClick
        AddHandler dgDokumenty.DataError, AddressOf dgDokumenty_DataError
        AddHandler dgDokumenty.CellEndEdit, AddressOf dgDokumenty_CellEndEdit
        AddHandler dgDokumenty.CellValidated, AddressOf dgDokumenty_CellValidated
        AddHandler menuitemSaveAsCSV.Click, AddressOf menuitemSaveAsCSV_Click
        ' The settings dialogs
        AddHandler UstawieniaFTPToolStripMenuItem.Click, Sub()
                                                             ' A form shown with ShowDialog is only hidden when
                                                             ' closed, so Using disposes it once the dialog
                                                             ' returns.
                                                             Using settings As New FtpSettingsForm()
                                                                 settings.ShowDialog()
                                                             End Using
                                                         End Sub
        AddHandler menuListSettings.Click, Sub()
                                               Using chooser As New FastSearchSettingsForm()
                                                   chooser.ShowDialog()
                                               End Using
                                           End Sub
        AddHandler ManagerProfiliToolStripMenuItem.Click, Sub()
                                                              Using manager As New ProfileManagerForm()
                                                                  manager.ShowDialog()
                                                              End Using
                                                          End Sub
        ' Runs last because it attaches handlers to controls created above, such as SplitButton1,
        ' cbPeriod and the workers. It also fills cbPeriod's items.
        BindHandlers()
    End Sub

    ''' <summary>
    ''' Every text column gets the same string as name, bound property and header, and is read-only.
    ''' Programmatic sort mode stops the grid from sorting on a header click, so sorting is left to
    ''' dgvDokumenty_ColumnHeaderMouseClick, bound in BindHandlers.
    ''' </summary>
    Private Function TextColumn(name As String) As DataGridViewTextBoxColumn
        Return New DataGridViewTextBoxColumn With {.Name = name, .DataPropertyName = name, .HeaderText = name, .ReadOnly = True,
            .SortMode = DataGridViewColumnSortMode.Programmatic}
    End Function

    ''' <summary>The profiles on disk in the profile menu, the current one checked, and the window loaded for it.</summary>
    Private Sub Form_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The config paths are created before any profile is set or listed.
        AppCore.Profiles.CreateConfigPaths()
        ' When no profile is current, one is set before the menu is built, so the Checked test
        ' below has a name to compare against.
        If AppCore.Profiles.ProfileName Is Nothing Then AppCore.Profiles.SetProfile(a.u.쭡쭰())
        For Each profileName As String In AppCore.Profiles.GetProfiles(False)
            ' Only an entry equal to the current profile name is ticked. If none matches, no entry
            ' is ticked.
            Dim menuItem As New ToolStripMenuItem(profileName) With {.Checked = profileName = AppCore.Profiles.ProfileName}
            ProfileToolStripMenuItem.DropDownItems.Add(menuItem)
            ' Every profile entry shares this handler, so the handler can tell them apart only by
            ' its sender.
            AddHandler menuItem.Click, AddressOf UserMapMenuItem_Click
        Next
        ' At startup both the profile's settings and the log box are loaded.
        LoadProfile(True, True)
    End Sub

    ''' <summary>
    ''' Loads the window for the current profile: with settings, the profile's settings, its name
    ''' and its default filter groups; with log, the log box.
    ''' </summary>
    Public Sub LoadProfile(ByVal settings As Boolean, ByVal log As Boolean)
        If settings Then
            ' Settings are loaded before the label and the default groups are set, so those two
            ' steps see the newly loaded profile.
            AppCore.Config.LoadSettings()
            lblProfile.Text = AppCore.Profiles.ProfileName
            SetDefaultGroups()
        End If
        ' Calls the log button's handler directly with Nothing for both arguments, so the handler
        ' must not rely on sender or e.
        If log Then btnGetLog_Click(Nothing, Nothing)
    End Sub
End Class
End Namespace
