/*
 * Confirms before posting into a ledger whose final period of the year is closed, and reopens that
 * period when the user agrees. It also reads and writes company settings and password flags
 * through stored procedures, and looks up invoice batch references and totals. An unallocated
 * customer receipt is posted across the ledger, an open sales invoice record, VAT records,
 * customer and bank balances and the audit trail. Every database call runs a named stored
 * procedure through dataLayer.ExecuteOLEReader and closes the reader afterwards. Written values
 * are then copied into the in-memory fields that the rest of the engine reads.
 */
using System;
using System.Data.OleDb;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Invoice;
using BRAROZO.SME.Period;
using BRAROZO.SME.Ledger;
using System.Windows.Forms;
using System.Data;
using BRAROZO.SME.Codes;

namespace BRAROZO.SME.Financials.BusinessLogic
{
	public partial class appEngine
	{
		/// <summary>
		///     This method prompts for the backposting of periods prior to the accounting year end and reopening the year end period if required.
		/// </summary>
		public bool CheckPeriodState(PeriodEndLedger InvoiceLedger)
		{
			cPeriod objPeriod = new cPeriod(this.ConnectionBroker);
			cPeriodList objPeriodList = new cPeriodList();
			// The year-end period is looked up before the switch, but it is used only on the
			// reopening path.
			int YE = objPeriod.GetYearEndPeriodID();
			// Result starts as Yes, but it is read only when Found is set, and that happens only
			// where the dialog actually ran.
			DialogResult Result = DialogResult.Yes;
			bool Found = false;

			bool OK = false;

			switch (InvoiceLedger)
			{
				case PeriodEndLedger.SL:
				{
					if (CurrentSalesPeriodID == 0)
					{
                        Found = true;
                        Result = MessageBox.Show("The final sales period of the year has been closed. Posting any transactions will open the period again and will require the period end to be re-run. Do you wish to continue?", "Sales Invoicing", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
					} break;
				}

                case PeriodEndLedger.PL:
				{
					if (CurrentPurchasePeriodID == 0)
					{
						Found = true;
                        Result = MessageBox.Show("The final purchase period of the year has been closed. Posting any transactions will open the period again and will require the period end to be re-run. Do you wish to continue?", "Sales Invoicing", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
					} break;
				}

				case PeriodEndLedger.NL:
				{
					if (CurrentNominalPeriodID == 0)
					{
						Found = true;
						Result = MessageBox.Show("The final nominal period of the year has been closed. Posting transactions will open the period again and will require the period end to be re-run. Do you wish to continue?", "Sales Invoicing", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
					} break;
				}

				case PeriodEndLedger.ST:
				{
					if (CurrentStockPeriodID == 0)
					{
						Found = true;
						Result = MessageBox.Show("The final stock period of the year has been closed. Posting an invoice will open the period again and will require the period end to be re-run. Do you wish to continue?", "Sales Invoicing", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
					} break;
				}

			}

			// When no ledger matched a closed state, nothing is changed and the method returns
			// true without prompting.
			if (Found)
			{
                if (Result == DialogResult.Yes)
				{
					objPeriod.PeriodId = YE;
					objPeriod.Refresh();
					// The reopened period is the last entry in the list of periods for the
					// year-end period's year, not the year-end period object itself.
					objPeriodList.Populate(this.ConnectionBroker, objPeriod.PeriodYearID);
					objPeriod = objPeriodList[objPeriodList.Count - 1];
					
					// Only the end flag for the requested ledger is cleared. The matching
					// Current*PeriodID field is then recalculated so it is no longer 0, and later
					// calls will not prompt again.
					switch (InvoiceLedger)
					{
						case PeriodEndLedger.SL:
						{
							objPeriod.SalesPeriodEnd = false;
							objPeriod.Save();
							CurrentSalesPeriodID = objPeriod.GetCurrentPeriodID(PeriodEndLedger.SL);
						} break;
						case PeriodEndLedger.PL:
						{
							objPeriod.PurchasePeriodEnd = false;
							objPeriod.Save();
							CurrentPurchasePeriodID = objPeriod.GetCurrentPeriodID(PeriodEndLedger.PL);
						} break;
						case PeriodEndLedger.NL:
						{
							objPeriod.NominalPeriodEnd = false;
							objPeriod.Save();
							CurrentNominalPeriodID = objPeriod.GetCurrentPeriodID(PeriodEndLedger.NL);
						} break;
						case PeriodEndLedger.ST:
						{
							objPeriod.StockPeriodEnd = false;
							objPeriod.Save();
							CurrentStockPeriodID = objPeriod.GetCurrentPeriodID(PeriodEndLedger.ST);
						} break;
					}
					OK = true;
				}
			}
			else
				OK = true;

			return OK;
		}

		/// <summary>
		/// Returns false when the procedure gives no row. A null column turns into an empty string,
		/// and bool.Parse rejects that with a FormatException.
		/// </summary>
		public bool GetNominalPasswordFlag(string connectString)
		{
			OleDbDataReader objRdr;
			OleDbCommand objCmd = new OleDbCommand();
			objCmd.CommandType = System.Data.CommandType.StoredProcedure;
			objCmd.CommandText = "qrySelectNomPasswordFlag";
			bool nominalPasswordFlag = false;
			objRdr = dataLayer.ExecuteOLEReader(connectString, objCmd);

			if (null != objRdr && objRdr.Read())
				nominalPasswordFlag = bool.Parse(objRdr["NomPasswordEntered"].ToString());

			if (null != objRdr && !objRdr.IsClosed)
				objRdr.Close();

			return nominalPasswordFlag;
		}


		/// <summary>
		/// The stored password is always updated. The cached databasePassword changes only when
		/// connectString equals connectBroker, so writing to another database leaves this engine's
		/// copy alone.
		/// </summary>
		public void SaveDBPassword(string connectString, string sDBPassword)
		{
			OleDbDataReader objRdr;
			OleDbCommand objCmd = new OleDbCommand();
			objCmd.CommandType = System.Data.CommandType.StoredProcedure;
			objCmd.CommandText = "qryUpdateDBPassword";
			objCmd.Parameters.Add("psDBPwd", sDBPassword);
			objRdr = dataLayer.ExecuteOLEReader(connectString, objCmd);

			if (null != objRdr && !objRdr.IsClosed)
				objRdr.Close();

			if (connectBroker == connectString)
				databasePassword = sDBPassword;
		}

		/// <summary>
		/// Unlike SaveDBPassword, this updates the cached nominalPassword whatever connection
		/// string was used.
		/// </summary>
		public void SaveNominalPassword(string connectString, string sNominalPassword)
		{
			OleDbDataReader objRdr;
			OleDbCommand objCmd = new OleDbCommand();
			objCmd.CommandType = System.Data.CommandType.StoredProcedure;
			objCmd.CommandText = "qryUpdateNomPassword";
			objCmd.Parameters.Add("psNominalPwd", sNominalPassword);
			objRdr = dataLayer.ExecuteOLEReader(connectString, objCmd);

			if (null != objRdr && !objRdr.IsClosed)
				objRdr.Close();

			nominalPassword = sNominalPassword;
		}

		/// <summary>
		/// Returns an empty string when no invoice matches the ID. It always queries through this
		/// engine's ConnectionBroker.
		/// </summary>
		public string GetInvoiceBatchRef(int nInvoiceID)
		{
			OleDbDataReader objRdr;
			OleDbCommand objCmd = new OleDbCommand();
			objCmd.CommandType = System.Data.CommandType.StoredProcedure;
			objCmd.CommandText = "qrySelectGetBatchRefFromInvoiceID";
			string sBatchRef = "";
			objCmd.Parameters.Add("pnInvoiceID", nInvoiceID);
			objRdr = dataLayer.ExecuteOLEReader(ConnectionBroker, objCmd);

			if (null != objRdr && objRdr.Read())
				sBatchRef = objRdr["BatchRef"].ToString();

			if (null != objRdr && !objRdr.IsClosed)
				objRdr.Close();

			return sBatchRef;
		}

		/// <summary>
		/// The three totals are written only when a row comes back. Otherwise the caller's ref
		/// variables keep whatever values they held.
		/// </summary>
		public void GetInvoiceBatchTotals(string sBatchRef, ref double dblBatchGross, ref double dblBatchNet, ref double dblBatchVAT)
		{
			OleDbDataReader objRdr;
			OleDbCommand objCmd = new OleDbCommand();
			objCmd.CommandType = System.Data.CommandType.StoredProcedure;
			objCmd.CommandText = "qrySelectInvoiceBatchTotals";
			objCmd.Parameters.Add("psBatchRef", sBatchRef);
			objRdr = dataLayer.ExecuteOLEReader(ConnectionBroker, objCmd);

			if (null != objRdr && objRdr.Read())
			{
				dblBatchGross = double.Parse(objRdr["BatchGrossTotal"].ToString());
				dblBatchNet = double.Parse(objRdr["BatchNetTotal"].ToString());
				dblBatchVAT = double.Parse(objRdr["BatchVATTotal"].ToString());
			}

			if (null != objRdr && !objRdr.IsClosed)
				objRdr.Close();
		}

		/// <summary>
		/// The database flag is written first, and then the cached nominalPasswordFlag that
		/// GetNominalPasswordFlag's callers may rely on.
		/// </summary>
		public void SaveNominalPasswordFlag(string connectString, bool bNominalPasswordFlag)
		{
			OleDbDataReader objRdr;
			OleDbCommand objCmd = new OleDbCommand();
			objCmd.CommandType = System.Data.CommandType.StoredProcedure;
			objCmd.CommandText = "qryUpdateNomPasswordFlag";
			objCmd.Parameters.Add("pbNomPasswordEntered", bNominalPasswordFlag);
			objRdr = dataLayer.ExecuteOLEReader(connectString, objCmd);

			if (null != objRdr && !objRdr.IsClosed)
				objRdr.Close();

			nominalPasswordFlag = bNominalPasswordFlag;
		}

		/// <summary>
		/// Sets the opening-balances flag in the database and then in OpeningBalancesMode, so the
		/// two match once the call returns.
		/// </summary>
		public void SetOpeningBalancesMode(string connectString, bool bOpeningBalancesFlag)
		{
			OleDbDataReader objRdr;
			OleDbCommand objCmd = new OleDbCommand();
			objCmd.CommandType = System.Data.CommandType.StoredProcedure;
			objCmd.CommandText = "qryUpdateOpeningBalancesFlag";
			objCmd.Parameters.Add("pbOpeningBalances", bOpeningBalancesFlag);
			objRdr = dataLayer.ExecuteOLEReader(connectString, objCmd);

			if (null != objRdr && !objRdr.IsClosed)
				objRdr.Close();

			this.OpeningBalancesMode = bOpeningBalancesFlag;
		}

		public void SetBalanceBroughtForward(string connectString, bool bBalanceBroughtForwardFlag)
		{
			OleDbDataReader objRdr;
			OleDbCommand objCmd = new OleDbCommand();
			objCmd.CommandType = System.Data.CommandType.StoredProcedure;
			objCmd.CommandText = "qryUpdateBalanceBroughtForwardFlag";
			objCmd.Parameters.Add("pbBalanceBroughtForward", bBalanceBroughtForwardFlag);
			objRdr = dataLayer.ExecuteOLEReader(connectString, objCmd);

			if (null != objRdr && !objRdr.IsClosed)
				objRdr.Close();

			this.BalanceBroughtForward = bBalanceBroughtForwardFlag;
		}

		/// <summary>
		/// Loads a single session-data row into the engine's fields. If no row comes back, every
		/// field keeps its previous value.
		/// </summary>
		public void LoadSettings(string connectString)
		{
			OleDbDataReader objRdr;
			OleDbCommand objCmd = new OleDbCommand();
			objCmd.CommandType = System.Data.CommandType.StoredProcedure;
			objCmd.CommandText = "qrySelectSessionData";

			objRdr = dataLayer.ExecuteOLEReader(connectString, objCmd);

			if (null != objRdr && objRdr.Read())
			{
				standardVatAccounting = Boolean.Parse(objRdr["StandardVat"].ToString());
				cashAccounting = Boolean.Parse(objRdr["CashVat"].ToString());
				nonVatRegistered = Boolean.Parse(objRdr["NonVatRegistered"].ToString());
				// The stored DraftVat value is negated before it is kept in draftVAT.
				draftVAT = !Boolean.Parse(objRdr["DraftVat"].ToString());
				nominalPassword = objRdr["NominalPwd"].ToString();
				databasePassword = objRdr["DBPwd"].ToString();
				nominalFormat = int.Parse(objRdr["NomFormat"].ToString());
				VATNumber = objRdr["VATNumber"].ToString();
				// The EC code object is built on the same connection string before its Code is set
				// from the row.
				eecCode = new BRAROZO.SME.Codes.cECCode(connectString);
				eecCode.Code = objRdr["EECCode"].ToString();
				dbLocked = Boolean.Parse(objRdr["dbLocked"].ToString());
				DataNo = int.Parse(objRdr["DataNo"].ToString());
				Time = DateTime.Parse(objRdr["Time"].ToString());
				UserID = objRdr["UserID"].ToString();
				NetworkID = objRdr["NetworkID"].ToString();
				repCurrCode = GetCurrencyCode(objRdr["ReportingCurrCode"].ToString());
				transCurrCode = GetCurrencyCode(objRdr["TransCurrCode"].ToString());
				CompanyGuid = objRdr["CompanyGuid"].ToString();
				chartType = int.Parse(objRdr["ChartType"].ToString());
				nominalPasswordFlag = bool.Parse(objRdr["NomPasswordEntered"].ToString());
				// An empty RunDate falls back to the current time. RunDate and LastRunDate then
				// start with the same value.
				if (objRdr["RunDate"].ToString().Length > 0)
					LastRunDate = DateTime.Parse(objRdr["RunDate"].ToString());
				else
					LastRunDate = DateTime.Now;
				RunDate = LastRunDate;
				invoiceFooter = objRdr["InvoiceFooter"].ToString();
				statementNarrative = objRdr["StatementNarrative"].ToString();
				oneMonthMessage = objRdr["OneMonthMessage"].ToString();
				twoMonthMessage = objRdr["TwoMonthMessage"].ToString();
				threeMonthMessage = objRdr["ThreeMonthMessage"].ToString();
				NoCopiesInvoice = int.Parse(objRdr["NoCopies"].ToString());
				PrintInvoicesBatch = bool.Parse(objRdr["PrintInvBatches"].ToString());
				DecrementStockLevels = bool.Parse(objRdr["AutoDecrementStockLevels"].ToString());
				CheckStockLevels = bool.Parse(objRdr["CheckStockLevels"].ToString());
				PrePrintedInvoices = bool.Parse(objRdr["PrePrintedInvoices"].ToString());
				CompanyLogoInv = bool.Parse(objRdr["CompanyLogoInv"].ToString());
				OpeningBalancesMode = bool.Parse(objRdr["OpeningBalancesMode"].ToString());
				PrePrintedStatements = bool.Parse(objRdr["PrePrintedStatements"].ToString());
				CompanyLogoStatements = bool.Parse(objRdr["CompanyLogoStatements"].ToString());
				AddressPositionInvoice = bool.Parse(objRdr["AddressPositionInvoice"].ToString());
				AddressPositionStatements = bool.Parse(objRdr["AddressPositionStatements"].ToString());
				
			    // Only these five columns are guarded. If one of them is missing, the reader
			    // throws and the message is shown. Fields assigned before the failing column keep
			    // their new values, and later ones keep their old values.
			    try
			    {
			        BalanceBroughtForward = bool.Parse(objRdr["BalanceBroughtForward"].ToString());
                    InvoiceMarginLeft = double.Parse(objRdr["InvoiceMarginLeft"].ToString());
                    InvoiceMarginTop = double.Parse(objRdr["InvoiceMarginTop"].ToString());
                    StatementMarginLeft = double.Parse(objRdr["StatementMarginLeft"].ToString());
                    StatementMarginTop = double.Parse(objRdr["StatementMarginTop"].ToString());
			    }
			    catch
			    {
			        MessageBox.Show("This database was created in a previous version and does not contain all required fields. Please create a new company.", "Open Company", MessageBoxButtons.OK, MessageBoxIcon.Information);
			    }
			}

			if (null != objRdr && !objRdr.IsClosed)
				objRdr.Close();

		}

        /// <summary>
        /// This method clears a transaction and corresponding entries in the general accounts posting an entry 
        /// To clear the System Control Accounts.
        /// </summary>
	    public int PostUnallocatedCashReceipt(cReceipt Receipt, double dblUnallocated, double dblDiscount, cVATCode VATCode, bool TAFImport, int nPinSlipNo)
        {
            // Uses the bank counter as the batch number and passes a GrossAmount of 0. With that
            // amount the cash-accounting VATTrans record further down is never written.
            int nBatchNo = this.LookupCodes.Counters.BankCount;
            return PostUnallocatedCashReceipt(Receipt, dblUnallocated, dblDiscount, nBatchNo, VATCode, 0, TAFImport, nPinSlipNo);
        }

        /// <summary>
        /// Returns the int value of Errors.PeriodEndLocked when no open sales period fits the
        /// transaction date. Otherwise it returns -1 once every posting step has run.
        /// </summary>
        public int PostUnallocatedCashReceipt(cReceipt Receipt, double dblUnallocated, double dblDiscount, int nBatchNo, cVATCode VATCode, double GrossAmount, bool TAFImport, int nPinSlipNo)
		{
            int nReceiptID = 0;
            cSalesInvoice objInvoice = new cSalesInvoice(Receipt.ConnectionBroker, new ExceptionEnqueued(ObjectErrorEnqueued)); ;
            cTransactionLine objTransactionLine = new cTransactionLine(Receipt.ConnectionBroker, VatLedger.SL);
            cPeriod objPeriod = new cPeriod(this.ConnectionBroker);

            // SetPeriodID fills objPeriod for the sales ledger. Returning here happens before the
            // counters or any balances are touched.
            if (!SetPeriodID(Receipt.TransDate, objPeriod, PeriodEndLedger.SL, TAFImport) )
                return (int)Errors.PeriodEndLocked;

			cBankAccount objBankAccount = new cBankAccount(this.ConnectionBroker);
            cBank objBank = new cBank(this.ConnectionBroker);

            //// Increment Reference number first to ensure unique reference
            this.LookupCodes.Counters.LedgerTransNo += 1;

            objBankAccount = Receipt.BankAccount;
            objBankAccount.Refresh();
            objBank.ContactID = objBankAccount.ContactID;
            objBank.Refresh();

			// The net and VAT parts are added back together, so dblPostAmount comes to
			// dblUnallocated.
			double vatAmount = CalculateVATAmount(VATCode, dblUnallocated);
			double dblNetAmount = dblUnallocated - vatAmount;
			double dblPostAmount = dblNetAmount + vatAmount;

			// Without a VAT code, or with an empty one, the ledger entries carry VAT code 0. A
			// non-numeric code makes int.Parse throw.
			int nVatCode = 0;
			if ((VATCode != null) && (VATCode.Code != ""))
				nVatCode = int.Parse(VATCode.Code);

			// The debtor control entry and the bank entry have opposite signs and share one
			// transaction number and the batch reference "B" plus the batch number. nReceiptID
			// comes from the bank entry and stays 0 when nothing is posted.
			if (dblPostAmount != 0) 
			{
                //Post Control Account Entry
				PostSingleLedgerEntry(ControlAccounts.DebtorControlAccount.AccountID, Receipt.TransDate, "BANK", "B" + nBatchNo.ToString(), dblPostAmount, 
                    objLookupCodes.Counters.LedgerTransNo, TransactionType.DRC, Receipt.Reference, Receipt.ConvRate, objPeriod.PeriodId, nVatCode);

                //Post Bank Entry
                nReceiptID = PostSingleLedgerEntry(Receipt.BankAccount.NominalAccount.AccountID, Receipt.TransDate, "BANK", "B" + nBatchNo.ToString(), -dblPostAmount,
                    objLookupCodes.Counters.LedgerTransNo, TransactionType.DRC, Receipt.Reference, Receipt.ConvRate, objPeriod.PeriodId, nVatCode);
			}

            //Post vatControl Account Entry if Cash Accounting Set
			if (CashAccounting && vatAmount != 0) 
			{
                //Post Control Account Entry
				PostSingleLedgerEntry(ControlAccounts.CASVAT.AccountID, Receipt.TransDate, "BANK", "B" + nBatchNo.ToString(), vatAmount,
                    objLookupCodes.Counters.LedgerTransNo, TransactionType.DRC, Receipt.Reference, Receipt.ConvRate, objPeriod.PeriodId, nVatCode);

                //Post Contra Entry
				PostSingleLedgerEntry(ControlAccounts.CASVATContra.AccountID, Receipt.TransDate, "BANK", "B" + nBatchNo.ToString(), -vatAmount,
                    objLookupCodes.Counters.LedgerTransNo, TransactionType.DRC, Receipt.Reference, Receipt.ConvRate, objPeriod.PeriodId, nVatCode);
			}

            //Create a transaction
			if (dblUnallocated != 0) 
			{
                // The receipt is recorded as an open SIN transaction with a zero net value and
                // BasePaid set to the unallocated amount. Its reference is prefixed "U/C ".
                objInvoice.Contact.ContactID = Receipt.Customer.ContactID;
                objInvoice.BasePaid = dblUnallocated;

                if (CashAccounting)
                    objInvoice.BaseVatTotal = Math.Round(dblUnallocated - Math.Round((dblUnallocated / ((VATCode.Rate / 100) + 1)), 2), 2);

                objInvoice.TransDate = Receipt.TransDate;
                objInvoice.ConvRate = Receipt.ConvRate;
                objInvoice.Reference = "U/C " + Receipt.Reference;
                objInvoice.Status = (int)TransactionStatus.OPEN;
                objInvoice.TransactionNumber = objLookupCodes.Counters.LedgerTransNo;
                objInvoice.Type = (int)TransactionType.SIN;
                objInvoice.SubType = (int)TransactionSubType.Normal;
                objInvoice.BaseInvoiceNet = 0;
                objInvoice.PeriodID = objPeriod.PeriodId;
                objInvoice.CurrCode = GetCurrencyCode("GBP");
                objInvoice.TAFImport = TAFImport;

                //Create a transaction line
                objTransactionLine.NominalAccount.AccountID = Receipt.BankAccount.NominalAccount.AccountID;
                // The line's currency is set to GBP, the same as the invoice. Its nominal account
                // is the receipt's bank account.
                objTransactionLine.CurrCode = GetCurrencyCode("GBP");
                objTransactionLine.BaseNet = dblUnallocated;
                objTransactionLine.VATCode = VATCode;

                objInvoice.Lines.Add(objTransactionLine);

				objInvoice.Save();
			}

			double vatNet = 0;

			//For cash accounting, 
			//calculate the VAT from the gross amount and set up a cVATTrans object
			if (CashAccounting)
			{
				// Cash-accounting VAT here is taken from GrossAmount, not dblUnallocated. The
				// VATTrans row is written only when there is a VAT code and GrossAmount is
				// non-zero.
				vatNet = CalculateVATAmount(VATCode, GrossAmount);
				if (VATCode != null)
				{
					cVatTrans VATTrans = new cVatTrans(this.ConnectionBroker);
					if (GrossAmount != 0) 
					{
						VATTrans.BatchRef = "B" + nBatchNo.ToString();
						VATTrans.TransDate = Receipt.TransDate;
						// The invoice ID is read after the invoice's Save. When dblUnallocated was
						// 0, the invoice was never saved.
						VATTrans.InvoiceID = objInvoice.InvoiceID;
						VATTrans.Reference = Receipt.Reference;
						VATTrans.VATCode.Code = VATCode.Code;
						VATTrans.InvoiceLine = 1;
						VATTrans.InvVAT = vatNet;
						VATTrans.VATPaid = vatNet;
						// Net is gross minus VAT, and the paid figures equal the invoiced figures,
						// so the row counts as fully paid on the SLC VAT ledger.
						VATTrans.InvNet = GrossAmount - vatNet;
						VATTrans.NetPaid = GrossAmount - vatNet;
						VATTrans.VatLedger = (int)VatLedger.SLC;
						VATTrans.Save();
					}
				}
			}

            cCustomer objCustomer = new cCustomer(Receipt.ConnectionBroker, new ExceptionEnqueued(ObjectErrorEnqueued));
            objCustomer.MessageQueue.NewException += new ExceptionEnqueued(ObjectErrorEnqueued);
            objCustomer.ContactID = Receipt.Customer.ContactID;
            objCustomer.Refresh();

            //need to update the balance with the gross amount  - we don't know how the vat has been allocated
            cSupplier objSupplier = new cSupplier();
            // An empty supplier is passed so that only the customer's monthly balance moves. With
            // 100 at ConvRate 1.5 the balance falls by 150, while Unallocated rises by the
            // unconverted 100.
            UpdateBalanceForCorrectMonth(ref objCustomer, ref objSupplier, Receipt.TransDate, -dblUnallocated * Receipt.ConvRate);
            objCustomer.BalNow = objCustomer.BalNow + (-dblUnallocated * Receipt.ConvRate);
            objCustomer.Unallocated = objCustomer.Unallocated + dblUnallocated;
            objCustomer.LastInvoiceDate = Receipt.TransDate;

            objCustomer.Save();		

            //Now save the receipt
            if (objInvoice.BasePaid != 0) 
            {
				Receipt.NominalLedgerNumber = nReceiptID;
				Receipt.BaseValue = objInvoice.BasePaid;
				Receipt.Invoice.InvoiceID = objInvoice.InvoiceID;
				Receipt.Save();
                this.LookupCodes.Counters.PinSlipNo = nPinSlipNo;
			}
			else
                Receipt.ReceiptID = -1;  //Reference is already in the transaction table

            // This saves the LedgerTransNo increment made at the start and any new PinSlipNo in
            // one call.
            this.LookupCodes.Counters.Save();
            //POST TO AUDIT TRAIL
            string Type = "";
			int nType = 0;

			Dates objDate = new Dates();
			Type = TransactionType.DRC.ToString();
			// The type code 4 is passed to the audit trail as it stands.
			nType = 4;

            // This VAT figure backs VAT out of BaseValue scaled by ConvRate, and subtracts it from
            // the same scaled BaseValue. With BaseValue 120, ConvRate 1 and a 20% rate it gives 120 -
            // 100 = 20. With no VATCode the figure is 0.
            double vat = VATCode == null ? 0 : Math.Round(Receipt.BaseValue * Receipt.ConvRate - (Receipt.BaseValue * Receipt.ConvRate / ((VATCode.Rate / 100) + 1)), 2);

			// No audit entry is written when both the receipt value and its VAT are zero.
			if (Receipt.BaseValue != 0 || vat != 0) 
			{
                cNote objNote = new cNote();
                // An existing first narrative note is reused. A missing or null narrative becomes
                // "U/C".
                if (Receipt.Narrative.Count > 0)
                {
                    objNote = (cNote)Receipt.Narrative[0];
                    if (objNote.Narrative == null)
                        objNote.Narrative = "U/C";
                }
                else
                    objNote.Narrative = "U/C";
			
				// The net column gets the scaled BaseValue minus the VAT worked out above, which
				// is 100 in the 120-at-20% case. The VAT column instead takes vatAmount, worked
				// out from dblUnallocated at the start.
				auditTrail objAuditTrail = new auditTrail(connectBroker, 
				    "B" + nBatchNo.ToString(),
                    nType,
				    objCustomer.Code,
                    Receipt.TransDate,
                    Receipt.BankAccount.NominalAccount.AnalysisCode,
				    objNote.Narrative,
				    Receipt.Reference,
                    VATCode != null ? VATCode.Code.ToString() : "",
				    Math.Round(Receipt.BaseValue * Receipt.ConvRate - vat, 2),
				    0,
				    0,
				    vatAmount);
			}

			// The bank account balance rises by the converted amount. The bank contact's balance
			// is updated the same way only when the account has a linked contact.
			objBankAccount.CurrentBalance = objBankAccount.CurrentBalance + (dblUnallocated * Receipt.ConvRate);
			objBankAccount.Save();
			if (objBankAccount.ContactID != 0)
			{
				objBank.ContactID = objBankAccount.ContactID;
				objBank.Refresh();
                objBank.BalNow = objBank.BalNow + (dblUnallocated * Receipt.ConvRate);
				objBank.Save();
			}

            return -1;	
		}
	}
}
