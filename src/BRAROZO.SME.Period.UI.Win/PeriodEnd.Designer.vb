Partial Class PeriodEnd
    Inherits System.Windows.Forms.UserControl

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
    Friend WithEvents grdPeriods As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents ReportsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents optSelectPeriod As System.Windows.Forms.RadioButton
    Friend WithEvents optCurrPeriod As System.Windows.Forms.RadioButton
    Friend WithEvents optCurrYear As System.Windows.Forms.RadioButton
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnFixedAssets As System.Windows.Forms.Button
    Friend WithEvents chkStock As System.Windows.Forms.CheckBox
    Friend WithEvents btnPrintReports As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblPEInst As System.Windows.Forms.Label
    Friend WithEvents grpBoxLedger As System.Windows.Forms.GroupBox
    Friend WithEvents chkSales As System.Windows.Forms.CheckBox
    Friend WithEvents chkNominal As System.Windows.Forms.CheckBox
    Friend WithEvents chkPurchase As System.Windows.Forms.CheckBox
    Friend WithEvents cmbPeriods As Infragistics.Win.UltraWinGrid.UltraCombo
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Band16 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("", -1)
        Me.grpBoxLedger = New System.Windows.Forms.GroupBox
        Me.chkStock = New System.Windows.Forms.CheckBox
        Me.chkNominal = New System.Windows.Forms.CheckBox
        Me.chkPurchase = New System.Windows.Forms.CheckBox
        Me.chkSales = New System.Windows.Forms.CheckBox
        Me.lblPEInst = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.grdPeriods = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.btnFixedAssets = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnPrintReports = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.ReportsGroup = New System.Windows.Forms.GroupBox
        Me.cmbPeriods = New Infragistics.Win.UltraWinGrid.UltraCombo
        Me.optSelectPeriod = New System.Windows.Forms.RadioButton
        Me.optCurrPeriod = New System.Windows.Forms.RadioButton
        Me.optCurrYear = New System.Windows.Forms.RadioButton
        Me.grpBoxLedger.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.grdPeriods, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.ReportsGroup.SuspendLayout()
        CType(Me.cmbPeriods, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpBoxLedger
        '
        Me.grpBoxLedger.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpBoxLedger.Controls.Add(Me.chkStock)
        Me.grpBoxLedger.Controls.Add(Me.chkNominal)
        Me.grpBoxLedger.Controls.Add(Me.chkPurchase)
        Me.grpBoxLedger.Controls.Add(Me.chkSales)
        Me.grpBoxLedger.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpBoxLedger.Location = New System.Drawing.Point(16, 40)
        Me.grpBoxLedger.Name = "grpBoxLedger"
        Me.grpBoxLedger.Size = New System.Drawing.Size(672, 64)
        Me.grpBoxLedger.TabIndex = 4
        Me.grpBoxLedger.TabStop = False
        Me.grpBoxLedger.Text = "Ledgers"
        '
        'chkStock
        '
        Me.chkStock.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkStock.Location = New System.Drawing.Point(472, 24)
        Me.chkStock.Name = "chkStock"
        Me.chkStock.Size = New System.Drawing.Size(112, 24)
        Me.chkStock.TabIndex = 7
        Me.chkStock.Text = "Stock Period End"
        '
        'chkNominal
        '
        Me.chkNominal.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkNominal.Location = New System.Drawing.Point(320, 24)
        Me.chkNominal.Name = "chkNominal"
        Me.chkNominal.Size = New System.Drawing.Size(120, 24)
        Me.chkNominal.TabIndex = 6
        Me.chkNominal.Text = "Nominal Period End"
        '
        'chkPurchase
        '
        Me.chkPurchase.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkPurchase.Location = New System.Drawing.Point(160, 24)
        Me.chkPurchase.Name = "chkPurchase"
        Me.chkPurchase.Size = New System.Drawing.Size(120, 24)
        Me.chkPurchase.TabIndex = 5
        Me.chkPurchase.Text = "Purchase Period End"
        '
        'chkSales
        '
        Me.chkSales.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSales.Location = New System.Drawing.Point(8, 24)
        Me.chkSales.Name = "chkSales"
        Me.chkSales.TabIndex = 4
        Me.chkSales.Text = "Sales Period End"
        '
        'lblPEInst
        '
        Me.lblPEInst.Location = New System.Drawing.Point(16, 16)
        Me.lblPEInst.Name = "lblPEInst"
        Me.lblPEInst.Size = New System.Drawing.Size(256, 32)
        Me.lblPEInst.TabIndex = 99
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.grdPeriods)
        Me.Panel1.Location = New System.Drawing.Point(16, 120)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(672, 280)
        Me.Panel1.TabIndex = 101
        '
        'grdPeriods
        '
        Appearance16.BackColor = System.Drawing.SystemColors.Window
        Me.grdPeriods.DisplayLayout.Appearance = Appearance16
        Band16.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.grdPeriods.DisplayLayout.BandsSerializer.Add(Band16)
        Me.grdPeriods.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdPeriods.Location = New System.Drawing.Point(0, 0)
        Me.grdPeriods.Name = "grdPeriods"
        Me.grdPeriods.Size = New System.Drawing.Size(672, 280)
        Me.grdPeriods.TabIndex = 9
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.btnFixedAssets)
        Me.Panel2.Controls.Add(Me.btnNext)
        Me.Panel2.Location = New System.Drawing.Point(416, 504)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(272, 32)
        Me.Panel2.TabIndex = 102
        '
        'btnFixedAssets
        '
        Me.btnFixedAssets.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFixedAssets.Enabled = False
        Me.btnFixedAssets.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnFixedAssets.Location = New System.Drawing.Point(16, 4)
        Me.btnFixedAssets.Name = "btnFixedAssets"
        Me.btnFixedAssets.Size = New System.Drawing.Size(88, 24)
        Me.btnFixedAssets.TabIndex = 101
        Me.btnFixedAssets.Text = "Fixed Assets"
        '
        'btnNext
        '
        Me.btnNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNext.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNext.Location = New System.Drawing.Point(120, 4)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(144, 24)
        Me.btnNext.TabIndex = 102
        Me.btnNext.Text = "Perform Period End"
        '
        'btnPrintReports
        '
        Me.btnPrintReports.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrintReports.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnPrintReports.Location = New System.Drawing.Point(288, 96)
        Me.btnPrintReports.Name = "btnPrintReports"
        Me.btnPrintReports.Size = New System.Drawing.Size(96, 24)
        Me.btnPrintReports.TabIndex = 104
        Me.btnPrintReports.Text = "Print Reports"
        '
        'ReportsGroup
        '
        Me.ReportsGroup.Controls.Add(Me.cmbPeriods)
        Me.ReportsGroup.Controls.Add(Me.optSelectPeriod)
        Me.ReportsGroup.Controls.Add(Me.optCurrPeriod)
        Me.ReportsGroup.Controls.Add(Me.optCurrYear)
        Me.ReportsGroup.Controls.Add(Me.btnPrintReports)
        Me.ReportsGroup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ReportsGroup.Location = New System.Drawing.Point(16, 408)
        Me.ReportsGroup.Name = "ReportsGroup"
        Me.ReportsGroup.Size = New System.Drawing.Size(392, 128)
        Me.ReportsGroup.TabIndex = 103
        Me.ReportsGroup.TabStop = False
        Me.ReportsGroup.Text = "Reports"
        '
        'cmbPeriods
        '
        Me.cmbPeriods.DisplayMember = ""
        Me.cmbPeriods.Enabled = False
        Me.cmbPeriods.Location = New System.Drawing.Point(128, 72)
        Me.cmbPeriods.Name = "cmbPeriods"
        Me.cmbPeriods.Size = New System.Drawing.Size(136, 21)
        Me.cmbPeriods.TabIndex = 3
        Me.cmbPeriods.Text = "ComboBox1"
        Me.cmbPeriods.ValueMember = ""
        '
        'optSelectPeriod
        '
        Me.optSelectPeriod.Location = New System.Drawing.Point(24, 72)
        Me.optSelectPeriod.Name = "optSelectPeriod"
        Me.optSelectPeriod.Size = New System.Drawing.Size(96, 24)
        Me.optSelectPeriod.TabIndex = 2
        Me.optSelectPeriod.Text = "Select Period"
        '
        'optCurrPeriod
        '
        Me.optCurrPeriod.Checked = True
        Me.optCurrPeriod.Location = New System.Drawing.Point(24, 48)
        Me.optCurrPeriod.Name = "optCurrPeriod"
        Me.optCurrPeriod.Size = New System.Drawing.Size(96, 24)
        Me.optCurrPeriod.TabIndex = 1
        Me.optCurrPeriod.TabStop = True
        Me.optCurrPeriod.Text = "Current Period"
        '
        'optCurrYear
        '
        Me.optCurrYear.Location = New System.Drawing.Point(24, 24)
        Me.optCurrYear.Name = "optCurrYear"
        Me.optCurrYear.Size = New System.Drawing.Size(96, 24)
        Me.optCurrYear.TabIndex = 0
        Me.optCurrYear.Text = "Current Year"
        '
        'PeriodEnd
        '
        Me.Controls.Add(Me.ReportsGroup)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.grpBoxLedger)
        Me.Controls.Add(Me.lblPEInst)
        Me.Name = "PeriodEnd"
        Me.Size = New System.Drawing.Size(712, 560)
        Me.grpBoxLedger.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.grdPeriods, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.ReportsGroup.ResumeLayout(False)
        CType(Me.cmbPeriods, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
