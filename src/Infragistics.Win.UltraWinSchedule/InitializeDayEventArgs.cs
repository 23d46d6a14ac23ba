using System;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// Event arguments used after a Day initialization.
	/// </summary>
	public class InitializeDayEventArgs : EventArgs
	{
		#region Private Members
		
		private Day day;
		
		#endregion Private Members
		
		#region Constructor
		
		/// <summary>
		/// Initializes a new instance of the InitializeDayEventArgs class.
		/// </summary>
		/// <param name="day">The day which is initialized</param>
		public InitializeDayEventArgs( Day day )
		{
			// Stored without a null check, so handlers should not assume Day is non-null.
			this.day = day;
		}
		
		#endregion Constructor
		
		#region Properties
		
		/// <summary>
		/// Returns the day which is initialized.
		/// </summary>
		public Day Day
		{
			// Read-only: handlers can inspect the day but cannot swap in a different one.
			get { return this.day; }
		}
		
		#endregion Properties
	}
}
