Namespace VeltaZa_Config
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditBankAccountForm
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.txtNameContains = New System.Windows.Forms.TextBox()
        Me.cbStash = New System.Windows.Forms.ComboBox()
        Me.cbDocType = New System.Windows.Forms.ComboBox()
        Me.cbTrait = New System.Windows.Forms.ComboBox()
        Me.cbGroup = New System.Windows.Forms.ComboBox()
        Me.cbCountry = New System.Windows.Forms.ComboBox()
        Me.cbCurrency = New System.Windows.Forms.ComboBox()
        Me.cbPrintingScheme = New System.Windows.Forms.ComboBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.chkAssignment = New System.Windows.Forms.CheckBox()
        Me.cbPriority = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cbPayment = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cbCategory = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(73, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Nazwa banku:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(381, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(81, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Kod BIC/SWIFT:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(21, 59)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(50, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Wystawca:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(21, 92)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(79, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Numer konta:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(381, 59)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(38, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Status:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(381, 124)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(36, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Wa²uta:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(23, 127)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(48, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Drukuj w:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(381, 159)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(41, 13)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "Jêzyk FV:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(23, 201)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(92, 13)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "Z Przedsi´biorcy:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(23, 237)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(92, 13)
        Me.Label10.TabIndex = 9
        Me.Label10.Text = "Schemat druku:"
        '
        'txtTitle
        '
        Me.txtTitle.Location = New System.Drawing.Point(120, 21)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(217, 20)
        Me.txtTitle.TabIndex = 1
        '
        'txtNameContains
        '
        Me.txtNameContains.Location = New System.Drawing.Point(120, 89)
        Me.txtNameContains.Name = "txtNameContains"
        Me.txtNameContains.Size = New System.Drawing.Size(217, 20)
        Me.txtNameContains.TabIndex = 4
        '
        'cbStash
        '
        Me.cbStash.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbStash.FormattingEnabled = True
        Me.cbStash.Location = New System.Drawing.Point(120, 54)
        Me.cbStash.Name = "cbStash"
        Me.cbStash.Size = New System.Drawing.Size(217, 21)
        Me.cbStash.TabIndex = 3
        '
        'cbDocType
        '
        Me.cbDocType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDocType.FormattingEnabled = True
        Me.cbDocType.Location = New System.Drawing.Point(468, 20)
        Me.cbDocType.Name = "cbDocType"
        Me.cbDocType.Size = New System.Drawing.Size(95, 21)
        Me.cbDocType.TabIndex = 2
        '
        'cbTrait
        '
        Me.cbTrait.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTrait.FormattingEnabled = True
        Me.cbTrait.Location = New System.Drawing.Point(438, 54)
        Me.cbTrait.Name = "cbTrait"
        Me.cbTrait.Size = New System.Drawing.Size(125, 21)
        Me.cbTrait.TabIndex = 8
        '
        'cbGroup
        '
        Me.cbGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbGroup.FormattingEnabled = True
        Me.cbGroup.Location = New System.Drawing.Point(438, 121)
        Me.cbGroup.Name = "cbGroup"
        Me.cbGroup.Size = New System.Drawing.Size(125, 21)
        Me.cbGroup.TabIndex = 10
        '
        'cbCountry
        '
        Me.cbCountry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCountry.FormattingEnabled = True
        Me.cbCountry.Location = New System.Drawing.Point(120, 124)
        Me.cbCountry.Name = "cbCountry"
        Me.cbCountry.Size = New System.Drawing.Size(217, 21)
        Me.cbCountry.TabIndex = 5
        '
        'cbCurrency
        '
        Me.cbCurrency.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCurrency.FormattingEnabled = True
        Me.cbCurrency.Location = New System.Drawing.Point(438, 156)
        Me.cbCurrency.Name = "cbCurrency"
        Me.cbCurrency.Size = New System.Drawing.Size(125, 21)
        Me.cbCurrency.TabIndex = 11
        '
        'cbPrintingScheme
        '
        Me.cbPrintingScheme.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPrintingScheme.FormattingEnabled = True
        Me.cbPrintingScheme.Location = New System.Drawing.Point(120, 234)
        Me.cbPrintingScheme.Name = "cbPrintingScheme"
        Me.cbPrintingScheme.Size = New System.Drawing.Size(217, 21)
        Me.cbPrintingScheme.TabIndex = 13
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(227, 280)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 14
        Me.btnSave.Text = "Zapisz"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(320, 280)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 15
        Me.btnCancel.Text = "Anuluj"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'chkAssignment
        '
        Me.chkAssignment.AutoSize = True
        Me.chkAssignment.Location = New System.Drawing.Point(121, 202)
        Me.chkAssignment.Name = "chkAssignment"
        Me.chkAssignment.Size = New System.Drawing.Size(15, 14)
        Me.chkAssignment.TabIndex = 7
        Me.chkAssignment.UseVisualStyleBackColor = True
        '
        'cbPriority
        '
        Me.cbPriority.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPriority.FormattingEnabled = True
        Me.cbPriority.Items.AddRange(New Object() {"Niski po poprzedniej", "Wysoki przed nastêpn¹", "Wysoki po poprzedniej", "Niski przed nastêpn¹", "Po dacie wystawienia", "Po dacie ksiêgowania", "Po dacie operacji", "Po dacie odczytu", "Po dacie wyci¹gu", "Przed dat¹ odczytu"})
        Me.cbPriority.Location = New System.Drawing.Point(438, 191)
        Me.cbPriority.Name = "cbPriority"
        Me.cbPriority.Size = New System.Drawing.Size(125, 21)
        Me.cbPriority.TabIndex = 12
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(381, 194)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(45, 13)
        Me.Label11.TabIndex = 23
        Me.Label11.Text = "Priorytet:"
        '
        'cbPayment
        '
        Me.cbPayment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPayment.FormattingEnabled = True
        Me.cbPayment.Location = New System.Drawing.Point(120, 161)
        Me.cbPayment.Name = "cbPayment"
        Me.cbPayment.Size = New System.Drawing.Size(217, 21)
        Me.cbPayment.TabIndex = 6
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(23, 164)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(90, 13)
        Me.Label12.TabIndex = 25
        Me.Label12.Text = "Sposób p³atnoœci"
        '
        'cbCategory
        '
        Me.cbCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCategory.FormattingEnabled = True
        Me.cbCategory.Location = New System.Drawing.Point(438, 88)
        Me.cbCategory.Name = "cbCategory"
        Me.cbCategory.Size = New System.Drawing.Size(125, 21)
        Me.cbCategory.TabIndex = 9
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(381, 91)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(52, 13)
        Me.Label13.TabIndex = 27
        Me.Label13.Text = "Kategoria"
        '
        'EditBankAccountForm
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(588, 327)
        Me.Controls.Add(Me.cbCategory)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.cbPayment)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.cbPriority)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.chkAssignment)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.cbPrintingScheme)
        Me.Controls.Add(Me.cbCurrency)
        Me.Controls.Add(Me.cbCountry)
        Me.Controls.Add(Me.cbGroup)
        Me.Controls.Add(Me.cbTrait)
        Me.Controls.Add(Me.cbDocType)
        Me.Controls.Add(Me.cbStash)
        Me.Controls.Add(Me.txtNameContains)
        Me.Controls.Add(Me.txtTitle)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EditBankAccountForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Nowe konto bankowe"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents txtTitle As TextBox
    Friend WithEvents txtNameContains As TextBox
    Friend WithEvents cbStash As ComboBox
    Friend WithEvents cbDocType As ComboBox
    Friend WithEvents cbTrait As ComboBox
    Friend WithEvents cbGroup As ComboBox
    Friend WithEvents cbCountry As ComboBox
    Friend WithEvents cbCurrency As ComboBox
    Friend WithEvents cbPrintingScheme As ComboBox
    Friend WithEvents btnSave As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents chkAssignment As CheckBox
    Friend WithEvents cbPriority As ComboBox
    Friend WithEvents Label11 As Label
    Friend WithEvents cbPayment As ComboBox
    Friend WithEvents Label12 As Label
    Friend WithEvents cbCategory As ComboBox
    Friend WithEvents Label13 As Label
End Class
End Namespace
