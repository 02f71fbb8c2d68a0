' A dialog lists the profiles returned by AppCore.Profiles and lets the user delete or rename one,
' keeping the scheduler and FormMain's Profile menu in step. Both actions refuse two protected
' names, then call the profile store first and stop if it returns False. After that, they touch
' the scheduler only when the row's fourth column marks the profile as scheduled. Finally they
' reload the grid by calling the Load handler directly and update the matching menu entry. Under
' On Error Resume Next, a statement that throws is skipped and the next one runs.
Imports System.Text.RegularExpressions

Namespace VeltaZa
Public Class ProfileManagerForm

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub ProfileManagerForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' When AppCore.CanManageProfiles returns False the dialog shows a message and closes without loading any profiles.
        If Not AppCore.CanManageProfiles() Then
            MessageBox.Show(My.Resources.Resources.gxd)
            Me.Close()
            Return
        End If
        ' Columns are not generated automatically, so only the designer's columns show. The
        ' handlers read the profile name from cell 0 and the schedule flag from cell 3.
        Dim dtProfiles As DataTable = AppCore.Profiles.GetProfiles(True)
        Me.dgProfiles.AutoGenerateColumns = False
        Me.dgProfiles.DataSource = dtProfiles
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        On Error Resume Next
        If Me.dgProfiles.SelectedRows.Count = 0 Then
            Return
        End If
        Dim sProfile = Me.dgProfiles.SelectedRows(0).Cells(0).Value.ToString
        ' Two names are refused: one fixed resource string and the current value of ProfileName.
        Select Case sProfile
            ' Select Case takes the first match, so a name equal to both this resource and
            ' ProfileName gets this message.
            Case My.Resources.Resources.gwX
                MsgBox(My.Resources.Resources.gwT, MsgBoxStyle.Exclamation)
                Exit Sub
            Case AppCore.Profiles.ProfileName
                MsgBox(My.Resources.Resources.gwR, MsgBoxStyle.Exclamation)
                Exit Sub
        End Select

        Dim dlgResult = MessageBox.Show(My.Resources.Resources.gxS & sProfile & My.Resources.Resources.gvH, My.Resources.Resources.gxI, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If dlgResult = Windows.Forms.DialogResult.Yes Then
            ' Deleting from the profile store comes first. If it fails, the scheduler, the grid
            ' and the menu all stay as they were.
            If Not AppCore.Profiles.DeleteProfile(sProfile) Then Exit Sub
            ' The schedule cell text is converted to Boolean, so only scheduled profiles reach
            ' Scheduler.Usun.
            If Me.dgProfiles.SelectedRows(0).Cells(3).Value.ToString() <> My.Resources.Resources.ftB Then
                If Me.dgProfiles.SelectedRows(0).Cells(3).Value.ToString() Then
                    Scheduler.Usun(sProfile)
                End If
            End If
            ' Calling the Load handler again re-queries the profiles, and it also repeats the
            ' CanManageProfiles check, which can close the dialog.
            ProfileManagerForm_Load(Nothing, Nothing)
            ' The search starts at index 2, after the menu's two fixed entries (new and delete).
            ' It stops after the first match, so removing an item inside the loop never skips one.
            For iCounter As Integer = 2 To My.Forms.FormMain.ProfileToolStripMenuItem.DropDownItems.Count - 1
                Dim oMenuItem As ToolStripMenuItem = CType(My.Forms.FormMain.ProfileToolStripMenuItem.DropDownItems(iCounter), ToolStripMenuItem)
                If oMenuItem.Text = sProfile Then
                    My.Forms.FormMain.ProfileToolStripMenuItem.DropDownItems.RemoveAt(iCounter)
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Sub btnRename_Click(sender As Object, e As EventArgs) Handles btnRename.Click
        On Error Resume Next
        If Me.dgProfiles.SelectedRows.Count = 0 Then
            Return
        End If
        Dim sProfile = Me.dgProfiles.SelectedRows(0).Cells(0).Value.ToString

        Select Case sProfile
            Case My.Resources.Resources.gwX
                MsgBox(My.Resources.Resources.gwZ, MsgBoxStyle.Exclamation)
                Exit Sub
            Case AppCore.Profiles.ProfileName
                MsgBox(My.Resources.Resources.gwR, MsgBoxStyle.Exclamation)
                Exit Sub
        End Select

        ' The ftB resource is both the box's default response and the value that cancels the
        ' rename below.
        Dim sNewProfile = InputBox(My.Resources.Resources.gwN & sProfile, My.Resources.Resources.gwP, My.Resources.Resources.ftB)
        If sNewProfile = My.Resources.Resources.ftB Then
            Exit Sub
        End If

        ' The new name must match the gvS pattern. This check runs before the existence check, so
        ' a rejected name never reaches the profile store.
        If Not Regex.IsMatch(sNewProfile, My.Resources.Resources.gvS) Then
            MsgBox(My.Resources.Resources.gvY, MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' The rename only goes ahead to a name for which no profile file exists.
        If AppCore.Profiles.ProfileFileExists(sNewProfile) Then
            MsgBox(My.Resources.Resources.gwx, MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' The profile is renamed before its schedule is moved, so a failed rename leaves the
        ' schedule under the old name.
        If Not AppCore.Profiles.RenameProfile(sProfile, sNewProfile) Then Exit Sub

        If Me.dgProfiles.SelectedRows(0).Cells(3).Value.ToString() <> My.Resources.Resources.ftB Then
            If Me.dgProfiles.SelectedRows(0).Cells(3).Value.ToString() Then
                ' The schedule under the old name is removed here. A new one is then set up by
                ' launching this same executable through the shell, with the ftM verb and the new
                ' name placed between the gwE and gxm resources as its arguments.
                Scheduler.Usun(sProfile)

                Dim objProc As New ProcessStartInfo
                objProc.UseShellExecute = True
                objProc.WorkingDirectory = Environment.CurrentDirectory
                objProc.FileName = Application.ExecutablePath
                objProc.Verb = My.Resources.Resources.ftM
                objProc.Arguments = My.Resources.Resources.gwE & sNewProfile & My.Resources.Resources.gxm

                Dim objScheduler As Process
                objScheduler = Process.Start(objProc)
            End If
        End If

        ProfileManagerForm_Load(Nothing, Nothing)
        ' This uses the same search as the delete path, but it relabels the first matching menu
        ' item instead of removing it.
        For iCounter As Integer = 2 To My.Forms.FormMain.ProfileToolStripMenuItem.DropDownItems.Count - 1
            Dim oMenuItem As ToolStripMenuItem = CType(My.Forms.FormMain.ProfileToolStripMenuItem.DropDownItems(iCounter), ToolStripMenuItem)
            If oMenuItem.Text = sProfile Then
                CType(My.Forms.FormMain.ProfileToolStripMenuItem.DropDownItems(iCounter), ToolStripMenuItem).Text = sNewProfile
                Exit For
            End If
        Next
    End Sub
End Class
End Namespace
