/*
 * Posts cash received from a customer or paid to a supplier without matching it to any invoice.
 * Each method runs the same sequence. It checks that the period for the transaction date is open
 * and advances the ledger transaction counter. It then posts paired bank and control-account
 * entries, plus cash-accounting VAT entries when CashAccounting is on, and records an authorised
 * invoice with zero net that holds the amount as paid. After that it writes a cash VAT record,
 * updates the contact's balance and unallocated total, saves the receipt or remittance, builds an
 * audit entry, and adjusts the bank and bank-contact balances. The overloads taking
 * forPostingTransactions share m_objConnection, m_objTransaction and
 * m_hasTransactionBeenInitialized with the rest of the class: a caller may begin the transaction
 * first, and every exit clears all three.
 */
using System;
using System.Data.OleDb;
using System.Security.Principal;
using System.Windows.Forms;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME.Codes;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Financials;
using BRAROZO.SME.Financials.Win.Events;
using BRAROZO.SME.Functions;
using BRAROZO.SME.Invoice;
using BRAROZO.SME.Ledger;
using BRAROZO.SME.Licensing;
using BRAROZO.SME.Period;
using BRAROZO.SME.Stock;

namespace BRAROZO.SME.Financials.BusinessLogic
{
	/// <summary>
	/// Summary description for appEngine.
	/// </summary>
	public partial class appEngine
	{
		#region Cash Management

		/// <summary>
		/// Used when user needs to post an un allocated cash receipt
		/// </summary>
		/// <param name="Receipt">Needs to contain the following : Customer, Reference
		/// Narrative and Bank Account</param>
		/// <param name="dblUnallocated">Amount User is entering as un allocated</param>
		/// <param name="dblDiscount">amount of discount if any offered. 
		/// Note: this paramater is disregarded within this method</param>
		/// <param name="nBatchNo">Batch Number, use in order to be able to delete batch</param>
		public int PostUnallocatedCashReceipt(bool forPostingTransactions, cReceipt Receipt,
			double dblUnallocated, double dblDiscount, int nBatchNo, cVATCode VATCode,
			double GrossAmount, bool TAFImport, int nPinSlipNo)
		{
			// Results: -1 after commit, -2 after any exception (with rollback), or the
			// PeriodEndLocked error code when the period is closed.
			try
			{
				// A caller may already have begun the shared transaction; in that case both its
				// connection and transaction must still exist, or the thrown exception lands in
				// the catch and the method returns -2. If none was begun, one is opened here.
				if(m_hasTransactionBeenInitialized)
				{
					if(m_objConnection == null || m_objTransaction == null)
						throw new Exception();
				}
				else
				{
					InitializeConnectionAndTransaction();
				}
				int nLedgerTransactionNumber = 0;

				// The invoice and period objects are bound to the shared connection and
				// transaction, so their reads and writes commit or roll back together with the
				// ledger postings.
				cSalesInvoice objTransaction = new cSalesInvoice(m_objConnection.ConnectionObject
					, m_objTransaction, ObjectErrorEnqueued);
                cTransactionLine objLine = new cTransactionLine(Receipt.ConnectionBroker, VatLedger.SalesLedger);
                cPeriod objPeriod = new cPeriod(ConnectionBroker
                    , m_objConnection.ConnectionObject, m_objTransaction);

				// Finds the period for the receipt date on the sales ledger. A false result means
				// the period is locked, so the transaction is rolled back and the shared state
				// cleared before returning.
				if(!SetPeriodID(m_objConnection.ConnectionObject
                    , m_objTransaction, Receipt.TransDate, objPeriod, PeriodEndLedger.Sales, TAFImport))
				{
					m_objTransaction.Rollback();

					m_objTransaction = null;
					m_objConnection = null;
					m_hasTransactionBeenInitialized = false;
					return (int)Errors.PeriodEndLocked;
				}

				cBankAccount objBank = null;
				cBank objBankContact = new cBank(m_objConnection.ConnectionObject, m_objTransaction);

				// The counter is advanced in memory before any posting. It is persisted only by
				// Counters.Save near the end, inside the same transaction, so a rollback leaves
				// the stored counter unchanged.
				LookupCodes.Counters.LedgerTransNo++;

				// The bank account and its linked bank contact are reloaded within the
				// transaction, so the balance updates at the end start from the stored values.
				objBank = Receipt.BankAccount;
                objBank.Refresh(m_objConnection.ConnectionObject, m_objTransaction);
				objBankContact.ContactID = objBank.ContactID;
				objBankContact.Refresh();

				// dblUnallocated is treated as VAT-inclusive: at a 20% rate, 120 gives 20 VAT and
				// 100 net. dblTotAmt adds these back to the original amount, up to rounding.
				double dblVatAmt = CalculateVATAmount(VATCode, dblUnallocated);
                double dblNAmt = dblUnallocated - dblVatAmt;
				double dblTotAmt = dblNAmt + dblVatAmt;
                int nVatTakenToLedger = 0;

                // A non-empty VAT code string is parsed as an integer and passed to every ledger
                // posting below. A code that is not numeric throws and ends in -2.
                if (VATCode != null)
                {
                    if (VATCode.Code != "")
                    {
                        nVatTakenToLedger = int.Parse(VATCode.Code);
                    }
                }
				// Two entries of equal size and opposite sign: the debtor control account gets the
				// positive total and the bank's nominal account the negative one. Only the bank
				// posting's returned number is kept, as the ledger number stored on the receipt.
				if(dblTotAmt != 0)
				{
					//Post Debtors Entry
					PostSingleLedgerEntry(m_objConnection.ConnectionObject, m_objTransaction, ControlAccounts.DebtorControlAccount.AccountID, 
						Receipt.TransDate, "BANK", "B" + nBatchNo.ToString(), dblTotAmt,
						objLookupCodes.Counters.LedgerTransNo, TransactionType.Receipt, Receipt.Reference
                        , Receipt.ConvRate, objPeriod.PeriodId, nVatTakenToLedger);

					nLedgerTransactionNumber = PostSingleLedgerEntry(m_objConnection.ConnectionObject
                        , m_objTransaction, Receipt.BankAccount.NominalAccount.AccountID
						, Receipt.TransDate, "BANK"
						, "B" + nBatchNo.ToString(), dblTotAmt * -1
						, objLookupCodes.Counters.LedgerTransNo, TransactionType.Receipt, Receipt.Reference
                        , Receipt.ConvRate, objPeriod.PeriodId, nVatTakenToLedger);
				}
				// Under cash accounting the VAT part is also posted as a positive amount to the
				// CAS VAT account and a negative amount to its contra, so these two entries net to
				// zero.
				if (CashAccounting && dblVatAmt != 0)
				{
					PostSingleLedgerEntry(m_objConnection.ConnectionObject, m_objTransaction, ControlAccounts.CASVAT.AccountID,
						Receipt.TransDate, "BANK", "B" + nBatchNo.ToString(), dblVatAmt,
						objLookupCodes.Counters.LedgerTransNo, TransactionType.Receipt, Receipt.Reference
						 , Receipt.ConvRate, objPeriod.PeriodId, nVatTakenToLedger);
					//post the contra
					PostSingleLedgerEntry(m_objConnection.ConnectionObject, m_objTransaction, ControlAccounts.CASVATContra.AccountID,
						Receipt.TransDate, "BANK", "B" + nBatchNo.ToString(), dblVatAmt * -1,
						objLookupCodes.Counters.LedgerTransNo, TransactionType.Receipt, Receipt.Reference
                        , Receipt.ConvRate, objPeriod.PeriodId, nVatTakenToLedger);
				}

				// A zero amount skips the invoice entirely. BasePaid then stays at its default,
				// and the receipt is later marked as not saved.
				if(dblUnallocated != 0)
                {
                    //STRUCTURE TRANSACTION CREATION
                    objTransaction.Contact.ContactID = Receipt.Customer.ContactID;
					// The invoice records the full amount as paid with zero net, so it stands as
					// an open credit for the customer.
					objTransaction.BasePaid = dblUnallocated;

                    // Cash-accounting VAT on the invoice: 100 at 20% gives round(100 / 1.2, 2) =
                    // 83.33, so BaseVatTotal is 16.67. This reads VATCode.Rate, so it needs a VAT
                    // code.
                    if (CashAccounting)
                        objTransaction.BaseVatTotal = Math.Round(dblUnallocated - Math.Round(dblUnallocated / ((VATCode.Rate / 100) + 1), 2), 2);

					objTransaction.TransDate = Receipt.TransDate;
					objTransaction.ConvRate = Receipt.ConvRate;
					objTransaction.Reference = "U/C " + Receipt.Reference;
					objTransaction.Status = (int)TransactionStatus.Authorised;
					// Uses the same counter value that the ledger postings above were given.
					objTransaction.TransactionNumber = objLookupCodes.Counters.LedgerTransNo;
					objTransaction.Type = (int)TransactionType.SaleInvoice;
					objTransaction.SubType = (int)TransactionSubType.Normal;
					objTransaction.BaseInvoiceNet = 0;
					objTransaction.PeriodID = objPeriod.PeriodId;
					// Both the invoice and its line carry the currency code looked up for "GBP",
					// while the conversion rate comes from the receipt.
					objTransaction.CurrCode = GetCurrencyCode("GBP");
					objTransaction.TAFImport = TAFImport;
					

					// The single line points at the bank's nominal account and carries the whole
					// amount as its net value, with the chosen VAT code.
					objLine.NominalAccount.AccountID = Receipt.BankAccount.NominalAccount.AccountID;
					objLine.CurrCode = GetCurrencyCode("GBP");
					objLine.BaseNet = dblUnallocated;
					objLine.VATCode = VATCode;
					objTransaction.Lines.Add(objLine);

					// The InvoiceID read after this save is what links the cash VAT record and the
					// receipt to this invoice.
					objTransaction.Save(m_objConnection.ConnectionObject, m_objTransaction);
				}




				// The cash VAT record is based on GrossAmount, not dblUnallocated, and is written
				// only when a VAT code is given and the gross is non-zero. Example: gross 60 at
				// 20% gives VAT 10 and net 50 for both the invoiced and paid fields.
				double dblVAT = 0;
				if (CashAccounting)
				{
					cVatTrans objCashVat;
					dblVAT = CalculateVATAmount(VATCode, GrossAmount);
					if (VATCode != null)
					{
						objCashVat = new cVatTrans(ConnectionBroker);

						if (GrossAmount != 0)
						{
							objCashVat.BatchRef = "B" + nBatchNo.ToString();
							objCashVat.TransDate = Receipt.TransDate;
							objCashVat.InvoiceID = objTransaction.InvoiceID;
							objCashVat.Reference = Receipt.Reference;
							objCashVat.VATCode.Code = VATCode.Code;
							objCashVat.InvoiceLine = 1;
							objCashVat.InvVAT = dblVAT;
							objCashVat.VATPaid = dblVAT;
							objCashVat.InvNet = GrossAmount - dblVAT;
							objCashVat.NetPaid = GrossAmount - dblVAT;
							// Receipts are filed under the cash-accounting sales VAT ledger; both
							// payment methods use NewFinancialReports instead.
							objCashVat.VatLedger = (int)VatLedger.CashAccountingSales;
							objCashVat.Save(m_objConnection.ConnectionObject, m_objTransaction);
						}
					}
				}


				//*******************************************************************
				//contact 
				//*******************************************************************
				cCustomer objContact = new cCustomer(Receipt.ConnectionBroker, 
					m_objConnection.ConnectionObject, m_objTransaction
					, new ExceptionEnqueued(this.ObjectErrorEnqueued));
				
				objContact.MessageQueue.NewException +=new ExceptionEnqueued(ObjectErrorEnqueued);
				//get contact details
				objContact.ContactID = Receipt.Customer.ContactID;
				objContact.Refresh();

				// UpdateBalanceForCorrectMonth takes a customer and then a supplier, so an empty
				// supplier fills the second slot. The customer's history for the receipt's month
				// is reduced by the converted amount.
				cSupplier objUnPurchaseContact = new cSupplier();

				//Updates the historic values of the month the receipt was processed
				UpdateBalanceForCorrectMonth(ref objContact, ref objUnPurchaseContact, 
					Receipt.TransDate, -dblUnallocated * Receipt.ConvRate);


				// The balance falls by the converted amount while Unallocated grows by the
				// unconverted amount: 50 at rate 2 lowers BalNow by 100 and raises Unallocated by
				// 50.
				objContact.BalNow += -dblUnallocated * Receipt.ConvRate;
				objContact.Unallocated += dblUnallocated;
				objContact.LastInvoiceDate = Receipt.TransDate;
				objContact.Save(m_objConnection.ConnectionObject, m_objTransaction);

				//*******************************************************************

				if(objTransaction.BasePaid != 0)
				{
					// Reached only when the invoice was built (non-zero amount). The receipt
					// stores the bank posting's ledger number, the paid amount and the invoice
					// link, and the pin slip counter takes the caller's number.
					Receipt.NominalLedgerNumber = nLedgerTransactionNumber;
					Receipt.BaseValue = objTransaction.BasePaid;
					Receipt.Invoice.InvoiceID = objTransaction.InvoiceID;
					Receipt.Save(m_objConnection.ConnectionObject, m_objTransaction);

					LookupCodes.Counters.PinSlipNo = nPinSlipNo;
				}
				else
				{
					// With no invoice, the receipt is not saved and its ID is set to -1 for the
					// caller to read.
					Receipt.ReceiptID = -1;
				}
				// Persists the counters, including the advanced ledger transaction number, inside
				// the transaction.
				LookupCodes.Counters.Save(m_objConnection.ConnectionObject, m_objTransaction);


				//Audit Trail Bit
				string strTransType = "";
				int nTransType = 0;
				Dates objDates = new Dates();

				strTransType = TransactionType.Receipt.ToString();
				nTransType = (int)AuditType.Receipt; //Unallocated Cash

				// Audit VAT is recomputed from the converted receipt value: BaseValue 120 at rate
				// 1 and 20% gives 20, so the audit amount is 100. This step reads VATCode.Rate and
				// needs a VAT code.
				dblVAT = Math.Round(Receipt.BaseValue * Receipt.ConvRate - (Receipt.BaseValue * Receipt.ConvRate / ((VATCode.Rate / 100) + 1)),2);

				if(Receipt.BaseValue != 0 || dblVAT != 0)
				{
					cNote C = new cNote();
                    // The first narrative note is reused when present, with "U/C" replacing null
                    // or empty text. With no notes, a new note carries "U/C".
                    if (Receipt.Narrative.Count > 0)
                    {
                        C = (cNote)Receipt.Narrative[0];
                        if (C.Narrative == null || C.Narrative == "")
                            C.Narrative = "U/C";
                    }
					else
					{
						C.Narrative = "U/C";
					}
					// The audit entry gets the batch reference, the contact's code, the bank's
					// analysis code and the amount net of VAT. Its last argument is the VAT part
					// of dblUnallocated, not dblVAT.
					auditTrail objAudit = new auditTrail(
						m_objConnection.ConnectionObject, m_objTransaction
						, "B" + nBatchNo.ToString(), nTransType, objContact.Code, Receipt.TransDate, 
						Receipt.BankAccount.NominalAccount.AnalysisCode, C.Narrative, 
						Receipt.Reference, VATCode.Code.ToString(), 
						Math.Round(Receipt.BaseValue * Receipt.ConvRate - dblVAT, 2), 0, 0, dblVatAmt);
				}

				//update bank account balance
				objBank.CurrentBalance += dblUnallocated * Receipt.ConvRate;
				objBank.Save(m_objConnection.ConnectionObject, m_objTransaction);

				//update contact banks balance
				if(objBank.ContactID != 0)
				{
					// Only a bank linked to a contact has that contact's balance raised, by the
					// same converted amount added to the bank balance.
					objBankContact.ContactID = objBank.ContactID;
					objBankContact.Refresh();
					objBankContact.BalNow += dblUnallocated * Receipt.ConvRate;
					objBankContact.Save(m_objConnection.ConnectionObject, m_objTransaction);
				}

				// Commit happens only after every write, so an exception anywhere before it rolls
				// all of them back, counters included.
				m_objTransaction.Commit();

				return -1;
			}
			catch(Exception exp)
			{
				// The exception is not rethrown; callers see only -2.
				if(m_objTransaction !=null)
					m_objTransaction.Rollback();

				return -2;						
			}
			finally
			{
				// Clearing the shared state on every exit means the next call opens a new
				// transaction, unless a caller begins one again.
				m_hasTransactionBeenInitialized = false;
				m_objTransaction = null;
				m_objConnection = null;
			}
		}

		/// <summary>
		/// Extracts VAT from a VAT-inclusive amount, rounded to two places: gross 240 at rate 20
		/// gives 240 - 200 = 40. A null code counts as rate 0 and gives 0. A negative gross gives
		/// negative VAT: -120 at 20% gives -20.
		/// </summary>
		public double CalculateVATAmount(cVATCode VATCode, double GrossAmount)
		{
			double VATAmt = 0;
			double VATRate = 0;
			
			if (VATCode != null)
				VATRate = VATCode.Rate;

			VATAmt = Math.Round(GrossAmount - (GrossAmount / ((VATRate / 100) + 1)), 2);
			return VATAmt;

		}


		/// <summary>
		/// Uses the bank counter as the batch number and a zero gross amount, so no cash VAT record
		/// is written.
		/// </summary>
		public int PostUnallocatedCashPayment(cRemittance Payment, double dblUnallocated, double dblDiscount, cVATCode VATCode)
		{
			int nBatchNo = LookupCodes.Counters.BankCount;

			return PostUnallocatedCashPayment(Payment, dblUnallocated, dblDiscount, nBatchNo, VATCode, 0.0);

		}
		/// <summary>
		/// Follows the same steps as the transactional payment overload, but each object saves on
		/// its own through the connection broker. There is no commit or rollback, and exceptions
		/// reach the caller, so a failure midway leaves earlier writes in place. Returns -1 or the
		/// PeriodEndLocked code.
		/// </summary>
		public int PostUnallocatedCashPayment(cRemittance Payment, double dblUnallocated, 
			double dblDiscount, int nBatchNo, cVATCode VATCode, double GrossAmount)
		{
			cPurchaseInvoice objTransaction = new cPurchaseInvoice(Payment.ConnectionBroker, ObjectErrorEnqueued);
            cTransactionLine objLine = new cTransactionLine(Payment.ConnectionBroker, VatLedger.PurchaseLedger);
            cPeriod objPeriod = new cPeriod(ConnectionBroker);

			
			// The period is checked against the purchase ledger, and the import flag is always
			// false for payments.
			if(!SetPeriodID(Payment.TransDate, objPeriod, PeriodEndLedger.Purchase, false))
			{
				return (int)Errors.PeriodEndLocked;
			}
			


			int nLedgerTransactionNumber = 0;


			// This new bank account object is replaced by Payment.BankAccount just below.
			cBankAccount objBank = new cBankAccount(ConnectionBroker);
			cBank objBankContact = new cBank(ConnectionBroker);

			objLookupCodes.Counters.LedgerTransNo++;

			objBank = Payment.BankAccount;
            objBank.Refresh();
			objBankContact.ContactID = objBank.ContactID;
			objBankContact.Refresh();

			double dblVatAmt = CalculateVATAmount(VATCode, dblUnallocated);
            double dblNAmt = dblUnallocated - dblVatAmt;
			double dblTotAmt = dblNAmt + dblVatAmt;
            int nVatTakenToLedger = 0;

            if (VATCode != null)
            {
                if (VATCode.Code != "")
                {
                    nVatTakenToLedger = int.Parse(VATCode.Code);
                }
            }
			// Mirror of the receipt posting: the creditor control account gets the negative total
			// and the bank's nominal account the positive one. The bank entry's number is kept for
			// the remittance.
			if(dblTotAmt != 0)
			{
				//Post creditors Entry
				PostSingleLedgerEntry(ControlAccounts.CreditorControlAccount.AccountID, Payment.TransDate
					, "BANK", "B" + nBatchNo.ToString()
					, dblTotAmt * -1, objLookupCodes.Counters.LedgerTransNo, TransactionType.Payment, Payment.Reference
					, Payment.ConvRate, objPeriod.PeriodId, nVatTakenToLedger);

				nLedgerTransactionNumber = PostSingleLedgerEntry(Payment.BankAccount.NominalAccount.AccountID
					, Payment.TransDate, "BANK"
					, "B" + nBatchNo.ToString(), dblTotAmt
					, objLookupCodes.Counters.LedgerTransNo, TransactionType.Payment, Payment.Reference
                    , Payment.ConvRate, objPeriod.PeriodId, nVatTakenToLedger);
			}
			// For payments the CAS VAT account gets the negative VAT and its contra the positive.
			if (CashAccounting && dblVatAmt != 0)
			{
				PostSingleLedgerEntry(ControlAccounts.CASVAT.AccountID, Payment.TransDate, "BANK", "B" + nBatchNo.ToString(),
					dblVatAmt * -1, objLookupCodes.Counters.LedgerTransNo, TransactionType.Payment, Payment.Reference
                     , Payment.ConvRate, objPeriod.PeriodId, nVatTakenToLedger);
				//post the contra
				PostSingleLedgerEntry(ControlAccounts.CASVATContra.AccountID, Payment.TransDate, "BANK", "B" + nBatchNo.ToString(),
					dblVatAmt, objLookupCodes.Counters.LedgerTransNo, TransactionType.Payment, Payment.Reference
                    , Payment.ConvRate, objPeriod.PeriodId, nVatTakenToLedger);
			}
			if(dblUnallocated != 0)
			{
				//STRUCTURE TRANSACTION CREATION
				objTransaction.Contact.ContactID = Payment.Supplier.ContactID;
				objTransaction.BasePaid = dblUnallocated;

                // Only the divided amount is rounded here: 100 at 20% gives 100 - 83.33 = 16.67,
                // to floating-point precision.
                if (CashAccounting)
                    objTransaction.BaseVatTotal = dblUnallocated - Math.Round(dblUnallocated / ((VATCode.Rate / 100) + 1), 2);

				objTransaction.TransDate = Payment.TransDate;
				objTransaction.ConvRate = Payment.ConvRate;
				objTransaction.Reference = "U/C " + Payment.Reference;
				objTransaction.Status = (int)TransactionStatus.Authorised;
				objTransaction.TransactionNumber = objLookupCodes.Counters.LedgerTransNo;
				objTransaction.Type = (int)TransactionType.PurchaseInvoice;
				objTransaction.SubType = (int)TransactionSubType.Normal;
				objTransaction.BaseInvoiceNet = 0;
				objTransaction.PeriodID = objPeriod.PeriodId;
				objTransaction.CurrCode = GetCurrencyCode("GBP");
				

				objLine.NominalAccount.AccountID = Payment.BankAccount.NominalAccount.AccountID;
				objLine.CurrCode = GetCurrencyCode("GBP");
				objLine.BaseNet = dblUnallocated;
				objLine.VATCode = VATCode;
				objTransaction.Lines.Add(objLine);

				objTransaction.Save();
			}
			double dblVAT = 0;
			if (CashAccounting)
			{
				cVatTrans objCashVat;
				dblVAT = CalculateVATAmount(VATCode, GrossAmount);
				if (VATCode != null)
				{
					objCashVat = new cVatTrans(ConnectionBroker);

					if (GrossAmount != 0)
					{
						objCashVat.BatchRef = "B" + nBatchNo.ToString();
						objCashVat.TransDate = Payment.TransDate;
						objCashVat.InvoiceID = objTransaction.InvoiceID;
						objCashVat.Reference = Payment.Reference;
						objCashVat.VATCode.Code = VATCode.Code;
						objCashVat.InvoiceLine = 1;
						objCashVat.InvVAT = dblVAT;
						objCashVat.VATPaid = dblVAT;
						objCashVat.InvNet = GrossAmount - dblVAT;
						objCashVat.NetPaid = GrossAmount - dblVAT;
						objCashVat.VatLedger = (int)VatLedger.NewFinancialReports;
						objCashVat.Save();
					}
				}
			}



			//*******************************************************************
			//contact 
			//*******************************************************************
			cSupplier objContact = new cSupplier(Payment.ConnectionBroker, ObjectErrorEnqueued);
			
			objContact.MessageQueue.NewException +=new ExceptionEnqueued(ObjectErrorEnqueued);

			//get contact details
			objContact.ContactID = Payment.Supplier.ContactID;
			objContact.Refresh();

			// An empty customer fills the first slot of UpdateBalanceForCorrectMonth, so the
			// supplier's history for the payment's month is adjusted.
			cCustomer objUnPurchaseContact = new cCustomer();

			//Updates the historic values of the month the payment was processed
			UpdateBalanceForCorrectMonth(ref objUnPurchaseContact, ref objContact, 
				Payment.TransDate, -dblUnallocated * Payment.ConvRate);


			// The supplier's balance and unallocated total move the same way a customer's do on a
			// receipt.
			objContact.BalNow += -dblUnallocated * Payment.ConvRate;
			objContact.Unallocated += dblUnallocated;
			objContact.LastInvoiceDate = Payment.TransDate;
			objContact.Save();

			//*******************************************************************



			if(objTransaction.BasePaid != 0)
			{
				Payment.LedgerTransactionNumber = nLedgerTransactionNumber;
				Payment.BaseValue = objTransaction.BasePaid;
				Payment.Invoice.InvoiceID = objTransaction.InvoiceID;
				Payment.Save();
			}
			else
			{
				// With no invoice, the remittance is not saved and its ID is set to -1.
				Payment.RemittanceID = -1;
			}
			objLookupCodes.Counters.Save();

			//Audit Trail Bit
			string strTransType = "";
			int nTransType = 0;
			Dates objDates = new Dates();

			strTransType = TransactionType.Payment.ToString();
			// This overload uses the PaymentUnallocatedCash audit type; the transactional one uses
			// PaymentUnallocatedCashUK.
			nTransType = (int)AuditType.PaymentUnallocatedCash; //Unallocated Cash payment

			// A null VAT code counts as rate 0 here and gives an empty VAT code in the audit
			// entry.
			dblVAT = Math.Round(Payment.BaseValue * Payment.ConvRate - (Payment.BaseValue * Payment.ConvRate / (((VATCode == null ? 0 : VATCode.Rate) / 100) + 1)),2);
			if(Payment.BaseValue != 0 || dblVAT != 0)
			{
				cNote C = new cNote();
				if(Payment.Narrative.Count > 0)
				{
					C = (cNote)Payment.Narrative[0];
					// Only a null narrative is replaced by "U/C"; an empty string is kept as it
					// is.
					if(C.Narrative == null)
						C.Narrative = "U/C";
				}
				else
				{
					C.Narrative = "U/C";
				}
				auditTrail objAudit = new auditTrail(
					connectBroker, "B" + nBatchNo.ToString(), nTransType, objContact.Code, Payment.TransDate, 
					Payment.BankAccount.NominalAccount.AnalysisCode, C.Narrative, 
					Payment.Reference, VATCode == null ? "" : VATCode.Code.ToString(), 
					Math.Round(Payment.BaseValue * Payment.ConvRate - dblVAT, 2), 0, 0, dblVatAmt);
			}

			// The bank balance, and the balance of any linked bank contact, fall by the converted
			// payment.
			objBank.CurrentBalance -= dblUnallocated * Payment.ConvRate;
			objBank.Save();


			if(objBank.ContactID != 0)
			{
				objBankContact.ContactID = objBank.ContactID;
				objBankContact.Refresh();
				objBankContact.BalNow -= dblUnallocated * Payment.ConvRate;
				objBankContact.Save();
			}

			return -1;
		}

		/// <summary>
		/// Transactional form of the payment posting, with the same return codes as the receipt
		/// method. Its extra step is a VAT adjustment for suppliers whose EEC code is not "GB".
		/// </summary>
		public int PostUnallocatedCashPayment(bool forPostingTransactions , cRemittance Payment, double dblUnallocated
			, double dblDiscount, int nBatchNo, cVATCode VATCode, double GrossAmount)
		{
			try
			{
				if(m_hasTransactionBeenInitialized)
				{
					if(m_objConnection == null || m_objTransaction == null)
						throw new Exception();
				}
				else
				{
					InitializeConnectionAndTransaction();
				}

				cPurchaseInvoice objTransaction = new cPurchaseInvoice(Payment.ConnectionBroker
					, m_objConnection.ConnectionObject, m_objTransaction, ObjectErrorEnqueued);
                cTransactionLine objLine = new cTransactionLine(Payment.ConnectionBroker, VatLedger.PurchaseLedger);
                cPeriod objPeriod = new cPeriod(ConnectionBroker, m_objConnection.ConnectionObject, m_objTransaction);
			
				// If the purchase-ledger period is locked, the transaction is rolled back and the
				// shared state cleared before returning.
				if(!SetPeriodID(m_objConnection.ConnectionObject, m_objTransaction, Payment.TransDate, objPeriod, 
					PeriodEndLedger.Purchase, false))
				{
					m_objTransaction.Rollback();
					m_objTransaction = null;
					m_objConnection = null;
					m_hasTransactionBeenInitialized = false;
					return (int)Errors.PeriodEndLocked;
				}

				int nLedgerTransactionNumber = 0;
								
				cBankAccount objBank = null;
				cBank objBankContact = new cBank(m_objConnection.ConnectionObject, m_objTransaction);

				objLookupCodes.Counters.LedgerTransNo++;
				
				objBank = Payment.BankAccount;
                objBank.Refresh(m_objConnection.ConnectionObject, m_objTransaction);
				objBankContact.ContactID = objBank.ContactID;
				objBankContact.Refresh();

				double dblVatAmt = CalculateVATAmount(VATCode, dblUnallocated);
				double dblNAmt = dblUnallocated - dblVatAmt;
				double dblTotAmt = dblNAmt + dblVatAmt;
                int nVatTakenToLedger = 0;

                if (VATCode != null)
                {
                    if (VATCode.Code != "")
                    {
                        nVatTakenToLedger = int.Parse(VATCode.Code);
                    }
                }

				if(dblTotAmt != 0)
				{
					//Post creditors Entry
					PostSingleLedgerEntry(m_objConnection.ConnectionObject, m_objTransaction, ControlAccounts.CreditorControlAccount.AccountID, 
						Payment.TransDate, "BANK", "B" + nBatchNo.ToString(), dblTotAmt * -1
						, objLookupCodes.Counters.LedgerTransNo, TransactionType.Payment, Payment.Reference,
						Payment.ConvRate,objPeriod.PeriodId, nVatTakenToLedger);

					nLedgerTransactionNumber = PostSingleLedgerEntry(m_objConnection.ConnectionObject, m_objTransaction
						, Payment.BankAccount.NominalAccount.AccountID
						, Payment.TransDate, "BANK", "B" + nBatchNo.ToString()
						, dblTotAmt, objLookupCodes.Counters.LedgerTransNo, TransactionType.Payment, Payment.Reference,
						Payment.ConvRate,objPeriod.PeriodId, nVatTakenToLedger);
				}
				if (CashAccounting && dblVatAmt != 0)
				{
					PostSingleLedgerEntry(m_objConnection.ConnectionObject, m_objTransaction, ControlAccounts.CASVAT.AccountID, Payment.TransDate,
						"BANK", "B" + nBatchNo.ToString(),
						dblVatAmt * -1, objLookupCodes.Counters.LedgerTransNo, TransactionType.Payment, Payment.Reference
						 , Payment.ConvRate, objPeriod.PeriodId, nVatTakenToLedger);
					//post the contra
					PostSingleLedgerEntry(m_objConnection.ConnectionObject, m_objTransaction, ControlAccounts.CASVATContra.AccountID, 
						Payment.TransDate, "BANK", "B" + nBatchNo.ToString(),
						dblVatAmt, objLookupCodes.Counters.LedgerTransNo, TransactionType.Payment, Payment.Reference
						, Payment.ConvRate, objPeriod.PeriodId, nVatTakenToLedger);
				}
				// Builds the purchase invoice with zero net that holds the payment as paid. A zero
				// amount leaves BasePaid at its default, so the remittance is later not saved.
				if(dblUnallocated != 0)
				{
					//STRUCTURE TRANSACTION CREATION
					objTransaction.Contact.ContactID = Payment.Supplier.ContactID;
					objTransaction.BasePaid = dblUnallocated;


                    if (CashAccounting)
                        objTransaction.BaseVatTotal = dblUnallocated - Math.Round(dblUnallocated / ((VATCode.Rate / 100) + 1), 2);

					objTransaction.TransDate = Payment.TransDate;
					objTransaction.ConvRate = Payment.ConvRate;
					objTransaction.Reference = "U/C " + Payment.Reference;
					objTransaction.Status = (int)TransactionStatus.Authorised;
					objTransaction.TransactionNumber = objLookupCodes.Counters.LedgerTransNo;
					objTransaction.Type = (int)TransactionType.PurchaseInvoice;
					objTransaction.SubType = (int)TransactionSubType.Normal;
					objTransaction.BaseInvoiceNet = 0;
					objTransaction.PeriodID = objPeriod.PeriodId;
					objTransaction.CurrCode = GetCurrencyCode("GBP");
				

					objLine.NominalAccount.AccountID = Payment.BankAccount.NominalAccount.AccountID;
					objLine.CurrCode = GetCurrencyCode("GBP");
					objLine.BaseNet = dblUnallocated;
					objLine.VATCode = VATCode;
					objTransaction.Lines.Add(objLine);

					objTransaction.Save(m_objConnection.ConnectionObject, m_objTransaction);
				}




				double dblVAT = 0;
				if (CashAccounting)
				{
					cVatTrans objCashVat;
					dblVAT = CalculateVATAmount(VATCode, GrossAmount);
					if (VATCode != null)
					{
						objCashVat = new cVatTrans(ConnectionBroker);

						if (GrossAmount != 0)
						{
							objCashVat.BatchRef = "B" + nBatchNo.ToString();
							objCashVat.TransDate = Payment.TransDate;
							objCashVat.InvoiceID = objTransaction.InvoiceID;
							objCashVat.Reference = Payment.Reference;
							objCashVat.VATCode.Code = VATCode.Code;
							objCashVat.InvoiceLine = 1;
							objCashVat.InvVAT = dblVAT;
							objCashVat.VATPaid = dblVAT;
							objCashVat.InvNet = GrossAmount - dblVAT;
							objCashVat.NetPaid = GrossAmount - dblVAT;
							objCashVat.VatLedger = (int)VatLedger.NewFinancialReports;
							objCashVat.Save(m_objConnection.ConnectionObject, m_objTransaction);
						}
					}
				}




				//*******************************************************************
				//contact 
				//*******************************************************************
				cSupplier objContact = new cSupplier(Payment.ConnectionBroker
					, m_objConnection.ConnectionObject, m_objTransaction
					, new ExceptionEnqueued(this.ObjectErrorEnqueued));
			
				objContact.MessageQueue.NewException += new ExceptionEnqueued(ObjectErrorEnqueued);

				//get contact details
				objContact.ContactID = Payment.Supplier.ContactID;
				objContact.Refresh();

				cCustomer objUnPurchaseContact = new cCustomer();

				//Updates the historic values of the month the payment was processed
				UpdateBalanceForCorrectMonth(ref objUnPurchaseContact, ref objContact, 
					Payment.TransDate, -dblUnallocated * Payment.ConvRate);


				objContact.BalNow += -dblUnallocated * Payment.ConvRate;
				objContact.Unallocated += dblUnallocated;
				objContact.LastInvoiceDate = Payment.TransDate;
				objContact.Save(m_objConnection.ConnectionObject, m_objTransaction);

				//*******************************************************************



				if(objTransaction.BasePaid != 0)
				{
					Payment.LedgerTransactionNumber = nLedgerTransactionNumber;
					Payment.BaseValue = objTransaction.BasePaid;
					Payment.Invoice.InvoiceID = objTransaction.InvoiceID;
					Payment.Save(m_objConnection.ConnectionObject, m_objTransaction);
				}
				else
				{
					Payment.RemittanceID = -1;
				}


				//Adjust the VAT on payments to suppliers outside the UK
				if(CashAccounting && objContact.EECCode.Code != "GB")
					UpdateVATonEUPurchases(m_objConnection.ConnectionObject, m_objTransaction, 
						objTransaction.InvoiceID, GetVatCode((int)VatLedger.PurchaseLedger).Rate,
						GetVatCode((int)VatLedger.NewFinancialReports).Code,
						(int)VatLedger.NewFinancialReports,true);

				
				// The EU adjustment just above runs before the counters are saved. It runs under
				// cash accounting only, for suppliers whose EEC code is not "GB", and passes the
				// new invoice, the purchase-ledger VAT rate and the NewFinancialReports code.
				objLookupCodes.Counters.Save(m_objConnection.ConnectionObject, m_objTransaction);


				//Audit Trail Bit
				string strTransType = "";
				int nTransType = 0;
				Dates objDates = new Dates();

				strTransType = TransactionType.Payment.ToString();
				nTransType = (int)AuditType.PaymentUnallocatedCashUK; //Unallocated Cash payment

				// This overload reads VATCode.Rate and VATCode.Code directly for the audit entry,
				// so it needs a VAT code.
				dblVAT = Math.Round(Payment.BaseValue * Payment.ConvRate - (Payment.BaseValue * Payment.ConvRate / ((VATCode.Rate / 100) + 1)),2);
				if(Payment.BaseValue != 0 || dblVAT != 0)
				{
					cNote C = new cNote();
					if(Payment.Narrative.Count > 0)
					{
						C = (cNote)Payment.Narrative[0];
						if(C.Narrative == null)
							C.Narrative = "U/C";
					}
					else
					{
						C.Narrative = "U/C";
					}
					auditTrail objAudit = new auditTrail(
						m_objConnection.ConnectionObject, m_objTransaction, "B" + nBatchNo.ToString(), nTransType, objContact.Code, Payment.TransDate, 
						Payment.BankAccount.NominalAccount.AnalysisCode, C.Narrative, 
						Payment.Reference, VATCode.Code.ToString(), 
						Math.Round(Payment.BaseValue * Payment.ConvRate - dblVAT, 2), 0, 0, dblVatAmt);
				}

				// Same balance reduction as the overload above, but saved inside the shared
				// transaction.
				objBank.CurrentBalance -= dblUnallocated * Payment.ConvRate;
				objBank.Save(m_objConnection.ConnectionObject, m_objTransaction);


				if(objBank.ContactID != 0)
				{
					objBankContact.ContactID = objBank.ContactID;
					objBankContact.Refresh();
					objBankContact.BalNow -= dblUnallocated * Payment.ConvRate;
					objBankContact.Save(m_objConnection.ConnectionObject, m_objTransaction);
				}

				// The commit covers all writes, including the EU VAT adjustment. Any earlier
				// exception rolls them back and returns -2.
				m_objTransaction.Commit();

				return -1;
			}
			catch(Exception exp)
			{
				if(m_objTransaction != null)
					m_objTransaction.Rollback();

				return -2;
			}
			finally
			{
				m_hasTransactionBeenInitialized = false;
				m_objConnection = null;
				m_objTransaction = null;
			}
		}

		#endregion

	}
}
