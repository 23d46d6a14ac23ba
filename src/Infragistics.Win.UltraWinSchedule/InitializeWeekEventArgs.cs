using System;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// Event arguments used after a Week initialization.
	/// </summary>
	public class InitializeWeekEventArgs : EventArgs
	{
		#region Private Members
		
		private Week week;
		
		#endregion Private Members
		
		#region Constructor
		
		/// <summary>
		/// Initializes a new instance of the InitializeWeekEventArgs class.
		/// </summary>
		/// <param name="week">The week which is initialized</param>
		public InitializeWeekEventArgs( Week week )
		{
			// Stored without a null check, so handlers should not assume Week is non-null.
			this.week = week;
		}
		
		#endregion Constructor
		
		#region Properties
		
		/// <summary>
		/// Returns the week which is initialized.
		/// </summary>
		public Week Week
		{
			// Read-only: handlers can inspect the week but cannot replace it.
			get { return this.week; }
		}
		
		#endregion Properties
	}
}
