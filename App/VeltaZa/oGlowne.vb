' Event handlers for the main document grid. They tick or select rows, set a date period, edit a
' selected entry, sort by a header, load more rows while scrolling, and export ticked documents to
' a file through COM automation objects. Column 0 of dgDokumenty holds the tick box and column 1
' the document identifier. Several handlers rewrite column 0 from the current selection and then
' call EksportujZaznaczone or ZastosujWynik, which work from those ticks. Filter and sort state
' lives in the form's controls and in AppCore.Settings, and OdswiezListe reloads the list after a
' change.
Imports System.Globalization
Imports System.Threading
Imports InsERT
Imports System.ComponentModel
Imports System.IO.Compression
Imports System.Runtime.InteropServices

Namespace VeltaZa
Partial Class FormMain

    ''' <summary>
    ''' Holds the EmailRecipient returned by the dialog in EdytujDokument, so ZastosujWynik can read
    ''' it after the ticks are set.
    ''' </summary>
    Public WynikEdycji As String
    ''' <summary>
    ''' True while a background load started from the scroll handler is running; while it is set,
    ''' the scroll handler starts no new thread.
    ''' </summary>
    Public TrwaLadowanie As Boolean
    ''' <summary>
    ''' Collects the identifiers of ticked rows and asks for a target file. It then gets an
    ''' application object, either through Zaloguj with the NavireoParameter of 찰.Glowny or through
    ''' gt.Uruchom with values from AppCore.Settings. It loads the matching documents and saves them
    ''' to the chosen path. On any exception it calls Zakoncz if an application object exists, then
    ''' shows and logs the message.
    ''' </summary>
    Private Sub EksportujZaznaczone(ByVal sender As Object, ByVal e As EventArgs)
        Dim gt As New InsERT.GT
        Dim aplikacja As Object
        Dim dodatki As InsERT.Dodatki
        Dim identyfikatory As New List(Of String)
        Dim sciezka As String = ""
        Try
            Dim dialog As SaveFileDialog
            For Each wiersz As DataGridViewRow In dgDokumenty.Rows
                Dim zaznaczenie As DataGridViewCheckBoxCell = CType(wiersz.Cells(0), DataGridViewCheckBoxCell)
                ' AndAlso short-circuits, so a cell whose Value is Nothing counts as unticked and
                ' is never compared to True.
                If zaznaczenie.Value IsNot Nothing AndAlso zaznaczenie.Value = True Then
                    identyfikatory.Add(wiersz.Cells(1).Value.ToString())
                End If
            Next
            ' With nothing ticked the method warns and stops before any dialog or COM object is
            ' created.
            If identyfikatory.Count = 0 Then
                MsgBox("", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
            dialog = New SaveFileDialog()
            dialog.InitialDirectory = AppCore.Settings("")
            dialog.Filter = ""
            If dialog.ShowDialog() = DialogResult.OK Then
                sciezka = dialog.FileName
            Else
                Exit Sub
            End If
            Me.Cursor = Cursors.WaitCursor
            gt = CType(CreateObject(""), InsERT.GT)
            dodatki = CType(CreateObject(""), InsERT.Dodatki)
            ' The first branch uses a ready parameter. The second fills Serwer, Baza, Uzytkownik
            ' and Operator from settings and passes both Haslo values through dodatki.Szyfruj
            ' before assigning them.
            If 찰.Glowny.NavireoParameter IsNot Nothing Then
                aplikacja = New InsERT.Navireo
                aplikacja.Zaloguj(찰.Glowny.NavireoParameter)
            Else
                If gt Is Nothing Then
                    MsgBox("", MsgBoxStyle.Exclamation)
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
                gt.Produkt = InsERT.ProduktEnum.gtaProduktSubiekt
                gt.Serwer = AppCore.Settings("")
                gt.Baza = AppCore.Settings("")
                gt.Autentykacja = InsERT.AutentykacjaEnum.gtaAutentykacjaMieszana
                gt.Uzytkownik = AppCore.Settings("")
                gt.UzytkownikHaslo = dodatki.Szyfruj(AppCore.Settings(""))
                gt.Operator = AppCore.Settings("")
                gt.OperatorHaslo = dodatki.Szyfruj(AppCore.Settings(""))
                aplikacja = gt.Uruchom(0, 6)
            End If
            aplikacja.Okno.Widoczne = False
            ' The identifiers of the ticked rows are joined into the first argument of
            ' WczytajDokumenty, and the returned collection is written straight to the chosen
            ' path.
            CType(aplikacja.SuDokumentyManager.WczytajDokumenty("" & String.Join("", identyfikatory) & "" & String.Join("", identyfikatory) & "", ""), InsERT.SuDokumentyKolekcja).ZapiszDoPliku(sciezka, False, "")
            ' Ticks are cleared only after the save returns, so an export that throws leaves the
            ' ticks in place.
            For Each wiersz As DataGridViewRow In dgDokumenty.Rows
                wiersz.Cells(0).Value = False
            Next
            ' Zakoncz runs and all references are dropped before GC.Collect, so this method holds
            ' nothing when the collection runs.
            aplikacja.Zakoncz()
            aplikacja = Nothing
            gt = Nothing
            dodatki = Nothing
            GC.Collect()
            Me.Cursor = Cursors.Default
            MsgBox("", MsgBoxStyle.Information)
        Catch ex As Exception
            ' aplikacja is still Nothing if the failure happens before it is assigned, so Zakoncz
            ' is only called on an object that exists.
            If aplikacja IsNot Nothing Then aplikacja.Zakoncz()
            Me.Cursor = Cursors.Default
            MsgBox("" & ex.Message, MsgBoxStyle.Exclamation)
            AppCore.WriteLog("" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the count of selected grid rows against DiskMessagesCount from the document store, for
    ''' example 3 / 250.
    ''' </summary>
    Private Sub PokazLiczbeZaznaczonych(ByVal sender As Object, ByVal e As EventArgs)
        Me.lblNaleznosciCount.Text = dgDokumenty.SelectedRows.Count & " / " & AppCore.DocumentStore.DiskMessagesCount
    End Sub

    ''' <summary>
    ''' Turns the row selection into ticks: all ticks are cleared, the selected rows are ticked, and
    ''' the export runs on them. Nothing happens when no row is selected.
    ''' </summary>
    Private Sub EksportujWybrane(ByVal sender As Object, ByVal e As EventArgs)
        If dgDokumenty.SelectedRows.Count > 0 Then
            For Each wiersz As DataGridViewRow In dgDokumenty.Rows
                wiersz.Cells(0).Value = False
            Next
            For Each wybrany As DataGridViewRow In dgDokumenty.SelectedRows
                wybrany.Cells(0).Value = True
            Next
            EksportujZaznaczone(sender, e)
        End If
    End Sub

    Private Sub OdswiezKlik(ByVal sender As Object, ByVal e As EventArgs)
        Me.OdswiezListe(sender, e)
    End Sub

    ''' <summary>
    ''' Editing a date by hand clears the period choice. The Focused test limits this to user edits,
    ''' because cbOkres_SelectedIndexChanged also sets these values from code.
    ''' </summary>
    Private Sub DataOdFokus(ByVal sender As Object, ByVal e As EventArgs)
        If Me.dtDokFilterFrom.Focused Then
            cbPeriod.SelectedIndex = -1
        End If
    End Sub

    Private Sub DataDoFokus(ByVal sender As Object, ByVal e As EventArgs)
        If Me.dtDokFilterTo.Focused Then
            cbPeriod.SelectedIndex = -1
        End If
    End Sub


    ''' <summary>
    ''' Sets the from and to dates for the chosen period: 0 is the last 30 days, 1 the last 7 days,
    ''' 2 the previous month, 3 the previous week, 4 the current month and 5 the current week. Weeks
    ''' start on Sunday, because DayOfWeek counts Sunday as 0.
    ''' </summary>
    Private Sub cbOkres_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Select Case cbPeriod.SelectedIndex
            Case 0
                Me.dtDokFilterFrom.Value = DateTime.Now.AddDays(-30)
                Me.dtDokFilterTo.Value = DateTime.Now
            Case 1
                Me.dtDokFilterFrom.Value = DateTime.Now.AddDays(-7)
                Me.dtDokFilterTo.Value = DateTime.Now
            Case 2
                ' Previous full month. For example, on 15 March this gives 1 February to the last
                ' day of February, because one month is added to the 1st and one day taken away.
                Dim poprzedniMiesiac As DateTime = DateTime.Now.AddMonths(-1)
                Me.dtDokFilterFrom.Value = New DateTime(poprzedniMiesiac.Year, poprzedniMiesiac.Month, 1)
                Me.dtDokFilterTo.Value = New DateTime(poprzedniMiesiac.Year, poprzedniMiesiac.Month, 1).AddMonths(+1).AddDays(-1)
            Case 3
                ' On a Wednesday DayOfWeek is 3, so this steps back to Sunday; 7 more days back
                ' gives the previous Sunday, and adding 6 ends on the Saturday.
                Dim poczatekTygodnia As DateTime = DateTime.Now.AddDays(-DateTime.Now.DayOfWeek)
                Dim poprzedniTydzien As DateTime = poczatekTygodnia.AddDays(-7)
                Me.dtDokFilterFrom.Value = poprzedniTydzien
                Me.dtDokFilterTo.Value = poprzedniTydzien.AddDays(6)
            Case 4
                Dim biezacyMiesiac As DateTime = DateTime.Now
                Me.dtDokFilterFrom.Value = New DateTime(biezacyMiesiac.Year, biezacyMiesiac.Month, 1)
                ' For a 30-day month this runs from the 1st to the 30th: one month is added to the
                ' 1st and one day taken away.
                Me.dtDokFilterTo.Value = New DateTime(biezacyMiesiac.Year, biezacyMiesiac.Month, 1).AddMonths(+1).AddDays(-1)
            Case 5
                Dim biezacyTydzien As DateTime = DateTime.Now.AddDays(-DateTime.Now.DayOfWeek)
                Me.dtDokFilterFrom.Value = biezacyTydzien
                Me.dtDokFilterTo.Value = biezacyTydzien.AddDays(6)
        End Select
        ' The list is reloaded only when the combo itself has focus, so a change made from code
        ' leaves the list as it is.
        If cbPeriod.Focused Then
            Me.OdswiezListe(sender, e)
        End If
        ' The chosen index is stored even when it is -1 after a manual date edit, and it is
        ' written through IniFile.Write under the Formatki section of the current profile.
        AppCore.Settings("DzisiajWtyg") = CStr(cbPeriod.SelectedIndex)
        IniFile.Write(AppCore.Profiles.ProfileName, "DzisiajWtyg", AppCore.Settings("DzisiajWtyg"), "Formatki")

    End Sub

    ''' <summary>
    ''' Opens ViewEmailPrompt for the identifier in column 1 of the first selected row. On OK the
    ''' selection becomes ticks as in EksportujWybrane, EmailRecipient is kept in WynikEdycji and
    ''' ZastosujWynik runs. The dialog is disposed whatever the result.
    ''' </summary>
    Private Sub EdytujDokument(ByVal sender As Object, ByVal e As EventArgs)
        If dgDokumenty.SelectedRows.Count = 0 Then Exit Sub
        Dim BW_index As Integer = CInt(dgDokumenty.SelectedRows(0).Cells(1).Value)
        Dim okno As New Common.ViewEmailPrompt(BW_index)
        If okno.ShowDialog() = DialogResult.OK Then
            If dgDokumenty.SelectedRows.Count > 0 Then
                For Each wiersz As DataGridViewRow In dgDokumenty.Rows
                    wiersz.Cells(0).Value = False
                Next
                For Each wybrany As DataGridViewRow In dgDokumenty.SelectedRows
                    wybrany.Cells(0).Value = True
                Next
                WynikEdycji = okno.EmailRecipient
                Me.ZastosujWynik(sender, e)
            End If
        End If
        okno.Dispose()
    End Sub


    Private Sub dgvDokumenty_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs)
        ' Copies the current filters, sort and loaded row count into an ObiektSprawa1, whose
        ' method later runs on its own thread. Dates are formatted as yyyy-MM-dd with the
        ' invariant culture, so the text does not depend on regional settings.
        Dim s As New ObiektSprawa1(Nothing)
        s.Okno = Me
        s.DataOd = Me.dtDokFilterFrom.Value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        s.DataDo = Me.dtDokFilterTo.Value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        s.Status = CType(cbDokFilterType, ComboBox).Text
        s.Magazyn = AppCore.GetCheckedIds(cbFilterStash)
        s.Kategoria = AppCore.GetCheckedIds(cbFilterTrait)
        s.Kontrahent = AppCore.GetCheckedIds(cbFilterGroup)
        s.Szukaj = Me.txtFilterDocument.Text
        s.LiczbaWierszy = dgDokumenty.Rows.Count

        If dgDokumenty.SortColumn IsNot Nothing Then
            s.KolumnaSortowania = dgDokumenty.SortColumn.DataPropertyName
        Else
            s.KolumnaSortowania = Nothing
        End If
        s.KierunekSortowania = dgDokumenty.sortArrowDirection
        Try
            ' Only scrolling toward the end of the list can trigger a load.
            If (e.Type = System.Windows.Forms.ScrollEventType.LargeIncrement) Or (e.Type = System.Windows.Forms.ScrollEventType.SmallIncrement) Or (e.Type = System.Windows.Forms.ScrollEventType.Last) Then
                ' More rows are loaded once the scroll position is within VisibleRowCount() + 30
                ' rows of the end. For example, with 200 rows and an offset of 10, loading starts
                ' at position 160 or later.
                If e.NewValue >= dgDokumenty.Rows.Count - VisibleRowCount() - 30 Then
                    ' No load starts once the grid already holds as many rows as DiskMessagesCount
                    ' reports.
                    If dgDokumenty.Rows.Count < AppCore.DocumentStore.DiskMessagesCount Then
                        ' The flag is set before the thread starts, so scroll events that arrive
                        ' meanwhile do not start a second load.
                        If Not TrwaLadowanie Then
                            TrwaLadowanie = True
                            dgDokumenty.Cursor = Cursors.WaitCursor
                            Dim t As New Thread(AddressOf s.JakaKolwiekNazwaMetodyDlaZabawyElokwencji)
                            t.Start()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Switches the clicked column to ascending if it showed descending, and to descending in every
    ''' other case. It stores the column and direction on the grid, then reloads the list. Columns
    ''' marked NotSortable are ignored.
    ''' </summary>
    Private Sub dgvDokumenty_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs)

        Dim siatka As DataGridView = CType(sender, DataGridView)
        Dim kolumna As DataGridViewColumn = siatka.Columns(e.ColumnIndex)
        If kolumna.SortMode = DataGridViewColumnSortMode.NotSortable Then
            Return
        End If
        If (kolumna.HeaderCell.SortGlyphDirection = SortOrder.Descending) Then
            kolumna.HeaderCell.SortGlyphDirection = SortOrder.Ascending
        Else
            kolumna.HeaderCell.SortGlyphDirection = SortOrder.Descending
        End If
        Dim kierunek As SortOrder = kolumna.HeaderCell.SortGlyphDirection
        dgDokumenty.SortColumn = kolumna
        dgDokumenty.sortArrowDirection = If(kierunek = SortOrder.Descending, ListSortDirection.Descending, ListSortDirection.Ascending)


        Me.OdswiezListe(Nothing, Nothing)

        ' Errors while storing the sort index and direction are ignored, so the header click
        ' completes even if saving fails.
        On Error Resume Next
        AppCore.Settings("SortowanieKoIn") = dgDokumenty.SortColumn.Index
        ' Fix turns the enum into its numeric value: 0 for Ascending and 1 for Descending in
        ' ListSortDirection.
        AppCore.Settings("SortowanieKoDir") = Fix(dgDokumenty.sortArrowDirection)
    End Sub

    Private Sub PokazUstawienia(ByVal sender As Object, ByVal e As EventArgs)
        Call New OptionsForm().ShowDialog()
    End Sub

    ''' <summary>
    ''' Blocks editing of any cell in a row whose column 5 shows empty text, and blocks editing of
    ''' column 9 while the FLAGI setting is above zero.
    ''' </summary>
    Private Sub dgvDokumenty_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs)
        If dgDokumenty.Rows(e.RowIndex).Cells(5).EditedFormattedValue.ToString() = "" Then
            e.Cancel = True
            Return
        End If


        If e.ColumnIndex = 9 And AppCore.Settings("FLAGI") > 0 Then
            e.Cancel = True
            Return
        End If
    End Sub

    ''' <summary>
    ''' This handler and those below it each open their form modally and dispose it once ShowDialog
    ''' returns.
    ''' </summary>
    Private Sub PokazParametry(ByVal sender As Object, ByVal e As EventArgs)
        Dim okno As New OptionsForm()
        okno.ShowDialog()
        okno.Dispose()
    End Sub


    Private Sub PokazSzablony(ByVal sender As Object, ByVal e As EventArgs)
        Dim okno As New TemplatesForm()
        okno.ShowDialog()
        okno.Dispose()
    End Sub

    Private Sub PokazHistorie(ByVal sender As Object, ByVal e As EventArgs)
        Dim okno As New oHistoria()
        okno.ShowDialog()
        okno.Dispose()
    End Sub

    Private Sub PokazKontakty(ByVal sender As Object, ByVal e As EventArgs)
        Dim okno As New oKontakty()
        okno.ShowDialog()
        okno.Dispose()
    End Sub

    Private Sub PokazGrupy(ByVal sender As Object, ByVal e As EventArgs)
        Dim okno As New oGrupy()
        okno.ShowDialog()
        okno.Dispose()
    End Sub

    Private Sub PokazLogi(ByVal sender As Object, ByVal e As EventArgs)
        Dim okno As New oLogi()
        okno.ShowDialog()
        okno.Dispose()
    End Sub

    Private Sub PokazOProgramie(ByVal sender As Object, ByVal e As EventArgs)
        Dim okno As New Okno_O_Programie()
        okno.ShowDialog()
        okno.Dispose()
    End Sub

    ''' <summary>
    ''' The point is relative to btnSaveAs, so a Y of Height opens the menu just below the button's
    ''' left edge.
    ''' </summary>
    Private Sub PokazMenu(ByVal sender As Object, ByVal e As EventArgs)
        btnSaveAsContextMenu.Show(btnSaveAs, New Point(0, btnSaveAs.Height))
    End Sub
End Class
End Namespace
