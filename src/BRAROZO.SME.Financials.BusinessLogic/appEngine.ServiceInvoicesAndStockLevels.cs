/*
 * Posts a service sales invoice or credit note to the nominal ledger inside one database
 * transaction, then updates the customer's balances, the VAT batch records, stock levels and the
 * audit trail before committing. PostServiceInvoice drives this work and calls the
 * transaction-bound overloads of ShipGoods and PostVatPaid, which share the m_objConnection and
 * m_objTransaction fields it opens and then clears. The stock helpers come in pairs: one set
 * writes through the connection broker on its own, the other through a given OleDb connection and
 * transaction. Each ship or receive records a stock transaction, then an audit row and the new
 * level, and for shipping optionally turnover. The Raise methods only build new, unsaved invoice
 * objects, with type and subtype set from OpeningBalancesMode.
 */
using System;
using System.Collections;
using System.Data.OleDb;

using BRAROZO.Core.DataAccess;

using BRAROZO.SME.Contact;
using BRAROZO.SME.ClientSynch;
using BRAROZO.SME.Codes;
using BRAROZO.SME.Functions;
using BRAROZO.SME.Invoice;
using BRAROZO.SME.Ledger;
using BRAROZO.SME.Licensing;
using BRAROZO.SME.Period;
using BRAROZO.SME.Stock;

using BRAROZO.SME.Financials.Win.Events;

namespace BRAROZO.SME.Financials.BusinessLogic
{
    public partial class appEngine
    {
        #region Posting to Ledger

        /// <returns>
        /// -1 is the value to return after a successful postin
        /// 1 is return if period was not open
        /// 0 is error value
        /// </returns>
        public int PostServiceInvoice(cServiceInvoice salesInvoice, int nBatchNo)
        {
            // Works through fixed stages inside one transaction: period check, per-account net
            // totals, ledger lines that share one transaction number, customer balances, invoice
            // save with a new number, VAT batch update, stock movement, audit rows, counter save
            // and commit. Any exception inside the try block is caught, rolled back and reported
            // as 0. The finally block clears m_objConnection and m_objTransaction on every exit
            // from the try.
            cPeriod period = null;
            int stockTransNo = 0;
            bool addLine;
            int lineNo = 0;
            ArrayList accountNos = new ArrayList();
            ArrayList totals = new ArrayList();
            cServiceLine salesItem = null;
            cLedgerItem ledger = null;
            cNote note = new cNote();
            string msg = "";
            int L;
            int j;
            int z;
            cCustomer customer;
            cSupplier supplier;
            string auditRecordTypeName = "";
            int auditRecordType = 0;
            cNominalAccount pNA;
            cTransactionLine line;
            cNote lnote;
            Dates fD;
            int x;
            auditTrail postCheck;

            // Read-only mode returns the error value 0 before any connection is touched or any
            // amount is changed.
            if (EditingMode.emrReadOnly == this.currentEditMode)
                return 0;

            // Credit notes arrive with positive header totals and are made negative here. Every
            // later sum, ledger amount and customer balance change then carries the opposite sign
            // to an invoice.
            if (salesInvoice.SubType == (int)InvoiceSubType.istCreditNote)
            {
                salesInvoice.BaseVatTotal = -1 * salesInvoice.BaseVatTotal;
                salesInvoice.BaseInvoiceNet = -1 * salesInvoice.BaseInvoiceNet;
                salesInvoice.BaseInvoiceTotal = -1 * salesInvoice.BaseInvoiceTotal;
            }
            try
            {

                // Clears any transaction left on the shared field, so the checks below see only a
                // transaction begun in this call.
                m_objTransaction = null;

                // Reuses the shared connection when it is set; otherwise it obtains one through
                // the data layer and initialises it.
                if (m_objConnection == null)
                {
                    m_objConnection = dataLayer.FindOpenConnection(ConnectionBroker, ref lineNo);
                    m_objConnection.Initialise();
                }

                // A transaction begins only when the connection is open. Otherwise
                // m_objTransaction stays null and the saves below receive null as their
                // transaction.
                if (m_objConnection.ConnectionObject.State == System.Data.ConnectionState.Open)
                    m_objTransaction = m_objConnection.ConnectionObject.BeginTransaction();

                // Get invoice/credit note header narrative
                if (salesInvoice.Narrative.Count > 0)
                {
                    // Only the first narrative note is used. Its text becomes the narrative on
                    // every ledger line posted below, and the narrative stays empty when the
                    // invoice has no notes.
                    note = (cNote)salesInvoice.Narrative[0];
                    msg = note.Narrative;
                }

                period = new cPeriod(ConnectionBroker, m_objConnection.ConnectionObject, m_objTransaction);
                // The ledger period for TransDate is looked up on the same connection and
                // transaction. If the lookup fails, the transaction is rolled back and the caller
                // gets the int value of Errors.PeriodEndLocked before anything is written.
                if (!SetPeriodID(m_objConnection.ConnectionObject, m_objTransaction, salesInvoice.TransDate, period, PeriodEndLedger.pnLedger, false))
                {
                    if (m_objTransaction != null)
                        m_objTransaction.Rollback();
                    return (int)Errors.PeriodEndLocked;
                }

                // First pass over the lines. It collects each distinct nominal account ID in order
                // of first appearance, adds a 0.0 total slot at the same index in totals, and
                // negates line amounts for credit notes.
                for (L = 0; L < salesInvoice.Lines.Count; L++)
                {
                    salesItem = (cServiceLine)salesInvoice.Lines[L];

                    addLine = true;
                    // A final grid row with no stock code and a blank description counts as not
                    // entered: it is neither negated nor used to register an account. Only the
                    // last row gets this test.
                    if (L == salesInvoice.Lines.Count - 1 &&      // last row 
                        salesItem.Stock.Code == "" &&         // nothing entered
                        salesItem.Stock.Description.Trim().Length == 0)
                        addLine = false;

                    if (addLine)
                    {
                        if (salesInvoice.SubType == (int)InvoiceSubType.istCreditNote)
                        {
                            //invert nett credits
                            salesItem.BaseNet = -1 * salesItem.BaseNet;
                            salesItem.BaseVat = -1 * salesItem.BaseVat;
                            salesItem.BaseGross = -1 * salesItem.BaseGross;
                        }

                        // ArrayList.Contains compares boxed ints by value, so lines on the same
                        // account share one slot. accountNos and totals must keep the same length
                        // and order because they are read by index.
                        if (!(accountNos.Contains(salesItem.NominalAccount.AccountID)))
                        {
                            accountNos.Add(salesItem.NominalAccount.AccountID);
                            totals.Add(0.0);
                        }
                    }
                }

                // Second pass: it sums BaseNet per account. For example, lines on account 4000 for
                // 100 and 25 and on account 4100 for 50 give accountNos [4000, 4100] and totals
                // [125, 50]. As a credit note the same lines give [-125, -50].
                for (j = 0; j < accountNos.Count; j++)
                {
                    z = 0;
                    while (z < salesInvoice.Lines.Count)
                    {
                        salesItem = (cServiceLine)salesInvoice.Lines[z];
                        if (salesItem.NominalAccount.AccountID == (int)accountNos[j])
                            totals[j] = (double)totals[j] + salesItem.BaseNet;

                        z++;
                    }
                }

                // One ledger transaction number is drawn for the whole posting. Every ledger line
                // below and the saved invoice share it. The counter reaches the database only
                // through Counters.Save just before the commit.
                objLookupCodes.Counters.LedgerTransNo += 1;

                // Post to ledger

                for (z = 0; z < accountNos.Count; z++)
                {
                    // Post net transaction line amounts to ledger
                    ledger = new cLedgerItem(salesInvoice.ConnectionBroker, new ExceptionEnqueued(ObjectErrorEnqueued));
                    // Posts one net line per distinct account, carrying that account's summed
                    // total. The SDB ledger ref, the batch ref of S plus the batch number, the CS
                    // type, the rate, the currency and the invoice number as user reference are
                    // the same on every line of this posting.
                    ledger.PeriodID = period.PeriodId;
                    ledger.NominalAccount.AccountID = (int)accountNos[z];
                    ledger.TransDate = salesInvoice.TransDate;
                    ledger.LedgerRef = "SDB";
                    ledger.BatchRef = "S" + nBatchNo;
                    ledger.BaseAmount = (double)totals[z];
                    // int.Parse of the counter's string form turns it into an int. With the
                    // example above, accounts 4000 and 4100 get ledger lines of 125 and 50 under
                    // this one number.
                    ledger.TransactionNumber = int.Parse(objLookupCodes.Counters.LedgerTransNo.ToString());
                    ledger.TransactionType = (int)TransactionType.ttCS;
                    ledger.ConversionRate = salesInvoice.ConvRate;
                    ledger.CurrencyCode = salesInvoice.CurrCode;
                    ledger.UserReference = salesInvoice.InvoiceNumber.ToString();
                    ledger.AddNarrative("", msg);
                    // Lines whose account ID is not positive are skipped without error. A save
                    // that returns 0 rolls back and nulls the transaction before throwing, so the
                    // catch block does not roll back a second time.
                    if (ledger.NominalAccount.AccountID > 0)
                        if (ledger.Save(m_objConnection.ConnectionObject, m_objTransaction) == 0)
                        {
                            m_objTransaction.Rollback();
                            m_objTransaction = null;
                            throw (new Exception("The ledger entry failed to save"));
                        }
                }

                //  Post Vat amount to ledger
                ledger = new cLedgerItem(salesInvoice.ConnectionBroker, new ExceptionEnqueued(ObjectErrorEnqueued));
                // The invoice's whole VAT total goes to the VAT control account as one line,
                // already negated for credit notes. The same skip and rollback rules apply.
                ledger.PeriodID = period.PeriodId;
                ledger.NominalAccount.AccountID = controlAccounts.VatNominalAccount.AccountID;
                ledger.TransDate = salesInvoice.TransDate;
                ledger.LedgerRef = "SDB";
                ledger.BatchRef = "S" + nBatchNo;
                ledger.BaseAmount = salesInvoice.BaseVatTotal;
                ledger.TransactionNumber = int.Parse(objLookupCodes.Counters.LedgerTransNo.ToString());
                ledger.TransactionType = (int)TransactionType.ttCS;
                ledger.UserReference = salesInvoice.InvoiceNumber.ToString();
                ledger.CurrencyCode = salesInvoice.CurrCode;
                ledger.ConversionRate = salesInvoice.ConvRate;
                ledger.AddNarrative("", msg);
                if (ledger.NominalAccount.AccountID > 0)
                    if (ledger.Save(m_objConnection.ConnectionObject, m_objTransaction) == 0)
                    {
                        m_objTransaction.Rollback();
                        m_objTransaction = null;
                        throw (new Exception("The ledger entry failed to save"));
                    }

                //  Post Invoice Total - positive amount for Debit, negative amount for Credit 
                ledger = new cLedgerItem(salesInvoice.ConnectionBroker, new ExceptionEnqueued(ObjectErrorEnqueued));
                // The debtor control line takes the negated gross, so the posting balances when
                // the line nets add up to the invoice net. For example, net 175 and VAT 35 give
                // lines of +125, +50, +35 and -210, which sum to 0; a credit note flips every
                // sign.
                ledger.PeriodID = period.PeriodId;
                ledger.NominalAccount.AccountID = controlAccounts.DebtorControlAccount.AccountID;
                ledger.TransDate = salesInvoice.TransDate;
                ledger.LedgerRef = "SDB";
                ledger.BatchRef = "S" + nBatchNo;
                ledger.BaseAmount = -1 * (salesInvoice.BaseInvoiceNet + salesInvoice.BaseVatTotal);
                ledger.TransactionNumber = int.Parse(objLookupCodes.Counters.LedgerTransNo.ToString());
                ledger.TransactionType = (int)TransactionType.ttCS;
                ledger.UserReference = salesInvoice.InvoiceNumber.ToString();
                ledger.CurrencyCode = salesInvoice.CurrCode;
                ledger.ConversionRate = salesInvoice.ConvRate;
                ledger.AddNarrative("", msg);
                if (ledger.NominalAccount.AccountID > 0)
                    if (ledger.Save(m_objConnection.ConnectionObject, m_objTransaction) == 0)
                    {
                        m_objTransaction.Rollback();
                        m_objTransaction = null;
                        throw (new Exception("The ledger entry failed to save"));
                    }

                // The customer is loaded by contact ID inside the transaction, so the balance
                // update and save below commit or roll back together with the ledger lines.
                customer = new cCustomer(salesInvoice.ConnectionBroker, m_objConnection.ConnectionObject, m_objTransaction, new ExceptionEnqueued(ObjectErrorEnqueued));
                // Hooks the customer's message queue to the engine's error handler, in addition to
                // the handler passed to the constructor.
                customer.MessageQueue.NewException += new ExceptionEnqueued(ObjectErrorEnqueued);

                customer.ContactID = salesInvoice.Contact.ContactID;
                customer.Refresh();
                supplier = new cSupplier();
                // Balance changes use the gross (net plus VAT) times ConvRate; turnover changes
                // use the net times ConvRate. For example, net 175, VAT 35 and rate 1 raise BalNow
                // by 210 and ToYTD, ToAT and ToTM by 175, and a credit note lowers them by the
                // same amounts. supplier is a new cSupplier passed by reference along with the
                // customer.
                UpdateBalanceForCorrectMonth(ref customer, ref supplier, salesInvoice.TransDate,(salesInvoice.BaseInvoiceNet + salesInvoice.BaseVatTotal) * salesInvoice.ConvRate);
                customer.BalNow += (salesInvoice.BaseInvoiceNet + salesInvoice.BaseVatTotal) * salesInvoice.ConvRate;
                customer.ToYTD += salesInvoice.BaseInvoiceNet * salesInvoice.ConvRate;
                customer.ToAT += salesInvoice.BaseInvoiceNet * salesInvoice.ConvRate;
                customer.ToTM += salesInvoice.BaseInvoiceNet * salesInvoice.ConvRate;
                customer.LastInvoiceDate = salesInvoice.TransDate;
                customer.Save(m_objConnection.ConnectionObject, m_objTransaction);
                // The new invoice number, the ledger transaction number and the period are set on
                // the invoice just before it is saved. The audit rows below read this new number.
                objLookupCodes.Counters.InvoiceNo += 1;
                salesInvoice.InvoiceNumber = objLookupCodes.Counters.InvoiceNo;
                salesInvoice.TransactionNumber = objLookupCodes.Counters.LedgerTransNo;
                salesInvoice.PeriodID = period.PeriodId;
                salesInvoice.Save(m_objConnection.ConnectionObject, m_objTransaction);
                // With standard VAT accounting, the batch query runs twice for the saved invoice's
                // ID: first for the output-tax VAT ledger, then for the none ledger. The
                // transaction-bound PostVatPaid rethrows, so a failure here rolls back the whole
                // posting.
                if (standardVatAccounting)
                {
                    PostVatPaid(m_objConnection.ConnectionObject, m_objTransaction, salesInvoice.InvoiceID, "S" + nBatchNo, salesInvoice.UserRef, VatLedger.vdtOutputTax);
                    PostVatPaid(m_objConnection.ConnectionObject, m_objTransaction, salesInvoice.InvoiceID, "S" + nBatchNo, salesInvoice.UserRef, VatLedger.vdtNone);
                }
                // Decrement StockLevels
                if (DecrementStockLevels)
                {
                    // Every line draws a stock transaction number from StockCount before the
                    // StockID check, so the counter advances even for lines that move no stock.
                    for (z = 0; z < salesInvoice.Lines.Count; z++)
                    {
                        stockTransNo = objLookupCodes.Counters.StockCount;
                        objLookupCodes.Counters.StockCount += 1;

                        // Lines whose StockID is -1 move no stock. Each line ships a fixed
                        // quantity of 1, or -1 for a credit note; because shipping subtracts the
                        // quantity, a credit note puts one unit back. The line's BaseNet feeds
                        // turnover, and the drawn stock number is passed as the batch ref.
                        if (((cServiceLine)salesInvoice.Lines[z]).Stock.StockID != -1)
                        {
                            if (salesInvoice.SubType == (int)InvoiceSubType.istCreditNote)
                                ShipGoods(m_objConnection.ConnectionObject,
                                    m_objTransaction,
                                    ((cServiceLine)salesInvoice.Lines[z]).Stock,
                                    ((cServiceLine)salesInvoice.Lines[z]).Bin,
                                    -1,
                                    salesInvoice.TransDate,
                                    salesInvoice.Reference,
                                    "INV",
                                    period.PeriodId,
                                    true,
                                    ((cServiceLine)salesInvoice.Lines[z]).BaseNet,
                                    stockTransNo);
                            else
                                ShipGoods(m_objConnection.ConnectionObject,
                                    m_objTransaction,
                                    ((cServiceLine)salesInvoice.Lines[z]).Stock,
                                    ((cServiceLine)salesInvoice.Lines[z]).Bin,
                                    1,
                                    salesInvoice.TransDate,
                                    salesInvoice.Reference,
                                    "INV",
                                    period.PeriodId,
                                    true,
                                    ((cServiceLine)salesInvoice.Lines[z]).BaseNet,
                                    stockTransNo);
                        }
                    }
                }

                // auditRecordTypeName is not read again in this method.
                auditRecordTypeName = TransactionType.ttCS.ToString();
                auditRecordType = (int)TransactionType.ttCS;

                pNA = new cNominalAccount(connectBroker);
                line = new cTransactionLine();
                lnote = new cNote();

                fD = new Dates();
                x = 0;

                if (ledger.NominalAccount != null)
                    pNA = GetNominalAccount(ledger.NominalAccount.AccountID);

                if (salesInvoice.Narrative != null)
                    if (salesInvoice.Narrative.Count > 0)
                        lnote = (cNote)salesInvoice.Narrative[0];

                // Writes one audit row per line with a nonzero net or VAT amount; lines where both
                // are zero get none. Every row reuses the batch ref and date of the last ledger
                // item and the first narrative note.
                while (x < salesInvoice.Lines.Count)
                {
                    line = (cTransactionLine)salesInvoice.Lines[x];

                    if (line.BaseNet != 0 | line.BaseVat != 0)
                    {
                        // When the line's account has no analysis code, the account is reloaded by
                        // ID and put on the line, so the audit row gets its code.
                        if (line.NominalAccount.AnalysisCode == "")
                            line.NominalAccount = GetNominalAccount(line.NominalAccount.AccountID);
                        // Amounts are converted with each line's own ConvRate, not the header
                        // rate. Only the constructor is called; the object is not read afterwards.
                        postCheck = new auditTrail(
                            m_objConnection.ConnectionObject,
                            m_objTransaction,
                            ledger.BatchRef,
                            auditRecordType,
                            customer.Code,
                            ledger.TransDate,
                            line.NominalAccount.AnalysisCode,
                            lnote.Narrative,
                            salesInvoice.InvoiceNumber.ToString(),
                            line.VATCode.Code,
                            line.BaseNet * line.ConvRate,
                            line.BaseVat * line.ConvRate,
                            0,
                            0);
                    }

                    x++;
                }

                // Counters are saved inside the same transaction, so the new ledger, invoice and
                // stock numbers are stored only if the commit succeeds.
                objLookupCodes.Counters.Save(m_objConnection.ConnectionObject, m_objTransaction);
                m_objTransaction.Commit();

                return -1;
            }
            catch (Exception objException)
            {
                // The exception is stamped with the current date, time and method path, then
                // queued for the engine's error handler. The transaction is rolled back if it is
                // still open, and callers see only the 0 return.
                objException.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Financials.BusinessLogice.appEngine.PostServiceInvoice()";
                exQueue.Add(objException);
                if (m_objTransaction != null)
                    m_objTransaction.Rollback();
                return 0;
            }
            finally
            {
                // Clearing both fields makes the next posting obtain its connection again and
                // begin its own transaction.
                m_objTransaction = null;
                m_objConnection = null;
            }
        }

        #endregion

        #region StockLevel Adjustments

        ///
        /// Receive goods into stock 
        ///
        ///     Stock, 
        ///     Bin, 
        ///     Quantity
        ///     TransDate, 
        ///     Reference, 
        ///     TransactionType
        ///     
        public void ReceiveGoods(cStock Stock, cBin Bin, double Quantity, DateTime TransDate, String Reference, String sType, int nPeriodID, int nBatchRef)
        {
            // A period ID of 0 means none was supplied. The stock-ledger period for TransDate is
            // then looked up through the broker outside any transaction, and its PeriodId is used
            // whatever the lookup returns.
            if (nPeriodID == 0)
            {
                cPeriod objInPeriod = new cPeriod(ConnectionBroker);
                SetPeriodID(TransDate, objInPeriod, PeriodEndLedger.pnStock, false);
                nPeriodID = objInPeriod.PeriodId;
            }

            // A StockID or BinID of 0 makes the call do nothing. Otherwise the level row for that
            // stock item and bin is refreshed, a stock transaction is recorded, and the level
            // rises by Quantity. nBatchRef is passed on as a string batch ref.
            if (Stock.StockID != 0 && Bin.BinID != 0)
            {
                cStockLevel Sl = new cStockLevel(this.connectBroker);
                Sl.Bin = Bin;
                Sl.StockID = Stock.StockID;
                Sl.Refresh();
                SaveStockTransactions(Sl, Quantity, false, TransDate, Reference, nBatchRef.ToString(), sType, nPeriodID);
                AdjustStockLevels(Sl, Quantity, false, TransDate, Reference, nBatchRef.ToString(), sType);
            }
        }

        ///
        /// Ship goods from stock
        ///
        ///     Stock, 
        ///     Bin, 
        ///     Quantity
        ///     TransDate, 
        ///     Reference, 
        ///     TransactionType
        /// 
        public void ShipGoods(cStock Stock, cBin Bin, double Quantity, DateTime TransDate, String Reference, String sType, int nPeriodID, bool bAdjStockTO, double Amount, int nBatchRef)
        {
            // Looks up the period in the same way as ReceiveGoods when nPeriodID is 0.
            if (nPeriodID == 0)
            {
                cPeriod objInPeriod = new cPeriod(ConnectionBroker);
                SetPeriodID(TransDate, objInPeriod, PeriodEndLedger.pnStock, false);
                nPeriodID = objInPeriod.PeriodId;
            }

            // Records the transaction, lowers the level by Quantity and, when bAdjStockTO is set,
            // adds Quantity and Amount to turnover. A negative Quantity therefore raises the level
            // and lowers turnover.
            if (Stock.StockID != 0 && Bin.BinID != 0)
            {
                cStockLevel Sl = new cStockLevel(this.connectBroker);
                Sl.Bin = Bin;
                Sl.StockID = Stock.StockID;
                Sl.Refresh();
                SaveStockTransactions(Sl, Quantity, true, TransDate, Reference, nBatchRef.ToString(), sType, nPeriodID);
                AdjustStockLevels(Sl, Quantity, true, TransDate, Reference, nBatchRef.ToString(), sType);
                if (bAdjStockTO)
                    AdjustStockTurnover(Sl, Quantity, Amount);
            }
        }

        private void SaveStockTransactions(cStockLevel StockLevel, double Quantity, bool Shipping, DateTime TransDate, String Reference, String BatchRef, String sType, int nPeriodID)
        {
            // Both branches build the same stockTrans from the level's bin, stock ID, code and
            // description. The stored quantity keeps the caller's sign whether shipping or
            // receiving.
            if (Shipping)
            {
                stockTrans objStkTrans = new stockTrans(this.connectBroker, TransDate, Reference, StockLevel.Bin.BinID, StockLevel.StockID, StockLevel.Code, StockLevel.Description, BatchRef, sType, Quantity, nPeriodID);
            }
            else
            {
                stockTrans objStkTrans = new stockTrans(this.connectBroker, TransDate, Reference, StockLevel.Bin.BinID, StockLevel.StockID, StockLevel.Code, StockLevel.Description, BatchRef, sType, Quantity, nPeriodID);
            }
        }

        private void AdjustStockLevels(cStockLevel StockLevel, double Quantity, bool Shipping, DateTime TransDate, String Reference, String BatchRef, String sType)
        {
            // A null level is ignored. An audit row is created first, then CurrentLevel moves: a
            // level of 10 becomes 9 after shipping 1, and 11 after shipping -1 or receiving 1. The
            // level is saved through the broker, outside any transaction.
            if (StockLevel != null)
            {
                if (Shipping)
                {
                    stockAudit objStkAudit = new stockAudit(this.connectBroker, TransDate, Reference, StockLevel.Bin.Description, StockLevel.Code, StockLevel.Description, BatchRef, sType, Quantity);
                    StockLevel.CurrentLevel -= Quantity;
                }
                else
                {
                    stockAudit objStkAudit = new stockAudit(this.connectBroker, TransDate, Reference, StockLevel.Bin.Description, StockLevel.Code, StockLevel.Description, BatchRef, sType, Quantity);
                    StockLevel.CurrentLevel += Quantity;
                }

                StockLevel.Save();
            }
        }

        private void AdjustStockTurnover(cStockLevel StockLevel, double Quantity, double Amount)
        {
            // Adds the quantity and the amount to three pairs of counters (QtyAT/ToAT, QtyTP/ToTP,
            // QtyTY/ToTY) and saves. For example, shipping 1 unit at net 40 adds 1 and 40 to each
            // pair.
            if (StockLevel != null)
            {
                StockLevel.QtyAT += Quantity;
                StockLevel.QtyTP += Quantity;
                StockLevel.QtyTY += Quantity;
                StockLevel.ToAT += Amount;
                StockLevel.ToTP += Amount;
                StockLevel.ToTY += Amount;
                StockLevel.Save();
            }
        }

        public void ShipGoods(System.Data.OleDb.OleDbConnection oleConnection, System.Data.OleDb.OleDbTransaction oleTransaction, cStock Stock, cBin Bin, double Quantity, DateTime TransDate, String Reference, String sType, int nPeriodID, bool bAdjStockTO, double Amount, int nBatchRef)
        {
            // Transaction-bound overload used by PostServiceInvoice. Its period lookup and level
            // refresh read the m_objConnection and m_objTransaction fields, while the writes below
            // use the passed connection and transaction; from PostServiceInvoice these are the
            // same objects. A nonzero nPeriodID skips the lookup.
            if (nPeriodID == 0)
            {
                cPeriod objInPeriod = new cPeriod(ConnectionBroker, m_objConnection.ConnectionObject, m_objTransaction);
                SetPeriodID(m_objConnection.ConnectionObject, m_objTransaction, TransDate, objInPeriod, PeriodEndLedger.pnStock, false);
                nPeriodID = objInPeriod.PeriodId;
            }

            // Follows the same sequence as the broker overload, but every write joins the caller's
            // transaction. A later failure in the posting therefore rolls the stock changes back
            // too.
            if (Stock.StockID != 0 && Bin.BinID != 0)
            {
                cStockLevel Sl = new cStockLevel(this.connectBroker);
                Sl.Bin = Bin;
                Sl.StockID = Stock.StockID;
                Sl.Refresh(m_objConnection.ConnectionObject, m_objTransaction);
                SaveStockTransactions(oleConnection, oleTransaction, Sl, Quantity, true, TransDate, Reference, nBatchRef.ToString(), sType, nPeriodID);
                AdjustStockLevels(oleConnection, oleTransaction, Sl, Quantity, true, TransDate, Reference, nBatchRef.ToString(), sType);
                if (bAdjStockTO)
                    AdjustStockTurnover(oleConnection, oleTransaction, Sl, Quantity, Amount);
            }
        }

        private void SaveStockTransactions(System.Data.OleDb.OleDbConnection oleConnection, System.Data.OleDb.OleDbTransaction oleTransaction, cStockLevel StockLevel, double Quantity, bool Shipping, DateTime TransDate, String Reference, String BatchRef, String sType, int nPeriodID)
        {
            // Creates the same record as the broker overload, on the given connection and
            // transaction.
            if (Shipping)
            {
                stockTrans objStkTrans = new stockTrans(oleConnection, oleTransaction, TransDate, Reference, StockLevel.Bin.BinID, StockLevel.StockID, StockLevel.Code, StockLevel.Description, BatchRef, sType, Quantity, nPeriodID);
            }
            else
            {
                stockTrans objStkTrans = new stockTrans(oleConnection, oleTransaction, TransDate, Reference, StockLevel.Bin.BinID, StockLevel.StockID, StockLevel.Code, StockLevel.Description, BatchRef, sType, Quantity, nPeriodID);
            }
        }

        private void AdjustStockLevels(System.Data.OleDb.OleDbConnection oleConnection, System.Data.OleDb.OleDbTransaction oleTransaction, cStockLevel StockLevel, double Quantity, bool Shipping, DateTime TransDate, String Reference, String BatchRef, String sType)
        {
            // Uses the same level arithmetic as the broker overload, but the save joins the given
            // transaction.
            if (StockLevel != null)
            {
                if (Shipping)
                {
                    stockAudit objStkAudit = new stockAudit(oleConnection, oleTransaction, TransDate, Reference, StockLevel.Bin.Description, StockLevel.Code, StockLevel.Description, BatchRef, sType, Quantity);
                    StockLevel.CurrentLevel -= Quantity;
                }
                else
                {
                    stockAudit objStkAudit = new stockAudit(oleConnection, oleTransaction, TransDate, Reference, StockLevel.Bin.Description, StockLevel.Code, StockLevel.Description, BatchRef, sType, Quantity);
                    StockLevel.CurrentLevel += Quantity;
                }

                StockLevel.Save(oleConnection, oleTransaction);
            }
        }

        private void AdjustStockTurnover(System.Data.OleDb.OleDbConnection oleConnection, System.Data.OleDb.OleDbTransaction oleTransaction, cStockLevel StockLevel, double Quantity, double Amount)
        {
            // Updates the same three pairs of turnover counters, saved within the given
            // transaction.
            if (StockLevel != null)
            {
                StockLevel.QtyAT += Quantity;
                StockLevel.QtyTP += Quantity;
                StockLevel.QtyTY += Quantity;
                StockLevel.ToAT += Amount;
                StockLevel.ToTP += Amount;
                StockLevel.ToTY += Amount;
                StockLevel.Save(oleConnection, oleTransaction);
            }
        }

        #endregion

        #region Stock Control
        
        /// <summary>
        /// Runs the qryUpdateBatchSetVatPaidByInvoiceID stored query through the broker with batch
        /// ref, reference, invoice ID and VAT ledger. OleDb binds parameters by position, so the
        /// order of the Add calls must match the query. Errors are queued and not rethrown, so
        /// callers get no signal of failure.
        /// </summary>
        private void PostVatPaid(int InvoiceID, String BatchRef, String Reference, VatLedger VATLedger)
        {
            try
            {
                OleDbCommand objCmd = new OleDbCommand();
                objCmd.CommandText = "qryUpdateBatchSetVatPaidByInvoiceID";
                objCmd.CommandType = System.Data.CommandType.StoredProcedure;
                objCmd.Parameters.Add("psBatchRef", BatchRef);
                objCmd.Parameters.Add("psReference", Reference);
                objCmd.Parameters.Add("pnInvoice", InvoiceID);
                objCmd.Parameters.Add("pnVATLedger", VATLedger);
                dataLayer.ExecuteOLEReader(connectBroker, objCmd);
            }
            catch (Exception ex)
            {
                ex.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Financials.BusinessLogice.appEngine.PostVatPaid()";
                this.exQueue.Add(ex);
            }
        }

        /// <summary>
        /// Transaction-bound form: the command joins the caller's connection and transaction. After
        /// queuing an error it rethrows, so PostServiceInvoice's catch block rolls the whole
        /// posting back.
        /// </summary>
        private void PostVatPaid(OleDbConnection oleConnection, OleDbTransaction oleTransaction, int InvoiceID, String BatchRef, String Reference, VatLedger VATLedger)
        {
            try
            {
                OleDbCommand objCmd = new OleDbCommand();
                objCmd.Connection = oleConnection;
                objCmd.Transaction = oleTransaction;
                objCmd.CommandText = "qryUpdateBatchSetVatPaidByInvoiceID";
                objCmd.CommandType = System.Data.CommandType.StoredProcedure;
                objCmd.Parameters.Add("psBatchRef", BatchRef);
                objCmd.Parameters.Add("psReference", Reference);
                objCmd.Parameters.Add("pnInvoice", InvoiceID);
                objCmd.Parameters.Add("pnVATLedger", VATLedger);
                dataLayer.ExecuteOLEReader(objCmd);
            }
            catch (Exception ex)
            {
                ex.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Financials.BusinessLogice.appEngine.PostVatPaid()";
                this.exQueue.Add(ex);
                throw ex;
            }
        }

        #endregion

        #region Transaction Manager
        
        /// <summary>
        /// Builds a new, unsaved purchase invoice: opening-balances type in OpeningBalancesMode,
        /// purchase day book otherwise, with the requested subtype. Errors are queued and the
        /// object is still returned.
        /// </summary>
        public cPurchaseInvoice RaisePurchaseInvoice(InvoiceSubType invoiceSubType)
        {
            cPurchaseInvoice objInvoice = new cPurchaseInvoice(this.connectBroker, new ExceptionEnqueued(this.ObjectErrorEnqueued));

            try
            {
                if (this.OpeningBalancesMode)
                    objInvoice.Type = (int)InvoiceType.itPurchaseOpeningBalances;
                else
                    objInvoice.Type = (int)InvoiceType.itPurchaseDayBook;

                objInvoice.SubType = (int)invoiceSubType;
            }
            catch (Exception ex)
            {
                ex.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Financials.BusinessLogice.appEngine.RaisePurchaseInvoice()";
                this.exQueue.Add(ex);
            }

            return objInvoice;
        }

        public cPurchaseInvoice RaisePurchaseCreditNote()
        {
            // Always builds a purchase day book credit note; OpeningBalancesMode is not consulted
            // here.
            cPurchaseInvoice objCreditNote = new cPurchaseInvoice(this.connectBroker, new ExceptionEnqueued(this.ObjectErrorEnqueued));

            try
            {
                objCreditNote.Type = (int)InvoiceType.itPurchaseDayBook;
                objCreditNote.SubType = (int)InvoiceSubType.istCreditNote;
            }
            catch (Exception ex)
            {
                ex.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Financials.BusinessLogice.appEngine.RaisePurchaseCreditNote()";
                this.exQueue.Add(ex);
            }
            return objCreditNote;
        }

        public cSalesInvoice RaiseManualInvoice(InvoiceSubType invoiceSubType)
        {
            // Sales counterpart of RaisePurchaseInvoice: it sets the subtype first, then picks the
            // opening-balances or sales day book type by OpeningBalancesMode. Errors are queued
            // and the object is still returned.
            cSalesInvoice objInvoice = new cSalesInvoice(this.connectBroker, new ExceptionEnqueued(this.ObjectErrorEnqueued));

            try
            {
                objInvoice.SubType = (int)invoiceSubType;
                if (OpeningBalancesMode)
                    objInvoice.Type = (int)InvoiceType.itOpeningBalances;
                else
                    objInvoice.Type = (int)InvoiceType.itSalesDayBook;
            }
            catch (Exception ex)
            {
                ex.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Financials.BusinessLogice.appEngine.RaiseManualInvoice()";
                this.exQueue.Add(ex);
            }
            return objInvoice;
        }

        #endregion
    }
}
