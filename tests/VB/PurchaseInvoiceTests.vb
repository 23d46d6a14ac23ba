' Enter saves a supplier named Paper Co with EC code GB on a new company. It opens ManualInvoice
' in an MDI host through a finWindowsManager, picks the supplier and types a reference. It then
' hands the screen and its grid to the test's entry callback and requires the save not to fail.
' The engine it returns lets each test query the stored invoice, ledger, VAT and balance tables
' through Scalar. A partial part of this class also calls Enter, with only a net amount typed.
Imports System.Windows.Forms
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Invoice.UI.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinToolbars

''' <summary>
''' BRAROZO.SME.Invoice.UI.Win ManualInvoice on the purchase ledger, opened as Supplier > Raise Purchase Invoice opens it,
''' for a supplier saved with no address: an invoice and a credit note are posted.
''' </summary>
Public Class PurchaseInvoiceTests

    ' Saves the supplier, opens the screen and chooses the supplier; the test then enters the invoice.
    Private Shared Function Enter(ByVal name As String, ByVal entry As Action(Of ManualInvoice, UltraGrid)) As appEngine
        ' The supplier is saved before the screen opens, so it is the first row of the account
        ' list picked below.
        Dim connect As String = NewEngine(name).ConnectionBroker
        Dim supplier As New cSupplier(connect)
        supplier.Code = "PAPER"
        supplier.Name = "Paper Co"
        supplier.EECCode.Code = "GB"
        supplier.Save()
        Dim engine As New appEngine(connect, True)
        engine.RunDate = Date.Today
        Using main As New Form
            ' The host is an MDI container and is shown before the windows manager that is given
            ' it is made.
            main.IsMdiContainer = True
            main.Show()
            OneWindowsManager.StartAfresh()
            Dim manager As New finWindowsManager(main)
            Dim toolbars As New UltraToolbarsManager
            toolbars.DockWithinContainer = main
            Try
                ' The ledger is given both to the constructor and to the property, and the
                ' connection string is set again as a property.
                Dim screen As New ManualInvoice(connect, eInvoiceLedger.invoicePurchase)
                screen.InvoiceLedger = eInvoiceLedger.invoicePurchase
                screen.ConnectString = connect
                screen.AppEngine = engine
                screen.Toolbar = toolbars.Toolbars.AddToolbar("Toolbar")
                screen.ToolbarManager = toolbars
                screen.WindowsManager = manager
                screen.Dock = DockStyle.Fill
                ' The screen's controls are looked up only after CreateForm has hosted it.
                manager.CreateForm(screen, "Suppliers", "Purchase Invoicing", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.PurchInvoice)
                Dim account As UltraCombo = CType(screen.Controls.Find("UltraCombo1", True)(0), UltraCombo)
                ' The row is selected, then the list is dropped down and closed, as a user's pick
                ' would do it.
                account.SelectedRow = account.Rows(0)
                account.ToggleDropdown()
                account.ToggleDropdown()
                ' The reference box takes the focus before its text is set. DoEvents then lets
                ' queued messages run before the grid is edited.
                screen.Controls.Find("txtRef", True)(0).Focus()
                screen.Controls.Find("txtRef", True)(0).Text = "P1"
                Application.DoEvents()
                entry(screen, CType(screen.Controls.Find("grdInvoice", True)(0), UltraGrid))
                ' Any result but SaveFail passes.
                Assert.NotEqual(SaveReturnEnum.SaveFail, screen.SaveData(False))
            Finally
                ' The manager is disposed in Finally, even when the callback or the save assertion
                ' throws.
                manager.Dispose()
            End Try
        End Using
        Return engine
    End Function

    ''' <summary>
    ''' The first line's nominal is chosen from the list, the second keeps the supplier's and is
    ''' tabbed through: no message, and the invoice, its ledger postings and VAT are stored.
    ''' </summary>
    <Fact>
    Public Sub InvoiceOfTwoLinesIsPosted()
        ' Must stay empty: tabbing through the second line's nominal brings up no message.
        Dim seen As New List(Of String)
        Dim engine As appEngine = Enter("Purchase Ltd", Sub(screen, grid)
                                                            ' The first line has its nominal, net 100 and VAT 20
                                                            ' typed. The second gets nominal 5000 and net 50,
                                                            ' and the stored VAT of 10 is the value the screen
                                                            ' filled in.
                                                            InvoiceGridTests.Type(grid, grid.Rows(0).Cells("NOMCODE"), "7210")
                                                            InvoiceGridTests.Type(grid, grid.Rows(0).Cells("BASENET"), "100")
                                                            InvoiceGridTests.Type(grid, grid.Rows(0).Cells("BASEVAT"), "20")
                                                            Using answer As Timer = AnswerOK(seen)
                                                                InvoiceGridTests.Type(grid, grid.Rows(1).Cells("NOMCODE"), "5000")
                                                            End Using
                                                            InvoiceGridTests.Type(grid, grid.Rows(1).Cells("BASENET"), "50")
                                                        End Sub)
        Assert.Empty(seen)
        Assert.Equal("7210:100:20|5000:50:10", Scalar(engine, "SELECT group_concat(n.AnalysisCode1 || ':' || l.BaseNet || ':' || l.BaseVat, '|') FROM tblInvoiceLine l JOIN tblNominalList n ON n.NominalID = l.NominalID"))
        ' The postings balance, so the nominal ledger sums to zero.
        Assert.Equal(0.0, CDbl(Scalar(engine, "SELECT SUM(BaseAmount) FROM tblNominalLedger")))
        Assert.Equal(2L, CLng(Scalar(engine, "SELECT COUNT(*) FROM tblVATTrans WHERE Period = '2099-12-31 00:00:00'")))
        ' The balance is 180, which is 100 + 20 + 50 + 10.
        Assert.Equal(180.0, CDbl(Scalar(engine, "SELECT BalNow FROM tblBalances")))
    End Sub

    ''' <summary>A credit note takes the supplier's balance and the creditors' account down.</summary>
    <Fact>
    Public Sub CreditNoteIsPostedAsACredit()
        Dim engine As appEngine = Enter("Purchase Credit Ltd", Sub(screen, grid)
                                                                   Dim type As UltraCombo = CType(screen.Controls.Find("cmbInvType", True)(0), UltraCombo)
                                                                   ' The second row of the type list makes the document
                                                                   ' a credit note. It is stored with SubType 4.
                                                                   type.SelectedRow = type.Rows(1)
                                                                   InvoiceGridTests.Type(grid, grid.Rows(0).Cells("BASENET"), "40")
                                                               End Sub)
        Assert.Equal(4L, CLng(Scalar(engine, "SELECT SubType FROM tblInvoice")))
        ' -48 is the net 40 plus VAT of 8, taken off both the 2100 account and the supplier's
        ' balance.
        Assert.Equal(-48.0, CDbl(Scalar(engine, "SELECT SUM(l.BaseAmount) FROM tblNominalLedger l JOIN tblNominalList n ON n.NominalID = l.NominalID WHERE n.AnalysisCode1 = '2100'")))
        Assert.Equal(-48.0, CDbl(Scalar(engine, "SELECT BalNow FROM tblBalances")))
    End Sub

End Class
