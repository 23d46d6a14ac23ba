Partial Class NominalActivity
    Inherits System.Windows.Forms.UserControl

    Public WithEvents NominalAccount1 As NominalAccount
    Public WithEvents grdTransactions As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents grpAccount As System.Windows.Forms.GroupBox

    'UserControl overrides dispose to clean up the component list.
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(NominalActivity))
        Dim appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.grpAccount = New System.Windows.Forms.GroupBox
        Me.NominalAccount1 = New BRAROZO.SME.Ledger.UI.Win.NominalAccount
        Me.grdTransactions = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.grpAccount.SuspendLayout()
        CType(Me.grdTransactions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpAccount
        '
        Me.grpAccount.Controls.Add(Me.NominalAccount1)
        Me.grpAccount.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpAccount.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpAccount.Location = New System.Drawing.Point(10, 10)
        Me.grpAccount.Name = "grpAccount"
        Me.grpAccount.Size = New System.Drawing.Size(708, 118)
        Me.grpAccount.TabIndex = 0
        Me.grpAccount.TabStop = False
        Me.grpAccount.Text = "Account Details"
        '
        'NominalAccount1
        '
        Me.NominalAccount1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NominalAccount1.DockPadding.Left = 10
        Me.NominalAccount1.DockPadding.Right = 10
        Me.NominalAccount1.Location = New System.Drawing.Point(3, 16)
        Me.NominalAccount1.Name = "NominalAccount1"
        Me.NominalAccount1.setAppEngine = Nothing
        Me.NominalAccount1.setFormType = BRAROZO.SME.Ledger.UI.Win.NominalAccount.FormTypeEnum.ACCOUNTNEW
        Me.NominalAccount1.setNomAcc = Nothing
        Me.NominalAccount1.Size = New System.Drawing.Size(702, 99)
        Me.NominalAccount1.TabIndex = 0
        '
        'grdTransactions
        '
        Me.grdTransactions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        appearance18.BackColor = System.Drawing.Color.Transparent
        appearance18.BackColor2 = System.Drawing.Color.Transparent
        appearance18.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.grdTransactions.DisplayLayout.Appearance = appearance18
        Me.grdTransactions.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.grdTransactions.DisplayLayout.FilterDropDownButtonImage = CType(resources.GetObject("grdTransactions.DisplayLayout.FilterDropDownButtonImage"), System.Drawing.Image)
        Me.grdTransactions.DisplayLayout.FilterDropDownButtonImageActive = CType(resources.GetObject("grdTransactions.DisplayLayout.FilterDropDownButtonImageActive"), System.Drawing.Image)
        appearance16.BackColorAlpha = Infragistics.Win.Alpha.Opaque
        Me.grdTransactions.DisplayLayout.GroupByBox.Appearance = appearance16
        appearance14.BackColor = System.Drawing.SystemColors.Control
        appearance14.BackColor2 = System.Drawing.Color.White
        appearance14.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.grdTransactions.DisplayLayout.Override.HeaderAppearance = appearance14
        appearance15.BackColor = System.Drawing.Color.White
        appearance15.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(246, Byte), Integer))
        appearance15.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.grdTransactions.DisplayLayout.Override.RowAlternateAppearance = appearance15
        appearance17.BackColor = System.Drawing.Color.White
        appearance17.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(244, Byte), Integer))
        appearance17.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.grdTransactions.DisplayLayout.Override.RowAppearance = appearance17
        Me.grdTransactions.Location = New System.Drawing.Point(8, 16)
        Me.grdTransactions.Name = "grdTransactions"
        Me.grdTransactions.Size = New System.Drawing.Size(696, 317)
        Me.grdTransactions.SupportThemes = False
        Me.grdTransactions.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.grdTransactions)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(8, 136)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(712, 336)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Account Activity"
        '
        'NominalActivity
        '
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.grpAccount)
        Me.DockPadding.All = 10
        Me.Name = "NominalActivity"
        Me.Size = New System.Drawing.Size(728, 480)
        Me.grpAccount.ResumeLayout(False)
        CType(Me.grdTransactions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
