/*
 * Posts sales invoices and credit notes to the nominal ledger inside one database transaction.
 * Line net amounts are grouped by nominal account into one ledger entry per account, then a VAT
 * entry and a debtor control entry for the negated invoice gross are added, so the entries sum to
 * zero when the line nets match the header net. The customer's balances and turnover are then
 * updated, VAT-paid entries are added under standard VAT accounting, audit rows are built per line
 * and the counters are saved before commit. PostTradingInvoice also numbers the invoice and can
 * ship stock. Both methods negate a credit note's amounts in place and call RestoreCreditNoteSigns
 * when the posting does not commit.
 */
using System;
using System.Collections;
using System.Data.OleDb;

using BRAROZO.Core.DataAccess;
using BRAROZO.SME.Codes;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Invoice;
using BRAROZO.SME.Ledger;
using BRAROZO.SME.Licensing;
using BRAROZO.SME.Period;
using BRAROZO.SME.Stock;

namespace BRAROZO.SME.Financials.BusinessLogic
{
    public partial class appEngine
    {
        /// <summary>
        /// Returns -1 once committed, 0 when an exception is caught and queued on exQueue, or
        /// (int)Errors.PeriodEndLocked when SetPeriodID rejects the date. The passed invoice and
        /// its lines are changed in place: CashAccounting, UserRef, TransactionNumber, PeriodID and
        /// TAFImport are set, and after a commit a credit note's negated amounts remain.
        /// </summary>
        public int PostManualSalesInvoice(cSalesInvoice salesInvoice, int nBatchNo, bool TAFImport)
        // Post a sales invoice that has been entered manually
        // (i.e. not through the manage orders routine)
        {
            int nRetVal = 0;


            // alAnalysis and alAmounts are parallel lists. Index x of alAnalysis holds a nominal
            // AccountID, and index x of alAmounts holds the running double total of BaseNet for
            // that account.
            ArrayList alAnalysis = new ArrayList();
            ArrayList alAmounts = new ArrayList();
            cTransactionLine oLine;
            cLedgerItem oLedgerItem;
            cPeriod Period = null;
            cNote oNote = new cNote();
            string sNotes = "";
            // alFlipped records each line whose signs were negated, so RestoreCreditNoteSigns can
            // undo exactly those lines and leave the skipped ones alone.
            ArrayList alFlipped = new ArrayList();
            // bPosted becomes true only after Commit. The finally block reads it to decide whether
            // a credit note's signs must be put back.
            bool bPosted = false;

            // The engine's CashAccounting setting is copied before the try block, so it stays on
            // the invoice even when posting fails.
            salesInvoice.CashAccounting = this.CashAccounting;

            // We need to flip the invoice total,net and vat value for credit notes
            if (salesInvoice.SubType == (int)InvoiceSubType.CreditNote)
            {
                // The header totals are negated here, outside the try block, so a credit note's
                // sign change happens before posting starts. The caller's object is changed
                // in place, and the signs are restored if the posting does not commit.
                salesInvoice.BaseVatTotal = -1 * salesInvoice.BaseVatTotal;
                salesInvoice.BaseInvoiceNet = -1 * salesInvoice.BaseInvoiceNet;
                salesInvoice.BaseInvoiceTotal = -1 * salesInvoice.BaseInvoiceTotal;
            }
            try
            {
                // The connection and transaction are engine fields, not locals. The transaction is
                // cleared first so none from an earlier call is carried over, and a connection
                // already held is reused; otherwise one is found through ConnectionBroker and
                // initialised.
                m_objTransaction = null;
                if ( m_objConnection == null )
                {
                    m_objConnection = dataLayer.FindOpenConnection( this.ConnectionBroker, ref nRetVal );
                    m_objConnection.Initialise();
                }

                // A transaction is begun only when the connection reports Open. Every later read
                // and write passes m_objTransaction, so the whole posting commits or rolls back
                // together.
                if ( m_objConnection.ConnectionObject.State == System.Data.ConnectionState.Open )
                    m_objTransaction = m_objConnection.ConnectionObject.BeginTransaction();

                // Get the narrative from the collection
                if ( salesInvoice.Narrative.Count > 0 )
                {
                    // Only the first note in Narrative is used, and its text becomes the narrative
                    // on every ledger entry written below.
                    oNote = ( cNote ) salesInvoice.Narrative[0];
                    sNotes = oNote.Narrative;
                }

                Period = new cPeriod( this.ConnectionBroker, m_objConnection.ConnectionObject, m_objTransaction );
                // SetPeriodID resolves the period for TransDate into Period against the Sales
                // period-end ledger. When it returns false, the transaction is rolled back and the
                // locked-period code is returned. The finally block still restores the credit note
                // header, because alFlipped is empty at this point.
                if ( !SetPeriodID( m_objConnection.ConnectionObject, m_objTransaction, salesInvoice.TransDate, Period, PeriodEndLedger.Sales, TAFImport ) )
                {
                    m_objTransaction.Rollback();
                    return (int)Errors.PeriodEndLocked;
                }

                // This code is done to enable the net values to be added to the 
                // correct nominal account, for credit notes, we need to reverse
                // the net values also

                // Firstly, load the list of the nominal account codes that are involved
                // in this transaction

                for ( int x = 0; x < salesInvoice.Lines.Count; x++ )
                {
                    oLine = ( cTransactionLine ) salesInvoice.Lines[x];

                    // A line with a zero BaseGross is neither negated nor added to the account
                    // list.
                    if ( oLine.BaseGross != 0 )
                    {
                        if ( salesInvoice.SubType == (int)InvoiceSubType.CreditNote )
                        {
                            // For a credit note, each counted line's net, VAT and gross are
                            // negated in place. For example, 100 net and 20 VAT become -100 and
                            // -20, so the account totals and the control entry below come out with
                            // the opposite sign to an invoice.
                            oLine.BaseNet = -1 * oLine.BaseNet;
                            oLine.BaseVat = -1 * oLine.BaseVat;
                            oLine.BaseGross = -1 * oLine.BaseGross;
                            alFlipped.Add( oLine );
                        }

                        // A line with no AccountID has its nominal account looked up from its
                        // analysis code, because the grouping below is by AccountID only.
                        if ( oLine.NominalAccount.AccountID == 0 )
                            oLine.NominalAccount
                                = GetNominalAccount( oLine.NominalAccount.AnalysisCode );

                        // Each AccountID appears once in alAnalysis, and a new entry starts its
                        // total at zero in the matching slot of alAmounts.
                        if ( !alAnalysis.Contains( oLine.NominalAccount.AccountID ) )
                        {
                            alAnalysis.Add( oLine.NominalAccount.AccountID );
                            alAmounts.Add( ( double ) 0 );
                        }
                    }
                }

                // Now count up the amount for each nominal account

                for ( int x = 0; x < alAnalysis.Count; x++ )
                    for ( int y = 0; y < salesInvoice.Lines.Count; y++ )
                    {
                        oLine = ( cTransactionLine ) salesInvoice.Lines[y];

                        // For each account, every line is scanned and its BaseNet is added when
                        // the AccountIDs match. For example, lines of 100 and 20 on account 7 and
                        // 50 on account 9 give totals of 120 and 50, written as two ledger
                        // entries.
                        if ( oLine.NominalAccount.AccountID == ( int ) alAnalysis[x] )
                            alAmounts[x] = ( double ) alAmounts[x] + oLine.BaseNet;
                    }

                // Increment the ledger transaction control
                objLookupCodes.Counters.LedgerTransNo = objLookupCodes.Counters.LedgerTransNo + 1;
                // The invoice's Reference is copied into UserRef, which becomes the UserReference
                // on each ledger entry of this posting.
                salesInvoice.UserRef = salesInvoice.Reference;

                // And write to the ledgers
                for ( int x = 0; x < alAnalysis.Count; x++ )
                {
                    // One ledger item is written per nominal account, carrying the period, batch
                    // reference "S" plus the batch number, currency and rate. The line detail is
                    // reduced to a single amount per account.
                    oLedgerItem = new cLedgerItem( salesInvoice.ConnectionBroker, new ExceptionEnqueued( ObjectErrorEnqueued ) );

                    oLedgerItem.PeriodID = Period.PeriodId;
                    oLedgerItem.NominalAccount.AccountID = ( int ) alAnalysis[x];
                    oLedgerItem.TransDate = salesInvoice.TransDate;
                    oLedgerItem.LedgerRef = "SDB";
                    oLedgerItem.BatchRef = "S" + nBatchNo.ToString();
                    oLedgerItem.BaseAmount = ( double ) alAmounts[x];
                    // Every entry of one posting takes the same transaction number, the counter
                    // incremented above, converted to int through its string form.
                    oLedgerItem.TransactionNumber = int.Parse(objLookupCodes.Counters.LedgerTransNo.ToString());
                    oLedgerItem.TransactionType = (int)TransactionType.SaleInvoice;
                    oLedgerItem.ConversionRate = salesInvoice.ConvRate;
                    oLedgerItem.CurrencyCode = salesInvoice.CurrCode;
                    oLedgerItem.UserReference = salesInvoice.UserRef;
                    oLedgerItem.AddNarrative( "", sNotes );

                    // OK, lets save away to the ledger

                    if ( oLedgerItem.Save( m_objConnection.ConnectionObject, m_objTransaction ) == 0 )
                    {
                        // The write failed to save so abort the database transaction
                        m_objTransaction.Rollback();
                        // A Save result of zero counts as failure. The transaction is rolled back
                        // here, and the throw sends control to the catch block, which returns 0.
                        throw new System.Exception( "The ledger entry failed to save" );
                    }
                }

                // Now write the vat record

                if ( salesInvoice.BaseVatTotal != 0 )
                {
                    // The VAT entry goes to the VAT control account for the header BaseVatTotal,
                    // and it is skipped when that total is zero.
                    oLedgerItem = new cLedgerItem( salesInvoice.ConnectionBroker, new ExceptionEnqueued( ObjectErrorEnqueued ) );

                    oLedgerItem.PeriodID = Period.PeriodId;
                    oLedgerItem.NominalAccount.AccountID = controlAccounts.VatNominalAccount.AccountID;
                    oLedgerItem.TransDate = salesInvoice.TransDate;
                    oLedgerItem.LedgerRef = "SDB";
                    oLedgerItem.BatchRef = "S" + nBatchNo.ToString();
                    oLedgerItem.BaseAmount = salesInvoice.BaseVatTotal;
                    oLedgerItem.TransactionNumber = int.Parse(objLookupCodes.Counters.LedgerTransNo.ToString());
                    oLedgerItem.TransactionType = (int)TransactionType.SaleInvoice;
                    oLedgerItem.UserReference = salesInvoice.UserRef;
                    oLedgerItem.CurrencyCode = salesInvoice.CurrCode;
                    oLedgerItem.ConversionRate = salesInvoice.ConvRate;
                    oLedgerItem.AddNarrative( "", sNotes );

                    if ( oLedgerItem.Save( m_objConnection.ConnectionObject, m_objTransaction ) == 0 )
                    {
                        // The write failed to save so abort the database transaction
                        m_objTransaction.Rollback();
                        throw new System.Exception( "The ledger entry failed to save" );
                    }
                }

                // Now write the debtor's control record

                oLedgerItem = new cLedgerItem( salesInvoice.ConnectionBroker, new ExceptionEnqueued( ObjectErrorEnqueued ) );

                oLedgerItem.PeriodID = Period.PeriodId;
                // The debtor control entry carries the negated header gross. With net 170 and VAT
                // 34 it is -204, balancing the account entries of 120 and 50 and the VAT entry of
                // 34. For a credit note the header was negated earlier, so this entry comes out
                // positive.
                oLedgerItem.NominalAccount.AccountID = controlAccounts.DebtorControlAccount.AccountID;
                oLedgerItem.TransDate = salesInvoice.TransDate;
                oLedgerItem.LedgerRef = "SDB";
                oLedgerItem.BatchRef = "S" + nBatchNo.ToString();
                oLedgerItem.BaseAmount = ( ( salesInvoice.BaseInvoiceNet + salesInvoice.BaseVatTotal ) * -1 );
                oLedgerItem.TransactionNumber = int.Parse(objLookupCodes.Counters.LedgerTransNo.ToString());
                oLedgerItem.TransactionType = (int)TransactionType.SaleInvoice;
                oLedgerItem.UserReference = salesInvoice.UserRef;
                oLedgerItem.CurrencyCode = salesInvoice.CurrCode;
                oLedgerItem.ConversionRate = salesInvoice.ConvRate;

                oLedgerItem.AddNarrative( "", sNotes );

                if ( oLedgerItem.Save( m_objConnection.ConnectionObject, m_objTransaction ) == 0 )
                {
                    // The write failed to save so abort the database transaction
                    m_objTransaction.Rollback();
                    throw new System.Exception( "The ledger entry failed to save" );
                }

                // Now write the debtors record

                cCustomer oCustomer = new cCustomer( salesInvoice.ConnectionBroker, m_objConnection.ConnectionObject, m_objTransaction, new ExceptionEnqueued( ObjectErrorEnqueued ) );
                // The customer is loaded by ContactID within the same transaction. Errors from its
                // message queue go to ObjectErrorEnqueued, as well as to the handler given to its
                // constructor.
                oCustomer.MessageQueue.NewException += new ExceptionEnqueued( ObjectErrorEnqueued );
                oCustomer.ContactID = salesInvoice.Contact.ContactID;
                // Refresh loads the customer's stored figures, so the increments below start from
                // the saved balances rather than from zero.
                oCustomer.Refresh();

                // Set the correct month's balance
                cSupplier emptySupplier = new cSupplier();
                // emptySupplier only fills the ref parameter. Balances are
                // converted by ConvRate, so 120 at a rate of 1.5 adds 180.
                UpdateBalanceForCorrectMonth( ref oCustomer, ref emptySupplier, salesInvoice.TransDate, ( salesInvoice.BaseInvoiceNet + salesInvoice.BaseVatTotal ) * salesInvoice.ConvRate );

                // The balance grows by the gross, and the three turnover figures grow by the net
                // only. With net 100 and VAT 20 at rate 1, BalNow gains 120 and each of ToYTD,
                // ToAT and ToTM gains 100. A credit note's negated totals reduce them instead.
                oCustomer.BalNow += ( salesInvoice.BaseInvoiceNet + salesInvoice.BaseVatTotal ) * salesInvoice.ConvRate;
                oCustomer.ToYTD += salesInvoice.BaseInvoiceNet * salesInvoice.ConvRate;
                oCustomer.ToAT += salesInvoice.BaseInvoiceNet * salesInvoice.ConvRate;
                oCustomer.ToTM += salesInvoice.BaseInvoiceNet * salesInvoice.ConvRate;
                oCustomer.LastInvoiceDate = salesInvoice.TransDate;

                // I have done this, because when we post an invoice, this changes stuff in the customer master record stored locally on the same screen, 
                // and this then gets saved when things get refreshed, overwriting out the contact_type field and any other things which may have changed.

                oCustomer.isNotUpdateContact = true;

                // The customer is saved with the same transaction, so its balance changes roll
                // back with the ledger entries if a later step throws.
                oCustomer.Save( m_objConnection.ConnectionObject, m_objTransaction );

                // And write to the assosiated sales transaction record
                if ( CustomerMasterList.Count > 0 )
                    CustomerMasterList.Items( oCustomer.ContactID ).Refresh( m_objConnection.ConnectionObject, m_objTransaction );

                // The invoice is stamped with the shared transaction number and the period. It is
                // saved only after the ledger and customer writes, again with the posting's
                // transaction.
                salesInvoice.TransactionNumber = objLookupCodes.Counters.LedgerTransNo;
                salesInvoice.PeriodID = Period.PeriodId;
                salesInvoice.TAFImport = TAFImport;

                salesInvoice.Save( m_objConnection.ConnectionObject, m_objTransaction );

                // Are we using standard VAT accounting?
                if ( standardVatAccounting == true )
                {
                    // If we are we also have to write the amount out for the vat paid
                    // VAT Paid Invs
                    PostVatPaid( m_objConnection.ConnectionObject, m_objTransaction,
                        salesInvoice.InvoiceID, "S" + nBatchNo.ToString(), salesInvoice.Reference, VatLedger.VatPaidInvoice );

                    // VAT Paid Cash
                    PostVatPaid( m_objConnection.ConnectionObject, m_objTransaction,
                        salesInvoice.InvoiceID, "S" + nBatchNo.ToString(), salesInvoice.Reference, VatLedger.VatPaidCash );
                }




                string sTaFTrType = "";
                int nTaFAnID = 0;
                sTaFTrType = TransactionType.SaleInvoice.ToString();
                // The numeric value of the SaleInvoice transaction type is what each audit row
                // receives as its type.
                nTaFAnID = ( int ) TransactionType.SaleInvoice;

                cNominalAccount oNominal = new cNominalAccount( connectBroker );
                cTransactionLine oLine1 = new cTransactionLine();
                cNote oNote1 = new cNote();
                Dates objDate = new Dates();
                // oLedgerItem at this point is the debtor control entry, the last one built. Its
                // BatchRef and TransDate are reused for every audit row below.
                if ( oLedgerItem.NominalAccount != null )
                    oNominal = GetNominalAccount( oLedgerItem.NominalAccount.AccountID );
                // oNote1 stays a new, empty cNote when the invoice has no narrative, so auditTrail
                // always receives a note's Narrative.
                if ( salesInvoice.Narrative != null && salesInvoice.Narrative.Count > 0 )
                    oNote1 = ( cNote ) salesInvoice.Narrative[0];

                for ( int ic = 0; ic < salesInvoice.Lines.Count; ic++ )
                {
                    oLine1 = ( cTransactionLine ) salesInvoice.Lines[ic];

                    // An audit row is built for each line with a nonzero net or VAT. Lines are
                    // tested here by net and VAT rather than by gross as above. The
                    // non-short-circuit | evaluates both comparisons.
                    if ( oLine1.BaseNet != 0 | oLine1.BaseVat != 0 )
                    {
                        // This lookup runs the other way from the earlier one. A line lacking an
                        // analysis code has its account reloaded by AccountID, so the audit row
                        // can carry the code.
                        if ( oLine1.NominalAccount.AnalysisCode == "" )
                            oLine1.NominalAccount = GetNominalAccount( oLine1.NominalAccount.AccountID );
                        // Audit amounts are converted by each line's own ConvRate, and for a
                        // credit note they are already negative.
                        auditTrail at = new auditTrail( m_objConnection.ConnectionObject, m_objTransaction,
                            oLedgerItem.BatchRef, nTaFAnID, salesInvoice.Contact.Code, oLedgerItem.TransDate,
                            oLine1.NominalAccount.AnalysisCode,
                            oNote1.Narrative, salesInvoice.Reference,
                            oLine1.VATCode.Code, oLine1.BaseNet * oLine1.ConvRate,
                            oLine1.BaseVat * oLine1.ConvRate,
                            0, 0 );
                    }
                }

                // The counters, including the incremented LedgerTransNo, are saved with the
                // transaction just before commit, so a posting that rolls back leaves the stored
                // counter unchanged.
                objLookupCodes.Counters.Save( m_objConnection.ConnectionObject, m_objTransaction );

                m_objTransaction.Commit();
                bPosted = true;
                // -1 signals success to callers, while the catch block returns 0 for failure.
                return -1;
            }
            catch ( System.Exception ex )
            {
                // The exception's Source is overwritten with the current date, time and method
                // name, and the exception is queued rather than rethrown. The check below relies
                // on an ADO.NET transaction's Connection becoming null once it is committed or
                // rolled back, so a transaction rolled back before a throw is not rolled back
                // twice.
                ex.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString()
                    + " : BRAROZO.SME.Financials.BusinessLogice.appEngine.PostManualSalesInvoice()";
                exQueue.Add( ex );

                // The transaction may already have been rolled back before the exception was thrown
                if ( m_objTransaction != null && m_objTransaction.Connection != null )
                    m_objTransaction.Rollback();
                return 0;
            }
            finally
            {
                // Both fields are cleared on every exit, including the early PeriodEndLocked
                // return, so the next posting looks up a connection afresh. The connection itself
                // is not closed.
                m_objTransaction = null;
                m_objConnection = null;
                // Only an uncommitted credit note is restored. After a commit, the negated amounts
                // stay on the caller's object, matching what was saved.
                if ( !bPosted && salesInvoice.SubType == (int)InvoiceSubType.CreditNote )
                    RestoreCreditNoteSigns( salesInvoice, alFlipped );
            }
        }

        /// <summary>
        /// Returns the same codes as PostManualSalesInvoice. Unlike it, this method assigns the
        /// next invoice number, saves the invoice before the ledger entries, uses the invoice
        /// number as the ledger user reference, and can ship stock for each goods line.
        /// </summary>
        public int PostTradingInvoice( cTradingInvoice salesInvoice, int nBatchNo )
        // Post a trading invoice through the system
        {
            cPeriod Period = null;
            int nRetVal = 0;
            // bWriteLine marks whether a line takes part in sign flipping and account grouping;
            // only a blank trailing line is left out.
            bool bWriteLine;

            ArrayList alAnalysis = new ArrayList();
            ArrayList alAmounts = new ArrayList();
            cGoodsLine oLine;
            cLedgerItem oLedgerItem;
            cNote oNote = new cNote();
            string sNotes = "";
            ArrayList alFlipped = new ArrayList();
            bool bPosted = false;

            // As in the manual path, a credit note's header totals are negated before the try
            // block and restored in finally when no commit happens.
            if ( salesInvoice.SubType == (int)InvoiceSubType.CreditNote )
            {
                salesInvoice.BaseVatTotal = -1 * salesInvoice.BaseVatTotal;
                salesInvoice.BaseInvoiceNet = -1 * salesInvoice.BaseInvoiceNet;
                salesInvoice.BaseInvoiceTotal = -1 * salesInvoice.BaseInvoiceTotal;
            }

            try
            {
                m_objTransaction = null;

                if ( m_objConnection == null )
                {
                    m_objConnection = dataLayer.FindOpenConnection( this.ConnectionBroker, ref nRetVal );
                    m_objConnection.Initialise();
                }
                if ( m_objConnection.ConnectionObject.State == System.Data.ConnectionState.Open )
                    m_objTransaction = m_objConnection.ConnectionObject.BeginTransaction();

                // Get the narrative from the collection
                if ( salesInvoice.Narrative.Count > 0 )
                {
                    oNote = ( cNote ) salesInvoice.Narrative[0];
                    sNotes = oNote.Narrative;
                }

                Period = new cPeriod( this.ConnectionBroker, m_objConnection.ConnectionObject, m_objTransaction );
                // TAFImport is always passed as false here, so trading invoices go through the
                // ordinary period check.
                if ( !SetPeriodID( m_objConnection.ConnectionObject, m_objTransaction, salesInvoice.TransDate, Period, PeriodEndLedger.Sales, false ) )
                {
                    m_objTransaction.Rollback();
                    return (int)Errors.PeriodEndLocked;
                }
                // This code is done to enable the net values to be added to the 
                // correct nominal account, for credit notes, we need to reverse
                // the net values also
                // Firstly, load the list of the nominal account codes that are involved
                // in this transaction
                for ( int i = 0; i < salesInvoice.Lines.Count; i++ )
                {
                    oLine = ( cGoodsLine ) salesInvoice.Lines[i];

                    bWriteLine = true;
                    // Only the last line is tested. With no stock code and a blank description, it
                    // is taken as an empty entry row and skipped. For example, of three lines
                    // where the third is empty, only two are negated and grouped; a blank line
                    // anywhere else is still processed.
                    if ( i == salesInvoice.Lines.Count - 1 && ( oLine.Stock.Code == "" ) &&
                        oLine.Stock.Description.Trim().Length == 0 )
                        bWriteLine = false;

                    if ( bWriteLine )
                    {

                        if ( salesInvoice.SubType == (int)InvoiceSubType.CreditNote )
                        {
                            oLine.BaseNet = -1 * oLine.BaseNet;
                            oLine.BaseVat = -1 * oLine.BaseVat;
                            oLine.BaseGross = -1 * oLine.BaseGross;
                            alFlipped.Add( oLine );
                        }

                        // Unlike the manual path, no lookup fills in a missing AccountID, so
                        // grouping uses whatever AccountID each line already holds.
                        if ( !alAnalysis.Contains( oLine.NominalAccount.AccountID ) )
                        {
                            alAnalysis.Add( oLine.NominalAccount.AccountID );
                            alAmounts.Add( ( double ) 0 );
                        }

                    }
                }
                // Now count up the amount for each nominal account
                for ( int x = 0; x < alAnalysis.Count; x++ )
                {
                    // Totals are built as in the manual path: for each account, every line's
                    // BaseNet is added when its AccountID matches.
                    for ( int y = 0; y < salesInvoice.Lines.Count; y++ )
                    {
                        oLine = ( cGoodsLine ) salesInvoice.Lines[y];
                        if ( oLine.NominalAccount.AccountID == ( int ) alAnalysis[x] )
                        {
                            alAmounts[x] = ( double ) alAmounts[x] + oLine.BaseNet;
                        }
                    }
                }
                // Increment the ledger transaction control
                objLookupCodes.Counters.LedgerTransNo = objLookupCodes.Counters.LedgerTransNo + 1;
                // The invoice counter is incremented and its new value becomes the invoice number,
                // so a counter at 41 gives invoice 42. Like the transaction number, it is stored
                // only by Counters.Save before commit.
                objLookupCodes.Counters.InvoiceNo = objLookupCodes.Counters.InvoiceNo + 1;
                salesInvoice.InvoiceNumber = objLookupCodes.Counters.InvoiceNo;

                salesInvoice.TransactionNumber = objLookupCodes.Counters.LedgerTransNo;
                salesInvoice.PeriodID = Period.PeriodId;
                // The invoice is saved right after numbering and before any ledger entry, using
                // the posting's transaction.
                salesInvoice.Save( m_objConnection.ConnectionObject, m_objTransaction );
                // And write to the ledgers
                for ( int x = 0; x < alAnalysis.Count; x++ )
                {
                    oLedgerItem = new cLedgerItem( salesInvoice.ConnectionBroker, new ExceptionEnqueued( ObjectErrorEnqueued ) );
                    oLedgerItem.PeriodID = Period.PeriodId;
                    oLedgerItem.NominalAccount.AccountID = ( int ) alAnalysis[x];
                    oLedgerItem.TransDate = salesInvoice.TransDate;
                    oLedgerItem.LedgerRef = "SDB";
                    oLedgerItem.BatchRef = "S" + nBatchNo.ToString();
                    oLedgerItem.BaseAmount = ( double ) alAmounts[x];
                    oLedgerItem.TransactionNumber = int.Parse(objLookupCodes.Counters.LedgerTransNo.ToString());
                    oLedgerItem.TransactionType = (int)TransactionType.InvoiceTrading;
                    oLedgerItem.ConversionRate = salesInvoice.ConvRate;
                    oLedgerItem.CurrencyCode = salesInvoice.CurrCode;
                    // Trading ledger entries take the invoice number as their user reference and
                    // use the InvoiceTrading transaction type.
                    oLedgerItem.UserReference = salesInvoice.InvoiceNumber.ToString();
                    oLedgerItem.AddNarrative( "", sNotes );
                    // OK, lets save away to the ledger
                    if ( oLedgerItem.Save( m_objConnection.ConnectionObject, m_objTransaction ) == 0 )
                    {
                        // The write failed to save so abort the database transaction
                        m_objTransaction.Rollback();
                        throw new System.Exception( "The ledger entry failed to save" );
                    }
                }
                // Now write the vat record
                if ( salesInvoice.BaseVatTotal != 0 )
                {
                    oLedgerItem = new cLedgerItem( salesInvoice.ConnectionBroker, new ExceptionEnqueued( ObjectErrorEnqueued ) );
                    oLedgerItem.PeriodID = Period.PeriodId;
                    oLedgerItem.NominalAccount.AccountID = controlAccounts.VatNominalAccount.AccountID;
                    oLedgerItem.TransDate = salesInvoice.TransDate;
                    oLedgerItem.LedgerRef = "SDB";
                    oLedgerItem.BatchRef = "S" + nBatchNo.ToString();
                    oLedgerItem.BaseAmount = salesInvoice.BaseVatTotal;
                    oLedgerItem.TransactionNumber = int.Parse(objLookupCodes.Counters.LedgerTransNo.ToString());
                    oLedgerItem.TransactionType = (int)TransactionType.InvoiceTrading;
                    oLedgerItem.UserReference = salesInvoice.InvoiceNumber.ToString();
                    oLedgerItem.CurrencyCode = salesInvoice.CurrCode;
                    oLedgerItem.ConversionRate = salesInvoice.ConvRate;
                    oLedgerItem.AddNarrative( "", sNotes );
                    // The VAT entry is saved only when the VAT control account has an ID above
                    // zero. Otherwise it is left out and posting continues.
                    if ( oLedgerItem.NominalAccount.AccountID > 0 )
                        if ( oLedgerItem.Save( m_objConnection.ConnectionObject, m_objTransaction ) == 0 )
                        {
                            // The write failed to save so abort the database transaction
                            m_objTransaction.Rollback();
                            throw new System.Exception( "The ledger entry failed to save" );
                        }
                }
                // Now write the debtor's control record
                oLedgerItem = new cLedgerItem( salesInvoice.ConnectionBroker, new ExceptionEnqueued( ObjectErrorEnqueued ) );
                oLedgerItem.PeriodID = Period.PeriodId;
                oLedgerItem.NominalAccount.AccountID = controlAccounts.DebtorControlAccount.AccountID;
                oLedgerItem.TransDate = salesInvoice.TransDate;
                oLedgerItem.LedgerRef = "SDB";
                oLedgerItem.BatchRef = "S" + nBatchNo.ToString();
                oLedgerItem.BaseAmount = ( ( salesInvoice.BaseInvoiceNet + salesInvoice.BaseVatTotal ) * -1 );
                oLedgerItem.TransactionNumber = int.Parse(objLookupCodes.Counters.LedgerTransNo.ToString());
                oLedgerItem.TransactionType = (int)TransactionType.InvoiceTrading;
                oLedgerItem.UserReference = salesInvoice.InvoiceNumber.ToString();
                oLedgerItem.CurrencyCode = salesInvoice.CurrCode;
                oLedgerItem.ConversionRate = salesInvoice.ConvRate;
                oLedgerItem.AddNarrative( "", sNotes );
                // The debtor control entry follows the same rule. oLedgerItem is still used
                // afterwards for the audit rows, even when it was not saved.
                if ( oLedgerItem.NominalAccount.AccountID > 0 )
                    if ( oLedgerItem.Save( m_objConnection.ConnectionObject, m_objTransaction ) == 0 )
                    {
                        // The write failed to save so abort the database transaction
                        m_objTransaction.Rollback();
                        throw new System.Exception( "The ledger entry failed to save" );
                    }
                // Now write the debtors record
                cCustomer oCustomer = new cCustomer( salesInvoice.ConnectionBroker, m_objConnection.ConnectionObject, m_objTransaction, new ExceptionEnqueued( ObjectErrorEnqueued ) );
                oCustomer.MessageQueue.NewException += new ExceptionEnqueued( ObjectErrorEnqueued );

                oCustomer.ContactID = salesInvoice.Contact.ContactID;
                oCustomer.Refresh();

                // Set the correct month's balance
                cSupplier emptySupplier = new cSupplier();
                // The customer update matches the manual path, except that isNotUpdateContact is
                // not set before Save and no master list entry is refreshed.
                UpdateBalanceForCorrectMonth( ref oCustomer, ref emptySupplier, salesInvoice.TransDate, ( salesInvoice.BaseInvoiceNet + salesInvoice.BaseVatTotal ) * salesInvoice.ConvRate );

                oCustomer.BalNow += ( salesInvoice.BaseInvoiceNet + salesInvoice.BaseVatTotal ) * salesInvoice.ConvRate;
                oCustomer.ToYTD += salesInvoice.BaseInvoiceNet * salesInvoice.ConvRate;
                oCustomer.ToAT += salesInvoice.BaseInvoiceNet * salesInvoice.ConvRate;
                oCustomer.ToTM += salesInvoice.BaseInvoiceNet * salesInvoice.ConvRate;
                oCustomer.LastInvoiceDate = salesInvoice.TransDate;
                oCustomer.Save( m_objConnection.ConnectionObject, m_objTransaction );

                // Are we using standard VAT accounting?
                if ( standardVatAccounting == true )
                {
                    // If we are we also have to write the amount out for the vat paid

                    // VAT Paid Invs
                    PostVatPaid( m_objConnection.ConnectionObject, m_objTransaction,
                        salesInvoice.InvoiceID, "S" + nBatchNo.ToString(), salesInvoice.UserRef, VatLedger.VatPaidInvoice );

                    // VAT Paid Cash
                    PostVatPaid( m_objConnection.ConnectionObject, m_objTransaction,
                        salesInvoice.InvoiceID, "S" + nBatchNo.ToString(), salesInvoice.UserRef, VatLedger.VatPaidCash );
                }

                string sTaFTrType = "";
                int nTaFAnID = 0;
                sTaFTrType = TransactionType.InvoiceTrading.ToString();
                nTaFAnID = ( int ) TransactionType.InvoiceTrading;

                cNominalAccount oNominal = new cNominalAccount( connectBroker );
                cTransactionLine oLine1 = new cTransactionLine();
                cNote oNote1 = new cNote();
                Dates objDate = new Dates();
                // As in the manual path, the audit rows take their batch reference and date from
                // the debtor control entry built last.
                if ( oLedgerItem.NominalAccount != null )
                    oNominal = GetNominalAccount( oLedgerItem.NominalAccount.AccountID );
                if ( salesInvoice.Narrative != null && salesInvoice.Narrative.Count > 0 )
                    oNote1 = ( cNote ) salesInvoice.Narrative[0];
                for ( int ic = 0; ic < salesInvoice.Lines.Count; ic++ )
                {
                    oLine1 = ( cTransactionLine ) salesInvoice.Lines[ic];

                    if ( oLine1.BaseNet != 0 | oLine1.BaseVat != 0 )
                    {
                        if ( oLine1.NominalAccount.AnalysisCode == "" )
                            oLine1.NominalAccount = GetNominalAccount( oLine1.NominalAccount.AccountID );
                        // Audit rows here use the invoice number as their reference rather than
                        // the invoice's Reference.
                        auditTrail at = new auditTrail( m_objConnection.ConnectionObject, m_objTransaction,
                            oLedgerItem.BatchRef, nTaFAnID, salesInvoice.Contact.Code, oLedgerItem.TransDate,
                            oLine1.NominalAccount.AnalysisCode,
                            oNote1.Narrative, salesInvoice.InvoiceNumber.ToString(),
                            oLine1.VATCode.Code, oLine1.BaseNet * oLine1.ConvRate,
                            oLine1.BaseVat * oLine1.ConvRate, 0, 0 );
                    }
                }
                // Stock movement runs only when the engine's DecrementStockLevels is set. It
                // happens after the ledger and audit work but before the counters are saved and
                // the transaction commits.
                if ( DecrementStockLevels )
                {
                    // Get this once the invoice has been posted
                    int nTemplate = objLookupCodes.Counters.StockCount;
                    // Increment it once before it is used, as posting may
                    // occur in the background
                    objLookupCodes.Counters.StockCount = objLookupCodes.Counters.StockCount + 1;
                    // Every line whose StockID is not -1 is shipped, and all of them share the
                    // nTemplate value read before the increment. For example, a StockCount of 10
                    // gives nTemplate 10 for each line and stores 11.
                    for ( int x = 0; x < salesInvoice.Lines.Count; x++ )
                        if ( ( ( cGoodsLine ) salesInvoice.Lines[x] ).Stock.StockID != -1 )
                        {
                            // For a credit note the quantity is negated, so 5 becomes -5, and
                            // BaseNet is already negative for each line that took part in
                            // grouping. The two calls otherwise pass the same arguments.
                            if ( salesInvoice.SubType == (int)InvoiceSubType.CreditNote ) // CREDIT
                                ShipGoods(
                                    m_objConnection.ConnectionObject, m_objTransaction,
                                    ( ( cGoodsLine ) salesInvoice.Lines[x] ).Stock,
                                    ( ( cGoodsLine ) salesInvoice.Lines[x] ).Bin,
                                    -1 * ( ( cGoodsLine ) salesInvoice.Lines[x] ).Quantity,
                                    salesInvoice.TransDate,
                                    salesInvoice.Reference,
                                    "INV",
                                    Period.PeriodId, true, ( ( cGoodsLine ) salesInvoice.Lines[x] ).BaseNet, nTemplate );
                            else
                                ShipGoods(
                                    m_objConnection.ConnectionObject, m_objTransaction,
                                    ( ( cGoodsLine ) salesInvoice.Lines[x] ).Stock,
                                    ( ( cGoodsLine ) salesInvoice.Lines[x] ).Bin,
                                    ( ( cGoodsLine ) salesInvoice.Lines[x] ).Quantity,
                                    salesInvoice.TransDate,
                                    salesInvoice.Reference,
                                    "INV",
                                    Period.PeriodId, true, ( ( cGoodsLine ) salesInvoice.Lines[x] ).BaseNet, nTemplate );
                        }
                }

                // LedgerTransNo, InvoiceNo and StockCount are all persisted by this one save, made
                // with the transaction just before commit.
                objLookupCodes.Counters.Save( m_objConnection.ConnectionObject, m_objTransaction );

                m_objTransaction.Commit();
                bPosted = true;
                return -1;
            }
            catch ( System.Exception ex )
            {
                ex.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString()
                    + " : BRAROZO.SME.Financials.BusinessLogice.appEngine.PostTradingInvoice()";
                exQueue.Add( ex );

                // The transaction may already have been rolled back before the exception was thrown
                if ( m_objTransaction != null && m_objTransaction.Connection != null )
                    m_objTransaction.Rollback();
                return 0;
            }
            finally
            {
                // Don't close the connection as it may still be needed
                m_objTransaction = null;
                m_objConnection = null;
                // The early PeriodEndLocked return also reaches this block. There, only the header
                // totals are restored, since no line has been negated yet.
                if ( !bPosted && salesInvoice.SubType == (int)InvoiceSubType.CreditNote )
                    RestoreCreditNoteSigns( salesInvoice, alFlipped );
            }
        }

        /// <summary>
        /// Puts back the signs that posting a credit note negated on its header totals and on the
        /// lines in alFlipped, for a posting that did not commit.
        /// </summary>
        private static void RestoreCreditNoteSigns( cSalesInvoice salesInvoice, ArrayList alFlipped )
        {
            // Negating a second time undoes the first, so a total turned from 120 to -120 comes
            // back to 120. Only the lines listed in alFlipped are changed, so lines that were
            // never negated keep their values.
            salesInvoice.BaseVatTotal = -1 * salesInvoice.BaseVatTotal;
            salesInvoice.BaseInvoiceNet = -1 * salesInvoice.BaseInvoiceNet;
            salesInvoice.BaseInvoiceTotal = -1 * salesInvoice.BaseInvoiceTotal;
            foreach ( cTransactionLine oFlipped in alFlipped )
            {
                oFlipped.BaseNet = -1 * oFlipped.BaseNet;
                oFlipped.BaseVat = -1 * oFlipped.BaseVat;
                oFlipped.BaseGross = -1 * oFlipped.BaseGross;
            }
        }
    }
}
