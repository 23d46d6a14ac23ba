Partial Class ReceiptsAndPayments
    Inherits System.Windows.Forms.UserControl

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents grdReceipts As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents BankAccountDropDown1 As BankAccountDropDown
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ContactAccounts1 As ContactAccounts
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dteTransDate As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblPaySlipDesc As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents txtRemaining As BRAROZO.SME.Controls.Extended.MoneyBox
    Public WithEvents txtAllocated As BRAROZO.SME.Controls.Extended.MoneyBox
    Public WithEvents txtBalance As BRAROZO.SME.Controls.Extended.MoneyBox
    Public WithEvents txtPaySlipTotal As BRAROZO.SME.Controls.Extended.MoneyBox
    Public WithEvents txtDiscount As BRAROZO.SME.Controls.Extended.MoneyBox
    Public WithEvents txtAmount As BRAROZO.SME.Controls.Extended.MoneyBox
    Friend WithEvents txtNarrative As System.Windows.Forms.TextBox
    Friend WithEvents txtRef1 As System.Windows.Forms.TextBox
    Friend WithEvents txtPayslipNo As System.Windows.Forms.TextBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.grdReceipts = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtPayslipNo = New System.Windows.Forms.TextBox
        Me.txtRef1 = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.lblPaySlipDesc = New System.Windows.Forms.Label
        Me.dteTransDate = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.ContactAccounts1 = New BRAROZO.SME.Contact.UI.Win.ContactAccounts
        Me.Label7 = New System.Windows.Forms.Label
        Me.BankAccountDropDown1 = New BRAROZO.SME.Contact.UI.Win.BankAccountDropDown
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtNarrative = New System.Windows.Forms.TextBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.txtRemaining = New BRAROZO.SME.Controls.Extended.MoneyBox
        Me.txtAllocated = New BRAROZO.SME.Controls.Extended.MoneyBox
        Me.txtBalance = New BRAROZO.SME.Controls.Extended.MoneyBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.txtPaySlipTotal = New BRAROZO.SME.Controls.Extended.MoneyBox
        Me.txtDiscount = New BRAROZO.SME.Controls.Extended.MoneyBox
        Me.txtAmount = New BRAROZO.SME.Controls.Extended.MoneyBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        CType(Me.grdReceipts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.dteTransDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'grdReceipts
        '
        Me.grdReceipts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Appearance1.BackColor = System.Drawing.SystemColors.Window
        Me.grdReceipts.DisplayLayout.Appearance = Appearance1
        Me.grdReceipts.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.grdReceipts.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.grdReceipts.Location = New System.Drawing.Point(8, 232)
        Me.grdReceipts.Name = "grdReceipts"
        Me.grdReceipts.Size = New System.Drawing.Size(600, 258)
        Me.grdReceipts.TabIndex = 3
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtPayslipNo)
        Me.GroupBox1.Controls.Add(Me.txtRef1)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.lblPaySlipDesc)
        Me.GroupBox1.Controls.Add(Me.dteTransDate)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.ContactAccounts1)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.BankAccountDropDown1)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.txtNarrative)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(600, 120)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'txtPayslipNo
        '
        Me.txtPayslipNo.Location = New System.Drawing.Point(280, 64)
        Me.txtPayslipNo.Name = "txtPayslipNo"
        Me.txtPayslipNo.Size = New System.Drawing.Size(104, 20)
        Me.txtPayslipNo.TabIndex = 7
        Me.txtPayslipNo.Text = ""
        Me.txtPayslipNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtRef1
        '
        Me.txtRef1.Location = New System.Drawing.Point(472, 64)
        Me.txtRef1.Name = "txtRef1"
        Me.txtRef1.Size = New System.Drawing.Size(116, 20)
        Me.txtRef1.TabIndex = 9
        Me.txtRef1.Text = ""
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 88)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(69, 20)
        Me.Label8.TabIndex = 10
        Me.Label8.Text = "Narrative:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPaySlipDesc
        '
        Me.lblPaySlipDesc.Location = New System.Drawing.Point(208, 64)
        Me.lblPaySlipDesc.Name = "lblPaySlipDesc"
        Me.lblPaySlipDesc.Size = New System.Drawing.Size(69, 20)
        Me.lblPaySlipDesc.TabIndex = 6
        Me.lblPaySlipDesc.Text = "Payslip No.:"
        Me.lblPaySlipDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dteTransDate
        '
        Me.dteTransDate.Location = New System.Drawing.Point(80, 64)
        Me.dteTransDate.Name = "dteTransDate"
        Me.dteTransDate.Size = New System.Drawing.Size(116, 21)
        Me.dteTransDate.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 20)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Date:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(400, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 20)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Reference:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ContactAccounts1
        '
        Me.ContactAccounts1.ConnectionString = ""
        Me.ContactAccounts1.ContactCode = Nothing
        Me.ContactAccounts1.ContactID = 0
        Me.ContactAccounts1.ContactType = BRAROZO.SME.Contact.UI.Win.ContactAccounts.enumContactType.Customers
        Me.ContactAccounts1.InvalidCode = False
        Me.ContactAccounts1.Location = New System.Drawing.Point(80, 40)
        Me.ContactAccounts1.Name = "ContactAccounts1"
        Me.ContactAccounts1.Size = New System.Drawing.Size(508, 22)
        Me.ContactAccounts1.TabIndex = 3
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 40)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(69, 20)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Contact:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BankAccountDropDown1
        '
        Me.BankAccountDropDown1.ConnectionString = Nothing
        Me.BankAccountDropDown1.ContactID = 0
        Me.BankAccountDropDown1.Location = New System.Drawing.Point(80, 16)
        Me.BankAccountDropDown1.Name = "BankAccountDropDown1"
        Me.BankAccountDropDown1.NominalCode = Nothing
        Me.BankAccountDropDown1.NominalID = 0
        Me.BankAccountDropDown1.Size = New System.Drawing.Size(508, 22)
        Me.BankAccountDropDown1.TabIndex = 1
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(8, 16)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(69, 20)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Bank:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtNarrative
        '
        Me.txtNarrative.Location = New System.Drawing.Point(80, 88)
        Me.txtNarrative.Name = "txtNarrative"
        Me.txtNarrative.Size = New System.Drawing.Size(508, 20)
        Me.txtNarrative.TabIndex = 11
        Me.txtNarrative.Text = ""
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtRemaining)
        Me.GroupBox2.Controls.Add(Me.txtAllocated)
        Me.GroupBox2.Controls.Add(Me.txtBalance)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox2.Location = New System.Drawing.Point(314, 133)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(294, 88)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        '
        'txtRemaining
        '
        Me.txtRemaining.DecimalPlaces = 2
        Me.txtRemaining.Location = New System.Drawing.Point(98, 61)
        Me.txtRemaining.Name = "txtRemaining"
        Me.txtRemaining.ReadOnly = True
        Me.txtRemaining.Size = New System.Drawing.Size(120, 20)
        Me.txtRemaining.StopNegatives = False
        Me.txtRemaining.TabIndex = 5
        Me.txtRemaining.TabStop = False
        Me.txtRemaining.Text = "0.00"
        Me.txtRemaining.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtRemaining.TruncatePlaces = 0
        '
        'txtAllocated
        '
        Me.txtAllocated.DecimalPlaces = 2
        Me.txtAllocated.Location = New System.Drawing.Point(98, 37)
        Me.txtAllocated.Name = "txtAllocated"
        Me.txtAllocated.ReadOnly = True
        Me.txtAllocated.Size = New System.Drawing.Size(120, 20)
        Me.txtAllocated.StopNegatives = False
        Me.txtAllocated.TabIndex = 3
        Me.txtAllocated.TabStop = False
        Me.txtAllocated.Text = "0.00"
        Me.txtAllocated.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtAllocated.TruncatePlaces = 0
        '
        'txtBalance
        '
        Me.txtBalance.DecimalPlaces = 2
        Me.txtBalance.Location = New System.Drawing.Point(98, 13)
        Me.txtBalance.Name = "txtBalance"
        Me.txtBalance.ReadOnly = True
        Me.txtBalance.Size = New System.Drawing.Size(120, 20)
        Me.txtBalance.StopNegatives = False
        Me.txtBalance.TabIndex = 1
        Me.txtBalance.TabStop = False
        Me.txtBalance.Text = "0.00"
        Me.txtBalance.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtBalance.TruncatePlaces = 0
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(8, 61)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(69, 20)
        Me.Label13.TabIndex = 4
        Me.Label13.Text = "Remaining:"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(8, 37)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(69, 20)
        Me.Label12.TabIndex = 2
        Me.Label12.Text = "Allocated:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(8, 13)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(69, 20)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "Balance:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtPaySlipTotal)
        Me.GroupBox3.Controls.Add(Me.txtDiscount)
        Me.GroupBox3.Controls.Add(Me.txtAmount)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox3.Location = New System.Drawing.Point(8, 133)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(294, 88)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        '
        'txtPaySlipTotal
        '
        Me.txtPaySlipTotal.DecimalPlaces = 2
        Me.txtPaySlipTotal.Location = New System.Drawing.Point(98, 61)
        Me.txtPaySlipTotal.Name = "txtPaySlipTotal"
        Me.txtPaySlipTotal.ReadOnly = True
        Me.txtPaySlipTotal.Size = New System.Drawing.Size(120, 20)
        Me.txtPaySlipTotal.StopNegatives = False
        Me.txtPaySlipTotal.TabIndex = 5
        Me.txtPaySlipTotal.TabStop = False
        Me.txtPaySlipTotal.Text = "0.00"
        Me.txtPaySlipTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtPaySlipTotal.TruncatePlaces = 0
        '
        'txtDiscount
        '
        Me.txtDiscount.DecimalPlaces = 2
        Me.txtDiscount.Location = New System.Drawing.Point(98, 37)
        Me.txtDiscount.Name = "txtDiscount"
        Me.txtDiscount.Size = New System.Drawing.Size(120, 20)
        Me.txtDiscount.StopNegatives = False
        Me.txtDiscount.TabIndex = 3
        Me.txtDiscount.Text = "0.00"
        Me.txtDiscount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtDiscount.TruncatePlaces = 0
        '
        'txtAmount
        '
        Me.txtAmount.DecimalPlaces = 2
        Me.txtAmount.Location = New System.Drawing.Point(98, 13)
        Me.txtAmount.Name = "txtAmount"
        Me.txtAmount.Size = New System.Drawing.Size(120, 20)
        Me.txtAmount.StopNegatives = False
        Me.txtAmount.TabIndex = 1
        Me.txtAmount.Text = "0.00"
        Me.txtAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtAmount.TruncatePlaces = 0
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 61)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 20)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Payslip Total:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 13)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 20)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Amount:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 37)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 20)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Discount:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ReceiptsAndPayments
        '
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.grdReceipts)
        Me.Name = "ReceiptsAndPayments"
        Me.Size = New System.Drawing.Size(616, 504)
        CType(Me.grdReceipts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.dteTransDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
