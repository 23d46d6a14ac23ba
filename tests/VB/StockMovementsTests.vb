' These tests drive the Receive Goods, Dispatch Goods and stock item screens inside an MDI main
' form, typing into their grids as a user would, and then check the bin levels and stock
' transactions stored in the company database. EngineWithAShelf prepares a company that has a
' second bin. Main builds the host form and its Stock toolbar, and Open hands each screen to the
' windows manager and returns that screen's grid. Each test that uses AnswerOK collects entries in
' seen and checks them after its Using block. The windows manager is disposed in Finally, before
' the Using block disposes the form.
Imports System.Windows.Forms
Imports BRAROZO.SME
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Stock
Imports BRAROZO.SME.Stock.UI.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinToolbars

''' <summary>
''' BRAROZO.SME.Stock.UI.Win StockMovements (Receive and Dispatch Goods) and StockDetailsNew, each opened by the
''' program's windows manager on a company with a second bin: stock codes and bins picked by
''' name in the grids as the user picks them.
''' </summary>
Public Class StockMovementsTests

    Private Shared Function EngineWithAShelf() As appEngine
        Dim engine As appEngine = NewEngine("Stock Movements Ltd")
        Dim bins As New cBinList
        ' The list is filled from the database first, so the shelf is added to the bins already
        ' stored, among them the "Default bin" that the tests read without creating it.
        bins.Populate(engine.ConnectionBroker)
        Dim shelf As New cBin(engine.ConnectionBroker)
        shelf.Description = "Back shelf"
        shelf.HasChanged = True
        bins.Add(shelf)
        bins.Update()
        ' As the screens that add a bin do, the program's list of bins is read again.
        CType(engine.LookupCodes.Bins, ArrayList).Clear()
        ' The cleared list is filled again from the database, which now holds the shelf.
        engine.LookupCodes.Bins.Populate(engine.ConnectionBroker)
        Return engine
    End Function

    ' The main window with the Stock group's toolbar, as FinApp loads it before opening a stock screen.
    Private Shared Function Main(ByVal engine As appEngine) As Form
        Dim form As New Form With {.IsMdiContainer = True}
        Dim toolbars As New UltraToolbarsManager With {.DockWithinContainer = form}
        ' The toolbar is loaded in list-view mode, and its buttons become ToolStrip items under
        ' the main form's controls. ReceiveGoodsSaveAndNewPostsAQuantityBelowOneHalf and the stock
        ' screen tests find "Save and New" there.
        Call New CommonStockFuncs(engine).LoadStockToolbar(toolbars.Toolbars.AddToolbar("Standard"), toolbars, CommonStockFuncs.FormType.ListView)
        form.Show()
        OneWindowsManager.StartAfresh()
        Return form
    End Function

    ''' <summary>
    ''' This returns grdStockMoves for a StockMovements screen and grdBinLevels for any other
    ''' screen. Only the movement screens and the stock item screens with a bin-level grid fit it.
    ''' </summary>
    Private Shared Function Open(ByVal manager As finWindowsManager, ByVal screen As Control, ByVal caption As String) As UltraGrid
        manager.CreateForm(screen, "Stock", caption, GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.None)
        ' This runs pending window messages so the new form has loaded before its grid is looked
        ' up.
        Application.DoEvents()
        Return GridCompany.Grid(screen, If(TypeOf screen Is StockMovements, "grdStockMoves", "grdBinLevels"))
    End Function

    ''' <summary>
    ''' BOLT is received 8 and then dispatched 3, both against Back shelf. That leaves 8 − 3 = 5 on
    ''' the shelf, 0 in the default bin, and two transactions on the shelf.
    ''' </summary>
    <Fact>
    Public Sub ReceiveAndDispatchGoodsMoveTheLevelOfTheBinPickedByName()
        Dim engine As appEngine = EngineWithAShelf()
        Dim connect As String = engine.ConnectionBroker
        Dim item As New cStock(connect)
        item.Code = "BOLT"
        item.Description = "Bolt"
        item.Save()
        ' BOLT gets a level row in both bins, so only the bin picked by name decides which row
        ' moves.
        For Each name As String In {"Default bin", "Back shelf"}
            Dim level As New cStockLevel(connect)
            level.Bin = engine.GetBin(name)
            level.StockID = item.StockID
            level.Save()
        Next

        Dim seen As New List(Of String)
        Using main As Form = StockMovementsTests.Main(engine), answer As Timer = AnswerOK(seen)
            Dim manager As New finWindowsManager(main)
            Try
                ' The same steps run once as Receive Goods (IN) and once as Dispatch Goods (OUT),
                ' and setFormType chooses which.
                For Each move As String In {"IN", "OUT"}
                    Dim screen As New StockMovements
                    screen.setAppEngine = engine
                    screen.setFormType = move
                    screen.WindowsManager = manager
                    Dim grid As UltraGrid = Open(manager, screen, If(move = "IN", "Receive Goods", "Dispatch Goods"))
                    Dim row As UltraGridRow = grid.Rows(0)
                    ' Typing the code makes the row pick up the item, which shows as the
                    ' Description checked next.
                    GridScreensTests.Type(grid, row.Cells("Code"), "BOLT")
                    Assert.Equal("BOLT", row.Cells("Code").Text)
                    Assert.Equal("Bolt", row.Cells("Description").Text)
                    GridScreensTests.Type(grid, row.Cells("Quantity"), If(move = "IN", "8", "3"))
                    ' The bin is typed by its name, not its ID. The level checks after the Using
                    ' block show that it reached the Back shelf row.
                    GridScreensTests.Type(grid, row.Cells("Bin"), "Back shelf")
                    screen.SaveData(False)
                    Assert.False(screen.errorSaving)
                    ' The form is closed before the next pass, so only one movement screen is open
                    ' at a time.
                    screen.ParentForm.Close()
                Next
            Finally
                manager.Dispose()
            End Try
        End Using
        ' This is checked after the Using block has disposed the form and the timer.
        Assert.Empty(seen)
        Dim shelfID As Integer = engine.GetBin("Back shelf").BinID
        ' 8 received minus 3 dispatched gives 5 on the shelf.
        Assert.Equal(5.0, CDbl(Scalar(engine, "SELECT CurrentLevel FROM tblBinStock WHERE BinID = " & shelfID)))
        ' The default bin was never picked, so its level stays 0.
        Assert.Equal(0.0, CDbl(Scalar(engine, "SELECT CurrentLevel FROM tblBinStock WHERE BinID <> " & shelfID)))
        ' Only the IN of 8 and the OUT of 3 on the shelf are counted. A count of 2 shows each was
        ' posted once, to this bin.
        Assert.Equal(2, CInt(Scalar(engine, "SELECT COUNT(*) FROM tblStockTrans WHERE BinID = " & shelfID & " AND ((Type = 'IN' AND Quantity = 8) OR (Type = 'OUT' AND Quantity = 3))")))
    End Sub

    ''' <summary>
    ''' The first save fails on the second row. The second save must post NUT without posting BOLT
    ''' again, so BOLT ends with one transaction and a total level of 8.
    ''' </summary>
    <Fact>
    Public Sub ReceiveGoodsSavedAgainAfterALaterRowFailedPostsTheEarlierRowOnce()
        Dim engine As appEngine = EngineWithAShelf()
        Dim connect As String = engine.ConnectionBroker
        ' Both items get a level row in both bins, so either bin can be picked on either row.
        For Each code As String In {"BOLT", "NUT"}
            Dim item As New cStock(connect)
            item.Code = code
            item.Description = code
            item.Save()
            For Each name As String In {"Default bin", "Back shelf"}
                Dim level As New cStockLevel(connect)
                level.Bin = engine.GetBin(name)
                level.StockID = item.StockID
                level.Save()
            Next
        Next

        Dim seen As New List(Of String)
        Using main As Form = StockMovementsTests.Main(engine), answer As Timer = AnswerOK(seen)
            Dim manager As New finWindowsManager(main)
            Try
                Dim screen As New StockMovements
                screen.setAppEngine = engine
                screen.setFormType = "IN"
                screen.WindowsManager = manager
                Dim grid As UltraGrid = Open(manager, screen, "Receive Goods")
                For Each line As String() In {New String() {"BOLT", "8"}, New String() {"NUT", "3"}}
                    ' A new row is added only when the last row already holds a code, so the first
                    ' line fills the blank row the screen opens with.
                    If grid.Rows(grid.Rows.Count - 1).Cells("Code").Text.Length > 0 Then grid.DisplayLayout.Bands(0).AddNew()
                    Dim row As UltraGridRow = grid.Rows(grid.Rows.Count - 1)
                    GridScreensTests.Type(grid, row.Cells("Code"), line(0))
                    GridScreensTests.Type(grid, row.Cells("Quantity"), line(1))
                    GridScreensTests.Type(grid, row.Cells("Bin"), "Back shelf")
                Next
                ' The NUT row shows its bin but holds no bin object, so its posting throws.
                grid.Rows(1).Cells("Bin ID").Value = DBNull.Value
                ' The failure is reported through errorSaving, not by an exception out of
                ' SaveData.
                screen.SaveData(False)
                Assert.True(screen.errorSaving)
                ' The bin is picked again on the NUT row, and the goods saved again.
                Dim nut As UltraGridRow = grid.Rows.Cast(Of UltraGridRow)().Single(Function(r) r.Cells("Code").Text = "NUT")
                GridScreensTests.Type(grid, nut.Cells("Bin"), "Default bin")
                screen.SaveData(False)
                Assert.False(screen.errorSaving)
            Finally
                manager.Dispose()
            End Try
        End Using
        ' One entry is expected over both saves, of which only the first failed.
        Assert.Single(seen)
        ' A single BOLT transaction shows the second save did not post again the row the first
        ' save had already posted.
        Assert.Equal(1, CInt(Scalar(engine, "SELECT COUNT(*) FROM tblStockTrans WHERE Code = 'BOLT'")))
        ' The levels are summed over both bins, so 8 for BOLT and 3 for NUT hold whichever bin row
        ' took them.
        Assert.Equal(8.0, CDbl(Scalar(engine, "SELECT SUM(CurrentLevel) FROM tblBinStock WHERE StockID = (SELECT StockID FROM tblStock WHERE StockCode = 'BOLT')")))
        Assert.Equal(3.0, CDbl(Scalar(engine, "SELECT SUM(CurrentLevel) FROM tblBinStock WHERE StockID = (SELECT StockID FROM tblStock WHERE StockCode = 'NUT')")))
    End Sub

    ''' <summary>A stock item BOLT with 10 received into the default bin.</summary>
    Private Shared Function BoltWithTen(ByVal engine As appEngine) As cStock
        Dim item As New cStock(engine.ConnectionBroker)
        item.Code = "BOLT"
        item.Description = "Bolt"
        item.Save()
        Dim level As New cStockLevel(engine.ConnectionBroker)
        level.Bin = engine.GetBin("Default bin")
        level.StockID = item.StockID
        level.Save()
        ' The 10 are received through the engine, not a screen. The default bin is the item's only
        ' level row, so Rows(0) in the grids below is this bin.
        engine.ReceiveGoods(item, engine.GetBin("Default bin"), 10, Date.Today, "GRN1", "IN", 0, 1)
        Return item
    End Function

    ''' <summary>Three BOLT received in Receive Goods (IN) or dispatched in Dispatch Goods (OUT), and saved.</summary>
    Private Shared Sub MoveThreeBolts(ByVal manager As finWindowsManager, ByVal engine As appEngine, ByVal move As String)
        ' No bin is typed, so the movement goes to the bin the row starts with. With BoltWithTen
        ' that is the default bin holding the 10.
        Dim screen As New StockMovements
        screen.setAppEngine = engine
        screen.setFormType = move
        screen.WindowsManager = manager
        Dim moves As UltraGrid = Open(manager, screen, If(move = "IN", "Receive Goods", "Dispatch Goods"))
        GridScreensTests.Type(moves, moves.Rows(0).Cells("Code"), "BOLT")
        GridScreensTests.Type(moves, moves.Rows(0).Cells("Quantity"), "3")
        screen.SaveData(False)
        Assert.False(screen.errorSaving)
        screen.ParentForm.Close()
    End Sub

    ''' <summary>
    ''' OUT gives 10 − 3 = 7 and IN gives 10 + 3 = 13, while the reorder level of 4 typed on the
    ''' open item must survive the movement and be saved.
    ''' </summary>
    <Theory>
    <InlineData("OUT", 7.0)>
    <InlineData("IN", 13.0)>
    Public Sub GoodsMovedKeepAnOpenStockItemsUnsavedBinLevelEditAndShowTheNewLevel(ByVal move As String, ByVal newLevel As Double)
        Dim engine As appEngine = EngineWithAShelf()
        Dim connect As String = engine.ConnectionBroker
        Dim item As cStock = BoltWithTen(engine)

        Dim seen As New List(Of String)
        Using main As Form = StockMovementsTests.Main(engine), answer As Timer = AnswerOK(seen)
            Dim manager As New finWindowsManager(main)
            Try
                ' The item is opened, as the stock list opens it, and its reorder level typed, not saved.
                Dim levels As New cStockLevelList
                levels.PopulateByItem(connect, item.StockID)
                Dim details As New StockDetailsExisting
                details.WindowsManager = manager
                details.setAppEngine = engine
                details.setStockBO = item
                details.setStockLevelBO = levels
                Dim binLevels As UltraGrid = Open(manager, details, "Stock Item: BOLT")
                ' The reorder level is typed into the item's only bin row and is not saved yet.
                GridScreensTests.Type(binLevels, binLevels.Rows(0).Cells("ReorderLevel"), "4")

                ' Three of the item are dispatched in Dispatch Goods, or received in Receive Goods.
                MoveThreeBolts(manager, engine, move)

                ' The open screen shows both the typed 4 and the moved level, so the movement
                ' refreshed the level without discarding the unsaved edit.
                Assert.Equal(4.0, CDbl(binLevels.Rows(0).Cells("ReorderLevel").Value))
                Assert.Equal(newLevel, CDbl(binLevels.Rows(0).Cells("CurrentLevel").Value))
                ' The details form is made active again before it is saved, as a user returning to
                ' it would do.
                details.ParentForm.Activate()
                details.SaveData(False)
                Assert.False(details.errorSaving)
            Finally
                manager.Dispose()
            End Try
        End Using
        Assert.Empty(seen)
        ' Both the edit and the moved level are stored, so saving the details did not write the
        ' level of 10 read before the movement.
        Assert.Equal(4.0, CDbl(Scalar(engine, "SELECT ReorderLevel FROM tblBinStock WHERE StockID = " & item.StockID)))
        Assert.Equal(newLevel, CDbl(Scalar(engine, "SELECT CurrentLevel FROM tblBinStock WHERE StockID = " & item.StockID)))
    End Sub

    ''' <summary>
    ''' This mirrors the theory above on the per-bin screen, for a dispatch: 10 − 3 = 7, with the
    ''' typed reorder level of 4 kept.
    ''' </summary>
    <Fact>
    Public Sub DispatchKeepsAnOpenStockBinScreensUnsavedReorderLevel()
        Dim engine As appEngine = EngineWithAShelf()
        Dim connect As String = engine.ConnectionBroker
        Dim item As cStock = BoltWithTen(engine)

        Dim seen As New List(Of String)
        Using main As Form = StockMovementsTests.Main(engine), answer As Timer = AnswerOK(seen)
            Dim manager As New finWindowsManager(main)
            Try
                ' The item's bin is opened, as a double-click on its bin row opens it, and its reorder level typed, not saved.
                Dim levels As New cStockLevelList
                levels.PopulateByItem(connect, item.StockID)
                Dim perBin As New StockDetailsPerBin(connect)
                perBin.WindowsManager = manager
                perBin.setAppEngine = engine
                perBin.setStockBO = item
                perBin.setStockLevelBO = levels(0)
                ' CreateForm is called directly, with the stock ID and bin ID joined by "/" as the
                ' key and DuplicateFormTypes.Normal. Open passes "NO GUID" and None and looks for
                ' a grid this test does not use.
                manager.CreateForm(perBin, "Stock", "Stock Item: BOLT Bin: Default bin", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, item.StockID & "/" & engine.GetBin("Default bin").BinID, DuplicateFormTypes.Normal)
                Application.DoEvents()
                ' The reorder box is found by its name anywhere under StockLevels1, nested
                ' controls included.
                perBin.StockLevels1.Controls.Find("txtReorderLevel", True)(0).Text = "4"

                MoveThreeBolts(manager, engine, "OUT")

                perBin.ParentForm.Activate()
                perBin.SaveData(False)
                Assert.False(perBin.errorSaving)
            Finally
                manager.Dispose()
            End Try
        End Using
        Assert.Empty(seen)
        Assert.Equal(4.0, CDbl(Scalar(engine, "SELECT ReorderLevel FROM tblBinStock WHERE StockID = " & item.StockID)))
        Assert.Equal(7.0, CDbl(Scalar(engine, "SELECT CurrentLevel FROM tblBinStock WHERE StockID = " & item.StockID)))
    End Sub

    ''' <summary>
    ''' 7.5 + 1 − 2.5 leaves 6 in the one bin. The dispatch adds 2.5 to the turnover quantity and
    ''' 22.98 × 2.5 = 57.45 to the turnover value.
    ''' </summary>
    <Fact>
    Public Sub ReceivedAndDispatchedFractionsStayInTheBinLevelAndTurnover()
        Dim engine As appEngine = NewEngine("Stock Fractions Ltd")
        Dim item As New cStock(engine.ConnectionBroker)
        item.Code = "BOLT"
        item.Description = "Bolt"
        item.SalePrice = 22.98
        item.Save()
        Dim bin As cBin = engine.GetBin("Default bin")
        ' As Receive and Dispatch Goods post them, the dispatch adjusting the turnover at the sale price.
        engine.ReceiveGoods(item, bin, 7.5, #3/31/2026#, "GRN1", "IN", 0, 1)
        engine.ReceiveGoods(item, bin, 1, #3/31/2026#, "GRN2", "IN", 0, 2)
        ' The value passed is the sale price times the quantity dispatched, that is 57.45.
        engine.ShipGoods(item, bin, 2.5, #3/31/2026#, "DN1", "OUT", 0, True, item.SalePrice * 2.5, 3)

        Dim levels As New cStockLevelList
        levels.PopulateByItem(engine.ConnectionBroker, item.StockID)
        ' Assert.Single both checks that there is one level row and returns it.
        Dim level As cStockLevel = CType(Assert.Single(levels), cStockLevel)
        Assert.Equal(6.0, level.CurrentLevel)
        Assert.Equal(2.5, level.QtyTP)
        ' This compares to 2 decimal places, because 22.98 × 2.5 in floating point need not equal
        ' 57.45 exactly.
        Assert.Equal(57.45, level.ToTP, 2)
    End Sub

    ''' <summary>
    ''' Typing a bin's name in the new item's bin grid must store that bin's ID, not only show its
    ''' name.
    ''' </summary>
    <Fact>
    Public Sub NewStockItemBinCellShowsAndStoresTheBinPickedByName()
        Dim engine As appEngine = EngineWithAShelf()
        Using main As Form = StockMovementsTests.Main(engine)
            Dim manager As New finWindowsManager(main)
            Try
                Dim screen As New StockDetailsNew
                screen.WindowsManager = manager
                screen.setAppEngine = engine
                screen.setStockBO = New cStock(engine.ConnectionBroker)
                screen.setStockLevelBO = New cStockLevelList
                Dim grid As UltraGrid = Open(manager, screen, "Add New Stock Item")
                screen.StockCodeDesc1.txtCode.Text = "NUT"
                screen.StockCodeDesc1.txtDesc.Text = "Nut"
                ' Bin Name is the column of grdBinLevels on this screen, which Open returned.
                GridScreensTests.Type(grid, grid.Rows(0).Cells("Bin Name"), "Back shelf")
                Assert.Equal("Back shelf", grid.Rows(0).Cells("Bin Name").Text)
                screen.SaveData(False)
                Assert.False(screen.errorSaving)
            Finally
                manager.Dispose()
            End Try
        End Using
        ' The stored level row's BinID is compared with the shelf's, which proves more than the
        ' text shown.
        Assert.Equal(engine.GetBin("Back shelf").BinID, CInt(Scalar(engine, "SELECT BinID FROM tblBinStock WHERE StockID = (SELECT StockID FROM tblStock WHERE StockCode = 'NUT')")))
    End Sub

    ''' <summary>
    ''' WIRE keeps 2 quantity decimal places, and a received 0.4, below one half, must be stored as
    ''' 0.4 rather than 0.
    ''' </summary>
    <Fact>
    Public Sub ReceiveGoodsSaveAndNewPostsAQuantityBelowOneHalf()
        Dim engine As appEngine = NewEngine("Stock Halves Ltd")
        Dim connect As String = engine.ConnectionBroker
        Dim item As New cStock(connect)
        item.Code = "WIRE"
        item.Description = "Wire"
        item.DPQuantity = 2
        item.Save()
        Dim level As New cStockLevel(connect)
        level.Bin = engine.GetBin("Default bin")
        level.StockID = item.StockID
        level.Save()

        Dim seen As New List(Of String)
        Using main As Form = StockMovementsTests.Main(engine), answer As Timer = AnswerOK(seen)
            Dim manager As New finWindowsManager(main)
            Try
                Dim screen As New StockMovements
                screen.setAppEngine = engine
                screen.setFormType = "IN"
                screen.WindowsManager = manager
                Dim grid As UltraGrid = Open(manager, screen, "Receive Goods")
                Dim row As UltraGridRow = grid.Rows(0)
                GridScreensTests.Type(grid, row.Cells("Code"), "WIRE")
                GridScreensTests.Type(grid, row.Cells("Quantity"), "0.4")
                ' With no bin typed, the row shows the default bin, the item's only level row.
                Assert.Equal("Default bin", row.Cells("Bin").Text)
                ' Save and New is clicked on the main form's ToolStrip, the path a user takes,
                ' instead of calling SaveData.
                main.Controls.Cast(Of Control)().SelectMany(Function(area) area.Controls.OfType(Of ToolStrip)()).SelectMany(Function(strip) strip.Items.Cast(Of ToolStripItem)()).Single(Function(i) i.Text = "Save and New").PerformClick()
                Assert.False(screen.errorSaving)
            Finally
                manager.Dispose()
            End Try
        End Using
        Assert.Empty(seen)
        ' This compares to 6 decimal places, so a stored 0.4 passes and 0 fails.
        Assert.Equal(0.4, CDbl(Scalar(engine, "SELECT CurrentLevel FROM tblBinStock WHERE StockID = " & item.StockID)), 6)
    End Sub

End Class
