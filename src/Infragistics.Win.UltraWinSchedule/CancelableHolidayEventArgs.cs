using System.ComponentModel;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// Event arguments for Cancel-able before UltraCalendarData events.
	/// This will raise the events that will be responded to by UltraCalendarInfo before the
	/// events are raised back on the UltraCalendarData object.
	/// </summary>
	public class CancelableHolidayEventArgs : CancelEventArgs
	{
		#region Private Members
		
		/// <summary>
		/// The holiday is paired with the Cancel flag inherited from CancelEventArgs.
		/// </summary>
		private Holiday holiday = null;
	
		#endregion Private Members

		#region Constructor
		
		/// <summary>
		/// Constructor.
		/// <param name="holiday">The holiday that is associated with this event.</param>
		/// </summary>
		public CancelableHolidayEventArgs( Holiday holiday )
		{
			// Stored without a null check, so handlers should not assume Holiday is non-null.
			this.holiday = holiday;
		}
		
		#endregion Constructor

		#region Public Properties

		/// <summary>
		/// The holiday described by this event.
		/// </summary>
		public Holiday Holiday
		{ 
			get
			{
				// This is the same instance passed to the constructor, so handler changes act on
				// that object.
				return this.holiday;
			}
		}

		#endregion Public Properties
	}
}
