/*
 * Names the control accounts as integer codes; each member after the first takes the previous
 * value plus one, so DiscountsGiven is 2 and Payroll is 31.
 */
namespace BRAROZO.SME.Financials.BusinessLogic
{
	public enum ControlAccountsEnum : int
	{
		/// <summary>
		/// Starting at 1 leaves 0 unnamed, so a default value matches no account.
		/// </summary>
		DiscountsReceived = 1,
		DiscountsGiven,
		GoodwillAtCost,
		GoodwillAquisition,
		GoodwillDisposal,
		DebtorsControlAccount,
		PrepaidExpenses,
		ValueAddedTax,
		CASVAT,
		CASVATContra,
		CashInHand,
		CreditorsControlAccount,
		Accruals, 
		PAYECreditor,
		DeferredIncome,
		Extraordinary_PL_Items,
		StockNormal,
		ConsumableStocks,
		WorkInProgress_TO,
		ProfitAndLossAccount,
		TradingRevenueAccount,
		Depreciation,
		LossGainOnSaleOfAsset,
		Taxation,
		DeferredTaxation,
		DebentureInterest,
		SalesDefault,
		PurchaseDefault,
		ContrasSuspense,
		CapitalReserve,
		Payroll
	}
}
