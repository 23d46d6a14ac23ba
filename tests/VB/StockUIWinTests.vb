Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Stock
Imports BRAROZO.SME.Stock.UI.Win

''' <summary>
''' 006 StockListView: the stock list opened on a company file made by appEngine.NewCompany,
''' after a stock item was saved through cStock.
''' </summary>
Public Class StockUIWinTests

    <Fact>
    Public Sub StockListShowsASavedStockItem()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "Books.mdb")
        Dim company As New cCompany
        company.Name = "Stock Test Ltd"
        appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
        Dim connect As String = GLOBALS.DBProvider & file & ";"
        appEngine.ImportCharts(connect)
        Dim engine As New appEngine(connect, False)

        Dim item As New cStock(connect)
        item.Code = "WID01"
        item.Description = "Widget"
        item.Save()

        Using form As New Form
            Dim list As New StockListView
            list.setAppEngine = engine
            list.Dock = DockStyle.Fill
            form.Controls.Add(list)
            form.Show()

            Dim row As ListViewItem = Assert.Single(list.lvwStockRecs.Items.Cast(Of ListViewItem)())
            Assert.Equal("WID01", row.Text)
            Assert.Equal("Widget", row.SubItems(1).Text)
            Assert.Equal(item.StockID, CType(row.Tag, cStock).StockID)
        End Using
    End Sub

End Class
