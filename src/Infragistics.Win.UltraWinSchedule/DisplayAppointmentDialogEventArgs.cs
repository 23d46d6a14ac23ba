using System;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// Event arguments for the DisplayAppointmentDialog event.
	/// </summary>
	public class DisplayAppointmentDialogEventArgs : CancelableAppointmentEventArgs
	{
		#region Private Members
		
		// This is true if the appointment exists in the datasource and false if
		// this is a new appointment.
		//
		private bool isExistingAppointment;
		
		#endregion Private Members
		
		#region Constructor
		
		/// <summary>
		/// Initializes a new instance of the DisplayAppointmentDialogEventArgs class.
		/// </summary>
		/// <param name="appointment">The appointment for which the dialog will be
		/// displayed and whose data will be used for initializing it.</param>
		/// <param name="isExistingAppointment">This is true if the appointment exists 
		/// in the datasource and false if this is a new appointment.</param>
		/// <exception cref="T:System.ArgumentNullException">
		/// <para><paramref name="appointment"/> is null.</para>
		/// </exception>
		public DisplayAppointmentDialogEventArgs( Appointment appointment, bool isExistingAppointment )
			: base( appointment )
		{
			// The base constructor has already run by this point, so the null check fires after
			// storing; either way the constructor throws and no instance results.
			if ( appointment == null )
				throw new ArgumentNullException();
			
			// The dialog relies on this flag to tell editing an existing datasource record apart
			// from creating a new one.
			this.isExistingAppointment = isExistingAppointment;
		}
		
		#endregion Constructor
		
		#region Properties
		
		/// <summary>
		/// This is true if the appointment exists in the datasource and false if this is a new appointment.
		/// </summary>
		public bool IsExistingAppointment
		{
			// Read-only, because the existing/new status is decided by the raiser.
			get { return this.isExistingAppointment; }
		}
		
		#endregion Properties
	}
}
