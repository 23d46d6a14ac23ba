' Tests the Stock Code Tables screen inside the main window, on a company made by OnLastCompany,
' which hands each test the window and the company's connect string. Each test clicks the window's
' private _StockMenuStockTables item through reflection and finds the one MDI child titled View
' Stock Codes, with its StockCodes control. It then presses toolbar buttons found by their text on
' the window's tool strips. Data is set up through the business classes before the screen opens,
' so the screen loads it, and results are read back with plain OleDb queries on the same connect
' string.
Imports System.Reflection
Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Functions

''' <summary>
''' BRAROZO.SME.Financials.Win.FinApp FinApp: Stock > Stock Code Tables, opened from the main window's menu on the last company.
''' </summary>
Partial Public Class FinAppTests

    <Fact>
    Public Sub StockCodeTablesFromTheStockMenuSaveAndCloseWithTheProgramsWindowsManager()
        OnLastCompany("Code Tables Ltd",
            Sub(main, connect)
                ' The menu field is non-public, and PerformClick is looked up as non-public on the
                ' item's type, so both are reached by reflection.
                Dim menuItem As Object = main.GetType().GetField("_StockMenuStockTables", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main)
                menuItem.GetType().GetMethod("PerformClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(menuItem, Nothing)
                ' DoEvents lets the child form open before the MDI children are searched.
                Application.DoEvents()
                ' Assert.Single returns the one matching form and fails if there are none or
                ' several.
                Dim codeTables As Form = Assert.Single(main.MdiChildren.Where(Function(f) f.Text = "View Stock Codes"))
                Dim codes As BRAROZO.SME.Stock.UI.Win.StockCodes = CType(CType(codeTables, BRAROZO.SME.Financials.Win.WinManager.GenericForm).UserControl, BRAROZO.SME.Stock.UI.Win.StockCodes)
                ' Marks the screen as changed, so Save and Close runs with changes pending rather
                ' than on an untouched screen.
                codes.ChangesMade = True

                ' Collects the items of every ToolStrip one level under the main window's
                ' controls; Single below fails if Save and Close is missing or appears twice.
                Dim items As List(Of ToolStripItem) = main.Controls.Cast(Of Control)().SelectMany(Function(area) area.Controls.OfType(Of ToolStrip)()).SelectMany(Function(strip) strip.Items.Cast(Of ToolStripItem)()).ToList()
                items.Single(Function(i) i.Text = "Save and Close").PerformClick()
                Application.DoEvents()
                ' Once the close has been processed, the form is gone from the MDI children.
                Assert.DoesNotContain(main.MdiChildren, Function(f) f.Text = "View Stock Codes")
            End Sub)
    End Sub

    <Fact>
    Public Sub StockCodeTablesDeleteRowDeletesTheRowWhoseSelectorWasClicked()
        OnLastCompany("Code Rows Ltd",
            Sub(main, connect)
                For Each code As String In New String() {"HW", "SW"}
                    Dim category As New BRAROZO.SME.Codes.cStockCategory(connect)
                    category.Code = code
                    category.Category = code & " goods"
                    ' Two categories, HW then SW, are stored before the screen opens, so the grid
                    ' loads them as its first two rows.
                    category.Save()
                Next
                Dim menuItem As Object = main.GetType().GetField("_StockMenuStockTables", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main)
                menuItem.GetType().GetMethod("PerformClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(menuItem, Nothing)
                Application.DoEvents()
                Dim codes As BRAROZO.SME.Stock.UI.Win.StockCodes = CType(CType(Assert.Single(main.MdiChildren.Where(Function(f) f.Text = "View Stock Codes")), BRAROZO.SME.Financials.Win.WinManager.GenericForm).UserControl, BRAROZO.SME.Stock.UI.Win.StockCodes)
                Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid = GridCompany.Grid(codes, "grdCategory")
                ' The first row is active as the screen opens: a click on the second row's selector, then Delete Row, answered Yes.
                Dim view As DataGridView = CType(grid.Controls(0), DataGridView)
                ' Row index 1 is SW. Worked: for a row rectangle at Y 22 with a height of 22, the
                ' click lands at Y 33, 5 pixels in from the row's left edge.
                Dim second As Drawing.Rectangle = view.GetRowDisplayRectangle(1, False)
                ' OnMouseClick is protected on Control, so it is invoked by reflection to raise a
                ' click on the view as the mouse would.
                GetType(Control).GetMethod("OnMouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(view, New Object() {New MouseEventArgs(MouseButtons.Left, 1, second.X + 5, second.Y + second.Height \ 2, 0)})
                Application.DoEvents()
                ' The timer answers Yes to the delete question and is disposed once the click
                ' returns.
                Using answer As Timer = AnswerOK(New List(Of String), DialogResult.Yes)
                    main.Controls.Cast(Of Control)().SelectMany(Function(area) area.Controls.OfType(Of ToolStrip)()).SelectMany(Function(strip) strip.Items.Cast(Of ToolStripItem)()).Single(Function(i) i.Text = "Delete Row").PerformClick()
                End Using
                Using conn As New System.Data.OleDb.OleDbConnection(connect)
                    conn.Open()
                    ' The first stored code is still HW, so the row deleted was the clicked SW,
                    ' not the row that was active when the screen opened.
                    Assert.Equal("HW", New System.Data.OleDb.OleDbCommand("SELECT Code FROM refStockCats", conn).ExecuteScalar())
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub StockCodeTablesDeleteRowOnTheBinGridSortedByNameDeletesTheBinShown()
        OnLastCompany("Code Bins Ltd",
            Sub(main, connect)
                Dim bins As New BRAROZO.SME.Stock.cBinList
                bins.Populate(connect)
                Dim shelf As New BRAROZO.SME.Stock.cBin(connect)
                shelf.Description = "Back shelf"
                shelf.HasChanged = True
                ' The new bin is flagged as changed and added to the list already populated from
                ' storage before Update stores it, so two bins exist when the screen opens.
                bins.Add(shelf)
                bins.Update()
                Dim menuItem As Object = main.GetType().GetField("_StockMenuStockTables", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main)
                menuItem.GetType().GetMethod("PerformClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(menuItem, Nothing)
                Application.DoEvents()
                Dim codes As BRAROZO.SME.Stock.UI.Win.StockCodes = CType(CType(Assert.Single(main.MdiChildren.Where(Function(f) f.Text = "View Stock Codes")), BRAROZO.SME.Financials.Win.WinManager.GenericForm).UserControl, BRAROZO.SME.Stock.UI.Win.StockCodes)
                ' The bins are on the second tab; DoEvents lets that tab show before its grid is
                ' fetched.
                codes.tabCodeTables.ActiveTab = codes.tabCodeTables.Tabs(1)
                Application.DoEvents()
                Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid = GridCompany.Grid(codes, "grdBin")
                ' Sorted A to Z by bin name, as a header click does: Back shelf, the second bin stored, shows first.
                grid.DisplayLayout.Bands(0).Columns("Description").SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending
                ' The row is found by its text rather than by position, because the sort has
                ' changed the order of the rows.
                grid.ActiveRow = grid.Rows.Cast(Of Infragistics.Win.UltraWinGrid.UltraGridRow)().Single(Function(r) r.Cells("Description").Text = "Back shelf")
                Using answer As Timer = AnswerOK(New List(Of String), DialogResult.Yes)
                    main.Controls.Cast(Of Control)().SelectMany(Function(area) area.Controls.OfType(Of ToolStrip)()).SelectMany(Function(strip) strip.Items.Cast(Of ToolStripItem)()).Single(Function(i) i.Text = "Delete Row").PerformClick()
                End Using
                Using conn As New System.Data.OleDb.OleDbConnection(connect)
                    conn.Open()
                    ' Worked: there are two bins before the delete and one after, and none is
                    ' named Back shelf, so the bin that was shown was the one deleted.
                    Assert.Equal(0, CInt(New System.Data.OleDb.OleDbCommand("SELECT COUNT(*) FROM tblBin WHERE Description = 'Back shelf'", conn).ExecuteScalar()))
                    Assert.Equal(1, CInt(New System.Data.OleDb.OleDbCommand("SELECT COUNT(*) FROM tblBin", conn).ExecuteScalar()))
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub StockCodeTablesDeleteRowLeavesACategoryThatRepeatsACodeUnsaved()
        OnLastCompany("Code Repeats Ltd",
            Sub(main, connect)
                For Each code As String In New String() {"HW", "SW"}
                    Dim category As New BRAROZO.SME.Codes.cStockCategory(connect)
                    category.Code = code
                    category.Category = code & " goods"
                    category.Save()
                Next
                Dim menuItem As Object = main.GetType().GetField("_StockMenuStockTables", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main)
                menuItem.GetType().GetMethod("PerformClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(menuItem, Nothing)
                Application.DoEvents()
                Dim codes As BRAROZO.SME.Stock.UI.Win.StockCodes = CType(CType(Assert.Single(main.MdiChildren.Where(Function(f) f.Text = "View Stock Codes")), BRAROZO.SME.Financials.Win.WinManager.GenericForm).UserControl, BRAROZO.SME.Stock.UI.Win.StockCodes)
                Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid = GridCompany.Grid(codes, "grdCategory")
                ' The blank row takes "hw", which Save refuses as a repeat of HW; then SW is deleted, answered Yes.
                grid.Rows(2).Cells("CODE").Value = "hw"
                ' Row 2 is the blank row after HW and SW, so the repeat is entered there and is
                ' never stored.
                grid.Rows(2).Cells("CATEGORY").Value = "Hardware again"
                ' SW on row 1 is made active, so Delete Row removes it while the repeated code is
                ' still unsaved.
                grid.ActiveRow = grid.Rows(1)
                Dim seen As New List(Of String)
                Using answer As Timer = AnswerOK(seen, DialogResult.Yes)
                    main.Controls.Cast(Of Control)().SelectMany(Function(area) area.Controls.OfType(Of ToolStrip)()).SelectMany(Function(strip) strip.Items.Cast(Of ToolStripItem)()).Single(Function(i) i.Text = "Delete Row").PerformClick()
                End Using
                Using conn As New System.Data.OleDb.OleDbConnection(connect)
                    conn.Open()
                    ' Worked: exactly one category is left and it is HW; SW is deleted and the hw
                    ' row never reached the table.
                    Assert.Equal("HW", New System.Data.OleDb.OleDbCommand("SELECT Code FROM refStockCats", conn).ExecuteScalar())
                    Assert.Equal(1, CInt(New System.Data.OleDb.OleDbCommand("SELECT COUNT(*) FROM refStockCats", conn).ExecuteScalar()))
                End Using
                ' The message recorded by the timer names the repeated code as HW.
                Assert.Contains(seen, Function(s) s.Contains("Category Code: 'HW' has been entered"))
            End Sub)
    End Sub

End Class
