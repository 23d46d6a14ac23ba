namespace BRAROZO.SME.Financials.BusinessLogic
{
	/// <summary>
	/// The sub type the engine gives a transaction it writes itself, numbered as InvoiceSubType.
	/// </summary>
	public enum TransactionSubType : int
	{
		Normal = InvoiceSubType.Normal
	}

	/// <summary>
	/// The audit trail record types of unallocated cash, numbered as TransactionType numbers them.
	/// </summary>
	public enum AuditType : int
	{
		Receipt = TransactionType.UC_Receipt,
		PaymentUnallocatedCash = TransactionType.UC_Payment,
		PaymentUnallocatedCashUK = TransactionType.UC_Payment
	}

	/// <summary>
	/// The codes the posting methods return besides -1 (posted) and -2 (failed); 1 is the one
	/// every other posting method returns for a closed period, and the one its callers test.
	/// </summary>
	public enum Errors : int
	{
		PeriodEndLocked = 1
	}
}
