Imports System.Resources

Partial Class ReportOptions
	Inherits System.Windows.Forms.Form

    Friend WithEvents ControlPanel As System.Windows.Forms.Panel
    Friend WithEvents ControlRule As BRAROZO.SME.UI.Win.ExtendedControlsVB.Rule
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents OK As System.Windows.Forms.Button
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents DesignerTabs As System.Windows.Forms.TabControl
    Friend WithEvents DesignerGeneralTab As System.Windows.Forms.TabPage
    Friend WithEvents GeneralPanel As System.Windows.Forms.Panel
    Friend WithEvents IncludeBankReceiptsAndPayments As System.Windows.Forms.CheckBox
    Friend WithEvents DateFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PeriodFrom As BRAROZO.SME.Reports.UI.Win.PeriodComboBox
    Friend WithEvents PeriodTo As BRAROZO.SME.Reports.UI.Win.PeriodComboBox
    Friend WithEvents ListImages As System.Windows.Forms.ImageList
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents OptionList As System.Windows.Forms.ListView
    Friend WithEvents DesignerTransactionTab As System.Windows.Forms.TabPage
    Friend WithEvents SelectAllBanks As System.Windows.Forms.CheckBox
    Friend WithEvents PrintSelectedBanks As System.Windows.Forms.RadioButton
    Friend WithEvents PrintAllBanks As System.Windows.Forms.RadioButton
    Friend WithEvents DesignerBankTab As System.Windows.Forms.TabPage
    Friend WithEvents FindContactButton As System.Windows.Forms.Button
    Friend WithEvents SelectAllContacts As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PrintSelectedContacts As System.Windows.Forms.RadioButton
    Friend WithEvents TransactionPanel As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents DesignerContactTab As System.Windows.Forms.TabPage
    Friend WithEvents PrintAllContacts As System.Windows.Forms.RadioButton
    Friend WithEvents ContactPanel As System.Windows.Forms.Panel
    Friend WithEvents ReceiptsAndPaymentsRule As BRAROZO.SME.UI.Win.ExtendedControlsVB.Rule
    Friend WithEvents TransactionRangeRule As BRAROZO.SME.UI.Win.ExtendedControlsVB.Rule
    Friend WithEvents CustomerBalanceHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents ContactNameHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents ContactCodeHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents FindContact As System.Windows.Forms.TextBox
    Friend WithEvents ContactList As System.Windows.Forms.ListView
    Friend WithEvents ContactsRule As BRAROZO.SME.UI.Win.ExtendedControlsVB.Rule
    Friend WithEvents DateRangeRule As BRAROZO.SME.UI.Win.ExtendedControlsVB.Rule
    Friend WithEvents DateRangePanel As System.Windows.Forms.Panel
    Friend WithEvents PeriodRangeRule As BRAROZO.SME.UI.Win.ExtendedControlsVB.Rule
    Friend WithEvents PeriodRangePanel As System.Windows.Forms.Panel
    Friend WithEvents TransactionRangePanel As System.Windows.Forms.Panel

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private components As System.ComponentModel.IContainer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As ResourceManager = New ResourceManager(GetType(ReportOptions))
        Me.OptionList = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ListImages = New System.Windows.Forms.ImageList(Me.components)
        Me.ControlPanel = New System.Windows.Forms.Panel
        Me.OK = New System.Windows.Forms.Button
        Me.Cancel = New System.Windows.Forms.Button
        Me.ControlRule = New BRAROZO.SME.UI.Win.ExtendedControlsVB.Rule
        Me.ContentPanel = New System.Windows.Forms.Panel
        Me.DesignerTabs = New System.Windows.Forms.TabControl
        Me.DesignerGeneralTab = New System.Windows.Forms.TabPage
        Me.GeneralPanel = New System.Windows.Forms.Panel
        Me.IncludeBankReceiptsAndPayments = New System.Windows.Forms.CheckBox
        Me.ReceiptsAndPaymentsRule = New BRAROZO.SME.UI.Win.ExtendedControlsVB.Rule
        Me.DesignerTransactionTab = New System.Windows.Forms.TabPage
        Me.TransactionPanel = New System.Windows.Forms.Panel
        Me.DateRangePanel = New System.Windows.Forms.Panel
        Me.DateRangeRule = New BRAROZO.SME.UI.Win.ExtendedControlsVB.Rule
        Me.DateFrom = New System.Windows.Forms.DateTimePicker
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.DateTo = New System.Windows.Forms.DateTimePicker
        Me.PeriodRangePanel = New System.Windows.Forms.Panel
        Me.PeriodRangeRule = New BRAROZO.SME.UI.Win.ExtendedControlsVB.Rule
        Me.PeriodTo = New BRAROZO.SME.Reports.UI.Win.PeriodComboBox
        Me.PeriodFrom = New BRAROZO.SME.Reports.UI.Win.PeriodComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.TransactionRangePanel = New System.Windows.Forms.Panel
        Me.TransactionRangeRule = New BRAROZO.SME.UI.Win.ExtendedControlsVB.Rule
        Me.PeriodRange = New System.Windows.Forms.RadioButton
        Me.DateRange = New System.Windows.Forms.RadioButton
        Me.CurrentPeriod = New System.Windows.Forms.RadioButton
        Me.AllTransactions = New System.Windows.Forms.RadioButton
        Me.DesignerContactTab = New System.Windows.Forms.TabPage
        Me.ContactPanel = New System.Windows.Forms.Panel
        Me.PrintAllContacts = New System.Windows.Forms.RadioButton
        Me.PrintSelectedContacts = New System.Windows.Forms.RadioButton
        Me.SelectAllContacts = New System.Windows.Forms.CheckBox
        Me.FindContactButton = New System.Windows.Forms.Button
        Me.FindContact = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.ContactList = New System.Windows.Forms.ListView
        Me.ContactCodeHeader = New System.Windows.Forms.ColumnHeader
        Me.ContactNameHeader = New System.Windows.Forms.ColumnHeader
        Me.CustomerBalanceHeader = New System.Windows.Forms.ColumnHeader
        Me.ContactsRule = New BRAROZO.SME.UI.Win.ExtendedControlsVB.Rule
        Me.DesignerBankTab = New System.Windows.Forms.TabPage
        Me.BankPanel = New System.Windows.Forms.Panel
        Me.PrintAllBanks = New System.Windows.Forms.RadioButton
        Me.PrintSelectedBanks = New System.Windows.Forms.RadioButton
        Me.SelectAllBanks = New System.Windows.Forms.CheckBox
        Me.BankList = New System.Windows.Forms.ListView
        Me.BanksNominalHeader = New System.Windows.Forms.ColumnHeader
        Me.BanksAccountNumber = New System.Windows.Forms.ColumnHeader
        Me.BankSortCodeHeader = New System.Windows.Forms.ColumnHeader
        Me.BanksBankanceHeader = New System.Windows.Forms.ColumnHeader
        Me.SelectBanksRule = New BRAROZO.SME.UI.Win.ExtendedControlsVB.Rule
        Me.ControlPanel.SuspendLayout()
        Me.ContentPanel.SuspendLayout()
        Me.DesignerTabs.SuspendLayout()
        Me.DesignerGeneralTab.SuspendLayout()
        Me.GeneralPanel.SuspendLayout()
        Me.DesignerTransactionTab.SuspendLayout()
        Me.TransactionPanel.SuspendLayout()
        Me.DateRangePanel.SuspendLayout()
        Me.PeriodRangePanel.SuspendLayout()
        Me.TransactionRangePanel.SuspendLayout()
        Me.DesignerContactTab.SuspendLayout()
        Me.ContactPanel.SuspendLayout()
        Me.DesignerBankTab.SuspendLayout()
        Me.BankPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'OptionList
        '
        Me.OptionList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.OptionList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.OptionList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.OptionList.Location = New System.Drawing.Point(8, 8)
        Me.OptionList.MultiSelect = False
        Me.OptionList.Name = "OptionList"
        Me.OptionList.Size = New System.Drawing.Size(144, 352)
        Me.OptionList.SmallImageList = Me.ListImages
        Me.OptionList.TabIndex = 0
        Me.OptionList.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Width = 140
        '
        'ListImages
        '
        Me.ListImages.ImageSize = New System.Drawing.Size(16, 16)
        Me.ListImages.ImageStream = CType(resources.GetObject("ListImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ListImages.TransparentColor = System.Drawing.Color.Transparent
        '
        'ControlPanel
        '
        Me.ControlPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ControlPanel.Controls.Add(Me.OK)
        Me.ControlPanel.Controls.Add(Me.Cancel)
        Me.ControlPanel.Controls.Add(Me.ControlRule)
        Me.ControlPanel.Location = New System.Drawing.Point(8, 368)
        Me.ControlPanel.Name = "ControlPanel"
        Me.ControlPanel.Size = New System.Drawing.Size(664, 40)
        Me.ControlPanel.TabIndex = 1
        '
        'OK
        '
        Me.OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OK.Location = New System.Drawing.Point(504, 16)
        Me.OK.Name = "OK"
        Me.OK.TabIndex = 2
        Me.OK.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(588, 16)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.TabIndex = 1
        Me.Cancel.Text = "Cancel"
        '
        'ControlRule
        '
        Me.ControlRule.Dock = System.Windows.Forms.DockStyle.Top
        Me.ControlRule.Location = New System.Drawing.Point(0, 0)
        Me.ControlRule.Name = "ControlRule"
        Me.ControlRule.Size = New System.Drawing.Size(664, 4)
        Me.ControlRule.TabIndex = 0
        '
        'ContentPanel
        '
        Me.ContentPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ContentPanel.Controls.Add(Me.DesignerTabs)
        Me.ContentPanel.Location = New System.Drawing.Point(160, 8)
        Me.ContentPanel.Name = "ContentPanel"
        Me.ContentPanel.Size = New System.Drawing.Size(512, 352)
        Me.ContentPanel.TabIndex = 2
        '
        'DesignerTabs
        '
        Me.DesignerTabs.Controls.Add(Me.DesignerGeneralTab)
        Me.DesignerTabs.Controls.Add(Me.DesignerTransactionTab)
        Me.DesignerTabs.Controls.Add(Me.DesignerContactTab)
        Me.DesignerTabs.Controls.Add(Me.DesignerBankTab)
        Me.DesignerTabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DesignerTabs.Location = New System.Drawing.Point(0, 0)
        Me.DesignerTabs.Name = "DesignerTabs"
        Me.DesignerTabs.SelectedIndex = 0
        Me.DesignerTabs.Size = New System.Drawing.Size(512, 352)
        Me.DesignerTabs.TabIndex = 0
        '
        'DesignerGeneralTab
        '
        Me.DesignerGeneralTab.Controls.Add(Me.GeneralPanel)
        Me.DesignerGeneralTab.Location = New System.Drawing.Point(4, 22)
        Me.DesignerGeneralTab.Name = "DesignerGeneralTab"
        Me.DesignerGeneralTab.Size = New System.Drawing.Size(504, 326)
        Me.DesignerGeneralTab.TabIndex = 1
        Me.DesignerGeneralTab.Text = "General"
        '
        'GeneralPanel
        '
        Me.GeneralPanel.Controls.Add(Me.IncludeBankReceiptsAndPayments)
        Me.GeneralPanel.Controls.Add(Me.ReceiptsAndPaymentsRule)
        Me.GeneralPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GeneralPanel.Location = New System.Drawing.Point(0, 0)
        Me.GeneralPanel.Name = "GeneralPanel"
        Me.GeneralPanel.Size = New System.Drawing.Size(504, 326)
        Me.GeneralPanel.TabIndex = 0
        '
        'IncludeBankReceiptsAndPayments
        '
        Me.IncludeBankReceiptsAndPayments.Location = New System.Drawing.Point(8, 16)
        Me.IncludeBankReceiptsAndPayments.Name = "IncludeBankReceiptsAndPayments"
        Me.IncludeBankReceiptsAndPayments.Size = New System.Drawing.Size(384, 40)
        Me.IncludeBankReceiptsAndPayments.TabIndex = 0
        Me.IncludeBankReceiptsAndPayments.Text = "Include bank recepits and payments"
        '
        'ReceiptsAndPaymentsRule
        '
        Me.ReceiptsAndPaymentsRule.Dock = System.Windows.Forms.DockStyle.Top
        Me.ReceiptsAndPaymentsRule.Location = New System.Drawing.Point(0, 0)
        Me.ReceiptsAndPaymentsRule.Name = "ReceiptsAndPaymentsRule"
        Me.ReceiptsAndPaymentsRule.Size = New System.Drawing.Size(504, 16)
        Me.ReceiptsAndPaymentsRule.TabIndex = 1
        Me.ReceiptsAndPaymentsRule.Text = "Receipts and Payments"
        '
        'DesignerTransactionTab
        '
        Me.DesignerTransactionTab.Controls.Add(Me.TransactionPanel)
        Me.DesignerTransactionTab.Location = New System.Drawing.Point(4, 22)
        Me.DesignerTransactionTab.Name = "DesignerTransactionTab"
        Me.DesignerTransactionTab.Size = New System.Drawing.Size(504, 326)
        Me.DesignerTransactionTab.TabIndex = 0
        Me.DesignerTransactionTab.Text = "Transactions"
        '
        'TransactionPanel
        '
        Me.TransactionPanel.Controls.Add(Me.DateRangePanel)
        Me.TransactionPanel.Controls.Add(Me.PeriodRangePanel)
        Me.TransactionPanel.Controls.Add(Me.TransactionRangePanel)
        Me.TransactionPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TransactionPanel.Location = New System.Drawing.Point(0, 0)
        Me.TransactionPanel.Name = "TransactionPanel"
        Me.TransactionPanel.Size = New System.Drawing.Size(504, 326)
        Me.TransactionPanel.TabIndex = 0
        '
        'DateRangePanel
        '
        Me.DateRangePanel.Controls.Add(Me.DateRangeRule)
        Me.DateRangePanel.Controls.Add(Me.DateFrom)
        Me.DateRangePanel.Controls.Add(Me.Label1)
        Me.DateRangePanel.Controls.Add(Me.Label2)
        Me.DateRangePanel.Controls.Add(Me.DateTo)
        Me.DateRangePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DateRangePanel.Location = New System.Drawing.Point(0, 136)
        Me.DateRangePanel.Name = "DateRangePanel"
        Me.DateRangePanel.Size = New System.Drawing.Size(504, 58)
        Me.DateRangePanel.TabIndex = 9
        Me.DateRangePanel.Visible = False
        '
        'DateRangeRule
        '
        Me.DateRangeRule.Dock = System.Windows.Forms.DockStyle.Top
        Me.DateRangeRule.Location = New System.Drawing.Point(0, 0)
        Me.DateRangeRule.Name = "DateRangeRule"
        Me.DateRangeRule.Size = New System.Drawing.Size(504, 16)
        Me.DateRangeRule.TabIndex = 6
        Me.DateRangeRule.Text = "Date Range"
        '
        'DateFrom
        '
        Me.DateFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DateFrom.Location = New System.Drawing.Point(80, 24)
        Me.DateFrom.Name = "DateFrom"
        Me.DateFrom.Size = New System.Drawing.Size(88, 20)
        Me.DateFrom.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "From:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(200, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 20)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "To:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DateTo
        '
        Me.DateTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DateTo.Location = New System.Drawing.Point(272, 24)
        Me.DateTo.Name = "DateTo"
        Me.DateTo.Size = New System.Drawing.Size(88, 20)
        Me.DateTo.TabIndex = 3
        '
        'PeriodRangePanel
        '
        Me.PeriodRangePanel.Controls.Add(Me.PeriodRangeRule)
        Me.PeriodRangePanel.Controls.Add(Me.PeriodTo)
        Me.PeriodRangePanel.Controls.Add(Me.PeriodFrom)
        Me.PeriodRangePanel.Controls.Add(Me.Label3)
        Me.PeriodRangePanel.Controls.Add(Me.Label4)
        Me.PeriodRangePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.PeriodRangePanel.Location = New System.Drawing.Point(0, 78)
        Me.PeriodRangePanel.Name = "PeriodRangePanel"
        Me.PeriodRangePanel.Size = New System.Drawing.Size(504, 58)
        Me.PeriodRangePanel.TabIndex = 8
        Me.PeriodRangePanel.Visible = False
        '
        'PeriodRangeRule
        '
        Me.PeriodRangeRule.Dock = System.Windows.Forms.DockStyle.Top
        Me.PeriodRangeRule.Location = New System.Drawing.Point(0, 0)
        Me.PeriodRangeRule.Name = "PeriodRangeRule"
        Me.PeriodRangeRule.Size = New System.Drawing.Size(504, 16)
        Me.PeriodRangeRule.TabIndex = 6
        Me.PeriodRangeRule.Text = "Period Range"
        '
        'PeriodTo
        '
        Me.PeriodTo.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.PeriodTo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PeriodTo.DropDownWidth = 161
        Me.PeriodTo.Location = New System.Drawing.Point(272, 24)
        Me.PeriodTo.Name = "PeriodTo"
        Me.PeriodTo.Size = New System.Drawing.Size(88, 21)
        Me.PeriodTo.TabIndex = 4
        '
        'PeriodFrom
        '
        Me.PeriodFrom.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.PeriodFrom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PeriodFrom.DropDownWidth = 161
        Me.PeriodFrom.Location = New System.Drawing.Point(80, 24)
        Me.PeriodFrom.Name = "PeriodFrom"
        Me.PeriodFrom.Size = New System.Drawing.Size(88, 21)
        Me.PeriodFrom.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 20)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "From:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(200, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 20)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "To:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TransactionRangePanel
        '
        Me.TransactionRangePanel.Controls.Add(Me.TransactionRangeRule)
        Me.TransactionRangePanel.Controls.Add(Me.PeriodRange)
        Me.TransactionRangePanel.Controls.Add(Me.DateRange)
        Me.TransactionRangePanel.Controls.Add(Me.CurrentPeriod)
        Me.TransactionRangePanel.Controls.Add(Me.AllTransactions)
        Me.TransactionRangePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TransactionRangePanel.Location = New System.Drawing.Point(0, 0)
        Me.TransactionRangePanel.Name = "TransactionRangePanel"
        Me.TransactionRangePanel.Size = New System.Drawing.Size(504, 78)
        Me.TransactionRangePanel.TabIndex = 7
        '
        'TransactionRangeRule
        '
        Me.TransactionRangeRule.Dock = System.Windows.Forms.DockStyle.Top
        Me.TransactionRangeRule.Location = New System.Drawing.Point(0, 0)
        Me.TransactionRangeRule.Name = "TransactionRangeRule"
        Me.TransactionRangeRule.Size = New System.Drawing.Size(504, 16)
        Me.TransactionRangeRule.TabIndex = 6
        Me.TransactionRangeRule.Text = "Transaction Range"
        '
        'PeriodRange
        '
        Me.PeriodRange.Location = New System.Drawing.Point(168, 48)
        Me.PeriodRange.Name = "PeriodRange"
        Me.PeriodRange.TabIndex = 3
        Me.PeriodRange.Text = "Period range"
        '
        'DateRange
        '
        Me.DateRange.Location = New System.Drawing.Point(168, 24)
        Me.DateRange.Name = "DateRange"
        Me.DateRange.TabIndex = 2
        Me.DateRange.Text = "Date range"
        '
        'CurrentPeriod
        '
        Me.CurrentPeriod.Location = New System.Drawing.Point(8, 48)
        Me.CurrentPeriod.Name = "CurrentPeriod"
        Me.CurrentPeriod.TabIndex = 1
        Me.CurrentPeriod.Text = "Current period"
        '
        'AllTransactions
        '
        Me.AllTransactions.Checked = True
        Me.AllTransactions.Location = New System.Drawing.Point(8, 24)
        Me.AllTransactions.Name = "AllTransactions"
        Me.AllTransactions.TabIndex = 0
        Me.AllTransactions.TabStop = True
        Me.AllTransactions.Text = "All transactions"
        '
        'DesignerContactTab
        '
        Me.DesignerContactTab.Controls.Add(Me.ContactPanel)
        Me.DesignerContactTab.Location = New System.Drawing.Point(4, 22)
        Me.DesignerContactTab.Name = "DesignerContactTab"
        Me.DesignerContactTab.Size = New System.Drawing.Size(504, 326)
        Me.DesignerContactTab.TabIndex = 2
        Me.DesignerContactTab.Text = "Contacts"
        '
        'ContactPanel
        '
        Me.ContactPanel.Controls.Add(Me.PrintAllContacts)
        Me.ContactPanel.Controls.Add(Me.PrintSelectedContacts)
        Me.ContactPanel.Controls.Add(Me.SelectAllContacts)
        Me.ContactPanel.Controls.Add(Me.FindContactButton)
        Me.ContactPanel.Controls.Add(Me.FindContact)
        Me.ContactPanel.Controls.Add(Me.Label5)
        Me.ContactPanel.Controls.Add(Me.ContactList)
        Me.ContactPanel.Controls.Add(Me.ContactsRule)
        Me.ContactPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContactPanel.Location = New System.Drawing.Point(0, 0)
        Me.ContactPanel.Name = "ContactPanel"
        Me.ContactPanel.Size = New System.Drawing.Size(504, 326)
        Me.ContactPanel.TabIndex = 0
        '
        'PrintAllContacts
        '
        Me.PrintAllContacts.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrintAllContacts.Checked = True
        Me.PrintAllContacts.Location = New System.Drawing.Point(304, 296)
        Me.PrintAllContacts.Name = "PrintAllContacts"
        Me.PrintAllContacts.Size = New System.Drawing.Size(92, 16)
        Me.PrintAllContacts.TabIndex = 17
        Me.PrintAllContacts.TabStop = True
        Me.PrintAllContacts.Text = "Print all"
        '
        'PrintSelectedContacts
        '
        Me.PrintSelectedContacts.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrintSelectedContacts.Location = New System.Drawing.Point(410, 296)
        Me.PrintSelectedContacts.Name = "PrintSelectedContacts"
        Me.PrintSelectedContacts.Size = New System.Drawing.Size(92, 16)
        Me.PrintSelectedContacts.TabIndex = 16
        Me.PrintSelectedContacts.Text = "Print selected"
        '
        'SelectAllContacts
        '
        Me.SelectAllContacts.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.SelectAllContacts.Location = New System.Drawing.Point(8, 296)
        Me.SelectAllContacts.Name = "SelectAllContacts"
        Me.SelectAllContacts.Size = New System.Drawing.Size(120, 16)
        Me.SelectAllContacts.TabIndex = 15
        Me.SelectAllContacts.Text = "Select all"
        '
        'FindContactButton
        '
        Me.FindContactButton.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.FindContactButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FindContactButton.Location = New System.Drawing.Point(424, 24)
        Me.FindContactButton.Name = "FindContactButton"
        Me.FindContactButton.TabIndex = 14
        Me.FindContactButton.Text = "Find First"
        '
        'FindContact
        '
        Me.FindContact.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FindContact.Location = New System.Drawing.Point(112, 24)
        Me.FindContact.Name = "FindContact"
        Me.FindContact.Size = New System.Drawing.Size(304, 20)
        Me.FindContact.TabIndex = 13
        Me.FindContact.Text = ""
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 20)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Find contact:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ContactList
        '
        Me.ContactList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ContactList.CheckBoxes = True
        Me.ContactList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ContactCodeHeader, Me.ContactNameHeader, Me.CustomerBalanceHeader})
        Me.ContactList.FullRowSelect = True
        Me.ContactList.HideSelection = False
        Me.ContactList.Location = New System.Drawing.Point(8, 56)
        Me.ContactList.MultiSelect = False
        Me.ContactList.Name = "ContactList"
        Me.ContactList.Size = New System.Drawing.Size(488, 232)
        Me.ContactList.TabIndex = 8
        Me.ContactList.View = System.Windows.Forms.View.Details
        '
        'ContactCodeHeader
        '
        Me.ContactCodeHeader.Text = "Code"
        Me.ContactCodeHeader.Width = 100
        '
        'ContactNameHeader
        '
        Me.ContactNameHeader.Text = "Name"
        Me.ContactNameHeader.Width = 260
        '
        'CustomerBalanceHeader
        '
        Me.CustomerBalanceHeader.Text = "Balance"
        Me.CustomerBalanceHeader.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.CustomerBalanceHeader.Width = 100
        '
        'ContactsRule
        '
        Me.ContactsRule.Dock = System.Windows.Forms.DockStyle.Top
        Me.ContactsRule.Location = New System.Drawing.Point(0, 0)
        Me.ContactsRule.Name = "ContactsRule"
        Me.ContactsRule.Size = New System.Drawing.Size(504, 16)
        Me.ContactsRule.TabIndex = 7
        Me.ContactsRule.Text = "Select Contacts"
        '
        'DesignerBankTab
        '
        Me.DesignerBankTab.Controls.Add(Me.BankPanel)
        Me.DesignerBankTab.Location = New System.Drawing.Point(4, 22)
        Me.DesignerBankTab.Name = "DesignerBankTab"
        Me.DesignerBankTab.Size = New System.Drawing.Size(504, 326)
        Me.DesignerBankTab.TabIndex = 3
        Me.DesignerBankTab.Text = "Banks"
        '
        'BankPanel
        '
        Me.BankPanel.Controls.Add(Me.PrintAllBanks)
        Me.BankPanel.Controls.Add(Me.PrintSelectedBanks)
        Me.BankPanel.Controls.Add(Me.SelectAllBanks)
        Me.BankPanel.Controls.Add(Me.BankList)
        Me.BankPanel.Controls.Add(Me.SelectBanksRule)
        Me.BankPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BankPanel.Location = New System.Drawing.Point(0, 0)
        Me.BankPanel.Name = "BankPanel"
        Me.BankPanel.Size = New System.Drawing.Size(504, 326)
        Me.BankPanel.TabIndex = 1
        '
        'PrintAllBanks
        '
        Me.PrintAllBanks.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrintAllBanks.Checked = True
        Me.PrintAllBanks.Location = New System.Drawing.Point(304, 296)
        Me.PrintAllBanks.Name = "PrintAllBanks"
        Me.PrintAllBanks.Size = New System.Drawing.Size(92, 16)
        Me.PrintAllBanks.TabIndex = 17
        Me.PrintAllBanks.TabStop = True
        Me.PrintAllBanks.Text = "Print all"
        '
        'PrintSelectedBanks
        '
        Me.PrintSelectedBanks.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrintSelectedBanks.Location = New System.Drawing.Point(410, 296)
        Me.PrintSelectedBanks.Name = "PrintSelectedBanks"
        Me.PrintSelectedBanks.Size = New System.Drawing.Size(92, 16)
        Me.PrintSelectedBanks.TabIndex = 16
        Me.PrintSelectedBanks.Text = "Print selected"
        '
        'SelectAllBanks
        '
        Me.SelectAllBanks.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.SelectAllBanks.Location = New System.Drawing.Point(8, 296)
        Me.SelectAllBanks.Name = "SelectAllBanks"
        Me.SelectAllBanks.Size = New System.Drawing.Size(120, 16)
        Me.SelectAllBanks.TabIndex = 15
        Me.SelectAllBanks.Text = "Select all"
        '
        'BankList
        '
        Me.BankList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BankList.CheckBoxes = True
        Me.BankList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.BanksNominalHeader, Me.BanksAccountNumber, Me.BankSortCodeHeader, Me.BanksBankanceHeader})
        Me.BankList.FullRowSelect = True
        Me.BankList.HideSelection = False
        Me.BankList.Location = New System.Drawing.Point(8, 24)
        Me.BankList.MultiSelect = False
        Me.BankList.Name = "BankList"
        Me.BankList.Size = New System.Drawing.Size(488, 264)
        Me.BankList.TabIndex = 8
        Me.BankList.View = System.Windows.Forms.View.Details
        '
        'BanksNominalHeader
        '
        Me.BanksNominalHeader.Text = "Nominal"
        Me.BanksNominalHeader.Width = 100
        '
        'BanksAccountNumber
        '
        Me.BanksAccountNumber.Text = "Account Number"
        Me.BanksAccountNumber.Width = 130
        '
        'BankSortCodeHeader
        '
        Me.BankSortCodeHeader.Text = "Sort Code"
        Me.BankSortCodeHeader.Width = 130
        '
        'BanksBankanceHeader
        '
        Me.BanksBankanceHeader.Text = "Balance"
        Me.BanksBankanceHeader.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.BanksBankanceHeader.Width = 100
        '
        'SelectBanksRule
        '
        Me.SelectBanksRule.Dock = System.Windows.Forms.DockStyle.Top
        Me.SelectBanksRule.Location = New System.Drawing.Point(0, 0)
        Me.SelectBanksRule.Name = "SelectBanksRule"
        Me.SelectBanksRule.Size = New System.Drawing.Size(504, 16)
        Me.SelectBanksRule.TabIndex = 7
        Me.SelectBanksRule.Text = "Select Bank Accounts"
        '
        'ReportOptions
        '
        Me.AcceptButton = Me.OK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.GhostWhite
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(680, 414)
        Me.Controls.Add(Me.ContentPanel)
        Me.Controls.Add(Me.ControlPanel)
        Me.Controls.Add(Me.OptionList)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ReportOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Report Options"
        Me.ControlPanel.ResumeLayout(False)
        Me.ContentPanel.ResumeLayout(False)
        Me.DesignerTabs.ResumeLayout(False)
        Me.DesignerGeneralTab.ResumeLayout(False)
        Me.GeneralPanel.ResumeLayout(False)
        Me.DesignerTransactionTab.ResumeLayout(False)
        Me.TransactionPanel.ResumeLayout(False)
        Me.DateRangePanel.ResumeLayout(False)
        Me.PeriodRangePanel.ResumeLayout(False)
        Me.TransactionRangePanel.ResumeLayout(False)
        Me.DesignerContactTab.ResumeLayout(False)
        Me.ContactPanel.ResumeLayout(False)
        Me.DesignerBankTab.ResumeLayout(False)
        Me.BankPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BankPanel As System.Windows.Forms.Panel
    Friend WithEvents SelectBanksRule As BRAROZO.SME.UI.Win.ExtendedControlsVB.Rule
    Friend WithEvents BankList As System.Windows.Forms.ListView
    Friend WithEvents BanksNominalHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents BanksAccountNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents BanksBankanceHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents BankSortCodeHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents PeriodRange As System.Windows.Forms.RadioButton
    Friend WithEvents DateRange As System.Windows.Forms.RadioButton
    Friend WithEvents CurrentPeriod As System.Windows.Forms.RadioButton
    Friend WithEvents AllTransactions As System.Windows.Forms.RadioButton

End Class
