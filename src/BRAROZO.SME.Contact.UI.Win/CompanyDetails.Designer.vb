<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CompanyDetails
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

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtPrimaryContact As System.Windows.Forms.TextBox
    Friend WithEvents lbPrimaryContact As System.Windows.Forms.Label
    Friend WithEvents txtWebsite As System.Windows.Forms.TextBox
    Friend WithEvents lbWebsite As System.Windows.Forms.Label
    Friend WithEvents lbEmail As System.Windows.Forms.Label
    Friend WithEvents lbFax As System.Windows.Forms.Label
    Friend WithEvents lbTelephone As System.Windows.Forms.Label
    Friend WithEvents txtCompanyName As System.Windows.Forms.TextBox
    Friend WithEvents lbCompanyName As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ucmbTransCode As Infragistics.Win.UltraWinGrid.UltraCombo
    Friend WithEvents lbTransCode As System.Windows.Forms.Label
    Friend WithEvents ucmbRepCurrCode As Infragistics.Win.UltraWinGrid.UltraCombo
    Friend WithEvents lbRepCurrCode As System.Windows.Forms.Label
    Friend WithEvents ucmbEECCodes As Infragistics.Win.UltraWinGrid.UltraCombo
    Friend WithEvents lbECCode As System.Windows.Forms.Label
    Friend WithEvents txtVatRegNo As System.Windows.Forms.TextBox
    Friend WithEvents lbVatRegNo As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents CompactAddress As CompactAddress
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Public WithEvents HiddenControl As System.Windows.Forms.TextBox
    Friend WithEvents txtTelephone As BRAROZO.SME.Controls.Extended.TelephoneBox
    Friend WithEvents txtFax As BRAROZO.SME.Controls.Extended.TelephoneBox
    Friend WithEvents txtEmail As BRAROZO.SME.Controls.Extended.eMailBox
    Friend WithEvents CompanyNameWarning As System.Windows.Forms.PictureBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CompanyDetails))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtEmail = New BRAROZO.SME.Controls.Extended.eMailBox
        Me.txtFax = New BRAROZO.SME.Controls.Extended.TelephoneBox
        Me.txtTelephone = New BRAROZO.SME.Controls.Extended.TelephoneBox
        Me.HiddenControl = New System.Windows.Forms.TextBox
        Me.txtPrimaryContact = New System.Windows.Forms.TextBox
        Me.lbPrimaryContact = New System.Windows.Forms.Label
        Me.txtWebsite = New System.Windows.Forms.TextBox
        Me.lbWebsite = New System.Windows.Forms.Label
        Me.lbEmail = New System.Windows.Forms.Label
        Me.lbFax = New System.Windows.Forms.Label
        Me.lbTelephone = New System.Windows.Forms.Label
        Me.txtCompanyName = New System.Windows.Forms.TextBox
        Me.lbCompanyName = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.ucmbTransCode = New Infragistics.Win.UltraWinGrid.UltraCombo
        Me.lbTransCode = New System.Windows.Forms.Label
        Me.ucmbRepCurrCode = New Infragistics.Win.UltraWinGrid.UltraCombo
        Me.lbRepCurrCode = New System.Windows.Forms.Label
        Me.ucmbEECCodes = New Infragistics.Win.UltraWinGrid.UltraCombo
        Me.lbECCode = New System.Windows.Forms.Label
        Me.txtVatRegNo = New System.Windows.Forms.TextBox
        Me.lbVatRegNo = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.CompactAddress = New CompactAddress
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.CompanyNameWarning = New System.Windows.Forms.PictureBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.ucmbTransCode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ucmbRepCurrCode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ucmbEECCodes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CompanyNameWarning)
        Me.GroupBox1.Controls.Add(Me.txtEmail)
        Me.GroupBox1.Controls.Add(Me.txtFax)
        Me.GroupBox1.Controls.Add(Me.txtTelephone)
        Me.GroupBox1.Controls.Add(Me.HiddenControl)
        Me.GroupBox1.Controls.Add(Me.txtPrimaryContact)
        Me.GroupBox1.Controls.Add(Me.lbPrimaryContact)
        Me.GroupBox1.Controls.Add(Me.txtWebsite)
        Me.GroupBox1.Controls.Add(Me.lbWebsite)
        Me.GroupBox1.Controls.Add(Me.lbEmail)
        Me.GroupBox1.Controls.Add(Me.lbFax)
        Me.GroupBox1.Controls.Add(Me.lbTelephone)
        Me.GroupBox1.Controls.Add(Me.txtCompanyName)
        Me.GroupBox1.Controls.Add(Me.lbCompanyName)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox1, "edit_company_details.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox1, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.GroupBox1, "true")
        Me.GroupBox1.Location = New System.Drawing.Point(8, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox1, True)
        Me.GroupBox1.Size = New System.Drawing.Size(768, 136)
        Me.GroupBox1.TabIndex = 31
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Company Details"
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(496, 72)
        Me.txtEmail.MaxLength = 255
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(256, 20)
        Me.txtEmail.TabIndex = 37
        Me.txtEmail.Text = ""
        '
        'txtFax
        '
        Me.txtFax.Location = New System.Drawing.Point(496, 48)
        Me.txtFax.MaxLength = 35
        Me.txtFax.Name = "txtFax"
        Me.txtFax.Size = New System.Drawing.Size(168, 20)
        Me.txtFax.TabIndex = 36
        Me.txtFax.Text = ""
        '
        'txtTelephone
        '
        Me.txtTelephone.Location = New System.Drawing.Point(496, 24)
        Me.txtTelephone.MaxLength = 35
        Me.txtTelephone.Name = "txtTelephone"
        Me.txtTelephone.Size = New System.Drawing.Size(168, 20)
        Me.txtTelephone.TabIndex = 35
        Me.txtTelephone.Text = ""
        '
        'HiddenControl
        '
        Me.HiddenControl.Location = New System.Drawing.Point(232, 88)
        Me.HiddenControl.Name = "HiddenControl"
        Me.HiddenControl.Size = New System.Drawing.Size(112, 20)
        Me.HiddenControl.TabIndex = 41
        Me.HiddenControl.Text = ""
        Me.HiddenControl.Visible = False
        '
        'txtPrimaryContact
        '
        Me.txtPrimaryContact.Location = New System.Drawing.Point(104, 48)
        Me.txtPrimaryContact.MaxLength = 255
        Me.txtPrimaryContact.Name = "txtPrimaryContact"
        Me.txtPrimaryContact.Size = New System.Drawing.Size(224, 20)
        Me.txtPrimaryContact.TabIndex = 33
        Me.txtPrimaryContact.Text = ""
        '
        'lbPrimaryContact
        '
        Me.lbPrimaryContact.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbPrimaryContact.Location = New System.Drawing.Point(12, 56)
        Me.lbPrimaryContact.Name = "lbPrimaryContact"
        Me.lbPrimaryContact.Size = New System.Drawing.Size(80, 16)
        Me.lbPrimaryContact.TabIndex = 40
        Me.lbPrimaryContact.Text = "Primary Contact"
        '
        'txtWebsite
        '
        Me.txtWebsite.Location = New System.Drawing.Point(496, 96)
        Me.txtWebsite.MaxLength = 255
        Me.txtWebsite.Name = "txtWebsite"
        Me.txtWebsite.Size = New System.Drawing.Size(256, 20)
        Me.txtWebsite.TabIndex = 38
        Me.txtWebsite.Text = ""
        '
        'lbWebsite
        '
        Me.lbWebsite.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbWebsite.Location = New System.Drawing.Point(432, 96)
        Me.lbWebsite.Name = "lbWebsite"
        Me.lbWebsite.Size = New System.Drawing.Size(52, 16)
        Me.lbWebsite.TabIndex = 39
        Me.lbWebsite.Text = "Website"
        '
        'lbEmail
        '
        Me.lbEmail.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbEmail.Location = New System.Drawing.Point(432, 72)
        Me.lbEmail.Name = "lbEmail"
        Me.lbEmail.Size = New System.Drawing.Size(44, 16)
        Me.lbEmail.TabIndex = 34
        Me.lbEmail.Text = "Email"
        '
        'lbFax
        '
        Me.lbFax.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbFax.Location = New System.Drawing.Point(432, 48)
        Me.lbFax.Name = "lbFax"
        Me.lbFax.Size = New System.Drawing.Size(44, 16)
        Me.lbFax.TabIndex = 31
        Me.lbFax.Text = "Fax"
        '
        'lbTelephone
        '
        Me.lbTelephone.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbTelephone.Location = New System.Drawing.Point(432, 24)
        Me.lbTelephone.Name = "lbTelephone"
        Me.lbTelephone.Size = New System.Drawing.Size(52, 16)
        Me.lbTelephone.TabIndex = 30
        Me.lbTelephone.Text = "Telephone"
        '
        'txtCompanyName
        '
        Me.txtCompanyName.Location = New System.Drawing.Point(104, 24)
        Me.txtCompanyName.MaxLength = 50
        Me.txtCompanyName.Name = "txtCompanyName"
        Me.txtCompanyName.Size = New System.Drawing.Size(224, 20)
        Me.txtCompanyName.TabIndex = 32
        Me.txtCompanyName.Text = ""
        '
        'lbCompanyName
        '
        Me.lbCompanyName.Location = New System.Drawing.Point(12, 32)
        Me.lbCompanyName.Name = "lbCompanyName"
        Me.lbCompanyName.Size = New System.Drawing.Size(92, 16)
        Me.lbCompanyName.TabIndex = 29
        Me.lbCompanyName.Text = "Company Name"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ucmbTransCode)
        Me.GroupBox2.Controls.Add(Me.lbTransCode)
        Me.GroupBox2.Controls.Add(Me.ucmbRepCurrCode)
        Me.GroupBox2.Controls.Add(Me.lbRepCurrCode)
        Me.GroupBox2.Controls.Add(Me.ucmbEECCodes)
        Me.GroupBox2.Controls.Add(Me.lbECCode)
        Me.GroupBox2.Controls.Add(Me.txtVatRegNo)
        Me.GroupBox2.Controls.Add(Me.lbVatRegNo)
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox2, "edit_company_details.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox2, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.GroupBox2, "true")
        Me.GroupBox2.Location = New System.Drawing.Point(8, 160)
        Me.GroupBox2.Name = "GroupBox2"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox2, True)
        Me.GroupBox2.Size = New System.Drawing.Size(376, 310)
        Me.GroupBox2.TabIndex = 512
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Vat Registration and Codes"
        '
        'ucmbTransCode
        '
        Me.ucmbTransCode.DisplayMember = ""
        Me.ucmbTransCode.DropDownStyle = Infragistics.Win.UltraWinGrid.UltraComboStyle.DropDownList
        Me.ucmbTransCode.Enabled = False
        Me.ucmbTransCode.Location = New System.Drawing.Point(104, 120)
        Me.ucmbTransCode.Name = "ucmbTransCode"
        Me.ucmbTransCode.Size = New System.Drawing.Size(104, 21)
        Me.ucmbTransCode.TabIndex = 517
        Me.ucmbTransCode.ValueMember = ""
        Me.ucmbTransCode.Visible = False
        '
        'lbTransCode
        '
        Me.lbTransCode.Enabled = False
        Me.lbTransCode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbTransCode.Location = New System.Drawing.Point(16, 120)
        Me.lbTransCode.Name = "lbTransCode"
        Me.lbTransCode.Size = New System.Drawing.Size(104, 16)
        Me.lbTransCode.TabIndex = 519
        Me.lbTransCode.Text = "Transaction"
        Me.lbTransCode.Visible = False
        '
        'ucmbRepCurrCode
        '
        Me.ucmbRepCurrCode.DisplayMember = ""
        Me.ucmbRepCurrCode.DropDownStyle = Infragistics.Win.UltraWinGrid.UltraComboStyle.DropDownList
        Me.ucmbRepCurrCode.Enabled = False
        Me.ucmbRepCurrCode.Location = New System.Drawing.Point(104, 96)
        Me.ucmbRepCurrCode.Name = "ucmbRepCurrCode"
        Me.ucmbRepCurrCode.Size = New System.Drawing.Size(104, 21)
        Me.ucmbRepCurrCode.TabIndex = 516
        Me.ucmbRepCurrCode.ValueMember = ""
        Me.ucmbRepCurrCode.Visible = False
        '
        'lbRepCurrCode
        '
        Me.lbRepCurrCode.Enabled = False
        Me.lbRepCurrCode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbRepCurrCode.Location = New System.Drawing.Point(16, 96)
        Me.lbRepCurrCode.Name = "lbRepCurrCode"
        Me.lbRepCurrCode.Size = New System.Drawing.Size(120, 16)
        Me.lbRepCurrCode.TabIndex = 518
        Me.lbRepCurrCode.Text = "Reporting"
        Me.lbRepCurrCode.Visible = False
        '
        'ucmbEECCodes
        '
        Me.ucmbEECCodes.DisplayMember = ""
        Me.ucmbEECCodes.DropDownStyle = Infragistics.Win.UltraWinGrid.UltraComboStyle.DropDownList
        Me.ucmbEECCodes.Location = New System.Drawing.Point(104, 24)
        Me.ucmbEECCodes.Name = "ucmbEECCodes"
        Me.ucmbEECCodes.Size = New System.Drawing.Size(104, 21)
        Me.ucmbEECCodes.TabIndex = 514
        Me.ucmbEECCodes.ValueMember = ""
        '
        'lbECCode
        '
        Me.lbECCode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbECCode.Location = New System.Drawing.Point(16, 24)
        Me.lbECCode.Name = "lbECCode"
        Me.lbECCode.Size = New System.Drawing.Size(72, 16)
        Me.lbECCode.TabIndex = 513
        Me.lbECCode.Text = "EC Code"
        '
        'txtVatRegNo
        '
        Me.txtVatRegNo.Location = New System.Drawing.Point(104, 56)
        Me.txtVatRegNo.MaxLength = 255
        Me.txtVatRegNo.Name = "txtVatRegNo"
        Me.txtVatRegNo.Size = New System.Drawing.Size(168, 20)
        Me.txtVatRegNo.TabIndex = 515
        Me.txtVatRegNo.Text = ""
        '
        'lbVatRegNo
        '
        Me.lbVatRegNo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbVatRegNo.Location = New System.Drawing.Point(16, 56)
        Me.lbVatRegNo.Name = "lbVatRegNo"
        Me.lbVatRegNo.Size = New System.Drawing.Size(80, 16)
        Me.lbVatRegNo.TabIndex = 512
        Me.lbVatRegNo.Text = "VAT Reg. No."
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.CompactAddress)
        Me.GroupBox3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox3, "edit_company_details.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox3, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.GroupBox3, "true")
        Me.GroupBox3.Location = New System.Drawing.Point(392, 160)
        Me.GroupBox3.Name = "GroupBox3"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox3, True)
        Me.GroupBox3.Size = New System.Drawing.Size(384, 310)
        Me.GroupBox3.TabIndex = 513
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Addresses"
        '
        'CompactAddress
        '
        Me.CompactAddress.AppEngine = Nothing
        Me.CompactAddress.BatchSaveMode = False
        Me.CompactAddress.BusinessObject = Nothing
        Me.CompactAddress.Location = New System.Drawing.Point(16, 16)
        Me.CompactAddress.Name = "CompactAddress"
        Me.CompactAddress.Size = New System.Drawing.Size(360, 288)
        Me.CompactAddress.TabIndex = 31
        '
        'CompanyNameWarning
        '
        Me.CompanyNameWarning.Image = CType(resources.GetObject("CompanyNameWarning.Image"), System.Drawing.Image)
        Me.CompanyNameWarning.Location = New System.Drawing.Point(336, 24)
        Me.CompanyNameWarning.Name = "CompanyNameWarning"
        Me.CompanyNameWarning.Size = New System.Drawing.Size(5, 20)
        Me.CompanyNameWarning.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.CompanyNameWarning.TabIndex = 55
        Me.CompanyNameWarning.TabStop = False
        Me.CompanyNameWarning.Visible = False
        '
        'CompanyDetails
        '
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.HelpProvider1.SetHelpKeyword(Me, "edit_company_details.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me, "true")
        Me.Name = "CompanyDetails"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(816, 488)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.ucmbTransCode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ucmbRepCurrCode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ucmbEECCodes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
