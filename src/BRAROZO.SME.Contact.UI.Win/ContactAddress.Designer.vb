Partial Class ContactAddress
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Rule1 As BRAROZO.SME.UI.Win.ExtendedControlsVB.Rule
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents cmbDescription As System.Windows.Forms.ComboBox
    Friend WithEvents txtAddress1 As System.Windows.Forms.TextBox
    Friend WithEvents txtAddress2 As System.Windows.Forms.TextBox
    Friend WithEvents txtAddress3 As System.Windows.Forms.TextBox
    Friend WithEvents txtTown As System.Windows.Forms.TextBox
    Friend WithEvents txtCounty As System.Windows.Forms.TextBox
    Friend WithEvents txtPostcode As System.Windows.Forms.TextBox
    Friend WithEvents txtCountry As System.Windows.Forms.TextBox
    Friend WithEvents txtContact As System.Windows.Forms.TextBox
    Friend WithEvents txtTelephone As System.Windows.Forms.TextBox
    Friend WithEvents txtFax As System.Windows.Forms.TextBox
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents chkDefault As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmbDescription = New System.Windows.Forms.ComboBox()
        Me.txtAddress1 = New System.Windows.Forms.TextBox()
        Me.txtAddress2 = New System.Windows.Forms.TextBox()
        Me.txtAddress3 = New System.Windows.Forms.TextBox()
        Me.txtTown = New System.Windows.Forms.TextBox()
        Me.txtCounty = New System.Windows.Forms.TextBox()
        Me.txtPostcode = New System.Windows.Forms.TextBox()
        Me.txtCountry = New System.Windows.Forms.TextBox()
        Me.txtContact = New System.Windows.Forms.TextBox()
        Me.txtTelephone = New System.Windows.Forms.TextBox()
        Me.txtFax = New System.Windows.Forms.TextBox()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Rule1 = New BRAROZO.SME.UI.Win.ExtendedControlsVB.Rule()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.chkDefault = New System.Windows.Forms.CheckBox()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbDescription
        '
        Me.cmbDescription.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)
        Me.cmbDescription.BackColor = System.Drawing.Color.GhostWhite
        Me.cmbDescription.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbDescription.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDescription.Location = New System.Drawing.Point(80, 8)
        Me.cmbDescription.Name = "cmbDescription"
        Me.cmbDescription.Size = New System.Drawing.Size(280, 21)
        Me.cmbDescription.TabIndex = 41
        '
        'txtAddress1
        '
        Me.txtAddress1.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)
        Me.txtAddress1.BackColor = System.Drawing.SystemColors.Control
        Me.txtAddress1.Location = New System.Drawing.Point(80, 32)
        Me.txtAddress1.Name = "txtAddress1"
        Me.txtAddress1.ReadOnly = True
        Me.txtAddress1.Size = New System.Drawing.Size(280, 20)
        Me.txtAddress1.TabIndex = 0
        Me.txtAddress1.TabStop = False
        Me.txtAddress1.Text = ""
        '
        'txtAddress2
        '
        Me.txtAddress2.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)
        Me.txtAddress2.BackColor = System.Drawing.SystemColors.Control
        Me.txtAddress2.Location = New System.Drawing.Point(80, 56)
        Me.txtAddress2.Name = "txtAddress2"
        Me.txtAddress2.ReadOnly = True
        Me.txtAddress2.Size = New System.Drawing.Size(280, 20)
        Me.txtAddress2.TabIndex = 0
        Me.txtAddress2.TabStop = False
        Me.txtAddress2.Text = ""
        '
        'txtAddress3
        '
        Me.txtAddress3.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)
        Me.txtAddress3.BackColor = System.Drawing.SystemColors.Control
        Me.txtAddress3.Location = New System.Drawing.Point(80, 80)
        Me.txtAddress3.Name = "txtAddress3"
        Me.txtAddress3.ReadOnly = True
        Me.txtAddress3.Size = New System.Drawing.Size(280, 20)
        Me.txtAddress3.TabIndex = 0
        Me.txtAddress3.TabStop = False
        Me.txtAddress3.Text = ""
        '
        'txtTown
        '
        Me.txtTown.BackColor = System.Drawing.SystemColors.Control
        Me.txtTown.Location = New System.Drawing.Point(80, 104)
        Me.txtTown.Name = "txtTown"
        Me.txtTown.ReadOnly = True
        Me.txtTown.Size = New System.Drawing.Size(112, 20)
        Me.txtTown.TabIndex = 0
        Me.txtTown.TabStop = False
        Me.txtTown.Text = ""
        '
        'txtCounty
        '
        Me.txtCounty.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)
        Me.txtCounty.BackColor = System.Drawing.SystemColors.Control
        Me.txtCounty.Location = New System.Drawing.Point(248, 104)
        Me.txtCounty.Name = "txtCounty"
        Me.txtCounty.ReadOnly = True
        Me.txtCounty.Size = New System.Drawing.Size(112, 20)
        Me.txtCounty.TabIndex = 0
        Me.txtCounty.TabStop = False
        Me.txtCounty.Text = ""
        '
        'txtPostcode
        '
        Me.txtPostcode.BackColor = System.Drawing.SystemColors.Control
        Me.txtPostcode.Location = New System.Drawing.Point(80, 128)
        Me.txtPostcode.Name = "txtPostcode"
        Me.txtPostcode.ReadOnly = True
        Me.txtPostcode.Size = New System.Drawing.Size(112, 20)
        Me.txtPostcode.TabIndex = 0
        Me.txtPostcode.TabStop = False
        Me.txtPostcode.Text = ""
        '
        'txtCountry
        '
        Me.txtCountry.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)
        Me.txtCountry.BackColor = System.Drawing.SystemColors.Control
        Me.txtCountry.Location = New System.Drawing.Point(248, 128)
        Me.txtCountry.Name = "txtCountry"
        Me.txtCountry.ReadOnly = True
        Me.txtCountry.Size = New System.Drawing.Size(112, 20)
        Me.txtCountry.TabIndex = 0
        Me.txtCountry.TabStop = False
        Me.txtCountry.Text = ""
        '
        'txtContact
        '
        Me.txtContact.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)
        Me.txtContact.BackColor = System.Drawing.SystemColors.Control
        Me.txtContact.Location = New System.Drawing.Point(80, 184)
        Me.txtContact.Name = "txtContact"
        Me.txtContact.ReadOnly = True
        Me.txtContact.Size = New System.Drawing.Size(280, 20)
        Me.txtContact.TabIndex = 0
        Me.txtContact.TabStop = False
        Me.txtContact.Text = ""
        '
        'txtTelephone
        '
        Me.txtTelephone.BackColor = System.Drawing.SystemColors.Control
        Me.txtTelephone.Location = New System.Drawing.Point(80, 208)
        Me.txtTelephone.Name = "txtTelephone"
        Me.txtTelephone.ReadOnly = True
        Me.txtTelephone.Size = New System.Drawing.Size(112, 20)
        Me.txtTelephone.TabIndex = 0
        Me.txtTelephone.TabStop = False
        Me.txtTelephone.Text = ""
        '
        'txtFax
        '
        Me.txtFax.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)
        Me.txtFax.BackColor = System.Drawing.SystemColors.Control
        Me.txtFax.Location = New System.Drawing.Point(248, 208)
        Me.txtFax.Name = "txtFax"
        Me.txtFax.ReadOnly = True
        Me.txtFax.Size = New System.Drawing.Size(112, 20)
        Me.txtFax.TabIndex = 0
        Me.txtFax.TabStop = False
        Me.txtFax.Text = ""
        '
        'txtEmail
        '
        Me.txtEmail.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)
        Me.txtEmail.BackColor = System.Drawing.SystemColors.Control
        Me.txtEmail.Location = New System.Drawing.Point(80, 232)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.ReadOnly = True
        Me.txtEmail.Size = New System.Drawing.Size(280, 20)
        Me.txtEmail.TabIndex = 0
        Me.txtEmail.TabStop = False
        Me.txtEmail.Text = ""
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Button3)
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.Button2)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(8, 273)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(352, 23)
        Me.Panel1.TabIndex = 25
        '
        'Button3
        '
        Me.Button3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button3.Location = New System.Drawing.Point(111, 0)
        Me.Button3.Name = "Button3"
        Me.Button3.TabIndex = 38
        Me.Button3.Text = "New..."
        '
        'Panel3
        '
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel3.Location = New System.Drawing.Point(186, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(8, 23)
        Me.Panel3.TabIndex = 1
        '
        'Button2
        '
        Me.Button2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button2.Location = New System.Drawing.Point(194, 0)
        Me.Button2.Name = "Button2"
        Me.Button2.TabIndex = 39
        Me.Button2.Text = "Edit..."
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(269, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(8, 23)
        Me.Panel2.TabIndex = 3
        '
        'Button1
        '
        Me.Button1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button1.Location = New System.Drawing.Point(277, 0)
        Me.Button1.Name = "Button1"
        Me.Button1.TabIndex = 40
        Me.Button1.Text = "Delete"
        '
        'Rule1
        '
        Me.Rule1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Rule1.Location = New System.Drawing.Point(8, 257)
        Me.Rule1.Name = "Rule1"
        Me.Rule1.Size = New System.Drawing.Size(352, 16)
        Me.Rule1.TabIndex = 0
        Me.Rule1.TabStop = False
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(200, 208)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(48, 21)
        Me.Label13.TabIndex = 20
        Me.Label13.Text = "Fax:"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(8, 232)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(72, 21)
        Me.Label14.TabIndex = 22
        Me.Label14.Text = "Email:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(8, 32)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(72, 21)
        Me.Label15.TabIndex = 2
        Me.Label15.Text = "Address 1:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(8, 56)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(72, 21)
        Me.Label16.TabIndex = 4
        Me.Label16.Text = "Address 2:"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(8, 80)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(72, 21)
        Me.Label17.TabIndex = 6
        Me.Label17.Text = "Address 3:"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(200, 104)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(64, 21)
        Me.Label19.TabIndex = 10
        Me.Label19.Text = "County:"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(200, 128)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(48, 21)
        Me.Label21.TabIndex = 14
        Me.Label21.Text = "Country:"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(8, 208)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(72, 21)
        Me.Label23.TabIndex = 18
        Me.Label23.Text = "Telephone:"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 21)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Description:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(8, 104)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(72, 21)
        Me.Label18.TabIndex = 8
        Me.Label18.Text = "Town:"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(8, 128)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(72, 21)
        Me.Label20.TabIndex = 12
        Me.Label20.Text = "Postcode:"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(8, 184)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(72, 21)
        Me.Label22.TabIndex = 16
        Me.Label22.Text = "Contact:"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkDefault
        '
        Me.chkDefault.Enabled = False
        Me.chkDefault.Location = New System.Drawing.Point(248, 152)
        Me.chkDefault.Name = "chkDefault"
        Me.chkDefault.Size = New System.Drawing.Size(112, 24)
        Me.chkDefault.TabIndex = 42
        Me.chkDefault.Text = "Default address"
        '
        'ContactAddress
        '
        Me.Controls.Add(Me.chkDefault)
        Me.Controls.Add(Me.Rule1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.txtEmail)
        Me.Controls.Add(Me.txtFax)
        Me.Controls.Add(Me.txtTelephone)
        Me.Controls.Add(Me.txtContact)
        Me.Controls.Add(Me.txtCountry)
        Me.Controls.Add(Me.txtPostcode)
        Me.Controls.Add(Me.txtCounty)
        Me.Controls.Add(Me.txtTown)
        Me.Controls.Add(Me.txtAddress3)
        Me.Controls.Add(Me.txtAddress2)
        Me.Controls.Add(Me.txtAddress1)
        Me.Controls.Add(Me.cmbDescription)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Label23)
        Me.DockPadding.All = 8
        Me.Name = "ContactAddress"
        Me.Size = New System.Drawing.Size(368, 304)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
