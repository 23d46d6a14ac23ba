Partial Class CompanyDefaults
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
    Friend WithEvents UltraTabControl1 As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl3 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl4 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents lblCustCat2 As System.Windows.Forms.Label
    Friend WithEvents lblCustCat1 As System.Windows.Forms.Label
    Friend WithEvents lblSuppCat2 As System.Windows.Forms.Label
    Friend WithEvents lblSuppCat1 As System.Windows.Forms.Label
    Friend WithEvents CustCategoryCombo2 As BRAROZO.SME.Contact.UI.Win.CategoryCombo
    Friend WithEvents CustCategoryCombo1 As BRAROZO.SME.Contact.UI.Win.CategoryCombo
    Friend WithEvents SuppCategoryCombo2 As BRAROZO.SME.Contact.UI.Win.CategoryCombo
    Friend WithEvents SuppCategoryCombo1 As BRAROZO.SME.Contact.UI.Win.CategoryCombo
    Friend WithEvents lblCustEC As System.Windows.Forms.Label
    Friend WithEvents SuppECCombo As BRAROZO.SME.Codes.UI.Win.ECCodeCombo
    Friend WithEvents lblSuppEC As System.Windows.Forms.Label
    Friend WithEvents CustECCombo As BRAROZO.SME.Codes.UI.Win.ECCodeCombo
    Friend WithEvents lblStockVAT As System.Windows.Forms.Label
    Friend WithEvents lblStockCat As System.Windows.Forms.Label
    Friend WithEvents StockVatCombo As BRAROZO.SME.Codes.UI.Win.VATCombo
    Friend WithEvents StockCatCombo As BRAROZO.SME.Codes.UI.Win.StockCategoryCombo
    Friend WithEvents StockUnitCombo As BRAROZO.SME.Codes.UI.Win.StockUnitsCombo
    Friend WithEvents lblStockUnits As System.Windows.Forms.Label
    Friend WithEvents lblBin As System.Windows.Forms.Label
    Friend WithEvents StockBinCombo As BRAROZO.SME.Stock.UI.Win.BinCombo
    Friend WithEvents StockNomCodeCombo As BRAROZO.SME.Codes.UI.Win.NomCodeCombo
    Friend WithEvents lblStockNomCode As System.Windows.Forms.Label
    Friend WithEvents CustNomCodeCombo As BRAROZO.SME.Codes.UI.Win.NomCodeCombo
    Friend WithEvents SuppNomCodeCombo As BRAROZO.SME.Codes.UI.Win.NomCodeCombo
    Friend WithEvents lblSuppNomCode As System.Windows.Forms.Label
    Friend WithEvents lblCustNomCode As System.Windows.Forms.Label
    Friend WithEvents CustPsDiscCombo As BRAROZO.SME.Codes.UI.Win.PSDiscCombo
    Friend WithEvents lblCustPSDisc As System.Windows.Forms.Label
    Friend WithEvents StockDP1 As BRAROZO.SME.Stock.UI.Win.StockDP
    Friend WithEvents txtSuppCreditLimit As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents lblCustCreditLimit As System.Windows.Forms.Label
    Friend WithEvents lblSuppCreditLimit As System.Windows.Forms.Label
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents txtCustCreditLimit As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents lblCustCat1Desc As System.Windows.Forms.Label
    Friend WithEvents lblCustCat2Desc As System.Windows.Forms.Label
    Friend WithEvents lblCustECCountry As System.Windows.Forms.Label
    Friend WithEvents lblCustNomDesc As System.Windows.Forms.Label
    Friend WithEvents lblCustPSDiscPercent As System.Windows.Forms.Label
    Friend WithEvents lblSuppNomDesc As System.Windows.Forms.Label
    Friend WithEvents lblSuppECCountry As System.Windows.Forms.Label
    Friend WithEvents lblSuppCat2Desc As System.Windows.Forms.Label
    Friend WithEvents lblSuppCat1Desc As System.Windows.Forms.Label
    Friend WithEvents lblStockNomDesc As System.Windows.Forms.Label
    Friend WithEvents lblStockVATDesc As System.Windows.Forms.Label
    Friend WithEvents lblStockUnitDesc As System.Windows.Forms.Label
    Friend WithEvents lblStockCatDesc As System.Windows.Forms.Label
    Friend WithEvents InvoiceTypeCombo As BRAROZO.SME.Invoice.UI.Win.InvoiceTypeCombo
    Friend WithEvents lblInvoiceType As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtNarrative As System.Windows.Forms.TextBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.lblCustPSDiscPercent = New System.Windows.Forms.Label
        Me.lblCustNomDesc = New System.Windows.Forms.Label
        Me.lblCustECCountry = New System.Windows.Forms.Label
        Me.lblCustCat2Desc = New System.Windows.Forms.Label
        Me.lblCustCat1Desc = New System.Windows.Forms.Label
        Me.lblCustCreditLimit = New System.Windows.Forms.Label
        Me.txtCustCreditLimit = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.lblCustPSDisc = New System.Windows.Forms.Label
        Me.CustPsDiscCombo = New BRAROZO.SME.Codes.UI.Win.PSDiscCombo
        Me.lblCustNomCode = New System.Windows.Forms.Label
        Me.CustNomCodeCombo = New BRAROZO.SME.Codes.UI.Win.NomCodeCombo
        Me.lblCustEC = New System.Windows.Forms.Label
        Me.CustCategoryCombo2 = New BRAROZO.SME.Contact.UI.Win.CategoryCombo
        Me.CustCategoryCombo1 = New BRAROZO.SME.Contact.UI.Win.CategoryCombo
        Me.CustECCombo = New BRAROZO.SME.Codes.UI.Win.ECCodeCombo
        Me.lblCustCat2 = New System.Windows.Forms.Label
        Me.lblCustCat1 = New System.Windows.Forms.Label
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.lblSuppNomDesc = New System.Windows.Forms.Label
        Me.lblSuppECCountry = New System.Windows.Forms.Label
        Me.lblSuppCat2Desc = New System.Windows.Forms.Label
        Me.lblSuppCat1Desc = New System.Windows.Forms.Label
        Me.lblSuppCreditLimit = New System.Windows.Forms.Label
        Me.txtSuppCreditLimit = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.lblSuppNomCode = New System.Windows.Forms.Label
        Me.SuppNomCodeCombo = New BRAROZO.SME.Codes.UI.Win.NomCodeCombo
        Me.lblSuppEC = New System.Windows.Forms.Label
        Me.SuppECCombo = New BRAROZO.SME.Codes.UI.Win.ECCodeCombo
        Me.SuppCategoryCombo2 = New BRAROZO.SME.Contact.UI.Win.CategoryCombo
        Me.SuppCategoryCombo1 = New BRAROZO.SME.Contact.UI.Win.CategoryCombo
        Me.lblSuppCat2 = New System.Windows.Forms.Label
        Me.lblSuppCat1 = New System.Windows.Forms.Label
        Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.lblStockNomDesc = New System.Windows.Forms.Label
        Me.lblStockVATDesc = New System.Windows.Forms.Label
        Me.lblStockUnitDesc = New System.Windows.Forms.Label
        Me.lblStockCatDesc = New System.Windows.Forms.Label
        Me.StockDP1 = New BRAROZO.SME.Stock.UI.Win.StockDP
        Me.lblStockNomCode = New System.Windows.Forms.Label
        Me.StockNomCodeCombo = New BRAROZO.SME.Codes.UI.Win.NomCodeCombo
        Me.lblBin = New System.Windows.Forms.Label
        Me.StockBinCombo = New BRAROZO.SME.Stock.UI.Win.BinCombo
        Me.lblStockUnits = New System.Windows.Forms.Label
        Me.StockUnitCombo = New BRAROZO.SME.Codes.UI.Win.StockUnitsCombo
        Me.lblStockCat = New System.Windows.Forms.Label
        Me.StockCatCombo = New BRAROZO.SME.Codes.UI.Win.StockCategoryCombo
        Me.lblStockVAT = New System.Windows.Forms.Label
        Me.StockVatCombo = New BRAROZO.SME.Codes.UI.Win.VATCombo
        Me.UltraTabPageControl4 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.InvoiceTypeCombo = New BRAROZO.SME.Invoice.UI.Win.InvoiceTypeCombo
        Me.lblInvoiceType = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtNarrative = New System.Windows.Forms.TextBox
        Me.UltraTabControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdSave = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.UltraTabPageControl1.SuspendLayout()
        CType(Me.txtCustCreditLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl2.SuspendLayout()
        CType(Me.txtSuppCreditLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl3.SuspendLayout()
        Me.UltraTabPageControl4.SuspendLayout()
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabControl1.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.lblCustPSDiscPercent)
        Me.UltraTabPageControl1.Controls.Add(Me.lblCustNomDesc)
        Me.UltraTabPageControl1.Controls.Add(Me.lblCustECCountry)
        Me.UltraTabPageControl1.Controls.Add(Me.lblCustCat2Desc)
        Me.UltraTabPageControl1.Controls.Add(Me.lblCustCat1Desc)
        Me.UltraTabPageControl1.Controls.Add(Me.lblCustCreditLimit)
        Me.UltraTabPageControl1.Controls.Add(Me.txtCustCreditLimit)
        Me.UltraTabPageControl1.Controls.Add(Me.lblCustPSDisc)
        Me.UltraTabPageControl1.Controls.Add(Me.CustPsDiscCombo)
        Me.UltraTabPageControl1.Controls.Add(Me.lblCustNomCode)
        Me.UltraTabPageControl1.Controls.Add(Me.CustNomCodeCombo)
        Me.UltraTabPageControl1.Controls.Add(Me.lblCustEC)
        Me.UltraTabPageControl1.Controls.Add(Me.CustCategoryCombo2)
        Me.UltraTabPageControl1.Controls.Add(Me.CustCategoryCombo1)
        Me.UltraTabPageControl1.Controls.Add(Me.CustECCombo)
        Me.UltraTabPageControl1.Controls.Add(Me.lblCustCat2)
        Me.UltraTabPageControl1.Controls.Add(Me.lblCustCat1)
        Me.HelpProvider1.SetHelpKeyword(Me.UltraTabPageControl1, "defaults_customer.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.UltraTabPageControl1, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.UltraTabPageControl1, "Customer Defaults")
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(1, 23)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.HelpProvider1.SetShowHelp(Me.UltraTabPageControl1, True)
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(590, 318)
        '
        'lblCustPSDiscPercent
        '
        Me.lblCustPSDiscPercent.Location = New System.Drawing.Point(224, 144)
        Me.lblCustPSDiscPercent.Name = "lblCustPSDiscPercent"
        Me.lblCustPSDiscPercent.Size = New System.Drawing.Size(240, 23)
        Me.lblCustPSDiscPercent.TabIndex = 14
        Me.lblCustPSDiscPercent.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCustNomDesc
        '
        Me.lblCustNomDesc.Location = New System.Drawing.Point(224, 112)
        Me.lblCustNomDesc.Name = "lblCustNomDesc"
        Me.lblCustNomDesc.Size = New System.Drawing.Size(240, 23)
        Me.lblCustNomDesc.TabIndex = 11
        Me.lblCustNomDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCustECCountry
        '
        Me.lblCustECCountry.Location = New System.Drawing.Point(224, 80)
        Me.lblCustECCountry.Name = "lblCustECCountry"
        Me.lblCustECCountry.Size = New System.Drawing.Size(240, 23)
        Me.lblCustECCountry.TabIndex = 8
        Me.lblCustECCountry.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCustCat2Desc
        '
        Me.lblCustCat2Desc.Location = New System.Drawing.Point(224, 48)
        Me.lblCustCat2Desc.Name = "lblCustCat2Desc"
        Me.lblCustCat2Desc.Size = New System.Drawing.Size(240, 23)
        Me.lblCustCat2Desc.TabIndex = 5
        Me.lblCustCat2Desc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCustCat1Desc
        '
        Me.lblCustCat1Desc.Location = New System.Drawing.Point(224, 16)
        Me.lblCustCat1Desc.Name = "lblCustCat1Desc"
        Me.lblCustCat1Desc.Size = New System.Drawing.Size(240, 23)
        Me.lblCustCat1Desc.TabIndex = 2
        Me.lblCustCat1Desc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCustCreditLimit
        '
        Me.lblCustCreditLimit.Location = New System.Drawing.Point(16, 176)
        Me.lblCustCreditLimit.Name = "lblCustCreditLimit"
        Me.lblCustCreditLimit.Size = New System.Drawing.Size(80, 23)
        Me.lblCustCreditLimit.TabIndex = 15
        Me.lblCustCreditLimit.Text = "Credit Limit:"
        Me.lblCustCreditLimit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtCustCreditLimit
        '
        Me.txtCustCreditLimit.FormatString = "#0.00"
        Me.txtCustCreditLimit.Location = New System.Drawing.Point(104, 176)
        Me.txtCustCreditLimit.Name = "txtCustCreditLimit"
        Me.txtCustCreditLimit.NullText = "0.00"
        Me.txtCustCreditLimit.NumericType = Infragistics.Win.UltraWinEditors.NumericType.[Double]
        Me.txtCustCreditLimit.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtCustCreditLimit.Size = New System.Drawing.Size(100, 21)
        Me.txtCustCreditLimit.TabIndex = 16
        '
        'lblCustPSDisc
        '
        Me.lblCustPSDisc.Location = New System.Drawing.Point(16, 144)
        Me.lblCustPSDisc.Name = "lblCustPSDisc"
        Me.lblCustPSDisc.Size = New System.Drawing.Size(80, 23)
        Me.lblCustPSDisc.TabIndex = 12
        Me.lblCustPSDisc.Text = "PS Discount:"
        Me.lblCustPSDisc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CustPsDiscCombo
        '
        Me.CustPsDiscCombo.Location = New System.Drawing.Point(104, 144)
        Me.CustPsDiscCombo.Name = "CustPsDiscCombo"
        Me.CustPsDiscCombo.PSDiscPercent = Nothing
        Me.CustPsDiscCombo.setAppEngine = Nothing
        Me.CustPsDiscCombo.Size = New System.Drawing.Size(104, 24)
        Me.CustPsDiscCombo.TabIndex = 13
        '
        'lblCustNomCode
        '
        Me.lblCustNomCode.Location = New System.Drawing.Point(16, 112)
        Me.lblCustNomCode.Name = "lblCustNomCode"
        Me.lblCustNomCode.Size = New System.Drawing.Size(80, 23)
        Me.lblCustNomCode.TabIndex = 9
        Me.lblCustNomCode.Text = "Nominal Code:"
        Me.lblCustNomCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CustNomCodeCombo
        '
        Me.CustNomCodeCombo.Location = New System.Drawing.Point(104, 112)
        Me.CustNomCodeCombo.Name = "CustNomCodeCombo"
        Me.CustNomCodeCombo.NomDescription = Nothing
        Me.CustNomCodeCombo.setAppEngine = Nothing
        Me.CustNomCodeCombo.Size = New System.Drawing.Size(104, 24)
        Me.CustNomCodeCombo.TabIndex = 10
        '
        'lblCustEC
        '
        Me.lblCustEC.Location = New System.Drawing.Point(16, 80)
        Me.lblCustEC.Name = "lblCustEC"
        Me.lblCustEC.Size = New System.Drawing.Size(80, 23)
        Me.lblCustEC.TabIndex = 6
        Me.lblCustEC.Text = "EC Code:"
        Me.lblCustEC.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CustCategoryCombo2
        '
        Me.CustCategoryCombo2.CatDescription = Nothing
        Me.CustCategoryCombo2.connectString = Nothing
        Me.CustCategoryCombo2.Location = New System.Drawing.Point(104, 48)
        Me.CustCategoryCombo2.Name = "CustCategoryCombo2"
        Me.CustCategoryCombo2.Size = New System.Drawing.Size(104, 24)
        Me.CustCategoryCombo2.TabIndex = 4
        '
        'CustCategoryCombo1
        '
        Me.CustCategoryCombo1.CatDescription = Nothing
        Me.CustCategoryCombo1.connectString = Nothing
        Me.CustCategoryCombo1.Location = New System.Drawing.Point(104, 16)
        Me.CustCategoryCombo1.Name = "CustCategoryCombo1"
        Me.CustCategoryCombo1.Size = New System.Drawing.Size(104, 24)
        Me.CustCategoryCombo1.TabIndex = 1
        '
        'CustECCombo
        '
        Me.CustECCombo.ECCountry = Nothing
        Me.CustECCombo.Location = New System.Drawing.Point(104, 80)
        Me.CustECCombo.Name = "CustECCombo"
        Me.CustECCombo.setAppEngine = Nothing
        Me.CustECCombo.Size = New System.Drawing.Size(104, 24)
        Me.CustECCombo.TabIndex = 7
        '
        'lblCustCat2
        '
        Me.lblCustCat2.Location = New System.Drawing.Point(16, 48)
        Me.lblCustCat2.Name = "lblCustCat2"
        Me.lblCustCat2.Size = New System.Drawing.Size(80, 23)
        Me.lblCustCat2.TabIndex = 3
        Me.lblCustCat2.Text = "Category 2:"
        Me.lblCustCat2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCustCat1
        '
        Me.lblCustCat1.Location = New System.Drawing.Point(16, 16)
        Me.lblCustCat1.Name = "lblCustCat1"
        Me.lblCustCat1.Size = New System.Drawing.Size(80, 23)
        Me.lblCustCat1.TabIndex = 0
        Me.lblCustCat1.Text = "Category 1:"
        Me.lblCustCat1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.lblSuppNomDesc)
        Me.UltraTabPageControl2.Controls.Add(Me.lblSuppECCountry)
        Me.UltraTabPageControl2.Controls.Add(Me.lblSuppCat2Desc)
        Me.UltraTabPageControl2.Controls.Add(Me.lblSuppCat1Desc)
        Me.UltraTabPageControl2.Controls.Add(Me.lblSuppCreditLimit)
        Me.UltraTabPageControl2.Controls.Add(Me.txtSuppCreditLimit)
        Me.UltraTabPageControl2.Controls.Add(Me.lblSuppNomCode)
        Me.UltraTabPageControl2.Controls.Add(Me.SuppNomCodeCombo)
        Me.UltraTabPageControl2.Controls.Add(Me.lblSuppEC)
        Me.UltraTabPageControl2.Controls.Add(Me.SuppECCombo)
        Me.UltraTabPageControl2.Controls.Add(Me.SuppCategoryCombo2)
        Me.UltraTabPageControl2.Controls.Add(Me.SuppCategoryCombo1)
        Me.UltraTabPageControl2.Controls.Add(Me.lblSuppCat2)
        Me.UltraTabPageControl2.Controls.Add(Me.lblSuppCat1)
        Me.HelpProvider1.SetHelpKeyword(Me.UltraTabPageControl2, "defaults_suppliers.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.UltraTabPageControl2, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.UltraTabPageControl2, "Supplier Defaults")
        Me.UltraTabPageControl2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.HelpProvider1.SetShowHelp(Me.UltraTabPageControl2, True)
        Me.UltraTabPageControl2.Size = New System.Drawing.Size(590, 318)
        '
        'lblSuppNomDesc
        '
        Me.lblSuppNomDesc.Location = New System.Drawing.Point(224, 112)
        Me.lblSuppNomDesc.Name = "lblSuppNomDesc"
        Me.lblSuppNomDesc.Size = New System.Drawing.Size(240, 23)
        Me.lblSuppNomDesc.TabIndex = 11
        Me.lblSuppNomDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSuppECCountry
        '
        Me.lblSuppECCountry.Location = New System.Drawing.Point(224, 80)
        Me.lblSuppECCountry.Name = "lblSuppECCountry"
        Me.lblSuppECCountry.Size = New System.Drawing.Size(240, 23)
        Me.lblSuppECCountry.TabIndex = 8
        Me.lblSuppECCountry.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSuppCat2Desc
        '
        Me.lblSuppCat2Desc.Location = New System.Drawing.Point(224, 48)
        Me.lblSuppCat2Desc.Name = "lblSuppCat2Desc"
        Me.lblSuppCat2Desc.Size = New System.Drawing.Size(240, 23)
        Me.lblSuppCat2Desc.TabIndex = 5
        Me.lblSuppCat2Desc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSuppCat1Desc
        '
        Me.lblSuppCat1Desc.Location = New System.Drawing.Point(224, 16)
        Me.lblSuppCat1Desc.Name = "lblSuppCat1Desc"
        Me.lblSuppCat1Desc.Size = New System.Drawing.Size(240, 23)
        Me.lblSuppCat1Desc.TabIndex = 2
        Me.lblSuppCat1Desc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSuppCreditLimit
        '
        Me.lblSuppCreditLimit.Location = New System.Drawing.Point(16, 144)
        Me.lblSuppCreditLimit.Name = "lblSuppCreditLimit"
        Me.lblSuppCreditLimit.Size = New System.Drawing.Size(80, 23)
        Me.lblSuppCreditLimit.TabIndex = 12
        Me.lblSuppCreditLimit.Text = "Credit Limit:"
        Me.lblSuppCreditLimit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtSuppCreditLimit
        '
        Me.txtSuppCreditLimit.FormatString = "#0.00"
        Me.txtSuppCreditLimit.Location = New System.Drawing.Point(104, 144)
        Me.txtSuppCreditLimit.Name = "txtSuppCreditLimit"
        Me.txtSuppCreditLimit.NumericType = Infragistics.Win.UltraWinEditors.NumericType.[Double]
        Me.txtSuppCreditLimit.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtSuppCreditLimit.Size = New System.Drawing.Size(100, 21)
        Me.txtSuppCreditLimit.TabIndex = 13
        '
        'lblSuppNomCode
        '
        Me.lblSuppNomCode.Location = New System.Drawing.Point(16, 112)
        Me.lblSuppNomCode.Name = "lblSuppNomCode"
        Me.lblSuppNomCode.Size = New System.Drawing.Size(80, 23)
        Me.lblSuppNomCode.TabIndex = 9
        Me.lblSuppNomCode.Text = "Nominal Code:"
        Me.lblSuppNomCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SuppNomCodeCombo
        '
        Me.SuppNomCodeCombo.Location = New System.Drawing.Point(104, 112)
        Me.SuppNomCodeCombo.Name = "SuppNomCodeCombo"
        Me.SuppNomCodeCombo.NomDescription = Nothing
        Me.SuppNomCodeCombo.setAppEngine = Nothing
        Me.SuppNomCodeCombo.Size = New System.Drawing.Size(104, 24)
        Me.SuppNomCodeCombo.TabIndex = 10
        '
        'lblSuppEC
        '
        Me.lblSuppEC.Location = New System.Drawing.Point(16, 80)
        Me.lblSuppEC.Name = "lblSuppEC"
        Me.lblSuppEC.Size = New System.Drawing.Size(80, 23)
        Me.lblSuppEC.TabIndex = 6
        Me.lblSuppEC.Text = "EC Code:"
        Me.lblSuppEC.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SuppECCombo
        '
        Me.SuppECCombo.ECCountry = Nothing
        Me.SuppECCombo.Location = New System.Drawing.Point(104, 80)
        Me.SuppECCombo.Name = "SuppECCombo"
        Me.SuppECCombo.setAppEngine = Nothing
        Me.SuppECCombo.Size = New System.Drawing.Size(104, 24)
        Me.SuppECCombo.TabIndex = 7
        '
        'SuppCategoryCombo2
        '
        Me.SuppCategoryCombo2.CatDescription = Nothing
        Me.SuppCategoryCombo2.connectString = Nothing
        Me.SuppCategoryCombo2.Location = New System.Drawing.Point(104, 48)
        Me.SuppCategoryCombo2.Name = "SuppCategoryCombo2"
        Me.SuppCategoryCombo2.Size = New System.Drawing.Size(104, 24)
        Me.SuppCategoryCombo2.TabIndex = 4
        '
        'SuppCategoryCombo1
        '
        Me.SuppCategoryCombo1.CatDescription = Nothing
        Me.SuppCategoryCombo1.connectString = Nothing
        Me.SuppCategoryCombo1.Location = New System.Drawing.Point(104, 16)
        Me.SuppCategoryCombo1.Name = "SuppCategoryCombo1"
        Me.SuppCategoryCombo1.Size = New System.Drawing.Size(104, 24)
        Me.SuppCategoryCombo1.TabIndex = 1
        '
        'lblSuppCat2
        '
        Me.lblSuppCat2.Location = New System.Drawing.Point(16, 48)
        Me.lblSuppCat2.Name = "lblSuppCat2"
        Me.lblSuppCat2.Size = New System.Drawing.Size(80, 23)
        Me.lblSuppCat2.TabIndex = 3
        Me.lblSuppCat2.Text = "Category 2:"
        Me.lblSuppCat2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSuppCat1
        '
        Me.lblSuppCat1.Location = New System.Drawing.Point(16, 16)
        Me.lblSuppCat1.Name = "lblSuppCat1"
        Me.lblSuppCat1.Size = New System.Drawing.Size(80, 23)
        Me.lblSuppCat1.TabIndex = 0
        Me.lblSuppCat1.Text = "Category 1:"
        Me.lblSuppCat1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'UltraTabPageControl3
        '
        Me.UltraTabPageControl3.Controls.Add(Me.lblStockNomDesc)
        Me.UltraTabPageControl3.Controls.Add(Me.lblStockVATDesc)
        Me.UltraTabPageControl3.Controls.Add(Me.lblStockUnitDesc)
        Me.UltraTabPageControl3.Controls.Add(Me.lblStockCatDesc)
        Me.UltraTabPageControl3.Controls.Add(Me.StockDP1)
        Me.UltraTabPageControl3.Controls.Add(Me.lblStockNomCode)
        Me.UltraTabPageControl3.Controls.Add(Me.StockNomCodeCombo)
        Me.UltraTabPageControl3.Controls.Add(Me.lblBin)
        Me.UltraTabPageControl3.Controls.Add(Me.StockBinCombo)
        Me.UltraTabPageControl3.Controls.Add(Me.lblStockUnits)
        Me.UltraTabPageControl3.Controls.Add(Me.StockUnitCombo)
        Me.UltraTabPageControl3.Controls.Add(Me.lblStockCat)
        Me.UltraTabPageControl3.Controls.Add(Me.StockCatCombo)
        Me.UltraTabPageControl3.Controls.Add(Me.lblStockVAT)
        Me.UltraTabPageControl3.Controls.Add(Me.StockVatCombo)
        Me.HelpProvider1.SetHelpKeyword(Me.UltraTabPageControl3, "defaults_stock.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.UltraTabPageControl3, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.UltraTabPageControl3, "Stock Defaults")
        Me.UltraTabPageControl3.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
        Me.HelpProvider1.SetShowHelp(Me.UltraTabPageControl3, True)
        Me.UltraTabPageControl3.Size = New System.Drawing.Size(590, 318)
        '
        'lblStockNomDesc
        '
        Me.lblStockNomDesc.Location = New System.Drawing.Point(224, 144)
        Me.lblStockNomDesc.Name = "lblStockNomDesc"
        Me.lblStockNomDesc.Size = New System.Drawing.Size(240, 23)
        Me.lblStockNomDesc.TabIndex = 13
        Me.lblStockNomDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblStockVATDesc
        '
        Me.lblStockVATDesc.Location = New System.Drawing.Point(224, 112)
        Me.lblStockVATDesc.Name = "lblStockVATDesc"
        Me.lblStockVATDesc.Size = New System.Drawing.Size(240, 23)
        Me.lblStockVATDesc.TabIndex = 10
        Me.lblStockVATDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblStockUnitDesc
        '
        Me.lblStockUnitDesc.Location = New System.Drawing.Point(224, 80)
        Me.lblStockUnitDesc.Name = "lblStockUnitDesc"
        Me.lblStockUnitDesc.Size = New System.Drawing.Size(240, 23)
        Me.lblStockUnitDesc.TabIndex = 7
        Me.lblStockUnitDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblStockCatDesc
        '
        Me.lblStockCatDesc.Location = New System.Drawing.Point(224, 16)
        Me.lblStockCatDesc.Name = "lblStockCatDesc"
        Me.lblStockCatDesc.Size = New System.Drawing.Size(240, 23)
        Me.lblStockCatDesc.TabIndex = 2
        Me.lblStockCatDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'StockDP1
        '
        Me.StockDP1.Location = New System.Drawing.Point(16, 176)
        Me.StockDP1.Name = "StockDP1"
        Me.StockDP1.setStockBO = Nothing
        Me.StockDP1.Size = New System.Drawing.Size(192, 56)
        Me.StockDP1.TabIndex = 14
        '
        'lblStockNomCode
        '
        Me.lblStockNomCode.Location = New System.Drawing.Point(16, 144)
        Me.lblStockNomCode.Name = "lblStockNomCode"
        Me.lblStockNomCode.Size = New System.Drawing.Size(80, 23)
        Me.lblStockNomCode.TabIndex = 11
        Me.lblStockNomCode.Text = "Nominal Code:"
        Me.lblStockNomCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'StockNomCodeCombo
        '
        Me.StockNomCodeCombo.Location = New System.Drawing.Point(104, 144)
        Me.StockNomCodeCombo.Name = "StockNomCodeCombo"
        Me.StockNomCodeCombo.NomDescription = Nothing
        Me.StockNomCodeCombo.setAppEngine = Nothing
        Me.StockNomCodeCombo.Size = New System.Drawing.Size(104, 24)
        Me.StockNomCodeCombo.TabIndex = 12
        '
        'lblBin
        '
        Me.lblBin.Location = New System.Drawing.Point(16, 48)
        Me.lblBin.Name = "lblBin"
        Me.lblBin.Size = New System.Drawing.Size(80, 23)
        Me.lblBin.TabIndex = 3
        Me.lblBin.Text = "Bin:"
        Me.lblBin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'StockBinCombo
        '
        Me.StockBinCombo.Location = New System.Drawing.Point(104, 48)
        Me.StockBinCombo.Name = "StockBinCombo"
        Me.StockBinCombo.setAppEngine = Nothing
        Me.StockBinCombo.Size = New System.Drawing.Size(104, 24)
        Me.StockBinCombo.TabIndex = 4
        '
        'lblStockUnits
        '
        Me.lblStockUnits.Location = New System.Drawing.Point(16, 80)
        Me.lblStockUnits.Name = "lblStockUnits"
        Me.lblStockUnits.Size = New System.Drawing.Size(80, 23)
        Me.lblStockUnits.TabIndex = 5
        Me.lblStockUnits.Text = "Unit:"
        Me.lblStockUnits.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'StockUnitCombo
        '
        Me.StockUnitCombo.Location = New System.Drawing.Point(104, 80)
        Me.StockUnitCombo.Name = "StockUnitCombo"
        Me.StockUnitCombo.setAppEngine = Nothing
        Me.StockUnitCombo.Size = New System.Drawing.Size(104, 24)
        Me.StockUnitCombo.TabIndex = 6
        '
        'lblStockCat
        '
        Me.lblStockCat.Location = New System.Drawing.Point(16, 16)
        Me.lblStockCat.Name = "lblStockCat"
        Me.lblStockCat.Size = New System.Drawing.Size(80, 23)
        Me.lblStockCat.TabIndex = 0
        Me.lblStockCat.Text = "Category:"
        Me.lblStockCat.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'StockCatCombo
        '
        Me.StockCatCombo.Location = New System.Drawing.Point(104, 16)
        Me.StockCatCombo.Name = "StockCatCombo"
        Me.StockCatCombo.setAppEngine = Nothing
        Me.StockCatCombo.Size = New System.Drawing.Size(104, 24)
        Me.StockCatCombo.StockCatDescription = Nothing
        Me.StockCatCombo.TabIndex = 1
        '
        'lblStockVAT
        '
        Me.lblStockVAT.Location = New System.Drawing.Point(16, 112)
        Me.lblStockVAT.Name = "lblStockVAT"
        Me.lblStockVAT.Size = New System.Drawing.Size(80, 23)
        Me.lblStockVAT.TabIndex = 8
        Me.lblStockVAT.Text = "VAT Code:"
        Me.lblStockVAT.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'StockVatCombo
        '
        Me.StockVatCombo.BackColor = System.Drawing.SystemColors.ControlLight
        Me.StockVatCombo.Location = New System.Drawing.Point(104, 112)
        Me.StockVatCombo.Name = "StockVatCombo"
        Me.StockVatCombo.setAppEngine = Nothing
        Me.StockVatCombo.Size = New System.Drawing.Size(104, 24)
        Me.StockVatCombo.TabIndex = 9
        Me.StockVatCombo.VATDescription = Nothing
        '
        'UltraTabPageControl4
        '
        Me.UltraTabPageControl4.Controls.Add(Me.InvoiceTypeCombo)
        Me.UltraTabPageControl4.Controls.Add(Me.lblInvoiceType)
        Me.UltraTabPageControl4.Controls.Add(Me.Label1)
        Me.UltraTabPageControl4.Controls.Add(Me.txtNarrative)
        Me.HelpProvider1.SetHelpKeyword(Me.UltraTabPageControl4, "defaults_invoice.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.UltraTabPageControl4, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.UltraTabPageControl4, "Invoice Defaults")
        Me.UltraTabPageControl4.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl4.Name = "UltraTabPageControl4"
        Me.HelpProvider1.SetShowHelp(Me.UltraTabPageControl4, True)
        Me.UltraTabPageControl4.Size = New System.Drawing.Size(590, 318)
        '
        'InvoiceTypeCombo
        '
        Me.InvoiceTypeCombo.InvoicePosted = False
        Me.InvoiceTypeCombo.Location = New System.Drawing.Point(123, 64)
        Me.InvoiceTypeCombo.manualInvoice = False
        Me.InvoiceTypeCombo.Name = "InvoiceTypeCombo"
        Me.InvoiceTypeCombo.Recurring = False
        Me.InvoiceTypeCombo.selectedRowIndex = 0
        Me.InvoiceTypeCombo.Size = New System.Drawing.Size(112, 24)
        Me.InvoiceTypeCombo.TabIndex = 3
        '
        'lblInvoiceType
        '
        Me.lblInvoiceType.Location = New System.Drawing.Point(19, 64)
        Me.lblInvoiceType.Name = "lblInvoiceType"
        Me.lblInvoiceType.TabIndex = 2
        Me.lblInvoiceType.Text = "Invoice Type:"
        Me.lblInvoiceType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(19, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Narrative:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtNarrative
        '
        Me.txtNarrative.Location = New System.Drawing.Point(123, 16)
        Me.txtNarrative.MaxLength = 255
        Me.txtNarrative.Multiline = True
        Me.txtNarrative.Name = "txtNarrative"
        Me.txtNarrative.Size = New System.Drawing.Size(448, 40)
        Me.txtNarrative.TabIndex = 1
        Me.txtNarrative.Text = ""
        '
        'UltraTabControl1
        '
        Me.UltraTabControl1.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl1)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl2)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl3)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl4)
        Me.UltraTabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraTabControl1.Location = New System.Drawing.Point(7, 7)
        Me.UltraTabControl1.Name = "UltraTabControl1"
        Me.UltraTabControl1.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.UltraTabControl1.Size = New System.Drawing.Size(594, 344)
        Me.UltraTabControl1.TabIndex = 0
        Me.UltraTabControl1.TabLayoutStyle = Infragistics.Win.UltraWinTabs.TabLayoutStyle.SingleRowFixed
        UltraTab1.TabPage = Me.UltraTabPageControl1
        UltraTab1.Text = "Customer"
        UltraTab2.TabPage = Me.UltraTabPageControl2
        UltraTab2.Text = "Supplier"
        UltraTab3.TabPage = Me.UltraTabPageControl3
        UltraTab3.Text = "Stock"
        UltraTab4.TabPage = Me.UltraTabPageControl4
        UltraTab4.Text = "Invoice"
        Me.UltraTabControl1.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3, UltraTab4})
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(590, 318)
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.cmdCancel)
        Me.pnlButtons.Controls.Add(Me.cmdSave)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(7, 351)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(594, 32)
        Me.pnlButtons.TabIndex = 1
        '
        'cmdCancel
        '
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(520, 8)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 24
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdSave
        '
        Me.cmdSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdSave.Location = New System.Drawing.Point(432, 8)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.TabIndex = 23
        Me.cmdSave.Text = "&Save"
        '
        'CompanyDefaults
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.GhostWhite
        Me.ClientSize = New System.Drawing.Size(608, 390)
        Me.Controls.Add(Me.UltraTabControl1)
        Me.Controls.Add(Me.pnlButtons)
        Me.DockPadding.All = 7
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CompanyDefaults"
        Me.ShowInTaskbar = False
        Me.Text = "Company Defaults"
        Me.UltraTabPageControl1.ResumeLayout(False)
        CType(Me.txtCustCreditLimit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl2.ResumeLayout(False)
        CType(Me.txtSuppCreditLimit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl3.ResumeLayout(False)
        Me.UltraTabPageControl4.ResumeLayout(False)
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabControl1.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
