' Event handlers for the main window. They search, show, colour, export and clear the mail log
' grid, colour the task grid and let the user switch tasks on or off, and start an external sender
' executable from two background workers. Each worker reads the sender's standard output line by
' line, turns it into an overall percentage and a current-item percentage, and reports both to the
' progress window; on cancel it sends Ctrl+C to the sender. The completion handlers close the
' progress window, re-enable the form, reload the run log, rerun the log filter and refresh the
' task list. TemplateOverride and EmailOverride are read by the selected-send worker and cleared
' when it completes.
Imports System.ComponentModel
Imports System.IO

Namespace VeltaZa
Partial Public Class FormMain

    ''' <summary>
    ''' Set to a string-table value by SetMode_Click.
    ''' </summary>
    Public Mode As String
	''' <summary>
	''' When not Nothing, appended to the selected-send arguments after the from-argument text;
	''' cleared in bgwSendSelected_RunWorkerCompleted, so it lasts for one run only.
	''' </summary>
	Public TemplateOverride As String
	''' <summary>
	''' When not Nothing, appended after the to-argument text for the next selected send; it is
	''' reset together with TemplateOverride.
	''' </summary>
	Public EmailOverride As String

	''' <summary>
	''' Shows selected rows, a separator and the total row count, for example 3 of 120 rows gives
	''' "3", the separator, then "120".
	''' </summary>
	Private Sub dgvLog_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
		Me.lblHistoryCount.Text = String.Concat(Me.dgHistoria.SelectedRows.Count, StringTable.Entries.CountSeparator(), Me.dgHistoria.Rows.Count)
	End Sub

	Private Sub dgvLog_DataBindingComplete(ByVal sender As Object, ByVal e As DataGridViewBindingCompleteEventArgs)
		Me.lblHistoryCount.Text = String.Concat(Me.dgHistoria.SelectedRows.Count, StringTable.Entries.CountSeparator(), Me.dgHistoria.Rows.Count)
		' Column positions are fixed here, so the log table from MailLog.Search must keep this
		' column order.
		Me.dgHistoria.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
		Me.dgHistoria.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
		Me.dgHistoria.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
		Me.dgHistoria.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
		Me.dgHistoria.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
		Me.dgHistoria.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
		Me.dgHistoria.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		Me.dgHistoria.Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
		Dim lastRow As Integer = Me.dgHistoria.Rows.Count - 1
		Dim i As Integer = 0
		While i <= lastRow
			' The cell text is lower-cased before the check, so the marker only matches if it is
			' written in lower case. Rows without it are coloured green as successes.
			If Me.dgHistoria.Rows(i).Cells(2).Value.ToString().ToLower().Contains(StringTable.Entries.ErrorMarker()) Then
				Me.dgHistoria.Rows(i).Cells(2).Style.BackColor = Color.FromArgb(255, 186, 186)
				Me.dgHistoria.Rows(i).Cells(2).Style.ForeColor = Color.FromArgb(216, 0, 12)
			Else
				Me.dgHistoria.Rows(i).Cells(2).Style.BackColor = Color.FromArgb(223, 242, 191)
				Me.dgHistoria.Rows(i).Cells(2).Style.ForeColor = Color.FromArgb(79, 138, 16)
			End If
			i += 1
		End While
	End Sub

	Private Sub btnLogFilter_Click(ByVal sender As Object, ByVal e As EventArgs)
		' Searches the log by date range, filter type and filter text.
		Dim dataTable As DataTable = Common.MailLog.Search(Me.datHistoryFrom.Value, Me.datHistoryTo.Value, CType(Me.cbHistoryFilterType, ComboBox).Text, Me.txtHistoryFilter.Text)
		' An empty result does not rebind the grid, so the previous rows stay visible and only the
		' count label is updated.
		If dataTable.Rows.Count > 0 Then
			Me.dgHistoria.DataSource = dataTable
			Me.dgHistoria.Columns(1).FillWeight = 50F
			Me.dgHistoria.Columns(3).FillWeight = 250F
			Me.dgHistoria.Columns(4).FillWeight = 250F
			' Sorts by the first column, descending.
			Me.dgHistoria.Sort(Me.dgHistoria.Columns(0), ListSortDirection.Descending)
		End If
		Me.lblHistoryCount.Text = String.Concat(Me.dgHistoria.SelectedRows.Count, StringTable.Entries.CountSeparator(), Me.dgHistoria.RowCount)
	End Sub

	Private Sub LogOptions_Changed(ByVal sender As Object, ByVal e As EventArgs)
	End Sub

	Private Sub btnLogExport_Click(ByVal sender As Object, ByVal e As EventArgs)
		Dim saveFileDialog As SaveFileDialog = New SaveFileDialog()
		saveFileDialog.Filter = StringTable.Entries.ExportFilter()
		saveFileDialog.Title = StringTable.Entries.ExportTitle()
		' The suggested file name is the display name of the log database setting plus the export
		' extension.
		saveFileDialog.FileName = AppCore.DatabaseDisplayNames(AppCore.Settings(StringTable.Entries.LogFileNameKey())) & StringTable.Entries.ExportExtension()
		If saveFileDialog.ShowDialog() = DialogResult.OK And saveFileDialog.FileName <> StringTable.Entries.EmptyText() Then
			If AppCore.ExportGrid(Me.dgHistoria, saveFileDialog.FileName, -1) Then MsgBox(StringTable.Entries.ExportDoneMessage(), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, Nothing)
		End If
		saveFileDialog.Dispose()
	End Sub

	Private Sub btnLogClear_Click(ByVal sender As Object, ByVal e As EventArgs)
		' Only the No answer skips clearing; after clearing, the grid is unbound and the count
		' label shows the empty text.
		If MessageBox.Show(StringTable.Entries.ClearLogQuestion(), StringTable.Entries.ClearLogTitle(), MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.No Then
			Common.MailLog.Clear()
			Me.dgHistoria.DataSource = Nothing
			Me.lblHistoryCount.Text = StringTable.Entries.EmptyCountText()
		End If
	End Sub

	Private Sub btnAccounts_Click(ByVal sender As Object, ByVal e As EventArgs)
        Call New HyperText.MailSettings().ShowDialog()
	End Sub

	Private Sub btnTemplates_Click(ByVal sender As Object, ByVal e As EventArgs)
        Call New TemplatesForm().ShowDialog()
	End Sub

	Private Sub bgwSendAll_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
		' The sender's first output line is the item count, and totalSteps becomes that count plus
		' 4. Each non-numeric line after it names a new item and adds one step. The numeric line
		' that follows sets that item's total, and later numeric lines are progress within the
		' item. For example, a first line of 6 gives 10 steps, so three names give 30% overall;
		' with an item total of 40, a line of 10 gives 25% for the current item.
		Dim totalSteps As Integer = 1
		Dim doneSteps As Integer = 0
		Dim itemName As String = StringTable.Entries.EmptyText()
		Dim itemTotal As Integer
		Dim parsedValue As Integer = 0
		Dim senderProcess As Process = New Process()
		Dim startInfo As ProcessStartInfo = New ProcessStartInfo()
		' The sender executable sits in the code-base folder, and the Uri is converted to a local
		' path.
		startInfo.FileName = (New Uri(AppCore.CodeBaseFolder)).LocalPath & StringTable.Entries.SenderExeName()
		startInfo.Arguments = StringTable.Entries.ConfigArgument() & AppCore.Profiles.ProfileName & StringTable.Entries.Quote()
		startInfo.UseShellExecute = False
		' Output is redirected so the worker can read progress; with UseShellExecute off,
		' CreateNoWindow hides the sender's console.
		startInfo.RedirectStandardOutput = True
		startInfo.CreateNoWindow = True
		senderProcess.StartInfo = startInfo
		senderProcess.Start()
		Dim reader As StreamReader = senderProcess.StandardOutput
		Try
			Dim line As String
			Dim expectTotal As Boolean = False
			totalSteps = Integer.Parse(reader.ReadLine()) + 4
			line = reader.ReadLine()
			While line IsNot Nothing
				If Me.bgSendNow.CancellationPending Then
					' Ctrl+C handling is switched off in this process first, because the event
					' goes to every process on the attached console (group 0). FreeConsole runs in
					' Finally so the form always detaches, and the handler setting is restored
					' before the worker exits without reporting.
					ConsoleCtrlEx(Nothing, True)
					AttachConsole(senderProcess.Id)
					Try
						GenerateConsoleCtrlEvent(CtrlTypes.CTRL_C_EVENT, 0)
						senderProcess.WaitForExit()
					Finally
						FreeConsole()
					End Try
					ConsoleCtrlEx(Nothing, False)
					Exit Sub
				End If
				If Not Integer.TryParse(line, parsedValue) Then
					itemName = Common.ReadStatusName(line)
					doneSteps += 1
					expectTotal = True
					' A name line reports 0% for the new item; assigning 0 makes the later
					' Integer.Parse read "0".
					line = 0
					itemTotal = 1
				ElseIf expectTotal Then
					expectTotal = False
					itemTotal = Integer.Parse(line)
					' The total line itself also reports 0% for the current item.
					line = 0
				End If
				' An item total of 0 is replaced by 1 so the division below cannot be by zero.
				If itemTotal = 0 Then
					itemTotal = 1
				End If
                ' VB's / divides as floating point before rounding; the pair carries the item
                ' percentage and the item name to the UI thread.
                Me.bgSendNow.ReportProgress(CInt(Math.Round(doneSteps / totalSteps * 100.0)), New KeyValuePair(Of Integer, String)(CInt(Math.Round(Integer.Parse(line) / itemTotal * 100.0)), itemName))
				line = reader.ReadLine()
			End While
		Finally
			If reader IsNot Nothing Then
				reader.Dispose()
			End If
			senderProcess.Dispose()
		End Try
	End Sub

	Private Sub bgwSendAll_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
		Me.ProgressWindow.pbTotal.Value = e.ProgressPercentage
		' Reads the pair's members by the names in the string table: the integer drives the
		' current-item bar and the string drives the label.
		Me.ProgressWindow.pbCurrent.Value = CInt(CallByName(e.UserState, StringTable.Entries.KeyMemberName(), CallType.Get))
		Me.ProgressWindow.lblCurrent.Text = CStr(CallByName(e.UserState, StringTable.Entries.ValueMemberName(), CallType.Get))
	End Sub

	Private Sub bgwSendAll_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
		' Blocks the UI thread for half a second before the progress window is closed.
		Threading.Thread.Sleep(500)
		Me.ProgressWindow.Dispose()
		Me.TopMost = False
		Me.Enabled = True
		' Shows the last 1000 lines of the profile's run log, then reruns the log filter and
		' refreshes the task list so they reflect the run.
		Me.txtLogFile.Text = CStr(AppCore.ReadLastLines(AppCore.Profiles.RunLogPath, 1000))
		Me.btnLogFilter_Click(sender, e)
		Me.OdswiezListe(sender, e)
		' Worker exceptions are shown only after the form has been restored and refreshed.
		If e.Error IsNot Nothing Then MsgBox(e.Error.Message, MsgBoxStyle.Exclamation)
	End Sub

	Private Sub bgwSendSelected_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
		Dim ids As List(Of String) = New List(Of String)()
		' IDs come from column 0 of the selected task rows.
		For Each id As Integer In AppCore.GetSelectedIds(CType(Me.dgDokumenty, DataGridView), 0)
			ids.Add(id.ToString())
		Next
		Dim arguments As String = String.Join(StringTable.Entries.IdSeparator(), ids)
		' The IDs go into a random temp file, and only its quoted path is passed to the sender, so
		' the command line stays short whatever the number of rows.
		Dim tempFile As String = Path.GetTempPath() & Path.GetRandomFileName()
		File.WriteAllText(tempFile, arguments)
		arguments = StringTable.Entries.Quote() & tempFile & StringTable.Entries.Quote()
		If arguments.Length > 0 Then
			Dim totalSteps As Integer = 1
			Dim doneSteps As Integer = 0
			Dim itemName As String = StringTable.Entries.EmptyText()
			Dim itemTotal As Integer
			Dim parsedValue As Integer = 0
			Dim senderProcess As Process = New Process()
			Dim startInfo As ProcessStartInfo = New ProcessStartInfo()
			If Me.TemplateOverride IsNot Nothing Then
				arguments = arguments & StringTable.Entries.FromArgument() & Me.TemplateOverride
			End If
			If Me.EmailOverride IsNot Nothing Then
				arguments = arguments & StringTable.Entries.ToArgument() & Me.EmailOverride
			End If
			startInfo.FileName = (New Uri(AppCore.CodeBaseFolder)).LocalPath & StringTable.Entries.SenderExeName()
			' Built from the profile name, the IDs marker and the quoted temp path, followed by
			' any overrides.
			startInfo.Arguments = StringTable.Entries.ConfigArgument() & AppCore.Profiles.ProfileName & StringTable.Entries.IdsArgument() & arguments
			startInfo.UseShellExecute = False
			startInfo.RedirectStandardOutput = True
			startInfo.CreateNoWindow = True
			senderProcess.StartInfo = startInfo
			senderProcess.Start()
			Dim reader As StreamReader = senderProcess.StandardOutput
			Try
				Dim line As String
				Dim expectTotal As Boolean = False
				totalSteps = Integer.Parse(reader.ReadLine()) + 4
				line = reader.ReadLine()
				While line IsNot Nothing
					' Cancellation works as in bgwSendAll_DoWork: Ctrl+C is sent to the sender and
					' the worker returns without a final report.
					If Me.bgSendSelected.CancellationPending Then
						ConsoleCtrlEx(Nothing, True)
						AttachConsole(senderProcess.Id)
						Try
							GenerateConsoleCtrlEvent(CtrlTypes.CTRL_C_EVENT, 0)
							senderProcess.WaitForExit()
						Finally
							FreeConsole()
						End Try
						ConsoleCtrlEx(Nothing, False)
						Exit Sub
					End If
					' The output is parsed exactly as in bgwSendAll_DoWork.
					If Not Integer.TryParse(line, parsedValue) Then
						itemName = Common.ReadStatusName(line)
						doneSteps += 1
						expectTotal = True
						line = 0
						itemTotal = 1
					ElseIf expectTotal Then
						expectTotal = False
						itemTotal = Integer.Parse(line)
						line = 0
					End If
					If itemTotal = 0 Then
						itemTotal = 1
					End If
                    Me.bgSendSelected.ReportProgress(CInt(Math.Round(doneSteps / totalSteps * 100.0)), New KeyValuePair(Of Integer, String)(CInt(Math.Round(Integer.Parse(line) / itemTotal * 100.0)), itemName))
					line = reader.ReadLine()
				End While
			Finally
				If reader IsNot Nothing Then
					reader.Dispose()
				End If
				senderProcess.Dispose()
			End Try
		End If
	End Sub

	Private Sub bgwSendSelected_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
		Me.ProgressWindow.pbTotal.Value = e.ProgressPercentage
		Me.ProgressWindow.pbCurrent.Value = CInt(CallByName(e.UserState, StringTable.Entries.KeyMemberName(), CallType.Get))
		Me.ProgressWindow.lblCurrent.Text = CStr(CallByName(e.UserState, StringTable.Entries.ValueMemberName(), CallType.Get))
	End Sub

	Private Sub bgwSendSelected_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
		Threading.Thread.Sleep(500)
		Me.ProgressWindow.Dispose()
		Me.TopMost = False
		Me.Enabled = True
		Me.txtLogFile.Text = CStr(AppCore.ReadLastLines(AppCore.Profiles.RunLogPath, 1000))
		Me.btnLogFilter_Click(sender, e)
		Me.OdswiezListe(sender, e)
        ' The overrides apply to one selected send only, so they are cleared here even if the run
        ' failed.
        TemplateOverride = Nothing
        EmailOverride = Nothing
        If e.Error IsNot Nothing Then MsgBox(e.Error.Message, MsgBoxStyle.Exclamation)
    End Sub

	''' <summary>
	''' Restores the form the same way the completion handlers do, but without refreshing logs or
	''' lists.
	''' </summary>
	Private Sub HideProgress(ByVal sender As Object, ByVal e As EventArgs)
		Me.ProgressWindow.Dispose()
		Me.TopMost = False
		Me.Enabled = True
	End Sub

	Private Sub btnOptions_Click(ByVal sender As Object, ByVal e As EventArgs)
        Call New OptionsForm().ShowDialog()
	End Sub

	Private Sub SetMode_Click(ByVal sender As Object, ByVal e As EventArgs)
		Me.Mode = StringTable.Entries.ModeValue()
	End Sub

	Private Sub lnkWebsite_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
		Process.Start(StringTable.Entries.WebsiteUrl())
	End Sub

	Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As EventArgs)
		Process.Start(StringTable.Entries.HelpUrl())
	End Sub

	Private Sub dgvTasks_DataBindingComplete(ByVal sender As Object, ByVal e As DataGridViewBindingCompleteEventArgs)
		' The task grid's column indexes are fixed; columns 17 to 19 hold yes/no flags.
		Me.dgDokumenty.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
		Me.dgDokumenty.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
		Me.dgDokumenty.Columns(17).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
		Me.dgDokumenty.Columns(18).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
		Me.dgDokumenty.Columns(19).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
		Me.dgDokumenty.Columns(11).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		Dim lastRow As Integer = Me.dgDokumenty.Rows.Count - 1
		Dim i As Integer = 0
		Dim j As Integer
		While i <= lastRow
			j = 17
			While j <= 19
				' Cells holding the yes text turn green and cells holding the no text turn grey;
				' any other value keeps the default style.
				If Me.dgDokumenty.Rows(i).Cells(j).Value = StringTable.Entries.YesText() Then
					Me.dgDokumenty.Rows(i).Cells(j).Style.BackColor = Color.FromArgb(223, 242, 191)
					Me.dgDokumenty.Rows(i).Cells(j).Style.ForeColor = Color.FromArgb(79, 138, 16)
				End If
				If Me.dgDokumenty.Rows(i).Cells(j).Value = StringTable.Entries.NoText() Then
					Me.dgDokumenty.Rows(i).Cells(j).Style.BackColor = Color.FromArgb(194, 194, 194)
					Me.dgDokumenty.Rows(i).Cells(j).Style.ForeColor = Color.FromArgb(100, 100, 100)
				End If
				j += 1
			End While
			i += 1
		End While
	End Sub

	''' <summary>
	''' Any date change reruns the log search right away.
	''' </summary>
	Private Sub dtpLog_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
		Me.btnLogFilter_Click(sender, e)
	End Sub

	Private Sub txtLog_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
		' Moving the caret to the end and scrolling keeps the newest run-log lines visible.
		Me.txtLogFile.SelectionStart = Me.txtLogFile.Text.Length
		Me.txtLogFile.ScrollToCaret()
		Me.txtLogFile.Refresh()
	End Sub

	Private Sub dgvTasks_CellContentClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
		' Clicks on the header row (index -1) are ignored.
		If e.RowIndex <> -1 Then
			' A row whose column 5 is empty only commits the pending edit and changes nothing.
			If Me.dgDokumenty.Rows(e.RowIndex).Cells(5).EditedFormattedValue.ToString() = StringTable.Entries.EmptyText() Then
				Me.dgDokumenty.EndEdit()
			Else
				Dim cellText As String = Me.dgDokumenty.Rows(e.RowIndex).Cells(e.ColumnIndex).EditedFormattedValue.ToString()
				' Only the checkbox in column 10 toggles a task; clicks in other columns return
				' here.
				If e.ColumnIndex <> 10 Then
					Return
				End If
				' The edited value is the checkbox state after the click, so True means the user
				' is switching the task on; the ID is read from column 1.
				If CBool(cellText) Then
					If MessageBox.Show(StringTable.Entries.ActivateQuestion() & Me.dgDokumenty.Rows(e.RowIndex).Cells(5).EditedFormattedValue.ToString() & StringTable.Entries.QuestionEnd(), StringTable.Entries.ConfirmTitle(), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
						Common.Tasks.Activate(CInt(Me.dgDokumenty.Rows(e.RowIndex).Cells(1).EditedFormattedValue.ToString()))
					Else
						' EndEdit is called before the value is reset, so the uncommitted edit
						' does not overwrite the reverted False.
						Me.dgDokumenty.EndEdit()
						Me.dgDokumenty.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = False
					End If
				ElseIf MessageBox.Show(StringTable.Entries.DeactivateQuestion() & Me.dgDokumenty.Rows(e.RowIndex).Cells(5).EditedFormattedValue.ToString() & StringTable.Entries.QuestionEnd(), StringTable.Entries.ConfirmTitle(), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
					Common.Tasks.Deactivate(CInt(Me.dgDokumenty.Rows(e.RowIndex).Cells(1).EditedFormattedValue.ToString()))
				Else
					Me.dgDokumenty.EndEdit()
					Me.dgDokumenty.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = True
				End If
			End If
		End If
	End Sub

    ''' <summary>
    ''' SetConsoleCtrlHandler from kernel32: a null handler with Add True makes this process ignore
    ''' Ctrl+C, and Add False restores the default behaviour.
    ''' </summary>
    Private Declare Function ConsoleCtrlEx Lib "kernel32.dll" Alias "SetConsoleCtrlHandler" (ByVal HandlerRoutine As HandlerRoutine, ByVal Add As Boolean) As Boolean

End Class
End Namespace
