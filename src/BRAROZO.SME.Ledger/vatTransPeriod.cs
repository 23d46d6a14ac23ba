using System;

namespace BRAROZO.SME
{
	/// <summary>
	/// The date bounds of VAT transactions. A transaction in the open VAT period carries
	/// DefaultPeriodMaxDate as its Period until the period is ended; the Min and Max parts
	/// give the range that covers all transactions.
	/// </summary>
	public class vatTransPeriod
	{
		public const int MinYear	= 1900;
		public const int MinMonth	= 1;
		public const int MinDay		= 1;
		public const int MaxYear	= 2099;
		public const int MaxMonth	= 12;
		public const int MaxDay		= 31;

		public static readonly DateTime DefaultPeriodMinDate = new DateTime(MinYear, MinMonth, MinDay);
		public static readonly DateTime DefaultPeriodMaxDate = new DateTime(MaxYear, MaxMonth, MaxDay);
	}
}
