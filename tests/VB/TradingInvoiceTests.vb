' Opens the trading invoice screen inside an MDI window, enters lines through the grid as keyboard
' and mouse would, posts, and checks the invoice, ledger, VAT and stock tables. NewCompany makes a
' company file with one customer. Each test adds stock if it needs it and hands a grid-entry
' routine to EnterAndPost, which builds the engine and screen, picks the account, runs the routine
' and saves. Pick, Press and OpenItemCodeList drive the line grid, and Scalar reads single results
' straight from the file afterwards.
Imports System.Reflection
Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Invoice.UI.Win
Imports BRAROZO.SME.Stock
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinToolbars

''' <summary>
''' BRAROZO.SME.Invoice.UI.Win TradingInvoice as Customer > Sales Trading Invoice and Sales Service Invoice open it: the
''' account chosen, two lines entered in the grid and the invoice posted, on a company file made by
''' appEngine.NewCompany.
''' </summary>
Public Class TradingInvoiceTests

    ''' <summary>
    ''' Searches the whole control tree by name and casts the first match. No match throws
    ''' IndexOutOfRangeException, and a match of the wrong type throws InvalidCastException.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Returns the first column of the first row as a Double. A SUM over no rows yields DBNull,
    ''' which CDbl cannot convert, so each query here must match data.
    ''' </summary>
    Friend Shared Function Scalar(ByVal connect As String, ByVal sql As String) As Double
        Using connection As New System.Data.OleDb.OleDbConnection(connect)
            connection.Open()
            Return CDbl(New System.Data.OleDb.OleDbCommand(sql, connection).ExecuteScalar())
        End Using
    End Function

    ' A key pressed in the grid, as the grid hands it to the screen's KeyDown handler.
    Friend Shared Sub Press(ByVal grid As UltraGrid, ByVal key As Keys)
        ' Calls the protected Control.OnKeyDown through reflection, which raises KeyDown to the
        ' grid's handlers without real keyboard input or focus.
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grid, New Object() {New KeyEventArgs(key)})
    End Sub

    ' The row's item code picked from the cell's list, which then closes.
    Friend Shared Sub Pick(ByVal grid As UltraGrid, ByVal row As Integer, ByVal code As String)
        ' The row must already exist, and the assertion fails when the cell will not enter edit
        ' mode.
        grid.ActiveCell = grid.Rows(row).Cells("STOCKCODE")
        Assert.True(grid.PerformAction(UltraGridAction.EnterEditMode))
        ' The code expects the grid's first child control to be a DataGridView whose editing
        ' control, in edit mode, is a ComboBox.
        Dim box As ComboBox = CType(CType(grid.Controls(0), DataGridView).EditingControl, ComboBox)
        box.DroppedDown = True
        ' FindStringExact matches the whole item text and returns -1 when it is absent, which
        ' leaves nothing selected.
        box.SelectedIndex = box.FindStringExact(code)
        box.DroppedDown = False
        ' Closing the list and pumping messages lets the screen handle the close before the caller
        ' goes on.
        Application.DoEvents()
    End Sub

    Friend Shared Function NewCompany(ByVal name As String) As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "Books.mdb")
        Dim company As New cCompany
        company.Name = name
        ' Same company set-up as NewEngine in ToolbarKeysTests, but only the connection string is
        ' returned; EnterAndPost makes the engine later.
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
        Return connect
    End Function

    ' The invoice screen opened as FinApp opens it, its account chosen; the grid is handed to enter.
    Friend Shared Sub EnterAndPost(ByVal connect As String, ByVal format As eInvoiceFormat, ByVal enter As Action(Of UltraGrid), Optional ByVal numbered As Boolean = True)
        ' A new engine for each call. DecrementStockLevels is on, and the first stock test expects
        ' bin levels to fall by the quantity invoiced.
        Dim engine As New appEngine(connect, True)
        engine.RunDate = Date.Today
        engine.DecrementStockLevels = True
        ' Earlier invoices were numbered (unless the test is of the first one), so the screen asks
        ' for no starting number; invoices are printed in batches, not one by one as they post.
        If numbered Then engine.LookupCodes.Counters.InvoiceNo = 1
        engine.PrintInvoicesBatch = True
        Using main As New Form
            main.IsMdiContainer = True
            main.Show()
            ' Shared windows-manager state is reset before this call's finWindowsManager is made,
            ' as in Host.
            OneWindowsManager.StartAfresh()
            Dim manager As New finWindowsManager(main)
            Dim toolbars As New UltraToolbarsManager
            toolbars.DockWithinContainer = main
            Try
                Dim screen As New TradingInvoice(engine.ConnectionBroker)
                screen.WindowsManager = manager
                screen.ConnectString = engine.ConnectionBroker
                screen.AppEngine = engine
                screen.InvoiceFormat = format
                ' The screen gets a new toolbar on its own toolbars manager rather than the shared
                ' fields that Host sets.
                screen.Toolbar = toolbars.Toolbars.AddToolbar("Toolbar")
                screen.ToolbarManager = toolbars
                screen.Dock = DockStyle.Fill
                manager.CreateForm(screen, "Customers", "Sales Trading Invoice", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.TradingInvoice)
                Application.DoEvents()

                Dim account As UltraCombo = Find(Of UltraCombo)(screen, "UltraCombo1")
                ' Selects the first account row, then opens and closes the drop-down as a user
                ' would. The ACME customer from NewCompany is the account made for this.
                account.SelectedRow = account.Rows(0)
                account.ToggleDropdown()
                account.ToggleDropdown()
                enter(Find(Of UltraGrid)(screen, "grdInvoice"))
                ' ChangesMade is set before SaveData, and any return except SAVE_ERR passes.
                screen.ChangesMade = True
                Assert.NotEqual(SaveReturnEnum.SAVE_ERR, screen.SaveData(False))
            Finally
                ' The windows manager is disposed even when entry or saving fails; the Using block
                ' then disposes the main form.
                manager.Dispose()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub TradingInvoiceOfTwoStockLinesPostsAndTakesTheGoodsOutOfStock()
        Dim connect As String = NewCompany("Trading Ltd")
        Dim bin As New cBin(connect)
        ' Bin 1 is loaded once and shared by both stock levels.
        bin.BinID = 1
        bin.Refresh()
        For Each code As String In New String() {"WIDGET", "GADGET"}
            Dim item As New cStock(connect)
            item.Code = code
            item.Description = code
            item.SalePrice = 10
            item.Save()
            Dim level As New cStockLevel(connect)
            level.Bin = bin
            level.StockID = item.StockID
            ' Each item starts at 100 in bin 1, 200 in all.
            level.CurrentLevel = 100
            level.Save()
        Next
        EnterAndPost(connect, eInvoiceFormat.invoiceTrading,
            Sub(grid)
                Pick(grid, 0, "WIDGET")
                grid.Rows(0).Cells("QUANTITY").Value = 3
                grid.ActiveCell = grid.Rows(0).Cells("QUANTITY")
                ' Down from the quantity cell moves entry to the second line, which Pick then
                ' fills.
                Press(grid, Keys.Down)
                Pick(grid, 1, "GADGET")
                grid.Rows(1).Cells("QUANTITY").Value = 2
                ' The VAT summary under the lines shows their goods and VAT at the standard rate.
                Dim summary As UltraGridRow = Assert.Single(Find(Of UltraGrid)(grid.FindForm(), "grdVATSummary").Rows.Cast(Of UltraGridRow)())
                ' Goods are 3 × 10 + 2 × 10 = 50 and VAT is 10, a fifth of that. The cell text
                ' carries a trailing space and is compared exactly.
                Assert.Equal("50.00 ", summary.Cells("Goods").Text)
                Assert.Equal("10.00 ", summary.Cells("VAT").Text)
            End Sub)

        Assert.Equal(50.0, Scalar(connect, "SELECT BaseTotalNet FROM tblInvoice"), 2)
        ' The ledger postings sum to zero, debits against credits.
        Assert.Equal(0.0, Scalar(connect, "SELECT SUM(BaseAmount) FROM tblNominalLedger"), 2)
        Assert.Equal(10.0, Scalar(connect, "SELECT SUM(InvVat) FROM tblVATTrans"), 2)
        ' 3 + 2 = 5 units leave on INV stock transactions, leaving 200 − 5 = 195 across the bins.
        Assert.Equal(5.0, Scalar(connect, "SELECT SUM(Quantity) FROM tblStockTrans WHERE Type = 'INV'"), 2)
        Assert.Equal(195.0, Scalar(connect, "SELECT SUM(CurrentLevel) FROM tblBinStock"), 2)
    End Sub

    ' The first line's Item Code cell in edit, its list open.
    Private Shared Function OpenItemCodeList(ByVal grid As UltraGrid) As ComboBox
        grid.ActiveCell = grid.Rows(0).Cells("STOCKCODE")
        ' Unlike Pick, the edit-mode result is not asserted and the list is left open for the
        ' caller to type into.
        grid.PerformAction(UltraGridAction.EnterEditMode)
        Dim box As ComboBox = CType(CType(grid.Controls(0), DataGridView).EditingControl, ComboBox)
        box.DroppedDown = True
        Return box
    End Function

    <Fact>
    Public Sub ItemCodeTypedInTheOpenListAndEnterFillsTheLine()
        Dim connect As String = NewCompany("Keyed Ltd")
        Dim item As New cStock(connect)
        item.Code = "WID01"
        item.Description = "Blue widget"
        item.SalePrice = 12.5
        item.Save()
        Dim level As New cStockLevel(connect)
        level.Bin = New cBin(connect)
        level.Bin.BinID = 1
        level.Bin.Refresh()
        level.StockID = item.StockID
        level.Save()
        EnterAndPost(connect, eInvoiceFormat.invoiceTrading,
            Sub(grid)
                Dim box As ComboBox = OpenItemCodeList(grid)
                box.Text = "WID01"
                Press(grid, Keys.Enter)
                Assert.Equal("Blue widget", grid.Rows(0).Cells("STOCKDESC").Text)
            End Sub)

        ' The single line's net equals the item's 12.50 sale price, so Enter took the typed code
        ' and priced the line from the item.
        Assert.Equal(12.5, Scalar(connect, "SELECT BaseTotalNet FROM tblInvoice"), 2)
    End Sub

    ''' <summary>
    ''' The first invoice of a new company: the starting number box comes once, as the screen
    ''' opens; a click from a header field into the lines, Tab between cells and Save bring it
    ''' back no more (each time it starts at 1, and OK takes that).
    ''' </summary>
    <Fact>
    Public Sub StartingNumberIsAskedOnceAndNumbersTheFirstInvoice()
        Dim connect As String = NewCompany("First Ltd")
        Dim asked As Integer = 0
        Using answer As New Timer With {.Interval = 100}
            ' Every 100 ms the timer looks for a visible StartingInvoiceNumber box and counts it.
            ' It types 1001 only the first time and clicks OK every time, so any further showing
            ' would push asked above 1.
            AddHandler answer.Tick, Sub()
                                        Dim box As Form = Application.OpenForms.OfType(Of StartingInvoiceNumber)().FirstOrDefault(Function(f) f.Visible)
                                        If box Is Nothing Then Return
                                        asked += 1
                                        If asked = 1 Then Find(Of TextBox)(box, "StartInvoiceNumber").Text = "1001"
                                        Find(Of Button)(box, "btnOK").PerformClick()
                                    End Sub
            answer.Start()
            ' numbered is False, so InvoiceNo is left unset and the screen asks for a starting
            ' number.
            EnterAndPost(connect, eInvoiceFormat.invoiceTrading,
                Sub(grid)
                    ' Focusing a header field and then the grid's child control stands in for a
                    ' click from the header into the lines.
                    Find(Of TextBox)(grid.FindForm(), "txtRef").Focus()
                    grid.Controls(0).Focus()
                    Pick(grid, 0, "*")
                    Press(grid, Keys.Tab)
                    grid.Rows(0).Cells("STOCKDESC").Value = "Consulting"
                    grid.Rows(0).Cells("BASENET").Value = 200
                End Sub, False)
        End Using
        Assert.Equal(1, asked)
        ' CDbl converts Reference, so 1001 compares as 1001.0.
        Assert.Equal(1001.0, Scalar(connect, "SELECT Reference FROM tblInvoice"))
        Assert.Equal(3.0, Scalar(connect, "SELECT COUNT(*) FROM tblNominalLedger WHERE UserRef = '1001'"))
    End Sub

    <Fact>
    Public Sub StarTypedInTheOpenListAndEnterGivesTheNonStockLine()
        Dim connect As String = NewCompany("Star Ltd")
        EnterAndPost(connect, eInvoiceFormat.invoiceService,
            Sub(grid)
                Dim box As ComboBox = OpenItemCodeList(grid)
                ' "*" typed in the open list, which the screen's KeyPress handler takes for the non-stock item.
                GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, New Object() {New KeyPressEventArgs("*"c)})
                Press(grid, Keys.Enter)
                ' The line is the mouse pick's: its code kept and its amount open to entry.
                Assert.Equal("*", grid.Rows(0).Cells("STOCKCODE").Text)
                Assert.Equal(Activation.AllowEdit, grid.Rows(0).Cells("BASENET").Activation)
                grid.Rows(0).Cells("STOCKDESC").Value = "Design work"
                grid.Rows(0).Cells("NOMCODE").Value = "4000"
                grid.Rows(0).Cells("BASENET").Value = 400
            End Sub)

        ' VAT is 80 on 400, a fifth, and gross is 400 + 80 = 480.
        Assert.Equal(80.0, Scalar(connect, "SELECT BaseTotalVAT FROM tblInvoice"), 2)
        Assert.Equal(480.0, Scalar(connect, "SELECT BaseTotalGross FROM tblInvoice"), 2)
    End Sub

    <Fact>
    Public Sub ServiceInvoiceOfTwoLinesPosts()
        Dim connect As String = NewCompany("Service Ltd")

        EnterAndPost(connect, eInvoiceFormat.invoiceService,
            Sub(grid)
                Pick(grid, 0, "*")
                grid.Rows(0).Cells("STOCKDESC").Value = "Consulting"
                grid.Rows(0).Cells("BASENET").Value = 200
                grid.ActiveCell = grid.Rows(0).Cells("STOCKDESC")
                ' Down from the description cell moves entry to the second line.
                Press(grid, Keys.Down)
                ' The list opened and closed once with nothing picked gives the line the item picked before.
                grid.ActiveCell = grid.Rows(1).Cells("STOCKCODE")
                grid.PerformAction(UltraGridAction.EnterEditMode)
                CType(CType(grid.Controls(0), DataGridView).EditingControl, ComboBox).DroppedDown = True
                CType(CType(grid.Controls(0), DataGridView).EditingControl, ComboBox).DroppedDown = False
                Pick(grid, 1, "*")
                grid.Rows(1).Cells("STOCKDESC").Value = "Installation"
                grid.Rows(1).Cells("BASENET").Value = 50
            End Sub)

        ' 200 + 50 = 250 net, and VAT of 50 is a fifth of that.
        Assert.Equal(250.0, Scalar(connect, "SELECT BaseTotalNet FROM tblInvoice"), 2)
        ' Desc is bracketed because it is a reserved word in SQL; one matching row shows the first
        ' line was stored only once.
        Assert.Equal(1.0, Scalar(connect, "SELECT COUNT(*) FROM tblSalesDetail WHERE [Desc] = 'Consulting'"), 2)
        Assert.Equal(0.0, Scalar(connect, "SELECT SUM(BaseAmount) FROM tblNominalLedger"), 2)
        Assert.Equal(50.0, Scalar(connect, "SELECT SUM(InvVat) FROM tblVATTrans"), 2)
    End Sub

End Class
