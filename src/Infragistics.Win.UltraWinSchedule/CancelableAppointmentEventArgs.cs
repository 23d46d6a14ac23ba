using System.ComponentModel;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// Event arguments for Cancel-able before UltraCalendarData events.
	/// This will raise the events that will be responded to by UltraCalendarInfo before the
	/// events are raised back on the UltraCalendarData object.
	/// </summary>
	public class CancelableAppointmentEventArgs : CancelEventArgs
	{
		#region Private Members
		
		/// <summary>
		/// Derived classes rely on this base to carry the appointment together with the Cancel flag
		/// inherited from CancelEventArgs.
		/// </summary>
		private Appointment appointment = null;
	
		#endregion Private Members

		#region Constructor
		
		/// <summary>
		/// Constructor.
		/// <param name="appointment">The appointment that is associated with this event.</param>
		/// </summary>
		public CancelableAppointmentEventArgs( Appointment appointment )
		{
			// No null check here; DisplayAppointmentDialogEventArgs adds its own check after
			// calling this base constructor.
			this.appointment = appointment;
		}
		
		#endregion Constructor

		#region Public Properties

		/// <summary>
		/// The Appointment described by this event.
		/// </summary>
		public Appointment Appointment
		{ 
			get
			{
				return this.appointment;
			}
		}

		#endregion Public Properties
	}
}
