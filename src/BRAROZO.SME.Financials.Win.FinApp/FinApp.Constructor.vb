' Declares the toolbar, menu, status-bar and list fields of the main application form and runs its
' startup sequence. The constructor registers the unhandled-exception handler, migrates the
' licence file if needed, and rebuilds the per-user Financials.xml settings file when its schema
' is out of date. It then optionally starts file logging and checks whether another copy is
' already running. Only a first copy goes on to build its controls, attach the company from the
' current connection string, and subscribe its methods to the shared application events that other
' forms raise. Dispose releases the designer component container before the base form is torn
' down.
Imports System.Configuration.ConfigurationSettings
Imports BRAROZO.SME
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.IO

Imports System.Xml.Serialization
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.Torlator.ExceptionHandler


Partial Public Class FinApp
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Status-bar panels are declared WithEvents, so procedures elsewhere in the class can handle
    ''' their events with Handles clauses. UpdateStatusBar and UpdateStatusBarImage are attached to
    ''' the shared events in the constructor.
    ''' </summary>
    Private WithEvents usbImagesPanel As New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
    Private WithEvents usbGenPanel As New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
    Private WithEvents usbClientSyncModePanel As New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
    Private WithEvents usbRunDatePanel As New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
    ''' <summary>
    ''' Form-level licence object kept for the life of the form. The constructor uses its own
    ''' separate License instance for the one-off file migration.
    ''' </summary>
    Private m_License As New BRAROZO.SME.Licensing.License
    ''' <summary>
    ''' Provider prefix of a Jet OLE DB connection string. It ends at "Data Source=", so a database
    ''' file path can be appended directly to form a complete string.
    ''' </summary>
    Private connectionStringPart1 As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source="
    ''' <summary>
    ''' The customer and supplier grids are created here rather than by the designer. They exist
    ''' even before InitializeComponent runs, and even when it never runs.
    ''' </summary>
    Private WithEvents ugrdCustList As New Infragistics.Win.UltraWinGrid.UltraGrid
    Private WithEvents ugrdSuppList As New Infragistics.Win.UltraWinGrid.UltraGrid
    ''' <summary>
    ''' Instance of the events class held WithEvents. The constructor attaches its handlers through
    ''' the class name instead, because those events are reached as shared members of Events.
    ''' </summary>
    Private WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events
    Private MyAppearance As New Infragistics.Win.Appearance
    ''' <summary>
    ''' Each UltraToolbar and tool is built with a string key that matches its field name. Code that
    ''' looks tools up by key depends on those strings, not on the field names.
    ''' </summary>
    Private WithEvents MainMenuBar As New Infragistics.Win.UltraWinToolbars.UltraToolbar("MainMenuBar")
    Private WithEvents tContextFormsMenuBar As New Infragistics.Win.UltraWinToolbars.UltraToolbar("tContextFormsMenuBar")
    Private WithEvents tStandardMenuBar As New Infragistics.Win.UltraWinToolbars.UltraToolbar("tStandardMenuBar")
    ''' <summary>
    ''' Tools whose names end in OptionN carry generic keys. Their caption and action are therefore
    ''' set by whatever code loads the toolbar for a category, not by the declaration.
    ''' </summary>
    Private WithEvents btNewButton As New Infragistics.Win.UltraWinToolbars.ButtonTool("btNewButton")
    Private WithEvents btNewOption1 As New Infragistics.Win.UltraWinToolbars.ButtonTool("btNewOption1")
    Private WithEvents btNewOption2 As New Infragistics.Win.UltraWinToolbars.ButtonTool("btNewOption2")
    Private WithEvents btNewOption3 As New Infragistics.Win.UltraWinToolbars.ButtonTool("btNewOption3")
    Private WithEvents btNewOption4 As New Infragistics.Win.UltraWinToolbars.ButtonTool("btNewOption4")
    ''' <summary>
    ''' File menu tools cover company creation, opening, migration, backup, restore and recovery.
    ''' The FileMenuOption4 to FileMenuOption9 keys are generic slots in the same menu.
    ''' </summary>
    Private WithEvents FileMenuCreateNewCompany As New Infragistics.Win.UltraWinToolbars.ButtonTool("FileMenuCreateNewCompany")
    Private WithEvents FileMenuOpenCompany As New Infragistics.Win.UltraWinToolbars.ButtonTool("FileMenuOpenCompany")
    Private WithEvents FileMenuMigrateCompany As New Infragistics.Win.UltraWinToolbars.ButtonTool("FileMenuMigrateCompany")
    Private WithEvents FileMenuBackupDatabase As New Infragistics.Win.UltraWinToolbars.ButtonTool("FileMenuBackupDatabase")
    Private WithEvents FileMenuRestoreDatabase As New Infragistics.Win.UltraWinToolbars.ButtonTool("FileMenuRestoreDatabase")
    Private WithEvents FileMenuDisasterRecovery As New Infragistics.Win.UltraWinToolbars.ButtonTool("FileMenuDisasterRecovery")
    Private WithEvents FileMenuExitApp As New Infragistics.Win.UltraWinToolbars.ButtonTool("FileMenuExitApp")
    Private WithEvents FileMenuOption4 As New Infragistics.Win.UltraWinToolbars.ButtonTool("FileMenuOption4")
    Private WithEvents FileMenuOption5 As New Infragistics.Win.UltraWinToolbars.ButtonTool("FileMenuOption5")
    Private WithEvents FileMenuOption6 As New Infragistics.Win.UltraWinToolbars.ButtonTool("FileMenuOption6")
    Private WithEvents FileMenuOption7 As New Infragistics.Win.UltraWinToolbars.ButtonTool("FileMenuOption7")
    Private WithEvents FileMenuOption8 As New Infragistics.Win.UltraWinToolbars.ButtonTool("FileMenuOption8")
    Private WithEvents FileMenuOption9 As New Infragistics.Win.UltraWinToolbars.ButtonTool("FileMenuOption9")
    Private WithEvents CompanyMenuListFAssets As New Infragistics.Win.UltraWinToolbars.ButtonTool("CompanyMenuListFAssets")
    Private WithEvents CompanyMenuCreateNewFAsset As New Infragistics.Win.UltraWinToolbars.ButtonTool("CompanyMenuCreateNewFAsset")
    Private WithEvents CompanyMenuListPartners As New Infragistics.Win.UltraWinToolbars.ButtonTool("CompanyMenuListPartners")
    Private WithEvents CompanyMenuCreatePartner As New Infragistics.Win.UltraWinToolbars.ButtonTool("CompanyMenuCreatePartner")
    Private WithEvents CompanyMenuVatReport As New Infragistics.Win.UltraWinToolbars.ButtonTool("CompanyMenuVatReport")
    Private WithEvents CompanyMenuVatStats As New Infragistics.Win.UltraWinToolbars.ButtonTool("CompanyMenuVatStats")
    Private WithEvents CompanyMenuVatPeriodEnd As New Infragistics.Win.UltraWinToolbars.ButtonTool("CompanyMenuVatPeriodEnd")
    Private WithEvents CustomerMenuListCustomers As New Infragistics.Win.UltraWinToolbars.ButtonTool("CustomerMenuListCustomers")
    Private WithEvents CustomerMenuNewCustomer As New Infragistics.Win.UltraWinToolbars.ButtonTool("CustomerMenuNewCustomer")
    Private WithEvents CustomerMenuRaiseSalesInv As New Infragistics.Win.UltraWinToolbars.ButtonTool("CustomerMenuRaiseSalesInv")
    Private WithEvents CustomerMenuListInvoices As New Infragistics.Win.UltraWinToolbars.ButtonTool("CustomerMenuListInvoices")
    Private WithEvents CustomerMenuRaiseTradingInv As New Infragistics.Win.UltraWinToolbars.ButtonTool("CustomerMenuRaiseTradingInv")
    Private WithEvents CustomerMenuRaiseServiceInv As New Infragistics.Win.UltraWinToolbars.ButtonTool("CustomerMenuRaiseServiceInv")
    Private WithEvents CustomerMenuPrintInv As New Infragistics.Win.UltraWinToolbars.ButtonTool("CustomerMenuPrintInv")
    Private WithEvents CustomerMenuReceivePayment As New Infragistics.Win.UltraWinToolbars.ButtonTool("CustomerMenuReceivePayment")
    Private WithEvents SupplierMenuListSuppliers As New Infragistics.Win.UltraWinToolbars.ButtonTool("SupplierMenuListSuppliers")
    Private WithEvents SupplierMenuNewSupplier As New Infragistics.Win.UltraWinToolbars.ButtonTool("SupplierMenuNewSupplier")
    Private WithEvents SupplierMenuRaisePurchInv As New Infragistics.Win.UltraWinToolbars.ButtonTool("SupplierMenuRaisePurchInv")
    Private WithEvents SupplierMenuPrintInv As New Infragistics.Win.UltraWinToolbars.ButtonTool("SupplierMenuPrintInv")
    Private WithEvents SupplierMenuMakePayment As New Infragistics.Win.UltraWinToolbars.ButtonTool("SupplierMenuMakePayment")
    Private WithEvents SupplierMenuListInvoices As New Infragistics.Win.UltraWinToolbars.ButtonTool("SupplierMenuListInvoices")
    Private WithEvents StockMenuListStock As New Infragistics.Win.UltraWinToolbars.ButtonTool("StockMenuListStock")
    Private WithEvents StockMenuNewStock As New Infragistics.Win.UltraWinToolbars.ButtonTool("StockMenuNewStock")
    Private WithEvents StockMenuReceiveGoods As New Infragistics.Win.UltraWinToolbars.ButtonTool("StockMenuReceiveGoods")
    Private WithEvents StockMenuDispatchGoods As New Infragistics.Win.UltraWinToolbars.ButtonTool("StockMenuDispatchGoods")
    Private WithEvents StockMenuStockTables As New Infragistics.Win.UltraWinToolbars.ButtonTool("StockMenuStockTables")
    Private WithEvents BankMenuNewBank As New Infragistics.Win.UltraWinToolbars.ButtonTool("BankMenuNewBank")
    Private WithEvents BankMenuReceivePayment As New Infragistics.Win.UltraWinToolbars.ButtonTool("BankMenuReceivePayment")
    Private WithEvents BankMenuMakePayment As New Infragistics.Win.UltraWinToolbars.ButtonTool("BankMenuMakePayment")
    Private WithEvents BankMenuBankReceipt As New Infragistics.Win.UltraWinToolbars.ButtonTool("BankMenuBankReceipt")
    Private WithEvents BankMenuBankPayment As New Infragistics.Win.UltraWinToolbars.ButtonTool("BankMenuBankPayment")
    Private WithEvents BankMenuListBankAccounts As New Infragistics.Win.UltraWinToolbars.ButtonTool("BankMenuListBankAccounts")
    Private WithEvents BankMenuBankAccountActivity As New Infragistics.Win.UltraWinToolbars.ButtonTool("BankMenuBankAccountActivity")
    Private WithEvents BankMenuTransferMoney As New Infragistics.Win.UltraWinToolbars.ButtonTool("BankMenuTransferMoney")
    Private WithEvents BankMenuReconcile As New Infragistics.Win.UltraWinToolbars.ButtonTool("BankMenuReconcile")
    Private WithEvents NominalMenuListNomAccounts As New Infragistics.Win.UltraWinToolbars.ButtonTool("NominalMenuListNomAccounts")
    Private WithEvents NominalMenuNewNomAccounts As New Infragistics.Win.UltraWinToolbars.ButtonTool("NominalMenuNewNomAccounts")
    Private WithEvents NominalMenuEnterNomTrans As New Infragistics.Win.UltraWinToolbars.ButtonTool("NominalMenuEnterNomTrans")
    ''' <summary>
    ''' PopupMenuTool entries such as this one are submenu containers. The ButtonTools declared
    ''' after them are the items that can be placed inside them.
    ''' </summary>
    Private WithEvents NominalMenuFixedAssets As New Infragistics.Win.UltraWinToolbars.PopupMenuTool("NominalMenuFixedAssets")
    ''' <summary>
    ''' The field name is singular, but the key is "NominalMenuViewFixedAssets". The same applies to
    ''' NominalMenuNewFixedAsset on the next line, so any lookup by key must use the plural string.
    ''' </summary>
    Private WithEvents NominalMenuViewFixedAsset As New Infragistics.Win.UltraWinToolbars.ButtonTool("NominalMenuViewFixedAssets")
    Private WithEvents NominalMenuNewFixedAsset As New Infragistics.Win.UltraWinToolbars.ButtonTool("NominalMenuNewFixedAssets")
    Private WithEvents NominalMenuFixedAssetDepreciation As New Infragistics.Win.UltraWinToolbars.ButtonTool("NominalMenuFixedAssetDepreciation")
    Private WithEvents NominalMenuPartners As New Infragistics.Win.UltraWinToolbars.PopupMenuTool("NominalMenuPartners")
    Private WithEvents NominalMenuViewPartners As New Infragistics.Win.UltraWinToolbars.ButtonTool("NominalMenuViewPartners")
    Private WithEvents NominalMenuNewPartners As New Infragistics.Win.UltraWinToolbars.ButtonTool("NominalMenuNewPartners")
    Private WithEvents PeriodMenuPeriodEnd As New Infragistics.Win.UltraWinToolbars.ButtonTool("PeriodMenuPeriodEnd")
    Private WithEvents PeriodMenuVATPeriodEnd As New Infragistics.Win.UltraWinToolbars.ButtonTool("PeriodMenuVATPeriodEnd")
    Private WithEvents PeriodMenuYearEnd As New Infragistics.Win.UltraWinToolbars.ButtonTool("PeriodMenuYearEnd")
    Private WithEvents VATMenuVATPeriodEnd As New Infragistics.Win.UltraWinToolbars.ButtonTool("VATMenuVATPeriodEnd")
    Private WithEvents VATMenuVATStats As New Infragistics.Win.UltraWinToolbars.ButtonTool("VATMenuVATStats")
    ''' <summary>
    ''' Reporting submenus are grouped by ledger: sales, purchase, nominal, stock and VAT. Each
    ''' PopupMenuTool is followed by the ButtonTools for the reports in that group.
    ''' </summary>
    Private WithEvents ReportingMenuSales As New Infragistics.Win.UltraWinToolbars.PopupMenuTool("ReportingMenuSales")
    Private WithEvents ReportingMenuSalesDayBook As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuSalesDayBook")
    Private WithEvents ReportingMenuPurchaseDayBook As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuPurchaseDayBook")
    Private WithEvents ReportingMenuReceiptsDayBook As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuReceiptsDayBook")
    Private WithEvents ReportingMenuPaymentsDayBook As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuPaymentsDayBook")
    Private WithEvents ReportingMenuStatement As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuStatement")
    Private WithEvents ReportingMenuCustLedgers As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuCustLedgers")
    Private WithEvents ReportingMenuAgedDebtors As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuAgedDebtors")
    Private WithEvents ReportingMenuSalesTurnover As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuSalesTurnover")
    Private WithEvents ReportingMenuCustList As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuCustList")
    Private WithEvents ReportingMenuCustListDetailed As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuCustListDetailed")
    Private WithEvents ReportingMenuCustHistory As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuCustHistory")
    Private WithEvents ReportingMenuPurchase As New Infragistics.Win.UltraWinToolbars.PopupMenuTool("ReportingMenuPurchase")
    Private WithEvents ReportingMenuRemittance As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuRemittance")
    Private WithEvents ReportingMenuSuppLedgers As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuSuppLedgers")
    Private WithEvents ReportingMenuAgedCreditors As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuAgedCreditors")
    Private WithEvents ReportingMenuPurchaseTurnover As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuPurchaseTurnover")
    Private WithEvents ReportingMenuSuppList As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuSuppList")
    Private WithEvents ReportingMenuSuppListDetailed As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuSuppListDetailed")
    Private WithEvents ReportingMenuSuppHistory As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuSuppHistory")
    Private WithEvents ReportingMenuNominal As New Infragistics.Win.UltraWinToolbars.PopupMenuTool("ReportingMenuNominal")
    Private WithEvents ReportingMenuNominalLedgers As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuNominalLedgers")
    Private WithEvents ReportingMenuNominalCodesList As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuNominalCodesList")
    Private WithEvents ReportingMenuNominalTrialBalance As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuNominalTrialBalance")
    Private WithEvents ReportingMenuNominalControlAccBalance As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuNominalControlAccBalance")
    Private WithEvents ReportingMenuNominalQuickFigures As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuNominalQuickFigures")
    Private WithEvents ReportingMenuNominalFixedAssets As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuNominalFixedAssets")
    Private WithEvents ReportingMenuStock As New Infragistics.Win.UltraWinToolbars.PopupMenuTool("ReportingMenuStock")
    Private WithEvents ReportingMenuStockList As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuStockList")
    Private WithEvents ReportingMenuStockValuation As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuStockValuation")
    Private WithEvents ReportingMenuStockTurnover As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuStockTurnover")
    Private WithEvents ReportingMenuStockReOrderList As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuStockReOrderList")
    Private WithEvents ReportingMenuStockPriceList As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuStockPriceList")
    Private WithEvents ReportingMenuStockCodeTables As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuStockCodeTables")
    Private WithEvents ReportingMenuStockAudit As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuStockAudit")
    Private WithEvents ReportingMenuAudit As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuAudit")
    Private WithEvents ReportingMenuVat As New Infragistics.Win.UltraWinToolbars.PopupMenuTool("ReportingMenuVat")
    Private WithEvents ReportingMenuVAT100 As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuVAT100")
    Private WithEvents ReportingMenuVAT101 As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuVAT101")
    Private WithEvents ReportingMenuVATDetailed As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuVATDetailed")
    Private WithEvents ReportingMenuVATStatistics As New Infragistics.Win.UltraWinToolbars.ButtonTool("ReportingMenuVATStatistics")
    ''' <summary>
    ''' The MDI window list tool shows the open MDI child windows as menu items. Its key
    ''' "WindowsList" does not follow the field name.
    ''' </summary>
    Private WithEvents oWindowsList As New Infragistics.Win.UltraWinToolbars.MdiWindowListTool("WindowsList")
    Private WithEvents ToolsMenuUndockDock As New Infragistics.Win.UltraWinToolbars.ButtonTool("ToolsMenuUndockDock")
    Private WithEvents ToolsMenuOptions As New Infragistics.Win.UltraWinToolbars.ButtonTool("ToolsMenuOptions")
    Private WithEvents ToolsMenuEnterLic As New Infragistics.Win.UltraWinToolbars.ButtonTool("ToolsMenuEnterLic")
    Private WithEvents ToolsMenuIntegration As New Infragistics.Win.UltraWinToolbars.ButtonTool("ToolsMenuIntegration")
    Private WithEvents ToolsMenuTAFIntegration As New Infragistics.Win.UltraWinToolbars.ButtonTool("ToolsMenuTAFIntegration")
    Private WithEvents ToolsMenuPMWIntegration As New Infragistics.Win.UltraWinToolbars.ButtonTool("ToolsMenuPMWIntegration")
    Private WithEvents ToolsMenuPeriodEnd As New Infragistics.Win.UltraWinToolbars.ButtonTool("ToolsMenuPeriodEnd")
    Private WithEvents ToolsMenuYearEnd As New Infragistics.Win.UltraWinToolbars.ButtonTool("ToolsMenuYearEnd")
    Private WithEvents ToolsMenuContactSearch As New Infragistics.Win.UltraWinToolbars.ButtonTool("ToolsMenuContactSearch")
    Private WithEvents ToolsMenuEraseTransactions As New Infragistics.Win.UltraWinToolbars.ButtonTool("ToolsMenuEraseTransactions")
    Private WithEvents ToolsMenuEnterOpeningBal As New Infragistics.Win.UltraWinToolbars.ButtonTool("ToolsMenuEnterOpeningBal")
    Private WithEvents ToolsMenuClientSyncExport As New Infragistics.Win.UltraWinToolbars.ButtonTool("ToolsMenuClientSyncExport")
    Private WithEvents ToolsMenuClientSyncImport As New Infragistics.Win.UltraWinToolbars.ButtonTool("ToolsMenuClientSyncImport")
    Private WithEvents ToolsMenuClientSyncView As New Infragistics.Win.UltraWinToolbars.ButtonTool("ToolsMenuClientSyncView")
    Private WithEvents HelpMenuContents As New Infragistics.Win.UltraWinToolbars.ButtonTool("HelpMenuContents")
    Private WithEvents HelpMenuSearch As New Infragistics.Win.UltraWinToolbars.ButtonTool("HelpMenuSearch")
    Private WithEvents HelpMenuAbout As New Infragistics.Win.UltraWinToolbars.ButtonTool("HelpMenuAbout")
    ''' <summary>
    ''' Per-category toolbar buttons for customers, suppliers, bank, stock and nominal. There are
    ''' four slots for each category except bank, which has three.
    ''' </summary>
    Private WithEvents btCustOption1 As New Infragistics.Win.UltraWinToolbars.ButtonTool("btCustOption1")
    Private WithEvents btCustOption2 As New Infragistics.Win.UltraWinToolbars.ButtonTool("btCustOption2")
    Private WithEvents btCustOption3 As New Infragistics.Win.UltraWinToolbars.ButtonTool("btCustOption3")
    Private WithEvents btCustOption4 As New Infragistics.Win.UltraWinToolbars.ButtonTool("btCustOption4")
    Private WithEvents btSuppOption1 As New Infragistics.Win.UltraWinToolbars.ButtonTool("btSuppOption1")
    Private WithEvents btSuppOption2 As New Infragistics.Win.UltraWinToolbars.ButtonTool("btSuppOption2")
    Private WithEvents btSuppOption3 As New Infragistics.Win.UltraWinToolbars.ButtonTool("btSuppOption3")
    Private WithEvents btSuppOption4 As New Infragistics.Win.UltraWinToolbars.ButtonTool("btSuppOption4")
    Private WithEvents btBankOption1 As New Infragistics.Win.UltraWinToolbars.ButtonTool("btBankOption1")
    Private WithEvents btBankOption2 As New Infragistics.Win.UltraWinToolbars.ButtonTool("btBankOption2")
    Private WithEvents btBankOption3 As New Infragistics.Win.UltraWinToolbars.ButtonTool("btBankOption3")
    Private WithEvents btStockOption1 As New Infragistics.Win.UltraWinToolbars.ButtonTool("btStockOption1")
    Private WithEvents btStockOption2 As New Infragistics.Win.UltraWinToolbars.ButtonTool("btStockOption2")
    Private WithEvents btStockOption3 As New Infragistics.Win.UltraWinToolbars.ButtonTool("btStockOption3")
    Private WithEvents btStockOption4 As New Infragistics.Win.UltraWinToolbars.ButtonTool("btStockOption4")
    Private WithEvents btNominalOption1 As New Infragistics.Win.UltraWinToolbars.ButtonTool("btNominalOption1")
    Private WithEvents btNominalOption2 As New Infragistics.Win.UltraWinToolbars.ButtonTool("btNominalOption2")
    Private WithEvents btNominalOption3 As New Infragistics.Win.UltraWinToolbars.ButtonTool("btNominalOption3")
    Private WithEvents btNominalOption4 As New Infragistics.Win.UltraWinToolbars.ButtonTool("btNominalOption4")
    ''' <summary>
    ''' Explorer group state kept for the whole life of the form.
    ''' </summary>
    Private ExGroups As New ExplorerGroups
    ''' <summary>
    ''' Three separate ContactsListView instances are created, each given this form as its
    ''' constructor argument, so each list keeps its own state apart from the others.
    ''' </summary>
    Private oContactLVCust As New BRAROZO.SME.Contact.UI.Win.ContactsListView(Me)
    Private oContactLVBank As New BRAROZO.SME.Contact.UI.Win.ContactsListView(Me)
    Private oContactLVSupp As New BRAROZO.SME.Contact.UI.Win.ContactsListView(Me)
    ''' <summary>
    ''' The company registration control and the company creation wizard are held WithEvents. Their
    ''' events can therefore be handled in this class with Handles clauses.
    ''' </summary>
    Private WithEvents oRegisterComp As New BRAROZO.SME.Contact.UI.Win.RegisterCompany
    Private WithEvents oCompCreationWizard As New BRAROZO.SME.Contact.UI.Win.CompCreationWiz

    ''' <summary>
    ''' The startup order matters. The exception handler, licence migration and settings file are
    ''' all dealt with before the single-instance check, so these steps run even in a second copy
    ''' that goes on to stop. Only a first copy builds its controls and subscribes to events.
    ''' </summary>
    Public Sub New()
        MyBase.New()


        'This call checks for multiple instances of the application being run and warns the user not to.
        'siSenor is a reference to CSingleInstance which is an instance of the class SingleInstance.vb


        UnhandledExceptionManager.AddHandler(False)

        ' A fresh License object is used here. Its central database update runs only when
        ' MigrateToNewLicenceFile returns True, meaning a migration actually took place.
        Dim oLicenseManipy As New BRAROZO.SME.Licensing.License
        If oLicenseManipy.MigrateToNewLicenceFile Then
            oLicenseManipy.UpdateCentralDatabase()
        End If

        ' Reads and writes the per-user Financials.xml settings file.
        Dim oXMLWriter As New BRAROZO.SME.Functions.ConfigReaderWriter
        Dim bIsSchemaLatestVersion As Boolean = False

        ' The path is the local application data folder, then the assembly's company name, then
        ' Financials.xml. For example, with company name "Acme" the file would be
        ' ...\AppData\Local\Acme\Financials.xml.
        Dim strConfigFile As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + "\" + Application.CompanyName & "\Financials.xml"

        ' Only ApplicationException is caught, and it is treated the same as an outdated schema.
        ' Any other exception type raised by the check leaves the constructor.
        Try
            bIsSchemaLatestVersion = oXMLWriter.IsFinancialsXMLSchemaLatestVersion(strConfigFile)
        Catch eAppExcp As ApplicationException
            ' A failed check is handled as "not latest", so an unreadable file is deleted in the
            ' same way as an old-schema file.
            bIsSchemaLatestVersion = False
        End Try

        ' An outdated or failed file is removed before CreateFinancialsXML runs. After this step
        ' the file is either absent or already at the current schema.
        If Not bIsSchemaLatestVersion Then
            ' File.Exists guards the delete, so a first run with no settings file does not reach
            ' File.Delete.
            If (File.Exists(strConfigFile)) Then
                File.Delete(strConfigFile)
            End If
        End If


        ' Runs on every start, after any removal above, and always with False and an empty string
        ' as its last two arguments.
        oXMLWriter.CreateFinancialsXML(strConfigFile, False, "")


        ' File logging starts only when LoggingToFileEnabled is set. It then uses LogFilePath and
        ' LogFileSize for the trace output.
        If LoggingToFileEnabled Then
            Torlator.Diagnostics.Logging.StartupLoggingTraceToFile(LogFilePath, LogFileSize)
        End If

        'Step 1
        siSenor = New CSingleInstance("{94374E65-7166-4fde-ABBD-4E943E70E8E8}")

        'See if you can acquire the mutex
        If siSenor.IsRunning Then
            ' The flag records that this copy must not continue. InitializeComponent, company
            ' attachment and every AddHandler below are skipped, so this form has no designer
            ' controls and receives none of the shared events.
            m_AlreadyRunning = True
            ' MsgBox blocks until the user dismisses it. The constructor then returns with the
            ' form only partly built.
            MsgBox("Only one instance of Bookkeeping can be run concurrently.", MsgBoxStyle.Information, "Bookkeeping Is Already Active")
        Else
            'Step 2:  Call the Forms generated method to initalise the form
            InitializeComponent()

            'Step 3: Attach the company to the library
            If Not appFinancials Is Nothing Then
                ' In Visual Basic, comparing Nothing with "" using = gives True. A connection
                ' string that is Nothing is therefore skipped here, just like an empty one.
                If Not connectionstring = "" Then
                    ' The same connection string is used both to build the cCompany and as the
                    ' first argument to AttachCompany, so the two always refer to the same source.
                    Dim oCompany = New BRAROZO.SME.Contact.cCompany(connectionstring)
                    appFinancials.AttachCompany(connectionstring, oCompany)
                End If
            End If


            ' The handlers are attached through the Events class name, which means they are shared
            ' events. Any form that raises them reaches this form's methods. They are added after
            ' InitializeComponent, so the controls already exist when a handler runs.
            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnCompanySelectionEvent, AddressOf CompanySelected
            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNewCompanyEvent, AddressOf NewCompany
            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnRegisterMigrateCompanyEvent, AddressOf RegisterMigrateCompany
            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnOpenCompanyEvent, AddressOf OpenCompany
            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnShowOverviews, AddressOf ShowOverviewScreens
            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnFilterFormsByCategory, AddressOf FilterFormsByCategory
            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalNewAccountEvent, AddressOf LoadNewNominal
            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnCloseOverview, AddressOf OverviewFormClosed
            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnRefreshApplication, AddressOf RefreshMyself
            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNoWindowsAreOpen, AddressOf FinAppIsEmpty
            ' The status bar text and image are updated through separate events, handled by
            ' UpdateStatusBar and UpdateStatusBarImage.
            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnUpdateStatusBar, AddressOf UpdateStatusBar

            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnUpdateStatusBarImage, AddressOf UpdateStatusBarImage

            ' Opening-balance mode and client-sync mode are each switched by their own event. The
            ' client-sync status panel declared above is one of the controls these modes can
            ' affect.
            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnSetOpeningBalanceModeEvent, AddressOf SetOpeningBalanceMode

            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnSetClientSyncModeEvent, AddressOf SetClientSyncMode

            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNewCompanyCreated, AddressOf NewCompanyCreated

            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnOpenNominalRatesEvent, AddressOf OpenNominalRates

            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnGoToGroup, AddressOf GoToGroup

            ' The "remote" handlers let another form, such as a contact form, ask this form to
            ' open a creation screen. The contact, invoice, journal, audit trail and stock item
            ' handlers all follow this pattern.
            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnCreateRemoteContactEvent, AddressOf FinAppCreateNewRemoteContact

            'Added handler to open manual invoice initiated by contact form
            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnCreateRemoteManualInvoice, AddressOf FinAppCreateRemoteManualInvoice

            'Added handlers to open Transaction screens initiated from Contact form
            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnCreateRemotePurchaseInvoice, AddressOf FinAppCreateRemotePurchaseInvoice
            ' Trading, service and purchase invoices, and journal entries, each have a separate
            ' event and handler. A screen is opened only for the event that was actually raised.
            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnCreateRemoteTradingInvoice, AddressOf FinAppCreateRemoteTradingInvoice
            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnCreateRemoteServiceInvoice, AddressOf FinAppCreateRemoteServiceInvoice
            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnCreateRemoteJournalEntry, AddressOf FinAppCreateRemoteJournalEntry

            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNewAuditTrailsReport, AddressOf FinAppCreateRemoteAuditTrail

            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockNewItemEvent, AddressOf FinAppCreateRemoteStockItem

            ' OnLoadToolBarEvent is routed through LoadTb rather than straight to LoadToolbar.
            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnLoadToolBarEvent, AddressOf LoadTb


            ' The central-moved, toolbar-refresh and disable-application events are the last to be
            ' subscribed. Like all the others, they are attached only when this copy is not a
            ' duplicate.
            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnCentralHasMoved, AddressOf CentralHasMoved

            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnRefreshToolBar, AddressOf RefreshToolBar

            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnDisableApplication, AddressOf DisableApplication

        End If
    End Sub

    ''' <summary>
    ''' Handler attached to OnRefreshToolBar in the constructor. It receives the group name that is
    ''' passed when the event is raised.
    ''' </summary>
    Private Sub RefreshToolBar(ByVal group As String)

    End Sub

    ''' <summary>
    ''' Public entry point used as the OnLoadToolBarEvent handler. When showButton is omitted it
    ''' arrives as an empty string, and both arguments are passed straight to LoadToolbar.
    ''' </summary>
    Public Sub LoadTb(ByVal Category As String, Optional ByVal showButton As String = "")
        LoadToolbar(Category, showButton)
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The component container is released only when disposing is True, which is the explicit
        ' Dispose path. A finalizer call passes False and skips it.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base form's Dispose is called in both cases, and it is called after the components,
        ' so the form's own cleanup comes last.
        MyBase.Dispose(disposing)
    End Sub

End Class
