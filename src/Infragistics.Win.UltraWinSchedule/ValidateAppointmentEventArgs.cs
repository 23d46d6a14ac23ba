using System;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// Event arguments used when the appointment dialog is about to close.
	/// </summary>
	public class ValidateAppointmentEventArgs : EventArgs
	{
		#region Private Members
		
		/// <summary>
		/// Starts at the value the caller passes in; handlers may flip it to keep the dialog open.
		/// </summary>
		private bool closeDialog;
		
		private Appointment appointment;
		/// <summary>
		/// Not null-checked, unlike appointment, so it may be null.
		/// </summary>
		private Appointment originalAppointment;
		
		/// <summary>
		/// Defaults to true, so changes are saved unless a handler explicitly opts out.
		/// </summary>
		private bool saveChanges = true;
		
		#endregion Private Members

		#region Constructor
		
		/// <summary>
		/// Initializes a new instance of the ValidateAppointmentEventArgs class.
		/// </summary>
		/// <param name="appointment">A clone of the original appointment which is bound to the dialog.
		/// The dialog's data is synchronized with it. All the appointment's properties are
		/// exposed in the dialog.</param>
		/// <param name="originalAppointment">The original appointment which is bound to the dialog.</param>
		/// <param name="closeDialog">Determines whether the dialog will be closed.</param>
		/// <exception cref="T:System.ArgumentNullException">
		/// <para><paramref name="appointment"/> is a null reference (Nothing in Visual Basic).</para>
		/// </exception>
		public ValidateAppointmentEventArgs( Appointment appointment, Appointment originalAppointment, bool closeDialog )
		{
			// Only the edited clone is required to be non-null; originalAppointment may be null.
			if ( appointment == null )
				throw new ArgumentNullException();
			
			this.closeDialog = closeDialog;
			
			this.appointment = appointment;
			this.originalAppointment = originalAppointment;
		}
		
		#endregion Constructor
		
		#region Properties
		
		/// <summary>
		/// If true, all data entered in the dialog will be saved in the 'appointment' parameter and assigned to 
		/// the 'originalAppointment'.
		/// </summary>
		public bool SaveChanges
		{
			get { return this.saveChanges; }
			// Set to false to discard the edits held in the clone rather than copy them to the
			// original.
			set { this.saveChanges = value; }
		}
		
		/// <summary>
		/// If true, after the event is raised the dialog is closed. If false, the dialog will stay open after 
		/// an attempt to close it.
		/// </summary>
		public bool CloseDialog
		{
			get { return this.closeDialog; }
			// Set to false to keep the dialog open, for example after a validation failure.
			set { this.closeDialog = value; }
		}
		
		/// <summary>
		/// The original appointment which is bound to the dialog.
		/// </summary>
		public Appointment OriginalAppointment
		{
			get { return this.originalAppointment;} 
		}
		
		/// <summary>
		/// A clone of the original appointment which is bound to the dialog.
		/// The dialog's data is synchronized with it. All the appointment's properties are exposed in the dialog.
		/// </summary>
		public Appointment Appointment
		{
			// This is the clone that the dialog edits, not the bound original.
			get { return this.appointment;}
		}
		
		#endregion Properties
	}
}
