' Posts sales invoices through the invoice screens inside a real MDI host with windows and toolbar
' managers. The first test saves a manual invoice, then opens the sales invoice list in the same
' manager and toolbar to read the row back. The second test posts a trading invoice and ends its
' sales period. It then saves an amendment dated in the next period and checks the posted balance,
' the paid amount and the message shown. Finally blocks dispose the manager whether or not the
' asserts pass.
Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Invoice.UI.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinToolbars

''' <summary>
''' BRAROZO.SME.Invoice.UI.Win ManualInvoice and InvoiceList: a manual sales invoice posted through its screen on a
''' company file made by appEngine.NewCompany, then shown by the sales invoice list.
''' </summary>
Public Class InvoiceUIWinTests

    ''' <summary>
    ''' Searches the whole control tree by name and takes the first match. No match fails with an
    ''' index error.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    <Fact>
    Public Sub ManualSalesInvoiceIsPostedAndListedWithItsVAT()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "Books.mdb")
        Dim company As New cCompany
        company.Name = "Invoice Test Ltd"
        appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
        Dim connect As String = GLOBALS.DBProvider & file & ";"
        appEngine.ImportCharts(connect)

        Dim customer As New cCustomer(connect)
        customer.Code = "ACME"
        customer.Name = "Acme Ltd"
        customer.EECCode = New cECCode(connect)
        customer.EECCode.Code = "GB"
        customer.Addresses.Add(New cAddress(connect))
        customer.Save()
        Dim engine As New appEngine(connect, True)
        engine.RunDate = Date.Today

        Using main As New Form
            main.IsMdiContainer = True
            main.Show()
            ' Resets the shared windows state before this host's manager is made.
            OneWindowsManager.StartAfresh()
            Dim manager As New finWindowsManager(main)
            Dim toolbars As New UltraToolbarsManager
            toolbars.DockWithinContainer = main
            ' One toolbar is made here and given to both the invoice screen and the list.
            Dim toolbar As UltraToolbar = toolbars.Toolbars.AddToolbar("Toolbar")
            Try
                Dim screen As New ManualInvoice(connect, eInvoiceLedger.invoiceSales)
                screen.ConnectString = connect
                screen.AppEngine = engine
                screen.WindowsManager = manager
                screen.Toolbar = toolbar
                screen.ToolbarManager = toolbars
                screen.Dock = DockStyle.Fill
                manager.CreateForm(screen, "Customers", "Sales Manual Invoicing", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.SalesInvoice)

                Dim account As UltraCombo = Find(Of UltraCombo)(screen, "UltraCombo1")
                ' The first account row is chosen, then the drop-down is opened and closed, as a
                ' user picks an account.
                account.SelectedRow = account.Rows(0)
                account.ToggleDropdown()
                account.ToggleDropdown()
                Dim grid As UltraGrid = Find(Of UltraGrid)(screen, "grdInvoice")
                ' The net is set straight on the cell rather than typed, so the screen is marked
                ' as changed by hand before saving.
                screen.ChangesMade = True
                grid.Rows(0).Cells("BASENET").Value = 100
                Assert.NotEqual(SaveReturnEnum.SaveFail, screen.SaveData(False))

                ' The list is opened after the save, in the same manager, so it reads the invoice
                ' just posted.
                Dim list As New InvoiceList(InvoiceList.enumLedgerType.Sales)
                list.AppEngine = engine
                list.ConnectString = connect
                list.WindowsManager = manager
                list.Toolbar = toolbar
                list.ToolbarManager = toolbars
                list.Dock = DockStyle.Fill
                manager.CreateForm(list, "Customers", "Sales Invoices", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.None)
                ' Single requires exactly one invoice row in the list.
                Dim shown As UltraGridRow = Assert.Single(Find(Of UltraGrid)(list, "grdInvoiceList").Rows.Cast(Of UltraGridRow)())
                Assert.Equal("ACME", shown.Cells("CONTACTCODE").Text)
                Assert.Equal(100.0, CDbl(shown.Cells("BASEINVOICENET").Value), 2)
                ' 20 on 100 net is a fifth, compared to 2 decimal places.
                Assert.Equal(20.0, CDbl(shown.Cells("BASEVATTOTAL").Value), 2)
            Finally
                manager.Dispose()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub TradingInvoiceAmendedAfterItsPeriodClosedIsLeftAsItWas()
        Dim connect As String = GridCompany.NewEngine("Amend Trading Ltd").ConnectionBroker
        Dim customer As New cCustomer(connect)
        customer.Code = "ACME"
        customer.Name = "Acme Ltd"
        customer.EECCode = New cECCode(connect)
        customer.EECCode.Code = "GB"
        customer.Addresses.Add(New cAddress(connect))
        customer.Save()
        ' The invoice posted in January, the first period.
        TradingInvoiceTests.EnterAndPost(connect, eInvoiceFormat.invoiceTrading,
            Sub(grid)
                Find(Of Infragistics.Win.UltraWinEditors.UltraDateTimeEditor)(grid.FindForm(), "dtEdInvDate").DateTime = #1/20/2026#
                TradingInvoiceTests.Pick(grid, 0, "*")
                TradingInvoiceTests.Press(grid, Keys.Tab)
                grid.Rows(0).Cells("STOCKDESC").Value = "Consulting"
                ' A single line of 100 net.
                grid.Rows(0).Cells("BASENET").Value = 100
            End Sub)
        Dim engine As New appEngine(connect, True)
        engine.LookupCodes.Counters.InvoiceNo = 1
        engine.RunDate = Date.Today
        engine.PrintInvoicesBatch = True
        Dim seen As New List(Of String)
        Using main As New Form
            main.IsMdiContainer = True
            main.Show()
            OneWindowsManager.StartAfresh()
            Dim manager As New finWindowsManager(main)
            Dim toolbars As New UltraToolbarsManager
            toolbars.DockWithinContainer = main
            Try
                Dim amend As New TradingInvoice(connect) With {
                    .WindowsManager = manager, .ConnectString = connect, .AppEngine = engine, .InvoiceFormat = eInvoiceFormat.invoiceTrading,
                    .Toolbar = toolbars.Toolbars.AddToolbar("Toolbar"), .ToolbarManager = toolbars, .Editable = True, .Mode = eMode.Mode_Modify, .InvoiceID = 1}
                ' The screen is opened in modify mode on InvoiceID 1, the one invoice just posted.
                manager.CreateForm(amend, "Generic", "Trading Invoice: 1", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.NoDuplicates)
                ' January's sales period is ended while the invoice is open to amend; the amend is dated in February.
                Assert.True(engine.SalesPeriodEnd(False))
                Find(Of Infragistics.Win.UltraWinEditors.UltraDateTimeEditor)(amend, "dtEdInvDate").DateTime = #2/10/2026#
                ' seen is handed to AnswerOK and checked at the end for the closed-period message.
                Using answer As Timer = AnswerOK(seen)
                    amend.SaveData(False)
                End Using
            Finally
                manager.Dispose()
            End Try
        End Using
        ' The balance still stands at the first posting, 100 net + 20 VAT = 120. Nothing has been
        ' paid on the invoice.
        Assert.Equal(120.0, TradingInvoiceTests.Scalar(connect, "SELECT BalNow FROM tblBalances"), 2)
        Assert.Equal(0.0, TradingInvoiceTests.Scalar(connect, "SELECT BasePaid FROM tblInvoice WHERE InvoiceID = 1"), 2)
        Assert.Contains(seen, Function(s) s.Contains("closed period"))
    End Sub

End Class
