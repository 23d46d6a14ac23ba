/*
 * Posts bank transfers, nominal journals and year-end adjustments to the ledger, and also writes
 * VAT transactions, audit-trail rows and bank balance changes. Each public posting method walks a
 * cJournalList and takes the next LedgerTransNo from the shared lookup counters for every line it
 * posts. It resolves an accounting period for the line, posts it through PostSingleLedgerEntry and
 * then writes the side records. PostBankTransfer and the three-argument PostJournalEntries keep
 * their work in one OleDb transaction, held in the m_objConnection and m_objTransaction fields.
 * The other posting methods pass only ConnectionBroker to the objects they create. Return codes
 * follow one pattern: -1 for success, 0 for failure and Errors.PeriodEndLocked when a date falls
 * in a locked period.
 */
using System;
using System.Data;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME.Codes;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Invoice;
using BRAROZO.SME.Ledger;

namespace BRAROZO.SME.Financials.BusinessLogic {
    public partial class appEngine {

        /// <summary>
        /// Posts every item of a bank transfer under one shared "B" batch reference, inside a
        /// single transaction, and adjusts bank balances. Returns -1 after committing,
        /// (int)Errors.PeriodEndLocked when an item's date is refused by SetPeriodID, and 0 on any
        /// exception. The exception is stamped and queued on exQueue rather than thrown. The
        /// finally block clears the connection, transaction and flag on every exit, so the next
        /// call starts with fresh state.
        /// </summary>
        public int PostBankTransfer(cJournalList BankTransfers) {
            try {
                int returning;
                // When m_hasTransactionBeenInitialized is already true, the connection and
                // transaction already in the fields are reused and no new ones are opened. In both
                // cases this method commits or rolls back that transaction itself.
                if (!this.m_hasTransactionBeenInitialized) {
                    returning = 0;
                    this.m_objConnection = null;
                    this.m_objTransaction = null;
                    this.m_objConnection = dataLayer.FindOpenConnection(this.ConnectionBroker, ref returning);
                    this.m_objConnection.Initialise();
                    // A transaction is begun only on an open connection. Otherwise
                    // m_objTransaction stays null, the check below throws, and the catch block
                    // returns 0.
                    if (this.m_objConnection.ConnectionObject.State == System.Data.ConnectionState.Open)
                        this.m_objTransaction = this.m_objConnection.ConnectionObject.BeginTransaction();
                    this.m_hasTransactionBeenInitialized = true;
                }
                // This guard turns a missing connection or transaction into an exception, so the
                // failure goes through the catch path and is queued.
                if (this.m_objConnection == null || this.m_objTransaction == null)
                    throw new System.Exception();

                #region Setup
                string t_banktransref;
                // All helper objects are bound to the same connection and transaction, so their
                // reads and saves take part in the single commit or rollback.
                Contact.cBankAccount oBankAcct = new Contact.cBankAccount(this.ConnectionBroker, m_objConnection.ConnectionObject, m_objTransaction);
                Period.cPeriod tPeriod = new Period.cPeriod(this.ConnectionBroker, m_objConnection.ConnectionObject, m_objTransaction);
                Contact.cBank oBank = new Contact.cBank(m_objConnection.ConnectionObject, m_objTransaction);
                cNote tNote = new cNote();
                bool updateBank = false;
                int tLedgerTransNo = 0;
                // These letters identify the bank nominal group and the all-bank subgroup. They
                // are compared against each item's NominalAccount further down.
                string t_nomgrp_letter = Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.Bank);
                string t_nomsubgrp_letter = Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Bank_All);
                #endregion Setup

                // One reference is shared by every item in the list, and BankCount is advanced
                // only once after the loop. For example, BankCount 12 gives "B12" for all items
                // and is saved as 13.
                t_banktransref = "B" + this.objLookupCodes.Counters.BankCount;
                foreach (cJournalItem ledgerItem in BankTransfers) {
                    // Each item consumes the next ledger transaction number. Three items starting
                    // from a counter of 40 are numbered 41, 42 and 43.
                    this.LookupCodes.Counters.LedgerTransNo += 1;
                    tLedgerTransNo = this.LookupCodes.Counters.LedgerTransNo;

                    if (ledgerItem.Narrative.Count > 0)
                        tNote = (cNote)ledgerItem.Narrative[0];
                    ledgerItem.TransactionNumber = tLedgerTransNo;
                    // If the item's date is refused, the whole transfer is rolled back, including
                    // items already posted in this call, and the locked-period code is returned.
                    if (this.SetPeriodID(m_objConnection.ConnectionObject, m_objTransaction, ledgerItem.TransDate, tPeriod, PeriodEndLedger.Nominal, false) == false) {
                        this.m_objTransaction.Rollback();
                        this.m_objTransaction = null;
                        this.m_objConnection = null;
                        this.m_hasTransactionBeenInitialized = false;
                        return (int)Errors.PeriodEndLocked;
                    }
                    int vatCode = 0;
                    // A null VATCode or an empty Code gives VAT code 0. A non-numeric code makes
                    // Int32.Parse throw, which ends in the catch block and a return of 0.
                    if (ledgerItem.VATCode != null) {
                        if (ledgerItem.VATCode.Code != "")
                            vatCode = Int32.Parse(ledgerItem.VATCode.Code);
                    }
                    // The item is posted as TransactionType.Bank with the shared "B" reference as
                    // its batch reference, the item's own transaction number and the resolved
                    // period.
                    this.PostSingleLedgerEntry(m_objConnection.ConnectionObject, m_objTransaction, ledgerItem.NominalAccount.AccountID,
                                        ledgerItem.TransDate, ledgerItem.LedgerRef, t_banktransref, ledgerItem.BaseAmount, ledgerItem.TransactionNumber,
                                        TransactionType.Bank, ledgerItem.UserReference, 1, tPeriod.PeriodId, ledgerItem.Narrative, vatCode);
                    // The item is classed as a bank account when its nominal group and subgroup
                    // letters both match the bank letters computed above.
                    if (ledgerItem.NominalAccount != null)
                        if (ledgerItem.NominalAccount.Group == t_nomgrp_letter && ledgerItem.NominalAccount.SubGroup == t_nomsubgrp_letter)
                            updateBank = true;
                        else
                            updateBank = false;

                    if (updateBank == false) {

                        // The bank account is located by nominal account ID. Both its
                        // CurrentBalance and the owning bank's BalNow are reduced by BaseAmount,
                        // each saved in the transaction. For example, a balance of 500 with a
                        // BaseAmount of 120 becomes 380.
                        oBankAcct.NominalAccount.AccountID = ledgerItem.NominalAccount.AccountID;
                        oBankAcct.Refresh();
                        oBankAcct.CurrentBalance -= ledgerItem.BaseAmount;
                        oBankAcct.Save(m_objConnection.ConnectionObject, m_objTransaction);
                        oBank.ContactID = oBankAcct.ContactID;
                        oBank.Refresh();
                        oBank.BalNow -= ledgerItem.BaseAmount;
                        oBank.Save(m_objConnection.ConnectionObject, m_objTransaction);
                    }
                    // The audit row is written with the numeric TransactionType.Bank and the same
                    // "B" reference as the ledger entry.
                    int transtype = 0;
                    string ttype = "";
                    ttype = TransactionType.Bank.ToString();
                    transtype = (int)TransactionType.Bank;
                    // The audit amount is negated and converted to the transaction currency, so a
                    // base of 50.00 at rate 1.2 is recorded as -60.0. A missing VATCode is
                    // recorded as an empty code.
                    auditTrail pAudit = new auditTrail(m_objConnection.ConnectionObject, m_objTransaction, t_banktransref, transtype, ledgerItem.NominalAccount.AnalysisCode, ledgerItem.TransDate, ledgerItem.NominalAccount.AnalysisCode,
                        tNote.Narrative, ledgerItem.UserReference, (ledgerItem.VATCode != null ? ledgerItem.VATCode.Code : ""), -ledgerItem.BaseAmount * ledgerItem.ConversionRate, 0, 0, 0);
                    // Counters are saved after each item inside the transaction, so the advanced
                    // LedgerTransNo is stored together with that item's postings.
                    this.objLookupCodes.Counters.Save(m_objConnection.ConnectionObject, m_objTransaction);
                }

                // BankCount is incremented once per call, not once per item, and is saved before
                // the commit so the new value is kept only if the transfer succeeds.
                this.objLookupCodes.Counters.BankCount += 1;
                this.objLookupCodes.Counters.Save(m_objConnection.ConnectionObject, m_objTransaction);
                // Commit happens only after every item and both counter saves have succeeded. Any
                // earlier exception skips this line and goes to the rollback.
                this.m_objTransaction.Commit();

                return -1;
            } catch (System.Exception Ex) {
                // Rollback is guarded because the failure may have happened before any transaction
                // was begun.
                if (this.m_objTransaction != null)
                    this.m_objTransaction.Rollback();
                // Source is overwritten with the current short date and time plus the method path,
                // so the queued exception records when and where it was caught.
                Ex.Source = System.DateTime.Now.ToShortDateString() + " " + System.DateTime.Now.ToShortTimeString()
                    + " : BRAROZO.SME.Financials.BusinessLogice.appEngine.PostBankTransfer()";
                this.exQueue.Add(Ex);
                return 0;
            } finally {
                // These resets run even after the return statements in the try block.
                this.m_objTransaction = null;
                this.m_objConnection = null;
                this.m_hasTransactionBeenInitialized = false;
            }
        }

        /// <summary>
        /// Posts journals with VAT entries enabled, outside any shared transaction.
        /// </summary>
        public int PostJournalEntries(cJournalList JournalList) {
            return this.PostJournalEntries(JournalList, true);
        }

        /// <summary>
        /// Posts journals in one transaction with VAT entries enabled. bIncBatch decides whether
        /// that transaction is committed here or left open.
        /// </summary>
        public int PostJournalEntries(Boolean bIncBatch, cJournalList JournalList) {
            return this.PostJournalEntries(bIncBatch, JournalList, true);
        }

        /// <summary>
        /// Posts each journal item with a non-zero net or VAT amount, plus its VAT control,
        /// VAT-ledger and cash-accounting entries, its audit row and any bank balance change. No
        /// connection or transaction is passed to these calls. It returns -1 after saving the
        /// counters, (int)Errors.PeriodEndLocked when a date is refused, and 0 when
        /// PostSingleLedgerEntry returns 0. An early return skips the counter save at the end.
        /// </summary>
        public int PostJournalEntries(cJournalList JournalList, bool MakeVATEntry)
        {
            int NOMCTRL_VAT = 0;
            int tInvoiceLine = 0;
            int tLedgerTransNo = 0;
            cVatTrans tVATTrans = new cVatTrans(ConnectionBroker);
            Period.cPeriod tPeriod = new Period.cPeriod(ConnectionBroker);
            int tVATCode = 0;

            foreach (cJournalItem journal in JournalList)
            {
                // tVATCode is reset for each item, so an item with a null or empty code gets
                // code 0.
                tVATCode = 0;
                if (journal.VATCode != null)
                {
                    if (journal.VATCode.Code != "")
                        tVATCode = Int32.Parse(journal.VATCode.Code);
                }

                #region Bank balance
                // Fresh bank objects are built for each item, so balances loaded for one journal
                // are not carried into the next.
                Contact.cBankAccount BankAcct = new Contact.cBankAccount(ConnectionBroker);
                Contact.cBank objBank = new Contact.cBank(ConnectionBroker);
                #endregion Bank balance

                // A line whose net and VAT amounts are both zero is skipped entirely and consumes
                // no transaction number.
                if (journal.BaseAmount != 0 || journal.BaseVATAmount != 0)
                {
                    LookupCodes.Counters.LedgerTransNo += 1;
                    tLedgerTransNo = LookupCodes.Counters.LedgerTransNo;
                    journal.TransactionNumber = tLedgerTransNo;

                    // The period is resolved from the journal's own date on every item, so lines
                    // in one list may land in different periods.
                    if (this.SetPeriodID(journal.TransDate, tPeriod, PeriodEndLedger.Nominal, false) == false)
                            return (int)Errors.PeriodEndLocked;

                    // The returned value replaces the counter-derived number and is used only as a
                    // success test: 0 stops the whole list with a return of 0.
                    tLedgerTransNo = this.PostSingleLedgerEntry(journal.NominalAccount.AccountID,
                                                journal.TransDate, journal.LedgerRef, journal.BatchRef, journal.BaseAmount, journal.TransactionNumber,
                                                TransactionType.Journal, journal.UserReference, 1, tPeriod.PeriodId, journal.Narrative, tVATCode);

                    if (tLedgerTransNo != 0)
                    {
                        //Make Ledger Entry for VAT Account
                        if (journal.VATCode != null)
                        {
                            // The empty code is rewritten on the caller's own journal item. After
                            // this, the VAT transaction and the audit row both see "0".
                            if (journal.VATCode.Code == "")
                                journal.VATCode.Code = "0";

                            // When MakeVATEntry is false, only the net posting, the audit row and
                            // the bank update are made. No VAT control, VAT-ledger or
                            // cash-accounting entries are written.
                            if (MakeVATEntry) {
                                if (journal.BaseAmount != 0 || journal.BaseVATAmount != 0)
                                    {
                                        if (journal.BaseVATAmount != 0)
                                        {
                                            // The VAT part is posted to the VAT control nominal
                                            // account under the same transaction number as the net
                                            // line, so both belong to one ledger transaction.
                                            NOMCTRL_VAT = this.ControlAccounts.VatNominalAccount.AccountID;
                                            this.PostSingleLedgerEntry(NOMCTRL_VAT,
                                                        journal.TransDate, journal.LedgerRef, journal.BatchRef, journal.BaseVATAmount, journal.TransactionNumber,
                                                        TransactionType.Journal, journal.UserReference, 1, tPeriod.PeriodId, journal.Narrative, tVATCode);
                                        }
                                        tInvoiceLine++;
                                        // The base amounts are used as the local amounts for the
                                        // VAT ledger without any conversion.
                                        double vatLocalAmount = journal.BaseVATAmount;
                                        double netLocalAmount = journal.BaseAmount;

                                        VatLedger VAT_Type;
                                        // VATOnOutput is treated as sales VAT. Every other
                                        // VatType, including input VAT, is treated as purchases.
                                        if (journal.VatType == VATType.VATOnOutput)
                                            VAT_Type = VatLedger.VatSales;
                                        else
                                            VAT_Type = VatLedger.VatPurchases;
                                        // This path stores the VAT and net amounts with their
                                        // original signs in both the invoice fields and the paid
                                        // fields.
                                        this.SaveVATTransaction(journal.BatchRef, journal.TransDate, journal.TransactionNumber, journal.UserReference,
                                                                journal.VATCode, tInvoiceLine, VAT_Type, vatLocalAmount, vatLocalAmount, 
                                                                netLocalAmount, netLocalAmount);

                                        #region Cash accounting VAT
                                        // Under cash accounting, the VAT is also posted to the
                                        // CASVAT account and an equal, opposite amount to its
                                        // contra account, so the pair nets to zero. For example,
                                        // sales VAT of 20 gives CASVAT -20 and contra +20, while
                                        // purchase VAT of 20 gives +20 and -20.
                                        if (this.CashAccounting)
                                        {
                                            int tVatCtrlAcctId = this.controlAccounts.CASVAT.AccountID;
                                            int tVatContraAcctId = this.controlAccounts.CASVATContra.AccountID;
                                            double tVatLocalAmount;
                                            double tContraLocalAmount;
                                            if (VAT_Type == VatLedger.VatSales)
                                            {
                                                tVatLocalAmount = -vatLocalAmount;
                                                tContraLocalAmount = vatLocalAmount;
                                            }
                                            else
                                            {
                                                tVatLocalAmount = vatLocalAmount;
                                                tContraLocalAmount = -vatLocalAmount;
                                            }

                                            // A zero VAT amount posts neither cash-accounting
                                            // line, because both amounts are then zero.
                                            if (tVatLocalAmount != 0)
                                            this.PostSingleLedgerEntry(tVatCtrlAcctId,
                                                    journal.TransDate, journal.LedgerRef, journal.BatchRef, tVatLocalAmount, journal.TransactionNumber,
                                                    TransactionType.Journal, journal.UserReference, 1, tPeriod.PeriodId, journal.Narrative, tVATCode);
                                                if (tContraLocalAmount != 0)
                                            this.PostSingleLedgerEntry(tVatContraAcctId,
                                                    journal.TransDate, journal.LedgerRef, journal.BatchRef, tContraLocalAmount, journal.TransactionNumber,
                                                    TransactionType.Journal, journal.UserReference, 1, tPeriod.PeriodId, journal.Narrative, tVATCode);
                                        }
                                        #endregion Cash accounting VAT
                                    }
                            }
                        }
                        string ttType = "";
                        int ttAType = 0;
                        // The audit type is VATDrawer only when the item's TransactionType equals
                        // that value. Every other type is audited as Journal.
                        if (journal.TransactionType == (int)TransactionType.VATDrawer)
                        {
                            ttType = (TransactionType.VATDrawer).ToString();
                            ttAType = (int)TransactionType.VATDrawer;
                        }
                        else
                        {
                            ttType = (TransactionType.Journal).ToString();
                            ttAType = (int)TransactionType.Journal;
                        }

                        BRAROZO.SME.Codes.cNominalAccount nomacc = new BRAROZO.SME.Codes.cNominalAccount(connectBroker);
                        cTransactionLine tlines = new cTransactionLine();
                        cNote nmaccnote = new cNote();
                        Dates ttdates = new Dates();
                        if (journal.NominalAccount != null)
                            nomacc = GetNominalAccount(journal.NominalAccount.AccountID);
                        if(journal.Narrative != null && journal.Narrative.Count > 0)
                            nmaccnote = (cNote)journal.Narrative[0];
                        // The audit record negates both net and VAT after conversion. It requires
                        // NominalAccount to be non-null; a missing VATCode is recorded as an empty
                        // code.
                        auditTrail pAudit = new auditTrail(connectBroker, journal.BatchRef, ttAType, journal.BatchRef, journal.TransDate, 
                                journal.NominalAccount.AnalysisCode,
                                                            nmaccnote.Narrative, journal.UserReference,
                                                            (journal.VATCode != null ? journal.VATCode.Code : ""), -1 * (journal.BaseAmount * journal.ConversionRate),
                                                            -1 * (journal.BaseVATAmount * journal.ConversionRate), 0, 0);

                        // The bank account is looked up by the journal's nominal account ID. A
                        // ContactID above zero means that nominal account belongs to a bank
                        // account, so only then are balances changed.
                        BankAcct.NominalAccount.AccountID = journal.NominalAccount.AccountID;
                        BankAcct.Refresh();
                        if (BankAcct.ContactID > 0)
                        {

                            #region Bank balance
                            objBank.ContactID = BankAcct.ContactID;
                            objBank.Refresh();
                            // CurrentBalance drops by the base amount, and TransactionsPosted is
                            // set to true so the account is marked as having postings.
                            BankAcct.CurrentBalance -= journal.BaseAmount;
                            BankAcct.TransactionsPosted = true;
                            BankAcct.Save();

                            // The bank record is reloaded after the bank account save and before
                            // BalNow is reduced by the same base amount.
                            objBank.Refresh();
                            objBank.BalNow -= journal.BaseAmount;
                            objBank.Save();
                            #endregion Bank balance
                        }
                    } else
                        return 0;
                }
            }
            // Counters are saved only once, after every item has been posted successfully.
            LookupCodes.Counters.Save();
            return -1;

        }

        /// <summary>
        /// Transactional form of the journal posting. It always opens a fresh connection and
        /// transaction in the fields and does not read m_hasTransactionBeenInitialized. It returns
        /// -1 on success, 0 after a rollback on a failed posting or any exception, and
        /// (int)Errors.PeriodEndLocked after a rollback when a date is refused. With bIncBatch
        /// true, the transaction is left open in the fields for the caller to commit.
        /// </summary>
        public int PostJournalEntries(Boolean bIncBatch, cJournalList JournalList, bool MakeVATEntry) {
            int returning = 0;
            this.m_objConnection = null;
            this.m_objTransaction = null;
            this.m_objConnection = dataLayer.FindOpenConnection(this.ConnectionBroker, ref returning);
            this.m_objConnection.Initialise();
            // If the connection is not open, no transaction is begun and null is passed to every
            // later call that takes the transaction.
            if (this.m_objConnection.ConnectionObject.State == System.Data.ConnectionState.Open)
                this.m_objTransaction = this.m_objConnection.ConnectionObject.BeginTransaction();
            int NOMCTRL_VAT = 0;
            int tInvoiceLine = 0;
            int tLedgerTransNo = 0;
            cVatTrans tVATTrans = new cVatTrans(ConnectionBroker);
            // The set-up above the try block is not covered by its catch, so a failure while
            // opening the connection reaches the caller as an exception.
            Period.cPeriod tPeriod = new Period.cPeriod(this.ConnectionBroker, m_objConnection.ConnectionObject, m_objTransaction);
            try {
                int tVATCode = 0;
                foreach (cJournalItem journal in JournalList) {
                    tVATCode = 0;
                    if (journal.VATCode != null) {
                        if (journal.VATCode.Code != "")
                            tVATCode = System.Int32.Parse(journal.VATCode.Code);
                    }

                    #region Bank balance
                    // Bank objects are created per item and bound to the shared connection and
                    // transaction.
                    Contact.cBankAccount BankAcct = new Contact.cBankAccount(this.ConnectionBroker, m_objConnection.ConnectionObject, m_objTransaction);
                    Contact.cBank objBank = new Contact.cBank(this.m_objConnection.ConnectionObject, m_objTransaction);
                    #endregion Bank balance

                    // Items whose net and VAT amounts are both zero are skipped without taking a
                    // transaction number.
                    if (journal.BaseAmount != 0 || journal.BaseVATAmount != 0) {
                        this.LookupCodes.Counters.LedgerTransNo += 1;
                        tLedgerTransNo = this.LookupCodes.Counters.LedgerTransNo;
                        journal.TransactionNumber = tLedgerTransNo;
                        // A refused date rolls back every line already posted in this call before
                        // the locked-period code is returned.
                        if (this.SetPeriodID(this.m_objConnection.ConnectionObject, m_objTransaction, journal.TransDate, tPeriod, PeriodEndLedger.Nominal, false) == false) {
                            this.m_objTransaction.Rollback();
                            this.m_objTransaction = null;
                            this.m_objConnection = null;
                            return (int)Errors.PeriodEndLocked;
                        }
                        // A return of 0 from the ledger posting is treated as failure. It leads to
                        // the rollback in the else branch below.
                        tLedgerTransNo = this.PostSingleLedgerEntry(this.m_objConnection.ConnectionObject, m_objTransaction, journal.NominalAccount.AccountID,
                                                    journal.TransDate, journal.LedgerRef, journal.BatchRef, journal.BaseAmount, journal.TransactionNumber,
                                                    TransactionType.Journal, journal.UserReference, 1, tPeriod.PeriodId, journal.Narrative, tVATCode);

                        if (tLedgerTransNo != 0) {

                            if (journal.VATCode != null) {
                                // The blank code is replaced with "0" on the caller's item, so the
                                // VAT transaction and the audit row store "0".
                                if (journal.VATCode.Code == "")
                                    journal.VATCode.Code = "0";

                                if (MakeVATEntry) {
                                    if (journal.BaseAmount != 0 || journal.BaseVATAmount != 0) {
                                        if (journal.BaseVATAmount != 0) {
                                            // The VAT amount goes to the VAT control account under
                                            // the same transaction number as the net line.
                                            NOMCTRL_VAT = this.ControlAccounts.VatNominalAccount.AccountID;
                                            this.PostSingleLedgerEntry(this.m_objConnection.ConnectionObject, m_objTransaction, NOMCTRL_VAT,
                                                        journal.TransDate, journal.LedgerRef, journal.BatchRef, journal.BaseVATAmount, journal.TransactionNumber,
                                                        TransactionType.Journal, journal.UserReference, 1, tPeriod.PeriodId, journal.Narrative, tVATCode);
                                        }
                                        // The invoice line counter runs across the whole list and
                                        // is not reset per item.
                                        tInvoiceLine++;
                                        double vatLocalAmount = journal.BaseVATAmount;
                                        double netLocalAmount = journal.BaseAmount;

                                        VatLedger VAT_Type;
                                        if (journal.VatType == VATType.VATOnOutput)
                                            VAT_Type = VatLedger.VatSales;
                                        else
                                            VAT_Type = VatLedger.VatPurchases;

                                        // For sales VAT, both amounts are negated before they are
                                        // stored, and the same signed value fills the invoice and
                                        // paid fields. For example, net 100 and VAT 20 are saved
                                        // as InvNet -100 and InvVat -20. Purchase amounts keep
                                        // their signs.
                                        double invVat = vatLocalAmount;
                                        double invNet = netLocalAmount;
                                        if (VAT_Type == VatLedger.VatSales)
                                        {
                                            invVat = -invVat;
                                            invNet = -invNet;
                                        }
                                        this.SaveVATTransaction(this.m_objConnection.ConnectionObject, m_objTransaction, journal.BatchRef, journal.TransDate, journal.TransactionNumber, journal.UserReference,
                                                                journal.VATCode, tInvoiceLine, VAT_Type, invVat, invVat,
                                                                invNet, invNet);

                                        #region Cash accounting VAT
                                        // Cash accounting posts the VAT to CASVAT and the opposite
                                        // amount to its contra account. Sales VAT of 20 gives
                                        // CASVAT -20 and contra +20, while purchases reverse the
                                        // signs.
                                        if (this.CashAccounting)
                                        {
                                            int tVatCtrlAcctId = this.controlAccounts.CASVAT.AccountID;
                                            int tVatContraAcctId = this.controlAccounts.CASVATContra.AccountID;
                                            double tVatLocalAmount;
                                            double tContraLocalAmount;
                                            if (VAT_Type == VatLedger.VatSales)
                                            {
                                                tVatLocalAmount = -vatLocalAmount;
                                                tContraLocalAmount = vatLocalAmount;
                                            }
                                            else
                                            {
                                                tVatLocalAmount = vatLocalAmount;
                                                tContraLocalAmount = -vatLocalAmount;
                                            }

                                            if (tVatLocalAmount != 0)
                                            this.PostSingleLedgerEntry(this.m_objConnection.ConnectionObject, this.m_objTransaction, tVatCtrlAcctId,
                                                    journal.TransDate, journal.LedgerRef, journal.BatchRef, tVatLocalAmount, journal.TransactionNumber,
                                                    TransactionType.Journal, journal.UserReference, 1, tPeriod.PeriodId, journal.Narrative, tVATCode);
                                                if (tContraLocalAmount != 0)
                                            this.PostSingleLedgerEntry(this.m_objConnection.ConnectionObject, this.m_objTransaction, tVatContraAcctId,
                                                    journal.TransDate, journal.LedgerRef, journal.BatchRef, tContraLocalAmount, journal.TransactionNumber,
                                                    TransactionType.Journal, journal.UserReference, 1, tPeriod.PeriodId, journal.Narrative, tVATCode);
                                        }
                                        #endregion Cash accounting VAT
                                    }
                                }
                            }
                            string ttType = "";
                            int ttAType = 0;
                            // Only an item typed VATDrawer is audited as VATDrawer. All others are
                            // audited as Journal.
                            if (journal.TransactionType == (int)TransactionType.VATDrawer) {
                                ttType = (TransactionType.VATDrawer).ToString();
                                ttAType = (int)TransactionType.VATDrawer;
                            }
                            else {
                                ttType = (TransactionType.Journal).ToString();
                                ttAType = (int)TransactionType.Journal;
                            }

                            BRAROZO.SME.Codes.cNominalAccount nomacc = new BRAROZO.SME.Codes.cNominalAccount(connectBroker);
                            cTransactionLine tlines = new cTransactionLine();
                            cNote nmaccnote = new cNote();
                            Dates ttdates = new Dates();
                            if (journal.NominalAccount != null)
                                nomacc = GetNominalAccount(journal.NominalAccount.AccountID);
                            if (journal.Narrative != null && journal.Narrative.Count > 0)
                                nmaccnote = (cNote)journal.Narrative[0];
                            // The audit row is written in the same transaction and stores net and
                            // VAT after conversion, both negated. NominalAccount must not be null
                            // here.
                            auditTrail pAudit = new auditTrail(this.m_objConnection.ConnectionObject, this.m_objTransaction, journal.BatchRef, ttAType, journal.BatchRef,
                                                                journal.TransDate, journal.NominalAccount.AnalysisCode,
                                                                nmaccnote.Narrative, journal.UserReference,
                                                                (journal.VATCode != null ? journal.VATCode.Code : ""), -1 * (journal.BaseAmount * journal.ConversionRate),
                                                                -1 * (journal.BaseVATAmount * journal.ConversionRate), 0, 0);

                            // The bank account is found through the journal's nominal account.
                            // Balances change only when a bank contact exists for it, that is,
                            // when ContactID is above zero.
                            BankAcct.NominalAccount.AccountID = journal.NominalAccount.AccountID;
                            BankAcct.Refresh();
                            if (BankAcct.ContactID > 0) {

                                #region Bank balance
                                objBank.ContactID = BankAcct.ContactID;
                                objBank.Refresh();
                                BankAcct.CurrentBalance -= journal.BaseAmount;
                                BankAcct.TransactionsPosted = true;
                                BankAcct.Save(this.m_objConnection.ConnectionObject, m_objTransaction);

                                // The bank is reloaded and its BalNow reduced by the same base
                                // amount taken off the account's CurrentBalance, and both saves
                                // use the shared transaction.
                                objBank.Refresh();
                                objBank.BalNow -= journal.BaseAmount;
                                objBank.Save(this.m_objConnection.ConnectionObject, m_objTransaction);
                                #endregion Bank balance
                            }
                        } else {
                            // A failed ledger posting rolls back every entry made in this call and
                            // returns 0.
                            this.m_objTransaction.Rollback();
                            this.m_objTransaction = null;
                            this.m_objConnection = null;
                            return 0;
                        }
                    }
                }
                // The counters are saved inside the transaction, so the new LedgerTransNo is
                // committed or rolled back together with the postings.
                this.LookupCodes.Counters.Save(this.m_objConnection.ConnectionObject, m_objTransaction);
                // With bIncBatch true, nothing is committed here and m_objConnection and
                // m_objTransaction keep the open transaction, so the caller must commit or roll it
                // back.
                if (bIncBatch == false) {
                    this.m_objTransaction.Commit();
                    this.m_objTransaction = null;
                    this.m_objConnection = null;
                }
                return -1;
            } catch (System.Exception) {
                // Any exception inside the loop, including a non-numeric VAT code, rolls back the
                // transaction and returns 0 without rethrowing or queuing the exception.
                this.m_objTransaction.Rollback();
                this.m_objTransaction = null;
                this.m_objConnection = null;
                return 0;

            }

        }

        /// <summary>
        /// Writes one VAT-ledger row for a posted journal line, using ConnectionBroker with no
        /// transaction passed. The caller's transaction number is stored as InvoiceID, and VATCode
        /// must not be null because its Code is read.
        /// </summary>
        public void SaveVATTransaction(string BatchRef, DateTime TransDate, int TransNo, string Ref, Codes.cVATCode VATCode,
                                    int InvoiceLine, VatLedger VatType, double InvVat, double VATPaid, double InvNet, double NetPaid)
        {

            cVatTrans objVatTrans = new cVatTrans(ConnectionBroker);
            objVatTrans.BatchRef = BatchRef;
            objVatTrans.TransDate = TransDate;
            objVatTrans.InvoiceID = TransNo;
            objVatTrans.Reference = Ref;
            objVatTrans.VATCode.Code = VATCode.Code;
            objVatTrans.InvoiceLine = InvoiceLine;
            objVatTrans.VatLedger = (int)VatType;
            // Each amount is rounded to two places with Math.Round's default banker's rounding, so
            // 2.125 is stored as 2.12.
            objVatTrans.InvVAT = Math.Round(InvVat, 2);
            objVatTrans.VATPaid = Math.Round(VATPaid, 2);
            objVatTrans.InvNet = Math.Round(InvNet, 2);
            objVatTrans.NetPaid = Math.Round(NetPaid, 2);
            objVatTrans.Save();
        }

        /// <summary>
        /// Same row as the overload above, but saved through the given connection and transaction
        /// so it commits or rolls back with the caller's postings.
        /// </summary>
        public void SaveVATTransaction(System.Data.OleDb.OleDbConnection oleConnection, System.Data.OleDb.OleDbTransaction oleTransaction, string BatchRef, DateTime TransDate,
                                        int TransNo, string Ref, Codes.cVATCode VATCode, int InvoiceLine, VatLedger VatType,
                                        double InvVat, double VATPaid, double InvNet, double NetPaid) {

            cVatTrans objVatTrans = new cVatTrans(ConnectionBroker);
            objVatTrans.BatchRef = BatchRef;
            objVatTrans.TransDate = TransDate;
            objVatTrans.InvoiceID = TransNo;
            objVatTrans.Reference = Ref;
            objVatTrans.VATCode.Code = VATCode.Code;
            objVatTrans.InvoiceLine = InvoiceLine;
            objVatTrans.VatLedger = (int)VatType;
            // Amounts are rounded to two decimals with the default midpoint-to-even rule before
            // saving.
            objVatTrans.InvVAT = Math.Round(InvVat, 2);
            objVatTrans.VATPaid = Math.Round(VATPaid, 2);
            objVatTrans.InvNet = Math.Round(InvNet, 2);
            objVatTrans.NetPaid = Math.Round(NetPaid, 2);
            objVatTrans.Save(oleConnection, oleTransaction);
        }

        /// <summary>
        /// Posts nominal year-end adjustment lines, each re-dated to the end date of the period
        /// returned by GetYearEndPeriodID. TransType is used for both the ledger and the audit
        /// rows. bDraft is passed through to PostSingleLedgerEntry and suppresses the audit rows,
        /// and nothing here runs in a shared transaction.
        /// </summary>
        public void PostNominalYearEndAdjustments(cJournalList JournalList, Boolean bDraft, TransactionType TransType) {
            cVatTrans tVATTrans = new cVatTrans(ConnectionBroker);
            Period.cPeriod tPeriod = new Period.cPeriod(ConnectionBroker);
            Period.cPeriod tPeriod2 = new Period.cPeriod(ConnectionBroker);
            // The year-end period is loaded once, and its PeriodEndDate is used as the date of
            // every posted line.
            tPeriod2.PeriodId = tPeriod2.GetYearEndPeriodID();
            tPeriod2.Refresh();

            int tVATCode = 0;
            foreach (cJournalItem journal in JournalList) {
                // Only BaseAmount is tested here, so a line with a VAT amount but a zero net
                // amount is skipped.
                if (journal.BaseAmount != 0.0d) {
                    // The caller's journal item is modified in place and keeps the year-end date
                    // after this call.
                    journal.TransDate = tPeriod2.PeriodEndDate;
                    tVATCode = 0;
                    if (journal.VATCode != null)
                        if (journal.VATCode.Code != "")
                            tVATCode = Int32.Parse(journal.VATCode.Code);

                    // Each non-zero line takes its own ledger transaction number.
                    this.LookupCodes.Counters.LedgerTransNo += 1;
                    // The period is resolved only for the first line. Later lines reuse it, which
                    // is consistent only because every date is the year-end date. A date refused by
                    // SetPeriodID, or in no period (no open year end period was found), stops the
                    // posting before any line is written.
                    if (tPeriod.PeriodId == 0)
                        if (this.SetPeriodID(journal.TransDate, tPeriod, PeriodEndLedger.Nominal, false) == false || tPeriod.PeriodId == 0)
                            throw new Exception("The year end adjustments were not posted: the year end date is not in an open nominal period.");
                    // The counter value, not a value returned from the posting, becomes the line's
                    // transaction number.
                    journal.TransactionNumber = LookupCodes.Counters.LedgerTransNo;
                    this.PostSingleLedgerEntry(journal.NominalAccount.AccountID,
                                                journal.TransDate, journal.LedgerRef, journal.BatchRef, journal.BaseAmount, journal.TransactionNumber,
                                                TransType, journal.UserReference, 1, tPeriod.PeriodId, bDraft, journal.Narrative, tVATCode);

                    string ttType = "";
                    int ttAType = 0;
                    ttType = (TransactionType.Invoice).ToString();
                    // The audit type is the caller's TransType.
                    ttAType = (int)TransType;
                    BRAROZO.SME.Codes.cNominalAccount nomacc = new BRAROZO.SME.Codes.cNominalAccount(connectBroker);
                    cNote nmaccnote = new cNote();
                    Dates ttdates = new Dates();
                    if (journal.NominalAccount != null)
                        nomacc = GetNominalAccount(journal.NominalAccount.AccountID);
                    if (journal.Narrative != null && journal.Narrative.Count > 0)
                        nmaccnote = (cNote)journal.Narrative[0];
                    // Draft postings write no audit row. Here the audit amounts are the converted
                    // net and VAT with their original signs, unlike the negated amounts in the
                    // journal methods.
                    if (!bDraft) {
                        auditTrail pAudit = new auditTrail(connectBroker, journal.BatchRef, ttAType, journal.BatchRef, journal.TransDate,
                                                            journal.NominalAccount.AnalysisCode,
                                                            nmaccnote.Narrative, journal.UserReference, (journal.VATCode != null ? journal.VATCode.Code : ""), journal.BaseAmount * journal.ConversionRate,
                                                            journal.BaseVATAmount * journal.ConversionRate, 0, 0);
                    }
                }
            }
            // Counters are saved once, after all lines have been posted.
            LookupCodes.Counters.Save();
            return;
        }

        /// <summary>
        /// Settings are saved only when connectBroker is non-empty. An empty string skips the save.
        /// </summary>
        public void SaveSessionSettings() {
            if (connectBroker.Length > 0)
                SaveSettings(connectBroker);
        }
    }
}
