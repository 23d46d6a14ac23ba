Partial Class ContactAddressEditor
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Country As System.Windows.Forms.TextBox
    Friend WithEvents County As System.Windows.Forms.TextBox
    Friend WithEvents Town As System.Windows.Forms.TextBox
    Friend WithEvents Address3 As System.Windows.Forms.TextBox
    Friend WithEvents Address2 As System.Windows.Forms.TextBox
    Friend WithEvents Address1 As System.Windows.Forms.TextBox
    Friend WithEvents Description As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ContactPanel As System.Windows.Forms.Panel
    Friend WithEvents UseExistingContact As System.Windows.Forms.CheckBox
    Friend WithEvents OK As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents Rule1 As BRAROZO.SME.UI.Win.ExtendedControlsVB.Rule
    Friend WithEvents AddressContact As System.Windows.Forms.TextBox
    Friend WithEvents DescriptionWarning As System.Windows.Forms.PictureBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents Postcode As System.Windows.Forms.TextBox
    Friend WithEvents Telephone As BRAROZO.SME.Controls.Extended.TelephoneBox
    Friend WithEvents Fax As BRAROZO.SME.Controls.Extended.TelephoneBox
    Friend WithEvents Email As BRAROZO.SME.Controls.Extended.eMailBox
    Friend WithEvents chkDefault As System.Windows.Forms.CheckBox
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ContactAddressEditor))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.OK = New System.Windows.Forms.Button
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Cancel = New System.Windows.Forms.Button
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Country = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.County = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Town = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Address3 = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Address2 = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Address1 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Description = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ContactPanel = New System.Windows.Forms.Panel
        Me.Email = New BRAROZO.SME.Controls.Extended.eMailBox
        Me.Fax = New BRAROZO.SME.Controls.Extended.TelephoneBox
        Me.Telephone = New BRAROZO.SME.Controls.Extended.TelephoneBox
        Me.AddressContact = New System.Windows.Forms.TextBox
        Me.UseExistingContact = New System.Windows.Forms.CheckBox
        Me.Rule1 = New BRAROZO.SME.UI.Win.ExtendedControlsVB.Rule
        Me.DescriptionWarning = New System.Windows.Forms.PictureBox
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.Postcode = New System.Windows.Forms.TextBox
        Me.chkDefault = New System.Windows.Forms.CheckBox
        Me.Panel1.SuspendLayout()
        Me.ContactPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.OK)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.Cancel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(8, 261)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(362, 23)
        Me.Panel1.TabIndex = 19
        '
        'OK
        '
        Me.OK.Dock = System.Windows.Forms.DockStyle.Right
        Me.OK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OK.Location = New System.Drawing.Point(204, 0)
        Me.OK.Name = "OK"
        Me.OK.TabIndex = 0
        Me.OK.Text = "OK"
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(279, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(8, 23)
        Me.Panel2.TabIndex = 1
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(287, 0)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.TabIndex = 2
        Me.Cancel.Text = "Cancel"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(0, 48)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(72, 21)
        Me.Label12.TabIndex = 6
        Me.Label12.Text = "Email:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(192, 24)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(64, 21)
        Me.Label11.TabIndex = 4
        Me.Label11.Text = "Fax:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(0, 24)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(72, 21)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "Telephone:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(0, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(72, 21)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Contact:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Country
        '
        Me.Country.Location = New System.Drawing.Point(248, 128)
        Me.Country.MaxLength = 255
        Me.Country.Name = "Country"
        Me.Country.Size = New System.Drawing.Size(104, 20)
        Me.Country.TabIndex = 15
        Me.Country.Text = ""
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(200, 128)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(64, 21)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Country:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 128)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(72, 21)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Postcode:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'County
        '
        Me.County.Location = New System.Drawing.Point(248, 104)
        Me.County.MaxLength = 255
        Me.County.Name = "County"
        Me.County.Size = New System.Drawing.Size(104, 20)
        Me.County.TabIndex = 11
        Me.County.Text = ""
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(200, 104)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 21)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "County:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Town
        '
        Me.Town.Location = New System.Drawing.Point(80, 104)
        Me.Town.MaxLength = 255
        Me.Town.Name = "Town"
        Me.Town.Size = New System.Drawing.Size(104, 20)
        Me.Town.TabIndex = 9
        Me.Town.Text = ""
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 104)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 21)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Town:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Address3
        '
        Me.Address3.Location = New System.Drawing.Point(80, 80)
        Me.Address3.MaxLength = 255
        Me.Address3.Name = "Address3"
        Me.Address3.Size = New System.Drawing.Size(272, 20)
        Me.Address3.TabIndex = 7
        Me.Address3.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 80)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 21)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Address 3:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Address2
        '
        Me.Address2.Location = New System.Drawing.Point(80, 56)
        Me.Address2.MaxLength = 255
        Me.Address2.Name = "Address2"
        Me.Address2.Size = New System.Drawing.Size(272, 20)
        Me.Address2.TabIndex = 5
        Me.Address2.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 21)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Address 2:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Address1
        '
        Me.Address1.Location = New System.Drawing.Point(80, 32)
        Me.Address1.MaxLength = 255
        Me.Address1.Name = "Address1"
        Me.Address1.Size = New System.Drawing.Size(272, 20)
        Me.Address1.TabIndex = 3
        Me.Address1.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 21)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Address 1:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Description
        '
        Me.Description.Location = New System.Drawing.Point(80, 8)
        Me.Description.MaxLength = 255
        Me.Description.Name = "Description"
        Me.Description.Size = New System.Drawing.Size(272, 20)
        Me.Description.TabIndex = 1
        Me.Description.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 21)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Description:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ContactPanel
        '
        Me.ContactPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ContactPanel.Controls.Add(Me.Email)
        Me.ContactPanel.Controls.Add(Me.Fax)
        Me.ContactPanel.Controls.Add(Me.Telephone)
        Me.ContactPanel.Controls.Add(Me.AddressContact)
        Me.ContactPanel.Controls.Add(Me.Label12)
        Me.ContactPanel.Controls.Add(Me.Label11)
        Me.ContactPanel.Controls.Add(Me.Label9)
        Me.ContactPanel.Controls.Add(Me.Label10)
        Me.ContactPanel.Location = New System.Drawing.Point(8, 176)
        Me.ContactPanel.Name = "ContactPanel"
        Me.ContactPanel.Size = New System.Drawing.Size(364, 68)
        Me.ContactPanel.TabIndex = 17
        '
        'Email
        '
        Me.Email.Location = New System.Drawing.Point(72, 48)
        Me.Email.Name = "Email"
        Me.Email.Size = New System.Drawing.Size(272, 20)
        Me.Email.TabIndex = 7
        Me.Email.Text = ""
        '
        'Fax
        '
        Me.Fax.Location = New System.Drawing.Point(240, 24)
        Me.Fax.MaxLength = 35
        Me.Fax.Name = "Fax"
        Me.Fax.TabIndex = 5
        Me.Fax.Text = ""
        '
        'Telephone
        '
        Me.Telephone.Location = New System.Drawing.Point(72, 24)
        Me.Telephone.MaxLength = 35
        Me.Telephone.Name = "Telephone"
        Me.Telephone.TabIndex = 3
        Me.Telephone.Text = ""
        '
        'AddressContact
        '
        Me.AddressContact.Location = New System.Drawing.Point(72, 0)
        Me.AddressContact.MaxLength = 255
        Me.AddressContact.Name = "AddressContact"
        Me.AddressContact.Size = New System.Drawing.Size(272, 20)
        Me.AddressContact.TabIndex = 1
        Me.AddressContact.Text = ""
        '
        'UseExistingContact
        '
        Me.UseExistingContact.Location = New System.Drawing.Point(80, 152)
        Me.UseExistingContact.Name = "UseExistingContact"
        Me.UseExistingContact.Size = New System.Drawing.Size(200, 24)
        Me.UseExistingContact.TabIndex = 16
        Me.UseExistingContact.Text = "Use existing contact details"
        '
        'Rule1
        '
        Me.Rule1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Rule1.Location = New System.Drawing.Point(8, 245)
        Me.Rule1.Name = "Rule1"
        Me.Rule1.Size = New System.Drawing.Size(362, 16)
        Me.Rule1.TabIndex = 2
        Me.Rule1.TabStop = False
        '
        'DescriptionWarning
        '
        Me.DescriptionWarning.Image = CType(resources.GetObject("DescriptionWarning.Image"), System.Drawing.Image)
        Me.DescriptionWarning.Location = New System.Drawing.Point(354, 8)
        Me.DescriptionWarning.Name = "DescriptionWarning"
        Me.DescriptionWarning.Size = New System.Drawing.Size(5, 20)
        Me.DescriptionWarning.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.DescriptionWarning.TabIndex = 53
        Me.DescriptionWarning.TabStop = False
        Me.DescriptionWarning.Visible = False
        '
        'Postcode
        '
        Me.Postcode.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.Postcode.Location = New System.Drawing.Point(80, 128)
        Me.Postcode.MaxLength = 8
        Me.Postcode.Name = "Postcode"
        Me.Postcode.Size = New System.Drawing.Size(104, 20)
        Me.Postcode.TabIndex = 13
        Me.Postcode.Text = ""
        '
        'chkDefault
        '
        Me.chkDefault.Location = New System.Drawing.Point(248, 152)
        Me.chkDefault.Name = "chkDefault"
        Me.chkDefault.Size = New System.Drawing.Size(112, 24)
        Me.chkDefault.TabIndex = 17
        Me.chkDefault.Text = "Default address"
        '
        'ContactAddressEditor
        '
        Me.AcceptButton = Me.OK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.GhostWhite
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(378, 292)
        Me.Controls.Add(Me.chkDefault)
        Me.Controls.Add(Me.Postcode)
        Me.Controls.Add(Me.Description)
        Me.Controls.Add(Me.Country)
        Me.Controls.Add(Me.County)
        Me.Controls.Add(Me.Town)
        Me.Controls.Add(Me.Address3)
        Me.Controls.Add(Me.Address2)
        Me.Controls.Add(Me.Address1)
        Me.Controls.Add(Me.DescriptionWarning)
        Me.Controls.Add(Me.Rule1)
        Me.Controls.Add(Me.UseExistingContact)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ContactPanel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.DockPadding.All = 8
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ContactAddressEditor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Contact Address Editor"
        Me.Panel1.ResumeLayout(False)
        Me.ContactPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
