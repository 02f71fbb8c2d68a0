' Declares the main window's fields: the controls behind its tabs, grids, filters, buttons and
' menus, a set of public state fields, and native console functions imported from kernel32.
' Controls declared WithEvents can have their event handlers bound by Handles clauses in other
' parts of this partial class, and reassigning such a field moves those handlers onto the new
' instance. The console imports let the form attach to another process's console, send it a
' control signal, and detach again. The Win32 rules for that call order are noted on the
' declarations.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports FontAwesome.Sharp

Namespace VeltaZa
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

    'Wymagane przez Projektanta Formularzy systemu Windows
    Private components As IContainer

    ''' <summary>
    ''' The tab pages below sit inside this control, so they only show once they have been added to
    ''' its TabPages collection.
    ''' </summary>
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents txtLogFile As TextBox
    ''' <summary>
    ''' Unlike its neighbours, this field is Private and not WithEvents, so no Handles clause can
    ''' bind to it; any handler must be attached with AddHandler.
    ''' </summary>
    Private cbColumns As CheckBox
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents NowyToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents IndexToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents toolStripSeparator5 As ToolStripSeparator
    Friend WithEvents AboutToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents TabPage5 As TabPage
    Friend WithEvents TabPage6 As TabPage
    Friend WithEvents dgHistoria As DataGridView
    Friend WithEvents lblNaleznosciCount As Label
    Friend WithEvents lblHistoryCount As Label
    Friend WithEvents lblProfile As Label
    Friend WithEvents LicencjaToolStripMenuItem As ToolStripMenuItem
    ''' <summary>
    ''' A BackgroundWorker runs DoWork on a thread-pool thread and raises ProgressChanged and
    ''' RunWorkerCompleted on the UI thread that started it. Controls on this form should therefore
    ''' be touched only from those two events, not from DoWork.
    ''' </summary>
    Friend WithEvents bgSendNow As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Calling RunWorkerAsync on this worker while it is already busy throws, so callers must check
    ''' IsBusy before starting another run.
    ''' </summary>
    Friend WithEvents bgSendSelected As System.ComponentModel.BackgroundWorker
    Friend WithEvents Panel As Panel
    Friend WithEvents Label17 As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Label18 As Label
    Friend WithEvents TematyPomocyToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents btnHistoryFilter As Button
    Friend WithEvents Label28 As Label
    Friend WithEvents datHistoryTo As DateTimePicker
    Friend WithEvents Label27 As Label
    Friend WithEvents datHistoryFrom As DateTimePicker
    Friend WithEvents Label26 As Label
    Friend WithEvents ToolTip1 As ToolTip
    ''' <summary>
    ''' This worker is separate from the sending workers, so an update check can run at the same
    ''' time as a send.
    ''' </summary>
    Friend WithEvents UpdateCheckWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents Label13 As Label
    Friend WithEvents dtDokFilterTo As DateTimePicker
    Friend WithEvents Label22 As Label
    Friend WithEvents dtDokFilterFrom As DateTimePicker
    Friend WithEvents Label29 As Label
    Friend WithEvents cbHistoryFilterType As PresentationControls.CheckBoxComboBox
    Friend WithEvents Label9 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label7 As Label
    ''' <summary>
    ''' This menu holds the send, save, ignore and clear commands that act on the rows selected in
    ''' the documents grid.
    ''' </summary>
    Friend WithEvents dgDokumentyContextStrip As ContextMenuStrip
    Friend WithEvents menuSendSelected As ToolStripMenuItem
    Friend WithEvents menuSaveSelectedToPDF As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents menuMarkAsIgnored As ToolStripMenuItem
    Friend WithEvents menuClearMark As ToolStripMenuItem
    Friend WithEvents AktualizacjaMenuItem As ToolStripMenuItem
    Friend WithEvents SplitButton1 As SplitButton.SplitButton
    ''' <summary>
    ''' This is the drop-down menu for the run split button. It offers a run over everything or a
    ''' run only for the selected documents.
    ''' </summary>
    Friend WithEvents btnRunContextMenu As ContextMenuStrip
    Friend WithEvents menuRun As ToolStripMenuItem
    Friend WithEvents menuRunForSelected As ToolStripMenuItem
    Friend WithEvents txtFilterDocument As TextBox
    Friend WithEvents Label30 As Label
    Friend WithEvents txtHistoryFilter As TextBox
    Friend WithEvents Label21 As Label
    Friend WithEvents UpdateCheck As Timer
    Friend WithEvents menuClearAll As ToolStripMenuItem
    Friend WithEvents menuClearEmail As ToolStripMenuItem
    Friend WithEvents menuClearFTP As ToolStripMenuItem
    Friend WithEvents menuClearSave As ToolStripMenuItem
    Friend WithEvents menuIgnoreAll As ToolStripMenuItem
    Friend WithEvents menuIgnoreEmail As ToolStripMenuItem
    Friend WithEvents menuIgnoreFTP As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents menuIgnoreSave As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents cbDokFilterType As PresentationControls.CheckBoxComboBox
    Friend WithEvents menuSendByDefaultMail As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents menuUseTemplateAnd As ToolStripMenuItem
    Friend WithEvents menuTemplateSend As ToolStripMenuItem
    Friend WithEvents menuTemplateEmailApp As ToolStripMenuItem
    Friend WithEvents menuTemplatePDF As ToolStripMenuItem
    Friend WithEvents menuSaveSelectedToEPP As ToolStripMenuItem
    Friend WithEvents PanelLog As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents PanelDokumenty As Panel
    Friend WithEvents Panel3 As Panel
    Friend WithEvents cbPeriod As ComboBox
    Friend WithEvents menuSendToDesignetedEmail As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
    Friend WithEvents menuRefresh As ToolStripMenuItem
    Friend WithEvents cbFilterStash As PresentationControls.CheckBoxComboBox
    Friend WithEvents menuListSettings As ToolStripMenuItem
    Friend WithEvents dgDokumenty As SortableGrid
    Friend WithEvents cbFilterTrait As PresentationControls.CheckBoxComboBox
    Friend WithEvents cbFilterGroup As PresentationControls.CheckBoxComboBox
    Friend WithEvents UstawieniaToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents BazaDanychToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ParametryPracyToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SzablonyWiadomościToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents UstawieniaEmailToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents HarmonogramToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RegułyWzorcówWydrukówToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ManagerProfiliToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ProfileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents btnRefreshSettlements As IconButton
    Friend WithEvents btnSettlementsExport As IconButton
    Friend WithEvents btnSaveAs As SplitButton.SplitButton
    ''' <summary>
    ''' The save-as split button uses this menu to choose an output format: PDF, EPP, CSV or XML.
    ''' </summary>
    Friend WithEvents btnSaveAsContextMenu As ContextMenuStrip
    Friend WithEvents menuitemSaveAsPDF As ToolStripMenuItem
    Friend WithEvents menuitemSaveAsEPP As ToolStripMenuItem
    Friend WithEvents menuitemSaveAsCSV As ToolStripMenuItem
    Friend WithEvents menuitemSaveAsXML As ToolStripMenuItem
    Friend WithEvents btnHistoryExport As IconButton
    Friend WithEvents btnFlushHistory As IconButton
    Friend WithEvents btnHistoryRefresh As IconButton
    Friend WithEvents btnDokFilter As IconButton
    Friend WithEvents btn_FlushLog As IconButton
    Friend WithEvents btnGetLog As IconButton
    ''' <summary>
    ''' The grid's columns are kept as named fields so that code can reach cells by column rather
    ''' than by index. Reordering the columns in the designer then does not change which data a
    ''' lookup reads.
    ''' </summary>
    Friend WithEvents Checked As DataGridViewCheckBoxColumn
    Friend WithEvents colId As DataGridViewTextBoxColumn
    Friend WithEvents colTyp As DataGridViewTextBoxColumn
    Friend WithEvents colData As DataGridViewTextBoxColumn
    Friend WithEvents colNumer As DataGridViewTextBoxColumn
    Friend WithEvents colKlient As DataGridViewTextBoxColumn
    Friend WithEvents colPlatnik As DataGridViewTextBoxColumn
    Friend WithEvents colOdbiorca As DataGridViewTextBoxColumn
    Friend WithEvents colCesja As DataGridViewCheckBoxColumn
    Friend WithEvents colEmail As DataGridViewTextBoxColumn
    Friend WithEvents colZgoda As DataGridViewCheckBoxColumn
    Friend WithEvents colTermin As DataGridViewTextBoxColumn
    Friend WithEvents colWartoscWaluta As DataGridViewTextBoxColumn
    Friend WithEvents colWartoscBruttoWaluta As DataGridViewTextBoxColumn
    Friend WithEvents colWaluta As DataGridViewTextBoxColumn
    Friend WithEvents colWartoscPLN As DataGridViewTextBoxColumn
    Friend WithEvents colWartoscBruttoPLN As DataGridViewTextBoxColumn
    Friend WithEvents colMAIL As DataGridViewTextBoxColumn
    Friend WithEvents colFTP As DataGridViewTextBoxColumn
    Friend WithEvents colPLIK As DataGridViewTextBoxColumn
    Friend WithEvents colDataMAIL As DataGridViewTextBoxColumn
    Friend WithEvents colDataFTP As DataGridViewTextBoxColumn
    Friend WithEvents colDataPlik As DataGridViewTextBoxColumn
    Friend WithEvents menuSaveSelectedTo As ToolStripMenuItem
    Friend WithEvents menuSaveSelectedToCSV As ToolStripMenuItem
    Friend WithEvents menuSaveSelectedToXML As ToolStripMenuItem
    Friend WithEvents UstawieniaFTPToolStripMenuItem As ToolStripMenuItem

#Region "Declares"
    ''' <summary>
    ''' The field is Public and Nothing until assigned, so other classes must check it before use.
    ''' </summary>
    Public ProgressWindow As ProgressForm

    'Text variables
    Public DataDigest As String
    ''' <summary>
    ''' In a Dictionary, Add with an existing key throws, while the indexer overwrites the value; a
    ''' lookup of a missing key throws KeyNotFoundException unless TryGetValue is used.
    ''' </summary>
    Public DataGroups As Dictionary(Of String, String)
    ''' <summary>
    ''' Keys here are Integer, so lookups must use the numeric identifier and not its text form.
    ''' </summary>
    Public DataCompanies As Dictionary(Of Integer, String)

    'Form internal critical variables
    Public ShownForms As Boolean
    ''' <summary>
    ''' All of these flags start as False and all of the strings start as Nothing when the form is
    ''' constructed. Code that reads them before they are set sees those defaults.
    ''' </summary>
    Public HasWeb As Boolean
    Public IsLocked As Boolean
    Public p_EmailData As String
    Public p_CRMData As String
    Public p_RaportVAT As String
    Public WepTrigger As Boolean
    Public InternalFlag As Boolean

    'Console handles
    <DllImport("kernel32.dll")>
    Private Shared Function GenerateConsoleCtrlEvent(sigevent As CtrlTypes, dwProcessGroupId As Integer) As Boolean
    End Function
    ''' <summary>
    ''' This call detaches the process from its current console; a process can be attached to at
    ''' most one console at a time.
    ''' </summary>
    <DllImport("kernel32.dll")>
    Private Shared Function FreeConsole() As Boolean
    End Function
    ''' <summary>
    ''' AttachConsole fails while the process already has a console, so FreeConsole has to come
    ''' before it when switching consoles.
    ''' </summary>
    <DllImport("kernel32.dll")>
    Private Shared Function AttachConsole(dwProcessId As Integer) As Boolean
    End Function
    ''' <summary>
    ''' If Add is True and the routine is Nothing, the calling process ignores Ctrl+C. If a real
    ''' delegate is passed, it must stay referenced from managed code for as long as it is
    ''' registered, or the garbage collector may free it while native code still calls it.
    ''' </summary>
    <DllImport("kernel32.dll")>
    Private Shared Function SetConsoleCtrlHandler(ByVal HandlerRoutine As HandlerRoutine, ByVal Add As Boolean) As Boolean
    End Function
#End Region

End Class
End Namespace
