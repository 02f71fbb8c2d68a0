Imports System.Math
Imports System.Net.NetworkInformation

Imports System.IO
Imports Microsoft.Win32.TaskScheduler
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Threading
Imports System.Security.Permissions

Namespace VeltaZa
Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pages are added as TabPage1, TabPage3, TabPage2, so the e-mail page is index 1 and the
    ''' ticket page is index 2. SelectedIndex 0 opens on the case list. The control's Name is
    ''' "tabMain".
    ''' </summary>
    Friend WithEvents MainTabCtrl As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents buAttachedFilesCaseTracker As FontAwesome.Sharp.IconButton
    Friend WithEvents psCrdOffice As PresentationControls.CheckBoxComboBox
    Friend WithEvents TecnnicalServiceComboBox As PresentationControls.CheckBoxComboBox
    Friend WithEvents cbMAG_stage As PresentationControls.CheckBoxComboBox
    ''' <summary>
    ''' Item order fixes SelectedIndex: 0 is "No GC" and 5 is "Approved (for Rebate)".
    ''' </summary>
    Friend WithEvents cbGC As System.Windows.Forms.ComboBox
    Friend WithEvents lblSavingCaseTracker As System.Windows.Forms.Label
    Friend WithEvents ccSource As PresentationControls.CheckBoxComboBox
    Friend WithEvents txtSfdcId As System.Windows.Forms.TextBox
    Friend WithEvents txtMasterCase As System.Windows.Forms.Label
    ''' <summary>
    ''' Design-time Names differ from field names. This Label is named "ccLocation", txtMasterCase
    ''' is "Label5", cbDecision is "Label3" and chkClosedCases is "IncludeClosedCases". Lookups by
    ''' Name must use those strings.
    ''' </summary>
    Friend WithEvents ccLocation As System.Windows.Forms.Label
    Friend WithEvents cbDecision As System.Windows.Forms.Label
    Friend WithEvents chkClosedCases As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    ''' <summary>
    ''' Its Name is "DTPDateTo", the same as DTPDateTo on the e-mail tab. lblCaseDateTo and
    ''' lblCaseDateFrom likewise share "Label7" and "Label19". A recursive Controls.Find by name
    ''' returns both controls.
    ''' </summary>
    Friend WithEvents dtpCaseDateTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblCaseDateTo As System.Windows.Forms.Label
    Friend WithEvents dtpCaseDateFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblCaseDateFrom As System.Windows.Forms.Label
    Friend WithEvents dgvCases As SortableGrid
    ''' <summary>
    ''' An unbound column (no DataPropertyName), held at 30 pixels and not resizable.
    ''' </summary>
    Friend WithEvents attachmentarray As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents tmpid As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clnDtOpen As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clnReportDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clnStatus As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clnCase As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clnLocation As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clnSalesPerson As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CaseAttachments As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents sfdcId As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' A check box column bound to "region" and also named "region", so Columns("region") finds it
    ''' and Columns("clnRegion") does not.
    ''' </summary>
    Friend WithEvents clnRegion As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents gcNum As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents status As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MAG_stage As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dateSort As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents decision As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clnExtraRight As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AttachmentCount As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clnExtra1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clnExtra2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clnExtraCenter1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clnExtraCenter2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clnExtraCenter3 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Opens cmsCaseTrackerReports as its drop-down. UploadCasetracker uses the same five state
    ''' images and opens cmsUploadCasetracker.
    ''' </summary>
    Friend WithEvents buGeneratePowerPointReport As SplitButton.SplitButton
    Friend WithEvents cmsCaseTrackerReports As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pptCaseTrackerNoPictures As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pptCaseTrackerAndPictures As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents xlsCaseTrackerSummary As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents xlsDailyCaptureReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RefreshCaseTracker As FontAwesome.Sharp.IconButton
    Friend WithEvents UpdateADP As FontAwesome.Sharp.IconButton
    Friend WithEvents UploadCasetracker As SplitButton.SplitButton
    Friend WithEvents cmsUploadCasetracker As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CITCustomerRedesign As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CitDentistRedesign As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents lblSearch As System.Windows.Forms.Label
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents DTPDateTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DTPDateFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label19 As System.Windows.Forms.Label
    ''' <summary>
    ''' Defines no columns here. Fill sizing spreads whatever columns it gets across the grid width,
    ''' and ReadOnly blocks cell edits.
    ''' </summary>
    Friend WithEvents dgvEmail As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Holds eight fixed office codes. psCrdOffice on the case tab gets no items here.
    ''' </summary>
    Friend WithEvents ccCrdOffice As PresentationControls.CheckBoxComboBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents SearchBack As FontAwesome.Sharp.IconButton
    Friend WithEvents SearchForward As FontAwesome.Sharp.IconButton
    Friend WithEvents buRefreshEmails As FontAwesome.Sharp.IconButton
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents IconBtnShowDetails As FontAwesome.Sharp.IconButton
    Friend WithEvents buRefresh As FontAwesome.Sharp.IconButton
    Friend WithEvents txtOpenCases As System.Windows.Forms.TextBox
    Friend WithEvents cmsLabelMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 添加标签ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 移除标签ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 全部取消选择ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiLabelOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UnreadCount As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 全部标为已读ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 全部标为未读ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 全部忽略ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiGroup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiGroupOption1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiGroupOption2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiGroupOption3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiFirstSet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiFirstSetDefault As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiFirstSetOption1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiFirstSetOption2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiFirstSetOption3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiSecondSet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiSecondSetDefault As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiSecondSetOption1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiSecondSetOption2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiSecondSetOption3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 在SFDC中搜索PONum上客户咨询ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 在SFDC中搜索PONum上客户投诉ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip2 As System.Windows.Forms.MenuStrip
    Friend WithEvents EmailsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewEmailToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SearchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetDecision As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiDecision1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiDecision2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiDecision3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiDecision4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiDecision5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiDecision6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiDecision7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SortToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IDToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SubjectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiSortOption1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiSortOption2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiSortOption3 As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Added to the form's Controls ahead of MainTabCtrl, so it draws above the tab strip it
    ''' overlaps (top at 122 against the tab control's 112).
    ''' </summary>
    Friend WithEvents lblMiniStatus As System.Windows.Forms.Label
    ''' <summary>
    ''' Progress reporting and cancellation are on for this worker and for
    ''' removeLabelToMultipleRows, so ProgressChanged and CancellationPending can be used.
    ''' </summary>
    Friend WithEvents addLabelToMultipleRows As System.ComponentModel.BackgroundWorker
    Friend WithEvents removeLabelToMultipleRows As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Starts at x = -14 and is 976 wide on a 950-wide client area, so the red banner runs past
    ''' both edges at the default size. Its left and right anchors stretch it with the form.
    ''' </summary>
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents lblCurrentSubstep As System.Windows.Forms.Label
    Friend WithEvents LblMainStatus As System.Windows.Forms.Label
    ''' <summary>
    ''' getOpenCases leaves WorkerReportsProgress and WorkerSupportsCancellation at False, so
    ''' calling ReportProgress or CancelAsync on it throws InvalidOperationException; the two label
    ''' workers enable both.
    ''' </summary>
    Friend WithEvents getOpenCases As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' An Interval of 5000 gives a Tick every 5 seconds once started. Enabled is not set here, so
    ''' it stays stopped until code starts it. As a Forms timer, its Tick runs on the UI thread.
    ''' </summary>
    Friend WithEvents tmrUpdate As System.Windows.Forms.Timer

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim CheckBoxProperties1 As PresentationControls.CheckBoxProperties = New PresentationControls.CheckBoxProperties()
        Dim CheckBoxProperties2 As PresentationControls.CheckBoxProperties = New PresentationControls.CheckBoxProperties()
        Dim CheckBoxProperties3 As PresentationControls.CheckBoxProperties = New PresentationControls.CheckBoxProperties()
        Dim CheckBoxProperties4 As PresentationControls.CheckBoxProperties = New PresentationControls.CheckBoxProperties()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim CheckBoxProperties5 As PresentationControls.CheckBoxProperties = New PresentationControls.CheckBoxProperties()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMain))
        Me.MainTabCtrl = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.buAttachedFilesCaseTracker = New FontAwesome.Sharp.IconButton()
        Me.psCrdOffice = New PresentationControls.CheckBoxComboBox()
        Me.TecnnicalServiceComboBox = New PresentationControls.CheckBoxComboBox()
        Me.cbMAG_stage = New PresentationControls.CheckBoxComboBox()
        Me.cbGC = New System.Windows.Forms.ComboBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.lblSavingCaseTracker = New System.Windows.Forms.Label()
        Me.ccSource = New PresentationControls.CheckBoxComboBox()
        Me.txtSfdcId = New System.Windows.Forms.TextBox()
        Me.txtMasterCase = New System.Windows.Forms.Label()
        Me.ccLocation = New System.Windows.Forms.Label()
        Me.cbDecision = New System.Windows.Forms.Label()
        Me.chkClosedCases = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.dtpCaseDateTo = New System.Windows.Forms.DateTimePicker()
        Me.lblCaseDateTo = New System.Windows.Forms.Label()
        Me.dtpCaseDateFrom = New System.Windows.Forms.DateTimePicker()
        Me.lblCaseDateFrom = New System.Windows.Forms.Label()
        Me.dgvCases = New SortableGrid()
        Me.attachmentarray = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.tmpid = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnDtOpen = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnReportDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnStatus = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnCase = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnLocation = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnSalesPerson = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CaseAttachments = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.sfdcId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnRegion = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.gcNum = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.status = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MAG_stage = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dateSort = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.decision = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnExtraRight = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AttachmentCount = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnExtra1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnExtra2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnExtraCenter1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnExtraCenter2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clnExtraCenter3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.buGeneratePowerPointReport = New SplitButton.SplitButton()
        Me.cmsCaseTrackerReports = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pptCaseTrackerNoPictures = New System.Windows.Forms.ToolStripMenuItem()
        Me.pptCaseTrackerAndPictures = New System.Windows.Forms.ToolStripMenuItem()
        Me.xlsCaseTrackerSummary = New System.Windows.Forms.ToolStripMenuItem()
        Me.xlsDailyCaptureReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.RefreshCaseTracker = New FontAwesome.Sharp.IconButton()
        Me.UpdateADP = New FontAwesome.Sharp.IconButton()
        Me.UploadCasetracker = New SplitButton.SplitButton()
        Me.cmsUploadCasetracker = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CITCustomerRedesign = New System.Windows.Forms.ToolStripMenuItem()
        Me.CitDentistRedesign = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.lblSearch = New System.Windows.Forms.Label()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.DTPDateTo = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DTPDateFrom = New System.Windows.Forms.DateTimePicker()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.dgvEmail = New System.Windows.Forms.DataGridView()
        Me.ccCrdOffice = New PresentationControls.CheckBoxComboBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SearchBack = New FontAwesome.Sharp.IconButton()
        Me.SearchForward = New FontAwesome.Sharp.IconButton()
        Me.buRefreshEmails = New FontAwesome.Sharp.IconButton()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.IconBtnShowDetails = New FontAwesome.Sharp.IconButton()
        Me.buRefresh = New FontAwesome.Sharp.IconButton()
        Me.txtOpenCases = New System.Windows.Forms.TextBox()
        Me.cmsLabelMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.添加标签ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.移除标签ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.全部取消选择ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiLabelOption = New System.Windows.Forms.ToolStripMenuItem()
        Me.UnreadCount = New System.Windows.Forms.ToolStripMenuItem()
        Me.全部标为已读ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.全部标为未读ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.全部忽略ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmiGroup = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiGroupOption1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiGroupOption2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiGroupOption3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmiFirstSet = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiFirstSetDefault = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmiFirstSetOption1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiFirstSetOption2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiFirstSetOption3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiSecondSet = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiSecondSetDefault = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmiSecondSetOption1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiSecondSetOption2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiSecondSetOption3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.在SFDC中搜索PONum上客户咨询ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.在SFDC中搜索PONum上客户投诉ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip2 = New System.Windows.Forms.MenuStrip()
        Me.EmailsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewEmailToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SearchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.SetDecision = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiDecision1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiDecision2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiDecision3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiDecision4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiDecision5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiDecision6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiDecision7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SortToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SubjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmiSortOption1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiSortOption2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiSortOption3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblMiniStatus = New System.Windows.Forms.Label()
        Me.addLabelToMultipleRows = New System.ComponentModel.BackgroundWorker()
        Me.removeLabelToMultipleRows = New System.ComponentModel.BackgroundWorker()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.lblCurrentSubstep = New System.Windows.Forms.Label()
        Me.LblMainStatus = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.getOpenCases = New System.ComponentModel.BackgroundWorker()
        Me.tmrUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.MainTabCtrl.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.dgvCases, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.cmsCaseTrackerReports.SuspendLayout()
        Me.cmsUploadCasetracker.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.dgvEmail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.cmsLabelMenu.SuspendLayout()
        Me.MenuStrip2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainTabCtrl
        '
        Me.MainTabCtrl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MainTabCtrl.Controls.Add(Me.TabPage1)
        Me.MainTabCtrl.Controls.Add(Me.TabPage3)
        Me.MainTabCtrl.Controls.Add(Me.TabPage2)
        Me.MainTabCtrl.ItemSize = New System.Drawing.Size(60, 30)
        Me.MainTabCtrl.Location = New System.Drawing.Point(12, 112)
        Me.MainTabCtrl.Name = "tabMain"
        Me.MainTabCtrl.Padding = New System.Drawing.Point(12, 3)
        Me.MainTabCtrl.SelectedIndex = 0
        Me.MainTabCtrl.Size = New System.Drawing.Size(929, 557)
        Me.MainTabCtrl.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.buAttachedFilesCaseTracker)
        Me.TabPage1.Controls.Add(Me.psCrdOffice)
        Me.TabPage1.Controls.Add(Me.TecnnicalServiceComboBox)
        Me.TabPage1.Controls.Add(Me.cbMAG_stage)
        Me.TabPage1.Controls.Add(Me.cbGC)
        Me.TabPage1.Controls.Add(Me.Panel3)
        Me.TabPage1.Controls.Add(Me.ccSource)
        Me.TabPage1.Controls.Add(Me.txtSfdcId)
        Me.TabPage1.Controls.Add(Me.txtMasterCase)
        Me.TabPage1.Controls.Add(Me.ccLocation)
        Me.TabPage1.Controls.Add(Me.cbDecision)
        Me.TabPage1.Controls.Add(Me.chkClosedCases)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.dtpCaseDateTo)
        Me.TabPage1.Controls.Add(Me.lblCaseDateTo)
        Me.TabPage1.Controls.Add(Me.dtpCaseDateFrom)
        Me.TabPage1.Controls.Add(Me.lblCaseDateFrom)
        Me.TabPage1.Controls.Add(Me.dgvCases)
        Me.TabPage1.Controls.Add(Me.Panel2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 34)
        Me.TabPage1.Name = "CaseTracker"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(921, 519)
        Me.TabPage1.TabIndex = 4
        Me.TabPage1.Text = "案件追踪"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'buAttachedFilesCaseTracker
        '
        Me.buAttachedFilesCaseTracker.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buAttachedFilesCaseTracker.IconChar = FontAwesome.Sharp.IconChar.Filter
        Me.buAttachedFilesCaseTracker.IconColor = System.Drawing.Color.Black
        Me.buAttachedFilesCaseTracker.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.buAttachedFilesCaseTracker.IconSize = 32
        Me.buAttachedFilesCaseTracker.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.buAttachedFilesCaseTracker.Location = New System.Drawing.Point(867, 6)
        Me.buAttachedFilesCaseTracker.Name = "buAttachedFilesCaseTracker"
        Me.buAttachedFilesCaseTracker.Size = New System.Drawing.Size(48, 48)
        Me.buAttachedFilesCaseTracker.TabIndex = 9
        Me.buAttachedFilesCaseTracker.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.buAttachedFilesCaseTracker, "Show attached files")
        Me.buAttachedFilesCaseTracker.UseVisualStyleBackColor = True
        '
        'psCrdOffice
        '
        CheckBoxProperties1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.psCrdOffice.CheckBoxProperties = CheckBoxProperties1
        Me.psCrdOffice.DisplayMemberSingleItem = ""
        Me.psCrdOffice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.psCrdOffice.FormattingEnabled = True
        Me.psCrdOffice.Location = New System.Drawing.Point(705, 7)
        Me.psCrdOffice.Name = "psCrdOffice"
        Me.psCrdOffice.Size = New System.Drawing.Size(148, 21)
        Me.psCrdOffice.TabIndex = 7
        '
        'TecnnicalServiceComboBox
        '
        CheckBoxProperties2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TecnnicalServiceComboBox.CheckBoxProperties = CheckBoxProperties2
        Me.TecnnicalServiceComboBox.DisplayMemberSingleItem = ""
        Me.TecnnicalServiceComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TecnnicalServiceComboBox.FormattingEnabled = True
        Me.TecnnicalServiceComboBox.Location = New System.Drawing.Point(501, 7)
        Me.TecnnicalServiceComboBox.Name = "TecnnicalServiceComboBox"
        Me.TecnnicalServiceComboBox.Size = New System.Drawing.Size(154, 21)
        Me.TecnnicalServiceComboBox.TabIndex = 6
        '
        'cbMAG_stage
        '
        CheckBoxProperties3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cbMAG_stage.CheckBoxProperties = CheckBoxProperties3
        Me.cbMAG_stage.DisplayMemberSingleItem = ""
        Me.cbMAG_stage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbMAG_stage.FormattingEnabled = True
        Me.cbMAG_stage.Location = New System.Drawing.Point(307, 33)
        Me.cbMAG_stage.Name = "cbMAG_stage"
        Me.cbMAG_stage.Size = New System.Drawing.Size(219, 21)
        Me.cbMAG_stage.TabIndex = 5
        '
        'cbGC
        '
        Me.cbGC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbGC.FormattingEnabled = True
        Me.cbGC.Items.AddRange(New Object() {"No GC", "Created", "Pending", "Complete", "Attached But Closed", "Approved (for Rebate)"})
        Me.cbGC.Location = New System.Drawing.Point(33, 33)
        Me.cbGC.Name = "cbGC"
        Me.cbGC.Size = New System.Drawing.Size(215, 21)
        Me.cbGC.TabIndex = 3
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel3.Controls.Add(Me.lblSavingCaseTracker)
        Me.Panel3.Location = New System.Drawing.Point(736, 467)
        Me.Panel3.Name = a.u.쮭쮒()
        Me.Panel3.Size = New System.Drawing.Size(178, 46)
        Me.Panel3.TabIndex = 41
        '
        'lblSavingCaseTracker
        '
        Me.lblSavingCaseTracker.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSavingCaseTracker.AutoEllipsis = True
        Me.lblSavingCaseTracker.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblSavingCaseTracker.Location = New System.Drawing.Point(3, 13)
        Me.lblSavingCaseTracker.Name = a.u.쮭쮦()
        Me.lblSavingCaseTracker.Size = New System.Drawing.Size(172, 20)
        Me.lblSavingCaseTracker.TabIndex = 9
        Me.lblSavingCaseTracker.Text = "Saving changes"
        Me.lblSavingCaseTracker.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ccSource
        '
        CheckBoxProperties4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ccSource.CheckBoxProperties = CheckBoxProperties4
        Me.ccSource.DisplayMemberSingleItem = ""
        Me.ccSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ccSource.FormattingEnabled = True
        Me.ccSource.Location = New System.Drawing.Point(285, 7)
        Me.ccSource.Name = a.u.쮭쮎()
        Me.ccSource.Size = New System.Drawing.Size(167, 21)
        Me.ccSource.TabIndex = 4
        '
        'txtSfdcId
        '
        Me.txtSfdcId.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSfdcId.Location = New System.Drawing.Point(561, 33)
        Me.txtSfdcId.Name = "txtSfdcId"
        Me.txtSfdcId.Size = New System.Drawing.Size(292, 20)
        Me.txtSfdcId.TabIndex = 8
        '
        'txtMasterCase
        '
        Me.txtMasterCase.AutoSize = True
        Me.txtMasterCase.Location = New System.Drawing.Point(532, 37)
        Me.txtMasterCase.Name = "Label5"
        Me.txtMasterCase.Size = New System.Drawing.Size(23, 13)
        Me.txtMasterCase.TabIndex = 36
        Me.txtMasterCase.Text = "Case"
        '
        'ccLocation
        '
        Me.ccLocation.AutoSize = True
        Me.ccLocation.Location = New System.Drawing.Point(459, 11)
        Me.ccLocation.Name = "ccLocation"
        Me.ccLocation.Size = New System.Drawing.Size(36, 13)
        Me.ccLocation.TabIndex = 34
        Me.ccLocation.Text = "Office"
        '
        'cbDecision
        '
        Me.cbDecision.AutoSize = True
        Me.cbDecision.Location = New System.Drawing.Point(661, 12)
        Me.cbDecision.Name = "Label3"
        Me.cbDecision.Size = New System.Drawing.Size(38, 13)
        Me.cbDecision.TabIndex = 32
        Me.cbDecision.Text = "Client"
        '
        'chkClosedCases
        '
        Me.chkClosedCases.AutoSize = True
        Me.chkClosedCases.Location = New System.Drawing.Point(251, 37)
        Me.chkClosedCases.Name = "IncludeClosedCases"
        Me.chkClosedCases.Size = New System.Drawing.Size(50, 13)
        Me.chkClosedCases.TabIndex = 30
        Me.chkClosedCases.Text = "Closed?"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(251, 11)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(28, 13)
        Me.Label6.TabIndex = 25
        Me.Label6.Text = "From"
        '
        'dtpCaseDateTo
        '
        Me.dtpCaseDateTo.CustomFormat = "MM/dd/yyyy"
        Me.dtpCaseDateTo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpCaseDateTo.Location = New System.Drawing.Point(152, 7)
        Me.dtpCaseDateTo.Name = "DTPDateTo"
        Me.dtpCaseDateTo.Size = New System.Drawing.Size(96, 20)
        Me.dtpCaseDateTo.TabIndex = 2
        '
        'lblCaseDateTo
        '
        Me.lblCaseDateTo.AutoSize = True
        Me.lblCaseDateTo.Location = New System.Drawing.Point(130, 10)
        Me.lblCaseDateTo.Name = "Label7"
        Me.lblCaseDateTo.Size = New System.Drawing.Size(21, 13)
        Me.lblCaseDateTo.TabIndex = 23
        Me.lblCaseDateTo.Text = "To "
        '
        'dtpCaseDateFrom
        '
        Me.dtpCaseDateFrom.CustomFormat = "MM/dd/yyyy"
        Me.dtpCaseDateFrom.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpCaseDateFrom.Location = New System.Drawing.Point(33, 7)
        Me.dtpCaseDateFrom.Name = "DTPDateFrom"
        Me.dtpCaseDateFrom.Size = New System.Drawing.Size(96, 20)
        Me.dtpCaseDateFrom.TabIndex = 1
        '
        'lblCaseDateFrom
        '
        Me.lblCaseDateFrom.AutoSize = True
        Me.lblCaseDateFrom.Location = New System.Drawing.Point(6, 10)
        Me.lblCaseDateFrom.Name = "Label19"
        Me.lblCaseDateFrom.Size = New System.Drawing.Size(21, 13)
        Me.lblCaseDateFrom.TabIndex = 21
        Me.lblCaseDateFrom.Text = "EN "
        '
        'dgvCases
        '
        Me.dgvCases.AllowUserToAddRows = False
        Me.dgvCases.AllowUserToDeleteRows = False
        Me.dgvCases.AllowUserToResizeRows = False
        Me.dgvCases.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvCases.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvCases.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvCases.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.attachmentarray, Me.tmpid, Me.clnDtOpen, Me.clnReportDate, Me.clnStatus, Me.clnCase, Me.clnLocation, Me.clnSalesPerson, Me.CaseAttachments, Me.sfdcId, Me.clnRegion, Me.gcNum, Me.status, Me.MAG_stage, Me.dateSort, Me.decision, Me.clnExtraRight, Me.AttachmentCount, Me.clnExtra1, Me.clnExtra2, Me.clnExtraCenter1, Me.clnExtraCenter2, Me.clnExtraCenter3})
        Me.dgvCases.Location = New System.Drawing.Point(6, 59)
        Me.dgvCases.Name = "dgvCases"
        Me.dgvCases.RowHeadersVisible = False
        Me.dgvCases.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvCases.Size = New System.Drawing.Size(909, 402)
        Me.dgvCases.SortColumn = Nothing
        Me.dgvCases.sortArrowDirection = System.ComponentModel.ListSortDirection.Ascending
        Me.dgvCases.StandardTab = True
        Me.dgvCases.TabIndex = 10
        '
        'attachmentarray
        '
        Me.attachmentarray.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.attachmentarray.FalseValue = ""
        Me.attachmentarray.HeaderText = "附件"
        Me.attachmentarray.IndeterminateValue = ""
        Me.attachmentarray.MinimumWidth = 30
        Me.attachmentarray.Name = "attachmentarray"
        Me.attachmentarray.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.attachmentarray.TrueValue = ""
        Me.attachmentarray.Width = 30
        '
        'tmpid
        '
        Me.tmpid.DataPropertyName = "tmpid"
        Me.tmpid.HeaderText = "tmpid"
        Me.tmpid.Name = "tmpid"
        Me.tmpid.Visible = False
        '
        'clnDtOpen
        '
        Me.clnDtOpen.DataPropertyName = "clnDtOpen"
        Me.clnDtOpen.HeaderText = "审核日期"
        Me.clnDtOpen.Name = "clnDtOpen"
        Me.clnDtOpen.Width = 88
        '
        'clnReportDate
        '
        Me.clnReportDate.DataPropertyName = "clnReportDate"
        Me.clnReportDate.HeaderText = "发生日期"
        Me.clnReportDate.Name = "clnReportDate"
        Me.clnReportDate.Width = 89
        '
        'clnStatus
        '
        Me.clnStatus.DataPropertyName = "clnStatus"
        Me.clnStatus.HeaderText = "状态"
        Me.clnStatus.Name = "clnStatus"
        Me.clnStatus.Width = 88
        '
        'clnCase
        '
        Me.clnCase.DataPropertyName = "clnCase"
        Me.clnCase.HeaderText = "案件"
        Me.clnCase.Name = "clnCase"
        Me.clnCase.Width = 88
        '
        'clnLocation
        '
        Me.clnLocation.DataPropertyName = "clnLocation"
        Me.clnLocation.HeaderText = "地点"
        Me.clnLocation.Name = "clnLocation"
        Me.clnLocation.Visible = False
        '
        'clnSalesPerson
        '
        Me.clnSalesPerson.DataPropertyName = "clnSalesPerson"
        Me.clnSalesPerson.HeaderText = "销售人员"
        Me.clnSalesPerson.Name = "clnSalesPerson"
        Me.clnSalesPerson.Visible = False
        '
        'CaseAttachments
        '
        Me.CaseAttachments.DataPropertyName = "Case Attachments"
        Me.CaseAttachments.HeaderText = "Attachments"
        Me.CaseAttachments.Name = "CaseAttachments"
        Me.CaseAttachments.Visible = False
        '
        'sfdcId
        '
        Me.sfdcId.DataPropertyName = "sfdcId"
        Me.sfdcId.HeaderText = "客户咨询"
        Me.sfdcId.Name = "sfdcId"
        Me.sfdcId.Width = 89
        '
        'clnRegion
        '
        Me.clnRegion.DataPropertyName = "region"
        Me.clnRegion.HeaderText = "客户投诉"
        Me.clnRegion.Name = "region"
        Me.clnRegion.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.clnRegion.Width = 88
        '
        'gcNum
        '
        Me.gcNum.DataPropertyName = "gcNum"
        Me.gcNum.HeaderText = "滞留时间"
        Me.gcNum.Name = "gcNum"
        Me.gcNum.Width = 88
        '
        'status
        '
        Me.status.DataPropertyName = "status"
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.status.DefaultCellStyle = DataGridViewCellStyle1
        Me.status.HeaderText = "月份"
        Me.status.Name = "status"
        Me.status.Visible = False
        '
        'MAG_stage
        '
        Me.MAG_stage.DataPropertyName = "MAG_stage"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.MAG_stage.DefaultCellStyle = DataGridViewCellStyle2
        Me.MAG_stage.HeaderText = "呆滞类别"
        Me.MAG_stage.Name = "MAG_stage"
        Me.MAG_stage.Visible = False
        '
        'dateSort
        '
        Me.dateSort.DataPropertyName = "dateSort"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.dateSort.DefaultCellStyle = DataGridViewCellStyle3
        Me.dateSort.HeaderText = "dateSort"
        Me.dateSort.Name = "dateSort"
        Me.dateSort.Visible = False
        '
        'decision
        '
        Me.decision.DataPropertyName = "decision"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.decision.DefaultCellStyle = DataGridViewCellStyle4
        Me.decision.HeaderText = "排序"
        Me.decision.Name = "decision"
        Me.decision.Visible = False
        '
        'clnExtraRight
        '
        Me.clnExtraRight.DataPropertyName = a.u.쮭쭬()
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.clnExtraRight.DefaultCellStyle = DataGridViewCellStyle5
        Me.clnExtraRight.HeaderText = a.u.쮭쮊()
        Me.clnExtraRight.Name = a.u.쮭쬽()
        Me.clnExtraRight.Visible = False
        '
        'AttachmentCount
        '
        Me.AttachmentCount.DataPropertyName = "AttachmentCount"
        Me.AttachmentCount.HeaderText = "客户"
        Me.AttachmentCount.Name = "AttachmentCount"
        Me.AttachmentCount.Width = 88
        '
        'clnExtra1
        '
        Me.clnExtra1.DataPropertyName = a.u.쮭쬸()
        Me.clnExtra1.HeaderText = a.u.쮭쬸()
        Me.clnExtra1.Name = a.u.쮭쭺()
        Me.clnExtra1.Width = 89
        '
        'clnExtra2
        '
        Me.clnExtra2.DataPropertyName = a.u.쮭쭃()
        Me.clnExtra2.HeaderText = a.u.쮭쭃()
        Me.clnExtra2.Name = a.u.쮭쭅()
        Me.clnExtra2.Width = 88
        '
        'clnExtraCenter1
        '
        Me.clnExtraCenter1.DataPropertyName = a.u.쮭쭤()
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.clnExtraCenter1.DefaultCellStyle = DataGridViewCellStyle6
        Me.clnExtraCenter1.HeaderText = a.u.쮭쭤()
        Me.clnExtraCenter1.Name = a.u.쮭쬿()
        Me.clnExtraCenter1.Visible = False
        '
        'clnExtraCenter2
        '
        Me.clnExtraCenter2.DataPropertyName = a.u.쮭쬷()
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.clnExtraCenter2.DefaultCellStyle = DataGridViewCellStyle7
        Me.clnExtraCenter2.HeaderText = a.u.쮭쬷()
        Me.clnExtraCenter2.Name = a.u.쮭쭻()
        Me.clnExtraCenter2.Visible = False
        '
        'clnExtraCenter3
        '
        Me.clnExtraCenter3.DataPropertyName = a.u.쮭쭖()
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.clnExtraCenter3.DefaultCellStyle = DataGridViewCellStyle8
        Me.clnExtraCenter3.HeaderText = a.u.쮭쭖()
        Me.clnExtraCenter3.Name = a.u.쮭쭦()
        Me.clnExtraCenter3.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.buGeneratePowerPointReport)
        Me.Panel2.Controls.Add(Me.RefreshCaseTracker)
        Me.Panel2.Controls.Add(Me.UpdateADP)
        Me.Panel2.Controls.Add(Me.UploadCasetracker)
        Me.Panel2.Location = New System.Drawing.Point(6, 467)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(649, 46)
        Me.Panel2.TabIndex = 38
        '
        'buGeneratePowerPointReport
        '
        Me.buGeneratePowerPointReport.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.buGeneratePowerPointReport.ClickedImage = a.u.쮭쮉()
        Me.buGeneratePowerPointReport.ContextMenuStrip = Me.cmsCaseTrackerReports
        Me.buGeneratePowerPointReport.DisabledImage = a.u.쮭쭳()
        Me.buGeneratePowerPointReport.FocusedImage = a.u.쮭쮡()
        Me.buGeneratePowerPointReport.HoverImage = a.u.쮭쭆()
        Me.buGeneratePowerPointReport.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.buGeneratePowerPointReport.ImageKey = "Presentation Save_32px.png"
        Me.buGeneratePowerPointReport.Location = New System.Drawing.Point(133, 5)
        Me.buGeneratePowerPointReport.Name = "buGeneratePowerPointReport"
        Me.buGeneratePowerPointReport.NormalImage = a.u.쮭쭐()
        Me.buGeneratePowerPointReport.Size = New System.Drawing.Size(127, 36)
        Me.buGeneratePowerPointReport.TabIndex = 12
        Me.buGeneratePowerPointReport.Text = "Report"
        Me.buGeneratePowerPointReport.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.buGeneratePowerPointReport.UseVisualStyleBackColor = True
        '
        'cmsCaseTrackerReports
        '
        Me.cmsCaseTrackerReports.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pptCaseTrackerNoPictures, Me.pptCaseTrackerAndPictures, Me.xlsCaseTrackerSummary, Me.xlsDailyCaptureReport})
        Me.cmsCaseTrackerReports.Name = "MenuPowerPointButton"
        Me.cmsCaseTrackerReports.Size = New System.Drawing.Size(99, 92)
        '
        'pptCaseTrackerNoPictures
        '
        Me.pptCaseTrackerNoPictures.Name = "pptCaseTrackerNoPictures"
        Me.pptCaseTrackerNoPictures.Size = New System.Drawing.Size(98, 22)
        Me.pptCaseTrackerNoPictures.Text = "PPT-NP"
        '
        'pptCaseTrackerAndPictures
        '
        Me.pptCaseTrackerAndPictures.Name = "pptCaseTrackerAndPictures"
        Me.pptCaseTrackerAndPictures.Size = New System.Drawing.Size(98, 22)
        Me.pptCaseTrackerAndPictures.Text = "PPT-P"
        '
        'xlsCaseTrackerSummary
        '
        Me.xlsCaseTrackerSummary.Name = "xlsCaseTrackerSummary"
        Me.xlsCaseTrackerSummary.Size = New System.Drawing.Size(98, 22)
        Me.xlsCaseTrackerSummary.Text = "EXCEL"
        '
        'xlsDailyCaptureReport
        '
        Me.xlsDailyCaptureReport.Name = "xlsDailyCaptureReport"
        Me.xlsDailyCaptureReport.Size = New System.Drawing.Size(98, 22)
        Me.xlsDailyCaptureReport.Text = "DCR"
        '
        'RefreshCaseTracker
        '
        Me.RefreshCaseTracker.IconChar = FontAwesome.Sharp.IconChar.FileExcel
        Me.RefreshCaseTracker.IconColor = System.Drawing.Color.Black
        Me.RefreshCaseTracker.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.RefreshCaseTracker.IconSize = 24
        Me.RefreshCaseTracker.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.RefreshCaseTracker.Location = New System.Drawing.Point(265, 5)
        Me.RefreshCaseTracker.Name = "RefreshCaseTracker"
        Me.RefreshCaseTracker.Size = New System.Drawing.Size(36, 36)
        Me.RefreshCaseTracker.TabIndex = 13
        Me.RefreshCaseTracker.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.RefreshCaseTracker, "Update")
        Me.RefreshCaseTracker.UseVisualStyleBackColor = True
        '
        'UpdateADP
        '
        Me.UpdateADP.IconChar = FontAwesome.Sharp.IconChar.RedoAlt
        Me.UpdateADP.IconColor = System.Drawing.Color.Black
        Me.UpdateADP.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.UpdateADP.IconSize = 32
        Me.UpdateADP.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.UpdateADP.Location = New System.Drawing.Point(306, 5)
        Me.UpdateADP.Name = "UpdateADP"
        Me.UpdateADP.Size = New System.Drawing.Size(36, 36)
        Me.UpdateADP.TabIndex = 14
        Me.UpdateADP.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.UpdateADP, "Open Folder")
        Me.UpdateADP.UseVisualStyleBackColor = True
        '
        'UploadCasetracker
        '
        Me.UploadCasetracker.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.UploadCasetracker.ClickedImage = a.u.쮭쮉()
        Me.UploadCasetracker.ContextMenuStrip = Me.cmsUploadCasetracker
        Me.UploadCasetracker.DisabledImage = a.u.쮭쭳()
        Me.UploadCasetracker.FocusedImage = a.u.쮭쮡()
        Me.UploadCasetracker.HoverImage = a.u.쮭쭆()
        Me.UploadCasetracker.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.UploadCasetracker.ImageKey = "Presentation Save_32px.png"
        Me.UploadCasetracker.Location = New System.Drawing.Point(0, 5)
        Me.UploadCasetracker.Name = "UploadCasetracker"
        Me.UploadCasetracker.NormalImage = a.u.쮭쭐()
        Me.UploadCasetracker.Size = New System.Drawing.Size(127, 36)
        Me.UploadCasetracker.TabIndex = 11
        Me.UploadCasetracker.Text = "Load File"
        Me.UploadCasetracker.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.UploadCasetracker.UseVisualStyleBackColor = True
        '
        'cmsUploadCasetracker
        '
        Me.cmsUploadCasetracker.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CITCustomerRedesign, Me.CitDentistRedesign})
        Me.cmsUploadCasetracker.Name = "cmsUploadCasetracker"
        Me.cmsUploadCasetracker.Size = New System.Drawing.Size(255, 48)
        '
        'CITCustomerRedesign
        '
        Me.CITCustomerRedesign.Name = "CITCustomerRedesign"
        Me.CITCustomerRedesign.Size = New System.Drawing.Size(254, 22)
        Me.CITCustomerRedesign.Text = "Customer Invoice Tool 1.0"
        '
        'CitDentistRedesign
        '
        Me.CitDentistRedesign.Name = "CitDentistRedesign"
        Me.CitDentistRedesign.Size = New System.Drawing.Size(254, 22)
        Me.CitDentistRedesign.Text = "Customer Invoice Tool 2.0"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.txtSearch)
        Me.TabPage3.Controls.Add(Me.lblSearch)
        Me.TabPage3.Controls.Add(Me.btnSearch)
        Me.TabPage3.Controls.Add(Me.Label10)
        Me.TabPage3.Controls.Add(Me.DTPDateTo)
        Me.TabPage3.Controls.Add(Me.Label2)
        Me.TabPage3.Controls.Add(Me.DTPDateFrom)
        Me.TabPage3.Controls.Add(Me.Label7)
        Me.TabPage3.Controls.Add(Me.Label19)
        Me.TabPage3.Controls.Add(Me.dgvEmail)
        Me.TabPage3.Controls.Add(Me.ccCrdOffice)
        Me.TabPage3.Controls.Add(Me.Panel1)
        Me.TabPage3.Location = New System.Drawing.Point(4, 34)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(921, 519)
        Me.TabPage3.TabIndex = 5
        Me.TabPage3.Text = "邮件管理"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'txtSearch
        '
        Me.txtSearch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearch.Location = New System.Drawing.Point(626, 6)
        Me.txtSearch.Name = a.u.쭪쭙()
        Me.txtSearch.Size = New System.Drawing.Size(225, 20)
        Me.txtSearch.TabIndex = 4
        '
        'lblSearch
        '
        Me.lblSearch.AutoSize = True
        Me.lblSearch.Location = New System.Drawing.Point(502, 9)
        Me.lblSearch.Name = a.u.쭙쬺()
        Me.lblSearch.Size = New System.Drawing.Size(118, 13)
        Me.lblSearch.TabIndex = 23
        Me.lblSearch.Text = a.u.쭪쭹()
        '
        'btnSearch
        '
        Me.btnSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSearch.Location = New System.Drawing.Point(857, 5)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(55, 23)
        Me.btnSearch.TabIndex = 5
        Me.btnSearch.Text = "Search"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(273, 9)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(28, 13)
        Me.Label10.TabIndex = 18
        Me.Label10.Text = "From"
        '
        'DTPDateTo
        '
        Me.DTPDateTo.CustomFormat = "MM/dd/yyyy"
        Me.DTPDateTo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DTPDateTo.Location = New System.Drawing.Point(169, 6)
        Me.DTPDateTo.Name = "DTPDateTo"
        Me.DTPDateTo.Size = New System.Drawing.Size(98, 20)
        Me.DTPDateTo.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(144, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(19, 13)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "To:"
        '
        'DTPDateFrom
        '
        Me.DTPDateFrom.CustomFormat = "MM/dd/yyyy"
        Me.DTPDateFrom.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DTPDateFrom.Location = New System.Drawing.Point(36, 5)
        Me.DTPDateFrom.Name = "DTPDateFrom"
        Me.DTPDateFrom.Size = New System.Drawing.Size(102, 20)
        Me.DTPDateFrom.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(9, 9)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(21, 13)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "EN "
        '
        'Label19
        '
        Me.Label19.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label19.Location = New System.Drawing.Point(812, 483)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(100, 20)
        Me.Label19.TabIndex = 11
        Me.Label19.Text = "Saving changes"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dgvEmail
        '
        Me.dgvEmail.AllowUserToAddRows = False
        Me.dgvEmail.AllowUserToDeleteRows = False
        Me.dgvEmail.AllowUserToResizeRows = False
        Me.dgvEmail.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvEmail.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvEmail.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvEmail.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEmail.Location = New System.Drawing.Point(6, 31)
        Me.dgvEmail.Name = "dgvEmail"
        Me.dgvEmail.ReadOnly = True
        Me.dgvEmail.RowHeadersVisible = False
        Me.dgvEmail.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvEmail.Size = New System.Drawing.Size(909, 430)
        Me.dgvEmail.StandardTab = True
        Me.dgvEmail.TabIndex = 6
        '
        'ccCrdOffice
        '
        CheckBoxProperties5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ccCrdOffice.CheckBoxProperties = CheckBoxProperties5
        Me.ccCrdOffice.DisplayMemberSingleItem = ""
        Me.ccCrdOffice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ccCrdOffice.Items.AddRange(New Object() {"GZ", "NJ", "BJ", "SZ", "SH", "TJ", "CD", "FZ"})
        Me.ccCrdOffice.Location = New System.Drawing.Point(305, 6)
        Me.ccCrdOffice.Name = "ccCrdOffice"
        Me.ccCrdOffice.Size = New System.Drawing.Size(185, 21)
        Me.ccCrdOffice.TabIndex = 3
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.SearchBack)
        Me.Panel1.Controls.Add(Me.SearchForward)
        Me.Panel1.Controls.Add(Me.buRefreshEmails)
        Me.Panel1.Location = New System.Drawing.Point(6, 467)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(540, 46)
        Me.Panel1.TabIndex = 24
        '
        'SearchBack
        '
        Me.SearchBack.IconChar = FontAwesome.Sharp.IconChar.FileExcel
        Me.SearchBack.IconColor = System.Drawing.Color.Black
        Me.SearchBack.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.SearchBack.IconSize = 24
        Me.SearchBack.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.SearchBack.Location = New System.Drawing.Point(0, 5)
        Me.SearchBack.Name = "SearchBack"
        Me.SearchBack.Size = New System.Drawing.Size(36, 36)
        Me.SearchBack.TabIndex = 7
        Me.SearchBack.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.SearchBack, "Search Backwards")
        Me.SearchBack.UseVisualStyleBackColor = True
        '
        'SearchForward
        '
        Me.SearchForward.IconChar = FontAwesome.Sharp.IconChar.TrashAlt
        Me.SearchForward.IconColor = System.Drawing.Color.Black
        Me.SearchForward.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.SearchForward.IconSize = 26
        Me.SearchForward.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.SearchForward.Location = New System.Drawing.Point(42, 5)
        Me.SearchForward.Name = "SearchForward"
        Me.SearchForward.Size = New System.Drawing.Size(36, 36)
        Me.SearchForward.TabIndex = 8
        Me.SearchForward.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.SearchForward, "Search")
        Me.SearchForward.UseVisualStyleBackColor = True
        '
        'buRefreshEmails
        '
        Me.buRefreshEmails.IconChar = FontAwesome.Sharp.IconChar.RedoAlt
        Me.buRefreshEmails.IconColor = System.Drawing.Color.Black
        Me.buRefreshEmails.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.buRefreshEmails.IconSize = 32
        Me.buRefreshEmails.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.buRefreshEmails.Location = New System.Drawing.Point(84, 5)
        Me.buRefreshEmails.Name = "buRefreshEmails"
        Me.buRefreshEmails.Size = New System.Drawing.Size(36, 36)
        Me.buRefreshEmails.TabIndex = 9
        Me.buRefreshEmails.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.buRefreshEmails, "Update")
        Me.buRefreshEmails.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Panel5)
        Me.TabPage2.Controls.Add(Me.txtOpenCases)
        Me.TabPage2.Location = New System.Drawing.Point(4, 34)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(921, 519)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "工单"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Panel5
        '
        Me.Panel5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel5.Controls.Add(Me.IconBtnShowDetails)
        Me.Panel5.Controls.Add(Me.buRefresh)
        Me.Panel5.Location = New System.Drawing.Point(6, 467)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(540, 46)
        Me.Panel5.TabIndex = 3
        '
        'IconBtnShowDetails
        '
        Me.IconBtnShowDetails.IconChar = FontAwesome.Sharp.IconChar.TrashAlt
        Me.IconBtnShowDetails.IconColor = System.Drawing.Color.Black
        Me.IconBtnShowDetails.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.IconBtnShowDetails.IconSize = 26
        Me.IconBtnShowDetails.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.IconBtnShowDetails.Location = New System.Drawing.Point(0, 5)
        Me.IconBtnShowDetails.Name = "IconBtnShowDetails"
        Me.IconBtnShowDetails.Size = New System.Drawing.Size(36, 36)
        Me.IconBtnShowDetails.TabIndex = 1
        Me.IconBtnShowDetails.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.IconBtnShowDetails, "ASC. Order")
        Me.IconBtnShowDetails.UseVisualStyleBackColor = True
        '
        'buRefresh
        '
        Me.buRefresh.IconChar = FontAwesome.Sharp.IconChar.RedoAlt
        Me.buRefresh.IconColor = System.Drawing.Color.Black
        Me.buRefresh.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.buRefresh.IconSize = 32
        Me.buRefresh.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.buRefresh.Location = New System.Drawing.Point(42, 5)
        Me.buRefresh.Name = "buRefresh"
        Me.buRefresh.Size = New System.Drawing.Size(36, 36)
        Me.buRefresh.TabIndex = 2
        Me.buRefresh.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.buRefresh, "Update")
        Me.buRefresh.UseVisualStyleBackColor = True
        '
        'txtOpenCases
        '
        Me.txtOpenCases.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOpenCases.Location = New System.Drawing.Point(6, 6)
        Me.txtOpenCases.Multiline = True
        Me.txtOpenCases.Name = "txtOpenCases"
        Me.txtOpenCases.ReadOnly = True
        Me.txtOpenCases.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtOpenCases.Size = New System.Drawing.Size(909, 455)
        Me.txtOpenCases.TabIndex = 0
        '
        'cmsLabelMenu
        '
        Me.cmsLabelMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.添加标签ToolStripMenuItem, Me.移除标签ToolStripMenuItem, Me.全部取消选择ToolStripMenuItem, Me.tsmiLabelOption, Me.UnreadCount, Me.ToolStripSeparator3, Me.tsmiGroup, Me.ToolStripSeparator4, Me.tsmiFirstSet, Me.tsmiSecondSet, Me.ToolStripSeparator2, Me.在SFDC中搜索PONum上客户咨询ToolStripMenuItem, Me.在SFDC中搜索PONum上客户投诉ToolStripMenuItem})
        Me.cmsLabelMenu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.cmsLabelMenu.Name = "cmsLabelMenu"
        Me.cmsLabelMenu.Size = New System.Drawing.Size(239, 242)
        '
        '添加标签ToolStripMenuItem
        '
        Me.添加标签ToolStripMenuItem.Name = "添加标签ToolStripMenuItem"
        Me.添加标签ToolStripMenuItem.Size = New System.Drawing.Size(238, 22)
        Me.添加标签ToolStripMenuItem.Text = "全部标记为紧急"
        '
        '移除标签ToolStripMenuItem
        '
        Me.移除标签ToolStripMenuItem.Name = "移除标签ToolStripMenuItem"
        Me.移除标签ToolStripMenuItem.Size = New System.Drawing.Size(238, 22)
        Me.移除标签ToolStripMenuItem.Text = "全部去除标记为紧急"
        '
        '全部取消选择ToolStripMenuItem
        '
        Me.全部取消选择ToolStripMenuItem.Name = "全部取消选择ToolStripMenuItem"
        Me.全部取消选择ToolStripMenuItem.Size = New System.Drawing.Size(238, 22)
        Me.全部取消选择ToolStripMenuItem.Text = "全部取消选择"
        '
        'tsmiLabelOption
        '
        Me.tsmiLabelOption.Name = a.u.쭪쭿()
        Me.tsmiLabelOption.Size = New System.Drawing.Size(238, 22)
        Me.tsmiLabelOption.Text = a.u.쭪쮵()
        '
        'UnreadCount
        '
        Me.UnreadCount.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.全部标为已读ToolStripMenuItem, Me.全部标为未读ToolStripMenuItem, Me.全部忽略ToolStripMenuItem})
        Me.UnreadCount.Name = "UnreadCount"
        Me.UnreadCount.Size = New System.Drawing.Size(238, 22)
        Me.UnreadCount.Text = "未读"
        '
        '全部标为已读ToolStripMenuItem
        '
        Me.全部标为已读ToolStripMenuItem.Name = "全部标为已读ToolStripMenuItem"
        Me.全部标为已读ToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me.全部标为已读ToolStripMenuItem.Text = "全部标为已读"
        '
        '全部标为未读ToolStripMenuItem
        '
        Me.全部标为未读ToolStripMenuItem.Name = "全部标为未读ToolStripMenuItem"
        Me.全部标为未读ToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me.全部标为未读ToolStripMenuItem.Text = "全部标为未读"
        '
        '全部忽略ToolStripMenuItem
        '
        Me.全部忽略ToolStripMenuItem.Name = "全部忽略ToolStripMenuItem"
        Me.全部忽略ToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me.全部忽略ToolStripMenuItem.Text = "全部忽略"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(235, 6)
        '
        'tsmiGroup
        '
        Me.tsmiGroup.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiGroupOption1, Me.tsmiGroupOption2, Me.tsmiGroupOption3})
        Me.tsmiGroup.Name = a.u.쭪쮄()
        Me.tsmiGroup.Size = New System.Drawing.Size(238, 22)
        Me.tsmiGroup.Text = a.u.쭪쮒()
        '
        'tsmiGroupOption1
        '
        Me.tsmiGroupOption1.Name = a.u.쭪쮦()
        Me.tsmiGroupOption1.Size = New System.Drawing.Size(234, 22)
        Me.tsmiGroupOption1.Text = a.u.쭪쭱()
        '
        'tsmiGroupOption2
        '
        Me.tsmiGroupOption2.Name = a.u.쭪쮎()
        Me.tsmiGroupOption2.Size = New System.Drawing.Size(234, 22)
        Me.tsmiGroupOption2.Text = a.u.쭪쮰()
        '
        'tsmiGroupOption3
        '
        Me.tsmiGroupOption3.Name = a.u.쭪쮂()
        Me.tsmiGroupOption3.Size = New System.Drawing.Size(234, 22)
        Me.tsmiGroupOption3.Text = a.u.쭪쭛()
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = a.u.쭪쭨()
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(235, 6)
        '
        'tsmiFirstSet
        '
        Me.tsmiFirstSet.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiFirstSetDefault, Me.ToolStripSeparator5, Me.tsmiFirstSetOption1, Me.tsmiFirstSetOption2, Me.tsmiFirstSetOption3})
        Me.tsmiFirstSet.Name = a.u.쭪쮩()
        Me.tsmiFirstSet.Size = New System.Drawing.Size(238, 22)
        Me.tsmiFirstSet.Text = a.u.쭪쮃()
        '
        'tsmiFirstSetDefault
        '
        Me.tsmiFirstSetDefault.Name = a.u.쭪쭧()
        Me.tsmiFirstSetDefault.Size = New System.Drawing.Size(125, 22)
        Me.tsmiFirstSetDefault.Text = a.u.쬹쭅()
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = a.u.쭪쭼()
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(122, 6)
        '
        'tsmiFirstSetOption1
        '
        Me.tsmiFirstSetOption1.Name = a.u.쭪쬾()
        Me.tsmiFirstSetOption1.Size = New System.Drawing.Size(125, 22)
        Me.tsmiFirstSetOption1.Text = a.u.쭪쮫()
        '
        'tsmiFirstSetOption2
        '
        Me.tsmiFirstSetOption2.Name = a.u.쭪쮔()
        Me.tsmiFirstSetOption2.Size = New System.Drawing.Size(125, 22)
        Me.tsmiFirstSetOption2.Text = a.u.쮭쬸()
        '
        'tsmiFirstSetOption3
        '
        Me.tsmiFirstSetOption3.Name = a.u.쭪쮚()
        Me.tsmiFirstSetOption3.Size = New System.Drawing.Size(125, 22)
        Me.tsmiFirstSetOption3.Text = a.u.쭪쮋()
        '
        'tsmiSecondSet
        '
        Me.tsmiSecondSet.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiSecondSetDefault, Me.ToolStripSeparator6, Me.tsmiSecondSetOption1, Me.tsmiSecondSetOption2, Me.tsmiSecondSetOption3})
        Me.tsmiSecondSet.Name = a.u.쭪쭏()
        Me.tsmiSecondSet.Size = New System.Drawing.Size(238, 22)
        Me.tsmiSecondSet.Text = a.u.쭪쭶()
        '
        'tsmiSecondSetDefault
        '
        Me.tsmiSecondSetDefault.Name = a.u.쭪쮜()
        Me.tsmiSecondSetDefault.Size = New System.Drawing.Size(125, 22)
        Me.tsmiSecondSetDefault.Text = a.u.쬹쭅()
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = a.u.쭪쭗()
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(122, 6)
        '
        'tsmiSecondSetOption1
        '
        Me.tsmiSecondSetOption1.Name = a.u.쭪쭌()
        Me.tsmiSecondSetOption1.Size = New System.Drawing.Size(125, 22)
        Me.tsmiSecondSetOption1.Text = a.u.쭪쮗()
        '
        'tsmiSecondSetOption2
        '
        Me.tsmiSecondSetOption2.Name = a.u.쭪쮢()
        Me.tsmiSecondSetOption2.Size = New System.Drawing.Size(125, 22)
        Me.tsmiSecondSetOption2.Text = a.u.쮭쬸()
        '
        'tsmiSecondSetOption3
        '
        Me.tsmiSecondSetOption3.Name = a.u.쭪쭽()
        Me.tsmiSecondSetOption3.Size = New System.Drawing.Size(125, 22)
        Me.tsmiSecondSetOption3.Text = a.u.쭪쮋()
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(235, 6)
        '
        '在SFDC中搜索PONum上客户咨询ToolStripMenuItem
        '
        Me.在SFDC中搜索PONum上客户咨询ToolStripMenuItem.Name = "在SFDC中搜索PONum上客户咨询ToolStripMenuItem"
        Me.在SFDC中搜索PONum上客户咨询ToolStripMenuItem.Size = New System.Drawing.Size(238, 22)
        Me.在SFDC中搜索PONum上客户咨询ToolStripMenuItem.Text = "在SFDC中搜索PONumber上客户咨询"
        '
        '在SFDC中搜索PONum上客户投诉ToolStripMenuItem
        '
        Me.在SFDC中搜索PONum上客户投诉ToolStripMenuItem.Name = "在SFDC中搜索PONum上客户投诉ToolStripMenuItem"
        Me.在SFDC中搜索PONum上客户投诉ToolStripMenuItem.Size = New System.Drawing.Size(238, 22)
        Me.在SFDC中搜索PONum上客户投诉ToolStripMenuItem.Text = "在SFDC中搜索PONumber上客户投诉"
        '
        'MenuStrip2
        '
        Me.MenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EmailsToolStripMenuItem, Me.SetDecision, Me.SortToolStripMenuItem})
        Me.MenuStrip2.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip2.Name = "MenuStrip2"
        Me.MenuStrip2.Size = New System.Drawing.Size(950, 24)
        Me.MenuStrip2.TabIndex = 1
        Me.MenuStrip2.Text = "MenuStrip2"
        '
        'EmailsToolStripMenuItem
        '
        Me.EmailsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewEmailToolStripMenuItem, Me.SearchToolStripMenuItem, Me.ToolStripSeparator1})
        Me.EmailsToolStripMenuItem.Name = "EmailsToolStripMenuItem"
        Me.EmailsToolStripMenuItem.Size = New System.Drawing.Size(53, 20)
        Me.EmailsToolStripMenuItem.Text = "邮件"
        '
        'NewEmailToolStripMenuItem
        '
        Me.NewEmailToolStripMenuItem.Name = "NewEmailToolStripMenuItem"
        Me.NewEmailToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.NewEmailToolStripMenuItem.Text = "新邮件"
        '
        'SearchToolStripMenuItem
        '
        Me.SearchToolStripMenuItem.Name = "SearchToolStripMenuItem"
        Me.SearchToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.SearchToolStripMenuItem.Text = "搜索"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "SearchBox"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(152, 6)
        '
        'SetDecision
        '
        Me.SetDecision.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiDecision1, Me.tsmiDecision2, Me.tsmiDecision3, Me.tsmiDecision4, Me.tsmiDecision5, Me.tsmiDecision6, Me.tsmiDecision7})
        Me.SetDecision.Name = a.u.쭪쮀()
        Me.SetDecision.Size = New System.Drawing.Size(76, 20)
        Me.SetDecision.Text = a.u.쭪쮁()
        '
        'tsmiDecision1
        '
        Me.tsmiDecision1.Name = a.u.쭪쮛()
        Me.tsmiDecision1.Size = New System.Drawing.Size(218, 22)
        Me.tsmiDecision1.Text = a.u.쭩()
        '
        'tsmiDecision2
        '
        Me.tsmiDecision2.Name = a.u.쭪쭕()
        Me.tsmiDecision2.Size = New System.Drawing.Size(218, 22)
        Me.tsmiDecision2.Text = a.u.쮣쮅()
        '
        'tsmiDecision3
        '
        Me.tsmiDecision3.Name = a.u.쭪쭭()
        Me.tsmiDecision3.Size = New System.Drawing.Size(218, 22)
        Me.tsmiDecision3.Text = a.u.쭪쭬()
        '
        'tsmiDecision4
        '
        Me.tsmiDecision4.Name = a.u.쭪쮊()
        Me.tsmiDecision4.Size = New System.Drawing.Size(218, 22)
        Me.tsmiDecision4.Text = a.u.쭡쬸()
        '
        'tsmiDecision5
        '
        Me.tsmiDecision5.Name = a.u.쭪쬽()
        Me.tsmiDecision5.Size = New System.Drawing.Size(218, 22)
        Me.tsmiDecision5.Text = a.u.쭡쭤()
        '
        'tsmiDecision6
        '
        Me.tsmiDecision6.Name = a.u.쭪쭞()
        Me.tsmiDecision6.Size = New System.Drawing.Size(218, 22)
        Me.tsmiDecision6.Text = a.u.쭡쮐()
        '
        'tsmiDecision7
        '
        Me.tsmiDecision7.Name = a.u.쭪쭝()
        Me.tsmiDecision7.Size = New System.Drawing.Size(218, 22)
        Me.tsmiDecision7.Text = a.u.쭪쬸()
        '
        'SortToolStripMenuItem
        '
        Me.SortToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IDToolStripMenuItem, Me.SubjectToolStripMenuItem, Me.ToolStripSeparator7, Me.tsmiSortOption1, Me.tsmiSortOption2, Me.tsmiSortOption3})
        Me.SortToolStripMenuItem.Name = "SortToolStripMenuItem"
        Me.SortToolStripMenuItem.Size = New System.Drawing.Size(57, 20)
        Me.SortToolStripMenuItem.Text = "Sort by"
        '
        'IDToolStripMenuItem
        '
        Me.IDToolStripMenuItem.Name = "IDToolStripMenuItem"
        Me.IDToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.IDToolStripMenuItem.Text = "ID"
        '
        'SubjectToolStripMenuItem
        '
        Me.SubjectToolStripMenuItem.Name = "SubjectToolStripMenuItem"
        Me.SubjectToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.SubjectToolStripMenuItem.Text = "New message in"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = a.u.쭪쬷()
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(182, 6)
        '
        'tsmiSortOption1
        '
        Me.tsmiSortOption1.Name = a.u.쭪쭻()
        Me.tsmiSortOption1.Size = New System.Drawing.Size(185, 22)
        Me.tsmiSortOption1.Text = a.u.쭙쭠()
        '
        'tsmiSortOption2
        '
        Me.tsmiSortOption2.Name = a.u.쭪쭖()
        Me.tsmiSortOption2.Size = New System.Drawing.Size(185, 22)
        Me.tsmiSortOption2.Text = a.u.쭙쭶()
        '
        'tsmiSortOption3
        '
        Me.tsmiSortOption3.Name = a.u.쭪쭦()
        Me.tsmiSortOption3.Size = New System.Drawing.Size(185, 22)
        Me.tsmiSortOption3.Text = a.u.쮱()
        '
        'lblMiniStatus
        '
        Me.lblMiniStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMiniStatus.Location = New System.Drawing.Point(734, 122)
        Me.lblMiniStatus.Name = a.u.쭪쮆()
        Me.lblMiniStatus.Size = New System.Drawing.Size(200, 13)
        Me.lblMiniStatus.TabIndex = 2
        Me.lblMiniStatus.Text = a.u.쭪쮉()
        Me.lblMiniStatus.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'addLabelToMultipleRows
        '
        Me.addLabelToMultipleRows.WorkerReportsProgress = True
        Me.addLabelToMultipleRows.WorkerSupportsCancellation = True
        '
        'removeLabelToMultipleRows
        '
        Me.removeLabelToMultipleRows.WorkerReportsProgress = True
        Me.removeLabelToMultipleRows.WorkerSupportsCancellation = True
        '
        'Panel4
        '
        Me.Panel4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel4.BackColor = System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(6, Byte), Integer), CType(CType(6, Byte), Integer))
        Me.Panel4.Controls.Add(Me.lblCurrentSubstep)
        Me.Panel4.Controls.Add(Me.LblMainStatus)
        Me.Panel4.Controls.Add(Me.PictureBox1)
        Me.Panel4.Location = New System.Drawing.Point(-14, 25)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(976, 78)
        Me.Panel4.TabIndex = 3
        '
        'lblCurrentSubstep
        '
        Me.lblCurrentSubstep.AutoSize = True
        Me.lblCurrentSubstep.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblCurrentSubstep.ForeColor = System.Drawing.Color.White
        Me.lblCurrentSubstep.Location = New System.Drawing.Point(97, 46)
        Me.lblCurrentSubstep.Name = "lblCurrentSubstep"
        Me.lblCurrentSubstep.Size = New System.Drawing.Size(386, 20)
        Me.lblCurrentSubstep.TabIndex = 2
        Me.lblCurrentSubstep.Text = "Current Substep: Preparation to upload outlook case to ticket tracker"
        '
        'LblMainStatus
        '
        Me.LblMainStatus.AutoSize = True
        Me.LblMainStatus.Font = New System.Drawing.Font("微軟正黑體", 27.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LblMainStatus.ForeColor = System.Drawing.Color.White
        Me.LblMainStatus.Location = New System.Drawing.Point(92, 3)
        Me.LblMainStatus.Name = "LblMainStatus"
        Me.LblMainStatus.Size = New System.Drawing.Size(165, 45)
        Me.LblMainStatus.TabIndex = 1
        Me.LblMainStatus.Text = "Case Tracker"
        '
        'PictureBox1
        '
        Me.PictureBox1.ErrorImage = Nothing
        Me.PictureBox1.Image = Global.VeltaZa.쭇.쮣()
        Me.PictureBox1.InitialImage = Nothing
        Me.PictureBox1.Location = New System.Drawing.Point(27, 10)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(60, 60)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'tmrUpdate
        '
        Me.tmrUpdate.Interval = 5000
        '
        'Main_Form
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(950, 681)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.lblMiniStatus)
        Me.Controls.Add(Me.MainTabCtrl)
        Me.Controls.Add(Me.MenuStrip2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip2
        Me.MinimumSize = New System.Drawing.Size(966, 720)
        Me.Name = "Main_Form"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "偏差管理系統"
        Me.MainTabCtrl.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        CType(Me.dgvCases, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.cmsCaseTrackerReports.ResumeLayout(False)
        Me.cmsUploadCasetracker.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.dgvEmail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.cmsLabelMenu.ResumeLayout(False)
        Me.MenuStrip2.ResumeLayout(False)
        Me.MenuStrip2.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region

End Class
End Namespace
