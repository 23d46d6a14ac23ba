#region Using directives

using System;
using Infragistics.Win;

#endregion Using directives

namespace Infragistics.Win.UltraWinMaskedEdit
{
	#region EventManager class
	/// <summary>
	/// Manages events on the UltraMaskedEdit control.
	/// </summary>
	/// <remarks>
	/// <p class="body">The EventManager keeps track of every event identified
	/// by an <see cref="EventIds"/> value. For each event it knows whether
	/// the event is enabled and whether the event is currently being fired.</p>
	/// <p class="body">
	/// You can use the SetEnabled/IsEnabled methods to control
	/// event firing on a per-event basis. Turning off event firing is
	/// recommended if you wish to do things to the control that would
	/// otherwise cause events to fire, such as changing its text, without
	/// causing code in other event handlers to execute. Events which are
	/// disabled will not be fired by the UltraMaskedEdit control.
	/// </p>
	/// <p class="body">The <see cref="InProgress"/> method
	/// checks to see if a particular event is currently
	/// being processed by the control. It returns true while the control
	/// is firing the given event. Classes derived from the
	/// UltraMaskedEdit class can use this method to evaluate the current
	/// state of handling of the given event, so that certain kinds of
	/// unintended recursions in event handling can be avoided.
	/// </p>   
	/// <p class="body">
	/// The CanFireEvent() method returns true or false according
	/// to whether the given event is enabled.
	/// </p>
	/// </remarks>
	[CLSCompliant(false)]
	public class EventManager : Infragistics.Shared.EventManagerBase
	{
		#region Private Member Variables
		// the UltraMaskedEdit instance this event manager belongs to
		private  UltraMaskedEdit	maskedEdit = null;
		#endregion // Private Member Variables

		#region Properties

		#region MaskedEdit
		/// <summary>
		/// Back-pointer to the UltraMaskedEdit object that owns this EventManager instance. 
		/// </summary>
		public UltraMaskedEdit MaskedEdit
		{
			get { return this.maskedEdit; }
		}
		#endregion MaskedEdit

		#endregion Properties

		#region Constructor
		/// <summary>
		/// Constructs a new instance of an EventManager object.
		/// </summary>
		/// <param name="maskedEdit">UltraMaskedEdit control that owns this EventManager object.</param>
		public EventManager(UltraMaskedEdit maskedEdit) : base(7)
		{
			// The owner is stored as given and never checked, so MaskedEdit returns null if the
			// control was constructed with null.
			this.maskedEdit = maskedEdit;
		}
		#endregion Constructor

		#region InProgress Methods
		// InProgress methods are methods that can be accessed to determine
		// the current state of a given event being processed.

		/// <summary>
		/// Determines if a given event is currently in the process of being fired.
		/// </summary>
		/// <param name="eventid">One of the EventId values which identifies the event in question.</param>
		/// <returns>True if the event is currently in the process of being handled.</returns>
		public bool InProgress( EventIds eventid )
		{
			// EventIds values are cast to int to index the base tracking, so the enum order fixes
			// which slot each event uses.
			return base.InProgress( (int)eventid );
		}
		#endregion // InProgress Methods

		#region Enable/Disable & InProgress Methods
		// These methods provide a mechanism for setting and retrieving the
		// enablement state of a given event and for incrementing or
		// decrementing the number of event handlers currently being called
		// for a given event
		//
		#region IsEnabled, SetEnabled
		/// <summary>
		/// Determines if a given event fires at all. Note that events that
		/// are not enabled will never be fired by the UltraMaskedEdit class and other
		/// classes derived from it.
		/// </summary>
		/// <param name="eventid">One of the EventId values which identifies the event in question.</param>
		/// <returns>True if event can be fired, false otherwise.</returns>
		public bool IsEnabled( EventIds eventid )
		{
			return base.IsEnabled( (int)eventid );
		}
		/// <summary>
		/// Sets whether a given event should not be fired at all. Note that events that
		/// are not enabled will never be fired by the UltraMaskedEdit class and other
		/// classes derived from it.
		/// </summary>
		/// <param name="eventid">One of the EventId values which identifies the event in question.</param>
		/// <param name="enabled">True to set to enable, false to disable.</param>
		public void SetEnabled( EventIds eventid, bool enabled )
		{
			// Disabling an event does not stop one that is already firing; it only affects the
			// next check made before firing.
			base.SetEnabled( (int)eventid, enabled );
		}
		#endregion // IsEnabled, SetEnabled

		#region Increment/DecrementInProgress

		/// <summary>
		/// Each increment must be paired with a DecrementInProgress once the handlers return, even
		/// on an exception, or InProgress stays true for that event.
		/// </summary>
		internal void IncrementInProgress( EventIds eventid )
		{
			base.IncrementInProgress( (int)eventid );
		}

		internal void DecrementInProgress( EventIds eventid )
		{
			base.DecrementInProgress( (int)eventid );
		}
		#endregion // Increment/DecrementInProgress

		#endregion InProgress and Increment/Decrement Methods 

		#region Other Methods
		/// <summary>
		/// Checks if a given event can be fired. If this method returns false, it is 
		/// likely that the code site for the event may not go any further and check
		/// if subscribers are wanting to be processed for the event.
		/// </summary>
		/// <param name="eventid">One of the EventId values which identifies the event in question.</param>
		/// <returns>False if this instance of the event manager causes the event 
		/// in question to not be processed. True if the event can be processed.</returns>
		public bool CanFireEvent( EventIds eventid )
		{
			// Only the enabled flag is consulted; an event that is already in progress can still
			// be fired again, so recursion has to be guarded with InProgress.
			return this.IsEnabled( eventid );
		}
		#endregion // Other Methods
	}

	#endregion EventManager class
}
