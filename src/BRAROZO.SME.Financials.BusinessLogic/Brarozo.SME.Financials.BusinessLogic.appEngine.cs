/*
 * Records a customer's receipt against a sales invoice inside a caller-supplied OleDb connection
 * and transaction. The receipt raises the invoice's paid total, adjusts the bank and customer
 * balances, optionally posts ledger entries, reallocates cash-accounting VAT and writes an audit
 * row. When CashAccounting is set, ReceiveInvoicePaymentFromCustomer calls UpdateCASVATTransaction
 * to split the gross into VAT and net, and that method calls ApportionedPayForCASVAT at most once
 * to save paid-share VAT records. Every posting for one receipt shares the ledger transaction
 * number that is incremented at its start. The batch methods loop over receipts or remittances,
 * and the PostSingleLedgerEntry overloads each save one ledger line.
 */
using System;
using System.Data;
using System.Data.OleDb;
using BRAROZO.SME;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME.Functions;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Invoice;
using BRAROZO.SME.Period;
using BRAROZO.SME.Codes;
using BRAROZO.SME.Ledger;
using BRAROZO.SME.Stock;
using BRAROZO.SME.ClientSynch;

namespace BRAROZO.SME.Financials.BusinessLogic
{
	#region Application Engine class
	/// <summary>
	/// This is the application specific business logic.
	/// </summary>
	public partial class appEngine
	{
		#region Invoice and Payment Implementation

		/// <summary>
		/// Returns -1 on success, (int)Errors.PeriodEndLocked when no open period fits the receipt
		/// date, and 0 when an exception is caught and queued on exQueue. The ref VAT and net
		/// totals are read and changed by UpdateCASVATTransaction, so a caller paying several
		/// invoices can carry earlier allocations from one call to the next. paymentCustomer is
		/// updated and saved in place.
		/// </summary>
		public int ReceiveInvoicePaymentFromCustomer(System.Data.OleDb.OleDbConnection oleConnection, System.Data.OleDb.OleDbTransaction oleTransaction, cReceipt paymentReceipt,
			int nBatchNo, ref double dblVATAccounted, ref double dblNetAccounted, ref double dblNewNetAlloc, ref double dblNewVATAlloc, double dblInvPaid, bool TAFImport, ref BRAROZO.SME.Contact.cCustomer paymentCustomer)
		{
			// Stays 0 unless the TAFImport bank posting runs, and ends up as the receipt's
			// NominalLedgerNumber.
			int invLedgerId = 0;
			double startVat = 0;
			double startInterim = 0;

			// Only used when the bank account is linked to a contact.
			cBank paymentBank = new cBank(oleConnection, oleTransaction);
			try
			{
				cBankAccount paymentBankAccount = new cBankAccount(oleConnection, oleTransaction, new ExceptionEnqueued(this.ObjectErrorEnqueued));
				// Loads the bank account by the nominal account of the receipt's bank, so the
				// balance change below applies to freshly read values.
				paymentBankAccount.NominalAccount.AccountID = paymentReceipt.BankAccount.NominalAccount.AccountID;
				paymentBankAccount.Refresh();

				///
				/// Get the current period
				///
				cPeriod objPeriod = new cPeriod(ConnectionBroker, oleConnection, oleTransaction);
				// SetPeriodID fills objPeriod, whose PeriodId is then used by every ledger posting
				// and VAT call for this receipt.
				if (!SetPeriodID(oleConnection, oleTransaction, paymentReceipt.TransDate, objPeriod, PeriodEndLedger.Ledger, TAFImport))
					return (int)Errors.PeriodEndLocked;

				// Incremented once per receipt, so the bank, debtor control, CASVAT and contra
				// postings all carry the same transaction number.
				objLookupCodes.Counters.LedgerTransNo += 1;

				///
				/// Update the invoice
				/// 
				cSalesInvoice outputInvoice = new cSalesInvoice(oleConnection, oleTransaction, new ExceptionEnqueued(this.ObjectErrorEnqueued));
				// IsNew = false together with the IDs makes Refresh load the stored invoice, which
				// Save then updates.
				outputInvoice.IsNew = false;
				outputInvoice.InvoiceID = paymentReceipt.Invoice.InvoiceID;
				outputInvoice.Contact.ContactID = paymentReceipt.Customer.ContactID;
				outputInvoice.Refresh(oleConnection, oleTransaction);
				// Both the cash and the settlement discount count as paid: with BasePaid 0,
				// BaseValue 100 and BaseDiscount 2, BasePaid becomes 102.
				outputInvoice.BasePaid += paymentReceipt.BaseDiscount + paymentReceipt.BaseValue;
				outputInvoice.ConvRate = paymentReceipt.ConvRate;

				// Unallocated invoices have their VAT total cleared before saving, so VAT on them
				// is handled only through the cash-accounting path below.
				if (Functions.Functions.isInvoiceUnallocated(outputInvoice.Status))
				{
					if (outputInvoice.BasePaid == 0 && outputInvoice.BaseInvoiceTotal == 0)
						startVat = outputInvoice.BaseVatTotal;
					outputInvoice.BaseVatTotal = 0;
				}
				outputInvoice.Save(oleConnection, oleTransaction);

				///
				/// Update the bank
				/// 
				if (paymentBankAccount.ContactID > 0)
				{
					// The bank account and its bank both move by BaseValue times ConvRate, and the
					// discount is left out because no cash moves for it. With BaseValue 100 and
					// ConvRate 1, both balances rise by 100.
					paymentBankAccount.CurrentBalance += paymentReceipt.BaseValue * paymentReceipt.ConvRate;
					paymentBankAccount.Save(oleConnection, oleTransaction);

					paymentBank.ContactID = paymentBankAccount.ContactID;
					paymentBank.Refresh();
					paymentBank.BalNow += paymentReceipt.BaseValue * paymentReceipt.ConvRate;
					paymentBank.Save(oleConnection, oleTransaction);
				}

				///
				/// Update the contact balance 
				/// 
				cSupplier paymentSupplier = new cSupplier();
				// The customer is reduced by value plus discount at the conversion rate, with an
				// empty supplier passed alongside. Example: value 100, discount 2, rate 1 gives
				// -102.
				UpdateBalanceForCorrectMonth(ref paymentCustomer, ref paymentSupplier, outputInvoice.TransDate, -1 * ((paymentReceipt.BaseValue + paymentReceipt.BaseDiscount) * paymentReceipt.ConvRate));

				paymentCustomer.BalNow -= (paymentReceipt.BaseValue + paymentReceipt.BaseDiscount) * paymentReceipt.ConvRate;
				paymentCustomer.Save(oleConnection, oleTransaction);
				// Refreshes the cached master-list entry so it reflects the balance just saved in
				// this transaction.
				CustomerMasterList.Items(paymentCustomer.ContactID).Refresh(oleConnection, oleTransaction);

				///
				/// Post the ledger entries
				/// 
				if (TAFImport)
				{
					// For TAF imports the bank account is posted with -BaseValue and the debtor
					// control account with +(BaseValue + BaseDiscount), both under batch "B" plus
					// nBatchNo. Only the bank line's ID is kept.
					invLedgerId = PostSingleLedgerEntry(
						oleConnection,
						oleTransaction,
						paymentBankAccount.NominalAccount.AccountID,
						paymentReceipt.TransDate,
						"BANK",
						String.Concat("B", nBatchNo),
						-1 * paymentReceipt.BaseValue,
						objLookupCodes.Counters.LedgerTransNo,
						TransactionType.Receipt,
						paymentReceipt.Reference,
						paymentReceipt.ConvRate,
						objPeriod.PeriodId,
						paymentReceipt.Narrative,
						0
					);

					PostSingleLedgerEntry(
						oleConnection,
						oleTransaction,
						controlAccounts.DebtorControlAccount.AccountID,
						paymentReceipt.TransDate,
						"BANK",
						String.Concat("B", nBatchNo),
						paymentReceipt.BaseValue + paymentReceipt.BaseDiscount,
						objLookupCodes.Counters.LedgerTransNo,
						TransactionType.Receipt,
						paymentReceipt.Reference,
						paymentReceipt.ConvRate,
						objPeriod.PeriodId,
						paymentReceipt.Narrative,
						0
					);
				}
				// Filled by UpdateCASVATTransaction and used in the audit VAT figure.
				double dblAuditCASVAT = 0;

				///
				/// Update the VAT values in the cashbook lines - reallocate the payment and VAT amounts in VATTrans
				///
				cTransactionLine discountLine = new cTransactionLine();
				string discountVATCode = "";
				if (CashAccounting)
				{
					// The invoice's first line supplies the VAT code used for the reversal below
					// and for the audit record.
					discountLine = (cTransactionLine)outputInvoice.Lines[0];
					discountVATCode = discountLine.VATCode.Code;
				}
				switch (CashAccounting)
				{
					case true:
					{
						bool bUnallocated = Functions.Functions.isInvoiceUnallocated(outputInvoice.Status);

						double dblVATAdjustmentFactor = 0;

						if (!bUnallocated)
						{
							// The paid share is value plus discount over the invoice total. With
							// 60 paid on a 120 invoice carrying 20 VAT, the factor is 0.5 and
							// startVat is 10. A zero value or total leaves the factor, and so
							// startVat, at 0.
							if (paymentReceipt.BaseValue != 0 && outputInvoice.BaseInvoiceTotal != 0)
								dblVATAdjustmentFactor = (paymentReceipt.BaseValue + paymentReceipt.BaseDiscount) / outputInvoice.BaseInvoiceTotal;
							startVat = Math.Round(outputInvoice.BaseVatTotal * dblVATAdjustmentFactor, 2);
						}
						else
						{
							// For unallocated invoices the divisor is BasePaid, which already
							// includes this receipt, plus the absolute receipt value.
							if (paymentReceipt.BaseValue != 0 && (outputInvoice.BasePaid + Math.Abs(paymentReceipt.BaseValue)) != 0)
								dblVATAdjustmentFactor = (paymentReceipt.BaseValue + paymentReceipt.BaseDiscount) / (outputInvoice.BasePaid + Math.Abs(paymentReceipt.BaseValue));
							startVat = Math.Round(startInterim * dblVATAdjustmentFactor, 2);
						}

						// The invoice type is passed on so ApportionedPayForCASVAT can tell
						// purchase types apart when it excludes VAT.
						TransactionType transType = (TransactionType)outputInvoice.Type;

						// startVat goes in as this payment's VAT and the gross is value plus
						// discount. UpdateCASVATTransaction lowers startVat by VAT already
						// accounted and updates the running accounted and new-allocation totals.
						UpdateCASVATTransaction(oleConnection, oleTransaction, transType, paymentReceipt.Customer.EECCode.Code, outputInvoice.InvoiceID, ref startVat,
							ref dblVATAccounted, ref dblNetAccounted, paymentReceipt.BaseValue + paymentReceipt.BaseDiscount, paymentReceipt.TransDate, paymentReceipt.Reference,
							String.Concat("B", nBatchNo.ToString()), ref dblNewNetAlloc, ref dblNewVATAlloc, ref dblAuditCASVAT, 0,
							bUnallocated, objPeriod);

						//If this is an Unallocated invoice with a relation to reversing the VAT declared, then declare it all!
						if (bUnallocated && paymentReceipt.ReverseUC)
						{
							// The VAT code is refreshed so CalculateVATAmount uses its stored
							// rate. The VAT found on BaseValue is declared in full as an
							// Unallocated VAT record, and then posted as equal and opposite
							// amounts to the CASVAT and CASVAT contra accounts.
							discountLine.VATCode.Refresh(oleConnection, oleTransaction);
							startVat = Math.Round(CalculateVATAmount(discountLine.VATCode, paymentReceipt.BaseValue), 2);

							SaveVATTransaction(oleConnection, oleTransaction, String.Concat("B", nBatchNo), paymentReceipt.TransDate, outputInvoice.InvoiceID, paymentReceipt.Reference,
								discountLine.VATCode, 0, VatLedger.Unallocated, startVat, startVat, paymentReceipt.BaseValue - startVat, paymentReceipt.BaseValue - startVat);

							PostSingleLedgerEntry(oleConnection, oleTransaction, controlAccounts.CASVAT.AccountID, paymentReceipt.TransDate, "BANK", String.Concat("B", nBatchNo), startVat,
								objLookupCodes.Counters.LedgerTransNo, TransactionType.Receipt, paymentReceipt.Reference, paymentReceipt.ConvRate, objPeriod.PeriodId, paymentReceipt.Narrative, 0);
							PostSingleLedgerEntry(oleConnection, oleTransaction, controlAccounts.CASVATContra.AccountID, paymentReceipt.TransDate, "BANK", String.Concat("B", nBatchNo), -startVat,
								objLookupCodes.Counters.LedgerTransNo, TransactionType.Receipt, paymentReceipt.Reference, paymentReceipt.ConvRate, objPeriod.PeriodId, paymentReceipt.Narrative, 0);
						}
						break;
					}
					case false:
						break;
				}

				///
				/// Update the VAT values in the cashbook lines - update the receipt with the ledger transaction ID
				/// 
				paymentReceipt.NominalLedgerNumber = invLedgerId;
				// The receipt is saved after the VAT work so it stores the bank ledger ID, or 0
				// when no TAF posting ran.
				paymentReceipt.Save(oleConnection, oleTransaction);

				///
				/// Write out the data to the audit table
				/// 
				string strAuditDesc = "";
				int nAuditType = 0;

				// The audit type is always SalesReceipt, stored both as its name and as its
				// integer value.
				TransactionType TransType = TransactionType.SalesReceipt;

				strAuditDesc = TransType.ToString();
				nAuditType = (int)TransType;

				string invoiceNumber = "";
				string ledgerDescription = "";
				ledgerDescription = "Payment rec'd Invoice No. ";

				// Read inside the same transaction. When no number is found, the description falls
				// back to the invoice's reference.
				invoiceNumber = GetInvoiceNumber(paymentReceipt.Invoice.InvoiceID, oleConnection, oleTransaction);
				if (invoiceNumber == "")
					ledgerDescription = "Payment rec'd for: " + paymentReceipt.Invoice.Reference;
				else
					ledgerDescription += invoiceNumber;

				// The net figure is (BaseValue - startVat) times ConvRate and the VAT figure is
				// startVat. The last figure equals dblAuditCASVAT + startVat, for example 10 + 10
				// = 20.
				auditTrail Audit = new auditTrail(oleConnection, oleTransaction,
					String.Concat("B", nBatchNo.ToString()), nAuditType, paymentCustomer.Code, paymentReceipt.TransDate, paymentBankAccount.NominalAccount.AnalysisCode, ledgerDescription,
					paymentReceipt.Reference, discountVATCode, (paymentReceipt.BaseValue - startVat) * paymentReceipt.ConvRate, startVat, paymentReceipt.BaseDiscount, dblAuditCASVAT - (-startVat));

				return -1;
			}
			catch (Exception error)
			{
				// The source is stamped with the current date, time and method name before the
				// error is queued, and the caller sees only the 0 return.
				error.Source = System.DateTime.Now.ToShortDateString() + " " + System.DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Financials.appEngine.ReceiveInvoicePaymentFromCustomer()";
				exQueue.Add(error);
				return 0;
			}
		}

		/// <summary>
		/// Passes no connection, so the lookup goes through connectBroker outside any transaction.
		/// </summary>
		public string GetInvoiceNumber(int invoiceID)
		{
			return GetInvoiceNumber(invoiceID, null, null);
		}

		/// <summary>
		/// Runs the stored query qrySelectInvoiceNumber for the ID and returns the InvNum column of
		/// the first row. It returns an empty string when the reader is null or has no row.
		/// </summary>
		public string GetInvoiceNumber(int invoiceID, System.Data.OleDb.OleDbConnection oleConnection, System.Data.OleDb.OleDbTransaction oleTransaction)
		{
			string invoiceNumber = "";
			OleDbDataReader objReader;

			OleDbCommand objCommand = new OleDbCommand();
			objCommand.CommandType = System.Data.CommandType.StoredProcedure;
			objCommand.CommandText = "qrySelectInvoiceNumber";
			objCommand.Parameters.Add("pnInvoiceID", invoiceID);

			objCommand.Connection = oleConnection;
			objCommand.Transaction = oleTransaction;

			// With a connection the command runs on it and its transaction; without one, the data
			// layer gets a connection from connectBroker.
			if (objCommand.Connection != null)
				objReader = dataLayer.ExecuteOLEReader(objCommand);
			else
				objReader = dataLayer.ExecuteOLEReader(connectBroker, objCommand);

			if (objReader != null && objReader.Read())
				invoiceNumber = objReader["InvNum"].ToString();

			// The reader is closed here because the caller never sees it.
			if (objReader != null && !objReader.IsClosed)
				objReader.Close();

			return invoiceNumber;
		}

		/// <summary>
		/// Builds new VAT records holding this payment's share of each VAT line on the invoice,
		/// saving each one as a new record. It returns at once for unallocated invoices. Errors are
		/// not thrown: a rounding difference or an exception shows a message box and rolls back
		/// oleTransaction.
		/// </summary>
		private void ApportionedPayForCASVAT(System.Data.OleDb.OleDbConnection oleConnection, System.Data.OleDb.OleDbTransaction oleTransaction,
			TransactionType transType, string EECCode, int InvoiceID, double PaymentAmount, string Reference, string BatchRef,
			DateTime dtTransDate, bool Unallocated, cPeriod Period)
		{
			try
			{
				///
				/// Obtain the VAT descriptions for this invoice
				/// 
				cVatList arlApportionVatTransList = new cVatList();
				cVatList arlApportionedVatTransList = new cVatList();
				// Populate loads the invoice's VAT records; unallocated invoices are not
				// apportioned here at all.
				if (!Unallocated)
					arlApportionVatTransList.Populate(this.ConnectionBroker, oleConnection, oleTransaction, false, InvoiceID, true);
				else
					return;

				double dblTotalNet = 0;
				double dblTotalVat = 0;
				double dblVATDiff = 0;
				double dblExcludedVat = 0;
				bool bCPSWithholdingTax = false;
				// Lines with zero net and zero VAT are skipped; the rest are copied to the working
				// list and totalled.
				foreach (cVatTrans objVatTrans in arlApportionVatTransList)
				{
					//if there's no value in this entry (i.e. it's a vat only entry) we can't allocate it to an official VATReturn line
					if (objVatTrans.InvNet != 0 || objVatTrans.InvVAT != 0)
					{
						arlApportionedVatTransList.Add(objVatTrans);

						dblTotalNet += objVatTrans.InvNet;
						dblTotalVat += objVatTrans.InvVAT;

						bCPSWithholdingTax = objVatTrans.VatLedger == (int)VatLedger.CPSWithholdingTax ? true : false;

						//EU Service purchases have the VAT paid back as a deduction towards vat due on this payment and not applicable towards EU Service
						//purchases box.
						if (transType == TransactionType.Purchase_Invoice || transType == TransactionType.Purchase_EU_Service)
							if (EECCode != "GB" && EECCode != "XX" && objVatTrans.VATCode.Code == "8" && objVatTrans.VatLedger == (int)VatLedger.Standard)
								dblExcludedVat += objVatTrans.InvVAT;
					}
				}

				///
				/// Is it a withholding tax transaction?
				///
				cVATCode objStandardVat;
				// With a standard rate of 20 and a payment of 100, 20 is added, so 120 is
				// apportioned.
				double dblWithholdingTaxAmount = 0;
				if (bCPSWithholdingTax)
				{
					///
					/// Get the standard VAT code
					///
					objStandardVat = GetVatCode((int)VatLedger.Standard);

					///
					/// Calculate the amount the system readjusts the amount being allocated to withholding tax
					///
					dblWithholdingTaxAmount = PaymentAmount * (objStandardVat.Rate / 100);

					///
					/// Adjust the amount being allocated to withholding tax to cater for the standard VAT adjustment
					///
					PaymentAmount += dblWithholdingTaxAmount;
				}

				///
				/// Update all VAT transactions for the invoice with the payment factors
				/// 
				double dblPaidPercent = PaymentAmount / (dblTotalNet + (dblTotalVat - dblExcludedVat));
				// Payment is raised by the paid share of the excluded VAT, then capped at the
				// invoice's net plus VAT.
				PaymentAmount += dblExcludedVat * dblPaidPercent;

				if (PaymentAmount > (dblTotalNet + dblTotalVat))
				{
					PaymentAmount = (dblTotalNet + dblTotalVat);
				}

				double dblInvNetValue = 0;
				double dblInvVATValue = 0;
				double dblInvMaxAmt = 0;
				double dblInvVATPercent = 0;
				double dblNetPaid = 0;
				double dblVATPaid = 0;

				foreach (cVatTrans objVatTrans in arlApportionedVatTransList)
				{
					///
					/// Determine the settlement discount for the VAT return
					/// 
					dblInvNetValue = objVatTrans.InvNet;
					dblInvVATValue = objVatTrans.InvVAT;
					dblInvMaxAmt = dblInvNetValue + dblInvVATValue;
					// With InvNet 100, InvVAT 20 and a fraction of 0.5, NetPaid is 50, the VAT
					// rate is 20 percent and VATPaid is 10.
					dblNetPaid = dblInvNetValue * dblPaidPercent;
					// The line's VAT is taken as a rate on its net, so VAT paid equals net paid
					// times InvVAT over InvNet, or InvVAT times the paid fraction when the net is
					// zero. This keeps each line's VAT-to-net ratio the same as on the invoice.
					dblInvVATPercent = dblInvNetValue != 0 ? dblInvVATValue / dblInvNetValue * 100 : 0;
					dblVATPaid = dblInvNetValue != 0 ? dblNetPaid * (dblInvVATPercent / 100) : dblInvVATValue * dblPaidPercent;

					// Compares the line's gross share (120 × 0.5 = 60) with net plus VAT paid (50
					// + 10). Gaps that round to 0.01 or more add to dblVATDiff.
					if ((dblInvMaxAmt * dblPaidPercent) != dblNetPaid + dblVATPaid)
					{
						double bDiff = Math.Abs((dblInvMaxAmt * dblPaidPercent) - (dblNetPaid + dblVATPaid));
						if (Math.Round(bDiff, 2) >= 0.01)
							dblVATDiff += Math.Round(bDiff, 2);
					}

					///
					/// Set the values being paid in this workset object and make this line a new recrod 
					/// 
					objVatTrans.VATPaid = dblVATPaid;
					objVatTrans.NetPaid = dblNetPaid;
					objVatTrans.InvNet = 0;
					objVatTrans.InvVAT = 0;
					objVatTrans.BatchRef = BatchRef;
					objVatTrans.Reference = Reference;
					objVatTrans.TransDate = dtTransDate;
					// Each paid record is dated with the default maximum VAT period date, not the
					// payment date's period.
					objVatTrans.Period = vatTransPeriod.DefaultPeriodMaxDate;
					objVatTrans.NewRecord = true;

					///
					/// Save the new transaction to the ledger
					/// 
					objVatTrans.Save(oleConnection, oleTransaction);

					///
					/// Post the withholding tax adjustments to the ledger
					/// 
					if (bCPSWithholdingTax)
					{
						// For withholding tax, two equal and opposite lines of VATPaid go to the
						// VAT nominal account. They carry ledger ref "PDB", the first lookup
						// currency, rate 1 and the current ledger transaction number, so the
						// account balance does not change.
						cLedgerItem objLedgerItem = new cLedgerItem(oleConnection.ConnectionString);

						objLedgerItem.PeriodID = Period.PeriodId;
						objLedgerItem.NominalAccount.AccountID = controlAccounts.VatNominalAccount.AccountID;
						objLedgerItem.TransDate = dtTransDate;
						objLedgerItem.LedgerRef = "PDB";
						objLedgerItem.BatchRef = BatchRef;
						objLedgerItem.BaseAmount = -1 * objVatTrans.VATPaid;
						objLedgerItem.CurrencyCode = (cCurrencyCode)objLookupCodes.Currencies[0];
						objLedgerItem.ConversionRate = 1;
						objLedgerItem.TransactionNumber = Int32.Parse(objLookupCodes.Counters.LedgerTransNo.ToString());
						objLedgerItem.TransactionType = (int)TransactionType.Payment;
						objLedgerItem.Save(oleConnection, oleTransaction);

						objLedgerItem = new cLedgerItem(oleConnection.ConnectionString);

						objLedgerItem.PeriodID = Period.PeriodId;
						objLedgerItem.NominalAccount.AccountID = controlAccounts.VatNominalAccount.AccountID;
						objLedgerItem.TransDate = dtTransDate;
						objLedgerItem.LedgerRef = "PDB";
						objLedgerItem.BatchRef = BatchRef;
						objLedgerItem.BaseAmount = objVatTrans.VATPaid;
						objLedgerItem.CurrencyCode = (cCurrencyCode)objLookupCodes.Currencies[0];
						objLedgerItem.ConversionRate = 1;
						objLedgerItem.TransactionNumber = Int32.Parse(objLookupCodes.Counters.LedgerTransNo.ToString());
						objLedgerItem.TransactionType = (int)TransactionType.Payment;
						objLedgerItem.Save(oleConnection, oleTransaction);
					}
				}
				// Any total rounding gap of at least 0.01 rolls back the whole outer transaction,
				// including the receipt work done before this call.
				if (Math.Round(dblVATDiff, 2) >= 0.01)
				{
					System.Windows.Forms.MessageBox.Show("A rounding error was detected by the Cash Accounting VAT payment system. Please inform BRAROZO support.");
					oleTransaction.Rollback();
				}
			}
			catch (Exception error)
			{
				System.Windows.Forms.MessageBox.Show("A system error was detected by the Cash Accounting VAT payment system. Please inform BRAROZO support.\n\r" + error.ToString());
				oleTransaction.Rollback();
			}
		}

		/// <summary>
		/// Kept only to fail: it shows a message and throws NotSupportedException.
		/// </summary>
		[Obsolete]
		private void UpdateCASVATTransaction(int nInvoiceID, ref double dblTotalVAT, ref double dblVATAccounted, ref double dblNetAccounted, double dblGross,
			DateTime dtTransDate, string Reference, string BatchRef, ref double dblNewNetAlloc, ref double dblNewVATAlloc, ref double dblAuditCASVAT)
		{
			System.Windows.Forms.MessageBox.Show("A system error was detected by the Cash Accounting VAT payment system. Please inform BRAROZO support.\n\rObsolete UpdateCASVATTransaction called.");
			throw new NotSupportedException("Obsolete UpdateCASVATTransaction called.");
		}

		/// <summary>
		/// Splits dblGross into the VAT in dblTotalVAT and the remaining net, and takes off amounts
		/// already accounted through the ref totals. It then marks the invoice's VAT lines as paid,
		/// calling ApportionedPayForCASVAT once when new allocations exist. dblAuditCASVAT receives
		/// the VAT figure for the audit row.
		/// </summary>
		private void UpdateCASVATTransaction(System.Data.OleDb.OleDbConnection oleConnection, System.Data.OleDb.OleDbTransaction oleTransaction,
			TransactionType transType, string EECCode, int nInvoiceID, ref double dblTotalVAT, ref double dblVATAccounted, ref double dblNetAccounted, double dblGross,
			DateTime dtTransDate, string Reference, string BatchRef, ref double dblNewNetAlloc, ref double dblNewVATAlloc, ref double dblAuditCASVAT,
			double EUPurchaseVAT, bool bUnallocated, cPeriod Period)
		{
			///
			/// Obtain list of VAT codes for this invoice from VATTransaction
			/// 
			cVatList arlVATDescriptions = new cVatList();
			bool bCASVAT = false;

			//populate the VatTransaction list
			double dblRemainingNet = 0;

			// Example: gross 60 with VAT 10 leaves a net of 50.
			dblRemainingNet = dblGross - dblTotalVAT;

			// Unallocated invoices load their VAT records through the Populate overload with the
			// extra true argument.
			if (!bUnallocated)
				arlVATDescriptions.Populate(this.ConnectionBroker, oleConnection, oleTransaction, false, nInvoiceID, true);
			else
				arlVATDescriptions.Populate(this.ConnectionBroker, oleConnection, oleTransaction, false, nInvoiceID, true, true);

			// When no VAT came from the invoice, the EU purchase VAT is used as the VAT to
			// allocate.
			if (EUPurchaseVAT != 0 && dblTotalVAT == 0)
				dblTotalVAT = EUPurchaseVAT;

			///
			/// If we are paying an invoice, reduce the amount we are actually
			/// allocating by the amount previously allocated to this invoice
			/// 
			if (!bUnallocated)
			{
				if (arlVATDescriptions.Count != 0)
				{
					///Calculate remaining VAT...
					if (dblVATAccounted > dblTotalVAT && dblVATAccounted != 0)
					{
						dblVATAccounted = dblVATAccounted - dblTotalVAT;
						dblAuditCASVAT = dblTotalVAT;
						dblTotalVAT = 0;
					}
					else
					{
						dblAuditCASVAT = dblTotalVAT;
						dblTotalVAT = dblTotalVAT - dblVATAccounted;
						dblVATAccounted = 0;
						dblNewVATAlloc = dblNewVATAlloc + dblTotalVAT;
					}
					// The VAT before reduction is kept as the cap used for part-paid lines below.
					double dblAuditVATTotalSplit = dblAuditCASVAT;

					///Calculate remaining net...
					double dblAuditTotalSplit;
					// The net follows the same rule as VAT: earlier accounted net is used up
					// first, and only the rest adds to dblNewNetAlloc.
					if (dblNetAccounted > dblRemainingNet && dblNetAccounted != 0)
					{
						dblNetAccounted = dblNetAccounted - dblRemainingNet;
						dblAuditTotalSplit = dblRemainingNet;
						dblRemainingNet = 0;
					}
					else
					{
						dblAuditTotalSplit = dblRemainingNet;
						dblRemainingNet = Math.Round(dblRemainingNet = dblRemainingNet - dblNetAccounted, 2);
						dblNetAccounted = 0;
						dblNewNetAlloc = dblNewNetAlloc + dblRemainingNet;
					}
					//Get the total of the reversals...
					foreach (cVatTrans objVatTrans in arlVATDescriptions)
					{
						if (dblRemainingNet > 0)
						{
							if (objVatTrans.InvNet < 0)
								dblRemainingNet = dblRemainingNet + (-objVatTrans.InvNet);
							if (objVatTrans.InvVAT < 0)
								dblTotalVAT = dblTotalVAT + (-objVatTrans.InvVAT);
						}
					}
					///
					/// Apportion the lines so that only what is payable from VAT is claimed back first
					/// 
					foreach (cVatTrans objVatTrans in arlVATDescriptions)
					{
						// Unallocated and UnallocatedReversal lines are never apportioned here.
						if (objVatTrans.VatLedger != (int)VatLedger.Unallocated && objVatTrans.VatLedger != (int)VatLedger.UnallocatedReversal)
						{
							//if there's no value in this entry (i.e. it's a vat only entry) we can't allocate it to an official VATReturn line
							if (objVatTrans.InvNet != 0 || objVatTrans.InvVAT != 0)
							{
								// When the remaining VAT covers the line's outstanding VAT (InvVAT
								// - VATPaid), the line is fully paid and only the outstanding part
								// is taken. Example: InvVAT 20, VATPaid 5, remaining 30 leaves 15.
								if (dblTotalVAT >= (objVatTrans.InvVAT - objVatTrans.VATPaid) && objVatTrans.InvVAT > 0)
								{
									///
									/// The system is regenerating an invoice
									/// 
									if (objVatTrans.VATPaid == 0)
									{
										objVatTrans.VATPaid = objVatTrans.InvVAT;
										dblTotalVAT = dblTotalVAT - objVatTrans.VATPaid;
									}
									else
									{
										dblTotalVAT = dblTotalVAT - (objVatTrans.InvVAT - objVatTrans.VATPaid);
										objVatTrans.VATPaid = objVatTrans.InvVAT;
									}
								}
								else
								{
									// Otherwise the line takes the audit split, if that is below
									// InvVAT, or else its full VAT, and the remaining VAT drops to
									// 0. A negative remainder is added to VATPaid as it stands.
									if (dblTotalVAT >= 0)
									{
										if (dblAuditVATTotalSplit < objVatTrans.InvVAT)
										{
											objVatTrans.VATPaid = objVatTrans.VATPaid + dblAuditVATTotalSplit;
											dblAuditVATTotalSplit = 0;

											dblTotalVAT = 0;
										}
										else
										{
											objVatTrans.VATPaid = objVatTrans.InvVAT;
											dblTotalVAT = 0;
										}
									}
									else
									{
										objVatTrans.VATPaid = objVatTrans.VATPaid + dblTotalVAT;
										dblTotalVAT = 0;
									}
								}

								// The net is applied to the line by the same rules as VAT, using
								// the net audit split as the cap.
								if (dblRemainingNet >= (objVatTrans.InvNet - objVatTrans.NetPaid) && objVatTrans.InvNet > 0)
								{
									///
									/// The system is regenerating an invoice
									///
									if (objVatTrans.NetPaid == 0)
									{
										objVatTrans.NetPaid = objVatTrans.InvNet;
										dblRemainingNet -= objVatTrans.NetPaid;
									}
									else
									{
										dblRemainingNet -= objVatTrans.InvNet - objVatTrans.NetPaid;
										objVatTrans.NetPaid = objVatTrans.InvNet;
									}
								}
								else
								{
									if (dblRemainingNet >= 0)
									{
										if (dblAuditTotalSplit < objVatTrans.InvNet)
										{
											objVatTrans.NetPaid = objVatTrans.NetPaid + dblAuditTotalSplit;
											dblAuditTotalSplit = 0;
											dblRemainingNet = 0;
										}
										else
										{
											objVatTrans.NetPaid = objVatTrans.InvNet;
											dblRemainingNet = 0;
										}
									}
									else
									{
										objVatTrans.NetPaid = objVatTrans.NetPaid + dblRemainingNet;
										dblRemainingNet = 0;
									}
								}

								objVatTrans.BatchRef = BatchRef;
								objVatTrans.Reference = Reference;
								objVatTrans.TransDate = dtTransDate;
								objVatTrans.Period = vatTransPeriod.DefaultPeriodMaxDate;

								objVatTrans.InvVAT = 0;
								objVatTrans.InvNet = 0;
								objVatTrans.NewRecord = true;

								// When anything new was allocated, the line's paid values are
								// replaced by the running new-allocation totals.
								// ApportionedPayForCASVAT is called with the full gross for the
								// first such line only.
								if (dblNewNetAlloc != 0 || dblNewVATAlloc != 0)
								{
									objVatTrans.VATPaid = dblNewVATAlloc;
									objVatTrans.NetPaid = dblNewNetAlloc;

									if (!bCASVAT)
									{
										ApportionedPayForCASVAT (oleConnection, oleTransaction, transType, EECCode, nInvoiceID, dblGross, Reference, BatchRef, dtTransDate, bUnallocated, Period);

										bCASVAT = true;
									}
								}
							}
						}
					}
				}
			}
			else
			{
				// Every record gets the remaining net and VAT, and both are zeroed after each
				// pass, so only the first record carries nonzero paid amounts.
				foreach (cVatTrans objVatTrans in arlVATDescriptions)
				{
					objVatTrans.BatchRef = BatchRef;
					objVatTrans.Reference = Reference;
					objVatTrans.TransDate = dtTransDate;
					objVatTrans.Period = vatTransPeriod.DefaultPeriodMaxDate;
					objVatTrans.NetPaid = dblRemainingNet;
					objVatTrans.VATPaid = dblTotalVAT;
					objVatTrans.InvVAT = 0;
					objVatTrans.InvNet = 0;
					objVatTrans.NewRecord = true;

					if (objVatTrans.NetPaid != 0 || objVatTrans.VATPaid != 0)
					{
						if (!bCASVAT)
						{
							ApportionedPayForCASVAT (oleConnection, oleTransaction, transType, EECCode, nInvoiceID, dblGross, Reference, BatchRef, dtTransDate, bUnallocated, Period);

							bCASVAT = true;
						}
					}

					///
					/// EU Service purchases have the VAT paid back as a deduction towards vat due on this payment and not applicable towards EU Service
					/// purchases box.
					/// 
					if (EUPurchaseVAT != 0)
					{
						// EU purchase VAT adds the amounts to the running new-allocation totals,
						// which the caller gets back by ref.
						dblNewVATAlloc += dblTotalVAT;
						dblNewNetAlloc += dblRemainingNet;
					}

					// Overwritten on each pass, so it ends as the last record's VATPaid.
					dblAuditCASVAT = objVatTrans.VATPaid;

					dblTotalVAT = 0;
					dblRemainingNet = 0;
				}
			}
		}

		#endregion

		#region Batch Invoice and Payment Implementation Overloads

		/// <summary>
		/// Each receipt is processed in turn through the two-argument
		/// ReceiveInvoicePaymentFromCustomer with false. Any exception stops the loop and is queued
		/// with this method's source tag.
		/// </summary>
		public void BatchReceiveInvoicePaymentFromCustomer(cBatchPayment listPayments, double recdUnallocated)
		{
			try
			{
				//ensure the batch contains payments
				if (listPayments.Length != 0)
				{
					for (int i = 0; i < listPayments.Length; i++)
					{
						ReceiveInvoicePaymentFromCustomer(listPayments.Receipts(i), false);
					}
				}
				///
				/// If we have been sent an unallocated amount, create the
				/// transaction here
				///
				if (recdUnallocated > 0)
				{
					///
					/// Create the invoice object
					///
					cSalesInvoice objUnallocated = new cSalesInvoice(connectBroker, new ExceptionEnqueued(this.ObjectErrorEnqueued));
					// A positive unallocated amount becomes a type-0 sales invoice with zero net
					// and BasePaid set to that amount. It takes the customer, date, rate and
					// reference of the first receipt and is saved through connectBroker.
					cReceipt objReceipt = listPayments.Receipts(0);

					objUnallocated.Contact.ContactID = objReceipt.Customer.ContactID;
					objUnallocated.BasePaid = recdUnallocated;
					objUnallocated.TransDate = objReceipt.TransDate;
					objUnallocated.ConvRate = objReceipt.ConvRate;
					objUnallocated.UserRef = objReceipt.Reference;
					objUnallocated.Type = 0;
					objUnallocated.BaseInvoiceNet = 0;
					objUnallocated.Save();
				}
			}
			catch (Exception error)
			{
				error.Source = System.DateTime.Now.ToShortDateString() + " " + System.DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Financials.appEngine.BatchReceivePayment()";
				exQueue.Add(error);
			}
		}

		/// <summary>
		/// Mirrors the receipt batch: each remittance goes to MakeInvoicePaymentToSupplier with
		/// false, and exceptions are queued.
		/// </summary>
		public void BatchMakeInvoicePaymentToSupplier(cBatchRemittance listPayments, double paidUnallocated)
		{
			try
			{
				//ensure the batch contains payments
				if (listPayments.Length != 0)
				{
					for (int i = 0; i < listPayments.Length; i++)
					{
						MakeInvoicePaymentToSupplier(listPayments.Remittances(i), false);
					}
				}

				///
				/// If we have been sent an unallocated amount, create the
				/// transaction here
				///
				if (paidUnallocated > 0)
				{
					///
					/// Create the invoice object
					///
					cSalesInvoice objUnallocated = new cSalesInvoice(connectBroker, new ExceptionEnqueued(this.ObjectErrorEnqueued));
					// The unallocated amount is stored as a cSalesInvoice of type 0 for the first
					// remittance's supplier.
					cRemittance objRemittance = listPayments.Remittances(0);

					objUnallocated.Contact.ContactID = objRemittance.Supplier.ContactID;
					objUnallocated.BasePaid = paidUnallocated;
					objUnallocated.TransDate = objRemittance.TransDate;
					objUnallocated.ConvRate = objRemittance.ConvRate;
					objUnallocated.UserRef = objRemittance.Reference;
					objUnallocated.Type = 0;
					objUnallocated.BaseInvoiceNet = 0;
					objUnallocated.Save();
				}
			}
			catch (Exception error)
			{
				error.Source = System.DateTime.Now.ToShortDateString() + " " + System.DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Financials.appEngine.Batch()";
				exQueue.Add(error);
			}
		}

		#endregion

		#region Ledger Transaction Posting

		/// <summary>
		///  Post single ledger entry - generic method for double entry postings where there is only one transaction item for which the 
		///  code or company in question did not process in a double entry operation.
		/// </summary>
		private int PostSingleLedgerEntry(int NominalID, System.DateTime transDate, string ledgerRef, string batchRef,
			double baseAmount, int transNumber, TransactionType transType, string userRef, double convRate, int nPeriodID,
			cNarrative narrList, int VatCodeID)
		{
			// Posts with bUseDraftTable false and keeps the narrative.
			int nLedgerID = PostSingleLedgerEntry(NominalID, transDate, ledgerRef, batchRef, baseAmount, transNumber,
				transType, userRef, convRate, nPeriodID, false, narrList, VatCodeID);

			return nLedgerID;
		}

		private int PostSingleLedgerEntry(int NominalID, System.DateTime transDate, string ledgerRef, string batchRef,
			double baseAmount, int transNumber, TransactionType transType, string userRef, double convRate, int nPeriodID, int VatCodeID)
		{
			// Posts with bUseDraftTable false and no narrative.
			int nLedgerID = PostSingleLedgerEntry(NominalID, transDate, ledgerRef, batchRef, baseAmount, transNumber,
				transType, userRef, convRate, nPeriodID, false, VatCodeID);

			return nLedgerID;
		}

		private int PostSingleLedgerEntry(int NominalID, System.DateTime transDate, string ledgerRef, string batchRef,
			double baseAmount, int transNumber, TransactionType transType, string userRef, double convRate, int nPeriodID,
			bool bUseDraftTable, int VatCodeID)
		{
			//Note : This is important here FIRST as the exchange rate
			//must be set on the nominal account before the method
			//uses the calculateBaseValue method of the nominal account class
			cLedgerItem objLedgerItem = new cLedgerItem(this.connectBroker, new ExceptionEnqueued(this.ObjectErrorEnqueued));
			objLedgerItem.NominalAccount.AccountID = NominalID;

			objLedgerItem.TransDate = transDate;
			objLedgerItem.LedgerRef = ledgerRef;
			objLedgerItem.BatchRef = batchRef;
			// Formatting with "N" and parsing back rounds to two decimals in the current culture,
			// so 1234.567 becomes 1234.57.
			objLedgerItem.BaseAmount = double.Parse(baseAmount.ToString("N"));
			// The currency is always GBP, and convRate carries any foreign rate.
			objLedgerItem.CurrencyCode = this.GetCurrencyCode("GBP");
			objLedgerItem.TransactionNumber = transNumber;
			objLedgerItem.TransactionType = (int)transType;
			objLedgerItem.UserReference = userRef;
			objLedgerItem.ConversionRate = convRate;
			objLedgerItem.PeriodID = nPeriodID;
			objLedgerItem.UseDraftTable = bUseDraftTable;
			objLedgerItem.VatCodeID = VatCodeID;
			// Saves through connectBroker, outside any caller transaction, and returns the new
			// LedgerID.
			objLedgerItem.Save();

			return objLedgerItem.LedgerID;
		}

		private int PostSingleLedgerEntry(int NominalID, System.DateTime transDate, string ledgerRef, string batchRef,
			double baseAmount, int transNumber, TransactionType transType, string userRef, double convRate, int nPeriodID,
			bool bUseDraftTable, cNarrative narrList, int VatCodeID)
		{
			//Note : This is important here FIRST as the exchange rate
			//must be set on the nominal account before the method
			//uses the calculateBaseValue method of the nominal account class
			cLedgerItem objLedgerItem = new cLedgerItem(this.connectBroker, new ExceptionEnqueued(this.ObjectErrorEnqueued));
			objLedgerItem.NominalAccount.AccountID = NominalID;

			objLedgerItem.TransDate = transDate;
			objLedgerItem.LedgerRef = ledgerRef;
			objLedgerItem.BatchRef = batchRef;
			objLedgerItem.BaseAmount = double.Parse(baseAmount.ToString("N"));
			objLedgerItem.CurrencyCode = this.GetCurrencyCode("GBP");
			objLedgerItem.TransactionNumber = transNumber;
			objLedgerItem.TransactionType = (int)transType;
			objLedgerItem.UserReference = userRef;
			objLedgerItem.ConversionRate = convRate;
			objLedgerItem.PeriodID = nPeriodID;
			objLedgerItem.UseDraftTable = bUseDraftTable;
			objLedgerItem.VatCodeID = VatCodeID;
			// Only cNote items add narrative text, each with an empty first argument; other items
			// are ignored.
			foreach (object objNote in narrList)
				if (objNote is cNote)
					objLedgerItem.AddNarrative("", ((cNote)objNote).Narrative);

			objLedgerItem.Save();

			return objLedgerItem.LedgerID;
		}

		private int PostSingleLedgerEntry(System.Data.OleDb.OleDbConnection oleConnection, System.Data.OleDb.OleDbTransaction oleTransaction,
			int NominalID, DateTime transDate, string ledgerRef, string batchRef,
			double baseAmount, int transNumber, TransactionType transType, string userRef, double convRate, int nPeriodID, bool bUseDraftTable, int VatCodeID)
		{
			//Note : This is important here FIRST as the exchange rate
			//must be set on the nominal account before the method
			//uses the calculateBaseValue method of the nominal account class
			cLedgerItem objLedgerItem = new cLedgerItem(this.connectBroker, new ExceptionEnqueued(this.ObjectErrorEnqueued));
			objLedgerItem.NominalAccount.AccountID = NominalID;

			objLedgerItem.TransDate = transDate;
			objLedgerItem.LedgerRef = ledgerRef;
			objLedgerItem.BatchRef = batchRef;
			objLedgerItem.BaseAmount = double.Parse(baseAmount.ToString("N"));
			objLedgerItem.CurrencyCode = this.GetCurrencyCode("GBP");
			objLedgerItem.TransactionNumber = transNumber;
			objLedgerItem.TransactionType = (int)transType;
			objLedgerItem.UserReference = userRef;
			objLedgerItem.ConversionRate = convRate;
			objLedgerItem.PeriodID = nPeriodID;
			objLedgerItem.UseDraftTable = bUseDraftTable;
			objLedgerItem.VatCodeID = VatCodeID;
			// Unlike the broker overloads, this one saves inside the given connection and
			// transaction, so a rollback also undoes the line.
			objLedgerItem.Save(oleConnection, oleTransaction);

			return objLedgerItem.LedgerID;
		}

		private int PostSingleLedgerEntry(System.Data.OleDb.OleDbConnection oleConnection, System.Data.OleDb.OleDbTransaction oleTransaction,
			int NominalID, DateTime transDate, string ledgerRef, string batchRef,
			double baseAmount, int transNumber, TransactionType transType, string userRef, double convRate, int nPeriodID, bool bUseDraftTable, cNarrative narrList, int VatCodeID)
		{
			//Note : This is important here FIRST as the exchange rate
			//must be set on the nominal account before the method
			//uses the calculateBaseValue method of the nominal account class
			cLedgerItem objLedgerItem = new cLedgerItem(this.connectBroker, new ExceptionEnqueued(this.ObjectErrorEnqueued));
			objLedgerItem.NominalAccount.AccountID = NominalID;

			objLedgerItem.TransDate = transDate;
			objLedgerItem.LedgerRef = ledgerRef;
			objLedgerItem.BatchRef = batchRef;
			objLedgerItem.BaseAmount = double.Parse(baseAmount.ToString("N"));
			objLedgerItem.CurrencyCode = this.GetCurrencyCode("GBP");
			objLedgerItem.TransactionNumber = transNumber;
			objLedgerItem.TransactionType = (int)transType;
			objLedgerItem.UserReference = userRef;
			objLedgerItem.ConversionRate = convRate;
			objLedgerItem.PeriodID = nPeriodID;
			objLedgerItem.UseDraftTable = bUseDraftTable;
			objLedgerItem.VatCodeID = VatCodeID;
			// Copies only the cNote narratives, then saves inside the given transaction like the
			// overload above.
			foreach (object objNote in narrList)
				if (objNote is cNote)
					objLedgerItem.AddNarrative("", ((cNote)objNote).Narrative);
			objLedgerItem.Save(oleConnection, oleTransaction);

			return objLedgerItem.LedgerID;
		}

		#endregion
	}
	#endregion
}
