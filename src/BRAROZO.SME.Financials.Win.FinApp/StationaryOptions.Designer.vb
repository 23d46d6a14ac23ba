<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StationaryOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents grpInvoice As System.Windows.Forms.GroupBox
    Friend WithEvents chkInvLogo As System.Windows.Forms.CheckBox
    Friend WithEvents optInvPlainPaper As System.Windows.Forms.RadioButton
    Friend WithEvents optInvPrePrinted As System.Windows.Forms.RadioButton
    Public WithEvents grpOther As System.Windows.Forms.GroupBox
    Friend WithEvents chkLogo As System.Windows.Forms.CheckBox
    Friend WithEvents optPlainPaper As System.Windows.Forms.RadioButton
    Friend WithEvents optPrePrinted As System.Windows.Forms.RadioButton
    Public WithEvents pnlButtons As System.Windows.Forms.Panel
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents numInvLeftMargin As System.Windows.Forms.NumericUpDown
    Friend WithEvents numInvTopMargin As System.Windows.Forms.NumericUpDown
    Friend WithEvents numStatementLeftMargin As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents numStatementTopMargin As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkInvAddress As System.Windows.Forms.CheckBox
    Friend WithEvents chkAddress As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpInvoice = New System.Windows.Forms.GroupBox
        Me.chkInvAddress = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.numInvTopMargin = New System.Windows.Forms.NumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.numInvLeftMargin = New System.Windows.Forms.NumericUpDown
        Me.chkInvLogo = New System.Windows.Forms.CheckBox
        Me.optInvPlainPaper = New System.Windows.Forms.RadioButton
        Me.optInvPrePrinted = New System.Windows.Forms.RadioButton
        Me.grpOther = New System.Windows.Forms.GroupBox
        Me.chkAddress = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.numStatementTopMargin = New System.Windows.Forms.NumericUpDown
        Me.numStatementLeftMargin = New System.Windows.Forms.NumericUpDown
        Me.chkLogo = New System.Windows.Forms.CheckBox
        Me.optPlainPaper = New System.Windows.Forms.RadioButton
        Me.optPrePrinted = New System.Windows.Forms.RadioButton
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdSave = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.grpInvoice.SuspendLayout()
        CType(Me.numInvTopMargin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numInvLeftMargin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpOther.SuspendLayout()
        CType(Me.numStatementTopMargin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numStatementLeftMargin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpInvoice
        '
        Me.grpInvoice.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpInvoice.Controls.Add(Me.chkInvAddress)
        Me.grpInvoice.Controls.Add(Me.Label2)
        Me.grpInvoice.Controls.Add(Me.numInvTopMargin)
        Me.grpInvoice.Controls.Add(Me.Label1)
        Me.grpInvoice.Controls.Add(Me.numInvLeftMargin)
        Me.grpInvoice.Controls.Add(Me.chkInvLogo)
        Me.grpInvoice.Controls.Add(Me.optInvPlainPaper)
        Me.grpInvoice.Controls.Add(Me.optInvPrePrinted)
        Me.grpInvoice.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpInvoice.Location = New System.Drawing.Point(10, 8)
        Me.grpInvoice.Name = "grpInvoice"
        Me.grpInvoice.Size = New System.Drawing.Size(534, 88)
        Me.grpInvoice.TabIndex = 5
        Me.grpInvoice.TabStop = False
        Me.grpInvoice.Text = "Invoice Options"
        '
        'chkInvAddress
        '
        Me.chkInvAddress.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkInvAddress.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkInvAddress.Location = New System.Drawing.Point(198, 52)
        Me.chkInvAddress.Name = "chkInvAddress"
        Me.chkInvAddress.Size = New System.Drawing.Size(134, 24)
        Me.chkInvAddress.TabIndex = 12
        Me.chkInvAddress.Text = "Address Position - Right"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(354, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 16)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Top Margin (mm)"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'numInvTopMargin
        '
        Me.numInvTopMargin.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numInvTopMargin.Location = New System.Drawing.Point(458, 56)
        Me.numInvTopMargin.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numInvTopMargin.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.numInvTopMargin.Name = "numInvTopMargin"
        Me.numInvTopMargin.ReadOnly = True
        Me.numInvTopMargin.Size = New System.Drawing.Size(48, 20)
        Me.numInvTopMargin.TabIndex = 10
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(354, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 16)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Left Margin (mm)"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'numInvLeftMargin
        '
        Me.numInvLeftMargin.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numInvLeftMargin.Location = New System.Drawing.Point(458, 28)
        Me.numInvLeftMargin.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numInvLeftMargin.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.numInvLeftMargin.Name = "numInvLeftMargin"
        Me.numInvLeftMargin.ReadOnly = True
        Me.numInvLeftMargin.Size = New System.Drawing.Size(48, 20)
        Me.numInvLeftMargin.TabIndex = 8
        '
        'chkInvLogo
        '
        Me.chkInvLogo.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkInvLogo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkInvLogo.Location = New System.Drawing.Point(198, 24)
        Me.chkInvLogo.Name = "chkInvLogo"
        Me.chkInvLogo.Size = New System.Drawing.Size(134, 24)
        Me.chkInvLogo.TabIndex = 7
        Me.chkInvLogo.Text = "Use Company Logo"
        '
        'optInvPlainPaper
        '
        Me.optInvPlainPaper.Location = New System.Drawing.Point(16, 56)
        Me.optInvPlainPaper.Name = "optInvPlainPaper"
        Me.optInvPlainPaper.Size = New System.Drawing.Size(104, 16)
        Me.optInvPlainPaper.TabIndex = 1
        Me.optInvPlainPaper.Text = "Plain Paper"
        '
        'optInvPrePrinted
        '
        Me.optInvPrePrinted.Checked = True
        Me.optInvPrePrinted.Location = New System.Drawing.Point(16, 24)
        Me.optInvPrePrinted.Name = "optInvPrePrinted"
        Me.optInvPrePrinted.Size = New System.Drawing.Size(152, 24)
        Me.optInvPrePrinted.TabIndex = 0
        Me.optInvPrePrinted.TabStop = True
        Me.optInvPrePrinted.Text = "Pre-printed Stationery"
        '
        'grpOther
        '
        Me.grpOther.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpOther.Controls.Add(Me.chkAddress)
        Me.grpOther.Controls.Add(Me.Label3)
        Me.grpOther.Controls.Add(Me.Label4)
        Me.grpOther.Controls.Add(Me.numStatementTopMargin)
        Me.grpOther.Controls.Add(Me.numStatementLeftMargin)
        Me.grpOther.Controls.Add(Me.chkLogo)
        Me.grpOther.Controls.Add(Me.optPlainPaper)
        Me.grpOther.Controls.Add(Me.optPrePrinted)
        Me.grpOther.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpOther.Location = New System.Drawing.Point(10, 104)
        Me.grpOther.Name = "grpOther"
        Me.grpOther.Size = New System.Drawing.Size(534, 88)
        Me.grpOther.TabIndex = 6
        Me.grpOther.TabStop = False
        Me.grpOther.Text = "Statement && Remittance Options"
        '
        'chkAddress
        '
        Me.chkAddress.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAddress.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAddress.Location = New System.Drawing.Point(198, 52)
        Me.chkAddress.Name = "chkAddress"
        Me.chkAddress.Size = New System.Drawing.Size(134, 24)
        Me.chkAddress.TabIndex = 14
        Me.chkAddress.Text = "Address Position - Right"
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.Location = New System.Drawing.Point(354, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(98, 16)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Top Margin (mm)"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.Location = New System.Drawing.Point(354, 28)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(98, 14)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Left Margin (mm)"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'numStatementTopMargin
        '
        Me.numStatementTopMargin.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numStatementTopMargin.Location = New System.Drawing.Point(458, 56)
        Me.numStatementTopMargin.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numStatementTopMargin.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.numStatementTopMargin.Name = "numStatementTopMargin"
        Me.numStatementTopMargin.ReadOnly = True
        Me.numStatementTopMargin.Size = New System.Drawing.Size(48, 20)
        Me.numStatementTopMargin.TabIndex = 9
        '
        'numStatementLeftMargin
        '
        Me.numStatementLeftMargin.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numStatementLeftMargin.Location = New System.Drawing.Point(458, 28)
        Me.numStatementLeftMargin.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numStatementLeftMargin.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.numStatementLeftMargin.Name = "numStatementLeftMargin"
        Me.numStatementLeftMargin.ReadOnly = True
        Me.numStatementLeftMargin.Size = New System.Drawing.Size(48, 20)
        Me.numStatementLeftMargin.TabIndex = 8
        '
        'chkLogo
        '
        Me.chkLogo.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkLogo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkLogo.Location = New System.Drawing.Point(198, 24)
        Me.chkLogo.Name = "chkLogo"
        Me.chkLogo.Size = New System.Drawing.Size(134, 24)
        Me.chkLogo.TabIndex = 7
        Me.chkLogo.Text = "Use Company Logo"
        '
        'optPlainPaper
        '
        Me.optPlainPaper.Location = New System.Drawing.Point(16, 56)
        Me.optPlainPaper.Name = "optPlainPaper"
        Me.optPlainPaper.Size = New System.Drawing.Size(104, 16)
        Me.optPlainPaper.TabIndex = 1
        Me.optPlainPaper.Text = "Plain Paper"
        '
        'optPrePrinted
        '
        Me.optPrePrinted.Checked = True
        Me.optPrePrinted.Location = New System.Drawing.Point(16, 24)
        Me.optPrePrinted.Name = "optPrePrinted"
        Me.optPrePrinted.Size = New System.Drawing.Size(152, 24)
        Me.optPrePrinted.TabIndex = 0
        Me.optPrePrinted.TabStop = True
        Me.optPrePrinted.Text = "Pre-printed Stationery"
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.cmdCancel)
        Me.pnlButtons.Controls.Add(Me.cmdSave)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 200)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(522, 40)
        Me.pnlButtons.TabIndex = 7
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(431, 8)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 23)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdSave.Location = New System.Drawing.Point(338, 8)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(80, 23)
        Me.cmdSave.TabIndex = 0
        Me.cmdSave.Text = "&Save"
        '
        'StationaryOptions
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.GhostWhite
        Me.ClientSize = New System.Drawing.Size(522, 240)
        Me.Controls.Add(Me.grpOther)
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.grpInvoice)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "StationaryOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Stationery Options"
        Me.grpInvoice.ResumeLayout(False)
        CType(Me.numInvTopMargin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numInvLeftMargin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpOther.ResumeLayout(False)
        CType(Me.numStatementTopMargin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numStatementLeftMargin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
