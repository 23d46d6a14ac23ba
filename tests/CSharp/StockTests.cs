using System;
using System.IO;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME.Stock;
using Xunit;

namespace FinApp.Tests
{
    /// <summary>
    /// Stock items and their levels in bins, through the Stock part's own classes, on a company
    /// file made by the program's new-company path, dataLayer.CreateNewDatabase.
    /// </summary>
    public class StockTests
    {
        [Fact]
        public void StockItemWithALevelInABinIsSavedAndReloaded()
        {
            string conn = CompanyFile.New();

            cBin bin = new cBin(conn);
            bin.Description = "Shelf A";
            bin.Save();
            cStock item = new cStock(conn);
            item.Code = "WID01";
            item.Description = "Widget";
            item.Cost = 2.5;
            item.SalePrice = 4.75;
            item.Save();
            cStockLevel stockLevel = new cStockLevel(conn);
            stockLevel.Bin = bin;
            stockLevel.StockID = item.StockID;
            stockLevel.CurrentLevel = 12;
            stockLevel.Save();

            cStock reloaded = new cStock(conn);
            reloaded.StockID = item.StockID;
            reloaded.Refresh();
            Assert.Equal("WID01", reloaded.Code);
            Assert.Equal(4.75, reloaded.SalePrice);

            cStockLevelList levels = new cStockLevelList();
            levels.PopulateByItem(conn, item.StockID);
            cStockLevel level = Assert.IsType<cStockLevel>(Assert.Single(levels));
            Assert.Equal(bin.BinID, level.Bin.BinID);
            Assert.Equal("Shelf A", level.Bin.Description);
            Assert.Equal(12.0, level.CurrentLevel);

            // The list's valuation is cost times the levels: 2.50 x 12.
            cStockList items = new cStockList();
            items.Populate(conn);
            Assert.Equal(30.0, items.Valuation);
        }
    }
}
