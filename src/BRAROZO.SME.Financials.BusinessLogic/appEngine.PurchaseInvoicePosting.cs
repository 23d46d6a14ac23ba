/*
 * Posts a purchase invoice as one database transaction. It resolves the posting period and groups
 * the invoice lines by nominal account. It then writes one expense ledger entry per account plus
 * VAT and creditor control entries, updates the supplier's balances, saves the invoice, records
 * VAT-paid and reverse-charge VAT data, and writes one audit trail row per line. SetPeriodID
 * decides whether the transaction date may be posted given the ledger's current period, and
 * UpdateVATonEUPurchases runs a stored procedure for non-GB suppliers. The connection and
 * transaction fields are shared state that the main method sets up and clears in its finally
 * block; the remaining overloads only fill in a batch number or a default argument.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Collections;
using System.Windows.Forms;

using BRAROZO.Core.DataAccess;

using Numbers = BRAROZO.SME.Functions.cNumbers;

using BRAROZO.SME.Codes;
using BRAROZO.SME.Licensing;
using BRAROZO.SME.Contact;
using BRAROZO.SME.ClientSynch;
using BRAROZO.SME.Invoice;
using BRAROZO.SME.Ledger;
using BRAROZO.SME.Period;
using BRAROZO.SME.Stock;
using BRAROZO.SME.Financials.Win.Events;

namespace BRAROZO.SME.Financials.BusinessLogic
{
    /// <summary>
    /// the requirements for the business class the connection broker to be used, a way to setup a new ado.net OLE DB connection and enlist a transaction at which point any updates to this object will be made transactional... a current transaction would be exposed as a property of this class to say pass into a function later on that is transactional... therefore not relying on properties of the class only that might be used by other instances of this code...
    /// </summary>
    public partial class appEngine
    {
        #region Private Methods

        /// <summary>
        /// This function post the a sales/purchase ledger entry..
        /// </summary>
        private int PostSingleLedgerEntry(OleDbConnection oleConnection, OleDbTransaction oleTransaction, int NominalID,
                      DateTime transDate, string ledgerRef, string batchRef, double baseAmount, int transNumber, TransactionType transType, string userRef, double convRate, int nPeriodID, cNarrative narrList, int VatCodeID)
        {
            // Forwards to the fuller overload with the extra boolean argument fixed at false,
            // inserted before the narrative list; the posting ID it returns is passed back
            // unchanged.
            int nPostingID = PostSingleLedgerEntry(oleConnection, oleTransaction, NominalID, transDate, ledgerRef, batchRef, baseAmount, transNumber, transType, userRef, convRate,
                                   nPeriodID, false, narrList, VatCodeID);
            return nPostingID;
        }

        private int PostSingleLedgerEntry(OleDbConnection oleConnection, OleDbTransaction oleTransaction, int NominalID,
                                                DateTime transDate, string ledgerRef, string batchRef, double baseAmount, int transNumber, TransactionType transType, string userRef, double convRate, int nPeriodID, int VatCodeID)
        {
            // Same forwarding as above for callers without a narrative list: false is inserted
            // before VatCodeID.
            int nPostingID = PostSingleLedgerEntry(oleConnection, oleTransaction, NominalID, transDate, ledgerRef, batchRef, baseAmount, transNumber, transType, userRef, convRate,
                                    nPeriodID, false, VatCodeID);
            return nPostingID;
        }

        /// <summary>
        /// Posts a purchase invoice to the ledgers.
        /// </summary>
        public int PostPurchaseInvoice(cPurchaseInvoice purchInvoice, bool TAFImport)
        {
            // The current purchase counter value becomes the batch number, so every ledger batch
            // reference is P followed by it; for example, counter 42 gives P42.
            int nBatchNumber = LookupCodes.Counters.PurchCount;
            return PostPurchaseInvoice(purchInvoice, nBatchNumber, TAFImport);
        }

        /// <summary>
        /// Posts a purchase invoice to the ledgers.
        /// </summary>
        public int PostPurchaseInvoice(cPurchaseInvoice purchInvoice, int nBatchNo, InvoiceSubType nOriginalSubType, bool TAFImport)
        {
            // Forwards to the three-argument overload, which does all the posting.
            return PostPurchaseInvoice(purchInvoice, nBatchNo, TAFImport);
        }

        /// <summary>
        /// Returns -1 when everything commits, (int)Errors.PeriodEndLocked when the transaction
        /// date cannot be posted, and 0 when any step throws; in that last case the exception is
        /// queued in exQueue rather than rethrown. The invoice object and its lines are changed in
        /// place (signs, nominal accounts, UserRef, TransactionNumber, PeriodID) whether or not the
        /// posting succeeds.
        /// </summary>
        public int PostPurchaseInvoice(cPurchaseInvoice purchInvoice, int nBatchNo, bool TAFImport)
        {
            // analysedCodes and analysedTotals are parallel lists: index i of the totals holds the
            // summed net for the account ID at index i of the codes.
            ArrayList analysedCodes = new ArrayList();
            ArrayList analysedTotals = new ArrayList();
            int i;
            int nCounter = 0;
            cTransactionLine trLine;
            cLedgerItem ledgerItem;
            Period.cPeriod cPeriod = null;
            cNote narrNote = new cNote();
            string narrative = "";
            BRAROZO.SME.Contact.cSupplier objSupplier;
            auditTrail atrail;
            Dates edtDates;
            cNominalAccount objNominalAccount;
            string TransactionDescription = "";
            int TransactionCode = 0;

            // Copied onto the invoice first because the VAT entry condition further down reads it
            // from the invoice.
            purchInvoice.CashAccounting = CashAccounting;

            // If this is a purchase refund, reverse the signs of the amounts.
            if (purchInvoice.SubType == (int)InvoiceSubType.PurchaseRefund)
            {
                // Done once on the totals here and per line in the first loop, so a refund's
                // ledger entries and supplier balance changes come out with the opposite sign; a
                // refund with net 100 is posted as net -100.
                purchInvoice.BaseVatTotal = -1 * purchInvoice.BaseVatTotal;
                purchInvoice.BaseInvoiceNet = -1 * purchInvoice.BaseInvoiceNet;
                purchInvoice.BaseInvoiceTotal = -1 * purchInvoice.BaseInvoiceTotal;
            }

            try
            {
                //Initialise the Ado.Net Connection and OleTransaction objects
                m_objTransaction = null;
                if (m_objConnection == null)
                {
                    // A connection is only fetched when none is set; the finally block clears the
                    // field, so a later call fetches one here again unless it is set beforehand.
                    m_objConnection = dataLayer.FindOpenConnection(ConnectionBroker, ref nCounter);                    
                    m_objConnection.Initialise();
                }

                // A transaction is begun only on an open connection; every later read and write in
                // this method is given this transaction so they commit or roll back together.
                if (m_objConnection.ConnectionObject.State == ConnectionState.Open)
                    m_objTransaction = m_objConnection.ConnectionObject.BeginTransaction();

                if (purchInvoice.Narrative.Count > 0)
                {
                    // Only the first narrative note becomes the text of every ledger entry; the
                    // other notes are used only by the audit trail loop.
                    narrNote = (cNote)purchInvoice.Narrative[0];
                    narrative = narrNote.Narrative;
                }

                cPeriod = new Period.cPeriod(ConnectionBroker, m_objConnection.ConnectionObject, m_objTransaction);
                // SetPeriodID loads the period for the transaction date into cPeriod, whose
                // PeriodId then goes on every ledger entry and on the invoice. A false result
                // means the date falls in a refused earlier or unknown period.
                if (SetPeriodID(m_objConnection.ConnectionObject, m_objTransaction, purchInvoice.TransDate, cPeriod, PeriodEndLedger.Purchase, TAFImport) == false)
                {
                    m_objTransaction.Rollback();
                    return (int)Errors.PeriodEndLocked;
                }


                // First pass: negates refund lines, resolves a missing account ID from the
                // analysis code, and records each distinct account ID in order of first
                // appearance. Lines with zero gross are skipped, so they neither flip sign nor add
                // an account.
                for (i = 0; i < purchInvoice.Lines.Count; i++)
                {
                    trLine = (cTransactionLine)purchInvoice.Lines[i];
                    if (trLine.BaseGross != 0)
                    {
                        if (purchInvoice.SubType == (int)InvoiceSubType.PurchaseRefund)
                        {
                            trLine.BaseNet = -1 * trLine.BaseNet;
                            trLine.BaseVat = -1 * trLine.BaseVat;
                            trLine.BaseGross = -1 * trLine.BaseGross;
                        }

                        if (trLine.NominalAccount.AccountID == 0)
                        {
                            trLine.NominalAccount = GetNominalAccount(trLine.NominalAccount.AnalysisCode);
                        }

                        if (analysedCodes.Contains(trLine.NominalAccount.AccountID) == false)
                        {
                            analysedCodes.Add(trLine.NominalAccount.AccountID);
                            analysedTotals.Add((double)0);
                        }
                    }
                }

                /// Only 2 loops per invoice = quadratic...
                for (i = 0; i < analysedCodes.Count; i++)
                {
                    for (int n = 0; n < purchInvoice.Lines.Count; n++)
                    {
                        trLine = (cTransactionLine)purchInvoice.Lines[n];
                        if (trLine.NominalAccount.AccountID == (int)analysedCodes[i])
                        {
                            // Sums the net of every line on this account. Example: lines A 50, B
                            // 30, A 20 give codes [A, B] and totals [70, 30].
                            analysedTotals[i] = (double)analysedTotals[i] + trLine.BaseNet;
                        }
                    }
                }

                // Incremented once per invoice, so every ledger entry written below shares this
                // transaction number; the counter is saved inside the same transaction just before
                // commit.
                objLookupCodes.Counters.LedgerTransNo += 1;
                // The invoice reference becomes the user reference carried by every ledger entry
                // and by the VAT-paid posting.
                purchInvoice.UserRef = purchInvoice.Reference;
                for (i = 0; i < analysedCodes.Count; i++)
                {
                    ledgerItem = new cLedgerItem(purchInvoice.ConnectionBroker, new ExceptionEnqueued(ObjectErrorEnqueued));
                    ledgerItem.PeriodID = cPeriod.PeriodId;
                    ledgerItem.NominalAccount.AccountID = (int)analysedCodes[i];
                    ledgerItem.TransDate = purchInvoice.TransDate;
                    ledgerItem.LedgerRef = "PDB";
                    ledgerItem.BatchRef = "P" + nBatchNo.ToString();
                    // Expense entries are negated net totals, while the creditor entry is positive
                    // gross. With totals [70, 30], net 100 and VAT 20, the entries are -70, -30,
                    // -20 and +120.
                    ledgerItem.BaseAmount = -1 * (double)analysedTotals[i];
                    ledgerItem.CurrencyCode = purchInvoice.CurrCode;
                    ledgerItem.ConversionRate = purchInvoice.ConvRate;
                    ledgerItem.TransactionNumber = int.Parse(objLookupCodes.Counters.LedgerTransNo.ToString());
                    ledgerItem.TransactionType = (int)TransactionType.Purchase;
                    ledgerItem.UserReference = purchInvoice.UserRef;
                    ledgerItem.AddNarrative("",narrative);
                    // A Save result of 0 counts as failure: the transaction is rolled back and the
                    // throw lands in the catch block, which returns 0.
                    if (ledgerItem.Save(m_objConnection.ConnectionObject, m_objTransaction) == 0)
                    {
                        m_objTransaction.Rollback();
                        throw (new System.Exception("The ledger entry failed to save"));
                    }
                }

                // A VAT entry is written when the invoice carries VAT, or for EC services under
                // non-cash accounting even when the VAT total is zero.
                if ((purchInvoice.BaseVatTotal != 0)
                    || (purchInvoice.IsECService && purchInvoice.CashAccounting == false))
                {
                    ledgerItem = new cLedgerItem(purchInvoice.ConnectionBroker, new ExceptionEnqueued(ObjectErrorEnqueued));
                    ledgerItem.PeriodID = cPeriod.PeriodId;
                    ledgerItem.NominalAccount.AccountID = controlAccounts.VatNominalAccount.AccountID;
                    ledgerItem.TransDate = purchInvoice.TransDate;
                    ledgerItem.LedgerRef = "PDB";
                    ledgerItem.BatchRef = "P" + nBatchNo.ToString();
                    // For EC services the VAT amount comes from the net and the rate of VAT code 1
                    // rather than from BaseVatTotal; with net 100 and rate 20 this entry is -20.
                    if (purchInvoice.IsECService)
                    {
                        // Need to add this stuff into the vat once for EC services...
                        cVATCode vatCode1 = this.GetVatCode(1);
                        if (vatCode1 != null)
                            ledgerItem.BaseAmount = -1 * (purchInvoice.BaseInvoiceNet * (vatCode1.Rate / 100f));
                        else
                            throw (new System.ApplicationException("Couldn't get VAT Code 1"));
                    }
                    else
                        ledgerItem.BaseAmount = -1 * purchInvoice.BaseVatTotal;

                    ledgerItem.TransactionNumber = int.Parse(objLookupCodes.Counters.LedgerTransNo.ToString());
                    ledgerItem.TransactionType = (int)TransactionType.Purchase;
                    ledgerItem.UserReference = purchInvoice.UserRef;
                    ledgerItem.CurrencyCode = purchInvoice.CurrCode;
                    ledgerItem.ConversionRate = purchInvoice.ConvRate;
                    ledgerItem.AddNarrative("",narrative);
                    if (ledgerItem.Save(m_objConnection.ConnectionObject, m_objTransaction) == 0)
                    {
                        m_objTransaction.Rollback();
                        throw (new System.Exception("The ledger entry failed to save"));
                    }
                    // The EC service path then writes the opposite entry, +20 in the example
                    // above, to the same VAT account, so the two entries cancel and that account's
                    // balance is unchanged.
                    if (purchInvoice.IsECService)
                    {
                        // Need to add this kak!
                        cVATCode vatCode1 = this.GetVatCode(1);
                        if (vatCode1 != null)
                        {
                            ledgerItem = new cLedgerItem(purchInvoice.ConnectionBroker, new ExceptionEnqueued(ObjectErrorEnqueued));
                            ledgerItem.PeriodID = cPeriod.PeriodId;
                            ledgerItem.NominalAccount.AccountID = controlAccounts.VatNominalAccount.AccountID;
                            ledgerItem.TransDate = purchInvoice.TransDate;
                            ledgerItem.LedgerRef = "PDB";
                            ledgerItem.BatchRef = "P" + nBatchNo.ToString();
                            ledgerItem.BaseAmount = purchInvoice.BaseInvoiceNet * (vatCode1.Rate / 100f);
                            ledgerItem.TransactionNumber = int.Parse(objLookupCodes.Counters.LedgerTransNo.ToString());
                            ledgerItem.TransactionType = (int)TransactionType.Purchase;
                            ledgerItem.UserReference = purchInvoice.UserRef;
                            ledgerItem.CurrencyCode = purchInvoice.CurrCode;
                            ledgerItem.ConversionRate = purchInvoice.ConvRate;
                            ledgerItem.AddNarrative("",narrative);
                            if (ledgerItem.Save(m_objConnection.ConnectionObject, m_objTransaction) == 0)
                            {
                                m_objTransaction.Rollback();
                                throw (new System.Exception("The ledger entry failed to save"));
                            }
                        }
                        else
                            throw (new System.ApplicationException("Couldn't get VAT Code 1"));
                    }
                }

                // The creditor control entry carries the gross and offsets the expense and VAT
                // entries written above.
                ledgerItem = new cLedgerItem(purchInvoice.ConnectionBroker, new ExceptionEnqueued(ObjectErrorEnqueued));
                ledgerItem.PeriodID = cPeriod.PeriodId;
                ledgerItem.NominalAccount.AccountID = controlAccounts.CreditorControlAccount.AccountID;
                ledgerItem.TransDate = purchInvoice.TransDate;
                ledgerItem.LedgerRef = "PDB";
                ledgerItem.BatchRef = "P" + nBatchNo.ToString();
                // Like the expense and VAT entries, the creditor amount is the base amount. For
                // example, net 100 and VAT 20 give 120.
                ledgerItem.BaseAmount = (purchInvoice.BaseInvoiceNet + purchInvoice.BaseVatTotal);
                ledgerItem.TransactionNumber = int.Parse(objLookupCodes.Counters.LedgerTransNo.ToString());
                ledgerItem.TransactionType = (int)TransactionType.Purchase;
                ledgerItem.UserReference = purchInvoice.UserRef;
                ledgerItem.CurrencyCode = purchInvoice.CurrCode;
                ledgerItem.ConversionRate = purchInvoice.ConvRate;
                ledgerItem.AddNarrative("",narrative);
                if (ledgerItem.Save(m_objConnection.ConnectionObject, m_objTransaction) == 0)
                {
                    m_objTransaction.Rollback();
                    throw (new System.Exception("The ledger entry failed to save"));
                }
                
                // The supplier is loaded inside the transaction so its balance update commits or
                // rolls back with the ledger entries.
                objSupplier = new BRAROZO.SME.Contact.cSupplier(purchInvoice.ConnectionBroker, m_objConnection.ConnectionObject, m_objTransaction, new ExceptionEnqueued(ObjectErrorEnqueued));
                objSupplier.MessageQueue.NewException += new ExceptionEnqueued(ObjectErrorEnqueued);
                objSupplier.ContactID = purchInvoice.Contact.ContactID;
                objSupplier.Refresh();

                BRAROZO.SME.Contact.cCustomer objCust = new BRAROZO.SME.Contact.cCustomer();
                // Gross times the conversion rate is passed along with an empty customer object;
                // net 100, VAT 20 and rate 1.5 give 180.
                this.UpdateBalanceForCorrectMonth(ref objCust, ref objSupplier, purchInvoice.TransDate, (purchInvoice.BaseInvoiceNet + purchInvoice.BaseVatTotal) * purchInvoice.ConvRate);


                // BalNow grows by the gross and the turnover fields by the net, both scaled by
                // ConvRate. With the same example, BalNow rises by 180 and ToYTD, ToAT and ToTM by
                // 150 each.
                objSupplier.BalNow += (purchInvoice.BaseInvoiceNet + purchInvoice.BaseVatTotal) * purchInvoice.ConvRate;
                objSupplier.ToYTD += purchInvoice.BaseInvoiceNet * purchInvoice.ConvRate;
                objSupplier.ToAT += purchInvoice.BaseInvoiceNet * purchInvoice.ConvRate;
                objSupplier.ToTM += purchInvoice.BaseInvoiceNet * purchInvoice.ConvRate;
                objSupplier.LastInvoiceDate = purchInvoice.TransDate;
                objSupplier.isNotUpdateContact = true;
                objSupplier.Save(m_objConnection.ConnectionObject, m_objTransaction);
                // Re-reads this supplier's master list entry within the transaction after its
                // save.
                SupplierMasterList.Items(objSupplier.ContactID).Refresh(m_objConnection.ConnectionObject, m_objTransaction);

                // The invoice is saved only after all ledger entries, carrying the shared
                // transaction number and the resolved period.
                purchInvoice.TransactionNumber = objLookupCodes.Counters.LedgerTransNo;
                purchInvoice.PeriodID = cPeriod.PeriodId;
                purchInvoice.Save(m_objConnection.ConnectionObject, m_objTransaction);

                // PostVatPaid runs only under standard VAT accounting and is given the saved
                // invoice's ID. EC services go to the ECSVat ledger and the rest to PurchasesVat.
                if (standardVatAccounting)
                {
                    if (purchInvoice.IsECService == true)
                        PostVatPaid(m_objConnection.ConnectionObject, m_objTransaction, purchInvoice.InvoiceID, "P" + nBatchNo.ToString(), purchInvoice.UserRef, VatLedger.ECSVat);
                    else
                        PostVatPaid(m_objConnection.ConnectionObject, m_objTransaction, purchInvoice.InvoiceID, "P" + nBatchNo.ToString(), purchInvoice.UserRef, VatLedger.PurchasesVat);
                }

                // Update ECVAT field on non-UK EC purchases
                if ((objSupplier.EECCode.Code != "GB") && (purchInvoice.IsECService == false))
                    UpdateVATonEUPurchases(m_objConnection.ConnectionObject, m_objTransaction, purchInvoice.InvoiceID, GetVatCode(1).Rate, GetVatCode(8).Code, (int)VatLedger.PurchasesVat);

                TransactionDescription = TransactionType.Purchase.ToString();
                TransactionCode = 3;

                objNominalAccount = new cNominalAccount(connectBroker);
                cTransactionLine trLines = new cTransactionLine();
                cNote notes = new cNote();
                edtDates = new Dates();

                // ledgerItem is still the creditor entry here, so each audit row takes its batch
                // reference and transaction date.
                int p = 0;
                if (ledgerItem.NominalAccount != null)
                    objNominalAccount = GetNominalAccount(ledgerItem.NominalAccount.AccountID);
                // Narrative notes are paired with lines by index; when there are fewer notes than
                // lines, the last note assigned, or an empty one, is reused for the remaining
                // lines.
                for (; p < purchInvoice.Lines.Count; p++)
                {
                    if (purchInvoice.Narrative != null)
                        if (p < purchInvoice.Narrative.Count)
                            notes = (cNote)purchInvoice.Narrative[p];
                    trLines = (cTransactionLine)purchInvoice.Lines[p];
                    // Lines with both net and VAT at zero get no audit row; line amounts are
                    // scaled by each line's own ConvRate.
                    if (trLines.BaseNet != 0 || trLines.BaseVat != 0)
                    {
                        if (trLines.NominalAccount.AnalysisCode == "")
                            trLines.NominalAccount = GetNominalAccount(trLines.NominalAccount.AccountID);
                        atrail = new auditTrail(m_objConnection.ConnectionObject, m_objTransaction, ledgerItem.BatchRef, TransactionCode, purchInvoice.Contact.Code,
                                                            ledgerItem.TransDate, trLines.NominalAccount.AnalysisCode, notes.Narrative, purchInvoice.Reference, trLines.VATCode.Code, trLines.BaseNet * trLines.ConvRate,
                                                            trLines.BaseVat * trLines.ConvRate, 0, 0);
                    }
                }

                // The counter incremented above is saved in the same transaction before commit, so
                // a rollback also discards the stored increment.
                objLookupCodes.Counters.Save(m_objConnection.ConnectionObject, m_objTransaction);
                m_objTransaction.Commit();
                return -1;
            }
            catch (System.Exception ex)
            {
                ex.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Financials.BusinessLogice.appEngine.PostPurchaseInvoice()";
                exQueue.Add(ex);
                // An OleDbTransaction's Connection is null after Commit or Rollback, so this check
                // skips a second rollback when a failed save has already rolled back before
                // throwing.
                if (m_objTransaction != null && m_objTransaction.Connection != null)
                    m_objTransaction.Rollback();
                return 0;
            }
            finally
            {
                // Cleared on every exit path, including the early period-lock return.
                m_objTransaction = null;
                m_objConnection = null;
            }

        }

        // called to confirm that reverse charge vat has been paid on non-UK EC purchases
        private void UpdateVATonEUPurchases(OleDbConnection oleConnection, OleDbTransaction oleTransaction, int InvoiceID, double Rate,
                                                string ECVATCode, int VatLedger)
        {
            // Defaults bUCPosting to false, so the VAT-paid flag follows StandardVatAccounting.
            UpdateVATonEUPurchases(oleConnection, oleTransaction, InvoiceID, Rate, ECVATCode, VatLedger, false);
        }

        // called to confirm that reverse charge vat has been paid on non-UK EC purchases
        private void UpdateVATonEUPurchases(OleDbConnection oleConnection, OleDbTransaction oleTransaction, int InvoiceID, double Rate,
                                                string ECVATCode, int VatLedger, bool bUCPosting)
        {
            try
            {
                OleDbCommand oleCommand = new OleDbCommand("qryUpdateVATonEUPurchases", oleConnection, oleTransaction);
                oleCommand.CommandType = CommandType.StoredProcedure;

                // The rate is passed as a fraction, so 20 becomes 0.2.
                oleCommand.Parameters.Add("pdblRate", Rate / 100f);

                // For normal postings the flag follows standard VAT accounting; when bUCPosting is
                // set it follows cash accounting instead.
                bool bUpdateVatPaid = false;
                if (!bUCPosting)
                {
                    if (StandardVatAccounting)
                    {
                        bUpdateVatPaid = true;
                    }
                }
                else
                {
                    if (CashAccounting)
                    {
                        bUpdateVatPaid = true;
                    }
                }

                // OleDb binds stored procedure parameters by position, not by name, so these Add
                // calls must stay in the order the query expects.
                oleCommand.Parameters.Add("pbUpdateVATPaid", bUpdateVatPaid);
                oleCommand.Parameters.Add("pnInvoiceID", InvoiceID);
                oleCommand.Parameters.Add("pnECVATCode", ECVATCode);
                oleCommand.Parameters.Add("pnVatLedger", VatLedger);

                dataLayer.ExecuteOLEReader(oleCommand);
            }
            catch (System.Exception ex)
            {
                // The exception is queued and rethrown. When called from PostPurchaseInvoice, the
                // outer catch queues it again and rolls back the whole posting.
                ex.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Financials.BusinessLogice.appEngine.PostVatPaid()";
                exQueue.Add(ex);
                throw (ex);
            }
            finally
            {
            }
        }

        /// <summary>
        /// Called to resolve the correct period ID of a transaction and allows for a future proof GFIC
        /// e.g. allows for transactions to be posted to the next years financial period if the gfic occurs in a
        /// posting period close to the end of the year
        /// </summary>
        private bool SetPeriodID(DateTime pdtTransDate, Period.cPeriod Period, PeriodEndLedger Ledger, bool TAFImport)
        {
            // Passes no connection or transaction to the period objects.
            return SetPeriodID(null, null, pdtTransDate, Period, Ledger, TAFImport);
        }

        /// <summary>
        /// Called to resolve the correct period ID of a transaction and allows for a future proof GFIC
        /// e.g. allows for transactions to be posted to the next years financial period if the gfic occurs in a
        /// posting period close to the end of the year
        /// </summary>
        private bool SetPeriodID(OleDbConnection oleConnection, OleDbTransaction oleTransaction, DateTime pdtTransDate, Period.cPeriod Period, PeriodEndLedger Ledger, bool TAFImport)
        {
            int nCurrPeriodID = 0;
            cPeriod FirstPeriod = new cPeriod(ConnectionBroker, oleConnection, oleTransaction);
            cPeriod YearEndPeriod = new cPeriod(ConnectionBroker, oleConnection, oleTransaction);

            // Period 1 supplies the earliest start date, and the year-end period supplies the last
            // end date used in the checks below.
            FirstPeriod.GetPeriod(1);
            YearEndPeriod.GetPeriod(YearEndPeriod.GetYearEndPeriodID());
            // Selects the current period of the requested ledger; any other ledger value leaves it
            // at 0.
            switch (Ledger)
            {
                case PeriodEndLedger.Sales:
                    nCurrPeriodID = this.CurrentSalesPeriodID;
                    break;
                case PeriodEndLedger.Purchase:
                    nCurrPeriodID = this.CurrentPurchasePeriodID;
                    break;
                case PeriodEndLedger.Nominal:
                    nCurrPeriodID = this.CurrentNominalPeriodID;
                    break;
                case PeriodEndLedger.Stock:
                    nCurrPeriodID = this.CurrentStockPeriodID;
                    break;

            }

            // Loads the period containing the date into the caller's object, which is how the
            // caller receives the resolved PeriodId.
            Period.GetPeriod(pdtTransDate);

            if (!Period.NotValidPeriod)
            {

                // The date is refused when its period is before the ledger's current one and
                // either precedes the start of period 1 or has a nonzero ID. It is also refused
                // when there is no current period and the date is not after the year end. Example:
                // with current period 5, a date in period 3 is refused.
                if (((Period.PeriodId < nCurrPeriodID) && (pdtTransDate < FirstPeriod.PeriodStartDate))
                    || ((Period.PeriodId < nCurrPeriodID) && (Period.PeriodId != 0)) || ((nCurrPeriodID == 0) && (pdtTransDate <= YearEndPeriod.PeriodEndDate)))
                {
                    // A TAF import is not refused but moved into the ledger's current period, so
                    // in the example above it posts to period 5.
                    if (TAFImport == true)
                    {
                        Period.PeriodId = nCurrPeriodID;
                        Period.Refresh();
                        return true;
                    }
                    else
                        return false;
                }
                else
                    return true;
            }
            else
            {
                // When no period contains the date, dates on or before the year end are refused
                // and later dates are allowed.
                if (pdtTransDate <= YearEndPeriod.GetPeriodEndDate(YearEndPeriod.GetYearEndPeriodID()))
                    return false;
                else
                    return true;
            }
        }


        public int PostManualSalesInvoice(cSalesInvoice salesInvoice, bool TAFImport)
        {
            // Same pattern as PostPurchaseInvoice: the sales counter supplies the batch number.
            int nBatchNumber = LookupCodes.Counters.SalesCount;
            return PostManualSalesInvoice(salesInvoice, nBatchNumber, TAFImport);
        }

        #endregion
    }
}
