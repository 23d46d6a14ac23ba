using System;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// Event arguments used after a Month initialization.
	/// </summary>
	public class InitializeMonthEventArgs : EventArgs
	{
		#region Private Members
		
		private Month month;
		
		#endregion Private Members
		
		#region Constructor
		
		/// <summary>
		/// Initializes a new instance of the InitializeMonthEventArgs class.
		/// </summary>
		/// <param name="month">The month which is initialized</param>
		public InitializeMonthEventArgs( Month month )
		{
			// Stored without a null check, so handlers should not assume Month is non-null.
			this.month = month;
		}
		
		#endregion Constructor
		
		#region Properties
		
		/// <summary>
		/// Returns the month which is initialized.
		/// </summary>
		public Month Month
		{
			// Read-only: handlers can inspect the month but cannot substitute another one.
			get { return this.month; }
		}
		
		#endregion Properties
	}
}
