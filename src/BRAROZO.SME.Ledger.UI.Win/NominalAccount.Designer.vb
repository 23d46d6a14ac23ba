<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NominalAccount
    Inherits System.Windows.Forms.UserControl

    'UserControl1 overrides dispose to clean up the component list.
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

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtCode = New System.Windows.Forms.TextBox
        Me.lblCode = New System.Windows.Forms.Label
        Me.lblDesc = New System.Windows.Forms.Label
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.lblType = New System.Windows.Forms.Label
        Me.lblSubType = New System.Windows.Forms.Label
        Me.cmbType = New Infragistics.Win.UltraWinGrid.UltraCombo
        Me.cmbSubType = New Infragistics.Win.UltraWinGrid.UltraCombo
        Me.chkChangeAcc = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbDescription = New Infragistics.Win.UltraWinGrid.UltraCombo
        Me.VatCombo1 = New BRAROZO.SME.Codes.UI.Win.VATCombo
        Me.lblVATDesc = New System.Windows.Forms.Label
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        CType(Me.cmbType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbSubType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbDescription, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtCode
        '
        Me.txtCode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCode.Location = New System.Drawing.Point(456, 64)
        Me.txtCode.MaxLength = 7
        Me.txtCode.Name = "txtCode"
        Me.txtCode.Size = New System.Drawing.Size(112, 20)
        Me.txtCode.TabIndex = 11
        Me.txtCode.Text = ""
        '
        'lblCode
        '
        Me.lblCode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCode.Location = New System.Drawing.Point(384, 64)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.Size = New System.Drawing.Size(48, 23)
        Me.lblCode.TabIndex = 7
        Me.lblCode.Text = "Code:"
        Me.lblCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDesc
        '
        Me.lblDesc.Location = New System.Drawing.Point(16, 64)
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.Size = New System.Drawing.Size(64, 23)
        Me.lblDesc.TabIndex = 9
        Me.lblDesc.Text = "Description:"
        Me.lblDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtDescription
        '
        Me.txtDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescription.Location = New System.Drawing.Point(120, 64)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(248, 20)
        Me.txtDescription.TabIndex = 9
        Me.txtDescription.Text = ""
        '
        'lblType
        '
        Me.lblType.Location = New System.Drawing.Point(16, 0)
        Me.lblType.Name = "lblType"
        Me.lblType.TabIndex = 0
        Me.lblType.Text = "Account Type:"
        Me.lblType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSubType
        '
        Me.lblSubType.Location = New System.Drawing.Point(16, 32)
        Me.lblSubType.Name = "lblSubType"
        Me.lblSubType.Size = New System.Drawing.Size(104, 23)
        Me.lblSubType.TabIndex = 3
        Me.lblSubType.Text = "Account Sub-Type:"
        Me.lblSubType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbType
        '
        Me.cmbType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbType.DisplayMember = ""
        Me.cmbType.Location = New System.Drawing.Point(120, 0)
        Me.cmbType.Name = "cmbType"
        Me.cmbType.Size = New System.Drawing.Size(248, 21)
        Me.cmbType.TabIndex = 1
        Me.cmbType.ValueMember = ""
        '
        'cmbSubType
        '
        Me.cmbSubType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSubType.DisplayMember = ""
        Me.cmbSubType.Location = New System.Drawing.Point(120, 32)
        Me.cmbSubType.Name = "cmbSubType"
        Me.cmbSubType.Size = New System.Drawing.Size(248, 21)
        Me.cmbSubType.TabIndex = 4
        Me.cmbSubType.ValueMember = ""
        '
        'chkChangeAcc
        '
        Me.chkChangeAcc.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkChangeAcc.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkChangeAcc.Location = New System.Drawing.Point(454, 0)
        Me.chkChangeAcc.Name = "chkChangeAcc"
        Me.chkChangeAcc.Size = New System.Drawing.Size(152, 24)
        Me.chkChangeAcc.TabIndex = 2
        Me.chkChangeAcc.Text = "Edit Account Type Details"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(384, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 23)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "VAT Code:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbDescription
        '
        Me.cmbDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDescription.DisplayMember = ""
        Me.cmbDescription.Location = New System.Drawing.Point(120, 64)
        Me.cmbDescription.Name = "cmbDescription"
        Me.cmbDescription.Size = New System.Drawing.Size(248, 21)
        Me.cmbDescription.TabIndex = 10
        Me.cmbDescription.ValueMember = ""
        '
        'VatCombo1
        '
        Me.VatCombo1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VatCombo1.Location = New System.Drawing.Point(454, 32)
        Me.VatCombo1.Name = "VatCombo1"
        Me.VatCombo1.setAppEngine = Nothing
        Me.VatCombo1.Size = New System.Drawing.Size(58, 24)
        Me.VatCombo1.TabIndex = 6
        Me.VatCombo1.VATDescription = Nothing
        '
        'lblVATDesc
        '
        Me.lblVATDesc.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblVATDesc.Location = New System.Drawing.Point(526, 33)
        Me.lblVATDesc.Name = "lblVATDesc"
        Me.lblVATDesc.Size = New System.Drawing.Size(192, 23)
        Me.lblVATDesc.TabIndex = 13
        Me.lblVATDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NominalAccount
        '
        Me.Controls.Add(Me.lblVATDesc)
        Me.Controls.Add(Me.VatCombo1)
        Me.Controls.Add(Me.cmbDescription)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkChangeAcc)
        Me.Controls.Add(Me.cmbSubType)
        Me.Controls.Add(Me.cmbType)
        Me.Controls.Add(Me.lblSubType)
        Me.Controls.Add(Me.lblType)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.lblDesc)
        Me.Controls.Add(Me.lblCode)
        Me.Controls.Add(Me.txtCode)
        Me.DockPadding.Left = 10
        Me.DockPadding.Right = 10
        Me.Name = "NominalAccount"
        Me.Size = New System.Drawing.Size(728, 96)
        CType(Me.cmbType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbSubType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbDescription, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents txtCode As System.Windows.Forms.TextBox
    Public WithEvents lblCode As System.Windows.Forms.Label
    Public WithEvents lblDesc As System.Windows.Forms.Label
    Public WithEvents txtDescription As System.Windows.Forms.TextBox
    Public WithEvents lblType As System.Windows.Forms.Label
    Public WithEvents lblSubType As System.Windows.Forms.Label
    Public WithEvents cmbType As Infragistics.Win.UltraWinGrid.UltraCombo
    Public WithEvents cmbSubType As Infragistics.Win.UltraWinGrid.UltraCombo
    Public WithEvents chkChangeAcc As System.Windows.Forms.CheckBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents cmbDescription As Infragistics.Win.UltraWinGrid.UltraCombo
    Friend WithEvents VatCombo1 As BRAROZO.SME.Codes.UI.Win.VATCombo
    Public WithEvents lblVATDesc As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

End Class
