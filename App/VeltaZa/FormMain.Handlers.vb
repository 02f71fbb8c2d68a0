' Event handlers for the main form cover three areas: a run-log viewer, the profile menu, and the
' document grid dgDokumenty. The log handlers read and clear the file at
' AppCore.Profiles.RunLogPath. The profile handlers add or delete a profile, rebuild the menu
' entries after its first two, then call AppCore.Profiles.SetProfile before LoadProfile(True,
' True). The grid handlers fill the grid from AppCore.DocumentStore using the filter controls,
' export it, and recount checked rows. Edits to column 9 are checked with
' AppCore.EmailValidator.IsEmail and, once saved, copied to rows with the same column 5 value.
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace VeltaZa
Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Grid columns are declared WithEvents, but every grid handler below addresses columns by
    ''' index (1, 3, 5, 9, 17 to 19), not by these fields.
    ''' </summary>
    Friend WithEvents 쮠쭈 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 쮠쬻 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 쮠쭚 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 쮠쭢 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 쮠쭯 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 쮠쭮 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 쮠쮪 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents 쮠쭜 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 쮠쮖 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents 쬹쬶 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 쬹쭡 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 쬹쮣 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 쬹쮤 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 쬹쮠 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 쬹쬹 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 쬹쮥 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 쬹쭙 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 쬹쭹 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 쬹쮭 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 쬹쭪 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 쬹쭇 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents UsunToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 쬹쮮 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 쬹쮨 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 쬹쬼 As System.Windows.Forms.ToolStripMenuItem
    Private Sub btnGetLog_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Only the last 1000 lines are loaded; moving the caret to the end and scrolling to it
        ' brings the newest lines into view.
        txtLogFile.Text = CStr(AppCore.ReadLastLines(AppCore.Profiles.RunLogPath, 1000))
        txtLogFile.SelectionStart = txtLogFile.Text.Length
        txtLogFile.ScrollToCaret()
        txtLogFile.Refresh()
    End Sub
    '
    Private Sub btn_FlushLog_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' With YesNo buttons any answer other than No is Yes, so the file is cleared only after a
        ' Yes.
        If MessageBox.Show(a.u.쭇쮝(), a.u.쭇쭂(), MessageBoxButtons.YesNo) <> DialogResult.No Then
            AppCore.ClearFile(AppCore.Profiles.RunLogPath)
            ' The log is re-read after clearing so the box shows the file as it now is.
            txtLogFile.Text = CStr(AppCore.ReadLastLines(AppCore.Profiles.RunLogPath, 1000))
        End If
    End Sub
    '
    Private Sub NowyToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Without profile-management rights the handler warns and stops before asking for a name.
        If AppCore.CanManageProfiles() = False Then MsgBox(a.u.쭇쮧(), MsgBoxStyle.Exclamation) : Exit Sub
        '
        Dim i As Integer
        ' InputBox returns an empty string on Cancel, so the next line treats Cancel and a blank
        ' name alike.
        Dim newName As String = InputBox(a.u.쭇쮈(), a.u.쭇쮌(), a.u.쮯())
        If newName.Length = 0 Then Exit Sub
        ' A name that does not match the a.u.쭡쭕() pattern is refused before any profile is
        ' created.
        If Regex.IsMatch(newName, a.u.쭡쭕()) = False Then MsgBox(a.u.쭇쭠(), MsgBoxStyle.Exclamation) : Exit Sub
        AppCore.Profiles.AddProfile(newName)
        ' The For bound is read once, and RemoveAt(2) is repeated that many times, so entries 0
        ' and 1 stay; with 5 entries, i runs 2 to 4 and three removals leave 2.
        For i = 2 To ProfileToolStripMenuItem.DropDownItems.Count - 1
            ProfileToolStripMenuItem.DropDownItems.RemoveAt(2)
        Next
        ' The list is rebuilt from GetProfiles(False), and only the new profile's entry is
        ' checked.
        For Each profileName As String In AppCore.Profiles.GetProfiles(False)
            Dim item As New ToolStripMenuItem(profileName)
            If profileName = newName Then item.Checked = True
            ProfileToolStripMenuItem.DropDownItems.Add(item)
            ' Each rebuilt entry needs its click handler added again, since the removed items took
            ' theirs with them.
            AddHandler item.Click, AddressOf UserMapMenuItem_Click
        Next
        ' The new profile is made current before LoadProfile so the form loads it.
        AppCore.Profiles.SetProfile(newName)
        Me.LoadProfile(True, True)
        쬹쮑 = False
    End Sub
    '
    Private Sub UsunToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The prompt shows the current profile name; answering No ends the handler with nothing
        ' deleted.
        If MessageBox.Show(a.u.쭇쭎() + AppCore.Profiles.ProfileName, a.u.쭇쭑(), MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub
        ' If DeleteProfile returns False, the menu and current profile are left as they were.
        If Not AppCore.Profiles.DeleteProfile(AppCore.Profiles.ProfileName) Then Exit Sub
        For i As Integer = 0 To ProfileToolStripMenuItem.DropDownItems.Count - 1
            Dim item As ToolStripItem = ProfileToolStripMenuItem.DropDownItems(i)
            If TypeOf item Is System.Windows.Forms.ToolStripMenuItem Then
                ' Each menu entry's text is compared with ProfileName as it reads after
                ' DeleteProfile.
                If CType(item, ToolStripMenuItem).Text = AppCore.Profiles.ProfileName Then
                    ProfileToolStripMenuItem.DropDownItems.Remove(CType(item, ToolStripMenuItem))
                    ' The entry after it moved up into this index, so it is read next.
                    i -= 1
                End If
                ' The entry whose text equals a.u.쭡쭰() is checked, matching the profile set just
                ' below.
                If CType(item, ToolStripMenuItem).Text = a.u.쭡쭰() Then
                    CType(item, ToolStripMenuItem).Checked = True
                End If
            End If
            ' The For bound was fixed when the loop started, so after a removal this exit keeps i
            ' from running past the shortened collection; with 4 entries and one removed, the loop
            ' ends once i reaches 2.
            If i >= ProfileToolStripMenuItem.DropDownItems.Count - 1 Then Exit For
        Next
        ' After a delete the form always switches to the a.u.쭡쭰() profile and reloads.
        AppCore.Profiles.SetProfile(a.u.쭡쭰())
        Me.LoadProfile(True, True)
        쬹쮑 = False
    End Sub
    '
    Public Function VisibleRowCount() As Object
        ' The first displayed row's height is taken as the height of every row.
        Dim myRowHiehht As Integer = dgDokumenty.Rows(dgDokumenty.FirstDisplayedScrollingRowIndex).Height
        ' Integer division drops the partial row; a grid 400 pixels high with 22-pixel rows gives
        ' 18.
        myRowHiehht = dgDokumenty.Height \ myRowHiehht
        Return myRowHiehht
    End Function
    '
    Private Sub OdswiezListe(ByVal sender As Object, ByVal e As EventArgs)
        ' A blank filter type is refused before the cursor changes or the grid is touched.
        If CType(cbDokFilterType, ComboBox).Text.Trim.Length = 0 Then MsgBox(a.u.쭇쭀(), MsgBoxStyle.Exclamation) : Exit Sub
        Cursor = Cursors.WaitCursor
        Try
            dgDokumenty.AutoGenerateColumns = False
            ' Column 1 holds the row id read by the edit handlers, so it is hidden rather than
            ' removed.
            dgDokumenty.Columns(1).Visible = False
            dgDokumenty.Columns(2).FillWeight = 50
            dgDokumenty.Columns(5).FillWeight = 250
            dgDokumenty.Columns(6).FillWeight = 200
            dgDokumenty.Columns(7).FillWeight = 200
            dgDokumenty.Columns(9).FillWeight = 130
            dgDokumenty.Columns(8).FillWeight = 70
            dgDokumenty.Columns(10).FillWeight = 70
            dgDokumenty.Columns(17).FillWeight = 45
            dgDokumenty.Columns(18).FillWeight = 45
            dgDokumenty.Columns(19).FillWeight = 45
            dgDokumenty.Columns(17).ReadOnly = True
            dgDokumenty.Columns(18).ReadOnly = True
            dgDokumenty.Columns(19).ReadOnly = True
            ' The grid is detached before the query, so if no rows come back it is left empty.
            dgDokumenty.DataSource = Nothing
            cbColumns.Checked = False
            ' With no sort chosen yet, the list defaults to column 3 descending.
            If dgDokumenty.GetSortColumn() Is Nothing Then dgDokumenty.SetSort(dgDokumenty.Columns(3), System.ComponentModel.ListSortDirection.Descending)
            Dim sortColumn As DataGridViewColumn = dgDokumenty.GetSortColumn()
            Dim sortDirection As System.ComponentModel.ListSortDirection = dgDokumenty.GetSortDirection()
            ' Both dates are formatted with the invariant culture. The three checked-id lists, the
            ' document text and the sort column's DataPropertyName and direction are passed to the
            ' query with it.
            Dim table As DataTable = CType(AppCore.DocumentStore.GetMailsInFolder(dtDokFilterFrom.Value.ToString(a.u.쭹쭣(), CultureInfo.InvariantCulture), dtDokFilterTo.Value.ToString(a.u.쭹쭣(), CultureInfo.InvariantCulture), CType(cbDokFilterType, ComboBox).Text, CStr(AppCore.GetCheckedIds(cbFilterStash)), CStr(AppCore.GetCheckedIds(cbFilterTrait)), CStr(AppCore.GetCheckedIds(cbFilterGroup)), txtFilterDocument.Text, 0, sortColumn.DataPropertyName, sortDirection), DataTable)
            ' The store's table and binding are replaced only when the query returns rows; an
            ' empty result shows a message instead.
            If table.Rows.Count > 0 Then
                ' The table is kept on AppCore.DocumentStore, and the grid binds through its
                ' DataBinding.
                AppCore.DocumentStore.DataTable = table
                AppCore.DocumentStore.DataBinding.DataSource = AppCore.DocumentStore.DataTable
                dgDokumenty.DataSource = AppCore.DocumentStore.DataBinding
                dgDokumenty.SetSort(sortColumn, sortDirection)
                ' The label shows the count from CountCheckedRows on column 0, then a.u.쭇쮘(), then
                ' DiskMessagesCount.
                lblNaleznosciCount.Text = CStr(AppCore.CountCheckedRows(dgDokumenty, 0, True)) + a.u.쭇쮘() + CStr(AppCore.DocumentStore.DiskMessagesCount)
            Else
                MsgBox(a.u.쭇쮬(), MsgBoxStyle.Exclamation)
            End If
        Catch ex As Exception
            ' Any failure while loading is reported with one message; the cursor is reset after
            ' the Try in both paths.
            MsgBox(a.u.쭇쮲(), MsgBoxStyle.Exclamation)
        End Try
        Cursor = Cursors.Default
    End Sub
    '
    Private Sub btnSettlementsExport_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim dialog As New SaveFileDialog
        dialog.Filter = a.u.쭇쭒()
        dialog.Title = a.u.쭇쭓()
        ' The suggested name joins the current time, the display name for the database named in
        ' Settings, and a suffix.
        dialog.FileName = Format(DateTime.Now, a.u.쭇쭩()) + a.u.쭹쭨() + AppCore.DatabaseDisplayNames(AppCore.Settings(a.u.쭡쭠())) + a.u.쭇쮓()
        If dialog.ShowDialog() = DialogResult.OK And dialog.FileName <> a.u.쮯() Then
            ' A success message appears only when ExportGrid returns True.
            If AppCore.ExportGrid(dgDokumenty, dialog.FileName, 0) Then MsgBox(a.u.쭇쬺(), MsgBoxStyle.Information)
        End If
        dialog.Dispose()
    End Sub
    '
    Private Sub dgDokumenty_CellContentClick(ByVal sender As Object, ByVal e As EventArgs)
        ' The checked-row count is recomputed on each content click, so toggling a checkbox
        ' updates the label.
        lblNaleznosciCount.Text = CStr(AppCore.CountCheckedRows(dgDokumenty, 0, True)) + a.u.쭇쮘() + CStr(AppCore.DocumentStore.DiskMessagesCount)
    End Sub
    '
    Private Sub dgDokumenty_DataError(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    '
    Private Sub dgDokumenty_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        ' A RowIndex of -1 is the header row, which has no cells to read.
        If e.RowIndex = -1 Then Exit Sub
        ' Rows whose column 5 text equals a.u.쮯() are skipped.
        If dgDokumenty.Rows(e.RowIndex).Cells(5).EditedFormattedValue.ToString() = a.u.쮯() Then Exit Sub
        ' While the a.u.쮣쭦() setting is above zero, column 9 edits are not checked or saved here.
        ' The setting must convert with CDbl.
        If e.ColumnIndex = 9 And CDbl(AppCore.Settings(a.u.쮣쭦())) > 0 Then Exit Sub
        Dim value As String = dgDokumenty.Rows(e.RowIndex).Cells(e.ColumnIndex).EditedFormattedValue.ToString.Trim
        ' The hidden column 1 holds the row id, which is converted with CInt when saving.
        Dim rowId As String = dgDokumenty.Rows(e.RowIndex).Cells(1).EditedFormattedValue.ToString()
        If value = a.u.쮯() Then Exit Sub
        If e.ColumnIndex = 9 Then
            ' If the text contains one of these markers, it is split on space, semicolon and
            ' comma, and every non-empty piece must pass the check. The first piece that fails
            ' blanks the cell and ends the handler.
            If value.Contains(a.u.쮤쮕()) OrElse value.Contains(a.u.쮣쭚()) OrElse value.Contains(a.u.쮣쭐()) Then
                Dim parts As String() = value.Split(New Char() {" "c, ";"c, ","c}, StringSplitOptions.RemoveEmptyEntries)
                For i As Integer = 0 To parts.Length - 1
                    ' A failing piece blanks the cell, and the handler exits before any save.
                    If AppCore.EmailValidator.IsEmail(parts(i).Trim) = False Then dgDokumenty.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = a.u.쮯() : Exit Sub
                Next
            Else
                ' Without a marker, the whole trimmed text must pass as one address.
                If AppCore.EmailValidator.IsEmail(value.Trim) = False Then dgDokumenty.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = a.u.쮯() : Exit Sub
            End If
            '
            If CBool(AppCore.DocumentStore.UpdateSelectedData(CInt(rowId), value)) Then
                Dim groupValue As String = dgDokumenty.Rows(e.RowIndex).Cells(5).EditedFormattedValue.ToString()
                ' Every other row with the same column 5 text gets the new column 9 value; with
                ' three rows in one group, editing one fills the other two.
                For Each myRow As DataGridViewRow In dgDokumenty.Rows
                    If myRow.Cells(5).Value.ToString = groupValue And myRow.Index <> e.RowIndex Then
                        myRow.Cells(9).Value = value
                    End If
                Next
            End If
        End If
    End Sub
    '
    Private Sub dgDokumenty_CellValidated(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        ' This runs the same checks as CellEndEdit but only blanks an invalid column 9 value; it
        ' neither saves nor copies to other rows.
        If e.RowIndex = -1 Then Exit Sub
        If dgDokumenty.Rows(e.RowIndex).Cells(5).EditedFormattedValue.ToString() = a.u.쮯() Then Exit Sub
        If e.ColumnIndex = 9 And CDbl(AppCore.Settings(a.u.쮣쭦())) > 0 Then Exit Sub
        Dim value As String = dgDokumenty.Rows(e.RowIndex).Cells(e.ColumnIndex).EditedFormattedValue.ToString.Trim
        Dim rowId As String = dgDokumenty.Rows(e.RowIndex).Cells(1).EditedFormattedValue.ToString()
        If value = a.u.쮯() Then Exit Sub
        If e.ColumnIndex = 9 Then
            If value.Contains(a.u.쮤쮕()) OrElse value.Contains(a.u.쮣쭚()) OrElse value.Contains(a.u.쮣쭐()) Then
                Dim parts As String() = value.Split(New Char() {" "c, ";"c, ","c}, StringSplitOptions.RemoveEmptyEntries)
                For i As Integer = 0 To parts.Length - 1
                    If AppCore.EmailValidator.IsEmail(parts(i).Trim) = False Then dgDokumenty.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = a.u.쮯() : Exit Sub
                Next
            Else
                If AppCore.EmailValidator.IsEmail(value.Trim) = False Then dgDokumenty.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = a.u.쮯() : Exit Sub
            End If
        End If
    End Sub
    '
End Class
End Namespace
