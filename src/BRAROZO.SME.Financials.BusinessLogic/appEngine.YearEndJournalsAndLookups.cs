/*
 * Builds balanced two-line journals for year-end closing, fixed asset and goodwill transfers,
 * fills in missing period IDs, and looks up codes in the engine's cached tables. Each journal
 * builder reads the period to get its end date. It then loads nominal accounts by group and
 * sub-group and reads each account's balance. For each balance it makes a pair of journal lines
 * whose amounts cancel, and collects the pairs in a cJournalList that it returns.
 * SetPeriodsOnNewYearsTrans uses GetPeriodType to pick which ledger's periods apply to a record.
 * The lookup methods scan collections on objLookupCodes in order and return the first match, or
 * null.
 */
using System;
using System.Collections;
using BRAROZO.SME.Period;
using BRAROZO.SME.Ledger;
using BRAROZO.SME.Codes;
using BRAROZO.SME.Stock;
using BRAROZO.SME.Invoice;
using BRAROZO.SME.ClientSynch;
using BRAROZO.SME.Contact;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME.Functions;

namespace BRAROZO.SME.Financials.BusinessLogic
{
	using Functions = BRAROZO.SME.Functions.Functions;

	public partial class appEngine
	{
        /// new year entry
        private BRAROZO.SME.Ledger.cJournalList GenerateNominalYearEndJournals(
            int nPeriodID, string sBatchRef,
            bool bDraft)
        {
            // Moves the balance of every account in the listed groups and sub-groups onto the
            // profit and loss control account. All pairs go into one list, dated at the period end
            // and tagged with sBatchRef. Pairs appear in the order the blocks run, so fixed
            // sub-groups come first, then whole groups, then the capital accounts. bDraft is
            // passed only to the balance reads in AddJournalsToYearEndProcessingList.
            BRAROZO.SME.Codes.cNominalAccount DestinationAccount;

            cJournalList JournalListForYearEndTransfers = new cJournalList();

            cPeriod objPeriod = new cPeriod(this.ConnectionBroker);
            objPeriod.GetPeriod(nPeriodID);
            DateTime TransDate = objPeriod.PeriodEndDate;

            // The destination is found by account ID in the cached nominal codes.
            // GetNominalAccount returns null if that ID is not cached, and the helper reads
            // DestinationAccount as soon as it meets a non-zero balance.
            DestinationAccount = this.GetNominalAccount(this.ControlAccounts.ProfitLossAccount.AccountID);

            // This one list object is reused for every group and sub-group. Each block calls Clear
            // before Populate so that accounts from the previous sub-group are not journaled a
            // second time.
            BRAROZO.SME.Codes.cNominalList AccountList = new cNominalList();
            AccountList.Clear();
            AccountList.Populate(this.ConnectionBroker, Functions.GetNominalGroupLetter(NominalGroupIndex.Balancesheet), Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.CurrentAssets), false);

            // The helper appends to JournalListForYearEndTransfers rather than returning a new
            // list, so every call below adds to the same result.
            AddJournalsToYearEndProcessingList(JournalListForYearEndTransfers, AccountList, DestinationAccount, nPeriodID, sBatchRef, TransDate, bDraft);

            AccountList.Clear();
            AccountList.Populate(this.ConnectionBroker, Functions.GetNominalGroupLetter(NominalGroupIndex.Balancesheet), Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.FixedAssets), false);

            AddJournalsToYearEndProcessingList(JournalListForYearEndTransfers, AccountList, DestinationAccount, nPeriodID, sBatchRef, TransDate, bDraft);

            AccountList.Clear();
            AccountList.Populate(this.ConnectionBroker, Functions.GetNominalGroupLetter(NominalGroupIndex.Balancesheet), Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Intangibles), false);

            AddJournalsToYearEndProcessingList(JournalListForYearEndTransfers, AccountList, DestinationAccount, nPeriodID, sBatchRef, TransDate, bDraft);

            AccountList.Clear();
            AccountList.Populate(this.ConnectionBroker, Functions.GetNominalGroupLetter(NominalGroupIndex.CostOfSales), Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.RawMaterialPurchases), false);

            AddJournalsToYearEndProcessingList(JournalListForYearEndTransfers, AccountList, DestinationAccount, nPeriodID, sBatchRef, TransDate, bDraft);

            AccountList.Clear();
            AccountList.Populate(this.ConnectionBroker, Functions.GetNominalGroupLetter(NominalGroupIndex.CostOfSales), Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.DirectOverheads), false);

            AddJournalsToYearEndProcessingList(JournalListForYearEndTransfers, AccountList, DestinationAccount, nPeriodID, sBatchRef, TransDate, bDraft);

            AccountList.Clear();
            AccountList.Populate(this.ConnectionBroker, Functions.GetNominalGroupLetter(NominalGroupIndex.CostOfSales), Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.OtherDirectCosts), false);

            AddJournalsToYearEndProcessingList(JournalListForYearEndTransfers, AccountList, DestinationAccount, nPeriodID, sBatchRef, TransDate, bDraft);

            AccountList.Clear();
            AccountList.Populate(this.ConnectionBroker, Functions.GetNominalGroupLetter(NominalGroupIndex.ExpensesIncome), Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Admin), false);

            AddJournalsToYearEndProcessingList(JournalListForYearEndTransfers, AccountList, DestinationAccount, nPeriodID, sBatchRef, TransDate, bDraft);

            AccountList.Clear();
            AccountList.Populate(this.ConnectionBroker, Functions.GetNominalGroupLetter(NominalGroupIndex.ExpensesIncome), Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.AdministrativeExpenses), false);

            AddJournalsToYearEndProcessingList(JournalListForYearEndTransfers, AccountList, DestinationAccount, nPeriodID, sBatchRef, TransDate, bDraft);

            AccountList.Clear();
            AccountList.Populate(this.ConnectionBroker, Functions.GetNominalGroupLetter(NominalGroupIndex.ExpensesIncome), Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.DistributionExpenses), false);

            AddJournalsToYearEndProcessingList(JournalListForYearEndTransfers, AccountList, DestinationAccount, nPeriodID, sBatchRef, TransDate, bDraft);

            AccountList.Clear();
            AccountList.Populate(this.ConnectionBroker, Functions.GetNominalGroupLetter(NominalGroupIndex.ExpensesIncome), Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.ExceptionalEvents), false);

            AddJournalsToYearEndProcessingList(JournalListForYearEndTransfers, AccountList, DestinationAccount, nPeriodID, sBatchRef, TransDate, bDraft);

            AccountList.Clear();
            AccountList.Populate(this.ConnectionBroker, Functions.GetNominalGroupLetter(NominalGroupIndex.ExpensesIncome), Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Interest), false);

            AddJournalsToYearEndProcessingList(JournalListForYearEndTransfers, AccountList, DestinationAccount, nPeriodID, sBatchRef, TransDate, bDraft);

            AccountList.Clear();
            AccountList.Populate(this.ConnectionBroker, Functions.GetNominalGroupLetter(NominalGroupIndex.ExpensesIncome), Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.UnpaidLeave), false);

            AddJournalsToYearEndProcessingList(JournalListForYearEndTransfers, AccountList, DestinationAccount, nPeriodID, sBatchRef, TransDate, bDraft);

            AccountList.Clear();
            AccountList.Populate(this.ConnectionBroker, Functions.GetNominalGroupLetter(NominalGroupIndex.ExpensesIncome), Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Taxation), false);

            AddJournalsToYearEndProcessingList(JournalListForYearEndTransfers, AccountList, DestinationAccount, nPeriodID, sBatchRef, TransDate, bDraft);

            AccountList.Clear();
            AccountList.Populate(this.ConnectionBroker, Functions.GetNominalGroupLetter(NominalGroupIndex.ExpensesIncome), Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.DeferredTaxation), false);

            AddJournalsToYearEndProcessingList(JournalListForYearEndTransfers, AccountList, DestinationAccount, nPeriodID, sBatchRef, TransDate, bDraft);

            AccountList.Clear();
            AccountList.Populate(this.ConnectionBroker, Functions.GetNominalGroupLetter(NominalGroupIndex.ExpensesIncome), Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.FinalDividend), false);

            AddJournalsToYearEndProcessingList(JournalListForYearEndTransfers, AccountList, DestinationAccount, nPeriodID, sBatchRef, TransDate, bDraft);

            // The chart keeps its income, expense detail and overheads in groups of their own, which no
            // block above names; each of their sub-groups is closed the same way.
            foreach (NominalGroupIndex group in new NominalGroupIndex[] { NominalGroupIndex.INCOME, NominalGroupIndex.EXPENSE_DETAIL, NominalGroupIndex.EXPENSE_OVERHEAD })
            {
                // A fresh sub-group list is loaded for each group. Every sub-group stored for that
                // group is closed, so sub-groups added to the data later are picked up without any
                // code change.
                cNominalSubGroupsList subGroups = new cNominalSubGroupsList();
                subGroups.Populate(this.ConnectionBroker, Functions.GetNominalGroupLetter(group));
                foreach (cNominalSubGroups subGroup in subGroups)
                {
                    AccountList.Clear();
                    // Here the sub-group letter comes straight from the loaded record, not from
                    // Functions.GetNominalSubGroupLetter as in the fixed blocks.
                    AccountList.Populate(this.ConnectionBroker, Functions.GetNominalGroupLetter(group), subGroup.SubGroup, false);
                    AddJournalsToYearEndProcessingList(JournalListForYearEndTransfers, AccountList, DestinationAccount, nPeriodID, sBatchRef, TransDate, bDraft);
                }
            }

            // The partners' and proprietor's capital sub-groups are closed last, after all income
            // and expense groups.
            AccountList.Clear();
            AccountList.Populate(this.ConnectionBroker, Functions.GetNominalGroupLetter(NominalGroupIndex.PartnersCapitalAc), Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.ShareOfOperatingProfits), false);

            AddJournalsToYearEndProcessingList(JournalListForYearEndTransfers, AccountList, DestinationAccount, nPeriodID, sBatchRef, TransDate, bDraft);

            AccountList.Clear();
            AccountList.Populate(this.ConnectionBroker, Functions.GetNominalGroupLetter(NominalGroupIndex.PropriatorsCapitalAc), Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.DrawingsOffice), false);

            AddJournalsToYearEndProcessingList(JournalListForYearEndTransfers, AccountList, DestinationAccount, nPeriodID, sBatchRef, TransDate, bDraft);

            AccountList.Clear();
            AccountList.Populate(this.ConnectionBroker, Functions.GetNominalGroupLetter(NominalGroupIndex.PartnersCapitalAc), Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.PartnershipTaxation), false);

            AddJournalsToYearEndProcessingList(JournalListForYearEndTransfers, AccountList, DestinationAccount, nPeriodID, sBatchRef, TransDate, bDraft);

            AccountList.Clear();
            AccountList.Populate(this.ConnectionBroker, Functions.GetNominalGroupLetter(NominalGroupIndex.PartnersCapitalAc), Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.DrawingsPartnerOne), false);

            AddJournalsToYearEndProcessingList(JournalListForYearEndTransfers, AccountList, DestinationAccount, nPeriodID, sBatchRef, TransDate, bDraft);

            AccountList.Clear();
            AccountList.Populate(this.ConnectionBroker, Functions.GetNominalGroupLetter(NominalGroupIndex.PartnersCapitalAc), Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.DrawingsPartnerTwo), false);

            AddJournalsToYearEndProcessingList(JournalListForYearEndTransfers, AccountList, DestinationAccount, nPeriodID, sBatchRef, TransDate, bDraft);

            AccountList.Clear();
            AccountList.Populate(this.ConnectionBroker, Functions.GetNominalGroupLetter(NominalGroupIndex.PartnersCapitalAc), Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.DrawingsPartnerThree), false);

            AddJournalsToYearEndProcessingList(JournalListForYearEndTransfers, AccountList, DestinationAccount, nPeriodID, sBatchRef, TransDate, bDraft);

            // The list is returned as built. Sub-groups whose accounts all had zero balances add
            // no lines, so the list can be empty.
            return JournalListForYearEndTransfers;
        }



        /// Generate Fixed Asset Entries
        public BRAROZO.SME.Ledger.cJournalList GenerateFixedAssetJournals(int PeriodID, string sBatchRef, bool bDraft)
        {
            // For each fixed asset cost account, moves the balances of the disposals and additions
            // accounts that share its NominalSet. It also does the same for each depreciation
            // account and its depreciation-disposals partner. Balances are read for the whole
            // period year through objPeriod.PeriodYearID, and every line is dated at the period
            // end.
            cPeriod objPeriod = new cPeriod(ConnectionBroker);
            objPeriod.GetPeriod(PeriodID);
            DateTime TransDate = objPeriod.PeriodEndDate;

            cJournalList JournalListForFAssetTransfers = new cJournalList();
            cNominalList testArrayList = new cNominalList();
            cNominalAccountBalance accBal1, accBal2, FAccBal;
            cJournalItem JournalItem1, JournalItem2;

            // Every account read by this method lives in the fixed asset group. Sub-groups tell
            // cost, additions, disposals and depreciation apart, and NominalSet links the accounts
            // that belong to the same asset class.
            string FAGroup = Functions.GetNominalGroupLetter(NominalGroupIndex.FixedAsset);

            // FIXED
            testArrayList.Populate(ConnectionBroker, FAGroup, Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.FixedAssetsCost), false);

            foreach (cNominalAccount nominalAccount in testArrayList)
            {
                // accBal1 and accBal2 select their account by group, sub-group and the cost
                // account's NominalSet, not by account ID. This only works if each set has a
                // matching disposals account and additions account.
                accBal1 = new cNominalAccountBalance(ConnectionBroker, FAGroup, Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.FixedAssetsDisposals), nominalAccount.NominalSet, objPeriod.PeriodYearID, false, false);
                accBal2 = new cNominalAccountBalance(ConnectionBroker, FAGroup, Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.FixedAssetsAdditions), nominalAccount.NominalSet, objPeriod.PeriodYearID, false, false);

                // Each pair posts +balance to the disposals account and -balance to the cost
                // account. Example: a disposals balance of 1,200 gives +1,200 on the disposals
                // account and -1,200 on cost. Each line's user reference names the account on the
                // other side of the pair.
                JournalItem1 = CreateJournalItem(accBal1.AccountID, accBal1.AnalysisCode, accBal1.NomBalance, "APA", sBatchRef, "APA - " + nominalAccount.AnalysisCode, 1, "GBP", TransactionType.eLedger, TransDate, PeriodID);
                JournalItem2 = CreateJournalItem(nominalAccount.AccountID, nominalAccount.AnalysisCode, -accBal1.NomBalance, "APA", sBatchRef, "APA - " + accBal1.AnalysisCode, 1, "GBP", TransactionType.eLedger, TransDate, PeriodID);

                JournalListForFAssetTransfers.Add(JournalItem1);
                JournalListForFAssetTransfers.Add(JournalItem2);

                // The additions pair follows the same pattern. Unlike
                // AddJournalsToYearEndProcessingList, these pairs are added even when the balance
                // is zero.
                JournalItem1 = CreateJournalItem(accBal2.AccountID, accBal2.AnalysisCode, accBal2.NomBalance, "APA", sBatchRef, "APA - " + nominalAccount.AnalysisCode, 1, "GBP", TransactionType.eLedger, TransDate, PeriodID);
                JournalItem2 = CreateJournalItem(nominalAccount.AccountID, nominalAccount.AnalysisCode, -accBal2.NomBalance, "APA", sBatchRef, "APA - " + accBal2.AnalysisCode, 1, "GBP", TransactionType.eLedger, TransDate, PeriodID);

                JournalListForFAssetTransfers.Add(JournalItem1);
                JournalListForFAssetTransfers.Add(JournalItem2);
            }

            // DEPECIATED
            testArrayList.Populate(ConnectionBroker, FAGroup, Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.FixedAssetsDepreciation), false);

            // Depreciation accounts are paired with the depreciation-disposals account in the same
            // NominalSet. Depreciation-disposals takes +balance and the depreciation account takes
            // -balance.
            foreach (cNominalAccount nominalAccount in testArrayList)
            {
                FAccBal = new cNominalAccountBalance(ConnectionBroker, FAGroup, Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.FixedAssetsDepreciationDisposals), nominalAccount.NominalSet, objPeriod.PeriodYearID, false, false);

                JournalItem1 = CreateJournalItem(FAccBal.AccountID, FAccBal.AnalysisCode, FAccBal.NomBalance, "APA", sBatchRef, "APA - " + nominalAccount.AnalysisCode, 1, "GBP", TransactionType.eLedger, TransDate, PeriodID);
                JournalItem2 = CreateJournalItem(nominalAccount.AccountID, nominalAccount.AnalysisCode, -FAccBal.NomBalance, "APA", sBatchRef, "APA - " + FAccBal.AnalysisCode, 1, "GBP", TransactionType.eLedger, TransDate, PeriodID);

                JournalListForFAssetTransfers.Add(JournalItem1);
                JournalListForFAssetTransfers.Add(JournalItem2);
            }

            // The list holds four lines per cost account plus two lines per depreciation account,
            // in that order.
            return JournalListForFAssetTransfers;
        }

        /// Generate Goodwill Entries
        public BRAROZO.SME.Ledger.cJournalList GenerateGoodwillJournals(int PeriodID, string sBatchRef, bool bDraft)
        {
            // Moves the balances of goodwill closing-balance accounts and current-year impairment
            // accounts into the GoodwillAtCost control account. The pairs are dated at the period
            // end.
            cPeriod objPeriod = new cPeriod(ConnectionBroker);
            objPeriod.GetPeriod(PeriodID);
            DateTime TransDate = objPeriod.PeriodEndDate;

            cJournalList JournalListForGoodwillTransfers = new cJournalList();
            cNominalList testArrayList = new cNominalList();
            cNominalAccountBalance accBal;
            cJournalItem JournalItem1, JournalItem2;
            // The destination comes straight from ControlAccounts, not from a lookup by ID as in
            // the year-end close.
            cNominalAccount DestinationAccount = this.ControlAccounts.GoodwillAtCost;

            string GWGroup = Functions.GetNominalGroupLetter(NominalGroupIndex.Goodwill);

            // Closing-balance accounts are processed first, then impairment accounts, and each
            // group's pairs are added in that order.
            testArrayList.Populate(ConnectionBroker, GWGroup, Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.ClosingBalance), false);

            foreach (cNominalAccount nominalAccount in testArrayList)
            {
                // The balance is read by account ID for the period year. bDraft is passed through
                // here, unlike in the fixed asset method.
                accBal = new cNominalAccountBalance(ConnectionBroker, objPeriod.PeriodYearID, nominalAccount.AccountID, bDraft, false);

                // The signs are the reverse of the year-end helper. The source account takes
                // +balance and GoodwillAtCost takes -balance. Example: a balance of 500 gives +500
                // on the source account and -500 on GoodwillAtCost. Zero balances still produce a
                // pair.
                JournalItem1 = CreateJournalItem(nominalAccount.AccountID, nominalAccount.AnalysisCode, accBal.NomBalance, "APA", sBatchRef, "APA - " + DestinationAccount.AnalysisCode, 1, "GBP", TransactionType.eLedger, TransDate, PeriodID);
                JournalItem2 = CreateJournalItem(DestinationAccount.AccountID, DestinationAccount.AnalysisCode, -accBal.NomBalance, "APA", sBatchRef, "APA - " + nominalAccount.AnalysisCode, 1, "GBP", TransactionType.eLedger, TransDate, PeriodID);

                JournalListForGoodwillTransfers.Add(JournalItem1);
                JournalListForGoodwillTransfers.Add(JournalItem2);
            }

            // Impairment accounts for the financial year are moved into the same GoodwillAtCost
            // destination, using the same sign rule.
            testArrayList.Populate(ConnectionBroker, GWGroup, Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.ImpairmentFY), false);

            foreach (cNominalAccount nominalAccount in testArrayList)
            {
                accBal = new cNominalAccountBalance(ConnectionBroker, objPeriod.PeriodYearID, nominalAccount.AccountID, bDraft, false);

                JournalItem1 = CreateJournalItem(nominalAccount.AccountID, nominalAccount.AnalysisCode, accBal.NomBalance, "APA", sBatchRef, "APA - " + DestinationAccount.AnalysisCode, 1, "GBP", TransactionType.eLedger, TransDate, PeriodID);
                JournalItem2 = CreateJournalItem(DestinationAccount.AccountID, DestinationAccount.AnalysisCode, -accBal.NomBalance, "APA", sBatchRef, "APA - " + nominalAccount.AnalysisCode, 1, "GBP", TransactionType.eLedger, TransDate, PeriodID);

                JournalListForGoodwillTransfers.Add(JournalItem1);
                JournalListForGoodwillTransfers.Add(JournalItem2);
            }

            // Returns two lines for each account found in the two sub-groups.
            return JournalListForGoodwillTransfers;
        }

		/// <summary>
		/// Copies the nominal ledger table into the draft ledger table through
		/// TableOperations.CopyTable. How existing draft rows are treated depends on CopyTable.
		/// </summary>
		public void CreateDraftNominalLedgerTable()
		{
			TableOperations.CopyTable(ConnectionBroker, "tblNominalLedger", "tblDraftLedger");
		}

		/// <summary>
		/// Copies the VAT transactions table into the VAT draft table in the same way.
		/// </summary>
		public void CreateDraftVATTable()
		{
			TableOperations.CopyTable(ConnectionBroker, "tblVATTrans", "tblVATDraft");
		}
		
		/// <summary>
		/// For each account in AccountList with a non-zero balance, appends two nominal journal
		/// lines to JournalList. One line reverses the account's balance. The other posts the same
		/// amount to DestinationAccount. The pair always sums to zero, and accounts with a zero
		/// balance add nothing.
		/// </summary>
		private void AddJournalsToYearEndProcessingList(cJournalList JournalList, cNominalList AccountList, cNominalAccount DestinationAccount, int nPeriodID, string sBatchRef, DateTime TransDate,bool bDraft)
		{
			BRAROZO.SME.Codes.cNominalAccountBalance AccountBalance;
			cJournalItem JournalItem1;
			cJournalItem JournalItem2;

			foreach(cNominalAccount nominalAccount in AccountList)
			{
				//fill items
				JournalItem1 = new cJournalItem(this.ConnectionBroker);
				JournalItem2 = new cJournalItem(this.ConnectionBroker);
				
				// The balance is read by account ID, and bDraft decides which balance is used.
				AccountBalance = new cNominalAccountBalance(this.ConnectionBroker, nominalAccount.AccountID, bDraft);

				// The zero check keeps empty accounts out of the batch. The two cJournalItem
				// objects made above are simply dropped in that case.
				if (AccountBalance.NomBalance != 0)
				{
                    #region Setup journalItem2
                    JournalItem2.NominalAccount.AccountID = AccountBalance.AccountID;
					JournalItem2.NominalAccount.AnalysisCode = AccountBalance.AnalysisCode;
					// Example: a balance of 250 gives -250 on this account and +250 on the
					// destination. A balance of -80 gives +80 and -80.
					JournalItem2.BaseAmount = -AccountBalance.NomBalance;
					JournalItem2.LedgerRef = "APA";
					JournalItem2.BatchRef = sBatchRef;
					JournalItem2.UserReference = "APA - " + DestinationAccount.AnalysisCode;
					JournalItem2.ConversionRate = 1;
					// The currency is looked up by code in the cached currencies. GetCurrencyCode
					// returns null if no "GBP" entry is cached.
					JournalItem2.CurrencyCode = this.GetCurrencyCode("GBP");
					JournalItem2.TransactionType = (int)TransactionType.eNJnl; 
					JournalItem2.TransDate = TransDate;
					JournalItem2.PeriodID = nPeriodID;
					#endregion
					#region Setup journalitem1
					JournalItem1.NominalAccount.AccountID = DestinationAccount.AccountID;
					JournalItem1.NominalAccount.AnalysisCode = DestinationAccount.AnalysisCode;
					// The user reference on each line names the account on the other side of the
					// pair, so either line can be traced to its partner.
					JournalItem1.BaseAmount = AccountBalance.NomBalance;
					JournalItem1.LedgerRef = "APA";
					JournalItem1.BatchRef = sBatchRef;
					JournalItem1.UserReference = "APA - " + nominalAccount.AnalysisCode;
					JournalItem1.ConversionRate = 1;
					JournalItem1.CurrencyCode = this.GetCurrencyCode("GBP");
					JournalItem1.TransactionType = (int)TransactionType.eNJnl ;
					JournalItem1.TransDate = TransDate;
					JournalItem1.PeriodID = nPeriodID;
					#endregion
					// The source-account line is added before the destination line. Callers that
					// read the list in order see the reversal first.
					JournalList.Add(JournalItem2);
					JournalList.Add(JournalItem1);
				}
			}
		}

		//sets the period type for the mentioned transaction

		private PeriodEndLedger GetPeriodType(TransactionType TransType)
		{
			PeriodEndLedger PELedger;
			// Sales-side transaction types map to the sales ledger and purchase-side types to the
			// purchase ledger. Every other type, listed or not, maps to the nominal ledger.
			// Example: eSCR gives the sales ledger, eDN gives the purchase ledger, and eLedger or
			// eNJnl gives the nominal ledger.
			switch(TransType)
			{
				case TransactionType.eSIN:
					PELedger = PeriodEndLedger.eSalesLedger;
					break;
				case TransactionType.eSCR:
					PELedger = PeriodEndLedger.eSalesLedger;
					break;
				case TransactionType.eSCN:
					PELedger = PeriodEndLedger.eSalesLedger;
					break;
				case TransactionType.eOPBS:
					PELedger = PeriodEndLedger.eSalesLedger;
					break;
				case TransactionType.eSJnl:
					PELedger = PeriodEndLedger.eSalesLedger;
					break;
				case TransactionType.eBR :
					PELedger = PeriodEndLedger.eSalesLedger;
					break;
				case TransactionType.ePIN:
					PELedger = PeriodEndLedger.ePurchaseLedger;
					break;
				case TransactionType.eDN:
					PELedger = PeriodEndLedger.ePurchaseLedger;
					break;
				case TransactionType.eOPBP:
					PELedger = PeriodEndLedger.ePurchaseLedger;
					break;
				case TransactionType.ePJnl:
					PELedger = PeriodEndLedger.ePurchaseLedger;
					break;
				case TransactionType.eNJnl:
					PELedger = PeriodEndLedger.eNominalLedger;
					break;
				case TransactionType.eNOMINALFX:
					PELedger = PeriodEndLedger.eNominalLedger;
					break;
				case TransactionType.ePC:
					PELedger = PeriodEndLedger.eNominalLedger;
					break;
				case TransactionType.ePA:
					PELedger = PeriodEndLedger.eNominalLedger;
					break;
				case TransactionType.ePP:
					PELedger = PeriodEndLedger.eNominalLedger;
					break;
				case TransactionType.ePR  :
					PELedger = PeriodEndLedger.eNominalLedger;
					break;
				case TransactionType.ePW  :
					PELedger = PeriodEndLedger.eNominalLedger;
					break;
				case TransactionType.eCR  :
					PELedger = PeriodEndLedger.eNominalLedger;
					break;
				case TransactionType.eCP:
					PELedger = PeriodEndLedger.eNominalLedger;
					break;
				case TransactionType.eDD:
					PELedger = PeriodEndLedger.eNominalLedger;
					break;
				case TransactionType.eLedger:
					PELedger = PeriodEndLedger.eNominalLedger;
					break;
				// The default gives the same result as the explicit nominal cases. Any type not
				// listed above is treated as nominal.
				default:
					PELedger = PeriodEndLedger.eNominalLedger;
					break;
			}
			return PELedger;
		}

		/// <summary>
		/// Gives a period ID to each nominal ledger item, sales invoice and purchase invoice that
		/// has none. The period is found from the record's transaction date and the ledger it
		/// belongs to, and each change is saved one record at a time. One cPeriod object is shared
		/// across all three loops.
		/// </summary>
		public void SetPeriodsOnNewYearsTrans()
		{
			//nominal ledger

			cLedger objLedger = new cLedger();
			// The ledger is loaded with the "NOPERIODID" filter. The loop still checks PeriodID ==
			// 0 and skips any item that already has a period.
			objLedger.Populate(this.ConnectionBroker, "NOPERIODID");

			PeriodEndLedger PELedger;
			TransactionType Ttype;
			string longDateText;
			DateTime dateOnly;
			cPeriod Period = new cPeriod(this.ConnectionBroker);

			foreach(cLedgerItem li in (ArrayList)objLedger)
			{
				// Only records with PeriodID 0 are touched, so running this method again leaves
				// records that already have a period unchanged.
				if(li.PeriodID == 0)
				{
					Ttype = (TransactionType)li.TransactionType;
					PELedger = GetPeriodType(Ttype);
					// Converting the date to a long date string and back drops the time of day.
					// Example: a transaction at 14:30 becomes midnight of the same day. Both steps
					// use the current culture.
					longDateText = li.TransDate.ToLongDateString();
					dateOnly = Convert.ToDateTime(longDateText);
					// The code reads Period.PeriodId straight after this call, so SetPeriodID must
					// fill the shared Period object before the item takes its ID.
					this.SetPeriodID(dateOnly, Period, PELedger, false);
					li.PeriodID = Period.PeriodId;
					li.Save();
				}
			}

			//sales ledger

			cSalesInvoiceList salesInvList = new cSalesInvoiceList();
			// Sales invoices always use the sales ledger's periods, whatever their transaction
			// type.
			salesInvList.Populate(this.ConnectionBroker, true);
			foreach(cSalesInvoice salesInv in (ArrayList)salesInvList)
			{
				// The same zero check and time-stripping apply to sales invoices. Each invoice is
				// saved as soon as its period is set.
				if(salesInv.PeriodID == 0)
				{
					longDateText = salesInv.TransDate.ToLongDateString();
					dateOnly = Convert.ToDateTime(longDateText);
					SetPeriodID(dateOnly, Period, PeriodEndLedger.eSalesLedger, false);
					salesInv.PeriodID = Period.PeriodId;
					salesInv.Save();
				}
			}

			//purchase ledger

			cPurchaseInvoiceList purchInvList = new cPurchaseInvoiceList();
			// Purchase invoices always use the purchase ledger's periods, following the same steps
			// as sales invoices.
			purchInvList.Populate(this.ConnectionBroker, true);
			foreach(cPurchaseInvoice purchInv in (ArrayList)purchInvList)
			{
				if(purchInv.PeriodID == 0)
				{
					longDateText = purchInv.TransDate.ToLongDateString();
					dateOnly = Convert.ToDateTime(longDateText);
					SetPeriodID(dateOnly, Period, PeriodEndLedger.ePurchaseLedger, false);
					purchInv.PeriodID = Period.PeriodId;
					purchInv.Save();
				}
			}

		}

		#region lookup codes

		/// <summary>
		/// Finds a stock unit by exact numeric code. The first match in the cached list wins, and
		/// the method returns null when none matches.
		/// </summary>
		public cStockUnit GetStockUnit(int UnitCode)
		{
			for(var i = 0; i < this.objLookupCodes.StockUnits.Count; i++)
			{
					if(( ((cStockUnit)this.objLookupCodes.StockUnits[i]).Code == UnitCode))
					{
						return ((cStockUnit)this.objLookupCodes.StockUnits[i]);
					}
			}
			return null;
		}

		/// <summary>
		/// Matches on the unit description, ignoring case and surrounding spaces. Example: " box "
		/// matches "BOX". A null UnitDesc throws when Trim is called on it.
		/// </summary>
		public cStockUnit GetStockUnit(string UnitDesc)
		{
			for(var i = 0; i < this.objLookupCodes.StockUnits.Count; i++)
			{
				// Each comparison trims and upper-cases both sides again, so one lookup costs one
				// pass over the whole cached list.
				if(( ((cStockUnit)this.objLookupCodes.StockUnits[i]).Unit.Trim().ToUpper() == UnitDesc.Trim().ToUpper() ))
				{
					return ((cStockUnit)this.objLookupCodes.StockUnits[i]);
				}
			}
			return null;
		}

		/// <summary>
		/// Finds a stock category by code, ignoring case and surrounding spaces. Returns null if no
		/// category matches.
		/// </summary>
		public cStockCategory GetStockCategory(string CategoryCode)
		{
			for(var i = 0; i < this.objLookupCodes.StockCategories.Count; i++)
			{
				if(( ((cStockCategory)this.objLookupCodes.StockCategories[i]).Code.Trim().ToUpper() == CategoryCode.Trim().ToUpper() ))
				{
					return ((cStockCategory)this.objLookupCodes.StockCategories[i]);
				}
			}
			return null;
		}

		/// <summary>
		/// Finds a currency by code, ignoring case and surrounding spaces. Example: " gbp " matches
		/// "GBP". AddJournalsToYearEndProcessingList calls this twice for each journal pair.
		/// </summary>
		public cCurrencyCode GetCurrencyCode(string CurrencyCode)
		{
			for(var i = 0; i < this.objLookupCodes.Currencies.Count; i++)
			{
				if(( ((cCurrencyCode)this.objLookupCodes.Currencies[i]).CurrencyCode.Trim().ToUpper() == CurrencyCode.Trim().ToUpper() ))
				{
					return ((cCurrencyCode)this.objLookupCodes.Currencies[i]);
				}
			}
			return null;
		}

		/// <summary>
		/// Finds a nominal account by ID in the cached nominal codes.
		/// GenerateNominalYearEndJournals uses this to find its destination account.
		/// </summary>
		public cNominalAccount GetNominalAccount(int NominalID)
		{
			for(var i = 0; i < this.objLookupCodes.NominalCodes.Count; i++)
			{
				if(( ((cNominalAccount)this.objLookupCodes.NominalCodes[i]).AccountID == NominalID ))
				{
					return ((cNominalAccount)this.objLookupCodes.NominalCodes[i]);
				}
			}
			return null;
		}

		/// <summary>
		/// Finds a nominal account by analysis code, ignoring case and surrounding spaces. If codes
		/// are duplicated, the first one in cached order is returned.
		/// </summary>
		public cNominalAccount GetNominalAccount(string NominalCode)
		{
			for(var i = 0; i < this.objLookupCodes.NominalCodes.Count; i++)
			{
				if(( ((cNominalAccount)this.objLookupCodes.NominalCodes[i]).AnalysisCode.Trim().ToUpper() == NominalCode.Trim().ToUpper() ))
				{
					return ((cNominalAccount)this.objLookupCodes.NominalCodes[i]);
				}
			}
			return null;
		}

		/// <summary>
		/// Returns the first cached account that matches all three of group, sub-group and
		/// NominalSet. Group and sub-group letters are compared ignoring case and spaces, and the
		/// set must match exactly.
		/// </summary>
		public cNominalAccount GetNominalAccount(string sGroup, string sSubGroup, int nNominalSet)
		{
			for (var i = 0; i < this.objLookupCodes.NominalCodes.Count; i++)
			{
				if (((cNominalAccount)this.objLookupCodes.NominalCodes[i]).Group.Trim().ToUpper() == sGroup.Trim().ToUpper()
					&& ((cNominalAccount)this.objLookupCodes.NominalCodes[i]).SubGroup.Trim().ToUpper() == sSubGroup.Trim().ToUpper()
					&& ((cNominalAccount)this.objLookupCodes.NominalCodes[i]).NominalSet == nNominalSet
					)
				{
					return ((cNominalAccount)this.objLookupCodes.NominalCodes[i]);
				}
			}
			return null;
		}


    /// <summary>
    /// Finds a category code by code, ignoring case and surrounding spaces. Returns null when none
    /// matches.
    /// </summary>
    public cCategoryCode GetCategoryCode(string CategoryCode)
		{
			for(var i = 0; i < this.objLookupCodes.Categories.Count; i++)
			{
				if(( ((cCategoryCode)this.objLookupCodes.Categories[i]).Code.Trim().ToUpper()  == CategoryCode.Trim().ToUpper() ))
				{
					return ((cCategoryCode)this.objLookupCodes.Categories[i]);
				}
			}
			return null;
		}

		/// <summary>
		/// Finds an EC code by code, ignoring case and surrounding spaces. Returns null when none
		/// matches.
		/// </summary>
		public cECCode GetEuroCode(string EuroCode)
		{
			for(var i = 0; i < this.objLookupCodes.ECCodes.Count; i++)
			{
				if(( ((cECCode)this.objLookupCodes.ECCodes[i]).Code.Trim().ToUpper() == EuroCode.Trim().ToUpper() ))
				{
					return ((cECCode)this.objLookupCodes.ECCodes[i]);
				}
			}
			return null;
		}

		//This overloaded method calls the string GetVatCode method
		public cVATCode GetVatCode(int VatCode)
		{
			// The number is turned into its plain decimal string before the search. Example: 1
			// searches for "1", so a code stored as "01" does not match.
			return GetVatCode(VatCode.ToString());
		}

		public cVATCode GetVatCode(string VatCode)
		{
			// An empty code returns null without scanning. A null code throws when its Length is
			// read.
			if (VatCode.Length > 0)
			{
				for (var i = 0; i < this.objLookupCodes.VatCodes.Count; i++)
				{
					if(( ((cVATCode)objLookupCodes.VatCodes[i]).Code.Trim().ToUpper() == VatCode.Trim().ToUpper() ))
					{
						return ((cVATCode)this.objLookupCodes.VatCodes[i]);
					}
				}
			}
			return null;
		}

		/// <summary>
		/// Finds a bin by numeric ID. Returns null when no cached bin has that ID.
		/// </summary>
		public cBin GetBin(int BinID)
		{
			for(var i = 0; i < this.objLookupCodes.Bins.Count; i++)
			{
				if(( ((cBin)this.objLookupCodes.Bins[i]).BinID == BinID ))
				{
					return ((cBin)this.objLookupCodes.Bins[i]);
				}
			}
			return null;
		}

		/// <summary>
		/// Finds a bin by its description, ignoring case and surrounding spaces. If two bins share
		/// a description, the first cached one is returned.
		/// </summary>
		public cBin GetBin(string BinName)
		{
			for(var i = 0; i < this.objLookupCodes.Bins.Count; i++)
			{
				if(( ((cBin)this.objLookupCodes.Bins[i]).Description.Trim().ToUpper() == BinName.Trim().ToUpper() ))
				{
					return ((cBin)this.objLookupCodes.Bins[i]);
				}
			}
			return null;
		}

		/// <summary>
		/// Finds a warehouse by numeric ID in the cached warehouses. Returns null when none
		/// matches.
		/// </summary>
		public cWarehouse GetWarehouse(int WarehouseID)
		{
			for(var i = 0; i < this.objLookupCodes.Warehouses.Count; i++)
			{
				if(( ((cWarehouse)this.objLookupCodes.Warehouses[i]).WarehouseID == WarehouseID ))
				{
					return ((cWarehouse)this.objLookupCodes.Warehouses[i]);
				}
			}
			return null;
		}

		#endregion 
	}
}
