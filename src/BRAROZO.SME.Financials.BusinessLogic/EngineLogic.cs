/*
 * Provides lookup, posting and helper routines for part of the engine class, plus three small
 * support classes. The lookups search the cached code lists held by cLookupCodes, or lists loaded
 * fresh from the database, using trimmed, case-insensitive matching; a miss gives null or an empty
 * object. The two bank reconciliation adjustment methods each open a connection and a database
 * transaction and check the period. They then take numbers from the shared counters, post
 * balancing ledger, VAT and cash-accounting entries, update balances, write VAT and audit records
 * and commit. InitializeConnectionAndTransaction opens the shared transaction that
 * IsUnallocatedCashPresent later commits or rolls back. cBatchPayment and cBatchRemittance pair
 * items with invoices by index across two parallel lists.
 */
using System;
using System.Collections;
using System.Data;
using System.Data.OleDb;
using System.Windows.Forms;
using System.Xml;
using System.Xml.XPath;

// SME References
using BRAROZO.Core.DataAccess;
using BRAROZO.SME.Codes;
using BRAROZO.SME.Contact;
using BRAROZO.SME.ClientSynch;
using BRAROZO.SME.Financials.Win.Events;
using BRAROZO.SME.Functions;
using BRAROZO.SME.Invoice;
using BRAROZO.SME.Ledger;
using BRAROZO.SME.Licensing;
using BRAROZO.SME.Period;
using BRAROZO.SME.Stock;


namespace BRAROZO.SME.Financials.BusinessLogic
{
    public partial class appEngine
    {

        #region Public Methods for public use in engine

        /// <summary>
        /// Linear search of the cached discount list. Both the stored code and the argument are
        /// trimmed and upper-cased, so " abc" matches "ABC". Returns null when nothing matches,
        /// unlike the nominal-group and defaults lookups, which return a new empty object.
        /// </summary>
        public cPSDisc GetDiscountCode(string DiscountCode)
        {
            bool Found = false;
            int SearchIndex = 0;
            while ((!Found) && (SearchIndex < objLookupCodes.DiscountCodes.Count))
            {
                // The break leaves SearchIndex on the matching entry, which the return below
                // reads.
                if (((cPSDisc)objLookupCodes.DiscountCodes[SearchIndex]).Code.Trim().ToUpper() == DiscountCode.Trim().ToUpper()) { Found = true; break; }
                else
                    SearchIndex++;
            }

            if (!Found)
                return null;
            else
                return (cPSDisc)objLookupCodes.DiscountCodes[SearchIndex];
        }

        /// <summary>
        /// Same trimmed, upper-cased scan, here over the cached nominal groups. A miss yields a
        /// fresh cNominalGroups rather than null, so callers cannot test for null to detect a miss.
        /// </summary>
        public cNominalGroups GetNominalGroup(string GroupCode)
        {
            bool Found = false;
            int SearchIndex = 0;
            while ((!Found) && (SearchIndex < objLookupCodes.NominalGroups.Count))
            {
                if (((cNominalGroups)objLookupCodes.NominalGroups[SearchIndex]).Group.Trim().ToUpper() == GroupCode.Trim().ToUpper()) { Found = true; break; }
                else
                    SearchIndex++;
            }

            if (!Found)
            {
                return new cNominalGroups();
            }
            else
                return (cNominalGroups)objLookupCodes.NominalGroups[SearchIndex];
        }

        /// <summary>
        /// Unlike the two lookups above, this does not use the cache. Each call builds a new
        /// sub-group list, populates it from the database for the given Group, and then scans it
        /// with the same trimmed, upper-cased comparison. A miss returns a new empty
        /// cNominalSubGroups.
        /// </summary>
        public cNominalSubGroups GetNominalSubGroup(string Group, string SubGroupCode)
        {

            cNominalSubGroupsList subGroupList = new cNominalSubGroupsList();
            subGroupList.Populate(this.connectBroker, Group);
            bool Found = false;
            int SearchIndex = 0;
            while ((!Found) && (SearchIndex < subGroupList.Count))
            {
                if (((cNominalSubGroups)subGroupList[SearchIndex]).SubGroup.Trim().ToUpper() == SubGroupCode.Trim().ToUpper()) { Found = true; break; }
                else
                    SearchIndex++;
            }

            if (!Found)
            {
                return new cNominalSubGroups();
            }
            else
                return (cNominalSubGroups)subGroupList[SearchIndex];
        }


        /// <summary>
        /// Runs the stored procedure qrySelectMaxNominalSet against the given connection string and
        /// reads only the MaxNominalSet column of the first row. Returns 0 when the reader is null,
        /// when there is no row, or when the value is DBNull.
        /// </summary>
        public int GetMaxNominalSet(string ConnectionString)
        {
            OleDbDataReader objQryMaxNominalSet;
            OleDbCommand CommandClass = new OleDbCommand();

            CommandClass.CommandType = CommandType.StoredProcedure;
            int maxNominalSet = 0;

            CommandClass.CommandText = "qrySelectMaxNominalSet";
            objQryMaxNominalSet = dataLayer.ExecuteOLEReader(ConnectionString, CommandClass);
            if (objQryMaxNominalSet != null)
            {
                if (objQryMaxNominalSet.Read())
                {
                    // The value is converted through its string form with Int32.Parse.
                    if (objQryMaxNominalSet["MaxNominalSet"] != System.DBNull.Value)
                        maxNominalSet = Int32.Parse(objQryMaxNominalSet["MaxNominalSet"].ToString());
                }

                // Closes the reader after the single row has been read.
                if (objQryMaxNominalSet != null && !objQryMaxNominalSet.IsClosed)
                    objQryMaxNominalSet.Close();
            }
            return maxNominalSet;
        }

        /// <summary>
        /// Loads every purchase and sales invoice, then looks one up by contact, net amount and
        /// date through each list's three-key indexer. The purchase list is tried first. The sales
        /// list is consulted only when the purchase lookup yields null, so a purchase match wins
        /// when both exist.
        /// </summary>
        public cTransaction GetInvoice(int ContactID, double BaseInvoiceNet, DateTime TransDate)
        {

            cTransaction invoice = null;
            cPurchaseInvoiceList invoicePurchase = new cPurchaseInvoiceList();
            cSalesInvoiceList invoiceSales = new cSalesInvoiceList();

            invoicePurchase.Populate(connectBroker);
            invoiceSales.Populate(connectBroker);

            cPurchaseInvoice objInvoicePurchase = invoicePurchase[ContactID, BaseInvoiceNet, TransDate];
            invoice = objInvoicePurchase;
            if (objInvoicePurchase == null)
                invoice = invoiceSales[ContactID, BaseInvoiceNet, TransDate];

            return invoice;
        }

        /// <summary>
        /// Scans the engine's Defaults collection in order for an entry whose Type and SubType both
        /// equal the enum values cast to int. The first match wins, and a miss returns a new empty
        /// cDefaults.
        /// </summary>
        public cDefaults GetDefault(DefaultsType type, DefaultsSubType subType)
        {

            bool Found = false;
            int SearchIndex = 0;


            while ((!Found) && (SearchIndex < Defaults.Count))
            {
                if ((((cDefaults)Defaults[SearchIndex]).Type == (int)type) && (((cDefaults)Defaults[SearchIndex]).SubType == (int)subType))
                { Found = true; break; }
                else
                    SearchIndex++;
            }
            if (Found == false)
            {
                return new cDefaults();
            }
            else
                return (cDefaults)Defaults[SearchIndex];

        }

        #region ---- Bank Payment

        #region ---- Adjustments ONLY

        /// <summary>
        /// Posts a bank reconciliation receipt inside one database transaction. Returns -1 on
        /// completion, 1 after rolling back on any caught exception, and Errors.PeriodEndLocked
        /// when the date's period is locked. Example: dBaseAmount 100, dConvRate 1.2 and a VAT rate
        /// of 20 give a gross of 120 and VAT of 20. The payment account then takes -120, the sales
        /// account 100 and the VAT control account 20, which sum to zero.
        /// </summary>
        public int BankReconciliationAdjustmentReceipt(cBankAccount bankAccount, string sConnection, cNominalAccount salesAccount, cVATCode codeVAT,
            cBankAccount paymentAccount, DateTime dtTransDate, string sLedgerRef, string sBatchRef, double dBaseAmount, string sUserRef,
            double dConvRate, string sNarrative)
        {
            int returnValue;
            Connection newConnection;
            OleDbTransaction newTransaction = null;
            int x, ledgerTransNo, postRef;
            double vatAmount = 0.00;
            cBank bank = null;
            cPeriod period = null;
            double grossBaseValueConv = 0.0;

            cNarrative arrNarratives = new cNarrative();
            cNote narrative = new cNote();

            x = 0;

            try
            {
                // x is passed by ref to FindOpenConnection; its value afterwards is not read here.
                newConnection = dataLayer.FindOpenConnection(this.ConnectionBroker, ref x);
                newConnection.Initialise();
                // The transaction is begun only when the connection reports Open. Every later save
                // and post receives this transaction, so they commit or roll back together.
                if (newConnection.ConnectionObject.State == ConnectionState.Open)
                    newTransaction = newConnection.ConnectionObject.BeginTransaction();
                bank = new cBank(newConnection.ConnectionObject, newTransaction);
                period = new cPeriod(this.ConnectionBroker, newConnection.ConnectionObject, newTransaction);

                // The period check runs before anything is posted, so no entry lands in a locked
                // period. On failure the transaction is rolled back before returning.
                if (!SetPeriodID(newConnection.ConnectionObject, newTransaction, dtTransDate, period, PeriodEndLedger.GeneralLedger, false))
                {
                    newTransaction.Rollback();
                    newTransaction = null;
                    newConnection = null;
                    return (int)Errors.PeriodEndLocked;

                }

                // LedgerTransNo is incremented before use, so this posting gets the next number.
                // Every ledger entry below shares it.
                objLookupCodes.Counters.LedgerTransNo += 1;
                ledgerTransNo = objLookupCodes.Counters.LedgerTransNo;
                // BankCount is read here but incremented and saved only later, inside the VAT
                // block. The batch reference is the caller's prefix with this count appended: for
                // example, "BR" and 42 give "BR42".
                postRef = objLookupCodes.Counters.BankCount;

                sBatchRef = sBatchRef + postRef.ToString();


                // base amount * conv rate to get the value in conveted specifed currency
                grossBaseValueConv = dBaseAmount * dConvRate;

                // VAT is extracted from a VAT-inclusive gross as gross / (100 + rate) * rate,
                // rounded to 2 places. With a gross of 120 and a rate of 20 this is 120 / 120 * 20
                // = 20.
                if (codeVAT != null)
                    vatAmount = System.Math.Round((grossBaseValueConv / (100 + codeVAT.Rate)) * codeVAT.Rate, 2);

                // The same single-item narrative list is attached to every ledger entry of this
                // posting.
                narrative.Narrative = sNarrative;
                arrNarratives.Add(narrative);

                // vatCode stays 0 when the code text is empty; otherwise the text must parse as an
                // integer.
                int vatCode = 0;
                if (codeVAT.Code != "")
                    vatCode = int.Parse(codeVAT.Code);

                // Bank side: the payment account's nominal gets the negated gross, and the sales
                // account below gets the gross less VAT.
                returnValue = PostSingleLedgerEntry(newConnection.ConnectionObject, newTransaction, paymentAccount.NominalAccount.AccountID,
                                                    dtTransDate, sLedgerRef, sBatchRef, -1.0 * grossBaseValueConv, ledgerTransNo,
                                                    TransactionType.BankAdjustmentReceipt, sUserRef, dConvRate, period.PeriodId, arrNarratives,
                                                    vatCode);
                
                // sales account (LESS VAT)


                returnValue = PostSingleLedgerEntry(newConnection.ConnectionObject, newTransaction, salesAccount.AccountID,
                                                    dtTransDate, sLedgerRef, sBatchRef, grossBaseValueConv - vatAmount, ledgerTransNo,
                                                    TransactionType.BankAdjustmentReceipt, sUserRef, dConvRate, period.PeriodId, arrNarratives,
                                                    vatCode);

                // Both the payment account balance and, when it has a contact, the bank record's
                // BalNow rise by the full gross, VAT included.
                paymentAccount.CurrentBalance += grossBaseValueConv;
                paymentAccount.Save(newConnection.ConnectionObject, newTransaction);

                if (paymentAccount.ContactID != 0) // we aren't going to use a bank account then!!!
                {
                    bank.ContactID = paymentAccount.ContactID;
                    // Refresh loads the record for the contact id just set, so BalNow is current
                    // before it is incremented.
                    bank.Refresh();
                    bank.BalNow += grossBaseValueConv;
                    bank.Save(newConnection.ConnectionObject, newTransaction);
                }

                // Add entry of VAT to VatTrans table
                if (codeVAT != null)
                {
                    // The VAT row is created from the connection string but saved on the open
                    // connection and transaction, like the other records here.
                    cVatTrans vatTransno = new cVatTrans(sConnection, ObjectErrorEnqueued);
                    // InvoiceID is set to the ledger transaction number, linking this VAT row to
                    // the ledger entries posted above.
                    vatTransno.InvoiceID = ledgerTransNo;
                    vatTransno.InvoiceLine = 0;
                    vatTransno.TransDate = dtTransDate;
                    vatTransno.BatchRef = sBatchRef;
                    vatTransno.InvNet = grossBaseValueConv - vatAmount;
                    vatTransno.InvVAT = vatAmount;
                    // The paid amounts equal the invoiced ones, so the row carries no outstanding
                    // balance.
                    vatTransno.NetPaid = vatTransno.InvNet;
                    vatTransno.VATPaid = vatTransno.InvVAT;
                    vatTransno.VatLedger = (int)VatLedger.BankReceipt; // 5 is BRPayment, another way to distinguish which are bank invoices and which are sales/puchase invoices
                    // Preiod ID will be put in automatically
                    vatTransno.VATCode.Code = codeVAT.Code;
                    vatTransno.Save(newConnection.ConnectionObject, newTransaction);

                    // Find what the vat control account is
                    returnValue = PostSingleLedgerEntry(newConnection.ConnectionObject, newTransaction, controlAccounts.VatNominalAccount.AccountID,
                                                         dtTransDate, sLedgerRef, sBatchRef, vatAmount, ledgerTransNo,
                                                         TransactionType.BankAdjustmentReceipt, sUserRef, dConvRate, period.PeriodId, arrNarratives,
                                                         vatCode);

                    // Under cash accounting, CASVAT and its contra account receive equal and
                    // opposite amounts, so the ledger stays balanced. For example, VAT of 20 gives
                    // +20 and -20.
                    if (this.CashAccounting )
                    {
                        returnValue = PostSingleLedgerEntry(newConnection.ConnectionObject, newTransaction, controlAccounts.CASVAT.AccountID,
                                                             dtTransDate, sLedgerRef, sBatchRef, vatAmount, ledgerTransNo,
                                                            TransactionType.BankAdjustmentReceipt, sUserRef, dConvRate, period.PeriodId, arrNarratives,
                                                            vatCode);

                        returnValue = PostSingleLedgerEntry(newConnection.ConnectionObject, newTransaction, controlAccounts.CASVATContra.AccountID,
                                                             dtTransDate, sLedgerRef, sBatchRef, -vatAmount, ledgerTransNo,
                                                            TransactionType.BankAdjustmentReceipt, sUserRef, dConvRate, period.PeriodId, arrNarratives,
                                                            vatCode);
                    }

                    // Incrementing and saving the counters here means the next bank posting
                    // appends the next number to its batch reference.
                    objLookupCodes.Counters.BankCount += 1;
                    objLookupCodes.Counters.Save(newConnection.ConnectionObject, newTransaction);

                    string sDescription = "";
                    int nEvent = 0;

                    sDescription = TransactionType.BankAdjustmentReceipt.ToString();
                    nEvent = (int)TransactionType.BankAdjustmentReceipt;
                    Dates clsDate = new Dates();


                    // The auditTrail constructor receives the open connection and transaction, so
                    // the audit entry is written as part of this posting.
                    auditTrail audit = new auditTrail(newConnection.ConnectionObject, newTransaction, sBatchRef, nEvent, paymentAccount.NominalAccount.AnalysisCode,
                                                      dtTransDate, salesAccount.AnalysisCode, sNarrative, sUserRef, codeVAT.Code, (dBaseAmount - vatAmount) * dConvRate,
                                                      vatAmount * dConvRate, 0, vatAmount);
                    // Marks the reconciling bank account as having posted transactions, then
                    // commits everything saved above in one step.
                    bankAccount.TransactionsPosted = true;
                    bankAccount.Save(newConnection.ConnectionObject, newTransaction);

                    newTransaction.Commit();
                }

                return -1;
            }
            catch (Exception)
            {
                // Any exception rolls back every entry made so far on this transaction and is
                // reported as 1.
                newTransaction.Rollback();
                return 1;
            }
            finally
            {
                // This block runs after every return above, including the period-locked one, and
                // clears the local references.
                newTransaction = null;
                newConnection = null;
            }
        }

        /// <summary>
        /// Mirror of the receipt method for money paid out, with the signs reversed. With a gross
        /// of 120 and VAT of 20, the payment account takes +120, the purchase account -100 and the
        /// VAT control account -20. Return codes, the period check, the counters and the
        /// transaction handling follow the receipt method.
        /// </summary>
        public int BankReconciliationAdjustmentRemittance(cBankAccount bankAccount, string sConnection, cNominalAccount purchaseAccount, cVATCode codeVAT,
            cBankAccount paymentAccount, DateTime dtTransDate, string sLedgerRef, string sBatchRef, double dBaseAmount, string sUserRef,
            double dConvRate, string sNarrative)
        {

            int returnValue;

            Connection newConnection;
            OleDbTransaction newTransaction = null;
            int x, ledgerTransNo, postRef;
            double vatAmount = 0.00, grossBaseValueConv;
            cBank bank = null;
            cPeriod period = null;

            cNarrative arrNarratives = new cNarrative();
            cNote narrative = new cNote();

            x = 0;
            try
            {
                returnValue = 0;

                // put transactions in a transaction in case something fails
                newConnection = dataLayer.FindOpenConnection(this.ConnectionBroker, ref x);
                newConnection.Initialise();

                if (newConnection.ConnectionObject.State == ConnectionState.Open)
                    newTransaction = newConnection.ConnectionObject.BeginTransaction();

                // Period and bank objects are bound to the same connection and transaction so
                // their reads and saves join this posting.
                period = new cPeriod(this.ConnectionBroker, newConnection.ConnectionObject, newTransaction);
                bank = new cBank(newConnection.ConnectionObject, newTransaction);

                if (!SetPeriodID(newConnection.ConnectionObject, newTransaction, dtTransDate, period, PeriodEndLedger.GeneralLedger, false))
                {
                    newTransaction.Rollback();
                    newTransaction = null;
                    newConnection = null;
                    return (int)Errors.PeriodEndLocked;
                }


                // As in the receipt method, LedgerTransNo is taken after incrementing and
                // BankCount is appended to the batch reference before its own increment.
                objLookupCodes.Counters.LedgerTransNo += 1;
                ledgerTransNo = objLookupCodes.Counters.LedgerTransNo;
                postRef = objLookupCodes.Counters.BankCount;
                sBatchRef = sBatchRef + postRef.ToString();


                // Converted gross, for example 100 * 1.2 = 120. VAT is then extracted from it with
                // the same inclusive-rate formula as for receipts.
                grossBaseValueConv = dBaseAmount * dConvRate;

                if (codeVAT != null)
                    vatAmount = System.Math.Round(((grossBaseValueConv / (100 + codeVAT.Rate)) * codeVAT.Rate), 2);



                int vatCode = 0;
                if (codeVAT.Code != null)
                    vatCode = int.Parse(codeVAT.Code);

                narrative.Narrative = sNarrative;
                arrNarratives.Add(narrative);



                // Bank side of the payment: the payment account's nominal gets the positive gross,
                // and the purchase account gets the negated net.
                returnValue = PostSingleLedgerEntry(newConnection.ConnectionObject, newTransaction, paymentAccount.NominalAccount.AccountID,
                                                    dtTransDate, sLedgerRef, sBatchRef, grossBaseValueConv, ledgerTransNo,
                                                    TransactionType.BankAdjustmentPayment, sUserRef, dConvRate, period.PeriodId, arrNarratives,
                                                    vatCode);

                returnValue = PostSingleLedgerEntry(newConnection.ConnectionObject, newTransaction, purchaseAccount.AccountID,
                                                    dtTransDate, sLedgerRef, sBatchRef, -1.0 * (grossBaseValueConv - vatAmount), ledgerTransNo,
                                                    TransactionType.BankAdjustmentPayment, sUserRef, dConvRate, period.PeriodId, arrNarratives,
                                                    vatCode);

                // The payment account balance and the linked bank BalNow fall by the full gross,
                // where the receipt method raises them.
                paymentAccount.CurrentBalance -= grossBaseValueConv;
                paymentAccount.Save(newConnection.ConnectionObject, newTransaction);

                if (paymentAccount.ContactID != 0) // we aren't going to use a bank account then!!!
                {
                    bank.ContactID = paymentAccount.ContactID;
                    bank.Refresh();
                    bank.BalNow -= grossBaseValueConv;
                    bank.Save(newConnection.ConnectionObject, newTransaction);
                }

                // Add entry of VAT to VatTrans table
                if (codeVAT != null)
                {
                    cVatTrans vatTransno = new cVatTrans(sConnection, ObjectErrorEnqueued);
                    vatTransno.InvoiceID = ledgerTransNo;
                    vatTransno.InvoiceLine = 0;
                    vatTransno.TransDate = dtTransDate;
                    vatTransno.BatchRef = sBatchRef;
                    vatTransno.InvNet = grossBaseValueConv - vatAmount;
                    vatTransno.InvVAT = vatAmount;
                    vatTransno.NetPaid = vatTransno.InvNet;
                    vatTransno.VATPaid = vatTransno.InvVAT;
                    vatTransno.VatLedger = (int)VatLedger.BankPayment; // 6 is BRRemittance, another way to distinguish which are bank invoices and which are sales/puchase invoices
                    // Preiod ID will be put in automatically
                    vatTransno.VATCode.Code = codeVAT.Code;
                    // Saved on the shared connection and transaction, so the VAT row joins this
                    // posting.
                    vatTransno.Save(newConnection.ConnectionObject, newTransaction);

                    // Find what the vat control account is
                    returnValue = PostSingleLedgerEntry(newConnection.ConnectionObject, newTransaction, controlAccounts.VatNominalAccount.AccountID,
                                                         dtTransDate, sLedgerRef, sBatchRef, -1.0 * vatAmount, ledgerTransNo,
                                                         TransactionType.BankAdjustmentPayment, sUserRef, dConvRate, period.PeriodId, arrNarratives,
                                                         vatCode);

                    // The cash-accounting pair is the receipt pair with the signs swapped: CASVAT
                    // gets -VAT and its contra gets +VAT.
                    if (this.CashAccounting)
                    {
                        returnValue = PostSingleLedgerEntry(newConnection.ConnectionObject, newTransaction, controlAccounts.CASVAT.AccountID,
                                                     dtTransDate, sLedgerRef, sBatchRef, -1.0 * vatAmount, ledgerTransNo,
                                                     TransactionType.BankAdjustmentPayment, sUserRef, dConvRate, period.PeriodId, arrNarratives,
                                                     vatCode);

                        returnValue = PostSingleLedgerEntry(newConnection.ConnectionObject, newTransaction, controlAccounts.CASVATContra.AccountID,
                                                     dtTransDate, sLedgerRef, sBatchRef, vatAmount, ledgerTransNo,
                                                     TransactionType.BankAdjustmentPayment, sUserRef, dConvRate, period.PeriodId, arrNarratives,
                                                     vatCode);

                    }

                    // Persisting the incremented BankCount gives the next bank posting a new batch
                    // number.
                    objLookupCodes.Counters.BankCount += 1;
                    objLookupCodes.Counters.Save(newConnection.ConnectionObject, newTransaction);

                    string sDescription = "";
                    int nEvent = 0;

                    sDescription = TransactionType.BankAdjustmentReceipt.ToString();
                    nEvent = (int)TransactionType.BankAdjustmentReceipt;
                    Dates clsDate = new Dates();


                    auditTrail audit = new auditTrail(newConnection.ConnectionObject, newTransaction, sBatchRef, nEvent, paymentAccount.NominalAccount.AnalysisCode,
                                                      dtTransDate, purchaseAccount.AnalysisCode, sNarrative, sUserRef, codeVAT.Code, (dBaseAmount - vatAmount) * dConvRate,
                                                      vatAmount * dConvRate, 0, vatAmount);

                    // Flags and saves the reconciling bank account before the single commit.
                    bankAccount.TransactionsPosted = true;
                    bankAccount.Save(newConnection.ConnectionObject, newTransaction);
                    newTransaction.Commit();
                }

                return -1;
            }
            catch (Exception)
            {
                // Any exception rolls back all work on this transaction and is reported as 1.
                newTransaction.Rollback();
                return 1;
            }
            finally
            {
                newTransaction = null;
                newConnection = null;
            }
        }

        #endregion

        #endregion

        /// <summary>
        /// Reads narrative texts from an XML file into engine fields. If the file does not exist,
        /// the fields keep their current values. Within each NarrativeMessage element the Name text
        /// selects the field and the Message text becomes its value. Names other than the four
        /// handled below are ignored.
        /// </summary>
        public void LoadMessagesNarratives(string XmlFile)
        {
            if (System.IO.File.Exists(XmlFile))
            {
                XmlDocument doc = new XmlDocument();
                // With XmlResolver set to null, Load does not fetch external resources such as
                // DTDs referenced by the file.
                doc.XmlResolver = null;
                doc.Load(XmlFile);

                XmlNodeList list = doc.GetElementsByTagName("NarrativeMessage");

                for (int i = 0; i < list.Count; i++)
                {
                    // Children are read by position: an element is used only when child 0 is Name
                    // and child 1 is Message.
                    if (list.Item(i).ChildNodes.Item(0).Name == "Name")
                    {
                        // InnerXml is used, so any markup inside Name or Message is kept as text.
                        switch (list.Item(i).ChildNodes.Item(0).InnerXml)
                        {
                            case "StatementNarrative":
                                {
                                    if (list.Item(i).ChildNodes.Item(1).Name == "Message")
                                        statementNarrative = list.Item(i).ChildNodes.Item(1).InnerXml;
                                    break;
                                }
                            case "1Month":
                                {
                                    if (list.Item(i).ChildNodes.Item(1).Name == "Message")
                                        oneMonthMessage = list.Item(i).ChildNodes.Item(1).InnerXml;
                                    break;
                                }
                            case "2Month":
                                {
                                    if (list.Item(i).ChildNodes.Item(1).Name == "Message")
                                        twoMonthMessage = list.Item(i).ChildNodes.Item(1).InnerXml;
                                    break;
                                }
                            case "3Month":
                                {
                                    if (list.Item(i).ChildNodes.Item(1).Name == "Message")
                                        threeMonthMessage = list.Item(i).ChildNodes.Item(1).InnerXml;
                                    break;
                                }

                        }



                    }
                }
            }
        }


        /// <summary>
        /// Adds amount to one ageing bucket of either the customer or the supplier.
        /// DateDifferenceMonths(transDate) picks the bucket: 1 goes to BalM1, 2 to BalM2, 3 or more
        /// to BalM3, and anything else, such as 0, to BalTM. A difference of 5 therefore lands in
        /// BalM3. The customer is updated when its ContactID is positive, otherwise the supplier.
        /// cust must be non-null even when only the supplier applies, because its ContactID is
        /// always read.
        /// </summary>
        public void UpdateBalanceForCorrectMonth(ref cCustomer cust, ref cSupplier supp, DateTime transDate, double amount)
        {
            int diffMonths = 0;
            diffMonths = Functions.Functions.DateDifferenceMonths(transDate);

            if (diffMonths == 1)
            {
                if (cust.ContactID > 0)
                    cust.BalM1 += amount;
                else
                    supp.BalM1 += amount;
            }
            else if (diffMonths == 2)
            {
                if (cust.ContactID > 0)
                    cust.BalM2 += amount;
                else
                    supp.BalM2 += amount;
            }
            else if (diffMonths >= 3)
            {
                if (cust.ContactID > 0)
                    cust.BalM3 += amount;
                else
                    supp.BalM3 += amount;
            }
            else
            {
                if (cust.ContactID > 0)
                    cust.BalTM += amount;
                else
                    supp.BalTM += amount;
            }

        }


        #endregion 

        /// <summary>
        /// Decides whether cash is still unallocated and, if none is, commits the shared
        /// transaction. Under cash accounting the gross VAT-accountable amount is recomputed and
        /// returned through the ref argument. For example, a total of 120 with new net 80 and VAT
        /// 16 gives 24, so the result is true. Otherwise the caller's value is used unchanged. A
        /// true result leaves the transaction open for further work.
        /// </summary>
        public bool IsUnallocatedCashPresent(bool isCashAccounting, double dblTotalAllocation, double dblNewNetAlloc,
            double dblNewVATAlloc, double dblRemaining, ref double dblGrossVATAccountable)
        {
            try
            {
                //VAT Daclarable in Gross
                if (isCashAccounting)
                    dblGrossVATAccountable = dblTotalAllocation - (dblNewNetAlloc + dblNewVATAlloc);

                // Either a positive accountable amount or any non-zero remainder, positive or
                // negative, counts as unallocated.
                if (dblGrossVATAccountable > 0 || dblRemaining != 0)
                {
                    return true;
                }
                else
                {
                    // After committing, the connection, the transaction and the initialised flag
                    // are cleared, so further work needs InitializeConnectionAndTransaction again.
                    m_objTransaction.Commit();
                    m_objTransaction = null;
                    m_objConnection = null;
                    m_hasTransactionBeenInitialized = false;
                    return false;

                }

            }//end Try
            catch (Exception)
            {
                // On any exception the shared transaction is rolled back, the state is reset and
                // the method reports false, the same as the nothing-unallocated case.
                m_objTransaction.Rollback();
                m_objTransaction = null;
                m_objConnection = null;
                m_hasTransactionBeenInitialized = false;
                return false;
            }//end Catch: Unallocated
        }

        /// <summary>
        /// Replaces the shared connection and transaction fields with a freshly found connection
        /// and, when that connection is open, a new transaction. If the connection is not open,
        /// m_objTransaction stays null. IsUnallocatedCashPresent later commits or rolls back the
        /// transaction opened here.
        /// </summary>
        private void InitializeConnectionAndTransaction()
        {
            int connectionCounter = 0;


            m_objConnection = null;
            m_objTransaction = null;

            m_objConnection = dataLayer.FindOpenConnection(ConnectionBroker, ref connectionCounter);
            m_objConnection.Initialise();

            if (m_objConnection.ConnectionObject.State == ConnectionState.Open)
                m_objTransaction = m_objConnection.ConnectionObject.BeginTransaction();
        }
    }

    /// <summary>
    /// Holds code lists and counters for the engine's lookups; GetDiscountCode, GetNominalGroup and
    /// the bank postings read its DiscountCodes, NominalGroups and Counters. The three constructors
    /// fill different subsets, so which properties are non-null depends on which constructor built
    /// the instance.
    /// </summary>
    public class cLookupCodes
    {
        /// <summary>
        /// Connection string used to load the lists. It remains null when the XML constructor is
        /// used.
        /// </summary>
        private string connectBroker;
        private cCurrencyList codeListCurrency;
        private cCategoryList codeListCategory;
        private cCounters codeCounter;
        private cDiscountList codeListDiscounts;
        private cECList codeListECCodes;
        private cStockCatList codeListStockCategories;
        private cStockUnitList codeListStockUnits;
        private cVatCodeList codeListVatCodes;
        private cNominalList codeListNominalAccounts;
        private cBinList codeListBins;
        private cWarehouseList codeListWarehouse;
        private cNominalGroupsList codeListNominalGroups;
        /// <summary>
        /// Created only by the constructor that takes a nominal group; the other two leave this
        /// field null.
        /// </summary>
        private cNominalSubGroupsList codeListNominalSubGroups;

        /// <summary>
        /// Creates every list except the nominal sub-groups. Only when the connection string is
        /// non-empty does it load them from the database and refresh the counters; with an empty
        /// string the lists are constructed but not populated.
        /// </summary>
        public cLookupCodes(string connectString)
        {
            connectBroker = connectString;

            codeListCurrency = new cCurrencyList();
            codeListCategory = new cCategoryList();
            // The counters object is bound to the connection string here and read by Refresh
            // below.
            codeCounter = new cCounters(connectBroker);

            codeListDiscounts = new cDiscountList();
            codeListStockCategories = new cStockCatList();
            codeListStockUnits = new cStockUnitList();
            codeListVatCodes = new cVatCodeList();
            codeListNominalAccounts = new cNominalList();
            codeListBins = new cBinList();
            codeListWarehouse = new cWarehouseList();
            codeListECCodes = new cECList();
            codeListNominalGroups = new cNominalGroupsList();

            if (connectBroker.Length > 0)
            {
                codeListCurrency.Populate(connectBroker);
                codeListCategory.Populate(connectBroker);
                codeCounter.Refresh();

                codeListDiscounts.Populate(connectBroker);
                codeListStockCategories.Populate(connectBroker);
                codeListStockUnits.Populate(connectBroker);
                codeListVatCodes.Populate(false, connectBroker);
                codeListNominalAccounts.Populate(connectBroker, false);
                codeListBins.Populate(connectBroker);
                codeListWarehouse.Populate(connectBroker);
                codeListECCodes.Populate(connectBroker);
                codeListNominalGroups.Populate(connectBroker);
            }


        }

        /// <summary>
        /// Loads defaults from an XML file instead of the database. The lists are populated only
        /// when Defaults is true and the path is non-empty. Nominal accounts and nominal groups are
        /// created but not populated here, the counters are not refreshed, and connectBroker is
        /// still null when it is passed to cCounters.
        /// </summary>
        public cLookupCodes(string XmlFile, bool Defaults)
        {
            codeListCurrency = new cCurrencyList();
            codeListCategory = new cCategoryList();
            codeCounter = new cCounters(connectBroker);

            codeListDiscounts = new cDiscountList();
            codeListStockCategories = new cStockCatList();
            codeListStockUnits = new cStockUnitList();
            codeListVatCodes = new cVatCodeList();
            codeListNominalAccounts = new cNominalList();
            codeListBins = new cBinList();
            codeListWarehouse = new cWarehouseList();
            codeListECCodes = new cECList();
            codeListNominalGroups = new cNominalGroupsList();

            if (Defaults)
                if (XmlFile.Length > 0)
                {
                    codeListCurrency.Populate(XmlFile, Defaults);
                    codeListCategory.Populate(XmlFile, Defaults);

                    codeListDiscounts.Populate(XmlFile, Defaults);
                    codeListStockCategories.Populate(XmlFile, Defaults);
                    codeListStockUnits.Populate(XmlFile, Defaults);
                    codeListVatCodes.Populate(XmlFile, Defaults);
                    codeListBins.Populate(XmlFile, Defaults);
                    codeListWarehouse.Populate(XmlFile, Defaults);
                    codeListECCodes.Populate(XmlFile, Defaults);
                }
        }

        /// <summary>
        /// Sets only the connection string and loads the sub-groups of one nominal group; every
        /// other list property stays null.
        /// </summary>
        public cLookupCodes(string connectString, string nominalGroup)
        {
            connectBroker = connectString;
            codeListNominalSubGroups = new cNominalSubGroupsList();
            codeListNominalSubGroups.Populate(connectBroker, nominalGroup);
        }

        #region Class Properties
        public string ConnectionBroker
        {
            get { return connectBroker; }
            set { connectBroker = value; }
        }
        public cCurrencyList Currencies
        {
            get { return codeListCurrency; }
            set { codeListCurrency = value; }
        }
        public cCategoryList Categories
        {
            get { return codeListCategory; }
            set { codeListCategory = value; }
        }
        /// <summary>
        /// Shared state: the bank adjustment methods increment LedgerTransNo and BankCount on this
        /// object and save it inside their transaction.
        /// </summary>
        public cCounters Counters
        {
            get { return codeCounter; }
            set { codeCounter = value; }
        }

        public cDiscountList DiscountCodes
        {
            get { return codeListDiscounts; }
            set { codeListDiscounts = value; }
        }
        public cECList ECCodes
        {
            get { return codeListECCodes; }
            set { codeListECCodes = value; }
        }
        public cStockCatList StockCategories
        {
            get { return codeListStockCategories; }
            set { codeListStockCategories = value; }
        }
        public cStockUnitList StockUnits
        {
            get { return codeListStockUnits; }
            set { codeListStockUnits = value; }
        }
        public cVatCodeList VatCodes
        {
            get { return codeListVatCodes; }
            set { codeListVatCodes = value; }
        }
        public cNominalList NominalCodes
        {
            get { return codeListNominalAccounts; }
            set { codeListNominalAccounts = value; }
        }
        public cBinList Bins
        {
            get { return codeListBins; }
            set { codeListBins = value; }
        }
        public cWarehouseList Warehouses
        {
            get { return codeListWarehouse; }
            set { codeListWarehouse = value; }
        }
        public cNominalGroupsList NominalGroups
        {
            get { return codeListNominalGroups; }
            set { codeListNominalGroups = value; }
        }
        public cNominalSubGroupsList NominalSubGroups
        {
            get { return codeListNominalSubGroups; }
            set { codeListNominalSubGroups = value; }
        }

        #endregion
    }

    /// <summary>
    /// Holds receipts and their sales invoices in two parallel lists, so index i of Receipts
    /// matches index i of Invoices.
    /// </summary>
    public class cBatchPayment
    {
        private ArrayList listReceipts;
        private ArrayList listInvoices;

        public cBatchPayment()
        {
            listReceipts = new ArrayList();
            listInvoices = new ArrayList();
        }

        public void Add(cReceipt receiptItem, cSalesInvoice receiptInvoice)
        {
            listReceipts.Add(receiptItem);
            listInvoices.Add(receiptInvoice);
        }

        /// <summary>
        /// Each list independently removes the first element equal to its own argument. Passing the
        /// pair that was added together keeps the indexes aligned.
        /// </summary>
        public void Remove(cReceipt receiptItem, cSalesInvoice receiptInvoice)
        {
            listReceipts.Remove(receiptItem);
            listInvoices.Remove(receiptInvoice);
        }

        /// <summary>
        /// Index must lie between 0 and Length - 1; otherwise ArrayList throws
        /// ArgumentOutOfRangeException.
        /// </summary>
        public cReceipt Receipts(int Index)
        {
            return ((cReceipt)listReceipts[Index]);
        }

        public cSalesInvoice Invoices(int Index)
        {
            return ((cSalesInvoice)listInvoices[Index]);
        }
        /// <summary>
        /// Counts receipts only; this equals the invoice count while the two lists stay paired.
        /// </summary>
        public int Length
        { get { return listReceipts.Count; } }
    }

    /// <summary>
    /// Uses the same paired-list layout for remittances. Invoices are stored as cTransaction, so
    /// purchase or sales invoices, such as those GetInvoice returns, can be added.
    /// </summary>
    public class cBatchRemittance
    {
        private ArrayList listRemittances;
        private ArrayList listInvoices;

        public cBatchRemittance()
        {
            listRemittances = new ArrayList();
            listInvoices = new ArrayList();
        }

        public void Add(cRemittance remitItem, cTransaction remitInvoice)
        {
            listRemittances.Add(remitItem);
            listInvoices.Add(remitInvoice);
        }

        /// <summary>
        /// Each list drops its first element equal to the argument, using ArrayList's equality
        /// check, independently of the other list.
        /// </summary>
        public void Remove(cRemittance remitItem, cSalesInvoice remitInvoice)
        {
            listRemittances.Remove(remitItem);
            listInvoices.Remove(remitInvoice);
        }

        public cRemittance Remittances(int Index)
        {
            return ((cRemittance)listRemittances[Index]);
        }

        public cTransaction Invoices(int Index)
        {
            return ((cTransaction)listInvoices[Index]);
        }
        /// <summary>
        /// Counts remittances only.
        /// </summary>
        public int Length
        { get { return listRemittances.Count; } }
    }

}
