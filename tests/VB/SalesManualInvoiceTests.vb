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
''' 046 ManualInvoice on the sales ledger, opened as Customer > Sales Manual Invoice opens it: a credit
''' note is posted, and with no customer chosen the screen's own check answers and nothing is posted.
''' </summary>
Public Class SalesManualInvoiceTests

    ' Saves the customer, opens the screen, chooses the customer if asked; the test then enters the invoice.
    Private Shared Function Enter(ByVal name As String, ByVal choose As Boolean, ByVal entry As Action(Of ManualInvoice, UltraGrid)) As appEngine
        Dim connect As String = NewEngine(name).ConnectionBroker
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
            OneWindowsManager.StartAfresh()
            Dim manager As New finWindowsManager(main)
            Dim toolbars As New UltraToolbarsManager
            toolbars.DockWithinContainer = main
            Try
                Dim screen As New ManualInvoice(connect, eInvoiceLedger.invoiceSales)
                screen.ConnectString = connect
                screen.AppEngine = engine
                screen.WindowsManager = manager
                screen.Toolbar = toolbars.Toolbars.AddToolbar("Toolbar")
                screen.ToolbarManager = toolbars
                screen.Dock = DockStyle.Fill
                manager.CreateForm(screen, "Customers", "Sales Manual Invoicing", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.SalesInvoice)
                If choose Then
                    Dim account As UltraCombo = CType(screen.Controls.Find("UltraCombo1", True)(0), UltraCombo)
                    account.SelectedRow = account.Rows(0)
                    account.ToggleDropdown()
                    account.ToggleDropdown()
                End If
                screen.Controls.Find("txtRef", True)(0).Focus()
                Application.DoEvents()
                entry(screen, CType(screen.Controls.Find("grdInvoice", True)(0), UltraGrid))
            Finally
                manager.Dispose()
            End Try
        End Using
        Return engine
    End Function

    <Fact>
    Public Sub CreditNoteTakesTheCustomersBalanceDown()
        Dim engine As appEngine = Enter("Sales Credit Ltd", True,
            Sub(screen, grid)
                Dim type As UltraCombo = CType(screen.Controls.Find("cmbInvType", True)(0), UltraCombo)
                type.SelectedRow = type.Rows(1)
                InvoiceGridTests.Type(grid, grid.Rows(0).Cells("BASENET"), "40")
                Assert.NotEqual(SaveReturnEnum.SaveFail, screen.SaveData(False))
            End Sub)
        Assert.Equal(4L, CLng(Scalar(engine, "SELECT SubType FROM tblInvoice")))
        Assert.Equal(-48.0, CDbl(Scalar(engine, "SELECT BalNow FROM tblBalances")))
        Assert.Equal(0.0, CDbl(Scalar(engine, "SELECT SUM(BaseAmount) FROM tblNominalLedger")))
        Assert.Equal(-8.0, CDbl(Scalar(engine, "SELECT SUM(InvVat) FROM tblVATTrans")))
    End Sub

    <Fact>
    Public Sub WithNoCustomerTheScreenAsksForAnAccount()
        Dim seen As New List(Of String)
        Dim engine As appEngine = Enter("No Customer Ltd", False,
            Sub(screen, grid)
                ' The grid takes no line until an account is chosen.
                Assert.Equal(0, grid.Rows.Count)
                Using answer As Timer = AnswerOK(seen)
                    screen.SaveData(False)
                End Using
            End Sub)
        Assert.Contains(seen, Function(s) s.Contains("Account"))
        Assert.Equal(0L, CLng(Scalar(engine, "SELECT COUNT(*) FROM tblInvoice")))
    End Sub

End Class
