Partial Public Class TradingInvoice
    Inherits System.Windows.Forms.UserControl


#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.StockListDropDown1 = New BRAROZO.SME.Stock.UI.Win.StockListDropDown
        Me.grdVATSummary = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.grdInvoice = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.NomDropDown = New Infragistics.Win.UltraWinGrid.UltraDropDown
        Me.VATDropDown = New Infragistics.Win.UltraWinGrid.UltraDropDown
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.BinDropDown1 = New BRAROZO.SME.Stock.UI.Win.BinDropDown
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.ContactAccounts1 = New BRAROZO.SME.Contact.UI.Win.ContactAccounts
        Me.InvoiceTypeCombo = New BRAROZO.SME.Invoice.UI.Win.InvoiceTypeCombo
        Me.Label9 = New System.Windows.Forms.Label
        Me.PsDiscCombo1 = New BRAROZO.SME.Codes.UI.Win.PSDiscCombo
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtInvoiceNo = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtRef = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtNarrative = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.dtEdInvDate = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
        Me.grpDelAddress = New System.Windows.Forms.GroupBox
        Me.txtDelAddress = New System.Windows.Forms.TextBox
        Me.AddressSelector2 = New BRAROZO.SME.Contact.UI.Win.AddressSelector
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.txtInvAddress = New System.Windows.Forms.TextBox
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.txtNet = New System.Windows.Forms.TextBox
        Me.txtVAT = New System.Windows.Forms.TextBox
        Me.txtTotal = New System.Windows.Forms.TextBox
        CType(Me.grdVATSummary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdInvoice, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NomDropDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VATDropDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.dtEdInvDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpDelAddress.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'StockListDropDown1
        '
        Me.StockListDropDown1.AllowNonStockItem = False
        Me.StockListDropDown1.Location = New System.Drawing.Point(400, 144)
        Me.StockListDropDown1.Name = "StockListDropDown1"
        Me.StockListDropDown1.setAppEngine = Nothing
        Me.StockListDropDown1.setStockBO = Nothing
        Me.StockListDropDown1.Size = New System.Drawing.Size(80, 24)
        Me.StockListDropDown1.TabIndex = 12
        Me.StockListDropDown1.TabStop = False
        '
        'grdVATSummary
        '
        Me.grdVATSummary.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        appearance1.BackColor = System.Drawing.SystemColors.Window
        Me.grdVATSummary.DisplayLayout.Appearance = appearance1
        Me.grdVATSummary.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.grdVATSummary.Location = New System.Drawing.Point(8, 512)
        Me.grdVATSummary.Name = "grdVATSummary"
        Me.grdVATSummary.Size = New System.Drawing.Size(302, 68)
        Me.grdVATSummary.TabIndex = 4
        '
        'grdInvoice
        '
        Me.grdInvoice.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        appearance2.BackColor = System.Drawing.SystemColors.Window
        Me.grdInvoice.DisplayLayout.Appearance = appearance2
        Me.grdInvoice.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        appearance3.BorderColor = System.Drawing.Color.White
        Me.grdInvoice.DisplayLayout.Override.RowAppearance = appearance3
        Me.grdInvoice.Location = New System.Drawing.Point(8, 272)
        Me.grdInvoice.Name = "grdInvoice"
        Me.grdInvoice.Size = New System.Drawing.Size(782, 234)
        Me.grdInvoice.TabIndex = 3
        '
        'NomDropDown
        '
        Me.NomDropDown.DisplayMember = ""
        Me.NomDropDown.Location = New System.Drawing.Point(136, 712)
        Me.NomDropDown.Name = "NomDropDown"
        Me.NomDropDown.Size = New System.Drawing.Size(134, 24)
        Me.NomDropDown.TabIndex = 100
        Me.NomDropDown.Text = "UltraDropDown1"
        Me.NomDropDown.ValueMember = ""
        Me.NomDropDown.Visible = False
        '
        'VATDropDown
        '
        Me.VATDropDown.DisplayMember = ""
        Me.VATDropDown.Location = New System.Drawing.Point(268, 756)
        Me.VATDropDown.Name = "VATDropDown"
        Me.VATDropDown.Size = New System.Drawing.Size(132, 26)
        Me.VATDropDown.TabIndex = 101
        Me.VATDropDown.Text = "UltraDropDown1"
        Me.VATDropDown.ValueMember = ""
        Me.VATDropDown.Visible = False
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.Location = New System.Drawing.Point(580, 560)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(62, 20)
        Me.Label8.TabIndex = 10
        Me.Label8.Text = "Total:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.Location = New System.Drawing.Point(580, 536)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(62, 20)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "VAT:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(580, 512)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(62, 20)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Net Goods:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BinDropDown1
        '
        Me.BinDropDown1.Location = New System.Drawing.Point(352, 528)
        Me.BinDropDown1.Name = "BinDropDown1"
        Me.BinDropDown1.setAppEngine = Nothing
        Me.BinDropDown1.setBinBO = Nothing
        Me.BinDropDown1.setBinList = Nothing
        Me.BinDropDown1.Size = New System.Drawing.Size(210, 22)
        Me.BinDropDown1.TabIndex = 5
        Me.BinDropDown1.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ContactAccounts1)
        Me.GroupBox1.Controls.Add(Me.InvoiceTypeCombo)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.PsDiscCombo1)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.txtInvoiceNo)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtRef)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.txtNarrative)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.dtEdInvDate)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(783, 96)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'ContactAccounts1
        '
        Me.ContactAccounts1.ConnectionString = ""
        Me.ContactAccounts1.ContactCode = Nothing
        Me.ContactAccounts1.ContactID = 0
        Me.ContactAccounts1.ContactType = BRAROZO.SME.Contact.UI.Win.ContactAccounts.enumContactType.Customers
        Me.ContactAccounts1.Location = New System.Drawing.Point(368, 16)
        Me.ContactAccounts1.Name = "ContactAccounts1"
        Me.ContactAccounts1.Size = New System.Drawing.Size(408, 22)
        Me.ContactAccounts1.TabIndex = 3
        '
        'InvoiceTypeCombo
        '
        Me.InvoiceTypeCombo.InvoicePosted = False
        Me.InvoiceTypeCombo.Location = New System.Drawing.Point(368, 64)
        Me.InvoiceTypeCombo.manualInvoice = False
        Me.InvoiceTypeCombo.Name = "InvoiceTypeCombo"
        Me.InvoiceTypeCombo.Recurring = False
        Me.InvoiceTypeCombo.selectedRowIndex = 0
        Me.InvoiceTypeCombo.Size = New System.Drawing.Size(116, 24)
        Me.InvoiceTypeCombo.TabIndex = 12
        '
        'Label9
        '
        Me.Label9.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label9.Location = New System.Drawing.Point(624, 64)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(80, 20)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "PS Discount:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PsDiscCombo1
        '
        Me.PsDiscCombo1.Location = New System.Drawing.Point(714, 64)
        Me.PsDiscCombo1.Name = "PsDiscCombo1"
        Me.PsDiscCombo1.PSDiscPercent = Nothing
        Me.PsDiscCombo1.setAppEngine = Nothing
        Me.PsDiscCombo1.Size = New System.Drawing.Size(62, 24)
        Me.PsDiscCombo1.TabIndex = 13
        '
        'Label6
        '
        Me.Label6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label6.Location = New System.Drawing.Point(304, 64)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 20)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Inv. Type:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(8, 16)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(78, 20)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Invoice No.:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtInvoiceNo
        '
        Me.txtInvoiceNo.Location = New System.Drawing.Point(96, 16)
        Me.txtInvoiceNo.MaxLength = 255
        Me.txtInvoiceNo.Name = "txtInvoiceNo"
        Me.txtInvoiceNo.Size = New System.Drawing.Size(160, 20)
        Me.txtInvoiceNo.TabIndex = 1
        Me.txtInvoiceNo.TabStop = False
        Me.txtInvoiceNo.Text = ""
        Me.txtInvoiceNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(304, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 20)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Account:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label4.Location = New System.Drawing.Point(8, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 20)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Order Ref:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtRef
        '
        Me.txtRef.Location = New System.Drawing.Point(96, 40)
        Me.txtRef.MaxLength = 255
        Me.txtRef.Name = "txtRef"
        Me.txtRef.Size = New System.Drawing.Size(160, 20)
        Me.txtRef.TabIndex = 5
        Me.txtRef.Text = ""
        '
        'Label5
        '
        Me.Label5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label5.Location = New System.Drawing.Point(304, 40)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 20)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Narrative:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtNarrative
        '
        Me.txtNarrative.Location = New System.Drawing.Point(368, 40)
        Me.txtNarrative.MaxLength = 255
        Me.txtNarrative.Name = "txtNarrative"
        Me.txtNarrative.Size = New System.Drawing.Size(407, 20)
        Me.txtNarrative.TabIndex = 7
        Me.txtNarrative.Text = ""
        '
        'Label3
        '
        Me.Label3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label3.Location = New System.Drawing.Point(8, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 20)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Date:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dtEdInvDate
        '
        appearance4.BackColor = System.Drawing.SystemColors.Window
        Me.dtEdInvDate.Appearance = appearance4
        Me.dtEdInvDate.DateTime = New Date(2004, 3, 30, 0, 0, 0, 0)
        Me.dtEdInvDate.Location = New System.Drawing.Point(96, 64)
        Me.dtEdInvDate.Name = "dtEdInvDate"
        Me.dtEdInvDate.Size = New System.Drawing.Size(160, 21)
        Me.dtEdInvDate.TabIndex = 9
        Me.dtEdInvDate.Value = New Date(2004, 3, 30, 0, 0, 0, 0)
        '
        'grpDelAddress
        '
        Me.grpDelAddress.Controls.Add(Me.txtDelAddress)
        Me.grpDelAddress.Controls.Add(Me.AddressSelector2)
        Me.grpDelAddress.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpDelAddress.Location = New System.Drawing.Point(408, 112)
        Me.grpDelAddress.Name = "grpDelAddress"
        Me.grpDelAddress.Size = New System.Drawing.Size(384, 152)
        Me.grpDelAddress.TabIndex = 2
        Me.grpDelAddress.TabStop = False
        Me.grpDelAddress.Text = "Delivery Address"
        '
        'txtDelAddress
        '
        Me.txtDelAddress.BackColor = System.Drawing.Color.White
        Me.txtDelAddress.Location = New System.Drawing.Point(8, 16)
        Me.txtDelAddress.Multiline = True
        Me.txtDelAddress.Name = "txtDelAddress"
        Me.txtDelAddress.ReadOnly = True
        Me.txtDelAddress.Size = New System.Drawing.Size(368, 128)
        Me.txtDelAddress.TabIndex = 0
        Me.txtDelAddress.Text = ""
        Me.txtDelAddress.Visible = False
        '
        'AddressSelector2
        '
        Me.AddressSelector2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddressSelector2.Contact = Nothing
        Me.AddressSelector2.Enabled = False
        Me.AddressSelector2.Location = New System.Drawing.Point(8, 16)
        Me.AddressSelector2.Name = "AddressSelector2"
        Me.AddressSelector2.Size = New System.Drawing.Size(368, 128)
        Me.AddressSelector2.TabIndex = 2
        Me.AddressSelector2.Text = "Delivery Address"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtInvAddress)
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox2.Location = New System.Drawing.Point(8, 112)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(384, 152)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Invoice Address"
        '
        'txtInvAddress
        '
        Me.txtInvAddress.BackColor = System.Drawing.Color.White
        Me.txtInvAddress.Location = New System.Drawing.Point(8, 16)
        Me.txtInvAddress.Multiline = True
        Me.txtInvAddress.Name = "txtInvAddress"
        Me.txtInvAddress.ReadOnly = True
        Me.txtInvAddress.Size = New System.Drawing.Size(368, 128)
        Me.txtInvAddress.TabIndex = 0
        Me.txtInvAddress.TabStop = False
        Me.txtInvAddress.Text = ""
        '
        'txtNet
        '
        Me.txtNet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNet.Location = New System.Drawing.Point(664, 512)
        Me.txtNet.Name = "txtNet"
        Me.txtNet.ReadOnly = True
        Me.txtNet.Size = New System.Drawing.Size(128, 20)
        Me.txtNet.TabIndex = 102
        Me.txtNet.Text = ""
        Me.txtNet.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtVAT
        '
        Me.txtVAT.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtVAT.Location = New System.Drawing.Point(664, 536)
        Me.txtVAT.Name = "txtVAT"
        Me.txtVAT.ReadOnly = True
        Me.txtVAT.Size = New System.Drawing.Size(128, 20)
        Me.txtVAT.TabIndex = 103
        Me.txtVAT.Text = ""
        Me.txtVAT.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtTotal
        '
        Me.txtTotal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTotal.Location = New System.Drawing.Point(664, 560)
        Me.txtTotal.Name = "txtTotal"
        Me.txtTotal.ReadOnly = True
        Me.txtTotal.Size = New System.Drawing.Size(128, 20)
        Me.txtTotal.TabIndex = 104
        Me.txtTotal.Text = ""
        Me.txtTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TradingInvoice
        '
        Me.Controls.Add(Me.txtTotal)
        Me.Controls.Add(Me.txtVAT)
        Me.Controls.Add(Me.txtNet)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.grpDelAddress)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.grdVATSummary)
        Me.Controls.Add(Me.BinDropDown1)
        Me.Controls.Add(Me.VATDropDown)
        Me.Controls.Add(Me.NomDropDown)
        Me.Controls.Add(Me.grdInvoice)
        Me.Controls.Add(Me.StockListDropDown1)
        Me.Name = "TradingInvoice"
        Me.Size = New System.Drawing.Size(800, 592)
        CType(Me.grdVATSummary, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdInvoice, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NomDropDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VATDropDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.dtEdInvDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpDelAddress.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
