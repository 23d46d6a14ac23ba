Partial Public Class BankRecAdjustment
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Public WithEvents grpType As System.Windows.Forms.GroupBox
	Friend WithEvents rbTypePayment As System.Windows.Forms.RadioButton
	Public WithEvents lblDate As System.Windows.Forms.Label
	Public WithEvents lblVATCode As System.Windows.Forms.Label
	Public WithEvents lblNarrative As System.Windows.Forms.Label
	Public WithEvents lblAmount As System.Windows.Forms.Label
	Public WithEvents lblReference As System.Windows.Forms.Label
	Public WithEvents lblNomCode As System.Windows.Forms.Label
	Friend WithEvents dtpAdjustmentDate As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
	Public WithEvents txtNarrative As System.Windows.Forms.TextBox
	Friend WithEvents txtReference As System.Windows.Forms.TextBox
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents cmdSave As System.Windows.Forms.Button
	Public WithEvents pnlButtons As System.Windows.Forms.Panel
	Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Public WithEvents pnlType As System.Windows.Forms.Panel
	Public WithEvents rbTypeReceipt As System.Windows.Forms.RadioButton
	Private WithEvents txtAmount As Infragistics.Win.UltraWinEditors.UltraNumericEditor
	Friend WithEvents NomCodeCombo1 As Codes.UI.Win.NomCodeCombo
	Friend WithEvents VatCombo1 As Codes.UI.Win.VATCombo
  Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.GroupBox1 = New System.Windows.Forms.GroupBox
    Me.VatCombo1 = New BRAROZO.SME.Codes.UI.Win.VATCombo
    Me.NomCodeCombo1 = New BRAROZO.SME.Codes.UI.Win.NomCodeCombo
    Me.txtReference = New System.Windows.Forms.TextBox
    Me.txtAmount = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Me.txtNarrative = New System.Windows.Forms.TextBox
    Me.dtpAdjustmentDate = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Me.lblNomCode = New System.Windows.Forms.Label
    Me.lblReference = New System.Windows.Forms.Label
    Me.lblAmount = New System.Windows.Forms.Label
    Me.lblNarrative = New System.Windows.Forms.Label
    Me.lblVATCode = New System.Windows.Forms.Label
    Me.lblDate = New System.Windows.Forms.Label
    Me.pnlType = New System.Windows.Forms.Panel
    Me.grpType = New System.Windows.Forms.GroupBox
    Me.rbTypePayment = New System.Windows.Forms.RadioButton
    Me.rbTypeReceipt = New System.Windows.Forms.RadioButton
    Me.pnlButtons = New System.Windows.Forms.Panel
    Me.cmdSave = New System.Windows.Forms.Button
    Me.cmdCancel = New System.Windows.Forms.Button
    Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
    Me.GroupBox1.SuspendLayout()
    CType(Me.txtAmount, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dtpAdjustmentDate, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.pnlType.SuspendLayout()
    Me.grpType.SuspendLayout()
    Me.pnlButtons.SuspendLayout()
    Me.SuspendLayout()
    '
    'GroupBox1
    '
    Me.GroupBox1.Controls.Add(Me.VatCombo1)
    Me.GroupBox1.Controls.Add(Me.NomCodeCombo1)
    Me.GroupBox1.Controls.Add(Me.txtReference)
    Me.GroupBox1.Controls.Add(Me.txtAmount)
    Me.GroupBox1.Controls.Add(Me.txtNarrative)
    Me.GroupBox1.Controls.Add(Me.dtpAdjustmentDate)
    Me.GroupBox1.Controls.Add(Me.lblNomCode)
    Me.GroupBox1.Controls.Add(Me.lblReference)
    Me.GroupBox1.Controls.Add(Me.lblAmount)
    Me.GroupBox1.Controls.Add(Me.lblNarrative)
    Me.GroupBox1.Controls.Add(Me.lblVATCode)
    Me.GroupBox1.Controls.Add(Me.lblDate)
    Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.GroupBox1.Location = New System.Drawing.Point(7, 63)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(434, 152)
    Me.GroupBox1.TabIndex = 1
    Me.GroupBox1.TabStop = False
    Me.GroupBox1.Text = "Adjustment Details"
    '
    'VatCombo1
    '
    Me.VatCombo1.Location = New System.Drawing.Point(80, 56)
    Me.VatCombo1.Name = "VatCombo1"
    Me.VatCombo1.setAppEngine = Nothing
    Me.VatCombo1.Size = New System.Drawing.Size(120, 21)
    Me.VatCombo1.TabIndex = 5
    Me.VatCombo1.VATDescription = Nothing
    '
    'NomCodeCombo1
    '
    Me.NomCodeCombo1.Location = New System.Drawing.Point(304, 56)
    Me.NomCodeCombo1.Name = "NomCodeCombo1"
    Me.NomCodeCombo1.NomDescription = Nothing
    Me.NomCodeCombo1.setAppEngine = Nothing
    Me.NomCodeCombo1.Size = New System.Drawing.Size(118, 24)
    Me.NomCodeCombo1.TabIndex = 7
    '
    'txtReference
    '
    Me.txtReference.Location = New System.Drawing.Point(304, 24)
    Me.txtReference.MaxLength = 10
    Me.txtReference.Name = "txtReference"
    Me.txtReference.Size = New System.Drawing.Size(120, 20)
    Me.txtReference.TabIndex = 3
    Me.txtReference.Text = ""
    '
    'txtAmount
    '
    Me.txtAmount.FormatString = "#0.00"
    Me.txtAmount.Location = New System.Drawing.Point(80, 120)
    Me.txtAmount.Name = "txtAmount"
    Me.txtAmount.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double
    Me.txtAmount.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
    Me.txtAmount.Size = New System.Drawing.Size(120, 21)
    Me.txtAmount.TabIndex = 11
    '
    'txtNarrative
    '
    Me.txtNarrative.Location = New System.Drawing.Point(80, 88)
    Me.txtNarrative.MaxLength = 255
    Me.txtNarrative.Name = "txtNarrative"
    Me.txtNarrative.Size = New System.Drawing.Size(344, 20)
    Me.txtNarrative.TabIndex = 9
    Me.txtNarrative.Text = ""
    '
    'dtpAdjustmentDate
    '
    Me.dtpAdjustmentDate.DateTime = New Date(2004, 3, 3, 0, 0, 0, 0)
    Me.dtpAdjustmentDate.Location = New System.Drawing.Point(80, 24)
    Me.dtpAdjustmentDate.Name = "dtpAdjustmentDate"
    Me.dtpAdjustmentDate.Size = New System.Drawing.Size(120, 21)
    Me.dtpAdjustmentDate.TabIndex = 1
    Me.dtpAdjustmentDate.Value = New Date(2004, 3, 3, 0, 0, 0, 0)
    '
    'lblNomCode
    '
    Me.lblNomCode.Location = New System.Drawing.Point(224, 56)
    Me.lblNomCode.Name = "lblNomCode"
    Me.lblNomCode.Size = New System.Drawing.Size(80, 23)
    Me.lblNomCode.TabIndex = 6
    Me.lblNomCode.Text = "Nominal Code:"
    Me.lblNomCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblReference
    '
    Me.lblReference.Location = New System.Drawing.Point(224, 24)
    Me.lblReference.Name = "lblReference"
    Me.lblReference.Size = New System.Drawing.Size(80, 23)
    Me.lblReference.TabIndex = 2
    Me.lblReference.Text = "Reference:"
    Me.lblReference.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblAmount
    '
    Me.lblAmount.Location = New System.Drawing.Point(16, 120)
    Me.lblAmount.Name = "lblAmount"
    Me.lblAmount.Size = New System.Drawing.Size(64, 23)
    Me.lblAmount.TabIndex = 10
    Me.lblAmount.Text = "Amount:"
    Me.lblAmount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblNarrative
    '
    Me.lblNarrative.Location = New System.Drawing.Point(16, 88)
    Me.lblNarrative.Name = "lblNarrative"
    Me.lblNarrative.Size = New System.Drawing.Size(64, 23)
    Me.lblNarrative.TabIndex = 8
    Me.lblNarrative.Text = "Narrative:"
    Me.lblNarrative.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblVATCode
    '
    Me.lblVATCode.Location = New System.Drawing.Point(16, 56)
    Me.lblVATCode.Name = "lblVATCode"
    Me.lblVATCode.Size = New System.Drawing.Size(64, 23)
    Me.lblVATCode.TabIndex = 4
    Me.lblVATCode.Text = "VAT Code:"
    Me.lblVATCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblDate
    '
    Me.lblDate.Location = New System.Drawing.Point(16, 24)
    Me.lblDate.Name = "lblDate"
    Me.lblDate.Size = New System.Drawing.Size(64, 23)
    Me.lblDate.TabIndex = 0
    Me.lblDate.Text = "Date:"
    Me.lblDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'pnlType
    '
    Me.pnlType.Controls.Add(Me.grpType)
    Me.pnlType.Dock = System.Windows.Forms.DockStyle.Top
    Me.pnlType.DockPadding.Bottom = 10
    Me.pnlType.Location = New System.Drawing.Point(7, 7)
    Me.pnlType.Name = "pnlType"
    Me.pnlType.Size = New System.Drawing.Size(434, 56)
    Me.pnlType.TabIndex = 0
    '
    'grpType
    '
    Me.grpType.Controls.Add(Me.rbTypePayment)
    Me.grpType.Controls.Add(Me.rbTypeReceipt)
    Me.grpType.Dock = System.Windows.Forms.DockStyle.Top
    Me.grpType.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.grpType.Location = New System.Drawing.Point(0, 0)
    Me.grpType.Name = "grpType"
    Me.grpType.Size = New System.Drawing.Size(434, 48)
    Me.grpType.TabIndex = 0
    Me.grpType.TabStop = False
    Me.grpType.Text = "Type"
    '
    'rbTypePayment
    '
    Me.rbTypePayment.Location = New System.Drawing.Point(112, 16)
    Me.rbTypePayment.Name = "rbTypePayment"
    Me.rbTypePayment.Size = New System.Drawing.Size(72, 24)
    Me.rbTypePayment.TabIndex = 1
    Me.rbTypePayment.Text = "Payment"
    '
    'rbTypeReceipt
    '
    Me.rbTypeReceipt.Checked = True
    Me.rbTypeReceipt.Location = New System.Drawing.Point(32, 16)
    Me.rbTypeReceipt.Name = "rbTypeReceipt"
    Me.rbTypeReceipt.Size = New System.Drawing.Size(72, 24)
    Me.rbTypeReceipt.TabIndex = 0
    Me.rbTypeReceipt.TabStop = True
    Me.rbTypeReceipt.Text = "Receipt"
    '
    'pnlButtons
    '
    Me.pnlButtons.Controls.Add(Me.cmdSave)
    Me.pnlButtons.Controls.Add(Me.cmdCancel)
    Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.pnlButtons.DockPadding.Top = 10
    Me.pnlButtons.Location = New System.Drawing.Point(7, 215)
    Me.pnlButtons.Name = "pnlButtons"
    Me.pnlButtons.Size = New System.Drawing.Size(434, 40)
    Me.pnlButtons.TabIndex = 2
    '
    'cmdSave
    '
    Me.cmdSave.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
    Me.cmdSave.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.cmdSave.Location = New System.Drawing.Point(264, 16)
    Me.cmdSave.Name = "cmdSave"
    Me.cmdSave.TabIndex = 0
    Me.cmdSave.Text = "&Save"
    '
    'cmdCancel
    '
    Me.cmdCancel.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
    Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.cmdCancel.Location = New System.Drawing.Point(349, 16)
    Me.cmdCancel.Name = "cmdCancel"
    Me.cmdCancel.TabIndex = 1
    Me.cmdCancel.Text = "&Cancel"
    '
    'BankRecAdjustment
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.BackColor = System.Drawing.Color.GhostWhite
    Me.ClientSize = New System.Drawing.Size(448, 262)
    Me.Controls.Add(Me.GroupBox1)
    Me.Controls.Add(Me.pnlType)
    Me.Controls.Add(Me.pnlButtons)
    Me.DockPadding.All = 7
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "BankRecAdjustment"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Adjustment"
    Me.GroupBox1.ResumeLayout(False)
    CType(Me.txtAmount, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dtpAdjustmentDate, System.ComponentModel.ISupportInitialize).EndInit()
    Me.pnlType.ResumeLayout(False)
    Me.grpType.ResumeLayout(False)
    Me.pnlButtons.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

End Class
