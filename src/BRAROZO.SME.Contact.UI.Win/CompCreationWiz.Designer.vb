Partial Class CompCreationWiz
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

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CompCreationWiz))
        Me.rbNonVatRegistered = New System.Windows.Forms.RadioButton
        Me.rbCashAcc = New System.Windows.Forms.RadioButton
        Me.rbStandVatAcc = New System.Windows.Forms.RadioButton
        Me.BookkeepingInformationPanel = New System.Windows.Forms.Panel
        Me.GroupBox1 = New BRAROZO.SME.UI.Win.ExtendedControlsVB.GroupBox
        Me.gbPeriodFormat = New BRAROZO.SME.UI.Win.ExtendedControlsVB.GroupBox
        Me.cbMonth = New System.Windows.Forms.ComboBox
        Me.Rule1 = New BRAROZO.SME.UI.Win.ExtendedControlsVB.Rule
        Me.rbAnnually = New System.Windows.Forms.RadioButton
        Me.rbLunarMonthly = New System.Windows.Forms.RadioButton
        Me.rbQuarterly = New System.Windows.Forms.RadioButton
        Me.rbMonthly = New System.Windows.Forms.RadioButton
        Me.lbPeriodEnd = New System.Windows.Forms.Label
        Me.btnAdjustPeriods = New System.Windows.Forms.Button
        Me.cbYear = New System.Windows.Forms.ComboBox
        Me.dtpPeriodEnd = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
        Me.GroupBox2 = New BRAROZO.SME.UI.Win.ExtendedControlsVB.GroupBox
        Me.rbPartnerSoleTrader = New System.Windows.Forms.RadioButton
        Me.rbLimited = New System.Windows.Forms.RadioButton
        Me.GroupBox3 = New BRAROZO.SME.UI.Win.ExtendedControlsVB.GroupBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnNextFinish = New System.Windows.Forms.Button
        Me.btnBack = New System.Windows.Forms.Button
        Me.WizControlsPanel = New System.Windows.Forms.Panel
        Me.txtCompanyCode = New System.Windows.Forms.TextBox
        Me.PasswordsAndDatabasePanel = New System.Windows.Forms.Panel
        Me.GroupBox4 = New BRAROZO.SME.UI.Win.ExtendedControlsVB.GroupBox
        Me.DatabaseWarning = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.txtPathFilename = New System.Windows.Forms.TextBox
        Me.bgDBPasswordConfirm = New BRAROZO.SME.UI.Win.ExtendedControlsVB.GroupBox
        Me.DatabasePasswordWarning = New System.Windows.Forms.PictureBox
        Me.txtDBPasswordConfirm = New System.Windows.Forms.TextBox
        Me.lbDBPasswordConfirm = New System.Windows.Forms.Label
        Me.txtDBPassword = New System.Windows.Forms.TextBox
        Me.lbDBPassword = New System.Windows.Forms.Label
        Me.gbNominalPasswords = New BRAROZO.SME.UI.Win.ExtendedControlsVB.GroupBox
        Me.NominalPasswordWarning = New System.Windows.Forms.PictureBox
        Me.txtNomPasswordConfirm = New System.Windows.Forms.TextBox
        Me.lbNomPasswordConfirm = New System.Windows.Forms.Label
        Me.txtNomPassword = New System.Windows.Forms.TextBox
        Me.lbNomPassword = New System.Windows.Forms.Label
        Me.WizardPicture = New System.Windows.Forms.PictureBox
        Me.WizardHeader1 = New WizardHeader
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.CompanyDetailsEditor1 = New BRAROZO.SME.Contact.UI.Win.CompanyDetailsEditor
        Me.BookkeepingInformationPanel.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.gbPeriodFormat.SuspendLayout()
        CType(Me.dtpPeriodEnd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.WizControlsPanel.SuspendLayout()
        Me.PasswordsAndDatabasePanel.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.bgDBPasswordConfirm.SuspendLayout()
        Me.gbNominalPasswords.SuspendLayout()
        Me.SuspendLayout()
        '
        'rbNonVatRegistered
        '
        Me.rbNonVatRegistered.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbNonVatRegistered.Location = New System.Drawing.Point(24, 72)
        Me.rbNonVatRegistered.Name = "rbNonVatRegistered"
        Me.rbNonVatRegistered.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rbNonVatRegistered.Size = New System.Drawing.Size(152, 16)
        Me.rbNonVatRegistered.TabIndex = 2
        Me.rbNonVatRegistered.Text = "Non Vat registered"
        '
        'rbCashAcc
        '
        Me.rbCashAcc.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbCashAcc.Location = New System.Drawing.Point(24, 48)
        Me.rbCashAcc.Name = "rbCashAcc"
        Me.rbCashAcc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rbCashAcc.Size = New System.Drawing.Size(152, 16)
        Me.rbCashAcc.TabIndex = 1
        Me.rbCashAcc.Text = "Cash accounting"
        '
        'rbStandVatAcc
        '
        Me.rbStandVatAcc.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbStandVatAcc.Location = New System.Drawing.Point(24, 24)
        Me.rbStandVatAcc.Name = "rbStandVatAcc"
        Me.rbStandVatAcc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rbStandVatAcc.Size = New System.Drawing.Size(152, 16)
        Me.rbStandVatAcc.TabIndex = 0
        Me.rbStandVatAcc.Text = "Standard VAT accounting"
        '
        'BookkeepingInformationPanel
        '
        Me.BookkeepingInformationPanel.Controls.Add(Me.GroupBox1)
        Me.BookkeepingInformationPanel.Controls.Add(Me.gbPeriodFormat)
        Me.BookkeepingInformationPanel.Controls.Add(Me.GroupBox2)
        Me.BookkeepingInformationPanel.Controls.Add(Me.GroupBox3)
        Me.HelpProvider1.SetHelpKeyword(Me.BookkeepingInformationPanel, "company_wizard_(bookkeeping_information).htm")
        Me.HelpProvider1.SetHelpNavigator(Me.BookkeepingInformationPanel, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.BookkeepingInformationPanel, "true")
        Me.BookkeepingInformationPanel.Location = New System.Drawing.Point(0, 384)
        Me.BookkeepingInformationPanel.Name = "BookkeepingInformationPanel"
        Me.HelpProvider1.SetShowHelp(Me.BookkeepingInformationPanel, True)
        Me.BookkeepingInformationPanel.Size = New System.Drawing.Size(736, 296)
        Me.BookkeepingInformationPanel.TabIndex = 0
        Me.BookkeepingInformationPanel.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbCashAcc)
        Me.GroupBox1.Controls.Add(Me.rbStandVatAcc)
        Me.GroupBox1.Controls.Add(Me.rbNonVatRegistered)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox1, "company_wizard_(bookkeeping_information).htm")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox1, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.GroupBox1, "true")
        Me.GroupBox1.Location = New System.Drawing.Point(376, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox1, True)
        Me.GroupBox1.Size = New System.Drawing.Size(336, 96)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.Text = "VAT Accounting Method"
        '
        'gbPeriodFormat
        '
        Me.gbPeriodFormat.Controls.Add(Me.cbMonth)
        Me.gbPeriodFormat.Controls.Add(Me.Rule1)
        Me.gbPeriodFormat.Controls.Add(Me.rbAnnually)
        Me.gbPeriodFormat.Controls.Add(Me.rbLunarMonthly)
        Me.gbPeriodFormat.Controls.Add(Me.rbQuarterly)
        Me.gbPeriodFormat.Controls.Add(Me.rbMonthly)
        Me.gbPeriodFormat.Controls.Add(Me.lbPeriodEnd)
        Me.gbPeriodFormat.Controls.Add(Me.btnAdjustPeriods)
        Me.gbPeriodFormat.Controls.Add(Me.cbYear)
        Me.gbPeriodFormat.Controls.Add(Me.dtpPeriodEnd)
        Me.HelpProvider1.SetHelpKeyword(Me.gbPeriodFormat, "company_wizard_(bookkeeping_information).htm")
        Me.HelpProvider1.SetHelpNavigator(Me.gbPeriodFormat, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.gbPeriodFormat, "true")
        Me.gbPeriodFormat.Location = New System.Drawing.Point(376, 128)
        Me.gbPeriodFormat.Name = "gbPeriodFormat"
        Me.HelpProvider1.SetShowHelp(Me.gbPeriodFormat, True)
        Me.gbPeriodFormat.Size = New System.Drawing.Size(336, 160)
        Me.gbPeriodFormat.TabIndex = 3
        Me.gbPeriodFormat.Text = "Company Period Duration"
        '
        'cbMonth
        '
        Me.cbMonth.Location = New System.Drawing.Point(184, 96)
        Me.cbMonth.Name = "cbMonth"
        Me.cbMonth.Size = New System.Drawing.Size(80, 21)
        Me.cbMonth.TabIndex = 6
        '
        'Rule1
        '
        Me.Rule1.Location = New System.Drawing.Point(8, 72)
        Me.Rule1.Name = "Rule1"
        Me.Rule1.Size = New System.Drawing.Size(320, 16)
        Me.Rule1.TabIndex = 4
        Me.Rule1.TabStop = False
        '
        'rbAnnually
        '
        Me.rbAnnually.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbAnnually.Location = New System.Drawing.Point(188, 48)
        Me.rbAnnually.Name = "rbAnnually"
        Me.rbAnnually.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rbAnnually.Size = New System.Drawing.Size(100, 16)
        Me.rbAnnually.TabIndex = 3
        Me.rbAnnually.Text = "Annually"
        '
        'rbLunarMonthly
        '
        Me.rbLunarMonthly.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbLunarMonthly.Location = New System.Drawing.Point(24, 48)
        Me.rbLunarMonthly.Name = "rbLunarMonthly"
        Me.rbLunarMonthly.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rbLunarMonthly.Size = New System.Drawing.Size(100, 16)
        Me.rbLunarMonthly.TabIndex = 2
        Me.rbLunarMonthly.Text = "4 Week periods"
        '
        'rbQuarterly
        '
        Me.rbQuarterly.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbQuarterly.Location = New System.Drawing.Point(24, 24)
        Me.rbQuarterly.Name = "rbQuarterly"
        Me.rbQuarterly.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rbQuarterly.Size = New System.Drawing.Size(100, 16)
        Me.rbQuarterly.TabIndex = 0
        Me.rbQuarterly.Text = "Quarterly"
        '
        'rbMonthly
        '
        Me.rbMonthly.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbMonthly.Location = New System.Drawing.Point(188, 24)
        Me.rbMonthly.Name = "rbMonthly"
        Me.rbMonthly.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rbMonthly.Size = New System.Drawing.Size(100, 16)
        Me.rbMonthly.TabIndex = 1
        Me.rbMonthly.Text = "Monthly"
        '
        'lbPeriodEnd
        '
        Me.lbPeriodEnd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbPeriodEnd.Location = New System.Drawing.Point(24, 96)
        Me.lbPeriodEnd.Name = "lbPeriodEnd"
        Me.lbPeriodEnd.Size = New System.Drawing.Size(120, 24)
        Me.lbPeriodEnd.TabIndex = 5
        Me.lbPeriodEnd.Text = "First period end date:"
        '
        'btnAdjustPeriods
        '
        Me.btnAdjustPeriods.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HelpProvider1.SetHelpKeyword(Me.btnAdjustPeriods, "company_adjust_periods.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.btnAdjustPeriods, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.btnAdjustPeriods, "true")
        Me.btnAdjustPeriods.Location = New System.Drawing.Point(184, 128)
        Me.btnAdjustPeriods.Name = "btnAdjustPeriods"
        Me.HelpProvider1.SetShowHelp(Me.btnAdjustPeriods, True)
        Me.btnAdjustPeriods.Size = New System.Drawing.Size(136, 23)
        Me.btnAdjustPeriods.TabIndex = 8
        Me.btnAdjustPeriods.Text = "Adjust periods..."
        '
        'cbYear
        '
        Me.cbYear.Location = New System.Drawing.Point(264, 96)
        Me.cbYear.MaxLength = 4
        Me.cbYear.Name = "cbYear"
        Me.cbYear.Size = New System.Drawing.Size(56, 21)
        Me.cbYear.TabIndex = 7
        '
        'dtpPeriodEnd
        '
        Me.dtpPeriodEnd.DateTime = New Date(2005, 1, 11, 0, 0, 0, 0)
        Me.dtpPeriodEnd.Location = New System.Drawing.Point(184, 96)
        Me.dtpPeriodEnd.Name = "dtpPeriodEnd"
        Me.dtpPeriodEnd.Size = New System.Drawing.Size(136, 21)
        Me.dtpPeriodEnd.TabIndex = 8
        Me.dtpPeriodEnd.Value = New Date(2005, 1, 11, 0, 0, 0, 0)
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rbPartnerSoleTrader)
        Me.GroupBox2.Controls.Add(Me.rbLimited)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox2, "company_wizard_(bookkeeping_information).htm")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox2, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.GroupBox2, "true")
        Me.GroupBox2.Location = New System.Drawing.Point(24, 16)
        Me.GroupBox2.Name = "GroupBox2"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox2, True)
        Me.GroupBox2.Size = New System.Drawing.Size(336, 96)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.Text = "Company Type"
        '
        'rbPartnerSoleTrader
        '
        Me.rbPartnerSoleTrader.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbPartnerSoleTrader.Location = New System.Drawing.Point(24, 48)
        Me.rbPartnerSoleTrader.Name = "rbPartnerSoleTrader"
        Me.rbPartnerSoleTrader.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rbPartnerSoleTrader.Size = New System.Drawing.Size(248, 16)
        Me.rbPartnerSoleTrader.TabIndex = 1
        Me.rbPartnerSoleTrader.Text = "Partnership/Sole trader nominal format"
        '
        'rbLimited
        '
        Me.rbLimited.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbLimited.Location = New System.Drawing.Point(24, 24)
        Me.rbLimited.Name = "rbLimited"
        Me.rbLimited.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rbLimited.Size = New System.Drawing.Size(248, 16)
        Me.rbLimited.TabIndex = 0
        Me.rbLimited.Text = "Limited company nominal format"
        '
        'GroupBox3
        '
        Me.GroupBox3.DockPadding.Bottom = 4
        Me.GroupBox3.DockPadding.Left = 24
        Me.GroupBox3.DockPadding.Right = 24
        Me.GroupBox3.DockPadding.Top = 24
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox3, "company_wizard_(bookkeeping_information).htm")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox3, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.GroupBox3, "true")
        Me.GroupBox3.Location = New System.Drawing.Point(24, 128)
        Me.GroupBox3.Name = "GroupBox3"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox3, True)
        Me.GroupBox3.Size = New System.Drawing.Size(336, 160)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.Text = "Charts of Accounts"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.Color.LightSteelBlue
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(640, 16)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(88, 24)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        '
        'btnNextFinish
        '
        Me.btnNextFinish.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNextFinish.BackColor = System.Drawing.Color.LightSteelBlue
        Me.btnNextFinish.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNextFinish.Location = New System.Drawing.Point(504, 16)
        Me.btnNextFinish.Name = "btnNextFinish"
        Me.btnNextFinish.Size = New System.Drawing.Size(88, 24)
        Me.btnNextFinish.TabIndex = 2
        Me.btnNextFinish.Text = "Next >"
        '
        'btnBack
        '
        Me.btnBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBack.BackColor = System.Drawing.Color.LightSteelBlue
        Me.btnBack.Enabled = False
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBack.Location = New System.Drawing.Point(408, 16)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(88, 24)
        Me.btnBack.TabIndex = 1
        Me.btnBack.Text = "< Back"
        '
        'WizControlsPanel
        '
        Me.WizControlsPanel.BackColor = System.Drawing.Color.LightSteelBlue
        Me.WizControlsPanel.Controls.Add(Me.btnCancel)
        Me.WizControlsPanel.Controls.Add(Me.btnNextFinish)
        Me.WizControlsPanel.Controls.Add(Me.btnBack)
        Me.WizControlsPanel.Controls.Add(Me.txtCompanyCode)
        Me.WizControlsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.WizControlsPanel.Location = New System.Drawing.Point(0, 856)
        Me.WizControlsPanel.Name = "WizControlsPanel"
        Me.WizControlsPanel.Size = New System.Drawing.Size(744, 56)
        Me.WizControlsPanel.TabIndex = 4
        '
        'txtCompanyCode
        '
        Me.txtCompanyCode.Location = New System.Drawing.Point(16, 16)
        Me.txtCompanyCode.MaxLength = 10
        Me.txtCompanyCode.Name = "txtCompanyCode"
        Me.txtCompanyCode.Size = New System.Drawing.Size(64, 20)
        Me.txtCompanyCode.TabIndex = 0
        Me.txtCompanyCode.TabStop = False
        Me.txtCompanyCode.Text = ""
        Me.txtCompanyCode.Visible = False
        '
        'PasswordsAndDatabasePanel
        '
        Me.PasswordsAndDatabasePanel.Controls.Add(Me.GroupBox4)
        Me.PasswordsAndDatabasePanel.Controls.Add(Me.bgDBPasswordConfirm)
        Me.PasswordsAndDatabasePanel.Controls.Add(Me.gbNominalPasswords)
        Me.PasswordsAndDatabasePanel.Location = New System.Drawing.Point(0, 680)
        Me.PasswordsAndDatabasePanel.Name = "PasswordsAndDatabasePanel"
        Me.PasswordsAndDatabasePanel.Size = New System.Drawing.Size(736, 176)
        Me.PasswordsAndDatabasePanel.TabIndex = 3
        Me.PasswordsAndDatabasePanel.Visible = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.DatabaseWarning)
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.Controls.Add(Me.btnBrowse)
        Me.GroupBox4.Controls.Add(Me.txtPathFilename)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox4, "company_wizard_(password_details).htm")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox4, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.GroupBox4, "true")
        Me.GroupBox4.Location = New System.Drawing.Point(24, 16)
        Me.GroupBox4.Name = "GroupBox4"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox4, True)
        Me.GroupBox4.Size = New System.Drawing.Size(688, 48)
        Me.GroupBox4.TabIndex = 0
        '
        'DatabaseWarning
        '
        Me.DatabaseWarning.Image = CType(resources.GetObject("DatabaseWarning.Image"), System.Drawing.Image)
        Me.DatabaseWarning.Location = New System.Drawing.Point(600, 16)
        Me.DatabaseWarning.Name = "DatabaseWarning"
        Me.DatabaseWarning.Size = New System.Drawing.Size(5, 20)
        Me.DatabaseWarning.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.DatabaseWarning.TabIndex = 28
        Me.DatabaseWarning.TabStop = False
        Me.DatabaseWarning.Visible = False
        '
        'Label1
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Label1, "company_wizard_(password_details).htm")
        Me.HelpProvider1.SetHelpNavigator(Me.Label1, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.Label1, "true")
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.HelpProvider1.SetShowHelp(Me.Label1, True)
        Me.Label1.Size = New System.Drawing.Size(100, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Database location:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnBrowse
        '
        Me.btnBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBrowse.Location = New System.Drawing.Point(608, 16)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(64, 24)
        Me.btnBrowse.TabIndex = 2
        Me.btnBrowse.Text = "Browse"
        '
        'txtPathFilename
        '
        Me.txtPathFilename.Location = New System.Drawing.Point(136, 16)
        Me.txtPathFilename.Name = "txtPathFilename"
        Me.txtPathFilename.Size = New System.Drawing.Size(458, 20)
        Me.txtPathFilename.TabIndex = 1
        Me.txtPathFilename.Text = ""
        '
        'bgDBPasswordConfirm
        '
        Me.bgDBPasswordConfirm.Controls.Add(Me.DatabasePasswordWarning)
        Me.bgDBPasswordConfirm.Controls.Add(Me.txtDBPasswordConfirm)
        Me.bgDBPasswordConfirm.Controls.Add(Me.lbDBPasswordConfirm)
        Me.bgDBPasswordConfirm.Controls.Add(Me.txtDBPassword)
        Me.bgDBPasswordConfirm.Controls.Add(Me.lbDBPassword)
        Me.HelpProvider1.SetHelpKeyword(Me.bgDBPasswordConfirm, "company_wizard_(password_details).htm")
        Me.HelpProvider1.SetHelpNavigator(Me.bgDBPasswordConfirm, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.bgDBPasswordConfirm, "true")
        Me.bgDBPasswordConfirm.Location = New System.Drawing.Point(376, 80)
        Me.bgDBPasswordConfirm.Name = "bgDBPasswordConfirm"
        Me.HelpProvider1.SetShowHelp(Me.bgDBPasswordConfirm, True)
        Me.bgDBPasswordConfirm.Size = New System.Drawing.Size(336, 80)
        Me.bgDBPasswordConfirm.TabIndex = 2
        Me.bgDBPasswordConfirm.Text = "Database Password"
        '
        'DatabasePasswordWarning
        '
        Me.DatabasePasswordWarning.Image = CType(resources.GetObject("DatabasePasswordWarning.Image"), System.Drawing.Image)
        Me.DatabasePasswordWarning.Location = New System.Drawing.Point(308, 48)
        Me.DatabasePasswordWarning.Name = "DatabasePasswordWarning"
        Me.DatabasePasswordWarning.Size = New System.Drawing.Size(5, 20)
        Me.DatabasePasswordWarning.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.DatabasePasswordWarning.TabIndex = 29
        Me.DatabasePasswordWarning.TabStop = False
        Me.DatabasePasswordWarning.Visible = False
        '
        'txtDBPasswordConfirm
        '
        Me.txtDBPasswordConfirm.Location = New System.Drawing.Point(136, 48)
        Me.txtDBPasswordConfirm.MaxLength = 8
        Me.txtDBPasswordConfirm.Name = "txtDBPasswordConfirm"
        Me.txtDBPasswordConfirm.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtDBPasswordConfirm.Size = New System.Drawing.Size(168, 20)
        Me.txtDBPasswordConfirm.TabIndex = 3
        Me.txtDBPasswordConfirm.Text = ""
        '
        'lbDBPasswordConfirm
        '
        Me.lbDBPasswordConfirm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbDBPasswordConfirm.Location = New System.Drawing.Point(24, 48)
        Me.lbDBPasswordConfirm.Name = "lbDBPasswordConfirm"
        Me.lbDBPasswordConfirm.Size = New System.Drawing.Size(112, 16)
        Me.lbDBPasswordConfirm.TabIndex = 2
        Me.lbDBPasswordConfirm.Text = "Confirm:"
        '
        'txtDBPassword
        '
        Me.txtDBPassword.Location = New System.Drawing.Point(136, 24)
        Me.txtDBPassword.MaxLength = 8
        Me.txtDBPassword.Name = "txtDBPassword"
        Me.txtDBPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtDBPassword.Size = New System.Drawing.Size(168, 20)
        Me.txtDBPassword.TabIndex = 1
        Me.txtDBPassword.Text = ""
        '
        'lbDBPassword
        '
        Me.lbDBPassword.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbDBPassword.Location = New System.Drawing.Point(24, 24)
        Me.lbDBPassword.Name = "lbDBPassword"
        Me.lbDBPassword.Size = New System.Drawing.Size(112, 16)
        Me.lbDBPassword.TabIndex = 0
        Me.lbDBPassword.Text = "Password:"
        '
        'gbNominalPasswords
        '
        Me.gbNominalPasswords.Controls.Add(Me.NominalPasswordWarning)
        Me.gbNominalPasswords.Controls.Add(Me.txtNomPasswordConfirm)
        Me.gbNominalPasswords.Controls.Add(Me.lbNomPasswordConfirm)
        Me.gbNominalPasswords.Controls.Add(Me.txtNomPassword)
        Me.gbNominalPasswords.Controls.Add(Me.lbNomPassword)
        Me.HelpProvider1.SetHelpKeyword(Me.gbNominalPasswords, "company_wizard_(password_details).htm")
        Me.HelpProvider1.SetHelpNavigator(Me.gbNominalPasswords, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.gbNominalPasswords, "true")
        Me.gbNominalPasswords.Location = New System.Drawing.Point(24, 80)
        Me.gbNominalPasswords.Name = "gbNominalPasswords"
        Me.HelpProvider1.SetShowHelp(Me.gbNominalPasswords, True)
        Me.gbNominalPasswords.Size = New System.Drawing.Size(336, 80)
        Me.gbNominalPasswords.TabIndex = 1
        Me.gbNominalPasswords.Text = "Nominal Password"
        '
        'NominalPasswordWarning
        '
        Me.NominalPasswordWarning.Image = CType(resources.GetObject("NominalPasswordWarning.Image"), System.Drawing.Image)
        Me.NominalPasswordWarning.Location = New System.Drawing.Point(308, 48)
        Me.NominalPasswordWarning.Name = "NominalPasswordWarning"
        Me.NominalPasswordWarning.Size = New System.Drawing.Size(5, 20)
        Me.NominalPasswordWarning.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.NominalPasswordWarning.TabIndex = 27
        Me.NominalPasswordWarning.TabStop = False
        Me.NominalPasswordWarning.Visible = False
        '
        'txtNomPasswordConfirm
        '
        Me.txtNomPasswordConfirm.Location = New System.Drawing.Point(136, 48)
        Me.txtNomPasswordConfirm.MaxLength = 8
        Me.txtNomPasswordConfirm.Name = "txtNomPasswordConfirm"
        Me.txtNomPasswordConfirm.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtNomPasswordConfirm.Size = New System.Drawing.Size(168, 20)
        Me.txtNomPasswordConfirm.TabIndex = 3
        Me.txtNomPasswordConfirm.Text = ""
        '
        'lbNomPasswordConfirm
        '
        Me.lbNomPasswordConfirm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbNomPasswordConfirm.Location = New System.Drawing.Point(24, 48)
        Me.lbNomPasswordConfirm.Name = "lbNomPasswordConfirm"
        Me.lbNomPasswordConfirm.Size = New System.Drawing.Size(112, 16)
        Me.lbNomPasswordConfirm.TabIndex = 2
        Me.lbNomPasswordConfirm.Text = "Confirm:"
        '
        'txtNomPassword
        '
        Me.txtNomPassword.Location = New System.Drawing.Point(136, 24)
        Me.txtNomPassword.MaxLength = 8
        Me.txtNomPassword.Name = "txtNomPassword"
        Me.txtNomPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtNomPassword.Size = New System.Drawing.Size(168, 20)
        Me.txtNomPassword.TabIndex = 1
        Me.txtNomPassword.Text = ""
        '
        'lbNomPassword
        '
        Me.lbNomPassword.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbNomPassword.Location = New System.Drawing.Point(24, 24)
        Me.lbNomPassword.Name = "lbNomPassword"
        Me.lbNomPassword.Size = New System.Drawing.Size(112, 16)
        Me.lbNomPassword.TabIndex = 0
        Me.lbNomPassword.Text = "Password:"
        '
        'WizardPicture
        '
        Me.WizardPicture.BackColor = System.Drawing.Color.GhostWhite
        Me.WizardPicture.Location = New System.Drawing.Point(10, 10)
        Me.WizardPicture.Name = "WizardPicture"
        Me.WizardPicture.Size = New System.Drawing.Size(40, 80)
        Me.WizardPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.WizardPicture.TabIndex = 0
        Me.WizardPicture.TabStop = False
        '
        'WizardHeader1
        '
        Me.WizardHeader1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.WizardHeader1.Dock = System.Windows.Forms.DockStyle.Top
        Me.WizardHeader1.DockPadding.Bottom = 16
        Me.WizardHeader1.DockPadding.Left = 8
        Me.WizardHeader1.DockPadding.Right = 8
        Me.WizardHeader1.DockPadding.Top = 16
        Me.WizardHeader1.Image = Nothing
        Me.WizardHeader1.Location = New System.Drawing.Point(0, 0)
        Me.WizardHeader1.Name = "WizardHeader1"
        Me.WizardHeader1.Size = New System.Drawing.Size(744, 120)
        Me.WizardHeader1.Step = 1
        Me.WizardHeader1.TabIndex = 0
        Me.WizardHeader1.TabStop = False
        Me.WizardHeader1.Text = "Enter the new company details below, only the company name is required at this po" & _
        "int:"
        Me.WizardHeader1.Title = "Company Details"
        '
        'CompanyDetailsEditor1
        '
        Me.CompanyDetailsEditor1.DockPadding.All = 16
        Me.CompanyDetailsEditor1.Location = New System.Drawing.Point(16, 128)
        Me.CompanyDetailsEditor1.Name = "CompanyDetailsEditor1"
        Me.CompanyDetailsEditor1.SingleLicence = False
        Me.CompanyDetailsEditor1.Size = New System.Drawing.Size(712, 256)
        Me.CompanyDetailsEditor1.TabIndex = 1
        '
        'CompCreationWiz
        '
        Me.Controls.Add(Me.CompanyDetailsEditor1)
        Me.Controls.Add(Me.WizardHeader1)
        Me.Controls.Add(Me.WizControlsPanel)
        Me.Controls.Add(Me.BookkeepingInformationPanel)
        Me.Controls.Add(Me.PasswordsAndDatabasePanel)
        Me.HelpProvider1.SetHelpKeyword(Me, "company_wizard_(bookkeeping_information).htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me, "true")
        Me.Name = "CompCreationWiz"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(744, 912)
        Me.BookkeepingInformationPanel.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.gbPeriodFormat.ResumeLayout(False)
        CType(Me.dtpPeriodEnd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.WizControlsPanel.ResumeLayout(False)
        Me.PasswordsAndDatabasePanel.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.bgDBPasswordConfirm.ResumeLayout(False)
        Me.gbNominalPasswords.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox2 As BRAROZO.SME.UI.Win.ExtendedControlsVB.GroupBox
    Friend WithEvents rbPartnerSoleTrader As System.Windows.Forms.RadioButton
    Friend WithEvents rbLimited As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As BRAROZO.SME.UI.Win.ExtendedControlsVB.GroupBox
    Friend WithEvents rbCashAcc As System.Windows.Forms.RadioButton
    Friend WithEvents rbStandVatAcc As System.Windows.Forms.RadioButton
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnNextFinish As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents WizControlsPanel As System.Windows.Forms.Panel
    Friend WithEvents txtCompanyCode As System.Windows.Forms.TextBox
    Friend WithEvents lbPeriodEnd As System.Windows.Forms.Label
    Friend WithEvents gbPeriodFormat As BRAROZO.SME.UI.Win.ExtendedControlsVB.GroupBox
    Friend WithEvents rbAnnually As System.Windows.Forms.RadioButton
    Friend WithEvents txtNomPasswordConfirm As System.Windows.Forms.TextBox
    Friend WithEvents rbLunarMonthly As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As BRAROZO.SME.UI.Win.ExtendedControlsVB.GroupBox
    Friend WithEvents rbQuarterly As System.Windows.Forms.RadioButton
    Friend WithEvents ChartsList1 As BRAROZO.SME.UI.Win.ChartsList
    Friend WithEvents rbMonthly As System.Windows.Forms.RadioButton
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents txtPathFilename As System.Windows.Forms.TextBox
    Friend WithEvents bgDBPasswordConfirm As BRAROZO.SME.UI.Win.ExtendedControlsVB.GroupBox
    Friend WithEvents txtDBPasswordConfirm As System.Windows.Forms.TextBox
    Friend WithEvents lbDBPasswordConfirm As System.Windows.Forms.Label
    Friend WithEvents txtDBPassword As System.Windows.Forms.TextBox
    Friend WithEvents gbNominalPasswords As BRAROZO.SME.UI.Win.ExtendedControlsVB.GroupBox
    Friend WithEvents lbDBPassword As System.Windows.Forms.Label
    Friend WithEvents lbNomPasswordConfirm As System.Windows.Forms.Label
    Friend WithEvents txtNomPassword As System.Windows.Forms.TextBox
    Friend WithEvents lbNomPassword As System.Windows.Forms.Label
    Friend WithEvents dtpPeriodEnd As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Friend WithEvents btnAdjustPeriods As System.Windows.Forms.Button
    Friend WithEvents rbNonVatRegistered As System.Windows.Forms.RadioButton
    Friend WithEvents WizardPicture As System.Windows.Forms.PictureBox
    Friend WithEvents WizardHeader1 As BRAROZO.SME.Contact.UI.Win.WizardHeader
    Friend WithEvents Rule1 As BRAROZO.SME.UI.Win.ExtendedControlsVB.Rule
    Friend WithEvents BookkeepingInformationPanel As System.Windows.Forms.Panel
    Friend WithEvents PasswordsAndDatabasePanel As System.Windows.Forms.Panel
    Friend WithEvents cbMonth As System.Windows.Forms.ComboBox
    Friend WithEvents cbYear As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox4 As BRAROZO.SME.UI.Win.ExtendedControlsVB.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents NominalPasswordWarning As System.Windows.Forms.PictureBox
    Friend WithEvents DatabasePasswordWarning As System.Windows.Forms.PictureBox
    Friend WithEvents DatabaseWarning As System.Windows.Forms.PictureBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents CompanyDetailsEditor1 As BRAROZO.SME.Contact.UI.Win.CompanyDetailsEditor

End Class
