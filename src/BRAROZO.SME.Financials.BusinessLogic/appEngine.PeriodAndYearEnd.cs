/*
 * Creates new trading and service invoice objects, closes accounting periods one ledger at a time,
 * and builds and posts year-end and depreciation journals. Each period-end method asks cPeriod for
 * the next period to close, loads it, sets that ledger's closed flag, saves it, and adds one to
 * the engine's current-period id for that ledger; RefreshPeriods reloads those ids from storage. A
 * nominal year end runs PostYearEndAdjustmentJournals, which generates several journal lists under
 * one batch reference taken from the nominal counter and posts each list in turn. Journal pairs
 * are built with opposite signs so that each pair nets to zero.
 */
using System;
using System.Windows.Forms;

using BRAROZO.SME;
using BRAROZO.SME.Codes;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Invoice;
using BRAROZO.SME.ClientSynch;
using BRAROZO.SME.Ledger;
using BRAROZO.SME.Period;
using BRAROZO.SME.Stock;

using BRAROZO.SME.Financials.Win.Events;

namespace BRAROZO.SME.Financials.BusinessLogic
{
	public partial class appEngine
	{
		/// <summary>
		/// Returns null while the engine is in Edit mode. Otherwise the invoice is wired to the
		/// engine's error queue through ObjectErrorEnqueued. If setting it up throws, the exception
		/// is stamped and queued, and the partly set invoice is still returned.
		/// </summary>
		public cTradingInvoice RaiseTradingInvoice(InvoiceType invoiceType, InvoiceSubType invoiceSubType)
		{
			cTradingInvoice objInvoice;
			if(currentEditMode == EditingMode.Edit) 
			{
				return null;
			}
            
			objInvoice = new cTradingInvoice(connectBroker, new ExceptionEnqueued(ObjectErrorEnqueued));
			try
			{
				// The two flag checks are independent; any other subtype sets neither flag, and
				// SubType is stored as an int in every case.
				if(invoiceSubType == InvoiceSubType.Ongoing)
					objInvoice.Ongoing = true;
				if(invoiceSubType == InvoiceSubType.Recurring)
					objInvoice.Recurring = true;
					
				objInvoice.SubType = (int)invoiceSubType;
				objInvoice.Type = (int)invoiceType;
				// Proposes the next number as counter plus one, for example 42 when InvoiceNo is
				// 41; this method reads the counter but does not advance it.
				objInvoice.InvoiceNumber = objLookupCodes.Counters.InvoiceNo + 1;
			}
			catch (Exception ExcepErr)
			{
				// Overwrites Source with the current date, time and module name, so the queued
				// exception records when and where it was raised.
				const String MODULE_NAME = "BRAROZO.SME.Financials.BusinessLogice.appEngine.RaiseTradingInvoice()";
				ExcepErr.Source = DateTime.Now.ToShortDateString() + " " + 
					DateTime.Now.ToShortTimeString() + " : " + MODULE_NAME;
				this.exQueue.Add(ExcepErr);
			}
			return objInvoice;
		}

		/// <summary>
		/// Same flow as RaiseTradingInvoice, but the invoice Type is always Service whatever
		/// invoiceType is passed.
		/// </summary>
		public cServiceInvoice RaiseServiceInvoice(InvoiceType invoiceType, InvoiceSubType invoiceSubType)
		{
			cServiceInvoice objInvoice;
			if(currentEditMode == EditingMode.Edit) 
			{
				return null;
			}
			objInvoice = new cServiceInvoice(connectBroker, new ExceptionEnqueued(ObjectErrorEnqueued));
			try
			{
				objInvoice.Type = (int)InvoiceType.Service;
				if(invoiceSubType == InvoiceSubType.Ongoing)
					objInvoice.Ongoing = true;
				if(invoiceSubType == InvoiceSubType.Recurring)
					objInvoice.Recurring = true;
					
				objInvoice.SubType = (int)invoiceSubType;
                objInvoice.InvoiceNumber = objLookupCodes.Counters.InvoiceNo + 1;
			}
			catch (Exception ExcepErr)
			{
				const String MODULE_NAME = "BRAROZO.SME.Financials.BusinessLogice.appEngine.RaiseServiceInvoice()";
				ExcepErr.Source = DateTime.Now.ToShortDateString() + " " + 
					DateTime.Now.ToShortTimeString() + " : " + MODULE_NAME;
                this.exQueue.Add(ExcepErr);
			}
			
			return objInvoice;
		}
		
		/// <summary>
		/// A period id of zero or less from GetPeriodToEnd means there is nothing to close, and the
		/// method returns false. The stored flag and the in-memory id change only when EndPeriod
		/// succeeds.
		/// </summary>
		public bool SalesPeriodEnd(bool bYearEnd)
		{
			int PeriodToEnd=0;
			bool periodEnd=false;

			cPeriod period = new cPeriod(this.connectBroker);
			PeriodToEnd = period.GetPeriodToEnd(PeriodEndLedger.Sales);
			if(PeriodToEnd > 0)
			{
				period.PeriodId = PeriodToEnd;
				// Loads the period record for the id just assigned, so this must follow the
				// PeriodId assignment and come before EndPeriod and Save.
				period.Refresh();
				periodEnd = period.EndPeriod(PeriodEndLedger.Sales, bYearEnd);
				if(periodEnd)
				{
					period.SalesPeriodEnd = true;
					period.Save();
					// Advances the cached id by one instead of reloading it; RefreshPeriods
					// resynchronises all four ids from storage.
					CurrentSalesPeriodID ++;
				}
			}

			return periodEnd;
		}

		/// <summary>
		/// Same steps as SalesPeriodEnd, applied to the Purchases ledger and
		/// CurrentPurchasePeriodID.
		/// </summary>
		public bool PurchasePeriodEnd(bool bYearEnd)
		{
			int PeriodToEnd = 0;
			bool periodEnd = false;

			cPeriod period = new cPeriod(this.connectBroker);
			PeriodToEnd = period.GetPeriodToEnd(PeriodEndLedger.Purchases);
			if(PeriodToEnd > 0)
			{
				period.PeriodId = PeriodToEnd;
				period.Refresh();
				periodEnd = period.EndPeriod(PeriodEndLedger.Purchases, bYearEnd);
				if(periodEnd)
				{
					period.PurchasePeriodEnd = true;
					period.Save();
					CurrentPurchasePeriodID += 1;
				}
			}

			return periodEnd;
		}

		/// <summary>
		/// Same steps as SalesPeriodEnd, applied to the Stock ledger and CurrentStockPeriodID.
		/// </summary>
		public bool StockPeriodEnd(bool bYearEnd)
		{
			int PeriodToEnd = 0;
			bool periodEnd = false;

			cPeriod period = new cPeriod(this.connectBroker);
			PeriodToEnd = period.GetPeriodToEnd(PeriodEndLedger.Stock);
			if(PeriodToEnd > 0)
			{
				period.PeriodId = PeriodToEnd;
				period.Refresh();
				periodEnd = period.EndPeriod (PeriodEndLedger.Stock, bYearEnd);
				if(periodEnd)
				{
					period.StockPeriodEnd = true;
					period.Save();
					CurrentStockPeriodID += 1;
				}
			}

			return periodEnd;
		}

		/// <summary>
		/// Overwrites all four cached current-period ids with the values stored for each ledger.
		/// </summary>
		public void RefreshPeriods()
		{
			cPeriod period = new cPeriod(this.ConnectionBroker);
			CurrentSalesPeriodID = period.GetCurrentPeriodID(PeriodEndLedger.Sales);
			CurrentPurchasePeriodID = period.GetCurrentPeriodID(PeriodEndLedger.Purchases);
			CurrentNominalPeriodID = period.GetCurrentPeriodID((PeriodEndLedger.Nominal));
			CurrentStockPeriodID = period.GetCurrentPeriodID(PeriodEndLedger.Stock);
		}

		/// <summary>
		/// The draft flag is passed straight through to the adjustment posting.
		/// </summary>
		public void NominalYearEnd(bool bDraft)
		{
			PostYearEndAdjustmentJournals(bDraft);
		}

		public void SalesYearEnd()
		{
			
		}

		public void PurchaseYearEnd()
		{
			
		}

		public void StockYearEnd()
		{
			
		}

		/// <summary>
		/// Refuses to run in Add mode. Unlike the other ledgers it makes no EndPeriod call: when a
		/// period is found it sets the nominal flag, saves, advances CurrentNominalPeriodID and
		/// returns true.
		/// </summary>
		public bool NominalPeriodEnd(bool bYearEnd)
		{
			int PeriodToEnd;
			bool periodEnd;
			cPeriod period;
			
			if(currentEditMode == EditingMode.Add) 
			{
				return false;
			}

			PeriodToEnd = 0;
			periodEnd = false;

			period  = new cPeriod(this.connectBroker);

			PeriodToEnd = period.GetPeriodToEnd(PeriodEndLedger.Nominal);
			if(PeriodToEnd > 0)
			{
				period.PeriodId = PeriodToEnd;
				period.Refresh();
				period.NominalPeriodEnd = true;
				period.Save();
				CurrentNominalPeriodID += 1;
				periodEnd = true;
			}

			return periodEnd;
		}

		/// <summary>
		/// In draft mode the draft VAT table is created first, before the VAT period end runs with
		/// the draft flag.
		/// </summary>
		public void VATPeriodEnd(DateTime PeriodEndDate, bool bUseDraft)
		{
			cVATPeriod vatPeriod = new cVATPeriod(this.ConnectionBroker);
			if(bUseDraft == true)
				this.CreateDraftVATTable();
			vatPeriod.VATPeriodEnd(this.ConnectionBroker, PeriodEndDate, bUseDraft);
		}

		public static void YearEnd()
		{
			

		}

		/// <summary>
		/// Applies an annual percentage rate pro rata over a 365-day year. For example, 10000 at 20
		/// for 30 days gives 10000 * 0.2 / 365 * 30 = 164.3836, which the caller rounds to 164.38.
		/// </summary>
		private double CalculateDepreciationAmount(double dblTotal, double dblRate, int nDays)
		{
			return (dblTotal * (dblRate / 100)) / 365 * nDays;
		}

		/// <summary>
		/// Uses the current NominalCount as the batch number. The counter is advanced and saved
		/// only when journals were generated, so a run that produces no journals does not use up a
		/// batch number.
		/// </summary>
		public void  DepreciateFixedAssets()
		{
			int	nBatchNo;
			cJournalList journalList;

			nBatchNo = this.LookupCodes.Counters.NominalCount;

			journalList = this.GenerateDepreciationJournals(nBatchNo);
			if(journalList.Count > 0)
			{
				this.PostJournalEntries(journalList);
				this.LookupCodes.Counters.NominalCount ++;
				this.LookupCodes.Counters.Save();
			}
		}

		/// <summary>
		/// For each fixed-asset rate record, the base is the accumulated-depreciation balance plus
		/// the properties balance in the same nominal set. The depreciation for the nominal period
		/// being ended is posted as a credit to the depreciation control account and a matching
		/// debit to the rate record's account.
		/// </summary>
		private cJournalList GenerateDepreciationJournals(int nBatchNo)
		{		
			cNominalRateList nominalList = new cNominalRateList();

			cJournalList journalList = new cJournalList();

			cJournalItem xJournal = new cJournalItem();
			cJournalItem debitJournal = new cJournalItem();

			cNominalAccount debitNAccount = new cNominalAccount(ConnectionBroker);

			double depreciationamount = 0;
			int nDays = 0;

			BRAROZO.SME.Period.cPeriod period = new BRAROZO.SME.Period.cPeriod(ConnectionBroker);

			cNominalAccountBalance accbalance;
			cNominalAccountBalance accumbalance;

			double totalamount = 0;

			nominalList.Populate(this.ConnectionBroker, 
				Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.Fixed_Assets),
				Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Fixed_Assets));

			// The period is the next nominal period to end, and its length sets the number of days
			// charged.
			period.PeriodId = period.GetPeriodToEnd(BRAROZO.SME.PeriodEndLedger.Nominal);
			period.Refresh();

			// TimeSpan.Days counts whole days between start and end and excludes the end day, so a
			// period from day 1 to day 31 of a month gives 30.
			TimeSpan daySpread = period.PeriodEndDate.Subtract(period.PeriodStartDate);
			nDays = daySpread.Days;

			foreach(cNominalRate nominalRate in nominalList)
			{
				accumbalance = new cNominalAccountBalance(this.ConnectionBroker,
					Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.Fixed_Assets),
					Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Accumulated_Depreciation),
					nominalRate.NominalSet);

				accbalance = new cNominalAccountBalance(this.ConnectionBroker,
					Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.Fixed_Assets),
					Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Properties),
					nominalRate.NominalSet);

				totalamount = accumbalance.NomBalance +
					accbalance.NomBalance;

				// Sets with a zero combined balance produce no journals.
				if(totalamount != 0)
				{
					depreciationamount = this.CalculateDepreciationAmount(totalamount, nominalRate.NomRate, nDays);
					depreciationamount = Math.Round(depreciationamount, 2);

					xJournal = new cJournalItem(this.ConnectionBroker);
					debitJournal = new cJournalItem(this.ConnectionBroker);

					debitJournal.PeriodID = period.PeriodId;
					xJournal.PeriodID = period.PeriodId;
					debitJournal.BatchRef = "J" + nBatchNo;

					// The control-account line carries the negative amount and the asset account
					// line the positive amount, so the pair nets to zero.
					xJournal.NominalAccount = this.ControlAccounts.Depreciation;
					xJournal.BaseAmount = -depreciationamount;
					xJournal.TransDate = RunDate;
					xJournal.BatchRef = "J" + nBatchNo;

					debitNAccount = this.GetNominalAccount(nominalRate.AccountID);
					debitJournal.NominalAccount = debitNAccount;
					debitJournal.BaseAmount = depreciationamount;
					debitJournal.TransDate = RunDate;

					// Each line's UserReference names the analysis code of the opposite line of
					// the pair.
					xJournal.UserReference = "APA - " + debitJournal.NominalAccount.AnalysisCode;
					debitJournal.UserReference = "APA - " + xJournal.NominalAccount.AnalysisCode;

					journalList.Add(xJournal);
					journalList.Add(debitJournal);
				}
			}

			return journalList;
		}
		
		/// <summary>
		/// Every journal list generated here uses the year-end period and one batch reference built
		/// from the current NominalCount. The lists are generated and posted in a fixed order:
		/// nominal, fixed asset, goodwill, and then partner shares.
		/// </summary>
		private void PostYearEndAdjustmentJournals(bool bDraft)
		{
			int periodId;
			cPeriod period;
			period = new cPeriod (this.ConnectionBroker);
			periodId = period.GetYearEndPeriodID();
            int nbatchNo = this.LookupCodes.Counters.NominalCount;
			String sbatchRef = "J" + nbatchNo;

			cJournalList journalList = new cJournalList();

			journalList = this.GenerateNominalYearEndJournals(periodId, sbatchRef, bDraft);
			this.PostNominalYearEndAdjustments(journalList, bDraft, TransactionType.Year_End_Adjustment);

			journalList = this.GenerateFixedAssetJournals(periodId, sbatchRef, bDraft);
			this.PostNominalYearEndAdjustments(journalList, bDraft, TransactionType.Year_End_Adjustment);

			journalList = this.GenerateGoodwillJournals(periodId, sbatchRef, bDraft);
			this.PostNominalYearEndAdjustments(journalList, bDraft, TransactionType.Year_End_Adjustment);

			// Partner profit-share journals are added only for the Partnership nominal format.
			if(this.NominalFormat == (int)BRAROZO.SME.NominalFormat.Partnership)
			{
				journalList = this.GeneratePartnershareNominalTrans(periodId, sbatchRef, bDraft);
				this.PostNominalYearEndAdjustments(journalList, bDraft, TransactionType.Year_End_Adjustment);
			}

            // The counter advances only on a real run, so repeated draft runs reuse the same batch
            // reference.
            if(bDraft == false)
            {
                this.LookupCodes.Counters.NominalCount ++;
			    this.LookupCodes.Counters.Save();
            }
 
		}
		
		/// <summary>
		/// Builds a two-line journal that moves the profit and loss balance to the capital reserve
		/// account. For a balance of 5000, the P&amp;L line gets -5000 and the reserve line gets
		/// +5000, both in GBP at rate 1.0 in the given period.
		/// </summary>
		private cJournalList JournalsToClearDownPAndL(int nPeriodID, String sBatchRef, bool bDraft)
		{
			cJournalList journalList = new cJournalList();
			cJournalItem journalTo = new cJournalItem(this.ConnectionBroker);
			cJournalItem journalFrom = new cJournalItem(this.ConnectionBroker);

			cNominalAccountBalance accbalance = 
				new cNominalAccountBalance(this.ConnectionBroker, 
				ControlAccounts.ProfitLossAccount.AccountID, bDraft);

			journalTo.NominalAccount.AccountID = ControlAccounts.ProfitLossAccount.AccountID;
			journalTo.NominalAccount.AnalysisCode = ControlAccounts.ProfitLossAccount.AnalysisCode;

			journalFrom.NominalAccount.AccountID = ControlAccounts.CapitalReserveAccount.AccountID;
			journalFrom.NominalAccount.AnalysisCode = ControlAccounts.CapitalReserveAccount.AnalysisCode;

			journalTo.BaseAmount = -accbalance.NomBalance;
			journalTo.UserReference = "APA - " + journalFrom.NominalAccount.AnalysisCode;
			journalTo.LedgerRef = "APA";
			journalTo.BatchRef = sBatchRef; 
			journalTo.ConversionRate = 1.0;
			journalTo.CurrencyCode = GetCurrencyCode("GBP");
			journalTo.TransactionType = (int)TransactionType.Nominal_Journal;
			journalTo.TransDate = this.RunDate;
			journalTo.PeriodID = nPeriodID;

			journalFrom.BaseAmount = accbalance.NomBalance;
			journalFrom.UserReference = "APA - " + journalTo.NominalAccount.AnalysisCode;
			journalFrom.LedgerRef = "APA";
			journalFrom.BatchRef = sBatchRef; 
			journalFrom.ConversionRate = 1.0;
			journalFrom.CurrencyCode = GetCurrencyCode("GBP");
			journalFrom.TransactionType = (int)TransactionType.Nominal_Journal;
			journalFrom.TransDate = this.RunDate;
			journalFrom.PeriodID = nPeriodID;

			journalList.Add(journalTo);
			journalList.Add(journalFrom);

			return journalList;
		}

		/// <summary>
		/// Stores the negative of Amount as BaseAmount, so callers pass the opposite sign of what
		/// is posted; for example, an Amount of 250 becomes a BaseAmount of -250. The currency
		/// string is resolved through GetCurrencyCode.
		/// </summary>
		public cJournalItem CreateJournalItem(
			int AccountID,
			String AnalysisCode, 
			double Amount, 
			String LedgerRef, 
			String BatchRef, 
			String UserRef, 
			double ConvRate, 
			String CurrencyCode, 
			TransactionType TransType, 
			DateTime TransDate, 
			int PeriodID)
		{
			cJournalItem newItem = new cJournalItem(this.ConnectionBroker);

			newItem.NominalAccount.AccountID = AccountID;
			newItem.NominalAccount.AnalysisCode = AnalysisCode;
			newItem.BaseAmount = -Amount;
			newItem.LedgerRef = LedgerRef;
			newItem.BatchRef = BatchRef;
			newItem.UserReference = UserRef;
			newItem.ConversionRate = ConvRate;
			newItem.CurrencyCode = GetCurrencyCode(CurrencyCode);
			newItem.TransactionType = (int)TransType;
			newItem.TransDate = TransDate;
			newItem.PeriodID = PeriodID;

			return newItem;
		}

		/// <summary>
		/// Builds the partner profit-share journals dated at the end of the given period rather
		/// than at RunDate. Each partner rate record yields five pairs: the profit allocation, and
		/// then sweeps of the partner account, drawings, tracking and capital-adjustment balances
		/// into that partner's profit and loss reserve.
		/// </summary>
		private cJournalList GeneratePartnershareNominalTrans(int nPeriodID, String sBatchRef, bool bDraft)
		{
			cJournalList journalList = new cJournalList();
			cNominalRateList nrListYEAdjust = new cNominalRateList();
			
			cPeriod period = new cPeriod(ConnectionBroker);
			DateTime TransDate;
			
			period.GetPeriod(nPeriodID);
			TransDate = period.PeriodEndDate;

			nrListYEAdjust.Populate(ConnectionBroker,
				Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.Partners),
				Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Partners));
 
			// The P&L balance is read once, before the loop, so every partner's share is taken
			// from the same total.
			cNominalAccountBalance plBalance = new cNominalAccountBalance(ConnectionBroker, this.ControlAccounts.ProfitLossAccount.AccountID, bDraft);
			double profitLossAmount = plBalance.NomBalance;
			double allocationRate = 0;
			double allocationAmount = 0;

			cNominalAccount psReserveAccount = new cNominalAccount(ConnectionBroker);
			cNominalAccount psTrackingAccount = new cNominalAccount(ConnectionBroker);
			cNominalAccount psCapitalAccount = new cNominalAccount(ConnectionBroker);
			cNominalAccount psBankAccount = new cNominalAccount(ConnectionBroker);
			cNominalAccountBalance accbalance ;
			cJournalItem journalTo;
			cJournalItem journalFrom;

			foreach(cNominalRate nrRates in nrListYEAdjust)
			{
				allocationRate = nrRates.NomRate;
				// A P&L balance of 12000 at a rate of 25 gives 3000. Through CreateJournalItem's
				// negation, the P&L line posts -3000 and the partner account posts +3000.
				allocationAmount = profitLossAmount * (allocationRate /100);

				journalTo = this.CreateJournalItem(this.ControlAccounts.ProfitLossAccount.AccountID, this.ControlAccounts.ProfitLossAccount.AnalysisCode,
					allocationAmount, "APA", sBatchRef, "PS - " + nrRates.AnalysisCode, 1, "GBP", TransactionType.Nominal_Journal, 
					TransDate, nPeriodID);

				journalFrom = this.CreateJournalItem(nrRates.AccountID, nrRates.AnalysisCode,
					-allocationAmount, "APA", sBatchRef, "PS - " + journalTo.NominalAccount.AnalysisCode, 1, "GBP", TransactionType.Nominal_Journal, 
					TransDate, nPeriodID);

				journalList.Add(journalTo);
				journalList.Add(journalFrom);

				// The reserve, drawings, tracking and capital-adjustment accounts share the
				// partner record's group and nominal set and differ only by sub-group.
				psReserveAccount = GetNominalAccount(nrRates.Group, Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Partner_Profit_Loss_Reserve), nrRates.NominalSet);

				psBankAccount = GetNominalAccount(nrRates.Group, Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Partner_Drawings),  nrRates.NominalSet);
				psTrackingAccount = GetNominalAccount(nrRates.Group, Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Partner_Tracking), nrRates.NominalSet);
				psCapitalAccount = GetNominalAccount(nrRates.Group, Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Partner_Capital_Adjustment), nrRates.NominalSet);

				// The allocation is added to the balance read here because the allocation journals
				// above are still only in the list and not yet posted. The partner account posts
				// -(balance + allocation), and the reserve receives the same amount.
				accbalance = new cNominalAccountBalance(this.ConnectionBroker, nrRates.Group, nrRates.SubGroup, nrRates.NominalSet, bDraft);
				journalTo = this.CreateJournalItem(nrRates.AccountID, nrRates.AnalysisCode, accbalance.NomBalance + allocationAmount, 
					"APA", sBatchRef, "PS - " + psReserveAccount.AnalysisCode, 1, "GBP", TransactionType.Nominal_Journal, 
					TransDate, nPeriodID);

				journalFrom = this.CreateJournalItem(psReserveAccount.AccountID, psReserveAccount.AnalysisCode, 
					-(accbalance.NomBalance + allocationAmount), "APA", sBatchRef, "PS - " + journalTo.NominalAccount.AnalysisCode, 1, "GBP", 
					TransactionType.Nominal_Journal, TransDate, nPeriodID);

				journalList.Add(journalTo);
				journalList.Add(journalFrom);


				// Moves the whole drawings balance into the reserve: the drawings line posts its
				// negated balance, and the reserve line posts the balance.
				accbalance = new cNominalAccountBalance(ConnectionBroker, psBankAccount.Group,  psBankAccount.SubGroup,psBankAccount.NominalSet, bDraft);
				journalTo = this.CreateJournalItem(psBankAccount.AccountID, psBankAccount.AnalysisCode, 
					accbalance.NomBalance, "APA", sBatchRef, "PS - "+ psReserveAccount.AnalysisCode, 1, "GBP", TransactionType.Nominal_Journal,
					TransDate, nPeriodID);

				journalFrom = this.CreateJournalItem(psReserveAccount.AccountID, psReserveAccount.AnalysisCode, 
					-accbalance.NomBalance, "APA", sBatchRef,"PS - " + journalTo.NominalAccount.AnalysisCode, 1, "GBP", TransactionType.Nominal_Journal,
					TransDate, nPeriodID);

				journalList.Add(journalTo);
				journalList.Add(journalFrom);

				// The period is reloaded so that its PeriodYearID can select the tracking balance
				// for the year-end period's year through a longer constructor overload. The other
				// balances use the shorter overload.
				period = new cPeriod(this.ConnectionBroker);
				period.GetPeriod(nPeriodID);
				accbalance = new cNominalAccountBalance(this.ConnectionBroker, psTrackingAccount.Group, psTrackingAccount.SubGroup, 
					psTrackingAccount.NominalSet,period.PeriodYearID, bDraft, false, false);

				journalTo = this.CreateJournalItem(psTrackingAccount.AccountID, psTrackingAccount.AnalysisCode, 
					accbalance.NomBalance, "APA", sBatchRef,"PS - " + psReserveAccount.AnalysisCode, 1, "GBP", TransactionType.Nominal_Journal,
					TransDate, nPeriodID);

				journalFrom = this.CreateJournalItem(psReserveAccount.AccountID, psReserveAccount.AnalysisCode, 
					-accbalance.NomBalance, "APA", sBatchRef, "PS - " + journalTo.NominalAccount.AnalysisCode, 1, "GBP", TransactionType.Nominal_Journal,
					TransDate, nPeriodID);

				journalList.Add(journalTo);
				journalList.Add(journalFrom);

				// Moves the capital-adjustment balance into the reserve in the same way as the
				// drawings and tracking balances.
				accbalance = new cNominalAccountBalance(this.ConnectionBroker, psCapitalAccount.Group, psCapitalAccount.SubGroup, psCapitalAccount.NominalSet, bDraft);

				journalTo = this.CreateJournalItem(psCapitalAccount.AccountID, psCapitalAccount.AnalysisCode, 
					accbalance.NomBalance, "APA", sBatchRef, "PS - " + psReserveAccount.AnalysisCode, 1, "GBP", TransactionType.Nominal_Journal,
					TransDate, nPeriodID);

				journalFrom = this.CreateJournalItem(psReserveAccount.AccountID, psReserveAccount.AnalysisCode, 
					-accbalance.NomBalance, "APA", sBatchRef, "PS - " + journalTo.NominalAccount.AnalysisCode, 1, "GBP", TransactionType.Nominal_Journal,
					TransDate, nPeriodID);

				journalList.Add(journalTo);
				journalList.Add(journalFrom);
			}

			return journalList;
		}
	}
}
