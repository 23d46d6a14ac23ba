using System;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// Event arguments used after the active day changes.
	/// </summary>
	public class AfterActiveDayChangedEventArgs : EventArgs
	{
		#region Private Members
		
		private Day newDay;
		
		#endregion Private Members
		#region Constructor
		
		/// <summary>
		/// Initializes a new instance of the AfterActiveDayChangedEventArgs class.
		/// </summary>
		/// <param name="newDay">The day which has been changed</param>
		public AfterActiveDayChangedEventArgs( Day newDay )
		{
			// Stored without a null check; this is the day that has just become active.
			this.newDay = newDay;
		}
		#endregion Constructor
		
		#region Properties
		
		/// <summary>
		/// Returns the day which has been changed.
		/// </summary>
		public Day Day
		{
			// The property is named Day although the field is newDay; both hold the day passed to
			// the constructor.
			get { return this.newDay; }
		}
		
		#endregion Properties
	}
}
