/*
 * Central table of fixed strings for the stock module: column names that readers index rows by,
 * names of stored queries handed to QueryLibStock, and the named parameters those queries take.
 * Each member is a static read-only property returning one literal, grouped by table (Bin, Stock,
 * StockLevel, Warehouse) and then by transaction, audit and narrative use. cBin, cBinList,
 * cWarehouse and cWarehouseList index OleDbDataReader rows with the column properties, so a value
 * here must match the column name the query returns exactly. Several properties return the same
 * literal (psDesc, pnBinID, pdtTransDate and others), so the bin, audit and transaction queries
 * agree on those parameter names.
 */
using System;

namespace BRAROZO.SME.Stock
{
	/// <summary>
	/// Provides resource names and hardocded strings
	/// </summary>
	public class Resource
	{
        //Table fields - Bin
        public static string BinID{get{return("BinID");}}
   		/// <summary>
   		/// Shared by bin and warehouse rows: cBin.Refresh, cBinList.PopulateDetail,
   		/// cWarehouse.Refresh and cWarehouseList.Populate all read the description through this one
   		/// column name.
   		/// </summary>
   		public static string Description{get{return("Description");}}
        /// <summary>
        /// Column name MaxBinID, separate from the BinID key above; a result read with it must
        /// expose a column of exactly that name.
        /// </summary>
        public static string MaxBin { get { return ("MaxBinID"); } }

        //Query string names - Bin
        public static string InsertIntoBin { get { return ("qryInsertIntoBin"); } }
        public static string UpdateBin { get { return ("qryUpdateBin"); } }
        public static string SelectMaxBin { get { return ("qrySelectMaxBinID"); } }
        public static string SelectBinAll { get { return ("qrySelectBinAll"); } }
        /// <summary>
        /// Query name used by cBin.CheckForStockItemsInBin, which returns true as soon as one row
        /// comes back; an empty result gives false.
        /// </summary>
        public static string SelectStockItemPresenceByBinID { get { return ("qrySelectStockItemPresenceByBinID"); } }
        /// <summary>
        /// Used by cBin.Refresh through QueryLibStock.SelectBin; the property name drops the
        /// ByBinID suffix that the query name carries.
        /// </summary>
        public static string SelectBin { get { return ("qrySelectBinByBinID"); } }
        public static string SelectBinByWarehouse { get { return ("qrySelectBinWarehouseID"); } }

        //Query string parameter names - Bin
        public static string paramBinID { get { return ("pnBinID"); } }
        /// <summary>
        /// Parameter names put a prefix before the field they carry (pn, ps, pcur, pdt, pd, pbool);
        /// psDesc here is also returned by paramAuditDesc and paramTransDesc.
        /// </summary>
        public static string paramDescription{get{return("psDesc");}}

        //Table fields - Stock
        public static string StockID { get { return("StockID"); } }
        public static string StockCode { get { return("StockCode"); } }
        public static string Cost { get { return("Cost"); } }
        public static string SalePrice { get { return("SalePrice"); } }
        public static string NominalID { get { return("NominalID"); } }
        public static string VATCode { get { return("VATCode"); } }
        public static string Location { get { return("Location"); } }
        public static string Category { get { return("Category"); } }
        public static string UnitCode { get { return("UnitCode"); } }
        /// <summary>
        /// The property is MainSupplier but the column is MainSupplierID; AltSupplier below follows
        /// the same pattern.
        /// </summary>
        public static string MainSupplier { get { return("MainSupplierID"); } }
        public static string AltSupplier { get { return("AltSupplierID"); } }
        public static string MaxStock { get { return("MaxStockID"); } }

        //Query string names - Stock
        public static string InsertStock { get { return("qryInsertIntoStock"); } }
        public static string UpdateStock { get { return("qryUpdateStock"); } }
        public static string SelectMaxStock { get { return ("qrySelectMaxStockID"); } }
        public static string SelectStockAll { get { return ("qrySelectStockAll"); } }
        public static string SelectStockByMainSupplier { get { return ("qrySelectStockByMainSupplierID"); } }
        public static string SelectStockByAltSupplier { get { return ("qrySelectStockByAltSupplierID"); } }
        /// <summary>
        /// SelectStockByType names the query that selects by NominalID; the property name does not
        /// show that key.
        /// </summary>
        public static string SelectStockByType { get { return ("qrySelectStockByNominalID"); } }
        public static string SelectStockItem { get { return ("qrySelectStockByStockID"); } }
        public static string DeleteStockRecord { get { return ("qryDeleteStockByStockID"); } }
        /// <summary>
        /// Listed under the stock heading, DeleteBin, DeleteWarehouse and DeleteStockLevel name the
        /// delete queries for bins, warehouses and stock levels.
        /// </summary>
        public static string DeleteBin { get { return ("qryDeleteBin"); } }
        public static string DeleteWarehouse { get { return ("qryDeleteWarehouse"); } }
        public static string DeleteStockLevel { get { return ("qryDeleteStockLevel"); } }

        //Query string parameter names - Stock
        public static string paramStockID{get{return("pnStockID");}}
        public static string paramStockCode{get{return("psStockCode");}}
        /// <summary>
        /// The pcur prefix marks the two price parameters, Cost and SalePrice.
        /// </summary>
        public static string paramCost{get{return("pcurCost");}}
        public static string paramSalePrice{get{return("pcurSalePrice");}}
        public static string paramNominalID{get{return("pnNominalID");}}
        public static string paramVATCode{get{return("pnVATCode");}}
        public static string paramLocation{get{return("psLocation");}}
        public static string paramCategory{get{return("psCategory");}}
        public static string paramUnitCode{get{return("pnUnitCode");}}
        public static string paramMainSupplier{get{return("pnMainSupplierID");}}
        public static string paramAltSupplier{get{return("pnAltSupplierID");}}
        public static string paramContactID{get{return("pnContactID");}}

        //Table fields - StockLevel
        public static string CurrentLevel { get { return ("CurrentLevel"); } }
        public static string MinLevel { get { return ("MinLevel"); } }
        public static string MaxLevel { get { return ("MaxLevel"); } }
        public static string ReorderLevel { get { return ("ReorderLevel"); } }
        public static string LeadTime { get { return ("LeadTime"); } }
        /// <summary>
        /// QtyTP through ToAT are four Qty and four To columns, each with a parameter property of
        /// the same name plus the param prefix in the group below.
        /// </summary>
        public static string QtyTP { get { return ("QtyTP"); } }
        public static string QtyTY { get { return ("QtyTY"); } }
        public static string QtyLY { get { return ("QtyLY"); } }
        public static string QtyAT { get { return ("QtyAT"); } }
        public static string ToTP { get { return ("ToTP"); } }
        public static string ToTY { get { return ("ToTY"); } }
        public static string ToLY { get { return ("ToLY"); } }
        public static string ToAT { get { return ("ToAT"); } }
        public static string DPPrices { get { return ("DPPrices"); } }
        public static string DPQuantity { get { return ("DPQuantity"); } }
        public static string PhysicalLevel { get { return ("PhysicalLevel"); } }
        /// <summary>
        /// The bin's description as the stock level queries return it.
        /// </summary>
        public static string BinDescription { get { return ("BinDescription"); } }

        //Query string names - StockLevel
        public static string InsertBinStock { get { return ("qryInsertIntoBinStock"); } }
        /// <summary>
        /// The stock level group's insert and update query names refer to BinStock rather than
        /// StockLevel.
        /// </summary>
        public static string UpdateBinStock { get { return ("qryUpdateBinStock"); } }
        /// <summary>
        /// Stock levels can be selected three ways: by stock, by bin, or all rows.
        /// </summary>
        public static string SelectStockLevelsByStock { get { return ("qrySelectStockLevelsByStockID"); } }
        public static string SelectStockLevelsByBin { get { return ("qrySelectStockLevelsByBinID"); } }
        public static string SelectStockLevels { get { return ("qrySelectStockLevels"); } }

        //Query string parameter names - StockLevel
        public static string paramCurrentLevel { get { return ("pnCurrentLevel"); } }
        public static string paramMinLevel { get { return ("pnMinLevel"); } }
        public static string paramMaxLevel { get { return ("pnMaxLevel"); } }
        public static string paramReorderLevel { get { return ("pnReorderLevel"); } }
        public static string paramLeadTime { get { return ("pnLeadTime"); } }
        public static string paramQtyTP { get { return ("pnQtyTP"); } }
        public static string paramQtyTY { get { return ("pnQtyTY"); } }
        public static string paramQtyLY { get { return ("pnQtyLY"); } }
        public static string paramQtyAT { get { return ("pnQtyAT"); } }
        public static string paramToTP { get { return ("pnToTP"); } }
        public static string paramToTY { get { return ("pnToLT"); } }
        public static string paramToLY { get { return ("pnToLY"); } }
        public static string paramToAT { get { return ("pnToAT"); } }
        public static string paramDPPrices { get { return ("pnDPPrices"); } }
        public static string paramDPQuantity { get { return ("pnDPQuantity"); } }
        public static string paramPhysicalLevel { get { return ("pnPhysicalLevel"); } }

        //Table fields - Warehouse
        public static string WarehouseID {get{return("WarehouseID");}}
        /// <summary>
        /// MaxWarehouseID, like MaxBinID and MaxStockID, is a column name apart from the table's
        /// own key.
        /// </summary>
        public static string MaxWarehouse{get{return("MaxWarehouseID");}}

        /// <summary>
        /// Names the stock period-end update query.
        /// </summary>
        public static string StockPeriodEnd { get { return ("qryUpdateStockPeriodEnd"); } }

        //Query string names - Warehouse
        public static string InsertIntoStock{get{return("qryInsertIntoStockTrans");}}
        /// <summary>
        /// InsertIntoStock, just before this, names the stock transaction insert query, while
        /// InsertStock names the Stock table insert; the two are easy to confuse.
        /// </summary>
        public static string InsertIntoWarehouse{get{return("qryInsertIntoWarehouse");}}
        public static string UpdateWarehouse{get{return("qryUpdateWarehouse");}}
        public static string SelectMaxWarehouse{get{return("qrySelectMaxWarehouseID");}}
        public static string SelectWarehouseAll{get{return("qrySelectWarehouseAll");}}
        /// <summary>
        /// cWarehouseList.Populate reads all warehouses through QueryLibStock.SelectWarehouse, and
        /// cWarehouse.Refresh reads one through the same method with an id.
        /// </summary>
        public static string SelectWarehouse{get{return("qrySelectWarehouseByWarehouseID");}}

        //Query string parameter names - Warehouse
        public static string paramWarehouseID{get{return("pnWarehouseID");}}

        /// <summary>
        /// Narrative insert and select query names for stock.
        /// </summary>
        public static string InsertNarrative { get { return ("qryInsertIntoStockNarrative"); } }
        public static string SelectNarrative { get { return ("qrySelectStockNarrative"); } }

        /// <summary>
        /// Audit query and its parameter names, matching by name the eight values stockAudit
        /// passes: date, reference, bin, code, description, batch reference, type and quantity.
        /// </summary>
        public static string AuditStock { get { return ("qryAuditStock"); } }
        public static string paramAuditDate { get { return ("pdtTransDate"); } }
        public static string paramAuditRef { get { return ("psReference"); } }
        /// <summary>
        /// The audit takes the bin under psBin, while transactions take it under pnBinID.
        /// </summary>
        public static string paramAuditBin { get { return ("psBin"); } }
        public static string paramAuditCode { get { return ("psCode"); } }
        public static string paramAuditDesc { get { return ("psDesc"); } }
        public static string paramAuditBatchRef { get { return ("psBatchRef"); } }
        public static string paramAuditType { get { return ("psType"); } }
        public static string paramAuditQuantity { get { return ("pdQuantity"); } }

        /// <summary>
        /// Transaction parameters reuse the audit names (pdtTransDate, psReference, psCode, psDesc,
        /// psBatchRef, psType, pdQuantity) and add stock, bin, period and last-change values.
        /// </summary>
        public static string paramTransDate { get { return ("pdtTransDate"); } }
        public static string paramTransRef { get { return ("psReference"); } }
        public static string paramTransBinID { get { return ("pnBinID"); } }
        public static string paramTransStockID { get { return ("pnStockID"); } }
        public static string paramTransCode { get { return ("psCode"); } }
        public static string paramTransDesc { get { return ("psDesc"); } }
        public static string paramTransBatchRef { get { return ("psBatchRef"); } }
        public static string paramTransType { get { return ("psType"); } }
        public static string paramTransQuantity { get { return ("pdQuantity"); } }
        public static string paramTransPeriodID { get { return ("pnPeriodID"); } }
        public static string paramTransLastChange { get { return ("pdtLastChange"); } }

        /// <summary>
        /// Column names of a stock transaction row; Desc and Type are column names here, not the
        /// Description field above.
        /// </summary>
        public static string TransID { get { return ("TransID"); } }
        public static string TransactionDate { get { return ("TransactionDate"); } }
        public static string Reference { get { return ("Reference"); } }
        public static string Code { get { return ("Code"); } }
        public static string Desc { get { return ("Desc"); } }
        public static string BatchRef { get { return ("BatchRef"); } }
        public static string Type { get { return ("Type"); } }
        public static string Quantity { get { return ("Quantity"); } }
        public static string PeriodID { get { return ("PeriodID"); } }
        public static string LastChange { get { return ("LastChange"); } }

        /// <summary>
        /// Selects every stock transaction row.
        /// </summary>
        public static string SelectStockTransAll { get { return ("qrySelectStockTransAll"); } }

        //Query string parameter - YearEnd
        public static string paramStockYearEnd { get { return("pboolYrEnd"); } }

	}
}
