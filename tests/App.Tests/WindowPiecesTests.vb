Imports System.IO
Imports System.Reflection
Imports Xunit
Imports VeltaZa
Imports a
Imports AppGlobals
Imports System.Drawing

''' <summary>The jobs of the window's pieces FormGlowny, oGlowne, MainForm and Form1.</summary>
Public Class WindowPiecesJobs
    ''' <summary>
    ''' Keeps processing window messages on the calling thread while it waits, so worker completions
    ''' marshalled to that thread can run. It gives up after 20 seconds and then fails the assert.
    ''' </summary>
    Private Shared Sub Pump(done As Func(Of Boolean))
        Dim until As Date = Date.Now.AddSeconds(20)
        While Not done() AndAlso Date.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Assert.True(done())
    End Sub

    Private Shared Sub Raise(grid As DataGridView, name As String, args As EventArgs)
        ' Looks up the protected On... method by its name and the exact argument type, so
        ' overloaded names resolve. Invoking it raises the grid event and runs the form's
        ' handlers.
        GetType(DataGridView).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {args.GetType()}, Nothing).Invoke(grid, {args})
    End Sub

    Private Shared Sub TwoDocuments(form As FormMain)
        form.dgDokumenty.Rows.Clear()
        ' These are 20 cells, indexes 0 to 19. Cells 17, 18 and 19 start as "TAK"; the status
        ' tests change 17 and 19. The second row differs in its id, date and number, and in
        ' leaving cell 5 empty.
        form.dgDokumenty.Rows.Add(False, "7", "FS", "2026-12-01", "FV 7", "Klient", "", "", False, "", False, "", "", "", "", "", "", "TAK", "TAK", "TAK")
        form.dgDokumenty.Rows.Add(False, "8", "FS", "2026-12-02", "FV 8", "", "", "", False, "", False, "", "", "", "", "", "", "TAK", "TAK", "TAK")
    End Sub

    <Fact>
    Public Sub SendAllStartsTheSenderUnderTheProgressWindowAndReloadsTheLogAtItsEnd()
        UI.Run(Sub(form)
                   Directory.CreateDirectory(Path.GetDirectoryName(AppCore.Profiles.RunLogPath))
                   File.WriteAllLines(AppCore.Profiles.RunLogPath, {"last run"})
                   form.txtLogFile.Text = ""
                   ' Starting the run shows the progress window and disables the main form until
                   ' the worker ends.
                   form.menuRun.PerformClick()
                   Dim progress As ProgressForm = form.ProgressWindow
                   Assert.True(progress.Visible)
                   Assert.False(form.Enabled)
                   ' The sender's file name is a hidden value: its start fails, and the worker ends.
                   Pump(Function() form.Enabled)
                   Assert.True(progress.IsDisposed)
                   ' The log box was emptied before the run, so finding the old text shows it was
                   ' reloaded at the end.
                   Assert.Contains("last run", form.txtLogFile.Text)
                   ' At its end the history and the list reload; the list asks for a document type.
                   Assert.Contains(a.u.쭇쭀, UI.Messages)
               End Sub)
    End Sub

    <Fact>
    Public Sub DocumentGridPresetsPickersSortPagingCountAndEditRules()
        UI.Run(Sub(form)
                   ' DayOfWeek counts from Sunday as 0, so this value is the Sunday that starts
                   ' the current week. On a Wednesday it steps back three days.
                   Dim today As Date = Date.Today, monday As Date = today.AddDays(-today.DayOfWeek)
                   Dim first As New Date(today.Year, today.Month, 1)
                   ' These are the six presets in combo order: the last 30 days, the last 7 days,
                   ' the previous month, the previous week, the current month and the current
                   ' week. For a first of March, the previous month runs from the first of
                   ' February to the last day of February.
                   Dim expected As Date()() = {
                       New Date() {today.AddDays(-30), today}, New Date() {today.AddDays(-7), today},
                       New Date() {first.AddMonths(-1), first.AddDays(-1)}, New Date() {monday.AddDays(-7), monday.AddDays(-1)},
                       New Date() {first, first.AddMonths(1).AddDays(-1)}, New Date() {monday, monday.AddDays(6)}}
                   For i As Integer = 0 To 5
                       form.cbPeriod.SelectedIndex = i
                       Assert.Equal(expected(i)(0), form.dtDokFilterFrom.Value.Date)
                       Assert.Equal(expected(i)(1), form.dtDokFilterTo.Value.Date)
                   Next
                   ' The loop ended on index 5, and that is the value the setting holds.
                   Assert.Equal("5", AppCore.Settings("DzisiajWtyg"))
                   ' A date the user picks clears the preset.
                   form.TabControl1.SelectedTab = form.TabPage5
                   ' The tab is shown and the picker focused before the change, so the change
                   ' counts as the user's and the preset is cleared to -1.
                   form.dtDokFilterFrom.Focus()
                   form.dtDokFilterFrom.Value = today.AddDays(-3)
                   Assert.Equal(-1, form.cbPeriod.SelectedIndex)

                   TwoDocuments(form)
                   ' The handler's own order: descending first, then ascending, as glyph and setting say.
                   For Each direction As ComponentModel.ListSortDirection In {ComponentModel.ListSortDirection.Descending, ComponentModel.ListSortDirection.Ascending}
                       ' Column 4 is the number column. Each header click moves the sort on,
                       ' descending first and then ascending.
                       Raise(form.dgDokumenty, "OnColumnHeaderMouseClick", New DataGridViewCellMouseEventArgs(4, -1, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
                       Assert.Equal(form.colNumer, form.dgDokumenty.SortColumn)
                       Assert.Equal(direction, form.dgDokumenty.sortArrowDirection)
                       Assert.Equal(direction.ToString(), form.colNumer.HeaderCell.SortGlyphDirection.ToString())
                       ' The direction is stored as its number: Ascending is 0 and Descending is
                       ' 1.
                       Assert.Equal(CStr(CInt(direction)), AppCore.Settings("SortowanieKoDir"))
                   Next
                   Assert.Equal("4", CStr(AppCore.Settings("SortowanieKoIn")))

                   AppCore.DocumentStore.DiskMessagesCount = 100
                   form.dgDokumenty.ClearSelection()
                   form.dgDokumenty.Rows(0).Selected = True
                   form.dgDokumenty.Rows(1).Selected = True
                   ' Two selected rows against a total of 100 on disk give "2 / 100".
                   Assert.Equal("2 / 100", form.lblNaleznosciCount.Text)
                   ' Scrolling near the end loads the next page on a worker thread.
                   Raise(form.dgDokumenty, "OnScroll", New ScrollEventArgs(ScrollEventType.SmallIncrement, 1))
                   ' The flag is already set when the scroll handler returns. Pump then runs
                   ' messages until the worker clears it.
                   Assert.True(form.TrwaLadowanie)
                   Pump(Function() Not form.TrwaLadowanie)

                   ' With this setting, beginning an edit of the e-mail cell is cancelled.
                   AppCore.Settings("FLAGI") = "1"
                   Dim edit As New DataGridViewCellCancelEventArgs(9, 0)
                   Raise(form.dgDokumenty, "OnCellBeginEdit", edit)
                   Assert.True(edit.Cancel)
                   ' The default, read again from defaults.ini, leaves the e-mail cell open.
                   AppCore.Config.LoadSettings()
                   edit = New DataGridViewCellCancelEventArgs(9, 0)
                   Raise(form.dgDokumenty, "OnCellBeginEdit", edit)
                   Assert.False(edit.Cancel)
                   ' Under the defaults, row 1's e-mail cell is still refused while row 0's opens.
                   ' Of the two rows, only row 1 leaves cell 5 empty.
                   edit = New DataGridViewCellCancelEventArgs(9, 1)
                   Raise(form.dgDokumenty, "OnCellBeginEdit", edit)
                   Assert.True(edit.Cancel)
                   form.dgDokumenty.Rows.Clear()
               End Sub)
    End Sub

    <Fact>
    Public Sub StatusMarksUpdateTheSelectedRowsAndCallTheStore()
        UI.Run(Sub(form)
                   TwoDocuments(form)
                   form.dgDokumenty.Rows(0).Selected = True
                   form.dgDokumenty.Rows(1).Selected = False
                   ' This is the application log that the store's failures are written to; it is
                   ' counted before the three actions.
                   Dim log As String = AppCore.Profiles.AppLogFolder & a.u.쭹쭠
                   Dim before As Integer = UI.LogEntries(log)
                   ' Only the selected row 0 gets 0 in cell 19. The unselected row keeps "TAK".
                   form.menuClearSave.PerformClick()
                   Assert.Equal(0, form.dgDokumenty.Rows(0).Cells(19).Value)
                   Assert.Equal("TAK", form.dgDokumenty.Rows(1).Cells(19).Value)
                   form.dgDokumenty.Rows(1).Selected = True
                   form.dgDokumenty.Rows(0).Selected = False
                   ' Ignoring empties cell 19 of the selected row and paints it grey, RGB 194,
                   ' 194, 194.
                   form.menuIgnoreSave.PerformClick()
                   Assert.Equal("", form.dgDokumenty.Rows(1).Cells(19).Value)
                   Assert.Equal(Color.FromArgb(194, 194, 194), form.dgDokumenty.Rows(1).Cells(19).Style.BackColor)
                   ' Clearing the e-mail mark empties cell 17 only on the selected row 1.
                   form.menuClearEmail.PerformClick()
                   Assert.Equal("", form.dgDokumenty.Rows(1).Cells(17).Value)
                   Assert.Equal("TAK", form.dgDokumenty.Rows(0).Cells(17).Value)
                   ' The store needs the database: each call's failure is logged.
                   Assert.Equal(before + 3, UI.LogEntries(log))
                   form.dgDokumenty.Rows.Clear()
               End Sub)
    End Sub

    <Fact>
    Public Sub ExportsRefuseNoSelectionAndOtherwiseRunUpToTheErp()
        UI.Run(Sub(form)
                   TwoDocuments(form)
                   form.dgDokumenty.ClearSelection()
                   ' With nothing selected, each of the three exports shows one box. The first
                   ' export's box has empty text.
                   form.menuitemSaveAsEPP.PerformClick()
                   form.menuitemSaveAsXML.PerformClick()
                   form.menuSaveSelectedToPDF.PerformClick()
                   Assert.Equal({"", Texts.MsgNoSelection, mailTyp.nothingSel}, UI.Messages)
                   UI.Messages.Clear()
                   form.dgDokumenty.Rows(0).Selected = True
                   ' With one row selected, each export again shows one box. The first box's text
                   ' is not checked, the second starts with the error text and the third with the
                   ' mail text.
                   form.menuSaveSelectedToEPP.PerformClick()
                   form.menuSaveSelectedToXML.PerformClick()
                   form.menuSaveSelectedToPDF.PerformClick()
                   Assert.Equal(3, UI.Messages.Count)
                   Assert.StartsWith(Texts.MsgError, UI.Messages(1))
                   Assert.StartsWith(a.message.MailMsg, UI.Messages(2))
                   ' The template chooser reads the document type's templates from the database, whose
                   ' connection string is made of hidden pieces: it is refused before any connection,
                   ' and the code ends there without handling it.
                   Assert.Throws(Of ArgumentException)(Sub() form.menuTemplatePDF.PerformClick())
                   Assert.Throws(Of ArgumentException)(Sub() form.menuTemplateSend.PerformClick())
                   form.dgDokumenty.Rows.Clear()
               End Sub)
    End Sub

    <Fact>
    Public Sub HistoryFiltersExportsAndClearsAfterTheQuestion()
        UI.Run(Sub(form)
                   ' The filter text leaves the count label at zero on both sides of the
                   ' separator.
                   form.txtHistoryFilter.Text = "FV 7"
                   UI.Press(form.btnHistoryFilter)
                   Assert.Equal("0" & StringTable.Entries.CountSeparator & "0", form.lblHistoryCount.Text)
                   ' A No to the clear question keeps the count label as it was.
                   UI.Press(form.btnFlushHistory)
                   Assert.Equal("0" & StringTable.Entries.CountSeparator & "0", form.lblHistoryCount.Text)
               End Sub, DialogResult.No)
        UI.Run(Sub(form)
                   ' A Yes clears the history. The label then shows the empty-count text, and the
                   ' only box recorded is the question itself.
                   UI.Press(form.btnFlushHistory)
                   Assert.Equal(StringTable.Entries.EmptyCountText, form.lblHistoryCount.Text)
                   Assert.Equal({StringTable.Entries.ClearLogQuestion}, UI.Messages)
               End Sub, DialogResult.Yes)
        ' The export's file filter is a hidden value, which the save dialog refuses.
        UI.Run(Sub(form) Assert.IsType(Of ArgumentException)(Record.Exception(Sub() UI.Press(form.btnHistoryExport)).InnerException))
    End Sub
End Class
