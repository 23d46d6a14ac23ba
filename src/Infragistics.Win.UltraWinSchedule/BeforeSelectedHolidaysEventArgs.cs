using System.ComponentModel;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// Event arguments used before the SelectedHolidays collection changes.
	/// </summary>
	public class BeforeSelectedHolidaysEventArgs : CancelEventArgs
	{
		#region Private Members
		
		/// <summary>
		/// Inherits Cancel; setting it to true in a handler rejects the proposed holiday selection.
		/// </summary>
		private SelectedHolidaysCollection newSelectedHolidays = null;
		
		#endregion Private Members
		#region Constructor
		
		/// <summary>
		/// Initializes a new instance of the BeforeSelectedHolidaysEventArgs class.
		/// </summary>
		/// <param name="newSelectedHolidays">The holidays collection which will be changed</param>
		public BeforeSelectedHolidaysEventArgs( SelectedHolidaysCollection newSelectedHolidays )
		{
			// Holds the proposed collection; the constructor does not check it for null.
			this.newSelectedHolidays = newSelectedHolidays;
		}
		#endregion Constructor
		
		#region Properties
		
		/// <summary>
		/// Returns the SelectedHolidays collection which will be changed.
		/// </summary>
		public SelectedHolidaysCollection NewSelectedHolidays
		{
			// The setter is absent, so handlers may inspect the proposed holidays but cannot
			// replace the collection object.
			get { return this.newSelectedHolidays; }
		}
		
		#endregion Properties
	}
}
