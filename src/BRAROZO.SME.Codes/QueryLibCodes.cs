/*
 * Wraps the stored procedures behind the ledger's reference data (counters, period ends, EC,
 * currency, category, VAT, stock, discount and nominal codes) in static methods. Nearly every
 * method builds one OleDbCommand, passes it to dataLayer.ExecuteOLEReader, and then reads only the
 * shape of the reader that comes back. Save, update and delete methods close that reader
 * themselves and reduce it to a small integer: -1, 0, 1, or an ID. Select methods hand the open
 * reader to the caller, or return null when nothing usable came back. The class keeps no fields,
 * so calls share no state. The one counting method that builds its own connection and SQL sits
 * next to the select routines.
 */
using System;
using System.Data.OleDb;
using System.Data;
using System.Data.SqlClient;
using BRAROZO.SME.Codes.Resource;
using BRAROZO.SME;
using BRAROZO.Core.DataAccess;

namespace BRAROZO.SME.Codes
{
    /// <summary>
    /// Summary description for QueryLibCodes.
    /// </summary>
    internal class QueryLibCodes
    {
        /// <summary>
        /// The class has no fields and every other member is static, so creating an instance gives
        /// callers nothing extra.
        /// </summary>
        public QueryLibCodes()
        {
        }

        /// <summary>
        /// Writes every counter in one stored-procedure call and ignores whatever the procedure
        /// returns. The reader is closed without ever being read. The first eleven values are added
        /// in the same order as in InitialiseCounters, and the review start is added as the twelfth
        /// and last. A change to the order here needs the same change in the update procedure's
        /// parameter list.
        /// </summary>
        public static int UpdateCounters(string connectBroker, int nLedgerTransNo, int nSalesCount, int nPurchCount, int nBankCount, int nInvoiceNo, int nStockCount,
            int nPinSlipNo, int CurrentPeriod, int nNominalCount, EditingMode databaseMode, int nRemittanceCount, DateTime dtReviewStart)
        {
            // No Connection is set on this command. The connectBroker string travels separately,
            // as the first argument to dataLayer.ExecuteOLEReader.
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            // The counter values follow in a fixed order: ledger transaction, sales, purchase,
            // bank, invoice, stock, pin slip, current period and nominal. The editing mode,
            // remittance and review start come after them. OleDb matches them to the procedure by
            // this order, not by the names.
            objCommand.Parameters.Add(Counters.paramLedgerTransNo, nLedgerTransNo);
            objCommand.Parameters.Add(Counters.paramSalesCount, nSalesCount);
            objCommand.Parameters.Add(Counters.paramPurchCount, nPurchCount);
            objCommand.Parameters.Add(Counters.paramBankCount, nBankCount);
            objCommand.Parameters.Add(Counters.paramInvoiceNo, nInvoiceNo);
            objCommand.Parameters.Add(Counters.paramStockCount, nStockCount);
            objCommand.Parameters.Add(Counters.paramPinSlipNo, nPinSlipNo);
            objCommand.Parameters.Add(Counters.paramCurrentPeriod, CurrentPeriod);
            objCommand.Parameters.Add(Counters.paramNominalCount, nNominalCount);
            // The mode is sent as the underlying integer value of EditingMode.
            objCommand.Parameters.Add(Counters.paramDBMode, (int)databaseMode);
            objCommand.Parameters.Add(Counters.paramRemittanceCount, nRemittanceCount);
            // The review start is passed as long date and long time strings in the current
            // culture. The database must be able to parse that format back into a date.
            objCommand.Parameters.Add(Counters.paramReviewStart, dtReviewStart.ToLongDateString() + " " + dtReviewStart.ToLongTimeString());

            // CommandText is set only after the parameters are in place. Binding depends on the
            // order of the Add calls, not on when the procedure name is assigned.
            objCommand.CommandText = Counters.UpdateRefCounters;
            // The call still asks for a reader even though no rows are used. The checks below
            // accept a null return and do nothing in that case.
            OleDbDataReader objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            // The reader is closed only when one came back and it is still open, so a reader the
            // data layer has already closed is left alone.
            if (objResult != null)
                if (!objResult.IsClosed)
                    objResult.Close();
            // This always returns -1, so the return value carries no success information.
            return -1;
        }

        /// <summary>
        /// This overload runs on the caller's connection and transaction, so the counter update
        /// commits or rolls back together with the caller's other work. The caller owns both and
        /// must keep them open.
        /// </summary>
        public static int UpdateCounters(OleDbConnection oleConnection, OleDbTransaction oleTransaction, int nLedgerTransNo, int nSalesCount, int nPurchCount, int nBankCount, int nInvoiceNo, int nStockCount,
    int nPinSlipNo, int CurrentPeriod, int nNominalCount, EditingMode databaseMode, int nRemittanceCount, DateTime dtReviewStart)
        {
            // This overload fills in the same twelve parameters as the broker overload. The
            // difference is that the caller's connection and transaction are attached to the
            // command before it runs.
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.Connection = oleConnection;
            objCommand.Transaction = oleTransaction;
            objCommand.CommandType = CommandType.StoredProcedure;
            objCommand.Parameters.Add(Counters.paramLedgerTransNo, nLedgerTransNo);
            objCommand.Parameters.Add(Counters.paramSalesCount, nSalesCount);
            objCommand.Parameters.Add(Counters.paramPurchCount, nPurchCount);
            objCommand.Parameters.Add(Counters.paramBankCount, nBankCount);
            objCommand.Parameters.Add(Counters.paramInvoiceNo, nInvoiceNo);
            objCommand.Parameters.Add(Counters.paramStockCount, nStockCount);
            objCommand.Parameters.Add(Counters.paramPinSlipNo, nPinSlipNo);
            objCommand.Parameters.Add(Counters.paramCurrentPeriod, CurrentPeriod);
            objCommand.Parameters.Add(Counters.paramNominalCount, nNominalCount);
            objCommand.Parameters.Add(Counters.paramDBMode, (int)databaseMode);
            objCommand.Parameters.Add(Counters.paramRemittanceCount, nRemittanceCount);
            // This uses the same culture-dependent long date and long time text as the broker
            // overload. Both overloads must keep this format in step so the procedure sees one
            // shape of value.
            objCommand.Parameters.Add(Counters.paramReviewStart, dtReviewStart.ToLongDateString() + " " + dtReviewStart.ToLongTimeString());

            objCommand.CommandText = Counters.UpdateRefCounters;
            // No broker string is passed here. The Connection and Transaction set above are the
            // only connection details the command carries into this ExecuteOLEReader overload.
            OleDbDataReader objResult = dataLayer.ExecuteOLEReader(objCommand);
            if (objResult != null)
                if (!objResult.IsClosed)
                    objResult.Close();

            // This returns the same fixed -1 as the broker overload, so callers get the same value
            // whichever overload they use.
            return -1;
        }

        #region Counters...
        /// <summary>
        /// Sends the first counter values through the insert procedure. DBMode is passed here as a
        /// raw int, without the EditingMode cast that UpdateCounters uses.
        /// </summary>
        public static int InitialiseCounters(string connectBroker, int LedgerTransNo, int SalesCount, int PurchCount, int BankCount, int InvoiceNo,
            int StockCount, int PinSlipNo, int CurrentPeriod, int NominalCount, int DBMode, int RemittanceCount)
        {
            // This sends only the eleven counter values. Unlike UpdateCounters, there is no
            // review-start parameter, so the insert procedure must take exactly these eleven in
            // this order.
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            objCommand.Parameters.Add(Counters.paramLedgerTransNo, LedgerTransNo);
            objCommand.Parameters.Add(Counters.paramSalesCount, SalesCount);
            objCommand.Parameters.Add(Counters.paramPurchCount, PurchCount);
            objCommand.Parameters.Add(Counters.paramBankCount, BankCount);
            objCommand.Parameters.Add(Counters.paramInvoiceNo, InvoiceNo);
            objCommand.Parameters.Add(Counters.paramStockCount, StockCount);
            objCommand.Parameters.Add(Counters.paramPinSlipNo, PinSlipNo);
            objCommand.Parameters.Add(Counters.paramCurrentPeriod, CurrentPeriod);
            objCommand.Parameters.Add(Counters.paramNominalCount, NominalCount);
            objCommand.Parameters.Add(Counters.paramDBMode, DBMode);
            objCommand.Parameters.Add(Counters.paramRemittanceCount, RemittanceCount);
            // The insert procedure receives its shared values in the same positions that
            // UpdateCounters uses for the update procedure.
            objCommand.CommandText = Counters.InsertRefCounters;
            OleDbDataReader objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (objResult != null)
                if (!objResult.IsClosed)
                    objResult.Close();
            // The result is fixed at -1. The insert's reader is closed without being read.
            return -1;
        }

        #endregion

        #region period end updates...
        /// <summary>
        /// Sends one period-end row to the insert or update query, chosen by nPeriodID. The
        /// reader's shape becomes the result: -1 when it has columns, and 0 when it has none or
        /// when no reader came back. For example, nPeriodID 0 with a reader of zero fields runs
        /// qryInsertPeriodEnd and returns 0.
        /// </summary>
        public static int SavePeriodEnds(string connectBroker, int nPeriodID, DateTime startDate, DateTime endDate, int Sales, int Purchase, int Nominal, int Stock, int PeriodYear)
        {
            // The parameter names here are literal strings rather than resource constants. Only
            // their order has to match the query.
            OleDbCommand objCommand = new OleDbCommand();
            // No CommandType is set here, so the command stays at the default, Text. The provider
            // is left to treat the bare query name as a call. All values are sent as strings, and
            // the dates use the long date format of the current culture.
            objCommand.Parameters.Add("pnPeriodID", nPeriodID.ToString());
            // ToLongDateString keeps only the date part, so any time of day on startDate or
            // endDate is not sent.
            objCommand.Parameters.Add("pdtStartDate", startDate.ToLongDateString());
            objCommand.Parameters.Add("pdtEndDate", endDate.ToLongDateString());
            // Each counter and the period year go as decimal text. For example, a Sales value of
            // 12 is sent as "12".
            objCommand.Parameters.Add("pnSales", Sales.ToString());
            objCommand.Parameters.Add("pnPurchase", Purchase.ToString());
            objCommand.Parameters.Add("pnNominal", Nominal.ToString());
            objCommand.Parameters.Add("pnStock", Stock.ToString());
            objCommand.Parameters.Add("pnPeriodYear", PeriodYear.ToString());
            // A zero period ID means a new period; any other value updates that period.
            if (nPeriodID == 0)
                objCommand.CommandText = "qryInsertPeriodEnd";
            else
                objCommand.CommandText = "qryUpdatePeriodEnd";

            // The update gets the same eight parameters in the same order as the insert, with the
            // period ID first. So the update query must take the key in its first position, unlike
            // the updates further down that add their key last.
            OleDbDataReader objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            // The first else pairs with the FieldCount test and the second else pairs with this
            // null test, so a null reader returns 0.
            if (objResult != null)
                if (objResult.FieldCount > 0)
                {
                    // The outer null check already passed, so this repeated test always succeeds
                    // and the reader is closed if it is still open.
                    if (objResult != null)
                        if (!objResult.IsClosed)
                            objResult.Close();
                    // -1 means the query gave back a result with at least one column.
                    return -1;
                }
                else
                {
                    if (objResult != null)
                        if (!objResult.IsClosed)
                            objResult.Close();
                    // A reader with no columns, as after a statement that returns no result set,
                    // gives 0.
                    return 0;
                }
            else
                return 0;
        }
        #endregion

        #region EC Codes...

        /// <summary>
        /// The same parameter order is used for insert and update, so both procedures must take the
        /// code before the country.
        /// </summary>
        public static int SaveECCodes(string connectBroker, bool newCode, string sCode, string sCountry)
        {
            // The parameters are built once, before the branch, so the insert and update differ
            // only in CommandText.
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            objCommand.Parameters.Add(ECCodes.paramCode, sCode);
            objCommand.Parameters.Add(ECCodes.paramCountry, sCountry);
            // Only the bool chooses the procedure. Nothing here checks whether sCode already
            // exists, so duplicates and missing codes are left to the procedures.
            if (newCode == true)
            {
                objCommand.CommandText = ECCodes.InsertECCode;
            }
            else
            {
                objCommand.CommandText = ECCodes.UpdateECCode;
            }
            // The reader is used only for its FieldCount, and it is closed on both paths.
            OleDbDataReader objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            // A null reader skips both inner branches and reaches the final else, which returns 0.
            if (objResult != null)
                if (objResult.FieldCount > 0)
                {
                    if (objResult != null)
                        if (!objResult.IsClosed)
                            objResult.Close();
                    // -1 reports a result with columns, the same mapping as SavePeriodEnds.
                    return -1;
                }
                else
                {
                    if (objResult != null)
                        if (!objResult.IsClosed)
                            objResult.Close();
                    // No columns gives 0. Callers of this method and of SavePeriodEnds read the
                    // results the same way.
                    return 0;
                }
            else
                return 0;

        }
        #endregion

        #region PS Discounts...
        /// <summary>
        /// Insert sends the code first, but update sends it last. Each order matches its own
        /// procedure's positional markers.
        /// </summary>
        public static int SavePSDiscounts(string connectBroker, bool newCode, string sCode, double dPercent, int nDays)
        {
            // The percentage goes as a double and the days as an int, without the string
            // conversion that the nominal saves use.
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            // The branch chooses both the procedure and the parameter order, so the insert and
            // update procedures have different positional signatures.
            if (newCode == true)
            {
                // Insert order is code, percentage, days, matching the insert procedure's markers
                // from first to last.
                objCommand.Parameters.Add(PSDiscount.paramCode, sCode);
                objCommand.Parameters.Add(PSDiscount.paramPercentage, dPercent);
                objCommand.Parameters.Add(PSDiscount.paramDays, nDays);
                objCommand.CommandText = PSDiscount.InsertDiscount;
            }
            else
            {
                // The update procedure takes the code last because OleDb binds parameters by
                // position, not by name. The WHERE key comes after the SET values, so reordering
                // these Adds would write the wrong fields.
                objCommand.Parameters.Add(PSDiscount.paramPercentage, dPercent);
                objCommand.Parameters.Add(PSDiscount.paramDays, nDays);
                objCommand.Parameters.Add(PSDiscount.paramCode, sCode);
                // The update procedure receives percentage, days and then code, three values in
                // total, the same count as the insert.
                objCommand.CommandText = PSDiscount.UpdateDiscount;
            }

            // The reader is inspected only for FieldCount before it is closed.
            OleDbDataReader objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            // A null reader falls to the final else and returns 0.
            if (objResult != null)
                if (objResult.FieldCount > 0)
                {
                    if (objResult != null)
                        if (!objResult.IsClosed)
                            objResult.Close();
                    // Columns in the result give -1.
                    return -1;
                }
                else
                {
                    if (objResult != null)
                        if (!objResult.IsClosed)
                            objResult.Close();
                    // No columns give 0, the same mapping as SaveECCodes.
                    return 0;
                }
            else
                return 0;
        }
        #endregion

        #region currency code backup...
        /// <summary>
        /// Code, description and country are sent in the same order for both insert and update.
        /// </summary>
        public static int SaveCurrencyCode(string connectBroker, bool newCode, string sCurrCode, string sDesc, string sCountry)
        {
            // Code, description and country are added once before the branch, so both procedures
            // take these three values in this order.
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            objCommand.Parameters.Add(CurrCode.paramCode, sCurrCode);
            objCommand.Parameters.Add(CurrCode.paramDescription, sDesc);
            objCommand.Parameters.Add(CurrCode.paramCountry, sCountry);
            // newCode alone chooses the procedure. An existing code passed with newCode true goes
            // to the insert procedure as it is.
            if (newCode)
            {
                objCommand.CommandText = CurrCode.InsertRefCurrCode;
            }
            else
            {
                objCommand.CommandText = CurrCode.UpdateRefCurrCode;
            }

            // This is the only Save method that reads HasRows. The result therefore depends on
            // whether the procedure returned rows, not just columns.
            OleDbDataReader objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (objResult != null)
            {
                // This method tests HasRows, unlike the FieldCount test used in the other Save
                // methods. A result with columns but no rows therefore returns 0 here.
                if (objResult.HasRows)
                {
                    if (objResult != null)
                        if (!objResult.IsClosed)
                            objResult.Close();
                    // -1 means the reader had at least one row.
                    return -1;
                }
                else
                {
                    if (objResult != null)
                        if (!objResult.IsClosed)
                            objResult.Close();
                    // No rows, or a reader without a result set, gives 0.
                    return 0;
                }
            }
            else
                return 0;
        }
        #endregion backup...

        #region Category backup...
        /// <summary>
        /// Insert sends the code first and update sends it last, each matching its own procedure's
        /// positional markers.
        /// </summary>
        public static int SaveCategoryCode(string connectBroker, bool newCode, string sCode, string sDesc, string sCategory)
        {
            // For this method the return values run the other way from the Save methods above.
            // Columns give 0, and no columns or no reader give -1.
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            // The branch sets both the parameter order and the procedure, because insert and
            // update take the code in different positions.
            if (newCode == true)
            {
                // Insert order is code, description, category index. The category string goes into
                // the category index parameter as text.
                objCommand.Parameters.Add(Category.paramCode, sCode);
                objCommand.Parameters.Add(Category.paramDescription, sDesc);
                objCommand.Parameters.Add(Category.paramCategoryIndex, sCategory);
                // The insert procedure must take three markers in this order.
                objCommand.CommandText = Category.InsertCatCode;
            }
            else
            {
                // The code is added last for the same positional binding reason as the discount
                // update: the key follows the SET values.
                objCommand.Parameters.Add(Category.paramDescription, sDesc);
                objCommand.Parameters.Add(Category.paramCategoryIndex, sCategory);
                objCommand.Parameters.Add(Category.paramCode, sCode);
                objCommand.CommandText = Category.UpdateCatCode;
            }

            // The reader is closed on every non-null path after FieldCount is read.
            OleDbDataReader objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);

            // A null reader skips to the final else and returns -1.
            if (objResult != null)
                if (objResult.FieldCount > 0)
                {
                    if (objResult != null)
                        if (!objResult.IsClosed)
                            objResult.Close();
                    // 0 here means the procedure returned a result with columns.
                    return 0;
                }
                else
                {
                    if (objResult != null)
                        if (!objResult.IsClosed)
                            objResult.Close();
                    // -1 means no columns came back. The null-reader path returns the same value.
                    return -1;
                }
            else
                return -1;
        }

        #endregion

        #region VAT Code backup...
        /// <summary>
        /// The VAT code arrives as a string but is stored as an integer. It must parse as an Int32,
        /// for example "20" becomes 20.
        /// </summary>
        public static int SaveVATCode(string connectBroker, bool newCode, string sCode, string sDesc, double nRate, double dSumOut, double dSumIn,
            double dNetSumOut, double dNetSumIn)
        {
            // Both branches add the same seven values, and only the position of the VAT code
            // changes between them.
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            // newCode chooses between the insert order, with the code first, and the update order,
            // with the code last.
            if (newCode)
            {
                // Convert.ToInt32 parses sCode before the command runs. For example, "A1" throws
                // FormatException here, while a null sCode becomes 0 and is sent as 0.
                objCommand.Parameters.Add(Ledger.paramVatCode, Convert.ToInt32(sCode));
                // Rate comes before description in both branches. The two procedures must both
                // take the rate ahead of the description.
                objCommand.Parameters.Add(Ledger.paramRate, nRate);
                objCommand.Parameters.Add(Ledger.paramDescription, sDesc);
                objCommand.Parameters.Add(Ledger.paramSumOut, dSumOut);
                objCommand.Parameters.Add(Ledger.paramSumIn, dSumIn);
                objCommand.Parameters.Add(Ledger.paramNetSumOut, dNetSumOut);
                objCommand.Parameters.Add(Ledger.paramNetSumIn, dNetSumIn);
                // The insert procedure receives the code, rate, description and the four sums in
                // this order.
                objCommand.CommandText = Ledger.InsertVatCode;
            }
            else
            {
                // The VAT code goes last on update so that it lines up with the WHERE clause
                // position. A non-numeric sCode makes Convert.ToInt32 throw before any call is
                // made.
                objCommand.Parameters.Add(Ledger.paramRate, nRate);
                objCommand.Parameters.Add(Ledger.paramDescription, sDesc);
                objCommand.Parameters.Add(Ledger.paramSumOut, dSumOut);
                objCommand.Parameters.Add(Ledger.paramSumIn, dSumIn);
                objCommand.Parameters.Add(Ledger.paramNetSumOut, dNetSumOut);
                objCommand.Parameters.Add(Ledger.paramNetSumIn, dNetSumIn);
                objCommand.Parameters.Add(Ledger.paramVatCode, Convert.ToInt32(sCode));
                objCommand.CommandText = Ledger.UpdateVatCode;
            }
            // The reader decides the result only through FieldCount, and it is closed on both
            // inner paths.
            OleDbDataReader objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            // A null reader reaches the final else and returns 0.
            if (objResult != null)
                if (objResult.FieldCount > 0)
                {
                    if (objResult != null)
                        if (!objResult.IsClosed)
                            objResult.Close();
                    // -1 means the procedure returned a result with columns.
                    return -1;
                }
                else
                {
                    if (objResult != null)
                        if (!objResult.IsClosed)
                            objResult.Close();
                    // No columns give 0, the same mapping as SaveECCodes and SavePSDiscounts.
                    return 0;
                }
            else
                return 0;
        }
        #endregion

        #region Stock Unit & Cat backup...
        /// <summary>
        /// Saves one stock category through two parameters. The procedure is chosen by newCat, and
        /// the reader is only closed, never read.
        /// </summary>
        public static int SaveStockCat(string connectBroker, bool newCat, string sCode, string sCategory)
        {
            // The command carries no connection of its own. connectBroker is passed alongside it
            // when it runs.
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            // The category value is added between the two branches, so the parameter order is code
            // then category on insert, and category then code on update. Each order matches its
            // own procedure's positional markers.
            if (newCat)
            {
                // Setting CommandText before the first Add has no effect on binding, which follows
                // only the order of the Add calls.
                objCommand.CommandText = Stock.InsertStockCat;
                objCommand.Parameters.Add(Stock.paramCategoryCode, sCode);
            }
            // This line runs on both paths. On insert it is the second parameter and on update it
            // is the first.
            objCommand.Parameters.Add(Stock.paramCategory, sCategory);
            // This is the complement of the first test, so exactly one of the two blocks runs and
            // sCode is added only once.
            if (newCat == false)
            {
                objCommand.CommandText = Stock.UpdateStockCat;
                objCommand.Parameters.Add(Stock.paramCategoryCode, sCode);
            }
            // The reader is closed straight away if it came back. Its content plays no part in the
            // result.
            OleDbDataReader objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (objResult != null)
                if (!objResult.IsClosed)
                    objResult.Close();
            // This always returns 1, whatever the outcome of the call.
            return 1;
        }

        /// <summary>
        /// Returns 0 when the procedure's reader has columns, and -1 when it has none or when no
        /// reader came back. This is the same mapping as SaveCategoryCode, not the one SaveECCodes
        /// uses.
        /// </summary>
        public static int SaveStockUnit(string connectBroker, bool newUnit, int nCode, string sUnit)
        {
            // Each call builds its own command, so parameters from an earlier save never carry
            // over.
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            // newUnit picks between a one-parameter insert and a two-parameter update.
            if (newUnit)
            {
                // Insert sends only the unit text; the database provides the unit code.
                objCommand.Parameters.Add(Stock.Unit, sUnit);
                // The insert procedure takes a single marker, the unit text.
                objCommand.CommandText = Stock.InsertStockUnit;
            }
            else
            {
                objCommand.Parameters.Add(Stock.Unit, sUnit);
                // The unit code is sent as text, but SelectStockUnits sends it as an int. The
                // provider converts between the two.
                objCommand.Parameters.Add(Stock.UnitCode, nCode.ToString());
                // The update order is unit text, then unit code. The update procedure must take
                // the code as its last marker.
                objCommand.CommandText = Stock.UpdateStockUnit;
            }
            // The reader is examined only for FieldCount.
            OleDbDataReader objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            // A null reader falls through to the final else and returns -1.
            if (objResult != null)
                if (objResult.FieldCount > 0)
                {
                    if (objResult != null)
                        if (!objResult.IsClosed)
                            objResult.Close();
                    // Columns in the result give 0.
                    return 0;
                }
                else
                {
                    if (objResult != null)
                        if (!objResult.IsClosed)
                            objResult.Close();
                    // No columns give -1.
                    return -1;
                }
            else
                return -1;
        }
        #endregion

        #region Nominal List backup...

        /// <summary>Saves an organisation's nominal account that exists within an accounting package.</summary>
        public static int SaveNominalCode(string connectBroker, bool newRecord, int accountID, string analysisCode, string description, string groupCode, string subGroupCode,
            int internalCode, int nominalSet, int VATCode, int controlAcc, bool Assigned)
        {

            // aReader holds the reader for up to two calls: the save itself and, when accountID is
            // 0, the max-ID lookup.
            OleDbDataReader aReader;
            // A single command object serves both the save and the later lookup.
            OleDbCommand aCommand = new OleDbCommand();
            // retVal starts at 0 and is overwritten only when the max-ID lookup reads a row.
            int retVal = 0;

            // The ten shared parameters below go first in both the insert and the update list.
            aCommand.CommandType = CommandType.StoredProcedure;
            // Calling ToString on a string returns the same string but throws
            // NullReferenceException on null. So analysisCode, description, groupCode and
            // subGroupCode must not be null.
            aCommand.Parameters.Add(Nominal.paramAnalysisCode1, analysisCode.ToString());
            aCommand.Parameters.Add(Nominal.paramDescription, description.ToString());
            // InUse is always written as true on both insert and update. Saving an account
            // therefore marks it as in use again.
            aCommand.Parameters.Add(Nominal.paramInUse, ParseBool(true));
            // Group and subgroup are sent as text, in fourth and fifth position, behind the in-use
            // flag.
            aCommand.Parameters.Add(Nominal.paramGroup, groupCode.ToString());
            aCommand.Parameters.Add(Nominal.paramSubGroup, subGroupCode.ToString());
            // The integer fields go as decimal text. For example, an internalCode of 4010 is sent
            // as "4010".
            aCommand.Parameters.Add(Nominal.paramInternalCode, internalCode.ToString());
            aCommand.Parameters.Add(Nominal.paramNominalSet, nominalSet.ToString());
            aCommand.Parameters.Add(Nominal.paramDefaultVATCode, VATCode.ToString());
            aCommand.Parameters.Add(Nominal.paramControlAccount, controlAcc.ToString());
            // Assigned passes through ParseBool, so true goes as -1 and false as 0. It is the
            // tenth shared parameter.
            aCommand.Parameters.Add(Nominal.paramAssigned, ParseBool(Assigned));

            // After the ten shared values, the insert adds a creation stamp and the update adds
            // the account ID. In both cases this is the eleventh and last parameter.
            if (newRecord == true)
            {
                // The stamp is the local time as long date plus long time text in the current
                // culture. DateTime.Now is read separately for each of the two parts.
                aCommand.Parameters.Add(Nominal.paramCreated, DateTime.Now.ToLongDateString() + " " + DateTime.Now.ToLongTimeString());
                // The insert procedure name replaces any earlier CommandText on this new command.
                aCommand.CommandText = Nominal.InsertNominalList;
                // On insert the reader is closed without inspection, so the insert's result shape
                // never affects the return value.
                aReader = dataLayer.ExecuteOLEReader(connectBroker, aCommand);
                if (aReader != null)
                    if (!aReader.IsClosed)
                        aReader.Close();
            }
            else
            {
                // The account ID is added last as text, so the update procedure must take it as
                // its final marker.
                aCommand.Parameters.Add(Nominal.paramNominalID, accountID.ToString());
                aCommand.CommandText = Nominal.UpdateNominalList;
                // The update's reader is checked for columns before the method decides whether to
                // go on to the accountID test.
                aReader = dataLayer.ExecuteOLEReader(connectBroker, aCommand);
                // A null reader skips to the else branch, whose own null test means it does
                // nothing.
                if (aReader != null)
                {
                    // Columns end the method early, and the accountID test below is skipped.
                    if (aReader.FieldCount > 0)
                    {
                        if (aReader != null)
                            if (!aReader.IsClosed)
                                aReader.Close();
                        // On an update that returns columns, the method returns 0 instead of
                        // accountID. The caller cannot tell this case apart from "no new ID".
                        return 0;
                    }
                    else
                    {
                        // When there are no columns, the reader is closed and control falls
                        // through to the accountID test.
                        if (aReader != null)
                            if (!aReader.IsClosed)
                                aReader.Close();
                    }
                }
                else
                    if (aReader != null)
                        if (!aReader.IsClosed)
                            aReader.Close();
            }

            // A zero accountID means a new row whose ID the database assigns. The ID is read back
            // by reusing the same command with a different procedure name, so the save parameters
            // are still attached when the max-ID query runs.
            if (accountID == 0)
            {
                // Trace: newRecord true with accountID 0 inserts and then runs this lookup.
                // newRecord false with accountID 0 updates with ID "0" and still runs it. Any
                // non-zero accountID skips the lookup and is returned as passed.
                aCommand.CommandText = Nominal.SelectMaxNominal;
                aReader = dataLayer.ExecuteOLEReader(connectBroker, aCommand);
                // A null reader from ExecuteOLEReader would throw here, because this branch has no
                // null check, unlike the rest of the class.
                if (aReader.Read())
                {
                    // This returns the highest NominalID in the table, not the ID of the row just
                    // inserted. The two agree only if no other insert happens between the two
                    // calls.
                    retVal = int.Parse(aReader[Nominal.MaxNominal].ToString());

                    // The reader is closed before retVal is returned. The parsed value is already
                    // held in a local, so nothing is lost.
                    if (aReader != null)
                        if (!aReader.IsClosed)
                            aReader.Close();

                    // int.Parse throws FormatException on text that is not an integer. For
                    // example, a DBNull maximum turns into an empty string through ToString.
                    return retVal;
                }
                else
                {
                    if (aReader != null)
                        if (!aReader.IsClosed)
                            aReader.Close();

                    // The lookup returned no row, so the method reports 0.
                    return 0;
                }
            }
            else
                return accountID;
        }

        /// <summary>
        /// For a new rate, 0 means the procedure returned columns and -1 means it did not. A null
        /// reader falls through and returns accountID. Updates always return accountID.
        /// </summary>
        public static int SaveNominalRates(string connectBroker, bool newRecord, int accountID, double rate, string rateDesc)
        {

            // aReader is assigned only inside the branches, and only the insert branch uses it to
            // choose a return value.
            OleDbDataReader aReader;
            // One command per call. The parameter order depends on newRecord.
            OleDbCommand aCommand = new OleDbCommand();

            // Both procedures are called as stored procedures with three parameters.
            aCommand.CommandType = CommandType.StoredProcedure;

            // newRecord chooses the insert order, with the ID first, or the update order, with the
            // ID last.
            if (newRecord == true)
            {
                // The nominal ID goes first on insert, as text.
                aCommand.Parameters.Add(Nominal.paramNominalID, accountID.ToString());
                // The rate is sent as a string formatted in the current culture. With a comma
                // decimal separator, 1.5 is sent as "1,5".
                aCommand.Parameters.Add(NominalRate.paramRate, rate.ToString());
                // rateDesc is added as given, with no ToString call, so a null value is not
                // dereferenced here.
                aCommand.Parameters.Add(NominalRate.paramRateDesc, rateDesc);
                // The insert procedure must take the ID, the rate and the description in this
                // order.
                aCommand.CommandText = NominalRate.InsertNominalRate;
                // The insert's reader decides between 0 and -1.
                aReader = dataLayer.ExecuteOLEReader(connectBroker, aCommand);
                // A null reader skips this block and falls through to return accountID.
                if (aReader != null)
                {
                    if (aReader.FieldCount > 0)
                    {
                        if (aReader != null)
                            if (!aReader.IsClosed)
                                aReader.Close();
                        // 0 means the insert procedure returned a result with columns.
                        return 0;
                    }
                    else
                    {
                        if (aReader != null)
                            if (!aReader.IsClosed)
                                aReader.Close();
                        // -1 means there were no columns.
                        return -1;
                    }
                }
            }
            else
            {
                // The nominal ID goes last to match the update procedure's positional WHERE
                // parameter.
                aCommand.Parameters.Add(NominalRate.paramRate, rate.ToString());
                // The description follows the rate in both branches.
                aCommand.Parameters.Add(NominalRate.paramRateDesc, rateDesc);
                // The ID is sent as text, in the same form as on insert.
                aCommand.Parameters.Add(Nominal.paramNominalID, accountID.ToString());
                // The update procedure takes rate, description and ID in this order.
                aCommand.CommandText = NominalRate.UpdateNominalRate;
                // The update's reader is closed without being examined, so the method returns
                // accountID.
                aReader = dataLayer.ExecuteOLEReader(connectBroker, aCommand);
                if (aReader != null)
                    if (!aReader.IsClosed)
                        aReader.Close();
            }
            // This line is reached by every update and by an insert whose reader is null. In both
            // cases the caller gets back the ID it passed in.
            return accountID;
        }
        #endregion

        #region delete mapping...
        /// <summary>
        /// This always returns -1; it gives no count of deleted rows.
        /// </summary>
        public static int DeleteNominalMapping(string connectBroker, int mappingID)
        {

            // objResult is only used to close whatever reader the call returns.
            OleDbDataReader objResult;
            // The command is built fresh, with no connection of its own.
            OleDbCommand objCommand = new OleDbCommand();

            // The procedure and parameter names below are literal strings rather than resource
            // constants.
            objCommand.CommandType = CommandType.StoredProcedure;
            // Deletion is keyed on a single mapping ID.
            objCommand.CommandText = "qryDeleteNominalMappingByMappingID";
            // mappingID goes as an int here, while SaveNominalMapping sends the same ID as text.
            objCommand.Parameters.Add("pnMappingID", mappingID);

            // The delete runs through the broker overload, like most methods in the class.
            objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (objResult != null)
                if (!objResult.IsClosed)
                    objResult.Close();
            // The fixed -1 tells the caller nothing about how many rows were removed.
            return -1;
        }

        /// <summary>
        /// Writes one nominal mapping row from four descriptive values and gives back the
        /// bkNominalID it was passed. mappingID 0 selects the insert query, and any other value
        /// selects the update query.
        /// </summary>
        public static int SaveNominalMapping(string connectBroker, bool newRecord, int mappingID, string tafCode, string
            bkNominalCode, int bkNominalID, string bkNominalCodeDesc)
        {

            // The parameters are added in order, with the mapping ID appended only for updates.
            OleDbCommand objCommand = new OleDbCommand();

            objCommand.CommandType = CommandType.StoredProcedure;

            // tafCode, bkNominalCode and bkNominalCodeDesc are dereferenced by ToString, so each
            // must be non-null.
            objCommand.Parameters.Add("psTAFCode", tafCode.ToString());
            objCommand.Parameters.Add("psBKNominalCode", bkNominalCode.ToString());
            // bkNominalID is sent as decimal text, third in the list.
            objCommand.Parameters.Add("pnBKNominalID", bkNominalID.ToString());
            objCommand.Parameters.Add("psBKNominalCodeDesc", bkNominalCodeDesc.ToString());
            // A zero mapping ID inserts a row; any other value updates that mapping, with the ID
            // added last to match the positional WHERE parameter.
            if (mappingID == 0)
            {
                // The insert takes the four descriptive values only.
                objCommand.CommandText = "qryInsertIntoNominalMapping";
            }
            else
            {
                // As a fifth parameter, the ID comes after all four values.
                objCommand.Parameters.Add("pnMappingID", mappingID.ToString());
                // The update query takes five markers, with the mapping ID last.
                objCommand.CommandText = "qryUpdateNominalMappingByMappingID";
            }
            // The reader returned here is closed at once, and the method returns bkNominalID
            // whatever the result.
            OleDbDataReader objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            // The reader is closed if one came back. Its content does not affect the result.
            if (objResult != null)
                if (!objResult.IsClosed)
                    objResult.Close();


            // The result is the caller's own bkNominalID, unchanged by the save.
            return bkNominalID;
        }
        #endregion

        #region select routines...
        /// <summary>
        /// Returns an open reader over the rates for one nominal ID, or null when the procedure
        /// gives no result set. The caller closes the reader.
        /// </summary>
        public static OleDbDataReader SelectNominalRateByNominalID(string connectBroker, int nomID)
        {
            OleDbDataReader aReader;
            OleDbCommand aCommand = new OleDbCommand();

            // The procedure name is a literal string in this method.
            aCommand.CommandType = CommandType.StoredProcedure;
            aCommand.CommandText = "qrySelectNominalRateByNominalID";
            // nomID goes as an int here, while SaveNominalRates sends the same ID as text.
            aCommand.Parameters.Add("pnNominalID", nomID);

            // The reader is returned open only when FieldCount is positive. Otherwise it is closed
            // and null is returned.
            aReader = dataLayer.ExecuteOLEReader(connectBroker, aCommand);
            // Most Select methods hand back an open reader that the caller must close, which also
            // releases its connection. A result with no columns is closed here and reported as
            // null. An empty result that still has columns is returned open.
            if (aReader != null)
                if (aReader.FieldCount > 0)
                {
                    return aReader;
                }
                else
                {
                    if (aReader != null)
                        if (!aReader.IsClosed)
                            aReader.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>
        /// Lists every nominal mapping. The procedure takes no parameters.
        /// </summary>
        public static OleDbDataReader SelectNominalMapping(string connectBroker)
        {

            OleDbDataReader aReader;
            OleDbCommand aCommand = new OleDbCommand();

            aCommand.CommandType = CommandType.StoredProcedure;
            aCommand.CommandText = "qrySelectNominalMapping";

            // Same reader rule as the other selects: positive FieldCount returns it open,
            // otherwise null.
            aReader = dataLayer.ExecuteOLEReader(connectBroker, aCommand);
            if (aReader != null)
                if (aReader.FieldCount > 0)
                {
                    return aReader;
                }
                else
                {
                    if (aReader != null)
                        if (!aReader.IsClosed)
                            aReader.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>
        /// Takes the same nominal ID as SelectNominalRateByNominalID but calls the list procedure.
        /// </summary>
        public static OleDbDataReader SelectNominalRateList(string connectBroker, int nomID)
        {

            OleDbDataReader aReader;
            OleDbCommand aCommand = new OleDbCommand();

            aCommand.CommandType = CommandType.StoredProcedure;
            aCommand.CommandText = "qrySelectNominalRateList";
            aCommand.Parameters.Add("pnNominalID", nomID);

            // The caller must close a non-null result.
            aReader = dataLayer.ExecuteOLEReader(connectBroker, aCommand);
            if (aReader != null)
                if (aReader.FieldCount > 0)
                {
                    return aReader;
                }
                else
                {
                    if (aReader != null)
                        if (!aReader.IsClosed)
                            aReader.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>
        /// Three overloads share this name. They select all period ends, one period by ID, or the
        /// periods in a date range.
        /// </summary>
        public static OleDbDataReader SelectPeriodEnds(string connectBroker)
        {

            OleDbDataReader aReader;
            OleDbCommand aCommand = new OleDbCommand();

            aCommand.CommandType = CommandType.StoredProcedure;
            aCommand.CommandText = "qrySelectPeriodEndsAll";

            // With no parameters, the procedure returns every stored period end.
            aReader = dataLayer.ExecuteOLEReader(connectBroker, aCommand);
            if (aReader != null)
                if (aReader.FieldCount > 0)
                {
                    return aReader;
                }
                else
                {
                    if (aReader != null)
                        if (!aReader.IsClosed)
                            aReader.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>
        /// PeriodID goes as an int, while SavePeriodEnds sends the same ID as text.
        /// </summary>
        public static OleDbDataReader SelectPeriodEnds(string connectBroker, int PeriodID)
        {

            OleDbDataReader aReader;
            OleDbCommand aCommand = new OleDbCommand();

            aCommand.CommandType = CommandType.StoredProcedure;
            aCommand.CommandText = "qrySelectPeriodEndByPeriodID";
            // A single ID parameter is matched to the by-ID procedure.
            aCommand.Parameters.Add("pnPeriodID", PeriodID);

            aReader = dataLayer.ExecuteOLEReader(connectBroker, aCommand);
            if (aReader != null)
                if (aReader.FieldCount > 0)
                {
                    return aReader;
                }
                else
                {
                    if (aReader != null)
                        if (!aReader.IsClosed)
                            aReader.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>
        /// The bounds go as DateTime values rather than culture-formatted text, unlike the dates
        /// sent in SavePeriodEnds.
        /// </summary>
        public static OleDbDataReader SelectPeriodEnds(string connectBroker, DateTime StartDate, DateTime EndDate)
        {

            OleDbDataReader aReader;
            OleDbCommand aCommand = new OleDbCommand();

            aCommand.CommandType = CommandType.StoredProcedure;
            aCommand.CommandText = "qrySelectPeriodEndByDateRange";
            // Start comes before end, matching the procedure's two markers.
            aCommand.Parameters.Add("pdtStart", StartDate);
            aCommand.Parameters.Add("pdtEnd", EndDate);

            aReader = dataLayer.ExecuteOLEReader(connectBroker, aCommand);
            if (aReader != null)
                if (aReader.FieldCount > 0)
                {
                    return aReader;
                }
                else
                {
                    if (aReader != null)
                        if (!aReader.IsClosed)
                            aReader.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>
        /// Looks up one currency through the same paramCode name that SaveCurrencyCode and
        /// DeleteCurrency use.
        /// </summary>
        public static OleDbDataReader SelectCurrencyCode(string connectBroker, string sCurrCode)
        {

            OleDbDataReader objResult;
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            // The single-code lookup uses SelectCurrencyCodes, while SelectCurrencyCodes further
            // down uses SelectCurrencyCodesAll. The procedure names differ only by that suffix.
            objCommand.CommandText = CurrCode.SelectCurrencyCodes;
            objCommand.Parameters.Add(CurrCode.paramCode, sCurrCode);
            objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (objResult != null)
                if (objResult.FieldCount > 0)
                {
                    return objResult;
                }
                else
                {
                    if (objResult != null)
                        if (!objResult.IsClosed)
                            objResult.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>
        /// Returns the EC code row for one code, or null when no result set comes back.
        /// </summary>
        public static OleDbDataReader SelectECCode(string connectBroker, string sCode)
        {
            OleDbDataReader objResult;
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            objCommand.CommandText = ECCodes.SelectECCode;
            // The code is sent under the same parameter name as in SaveECCodes and DeleteEuro.
            objCommand.Parameters.Add(ECCodes.paramCode, sCode);
            objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (objResult != null)
                if (objResult.FieldCount > 0)
                {
                    return objResult;
                }
                else
                {
                    if (objResult != null)
                        if (!objResult.IsClosed)
                            objResult.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>
        /// The parameterless overload lists all EC codes through the All procedure.
        /// </summary>
        public static OleDbDataReader SelectECCode(string connectBroker)
        {
            OleDbDataReader objResult;
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            objCommand.CommandText = ECCodes.SelectECCodeAll;
            objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (objResult != null)
                if (objResult.FieldCount > 0)
                {
                    return objResult;
                }
                else
                {
                    if (objResult != null)
                        if (!objResult.IsClosed)
                            objResult.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>
        /// Looks up a stock category by the category-code parameter that SaveStockCat and
        /// DeleteStockCategory also use.
        /// </summary>
        public static OleDbDataReader SelectStockCat(string connectBroker, string sCode)
        {
            OleDbDataReader aReader;
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            objCommand.CommandText = Stock.SelectStockCat;
            objCommand.Parameters.Add(Stock.paramCategoryCode, sCode);

            aReader = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (aReader != null)
                if (aReader.FieldCount > 0)
                {
                    return aReader;
                }
                else
                {
                    if (aReader != null)
                        if (!aReader.IsClosed)
                            aReader.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>
        /// Looks up one stock unit by its integer code. The code goes as an int here.
        /// </summary>
        public static OleDbDataReader SelectStockUnits(string connectBroker, int nCode)
        {
            OleDbDataReader aReader;
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            objCommand.CommandText = Stock.SelectStockUnit;
            objCommand.Parameters.Add(Stock.UnitCode, nCode);
            aReader = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (aReader != null)
                if (aReader.FieldCount > 0)
                {
                    return aReader;
                }
                else
                {
                    if (aReader != null)
                        if (!aReader.IsClosed)
                            aReader.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>
        /// The parameterless overload lists all stock units.
        /// </summary>
        public static OleDbDataReader SelectStockUnits(string connectBroker)
        {
            OleDbDataReader aReader;
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            objCommand.CommandText = Stock.SelectStockUnits;
            aReader = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (aReader != null)
                if (aReader.FieldCount > 0)
                {
                    return aReader;
                }
                else
                {
                    if (aReader != null)
                        if (!aReader.IsClosed)
                            aReader.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>
        /// Lists all category codes with no filter.
        /// </summary>
        public static OleDbDataReader SelectCategories(string connectBroker)
        {

            OleDbDataReader objResult;
            OleDbCommand aCommand = new OleDbCommand();

            aCommand.CommandType = CommandType.StoredProcedure;
            aCommand.CommandText = Category.SelectCategoryCodesAll;

            objResult = dataLayer.ExecuteOLEReader(connectBroker, aCommand);
            if (objResult != null)
                if (objResult.FieldCount > 0)
                {
                    return objResult;
                }
                else
                {
                    if (objResult != null)
                        if (!objResult.IsClosed)
                            objResult.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>
        /// Filters category codes by a category string.
        /// </summary>
        public static OleDbDataReader SelectCategories(string connectBroker, string sCategory)
        {

            OleDbDataReader objResult;
            OleDbCommand aCommand = new OleDbCommand();

            aCommand.CommandType = CommandType.StoredProcedure;
            aCommand.CommandText = Category.SelectCategoryCodesByCat;
            // The parameter name is a literal string here, not a Category resource constant.
            aCommand.Parameters.Add("psCategory", sCategory);

            objResult = dataLayer.ExecuteOLEReader(connectBroker, aCommand);
            if (objResult != null)
                if (objResult.FieldCount > 0)
                {
                    return objResult;
                }
                else
                {
                    if (objResult != null)
                        if (!objResult.IsClosed)
                            objResult.Close();
                    return null;
                }
            else
                return null;
        }

        public static OleDbDataReader SelectCurrencyCodes(string connectBroker)
        {
            OleDbDataReader aReader;
            // The OleDbCommand constructor sets CommandText to the procedure name. CommandType is
            // set on the next line.
            OleDbCommand objCommand = new OleDbCommand(CurrCode.SelectCurrencyCodesAll);
            objCommand.CommandType = CommandType.StoredProcedure;
            aReader = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (aReader != null)
                if (aReader.FieldCount > 0)
                {
                    return aReader;
                }
                else
                {
                    if (aReader != null)
                        if (!aReader.IsClosed)
                            aReader.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>
        /// The parameter is passed on as the broker string, the same way the other methods pass
        /// connectBroker.
        /// </summary>
        public static OleDbDataReader SelectCounters(string connectString)
        {
            // The reader over the counters procedure is returned open when it has columns.
            OleDbDataReader aReader;
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            // No parameters go to the counters procedure.
            objCommand.CommandText = Counters.SelectCounters;
            aReader = dataLayer.ExecuteOLEReader(connectString, objCommand);
            if (aReader != null)
                if (aReader.FieldCount > 0)
                    return aReader;
                else
                {
                    if (aReader != null)
                        if (!aReader.IsClosed)
                            aReader.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>
        /// Lists discount codes. The procedure takes no parameters.
        /// </summary>
        public static OleDbDataReader SelectDiscountCodes(string connectBroker)
        {
            OleDbDataReader aReader;
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            objCommand.CommandText = PSDiscount.SelectDiscounts;
            aReader = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (aReader != null)
                if (aReader.FieldCount > 0)                
                    return aReader;                
                else
                {
                    if (aReader != null)
                        if (!aReader.IsClosed)
                            aReader.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>As its name suggests, selects VAT codes from the ledger management reference data!
        /// if SpareCodes = false, will return only those currently in use</summary>
        public static OleDbDataReader SelectVATCodes(string connectBroker, bool SpareCodes)
        {
            // Unlike most selects, this one tests HasRows. A result with columns but no rows is
            // closed and reported as null.
            OleDbDataReader aReader;
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            // SpareCodes true selects every VAT code. False selects only the active ones.
            if (SpareCodes == true)
                objCommand.CommandText = Ledger.SelectVatCodesAll;
            else
                objCommand.CommandText = Ledger.SelectActiveVatCodes;

            // The procedure is chosen above, and neither one takes parameters.
            aReader = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (aReader != null)
                if (aReader.HasRows)
                {
                    // The caller receives a reader that already has at least one row.
                    return aReader;
                }
                else
                {
                    if (aReader != null)
                        if (!aReader.IsClosed)
                            aReader.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>
        /// No connection is passed, so the lookup opens its own connection through connectBroker.
        /// </summary>
        public static OleDbDataReader SelectVatCodes(string connectBroker, string sCode) => SelectVatCodes(connectBroker, null, null, sCode);

        /// <summary>
        /// The connection and transaction are assigned even when null. Only Connection decides
        /// which ExecuteOLEReader overload runs below.
        /// </summary>
        public static OleDbDataReader SelectVatCodes(string connectBroker, OleDbConnection oleConnection, OleDbTransaction oleTransaction, string sCode)
        {
            OleDbDataReader objResult;
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            objCommand.CommandText = Ledger.SelectVatCodesByCode;
            objCommand.Connection = oleConnection;
            objCommand.Transaction = oleTransaction;
            // The VAT code is sent as text under a literal parameter name.
            objCommand.Parameters.Add("psCode", sCode);
            // When a connection is supplied, the lookup runs inside the caller's transaction. This
            // lets it see rows that the caller has not yet committed.
            if (objCommand.Connection != null)
                objResult = dataLayer.ExecuteOLEReader(objCommand);
            else
                objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);

            // This returns null when no rows are found, so callers can test for null instead of
            // reading.
            if (objResult != null)
                if (!objResult.HasRows)
                {
                    if (objResult != null)
                        if (!objResult.IsClosed)
                            objResult.Close();
                    return null;
                }
                else
                    return objResult;
            else
                return null;
        }

        /// <summary>
        /// A year-level shortcut. It passes -1 as PeriodID, so the full overload takes its
        /// period-year branch.
        /// </summary>
        public static OleDbDataReader SelectNominalAccountBalance(string connectBroker, int nomID, int PeriodYearID, bool bUseDraftLedger, bool IncYearEndJnls) 
            => SelectNominalAccountBalance(connectBroker, nomID, PeriodYearID, -1, bUseDraftLedger, IncYearEndJnls);
        /// <summary>
        /// Chooses one of four balance procedures from two switches: a positive PeriodID or a year,
        /// and draft or not. Example: PeriodID 3 with bUseDraftLedger false sends nomID, 3 and
        /// IncYearEndJnls to SelectNominalAccountBalanceByPeriodID, and PeriodYearID is not sent at
        /// all.
        /// </summary>
        public static OleDbDataReader SelectNominalAccountBalance(string connectBroker, int nomID, int PeriodYearID, int PeriodID, bool bUseDraftLedger, bool IncYearEndJnls)
        {
            OleDbDataReader objResult;
            OleDbCommand objCommand = new OleDbCommand();

            objCommand.CommandType = CommandType.StoredProcedure;
            // The nominal ID is always the first of three parameters.
            objCommand.Parameters.Add(Nominal.paramNominalID, nomID);
            // A positive PeriodID selects a single period. Zero or negative selects a whole period
            // year, and the wrapper overload passes -1 to mean "year".
            if (PeriodID > 0)
                objCommand.Parameters.Add(Nominal.paramPeriodID, PeriodID);
            else
                objCommand.Parameters.Add(Nominal.paramPeriodYearID, PeriodYearID);
            // IncYearEndJnls goes as a plain bool, without the ParseBool conversion that
            // SaveNominalCode applies to its flags.
            objCommand.Parameters.Add(Nominal.paramIncYearEndJnls, IncYearEndJnls);
            // The same PeriodID test chooses the procedure, so the parameter sent and the
            // procedure called always agree on period or year.
            if (PeriodID > 0)
                if (bUseDraftLedger == true)
                    objCommand.CommandText = Nominal.SelectDraftNominalAccountBalanceByPeriodID;
                else
                    objCommand.CommandText = Nominal.SelectNominalAccountBalanceByPeriodID;
            else
                if (bUseDraftLedger == true)
                objCommand.CommandText = Nominal.SelectDraftNominalAccountBalanceByPeriodYearID;
            else
                objCommand.CommandText = Nominal.SelectNominalAccountBalanceByPeriodYearID;
            // The reader is returned open only when it has columns.
            objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (objResult != null)
                if (objResult != null)
                    if (objResult.FieldCount > 0)
                    {
                        // The caller owns and must close this reader.
                        return objResult;
                    }
                    else
                    {
                        if (objResult != null)
                            if (!objResult.IsClosed)
                                objResult.Close();
                        return null;
                    }
                else
                    return null;
            else
                return null;
        }

        /// <summary>
        /// Balance for one account with no period or year parameter. The draft flag chooses between
        /// two procedures.
        /// </summary>
        public static OleDbDataReader SelectNominalAccountBalance(string connectBroker, int nomID, bool bUseDraftLedger)
        {
            OleDbDataReader objResult;
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            // The nominal ID uses a literal parameter name here.
            objCommand.Parameters.Add("pnNominalID", nomID);
            if (bUseDraftLedger == true)
                objCommand.CommandText = Nominal.SelectDraftNominalAccountBalance;
            else
                objCommand.CommandText = Nominal.SelectNominalAccountBalance;
            // A non-null result with columns is returned open.
            objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (objResult != null)
                if (objResult.FieldCount > 0)
                {
                    return objResult;
                }
                else
                {
                    if (objResult != null)
                        if (!objResult.IsClosed)
                            objResult.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>
        /// Balance for one account up to an end date, through a single procedure with no draft
        /// switch.
        /// </summary>
        public static OleDbDataReader SelectNominalAccountBalance(string connectBroker, int nomID, DateTime EndDate)
        {
            OleDbDataReader objResult;
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            objCommand.Parameters.Add("pnNominalID", nomID);
            // The end date is sent as a culture-formatted short date string.
            objCommand.Parameters.Add("pdtEndDate", EndDate.ToShortDateString());
            // The procedure takes the ID first and the date text second.
            objCommand.CommandText = Nominal.SelectNominalAccountBalanceByEndDate;


            objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (objResult != null)
                if (objResult.FieldCount > 0)
                {
                    return objResult;
                }
                else
                {
                    if (objResult != null)
                        if (!objResult.IsClosed)
                            objResult.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>
        /// Group, subgroup and nominal set balance with no period or year filter.
        /// </summary>
        public static OleDbDataReader SelectNominalAccountBalance(string connectBroker, string group, string subGroup, int nomSet, bool bUseDraftLedger)
        {
            OleDbDataReader objResult;
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            // Literal parameter names are used here, while the nine-argument overload uses the
            // Nominal constants.
            objCommand.Parameters.Add("psGroup", group);
            objCommand.Parameters.Add("psSubGroup", subGroup);
            objCommand.Parameters.Add("pnNominalSet", nomSet);

            if (bUseDraftLedger == true)
                objCommand.CommandText = Nominal.SelectDraftNomAccBalGroupSubGroupNomSet;
            else
                objCommand.CommandText = Nominal.SelectNomAccBalGroupSubGroupNomSet;

            // A reader with columns is returned open. Otherwise it is closed and null is returned.
            objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);

            if (objResult != null)
                if (objResult.FieldCount > 0) return objResult; else
                {
                    if (objResult != null)
                        if (!objResult.IsClosed)
                            objResult.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>
        /// This overload excludes brought-forward balances and includes year-end journals.
        /// </summary>
        public static OleDbDataReader SelectNominalAccountBalance(string connectBroker, string group, string subGroup, int nomSet, int nPeriodYearID, bool bUseDraftLedger) 
            => SelectNominalAccountBalance(connectBroker, group, subGroup, nomSet, nPeriodYearID, bUseDraftLedger, false, true);
        /// <summary>
        /// Passes -1 as the period ID, so the full overload uses the period-year branch with the
        /// caller's flags.
        /// </summary>
        public static OleDbDataReader SelectNominalAccountBalance(string connectBroker, string group, string subGroup, int nomSet, int nPeriodYearID, bool bUseDraftLedger,
            bool IncBalFwd, bool IncYearEndJnls) => SelectNominalAccountBalance(connectBroker, group, subGroup, nomSet, nPeriodYearID, -1, bUseDraftLedger, IncBalFwd, IncYearEndJnls);
        /// <summary>
        /// Sends group, subgroup, nominal set, the brought-forward flag, a period or year ID, and
        /// the year-end flag in that order. Example: nPeriodID 4 with IncBalFwd true still sends
        /// false, then 4, to SelectNomAccBalGroupSubGroupNomSetPeriodID when bUseDraftLedger is
        /// false.
        /// </summary>
        public static OleDbDataReader SelectNominalAccountBalance(string connectBroker, string group, string subGroup, int nomSet, int nPeriodYearID, int nPeriodID, bool bUseDraftLedger,
            bool IncBalFwd, bool IncYearEndJnls)
        {
            OleDbDataReader objResult;
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            // The three group keys go first, in the same order for all four procedures.
            objCommand.Parameters.Add(Nominal.paramGroup, group);
            objCommand.Parameters.Add(Nominal.paramSubGroup, subGroup);
            objCommand.Parameters.Add(Nominal.paramNominalSet, nomSet);
            // For a single period, brought-forward balances are always excluded. The period ID is
            // sent through the PeriodYearID parameter name, which works because OleDb binds by
            // position.
            if (nPeriodID > 0)
            {
                // The flag is forced to false whatever IncBalFwd holds.
                objCommand.Parameters.Add(Nominal.paramIncBalFwd, false);
                objCommand.Parameters.Add(Nominal.paramPeriodYearID, nPeriodID);
            }
            else
            {
                objCommand.Parameters.Add(Nominal.paramIncBalFwd, IncBalFwd);
                objCommand.Parameters.Add(Nominal.paramPeriodYearID, nPeriodYearID);
            }
            // The year-end flag is always the sixth and last parameter.
            objCommand.Parameters.Add(Nominal.paramIncYearEndJnls, IncYearEndJnls);
            // This repeats the nPeriodID test so the procedure always matches the parameters
            // chosen above.
            if (nPeriodID > 0)
                if (bUseDraftLedger == true)
                    objCommand.CommandText = Nominal.SelectDraftNomAccBalGroupSubGroupNomSetPeriodID;
                else
                    objCommand.CommandText = Nominal.SelectNomAccBalGroupSubGroupNomSetPeriodID;
            else
                if (bUseDraftLedger == true)
                objCommand.CommandText = Nominal.SelectDraftNomAccBalGroupSubGroupNomSetPeriodYearID;
            else
                objCommand.CommandText = Nominal.SelectNomAccBalGroupSubGroupNomSetPeriodYearID;

            // The reader from this call is examined without an earlier null check.
            objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);

            // ExecuteOLEReader's result is used here before any null check. A null reader would
            // throw NullReferenceException at this line.
            if (objResult.FieldCount <= 0)
            {
                // A result with no columns is closed and turned into null.
                if (objResult != null)
                    if (!objResult.IsClosed)
                        objResult.Close();
                return null;
            }
            else
                return objResult;
        }

        /// <summary>Returns a list of nominal accounts & codes filtered by the entity type.</summary>
        public static OleDbDataReader SelectNominalListForEntityType(string connectBroker, NominalListFilter FilterBy)
        {
            // Returns the nominal list for customers or suppliers, chosen by FilterBy.
            OleDbDataReader objResult;
            OleDbCommand objCommand = new OleDbCommand();
            // The command has no parameters, and only the filter chooses the procedure.
            objCommand.CommandType = CommandType.StoredProcedure;

            // Only Customer and Supplier set a procedure name. Any other filter leaves CommandText
            // empty.
            if (FilterBy == NominalListFilter.Customer) objCommand.CommandText = Nominal.SelectNominalListForCustomers;
            // These are two separate ifs, not else-if. At most one can match, because FilterBy
            // holds a single value.
            if (FilterBy == NominalListFilter.Supplier) objCommand.CommandText = Nominal.SelectNominalListForSuppliers;

            // The command goes out with whatever CommandText the tests above left.
            objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);

            if (objResult != null)
                if (objResult.FieldCount > 0) return objResult; else
                {
                    if (objResult != null)
                        if (!objResult.IsClosed)
                            objResult.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>
        /// bDeleted true chooses the All procedure, and false the other. Both take group and then
        /// subgroup.
        /// </summary>
        public static OleDbDataReader SelectNominalList(string connectBroker, string sGroup, string sSubGroup, bool bDeleted)
        {

            OleDbDataReader objResult;
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            // Group comes before subgroup, and both are sent as given.
            objCommand.Parameters.Add("psGroup", sGroup);
            objCommand.Parameters.Add("psSubGroup", sSubGroup);

            if (bDeleted == true)
                objCommand.CommandText = Nominal.SelectNominalListByGroupAndBySubGroupAll;
            else
                objCommand.CommandText = Nominal.SelectNominalListByGroupAndBySubGroup;

            // The reader is returned open when it has columns.
            objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);

            if (objResult != null)
                if (objResult.FieldCount > 0)
                {
                    return objResult;
                }
                else
                {
                    if (objResult != null)
                        if (!objResult.IsClosed)
                            objResult.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>Selects nominal list for an Group only - used when deleting a nominal group header.</summary>
        public static OleDbDataReader SelectNominalList(string connectBroker, string sGroup)
        {
            // Lists the accounts for one group, with no subgroup filter.
            OleDbDataReader objResult;
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            // Only the group is passed, to the procedure that takes the group alone.
            objCommand.Parameters.Add("psGroup", sGroup);

            // The procedure takes only the group marker.
            objCommand.CommandText = Nominal.SelectNominalListByGroup;


            objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);

            if (objResult != null)
                if (objResult.FieldCount > 0)
                {
                    return objResult;
                }
                else
                {
                    if (objResult != null)
                        if (!objResult.IsClosed)
                            objResult.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>Gets nominal list by nominal set.</summary>
        public static OleDbDataReader SelectNominalList(string connectBroker, int nNominalSet)
        {
            // Lists the accounts in one nominal set.
            OleDbDataReader objResult;
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            // The set number goes as an int.
            objCommand.Parameters.Add("pnNominalSet", nNominalSet);
            objCommand.CommandText = Nominal.SelectNominalListByNomSet;

            objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);

            if (objResult != null)
                if (objResult.FieldCount > 0)
                {
                    return objResult;
                }
                else
                {
                    if (objResult != null)
                        if (!objResult.IsClosed)
                            objResult.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>
        /// ActiveOnly true chooses the active-only procedure. False chooses the unfiltered list.
        /// </summary>
        public static OleDbDataReader SelectNominalList(string connectBroker, bool ActiveOnly)
        {
            OleDbDataReader objResult;
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;

            // Neither procedure takes a parameter, so only the name changes.
            if (ActiveOnly == true)
                objCommand.CommandText = Nominal.SelectNominalListActive;
            else
                objCommand.CommandText = Nominal.SelectNominalList;

            objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);

            if (objResult != null)
                if (objResult.FieldCount > 0)
                {
                    return objResult;
                }
                else
                {
                    if (objResult != null)
                        if (!objResult.IsClosed)
                            objResult.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>
        /// The parameterless overload calls SelectNominalListBankAccs, not SelectNominalList, even
        /// though it shares its name with the list overloads.
        /// </summary>
        public static OleDbDataReader SelectNominalList(string connectBroker)
        {
            OleDbDataReader aReader;
            OleDbCommand aCommand = new OleDbCommand();

            aCommand.CommandType = CommandType.StoredProcedure;
            // No parameters go to this procedure.
            aCommand.CommandText = Nominal.SelectNominalListBankAccs;

            aReader = dataLayer.ExecuteOLEReader(connectBroker, aCommand);

            if (aReader != null)
                if (aReader.FieldCount > 0)
                {
                    return aReader;
                }
                else
                {
                    if (aReader != null)
                        if (!aReader.IsClosed)
                            aReader.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>
        /// Returns the rate for one nominal ID.
        /// </summary>
        public static OleDbDataReader SelectNominalRate(string connectBroker, int nNominalID)
        {
            OleDbDataReader aReader;
            OleDbCommand aCommand = new OleDbCommand();

            aCommand.CommandType = CommandType.StoredProcedure;
            // The ID goes as an int, unlike the text form used in SaveNominalRates.
            aCommand.Parameters.Add("pnNominalID", nNominalID);
            aCommand.CommandText = NominalRate.SelectNominalRate;

            aReader = dataLayer.ExecuteOLEReader(connectBroker, aCommand);

            if (aReader != null)
                if (aReader.FieldCount > 0)
                {
                    return aReader;
                }
                else
                {
                    if (aReader != null)
                        if (!aReader.IsClosed)
                            aReader.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>
        /// Lists rates filtered by group and subgroup.
        /// </summary>
        public static OleDbDataReader SelectNominalRatesList(string connectBroker, string sGroup, string sSubGroup)
        {
            OleDbDataReader aReader;
            OleDbCommand aCommand = new OleDbCommand();

            aCommand.CommandType = CommandType.StoredProcedure;
            // Group is bound first and subgroup second.
            aCommand.Parameters.Add("psGroup", sGroup);
            aCommand.Parameters.Add("psSubGroup", sSubGroup);
            aCommand.CommandText = NominalRate.SelectNominalRates;

            aReader = dataLayer.ExecuteOLEReader(connectBroker, aCommand);

            if (aReader != null)
                if (aReader.FieldCount > 0)
                {
                    return aReader;
                }
                else
                {
                    if (aReader != null)
                        if (!aReader.IsClosed)
                            aReader.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>
        /// Lists nominal groups. The procedure takes no parameters.
        /// </summary>
        public static OleDbDataReader SelectNominalGroups(string connectBroker)
        {
            OleDbDataReader aReader;
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            objCommand.CommandText = NominalGroup.SelectNominalGroups;
            aReader = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (aReader != null)
                if (aReader.FieldCount > 0)
                {
                    return aReader;
                }
                else
                {
                    if (aReader != null)
                        if (!aReader.IsClosed)
                            aReader.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>
        /// Balance for one group and subgroup with no period or year parameter.
        /// </summary>
        public static OleDbDataReader SelectNominalSubGroupBalance(string connectBroker, string sGroup, string sSubGroup)
        {
            OleDbDataReader aReader;
            OleDbCommand objCommand = new OleDbCommand();

            objCommand.CommandType = CommandType.StoredProcedure;
            // The procedure name is set before the two parameters. Binding still follows the order
            // of the Add calls.
            objCommand.CommandText = NominalSubGroup.SelectNominalSubGroupBalance;
            // Both group and subgroup are added under the same parameter name. Binding is by
            // position, so the first is the group and the second the subgroup.
            objCommand.Parameters.Add(NominalSubGroup.paramNominalGroup, sGroup);
            objCommand.Parameters.Add(NominalSubGroup.paramNominalGroup, sSubGroup);

            // The caller must close a non-null reader.
            aReader = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (aReader != null)
                if (aReader.FieldCount > 0)
                {
                    return aReader;
                }
                else
                {
                    if (aReader != null)
                        if (!aReader.IsClosed)
                            aReader.Close();
                    return null;
                }
            else
                return null;

        }

        /// <summary>
        /// This overload includes both brought-forward balances and year-end journals, so its
        /// defaults differ from the account-balance overload above.
        /// </summary>
        public static OleDbDataReader SelectNominalSubGroupBalance(string connectBroker, string sGroup, string sSubGroup, int pnPeriodYearID, bool bUseDraftLedger) =>
            SelectNominalSubGroupBalance(connectBroker, sGroup, sSubGroup, pnPeriodYearID, bUseDraftLedger, true, true);
        /// <summary>
        /// Passes -1 as the period ID, which routes the call to the period-year procedures with the
        /// caller's flags.
        /// </summary>
        public static OleDbDataReader SelectNominalSubGroupBalance(string connectBroker, string sGroup, string sSubGroup, int pnPeriodYearID, bool bUseDraftLedger, bool IncBalFwd, bool IncYearEndJnls) =>
            SelectNominalSubGroupBalance(connectBroker, sGroup, sSubGroup, pnPeriodYearID, -1, bUseDraftLedger, IncBalFwd, IncYearEndJnls);


        /// <summary>
        /// Chooses among four procedures using a positive nPeriodID and the draft flag, then sends
        /// five values. Example: nPeriodID 2 with bUseDraftLedger false calls
        /// SelectNominalSubGroupBalanceByPeriodID with group, subgroup, false, 2 and
        /// IncYearEndJnls.
        /// </summary>
        public static OleDbDataReader SelectNominalSubGroupBalance(string connectBroker, string sGroup, string sSubGroup, int pnPeriodYearID, int nPeriodID, bool bUseDraftLedger, bool IncBalFwd, bool IncYearEndJnls)
        {
            OleDbDataReader aReader;
            OleDbCommand objCommand = new OleDbCommand();

            objCommand.CommandType = CommandType.StoredProcedure;
            // The procedure is chosen first. The parameters are added afterwards in the same order
            // for all four.
            if (nPeriodID > 0)
            {
                if (bUseDraftLedger == false)
                    objCommand.CommandText = NominalSubGroup.SelectNominalSubGroupBalanceByPeriodID;
                else
                    objCommand.CommandText = NominalSubGroup.SelectDraftNominalSubGroupBalanceByPeriodID;
            }
            else
            {
                if (bUseDraftLedger == false)
                    objCommand.CommandText = NominalSubGroup.SelectNominalSubGroupBalanceByPeriodYearID;
                else
                    objCommand.CommandText = NominalSubGroup.SelectDraftNominalSubGroupBalanceByPeriodYearID;
            }

            // Group and subgroup share one parameter name, as in the three-argument overload.
            objCommand.Parameters.Add(NominalSubGroup.paramNominalGroup, sGroup);
            objCommand.Parameters.Add(NominalSubGroup.paramNominalGroup, sSubGroup);
            if (nPeriodID > 0)
            {
                // For a single period, brought-forward balances are forced off and the period ID
                // is sent in the period-year position.
                objCommand.Parameters.Add(NominalSubGroup.paramIncBalFwd, false);
                objCommand.Parameters.Add(NominalSubGroup.paramPeriodYearID, nPeriodID);
            }
            else
            {
                objCommand.Parameters.Add(NominalSubGroup.paramIncBalFwd, IncBalFwd);
                objCommand.Parameters.Add(NominalSubGroup.paramPeriodYearID, pnPeriodYearID);
            }
            // The year-end flag is the fifth and last value.
            objCommand.Parameters.Add(NominalSubGroup.paramIncYearEndJnls, IncYearEndJnls);
            // The reader is returned open when it has columns.
            aReader = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (aReader != null)
                if (aReader.FieldCount > 0) 
                    return aReader;
                else
                {
                    if (aReader != null)
                        if (!aReader.IsClosed)
                            aReader.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>
        /// Looks up a nominal account by its analysis code.
        /// </summary>
        public static OleDbDataReader SelectNominalAccountByCode(string connectBroker, string analysisCode)
        {
            OleDbDataReader aReader;
            OleDbCommand objCommand = new OleDbCommand();

            objCommand.CommandType = CommandType.StoredProcedure;

            // analysisCode is sent under the NominalCode parameter name.
            objCommand.Parameters.Add(Nominal.paramNominalCode, analysisCode);
            objCommand.CommandText = Nominal.SelectNominalAccountByCode;

            aReader = dataLayer.ExecuteOLEReader(connectBroker, objCommand);

            if (aReader != null)
                if (aReader.FieldCount > 0)
                {
                    return aReader;
                }
                else
                {
                    if (aReader != null)
                        if (!aReader.IsClosed)
                            aReader.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>
        /// A fixed-flag version. It always queries by period year with both flags set to true.
        /// </summary>
        public static OleDbDataReader SelectNominalSubGroupBalance(string connectBroker, string sGroup, string sSubGroup, int pnPeriodYearID)
        {
            OleDbDataReader aReader;
            OleDbCommand objCommand = new OleDbCommand();

            objCommand.CommandType = CommandType.StoredProcedure;
            // This overload calls the by-period-year procedure with the period year ID, including
            // brought-forward balances and year-end journals like the five-argument overload.
            objCommand.CommandText = NominalSubGroup.SelectNominalSubGroupBalanceByPeriodYearID;
            // Group and subgroup go first under one shared name, as in the other subgroup balance
            // calls.
            objCommand.Parameters.Add(NominalSubGroup.paramNominalGroup, sGroup);
            objCommand.Parameters.Add(NominalSubGroup.paramNominalGroup, sSubGroup);
            objCommand.Parameters.Add(NominalSubGroup.paramIncBalFwd, true);
            objCommand.Parameters.Add(NominalSubGroup.paramPeriodYearID, pnPeriodYearID);
            objCommand.Parameters.Add(NominalSubGroup.paramIncYearEndJnls, true);
            aReader = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (aReader != null)
                if (aReader.FieldCount > 0)
                {
                    return aReader;
                }
                else
                {
                    if (aReader != null)
                        if (!aReader.IsClosed)
                            aReader.Close();
                    return null;
                }
            else
                return null;

        }

        /// <summary>
        /// Lists the subgroups of one group.
        /// </summary>
        public static OleDbDataReader SelectNominalSubGroups(string connectBroker, string sGroup)
        {
            OleDbDataReader aReader;
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            objCommand.CommandText = NominalSubGroup.SelectNominalSubGroups;
            // The group is sent under the paramNominalGroup name.
            objCommand.Parameters.Add(NominalSubGroup.paramNominalGroup, sGroup);
            aReader = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (aReader != null)
                if (aReader.FieldCount > 0)
                {
                    return aReader;
                }
                else
                {
                    if (aReader != null)
                        if (!aReader.IsClosed)
                            aReader.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>
        /// Unlike the subgroup balance methods, this one uses separate group and subgroup parameter
        /// names.
        /// </summary>
        public static OleDbDataReader SelectNominalSubGroup(string connectBroker, string sGroup, string sSubGroup)
        {
            OleDbDataReader aReader;
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            objCommand.CommandText = NominalSubGroup.SelectNominalSubGroup;
            // Group is bound before subgroup.
            objCommand.Parameters.Add(NominalSubGroup.paramGroup, sGroup);
            objCommand.Parameters.Add(NominalSubGroup.paramSubGroup, sSubGroup);
            aReader = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (aReader != null)
                if (aReader.FieldCount > 0)
                {
                    return aReader;
                }
                else
                {
                    if (aReader != null)
                        if (!aReader.IsClosed)
                            aReader.Close();
                    return null;
                }
            else
                return null;
        }

        /// <summary>Gets the FA charge for year nominal account.</summary>
        /// <param name="connectBroker">The connect broker.</param>
        /// <param name="NomAcc">The nom acc.</param>
        public static OleDbDataReader GetChargeForYearNominalAccount(string connectBroker, cNominalAccount NomAcc)
        {
            OleDbDataReader objResult;
            OleDbCommand objCommand = new OleDbCommand();
            // Only the account's NominalSet is sent. The other properties of NomAcc do not affect
            // the query.
            objCommand.CommandText = "qrySelectFixedAssetChargeForYearAccount";
            // The procedure name above is a literal string.
            objCommand.CommandType = CommandType.StoredProcedure;
            // NomAcc is dereferenced directly, so it must not be null.
            objCommand.Parameters.Add("pNomSet", NomAcc.NominalSet);
            // A reader with columns is returned open to the caller.
            objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (objResult != null)
                if (objResult.FieldCount > 0)
                {
                    return objResult;
                }
                else
                {
                    // objResult cannot be null in this branch because of the check above.
                    if (!objResult.IsClosed)
                        objResult.Close();
                    // A reader without columns is closed and reported as null.
                    return null;
                }
            else
                return null;
        }

        /// <summary>Selects all entity nominal accounts that are defined as a credit or debit for the type of entity.</summary>
        /// <param name="connectBroker">The connect broker.</param>
        /// <param name="sNominalCode">The s nominal code.</param>
        /// <param name="iSubType">Type of the i sub.</param>
        public static OleDbDataReader SelectNominalCodeDefaultToAnEntity(string connectBroker, string sNominalCode, int iSubType)
        {
            // The reader from the call is passed straight back to the caller.
            OleDbDataReader objResult;

            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            // The sub type goes first and the nominal code second, as pnValue, so the procedure
            // must take them in that order.
            objCommand.Parameters.Add("pnSubType", iSubType);
            objCommand.Parameters.Add("pnValue", sNominalCode);
            objCommand.CommandText = Nominal.SelectDefaultByNominalCode;

            // Any non-null reader is returned as it is, whatever its shape.
            objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);

            // Unlike the other Select methods, this returns the reader without checking
            // FieldCount.
            if (objResult != null)
                return objResult;
            else
                return null;
        }

        /// <summary>Chaecks for a nominal code that is setup as a default to a contact.</summary>
        /// <param name="ConnectionString">The connection string to you database</param>
        /// <param name="NominalCode">Nominal code to check for. (AnalysisCode1)</param>
        /// <returns>-1 if error, Number of natches discovered</returns>
        public static int SelectNominalCodeDefaultToContact(string ConnectionString, string NominalCode)
        {
            // This method works directly on its own connection instead of going through dataLayer.
            // The connection is always closed and disposed in the finally block.
            OleDbConnection conn = new OleDbConnection( ConnectionString ); 	// declares connection string
            // aReader is never closed on its own; the connection is closed in the finally block
            // instead.
            OleDbDataReader aReader;													// Reader Object
            // Each half of the UNION ALL returns one count row, one for bank accounts and one for
            // business rules, and the loop below adds them together. OleDb binds the two "?"
            // markers by position, so the parameter names further down carry no meaning and only
            // their order counts.
            string strSql = "SELECT Count(ContactID)"							// SQL statement!!!
                            + " FROM tblBankAccount INNER JOIN tblNominalList " 
                            + " ON tblBankAccount.NominalID = tblNominalList.NominalID "
                            + " WHERE tblNominalList.AnalysisCode1 = ?"
                            + " UNION ALL "
                            + " SELECT Count(ContactID) "
                            + " FROM tblBusinessRules "
                            + " INNER JOIN tblNominalList "
                            + " ON tblBusinessRules.NominalID = tblNominalList.NominalID "
                            + " WHERE tblNominalList.AnalysisCode1 = ?";

            // The connection and command are created before the try block. Only Open,
            // ExecuteReader and the reading loop fall under the OleDbException handler.
            OleDbCommand  cmd  = new OleDbCommand( strSql, conn );				// Command Object
            // Both markers take the same nominal code. A null code is sent as an empty string, so
            // it never goes to the provider as null.
            cmd.Parameters.AddWithValue("@BankNominalCode", NominalCode ?? string.Empty);
            // The second value binds to the second marker, in the business-rules half of the
            // query.
            cmd.Parameters.AddWithValue("@RuleNominalCode", NominalCode ?? string.Empty);
            // RetCount stays 0 when the query returns no rows.
            int RetCount = 0;	// Count variable initilisation

            try
            {
                // The connection is opened inside the try, so a provider failure here gives -1.
                conn.Open();
                // ExecuteReader runs the UNION ALL text as a plain text command.
                aReader = cmd.ExecuteReader();
                // With no rows the loop is skipped and 0 is returned.
                if (aReader != null)
                    if (aReader.HasRows)	// only loop through is rows are returned!
                    {
                        // Example: a bank-account count of 2 and a business-rule count of 1 give
                        // RetCount 3.
                        while (aReader.Read())
                        {
                            // The cast assumes the provider returns each Count as a 32-bit
                            // integer. Any other type throws InvalidCastException, which the
                            // OleDbException handler below does not catch.
                            RetCount += (int)aReader[0];
                        }
                    }


            }
            catch (OleDbException)
            {
                // Only provider errors are turned into -1. Every other exception passes out of the
                // method, and the finally block still closes the connection.
                RetCount = -1;
            }
            finally
            {
                // The command is disposed first, then the connection is closed and disposed.
                cmd.Dispose();
                // Close is called only if Open succeeded and the connection is still open.
                if (conn.State == ConnectionState.Open) 
                {
                    conn.Close();
                }
                // The connection is disposed on every path through the try, including the -1 path.
                conn.Dispose();
            }

            // The result is the summed count, 0 when no rows came back, or -1 after a provider
            // error.
            return RetCount;
        }
        #endregion

        #region delete routines...
        /// <summary>
        /// Deletes one category code by the same paramCode name that SaveCategoryCode uses.
        /// </summary>
        public static int DeleteCategory(string connectBroker, string Code)
        {
            OleDbDataReader objResult;
            OleDbCommand objCommand = new OleDbCommand();

            objCommand.CommandType = CommandType.StoredProcedure;
            objCommand.CommandText = Category.DeleteCatCode;
            objCommand.Parameters.Add(Category.paramCode, Code);

            // The reader is closed without being read.
            objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (objResult != null)
                if (!objResult.IsClosed)
                    objResult.Close();

            // Like every delete method here, this returns -1 whatever happens. The procedure
            // decides whether a code that is still in use can be removed.
            return -1;
        }

        /// <summary>
        /// Deletes one currency by code, using the same parameter name as the save and select
        /// methods.
        /// </summary>
        public static int DeleteCurrency(string connectBroker, string Code)
        {
            OleDbDataReader objResult;
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            // The procedure takes only the code marker.
            objCommand.CommandText = CurrCode.DeleteCurrCode;
            objCommand.Parameters.Add(CurrCode.paramCode, Code);

            objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (objResult != null)
                if (!objResult.IsClosed)
                    objResult.Close();

            return -1;
        }

        /// <summary>
        /// This removes an EC country code by its code.
        /// </summary>
        public static int DeleteEuro(string connectBroker, string Code)
        {
            // The EC code is the only parameter.
            OleDbDataReader objResult;
            OleDbCommand objCommand = new OleDbCommand();

            objCommand.CommandType = CommandType.StoredProcedure;
            // The delete procedure takes the same paramCode name as SaveECCodes.
            objCommand.CommandText = ECCodes.DeleteCode;
            objCommand.Parameters.Add(ECCodes.paramCode, Code);
            objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (objResult != null)
                if (!objResult.IsClosed)
                    objResult.Close();
            return -1;
        }

        /// <summary>
        /// Deletes one VAT code.
        /// </summary>
        public static int DeleteVatCode(string connectBroker, string Code)
        {

            OleDbDataReader objResult;
            OleDbCommand objCommand = new OleDbCommand();

            objCommand.CommandType = CommandType.StoredProcedure;
            objCommand.CommandText = Ledger.DeleteVatCode;
            // The code is passed as a string here, while SaveVATCode sends it as an integer.
            objCommand.Parameters.Add(Ledger.paramVatCode, Code);

            objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (objResult != null)
                if (!objResult.IsClosed)
                    objResult.Close();
            return -1;
        }

        /// <summary>
        /// Deletes one nominal account by ID.
        /// </summary>
        public static int DeleteNominal(string connectBroker, int NominalID)
        {

            OleDbDataReader objResult;
            OleDbCommand objCommand = new OleDbCommand();

            objCommand.CommandType = CommandType.StoredProcedure;
            objCommand.CommandText = Nominal.DeleteNominal;
            // NominalID goes as an int, while SaveNominalCode sends it as text.
            objCommand.Parameters.Add(Nominal.paramNominalID, NominalID);

            objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (objResult != null)
                if (!objResult.IsClosed)
                    objResult.Close();
            return -1;
        }

        /// <summary>
        /// Deletes one discount by code.
        /// </summary>
        public static int DeleteDiscount(string connectBroker, string Code)
        {

            OleDbDataReader objResult;
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            objCommand.CommandText = PSDiscount.DeleteCode;
            // paramCode matches the name used in SavePSDiscounts.
            objCommand.Parameters.Add(PSDiscount.paramCode, Code);
            objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (objResult != null)
                if (!objResult.IsClosed)
                    objResult.Close();
            return -1;
        }

        /// <summary>
        /// Deletes one stock category.
        /// </summary>
        public static int DeleteStockCategory(string connectBroker, string Code)
        {

            OleDbDataReader objResult;
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            objCommand.CommandText = Stock.DeleteCategory;
            // The category code uses paramCategoryCode, the same name SaveStockCat uses for sCode.
            objCommand.Parameters.Add(Stock.paramCategoryCode, Code);
            objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (objResult != null)
                if (!objResult.IsClosed)
                    objResult.Close();
            return -1;
        }

        /// <summary>
        /// Deletes one stock unit by its integer code.
        /// </summary>
        public static int DeleteStockUnit(string connectBroker, int nCode)
        {

            OleDbDataReader objResult;
            OleDbCommand objCommand = new OleDbCommand();
            objCommand.CommandType = CommandType.StoredProcedure;
            // The parameter here is Stock.paramUnitCode, while SaveStockUnit and SelectStockUnits
            // use Stock.UnitCode.
            objCommand.CommandText = Stock.DeleteUnit;
            // The unit code is sent as a string, the same way SaveStockUnit sends it.
            objCommand.Parameters.Add(Stock.paramUnitCode, nCode.ToString());
            objResult = dataLayer.ExecuteOLEReader(connectBroker, objCommand);
            if (objResult != null)
                if (!objResult.IsClosed)
                    objResult.Close();
            // Like the other deletes, this returns a fixed -1.
            return -1;
        }
        #endregion

        #region helper routines...
        /// <summary>
        /// Turns a bool into the form that stored boolean parameters expect here: true becomes -1
        /// and false becomes 0. This is the all-bits-set convention for true, not 1.
        /// </summary>
        private static int ParseBool(bool bValue)
        {
            // In the code shown, only SaveNominalCode calls this. The balance selects pass their
            // flags as plain bools instead.
            if (bValue)
                return -1;
            else
                return 0;
        }
        #endregion
    }
}
