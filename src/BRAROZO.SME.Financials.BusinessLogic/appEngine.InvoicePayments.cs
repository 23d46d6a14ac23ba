/*
 * Posts supplier payments and customer receipts against sales and purchase invoices, with extra
 * VAT handling when CashAccounting is on. MakeInvoicePaymentToSupplier and the eight-argument
 * ReceiveInvoicePaymentFromCustomer each apply one remittance or receipt. Each adds the amount to
 * the invoice's BasePaid, moves the bank account and bank contact balances, and reduces the
 * supplier or customer balance. Under cash accounting each also works out the VAT share, posts it,
 * saves the document and writes an audit trail row. PostInvoiceListReceipts and
 * PostInvoiceListPayments open one shared connection and transaction and walk an invoice list and
 * a receipt or remittance list in step. They pass each non-zero item to a single-item method. They
 * then post the batch totals to the bank and control accounts, stamp the resulting ledger entry
 * number on each item and post any discount. Every ledger posting is keyed by "B" plus the batch
 * number and by the shared objLookupCodes.Counters.LedgerTransNo counter.
 */
using System;
using System.Data.OleDb;
using System.Windows.Forms;

using BRAROZO.SME.Invoice;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Ledger;
using BRAROZO.SME.Period;
using BRAROZO.SME.Codes;
using BRAROZO.SME.Financials;
using BRAROZO.SME.Stock;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME.Licensing;
using BRAROZO.SME.Functions;

namespace BRAROZO.SME.Financials.BusinessLogic
{
	public partial class appEngine
	{
		#region Supplier Functions

        /// <summary>
        /// Runs inside the caller's connection and transaction, so nothing here commits or rolls
        /// back. It returns -1 on success and 0 when an exception was queued on exQueue. It returns
        /// Errors.PeriodEndLocked before touching any data when the payment date falls in a locked
        /// purchase period. The ref arguments carry running VAT and net totals between calls in a
        /// batch. NominalCASVAT is added to rather than overwritten, so a batch caller can start it
        /// at 0 and read the sum of the cash-accounting VAT for every remittance afterwards.
        /// </summary>
        public int MakeInvoicePaymentToSupplier(OleDbConnection oleConnection, OleDbTransaction oleTransaction, cRemittance paymentRemittance, int nBatchNo, ref double dblVATAccounted, ref double dblNetAccounted, ref double dblNewNetAlloc, ref double dblNewVATAlloc, double dblInvPaid, bool TAFImport, cSupplier paymentSupplier, ref double NominalCASVAT)
        {
            int lTrans = 0;
            double OldVATAllocated = 0, vatFree = 0.0;
            // lPeriodCls is handed to SetPeriodID below, and its PeriodId is then used for every
            // ledger entry this method posts.
            cPeriod lPeriodCls = new cPeriod(ConnectionBroker, oleConnection, oleTransaction);
            cBank lBank = new cBank(oleConnection, oleTransaction);


            // The period check comes before the ledger counter is bumped and before any save, so a
            // locked period leaves counters, invoice and balances untouched.
            if (SetPeriodID(oleConnection, oleTransaction, paymentRemittance.TransDate, lPeriodCls, PeriodEndLedger.PeriodPurchase, TAFImport) == false)
                return (int)Errors.PeriodEndLocked;

            try
            {
                cBankAccount bank = new cBankAccount(oleConnection, oleTransaction, new ExceptionEnqueued(this.ObjectErrorEnqueued));
                bank.NominalAccount.AccountID = paymentRemittance.BankAccount.NominalAccount.AccountID;
                bank.Refresh();
                // Each remittance takes the next ledger transaction number. Entries posted here,
                // and the batch-level entries the list method posts afterwards, all reuse the
                // counter's current value, so they share the number given to the last remittance.
                objLookupCodes.Counters.LedgerTransNo = objLookupCodes.Counters.LedgerTransNo + 1;
                // Allocate invoice payment...
                cPurchaseInvoice cPurchase = new cPurchaseInvoice(paymentRemittance.ConnectionBroker, oleConnection, oleTransaction, new ExceptionEnqueued(this.ObjectErrorEnqueued));
                cPurchase.IsNew = false;
                cPurchase.InvoiceID = paymentRemittance.Invoice.InvoiceID;
                cPurchase.Contact.ContactID = paymentRemittance.Supplier.ContactID;
                cPurchase.Refresh(oleConnection, oleTransaction);
                // BasePaid now includes this payment and its discount before anything else is
                // worked out. For example, an invoice with 40 already paid, a payment of 50 and a
                // discount of 5 ends with BasePaid 95.
                cPurchase.BasePaid = cPurchase.BasePaid + paymentRemittance.BaseDiscount + paymentRemittance.BaseValue;
                cPurchase.ConvRate = paymentRemittance.ConvRate;

                // For an unallocated invoice the VAT is taken off the invoice. When that invoice
                // also has nothing paid and a zero total, its old VAT is first kept in vatFree, so
                // the cash-accounting branch below can still share it out.
                if (Functions.Functions.isInvoiceUnallocated(cPurchase.Status))
                {
                    if (cPurchase.BasePaid == 0 && cPurchase.BaseInvoiceTotal == 0)
                        vatFree = cPurchase.BaseVatTotal;

                    // This zeroing applies to every unallocated invoice. vatFree is filled only in
                    // the nested case, so otherwise it stays 0 and the unallocated VAT share below
                    // also comes out as 0.
                    cPurchase.BaseVatTotal = 0;
                }

                cPurchase.Save(oleConnection, oleTransaction);

                // Update bank...
                if (bank.ContactID > 0)
                {
                    // The bank side only moves when the nominal bank account is linked to a bank
                    // contact (ContactID above 0). Both the account's CurrentBalance and the
                    // contact's BalNow drop by the payment converted at ConvRate. For example, a
                    // BaseValue of 100 at a rate of 1.2 takes 120 off each.
                    bank.CurrentBalance -= paymentRemittance.BaseValue * paymentRemittance.ConvRate;
                    bank.Save(oleConnection, oleTransaction);
                    lBank.ContactID = bank.ContactID;
                    lBank.Refresh();
                    lBank.BalNow -= paymentRemittance.BaseValue * paymentRemittance.ConvRate;
                    lBank.Save(oleConnection, oleTransaction);
                }

                // Update supplier...
	            cCustomer oCustomer = new cCustomer();
                // The supplier balance falls by value plus discount at the remittance rate, and
                // the month bucket is picked by the invoice's date, not the payment date. An empty
                // cCustomer fills the customer slot of the shared helper.
                UpdateBalanceForCorrectMonth(ref oCustomer, ref paymentSupplier, cPurchase.TransDate, -1 * ((paymentRemittance.BaseValue + paymentRemittance.BaseDiscount) * paymentRemittance.ConvRate));
                paymentSupplier.BalNow -= (paymentRemittance.BaseValue + paymentRemittance.BaseDiscount) * paymentRemittance.ConvRate;
                paymentSupplier.Save(oleConnection, oleTransaction);
                // Refreshes the cached supplier entry so the master list shows the balance just
                // saved.
                SupplierMasterList.Items(paymentSupplier.ContactID).Refresh(oleConnection, oleTransaction);

                cTransactionLine transLine = new cTransactionLine();
                string vatCode = "";
                if (CashAccounting)
                {
                    // Under cash accounting the VAT code of the invoice's first line stands for
                    // the whole invoice. The invoice must then have at least one line.
                    transLine = (cTransactionLine)cPurchase.Lines[0];
                    vatCode = transLine.VATCode.Code;
                }

                // Update VAT transaction 
                double lNarrativeVAT = 0;
                double nvNetAccounted = 0;
                bool fullyUnallocated = false;
                if (CashAccounting)
                {
                    // Status is read after the save above. The flag picks the way the VAT share is
                    // worked out, and it is also passed to UpdateCASVATTransaction.
                    fullyUnallocated = Functions.Functions.isInvoiceUnallocated(cPurchase.Status);

                    double currentRemittanceInvoicePortion = 0;

                    if (fullyUnallocated == false)
                    {
                        // For an allocated invoice, the share is (value + discount) / invoice
                        // total. For example, 60 paid with no discount on a 120 invoice gives 0.5,
                        // so with 20 of VAT OldVATAllocated is 10.00. A zero payment value or a
                        // zero total leaves the share at 0 and the VAT at 0.
                        if (paymentRemittance.BaseValue != 0 && cPurchase.BaseInvoiceTotal != 0)
                            currentRemittanceInvoicePortion = (paymentRemittance.BaseValue + paymentRemittance.BaseDiscount) / cPurchase.BaseInvoiceTotal;

                        OldVATAllocated = Math.Round(cPurchase.BaseVatTotal * currentRemittanceInvoicePortion, 2);
                    }
                    else
                    {
                        // For an unallocated invoice, the share is measured against BasePaid
                        // (which already includes this payment) plus the absolute payment value,
                        // and then applied to vatFree. For example, BasePaid 0 and a payment of 50
                        // give 50/50 = 1, so all of vatFree is allocated.
                        if (paymentRemittance.BaseValue != 0 && cPurchase.BasePaid + Math.Abs(paymentRemittance.BaseValue) != 0)
                            currentRemittanceInvoicePortion = (paymentRemittance.BaseValue + paymentRemittance.BaseDiscount) / (cPurchase.BasePaid + Math.Abs(paymentRemittance.BaseValue));

                        OldVATAllocated = Math.Round(vatFree * currentRemittanceInvoicePortion, 2);
                    }

                    // Only suppliers whose EEC code is neither "GB" nor "XX" get a notional VAT
                    // amount. It is the net times the rate of VAT code 1 divided by 100, times the
                    // payment share. Formatting with "N" and parsing back rounds it to two
                    // decimals in the current culture. For example, a net of 100 at a rate of 20
                    // with a share of 0.5 gives 10.00. The else below belongs to the inner
                    // fullyUnallocated test.
                    if (paymentSupplier.EECCode.Code != "GB" && paymentSupplier.EECCode.Code != "XX")
                        if (fullyUnallocated == false)
                            nvNetAccounted = double.Parse((cPurchase.BaseInvoiceNet * (GetVatCode(1).Rate / 100) * currentRemittanceInvoicePortion).ToString("N"));

                        else
                            nvNetAccounted = double.Parse((Math.Abs(paymentRemittance.BaseValue + paymentRemittance.BaseDiscount) * (GetVatCode(1).Rate / 100) * currentRemittanceInvoicePortion).ToString("N"));

                    TransactionType arType = (TransactionType)cPurchase.Type;
                    // UpdateCASVATTransaction gets the invoice, the allocated VAT, the gross value
                    // (payment plus discount), the "B" batch reference, the notional VAT and the
                    // unallocated flag. It may change OldVATAllocated and the running totals
                    // through the ref arguments. lNarrativeVAT comes back through its ref argument
                    // and feeds the audit row and NominalCASVAT below.
                    UpdateCASVATTransaction(oleConnection, oleTransaction, arType, paymentRemittance.Supplier.EECCode.Code, cPurchase.InvoiceID, ref OldVATAllocated, ref dblVATAccounted, ref dblNetAccounted, paymentRemittance.BaseValue + paymentRemittance.BaseDiscount, paymentRemittance.TransDate, paymentRemittance.Reference, "B" + nBatchNo, ref dblNewNetAlloc, ref dblNewVATAlloc, ref lNarrativeVAT, nvNetAccounted, fullyUnallocated, lPeriodCls);

                    // Only an import posts its own CASVAT pair here. A batch made through
                    // PostInvoiceListPayments passes false and posts the summed NominalCASVAT
                    // once, after the loop. The pair always balances: minus the new VAT on CASVAT
                    // and plus on CASVATContra.
                    if (TAFImport == true && dblNewVATAlloc != 0)
                    {
                        PostSingleLedgerEntry(oleConnection, oleTransaction, controlAccounts.CASVAT.AccountID, paymentRemittance.TransDate, "BANK", "B" + nBatchNo, -dblNewVATAlloc, objLookupCodes.Counters.LedgerTransNo, TransactionType.Payment, paymentRemittance.Reference, paymentRemittance.ConvRate, lPeriodCls.PeriodId, paymentRemittance.Narrative, 0);
                        PostSingleLedgerEntry(oleConnection, oleTransaction, controlAccounts.CASVATContra.AccountID, paymentRemittance.TransDate, "BANK", "B" + nBatchNo, dblNewVATAlloc, objLookupCodes.Counters.LedgerTransNo, TransactionType.Payment, paymentRemittance.Reference, paymentRemittance.ConvRate, lPeriodCls.PeriodId, paymentRemittance.Narrative, 0);
                    }

                    // When an unallocated invoice is reversed, the VAT is worked out again from
                    // the payment value using the first line's VAT code. It is saved as a
                    // Purchase_UC_Transaction VAT row with net = value − VAT, and then posted as a
                    // balancing CASVAT/CASVATContra pair.
                    if (fullyUnallocated == true && paymentRemittance.ReverseUC == true)
                    {
                        transLine.VATCode.Refresh(oleConnection, oleTransaction);
                        OldVATAllocated = Math.Round(CalculateVATAmount(transLine.VATCode, paymentRemittance.BaseValue), 2);
                        SaveVATTransaction(oleConnection, oleTransaction, "B" + nBatchNo, paymentRemittance.TransDate, cPurchase.InvoiceID,
                                            paymentRemittance.Reference,
                                            transLine.VATCode,
                                            0,
                                            VatLedger.Purchase_UC_Transaction,
                                            OldVATAllocated, OldVATAllocated, paymentRemittance.BaseValue - OldVATAllocated, paymentRemittance.BaseValue - OldVATAllocated);

                        PostSingleLedgerEntry(oleConnection, oleTransaction, controlAccounts.CASVAT.AccountID, paymentRemittance.TransDate, "BANK", "B" + nBatchNo, -OldVATAllocated, objLookupCodes.Counters.LedgerTransNo, TransactionType.Receipt, paymentRemittance.Reference, paymentRemittance.ConvRate, lPeriodCls.PeriodId, paymentRemittance.Narrative, 0);
                        PostSingleLedgerEntry(oleConnection, oleTransaction, controlAccounts.CASVATContra.AccountID, paymentRemittance.TransDate, "BANK", "B" + nBatchNo, OldVATAllocated, objLookupCodes.Counters.LedgerTransNo, TransactionType.Receipt, paymentRemittance.Reference, paymentRemittance.ConvRate, lPeriodCls.PeriodId, paymentRemittance.Narrative, 0);
                    }
                }
                // The document is saved with ledger transaction number 0 (lTrans is not changed
                // above). PostInvoiceListPayments later fills in every zero it finds with the bank
                // entry it posts for the batch.
                paymentRemittance.LedgerTransactionNumber = lTrans;

                paymentRemittance.Save(oleConnection, oleTransaction);

                string sTrType = "";
                int nTrType = 0;
                sTrType = TransactionType.Payment.ToString();
                // Code 5 marks the audit row as a supplier payment. The receipt path below uses 4.
                nTrType = 5;
                auditTrail audit = new auditTrail(oleConnection, oleTransaction,
                                                    "B" + nBatchNo.ToString(),
                                                    nTrType,
                                                    paymentSupplier.Code,
                                                    paymentRemittance.TransDate,
                                                    bank.NominalAccount.AnalysisCode,
                                                    cPurchase.Reference,	//invoicenumber								
                                                    paymentRemittance.Reference, //receiptno
                                                    vatCode,
                                                    (paymentRemittance.BaseValue - OldVATAllocated) * paymentRemittance.ConvRate,
                                                    OldVATAllocated,
                                                    paymentRemittance.BaseDiscount,
                                                    lNarrativeVAT - -OldVATAllocated - nvNetAccounted
                                                );

                // lNarrativeVAT - -OldVATAllocated is lNarrativeVAT + OldVATAllocated. For
                // example, a narrative VAT of 0, an allocated VAT of 10 and a notional VAT of 0
                // add 10 to the running NominalCASVAT. The same figure is written as the last
                // audit column above.
                NominalCASVAT = NominalCASVAT + (lNarrativeVAT - -OldVATAllocated - nvNetAccounted);

                // -1 is the success code checked by callers. 0 means failure.
                return -1;
            }
            catch (Exception exc)
            {
                // The exception's Source is replaced with a timestamp and the method name before
                // it is queued. The 0 returned makes PostInvoiceListPayments throw, which rolls
                // back the whole batch.
                exc.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Financials.appEngine.MakeInvoicePaymentToSupplier()";
                this.exQueue.Add(exc);
                return 0;
            }
        }
       

		#endregion

		#region Payment & Receipt of Unallocated Funds
		/// <summary>
		/// Applies a list of customer receipts as one batch in a transaction this method opens. It
		/// returns -1 on success and PeriodEndLocked, or -2 after a rollback, when a receipt's
		/// period is locked or any step fails. Both lists are read by the same index, and the loop
		/// body runs before the count is checked. So the receipt list must hold at least one item,
		/// and the invoice list and dblInvPaid must be at least as long as it. Ledger and
		/// VATAllocated/NetAllocated are only passed on, not read here.
		/// </summary>
		public int PostInvoiceListReceipts(int Ledger, cSalesInvoiceList m_InvoiceList, cReceiptList m_cReceiptList, int nBatchNo, int m_nPinSlipNo, double VATAllocated, double NetAllocated, ref double NewNetAlloc, ref double NewVATAlloc, double DiscountAmount, double[] dblInvPaid)
		{
		    try
		    {
                cReceipt cReceipt = null;
                cSalesInvoice cInvoice = null;
                
                int nRef = 0, nInvoiceID = 0, nPinSlip = 0;
                bool flag;              
                double receiptTotal = 0, vatTotal = 0;

                int bankNominalAccountID = 0;
                DateTime bankDate = DateTime.Now;
                double bankConvRate = 1;
                string bankReference = "";
                cNarrative bankNarrative = null;

                // Fills m_objConnection and m_objTransaction, which every object built below is
                // bound to. The flag set next marks the transaction as open. On success it is left
                // open and the flag stays true.
                InitializeConnectionAndTransaction();

                cBankAccount lBankAccount = new cBankAccount(m_objConnection.ConnectionObject, m_objTransaction, new ExceptionEnqueued(this.ObjectErrorEnqueued));
                cPeriod lPeriodCls = new cPeriod(ConnectionBroker, m_objConnection.ConnectionObject, m_objTransaction);
                m_hasTransactionBeenInitialized = true;
                cCustomer BankingCustomer = new cCustomer(m_objConnection.ConnectionObject, m_objTransaction, new ExceptionEnqueued(this.ObjectErrorEnqueued));
                // Each pass takes the receipt at index nRef. The bank date, rate, reference and
                // narrative are overwritten every pass, so the batch entries use the last
                // processed receipt's values.
                do
                {
                    cReceipt = new cReceipt(ConnectionBroker);

                    cInvoice = (cSalesInvoice)m_InvoiceList[nRef];
                    cReceipt = (cReceipt)m_cReceiptList[nRef];

                    // The customer is loaded once, from the first receipt, and the same object is
                    // handed by ref to every per-receipt call. The batch therefore assumes a
                    // single customer.
                    if (BankingCustomer.ContactID == 0)
                    {
                        BankingCustomer.ContactID = cReceipt.Customer.ContactID;
                        BankingCustomer.Refresh(m_objConnection.ConnectionObject, m_objTransaction);
                    }
                    bankNominalAccountID = cReceipt.BankAccount.NominalAccount.AccountID;
                    bankDate = cReceipt.TransDate;
                    bankConvRate = cReceipt.ConvRate;
                    bankReference = cReceipt.Reference;
                    bankNarrative = cReceipt.Narrative;


                    // Receipts with neither a value nor a discount are skipped but still count as
                    // handled (flag true), so the loop goes on past them.
                    if (cReceipt.BaseValue != 0 || cReceipt.BaseDiscount != 0)
                    {
                        if (SetPeriodID(m_objConnection.ConnectionObject, m_objTransaction, cReceipt.TransDate, lPeriodCls, PeriodEndLedger.PeriodSalesPurchase, false) == false)
                        {
                            m_objTransaction.Rollback();
                            m_objTransaction = null;
                            m_objConnection = null;
                            m_hasTransactionBeenInitialized = false;
                            return (int)Errors.PeriodEndLocked;
                        }
				        flag = false;

                        // Each receipt is posted through the overload that takes the open
                        // connection and transaction. An import flag of false is passed, and the
                        // shared running VAT and net totals are passed by ref.
                        int iReceipt=ReceiveInvoicePaymentFromCustomer(m_objConnection.ConnectionObject, m_objTransaction, cReceipt, nBatchNo, ref VATAllocated, ref NetAllocated, ref NewNetAlloc, ref NewVATAlloc, dblInvPaid[nRef], false, ref BankingCustomer);
                        // A 0 result is turned into an exception so the catch below rolls
                        // everything back.
                        if (iReceipt == 0)
                            throw new Exception();

                        receiptTotal += cReceipt.BaseValue;
                        vatTotal = vatTotal + NewVATAlloc;

                        // A result of 1 goes straight back to the caller and skips the batch
                        // postings.
                        if (iReceipt == 1)
                            return iReceipt;

                        nInvoiceID = cReceipt.ReceiptID;

                        // A receipt that has an ID after processing stores m_nPinSlipNo in the
                        // PinSlipNo counter and lets the loop continue. A zero ID leaves flag
                        // false, which ends the loop and skips the batch postings below.
                        if (nInvoiceID != 0)
                        {
                            LookupCodes.Counters.PinSlipNo = m_nPinSlipNo;
                            LookupCodes.Counters.Save(m_objConnection.ConnectionObject, m_objTransaction);
                            flag = true;
                        }
                    }
                    else
                        flag = true;

		            // The loop stops after the last receipt or at the first processed receipt
		            // whose ID came back 0.
		            nRef++;
                } while (nRef < m_cReceiptList.Count && flag != false);

                if (flag)
                {
                    // The bank and debtor control pair is posted only when there is something to
                    // book: the total plus the discount is non-zero, or VAT was allocated.
                    if (receiptTotal + DiscountAmount != 0 || vatTotal != 0)
                    {
                        // The bank nominal gets minus the receipt total. The id this returns
                        // becomes the ledger number stamped on the receipts below. If no pair is
                        // posted it stays 0.
                        nPinSlip = PostSingleLedgerEntry(m_objConnection.ConnectionObject, m_objTransaction,
                                            bankNominalAccountID, 
                                            cReceipt.TransDate, 
                                            "BANK", 
                                            "B" + nBatchNo, 
                                            -1 * receiptTotal, 
                                            objLookupCodes.Counters.LedgerTransNo, 
                                            TransactionType.Receipt, 
                                            bankReference,
                                            bankConvRate, 
                                            lPeriodCls.PeriodId, 
                                            bankNarrative,
                                            0
                                        );

                        // The debtor control account gets the receipt total plus the discount. For
                        // example, receipts of 100 and 50 with a discount of 5 post −150 to the
                        // bank and +155 here. The 5 itself is booked by PostDiscount further down.
                        PostSingleLedgerEntry(m_objConnection.ConnectionObject, m_objTransaction,
                                            controlAccounts.DebtorControlAccount.AccountID,
                                            bankDate,
                                            "BANK",
                                            "B" + nBatchNo,
                                            receiptTotal + DiscountAmount,
                                            objLookupCodes.Counters.LedgerTransNo,
                                            TransactionType.Receipt,
                                            bankReference,
                                            bankConvRate,
                                            lPeriodCls.PeriodId,
                                            bankNarrative,
                                            0
                                        );
                    }
                
                    // Under cash accounting, NewVATAlloc as left by the per-receipt calls is
                    // posted once for the batch. CASVAT gets plus and CASVATContra minus, the
                    // reverse of the supplier side.
                    if (CashAccounting && NewVATAlloc != 0)
                    {
                        PostSingleLedgerEntry(m_objConnection.ConnectionObject, m_objTransaction, controlAccounts.CASVAT.AccountID, bankDate, "BANK", "B" + nBatchNo, NewVATAlloc, objLookupCodes.Counters.LedgerTransNo, TransactionType.Receipt, bankReference, bankConvRate, lPeriodCls.PeriodId, bankNarrative, 0);
                        PostSingleLedgerEntry(m_objConnection.ConnectionObject, m_objTransaction, controlAccounts.CASVATContra.AccountID, bankDate, "BANK", "B" + nBatchNo, -NewVATAlloc, objLookupCodes.Counters.LedgerTransNo, TransactionType.Receipt, bankReference, bankConvRate, lPeriodCls.PeriodId, bankNarrative, 0);
                    }
                
                    // Each receipt with a value is reloaded inside the transaction, and only those
                    // still at ledger number 0 get the bank entry's id. A number set during
                    // processing, for example by an import, is kept.
                    foreach (cReceipt rec in m_cReceiptList)
                        if (rec.BaseValue != 0)
                        {
                            rec.Refresh(m_objConnection.ConnectionObject, m_objTransaction);
                            if (rec.NominalLedgerNumber == 0)
                            {
                                rec.NominalLedgerNumber = nPinSlip;
                                rec.Save(m_objConnection.ConnectionObject, m_objTransaction);
                            }
                        }
                }
                // Any discount is booked once for the whole batch against the bank account, looked
                // up by its nominal id. The true argument selects the customer side (the payments
                // method passes false), and the customer is the last receipt's.
                if (DiscountAmount != 0)
                {
                    cNote objCustomerNote = new cNote();
                    cNarrative objNarrative = new cNarrative();
                    objNarrative.Add(bankNarrative);
                    lBankAccount.NominalAccount.AccountID = bankNominalAccountID;
                    lBankAccount.Refresh();

                    if (PostDiscount(m_objConnection.ConnectionObject,
                        m_objTransaction,
                        lBankAccount,
                        true,
                        bankDate,
                        nBatchNo,
                        DiscountAmount,
                        bankReference,
                        1,
                        false,
                        objNarrative,
                        cReceipt.Customer,
                        0)
                        == 1)
                    {
                    }
                }
                return -1;
		    }
		    catch (Exception exc)
		    {

                // Any failure, including the thrown 0 result, rolls back all of the batch's work
                // and clears the connection, transaction and flag, so the next call opens a fresh
                // transaction.
                m_objTransaction.Rollback();
                m_objTransaction = null; 
                m_objConnection = null;
                m_hasTransactionBeenInitialized = false;
                return -2;
		    }
		}

        /// <summary>
        /// Supplier version of the receipts batch, with the same return codes, transaction handling
        /// and requirements on list lengths. It differs in these ways: the remittance type follows
        /// the invoice subtype; every remittance is given the same remittanceCounter number; signs
        /// run the other way; and the cash-accounting VAT comes from the NominalCASVAT total summed
        /// by MakeInvoicePaymentToSupplier, not from NewVATAlloc.
        /// </summary>
        public int PostInvoiceListPayments(int Ledger, cPurchaseInvoiceList m_InvoiceList, cRemittanceList m_cRemittanceList, int nBatchNo, int remittanceCounter, double VATAllocated, double NetAllocated, ref double NewNetAlloc, ref double NewVATAlloc, double DiscountAmount, double[] InvPaid)
        {
            try
            {
                cRemittance cRemittance = null;
                cPurchaseInvoice cInvoice = null;
            
                int nRef = 0, nInvoiceID = 0, nPinSlip = 0;
                bool flag;
                double remittanceTotal = 0, vatTotal = 0;

                int bankNominalAccountID = 0;
                DateTime bankDate = DateTime.Now;
                double bankConvRate = 1;
                string bankReference = "";
                cNarrative bankNarrative = null;
                double currentVATAmount = 0;

                InitializeConnectionAndTransaction();

                m_hasTransactionBeenInitialized = true;
                cPeriod lPeriodCls = new cPeriod(ConnectionBroker, m_objConnection.ConnectionObject, m_objTransaction);
                cBankAccount lBank = new cBankAccount(ConnectionBroker, m_objConnection.ConnectionObject, m_objTransaction);
                cSupplier PayingSupplier = new cSupplier(m_objConnection.ConnectionObject, m_objTransaction, new ExceptionEnqueued(this.ObjectErrorEnqueued));
                do
                {
                    cRemittance = new cRemittance(ConnectionBroker);

                    cInvoice = (cPurchaseInvoice)m_InvoiceList[nRef];
                    cRemittance = (cRemittance)m_cRemittanceList[nRef];

                    if (PayingSupplier.ContactID == 0)
                    {
                        PayingSupplier.ContactID = cRemittance.Supplier.ContactID;
                        PayingSupplier.Refresh(m_objConnection.ConnectionObject, m_objTransaction);
                    }
                    bankNominalAccountID = cRemittance.BankAccount.NominalAccount.AccountID;
                    bankDate = cRemittance.TransDate;
                    bankConvRate = cRemittance.ConvRate;
                    bankReference = cRemittance.Reference;
                    bankNarrative = cRemittance.Narrative;



                    // Credit-note invoices mark their remittance as type 2 and everything else as
                    // type 0, before the remittance is processed and saved.
                    if (cInvoice.SubType == (int)InvoiceSubType.CreditNote)
                        cRemittance.Type = 2;
                    else
                        cRemittance.Type = 0;

                    // Zero-value, zero-discount remittances are skipped but keep the loop going.
                    // Others are checked against the purchase period first.
                    if (cRemittance.BaseValue != 0 || cRemittance.BaseDiscount != 0)
                    {
                        if (SetPeriodID(m_objConnection.ConnectionObject, m_objTransaction, cRemittance.TransDate, lPeriodCls, PeriodEndLedger.PeriodPurchase, false) == false)
                        {
                            m_objTransaction.Rollback();
                            m_objTransaction = null;
                            m_objConnection = null;
                            m_hasTransactionBeenInitialized = false;
                            return (int)Errors.PeriodEndLocked;
                        }

                        flag = false;
                        // All remittances in one batch get the same remittance number.
                        cRemittance.RemittanceNumber = remittanceCounter;

                        // The supplier is loaded once from the first remittance and shared.
                        // currentVATAmount starts at 0 and is added to by each call, so after the
                        // loop it holds the batch's cash-accounting VAT.
                        int iRemittance = MakeInvoicePaymentToSupplier(m_objConnection.ConnectionObject, m_objTransaction, cRemittance, nBatchNo, ref VATAllocated,
                                                        ref NetAllocated, ref NewNetAlloc, ref NewVATAlloc, InvPaid[nRef], false, PayingSupplier, ref currentVATAmount);
                        if (iRemittance == 0)
                            throw new Exception();

                        // A 0 result has already been turned into an exception above, so only
                        // successful remittances reach the total.
                        remittanceTotal += cRemittance.BaseValue;
                        vatTotal = vatTotal + NewVATAlloc;

                        if (iRemittance == 1)
                            return iRemittance;

                        nInvoiceID = cRemittance.RemittanceID;

                        // A remittance that comes back without an ID ends the loop with flag
                        // false, and the batch postings are skipped.
                        if (nInvoiceID != 0)
                            flag = true;
                    }
                    else
                        flag = true;

                    nRef++;
                } while (nRef < m_cRemittanceList.Count && flag != false);

                // The batch entries are posted only when the loop ran to the end without a
                // remittance losing its ID.
                if (flag)
                {
                    // The bank gets plus the remittance total and the creditor control account
                    // gets minus the total plus the discount. For example, payments of 80 and 20
                    // with a discount of 3 post +100 to the bank and −103 to creditors. The 3 is
                    // booked by PostDiscount below.
                    if (remittanceTotal + DiscountAmount != 0)
                    {
                        nPinSlip = PostSingleLedgerEntry(m_objConnection.ConnectionObject, m_objTransaction,
                                                    bankNominalAccountID,
                                                    bankDate,
                                                    "BANK",
                                                    "B" + nBatchNo.ToString(),
                                                    remittanceTotal,
                                                    objLookupCodes.Counters.LedgerTransNo,
                                                    TransactionType.Payment,
                                                    bankReference,
                                                    bankConvRate,
                                                    lPeriodCls.PeriodId,
                                                    bankNarrative,
                                                    0
                                                );

                        PostSingleLedgerEntry(m_objConnection.ConnectionObject, m_objTransaction,
                                                    controlAccounts.CreditorControlAccount.AccountID,
                                                    bankDate,
                                                    "BANK",
                                                    "B" + nBatchNo.ToString(),
                                                    -1 * (remittanceTotal + DiscountAmount),
                                                    objLookupCodes.Counters.LedgerTransNo,
                                                    TransactionType.Payment,
                                                    bankReference,
                                                    bankConvRate,
                                                    lPeriodCls.PeriodId,
                                                    bankNarrative,
                                                    0
                                        );
                    }

                    // The summed VAT is posted once: minus on CASVAT and plus on CASVATContra, the
                    // same direction an import posts per remittance.
                    if (CashAccounting && currentVATAmount != 0)
                    {
                        PostSingleLedgerEntry(m_objConnection.ConnectionObject, m_objTransaction, controlAccounts.CASVAT.AccountID, bankDate, "BANK", "B" + nBatchNo, -currentVATAmount, objLookupCodes.Counters.LedgerTransNo, TransactionType.Payment, bankReference, bankConvRate, lPeriodCls.PeriodId, bankNarrative, 0);
                        PostSingleLedgerEntry(m_objConnection.ConnectionObject, m_objTransaction, controlAccounts.CASVATContra.AccountID, bankDate, "BANK", "B" + nBatchNo, currentVATAmount, objLookupCodes.Counters.LedgerTransNo, TransactionType.Payment, bankReference, bankConvRate, lPeriodCls.PeriodId, bankNarrative, 0);
                    }

                    // Every remittance with a value is reloaded, and any still at ledger
                    // transaction number 0 (as MakeInvoicePaymentToSupplier leaves them) gets the
                    // bank entry's id.
                    foreach (cRemittance rem in m_cRemittanceList)
                        if (rem.BaseValue != 0)
                        {
                            rem.Refresh(m_objConnection.ConnectionObject, m_objTransaction);
                            if (rem.LedgerTransactionNumber == 0)
                            {
                                rem.LedgerTransactionNumber = nPinSlip;
                                rem.Save(m_objConnection.ConnectionObject, m_objTransaction);
                            }
                        }
                }

                // Any discount is booked once against the bank account for the last remittance's
                // supplier. The false argument selects the supplier side.
                if (DiscountAmount != 0)
                {
                    cNote objSupplierNote = new cNote();
                    cNarrative objNarrative = new cNarrative();
                    objNarrative.Add(bankNarrative);
                    lBank.NominalAccount.AccountID = bankNominalAccountID;
                    lBank.Refresh();

                    if (PostDiscount(m_objConnection.ConnectionObject,
                                        m_objTransaction,
                                        lBank,
                                        false,
                                        bankDate,
                                        nBatchNo,
                                        DiscountAmount,
                                        bankReference,
                                        1,
                                        false,
                                        objNarrative,
                                        cRemittance.Supplier,
                                        0)
                                == 1)
                    {
                    }
                }
                return -1;
            }
            catch (Exception exc)
            {
                m_objTransaction.Rollback();
                m_objTransaction = null;
                m_objConnection = null;
                m_hasTransactionBeenInitialized = false;
                return -2;
            }
        }
        #endregion Payment & Receipt of Unallocated Funds

		#region Receiving Payments From Customers

        /// <summary>
        /// Short form used for a single receipt. It posts immediately with the current BankCount
        /// counter as the batch number.
        /// </summary>
        public int ReceiveInvoicePaymentFromCustomer(cReceipt paymentReceipt, bool TAFImport)
        {
            // Set dummy params as import does not have running total info. Not needed for a manual import.
            double dblDummy = 0;

            // BankCount is only read here, not moved on.
            int pinSlipNumber = LookupCodes.Counters.BankCount;

            // The same dblDummy variable is passed to all four ref totals and the invoice-paid
            // amount is 0, so whatever the full overload writes to them is thrown away.
            return ReceiveInvoicePaymentFromCustomer(paymentReceipt, pinSlipNumber, ref dblDummy, ref dblDummy, ref dblDummy, ref dblDummy, 0, TAFImport);
        }

        /// <summary>
        /// Works through the connection broker, not an explicit transaction. It returns -1 on
        /// success, 0 after queuing an exception, and PeriodEndLocked when the sales/purchase
        /// period is locked. Unlike the supplier method, when TAFImport is true it posts its own
        /// bank and debtor entries and records the bank entry's id on the receipt.
        /// </summary>
        public int ReceiveInvoicePaymentFromCustomer(cReceipt paymentReceipt, int nBatchNo, ref double dblVATAccounted, ref double dblNetAccounted,
                                                     ref double dblNewNetAlloc, ref double dblNewVATAlloc, double dblInvPaid, bool TAFImport)
        {
            int pinSlipID = 0;
            double vat = 0.0;

            cBank lBank = new cBank(ConnectionBroker);

            try
            {
                // If there is a valid pnl for a bank or casb account, update it...

                cBankAccount lBankAccount = new cBankAccount(connectBroker, new ExceptionEnqueued(this.ObjectErrorEnqueued));
                // The bank account is found by the receipt's nominal account id, and its ContactID
                // decides below whether the bank balances move.
                lBankAccount.NominalAccount.AccountID = paymentReceipt.BankAccount.NominalAccount.AccountID;
                lBankAccount.Refresh();
	
           
                
                cPeriod lPeriodCls = new cPeriod(ConnectionBroker);
                // The period check comes before the ledger counter moves and before any save, so a
                // locked period changes nothing.
                if (SetPeriodID(paymentReceipt.TransDate, lPeriodCls,	PeriodEndLedger.PeriodSalesPurchase, TAFImport) == false)
                    return (int)Errors.PeriodEndLocked;

                // Each receipt takes the next ledger transaction number, and all entries it posts
                // share it.
                objLookupCodes.Counters.LedgerTransNo = objLookupCodes.Counters.LedgerTransNo + 1;
		

                // Allocate invoice payment...
                cSalesInvoice cSales = new cSalesInvoice(paymentReceipt.ConnectionBroker, new ExceptionEnqueued(this.ObjectErrorEnqueued));
                cSales.IsNew  = false;
                cSales.InvoiceID = paymentReceipt.Invoice.InvoiceID;
				cSales.Contact.ContactID = paymentReceipt.Customer.ContactID;
                cSales.Refresh();
                // BasePaid takes in the receipt value and its discount. For example, 30 already
                // paid plus a receipt of 70 makes 100.
                cSales.BasePaid = cSales.BasePaid + paymentReceipt.BaseDiscount + paymentReceipt.BaseValue;
	            cSales.ConvRate = paymentReceipt.ConvRate;
	            
                // VAT is zeroed only in the reversal case: unallocated, nothing paid and a zero
                // total. Unlike the purchase side, the old VAT is not kept.
                if (Functions.Functions.isInvoiceUnallocated(cSales.Status) && cSales.BasePaid == 0 && cSales.BaseInvoiceTotal == 0) // invoice is being reversed, not a payment to 
                    cSales.BaseVatTotal = 0;
	            
                cSales.Save();

                // Update bank...
                if (lBankAccount.ContactID > 0)
                {
                    // Both bank balances go up by the receipt converted at its rate. For example,
                    // 100 at 1.5 adds 150. They are updated only when the account has a bank
                    // contact.
                    lBankAccount.CurrentBalance = lBankAccount.CurrentBalance + paymentReceipt.BaseValue*paymentReceipt.ConvRate;
                    lBankAccount.Save();
                    lBank.ContactID = lBankAccount.ContactID;
                    lBank.Refresh();
                    lBank.BalNow = lBank.BalNow + paymentReceipt.BaseValue*paymentReceipt.ConvRate;
		            lBank.Save();
                }

                // Update customer...
                cCustomer lCustomer = new cCustomer(connectBroker, new ExceptionEnqueued(this.ObjectErrorEnqueued));
                // The customer is loaded fresh rather than taken from the receipt, so the balance
                // change below starts from the stored figure.
                lCustomer.ContactID = paymentReceipt.Customer.ContactID;
                lCustomer.Refresh();
				cSupplier oSupplier= new cSupplier();
                // The customer balance falls by value plus discount at the receipt rate, and the
                // month bucket follows the invoice date. An empty cSupplier fills the supplier
                // slot.
                UpdateBalanceForCorrectMonth(ref lCustomer, ref oSupplier, cSales.TransDate, -1 * ((paymentReceipt.BaseValue + paymentReceipt.BaseDiscount) * paymentReceipt.ConvRate));
                lCustomer.BalNow = lCustomer.BalNow - (paymentReceipt.BaseValue + paymentReceipt.BaseDiscount)*paymentReceipt.ConvRate;
                lCustomer.Save();
                CustomerMasterList.Items(lCustomer.ContactID).Refresh();

                // When TAFImport is false, no bank or debtor entry is posted here. pinSlipID stays
                // 0, and a batch caller posts the totals and stamps the number later.
                if (TAFImport)
                {
                    // The bank nominal gets minus the receipt value. The returned id is saved on
                    // the receipt as its NominalLedgerNumber.
                    pinSlipID = PostSingleLedgerEntry(
                        lBankAccount.NominalAccount.AccountID,
                        paymentReceipt.TransDate,
                        "BANK",
                        "B" + nBatchNo,
                        -1 * paymentReceipt.BaseValue,
                        objLookupCodes.Counters.LedgerTransNo,
                        TransactionType.Receipt,
                        paymentReceipt.Reference,
                        paymentReceipt.ConvRate,
                        lPeriodCls.PeriodId,
                        paymentReceipt.Narrative,
                        0
                        );

                    // The debtor control account gets value plus discount. For example, a receipt
                    // of 95 with a discount of 5 posts −95 to the bank and +100 here.
                    PostSingleLedgerEntry(
                        controlAccounts.DebtorControlAccount.AccountID,
                        paymentReceipt.TransDate,
                        "BANK",
                        "B" + nBatchNo,
                        paymentReceipt.BaseValue + paymentReceipt.BaseDiscount,
                        objLookupCodes.Counters.LedgerTransNo,
                        TransactionType.Receipt,
                        paymentReceipt.Reference,
                        paymentReceipt.ConvRate,
                        lPeriodCls.PeriodId,
                        paymentReceipt.Narrative,
                        0
                        );
                }

                cTransactionLine transLine = new cTransactionLine();
                string vatCode = "";
                if (CashAccounting)
                {
                    // The first invoice line's VAT code stands for the whole invoice, and it is
                    // written to the audit row.
                    transLine = (cTransactionLine)cSales.Lines[0];
                    vatCode = transLine.VATCode.Code;
                }

                // Update VAT transaction 
                double lNarrativeVAT = 0;
                if (CashAccounting)
                {

                    // For an allocated invoice, the VAT share is BaseVatTotal × (value + discount)
                    // / invoice total, rounded to 2 places. For example, 60 against a 120 invoice
                    // carrying 20 of VAT gives 10.00. A zero value or zero total gives 0.
                    if (!Functions.Functions.isInvoiceUnallocated(cSales.Status))
                    {

                        double currentRemittanceInvoicePortion = 0;

                        if (paymentReceipt.BaseValue != 0 && cSales.BaseInvoiceTotal != 0)
                            currentRemittanceInvoicePortion = (paymentReceipt.BaseValue + paymentReceipt.BaseDiscount) / cSales.BaseInvoiceTotal;

                        vat = Math.Round(cSales.BaseVatTotal * currentRemittanceInvoicePortion, 2);
                        // UpdateCASVATTransaction receives the VAT just worked out and the running
                        // totals by ref, and can change them and lNarrativeVAT.
                        UpdateCASVATTransaction(cSales.InvoiceID, ref vat, ref dblVATAccounted, ref dblNetAccounted, paymentReceipt.BaseValue + paymentReceipt.BaseDiscount, paymentReceipt.TransDate, paymentReceipt.Reference, "B" + nBatchNo, ref dblNewNetAlloc, ref dblNewVATAlloc, ref lNarrativeVAT);
                    }
                    else if (paymentReceipt.ReverseUC == true)
                    {
                        // A reversed unallocated invoice recalculates VAT from the receipt value,
                        // saves a Sales_UC_Transaction row with net = value − VAT, and posts +VAT
                        // to CASVAT and −VAT to CASVATContra. Unallocated invoices without
                        // ReverseUC get no VAT entry, so vat stays 0.
                        transLine.VATCode.Refresh();
                        vat = Math.Round(CalculateVATAmount(transLine.VATCode, paymentReceipt.BaseValue), 2);
                        SaveVATTransaction("B" + nBatchNo, paymentReceipt.TransDate, cSales.InvoiceID,
                                            paymentReceipt.Reference,
                                            transLine.VATCode,
                                            0,
                                            VatLedger.Sales_UC_Transaction,
                                            vat, vat, paymentReceipt.BaseValue - vat, paymentReceipt.BaseValue - vat);

                        PostSingleLedgerEntry(controlAccounts.CASVAT.AccountID, paymentReceipt.TransDate, "BANK", "B" + nBatchNo, vat, objLookupCodes.Counters.LedgerTransNo, TransactionType.Receipt, paymentReceipt.Reference, paymentReceipt.ConvRate, lPeriodCls.PeriodId, paymentReceipt.Narrative, 0);
                        PostSingleLedgerEntry(controlAccounts.CASVATContra.AccountID, paymentReceipt.TransDate, "BANK", "B" + nBatchNo, -vat, objLookupCodes.Counters.LedgerTransNo, TransactionType.Receipt, paymentReceipt.Reference, paymentReceipt.ConvRate, lPeriodCls.PeriodId, paymentReceipt.Narrative, 0);

                    }
                }

                // Holds the import's bank entry id, or 0 for the batch method to fill in.
                paymentReceipt.NominalLedgerNumber = pinSlipID;
                paymentReceipt.Save();

                //	Write to audit...
                string sTrType = "";
                int nTrType = 0;
                sTrType = TransactionType.Receipt.ToString();
                nTrType = 4;
                string strInvNumber = "";
                string strDescription = "";

                strDescription = "Payment rec'd Invoice No. ";
                // The audit description uses the invoice number when GetInvoiceNumber finds one.
                // Otherwise it falls back to the invoice's Reference.
                strInvNumber = GetInvoiceNumber(paymentReceipt.Invoice.InvoiceID);
                if (strInvNumber == "")
                    strDescription = "Payment rec'd for: " + paymentReceipt.Invoice.Reference;
                else
                    strDescription = strDescription + strInvNumber;
                // Code 4 marks a receipt. The net column is (value − VAT) × rate, so 120 with 20
                // of VAT at rate 1 gives 100. The last column is lNarrativeVAT + vat.
                auditTrail audit = new auditTrail(connectBroker,
                                                    "B" + nBatchNo.ToString(),
                                                    nTrType,
                                                    lCustomer.Code,
                                                    paymentReceipt.TransDate,
                                                    lBankAccount.NominalAccount.AnalysisCode,
                                                    strDescription, //invoicenumber								
                                                    paymentReceipt.Reference,	//receiptno
                                                    vatCode,
                                                    (paymentReceipt.BaseValue - vat) * paymentReceipt.ConvRate,
                                                    vat,
                                                    paymentReceipt.BaseDiscount,
                                                    lNarrativeVAT - -vat
                                                );

                // -1 signals success to callers. 0 from the catch signals failure.
                return -1;
            }
            catch(Exception exc)
            {
                // The source is stamped with the time and method name before queuing. A batch
                // caller turns the 0 into a rollback.
                exc.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Financials.appEngine.ReceiveInvoicePaymentFromCustomer()";
                this.exQueue.Add(exc);
                return 0;
            }
        }

		#endregion Receiving Payments From Customers
	}
}
