' Switches the active settings profile from a menu, restores filter checkboxes from stored
' settings, and saves layout settings when the form closes. All handlers share the
' AppCore.Settings store, saved under AppCore.Profiles.ProfileName. On a profile switch, the
' current column selection is saved under the outgoing profile first. The new profile is then set,
' its settings loaded and the form rebuilt.
Namespace VeltaZa
Partial Public Class FormMain

    Private Sub UserMapMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' With On Error Resume Next, a failing step is skipped and the remaining steps still run.
        On Error Resume Next
        ' Unchecks every item so that only the clicked profile is checked afterwards.
        For Each ToolMItms In ProfileToolStripMenuItem.DropDownItems
            If TypeOf ToolMItms Is ToolStripMenuItem Then
                CType(ToolMItms, ToolStripMenuItem).Checked = False
            End If
        Next
        ' Skipped when the profile name is empty, so nothing is saved under an unnamed section.
        If AppCore.Profiles.ProfileName.Length > 0 Then
            AppCore.Settings(a.u.쮥쭭()) = AppCore.GetSelectedColumnIds(ColumnSelection)
            AppCore.Config.Save(False)
        End If
        AppCore.Profiles.SetProfile(CType(sender, ToolStripMenuItem).Text)
        CType(sender, ToolStripMenuItem).Checked = True
        ' The new profile's settings must be loaded before the flag test below reads them.
        AppCore.Config.LoadSettings()
        If AppCore.Settings(a.u.쮣쮉()) Then
            My.Forms.ProfileSwitchedForm.ProfileName = CType(sender, ToolStripMenuItem).Text
            My.Forms.ProfileSwitchedForm.ShowDialog()
        End If
        LoadProfile(True, True)
        쬹쮑 = False
    End Sub

    ''' <summary>
    ''' Ustaw grupy jako domy˜lne
    ''' </summary>
    Public Sub SetDefaultGroups()
        On Error Resume Next
        Call AppCore.SetCheckedIds(cbFilterStash, AppCore.Settings(a.u.쭡쭎).Split(CChar(a.u.쮤)).ToList)
        Call AppCore.SetCheckedIds(cbFilterTrait, AppCore.Settings(a.u.쭡쭑).Split(CChar(a.u.쮤)).ToList)
        Call AppCore.SetCheckedIds(cbFilterGroup, AppCore.Settings(a.u.쭡쮬).Split(CChar(a.u.쮤)).ToList)
        CType(cbDokFilterType, ComboBox).Text = a.u.쮯
        CType(cbHistoryFilterType, ComboBox).Text = a.u.쮯
        cbDokFilterType.ClearSelection()
        cbHistoryFilterType.ClearSelection()

        ' Each name is trimmed before lookup, so stored names with surrounding spaces still match
        ' the item keys.
        For Each groupName In AppCore.Settings(a.u.쭡쭷).Split(CChar(a.u.쮤))
            CType(cbDokFilterType.CheckBoxItems(groupName.Trim()), CheckBox).Checked = True
            CType(cbHistoryFilterType.CheckBoxItems(groupName.Trim()), CheckBox).Checked = True
        Next
    End Sub

    Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' The size is stored only in the normal state, so maximized or minimized dimensions never
        ' replace it.
        If WindowState = FormWindowState.Normal Then
            AppCore.Settings(a.u.쮥쭞) = Size.Width & a.u.쮣쭐 & Size.Height
        End If
        AppCore.Settings(a.u.쮥쭭) = AppCore.GetSelectedColumnIds(ColumnSelection)
        AppCore.Settings(a.u.쭡쭧) = AppCore.GetColumnWidths(dgDokumenty)

        IniFile.Write(AppCore.Profiles.ProfileName, a.u.쮥쭭, AppCore.Settings(a.u.쮥쭭), a.u.쮤쭑)
        IniFile.Write(AppCore.Profiles.ProfileName, a.u.쭡쭧, AppCore.Settings(a.u.쭡쭧), a.u.쮤쭑)
        IniFile.Write(AppCore.Profiles.ProfileName, a.u.쭡쮃, AppCore.Settings(a.u.쭡쮃), a.u.쮤쭑)

        IniFile.Write(AppCore.Profiles.ProfileName, a.u.쮥쭬, AppCore.Settings(a.u.쮥쭬), a.u.쮤쭑)
        IniFile.Write(AppCore.Profiles.ProfileName, a.u.쮥쮊, AppCore.Settings(a.u.쮥쮊), a.u.쮤쭑)
        ' The value written here is the window size captured above.
        IniFile.Write(AppCore.Profiles.ProfileName, a.u.쮥쮖, AppCore.Settings(a.u.쮥쭞), a.u.쮤쭑)
        IniFile.Write(AppCore.Profiles.ProfileName, a.u.쮥쬽, AppCore.Settings(a.u.쮥쬽), a.u.쮤쭑)
        AppCore.TrimLog()
    End Sub

    Private Sub Form_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' When this check returns False, a warning is shown and text is appended to the window
        ' title.
        If AppCore.쮤쭜.쯿() = False Then
            MsgBox(a.u.쭇쮍, MsgBoxStyle.Exclamation)
            Text &= a.u.쭇쮙
        End If
    End Sub

End Class
End Namespace
