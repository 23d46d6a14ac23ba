' Tests the sales invoice list by posting a service invoice on a fresh company, opening the list
' in a test host, making its first row active and raising one list tool through an Events object.
' Each test then checks the screen that opens or the stored totals. PostedInvoice prepares the
' company, FromList opens the list and raises the tool, and Opened finds the one open form in
' finWindowsManager.FormArray whose user control is of a given type. Totals are read back with
' TradingInvoiceTests.Scalar, where the asserted balance of 120 for a net 100 line is the gross
' that the other figures follow.
Imports System.Windows.Forms
Imports BRAROZO.SME
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Invoice.UI.Win
Imports Infragistics.Win.UltraWinGrid

''' <summary>
''' Customer > List Invoices: an invoice posted from its screen, then opened, modified and cancelled
''' from the list as the list's tools raise them, on a company file made by appEngine.NewCompany.
''' </summary>
Public Class SalesInvoiceListTests

    ' A service invoice of one line of 100 to ACME, posted from its screen.
    Private Shared Function PostedInvoice(ByVal name As String) As String
        ' Each test passes its own company name, so each works on its own company file; the
        ' connect string returned here is what FromList and every scalar query use.
        Dim connect As String = TradingInvoiceTests.NewCompany(name)
        TradingInvoiceTests.EnterAndPost(connect, eInvoiceFormat.invoiceService,
            Sub(grid)
                TradingInvoiceTests.Pick(grid, 0, "*")
                ' The net is set after the account is picked on row 0; the balance tests later
                ' read 120 for this 100.
                grid.Rows(0).Cells("BASENET").Value = 100
            End Sub)
        Return connect
    End Function

    ' The sales invoice list shows the company's invoices; its first row is chosen and the tool raised.
    Private Shared Sub FromList(ByVal host As ToolbarKeysTests.Host, ByVal connect As String, ByVal tool As Action(Of Financials.Win.Events.Events))
        Dim engine As New appEngine(connect, True)
        engine.RunDate = Date.Today
        ' As in TradingInvoiceTests.EnterAndPost: no starting number asked, invoices printed in batches.
        engine.LookupCodes.Counters.InvoiceNo = 1
        engine.PrintInvoicesBatch = True
        ' The footer the new-company wizard stores (blank); this company file was made without the wizard.
        engine.InvoiceFooter = ""
        ' The list is built for the sales ledger and given the host's windows manager, toolbar and
        ' toolbar manager before host.Open shows it.
        Dim list As New InvoiceList(InvoiceList.enumLedgerType.Sales)
        list.AppEngine = engine
        list.ConnectString = connect
        list.WindowsManager = host.Manager
        list.Toolbar = host.Toolbar
        list.ToolbarManager = host.Toolbars
        host.Open(list)
        Dim grid As UltraGrid = CType(list.Controls.Find("grdInvoiceList", True)(0), UltraGrid)
        ' Rows(0) needs at least one invoice on the list, or it throws before any tool is raised;
        ' a tool lambda that changes ActiveRow runs after this line, so its change wins.
        grid.ActiveRow = grid.Rows(0)
        ' A fresh Events object raises the tool, and DoEvents lets the UI work the tool queued run
        ' before the caller asserts.
        tool(New Financials.Win.Events.Events)
        Application.DoEvents()
    End Sub

    Private Shared Function Opened(Of T As Control)() As T
        ' Single fails the test if no open form, or more than one, holds a control of type T.
        Return finWindowsManager.FormArray.Cast(Of GenericForm)().Select(Function(f) f.UserControl).OfType(Of T)().Single()
    End Function

    <Fact>
    Public Sub OpenedServiceInvoiceShowsItsAccount()
        Dim connect As String = PostedInvoice("Open Ltd")
        Using host As New ToolbarKeysTests.Host
            FromList(host, connect, Sub(ev) ev.FireOpenOnInvoiceList())
            ' The combo's text is the customer account the posted invoice carries.
            Assert.Equal("ACME", Opened(Of TradingInvoice)().Controls.Find("UltraCombo1", True)(0).Text)
        End Using
    End Sub

    <Fact>
    Public Sub ModifiedInvoiceIsCreditedAndPostedAgain()
        Dim connect As String = PostedInvoice("Modify Ltd")
        Using host As New ToolbarKeysTests.Host
            FromList(host, connect, Sub(ev) ev.FireModifyOnInvoiceList())
            Dim screen As TradingInvoice = Opened(Of TradingInvoice)()
            ' Changes the line net from 100 to 150; ChangesMade is set by hand so that SaveData
            ' treats the screen as changed.
            CType(screen.Controls.Find("grdInvoice", True)(0), UltraGrid).Rows(0).Cells("BASENET").Value = 150
            screen.ChangesMade = True
            Assert.NotEqual(SaveReturnEnum.SAVE_ERR, screen.SaveData(False))
        End Using
        ' Worked: the original 100 net is reversed by a credit note (SubType 4) of -100 and the
        ' 150 line is posted again, so the balance goes 120 - 120 + 180 = 180 while the nominal
        ' entries still sum to zero.
        Assert.Equal(-100.0, TradingInvoiceTests.Scalar(connect, "SELECT BaseTotalNet FROM tblInvoice WHERE SubType = 4"), 2)
        Assert.Equal(180.0, TradingInvoiceTests.Scalar(connect, "SELECT BalNow FROM tblBalances"), 2)
        Assert.Equal(0.0, TradingInvoiceTests.Scalar(connect, "SELECT SUM(BaseAmount) FROM tblNominalLedger"), 2)
    End Sub

    <Fact>
    Public Sub QuoteMadeAnInvoiceKeepsItsLines()
        Dim connect As String = TradingInvoiceTests.NewCompany("Quote Ltd")
        TradingInvoiceTests.EnterAndPost(connect, eInvoiceFormat.invoiceService,
            Sub(grid)
                TradingInvoiceTests.Pick(grid, 0, "*")
                grid.Rows(0).Cells("BASENET").Value = 100
                ' Row 4 of the type list is Quote, so the record posted is a quote with one 100
                ' line.
                TypeCombo(grid.FindForm()).SelectedRow = TypeCombo(grid.FindForm()).Rows(4)
            End Sub)
        Using host As New ToolbarKeysTests.Host
            FromList(host, connect, Sub(ev) ev.FireModifyOnInvoiceList())
            Dim screen As TradingInvoice = Opened(Of TradingInvoice)()
            ' Row 0 is Standard, so saving the modified quote turns it into an invoice.
            TypeCombo(screen).SelectedRow = TypeCombo(screen).Rows(0)
            screen.ChangesMade = True
            Assert.NotEqual(SaveReturnEnum.SAVE_ERR, screen.SaveData(False))
        End Using
        ' Worked: one line is found on a record of SubType 3, and the SubType 0 record carries the
        ' 100 net, so the line survived the change of type.
        Assert.Equal(1.0, TradingInvoiceTests.Scalar(connect, "SELECT COUNT(*) FROM tblInvoiceLine INNER JOIN tblInvoice ON tblInvoiceLine.InvoiceID = tblInvoice.InvoiceID WHERE SubType = 3"), 2)
        Assert.Equal(100.0, TradingInvoiceTests.Scalar(connect, "SELECT BaseTotalNet FROM tblInvoice WHERE SubType = 0"), 2)
    End Sub

    ' The screen's invoice type list (Standard, Credit Note, On-Going, Recurring, Quote).
    Private Shared Function TypeCombo(ByVal screen As Control) As UltraCombo
        ' Searches the whole screen for the InvoiceTypeCombo and returns its inner cmbInvType, on
        ' which the type rows are selected.
        Return CType(screen.Controls.Find("InvoiceTypeCombo", True)(0), InvoiceTypeCombo).cmbInvType
    End Function

    <Fact>
    Public Sub PrintedServiceInvoiceOpensInTheReportViewer()
        Dim connect As String = PostedInvoice("Print Ltd")
        Using host As New ToolbarKeysTests.Host
            FromList(host, connect, Sub(ev) ev.FirePrintInvoiceOnInvoiceList())
            Assert.NotNull(Opened(Of BRAROZO.SME.Reports.UI.Win.ReportViewerControl)())
        End Using
    End Sub

    <Fact>
    Public Sub CancelledInvoiceLeavesTheCustomerOwingNothing()
        Dim connect As String = PostedInvoice("Cancel Ltd")
        Dim seen As New List(Of String)
        ' The timer answers Yes to dialogs while the cancel runs and records their texts in seen;
        ' it is stopped only after the host is disposed.
        Dim answer As Timer = AnswerOK(seen, DialogResult.Yes)
        Using host As New ToolbarKeysTests.Host
            FromList(host, connect, Sub(ev) ev.FireCancelOnInvoiceList())
        End Using
        answer.Stop()
        Assert.Contains(seen, Function(s) s.Contains("Invoice cancelled."))
        ' A balance and a VAT sum of zero show that both the 120 and its VAT were reversed.
        Assert.Equal(0.0, TradingInvoiceTests.Scalar(connect, "SELECT BalNow FROM tblBalances"), 2)
        Assert.Equal(0.0, TradingInvoiceTests.Scalar(connect, "SELECT SUM(InvVat) FROM tblVATTrans"), 2)
    End Sub

    <Fact>
    Public Sub CancelWithNoInvoiceChosenCancelsNothing()
        Dim connect As String = PostedInvoice("No Row Ltd")
        Using host As New ToolbarKeysTests.Host
            FromList(host, connect,
                Sub(ev)
                    ' FromList made row 0 active before calling this lambda, so clearing ActiveRow
                    ' here leaves the cancel tool with no invoice chosen.
                    CType(Opened(Of InvoiceList)().Controls.Find("grdInvoiceList", True)(0), UltraGrid).ActiveRow = Nothing
                    ev.FireCancelOnInvoiceList()
                End Sub)
        End Using
        ' The balance is still the posted 120, so nothing was cancelled.
        Assert.Equal(120.0, TradingInvoiceTests.Scalar(connect, "SELECT BalNow FROM tblBalances"), 2)
    End Sub

End Class
