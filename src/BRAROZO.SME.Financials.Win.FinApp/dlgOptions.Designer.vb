Partial Class dlgOptions

#Region "Disposing"

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region
#Region "Windows Form Designer generated code"

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim Appearance1 As Infragistics.Win.Appearance
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Appearance1 = New Infragistics.Win.Appearance
        Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab5 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Me.LicencingPage = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.LicenceEntry3 = New BRAROZO.SME.Licensing.UI.Win.LicenceEntry
        Me.UserPreferencesPage = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.btnUpdateNow = New System.Windows.Forms.Button
        Me.ucbAutoUpdate = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.txbLogFileSize = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txbLogFileName = New System.Windows.Forms.TextBox
        Me.ucbLoggingEnabled = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.ucbUpgradeCentralDat = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.ucbShowOverviewScreens = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.ucbSelectLastCompany = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.MoveCentralLocation = New System.Windows.Forms.Button
        Me.ChangeCentralLocation = New System.Windows.Forms.Button
        Me.CentralLocation = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lbStar = New System.Windows.Forms.Label
        Me.lbInstructions = New System.Windows.Forms.Label
        Me.ucmbFilterFormsByCategory = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.chkBalanceBroughtForward = New System.Windows.Forms.CheckBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.lblStationarySettings = New System.Windows.Forms.Label
        Me.chkSetOpeningBals = New System.Windows.Forms.CheckBox
        Me.cmdInvoices = New System.Windows.Forms.Button
        Me.lblInvOptions = New System.Windows.Forms.Label
        Me.cmdNarrMessages = New System.Windows.Forms.Button
        Me.lblNarrMessages = New System.Windows.Forms.Label
        Me.cmdRunDate = New System.Windows.Forms.Button
        Me.lblRunDate = New System.Windows.Forms.Label
        Me.cmdDefaults = New System.Windows.Forms.Button
        Me.lblCompanyDefaults = New System.Windows.Forms.Label
        Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.cmdStockCodes = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdCats = New System.Windows.Forms.Button
        Me.lblCustCats = New System.Windows.Forms.Label
        Me.cmdPSDiscCodes = New System.Windows.Forms.Button
        Me.lblPSDiscCodes = New System.Windows.Forms.Label
        Me.cmdVatCodes = New System.Windows.Forms.Button
        Me.lblVATCodes = New System.Windows.Forms.Label
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.ChangePassword2 = New BRAROZO.SME.Ledger.UI.Win.ChangePassword
        Me.ChangePassword1 = New BRAROZO.SME.Ledger.UI.Win.ChangePassword
        Me.lbDBPassword = New System.Windows.Forms.Label
        Me.lbNominalPassword = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnApply = New System.Windows.Forms.Button
        Me.UltraTabControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.LicencingPage.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.UserPreferencesPage.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.UltraTabPageControl1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.UltraTabPageControl3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.UltraTabPageControl2.SuspendLayout()
        Me.Panel5.SuspendLayout()
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LicencingPage
        '
        Me.LicencingPage.Controls.Add(Me.Panel1)
        Me.LicencingPage.Location = New System.Drawing.Point(-10000, -10000)
        Me.LicencingPage.Name = "LicencingPage"
        Me.LicencingPage.Size = New System.Drawing.Size(476, 462)
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.LicenceEntry3)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(476, 462)
        Me.Panel1.TabIndex = 1
        '
        'LicenceEntry3
        '
        Me.LicenceEntry3.AppEngin = Nothing
        Me.HelpProvider1.SetHelpKeyword(Me.LicenceEntry3, "licence_details.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.LicenceEntry3, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.LicenceEntry3, "Licence Details")
        Me.LicenceEntry3.Licence = Nothing
        Me.LicenceEntry3.Location = New System.Drawing.Point(8, 16)
        Me.LicenceEntry3.Name = "LicenceEntry3"
        Me.HelpProvider1.SetShowHelp(Me.LicenceEntry3, True)
        Me.LicenceEntry3.Size = New System.Drawing.Size(440, 392)
        Me.LicenceEntry3.TabIndex = 0
        '
        'UserPreferencesPage
        '
        Me.UserPreferencesPage.Controls.Add(Me.Panel2)
        Me.HelpProvider1.SetHelpKeyword(Me.UserPreferencesPage, "tools_options_user_preferences.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.UserPreferencesPage, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.UserPreferencesPage, "User Preferences")
        Me.UserPreferencesPage.Location = New System.Drawing.Point(1, 23)
        Me.UserPreferencesPage.Name = "UserPreferencesPage"
        Me.HelpProvider1.SetShowHelp(Me.UserPreferencesPage, True)
        Me.UserPreferencesPage.Size = New System.Drawing.Size(476, 462)
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnUpdateNow)
        Me.Panel2.Controls.Add(Me.ucbAutoUpdate)
        Me.Panel2.Controls.Add(Me.GroupBox3)
        Me.Panel2.Controls.Add(Me.txbLogFileSize)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.txbLogFileName)
        Me.Panel2.Controls.Add(Me.ucbLoggingEnabled)
        Me.Panel2.Controls.Add(Me.ucbUpgradeCentralDat)
        Me.Panel2.Controls.Add(Me.GroupBox2)
        Me.Panel2.Controls.Add(Me.ucbShowOverviewScreens)
        Me.Panel2.Controls.Add(Me.ucbSelectLastCompany)
        Me.Panel2.Controls.Add(Me.MoveCentralLocation)
        Me.Panel2.Controls.Add(Me.ChangeCentralLocation)
        Me.Panel2.Controls.Add(Me.CentralLocation)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.GroupBox1)
        Me.Panel2.Controls.Add(Me.lbStar)
        Me.Panel2.Controls.Add(Me.lbInstructions)
        Me.Panel2.Controls.Add(Me.ucmbFilterFormsByCategory)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(476, 462)
        Me.Panel2.TabIndex = 9
        '
        'btnUpdateNow
        '
        Me.btnUpdateNow.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnUpdateNow.Location = New System.Drawing.Point(385, 430)
        Me.btnUpdateNow.Name = "btnUpdateNow"
        Me.btnUpdateNow.Size = New System.Drawing.Size(65, 24)
        Me.btnUpdateNow.TabIndex = 18
        Me.btnUpdateNow.Text = "Check Now"
        '
        'ucbAutoUpdate
        '
        Me.ucbAutoUpdate.Location = New System.Drawing.Point(16, 432)
        Me.ucbAutoUpdate.Name = "ucbAutoUpdate"
        Me.ucbAutoUpdate.Size = New System.Drawing.Size(384, 20)
        Me.ucbAutoUpdate.TabIndex = 17
        Me.ucbAutoUpdate.Text = "Automatically check for a newer version of BRAROZO Bookkeeping at startup"
        '
        'GroupBox3
        '
        Me.GroupBox3.Location = New System.Drawing.Point(16, 416)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(440, 8)
        Me.GroupBox3.TabIndex = 16
        Me.GroupBox3.TabStop = False
        '
        'txbLogFileSize
        '
        Me.txbLogFileSize.Location = New System.Drawing.Point(392, 392)
        Me.txbLogFileSize.MaxLength = 3
        Me.txbLogFileSize.Name = "txbLogFileSize"
        Me.txbLogFileSize.Size = New System.Drawing.Size(56, 20)
        Me.txbLogFileSize.TabIndex = 15
        Me.txbLogFileSize.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(232, 397)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(140, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Maximum log file size (MB)"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(232, 364)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Log file name"
        '
        'txbLogFileName
        '
        Me.txbLogFileName.Location = New System.Drawing.Point(312, 360)
        Me.txbLogFileName.MaxLength = 11
        Me.txbLogFileName.Name = "txbLogFileName"
        Me.txbLogFileName.Size = New System.Drawing.Size(136, 20)
        Me.txbLogFileName.TabIndex = 12
        Me.txbLogFileName.Text = ""
        '
        'ucbLoggingEnabled
        '
        Me.ucbLoggingEnabled.Location = New System.Drawing.Point(16, 360)
        Me.ucbLoggingEnabled.Name = "ucbLoggingEnabled"
        Me.ucbLoggingEnabled.Size = New System.Drawing.Size(96, 20)
        Me.ucbLoggingEnabled.TabIndex = 11
        Me.ucbLoggingEnabled.Text = "Enable logging"
        '
        'ucbUpgradeCentralDat
        '
        Me.ucbUpgradeCentralDat.Location = New System.Drawing.Point(16, 208)
        Me.ucbUpgradeCentralDat.Name = "ucbUpgradeCentralDat"
        Me.ucbUpgradeCentralDat.Size = New System.Drawing.Size(352, 20)
        Me.ucbUpgradeCentralDat.TabIndex = 10
        Me.ucbUpgradeCentralDat.Text = "Run upgrade of central database the next time bookkeeping starts"
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(16, 344)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(440, 8)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        '
        'ucbShowOverviewScreens
        '
        Me.ucbShowOverviewScreens.Location = New System.Drawing.Point(16, 48)
        Me.ucbShowOverviewScreens.Name = "ucbShowOverviewScreens"
        Me.ucbShowOverviewScreens.Size = New System.Drawing.Size(344, 24)
        Me.ucbShowOverviewScreens.TabIndex = 1
        Me.ucbShowOverviewScreens.Text = "Show overview screens"
        '
        'ucbSelectLastCompany
        '
        Me.ucbSelectLastCompany.Location = New System.Drawing.Point(16, 16)
        Me.ucbSelectLastCompany.Name = "ucbSelectLastCompany"
        Me.ucbSelectLastCompany.Size = New System.Drawing.Size(344, 24)
        Me.ucbSelectLastCompany.TabIndex = 0
        Me.ucbSelectLastCompany.Text = "Automatically select the last company used"
        '
        'MoveCentralLocation
        '
        Me.MoveCentralLocation.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.MoveCentralLocation.Location = New System.Drawing.Point(136, 312)
        Me.MoveCentralLocation.Name = "MoveCentralLocation"
        Me.MoveCentralLocation.Size = New System.Drawing.Size(104, 24)
        Me.MoveCentralLocation.TabIndex = 8
        Me.MoveCentralLocation.Text = "Move Location"
        '
        'ChangeCentralLocation
        '
        Me.ChangeCentralLocation.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ChangeCentralLocation.Location = New System.Drawing.Point(24, 312)
        Me.ChangeCentralLocation.Name = "ChangeCentralLocation"
        Me.ChangeCentralLocation.Size = New System.Drawing.Size(104, 24)
        Me.ChangeCentralLocation.TabIndex = 8
        Me.ChangeCentralLocation.Text = "Change Location"
        '
        'CentralLocation
        '
        Me.CentralLocation.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CentralLocation.Location = New System.Drawing.Point(24, 280)
        Me.CentralLocation.Name = "CentralLocation"
        Me.CentralLocation.Size = New System.Drawing.Size(416, 24)
        Me.CentralLocation.TabIndex = 7
        '
        'Label2
        '
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(24, 256)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(416, 16)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Current Location of Central Database"
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(16, 192)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(440, 8)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        '
        'lbStar
        '
        Me.lbStar.Location = New System.Drawing.Point(16, 120)
        Me.lbStar.Name = "lbStar"
        Me.lbStar.Size = New System.Drawing.Size(16, 8)
        Me.lbStar.TabIndex = 4
        Me.lbStar.Text = "*"
        '
        'lbInstructions
        '
        Me.lbInstructions.Location = New System.Drawing.Point(32, 120)
        Me.lbInstructions.Name = "lbInstructions"
        Me.lbInstructions.Size = New System.Drawing.Size(432, 56)
        Me.lbInstructions.TabIndex = 3
        Me.lbInstructions.Text = "If you select this, only the screens/windows relating to the area you are current" & _
            "ly viewing will be visible. E.g. If you are in ""Customers"", you will only be abl" & _
            "e to see the customer screens. Reports and Invoices, however, will still be view" & _
            "able from any location"
        '
        'ucmbFilterFormsByCategory
        '
        Me.ucmbFilterFormsByCategory.Location = New System.Drawing.Point(16, 80)
        Me.ucmbFilterFormsByCategory.Name = "ucmbFilterFormsByCategory"
        Me.ucmbFilterFormsByCategory.Size = New System.Drawing.Size(344, 24)
        Me.ucmbFilterFormsByCategory.TabIndex = 2
        Me.ucmbFilterFormsByCategory.Text = "Filter screens by category *"
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.Panel3)
        Me.HelpProvider1.SetHelpKeyword(Me.UltraTabPageControl1, "tools_options_company_preference.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.UltraTabPageControl1, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.UltraTabPageControl1, "Company Preferences")
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.HelpProvider1.SetShowHelp(Me.UltraTabPageControl1, True)
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(476, 462)
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.chkBalanceBroughtForward)
        Me.Panel3.Controls.Add(Me.Button1)
        Me.Panel3.Controls.Add(Me.lblStationarySettings)
        Me.Panel3.Controls.Add(Me.chkSetOpeningBals)
        Me.Panel3.Controls.Add(Me.cmdInvoices)
        Me.Panel3.Controls.Add(Me.lblInvOptions)
        Me.Panel3.Controls.Add(Me.cmdNarrMessages)
        Me.Panel3.Controls.Add(Me.lblNarrMessages)
        Me.Panel3.Controls.Add(Me.cmdRunDate)
        Me.Panel3.Controls.Add(Me.lblRunDate)
        Me.Panel3.Controls.Add(Me.cmdDefaults)
        Me.Panel3.Controls.Add(Me.lblCompanyDefaults)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(476, 462)
        Me.Panel3.TabIndex = 13
        '
        'chkBalanceBroughtForward
        '
        Me.chkBalanceBroughtForward.Location = New System.Drawing.Point(16, 208)
        Me.chkBalanceBroughtForward.Name = "chkBalanceBroughtForward"
        Me.chkBalanceBroughtForward.Size = New System.Drawing.Size(280, 24)
        Me.chkBalanceBroughtForward.TabIndex = 13
        Me.chkBalanceBroughtForward.Text = "Nominal Ledger - Show Balance Brought Forward"
        '
        'Button1
        '
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button1.Location = New System.Drawing.Point(328, 144)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(104, 23)
        Me.Button1.TabIndex = 10
        Me.Button1.Text = "&Stationery"
        '
        'lblStationarySettings
        '
        Me.lblStationarySettings.Location = New System.Drawing.Point(16, 144)
        Me.lblStationarySettings.Name = "lblStationarySettings"
        Me.lblStationarySettings.Size = New System.Drawing.Size(208, 23)
        Me.lblStationarySettings.TabIndex = 11
        Me.lblStationarySettings.Text = "Set Stationery Settings:"
        Me.lblStationarySettings.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkSetOpeningBals
        '
        Me.chkSetOpeningBals.Location = New System.Drawing.Point(16, 176)
        Me.chkSetOpeningBals.Name = "chkSetOpeningBals"
        Me.chkSetOpeningBals.Size = New System.Drawing.Size(208, 24)
        Me.chkSetOpeningBals.TabIndex = 12
        Me.chkSetOpeningBals.Text = "Opening Balance Mode:"
        '
        'cmdInvoices
        '
        Me.cmdInvoices.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdInvoices.Location = New System.Drawing.Point(328, 112)
        Me.cmdInvoices.Name = "cmdInvoices"
        Me.cmdInvoices.Size = New System.Drawing.Size(104, 23)
        Me.cmdInvoices.TabIndex = 9
        Me.cmdInvoices.Text = "&Invoices"
        '
        'lblInvOptions
        '
        Me.lblInvOptions.Location = New System.Drawing.Point(16, 112)
        Me.lblInvOptions.Name = "lblInvOptions"
        Me.lblInvOptions.Size = New System.Drawing.Size(208, 23)
        Me.lblInvOptions.TabIndex = 8
        Me.lblInvOptions.Text = "Set Invoice Settings:"
        Me.lblInvOptions.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdNarrMessages
        '
        Me.cmdNarrMessages.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdNarrMessages.Location = New System.Drawing.Point(328, 80)
        Me.cmdNarrMessages.Name = "cmdNarrMessages"
        Me.cmdNarrMessages.Size = New System.Drawing.Size(104, 23)
        Me.cmdNarrMessages.TabIndex = 7
        Me.cmdNarrMessages.Text = "&Narratives"
        '
        'lblNarrMessages
        '
        Me.lblNarrMessages.Location = New System.Drawing.Point(16, 80)
        Me.lblNarrMessages.Name = "lblNarrMessages"
        Me.lblNarrMessages.Size = New System.Drawing.Size(208, 23)
        Me.lblNarrMessages.TabIndex = 6
        Me.lblNarrMessages.Text = "Set Narratives and Messages:"
        Me.lblNarrMessages.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdRunDate
        '
        Me.cmdRunDate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdRunDate.Location = New System.Drawing.Point(328, 48)
        Me.cmdRunDate.Name = "cmdRunDate"
        Me.cmdRunDate.Size = New System.Drawing.Size(104, 23)
        Me.cmdRunDate.TabIndex = 3
        Me.cmdRunDate.Text = "&Run Date"
        '
        'lblRunDate
        '
        Me.lblRunDate.Location = New System.Drawing.Point(16, 48)
        Me.lblRunDate.Name = "lblRunDate"
        Me.lblRunDate.Size = New System.Drawing.Size(208, 23)
        Me.lblRunDate.TabIndex = 2
        Me.lblRunDate.Text = "Set Run Date:"
        Me.lblRunDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdDefaults
        '
        Me.cmdDefaults.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdDefaults.Location = New System.Drawing.Point(328, 16)
        Me.cmdDefaults.Name = "cmdDefaults"
        Me.cmdDefaults.Size = New System.Drawing.Size(104, 23)
        Me.cmdDefaults.TabIndex = 1
        Me.cmdDefaults.Text = "&Defaults"
        '
        'lblCompanyDefaults
        '
        Me.lblCompanyDefaults.Location = New System.Drawing.Point(16, 16)
        Me.lblCompanyDefaults.Name = "lblCompanyDefaults"
        Me.lblCompanyDefaults.Size = New System.Drawing.Size(208, 23)
        Me.lblCompanyDefaults.TabIndex = 0
        Me.lblCompanyDefaults.Text = "Set Company Defaults:"
        Me.lblCompanyDefaults.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'UltraTabPageControl3
        '
        Me.UltraTabPageControl3.Controls.Add(Me.Panel4)
        Me.UltraTabPageControl3.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
        Me.UltraTabPageControl3.Size = New System.Drawing.Size(476, 462)
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.cmdStockCodes)
        Me.Panel4.Controls.Add(Me.Label1)
        Me.Panel4.Controls.Add(Me.cmdCats)
        Me.Panel4.Controls.Add(Me.lblCustCats)
        Me.Panel4.Controls.Add(Me.cmdPSDiscCodes)
        Me.Panel4.Controls.Add(Me.lblPSDiscCodes)
        Me.Panel4.Controls.Add(Me.cmdVatCodes)
        Me.Panel4.Controls.Add(Me.lblVATCodes)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(476, 462)
        Me.Panel4.TabIndex = 20
        '
        'cmdStockCodes
        '
        Me.cmdStockCodes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdStockCodes.Location = New System.Drawing.Point(328, 112)
        Me.cmdStockCodes.Name = "cmdStockCodes"
        Me.cmdStockCodes.Size = New System.Drawing.Size(104, 23)
        Me.cmdStockCodes.TabIndex = 19
        Me.cmdStockCodes.Text = "&Stock Codes"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 112)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(208, 23)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Set Stock Codes:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdCats
        '
        Me.cmdCats.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCats.Location = New System.Drawing.Point(328, 80)
        Me.cmdCats.Name = "cmdCats"
        Me.cmdCats.Size = New System.Drawing.Size(104, 23)
        Me.cmdCats.TabIndex = 17
        Me.cmdCats.Text = "&Categories"
        '
        'lblCustCats
        '
        Me.lblCustCats.Location = New System.Drawing.Point(16, 80)
        Me.lblCustCats.Name = "lblCustCats"
        Me.lblCustCats.Size = New System.Drawing.Size(208, 23)
        Me.lblCustCats.TabIndex = 16
        Me.lblCustCats.Text = "Set Contact Categories:"
        Me.lblCustCats.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdPSDiscCodes
        '
        Me.cmdPSDiscCodes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdPSDiscCodes.Location = New System.Drawing.Point(328, 48)
        Me.cmdPSDiscCodes.Name = "cmdPSDiscCodes"
        Me.cmdPSDiscCodes.Size = New System.Drawing.Size(104, 23)
        Me.cmdPSDiscCodes.TabIndex = 15
        Me.cmdPSDiscCodes.Text = "&PS Disc Codes"
        '
        'lblPSDiscCodes
        '
        Me.lblPSDiscCodes.Location = New System.Drawing.Point(16, 48)
        Me.lblPSDiscCodes.Name = "lblPSDiscCodes"
        Me.lblPSDiscCodes.Size = New System.Drawing.Size(208, 23)
        Me.lblPSDiscCodes.TabIndex = 14
        Me.lblPSDiscCodes.Text = "Set Prompt Settlement Discount Codes:"
        Me.lblPSDiscCodes.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdVatCodes
        '
        Me.cmdVatCodes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdVatCodes.Location = New System.Drawing.Point(328, 16)
        Me.cmdVatCodes.Name = "cmdVatCodes"
        Me.cmdVatCodes.Size = New System.Drawing.Size(104, 23)
        Me.cmdVatCodes.TabIndex = 13
        Me.cmdVatCodes.Text = "&VAT Codes"
        '
        'lblVATCodes
        '
        Me.lblVATCodes.Location = New System.Drawing.Point(16, 16)
        Me.lblVATCodes.Name = "lblVATCodes"
        Me.lblVATCodes.Size = New System.Drawing.Size(208, 23)
        Me.lblVATCodes.TabIndex = 12
        Me.lblVATCodes.Text = "Set VAT Codes:"
        Me.lblVATCodes.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.Panel5)
        Me.HelpProvider1.SetHelpKeyword(Me.UltraTabPageControl2, "tools_options_passwords.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.UltraTabPageControl2, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.UltraTabPageControl2, "Passwords")
        Me.UltraTabPageControl2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.HelpProvider1.SetShowHelp(Me.UltraTabPageControl2, True)
        Me.UltraTabPageControl2.Size = New System.Drawing.Size(476, 462)
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.ChangePassword2)
        Me.Panel5.Controls.Add(Me.ChangePassword1)
        Me.Panel5.Controls.Add(Me.lbDBPassword)
        Me.Panel5.Controls.Add(Me.lbNominalPassword)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(0, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(476, 462)
        Me.Panel5.TabIndex = 7
        '
        'ChangePassword2
        '
        Me.ChangePassword2.AppEngine = Nothing
        Me.ChangePassword2.ConnectionStringToCheck = Nothing
        Me.ChangePassword2.Location = New System.Drawing.Point(8, 248)
        Me.ChangePassword2.Name = "ChangePassword2"
        Me.ChangePassword2.PasswordType = PasswordType.DB
        Me.ChangePassword2.Size = New System.Drawing.Size(464, 176)
        Me.ChangePassword2.Successful = False
        Me.ChangePassword2.TabIndex = 6
        '
        'ChangePassword1
        '
        Me.ChangePassword1.AppEngine = Nothing
        Me.ChangePassword1.ConnectionStringToCheck = Nothing
        Me.ChangePassword1.Location = New System.Drawing.Point(8, 40)
        Me.ChangePassword1.Name = "ChangePassword1"
        Me.ChangePassword1.PasswordType = PasswordType.DB
        Me.ChangePassword1.Size = New System.Drawing.Size(464, 176)
        Me.ChangePassword1.Successful = False
        Me.ChangePassword1.TabIndex = 5
        '
        'lbDBPassword
        '
        Me.lbDBPassword.Location = New System.Drawing.Point(8, 224)
        Me.lbDBPassword.Name = "lbDBPassword"
        Me.lbDBPassword.Size = New System.Drawing.Size(160, 23)
        Me.lbDBPassword.TabIndex = 4
        Me.lbDBPassword.Text = "Database Password"
        '
        'lbNominalPassword
        '
        Me.lbNominalPassword.Location = New System.Drawing.Point(8, 16)
        Me.lbNominalPassword.Name = "lbNominalPassword"
        Me.lbNominalPassword.Size = New System.Drawing.Size(160, 23)
        Me.lbNominalPassword.TabIndex = 1
        Me.lbNominalPassword.Text = "Nominal Password"
        '
        'ChangePassword2
        '
        Me.ChangePassword2.AppEngine = Nothing
        Me.ChangePassword2.ConnectionStringToCheck = Nothing
        Me.ChangePassword2.Location = New System.Drawing.Point(8, 248)
        Me.ChangePassword2.Name = "ChangePassword2"
        Me.ChangePassword2.PasswordType = PasswordType.DB
        Me.ChangePassword2.Size = New System.Drawing.Size(464, 176)
        Me.ChangePassword2.Successful = False
        Me.ChangePassword2.TabIndex = 6
        '
        'ChangePassword1
        '
        Me.ChangePassword1.AppEngine = Nothing
        Me.ChangePassword1.ConnectionStringToCheck = Nothing
        Me.ChangePassword1.Location = New System.Drawing.Point(8, 40)
        Me.ChangePassword1.Name = "ChangePassword1"
        Me.ChangePassword1.PasswordType = PasswordType.DB
        Me.ChangePassword1.Size = New System.Drawing.Size(464, 176)
        Me.ChangePassword1.Successful = False
        Me.ChangePassword1.TabIndex = 5
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(120, 512)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.CausesValidation = False
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(208, 512)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        '
        'btnApply
        '
        Me.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnApply.Location = New System.Drawing.Point(296, 512)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.TabIndex = 3
        Me.btnApply.Text = "Apply"
        '
        'UltraTabControl1
        '
        Me.UltraTabControl1.BackColor = System.Drawing.Color.GhostWhite
        Me.UltraTabControl1.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.UltraTabControl1.Controls.Add(Me.LicencingPage)
        Me.UltraTabControl1.Controls.Add(Me.UserPreferencesPage)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl1)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl2)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl3)
        Me.UltraTabControl1.HotTrack = True
        Me.UltraTabControl1.Location = New System.Drawing.Point(8, 16)
        Me.UltraTabControl1.Name = "UltraTabControl1"
        Me.UltraTabControl1.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.UltraTabControl1.Size = New System.Drawing.Size(480, 488)
        Me.UltraTabControl1.TabIndex = 0
        UltraTab1.TabPage = Me.LicencingPage
        UltraTab1.Text = "Licensing"
        UltraTab1.ToolTipText = "Set or update the licence needed to use BRAROZO Financials"
        UltraTab3.TabPage = Me.UserPreferencesPage
        UltraTab3.Text = "User Preferences"
        Appearance1.BackColor = System.Drawing.Color.GhostWhite
        UltraTab2.Appearance = Appearance1
        UltraTab2.TabPage = Me.UltraTabPageControl1
        UltraTab2.Text = "Company Preferences"
        UltraTab4.TabPage = Me.UltraTabPageControl3
        UltraTab4.Text = "Company Codes"
        UltraTab5.TabPage = Me.UltraTabPageControl2
        UltraTab5.Text = "Passwords"
        Me.UltraTabControl1.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab3, UltraTab2, UltraTab4, UltraTab5})
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(476, 462)
        '
        'dlgOptions
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.GhostWhite
        Me.ClientSize = New System.Drawing.Size(496, 544)
        Me.Controls.Add(Me.UltraTabControl1)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnApply)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgOptions"
        Me.ShowInTaskbar = False
        Me.Text = "Options"
        Me.LicencingPage.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.UserPreferencesPage.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.UltraTabPageControl3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.UltraTabPageControl2.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents UltraTabControl1 As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents LicencingPage As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UserPreferencesPage As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents ucbSelectLastCompany As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents LicenceEntry1 As BRAROZO.SME.Licensing.UI.Win.LicenceEntry
    Friend WithEvents LicenceEntry2 As BRAROZO.SME.Licensing.UI.Win.LicenceEntry
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents cmdDefaults As System.Windows.Forms.Button
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents lbNominalPassword As System.Windows.Forms.Label
    Friend WithEvents ucbShowOverviewScreens As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents cmdRunDate As System.Windows.Forms.Button
    Friend WithEvents lblRunDate As System.Windows.Forms.Label
    Friend WithEvents lblCompanyDefaults As System.Windows.Forms.Label
    Friend WithEvents cmdNarrMessages As System.Windows.Forms.Button
    Friend WithEvents lblNarrMessages As System.Windows.Forms.Label
    Friend WithEvents ucmbFilterFormsByCategory As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents lbInstructions As System.Windows.Forms.Label
    Friend WithEvents lbStar As System.Windows.Forms.Label
    Friend WithEvents UltraTabPageControl3 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents cmdCats As System.Windows.Forms.Button
    Friend WithEvents lblCustCats As System.Windows.Forms.Label
    Friend WithEvents cmdPSDiscCodes As System.Windows.Forms.Button
    Friend WithEvents lblPSDiscCodes As System.Windows.Forms.Label
    Friend WithEvents cmdVatCodes As System.Windows.Forms.Button
    Friend WithEvents lblVATCodes As System.Windows.Forms.Label
    Friend WithEvents cmdInvoices As System.Windows.Forms.Button
    Friend WithEvents lblInvOptions As System.Windows.Forms.Label
    Friend WithEvents chkSetOpeningBals As System.Windows.Forms.CheckBox
    Friend WithEvents lbDBPassword As System.Windows.Forms.Label
    Friend WithEvents LicenceEntry3 As BRAROZO.SME.Licensing.UI.Win.LicenceEntry
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents cmdStockCodes As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents lblStationarySettings As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CentralLocation As System.Windows.Forms.Label
    Friend WithEvents ChangeCentralLocation As System.Windows.Forms.Button
    Friend WithEvents MoveCentralLocation As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents ChangePassword1 As BRAROZO.SME.Ledger.UI.Win.ChangePassword
    Friend WithEvents ChangePassword2 As BRAROZO.SME.Ledger.UI.Win.ChangePassword
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents chkBalanceBroughtForward As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txbLogFileName As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txbLogFileSize As System.Windows.Forms.TextBox
    Friend WithEvents ucbUpgradeCentralDat As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents ucbLoggingEnabled As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents ucbAutoUpdate As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents btnUpdateNow As System.Windows.Forms.Button

#End Region

End Class
