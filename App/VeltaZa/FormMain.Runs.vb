Imports System.ComponentModel

Namespace VeltaZa
''' <summary>
''' The run starters that this window's pieces (FormGlowny, oGlowne, MainForm, Form1) call, and the
''' bindings of their handlers to this window's controls.
''' </summary>
Partial Public Class FormMain

    ''' <summary>Sends all documents of the profile: the sender runs in bgSendNow.</summary>
    Private Sub WyslijWszystkie(ByVal sender As Object, ByVal e As EventArgs)
        Uruchom(bgSendNow, a.u.쭇쭶())
    End Sub

    ''' <summary>Sends the ticked documents, with the template chosen for this run where one is.</summary>
    Private Sub WyslijZaznaczone(ByVal sender As Object, ByVal e As EventArgs)
        If WybranyWzorzec IsNot Nothing Then TemplateOverride = WybranyWzorzec
        Uruchom(bgSendSelected, a.u.쭇쮢())
    End Sub

    ''' <summary>Sends the ticked documents to the address chosen in the e-mail prompt.</summary>
    Private Sub ZastosujWynik(ByVal sender As Object, ByVal e As EventArgs)
        EmailOverride = WynikEdycji
        WyslijZaznaczone(sender, e)
    End Sub

    ''' <summary>
    ''' Shows the progress window, whose Interrupt cancels the worker of that kind, and keeps this
    ''' window disabled until the worker's end enables it again.
    ''' </summary>
    Private Sub Uruchom(ByVal worker As BackgroundWorker, ByVal kind As String)
        If worker.IsBusy Then Exit Sub
        ProgressWindow = New ProgressForm With {.RunKind = kind}
        ProgressWindow.Show(Me)
        Enabled = False
        worker.RunWorkerAsync()
    End Sub

    Private Shared Function Nz(ByVal value As Object, ByVal ifNull As Object) As Object
        Return If(IsDBNull(value), ifNull, value)
    End Function

    Private Sub BindHandlers()
        cbPeriod.Items.AddRange({"Ostatnie 30 dni", "Ostatnie 7 dni", "Poprzedni miesiąc", "Poprzedni tydzień", "Bieżący miesiąc", "Bieżący tydzień"})
        ' The run split button, its menu and the grid's context menu
        AddHandler SplitButton1.Click, AddressOf WyslijWszystkie
        AddHandler menuRun.Click, AddressOf WyslijWszystkie
        AddHandler menuRunForSelected.Click, AddressOf WyslijWybrane
        AddHandler menuSendSelected.Click, AddressOf WyslijWybrane
        AddHandler menuSendToDesignetedEmail.Click, AddressOf EdytujDokument
        AddHandler menuTemplateSend.Click, AddressOf WyslijZWzorcem
        AddHandler menuTemplateEmailApp.Click, AddressOf GenerujPdfZWzorcem
        AddHandler menuTemplatePDF.Click, AddressOf DrukujZWzorcem
        AddHandler menuSaveSelectedToPDF.Click, AddressOf GenerujIWyslijPdf
        AddHandler menuSaveSelectedToEPP.Click, AddressOf EksportujWybrane
        AddHandler menuSaveSelectedToXML.Click, AddressOf menuSaveSelectedTo_Click
        AddHandler menuClearSave.Click, AddressOf CofnijWyslanie
        AddHandler menuIgnoreSave.Click, AddressOf CofnijStatus
        AddHandler menuClearEmail.Click, AddressOf CofnijRozrachunek
        AddHandler menuRefresh.Click, AddressOf OdswiezKlik
        AddHandler dgDokumentyContextStrip.Opening, AddressOf UstawDostepnoscWzorca
        AddHandler bgSendNow.DoWork, AddressOf bgwSendAll_DoWork
        AddHandler bgSendNow.ProgressChanged, AddressOf bgwSendAll_ProgressChanged
        AddHandler bgSendNow.RunWorkerCompleted, AddressOf bgwSendAll_RunWorkerCompleted
        AddHandler bgSendSelected.DoWork, AddressOf bgwSendSelected_DoWork
        AddHandler bgSendSelected.ProgressChanged, AddressOf bgwSendSelected_ProgressChanged
        AddHandler bgSendSelected.RunWorkerCompleted, AddressOf bgwSendSelected_RunWorkerCompleted
        ' The save-as split button and its menu
        AddHandler btnSaveAs.Click, AddressOf PokazMenu
        AddHandler menuitemSaveAsPDF.Click, AddressOf GenerujIWyslijPdf
        AddHandler menuitemSaveAsEPP.Click, AddressOf EksportujZaznaczone
        AddHandler menuitemSaveAsXML.Click, AddressOf menuSaveSelectedKsef
        ' The document grid and its filters
        AddHandler cbPeriod.SelectedIndexChanged, AddressOf cbOkres_SelectedIndexChanged
        AddHandler dtDokFilterFrom.ValueChanged, AddressOf DataOdFokus
        AddHandler dtDokFilterTo.ValueChanged, AddressOf DataDoFokus
        AddHandler dgDokumenty.Scroll, AddressOf dgvDokumenty_Scroll
        AddHandler dgDokumenty.ColumnHeaderMouseClick, AddressOf dgvDokumenty_ColumnHeaderMouseClick
        AddHandler dgDokumenty.CellBeginEdit, AddressOf dgvDokumenty_CellBeginEdit
        AddHandler dgDokumenty.SelectionChanged, AddressOf PokazLiczbeZaznaczonych
        AddHandler dgDokumenty.DataBindingComplete, AddressOf dgvTasks_DataBindingComplete
        ' The history tab and the log box
        AddHandler btnHistoryFilter.Click, AddressOf btnLogFilter_Click
        AddHandler btnHistoryRefresh.Click, AddressOf btnLogFilter_Click
        AddHandler btnHistoryExport.Click, AddressOf btnLogExport_Click
        AddHandler btnFlushHistory.Click, AddressOf btnLogClear_Click
        AddHandler datHistoryFrom.ValueChanged, AddressOf dtpLog_ValueChanged
        AddHandler datHistoryTo.ValueChanged, AddressOf dtpLog_ValueChanged
        AddHandler dgHistoria.SelectionChanged, AddressOf dgvLog_SelectionChanged
        AddHandler dgHistoria.DataBindingComplete, AddressOf dgvLog_DataBindingComplete
        AddHandler txtLogFile.TextChanged, AddressOf txtLog_TextChanged
        ' The settings menu
        AddHandler BazaDanychToolStripMenuItem.Click, AddressOf PokazUstawienia
        AddHandler ParametryPracyToolStripMenuItem.Click, AddressOf PokazParametry
        AddHandler SzablonyWiadomościToolStripMenuItem.Click, AddressOf PokazSzablony
        AddHandler UstawieniaEmailToolStripMenuItem.Click, AddressOf btnAccounts_Click
        AddHandler AboutToolStripMenuItem.Click, AddressOf PokazOProgramie
        ' The dialogs of the settings and help menus: print-template rules, licence, issue report
        AddHandler RegułyWzorcówWydrukówToolStripMenuItem.Click, Sub() Call New Rules.MessageRulesForm().ShowDialog()
        AddHandler LicencjaToolStripMenuItem.Click, Sub() Call New VeltaZa_Config.Form_Licencja().ShowDialog()
        AddHandler TematyPomocyToolStripMenuItem.Click, Sub() Call New VeltaZa_Config.WebsiteIssues().ShowDialog()
    End Sub
End Class
End Namespace
