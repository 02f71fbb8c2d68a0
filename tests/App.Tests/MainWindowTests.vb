Imports System.IO
Imports Xunit
Imports VeltaZa

Public Class MainWindowJobs
    ''' <summary>
    ''' Maps a profile name to its settings file; the profile name is used as given.
    ''' </summary>
    Private Shared Function Profile(name As String) As String
        Return 찰.RunSession.SettingsFile(name)
    End Function

    <Fact>
    Public Sub StartsWithTheDocumentWindowAndSavesItsStateOnClose()
        UI.Run(Sub(form)
                   ' The document grid is expected to have its full set of 23 columns once the
                   ' window is built.
                   Assert.Equal(23, form.dgDokumenty.Columns.Count)
                   ' Both the pages and their order are checked.
                   Assert.Equal({form.TabPage5, form.TabPage6, form.TabPage2}, form.TabControl1.TabPages.Cast(Of TabPage)())
                   Assert.True(form.txtLogFile.Multiline)
                   Assert.Equal(AppGlobals.Paths.DefaultProfileName, form.lblProfile.Text)
                   Assert.Equal(form.MenuStrip1, form.MainMenuStrip)
                   ' The profile row lies under the banner and over the designer's tabs, and the list under it.
                   Assert.True(form.Panel2.Top >= form.Panel4.Bottom AndAlso form.TabControl1.Top >= form.Panel2.Bottom)
                   ' A lower child index is nearer the front in z-order. This places Panel2 ahead
                   ' of MainTabCtrl.
                   Assert.True(form.Controls.GetChildIndex(form.Panel2) < form.Controls.GetChildIndex(form.MainTabCtrl))
                   ' Closing the window writes its state. The file is read after Run, once the
                   ' close has finished.
                   form.Close()
               End Sub)
        Dim saved As String() = File.ReadAllLines(Profile(AppGlobals.Paths.DefaultProfileName))
        ' Only the presence of each "key=" line is checked, not its value.
        For Each key As String In {a.u.쮥쭭, a.u.쭡쭧, a.u.쭡쮃, a.u.쮥쭬, a.u.쮥쮊, a.u.쮥쮖, a.u.쮥쬽}
            Assert.Contains(saved, Function(l) l.StartsWith(key & "="))
        Next
    End Sub

    <Fact>
    Public Sub ProfilesSwitchAndDeleteOnDiskWhileAddingAndTheManagerAskForAdministratorRights()
        UI.Run(Sub(form)
                   ' Adding needs administrator rights, which the hidden group id never matches here.
                   form.NowyToolStripMenuItem.PerformClick()
                   Assert.Equal({a.u.쭇쮧}, UI.Messages)
                   ' The manager opens modally inside the action. With no answers queued, the
                   ' timer closes what it shows and records the box text, which adds the second
                   ' message.
                   Call New ProfileManagerForm().ShowDialog()
                   Assert.Equal({a.u.쭇쮧, Global.My.Resources.Resources.gxd}, UI.Messages)

                   AppCore.Profiles.AddProfile("second")
                   Dim item As New ToolStripMenuItem("second")
                   form.ProfileToolStripMenuItem.DropDownItems.Add(item)
                   ' The handler is bound to the form by name, so the new item switches profiles
                   ' through the window's own code path.
                   AddHandler item.Click, CType([Delegate].CreateDelegate(GetType(EventHandler), form, "UserMapMenuItem_Click"), EventHandler)
                   ' The path is built while the first profile is current, so the delete after the
                   ' switch removes the file from the first profile's folder.
                   Dim gameFolderFile As String = AppCore.Profiles.ProfileFolder & AppGlobals.Paths.GameFolderFile
                   File.WriteAllText(gameFolderFile, "folder")
                   ' Setting the current profile again reloads it, so GameFolder picks up the file
                   ' that was just written.
                   AppCore.Profiles.SetProfile(AppCore.Profiles.ProfileName)
                   Assert.Equal("folder", AppCore.Profiles.GameFolder)
                   ' Clicking the item switches to "second" and updates the label and the tick
                   ' checked below.
                   item.PerformClick()
                   File.Delete(gameFolderFile)
                   Assert.Equal("second", AppCore.Profiles.ProfileName)
                   ' A profile without the folder file has no folder of its own.
                   Assert.Null(AppCore.Profiles.GameFolder)
                   Assert.Equal("second", form.lblProfile.Text)
                   ' A profile with no settings file yet: the sender's classes log into its run log.
                   Assert.False(File.Exists(AppCore.Profiles.RunLogPath))
                   찰.Glowny.Log("second's run")
                   Assert.Equal({찰.a.l.채찈}, File.ReadAllLines(AppCore.Profiles.RunLogPath))
                   Assert.True(item.Checked)
                   Dim folder As String = AppCore.Profiles.ProfileFolder
                   Assert.True(Directory.Exists(folder))
               End Sub)
        ' A No to the delete question leaves "second" as the current profile.
        UI.Run(Sub(form)
                   form.UsunToolStripMenuItem.PerformClick()
                   Assert.Equal("second", AppCore.Profiles.ProfileName)
               End Sub, DialogResult.No)
        ' A Yes removes the profile's folder and falls back to the default profile.
        UI.Run(Sub(form)
                   Dim folder As String = AppCore.Profiles.ProfileFolder
                   form.UsunToolStripMenuItem.PerformClick()
                   Assert.False(Directory.Exists(folder))
                   Assert.Equal(AppGlobals.Paths.DefaultProfileName, AppCore.Profiles.ProfileName)
               End Sub, DialogResult.Yes)
    End Sub

    <Fact>
    Public Sub LogLoadsIntoTheBoxAndClearsAfterTheQuestion()
        UI.Run(Sub(form)
                   ' The profile's log folder may not exist yet, so it is created before the log
                   ' is written.
                   Directory.CreateDirectory(Path.GetDirectoryName(AppCore.Profiles.RunLogPath))
                   File.WriteAllLines(AppCore.Profiles.RunLogPath, {"first run", "second run"})
                   UI.Press(form.btnGetLog)
                   Assert.Contains("second run", form.txtLogFile.Text)
               End Sub)
        UI.Run(Sub(form)
                   UI.Press(form.btn_FlushLog)
                   ' A No to the clear question keeps the loaded log in the box.
                   Assert.Contains("second run", form.txtLogFile.Text)
               End Sub, DialogResult.No)
        UI.Run(Sub(form)
                   UI.Press(form.btn_FlushLog)
                   ' Cleared to the hidden empty text.
                   Assert.Equal(a.u.쮯, form.txtLogFile.Text)
                   Assert.Equal(a.u.쮯, File.ReadAllText(AppCore.Profiles.RunLogPath))
               End Sub, DialogResult.Yes)
    End Sub

    <Fact>
    Public Sub FtpSettingsShowAndSaveToTheProfileWhileEscapeAndCancelDoNot()
        UI.Run(Sub(form)
                   ' The setting is changed in memory before the dialog opens, so the dialog shows
                   ' it in its server box.
                   AppCore.Settings(a.u.쮥쭲) = "ftp.example.test"
                   form.UstawieniaFTPToolStripMenuItem.PerformClick()
               End Sub, UI.Dialog(Sub(f)
                            Dim dialog As FtpSettingsForm = CType(f, FtpSettingsForm)
                            Assert.Equal("ftp.example.test", dialog.txtFTPServer.Text)
                            dialog.txtFTPServer.Text = "other.example.test"
                            dialog.txtFTPPort.Text = "2121"
                            ' Save writes both the server and the port into the profile's settings
                            ' file, checked right after Run.
                            dialog.btnSave.PerformClick()
                        End Sub))
        Dim file As String = 찰.RunSession.SettingsFile(AppCore.Profiles.ProfileName)
        Assert.Contains(a.u.쮥쭲 & "=other.example.test", IO.File.ReadAllLines(file))
        Assert.Contains(a.u.쮥쮴 & "=2121", IO.File.ReadAllLines(file))
        ' Cancel closes the dialog without storing the changed server.
        UI.Run(Sub(form) form.UstawieniaFTPToolStripMenuItem.PerformClick(),
               UI.Dialog(Sub(f)
                   CType(f, FtpSettingsForm).txtFTPServer.Text = "cancelled.example.test"
                   CType(f, FtpSettingsForm).btnCancel.PerformClick()
               End Sub))
        UI.Run(Sub(form) form.UstawieniaFTPToolStripMenuItem.PerformClick(),
               UI.Dialog(Sub(f)
                   CType(f, FtpSettingsForm).txtFTPServer.Text = "escaped.example.test"
                   ' Invoking OnKeyDown with Escape acts like the key press. The assertions below
                   ' show that it closes the dialog without storing anything.
                   f.GetType().GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {New KeyEventArgs(Keys.Escape)})
               End Sub))
        Assert.Contains(a.u.쮥쭲 & "=other.example.test", IO.File.ReadAllLines(file))
        ' Both the file and the in-memory settings still hold the value saved by the first dialog.
        Assert.Equal("other.example.test", AppCore.Settings(a.u.쮥쭲))
    End Sub

    <Fact>
    Public Sub FastSearchSettingsShowHideColumnsAndSwitchAutoSize()
        ' The dialog is kept so that it can be checked after Run has returned.
        Dim shown As Form = Nothing
        UI.Run(Sub(form) form.menuListSettings.PerformClick(),
               UI.Dialog(Sub(f)
                   shown = f
                   Dim dialog As FastSearchSettingsForm = CType(f, FastSearchSettingsForm)
                   ' This is the same default instance that Run passes in, so the dialog's changes
                   ' show on it at once.
                   Dim grid As DataGridView = Global.My.MyProject.Forms.FormMain.dgDokumenty
                   ' The ticks start as the grid shows its columns.
                   Assert.All(AppCore.DocumentGridColumns, Sub(c) Assert.Equal(grid.Columns(c.Id).Visible, dialog.cmbColumns.CheckBoxItems(AppCore.DocumentGridColumns.IndexOf(c)).Checked))
                   Dim box As CheckBox = dialog.cmbColumns.CheckBoxItems(0)
                   ' Unticking hides the first listed column immediately, without Save, and leaves
                   ' the second one shown.
                   box.Checked = False
                   Assert.False(grid.Columns(AppCore.DocumentGridColumns(0).Id).Visible)
                   Assert.True(grid.Columns(AppCore.DocumentGridColumns(1).Id).Visible)
                   box.Checked = True
                   Assert.True(grid.Columns(AppCore.DocumentGridColumns(0).Id).Visible)
                   ' Ticking auto-size sets Fill mode and unticking sets None.
                   dialog.cbColumnsAutoSize.Checked = True
                   Assert.Equal(DataGridViewAutoSizeColumnsMode.Fill, grid.AutoSizeColumnsMode)
                   dialog.cbColumnsAutoSize.Checked = False
                   Assert.Equal(DataGridViewAutoSizeColumnsMode.None, grid.AutoSizeColumnsMode)
                   dialog.btnSave.PerformClick()
               End Sub))
        ' Disposed when it closes, so none of its controls is left to the finalizer.
        Assert.True(shown.IsDisposed)
    End Sub

    <Fact>
    Public Sub MessageTemplatesListTheDefinitionsOfTheDefaultKindAndReportTheFileThatCannotBeRestored()
        UI.Run(Sub(form) form.SzablonyWiadomościToolStripMenuItem.PerformClick(),
               UI.Dialog(Sub(f)
                   Assert.Equal(9, CType(f, TemplatesForm).lstTemplates.Items.Count)
                   f.Close()
               End Sub))
        ' The first template's file, a hidden name, is missing and its restore fails: reported once each.
        Assert.StartsWith(a.u.쬼쮙, UI.Messages(0))
        Assert.StartsWith(a.u.쬼쮑, UI.Messages(1))
    End Sub

    <Fact>
    Public Sub AboutShowsTheVersion()
        UI.Run(Sub(form) form.AboutToolStripMenuItem.PerformClick(),
               UI.Dialog(Sub(f)
                   ' The label shows the full four-part version of the assembly that holds
                   ' FormMain.
                   Assert.Equal(GetType(FormMain).Assembly.GetName().Version.ToString(), CType(f, Okno_O_Programie).lblVersion.Text)
                   f.Close()
               End Sub))
    End Sub

    <Fact>
    Public Sub SearchExportCellCheckAndCsvExportRefuseWhatTheCodeRefuses()
        UI.Run(Sub(form)
                   ' An empty document type makes the search refuse, which gives the first
                   ' message.
                   form.cbDokFilterType.Text = ""
                   UI.Press(form.btnDokFilter)
                   Assert.Equal({a.u.쭇쭀}, UI.Messages)
                   ' CSV export with no ticked document gives the second message.
                   form.menuitemSaveAsCSV.PerformClick()
                   Assert.Equal({a.u.쭇쭀, "Zaznacz co najmniej jeden dokument."}, UI.Messages)

                   ' An e-mail cell that does not pass the check is emptied, and nothing is stored.
                   form.dgDokumenty.Rows.Add(False, "7", "FS", "2026-12-01", "FV 7", "Klient", "", "", False, "not an address")
                   ' Calling the grid's protected OnCellEndEdit raises CellEndEdit for column 9 of
                   ' row 0, as if the user had finished typing there.
                   Dim endEdit = GetType(DataGridView).GetMethod("OnCellEndEdit", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                   endEdit.Invoke(form.dgDokumenty, {New DataGridViewCellEventArgs(9, 0)})
                   Assert.Equal(a.u.쮯, form.dgDokumenty.Rows(0).Cells(9).Value)
                   form.dgDokumenty.Rows.Clear()
               End Sub)
    End Sub
End Class
