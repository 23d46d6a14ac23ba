' These tests cover the stock list and the new, existing and per-bin stock item screens, each test
' on a fresh company database file in its own temporary folder. Each test builds that file with
' appEngine.NewCompany, imports the charts, forms the connection string and creates an engine on
' it. The screens are hosted in an MDI main form whose Stock toolbar is loaded before they open
' through finWindowsManager. They are driven through their controls and toolbar buttons, and
' results are read back from those controls or through cStockList.
Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Stock
Imports BRAROZO.SME.Stock.UI.Win
Imports Infragistics.Win.UltraWinToolbars

''' <summary>
''' BRAROZO.SME.Stock.UI.Win StockListView: the stock list opened on a company file made by appEngine.NewCompany,
''' after a stock item was saved through cStock or from the toolbar of the new stock item screen.
''' </summary>
Public Class StockUIWinTests

    <Fact>
    Public Sub StockListShowsASavedStockItem()
        ' A random folder under the temp path gives this test its own Books.mdb.
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "Books.mdb")
        Dim company As New cCompany
        company.Name = "Stock Test Ltd"
        appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
        ' The connection string is the provider prefix, then the file path, then a semicolon.
        Dim connect As String = GLOBALS.DBProvider & file & ";"
        appEngine.ImportCharts(connect)
        Dim engine As New appEngine(connect, False)

        Dim item As New cStock(connect)
        item.Code = "WID01"
        item.Description = "Widget"
        item.Save()

        ' The list sits in a plain form, and once the form is shown it already lists the item
        ' saved above.
        Using form As New Form
            Dim list As New StockListView
            list.setAppEngine = engine
            list.Dock = DockStyle.Fill
            form.Controls.Add(list)
            form.Show()

            Dim row As ListViewItem = Assert.Single(list.lvwStockRecs.Items.Cast(Of ListViewItem)())
            Assert.Equal("WID01", row.Text)
            Assert.Equal("Widget", row.SubItems(1).Text)
            ' Each row's Tag holds the cStock it shows, and its StockID matches the saved item's.
            Assert.Equal(item.StockID, CType(row.Tag, cStock).StockID)
        End Using
    End Sub

    <Fact>
    Public Sub NewStockItemScreenSavesTwoItemsWithTheDefaultCodesShownAndRefusesAnEmptyDescription()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "Books.mdb")
        Dim company As New cCompany
        company.Name = "Stock Screen Ltd"
        appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
        Dim connect As String = GLOBALS.DBProvider & file & ";"
        appEngine.ImportCharts(connect)
        Dim engine As New appEngine(connect, True)

        ' Message boxes are answered and their captions kept.
        Dim seen As New List(Of String)
        ' Every 200 ms the timer looks for a visible form of the MessageBoxForm type, records its
        ' caption and sets DialogResult to OK, which closes a modal form. That keeps a message box
        ' from blocking the test, and it answers at most one box per tick.
        Dim answer As New Timer With {.Interval = 200}
        AddHandler answer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms
                                        If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                                            seen.Add(f.Text)
                                            f.DialogResult = DialogResult.OK
                                            Exit For
                                        End If
                                    Next
                                End Sub
        Using main As New Form
            main.IsMdiContainer = True
            ' The Stock group's toolbar, as FinApp loads it before opening a stock screen.
            Dim toolbars As New UltraToolbarsManager
            toolbars.DockWithinContainer = main
            Dim toolbar As UltraToolbar = toolbars.Toolbars.AddToolbar("Standard")
            Call New CommonStockFuncs(engine).LoadStockToolbar(toolbar, toolbars, CommonStockFuncs.FormType.ListView)
            main.Show()
            OneWindowsManager.StartAfresh()
            Dim manager As New finWindowsManager(main)
            ' The timer starts only once the main form and the manager exist, and Finally stops
            ' it.
            answer.Start()
            Try
                Dim screen As New StockDetailsNew
                screen.WindowsManager = manager
                screen.setAppEngine = engine
                screen.setStockBO = New cStock(connect)
                screen.setStockLevelBO = New cStockLevelList
                screen.Dock = DockStyle.Fill
                manager.CreateForm(screen, "Stock", "Add New Stock Item", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.NoDuplicates)
                Application.DoEvents()
                ' The toolbar items are collected once and reused for every click below.
                Dim items As List(Of ToolStripItem) = main.Controls.Cast(Of Control)().SelectMany(Function(area) area.Controls.OfType(Of ToolStrip)()).SelectMany(Function(strip) strip.Items.Cast(Of ToolStripItem)()).ToList()

                ' The defaults shown: VAT code 1 and nominal 4000.
                Assert.Equal("1", screen.VatCombo1.cmbVAT.Text)
                Assert.Equal("4000", screen.NomCodeCombo1.cmbNomCodes.Text)
                screen.StockCodeDesc1.txtCode.Text = "WID02"
                ' The description is still empty at this point, so this save is the one that must
                ' be refused.
                items.Single(Function(i) i.Text = "Save and New").PerformClick()
                Assert.Contains("Save Stock", seen)
                Assert.True(screen.errorSaving)

                screen.StockCodeDesc1.txtDesc.Text = "Gadget"
                screen.StockPrices1.txtSalePrice.Text = "9.99"
                Assert.Equal("9.99", screen.StockPrices1.txtSalePrice.Text)
                ' Save and New succeeds and leaves the screen ready for the next item.
                items.Single(Function(i) i.Text = "Save and New").PerformClick()
                Assert.False(screen.errorSaving)
                ' The next item gets only a code and a description, and VAT and nominal stay at
                ' the defaults shown.
                screen.StockCodeDesc1.txtCode.Text = "WID03"
                screen.StockCodeDesc1.txtDesc.Text = "Gizmo"
                items.Single(Function(i) i.Text = "Save").PerformClick()
                Assert.False(screen.errorSaving)
            Finally
                answer.Stop()
                manager.Dispose()
            End Try
        End Using

        Dim stock As New cStockList
        stock.Populate(connect)
        ' Two items are stored, because the refused save added none.
        Assert.Equal(2, stock.Count)
        Assert.Equal(9.99, stock("WID02").SalePrice)
        For Each code As String In {"WID02", "WID03"}
            ' Both items carry the defaults shown on the screen, though neither default was
            ' picked.
            Assert.Equal("1", stock(code).VatCode.Code)
            Assert.Equal(engine.GetNominalAccount("4000").AccountID, stock(code).NominalAccount.AccountID)
        Next
    End Sub

    ''' <summary>
    ''' Prices stored with 2 decimal places show as 5.00 and 9.99. A new sale price typed and saved
    ''' from the toolbar is stored, and the screen still shows it afterwards.
    ''' </summary>
    <Fact>
    Public Sub ExistingStockItemScreenShowsAndStoresPricesToTheirDecimalPlaces()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "Books.mdb")
        Dim company As New cCompany
        company.Name = "Stock Prices Ltd"
        appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
        Dim connect As String = GLOBALS.DBProvider & file & ";"
        appEngine.ImportCharts(connect)
        Dim engine As New appEngine(connect, True)
        Dim item As New cStock(connect)
        item.Code = "WID04"
        item.Description = "Sprocket"
        item.Cost = 5
        item.SalePrice = 9.99
        item.DPPrices = 2
        item.DPQuantity = 2
        item.Save()

        Using main As New Form
            main.IsMdiContainer = True
            Dim toolbars As New UltraToolbarsManager
            toolbars.DockWithinContainer = main
            Dim toolbar As UltraToolbar = toolbars.Toolbars.AddToolbar("Standard")
            Call New CommonStockFuncs(engine).LoadStockToolbar(toolbar, toolbars, CommonStockFuncs.FormType.ListView)
            main.Show()
            OneWindowsManager.StartAfresh()
            Dim manager As New finWindowsManager(main)
            Try
                ' Opened as the stock list opens an item.
                Dim levels As New cStockLevelList
                levels.PopulateByItem(connect, item.StockID)
                Dim screen As New StockDetailsExisting
                screen.WindowsManager = manager
                screen.setAppEngine = engine
                screen.setStockBO = item
                screen.setStockLevelBO = levels
                ' The item's stock ID is the form key, with DuplicateFormTypes.None.
                manager.CreateForm(screen, "Stock", "Stock Item: WID04", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, CStr(item.StockID), DuplicateFormTypes.None)
                Application.DoEvents()

                Assert.Equal("5.00", screen.StockPrices1.txtCostPrice.Text)
                Assert.Equal("9.99", screen.StockPrices1.txtSalePrice.Text)
                ' Nothing was received, so the level shows zero to the item's 2 places.
                Assert.Equal("0.00", screen.txtCurrentLevel.Text)
                screen.StockPrices1.txtSalePrice.Text = "11.49"
                Dim items As List(Of ToolStripItem) = main.Controls.Cast(Of Control)().SelectMany(Function(area) area.Controls.OfType(Of ToolStrip)()).SelectMany(Function(strip) strip.Items.Cast(Of ToolStripItem)()).ToList()
                ' Save is clicked on the main form's ToolStrip, as a user would click it.
                items.Single(Function(i) i.Text = "Save").PerformClick()
                Assert.Equal("11.49", screen.StockPrices1.txtSalePrice.Text)
            Finally
                manager.Dispose()
            End Try
        End Using

        Dim stock As New cStockList
        stock.Populate(connect)
        Assert.Equal(11.49, stock("WID04").SalePrice)
    End Sub

    <Fact>
    Public Sub StockPerBinScreenShowsLevelsAndTurnoverToTheItemsDecimalPlaces()
        Dim engine As appEngine = NewEngine("Stock Places Ltd")
        Dim connect As String = engine.ConnectionBroker
        Dim item As New cStock(connect)
        item.Code = "WID05"
        item.Description = "Spring"
        item.DPPrices = 3
        item.DPQuantity = 3
        item.Save()
        Dim level As New cStockLevel(connect)
        level.Bin = engine.GetBin("Default bin")
        level.StockID = item.StockID
        ' Three-decimal values are used so that rounding to 2 places would change what is shown.
        level.MinLevel = 1.234
        level.QtyTP = 1.234
        level.ToTP = 2.345
        level.Save()

        Using main As New Form
            main.IsMdiContainer = True
            Dim toolbars As New UltraToolbarsManager
            toolbars.DockWithinContainer = main
            Call New CommonStockFuncs(engine).LoadStockToolbar(toolbars.Toolbars.AddToolbar("Standard"), toolbars, CommonStockFuncs.FormType.ListView)
            main.Show()
            OneWindowsManager.StartAfresh()
            Dim manager As New finWindowsManager(main)
            Try
                ' Opened as a double-click on the item's bin row opens it.
                Dim levels As New cStockLevelList
                levels.PopulateByItem(connect, item.StockID)
                Dim screen As New StockDetailsPerBin(connect)
                screen.WindowsManager = manager
                screen.setAppEngine = engine
                screen.setStockBO = item
                screen.setStockLevelBO = levels(0)
                screen.Dock = DockStyle.Fill
                manager.CreateForm(screen, "Stock", "Stock Item: WID05 Bin: Default bin", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, item.StockID & "/" & level.Bin.BinID, DuplicateFormTypes.Normal)
                Application.DoEvents()

                Assert.Equal("1.234", screen.StockLevels1.Controls.Find("txtMinLevel", True)(0).Text)
                ' The turnover grid's TOQty shows QtyTP and its TOVat shows ToTP, both to three
                ' places.
                Assert.Equal("1.234", screen.grdTurnover.Rows(0).Cells("TOQty").Text)
                Assert.Equal("2.345", screen.grdTurnover.Rows(0).Cells("TOVat").Text)
            Finally
                manager.Dispose()
            End Try
        End Using
    End Sub

End Class
