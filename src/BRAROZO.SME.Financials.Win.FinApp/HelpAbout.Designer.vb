Imports BRAROZO.SME
Partial Class HelpAbout
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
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

    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents AssemblyListing1 As AssemblyListing
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Expiry As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Limits As System.Windows.Forms.Label
    Friend WithEvents Version As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents AssemblyListing2 As AssemblyListing
    Friend WithEvents OrgName As System.Windows.Forms.Label
    Friend WithEvents ProdName As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents btnCopyright As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.OrgName = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Expiry = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Limits = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Version = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.AssemblyListing2 = New BRAROZO.SME.Financials.Win.FinApp.AssemblyListing
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.OK = New System.Windows.Forms.Button
        Me.ProdName = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.btnCopyright = New System.Windows.Forms.Button
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(136, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(392, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Part of the BRAROZO Business Software Suite of Applications"
        '
        'Label3
        '
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Location = New System.Drawing.Point(136, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(568, 24)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Copyright 1999-2008 BRAROZO Group Ltd. All rights reserved"
        '
        'Label4
        '
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label4.Location = New System.Drawing.Point(136, 80)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(144, 16)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "This product is licensed to"
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.OrgName)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.Expiry)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Limits)
        Me.Panel1.Location = New System.Drawing.Point(136, 104)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(536, 48)
        Me.Panel1.TabIndex = 6
        '
        'OrgName
        '
        Me.OrgName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OrgName.Location = New System.Drawing.Point(8, 8)
        Me.OrgName.Name = "OrgName"
        Me.OrgName.Size = New System.Drawing.Size(472, 16)
        Me.OrgName.TabIndex = 3
        Me.OrgName.Text = "Org Name"
        '
        'Label8
        '
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label8.Location = New System.Drawing.Point(8, 24)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(112, 16)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Expiry"
        '
        'Expiry
        '
        Me.Expiry.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Expiry.Location = New System.Drawing.Point(120, 24)
        Me.Expiry.Name = "Expiry"
        Me.Expiry.Size = New System.Drawing.Size(112, 16)
        Me.Expiry.TabIndex = 2
        Me.Expiry.Text = "Expiry"
        '
        'Label5
        '
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Location = New System.Drawing.Point(240, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(112, 16)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Limit/Used"
        '
        'Limits
        '
        Me.Limits.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Limits.Location = New System.Drawing.Point(368, 24)
        Me.Limits.Name = "Limits"
        Me.Limits.Size = New System.Drawing.Size(112, 16)
        Me.Limits.TabIndex = 2
        Me.Limits.Text = "Limits"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(392, 112)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(120, 32)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Authorisation Code"
        '
        'Version
        '
        Me.Version.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Version.Location = New System.Drawing.Point(248, 16)
        Me.Version.Name = "Version"
        Me.Version.Size = New System.Drawing.Size(128, 16)
        Me.Version.TabIndex = 9
        Me.Version.Text = "Version"
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(8, 120)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(120, 360)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 10
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(120, 112)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 11
        Me.PictureBox2.TabStop = False
        '
        'AssemblyListing2
        '
        Me.AssemblyListing2.Location = New System.Drawing.Point(136, 160)
        Me.AssemblyListing2.Name = "AssemblyListing2"
        Me.AssemblyListing2.Size = New System.Drawing.Size(536, 152)
        Me.AssemblyListing2.TabIndex = 13
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(136, 320)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(528, 8)
        Me.GroupBox1.TabIndex = 14
        Me.GroupBox1.TabStop = False
        '
        'Label10
        '
        Me.Label10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label10.Location = New System.Drawing.Point(136, 424)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(416, 56)
        Me.Label10.TabIndex = 15
        Me.Label10.Text = "Warning: This computer program is protected by  copyright law and international tr" & _
            "eaties.  Unauthorised reproduction or distribution of this program, or any portio" & _
            "n of it may result in severe civil and criminal penalties, and will be prosecuted" & _
            " to the  maximum extent possible under the law."
        '
        'OK
        '
        Me.OK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OK.Location = New System.Drawing.Point(560, 416)
        Me.OK.Name = "OK"
        Me.OK.Size = New System.Drawing.Size(104, 24)
        Me.OK.TabIndex = 16
        Me.OK.Text = "&OK"
        '
        'ProdName
        '
        Me.ProdName.Location = New System.Drawing.Point(136, 16)
        Me.ProdName.Name = "ProdName"
        Me.ProdName.Size = New System.Drawing.Size(96, 16)
        Me.ProdName.TabIndex = 17
        Me.ProdName.Text = "Name"
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(136, 392)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(528, 8)
        Me.GroupBox2.TabIndex = 14
        Me.GroupBox2.TabStop = False
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(152, 344)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(88, 16)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "Support Line"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(272, 344)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(88, 16)
        Me.Label11.TabIndex = 18
        Me.Label11.Text = " 0800 000 0000"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(152, 368)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(88, 16)
        Me.Label12.TabIndex = 18
        Me.Label12.Text = "Website"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LinkLabel1.Location = New System.Drawing.Point(272, 368)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(240, 16)
        Me.LinkLabel1.TabIndex = 19
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "http://www.vendor.example"
        '
        'btnCopyright
        '
        Me.btnCopyright.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCopyright.Location = New System.Drawing.Point(560, 448)
        Me.btnCopyright.Name = "btnCopyright"
        Me.btnCopyright.Size = New System.Drawing.Size(104, 24)
        Me.btnCopyright.TabIndex = 20
        Me.btnCopyright.Text = "&Copyright"
        '
        'HelpAbout
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.GhostWhite
        Me.ClientSize = New System.Drawing.Size(680, 486)
        Me.Controls.Add(Me.btnCopyright)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.ProdName)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.AssemblyListing2)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Version)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label12)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "HelpAbout"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About BRAROZO Bookkeeping"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents OK As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox

#End Region

End Class
