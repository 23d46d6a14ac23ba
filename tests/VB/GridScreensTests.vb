' Drives stock codes, contact categories and journal entries through the screens' own code on a
' company built by NewEngine, then checks the stored rows with Scalar. Cells are set either
' straight on their values or through Type, which goes through the grid's editor as a user would.
' Press runs the grid's key handling directly. Message box texts collected by AnswerOK show
' whether a screen complained. Most final database checks run after Using has disposed the form
' and the timer.
Imports System.Reflection
Imports System.Windows.Forms
Imports BRAROZO.SME.Contact.UI.Win
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Ledger.UI.Win
Imports BRAROZO.SME.Stock.UI.Win
Imports Infragistics.Win.UltraWinGrid

''' <summary>
''' The grid screens' jobs, each through the screen's own code on a company file the program makes:
''' stock code tables, contact categories, journal entries.
''' </summary>
Public Class GridScreensTests

    Private Shared Sub Press(ByVal grid As UltraGrid, ByVal key As Keys)
        ' OnKeyDown is protected on Control, so reflection calls it to run the grid's key handling
        ' without focus or a real key press.
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grid, New Object() {New KeyEventArgs(key)})
    End Sub

    <Fact>
    Public Sub StockCodeTablesShowTheCategoryFieldsAndStoreATypedCategory()
        Dim engine As appEngine = NewEngine("Stock Codes Ltd")
        Dim screen As New StockCodes
        screen.setAppEngine = engine
        Using form As Form = Show(screen)
            Dim grid As UltraGrid = GridCompany.Grid(screen, "grdCategory")
            Dim keys As New List(Of String)
            For Each column As UltraGridColumn In grid.DisplayLayout.Bands(0).Columns
                keys.Add(column.Key)
            Next
            ' The column keys must be exactly Code then Category, in that order.
            Assert.Equal(New String() {"Code", "Category"}, keys.ToArray())

            ' The new category is entered on the grid's last row.
            Dim row As UltraGridRow = grid.Rows(grid.Rows.Count - 1)
            row.Cells("Code").Value = "HW"
            row.Cells("Category").Value = "Hardware"
            screen.SaveData(False)
        End Using
        Assert.Equal("Hardware", Scalar(engine, "SELECT Category FROM refStockCats WHERE Code = 'HW'"))
    End Sub

    ' Types a value in a cell as the user does: the cell enters edit mode, its editor takes the text (or the list
    ' item), and the edit is left.
    Friend Shared Sub Type(ByVal grid As UltraGrid, ByVal cell As UltraGridCell, ByVal text As String)
        grid.ActiveCell = cell
        grid.PerformAction(UltraGridAction.EnterEditMode)
        ' The grid's first child is cast to DataGridView; its EditingControl is the editor opened
        ' by EnterEditMode.
        Dim editor As Control = CType(grid.Controls(0), DataGridView).EditingControl
        ' A combo editor takes the text as its selected item, so the text must equal a list item;
        ' any other editor takes it as plain text.
        If TypeOf editor Is ComboBox Then CType(editor, ComboBox).SelectedItem = text Else editor.Text = text
        grid.PerformAction(UltraGridAction.ExitEditMode)
    End Sub

    <Fact>
    Public Sub ContactCategoriesStoreATypedCategory()
        Dim engine As appEngine = NewEngine("Categories Ltd")
        Dim categories As New ContactCategories
        categories.setAppEngine = engine
        categories.ReportUse = False
        categories.setContactType = ContactCategories.ContactType.Customer
        Dim seen As New List(Of String)
        Using form As Form = Show(categories), answer As Timer = AnswerOK(seen)
            Dim grid As UltraGrid = GridCompany.Grid(categories, "grdCategories")
            Dim row As UltraGridRow = grid.Rows(grid.Rows.Count - 1)
            Type(grid, row.Cells("CODE"), "WHOL")
            Type(grid, row.Cells("DESCRIPTION"), "Wholesale")
            ' Typing 1 in CATEGORYNO must store category C1, as the next assertion checks.
            Type(grid, row.Cells("CATEGORYNO"), "1")
            categories.SaveData(False)
            Assert.Equal("C1", Scalar(engine, "SELECT Category FROM refCatCodes WHERE Code = 'WHOL'"))
            ' A new company has its own categories too: the typed one is found by its code.
            Type(grid, grid.Rows.Cast(Of UltraGridRow)().Single(Function(r) r.Cells("CODE").Text = "WHOL").Cells("DESCRIPTION"), "Wholesale trade")
            categories.SaveData(False)
        End Using
        ' Neither save may have shown a message box.
        Assert.Empty(seen)
        Assert.Equal("Wholesale trade", Scalar(engine, "SELECT Description FROM refCatCodes WHERE Code = 'WHOL'"))
    End Sub

    ' A row deleted after the grid is sorted by its code column takes its own category from the company, not another.
    <Fact>
    Public Sub ContactCategoryDeletedFromTheSortedGridIsTheOneOnItsRow()
        Dim engine As appEngine = NewEngine("Sorted Categories Ltd")
        Dim categories As New ContactCategories
        categories.setAppEngine = engine
        categories.ReportUse = False
        categories.setContactType = ContactCategories.ContactType.Customer
        Dim before As Integer = CInt(Scalar(engine, "SELECT COUNT(*) FROM refCatCodes"))
        Dim code As String
        Dim seen As New List(Of String)
        Using form As Form = Show(categories), answer As Timer = AnswerOK(seen)
            Dim grid As UltraGrid = GridCompany.Grid(categories, "grdCategories")
            ' Sorting descending puts a code other than the smallest on row 0, as the next
            ' assertion confirms, so a delete by unsorted position would remove another category.
            grid.DisplayLayout.Bands(0).Columns("CODE").SortIndicator = SortIndicator.Descending
            code = grid.Rows(0).Cells("CODE").Text
            Assert.NotEqual(code, CStr(Scalar(engine, "SELECT MIN(Code) FROM refCatCodes")))
            grid.Rows(0).Delete()
        End Using
        Assert.Empty(seen)
        ' The deleted code must be gone and the total must drop by exactly one, so no other
        ' category goes with it.
        Assert.Equal(0, CInt(Scalar(engine, "SELECT COUNT(*) FROM refCatCodes WHERE Code = '" & code & "'")))
        Assert.Equal(before - 1, CInt(Scalar(engine, "SELECT COUNT(*) FROM refCatCodes")))
    End Sub

    <Fact>
    Public Sub JournalOpensWithItsDefaultLineRefusesAnUnbalancedJournalAndPostsABalancedOne()
        Dim engine As appEngine = NewEngine("Journal Ltd")
        Dim screen As New JournalEntries
        screen.AppEngine = engine
        screen.ConnectionString = engine.ConnectionBroker
        Dim seen As New List(Of String)
        Using form As Form = Show(screen), answer As Timer = AnswerOK(seen)
            Dim grid As UltraGrid = GridCompany.Grid(screen, "grdJournals")
            ' A new journal opens with one default line.
            Assert.Equal(1, grid.Rows.Count)

            grid.Rows(0).Cells("NOMCODE").Value = "0030"
            grid.Rows(0).Cells("DEBITS").Value = 120.0
            grid.Rows(0).Cells("TAXCODE").Value = 1
            grid.ActiveCell = grid.Rows(0).Cells("JE_NARRATIVE")
            ' Tab from the narrative cell of the only line adds a second line.
            Press(grid, Keys.Tab)
            Assert.Equal(2, grid.Rows.Count)
            grid.Rows(1).Cells("NOMCODE").Value = "4000"
            grid.Rows(1).Cells("CREDITS").Value = 100.0
            grid.Rows(1).Cells("TAXCODE").Value = 9

            screen.SaveData(False)
            ' A debit of 120 against a credit of 100 is refused with the balance message, and
            ' nothing reaches the nominal ledger.
            Assert.Contains(seen, Function(s) s.Contains("Total Debits must equal Total Credits"))
            Assert.Equal(0, CInt(Scalar(engine, "SELECT COUNT(*) FROM tblNominalLedger")))

            ' Raising the credit to 120 balances the journal, so this save posts.
            grid.Rows(1).Cells("CREDITS").Value = 120.0
            screen.SaveData(False)
        End Using
        ' Nominal 0030's ledger lines must sum to -100, and all ledger lines together to zero.
        Assert.Equal(-100.0, CDbl(Scalar(engine, "SELECT SUM(BaseAmount) FROM tblNominalLedger WHERE NominalID = (SELECT NominalID FROM tblNominalList WHERE AnalysisCode1 = '0030')")))
        Assert.Equal(0.0, CDbl(Scalar(engine, "SELECT SUM(BaseAmount) FROM tblNominalLedger")))
    End Sub

End Class
