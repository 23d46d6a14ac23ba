using System;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// Event arguments used when the owning UltraCalendarInfo is modified. 
	/// </summary>
	public class CalendarInfoChangedEventArgs : EventArgs
	{
		#region Private Members

		private PropChangeInfo propChangeInfo;

		#endregion Private Members

		#region Constructor
		
		/// <summary>
		/// Initializes a new instance of the CalendarInfoChangedEventArgs class.
		/// </summary>
		/// <param name="propChangeInfo">Identifies the properties of the object which have been changed.</param>
		public CalendarInfoChangedEventArgs( PropChangeInfo propChangeInfo )
		{
			// The reference is stored as given, with no null check, so PropChangeInfo can return
			// null if the caller passed null.
			this.propChangeInfo = propChangeInfo;
		}

		#endregion Constructor

		#region Properties

		/// <summary>
		/// Returns the property change object for this event notification.
		/// </summary>
		public PropChangeInfo PropChangeInfo
		{
			// Handlers read the change details here; the getter hands back the same instance
			// passed in, not a copy.
			get { return this.propChangeInfo; }
		}

		#endregion Properties
	}
}
