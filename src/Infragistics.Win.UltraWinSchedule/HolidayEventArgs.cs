using System;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// Event arguments for Notification non-cancelable holiday events.
	/// </summary>
	public class HolidayEventArgs : EventArgs
	{
		#region Private Members
		
		private Holiday holiday = null;

		#endregion Private Members

		/// <summary>
		/// Constructor.
		/// <param name="holiday">The holiday for this event.</param>
		/// </summary>
		public HolidayEventArgs( Holiday holiday )
		{
			// Stored without a null check, so handlers should not assume Holiday is non-null.
			this.holiday = holiday;
		}

		#region Public Properties

		/// <summary>
		/// The holiday described by this event.
		/// </summary>
		public Holiday Holiday
		{ 
			get
			{
				// This is the same instance passed in, not a copy.
				return this.holiday;
			}
		}

		#endregion Public Properties
	}
}
