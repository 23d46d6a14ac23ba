using System.ComponentModel;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// Event arguments used before the active day changes.
	/// </summary>
	public class BeforeActiveDayChangedEventArgs : CancelEventArgs
	{
		#region Private Members
		
		/// <summary>
		/// Inherits Cancel from CancelEventArgs, so a handler can veto the change by setting Cancel
		/// to true.
		/// </summary>
		private Day newDay;
		
		#endregion Private Members
		#region Constructor
		
		/// <summary>
		/// Initializes a new instance of the BeforeActiveDayChangedEventArgs class.
		/// </summary>
		/// <param name="newDay">The day which will be changed</param>
		public BeforeActiveDayChangedEventArgs( Day newDay )
		{
			// Stored without a null check; this is the day that is about to become active.
			this.newDay = newDay;
		}
		#endregion Constructor
		
		#region Properties
		
		/// <summary>
		/// Returns the day which will be changed.
		/// </summary>
		public Day Day
		{
			// Read-only, so a handler can only accept or cancel this day and cannot redirect to
			// another.
			get { return this.newDay; }
		}
		
		#endregion Properties
	}
}
