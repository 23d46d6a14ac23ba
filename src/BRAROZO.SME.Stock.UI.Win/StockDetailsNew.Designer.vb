Partial Class StockDetailsNew
  Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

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

  ' NOTE: The following procedure is required by the Windows Form Designer
  ' It can be modified using the Windows Form Designer.  
  ' Do not modify it using the code editor.
  Public WithEvents grpStockItem As System.Windows.Forms.GroupBox
  Public WithEvents pnlPrices As System.Windows.Forms.Panel
  Public WithEvents grpPrices As System.Windows.Forms.GroupBox
  Public WithEvents grpFinancial As System.Windows.Forms.GroupBox
  Public WithEvents lblNomCode As System.Windows.Forms.Label
  Public WithEvents lblVATCode As System.Windows.Forms.Label
  Public WithEvents grpLevels As System.Windows.Forms.GroupBox
  Public WithEvents pnlLevels As System.Windows.Forms.Panel
  Public WithEvents grpDP As System.Windows.Forms.GroupBox
  Public WithEvents grpSuppliers As System.Windows.Forms.GroupBox
  Public WithEvents cmbAltSupp As Infragistics.Win.UltraWinGrid.UltraCombo
  Public WithEvents cmbMainSupp As Infragistics.Win.UltraWinGrid.UltraCombo
  Public WithEvents Label1 As System.Windows.Forms.Label
  Public WithEvents Label2 As System.Windows.Forms.Label
  Public WithEvents grdBinLevels As Infragistics.Win.UltraWinGrid.UltraGrid
  Public WithEvents pnlSuppliers As System.Windows.Forms.Panel
  Public WithEvents NomCodeCombo1 As BRAROZO.SME.Codes.UI.Win.NomCodeCombo
  Public WithEvents StockPrices1 As BRAROZO.SME.Stock.UI.Win.StockPrices
  Public WithEvents lblUnit As System.Windows.Forms.Label
  Public WithEvents StockUnitsCombo1 As BRAROZO.SME.Codes.UI.Win.StockUnitsCombo
  Public WithEvents lblCategory As System.Windows.Forms.Label
  Public WithEvents StockCategoryCombo1 As BRAROZO.SME.Codes.UI.Win.StockCategoryCombo
  Public WithEvents Panel1 As System.Windows.Forms.Panel
  Public WithEvents Panel2 As System.Windows.Forms.Panel
  Public WithEvents Panel3 As System.Windows.Forms.Panel
  Public WithEvents grpTurnover As System.Windows.Forms.GroupBox
  Public WithEvents grdTurnover As Infragistics.Win.UltraWinGrid.UltraGrid
  Public WithEvents BinDropDown1 As BRAROZO.SME.Stock.UI.Win.BinDropDown
  Public WithEvents StockCodeDesc1 As BRAROZO.SME.Stock.UI.Win.StockCodeDesc
  Public WithEvents StockDP1 As BRAROZO.SME.Stock.UI.Win.StockDP
  Public WithEvents VatCombo1 As BRAROZO.SME.Codes.UI.Win.VATCombo
  Friend WithEvents lblCategoryDesc As System.Windows.Forms.Label
  Friend WithEvents lblAltSuppName As System.Windows.Forms.Label
  Friend WithEvents lblMainSuppName As System.Windows.Forms.Label
  Friend WithEvents lblVATDesc As System.Windows.Forms.Label
  Friend WithEvents lblNomDesc As System.Windows.Forms.Label
  Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.grpStockItem = New System.Windows.Forms.GroupBox
    Me.lblCategoryDesc = New System.Windows.Forms.Label
    Me.StockCategoryCombo1 = New BRAROZO.SME.Codes.UI.Win.StockCategoryCombo
    Me.lblCategory = New System.Windows.Forms.Label
    Me.StockCodeDesc1 = New BRAROZO.SME.Stock.UI.Win.StockCodeDesc
    Me.pnlPrices = New System.Windows.Forms.Panel
    Me.grpTurnover = New System.Windows.Forms.GroupBox
    Me.grdTurnover = New Infragistics.Win.UltraWinGrid.UltraGrid
    Me.Panel3 = New System.Windows.Forms.Panel
    Me.grpPrices = New System.Windows.Forms.GroupBox
    Me.StockUnitsCombo1 = New BRAROZO.SME.Codes.UI.Win.StockUnitsCombo
    Me.lblUnit = New System.Windows.Forms.Label
    Me.StockPrices1 = New BRAROZO.SME.Stock.UI.Win.StockPrices
    Me.Panel2 = New System.Windows.Forms.Panel
    Me.grpDP = New System.Windows.Forms.GroupBox
    Me.StockDP1 = New BRAROZO.SME.Stock.UI.Win.StockDP
    Me.BinDropDown1 = New BRAROZO.SME.Stock.UI.Win.BinDropDown
    Me.pnlSuppliers = New System.Windows.Forms.Panel
    Me.grpSuppliers = New System.Windows.Forms.GroupBox
    Me.lblAltSuppName = New System.Windows.Forms.Label
    Me.lblMainSuppName = New System.Windows.Forms.Label
    Me.cmbAltSupp = New Infragistics.Win.UltraWinGrid.UltraCombo
    Me.cmbMainSupp = New Infragistics.Win.UltraWinGrid.UltraCombo
    Me.Label1 = New System.Windows.Forms.Label
    Me.Label2 = New System.Windows.Forms.Label
    Me.Panel1 = New System.Windows.Forms.Panel
    Me.grpFinancial = New System.Windows.Forms.GroupBox
    Me.lblVATDesc = New System.Windows.Forms.Label
    Me.lblNomDesc = New System.Windows.Forms.Label
    Me.VatCombo1 = New BRAROZO.SME.Codes.UI.Win.VATCombo
    Me.NomCodeCombo1 = New BRAROZO.SME.Codes.UI.Win.NomCodeCombo
    Me.lblNomCode = New System.Windows.Forms.Label
    Me.lblVATCode = New System.Windows.Forms.Label
    Me.grpLevels = New System.Windows.Forms.GroupBox
    Me.grdBinLevels = New Infragistics.Win.UltraWinGrid.UltraGrid
    Me.pnlLevels = New System.Windows.Forms.Panel
    Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
    Me.grpStockItem.SuspendLayout()
    Me.pnlPrices.SuspendLayout()
    Me.grpTurnover.SuspendLayout()
    CType(Me.grdTurnover, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.grpPrices.SuspendLayout()
    Me.grpDP.SuspendLayout()
    Me.pnlSuppliers.SuspendLayout()
    Me.grpSuppliers.SuspendLayout()
    CType(Me.cmbAltSupp, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.cmbMainSupp, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.grpFinancial.SuspendLayout()
    Me.grpLevels.SuspendLayout()
    CType(Me.grdBinLevels, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.pnlLevels.SuspendLayout()
    Me.SuspendLayout()
    '
    'grpStockItem
    '
    Me.grpStockItem.Controls.Add(Me.lblCategoryDesc)
    Me.grpStockItem.Controls.Add(Me.StockCategoryCombo1)
    Me.grpStockItem.Controls.Add(Me.lblCategory)
    Me.grpStockItem.Controls.Add(Me.StockCodeDesc1)
    Me.grpStockItem.Dock = System.Windows.Forms.DockStyle.Top
    Me.grpStockItem.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.grpStockItem.Location = New System.Drawing.Point(10, 10)
    Me.grpStockItem.Name = "grpStockItem"
    Me.grpStockItem.Size = New System.Drawing.Size(604, 78)
    Me.grpStockItem.TabIndex = 0
    Me.grpStockItem.TabStop = False
    Me.grpStockItem.Text = "Stock Item"
    '
    'lblCategoryDesc
    '
    Me.lblCategoryDesc.Location = New System.Drawing.Point(192, 48)
    Me.lblCategoryDesc.Name = "lblCategoryDesc"
    Me.lblCategoryDesc.Size = New System.Drawing.Size(120, 23)
    Me.lblCategoryDesc.TabIndex = 9
    Me.lblCategoryDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'StockCategoryCombo1
    '
    Me.StockCategoryCombo1.Location = New System.Drawing.Point(75, 50)
    Me.StockCategoryCombo1.Name = "StockCategoryCombo1"
    Me.StockCategoryCombo1.setAppEngine = Nothing
    Me.StockCategoryCombo1.Size = New System.Drawing.Size(108, 24)
    Me.StockCategoryCombo1.StockCatDescription = Nothing
    Me.StockCategoryCombo1.TabIndex = 2
    '
    'lblCategory
    '
    Me.lblCategory.Location = New System.Drawing.Point(3, 48)
    Me.lblCategory.Name = "lblCategory"
    Me.lblCategory.Size = New System.Drawing.Size(80, 23)
    Me.lblCategory.TabIndex = 1
    Me.lblCategory.Text = "Category:"
    Me.lblCategory.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'StockCodeDesc1
    '
    Me.StockCodeDesc1.connectString = Nothing
    Me.StockCodeDesc1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.StockCodeDesc1.Location = New System.Drawing.Point(3, 16)
    Me.StockCodeDesc1.Name = "StockCodeDesc1"
    Me.StockCodeDesc1.setStockBO = Nothing
    Me.StockCodeDesc1.Size = New System.Drawing.Size(598, 59)
    Me.StockCodeDesc1.TabIndex = 0
    '
    'pnlPrices
    '
    Me.pnlPrices.Controls.Add(Me.grpTurnover)
    Me.pnlPrices.Controls.Add(Me.Panel3)
    Me.pnlPrices.Controls.Add(Me.grpPrices)
    Me.pnlPrices.Controls.Add(Me.Panel2)
    Me.pnlPrices.Controls.Add(Me.grpDP)
    Me.pnlPrices.Dock = System.Windows.Forms.DockStyle.Top
    Me.pnlPrices.DockPadding.Bottom = 5
    Me.pnlPrices.DockPadding.Top = 5
    Me.pnlPrices.Location = New System.Drawing.Point(10, 184)
    Me.pnlPrices.Name = "pnlPrices"
    Me.pnlPrices.Size = New System.Drawing.Size(604, 136)
    Me.pnlPrices.TabIndex = 2
    '
    'grpTurnover
    '
    Me.grpTurnover.Controls.Add(Me.grdTurnover)
    Me.grpTurnover.Dock = System.Windows.Forms.DockStyle.Fill
    Me.grpTurnover.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.grpTurnover.Location = New System.Drawing.Point(344, 5)
    Me.grpTurnover.Name = "grpTurnover"
    Me.grpTurnover.Size = New System.Drawing.Size(260, 126)
    Me.grpTurnover.TabIndex = 2
    Me.grpTurnover.TabStop = False
    Me.grpTurnover.Text = "Turnover"
    '
    'grdTurnover
    '
    Me.grdTurnover.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.grdTurnover.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
    Me.grdTurnover.Location = New System.Drawing.Point(11, 21)
    Me.grdTurnover.Name = "grdTurnover"
    Me.grdTurnover.Size = New System.Drawing.Size(238, 99)
    Me.grdTurnover.TabIndex = 0
    Me.grdTurnover.TabStop = False
    '
    'Panel3
    '
    Me.Panel3.Dock = System.Windows.Forms.DockStyle.Left
    Me.Panel3.Location = New System.Drawing.Point(336, 5)
    Me.Panel3.Name = "Panel3"
    Me.Panel3.Size = New System.Drawing.Size(8, 126)
    Me.Panel3.TabIndex = 8
    '
    'grpPrices
    '
    Me.grpPrices.Controls.Add(Me.StockUnitsCombo1)
    Me.grpPrices.Controls.Add(Me.lblUnit)
    Me.grpPrices.Controls.Add(Me.StockPrices1)
    Me.grpPrices.Dock = System.Windows.Forms.DockStyle.Left
    Me.grpPrices.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.grpPrices.Location = New System.Drawing.Point(144, 5)
    Me.grpPrices.Name = "grpPrices"
    Me.grpPrices.Size = New System.Drawing.Size(192, 126)
    Me.grpPrices.TabIndex = 1
    Me.grpPrices.TabStop = False
    Me.grpPrices.Text = "Pricing Details"
    '
    'StockUnitsCombo1
    '
    Me.StockUnitsCombo1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.StockUnitsCombo1.Location = New System.Drawing.Point(93, 21)
    Me.StockUnitsCombo1.Name = "StockUnitsCombo1"
    Me.StockUnitsCombo1.setAppEngine = Nothing
    Me.StockUnitsCombo1.Size = New System.Drawing.Size(87, 24)
    Me.StockUnitsCombo1.TabIndex = 1
    '
    'lblUnit
    '
    Me.lblUnit.Location = New System.Drawing.Point(4, 22)
    Me.lblUnit.Name = "lblUnit"
    Me.lblUnit.Size = New System.Drawing.Size(80, 23)
    Me.lblUnit.TabIndex = 0
    Me.lblUnit.Text = "Unit of Sale:"
    Me.lblUnit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'StockPrices1
    '
    Me.StockPrices1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.StockPrices1.Location = New System.Drawing.Point(4, 54)
    Me.StockPrices1.Name = "StockPrices1"
    Me.StockPrices1.setDPPrice = 0
    Me.StockPrices1.setStockBO = Nothing
    Me.StockPrices1.Size = New System.Drawing.Size(176, 56)
    Me.StockPrices1.TabIndex = 2
    '
    'Panel2
    '
    Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
    Me.Panel2.Location = New System.Drawing.Point(136, 5)
    Me.Panel2.Name = "Panel2"
    Me.Panel2.Size = New System.Drawing.Size(8, 126)
    Me.Panel2.TabIndex = 1
    '
    'grpDP
    '
    Me.grpDP.Controls.Add(Me.StockDP1)
    Me.grpDP.Dock = System.Windows.Forms.DockStyle.Left
    Me.grpDP.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.grpDP.Location = New System.Drawing.Point(0, 5)
    Me.grpDP.Name = "grpDP"
    Me.grpDP.Size = New System.Drawing.Size(136, 126)
    Me.grpDP.TabIndex = 0
    Me.grpDP.TabStop = False
    Me.grpDP.Text = "Decimal Precision"
    '
    'StockDP1
    '
    Me.StockDP1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.StockDP1.Location = New System.Drawing.Point(5, 17)
    Me.StockDP1.Name = "StockDP1"
    Me.StockDP1.setStockBO = Nothing
    Me.StockDP1.Size = New System.Drawing.Size(122, 71)
    Me.StockDP1.TabIndex = 0
    '
    'BinDropDown1
    '
    Me.BinDropDown1.BackColor = System.Drawing.SystemColors.ControlLight
    Me.BinDropDown1.Location = New System.Drawing.Point(0, 0)
    Me.BinDropDown1.Name = "BinDropDown1"
    Me.BinDropDown1.setAppEngine = Nothing
    Me.BinDropDown1.setBinBO = Nothing
    Me.BinDropDown1.setBinList = Nothing
    Me.BinDropDown1.Size = New System.Drawing.Size(80, 24)
    Me.BinDropDown1.TabIndex = 0
    '
    'pnlSuppliers
    '
    Me.pnlSuppliers.Controls.Add(Me.grpSuppliers)
    Me.pnlSuppliers.Controls.Add(Me.Panel1)
    Me.pnlSuppliers.Controls.Add(Me.grpFinancial)
    Me.pnlSuppliers.Dock = System.Windows.Forms.DockStyle.Top
    Me.pnlSuppliers.DockPadding.Bottom = 5
    Me.pnlSuppliers.DockPadding.Top = 5
    Me.pnlSuppliers.Location = New System.Drawing.Point(10, 88)
    Me.pnlSuppliers.Name = "pnlSuppliers"
    Me.pnlSuppliers.Size = New System.Drawing.Size(604, 96)
    Me.pnlSuppliers.TabIndex = 1
    '
    'grpSuppliers
    '
    Me.grpSuppliers.Controls.Add(Me.lblAltSuppName)
    Me.grpSuppliers.Controls.Add(Me.lblMainSuppName)
    Me.grpSuppliers.Controls.Add(Me.cmbAltSupp)
    Me.grpSuppliers.Controls.Add(Me.cmbMainSupp)
    Me.grpSuppliers.Controls.Add(Me.Label1)
    Me.grpSuppliers.Controls.Add(Me.Label2)
    Me.grpSuppliers.Dock = System.Windows.Forms.DockStyle.Fill
    Me.grpSuppliers.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.grpSuppliers.Location = New System.Drawing.Point(304, 5)
    Me.grpSuppliers.Name = "grpSuppliers"
    Me.grpSuppliers.Size = New System.Drawing.Size(300, 86)
    Me.grpSuppliers.TabIndex = 1
    Me.grpSuppliers.TabStop = False
    Me.grpSuppliers.Text = "Supplier Details"
    '
    'lblAltSuppName
    '
    Me.lblAltSuppName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblAltSuppName.Location = New System.Drawing.Point(200, 53)
    Me.lblAltSuppName.Name = "lblAltSuppName"
    Me.lblAltSuppName.Size = New System.Drawing.Size(82, 23)
    Me.lblAltSuppName.TabIndex = 13
    Me.lblAltSuppName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblMainSuppName
    '
    Me.lblMainSuppName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblMainSuppName.Location = New System.Drawing.Point(200, 21)
    Me.lblMainSuppName.Name = "lblMainSuppName"
    Me.lblMainSuppName.Size = New System.Drawing.Size(82, 23)
    Me.lblMainSuppName.TabIndex = 12
    Me.lblMainSuppName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'cmbAltSupp
    '
    Me.cmbAltSupp.DisplayMember = ""
    Me.cmbAltSupp.DropDownStyle = Infragistics.Win.UltraWinGrid.UltraComboStyle.DropDownList
    Me.cmbAltSupp.Location = New System.Drawing.Point(84, 56)
    Me.cmbAltSupp.Name = "cmbAltSupp"
    Me.cmbAltSupp.Size = New System.Drawing.Size(108, 21)
    Me.cmbAltSupp.TabIndex = 4
    Me.cmbAltSupp.ValueMember = ""
    '
    'cmbMainSupp
    '
    Me.cmbMainSupp.DisplayMember = ""
    Me.cmbMainSupp.DropDownStyle = Infragistics.Win.UltraWinGrid.UltraComboStyle.DropDownList
    Me.cmbMainSupp.Location = New System.Drawing.Point(84, 24)
    Me.cmbMainSupp.Name = "cmbMainSupp"
    Me.cmbMainSupp.Size = New System.Drawing.Size(108, 21)
    Me.cmbMainSupp.TabIndex = 1
    Me.cmbMainSupp.ValueMember = ""
    '
    'Label1
    '
    Me.Label1.Location = New System.Drawing.Point(6, 53)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(80, 23)
    Me.Label1.TabIndex = 3
    Me.Label1.Text = "Alt. Supplier:"
    Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Label2
    '
    Me.Label2.Location = New System.Drawing.Point(6, 21)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(80, 23)
    Me.Label2.TabIndex = 0
    Me.Label2.Text = "Main Supplier:"
    Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Panel1
    '
    Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
    Me.Panel1.Location = New System.Drawing.Point(296, 5)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(8, 86)
    Me.Panel1.TabIndex = 0
    '
    'grpFinancial
    '
    Me.grpFinancial.Controls.Add(Me.lblVATDesc)
    Me.grpFinancial.Controls.Add(Me.lblNomDesc)
    Me.grpFinancial.Controls.Add(Me.VatCombo1)
    Me.grpFinancial.Controls.Add(Me.NomCodeCombo1)
    Me.grpFinancial.Controls.Add(Me.lblNomCode)
    Me.grpFinancial.Controls.Add(Me.lblVATCode)
    Me.grpFinancial.Dock = System.Windows.Forms.DockStyle.Left
    Me.grpFinancial.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.grpFinancial.Location = New System.Drawing.Point(0, 5)
    Me.grpFinancial.Name = "grpFinancial"
    Me.grpFinancial.Size = New System.Drawing.Size(296, 86)
    Me.grpFinancial.TabIndex = 0
    Me.grpFinancial.TabStop = False
    Me.grpFinancial.Text = "Financial Details"
    '
    'lblVATDesc
    '
    Me.lblVATDesc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblVATDesc.Location = New System.Drawing.Point(200, 24)
    Me.lblVATDesc.Name = "lblVATDesc"
    Me.lblVATDesc.Size = New System.Drawing.Size(82, 23)
    Me.lblVATDesc.TabIndex = 15
    Me.lblVATDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblNomDesc
    '
    Me.lblNomDesc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblNomDesc.Location = New System.Drawing.Point(200, 56)
    Me.lblNomDesc.Name = "lblNomDesc"
    Me.lblNomDesc.Size = New System.Drawing.Size(82, 23)
    Me.lblNomDesc.TabIndex = 14
    Me.lblNomDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'VatCombo1
    '
    Me.VatCombo1.Location = New System.Drawing.Point(75, 24)
    Me.VatCombo1.Name = "VatCombo1"
    Me.VatCombo1.setAppEngine = Nothing
    Me.VatCombo1.Size = New System.Drawing.Size(108, 24)
    Me.VatCombo1.TabIndex = 1
    Me.VatCombo1.VATDescription = Nothing
    '
    'NomCodeCombo1
    '
    Me.NomCodeCombo1.Location = New System.Drawing.Point(75, 56)
    Me.NomCodeCombo1.Name = "NomCodeCombo1"
    Me.NomCodeCombo1.NomDescription = Nothing
    Me.NomCodeCombo1.setAppEngine = Nothing
    Me.NomCodeCombo1.Size = New System.Drawing.Size(108, 24)
    Me.NomCodeCombo1.TabIndex = 4
    '
    'lblNomCode
    '
    Me.lblNomCode.Location = New System.Drawing.Point(5, 56)
    Me.lblNomCode.Name = "lblNomCode"
    Me.lblNomCode.Size = New System.Drawing.Size(72, 23)
    Me.lblNomCode.TabIndex = 3
    Me.lblNomCode.Text = "Nom Code:"
    Me.lblNomCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblVATCode
    '
    Me.lblVATCode.Location = New System.Drawing.Point(5, 24)
    Me.lblVATCode.Name = "lblVATCode"
    Me.lblVATCode.Size = New System.Drawing.Size(72, 23)
    Me.lblVATCode.TabIndex = 0
    Me.lblVATCode.Text = "VAT Code:"
    Me.lblVATCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'grpLevels
    '
    Me.grpLevels.Controls.Add(Me.grdBinLevels)
    Me.grpLevels.Dock = System.Windows.Forms.DockStyle.Fill
    Me.grpLevels.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.grpLevels.Location = New System.Drawing.Point(0, 5)
    Me.grpLevels.Name = "grpLevels"
    Me.grpLevels.Size = New System.Drawing.Size(604, 217)
    Me.grpLevels.TabIndex = 0
    Me.grpLevels.TabStop = False
    Me.grpLevels.Text = "Stock Levels"
    '
    'grdBinLevels
    '
    Me.grdBinLevels.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.grdBinLevels.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
    Me.grdBinLevels.Location = New System.Drawing.Point(7, 24)
    Me.grdBinLevels.Name = "grdBinLevels"
    Me.grdBinLevels.Size = New System.Drawing.Size(585, 182)
    Me.grdBinLevels.TabIndex = 0
    '
    'pnlLevels
    '
    Me.pnlLevels.Controls.Add(Me.grpLevels)
    Me.pnlLevels.Dock = System.Windows.Forms.DockStyle.Fill
    Me.pnlLevels.DockPadding.Top = 5
    Me.pnlLevels.Location = New System.Drawing.Point(10, 320)
    Me.pnlLevels.Name = "pnlLevels"
    Me.pnlLevels.Size = New System.Drawing.Size(604, 222)
    Me.pnlLevels.TabIndex = 3
    '
    'StockDetailsNew
    '
    Me.Controls.Add(Me.pnlLevels)
    Me.Controls.Add(Me.pnlPrices)
    Me.Controls.Add(Me.pnlSuppliers)
    Me.Controls.Add(Me.grpStockItem)
    Me.DockPadding.All = 10
    Me.Name = "StockDetailsNew"
    Me.Size = New System.Drawing.Size(624, 552)
    Me.grpStockItem.ResumeLayout(False)
    Me.pnlPrices.ResumeLayout(False)
    Me.grpTurnover.ResumeLayout(False)
    CType(Me.grdTurnover, System.ComponentModel.ISupportInitialize).EndInit()
    Me.grpPrices.ResumeLayout(False)
    Me.grpDP.ResumeLayout(False)
    Me.pnlSuppliers.ResumeLayout(False)
    Me.grpSuppliers.ResumeLayout(False)
    CType(Me.cmbAltSupp, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.cmbMainSupp, System.ComponentModel.ISupportInitialize).EndInit()
    Me.grpFinancial.ResumeLayout(False)
    Me.grpLevels.ResumeLayout(False)
    CType(Me.grdBinLevels, System.ComponentModel.ISupportInitialize).EndInit()
    Me.pnlLevels.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

#End Region

End Class
