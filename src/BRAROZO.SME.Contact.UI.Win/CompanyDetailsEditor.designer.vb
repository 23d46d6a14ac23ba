Imports System.Resources
Imports System.ComponentModel


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class CompanyDetailsEditor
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

    Friend WithEvents GroupBox6 As BRAROZO.SME.UI.Win.ExtendedControlsVB.GroupBox
    Friend WithEvents lbFax As System.Windows.Forms.Label
    Friend WithEvents lbTelephone As System.Windows.Forms.Label
    Friend WithEvents txtCompanyName As System.Windows.Forms.TextBox
    Friend WithEvents lbCompanyName As System.Windows.Forms.Label
    Friend WithEvents CompanyNameWarning As System.Windows.Forms.PictureBox
    Friend WithEvents lbPrimaryContact As System.Windows.Forms.Label
    Friend WithEvents txtWebsite As System.Windows.Forms.TextBox
    Friend WithEvents lbWebsite As System.Windows.Forms.Label
    Friend WithEvents lbEmail As System.Windows.Forms.Label
    Friend WithEvents InvoiceAddressGroup As BRAROZO.SME.UI.Win.ExtendedControlsVB.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtInvoiceCountry As System.Windows.Forms.TextBox
    Friend WithEvents txtInvoiceCounty As System.Windows.Forms.TextBox
    Friend WithEvents txtInvoiceTown As System.Windows.Forms.TextBox
    Friend WithEvents txtInvoiceAddress2 As System.Windows.Forms.TextBox
    Friend WithEvents txtInvoiceAddress1 As System.Windows.Forms.TextBox
    Friend WithEvents txtInvoiceAddress3 As System.Windows.Forms.TextBox
    Friend WithEvents txtVatNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents ECCodes As System.Windows.Forms.ComboBox
    Friend WithEvents VatNumberWarning As System.Windows.Forms.PictureBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents txtTelephone As BRAROZO.SME.Controls.Extended.TelephoneBox
    Friend WithEvents txtContact As BRAROZO.SME.Controls.Extended.AlphaBox
    Friend WithEvents txtEmail As BRAROZO.SME.Controls.Extended.eMailBox
    Friend WithEvents txtFax As BRAROZO.SME.Controls.Extended.TelephoneBox
    Friend WithEvents txtInvoicePostcode As System.Windows.Forms.TextBox
    Friend WithEvents WebsiteWarning As System.Windows.Forms.PictureBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub _
      InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CompanyDetailsEditor))
        Me.GroupBox6 = New BRAROZO.SME.UI.Win.ExtendedControlsVB.GroupBox
        Me.WebsiteWarning = New System.Windows.Forms.PictureBox
        Me.txtEmail = New BRAROZO.SME.Controls.Extended.eMailBox
        Me.txtContact = New BRAROZO.SME.Controls.Extended.AlphaBox
        Me.txtFax = New BRAROZO.SME.Controls.Extended.TelephoneBox
        Me.txtTelephone = New BRAROZO.SME.Controls.Extended.TelephoneBox
        Me.VatNumberWarning = New System.Windows.Forms.PictureBox
        Me.ECCodes = New System.Windows.Forms.ComboBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.txtVatNumber = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.lbFax = New System.Windows.Forms.Label
        Me.lbTelephone = New System.Windows.Forms.Label
        Me.txtCompanyName = New System.Windows.Forms.TextBox
        Me.lbCompanyName = New System.Windows.Forms.Label
        Me.CompanyNameWarning = New System.Windows.Forms.PictureBox
        Me.lbPrimaryContact = New System.Windows.Forms.Label
        Me.txtWebsite = New System.Windows.Forms.TextBox
        Me.lbWebsite = New System.Windows.Forms.Label
        Me.lbEmail = New System.Windows.Forms.Label
        Me.InvoiceAddressGroup = New BRAROZO.SME.UI.Win.ExtendedControlsVB.GroupBox
        Me.txtInvoicePostcode = New System.Windows.Forms.TextBox
        Me.txtInvoiceCountry = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtInvoiceCounty = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtInvoiceTown = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtInvoiceAddress2 = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtInvoiceAddress1 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtInvoiceAddress3 = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.GroupBox6.SuspendLayout()
        Me.InvoiceAddressGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.WebsiteWarning)
        Me.GroupBox6.Controls.Add(Me.txtEmail)
        Me.GroupBox6.Controls.Add(Me.txtContact)
        Me.GroupBox6.Controls.Add(Me.txtFax)
        Me.GroupBox6.Controls.Add(Me.txtTelephone)
        Me.GroupBox6.Controls.Add(Me.VatNumberWarning)
        Me.GroupBox6.Controls.Add(Me.ECCodes)
        Me.GroupBox6.Controls.Add(Me.Label24)
        Me.GroupBox6.Controls.Add(Me.txtVatNumber)
        Me.GroupBox6.Controls.Add(Me.Label3)
        Me.GroupBox6.Controls.Add(Me.lbFax)
        Me.GroupBox6.Controls.Add(Me.lbTelephone)
        Me.GroupBox6.Controls.Add(Me.txtCompanyName)
        Me.GroupBox6.Controls.Add(Me.lbCompanyName)
        Me.GroupBox6.Controls.Add(Me.CompanyNameWarning)
        Me.GroupBox6.Controls.Add(Me.lbPrimaryContact)
        Me.GroupBox6.Controls.Add(Me.txtWebsite)
        Me.GroupBox6.Controls.Add(Me.lbWebsite)
        Me.GroupBox6.Controls.Add(Me.lbEmail)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox6, "company_wizard_(details).htm")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox6, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.GroupBox6, "true")
        Me.GroupBox6.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox6.Name = "GroupBox6"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox6, True)
        Me.GroupBox6.Size = New System.Drawing.Size(344, 224)
        Me.GroupBox6.TabIndex = 0
        Me.GroupBox6.Text = "Company Details"
        '
        'WebsiteWarning
        '
        Me.WebsiteWarning.Image = CType(resources.GetObject("WebsiteWarning.Image"), System.Drawing.Image)
        Me.WebsiteWarning.Location = New System.Drawing.Point(328, 144)
        Me.WebsiteWarning.Name = "WebsiteWarning"
        Me.WebsiteWarning.Size = New System.Drawing.Size(5, 20)
        Me.WebsiteWarning.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.WebsiteWarning.TabIndex = 19
        Me.WebsiteWarning.TabStop = False
        Me.WebsiteWarning.Visible = False
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(120, 120)
        Me.txtEmail.MaxLength = 255
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(200, 20)
        Me.txtEmail.TabIndex = 9
        Me.txtEmail.Text = ""
        '
        'txtContact
        '
        Me.txtContact.Location = New System.Drawing.Point(120, 96)
        Me.txtContact.MaxLength = 255
        Me.txtContact.MoveToNext = True
        Me.txtContact.Name = "txtContact"
        Me.txtContact.Size = New System.Drawing.Size(200, 20)
        Me.txtContact.TabIndex = 7
        Me.txtContact.Text = ""
        '
        'txtFax
        '
        Me.txtFax.Location = New System.Drawing.Point(120, 72)
        Me.txtFax.MaxLength = 35
        Me.txtFax.Name = "txtFax"
        Me.txtFax.Size = New System.Drawing.Size(200, 20)
        Me.txtFax.TabIndex = 5
        Me.txtFax.Text = ""
        '
        'txtTelephone
        '
        Me.txtTelephone.Location = New System.Drawing.Point(120, 48)
        Me.txtTelephone.MaxLength = 35
        Me.txtTelephone.Name = "txtTelephone"
        Me.txtTelephone.Size = New System.Drawing.Size(200, 20)
        Me.txtTelephone.TabIndex = 3
        Me.txtTelephone.Text = ""
        '
        'VatNumberWarning
        '
        Me.VatNumberWarning.Image = CType(resources.GetObject("VatNumberWarning.Image"), System.Drawing.Image)
        Me.VatNumberWarning.Location = New System.Drawing.Point(328, 192)
        Me.VatNumberWarning.Name = "VatNumberWarning"
        Me.VatNumberWarning.Size = New System.Drawing.Size(5, 20)
        Me.VatNumberWarning.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.VatNumberWarning.TabIndex = 18
        Me.VatNumberWarning.TabStop = False
        Me.VatNumberWarning.Visible = False
        '
        'ECCodes
        '
        Me.ECCodes.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ECCodes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ECCodes.Location = New System.Drawing.Point(120, 168)
        Me.ECCodes.Name = "ECCodes"
        Me.ECCodes.Size = New System.Drawing.Size(200, 21)
        Me.ECCodes.TabIndex = 13
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(16, 168)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(100, 20)
        Me.Label24.TabIndex = 12
        Me.Label24.Text = "EC code:"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtVatNumber
        '
        Me.txtVatNumber.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtVatNumber.Location = New System.Drawing.Point(120, 192)
        Me.txtVatNumber.MaxLength = 255
        Me.txtVatNumber.Name = "txtVatNumber"
        Me.txtVatNumber.Size = New System.Drawing.Size(200, 20)
        Me.txtVatNumber.TabIndex = 15
        Me.txtVatNumber.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 192)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 20)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "VAT number:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbFax
        '
        Me.lbFax.Location = New System.Drawing.Point(16, 72)
        Me.lbFax.Name = "lbFax"
        Me.lbFax.Size = New System.Drawing.Size(100, 20)
        Me.lbFax.TabIndex = 4
        Me.lbFax.Text = "Fax:"
        Me.lbFax.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbTelephone
        '
        Me.lbTelephone.Location = New System.Drawing.Point(16, 48)
        Me.lbTelephone.Name = "lbTelephone"
        Me.lbTelephone.Size = New System.Drawing.Size(100, 20)
        Me.lbTelephone.TabIndex = 2
        Me.lbTelephone.Text = "Telephone:"
        Me.lbTelephone.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtCompanyName
        '
        Me.txtCompanyName.Location = New System.Drawing.Point(120, 24)
        Me.txtCompanyName.MaxLength = 50
        Me.txtCompanyName.Name = "txtCompanyName"
        Me.txtCompanyName.Size = New System.Drawing.Size(200, 20)
        Me.txtCompanyName.TabIndex = 1
        Me.txtCompanyName.Text = ""
        '
        'lbCompanyName
        '
        Me.lbCompanyName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCompanyName.Location = New System.Drawing.Point(16, 24)
        Me.lbCompanyName.Name = "lbCompanyName"
        Me.lbCompanyName.Size = New System.Drawing.Size(100, 20)
        Me.lbCompanyName.TabIndex = 0
        Me.lbCompanyName.Text = "Company name:"
        Me.lbCompanyName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CompanyNameWarning
        '
        Me.CompanyNameWarning.Image = CType(resources.GetObject("CompanyNameWarning.Image"), System.Drawing.Image)
        Me.CompanyNameWarning.Location = New System.Drawing.Point(328, 24)
        Me.CompanyNameWarning.Name = "CompanyNameWarning"
        Me.CompanyNameWarning.Size = New System.Drawing.Size(5, 20)
        Me.CompanyNameWarning.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.CompanyNameWarning.TabIndex = 13
        Me.CompanyNameWarning.TabStop = False
        Me.CompanyNameWarning.Visible = False
        '
        'lbPrimaryContact
        '
        Me.lbPrimaryContact.Location = New System.Drawing.Point(16, 96)
        Me.lbPrimaryContact.Name = "lbPrimaryContact"
        Me.lbPrimaryContact.Size = New System.Drawing.Size(100, 20)
        Me.lbPrimaryContact.TabIndex = 6
        Me.lbPrimaryContact.Text = "Contact:"
        Me.lbPrimaryContact.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtWebsite
        '
        Me.txtWebsite.Location = New System.Drawing.Point(120, 144)
        Me.txtWebsite.MaxLength = 255
        Me.txtWebsite.Name = "txtWebsite"
        Me.txtWebsite.Size = New System.Drawing.Size(200, 20)
        Me.txtWebsite.TabIndex = 11
        Me.txtWebsite.Text = ""
        '
        'lbWebsite
        '
        Me.lbWebsite.Location = New System.Drawing.Point(16, 144)
        Me.lbWebsite.Name = "lbWebsite"
        Me.lbWebsite.Size = New System.Drawing.Size(100, 20)
        Me.lbWebsite.TabIndex = 10
        Me.lbWebsite.Text = "Website:"
        Me.lbWebsite.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbEmail
        '
        Me.lbEmail.Location = New System.Drawing.Point(16, 120)
        Me.lbEmail.Name = "lbEmail"
        Me.lbEmail.Size = New System.Drawing.Size(100, 20)
        Me.lbEmail.TabIndex = 8
        Me.lbEmail.Text = "Email:"
        Me.lbEmail.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'InvoiceAddressGroup
        '
        Me.InvoiceAddressGroup.Controls.Add(Me.txtInvoicePostcode)
        Me.InvoiceAddressGroup.Controls.Add(Me.txtInvoiceCountry)
        Me.InvoiceAddressGroup.Controls.Add(Me.Label7)
        Me.InvoiceAddressGroup.Controls.Add(Me.Label8)
        Me.InvoiceAddressGroup.Controls.Add(Me.txtInvoiceCounty)
        Me.InvoiceAddressGroup.Controls.Add(Me.Label6)
        Me.InvoiceAddressGroup.Controls.Add(Me.txtInvoiceTown)
        Me.InvoiceAddressGroup.Controls.Add(Me.Label5)
        Me.InvoiceAddressGroup.Controls.Add(Me.txtInvoiceAddress2)
        Me.InvoiceAddressGroup.Controls.Add(Me.Label1)
        Me.InvoiceAddressGroup.Controls.Add(Me.txtInvoiceAddress1)
        Me.InvoiceAddressGroup.Controls.Add(Me.Label2)
        Me.InvoiceAddressGroup.Controls.Add(Me.txtInvoiceAddress3)
        Me.InvoiceAddressGroup.Controls.Add(Me.Label4)
        Me.HelpProvider1.SetHelpKeyword(Me.InvoiceAddressGroup, "company_wizard_(details).htm")
        Me.HelpProvider1.SetHelpNavigator(Me.InvoiceAddressGroup, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.InvoiceAddressGroup, "true")
        Me.InvoiceAddressGroup.Location = New System.Drawing.Point(368, 16)
        Me.InvoiceAddressGroup.Name = "InvoiceAddressGroup"
        Me.HelpProvider1.SetShowHelp(Me.InvoiceAddressGroup, True)
        Me.InvoiceAddressGroup.Size = New System.Drawing.Size(336, 224)
        Me.InvoiceAddressGroup.TabIndex = 1
        Me.InvoiceAddressGroup.Text = "Company Address"
        '
        'txtInvoicePostcode
        '
        Me.txtInvoicePostcode.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtInvoicePostcode.Location = New System.Drawing.Point(96, 144)
        Me.txtInvoicePostcode.MaxLength = 8
        Me.txtInvoicePostcode.Name = "txtInvoicePostcode"
        Me.txtInvoicePostcode.Size = New System.Drawing.Size(224, 20)
        Me.txtInvoicePostcode.TabIndex = 11
        Me.txtInvoicePostcode.Text = ""
        '
        'txtInvoiceCountry
        '
        Me.txtInvoiceCountry.Location = New System.Drawing.Point(96, 168)
        Me.txtInvoiceCountry.MaxLength = 255
        Me.txtInvoiceCountry.Name = "txtInvoiceCountry"
        Me.txtInvoiceCountry.Size = New System.Drawing.Size(224, 20)
        Me.txtInvoiceCountry.TabIndex = 13
        Me.txtInvoiceCountry.Text = ""
        '
        'Label7
        '
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label7.Location = New System.Drawing.Point(16, 168)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(48, 20)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Country:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label8.Location = New System.Drawing.Point(16, 144)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(80, 20)
        Me.Label8.TabIndex = 10
        Me.Label8.Text = "Postcode:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtInvoiceCounty
        '
        Me.txtInvoiceCounty.Location = New System.Drawing.Point(96, 120)
        Me.txtInvoiceCounty.MaxLength = 255
        Me.txtInvoiceCounty.Name = "txtInvoiceCounty"
        Me.txtInvoiceCounty.Size = New System.Drawing.Size(224, 20)
        Me.txtInvoiceCounty.TabIndex = 9
        Me.txtInvoiceCounty.Text = ""
        '
        'Label6
        '
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label6.Location = New System.Drawing.Point(16, 120)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(48, 20)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "County:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtInvoiceTown
        '
        Me.txtInvoiceTown.Location = New System.Drawing.Point(96, 96)
        Me.txtInvoiceTown.MaxLength = 255
        Me.txtInvoiceTown.Name = "txtInvoiceTown"
        Me.txtInvoiceTown.Size = New System.Drawing.Size(224, 20)
        Me.txtInvoiceTown.TabIndex = 7
        Me.txtInvoiceTown.Text = ""
        '
        'Label5
        '
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Location = New System.Drawing.Point(16, 96)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 20)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Town:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtInvoiceAddress2
        '
        Me.txtInvoiceAddress2.Location = New System.Drawing.Point(96, 48)
        Me.txtInvoiceAddress2.MaxLength = 255
        Me.txtInvoiceAddress2.Name = "txtInvoiceAddress2"
        Me.txtInvoiceAddress2.Size = New System.Drawing.Size(224, 20)
        Me.txtInvoiceAddress2.TabIndex = 3
        Me.txtInvoiceAddress2.Text = ""
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(16, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Address 2:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtInvoiceAddress1
        '
        Me.txtInvoiceAddress1.Location = New System.Drawing.Point(96, 24)
        Me.txtInvoiceAddress1.MaxLength = 255
        Me.txtInvoiceAddress1.Name = "txtInvoiceAddress1"
        Me.txtInvoiceAddress1.Size = New System.Drawing.Size(224, 20)
        Me.txtInvoiceAddress1.TabIndex = 1
        Me.txtInvoiceAddress1.Text = ""
        '
        'Label2
        '
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(16, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Address 1:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtInvoiceAddress3
        '
        Me.txtInvoiceAddress3.Location = New System.Drawing.Point(96, 72)
        Me.txtInvoiceAddress3.MaxLength = 255
        Me.txtInvoiceAddress3.Name = "txtInvoiceAddress3"
        Me.txtInvoiceAddress3.Size = New System.Drawing.Size(224, 20)
        Me.txtInvoiceAddress3.TabIndex = 5
        Me.txtInvoiceAddress3.Text = ""
        '
        'Label4
        '
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label4.Location = New System.Drawing.Point(16, 72)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 20)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Address 3:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CompanyDetailsEditor
        '
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.InvoiceAddressGroup)
        Me.DockPadding.All = 16
        Me.Name = "CompanyDetailsEditor"
        Me.Size = New System.Drawing.Size(712, 256)
        Me.GroupBox6.ResumeLayout(False)
        Me.InvoiceAddressGroup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
