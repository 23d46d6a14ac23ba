Partial Public Class ManualInvoice
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Grid_New_0_Band As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("", -1)
        Me.txtAddress = New System.Windows.Forms.TextBox
        Me.hScrlAddresses = New System.Windows.Forms.HScrollBar
        Me.grdInvoice = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.VatDropDown = New Infragistics.Win.UltraWinGrid.UltraDropDown
        Me.txtBatchGross = New BRAROZO.SME.Controls.Extended.MoneyBox
        Me.txtBatchVAT = New BRAROZO.SME.Controls.Extended.MoneyBox
        Me.txtBatchNet = New BRAROZO.SME.Controls.Extended.MoneyBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkIsPurchaseService = New System.Windows.Forms.CheckBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.InvoiceTypeCombo = New BRAROZO.SME.Invoice.UI.Win.InvoiceTypeCombo
        Me.txtRef = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.dtpInvDate = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
        Me.txtNarrative = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.ContactAccounts1 = New BRAROZO.SME.Contact.UI.Win.ContactAccounts
        Me.txtInvTotal = New BRAROZO.SME.Controls.Extended.MoneyBox
        Me.txtVATTotal = New BRAROZO.SME.Controls.Extended.MoneyBox
        Me.txtNetTotal = New BRAROZO.SME.Controls.Extended.MoneyBox
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        CType(Me.grdInvoice, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VatDropDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.txtRef, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtpInvDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNarrative, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtAddress
        '
        Me.txtAddress.Location = New System.Drawing.Point(32, 560)
        Me.txtAddress.Multiline = True
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.Size = New System.Drawing.Size(208, 100)
        Me.txtAddress.TabIndex = 7
        Me.txtAddress.TabStop = False
        Me.txtAddress.Text = ""
        Me.txtAddress.Visible = False
        '
        'hScrlAddresses
        '
        Me.hScrlAddresses.LargeChange = 1
        Me.hScrlAddresses.Location = New System.Drawing.Point(64, 548)
        Me.hScrlAddresses.Name = "hScrlAddresses"
        Me.hScrlAddresses.Size = New System.Drawing.Size(28, 12)
        Me.hScrlAddresses.TabIndex = 35
        Me.hScrlAddresses.Visible = False
        '
        'grdInvoice
        '
        Me.grdInvoice.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance15.BackColor = System.Drawing.SystemColors.Window
        Me.grdInvoice.DisplayLayout.Appearance = Appearance15
        Grid_New_0_Band.CardSettings.ShowCaption = False
        Me.grdInvoice.DisplayLayout.BandsSerializer.Add(Grid_New_0_Band)
        Me.grdInvoice.DisplayLayout.BorderStyle = CType(1, Infragistics.Win.UIElementBorderStyle)
        Me.grdInvoice.DisplayLayout.BorderStyleCaption = CType(1, Infragistics.Win.UIElementBorderStyle)
        Me.grdInvoice.DisplayLayout.Override.BorderStyleCell = CType(4, Infragistics.Win.UIElementBorderStyle)
        Me.HelpProvider1.SetHelpKeyword(Me.grdInvoice, "customer")
        Me.grdInvoice.Location = New System.Drawing.Point(8, 112)
        Me.grdInvoice.Name = "grdInvoice"
        Me.HelpProvider1.SetShowHelp(Me.grdInvoice, True)
        Me.grdInvoice.Size = New System.Drawing.Size(782, 172)
        Me.grdInvoice.TabIndex = 12
        '
        'VatDropDown
        '
        Me.VatDropDown.DisplayMember = ""
        Me.VatDropDown.Location = New System.Drawing.Point(456, 328)
        Me.VatDropDown.Name = "VatDropDown"
        Me.VatDropDown.Size = New System.Drawing.Size(128, 32)
        Me.VatDropDown.TabIndex = 58
        Me.VatDropDown.TabStop = False
        Me.VatDropDown.Text = "UltraDropDown1"
        Me.VatDropDown.ValueMember = ""
        Me.VatDropDown.Visible = False
        '
        'txtBatchGross
        '
        Me.txtBatchGross.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtBatchGross.DecimalPlaces = 2
        Me.HelpProvider1.SetHelpKeyword(Me.txtBatchGross, "customer")
        Me.txtBatchGross.Location = New System.Drawing.Point(104, 336)
        Me.txtBatchGross.Name = "txtBatchGross"
        Me.txtBatchGross.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.txtBatchGross, True)
        Me.txtBatchGross.Size = New System.Drawing.Size(130, 20)
        Me.txtBatchGross.StopNegatives = False
        Me.txtBatchGross.TabIndex = 18
        Me.txtBatchGross.TabStop = False
        Me.txtBatchGross.Text = "0.00"
        Me.txtBatchGross.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtBatchGross.TruncatePlaces = 0
        '
        'txtBatchVAT
        '
        Me.txtBatchVAT.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtBatchVAT.DecimalPlaces = 2
        Me.HelpProvider1.SetHelpKeyword(Me.txtBatchVAT, "customer")
        Me.txtBatchVAT.Location = New System.Drawing.Point(104, 312)
        Me.txtBatchVAT.Name = "txtBatchVAT"
        Me.txtBatchVAT.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.txtBatchVAT, True)
        Me.txtBatchVAT.Size = New System.Drawing.Size(130, 20)
        Me.txtBatchVAT.StopNegatives = False
        Me.txtBatchVAT.TabIndex = 16
        Me.txtBatchVAT.TabStop = False
        Me.txtBatchVAT.Text = "0.00"
        Me.txtBatchVAT.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtBatchVAT.TruncatePlaces = 0
        '
        'txtBatchNet
        '
        Me.txtBatchNet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtBatchNet.DecimalPlaces = 2
        Me.HelpProvider1.SetHelpKeyword(Me.txtBatchNet, "customer")
        Me.txtBatchNet.Location = New System.Drawing.Point(104, 288)
        Me.txtBatchNet.Name = "txtBatchNet"
        Me.txtBatchNet.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.txtBatchNet, True)
        Me.txtBatchNet.Size = New System.Drawing.Size(130, 20)
        Me.txtBatchNet.StopNegatives = False
        Me.txtBatchNet.TabIndex = 14
        Me.txtBatchNet.TabStop = False
        Me.txtBatchNet.Text = "0.00"
        Me.txtBatchNet.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtBatchNet.TruncatePlaces = 0
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.Location = New System.Drawing.Point(607, 336)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(59, 20)
        Me.Label7.TabIndex = 23
        Me.Label7.Text = "Total:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.Location = New System.Drawing.Point(607, 312)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(59, 20)
        Me.Label6.TabIndex = 21
        Me.Label6.Text = "VAT:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(607, 288)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(43, 20)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "Net:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label9.Location = New System.Drawing.Point(12, 336)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(84, 20)
        Me.Label9.TabIndex = 17
        Me.Label9.Text = "Batch Total:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label10.Location = New System.Drawing.Point(12, 312)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(84, 20)
        Me.Label10.TabIndex = 15
        Me.Label10.Text = "Batch VAT:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label13.Location = New System.Drawing.Point(12, 288)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(76, 20)
        Me.Label13.TabIndex = 13
        Me.Label13.Text = "Batch Net:"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkIsPurchaseService)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.InvoiceTypeCombo)
        Me.GroupBox1.Controls.Add(Me.txtRef)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.dtpInvDate)
        Me.GroupBox1.Controls.Add(Me.txtNarrative)
        Me.GroupBox1.Controls.Add(Me.ContactAccounts1)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox1, "customer")
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox1, True)
        Me.GroupBox1.Size = New System.Drawing.Size(783, 96)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'chkIsPurchaseService
        '
        Me.chkIsPurchaseService.Location = New System.Drawing.Point(464, 64)
        Me.chkIsPurchaseService.Name = "chkIsPurchaseService"
        Me.chkIsPurchaseService.Size = New System.Drawing.Size(80, 24)
        Me.chkIsPurchaseService.TabIndex = 11
        Me.chkIsPurchaseService.Text = "EC Service"
        Me.chkIsPurchaseService.Visible = False
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.Location = New System.Drawing.Point(272, 64)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(56, 21)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "Inv. Type:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 21)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Reference:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(60, 21)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Date:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'InvoiceTypeCombo
        '
        Me.InvoiceTypeCombo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InvoiceTypeCombo.InvoicePosted = False
        Me.InvoiceTypeCombo.Location = New System.Drawing.Point(344, 64)
        Me.InvoiceTypeCombo.manualInvoice = False
        Me.InvoiceTypeCombo.Name = "InvoiceTypeCombo"
        Me.InvoiceTypeCombo.Recurring = False
        Me.InvoiceTypeCombo.selectedRowIndex = 0
        Me.InvoiceTypeCombo.Size = New System.Drawing.Size(116, 24)
        Me.InvoiceTypeCombo.TabIndex = 10
        '
        'txtRef
        '
        Me.txtRef.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRef.Location = New System.Drawing.Point(96, 40)
        Me.txtRef.Name = "txtRef"
        Me.txtRef.Size = New System.Drawing.Size(116, 21)
        Me.txtRef.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 21)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Account:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(272, 40)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 21)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Narrative:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dtpInvDate
        '
        Me.dtpInvDate.DateTime = New Date(2004, 3, 3, 0, 0, 0, 0)
        Me.dtpInvDate.Location = New System.Drawing.Point(96, 64)
        Me.dtpInvDate.Name = "dtpInvDate"
        Me.dtpInvDate.Size = New System.Drawing.Size(116, 21)
        Me.dtpInvDate.TabIndex = 8
        Me.dtpInvDate.Value = New Date(2004, 3, 3, 0, 0, 0, 0)
        '
        'txtNarrative
        '
        Me.txtNarrative.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNarrative.Location = New System.Drawing.Point(344, 40)
        Me.txtNarrative.MaxLength = 255
        Me.txtNarrative.Name = "txtNarrative"
        Me.txtNarrative.Size = New System.Drawing.Size(432, 21)
        Me.txtNarrative.TabIndex = 6
        '
        'ContactAccounts1
        '
        Me.ContactAccounts1.ConnectionString = ""
        Me.ContactAccounts1.ContactCode = Nothing
        Me.ContactAccounts1.ContactID = 0
        Me.ContactAccounts1.ContactType = BRAROZO.SME.Contact.UI.Win.ContactAccounts.enumContactType.Customers
        Me.ContactAccounts1.Location = New System.Drawing.Point(96, 16)
        Me.ContactAccounts1.Name = "ContactAccounts1"
        Me.ContactAccounts1.Size = New System.Drawing.Size(488, 24)
        Me.ContactAccounts1.TabIndex = 2
        '
        'txtInvTotal
        '
        Me.txtInvTotal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtInvTotal.DecimalPlaces = 2
        Me.HelpProvider1.SetHelpKeyword(Me.txtInvTotal, "customer")
        Me.txtInvTotal.Location = New System.Drawing.Point(659, 336)
        Me.txtInvTotal.Name = "txtInvTotal"
        Me.txtInvTotal.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.txtInvTotal, True)
        Me.txtInvTotal.Size = New System.Drawing.Size(131, 20)
        Me.txtInvTotal.StopNegatives = False
        Me.txtInvTotal.TabIndex = 100
        Me.txtInvTotal.TabStop = False
        Me.txtInvTotal.Text = "0.00"
        Me.txtInvTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtInvTotal.TruncatePlaces = 0
        '
        'txtVATTotal
        '
        Me.txtVATTotal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtVATTotal.DecimalPlaces = 2
        Me.HelpProvider1.SetHelpKeyword(Me.txtVATTotal, "customer")
        Me.txtVATTotal.Location = New System.Drawing.Point(659, 312)
        Me.txtVATTotal.Name = "txtVATTotal"
        Me.txtVATTotal.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.txtVATTotal, True)
        Me.txtVATTotal.Size = New System.Drawing.Size(131, 20)
        Me.txtVATTotal.StopNegatives = False
        Me.txtVATTotal.TabIndex = 22
        Me.txtVATTotal.TabStop = False
        Me.txtVATTotal.Text = "0.00"
        Me.txtVATTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtVATTotal.TruncatePlaces = 0
        '
        'txtNetTotal
        '
        Me.txtNetTotal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNetTotal.DecimalPlaces = 2
        Me.HelpProvider1.SetHelpKeyword(Me.txtNetTotal, "customer")
        Me.txtNetTotal.Location = New System.Drawing.Point(659, 288)
        Me.txtNetTotal.Name = "txtNetTotal"
        Me.txtNetTotal.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.txtNetTotal, True)
        Me.txtNetTotal.Size = New System.Drawing.Size(131, 20)
        Me.txtNetTotal.StopNegatives = False
        Me.txtNetTotal.TabIndex = 20
        Me.txtNetTotal.TabStop = False
        Me.txtNetTotal.Text = "0.00"
        Me.txtNetTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtNetTotal.TruncatePlaces = 0
        '
        'ManualInvoice
        '
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.txtInvTotal)
        Me.Controls.Add(Me.txtVATTotal)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtBatchGross)
        Me.Controls.Add(Me.txtBatchVAT)
        Me.Controls.Add(Me.txtBatchNet)
        Me.Controls.Add(Me.txtNetTotal)
        Me.Controls.Add(Me.VatDropDown)
        Me.Controls.Add(Me.hScrlAddresses)
        Me.Controls.Add(Me.txtAddress)
        Me.Controls.Add(Me.grdInvoice)
        Me.Name = "ManualInvoice"
        Me.Size = New System.Drawing.Size(800, 368)
        CType(Me.grdInvoice, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VatDropDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.txtRef, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtpInvDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNarrative, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
