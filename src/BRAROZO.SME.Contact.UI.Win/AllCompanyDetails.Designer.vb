<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AllCompanyDetails
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents OverviewHeader1 As BRAROZO.SME.UI.Win.ExtendedControlsVB.OverviewHeader
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents OverviewHeader2 As BRAROZO.SME.UI.Win.ExtendedControlsVB.OverviewHeader
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents LoadedCompanyStats As CompanyStats
    Friend WithEvents linkEditCompany As System.Windows.Forms.Button
    Friend WithEvents lnkVATStats As System.Windows.Forms.Button
    Friend WithEvents lnkFixedAssets As System.Windows.Forms.Button
    Friend WithEvents lnkPartners As System.Windows.Forms.Button
    Friend WithEvents LoadedCompanyDetails1 As LoadedCompanyDetails
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents OverviewHeader3 As BRAROZO.SME.UI.Win.ExtendedControlsVB.OverviewHeader
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents SelectedCompanyStats As CompanyStats
    Friend WithEvents SelectedCompanyDetails1 As SelectedCompanyDetails

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lbNoCompanyLoaded As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.OverviewHeader1 = New BRAROZO.SME.UI.Win.ExtendedControlsVB.OverviewHeader()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.lbNoCompanyLoaded = New System.Windows.Forms.Label()
        Me.LoadedCompanyStats = New BRAROZO.SME.Contact.UI.Win.CompanyStats()
        Me.linkEditCompany = New System.Windows.Forms.Button()
        Me.lnkVATStats = New System.Windows.Forms.Button()
        Me.lnkFixedAssets = New System.Windows.Forms.Button()
        Me.lnkPartners = New System.Windows.Forms.Button()
        Me.LoadedCompanyDetails1 = New BRAROZO.SME.Contact.UI.Win.LoadedCompanyDetails()
        Me.OverviewHeader2 = New BRAROZO.SME.UI.Win.ExtendedControlsVB.OverviewHeader()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.SelectedCompanyStats = New BRAROZO.SME.Contact.UI.Win.CompanyStats()
        Me.SelectedCompanyDetails1 = New BRAROZO.SME.Contact.UI.Win.SelectedCompanyDetails()
        Me.OverviewHeader3 = New BRAROZO.SME.UI.Win.ExtendedControlsVB.OverviewHeader()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.SuspendLayout()
        '
        'OverviewHeader1
        '
        Me.OverviewHeader1.BackColor = System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.OverviewHeader1.Dock = System.Windows.Forms.DockStyle.Top
        Me.OverviewHeader1.DockPadding.Bottom = 5
        Me.OverviewHeader1.DockPadding.Right = 8
        Me.OverviewHeader1.DockPadding.Top = 5
        Me.OverviewHeader1.HeaderStyle = BRAROZO.SME.UI.Win.ExtendedControlsVB.HeaderStyle.Overview
        Me.OverviewHeader1.Image = Nothing
        Me.OverviewHeader1.Location = New System.Drawing.Point(0, 0)
        Me.OverviewHeader1.Name = "OverviewHeader1"
        Me.OverviewHeader1.Size = New System.Drawing.Size(1056, 24)
        Me.OverviewHeader1.TabIndex = 4
        Me.OverviewHeader1.Text = "Company Details"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.DockPadding.All = 1
        Me.Panel1.Location = New System.Drawing.Point(16, 40)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(716, 308)
        Me.Panel1.TabIndex = 5
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.lbNoCompanyLoaded)
        Me.Panel3.Controls.Add(Me.LoadedCompanyStats)
        Me.Panel3.Controls.Add(Me.linkEditCompany)
        Me.Panel3.Controls.Add(Me.lnkVATStats)
        Me.Panel3.Controls.Add(Me.lnkFixedAssets)
        Me.Panel3.Controls.Add(Me.lnkPartners)
        Me.Panel3.Controls.Add(Me.LoadedCompanyDetails1)
        Me.Panel3.Controls.Add(Me.OverviewHeader2)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(1, 1)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(714, 306)
        Me.Panel3.TabIndex = 1
        '
        'lbNoCompanyLoaded
        '
        Me.lbNoCompanyLoaded.Location = New System.Drawing.Point(168, 120)
        Me.lbNoCompanyLoaded.Name = "lbNoCompanyLoaded"
        Me.lbNoCompanyLoaded.Size = New System.Drawing.Size(384, 23)
        Me.lbNoCompanyLoaded.TabIndex = 25
        Me.lbNoCompanyLoaded.Text = "There is no company currently loaded, select one from the list to the left."
        Me.lbNoCompanyLoaded.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LoadedCompanyStats
        '
        Me.LoadedCompanyStats.AppEngine = Nothing
        Me.LoadedCompanyStats.ConnectionBroker = Nothing
        Me.LoadedCompanyStats.Location = New System.Drawing.Point(368, 156)
        Me.LoadedCompanyStats.Name = "LoadedCompanyStats"
        Me.LoadedCompanyStats.Size = New System.Drawing.Size(344, 72)
        Me.LoadedCompanyStats.TabIndex = 24
        '
        'linkEditCompany
        '
        Me.linkEditCompany.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.linkEditCompany.Location = New System.Drawing.Point(624, 272)
        Me.linkEditCompany.Name = "linkEditCompany"
        Me.linkEditCompany.Size = New System.Drawing.Size(80, 23)
        Me.linkEditCompany.TabIndex = 23
        Me.linkEditCompany.Text = "Edit Details"
        '
        'lnkVATStats
        '
        Me.lnkVATStats.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lnkVATStats.Location = New System.Drawing.Point(536, 272)
        Me.lnkVATStats.Name = "lnkVATStats"
        Me.lnkVATStats.Size = New System.Drawing.Size(80, 23)
        Me.lnkVATStats.TabIndex = 22
        Me.lnkVATStats.Text = "VAT Stats"
        Me.lnkVATStats.Visible = False
        '
        'lnkFixedAssets
        '
        Me.lnkFixedAssets.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lnkFixedAssets.Location = New System.Drawing.Point(448, 272)
        Me.lnkFixedAssets.Name = "lnkFixedAssets"
        Me.lnkFixedAssets.Size = New System.Drawing.Size(80, 23)
        Me.lnkFixedAssets.TabIndex = 21
        Me.lnkFixedAssets.Text = "Fixed Assets"
        Me.lnkFixedAssets.Visible = False
        '
        'lnkPartners
        '
        Me.lnkPartners.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lnkPartners.Location = New System.Drawing.Point(360, 272)
        Me.lnkPartners.Name = "lnkPartners"
        Me.lnkPartners.Size = New System.Drawing.Size(80, 23)
        Me.lnkPartners.TabIndex = 20
        Me.lnkPartners.Text = "Partners"
        Me.lnkPartners.Visible = False
        '
        'LoadedCompanyDetails1
        '
        Me.LoadedCompanyDetails1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LoadedCompanyDetails1.Location = New System.Drawing.Point(0, 20)
        Me.LoadedCompanyDetails1.Name = "LoadedCompanyDetails1"
        Me.LoadedCompanyDetails1.Size = New System.Drawing.Size(714, 286)
        Me.LoadedCompanyDetails1.TabIndex = 19
        '
        'OverviewHeader2
        '
        Me.OverviewHeader2.Dock = System.Windows.Forms.DockStyle.Top
        Me.OverviewHeader2.DockPadding.Bottom = 5
        Me.OverviewHeader2.DockPadding.Right = 8
        Me.OverviewHeader2.DockPadding.Top = 5
        Me.OverviewHeader2.HeaderStyle = BRAROZO.SME.UI.Win.ExtendedControlsVB.HeaderStyle.Group
        Me.OverviewHeader2.Image = Nothing
        Me.OverviewHeader2.Location = New System.Drawing.Point(0, 0)
        Me.OverviewHeader2.Name = "OverviewHeader2"
        Me.OverviewHeader2.Size = New System.Drawing.Size(714, 20)
        Me.OverviewHeader2.TabIndex = 5
        Me.OverviewHeader2.Text = "Currently Loaded Company"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.Panel6)
        Me.Panel4.Controls.Add(Me.OverviewHeader3)
        Me.Panel4.DockPadding.All = 1
        Me.Panel4.Location = New System.Drawing.Point(16, 360)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(716, 260)
        Me.Panel4.TabIndex = 6
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.SelectedCompanyStats)
        Me.Panel6.Controls.Add(Me.SelectedCompanyDetails1)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel6.Location = New System.Drawing.Point(1, 21)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(714, 238)
        Me.Panel6.TabIndex = 1
        '
        'SelectedCompanyStats
        '
        Me.SelectedCompanyStats.AppEngine = Nothing
        Me.SelectedCompanyStats.ConnectionBroker = Nothing
        Me.SelectedCompanyStats.Location = New System.Drawing.Point(368, 88)
        Me.SelectedCompanyStats.Name = "SelectedCompanyStats"
        Me.SelectedCompanyStats.Size = New System.Drawing.Size(344, 72)
        Me.SelectedCompanyStats.TabIndex = 21
        '
        'SelectedCompanyDetails1
        '
        Me.SelectedCompanyDetails1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SelectedCompanyDetails1.Location = New System.Drawing.Point(0, 0)
        Me.SelectedCompanyDetails1.Name = "SelectedCompanyDetails1"
        Me.SelectedCompanyDetails1.NewDataPath = Nothing
        Me.SelectedCompanyDetails1.Size = New System.Drawing.Size(714, 238)
        Me.SelectedCompanyDetails1.TabIndex = 20
        '
        'OverviewHeader3
        '
        Me.OverviewHeader3.Dock = System.Windows.Forms.DockStyle.Top
        Me.OverviewHeader3.DockPadding.Bottom = 5
        Me.OverviewHeader3.DockPadding.Right = 8
        Me.OverviewHeader3.DockPadding.Top = 5
        Me.OverviewHeader3.HeaderStyle = BRAROZO.SME.UI.Win.ExtendedControlsVB.HeaderStyle.Group
        Me.OverviewHeader3.Image = Nothing
        Me.OverviewHeader3.Location = New System.Drawing.Point(1, 1)
        Me.OverviewHeader3.Name = "OverviewHeader3"
        Me.OverviewHeader3.Size = New System.Drawing.Size(714, 20)
        Me.OverviewHeader3.TabIndex = 6
        Me.OverviewHeader3.Text = "Selected Company"
        '
        'AllCompanyDetails
        '
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.OverviewHeader1)
        Me.HelpProvider1.SetHelpKeyword(Me, "introduction_companies.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me, Nothing)
        Me.Name = "AllCompanyDetails"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(1056, 704)
        Me.Panel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
