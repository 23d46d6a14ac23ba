<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Contact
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Public WithEvents txtWeb As System.Windows.Forms.TextBox
    Public WithEvents txtPrimaryContact As System.Windows.Forms.TextBox
    Public WithEvents txtName As System.Windows.Forms.TextBox
    Public WithEvents lbWeb As System.Windows.Forms.Label
    Public WithEvents lbEmail As System.Windows.Forms.Label
    Public WithEvents lbFax As System.Windows.Forms.Label
    Public WithEvents lbTel As System.Windows.Forms.Label
    Public WithEvents lbPrimaryContact As System.Windows.Forms.Label
    Public WithEvents lbName As System.Windows.Forms.Label
    Friend WithEvents NameWarning As System.Windows.Forms.PictureBox
    Friend WithEvents txtFax As BRAROZO.SME.Controls.Extended.TelephoneBox
    Friend WithEvents txtTel As BRAROZO.SME.Controls.Extended.TelephoneBox
    Friend WithEvents txtEmail As BRAROZO.SME.Controls.Extended.eMailBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Contact))
		Me.txtWeb = New System.Windows.Forms.TextBox
		Me.txtPrimaryContact = New System.Windows.Forms.TextBox
		Me.txtName = New System.Windows.Forms.TextBox
		Me.lbWeb = New System.Windows.Forms.Label
		Me.lbEmail = New System.Windows.Forms.Label
		Me.lbFax = New System.Windows.Forms.Label
		Me.lbTel = New System.Windows.Forms.Label
		Me.lbPrimaryContact = New System.Windows.Forms.Label
		Me.lbName = New System.Windows.Forms.Label
		Me.NameWarning = New System.Windows.Forms.PictureBox
		Me.txtFax = New BRAROZO.SME.Controls.Extended.TelephoneBox
		Me.txtTel = New BRAROZO.SME.Controls.Extended.TelephoneBox
		Me.txtEmail = New BRAROZO.SME.Controls.Extended.eMailBox
		Me.SuspendLayout()
		'
		'txtWeb
		'
		Me.txtWeb.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtWeb.Location = New System.Drawing.Point(104, 104)
		Me.txtWeb.MaxLength = 255
		Me.txtWeb.Name = "txtWeb"
		Me.txtWeb.Size = New System.Drawing.Size(304, 20)
		Me.txtWeb.TabIndex = 37
		Me.txtWeb.Text = ""
		'
		'txtPrimaryContact
		'
		Me.txtPrimaryContact.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtPrimaryContact.Location = New System.Drawing.Point(104, 32)
		Me.txtPrimaryContact.MaxLength = 255
		Me.txtPrimaryContact.Name = "txtPrimaryContact"
		Me.txtPrimaryContact.Size = New System.Drawing.Size(304, 20)
		Me.txtPrimaryContact.TabIndex = 33
		Me.txtPrimaryContact.Text = ""
		'
		'txtName
		'
		Me.txtName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtName.Location = New System.Drawing.Point(104, 8)
		Me.txtName.MaxLength = 50
		Me.txtName.Name = "txtName"
		Me.txtName.Size = New System.Drawing.Size(304, 20)
		Me.txtName.TabIndex = 32
		Me.txtName.Text = ""
		'
		'lbWeb
		'
		Me.lbWeb.Location = New System.Drawing.Point(8, 104)
		Me.lbWeb.Name = "lbWeb"
		Me.lbWeb.Size = New System.Drawing.Size(80, 20)
		Me.lbWeb.TabIndex = 31
		Me.lbWeb.Text = "Website:"
		Me.lbWeb.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lbEmail
		'
		Me.lbEmail.Location = New System.Drawing.Point(8, 80)
		Me.lbEmail.Name = "lbEmail"
		Me.lbEmail.Size = New System.Drawing.Size(80, 20)
		Me.lbEmail.TabIndex = 30
		Me.lbEmail.Text = "Email:"
		Me.lbEmail.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lbFax
		'
		Me.lbFax.Location = New System.Drawing.Point(214, 56)
		Me.lbFax.Name = "lbFax"
		Me.lbFax.Size = New System.Drawing.Size(26, 20)
		Me.lbFax.TabIndex = 29
		Me.lbFax.Text = "Fax:"
		Me.lbFax.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lbTel
		'
		Me.lbTel.Location = New System.Drawing.Point(8, 56)
		Me.lbTel.Name = "lbTel"
		Me.lbTel.Size = New System.Drawing.Size(80, 20)
		Me.lbTel.TabIndex = 28
		Me.lbTel.Text = "Telephone:"
		Me.lbTel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lbPrimaryContact
		'
		Me.lbPrimaryContact.Location = New System.Drawing.Point(8, 32)
		Me.lbPrimaryContact.Name = "lbPrimaryContact"
		Me.lbPrimaryContact.Size = New System.Drawing.Size(100, 20)
		Me.lbPrimaryContact.TabIndex = 27
		Me.lbPrimaryContact.Text = "Contact:"
		Me.lbPrimaryContact.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lbName
		'
		Me.lbName.Location = New System.Drawing.Point(8, 8)
		Me.lbName.Name = "lbName"
		Me.lbName.Size = New System.Drawing.Size(96, 20)
		Me.lbName.TabIndex = 38
		Me.lbName.Text = "Customer Name:"
		Me.lbName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'NameWarning
		'
		Me.NameWarning.Anchor = System.Windows.Forms.AnchorStyles.Right
		Me.NameWarning.Image = CType(resources.GetObject("NameWarning.Image"), System.Drawing.Image)
		Me.NameWarning.Location = New System.Drawing.Point(412, 8)
		Me.NameWarning.Name = "NameWarning"
		Me.NameWarning.Size = New System.Drawing.Size(5, 20)
		Me.NameWarning.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
		Me.NameWarning.TabIndex = 54
		Me.NameWarning.TabStop = False
		Me.NameWarning.Visible = False
		'
		'txtFax
		'
		Me.txtFax.Location = New System.Drawing.Point(249, 56)
		Me.txtFax.MaxLength = 35
		Me.txtFax.Name = "txtFax"
		Me.txtFax.Size = New System.Drawing.Size(95, 20)
		Me.txtFax.TabIndex = 35
		Me.txtFax.Text = ""
		'
		'txtTel
		'
		Me.txtTel.Location = New System.Drawing.Point(104, 56)
		Me.txtTel.MaxLength = 35
		Me.txtTel.Name = "txtTel"
		Me.txtTel.Size = New System.Drawing.Size(95, 20)
		Me.txtTel.TabIndex = 34
		Me.txtTel.Text = ""
		'
		'txtEmail
		'
		Me.txtEmail.Location = New System.Drawing.Point(104, 80)
		Me.txtEmail.Name = "txtEmail"
		Me.txtEmail.Size = New System.Drawing.Size(240, 20)
		Me.txtEmail.TabIndex = 36
		Me.txtEmail.Text = ""
		'
		'Contact
		'
		Me.Controls.Add(Me.txtFax)
		Me.Controls.Add(Me.txtEmail)
		Me.Controls.Add(Me.txtTel)
		Me.Controls.Add(Me.NameWarning)
		Me.Controls.Add(Me.lbName)
		Me.Controls.Add(Me.txtWeb)
		Me.Controls.Add(Me.txtPrimaryContact)
		Me.Controls.Add(Me.txtName)
		Me.Controls.Add(Me.lbWeb)
		Me.Controls.Add(Me.lbEmail)
		Me.Controls.Add(Me.lbFax)
		Me.Controls.Add(Me.lbTel)
		Me.Controls.Add(Me.lbPrimaryContact)
		Me.DockPadding.All = 8
		Me.Name = "Contact"
		Me.Size = New System.Drawing.Size(424, 136)
		Me.ResumeLayout(False)

	End Sub

End Class
