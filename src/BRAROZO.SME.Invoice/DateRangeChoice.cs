namespace BRAROZO.SME.Invoice
{
	/// <summary>
	/// DateRangeChoice enumeration
	/// </summary>
	public enum DateRangeChoice
	{
		/// <summary>
		/// The default value zero is All, so an unset choice means no filtering.
		/// </summary>
		All, CurrentPeriod, DateRange, PeriodRange
	}
}
