' Types invoice lines into the ManualInvoice grid by keyboard and checks that the saved lines
' reach the invoice line table. Enter saves a customer and builds an engine and an MDI host with
' windows and toolbar managers. It then opens the screen and passes the screen and its grid to the
' test's entry action, disposing the manager afterwards. Type enters one cell's text and tabs out
' of it. Both are Friend Shared, so other classes in the test assembly can call them.
Imports System.Reflection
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
''' BRAROZO.SME.Invoice.UI.Win ManualInvoice: an invoice of two lines whose amounts are typed in the grid and left with
''' Tab, as a user types them.
''' </summary>
Public Class InvoiceGridTests

    ''' <summary>
    ''' Makes the cell active, puts it into edit mode, sends the keys, then sends Tab through the
    ''' protected OnKeyDown. The tests read the cell's Value only after that Tab.
    ''' </summary>
    Friend Shared Sub Type(ByVal grid As UltraGrid, ByVal cell As UltraGridCell, ByVal text As String)
        grid.ActiveCell = cell
        grid.PerformAction(UltraGridAction.EnterEditMode)
        ' The keys go to the cell's editor as a user types them.
        CType(grid.Controls(0), DataGridView).EditingControl.Focus()
        ' SendWait returns only after the keys are processed, so the text is in the editor before
        ' Tab is sent.
        SendKeys.SendWait(text)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grid, New Object() {New KeyEventArgs(Keys.Tab)})
    End Sub

    ' Saves the customer, opens the screen, chooses the customer if asked; the test then enters the invoice.
    Friend Shared Function Enter(ByVal name As String, ByVal choose As Boolean, ByVal entry As Action(Of ManualInvoice, UltraGrid)) As appEngine
        Dim connect As String = NewEngine(name).ConnectionBroker
        Dim customer As New cCustomer(connect)
        customer.Code = "ACME"
        customer.Name = "Acme Ltd"
        ' The customer is saved with EC code GB and one address.
        customer.EECCode = New cECCode(connect)
        customer.EECCode.Code = "GB"
        customer.Addresses.Add(New cAddress(connect))
        customer.Save()
        Dim engine As New appEngine(connect, True)
        engine.RunDate = Date.Today
        Using main As New Form
            main.IsMdiContainer = True
            main.Show()
            ' The shared windows state is reset before a new finWindowsManager is made for this
            ' host.
            OneWindowsManager.StartAfresh()
            Dim manager As New finWindowsManager(main)
            Dim toolbars As New UltraToolbarsManager
            toolbars.DockWithinContainer = main
            ' Finally disposes the manager even when an assertion inside the entry action fails.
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
                    ' The first account row is chosen, then the drop-down is opened and closed, as
                    ' a user picks an account.
                    Dim account As UltraCombo = CType(screen.Controls.Find("UltraCombo1", True)(0), UltraCombo)
                    account.SelectedRow = account.Rows(0)
                    account.ToggleDropdown()
                    account.ToggleDropdown()
                End If
                ' The user tabs on from the account to the reference, then types the lines.
                screen.Controls.Find("txtRef", True)(0).Focus()
                ' Lets the focus change be processed before the entry action starts typing.
                Application.DoEvents()
                entry(screen, CType(screen.Controls.Find("grdInvoice", True)(0), UltraGrid))
            Finally
                manager.Dispose()
            End Try
        End Using
        ' The engine is returned so the caller can query the saved data after the forms have gone.
        Return engine
    End Function

    <Fact>
    Public Sub ManualInvoiceTakesTwoTypedLines()
        Dim engine As appEngine = Enter("Invoice Grid Ltd", True,
            Sub(screen, grid)
                ' Typing 100 and 20 fills the first line. Tabbing out of BASEVAT on that line is
                ' expected to add the second row, hence a row count of 2.
                Type(grid, grid.Rows(0).Cells("BASENET"), "100")
                Assert.Equal(100.0, CDbl(grid.Rows(0).Cells("BASENET").Value))
                Type(grid, grid.Rows(0).Cells("BASEVAT"), "20")
                Assert.Equal(2, grid.Rows.Count)
                Type(grid, grid.Rows(1).Cells("BASENET"), "50")
                Assert.Equal(50.0, CDbl(grid.Rows(1).Cells("BASENET").Value))
                Assert.NotEqual(SaveReturnEnum.SaveFail, screen.SaveData(False))
            End Sub)
        ' 100 + 50 = 150. The VAT of 20 is kept out of BaseNet, so it is not in the sum.
        Assert.Equal(150.0, CDbl(Scalar(engine, "SELECT SUM(BaseNet) FROM tblInvoiceLine")))
    End Sub

End Class
