Imports Infragistics.Win.UltraWinToolbars
Imports BRAROZO.SME.Contact.BusinessLogic
Imports Infragistics.Win.UltraWinGrid
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.Win.Tools
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Financials.BusinessLogic


Partial Class CompactAddress
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
        Me.txtAddress = New System.Windows.Forms.TextBox
        Me.lbAddress1 = New System.Windows.Forms.Label
        Me.cbUseDetails = New System.Windows.Forms.CheckBox
        Me.lbTel = New System.Windows.Forms.Label
        Me.lbEmail = New System.Windows.Forms.Label
        Me.txtEmail = New System.Windows.Forms.TextBox
        Me.btnNew = New System.Windows.Forms.Button
        Me.btnSaveDelete = New System.Windows.Forms.Button
        Me.lbTown = New System.Windows.Forms.Label
        Me.lbCounty = New System.Windows.Forms.Label
        Me.ugAddressCard = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.lbAddress2 = New System.Windows.Forms.Label
        Me.lbAddress3 = New System.Windows.Forms.Label
        Me.txtAddress3 = New System.Windows.Forms.TextBox
        Me.txtAddress2 = New System.Windows.Forms.TextBox
        Me.txtAddress1 = New System.Windows.Forms.TextBox
        Me.txtTown = New System.Windows.Forms.TextBox
        Me.txtCounty = New System.Windows.Forms.TextBox
        Me.txtCountry = New System.Windows.Forms.TextBox
        Me.lbCountry = New System.Windows.Forms.Label
        Me.lbPostcode = New System.Windows.Forms.Label
        Me.txtAddressContact = New System.Windows.Forms.TextBox
        Me.lbAddressContact = New System.Windows.Forms.Label
        Me.LblFax = New System.Windows.Forms.Label
        Me.cmbDescription = New System.Windows.Forms.ComboBox
        Me.btnEdit = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtPostCode = New System.Windows.Forms.TextBox
        Me.txtTel = New BRAROZO.SME.Controls.Extended.TelephoneBox
        Me.txtFax = New BRAROZO.SME.Controls.Extended.TelephoneBox
        CType(Me.ugAddressCard, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtAddress
        '
        Me.txtAddress.Location = New System.Drawing.Point(440, 8)
        Me.txtAddress.Multiline = True
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.Size = New System.Drawing.Size(208, 96)
        Me.txtAddress.TabIndex = 0
        Me.txtAddress.TabStop = False
        Me.txtAddress.Text = ""
        '
        'lbAddress1
        '
        Me.lbAddress1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbAddress1.Location = New System.Drawing.Point(8, 32)
        Me.lbAddress1.Name = "lbAddress1"
        Me.lbAddress1.Size = New System.Drawing.Size(64, 20)
        Me.lbAddress1.TabIndex = 3
        Me.lbAddress1.Text = "Address 1:"
        Me.lbAddress1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbUseDetails
        '
        Me.cbUseDetails.Enabled = False
        Me.cbUseDetails.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbUseDetails.Location = New System.Drawing.Point(88, 144)
        Me.cbUseDetails.Name = "cbUseDetails"
        Me.cbUseDetails.Size = New System.Drawing.Size(200, 24)
        Me.cbUseDetails.TabIndex = 8
        Me.cbUseDetails.Text = "Use Existing Contact Details"
        Me.cbUseDetails.Visible = False
        '
        'lbTel
        '
        Me.lbTel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbTel.Location = New System.Drawing.Point(8, 184)
        Me.lbTel.Name = "lbTel"
        Me.lbTel.Size = New System.Drawing.Size(72, 20)
        Me.lbTel.TabIndex = 10
        Me.lbTel.Text = "Telephone no.:"
        Me.lbTel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbEmail
        '
        Me.lbEmail.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbEmail.Location = New System.Drawing.Point(8, 208)
        Me.lbEmail.Name = "lbEmail"
        Me.lbEmail.Size = New System.Drawing.Size(64, 20)
        Me.lbEmail.TabIndex = 14
        Me.lbEmail.Text = "E-mail:"
        Me.lbEmail.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtEmail
        '
        Me.txtEmail.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEmail.BackColor = System.Drawing.SystemColors.Control
        Me.txtEmail.Enabled = False
        Me.txtEmail.Location = New System.Drawing.Point(88, 208)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(248, 20)
        Me.txtEmail.TabIndex = 12
        Me.txtEmail.Text = ""
        '
        'btnNew
        '
        Me.btnNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNew.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNew.Location = New System.Drawing.Point(104, 240)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(69, 24)
        Me.btnNew.TabIndex = 13
        Me.btnNew.Text = "New..."
        '
        'btnSaveDelete
        '
        Me.btnSaveDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveDelete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSaveDelete.Location = New System.Drawing.Point(264, 240)
        Me.btnSaveDelete.Name = "btnSaveDelete"
        Me.btnSaveDelete.Size = New System.Drawing.Size(69, 24)
        Me.btnSaveDelete.TabIndex = 15
        Me.btnSaveDelete.Text = "Delete"
        '
        'lbTown
        '
        Me.lbTown.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbTown.Location = New System.Drawing.Point(8, 104)
        Me.lbTown.Name = "lbTown"
        Me.lbTown.Size = New System.Drawing.Size(64, 20)
        Me.lbTown.TabIndex = 21
        Me.lbTown.Text = "Town:"
        Me.lbTown.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbCounty
        '
        Me.lbCounty.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbCounty.Location = New System.Drawing.Point(184, 104)
        Me.lbCounty.Name = "lbCounty"
        Me.lbCounty.Size = New System.Drawing.Size(40, 20)
        Me.lbCounty.TabIndex = 23
        Me.lbCounty.Text = "County:"
        Me.lbCounty.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ugAddressCard
        '
        Me.ugAddressCard.AlphaBlendMode = Infragistics.Win.AlphaBlendMode.Disabled
        Me.ugAddressCard.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ugAddressCard.Location = New System.Drawing.Point(488, 224)
        Me.ugAddressCard.Name = "ugAddressCard"
        Me.ugAddressCard.Size = New System.Drawing.Size(280, 64)
        Me.ugAddressCard.TabIndex = 25
        Me.ugAddressCard.TabStop = False
        Me.ugAddressCard.Visible = False
        '
        'lbAddress2
        '
        Me.lbAddress2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbAddress2.Location = New System.Drawing.Point(8, 56)
        Me.lbAddress2.Name = "lbAddress2"
        Me.lbAddress2.Size = New System.Drawing.Size(64, 20)
        Me.lbAddress2.TabIndex = 29
        Me.lbAddress2.Text = "Address 2:"
        Me.lbAddress2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbAddress3
        '
        Me.lbAddress3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbAddress3.Location = New System.Drawing.Point(8, 80)
        Me.lbAddress3.Name = "lbAddress3"
        Me.lbAddress3.Size = New System.Drawing.Size(64, 20)
        Me.lbAddress3.TabIndex = 30
        Me.lbAddress3.Text = "Address 3:"
        Me.lbAddress3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtAddress3
        '
        Me.txtAddress3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAddress3.BackColor = System.Drawing.SystemColors.Control
        Me.txtAddress3.Enabled = False
        Me.txtAddress3.Location = New System.Drawing.Point(88, 80)
        Me.txtAddress3.MaxLength = 255
        Me.txtAddress3.Name = "txtAddress3"
        Me.txtAddress3.Size = New System.Drawing.Size(248, 20)
        Me.txtAddress3.TabIndex = 3
        Me.txtAddress3.Text = ""
        '
        'txtAddress2
        '
        Me.txtAddress2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAddress2.BackColor = System.Drawing.SystemColors.Control
        Me.txtAddress2.Enabled = False
        Me.txtAddress2.Location = New System.Drawing.Point(88, 56)
        Me.txtAddress2.MaxLength = 255
        Me.txtAddress2.Name = "txtAddress2"
        Me.txtAddress2.Size = New System.Drawing.Size(248, 20)
        Me.txtAddress2.TabIndex = 2
        Me.txtAddress2.Text = ""
        '
        'txtAddress1
        '
        Me.txtAddress1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAddress1.BackColor = System.Drawing.SystemColors.Control
        Me.txtAddress1.Enabled = False
        Me.txtAddress1.Location = New System.Drawing.Point(88, 32)
        Me.txtAddress1.MaxLength = 255
        Me.txtAddress1.Name = "txtAddress1"
        Me.txtAddress1.Size = New System.Drawing.Size(248, 20)
        Me.txtAddress1.TabIndex = 1
        Me.txtAddress1.Text = ""
        '
        'txtTown
        '
        Me.txtTown.BackColor = System.Drawing.SystemColors.Control
        Me.txtTown.Enabled = False
        Me.txtTown.Location = New System.Drawing.Point(88, 104)
        Me.txtTown.MaxLength = 255
        Me.txtTown.Name = "txtTown"
        Me.txtTown.Size = New System.Drawing.Size(88, 20)
        Me.txtTown.TabIndex = 4
        Me.txtTown.Text = ""
        '
        'txtCounty
        '
        Me.txtCounty.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCounty.BackColor = System.Drawing.SystemColors.Control
        Me.txtCounty.Enabled = False
        Me.txtCounty.Location = New System.Drawing.Point(228, 104)
        Me.txtCounty.MaxLength = 255
        Me.txtCounty.Name = "txtCounty"
        Me.txtCounty.Size = New System.Drawing.Size(108, 20)
        Me.txtCounty.TabIndex = 5
        Me.txtCounty.Text = ""
        '
        'txtCountry
        '
        Me.txtCountry.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCountry.BackColor = System.Drawing.SystemColors.Control
        Me.txtCountry.Enabled = False
        Me.txtCountry.Location = New System.Drawing.Point(228, 128)
        Me.txtCountry.MaxLength = 255
        Me.txtCountry.Name = "txtCountry"
        Me.txtCountry.Size = New System.Drawing.Size(108, 20)
        Me.txtCountry.TabIndex = 7
        Me.txtCountry.Text = ""
        '
        'lbCountry
        '
        Me.lbCountry.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbCountry.Location = New System.Drawing.Point(184, 128)
        Me.lbCountry.Name = "lbCountry"
        Me.lbCountry.Size = New System.Drawing.Size(40, 20)
        Me.lbCountry.TabIndex = 37
        Me.lbCountry.Text = "Country:"
        Me.lbCountry.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbPostcode
        '
        Me.lbPostcode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbPostcode.Location = New System.Drawing.Point(8, 128)
        Me.lbPostcode.Name = "lbPostcode"
        Me.lbPostcode.Size = New System.Drawing.Size(64, 20)
        Me.lbPostcode.TabIndex = 36
        Me.lbPostcode.Text = "Postcode:"
        Me.lbPostcode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtAddressContact
        '
        Me.txtAddressContact.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAddressContact.BackColor = System.Drawing.SystemColors.Control
        Me.txtAddressContact.Enabled = False
        Me.txtAddressContact.Location = New System.Drawing.Point(88, 160)
        Me.txtAddressContact.MaxLength = 255
        Me.txtAddressContact.Name = "txtAddressContact"
        Me.txtAddressContact.Size = New System.Drawing.Size(248, 20)
        Me.txtAddressContact.TabIndex = 9
        Me.txtAddressContact.Text = ""
        '
        'lbAddressContact
        '
        Me.lbAddressContact.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbAddressContact.Location = New System.Drawing.Point(8, 160)
        Me.lbAddressContact.Name = "lbAddressContact"
        Me.lbAddressContact.Size = New System.Drawing.Size(64, 20)
        Me.lbAddressContact.TabIndex = 41
        Me.lbAddressContact.Text = "Contact:"
        Me.lbAddressContact.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblFax
        '
        Me.LblFax.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LblFax.Location = New System.Drawing.Point(184, 184)
        Me.LblFax.Name = "LblFax"
        Me.LblFax.Size = New System.Drawing.Size(40, 20)
        Me.LblFax.TabIndex = 47
        Me.LblFax.Text = "Fax no.:"
        Me.LblFax.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbDescription
        '
        Me.cmbDescription.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDescription.BackColor = System.Drawing.Color.GhostWhite
        Me.cmbDescription.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbDescription.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDescription.Location = New System.Drawing.Point(88, 8)
        Me.cmbDescription.Name = "cmbDescription"
        Me.cmbDescription.Size = New System.Drawing.Size(248, 21)
        Me.cmbDescription.TabIndex = 0
        '
        'btnEdit
        '
        Me.btnEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEdit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnEdit.Location = New System.Drawing.Point(184, 240)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(69, 24)
        Me.btnEdit.TabIndex = 14
        Me.btnEdit.Text = "Edit"
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 20)
        Me.Label1.TabIndex = 51
        Me.Label1.Text = "Description:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPostCode
        '
        Me.txtPostCode.Enabled = False
        Me.txtPostCode.Location = New System.Drawing.Point(88, 128)
        Me.txtPostCode.MaxLength = 8
        Me.txtPostCode.Name = "txtPostCode"
        Me.txtPostCode.Size = New System.Drawing.Size(88, 20)
        Me.txtPostCode.TabIndex = 6
        Me.txtPostCode.Text = ""
        Me.txtPostCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        '
        'txtTel
        '
        Me.txtTel.Enabled = False
        Me.txtTel.Location = New System.Drawing.Point(88, 184)
        Me.txtTel.MaxLength = 35
        Me.txtTel.Name = "txtTel"
        Me.txtTel.Size = New System.Drawing.Size(88, 20)
        Me.txtTel.TabIndex = 10
        Me.txtTel.Text = ""
        '
        'txtFax
        '
        Me.txtFax.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFax.Enabled = False
        Me.txtFax.Location = New System.Drawing.Point(232, 184)
        Me.txtFax.MaxLength = 35
        Me.txtFax.Name = "txtFax"
        Me.txtFax.Size = New System.Drawing.Size(104, 20)
        Me.txtFax.TabIndex = 11
        Me.txtFax.Text = ""
        '
        'CompactAddress
        '
        Me.Controls.Add(Me.txtFax)
        Me.Controls.Add(Me.txtTel)
        Me.Controls.Add(Me.txtPostCode)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.cmbDescription)
        Me.Controls.Add(Me.LblFax)
        Me.Controls.Add(Me.txtAddressContact)
        Me.Controls.Add(Me.lbAddressContact)
        Me.Controls.Add(Me.txtCountry)
        Me.Controls.Add(Me.lbCountry)
        Me.Controls.Add(Me.lbPostcode)
        Me.Controls.Add(Me.txtCounty)
        Me.Controls.Add(Me.txtTown)
        Me.Controls.Add(Me.txtAddress3)
        Me.Controls.Add(Me.txtAddress2)
        Me.Controls.Add(Me.txtAddress1)
        Me.Controls.Add(Me.lbAddress3)
        Me.Controls.Add(Me.lbAddress2)
        Me.Controls.Add(Me.ugAddressCard)
        Me.Controls.Add(Me.lbCounty)
        Me.Controls.Add(Me.lbTown)
        Me.Controls.Add(Me.btnSaveDelete)
        Me.Controls.Add(Me.btnNew)
        Me.Controls.Add(Me.txtEmail)
        Me.Controls.Add(Me.lbEmail)
        Me.Controls.Add(Me.lbTel)
        Me.Controls.Add(Me.cbUseDetails)
        Me.Controls.Add(Me.lbAddress1)
        Me.Controls.Add(Me.txtAddress)
        Me.Name = "CompactAddress"
        Me.Size = New System.Drawing.Size(344, 304)
        CType(Me.ugAddressCard, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents txtAddress As System.Windows.Forms.TextBox
    Public WithEvents cbUseDetails As System.Windows.Forms.CheckBox
    Public WithEvents lbEmail As System.Windows.Forms.Label
    Public WithEvents txtEmail As System.Windows.Forms.TextBox
    Public WithEvents btnNew As System.Windows.Forms.Button
    Public WithEvents btnSaveDelete As System.Windows.Forms.Button
    Public WithEvents lbTown As System.Windows.Forms.Label
    Public WithEvents lbCounty As System.Windows.Forms.Label
    Public WithEvents ugAddressCard As Infragistics.Win.UltraWinGrid.UltraGrid
    Public WithEvents lbAddress1 As System.Windows.Forms.Label
    Public WithEvents lbAddress2 As System.Windows.Forms.Label
    Public WithEvents lbAddress3 As System.Windows.Forms.Label
    Public WithEvents txtAddress3 As System.Windows.Forms.TextBox
    Public WithEvents txtAddress2 As System.Windows.Forms.TextBox
    Public WithEvents txtAddress1 As System.Windows.Forms.TextBox
    Public WithEvents txtTown As System.Windows.Forms.TextBox
    Public WithEvents txtCounty As System.Windows.Forms.TextBox
    Public WithEvents txtCountry As System.Windows.Forms.TextBox
    Public WithEvents lbCountry As System.Windows.Forms.Label
    Public WithEvents lbPostcode As System.Windows.Forms.Label
    Public WithEvents txtAddressContact As System.Windows.Forms.TextBox
    Public WithEvents lbAddressContact As System.Windows.Forms.Label
    Friend WithEvents lbTel As System.Windows.Forms.Label
    Public WithEvents LblFax As System.Windows.Forms.Label
    Friend WithEvents cmbDescription As System.Windows.Forms.ComboBox
    Public WithEvents btnEdit As System.Windows.Forms.Button
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPostCode As System.Windows.Forms.TextBox
    Friend WithEvents txtTel As BRAROZO.SME.Controls.Extended.TelephoneBox
    Friend WithEvents txtFax As BRAROZO.SME.Controls.Extended.TelephoneBox
End Class
