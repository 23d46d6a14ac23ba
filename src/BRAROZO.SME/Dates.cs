using System;

namespace BRAROZO.SME
{
	/// <summary>
	/// Date helper of the codes, the contacts, the business logic and the audit trail grid (each creates one as Dates).
	/// </summary>
	public class Dates
	{
		/// <summary>
		/// The date that stands for "no date set": 1 January 1899, the value the counters reset
		/// ReviewDate to and the contacts keep as LastInvoiceDate when never invoiced.
		/// </summary>
		public DateTime NoDateSet
		{
			get { return new DateTime(1899, 1, 1); }
		}
	}
}
