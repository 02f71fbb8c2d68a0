Namespace VeltaZa
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProgressForm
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
        Me.pbCurrent = New System.Windows.Forms.ProgressBar()
        Me.lblCurrent = New System.Windows.Forms.Label()
        Me.pbTotal = New System.Windows.Forms.ProgressBar()
        Me.btnInterrupt = New System.Windows.Forms.Button()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.pnlHeader.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pbCurrent
        '
        Me.pbCurrent.Location = New System.Drawing.Point(24, 122)
        Me.pbCurrent.Name = "ProgressBar1"
        Me.pbCurrent.Size = New System.Drawing.Size(280, 38)
        Me.pbCurrent.TabIndex = 0
        '
        'lblCurrent
        '
        Me.lblCurrent.AutoEllipsis = True
        Me.lblCurrent.Location = New System.Drawing.Point(24, 59)
        Me.lblCurrent.Name = "lblDescription"
        Me.lblCurrent.Size = New System.Drawing.Size(280, 23)
        Me.lblCurrent.TabIndex = 1
        Me.lblCurrent.Text = "ProgressBar1"
        Me.lblCurrent.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pbTotal
        '
        Me.pbTotal.Location = New System.Drawing.Point(24, 96)
        Me.pbTotal.Name = "OverallProgress"
        Me.pbTotal.Size = New System.Drawing.Size(280, 20)
        Me.pbTotal.TabIndex = 2
        '
        'btnInterrupt
        '
        Me.btnInterrupt.Location = New System.Drawing.Point(128, 172)
        Me.btnInterrupt.Name = "btnInterrupt"
        Me.btnInterrupt.Size = New System.Drawing.Size(75, 23)
        Me.btnInterrupt.TabIndex = 3
        Me.btnInterrupt.Text = "Przerwij"
        Me.btnInterrupt.UseVisualStyleBackColor = True
        '
        'pnlHeader
        '
        Me.pnlHeader.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(6, Byte), Integer), CType(CType(6, Byte), Integer))
        Me.pnlHeader.Controls.Add(Me.PictureBox1)
        Me.pnlHeader.Location = New System.Drawing.Point(-2, -5)
        Me.pnlHeader.Name = "Panel"
        Me.pnlHeader.Size = New System.Drawing.Size(336, 48)
        Me.pnlHeader.TabIndex = 4
        '
        'PictureBox1
        '
        Me.PictureBox1.ErrorImage = Nothing
        Me.PictureBox1.Image = Global.My.Resources.Resources.VeltaZa
        Me.PictureBox1.InitialImage = Nothing
        Me.PictureBox1.Location = New System.Drawing.Point(137, -3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(60, 60)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'ProgressForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnInterrupt
        Me.ClientSize = New System.Drawing.Size(329, 210)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.btnInterrupt)
        Me.Controls.Add(Me.pbTotal)
        Me.Controls.Add(Me.lblCurrent)
        Me.Controls.Add(Me.pbCurrent)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "쮯"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Postęp"
        Me.pnlHeader.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblCurrent As System.Windows.Forms.Label
    Public WithEvents pbCurrent As System.Windows.Forms.ProgressBar
    Public WithEvents pbTotal As System.Windows.Forms.ProgressBar
    Friend WithEvents btnInterrupt As Button
    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
End Namespace
