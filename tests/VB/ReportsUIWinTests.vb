' Opens reports in the report viewer on fresh company files and checks what the viewer lists: its
' parameter list of names and values, and the rows of its grids. Find is a depth-first search used
' to reach the ListView, grids and tabs inside a viewer. One test places a ReportViewer directly
' on a plain form; the others drive option screens through a ToolbarKeysTests host, whose manager
' opens the report window. Arguments are built in the order the option screens pass them.
Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Invoice
Imports BRAROZO.SME.Reports.UI.Win
Imports Infragistics.Win.UltraWinGrid

''' <summary>
''' BRAROZO.SME.Reports.UI.Win ReportViewer: the nominal ledger report (a compiled report class) opened on a company file
''' made by appEngine.NewCompany with the standard chart.
''' </summary>
Public Class ReportsUIWinTests

    ''' <summary>
    ''' Returns the first control of type T in depth-first order, testing each child before its own
    ''' children, or Nothing when none exists.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal parent As Control) As T
        For Each child As Control In parent.Controls
            If TypeOf child Is T Then Return CType(child, T)
            Dim found As T = Find(Of T)(child)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub NominalLedgerReportShowsTheChartsAccounts()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "Books.mdb")
        Dim company As New cCompany
        company.Name = "Report Test Ltd"
        ' The returned company is not needed here; the file itself is what the engine below opens.
        appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
        Dim connect As String = GLOBALS.DBProvider & file & ";"
        appEngine.ImportCharts(connect)
        Dim engine As New appEngine(connect, False)

        ' As BRAROZO.SME.Ledger.UI.Win's report options pass them for all accounts over all transactions.
        Dim arguments As New Collection
        ' Ten positional arguments: an empty account collection, a flag, the all-transactions
        ' option and its caption, an empty value, the date field name, a from date, RunDate, and
        ' two more flags.
        arguments.Add(New Collection)
        arguments.Add(False)
        arguments.Add(DateSelector.OPT_BUTTONS.BUTTON_ALL_TRANS)
        arguments.Add("All Transactions")
        arguments.Add("")
        arguments.Add("Date")
        arguments.Add("01/01/1900")
        arguments.Add(engine.RunDate)
        arguments.Add(True)
        arguments.Add(True)

        Using form As New Form
            Dim viewer As New ReportViewer
            viewer.nReportType = ReportViewer.eReportType.Nominal_Ledger
            viewer.setAppEngine = engine
            viewer.reportParameters = arguments
            viewer.Dock = DockStyle.Fill
            form.Controls.Add(viewer)
            ' The form is shown before the viewer's ListView and grid are searched.
            form.Show()

            Dim parameters As ListView = Find(Of ListView)(viewer)
            Dim shown As New Dictionary(Of String, String)
            ' Subitem 1 holds the parameter name and subitem 2 its value. A repeated name keeps
            ' its last value.
            For Each item As ListViewItem In parameters.Items
                shown(item.SubItems(1).Text) = item.SubItems(2).Text
            Next
            Assert.Equal("Report Test Ltd", shown("pfCompanyName"))
            Assert.Equal("Nominal Ledger Report", shown("pfReportTitle"))
            ' No range: no balance brought forward, whatever was asked.
            Assert.Equal("False", shown("pfShowBalance"))

            Dim grid As DataGridView = Find(Of DataGridView)(viewer)
            Dim codes As New List(Of String)
            For Each row As DataGridViewRow In grid.Rows
                ' Collects AnalysisCode1 from every grid row. Account 6400 from the standard chart
                ' must be among them.
                codes.Add(CStr(row.Cells("AnalysisCode1").Value))
            Next
            Assert.Contains("6400", codes)
        End Using
    End Sub

    <Fact>
    Public Sub CustomerHistoryOfTheTickedCustomerShowsThatCustomerOnly()
        ' Each customer is saved with an empty address and gets a gross invoice posted, which must
        ' return -1.
        Dim engine As appEngine = ToolbarKeysTests.NewEngine()
        ' Two customers, each with a posted sales invoice of 100 net.
        For Each code As String In {"ALPHA", "BETA"}
            Dim customer As New cCustomer(engine.ConnectionBroker)
            customer.Code = code
            customer.Name = code & " Stores"
            customer.Addresses.Add(New cAddress(engine.ConnectionBroker))
            customer.Save()
            Dim invoice As cTransaction = engine.RaiseManualInvoice(InvoiceSubType.Regular)
            invoice.TransDate = Date.Today
            invoice.CurrCode = engine.GetCurrencyCode("GBP")
            invoice.ConvRate = 1
            invoice.Contact.ContactID = customer.ContactID
            invoice.Contact.Code = code
            invoice.Reference = code & "1"
            Dim line As New cTransactionLine(engine.ConnectionBroker, VatLedger.Vat_Ledger_Sales)
            line.NominalAccount = engine.GetNominalAccount("4000")
            line.VATCode = engine.GetVatCode(1)
            line.BaseNet = 100
            line.BaseVat = line.DefaultVatAmount
            line.BaseGross = line.BaseNet + line.BaseVat
            invoice.Lines.Add(line)
            invoice.TotalInvoice()
            Assert.Equal(-1, engine.PostManualSalesInvoice(CType(invoice, cSalesInvoice), 1, False))
        Next
        ' A fresh engine is opened so the options screen reads both posted invoices.
        engine = New appEngine(engine.ConnectionBroker, True)

        Using host As New ToolbarKeysTests.Host
            Dim options As New Contact.UI.Win.ReportSelectOptions
            options.WindowsManager = host.Manager
            options.setAppEngine = engine
            options.setFormType = Contact.UI.Win.ReportType.Cust_History
            options.Show()
            ' All dates; ALPHA ticked in the contact grid, Print Selected, OK.
            CType(options.Controls.Find("rbAll", True)(0), RadioButton).Checked = True
            Dim grid As UltraGrid = CType(options.Controls.Find("grdContactList", True)(0), UltraGrid)
            ' The row is found by its bound ListObject, cast to cCustomer. Only ALPHA's Selected
            ' cell is ticked, and Single throws unless exactly one row has that code.
            grid.Rows.Cast(Of UltraGridRow)().Single(Function(r) CType(r.ListObject, cCustomer).Code = "ALPHA").Cells("Selected").Value = True
            CType(options.Controls.Find("rbPrintSelected", True)(0), RadioButton).Checked = True
            options.cmdOk.PerformClick()

            ' Finds the viewer the host's manager opened and its tblContact tab. The array
            ' comparison fails if BETA or any other contact is listed.
            Dim page As TabPage = Find(Of TabControl)(Find(Of ReportViewer)(host.Main)).TabPages.Cast(Of TabPage)().Single(Function(p) p.Text.EndsWith(": tblContact"))
            Dim shown As System.Data.DataTable = CType(CType(page.Controls(0), DataGridView).DataSource, System.Data.DataView).ToTable()
            Assert.Equal({"ALPHA"}, shown.Rows.Cast(Of System.Data.DataRow)().Select(Function(r) CStr(r("Code"))))
        End Using
    End Sub

    <Fact>
    Public Sub PurchaseDayBookOfTheCurrentPeriodNamesThatPeriodAsItsStart()
        Using host As New ToolbarKeysTests.Host
            ' The options screen is built with the report type, the host's manager and a fresh
            ' engine, then driven by control name.
            Dim options As New ReportOptions(Reports.UI.Win.ReportType.PurchaseDayBook, host.Manager, ToolbarKeysTests.NewEngine())
            options.Show()
            CType(options.Controls.Find("CurrentPeriod", True)(0), RadioButton).Checked = True
            CType(options.Controls.Find("OK", True)(0), Button).PerformClick()

            Dim shown As New Dictionary(Of String, String)
            For Each item As ListViewItem In Find(Of ListView)(Find(Of ReportViewerControl)(host.Main)).Items
                shown(item.SubItems(1).Text) = item.SubItems(2).Text
            Next
            ' The record selection formula must filter on the same period value the pfFilterFrom
            ' parameter shows; a pfFilterFrom of 3, for example, must give "({Command.PeriodId} =
            ' 3)".
            Assert.Equal("({Command.PeriodId} = " & shown("pfFilterFrom") & ")", shown("Record selection"))
        End Using
    End Sub

End Class
