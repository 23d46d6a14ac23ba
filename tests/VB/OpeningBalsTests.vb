' Makes a company with one supplier and turns on the engine's opening-balances mode. It then hosts
' the opening balances screen in an MDI form through a fresh finWindowsManager and a toolbar
' manager of its own. A balance is typed into the Suppliers tab's invoice grid and saved by firing
' the shared Save and Close event. The stored results are then read through the engine from
' tblInvoice, tblNominalLedger and tblBalances.
Imports System.Windows.Forms
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Invoice.UI.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinToolbars

''' <summary>
''' BRAROZO.SME.Invoice.UI.Win OpeningBals, opened as Tools > Enter Opening Balances opens it in opening-balance mode:
''' a supplier's opening balance is entered on the Suppliers tab and saved with Save and Close.
''' </summary>
Public Class OpeningBalsTests

    <Fact>
    Public Sub SupplierOpeningBalanceIsPosted()
        ' The first engine serves only for its connection string. The screen's engine is made
        ' after the supplier is saved.
        Dim connect As String = NewEngine("Opening Ltd").ConnectionBroker
        Dim supplier As New cSupplier(connect)
        supplier.Code = "PAPER"
        supplier.Name = "Paper Co"
        supplier.EECCode.Code = "GB"
        supplier.Save()
        Dim engine As New appEngine(connect, True)
        engine.RunDate = Date.Today
        engine.SetOpeningBalancesMode(connect, True)
        Dim seen As New List(Of String)
        Using main As New Form
            main.IsMdiContainer = True
            main.Show()
            ' Resets the manager count before the new manager is made, since a second
            ' finWindowsManager in one process is otherwise refused.
            OneWindowsManager.StartAfresh()
            Dim manager As New finWindowsManager(main)
            Dim toolbars As New UltraToolbarsManager
            toolbars.DockWithinContainer = main
            Try
                Dim c As New OpeningBals(connect)
                c.ConnectString = connect
                c.AppEngine = engine
                c.Dock = DockStyle.Fill
                c.Toolbar = toolbars.Toolbars.AddToolbar("Toolbar")
                c.ToolbarManager = toolbars
                c.WindowsManager = manager
                manager.CreateForm(c, New ExplorerGroups().Generic, "Opening Balances")
                Dim tabs As UltraTabControl = CType(c.Controls.Find("ultraTabOpeningBals", True)(0), UltraTabControl)
                tabs.SelectedTab = tabs.Tabs(1)
                Application.DoEvents()
                Dim screen As Control = c.Controls.Find("ultTabPageSuppliers", True)(0).Controls(0)
                Dim account As UltraCombo = CType(screen.Controls.Find("UltraCombo1", True)(0), UltraCombo)
                ' Row 0 is selected, and the dropdown is then opened and closed, as a user's pick
                ' does.
                account.SelectedRow = account.Rows(0)
                account.ToggleDropdown()
                account.ToggleDropdown()
                screen.Controls.Find("txtRef", True)(0).Focus()
                screen.Controls.Find("txtRef", True)(0).Text = "OB1"
                Application.DoEvents()
                Dim grid As UltraGrid = CType(screen.Controls.Find("grdInvoice", True)(0), UltraGrid)
                ' AnswerOK records the text of each box it answers in seen. The empty check at the
                ' end shows the save raised no box.
                Using answer As Timer = AnswerOK(seen)
                    InvoiceGridTests.Type(grid, grid.Rows(0).Cells("BASENET"), "250")
                    Call New BRAROZO.SME.Financials.Win.Events.Events().FireSaveAndCloseOpeningBalances()
                    Application.DoEvents()
                End Using
            Finally
                ' The manager is disposed even if a step fails, before the form is disposed.
                manager.Dispose()
            End Try
        End Using
        Assert.Empty(seen)
        ' The invoice is stored with the purchase opening-balance type.
        Assert.Equal(CLng(InvoiceType.itPurchaseOpeningBalances), CLng(Scalar(engine, "SELECT Type FROM tblInvoice")))
        ' The ledger lines sum to zero, while tblBalances holds the 250 typed into BASENET.
        Assert.Equal(0.0, CDbl(Scalar(engine, "SELECT SUM(BaseAmount) FROM tblNominalLedger")))
        Assert.Equal(250.0, CDbl(Scalar(engine, "SELECT BalNow FROM tblBalances")))
    End Sub

End Class
