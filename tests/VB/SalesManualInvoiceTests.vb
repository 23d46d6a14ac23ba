' Tests the sales-ledger manual invoice screen through InvoiceGridTests.Enter, which takes a
' company name, a flag and a callback that receives the screen and its grid. The callback types
' lines and saves; for amends it also opens a second ManualInvoice in modify mode on invoice 1
' through the first screen's windows manager. Enter returns an appEngine, and Scalar reads totals
' through it to check balances, credit notes and VAT. Dialogs are answered by AnswerOK timers that
' record their texts, so a test can assert on the messages shown.
Imports System.Windows.Forms
Imports BRAROZO.SME
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Invoice.UI.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinToolbars

''' <summary>
''' BRAROZO.SME.Invoice.UI.Win ManualInvoice on the sales ledger, opened as Customer > Sales Manual Invoice opens it: a credit
''' note is posted, and with no customer chosen the screen's own check answers and nothing is posted.
''' </summary>
Public Class SalesManualInvoiceTests

    <Fact>
    Public Sub CreditNoteTakesTheCustomersBalanceDown()
        Dim engine As appEngine = InvoiceGridTests.Enter("Sales Credit Ltd", True,
            Sub(screen, grid)
                Dim type As UltraCombo = CType(screen.Controls.Find("cmbInvType", True)(0), UltraCombo)
                type.SelectedRow = type.Rows(1)
                InvoiceGridTests.Type(grid, grid.Rows(0).Cells("BASENET"), "40")
                Assert.NotEqual(SaveReturnEnum.SaveFail, screen.SaveData(False))
            End Sub)
        Assert.Equal(4L, CLng(Scalar(engine, "SELECT SubType FROM tblInvoice")))
        ' Worked: a 40 net credit with 8 of VAT takes the balance to -48, and the nominal entries
        ' still sum to zero.
        Assert.Equal(-48.0, CDbl(Scalar(engine, "SELECT BalNow FROM tblBalances")))
        Assert.Equal(0.0, CDbl(Scalar(engine, "SELECT SUM(BaseAmount) FROM tblNominalLedger")))
        Assert.Equal(-8.0, CDbl(Scalar(engine, "SELECT SUM(InvVat) FROM tblVATTrans")))
    End Sub

    <Fact>
    Public Sub WithNoCustomerTheScreenAsksForAnAccount()
        Dim seen As New List(Of String)
        ' Enter is given False here, against True in the other tests, and the grid then starts
        ' with no rows.
        Dim engine As appEngine = InvoiceGridTests.Enter("No Customer Ltd", False,
            Sub(screen, grid)
                ' The grid takes no line until an account is chosen.
                Assert.Equal(0, grid.Rows.Count)
                Using answer As Timer = AnswerOK(seen)
                    ' The save's result is not checked; the recorded message and the empty invoice
                    ' table are what the test checks.
                    screen.SaveData(False)
                End Using
            End Sub)
        Assert.Contains(seen, Function(s) s.Contains("Account"))
        Assert.Equal(0L, CLng(Scalar(engine, "SELECT COUNT(*) FROM tblInvoice")))
    End Sub

    <Fact>
    Public Sub AmendRetriedAfterAClosedPeriodReversesTheInvoiceOnce()
        Dim engine As appEngine = InvoiceGridTests.Enter("Amend Ltd", True,
            Sub(screen, grid)
                InvoiceGridTests.Type(grid, grid.Rows(0).Cells("BASENET"), "100")
                ' Posts the 100 net invoice with ID 1, which the amend screen below opens.
                screen.SaveData(False)
                ' The invoice opened to amend, saved first with a date in no open period, then with today's.
                Dim amend As New ManualInvoice(screen.ConnectString, eInvoiceLedger.invoiceSales) With {
                    .ConnectString = screen.ConnectString, .WindowsManager = screen.WindowsManager, .Toolbar = screen.Toolbar,
                    .ToolbarManager = screen.ToolbarManager, .Editable = True, .Mode = eMode.Mode_Modify, .InvoiceID = 1}
                ' CreateForm opens the amend screen through the same windows manager as the first
                ' screen, before its date control is searched.
                screen.WindowsManager.CreateForm(amend, "Customers", "Manual Invoice: 1", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.NoDuplicates)
                Dim dated As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor = CType(amend.Controls.Find("dtpInvDate", True)(0), Infragistics.Win.UltraWinEditors.UltraDateTimeEditor)
                ' This date is in no open period, so the save must fail; the timer dismisses its
                ' message.
                dated.DateTime = #1/15/2020#
                Using answer As Timer = AnswerOK(New List(Of String))
                    Assert.Equal(SaveReturnEnum.SaveFail, amend.SaveData(False))
                End Using
                ' The retry with today's date must succeed.
                dated.DateTime = Date.Today
                Assert.NotEqual(SaveReturnEnum.SaveFail, amend.SaveData(False))
            End Sub)
        ' Worked: the amend keeps 100 net, so the balance stays 120, and exactly one credit note
        ' exists, so the failed save left no reversal behind.
        Assert.Equal(120.0, CDbl(Scalar(engine, "SELECT BalNow FROM tblBalances")))
        Assert.Equal(1L, CLng(Scalar(engine, "SELECT COUNT(*) FROM tblInvoice WHERE SubType = 4")))
    End Sub

    <Fact>
    Public Sub AmendAfterTheInvoicesPeriodClosedLeavesTheInvoiceAsItWas()
        Dim seen As New List(Of String)
        Dim engine As appEngine = InvoiceGridTests.Enter("Amend Closed Ltd", True,
            Sub(screen, grid)
                ' The invoice posted in January, the first period.
                CType(screen.Controls.Find("dtpInvDate", True)(0), Infragistics.Win.UltraWinEditors.UltraDateTimeEditor).DateTime = #1/20/2026#
                InvoiceGridTests.Type(grid, grid.Rows(0).Cells("BASENET"), "100")
                screen.SaveData(False)
                ' This engine is given to the amend screen and is also the one that ends the
                ' period, so the screen and the period end share it.
                Dim closing As New appEngine(screen.ConnectString, True) With {.RunDate = Date.Today}
                Dim amend As New ManualInvoice(screen.ConnectString, eInvoiceLedger.invoiceSales) With {
                    .ConnectString = screen.ConnectString, .AppEngine = closing, .WindowsManager = screen.WindowsManager, .Toolbar = screen.Toolbar,
                    .ToolbarManager = screen.ToolbarManager, .Editable = True, .Mode = eMode.Mode_Modify, .InvoiceID = 1}
                screen.WindowsManager.CreateForm(amend, "Customers", "Manual Invoice: 1", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.NoDuplicates)
                ' January's sales period is ended while the invoice is open to amend; the amend is dated in February.
                Assert.True(closing.SalesPeriodEnd(False))
                ' This later date is in an open period, yet the invoice being amended sits in the
                ' period that was just closed.
                CType(amend.Controls.Find("dtpInvDate", True)(0), Infragistics.Win.UltraWinEditors.UltraDateTimeEditor).DateTime = #2/10/2026#
                Using answer As Timer = AnswerOK(seen)
                    amend.SaveData(False)
                End Using
            End Sub)
        ' Worked: the balance stays 120 and nothing is recorded as paid on invoice 1, so no credit
        ' was posted against it; the message recorded names the closed period.
        Assert.Equal(120.0, CDbl(Scalar(engine, "SELECT BalNow FROM tblBalances")))
        Assert.Equal(0.0, CDbl(Scalar(engine, "SELECT BasePaid FROM tblInvoice WHERE InvoiceID = 1")))
        Assert.Contains(seen, Function(s) s.Contains("closed period"))
    End Sub

End Class
