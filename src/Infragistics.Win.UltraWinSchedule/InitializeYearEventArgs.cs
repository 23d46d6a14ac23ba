using System;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// Event arguments used after a Year initialization.
	/// </summary>
	public class InitializeYearEventArgs : EventArgs
	{
		#region Private Members
		
		private Year year;
		
		#endregion Private Members
		
		#region Constructor
		
		/// <summary>
		/// Initializes a new instance of the InitializeYearEventArgs class.
		/// </summary>
		/// <param name="year">The year which is initialized</param>
		public InitializeYearEventArgs( Year year )
		{
			// Stored without a null check, so handlers should not assume Year is non-null.
			this.year = year;
		}
		
		#endregion Constructor
		
		#region Properties
		
		/// <summary>
		/// Returns the year which is initialized.
		/// </summary>
		public Year Year
		{
			// Read-only: handlers can inspect the year but cannot replace it.
			get { return this.year; }
		}
		
		#endregion Properties
	}
}
