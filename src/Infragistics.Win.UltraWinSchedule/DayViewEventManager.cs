namespace Infragistics.Win.UltraWinSchedule
{
	using System;
	using System.ComponentModel;
	using System.Drawing.Design;
	using System.Windows.Forms;

	/// <summary>
	/// Manages the events for the UltraDayView.
	/// </summary>
	public class DayViewEventManager : Infragistics.Shared.EventManagerBase
	{
		#region Consts 

		/// <summary>
		/// The owning control is set once in the constructor.
		/// </summary>
		private UltraDayView dayView = null;

		#endregion

		#region Constructor

		/// <summary>
		/// Initializes a new instance of <see cref="DayViewEventManager"/>.
		/// </summary>
        /// <param name="owningControl">The owning <see cref="UltraDayView"/>.</param>
		public DayViewEventManager( UltraDayView owningControl ) : base( Enum.GetValues( typeof( DayViewEventIds ) ).Length )
		{
			this.dayView = owningControl;
		}

		#endregion
		
		#region Properties

		#region DayView

		/// <summary>
		/// <see cref="UltraDayView"/> to which this <see cref="DayViewEventManager"/> belongs.
		/// </summary>
		[Browsable(false)]
		public UltraDayView DayView
 		{
			get
			{
				return this.dayView;
			}
		}
		#endregion

		#endregion		

		#region Methods

        #region Internal Methods
        /// <summary>
		/// Returns True if the specified event is in progress.
		/// </summary>
		/// <param name="eventid"><see cref="DayViewEventIds"/>.</param>
		/// <returns>True if the specified event is in progress</returns>
		public bool InProgress( DayViewEventIds eventid )
		{
			// Event ids map to base indexes by their enum value.
			return base.InProgress((int)eventid );
		}
		/// <summary>
		/// Returns a flag indicating whether the specificed event is enabled.  
		/// </summary>
		/// <param name="eventid"><see cref="DayViewEventIds"/>.</param>
		/// <returns>True if the event is enabled.</returns>
		public bool IsEnabled( DayViewEventIds eventid )
		{
			return base.IsEnabled( (int)eventid );
		}
		/// <summary>
		/// Sets whether the specified event is enabled.  
		/// </summary>
		/// <param name="eventid"><see cref="DayViewEventIds"/>.</param>
		/// <param name="enabled">Specifies if the event should be enabled.</param>
		public void SetEnabled( DayViewEventIds eventid, bool enabled )
		{
			base.SetEnabled( (int)eventid, enabled );
		}
		/// <summary>
		/// Returns True if at least one event in the specified group is enabled.
		/// </summary>
		/// <param name="group"><see cref="DayViewEventGroups"/>.</param>
		/// <returns>True if at least one event in the group is enabled.</returns>
		public bool IsEnabled( DayViewEventGroups group )
		{
			switch ( group )
			{
				case DayViewEventGroups.AllEvents:
				{
					// For AllEvents this returns the global switch rather than checking each
					// event.
					return base.AllEventsEnabled;
				}
			    case DayViewEventGroups.BeforeEvents:
				{
					return base.IsEnabled( this.BeforeEventIndexes );
				}
				case DayViewEventGroups.AfterEvents:
				{
					return base.IsEnabled( this.AfterEventIndexes );
				}
				default:
				{
					// Unknown groups report disabled. In SetEnabled they are ignored.
					return false;
				}
			}
		}
		/// <summary>
		/// Sets whether the specified group of events are enabled.  
		/// </summary>
		/// <param name="group"><see cref="DayViewEventGroups"/>.</param>
		/// <param name="enabled">Specifies whether the group of events should be enabled.</param>
		public void SetEnabled( DayViewEventGroups group, bool enabled )
		{
			switch ( group )
			{
				case DayViewEventGroups.AllEvents:
				{
					base.AllEventsEnabled = enabled;
					break;
				}
				case DayViewEventGroups.BeforeEvents:
				{
					base.SetEnabled( this.BeforeEventIndexes, enabled );
					break;
				}
				case DayViewEventGroups.AfterEvents:
				{
					base.SetEnabled( this.AfterEventIndexes, enabled );
					break;
				}
			}
		}

		/// <summary>
		/// Array of event indexes for events that do NOT get fired unless explicitly enabled, i.e. AfterXXXX events.
		/// </summary>
		protected int[] AfterEventIndexes
		{
			get
			{
				// The index arrays are static, so every manager instance shares the same cached
				// arrays.
				if (afterEventIndexes == null)
					afterEventIndexes = new int[] { 5, 1, 7, 9, 14 };
				return afterEventIndexes;
			}
		}

		/// <summary>
		/// Array of event indexes for events that get fired by default, i.e. BeforeXXXX events.
		/// </summary>
		protected int[] BeforeEventIndexes
		{
			get
			{
				if ( beforeEventIndexes == null)
				{
					// These indexes are DayViewEventIds values passed as raw ints. Changing the
					// enum order requires updating both arrays.
					beforeEventIndexes = new int[]{ 4, 0, 6, 8, 10, 13 };
				}
				return beforeEventIndexes;
			}
		}
		#endregion

		#region Events and Triggers 

		internal void IncrementInProgress( DayViewEventIds eventid )
		{
			base.IncrementInProgress( (int)eventid );
		}

		internal void DecrementInProgress( DayViewEventIds eventid )
		{
			base.DecrementInProgress( (int)eventid );
		}

		/// <summary>
		/// Returns true if the event is enabled.
		/// </summary>
		/// <param name="eventid"><see cref="DayViewEventIds"/>.</param>
		/// <returns>true if the event is enabled.</returns>
		public bool CanFireEvent(DayViewEventIds eventid)
		{	
			// Only the enabled flag is checked here; whether the event is already in progress is
			// not considered.
			return IsEnabled( eventid );
		}

		#endregion

		#endregion
		#region Member Variables
		/// <summary>
		/// Array of event indexes for events that get fired by default, i.e. BeforeXXXX events.
		/// </summary>
		private static int[] beforeEventIndexes = null;

		/// <summary>
		/// Array of event indexes for events that do NOT get fired unless explicitly enabled, i.e. AfterXXXX events.
		/// </summary>
		private static int[] afterEventIndexes = null;
		#endregion
	}
}
