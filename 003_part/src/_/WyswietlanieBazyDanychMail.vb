Namespace 쬶
Partial Public Class WyswietlanieBazyDanychMail
    Inherits Form

    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ToolStripMenuItem4 As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents ToolStripMenuItem5 As ToolStripMenuItem
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents BackgroundWorker2 As System.ComponentModel.BackgroundWorker
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label4 As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Label5 As Label
    Friend WithEvents ToolStripMenuItem6 As ToolStripMenuItem
    Friend WithEvents Button1 As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents DateTimePicker1 As DateTimePicker
    Friend WithEvents Label7 As Label
    Friend WithEvents DateTimePicker2 As DateTimePicker
    Friend WithEvents Label8 As Label
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents BackgroundWorker3 As System.ComponentModel.BackgroundWorker
    Friend WithEvents Label9 As Label
    Friend WithEvents DateTimePicker3 As DateTimePicker
    Friend WithEvents Label10 As Label
    Friend WithEvents DateTimePicker4 As DateTimePicker
    Friend WithEvents Label11 As Label
    Friend WithEvents CheckBoxComboBox1 As PresentationControls.CheckBoxComboBox

    Private Sub UserMapMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Any failing step is skipped and the rest still run, so the clicked item is checked even
        ' if an earlier step fails.
        On Error Resume Next
        ' Every item is unchecked first, so only the clicked one ends up checked. The type test
        ' passes over separators.
        For Each ToolMItms In UserMapMenu.DropDownItems
            If TypeOf ToolMItms Is ToolStripMenuItem Then
                CType(ToolMItms, ToolStripMenuItem).Checked = False
            End If
        Next
        If 쮏.쮤쭚.쬹쭀.Length > 0 Then
            쮏.쮤쭈(a.u.쮥쭭()) = 쮏.쬶(쮠쭙)
            쮏.쮤쭢.쬶(False)
        End If
        쮏.쮤쭚.쬶(CType(sender, ToolStripMenuItem).Text)
        CType(sender, ToolStripMenuItem).Checked = True
        쮏.쮤쭢.쭡()
        If 쮏.쮤쭈(a.u.쮣쮉()) Then
            Global.쬶.쭪.쮥쮲.쮭.쭡쮗 = CType(sender, ToolStripMenuItem).Text
            Global.쬶.쭪.쮥쮲.쮭.ShowDialog()
        End If
        쬶(True, True)
        쬹쮑 = False
    End Sub

    ''' <summary>
    ''' Ustaw grupy jako domy˜lne
    ''' </summary>
    Public Sub SetDefaultGroups()
        On Error Resume Next
        ' Each stored list is split on one character; CChar keeps only the first character of the
        ' separator.
        Call 쮏.쬶(쭲, 쮏.쮤쭈(a.u.쭡쭎).Split(CChar(a.u.쮤)).ToList)
        Call 쮏.쬶(쮁, 쮏.쮤쭈(a.u.쭡쭑).Split(CChar(a.u.쮤)).ToList)
        Call 쮏.쬶(쮛, 쮏.쮤쭈(a.u.쭡쮬).Split(CChar(a.u.쮤)).ToList)
        ' The text and selection are cleared first, so only the default groups remain checked.
        CType(쭶(), ComboBox).Text = a.u.쮯
        CType(CheckBoxComboBox1, ComboBox).Text = a.u.쮯
        쭶.ClearSelection()
        CheckBoxComboBox1.ClearSelection()

        ' Names are trimmed before lookup. A lookup that fails is skipped and the loop goes on.
        For Each groupName In 쮏.쮤쭈(a.u.쭡쭷).Split(CChar(a.u.쮤))
            CType(쭶.CheckBoxItems(groupName.Trim()), CheckBox).Checked = True
            CType(CheckBoxComboBox1.CheckBoxItems(groupName.Trim()), CheckBox).Checked = True
        Next
    End Sub

    Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' The size is stored only in the normal state, so a maximized or minimized size is not
        ' saved as the window size.
        If WindowState = FormWindowState.Normal Then
            쮏.쮤쭈(a.u.쮥쭞) = Size.Width & a.u.쮣쭐 & Size.Height
        End If
        쮏.쮤쭈(a.u.쮥쭭) = 쮏.쬶(쮠쭙)
        쮏.쮤쭈(a.u.쭡쭧) = 쮏.쬶(CType(쮀, DataGridView))

        ' These writes read the values set just above, so those assignments must come first.
        Global.쬶.쮙.쬶(쮏.쮤쭚.쬹쭀, a.u.쮥쭭, 쮏.쮤쭈(a.u.쮥쭭), a.u.쮤쭑)
        Global.쬶.쮙.쬶(쮏.쮤쭚.쬹쭀, a.u.쭡쭧, 쮏.쮤쭈(a.u.쭡쭧), a.u.쮤쭑)
        Global.쬶.쮙.쬶(쮏.쮤쭚.쬹쭀, a.u.쭡쮃, 쮏.쮤쭈(a.u.쭡쮃), a.u.쮤쭑)

        Global.쬶.쮙.쬶(쮏.쮤쭚.쬹쭀, a.u.쮥쭬, 쮏.쮤쭈(a.u.쮥쭬), a.u.쮤쭑)
        Global.쬶.쮙.쬶(쮏.쮤쭚.쬹쭀, a.u.쮥쮊, 쮏.쮤쭈(a.u.쮥쮊), a.u.쮤쭑)
        Global.쬶.쮙.쬶(쮏.쮤쭚.쬹쭀, a.u.쮥쮖, 쮏.쮤쭈(a.u.쮥쭞), a.u.쮤쭑)
        Global.쬶.쮙.쬶(쮏.쮤쭚.쬹쭀, a.u.쮥쬽, 쮏.쮤쭈(a.u.쮥쬽), a.u.쮤쭑)
        쮏.쮤()
    End Sub

    Private Sub Form_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If 쮏.쮤쭜.쮥 = False Then
            MsgBox(a.u.쭇쮍, MsgBoxStyle.Exclamation)
            Text &= a.u.쭇쮙
        End If
    End Sub

End Class
End Namespace
