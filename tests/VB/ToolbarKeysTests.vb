' Checks which tools the shared toolbar shows once each screen is opened through the windows
' manager, with a fresh company file for each test. NewEngine builds that file and its engine, and
' NewBankAccount adds the bank data that some screens need. Host sets up the MDI window, the
' toolbar, the shared toolbar fields and the windows manager. Host.Open docks and opens a screen,
' pumps messages, then reads the toolbar back as a pipe-joined caption string that each test
' compares. Each Host overwrites shared fields on ToolbarMaster and CommonLedgerFuncs, so those
' fields always point at the latest Host's toolbar.
Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Contact.UI.Win
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Invoice
Imports BRAROZO.SME.Invoice.UI.Win
Imports BRAROZO.SME.Ledger.UI.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinToolbars

''' <summary>
''' The screens that look their tools up by ToolbuttonKey, opened through the windows manager on a
''' company file made by appEngine.NewCompany, as FinApp opens them: each shows the tools BRAROZO.SME.Financials.Win.Tools makes.
''' </summary>
Public Class ToolbarKeysTests

    Friend Shared Function NewEngine() As appEngine
        ' A random folder under the temp path gives each call its own Books.mdb, so tests never
        ' share a company file.
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "Books.mdb")
        Dim company As New cCompany
        company.Name = "Toolbar Test Ltd"
        appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
        ' The connection string is the provider prefix from GLOBALS, then the file path, then a
        ' closing semicolon. The same string feeds ImportCharts, the period calculation and the
        ' engine.
        Dim connect As String = GLOBALS.DBProvider & file & ";"
        appEngine.ImportCharts(connect)
        ' The company's periods run monthly from this month on, as the wizard sets them.
        Call New BRAROZO.SME.Period.CalculatePeriodEndDates().Calculate(connect, PeriodEndType.Monthly, New Date(Date.Today.Year, Date.Today.Month, Date.DaysInMonth(Date.Today.Year, Date.Today.Month)), True, False)
        Dim engine As New appEngine(connect, True)
        ' RunDate is set to today, the month the periods were just calculated from.
        engine.RunDate = Date.Today
        Return engine
    End Function

    ' A bank with one current account on the chart's bank nominal, as the bank screen saves it.
    Friend Shared Function NewBankAccount(ByVal engine As appEngine) As cBankAccount
        ' The bank gets one blank address. bank.Save is the only save call, so the account reaches
        ' the file through the bank's Accounts collection, with NewRecord and HasChanged set
        ' beforehand.
        Dim bank As New cBank(engine.ConnectionBroker)
        bank.Code = "BANK"
        bank.Name = "First Bank"
        bank.Addresses.Add(New cAddress(engine.ConnectionBroker))
        Dim account As New cBankAccount(engine.ConnectionBroker)
        account.AccountNumber = "12345678"
        ' Looked up by code on the chart that NewEngine imported.
        account.NominalAccount = engine.GetNominalAccount("6400")
        account.NewRecord = True
        account.HasChanged = True
        bank.Accounts.Add(account)
        bank.Save()
        Return account
    End Function

    ''' <summary>An MDI window with one toolbar and the windows manager, as FinApp has them.</summary>
    Friend Class Host
        Implements IDisposable

        Public ReadOnly Main As New Form
        Public ReadOnly Toolbars As New UltraToolbarsManager
        Public ReadOnly Toolbar As UltraToolbar
        Public ReadOnly Manager As finWindowsManager

        Public Sub New()
            Main.IsMdiContainer = True
            Toolbars.DockWithinContainer = Main
            Toolbar = Toolbars.Toolbars.AddToolbar("Toolbar")
            ' These four assignments set shared fields, so any screen code reading them sees this
            ' Host's manager and toolbar until a later Host replaces them.
            ToolbarMaster.m_ToolbarManager = Toolbars
            ToolbarMaster.m_Toolbar = Toolbar
            CommonLedgerFuncs.m_ToolbarManager = Toolbars
            CommonLedgerFuncs.m_Toolbar = Toolbar
            Main.Show()
            OneWindowsManager.StartAfresh()
            Manager = New finWindowsManager(Main)
        End Sub

        ' Opens the screen; once it is active the toolbar shows its tools: "caption" for each, the New
        ' drop-down as "New:" and its first item if it has one.
        Public Function Open(ByVal screen As Control) As String
            screen.Dock = DockStyle.Fill
            ' The form type and caption arguments are the same for every screen opened here; only
            ' the screen and its Name vary.
            Manager.CreateForm(screen, "Generic", screen.Name, GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.None)
            ' DoEvents lets the messages from CreateForm run, so the activated screen has put its
            ' tools on the toolbar before they are read.
            Application.DoEvents()
            Dim shown As New List(Of String)
            ' Tools are read in toolbar order. A popup menu tool is always listed, visible or not,
            ' as New: plus its first item's caption, or as New: alone when it is empty. Other
            ' tools are listed only when visible, with (off) added when they are disabled. For
            ' example, a visible but disabled Cancel becomes Cancel (off).
            For Each tool As ToolBase In Toolbar.Tools
                If TypeOf tool Is PopupMenuTool Then
                    Dim items As ToolsCollection = DirectCast(tool, PopupMenuTool).Tools
                    shown.Add("New:" & If(items.Count > 0, items(0).SharedProps.Caption, ""))
                ElseIf tool.SharedProps.Visible Then
                    shown.Add(tool.SharedProps.Caption & If(tool.SharedProps.Enabled, "", " (off)"))
                End If
            Next
            Return String.Join("|", shown)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            ' The windows manager is disposed before the Main form it was built on.
            Manager.Dispose()
            Main.Dispose()
        End Sub
    End Class

    <Fact>
    Public Sub CustomerListShowsOpenDeleteAndPreviewWithNewCustomerFirst()
        Dim engine As appEngine = NewEngine()
        Using host As New Host
            Dim list As New ListContacts
            list.WindowsManager = host.Manager
            list.UseListView = False
            list.AppEngine = engine
            list.BusinessObject = New cCustomer(engine.ConnectionBroker)
            Assert.Equal("New:New Customer|Open Customer|Delete Customer|Print Preview", host.Open(list))
        End Using
    End Sub

    <Fact>
    Public Sub EditBankAccountShowsItsSaveToolsWithNewBankFirst()
        Dim engine As appEngine = NewEngine()
        Using host As New Host
            Dim account As cBankAccount = NewBankAccount(engine)
            Dim screen As New EditBankAccount
            screen.AppEngine = engine
            screen.WindowsManager = host.Manager
            screen.BankAccountDetails = account
            ' The doubled ampersand is the raw caption; when a caption is displayed, && shows a
            ' single &.
            Assert.Equal("New:New Bank|Save Bank Account|Save && Close Bank Account", host.Open(screen))
        End Using
    End Sub

    <Fact>
    Public Sub BankAccountActivityShowsViewAndDeleteWithNewBankFirst()
        Dim engine As appEngine = NewEngine()
        NewBankAccount(engine)
        Using host As New Host
            Dim screen As New BankAccountActivity
            screen.AppEngine = engine
            screen.WindowsManager = host.Manager
            ' This screen is given the Host's toolbar and manager directly, as are the
            ' reconciliation, receipts and invoice list screens below.
            screen.Toolbar = host.Toolbar
            screen.ToolbarManager = host.Toolbars
            Assert.Equal("New:New Bank|View Bank Account|Delete Bank Account", host.Open(screen))
        End Using
    End Sub

    <Fact>
    Public Sub BankReconciliationOffersOnlyPrintUntilAnAccountIsChosen()
        Dim engine As appEngine = NewEngine()
        Using host As New Host
            Dim screen As New BankReconciliation
            screen.setAppEngine = engine
            screen.Toolbar = host.Toolbar
            screen.ToolbarManager = host.Toolbars
            screen.WindowsManager = host.Manager
            ' No account is chosen yet, so among the visible tools only Print Bank Reconcile
            ' Report is enabled.
            Assert.Equal("New:New Bank|Save and Close (off)|Save and New (off)|Cancel (off)|Print Bank Reconcile Report|Bank Adjustment (off)", host.Open(screen))
        End Using
    End Sub

    <Fact>
    Public Sub SalesReceiptsShowEndPayslip()
        Dim engine As appEngine = NewEngine()
        Using host As New Host
            Dim screen As New ReceiptsAndPayments(engine.ConnectionBroker, ReceiptsAndPayments.enumLedgerType.Sales)
            screen.Ledger = ReceiptsAndPayments.enumLedgerType.Sales
            screen.ConnectString = engine.ConnectionBroker
            screen.AppEngine = engine
            screen.Toolbar = host.Toolbar
            screen.ToolbarManager = host.Toolbars
            screen.WindowsManager = host.Manager
            ' The pipes on both sides make the check match a whole caption that is neither first
            ' nor last, and not part of a longer one.
            Assert.Contains("|End Payslip|", host.Open(screen))
        End Using
    End Sub

    ''' <summary>
    ''' A purchase invoice posted by the engine is listed with its supplier, and the list keeps every
    ''' invoice list tool but the two that print sales invoices.
    ''' </summary>
    <Fact>
    Public Sub PurchaseInvoiceListShowsTheSupplierAndItsTools()
        Dim connect As String = NewEngine().ConnectionBroker
        Dim supplier As New cSupplier(connect)
        supplier.Code = "SUPP"
        supplier.Name = "Supplies Ltd"
        supplier.Addresses.Add(New cAddress(connect))
        ' The value Save returns becomes the invoice contact's ContactID below.
        Dim supplierId As Integer = supplier.Save()
        Dim engine As New appEngine(connect, True)
        engine.RunDate = Date.Today
        Dim invoice As cPurchaseInvoice = engine.RaisePurchaseInvoice(InvoiceSubType.Regular)
        invoice.TransDate = Date.Today
        invoice.CurrCode = engine.GetCurrencyCode("GBP")
        invoice.ConvRate = 1
        invoice.Contact.ContactID = supplierId
        invoice.Reference = "P1"
        Dim line As New cTransactionLine(connect, VatLedger.Purchase)
        line.NominalAccount = engine.GetNominalAccount("7200")
        line.VATCode = engine.GetVatCode(1)
        line.BaseNet = 40
        line.BaseGross = 40
        invoice.Lines.Add(line)
        invoice.TotalInvoice()
        ' Posting must return -1 before the list opens, so the list has this invoice to show.
        Assert.Equal(-1, engine.PostPurchaseInvoice(invoice, False))

        Using host As New Host
            Dim list As New InvoiceList(InvoiceList.enumLedgerType.Purchase)
            list.AppEngine = engine
            list.ConnectString = connect
            list.WindowsManager = host.Manager
            list.Toolbar = host.Toolbar
            list.ToolbarManager = host.Toolbars
            ' The New drop-down is listed with nothing after the colon, so on this list it holds
            ' no items.
            Assert.Equal("New:|Open|Cancel|Modify|Print Preview|Export", host.Open(list))
            ' Assert.Single fails unless the grid holds exactly one row, the posted invoice.
            Dim shown As UltraGridRow = Assert.Single(CType(list.Controls.Find("grdInvoiceList", True)(0), UltraGrid).Rows.Cast(Of UltraGridRow)())
            Assert.Equal("SUPP", shown.Cells("CONTACTCODE").Text)
            Assert.Equal("Supplies Ltd", shown.Cells("CONTACTNAME").Text)
        End Using
    End Sub

    <Fact>
    Public Sub NewNominalAccountShowsItsSaveTools()
        Dim engine As appEngine = NewEngine()
        Using host As New Host
            Dim screen As New NominalAccountNew
            screen.WindowsManager = host.Manager
            screen.setAppEngine = engine
            screen.setNomAcc = New Codes.cNominalAccount(engine.ConnectionBroker)
            ' The drop-down's first item is New Customer here too, even on a nominal account
            ' screen.
            Assert.Equal("New:New Customer|Save|Save and Close|Save and New|Nominal Ledger", host.Open(screen))
        End Using
    End Sub

    <Fact>
    Public Sub NewFixedAssetShowsItsSaveTools()
        Dim engine As appEngine = NewEngine()
        Using host As New Host
            Dim screen As New FixedAssetsPartnerships
            screen.setFormType = FixedAssetsPartnerships.formUse.Fixed_Assets
            screen.setAppEngine = engine
            screen.WindowsManager = host.Manager
            Assert.Equal("New:New Customer|Save|Save and Close|Save and New|Cancel", host.Open(screen))
        End Using
    End Sub

End Class
