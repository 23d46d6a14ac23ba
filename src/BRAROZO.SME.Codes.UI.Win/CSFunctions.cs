using System;

namespace BRAROZO.SME
{
	/// <summary>
	/// Checks on entered text shared by the C# and VB screens (VATCombo, TradingInvoice).
	/// </summary>
	public class CSFunctions
	{
		/// <summary>
		/// True when the text is a whole number that fits an Int32, so Convert.ToInt32 will take
		/// it.
		/// </summary>
		public bool IsInteger(string text)
		{
			int value;
			return int.TryParse(text, out value);
		}
	}
}
