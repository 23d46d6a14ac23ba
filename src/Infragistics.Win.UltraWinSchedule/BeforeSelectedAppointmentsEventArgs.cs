using System.ComponentModel;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// Event arguments used before the SelectedAppointments collection changes.
	/// </summary>
	public class BeforeSelectedAppointmentsEventArgs : CancelEventArgs
	{
		#region Private Members
		
		/// <summary>
		/// Inherits Cancel; setting it to true in a handler rejects the proposed appointment
		/// selection.
		/// </summary>
		private SelectedAppointmentsCollection newSelectedAppointments = null;
		
		#endregion Private Members
		#region Constructor
		
		/// <summary>
		/// Initializes a new instance of the BeforeSelectedAppointmentsEventArgs class.
		/// </summary>
		/// <param name="newSelectedAppointments">The appointments collection which will be changed</param>
		public BeforeSelectedAppointmentsEventArgs( SelectedAppointmentsCollection newSelectedAppointments )
		{
			// Holds the proposed collection; the constructor does not check it for null.
			this.newSelectedAppointments = newSelectedAppointments;
		}
		#endregion Constructor
		
		#region Properties
		
		/// <summary>
		/// Returns the SelectedAppointments collection which will be changed.
		/// </summary>
		public SelectedAppointmentsCollection NewSelectedAppointments
		{
			// The setter is absent, so handlers may inspect the proposed appointments but cannot
			// replace the collection object.
			get { return this.newSelectedAppointments; }
		}
		
		#endregion Properties
	}
}
