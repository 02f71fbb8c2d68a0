' The dialog controls which columns of the main form's document grid are visible and whether they
' size themselves automatically. Every change is applied to FormMain.dgDokumenty as soon as it is
' made, so the save button and the Escape key only close the form. On load the checkbox combo is
' bound to FormMain.ColumnSelection and the stored auto-size setting is read. Each checkbox is
' then matched by position to AppCore.DocumentGridColumns to find the grid column it controls.
Namespace VeltaZa
Public Class FastSearchSettingsForm
    Private Sub SingleFlatsSearchSettingsForm_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If

    End Sub

    Private Sub SingleFlatsSearchSettingsForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.cmbColumns.DataSource = My.Forms.FormMain.ColumnSelection
        Me.cmbColumns.DisplayMemberSingleItem = My.Resources.Resources.gxY
        Me.cmbColumns.DisplayMember = My.Resources.Resources.gyg
        Me.cmbColumns.ValueMember = My.Resources.Resources.gyd
        Me.cmbColumns.DataBindings.DefaultDataSourceUpdateMode = DataSourceUpdateMode.OnPropertyChanged
        ' When the stored value differs from the checkbox's current state, this assignment raises
        ' cbColumnsAutoSize_CheckedChanged, which writes the same value back and reapplies the
        ' grid's sizing mode.
        Me.cbColumnsAutoSize.Checked = AppCore.Settings(My.Resources.Resources.gxo)
    End Sub

    Private Sub cmbColumns_CheckBoxCheckedChanged(sender As Object, e As EventArgs) Handles cmbColumns.CheckBoxCheckedChanged
        ' Every checkbox is checked again on each event, not only the one that changed, so the
        ' grid is brought fully in line with the combo.
        For Each oCheckBox As CheckBox In Me.cmbColumns.CheckBoxItems
            ' The checkbox's index must line up with AppCore.DocumentGridColumns: for example, the
            ' checkbox at index 3 addresses the grid column whose Id is DocumentGridColumns(3).Id.
            Dim iColId = AppCore.DocumentGridColumns(Me.cmbColumns.CheckBoxItems.IndexOf(oCheckBox)).Id
            ' Visible is written only when it differs from the checkbox, so columns that already
            ' match are left untouched.
            If oCheckBox.Checked <> My.Forms.FormMain.dgDokumenty.Columns(iColId).Visible Then
                If oCheckBox.Checked Then
                    My.Forms.FormMain.dgDokumenty.Columns(iColId).Visible = True
                Else
                    My.Forms.FormMain.dgDokumenty.Columns(iColId).Visible = False
                End If
            End If
        Next
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Me.Close()
    End Sub

    Private Sub cbColumnsAutoSize_CheckedChanged(sender As Object, e As EventArgs) Handles cbColumnsAutoSize.CheckedChanged
        AppCore.Settings(My.Resources.Resources.gxo) = cbColumnsAutoSize.Checked
        ' The setting is stored before the grid is changed. Turning it off also passes the grid
        ' and a second stored setting to AppCore.SetColumnWidths.
        If AppCore.Settings(My.Resources.Resources.gxo) Then
            My.Forms.FormMain.dgDokumenty.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        Else
            My.Forms.FormMain.dgDokumenty.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            AppCore.SetColumnWidths(My.Forms.FormMain.dgDokumenty, AppCore.Settings(My.Resources.Resources.gxL))
        End If
    End Sub
End Class
End Namespace
