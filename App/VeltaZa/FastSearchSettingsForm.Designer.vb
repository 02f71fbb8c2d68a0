Namespace VeltaZa
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FastSearchSettingsForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim CheckBoxProperties1 As PresentationControls.CheckBoxProperties = New PresentationControls.CheckBoxProperties()
        Me.cmbColumns = New PresentationControls.CheckBoxComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbColumnsAutoSize = New System.Windows.Forms.CheckBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cmbColumns
        '
        CheckBoxProperties1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmbColumns.CheckBoxProperties = CheckBoxProperties1
        Me.cmbColumns.DisplayMemberSingleItem = Global.My.Resources.Resources.ftB
        Me.cmbColumns.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbColumns.FormattingEnabled = True
        Me.cmbColumns.Location = New System.Drawing.Point(127, 36)
        Me.cmbColumns.Name = Global.My.Resources.Resources.gwM
        Me.cmbColumns.Size = New System.Drawing.Size(281, 21)
        Me.cmbColumns.TabIndex = 17
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 39)
        Me.Label1.Name = Global.My.Resources.Resources.gwO
        Me.Label1.Size = New System.Drawing.Size(97, 13)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = Global.My.Resources.Resources.gwS
        '
        'cbColumnsAutoSize
        '
        Me.cbColumnsAutoSize.AutoSize = True
        Me.cbColumnsAutoSize.Location = New System.Drawing.Point(15, 76)
        Me.cbColumnsAutoSize.Name = Global.My.Resources.Resources.gwQ
        Me.cbColumnsAutoSize.Size = New System.Drawing.Size(293, 17)
        Me.cbColumnsAutoSize.TabIndex = 19
        Me.cbColumnsAutoSize.Text = Global.My.Resources.Resources.gwU
        Me.cbColumnsAutoSize.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(178, 117)
        Me.btnSave.Name = Global.My.Resources.Resources.gxE
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 20
        Me.btnSave.Text = Global.My.Resources.Resources.gwW
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'FastSearchSettingsForm
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(433, 164)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.cbColumnsAutoSize)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbColumns)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Global.My.Resources.Resources.gxw
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = Global.My.Resources.Resources.gxK
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbColumns As PresentationControls.CheckBoxComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents cbColumnsAutoSize As CheckBox
    Friend WithEvents btnSave As Button
End Class
End Namespace
