using System;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// Event arguments for Notification non-cancelable appointment events.
	/// </summary>
	public class AppointmentEventArgs : EventArgs
	{
		#region Private Members
		
		private Appointment appointment = null;

		#endregion Private Members

		/// <summary>
		/// Constructor.
		/// <param name="appointment">The appointment for this event.</param>
		/// </summary>
		public AppointmentEventArgs( Appointment appointment )
		{
			// No null check here, so handlers should not assume Appointment is non-null.
			this.appointment = appointment;
		}

		#region Public Properties

		/// <summary>
		/// The Appointment described by this event.
		/// </summary>
		public Appointment Appointment
		{ 
			get
			{
				// This is the same instance passed to the constructor, so handler changes act on
				// that object.
				return this.appointment;
			}
		}

		#endregion Public Properties
	}
}
