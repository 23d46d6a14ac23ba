' Builds a small company file from scratch and opens reports in the report viewer the way the
' program's option screens and windows manager do. It then reads the rows the viewer lists for
' each report table. NewCompany creates the file, its VAT settings and monthly periods, one
' customer and one supplier with an invoice each posted through Post, and a stock item received
' into bin 1, and returns a fresh engine. Check hosts an MDI form and a windows manager, runs an
' opening action (FromOptions presses OK on a contact options screen, Viewer creates a
' ReportViewer directly) and hands the viewer it finds to the assertions, which read tables
' through Shown. Some tests host ReportViewerControl or a grid screen directly instead.
Imports System.Data
Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Invoice
Imports BRAROZO.SME.Period
Imports BRAROZO.SME.Reports.UI.Win
Imports BRAROZO.SME.Stock

''' <summary>
''' BRAROZO.SME.Reports.UI.Win ReportViewer, one report of each family opened as the program opens it, on a company made by
''' appEngine.NewCompany with a customer's sales invoice (100 net) and a supplier's purchase invoice
''' (40 net) posted through appEngine, and 12 of a stock item costing 7.50 received into the default
''' bin: the viewer shows the rows of the tables the report's layout names.
''' </summary>
Public Class ReportViewerTests

    ''' <summary>
    ''' Searches depth-first and returns the first control of type T. Each child is tested before
    ''' its own children are searched, so an outer match wins over a nested one. Returns Nothing
    ''' when the whole tree has no match; callers dereference the result at once, so a missing
    ''' control fails as a NullReferenceException.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal parent As Control) As T
        For Each child As Control In parent.Controls
            If TypeOf child Is T Then Return CType(child, T)
            Dim found As T = Find(Of T)(child)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>The rows the viewer shows for the report table of that name.</summary>
    Private Shared Function Shown(ByVal viewer As Control, ByVal table As String) As DataTable
        ' The viewer lists each report table on a tab whose caption ends in ": " plus the table
        ' name. Single throws unless exactly one tab matches, so a table that is missing or listed
        ' twice fails the test here.
        Dim page As TabPage = Find(Of TabControl)(viewer).TabPages.Cast(Of TabPage)().Single(Function(p) p.Text.EndsWith(": " & table))
        ' The tab's first control is taken to be a DataGridView bound to a DataView. ToTable
        ' copies the rows the view exposes into a standalone DataTable that the assertions can
        ' Select and Compute on.
        Return CType(CType(page.Controls(0), DataGridView).DataSource, DataView).ToTable()
    End Function

    ''' <summary>
    ''' Posts a one-line invoice for the contact and returns the engine's posting result, which
    ''' every caller expects to be -1. A sales invoice goes through the sales VAT ledger to nominal
    ''' 4000, a purchase through the purchase VAT ledger to 5000, both with VAT code 1. The
    ''' assertions elsewhere see 120 on debtors for net 100, so the default VAT adds 20 to 100 and 8
    ''' to 40.
    ''' </summary>
    Private Shared Function Post(ByVal engine As appEngine, ByVal contact As cContact, ByVal sales As Boolean, ByVal net As Double) As Integer
        Dim invoice As cTransaction
        Dim line As cTransactionLine
        If sales Then
            invoice = engine.RaiseManualInvoice(InvoiceSubType.Regular)
            line = New cTransactionLine(engine.ConnectionBroker, VatLedger.Vat_Ledger_Sales)
            line.NominalAccount = engine.GetNominalAccount("4000")
        Else
            invoice = engine.RaisePurchaseInvoice(InvoiceSubType.Regular)
            line = New cTransactionLine(engine.ConnectionBroker, VatLedger.Vat_Ledger_Purchases)
            line.NominalAccount = engine.GetNominalAccount("5000")
        End If
        invoice.TransDate = New Date(2026, 3, 31)
        invoice.CurrCode = engine.GetCurrencyCode("GBP")
        invoice.ConvRate = 1
        ' Copying both the ID and the code ties the invoice to the saved contact. The reference
        ' becomes the code plus "1", e.g. ALPHA1.
        invoice.Contact.ContactID = contact.ContactID
        invoice.Contact.Code = contact.Code
        invoice.Reference = contact.Code & "1"
        line.VATCode = engine.GetVatCode(1)
        line.BaseNet = net
        ' VAT comes from the line's own default for its code and net, and gross is net plus that
        ' VAT. The three amounts therefore agree before TotalInvoice sums the lines into the
        ' invoice.
        line.BaseVat = line.DefaultVatAmount
        line.BaseGross = line.BaseNet + line.BaseVat
        invoice.Lines.Add(line)
        invoice.TotalInvoice()
        ' The casts assume the raise methods return the sales and purchase invoice types; any
        ' other type raises InvalidCastException.
        If sales Then Return engine.PostManualSalesInvoice(CType(invoice, cSalesInvoice), 1, False)
        Return engine.PostPurchaseInvoice(CType(invoice, cPurchaseInvoice), 1, False)
    End Function

    Private Shared Function NewCompany() As appEngine
        ' Each call makes its own file in a new random temp folder, so tests never share company
        ' data.
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "Books.mdb")
        Dim company As New cCompany
        company.Name = "Report Test Ltd"
        ' The company object NewCompany returns is the one later passed to the settings. The
        ' connection string is the provider prefix followed by the file path and a semicolon.
        company = appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
        Dim connect As String = GLOBALS.DBProvider & file & ";"
        appEngine.ImportCharts(connect)
        ' Registered for standard VAT accounting, as the new-company wizard stores it.
        Dim settings As New appEngine(connect, True)
        settings.SetAppEngineSettings(company, VatRegistration.StandVatAcc, False, "", "", 1, 0, Date.Now, "user", "network", 1, False)
        ' SaveSettings writes the settings into the file, so the engines opened below read the
        ' standard VAT registration.
        settings.SaveSettings(connect)
        ' Monthly period end dates are built in the file before anything is posted.
        Call New CalculatePeriodEndDates().Calculate(connect, PeriodEndType.Monthly, New Date(2026, 1, 31), True, False)

        Dim customer As New cCustomer(connect)
        customer.Code = "ALPHA"
        customer.Name = "Alpha Stores"
        ' Each contact gets one empty address before Save.
        customer.Addresses.Add(New cAddress(connect))
        customer.Save()
        Dim supplier As New cSupplier(connect)
        supplier.Code = "DELTA"
        supplier.Name = "Delta Parts"
        supplier.Addresses.Add(New cAddress(connect))
        supplier.Save()
        ' This engine is opened after both contacts are saved. Both postings must return -1, or
        ' the company is not built.
        Dim engine As New appEngine(connect, True)
        Assert.Equal(-1, Post(engine, customer, True, 100))
        Assert.Equal(-1, Post(engine, supplier, False, 40))

        ' Save assigns the StockID that the stock level below needs.
        Dim stock As New cStock(connect)
        stock.Code = "WID01"
        stock.Description = "Widget"
        stock.Cost = 7.5
        stock.NominalAccount = engine.GetNominalAccount("4000")
        stock.Save()
        Dim bin As New cBin(connect)
        ' Bin 1 is loaded by its ID. A stock level row linking the item to that bin is saved
        ' before goods are received into it.
        bin.BinID = 1
        bin.Refresh()
        Dim level As New cStockLevel(connect)
        level.Bin = bin
        level.StockID = stock.StockID
        level.Save()
        ' Twelve units are received under reference GRN1, which is why stock valuation later shows
        ' 12 at 7.50.
        engine.ReceiveGoods(stock, bin, 12, New Date(2026, 3, 31), "GRN1", "GoodsIn", 0, 1)
        ' A fresh engine is returned so it reads everything written above. RunDate is set to
        ' today, which the trial balance and balance sheet tests use as their end date.
        engine = New appEngine(connect, True)
        engine.RunDate = Date.Today
        Return engine
    End Function

    ''' <summary>Opens a report window as the report option screens do, through the windows manager, and checks the viewer.</summary>
    Private Shared Sub Check(ByVal open As Action(Of finWindowsManager), ByVal viewerShows As Action(Of ReportViewer))
        ' The form is an MDI container and is shown before the manager is made. Find then reaches
        ' report windows through the form's MdiClient child control.
        Using main As New Form
            main.IsMdiContainer = True
            main.Show()
            ' StartAfresh runs before each new manager is created for this form.
            OneWindowsManager.StartAfresh()
            Dim manager As New finWindowsManager(main)
            Try
                open(manager)
                viewerShows(Find(Of ReportViewer)(main))
            Finally
                ' Disposing in Finally releases the manager even when opening or the assertions
                ' throw. The Using block then disposes the main form.
                manager.Dispose()
            End Try
        End Using
    End Sub

    ''' <summary>The customer and supplier report options of that type, OK pressed as the user does.</summary>
    Private Shared Function FromOptions(ByVal engine As appEngine, ByVal type As Contact.UI.Win.ReportType) As Action(Of finWindowsManager)
        ' The options screen needs its manager, engine and report type before Show. Pressing OK
        ' opens the report with the screen's default selections through the manager.
        Return Sub(manager)
                   Dim options As New Contact.UI.Win.ReportSelectOptions
                   options.WindowsManager = manager
                   options.setAppEngine = engine
                   options.setFormType = type
                   options.Show()
                   options.cmdOk.PerformClick()
               End Sub
    End Function

    ''' <summary>The report viewer of that type with the options' arguments, in a window of its own.</summary>
    Private Shared Function Viewer(ByVal engine As appEngine, ByVal type As ReportViewer.eReportType, ByVal arguments As Collection) As Action(Of finWindowsManager)
        ' Type, engine and positional parameters are all set before CreateForm hosts the viewer as
        ' a "Generic" window, passing the report type's name and the Introduction tab.
        Return Sub(manager)
                   Dim report As New ReportViewer
                   report.nReportType = type
                   report.setAppEngine = engine
                   report.reportParameters = arguments
                   manager.CreateForm(report, "Generic", type.ToString(), GenericForm.genTabs.Introduction)
               End Sub
    End Function

    <Fact>
    Public Sub AgedDebtorsFromTheirOptionsShowTheCustomersBalance()
        Dim engine As appEngine = NewCompany()
        Check(FromOptions(engine, Contact.UI.Win.ReportType.Aged_Debtors),
              Sub(viewer)
                  ' OK on the aged debtors options must open the AgedDebtorsCreditors viewer type.
                  ' The customer's current column holds the 120 gross of the 100 net invoice.
                  Assert.Equal(ReportViewer.eReportType.AgedDebtorsCreditors, CType(viewer.nReportType, ReportViewer.eReportType))
                  Dim debtor As DataRow = Shown(viewer, "Command").Select("Code = 'ALPHA'").Single()
                  Assert.Equal(120.0, CDbl(debtor("Current")), 2)
              End Sub)
    End Sub

    <Fact>
    Public Sub AgedCreditorsFromTheirOptionsShowOnlyTheSuppliers()
        Dim engine As appEngine = NewCompany()
        ' Comparing with a one-element array also fails on any extra row, so the customer must not
        ' appear.
        Check(FromOptions(engine, Contact.UI.Win.ReportType.Aged_Creditors),
              Sub(viewer) Assert.Equal({"DELTA"}, Shown(viewer, "Command").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("Code")))))
    End Sub

    <Fact>
    Public Sub SupplierListFromItsOptionsShowsTheSuppliers()
        Dim engine As appEngine = NewCompany()
        Check(FromOptions(engine, Contact.UI.Win.ReportType.Supp_List),
              Sub(viewer)
                  ' The supplier list must exclude the customer. Select("Supplier") keeps rows
                  ' whose boolean Supplier column is true, and exactly one such business-rules row
                  ' is expected.
                  Assert.Equal(ReportViewer.eReportType.Supplier_List, CType(viewer.nReportType, ReportViewer.eReportType))
                  Assert.Equal("Delta Parts", Shown(viewer, "tblContact").Select("Code = 'DELTA'").Single()("Name"))
                  Assert.Empty(Shown(viewer, "tblContact").Select("Code = 'ALPHA'"))
                  Assert.True(CBool(Shown(viewer, "tblBusinessRules").Select("Supplier").Single()("Supplier")))
              End Sub)
    End Sub

    <Fact>
    Public Sub TrialBalanceDebitsEqualCredits()
        Dim engine As appEngine = NewCompany()
        ' As BRAROZO.SME.Ledger.UI.Win's options pass them for a trial balance over all dates.
        Dim arguments As New Collection
        ' Positional arguments: the option button, its caption, an empty value, the date field
        ' name, a from date, and RunDate as the to date.
        arguments.Add(DateSelector.OPT_BUTTONS.BUTTON_ALL_TRANS)
        arguments.Add("All Transactions")
        arguments.Add("")
        arguments.Add("Date")
        arguments.Add("01/01/1900")
        arguments.Add(engine.RunDate)
        Check(Viewer(engine, ReportViewer.eReportType.TrialBalanceActive, arguments),
              Sub(viewer)
                  Dim rows As DataTable = Shown(viewer, "qrySelectTrialBalance")
                  ' Debit and credit totals must match to two decimal places. Account 1100 carries
                  ' the 120 gross sale as a debit.
                  Assert.Equal(CDbl(rows.Compute("SUM(Debit)", "")), CDbl(rows.Compute("SUM(Credit)", "")), 2)
                  Assert.Equal(120.0, CDbl(rows.Select("AnalysisCode1 = '1100'").Single()("Debit")), 2)
              End Sub)
    End Sub

    <Fact>
    Public Sub StockValuationShowsTheLevelAndCost()
        Dim engine As appEngine = NewCompany()
        ' As BRAROZO.SME.Stock.UI.Win's options pass them for every bin and category, not grouped.
        Dim arguments As New Collection
        ' Empty bin and category collections, Nothing for the filter caption and "None" for
        ' grouping select every bin and category, ungrouped.
        arguments.Add(New Collection)
        arguments.Add(New Collection)
        arguments.Add(Nothing)
        arguments.Add("None")
        Check(Viewer(engine, ReportViewer.eReportType.StockValuation, arguments),
              Sub(viewer)
                  ' Single also checks there is just one stock item and one bin stock row.
                  Assert.Equal(7.5, CDbl(Shown(viewer, "tblStock").Rows.Cast(Of DataRow)().Single()("Cost")), 2)
                  Assert.Equal(12.0, CDbl(Shown(viewer, "tblBinStock").Rows.Cast(Of DataRow)().Single()("CurrentLevel")), 2)
              End Sub)
    End Sub

    <Fact>
    Public Sub StockValuationOfABinShowsThatBinsStock()
        Dim engine As appEngine = NewCompany()
        ' A second bin is saved but holds no stock. Only bin 1 is in the filter, so tblBin must
        ' contain just that bin and tblStock just the one item.
        Dim shelf As New cBin(engine.ConnectionBroker)
        shelf.Description = "Shelf A1"
        shelf.Save()
        ' As BRAROZO.SME.Stock.UI.Win's options pass them for the default bin chosen, every category.
        Dim bins As New Collection
        bins.Add(1)
        Dim arguments As New Collection
        arguments.Add(bins)
        arguments.Add(New Collection)
        arguments.Add("Filter By: Bin")
        arguments.Add("None")
        Check(Viewer(engine, ReportViewer.eReportType.StockValuation, arguments),
              Sub(viewer)
                  Assert.Equal("WID01", Shown(viewer, "tblStock").Rows.Cast(Of DataRow)().Single()("StockCode"))
                  Assert.Equal(1, CInt(Shown(viewer, "tblBin").Rows.Cast(Of DataRow)().Single()("BinID")))
              End Sub)
    End Sub

    <Fact>
    Public Sub Vat100ShowsTheBoxesOfThePostedInvoices()
        Dim engine As appEngine = NewCompany()
        ' The VAT options screen is driven through its controls by name: all dates selected, then
        ' OK.
        Check(Sub(manager)
                  Dim options As New Ledger.UI.Win.DateRangeVATReport
                  options.setFormType = Ledger.UI.Win.DateRangeVATReport.formUse.VAT_100
                  options.setAppEngine = engine
                  options.WindowsManager = manager
                  options.Show()
                  CType(options.Controls.Find("rbAll", True)(0), RadioButton).Checked = True
                  CType(options.Controls.Find("cmdOK", True)(0), Button).PerformClick()
              End Sub,
              Sub(viewer)
                  Dim boxes As DataRow = Shown(viewer, "Table2").Rows.Cast(Of DataRow)().Single()
                  ' Worked boxes: output VAT 20 on the 100 sale, input VAT 8 on the 40 purchase,
                  ' box 5 is 20 less 8, which is 12, and boxes 6 and 7 hold the nets 100 and 40.
                  Assert.Equal(20.0, CDbl(boxes("TotalBoxNo1")), 2)
                  Assert.Equal(8.0, CDbl(boxes("TotalBoxNo4")), 2)
                  Assert.Equal(12.0, CDbl(boxes("TotalBoxNo5")), 2)
                  Assert.Equal(100.0, CDbl(boxes("TotalBoxNo6")), 2)
                  Assert.Equal(40.0, CDbl(boxes("TotalBoxNo7")), 2)
              End Sub)
    End Sub

    <Fact>
    Public Sub ControlAccountsAndQuickFiguresShowTheSubGroupBalances()
        Dim engine As appEngine = NewCompany()
        ' The control accounts report is opened with Nothing as its parameters.
        Check(Viewer(engine, ReportViewer.eReportType.NominalControlAccounts, Nothing),
              Sub(viewer)
                  Dim rows As DataTable = Shown(viewer, "tblNominalControlAccounts")
                  ' 1100 holds the 120 gross sale and 2100 the 48 gross purchase (40 plus 8 VAT).
                  ' 2200's 12 equals the 20 output VAT less the 8 input VAT.
                  Assert.Equal(120.0, CDbl(rows.Select("Code = '1100'").Single()("Debits")), 2)
                  Assert.Equal(48.0, CDbl(rows.Select("Code = '2100'").Single()("Credits")), 2)
                  Assert.Equal(12.0, CDbl(rows.Select("Code = '2200'").Single()("Credits")), 2)
              End Sub)
        ' As BRAROZO.SME.Ledger.UI.Win's Quick Figures passes them: the stocks and work in progress typed.
        Dim arguments As New Collection
        ' The figures are passed as text: closing stock 90.00, then work in progress 0.00.
        arguments.Add("90.00")
        arguments.Add("0.00")
        Check(Viewer(engine, ReportViewer.eReportType.QuickFigures, arguments),
              Sub(viewer)
                  Dim rows As DataTable = Shown(viewer, "QuickFigures")
                  Assert.Equal(100.0, CDbl(rows.Select("Description = 'Turnover'").Single()("Value")), 2)
                  Assert.Equal(-40.0, CDbl(rows.Select("Description = 'Cost of Sales'").Single()("Value")), 2)
                  ' Gross profit 150 is turnover 100, plus the typed stock of 90, less cost of
                  ' sales 40. Creditors appear negative (-48) while debtors are positive (120).
                  Assert.Equal(150.0, CDbl(rows.Select("Description = 'Gross Profit'").Single()("Value")), 2)
                  Assert.Equal(120.0, CDbl(rows.Select("Description = 'Debtors Control'").Single()("Value")), 2)
                  Assert.Equal(-48.0, CDbl(rows.Select("Description = 'Creditors Control'").Single()("Value")), 2)
              End Sub)
    End Sub

    <Fact>
    Public Sub QuickFiguresNameNetCurrentLiabilitiesWhenLiabilitiesExceedTheAssets()
        ' Only the connection string of the built company is kept; a new engine is opened after
        ' the extra supplier is saved.
        Dim connect As String = NewCompany().ConnectionBroker
        ' A second supplier's invoice of 200 net: creditors 288 against current assets of 238.
        Dim supplier As New cSupplier(connect)
        supplier.Code = "OMEGA"
        supplier.Name = "Omega Tools"
        supplier.Addresses.Add(New cAddress(connect))
        supplier.Save()
        Dim engine As New appEngine(connect, True)
        Assert.Equal(-1, Post(engine, supplier, False, 200))
        Dim arguments As New Collection
        arguments.Add("90.00")
        arguments.Add("0.00")
        Check(Viewer(engine, ReportViewer.eReportType.QuickFigures, arguments),
              Sub(viewer) Assert.Equal(-50.0, CDbl(Shown(viewer, "QuickFigures").Select("Description = 'Net Current Liabilities'").Single()("Value")), 2))
    End Sub

    <Fact>
    Public Sub StockCodeTablesShowTheUnits()
        Dim engine As appEngine = NewCompany()
        ' As BRAROZO.SME.Stock.UI.Win's options pass them: categories, bins and units included.
        Dim arguments As New Collection
        ' Three True flags include categories, bins and units. The new file is expected to already
        ' hold at least one stock unit.
        arguments.Add(True)
        arguments.Add(True)
        arguments.Add(True)
        Check(Viewer(engine, ReportViewer.eReportType.StockCodeTables, arguments),
              Sub(viewer) Assert.NotEqual(0, Shown(viewer, "refStockUnits").Rows.Count))
    End Sub

    <Fact>
    Public Sub FixedAssetsListEachFixedAssetAccount()
        Dim engine As appEngine = NewCompany()
        Check(Viewer(engine, ReportViewer.eReportType.FixedAssets, Nothing),
              Sub(viewer)
                  Dim rows As DataTable = Shown(viewer, "FixedAssets")
                  ' The standard chart is expected to hold exactly eight fixed asset accounts,
                  ' plant and machinery among them.
                  Assert.Contains("Plant and machinery", rows.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("Description"))))
                  Assert.Equal(8, rows.Rows.Count)
              End Sub)
    End Sub

    <Fact>
    Public Sub AuditTrailNamesJournalsAndBankReceipts()
        Dim engine As appEngine = NewCompany()
        Dim journal As New Ledger.cJournalList
        ' A balanced journal of -25 to 7600 and +25 to 9998 under batch J1, both with VAT code 9.
        For Each posting As KeyValuePair(Of String, Double) In {New KeyValuePair(Of String, Double)("7600", -25), New KeyValuePair(Of String, Double)("9998", 25)}
            Dim item As New Ledger.cJournalItem(engine.ConnectionBroker)
            item.NominalAccount = engine.GetNominalAccount(posting.Key)
            item.BaseAmount = posting.Value
            item.TransDate = New Date(2026, 3, 31)
            item.BatchRef = "J1"
            item.VATCode = engine.GetVatCode("9")
            journal.Add(item)
        Next
        Assert.Equal(-1, engine.PostJournalEntries(journal, False))
        Dim receipt As New Ledger.cJournalList
        Dim income As New Ledger.cJournalItem(engine.ConnectionBroker)
        income.NominalAccount = engine.GetNominalAccount("4900")
        income.BaseAmount = 30
        income.TransDate = New Date(2026, 3, 31)
        income.VATCode = engine.GetVatCode("9")
        receipt.Add(income)
        ' A bank receipt of 30 to 4900 through bank account 6400. Both this and the journal
        ' posting must return -1.
        Assert.Equal(-1, engine.PostBankTransaction(False, receipt, engine.GetNominalAccount("6400").AccountID, 1, True))

        ' As the audit trail grid names each row's type.
        Dim audit As New cAuditTrailList
        audit.Populate(engine.ConnectionBroker)
        ' Each audit record's RecordType is turned into the name the audit grid shows, so the test
        ' checks names rather than raw codes.
        Dim types As IEnumerable(Of String) = audit.Cast(Of auditTrail)().Select(Function(a) New Functions.Functions().getTransTypeString(a.RecordType))
        Assert.Contains("Journal Entry", types)
        Assert.Contains("Bank Receipt", types)
    End Sub

    <Fact>
    Public Sub AuditTrailDateRangeKeepsTheRowsInTheRange()
        Dim engine As appEngine = NewCompany()
        ' The folder the screen writes its rows to, as the program's installer makes it.
        Directory.CreateDirectory(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), Application.CompanyName))
        Dim audit As New Invoice.UI.Win.AuditTrailGrid
        audit.AppEngine = engine
        ' GridCompany.Show hosts the grid screen in a form that the Using block disposes. The
        ' screen writes its rows to AuditTrails.xml in the folder created above.
        Using form As Form = GridCompany.Show(audit)
            ' The rows the screen writes out carry each value under its own column.
            Dim written As New DataSet
            written.ReadXml(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), Application.CompanyName, "AuditTrails.xml"))
            ' The NominalCode values are compared in order, grid row against written row, so a
            ' shifted or swapped column fails.
            Assert.Equal(GridCompany.Grid(audit, "grdAuditTrail").Rows.Cast(Of Infragistics.Win.UltraWinGrid.UltraGridRow)().Select(Function(r) CStr(r.Cells("NominalCode").Value)),
                         written.Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("NominalCode"))))
            Dim shown As Func(Of Date, Date, Integer) =
                Function(fromDate, toDate)
                    ' Each call selects the date range option, sets both pickers, presses update
                    ' and counts the grid rows not filtered out.
                    CType(audit.Controls.Find("rbDateRange", True)(0), RadioButton).Checked = True
                    ' Picked on the calendar, which keeps the time of day.
                    CType(audit.Controls.Find("dateFrom", True)(0), DateTimePicker).Value = fromDate.Add(Date.Now.TimeOfDay)
                    CType(audit.Controls.Find("dateTo", True)(0), DateTimePicker).Value = toDate.Add(Date.Now.TimeOfDay)
                    CType(audit.Controls.Find("cmdUpdate", True)(0), Button).PerformClick()
                    Return GridCompany.Grid(audit, "grdAuditTrail").Rows.Cast(Of Infragistics.Win.UltraWinGrid.UltraGridRow)().Count(Function(r) Not r.IsFilteredOut)
                End Function
            ' A whole-month range and a single-day range both keep the two rows the test expects,
            ' even though the pickers carry a time of day. A range whose start is after its end
            ' keeps none.
            Assert.Equal(2, shown(#3/1/2026#, #3/31/2026#))
            Assert.Equal(2, shown(#3/31/2026#, #3/31/2026#))
            Assert.Equal(0, shown(#4/1/2026#, #3/1/2026#))
        End Using
    End Sub

    <Fact>
    Public Sub StatementsShowTheCompanyDetailsTheyRead()
        Dim engine As appEngine = NewCompany()
        Dim address As New cAddress(engine.ConnectionBroker)
        ' The company's own contact ID comes from CurrentCompany; the saved address belongs to the
        ' company, not to the customer.
        address.ContactID = CType(engine.CurrentCompany, CContact).ContactID
        address.Address1 = "1 High Street"
        address.Save()
        ' As BRAROZO.SME.Contact.UI.Win's statement options pass them: the statement lines, all transactions, no period range, paid hidden.
        Dim lines As New DataTable("Statement")
        ' Columns added by name only are string columns. The single row names invoice 1, contact
        ' 2, period 1, code ALPHA and reference ALPHA1.
        For Each column As String In New String() {"InvoiceID", "ContactID", "PeriodID", "Code", "TransDate", "Reference"}
            lines.Columns.Add(column)
        Next
        lines.Rows.Add(1, 2, 1, "ALPHA", "31/03/2026", "ALPHA1")
        Dim arguments As New Collection
        arguments.Add(lines)
        arguments.Add(True)
        arguments.Add(False)
        arguments.Add(True)
        ' The statement's customer details and age analysis are those of its customer, not the supplier's.
        Check(Viewer(engine, ReportViewer.eReportType.Customer_Statements, arguments),
              Sub(viewer)
                  ' The address row with the new first line must carry the company's name.
                  ' tblContact and Command must each hold only the customer's name.
                  Assert.Equal("Report Test Ltd", Shown(viewer, "qrySelectActiveAddresses").Select("Address1 = '1 High Street'").Single()("Name"))
                  Assert.Equal({"Alpha Stores"}, Shown(viewer, "tblContact").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("Name"))))
                  Assert.Equal({"Alpha Stores"}, Shown(viewer, "Command").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("Name"))))
              End Sub)
    End Sub

    <Fact>
    Public Sub PrintedInvoiceShowsTheCompanyDetails()
        Dim engine As appEngine = NewCompany()
        Dim address As New cAddress(engine.ConnectionBroker)
        address.ContactID = CType(engine.CurrentCompany, CContact).ContactID
        address.Address1 = "1 High Street"
        address.Save()
        ' As the trading invoice screen prints the posted invoice, with captions.
        Dim report As New CrystalDecisions.CrystalReports.Engine.ReportDocument
        ' Builds the printed report for invoice 1 as a trading invoice into the ReportDocument the
        ' viewer control shows.
        Dim invoice As New InvoiceReports.InvoiceReport(engine.ConnectionBroker, report, 1, "", InvoiceType.TradingInvoice, False, True, False, 0, 0, 0, False)
        Using viewer As New ReportViewerControl(report)
            viewer.Show()
            Assert.Equal("1 High Street", Shown(viewer, "qrySelectPrintedInvoiceCoDetails").Rows(0)("Address1"))
            ' Only invoice 1 may appear in tblInvoice, and the company details row carries the
            ' address saved above.
            Assert.Equal({1}, Shown(viewer, "tblInvoice").Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("InvoiceID"))))
        End Using
    End Sub

    <Fact>
    Public Sub PeriodEndReportsShowTheProfitOfThePostedInvoices()
        Dim engine As appEngine = NewCompany()
        ' A telephone bill of 10 and rent of 5 paid from the bank.
        PeriodUIWinTests.PostJournals(engine, New Dictionary(Of String, Double) From {{"7200", -10}, {"7300", -5}, {"6400", 15}})
        ' As Period > Period End > Print Reports builds them for the current year, on a fresh draft ledger.
        TableOperations.DropTable(engine.ConnectionBroker, "tblDraftLedger")
        ' The draft ledger table is dropped and recreated, so the reports read a draft built from
        ' the current postings.
        engine.CreateDraftNominalLedgerTable()
        Dim accounts As New YearEndReports.ManagementReport(engine.ConnectionBroker, "Report Test Ltd", engine.NominalFormat, ReportMode.Draft, -1)
        Using viewer As New ReportViewerControl(accounts.Report)
            viewer.Show()
            Dim rows As DataTable = Shown(viewer, "ManagementAccs")
            ' This year's balances: sales 100 and purchases 40 from the invoices, telephone 10 and
            ' rent 5 from the journals.
            Assert.Equal(100.0, CDbl(rows.Select("SubGroupDesc = 'Sales'").Single()("BalTY")))
            Assert.Equal(40.0, CDbl(rows.Select("SubGroupDesc = 'Purchases'").Single()("BalTY")))
            Assert.Equal(10.0, CDbl(rows.Select("SubGroupDesc = 'Telephone'").Single()("BalTY")))
            Assert.Equal(5.0, CDbl(rows.Select("SubGroupDesc = 'Rent and rates'").Single()("BalTY")))
        End Using
        ' Profit & Loss 45 is 100 less 40, less 10, less 5. Supplier creditors 48 is the 40 net
        ' purchase plus its 8 VAT.
        Dim sheet As New YearEndReports.BalanceSheetReport(engine.ConnectionBroker, "Report Test Ltd", ReportMode.Draft, engine.RunDate.ToShortDateString(), engine.NominalFormat, -1)
        Using viewer As New ReportViewerControl(sheet.Report)
            viewer.Show()
            Dim rows As DataTable = Shown(viewer, "BalanceSheet")
            Assert.Equal(45.0, CDbl(rows.Select("SubGroupDesc = 'Profit & Loss'").Single()("BalTY")))
            Assert.Equal(48.0, CDbl(rows.Select("SubGroupDesc = 'Supplier Creditors'").Single()("BalTY")))
        End Using
    End Sub

End Class
