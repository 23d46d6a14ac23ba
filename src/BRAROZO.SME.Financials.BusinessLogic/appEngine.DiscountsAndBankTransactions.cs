/*
 * Posts settlement discounts and bank receipts or payments into the ledger through
 * PostSingleLedgerEntry. Alongside the entries it updates the shared ledger transaction counter,
 * VAT transaction records, bank balances and the audit trail. Each posting first resolves the
 * accounting period with SetPeriodID and stops with Errors.PeriodEndLocked when that period is
 * closed. The OleDb overloads and the bIncBatch overload route writes through one connection and
 * transaction. The bIncBatch path keeps that transaction in m_objConnection, m_objTransaction and
 * m_hasTransactionBeenInitialized across calls, so several postings, SaveBankAccount and a final
 * SaveLookUpCodesCounters call commit or roll back together.
 */
using System;
using System.Data;
using System.Data.OleDb;

using BRAROZO;
using BRAROZO.Core.DataAccess;

using BRAROZO.SME.ClientSynch;
using BRAROZO.SME.Period;
using BRAROZO.SME.Stock;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Invoice;
using BRAROZO.SME.Ledger;
using BRAROZO.SME.Licensing;
using BRAROZO.SME.Codes;
using BRAROZO.SME.Financials.Win.Events;

namespace BRAROZO.SME.Financials.BusinessLogic 
{
	public partial class appEngine
	{
		#region PostDiscount : 

/// <summary>
/// posts a discount given or received
/// </summary>
/// <param name="BankAcc"></param>
/// <param name="Sales"></param>
/// <param name="transDate"></param>
/// <param name="batchRef"></param>
/// <param name="baseAmount"></param>
/// <param name="userRef"></param>
/// <param name="convRate"></param>
/// <param name="bUseDraftTable"></param>
/// <param name="narrList"></param>
/// <param name="Contact"></param>
/// <param name="remittanceCounter"></param>
/// <returns></returns>
		public int PostDiscount(cBankAccount BankAcc, bool Sales, DateTime transDate, int batchRef, double baseAmount, string userRef, 
			double convRate, bool bUseDraftTable, cNarrative narrList, object Contact, int remittanceCounter)
		{
			int nAccountId, nBankAccount;
			double dTotal = 0.0;
			TransactionType nTransacType;
			
			// The period object is filled in by SetPeriodID below, and its PeriodId is what the
			// ledger entry is filed under.
			cPeriod thisPeriod = new cPeriod(ConnectionBroker);
			cBank bank = new cBank(connectBroker);
			
			nBankAccount = BankAcc.NominalAccount.AccountID;
			// The ledger transaction number is advanced in memory here and only persisted by
			// Counters.Save after the entry is posted.
			objLookupCodes.Counters.LedgerTransNo ++;
			bool success;
			// This first branch picks which ledger's period lock applies: sales discounts are
			// checked against the sales ledger, purchase discounts against the purchase ledger.
			// The dTotal set here is replaced below before anything reads it.
			if (Sales)
			{
				nTransacType = TransactionType.Sales_Discount;
				success = SetPeriodID(transDate, thisPeriod, PeriodEndLedger.SalesLedger, false);
				dTotal = baseAmount * convRate;
			}
			else
			{
				nTransacType = TransactionType.Purchase_Discount;
				success = SetPeriodID(transDate,thisPeriod,PeriodEndLedger.PurchaseLedger, false);
				dTotal = -1.0 * baseAmount * convRate;
			}
			// A closed period ends the call before any entry, counter save or audit record is
			// written.
			if (!success)
			{
				return (int)Errors.PeriodEndLocked;
			}
			
			// Sales discounts go to the discount control account with a negated total, purchase
			// discounts to the discount received account with a positive one. Example: baseAmount
			// 10 at convRate 1.5 posts -15 for a sale and +15 for a purchase.
			if (Sales)
			{
				nAccountId = ControlAccounts.DiscountControlAccount.AccountID;
				nTransacType = TransactionType.Sales_Discount;
				dTotal = -1.0 * baseAmount * convRate;
			}
			else
			{
				nAccountId = ControlAccounts.DiscountReceivedAccount.AccountID;
				nTransacType = TransactionType.Purchase_Discount;
				dTotal = baseAmount * convRate;
			}

			// Only the discount side is posted here, with "BANK" as the ledger reference and B
			// plus the batch number as the batch reference. convRate is passed alongside a total
			// that is already converted.
			PostSingleLedgerEntry(nAccountId, transDate, "BANK", "B" + batchRef.ToString(), dTotal, 
				Int32.Parse(objLookupCodes.Counters.LedgerTransNo.ToString()),
				nTransacType, 
				userRef, convRate, thisPeriod.PeriodId, narrList, 0);

			// Persists the advanced transaction number once the entry exists.
			objLookupCodes.Counters.Save();
			
			string tranTypeTxt = "";
			int tranTypeNo = 0;
			Dates datesObj = new Dates();			

			tranTypeTxt = nTransacType.ToString();
			tranTypeNo = (int)nTransacType;
			cNominalAccount nominal = new cNominalAccount(connectBroker);
			string analysis = "";
			cCustomer objCust = new cCustomer(connectBroker);
			cSupplier objSup = new cSupplier(connectBroker);
			// The nominal account is fetched only for its analysis code in the audit record.
			nominal = GetNominalAccount(nAccountId);
			// Contact must be a cCustomer for sales and a cSupplier for purchases, otherwise the
			// cast throws.
			if (Sales)
			{
				objCust = (cCustomer)Contact;
				// The audit amount is dTotal rounded to two places, so a sale of 10 at rate 1.5 is
				// recorded as -15.00.
				auditTrail audit = new auditTrail(connectBroker, "B" + batchRef.ToString(),
					tranTypeNo,
					objCust.Code,
					transDate, nominal.AnalysisCode, "Discount Given",
					userRef, analysis, System.Math.Round(dTotal, 2), 0.0, 0.0, 0.0);
			}
			else
			{
				objSup = (cSupplier)Contact;
				auditTrail audit = new auditTrail(connectBroker, "B" + batchRef.ToString(),
					tranTypeNo,
					objSup.Code,
					transDate, nominal.AnalysisCode, "Discount Received",
					userRef, analysis, System.Math.Round(dTotal, 2), 0.0, 0.0, 0.0);
			}
			
			// -1 signals success; failures other than a locked period surface as exceptions, since
			// this overload has no catch.
			return -1;
		}

		/// <summary>
		/// PostDiscount with oleConnection and oleTransaction
		/// </summary>
		/// <param name="oleConnection"></param>
		/// <param name="oleTransaction"></param>
		/// <param name="BankAcc"></param>
		/// <param name="Sales"></param>
		/// <param name="transDate"></param>
		/// <param name="batchRef"></param>
		/// <param name="baseAmount"></param>
		/// <param name="userRef"></param>
		/// <param name="convRate"></param>
		/// <param name="bUseDraftTable"></param>
		/// <param name="narrList"></param>
		/// <param name="Contact"></param>
		/// <param name="remittanceCounter"></param>
		/// <returns></returns>
		public int PostDiscount(OleDbConnection oleConnection, OleDbTransaction oleTransaction, cBankAccount BankAcc, bool Sales, DateTime transDate, int batchRef, double baseAmount, string userRef, 
			double convRate, bool bUseDraftTable, cNarrative narrList, object Contact, int remittanceCounter)
		{
			int nAccountId, nBankAccount;
			double dTotal = 0.0;
			TransactionType nTransacType;
			
			// Period, counters, ledger entry and audit record all use the caller's connection and
			// transaction, so the caller decides when they commit. The nominal, customer and
			// supplier objects below are still built on the broker.
			cPeriod thisPeriod = new cPeriod( ConnectionBroker, oleConnection, oleTransaction);
			cBank bank = new cBank(oleConnection, oleTransaction);
			
			nBankAccount = BankAcc.NominalAccount.AccountID;
			objLookupCodes.Counters.LedgerTransNo ++;
			bool success;
			if (Sales)
			{
				nTransacType = TransactionType.Sales_Discount;
				success = SetPeriodID(oleConnection, oleTransaction, transDate, thisPeriod, PeriodEndLedger.SalesLedger, false);
				dTotal = baseAmount * convRate;
			}
			else
			{
				nTransacType = TransactionType.Purchase_Discount;
				success = SetPeriodID(transDate,thisPeriod,PeriodEndLedger.PurchaseLedger, false);
				dTotal = -1.0 * baseAmount * convRate;
			}
			if (!success)
			{
				return (int)Errors.PeriodEndLocked;
			}
			
			if (Sales)
			{
				nAccountId = ControlAccounts.DiscountControlAccount.AccountID;
				nTransacType = TransactionType.Sales_Discount;
				dTotal = -1.0 * baseAmount * convRate;
			}
			else
			{
				nAccountId = ControlAccounts.DiscountReceivedAccount.AccountID;
				nTransacType = TransactionType.Purchase_Discount;
				dTotal = baseAmount * convRate;
			}

			PostSingleLedgerEntry(oleConnection, oleTransaction, nAccountId, transDate, "BANK", "B" + batchRef.ToString(), dTotal, 
				Int32.Parse(objLookupCodes.Counters.LedgerTransNo.ToString()),
				nTransacType, 
				userRef, convRate, thisPeriod.PeriodId, narrList, 0);

			// The counter save joins the caller's transaction, so a rollback by the caller also
			// discards the saved transaction number.
			objLookupCodes.Counters.Save(oleConnection, oleTransaction);
			
			string tranTypeTxt = "";
			int tranTypeNo = 0;
			Dates datesObj = new Dates();			

			tranTypeTxt = nTransacType.ToString();
			tranTypeNo = (int)nTransacType;
			cNominalAccount nominal = new cNominalAccount(connectBroker);
			string analysis = "";
			cCustomer objCust = new cCustomer(connectBroker);
			cSupplier objSup = new cSupplier(connectBroker);
			nominal = GetNominalAccount(nAccountId);
			if (Sales)
			{
				objCust = (cCustomer)Contact;
				// Unlike the broker overload, the sales audit amount is negated here: a sale of 10
				// at rate 1.5 is recorded as 15.00 while its ledger entry is -15.
				auditTrail audit = new auditTrail(oleConnection, oleTransaction, "B" + batchRef.ToString(),
					tranTypeNo,
					objCust.Code,
					transDate, nominal.AnalysisCode, "Discount Given",
					userRef, analysis, System.Math.Round(-dTotal, 2), 0.0, 0.0, 0.0);
			}
			else
			{
				objSup = (cSupplier)Contact;
				auditTrail audit = new auditTrail(oleConnection, oleTransaction, "B" + batchRef.ToString(),
					tranTypeNo,
					objSup.Code,
					transDate, nominal.AnalysisCode, "Discount Received",
					userRef, analysis, System.Math.Round(dTotal, 2), 0.0, 0.0, 0.0);
			}
			
			return -1;
		}

		#endregion

		#region PostBankTransaction - non batch

		/// <summary>
		/// Returns -1 when every line is posted, Errors.PeriodEndLocked when a line falls in a
		/// closed period, and 0 when an exception is caught and queued. Lines posted before a stop
		/// are not reversed by this method.
		/// </summary>
		public int PostBankTransaction(cJournalList ReceiptList, int nBankAccountNomId, int nBatchNo, bool bReceipt)
		{
			int nStatNomId;
			int nLineNo = 0;
			int nSignForValue;

			double dTaxableNet = 0.0;
			cVatTrans objVatTrans = new cVatTrans(ConnectionBroker);
			cBankAccount bankAcc = new cBankAccount(ConnectionBroker);
			cPeriod thisPeriod = new cPeriod(ConnectionBroker);
			cBank banks = new cBank(ConnectionBroker);


			cNote note = new cNote();
			// The initial value is replaced by Receipt or Payment in both branches below.
			TransactionType tranType = TransactionType.Invoice_Sale;

			// Receipts use sign -1 and payments +1. Every posted amount is multiplied by it, so
			// the same arithmetic yields mirror-image entries for the two directions.
			if (bReceipt)
			{
				nSignForValue = -1;
				tranType = TransactionType.Receipt;
			}
			else
			{
				nSignForValue = 1;
				tranType = TransactionType.Payment;
			}

			try
			{
				// Loads the bank account by its nominal id so that its analysis code, balance and
				// contact id are available.
				bankAcc.NominalAccount.AccountID = nBankAccountNomId;
				bankAcc.Refresh();

				bool success;
				
				foreach(cJournalItem ledgerItem in ReceiptList)
				{
					// Lines whose amount and VAT add to zero are skipped entirely and get no
					// transaction number, for example 0 and 0, or 20 and -20.
					if (ledgerItem.BaseAmount + ledgerItem.BaseVATAmount != 0)
					{
						// Only the first narrative note feeds the audit text. A line without
						// narrative reuses the previous line's note, or an empty cNote if there
						// was none.
						if (ledgerItem.Narrative.Count > 0)
							note = (cNote) ledgerItem.Narrative[0];

						// Both branches check the nominal ledger's period lock.
						if (bReceipt)
							success = SetPeriodID(ledgerItem.TransDate, thisPeriod, PeriodEndLedger.NominalLedger, false);
						else
							success = SetPeriodID(ledgerItem.TransDate, thisPeriod, PeriodEndLedger.NominalLedger, false);
                        
						if (!success)
						{
							return (int)Errors.PeriodEndLocked;
						}
						// Each posted line gets its own ledger transaction number, shared by all
						// of its entries, and the batch reference B plus the batch number.
						LookupCodes.Counters.LedgerTransNo ++;
						ledgerItem.TransactionNumber = LookupCodes.Counters.LedgerTransNo;
						ledgerItem.BatchRef = "B" + nBatchNo.ToString();	
						int nCode = 0;
						// A missing or empty VAT code posts as 0, and a non-numeric code makes
						// Int32.Parse throw into the catch below.
						if (ledgerItem.VATCode != null) if (ledgerItem.VATCode.Code != "") nCode = Int32.Parse(ledgerItem.VATCode.Code);
						// Worked receipt (sign -1) with BaseAmount 120 and BaseVATAmount 20: the
						// bank gets -120, the line's nominal account +100 and the VAT account +20
						// below, which sum to zero. A payment flips each sign. BaseAmount
						// therefore acts as the gross amount including VAT.
						PostSingleLedgerEntry(nBankAccountNomId, ledgerItem.TransDate, ledgerItem.LedgerRef, ledgerItem.BatchRef,
							nSignForValue * ledgerItem.BaseAmount, 
							ledgerItem.TransactionNumber, 
							tranType, 
							ledgerItem.UserReference, 1.0, thisPeriod.PeriodId, ledgerItem.Narrative, nCode);

						PostSingleLedgerEntry(ledgerItem.NominalAccount.AccountID, ledgerItem.TransDate, ledgerItem.LedgerRef, ledgerItem.BatchRef,
							nSignForValue * (-(ledgerItem.BaseAmount - ledgerItem.BaseVATAmount)), 
							ledgerItem.TransactionNumber, 
							tranType, ledgerItem.UserReference, 1.0, thisPeriod.PeriodId, ledgerItem.Narrative, nCode);

						// Under cash accounting, a non-zero VAT amount also posts an equal and
						// opposite pair to CASVAT and its contra, for example +20 and -20 on a
						// receipt.
						if ((CashAccounting) && (ledgerItem.BaseVATAmount != 0.0))
						{
							PostSingleLedgerEntry(ControlAccounts.CASVAT.AccountID, ledgerItem.TransDate, ledgerItem.LedgerRef, ledgerItem.BatchRef,
								nSignForValue * (-ledgerItem.BaseVATAmount), 
								ledgerItem.TransactionNumber, 
								tranType, ledgerItem.UserReference, 1.0, thisPeriod.PeriodId, ledgerItem.Narrative, nCode);

							PostSingleLedgerEntry(ControlAccounts.CASVATContra.AccountID, ledgerItem.TransDate, ledgerItem.LedgerRef, ledgerItem.BatchRef, 
								nSignForValue * ledgerItem.BaseVATAmount, 
								ledgerItem.TransactionNumber,
								tranType, ledgerItem.UserReference, 1.0, thisPeriod.PeriodId, ledgerItem.Narrative, nCode);
						}

						if ((ledgerItem.BaseVATAmount != 0.0) || (ledgerItem.BaseAmount != 0.0))
						{
							nStatNomId = ControlAccounts.VatNominalAccount.AccountID;

							if (ledgerItem.BaseVATAmount != 0.0)
								PostSingleLedgerEntry (nStatNomId, ledgerItem.TransDate, ledgerItem.LedgerRef, ledgerItem.BatchRef,
									nSignForValue*(-ledgerItem.BaseVATAmount), 
									ledgerItem.TransactionNumber, tranType, ledgerItem.UserReference, 1.0, thisPeriod.PeriodId, ledgerItem.Narrative, nCode);	

							// A VAT record is written only when the line carries a VAT code
							// object. One cVatTrans instance is reused, and InvoiceLine counts
							// such lines across the list starting from 1.
							if (ledgerItem.VATCode != null)
							{
								nLineNo ++;
								objVatTrans.BatchRef = ledgerItem.BatchRef;
								objVatTrans.TransDate = ledgerItem.TransDate;
								// The ledger transaction number doubles as the VAT record's
								// invoice id, which ties it to the entries above.
								objVatTrans.InvoiceID = ledgerItem.TransactionNumber;
								objVatTrans.Reference = ledgerItem.UserReference;
								objVatTrans.VATCode.Code = ledgerItem.VATCode.Code;
								objVatTrans.InvoiceLine = nLineNo;
								objVatTrans.InvVAT = ledgerItem.BaseVATAmount;
								objVatTrans.VATPaid = ledgerItem.BaseVATAmount;
								// Net is gross less VAT, matching the nominal entry, and the
								// invoiced and paid amounts are set equal.
								objVatTrans.InvNet = ledgerItem.BaseAmount - ledgerItem.BaseVATAmount;
								objVatTrans.NetPaid = ledgerItem.BaseAmount - ledgerItem.BaseVATAmount;
								if (bReceipt)
									objVatTrans.VatLedger = (int)VatLedger.BankReceipt;
								else
									objVatTrans.VatLedger = (int)VatLedger.BankPayment;
								objVatTrans.Save();
							}
						}
						// Accumulates gross amounts, and the bank balance is adjusted once after
						// the loop.
						dTaxableNet = dTaxableNet + ledgerItem.BaseAmount;
						// Bank balance must be the aggregate
						LookupCodes.Counters.Save();
						// AUDIT TRAIL
						string tranTypeTxt = "";
						int tranTypeNo = 0;
						Dates datesObj = new Dates();			
						if (bReceipt)
						{
							tranTypeTxt = TransactionType.Receipt.ToString();
							tranTypeNo = (int)TransactionType.Receipt;
						}
						else
						{
							tranTypeTxt = TransactionType.Payment.ToString();
							tranTypeNo = (int)TransactionType.Payment;
						}

						// Audit values are converted with the line's ConversionRate, whereas the
						// ledger entries above are posted at rate 1.0. The unconverted
						// BaseVATAmount is passed as the final argument.
						auditTrail audit = new auditTrail(connectBroker, ledgerItem.BatchRef,
							tranTypeNo,
							bankAcc.NominalAccount.AnalysisCode,
							ledgerItem.TransDate, ledgerItem.NominalAccount.AnalysisCode, note.Narrative,
							ledgerItem.UserReference, ledgerItem.VATCode != null ? ledgerItem.VATCode.Code : "", 
							(ledgerItem.BaseAmount - ledgerItem.BaseVATAmount) * ledgerItem.ConversionRate,
							ledgerItem.BaseVATAmount * ledgerItem.ConversionRate, 
							0
							, ledgerItem.BaseVATAmount);
					}
				}
				
				// A receipt totalling 120 raises CurrentBalance by 120, since -(-1) * 120 = 120. A
				// payment lowers it by the same rule.
				bankAcc.CurrentBalance += -nSignForValue*dTaxableNet;
				bankAcc.Save();

				//if the contact is non atomic then balances will go off because db will be locked
				//also this is just a running balance not the real balance of the contacts unreconciled amounts
				if (bankAcc.ContactID != 0)
				{
					// The linked bank contact's BalNow gets the same adjustment as the account
					// balance.
					banks.ContactID = bankAcc.ContactID;
					banks.Refresh();
					banks.BalNow += -nSignForValue * dTaxableNet;
					banks.Save();
				}
				
				return -1;
			}
			catch (Exception sysExp)
			{
				// The exception is stamped with the time and a method label, queued on exQueue and
				// reported as 0 instead of being rethrown.
				sysExp.Source = System.DateTime.Now.ToShortDateString() + " " +
					System.DateTime.Now.ToShortTimeString() + 
					" : BRAROZO.SME.Financials.BusinessLogice.appEngine.PostServiceInvoice()";
				exQueue.Add(sysExp);
				return 0;
			}
		}
		#endregion
		#region Overload for bIncBatch
		
		/// <summary>
		/// PostBankTransaction overload that allow a transaction that is distributed over multiple objects
		/// </summary>
		/// <param name="bIncBatch"></param>
		/// <param name="ReceiptList"></param>
		/// <param name="nBankAccountNomId"></param>
		/// <param name="nBatchNo"></param>
		/// <param name="bReceipt"></param>
		/// <returns></returns>
		public int PostBankTransaction(bool bIncBatch,cJournalList ReceiptList, int nBankAccountNomId, int nBatchNo, bool bReceipt)
		{
			// Makes the same postings as the non-batch overload, but every write shares one OleDb
			// transaction held in the class fields. With bIncBatch false the transaction is
			// committed and the fields are cleared at the end. With true it stays open, so later
			// calls or SaveBankAccount can add to it and a SaveLookUpCodesCounters method can
			// commit it. A locked period or an exception rolls back the whole transaction, earlier
			// batched calls included.
			try
			{
				int nStatNomId;
				int nLineNo = 0;
				int nSignForValue;

				double dTaxableNet = 0.0;
				cVatTrans objVatTrans = new cVatTrans(ConnectionBroker);
				cBankAccount bankAcc = null;
				cPeriod thisPeriod = null;
				cBank banks = null;


				cNote note = new cNote();
				TransactionType tranType = TransactionType.Invoice_Sale;

				if (bReceipt)
				{
					nSignForValue = -1;
					tranType = TransactionType.Receipt;
				}
				else
				{
					nSignForValue = 1;
					tranType = TransactionType.Payment;
				}
                
				bool success;

				// Only the first call in a batch opens a connection and begins a transaction;
				// later calls reuse the stored ones.
				if (!m_hasTransactionBeenInitialized)
				{
					int transObjIndex = 0;

					m_objConnection = null;
					m_objTransaction = null;

					m_objConnection =  dataLayer.FindOpenConnection(ConnectionBroker,ref transObjIndex);
					m_objConnection.Initialise();
					// If the connection is not open, no transaction is begun, and the null check
					// below throws so that the catch resets the fields.
					if(m_objConnection.ConnectionObject.State == ConnectionState.Open)
						m_objTransaction = m_objConnection.ConnectionObject.BeginTransaction();

					m_hasTransactionBeenInitialized = true;
				}

				bankAcc = new cBankAccount(ConnectionBroker, m_objConnection.ConnectionObject, m_objTransaction);
				banks = new cBank(m_objConnection.ConnectionObject, m_objTransaction);

				if((m_objConnection == null) || (m_objTransaction == null))
					throw new Exception();

				bankAcc.NominalAccount.AccountID = nBankAccountNomId;
				bankAcc.Refresh();

				foreach(cJournalItem ledgerItem in ReceiptList)
				{
					// A fresh period object bound to the shared transaction is created for each
					// line.
					thisPeriod = new cPeriod(ConnectionBroker, m_objConnection.ConnectionObject, m_objTransaction);

					if (ledgerItem.BaseAmount + ledgerItem.BaseVATAmount != 0)
					{
						if (ledgerItem.Narrative.Count > 0)
							note = (cNote) ledgerItem.Narrative[0];

						if (bReceipt)
							success = SetPeriodID(m_objConnection.ConnectionObject, m_objTransaction, ledgerItem.TransDate, thisPeriod, PeriodEndLedger.NominalLedger, false);
						else
							success = SetPeriodID(m_objConnection.ConnectionObject, m_objTransaction, ledgerItem.TransDate, thisPeriod, PeriodEndLedger.NominalLedger, false);
                        
						// A closed period rolls back everything posted so far in the batch and
						// clears the shared state, so the next call starts a new transaction.
						if (!success)
						{
							m_objTransaction.Rollback();
							m_hasTransactionBeenInitialized = false;
							m_objConnection = null;
							m_objTransaction = null;
							return (int)Errors.PeriodEndLocked;
						}
						// The counter is advanced in memory and persisted inside the shared
						// transaction further down.
						LookupCodes.Counters.LedgerTransNo ++;
						ledgerItem.TransactionNumber = LookupCodes.Counters.LedgerTransNo;

						ledgerItem.BatchRef = "B" + nBatchNo.ToString();
						
						int nCode = 0;
						if (ledgerItem.VATCode != null) if (ledgerItem.VATCode.Code != "") nCode = Int32.Parse(ledgerItem.VATCode.Code);
						PostSingleLedgerEntry(m_objConnection.ConnectionObject, m_objTransaction, nBankAccountNomId, ledgerItem.TransDate, ledgerItem.LedgerRef, ledgerItem.BatchRef,
							nSignForValue * ledgerItem.BaseAmount, 
							ledgerItem.TransactionNumber, 
							tranType, 
							ledgerItem.UserReference, 1.0, thisPeriod.PeriodId, ledgerItem.Narrative, nCode);

						PostSingleLedgerEntry(m_objConnection.ConnectionObject, m_objTransaction, ledgerItem.NominalAccount.AccountID, ledgerItem.TransDate, ledgerItem.LedgerRef, ledgerItem.BatchRef,
							nSignForValue * (-(ledgerItem.BaseAmount - ledgerItem.BaseVATAmount)), 
							ledgerItem.TransactionNumber, 
							tranType, ledgerItem.UserReference, 1.0, thisPeriod.PeriodId, ledgerItem.Narrative, nCode);

						if ((CashAccounting) && (ledgerItem.BaseVATAmount != 0.0))
						{
							PostSingleLedgerEntry(m_objConnection.ConnectionObject, m_objTransaction, ControlAccounts.CASVAT.AccountID, ledgerItem.TransDate, ledgerItem.LedgerRef, ledgerItem.BatchRef,
								nSignForValue * (-ledgerItem.BaseVATAmount), 
								ledgerItem.TransactionNumber, 
								tranType, ledgerItem.UserReference, 1.0, thisPeriod.PeriodId, ledgerItem.Narrative, nCode);

							PostSingleLedgerEntry(m_objConnection.ConnectionObject, m_objTransaction, ControlAccounts.CASVATContra.AccountID, ledgerItem.TransDate, ledgerItem.LedgerRef, ledgerItem.BatchRef, 
								nSignForValue * ledgerItem.BaseVATAmount, 
								ledgerItem.TransactionNumber,
								tranType, ledgerItem.UserReference, 1.0, thisPeriod.PeriodId, ledgerItem.Narrative, nCode);
						}

						if ((ledgerItem.BaseVATAmount != 0.0) || (ledgerItem.BaseAmount != 0.0))
						{
							nStatNomId = ControlAccounts.VatNominalAccount.AccountID;

							if (ledgerItem.BaseVATAmount != 0.0)
								PostSingleLedgerEntry (m_objConnection.ConnectionObject, m_objTransaction, nStatNomId, ledgerItem.TransDate, ledgerItem.LedgerRef, ledgerItem.BatchRef,
									nSignForValue*(-ledgerItem.BaseVATAmount), 
									ledgerItem.TransactionNumber, tranType, ledgerItem.UserReference, 1.0, thisPeriod.PeriodId, ledgerItem.Narrative, nCode);	

							if (ledgerItem.VATCode != null)
							{
								nLineNo ++;
								objVatTrans.BatchRef = ledgerItem.BatchRef;
								objVatTrans.TransDate = ledgerItem.TransDate;
								objVatTrans.InvoiceID = ledgerItem.TransactionNumber;
								objVatTrans.Reference = ledgerItem.UserReference;
								objVatTrans.VATCode.Code = ledgerItem.VATCode.Code;
								objVatTrans.InvoiceLine = nLineNo;
								objVatTrans.InvVAT = ledgerItem.BaseVATAmount;
								objVatTrans.VATPaid = ledgerItem.BaseVATAmount;
								objVatTrans.InvNet = ledgerItem.BaseAmount - ledgerItem.BaseVATAmount;
								objVatTrans.NetPaid = ledgerItem.BaseAmount - ledgerItem.BaseVATAmount;
								if (bReceipt)
									objVatTrans.VatLedger = (int)VatLedger.BankReceipt;
								else
									objVatTrans.VatLedger = (int)VatLedger.BankPayment;
								objVatTrans.Save(m_objConnection.ConnectionObject, m_objTransaction);
							}
						}
						// Lines posted to the bank account's own analysis code are left out of the
						// balance adjustment. Other lines accumulate their gross amount as in the
						// non-batch overload.
						if (bankAcc.NominalAccount.AnalysisCode != ledgerItem.NominalAccount.AnalysisCode)
							dTaxableNet = dTaxableNet + ledgerItem.BaseAmount;
						// Bank balance must be the aggregate
						LookupCodes.Counters.Save(m_objConnection.ConnectionObject, m_objTransaction);
						// AUDIT TRAIL
						string tranTypeTxt = "";
						int tranTypeNo = 0;
						Dates datesObj = new Dates();			
						if (bReceipt)
						{
							tranTypeTxt = TransactionType.Receipt.ToString();
							tranTypeNo = (int)TransactionType.Receipt;
						}
						else
						{
							tranTypeTxt = TransactionType.Payment.ToString();
							tranTypeNo = (int)TransactionType.Payment;
						}

						auditTrail audit = new auditTrail(m_objConnection.ConnectionObject, m_objTransaction, ledgerItem.BatchRef,
							tranTypeNo,
							bankAcc.NominalAccount.AnalysisCode,
							ledgerItem.TransDate, ledgerItem.NominalAccount.AnalysisCode, note.Narrative,
							ledgerItem.UserReference, ledgerItem.VATCode != null ? ledgerItem.VATCode.Code : "", 
							(ledgerItem.BaseAmount - ledgerItem.BaseVATAmount) * ledgerItem.ConversionRate,
							ledgerItem.BaseVATAmount * ledgerItem.ConversionRate, 
							0
							, ledgerItem.BaseVATAmount);
					}
				}
				
				bankAcc.CurrentBalance += -nSignForValue*dTaxableNet;
				bankAcc.Save(m_objConnection.ConnectionObject, m_objTransaction);

				//if the contact is non atomic then balances will go off because db will be locked
				//also this is just a running balance not the real balance of the contacts unreconciled amounts
				if (bankAcc.ContactID != 0)
				{
					banks.ContactID = bankAcc.ContactID;
					banks.Refresh();
					banks.BalNow += -nSignForValue * dTaxableNet;
					banks.Save(m_objConnection.ConnectionObject, m_objTransaction);
				}

				// Commits only when this call is not part of a continuing batch.
				if(!bIncBatch)
				{
					m_objTransaction.Commit();
					m_objConnection = null;
					m_objTransaction = null;
					m_hasTransactionBeenInitialized = false;
				}
				
				return -1;
			}
			catch (Exception sysExp)
			{
				sysExp.Source = System.DateTime.Now.ToShortDateString() + " " +
					System.DateTime.Now.ToShortTimeString() + 
					" : BRAROZO.SME.Financials.BusinessLogice.appEngine.PostServiceInvoice()";
				exQueue.Add(sysExp);

				// The rollback discards this call's writes and those of earlier batched calls. The
				// fields are then cleared so the next call opens a new transaction.
				if(m_objTransaction != null)
				{
					m_objTransaction.Rollback();
				}
				m_hasTransactionBeenInitialized = false;
				m_objConnection = null;
				m_objTransaction = null;
				return 0;
			}
		}

#endregion

#region Save helpers

		/// <summary>
		/// Saves the bank account inside the shared transaction, starting one if no batch is open,
		/// and leaves it uncommitted for a later call to commit. Returns whatever cBankAccount.Save
		/// returns. On failure it rolls back, clears the shared fields and rethrows.
		/// </summary>
		public int SaveBankAccount(cBankAccount bankAccount)
		{
			try
			{
				if(!m_hasTransactionBeenInitialized)
				{
					int transObjIndex = 0;
					m_objConnection = null;
					m_objTransaction = null;

					m_objConnection =  dataLayer.FindOpenConnection(ConnectionBroker,ref transObjIndex);
					m_objConnection.Initialise();
					if(m_objConnection.ConnectionObject.State == ConnectionState.Open)
						m_objTransaction = m_objConnection.ConnectionObject.BeginTransaction();

					m_hasTransactionBeenInitialized = true;
				}

				if((m_objConnection == null) || (m_objTransaction == null))
					throw new Exception();

				return bankAccount.Save(m_objConnection.ConnectionObject,m_objTransaction);
			}
			catch(Exception exp)
			{
				m_hasTransactionBeenInitialized = false;
				m_objTransaction.Rollback();

				m_objConnection = null;
				m_objTransaction = null;

				throw exp;
			}
		}

		/// <summary>
		/// Closes a batch by saving the counters in the already open shared transaction and
		/// committing it. Returns the result of counters.Save, or 0 if the save did not complete. A
		/// failed save or commit rolls the transaction back, and the exception is not rethrown.
		/// </summary>
		public int SaveLookUpCodesCountersForJournalEntries(cCounters counters)
		{
			int countersSavedState = 0;
			try
			{
				if((m_objConnection == null) || (m_objTransaction == null))
					throw new Exception();

				countersSavedState = counters.Save(m_objConnection.ConnectionObject, m_objTransaction);

				m_objTransaction.Commit();				
			}
			catch(Exception)
			{
				m_objTransaction.Rollback();	
			}
			finally
			{
				m_objTransaction = null;
				m_objConnection = null;
	
				// Clearing these in finally means the next batched call begins a new transaction
				// whether or not this one committed.
				m_hasTransactionBeenInitialized = false;
			}
			
				return countersSavedState;
		}

		/// <summary>
		/// Behaves the same as SaveLookUpCodesCountersForJournalEntries: it saves the counters in
		/// the open shared transaction, commits, and clears the shared fields.
		/// </summary>
		public int SaveLookUpCodesCountersForBankTransaction(cCounters counters)
		{
			int countersSavedState = 0;
			try
			{
				if((m_objConnection == null) || (m_objTransaction == null))
					throw new Exception();

				countersSavedState = counters.Save(m_objConnection.ConnectionObject, m_objTransaction);

				m_objTransaction.Commit();				
			}
			catch(Exception)
			{
				m_objTransaction.Rollback();	
			}
			finally
			{
				m_objTransaction = null;
				m_objConnection = null;

				m_hasTransactionBeenInitialized = false;
			}
			
			return countersSavedState;
		}

		#endregion
	}
}
