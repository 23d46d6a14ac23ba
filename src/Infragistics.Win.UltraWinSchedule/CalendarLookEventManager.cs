using System;
using System.ComponentModel;
using Infragistics.Shared;
using Infragistics.Shared.Serialization;

namespace Infragistics.Win.UltraWinSchedule
{
    /// <summary>
    /// Controls which UltraCalendarLook events will be raised.
    /// </summary>
    public class CalendarLookEventManager : EventManagerBase
    {
        #region Private Members

        /// <summary>
        /// The look that created this manager.
        /// </summary>
        private UltraCalendarLook calendarLook;

        // The these arrays for before and after will be set apon first use.
        // These arrays will be static readonly after they are set apon first use.
        //
        static private int[] beforeEventIndexes                 = null;
        /// <summary>
        /// These are static and built lazily on first use, so all instances share one array per
        /// group.
        /// </summary>
        static private int[] afterEventIndexes                  = null;

        #endregion Private Members

        #region Constructor

        /// <summary>
        /// Initializes a new instance of the CalendarLookEventManager class.
        /// </summary>
        /// <param name="owningCalendarLook"></param>
        internal CalendarLookEventManager(UltraCalendarLook owningCalendarLook)
            : base(Enum.GetValues(typeof(CalendarLookEventIds)).Length)
        {
            // The base constructor reserves one slot per CalendarLookEventIds value, so adding an
            // enum member automatically adds a slot.
            this.calendarLook = owningCalendarLook;
        }
        #endregion Constructor

        #region Public Methods

        // This property doesn't return the owning data object but rather
        // a reference to the object which created this data object.
        //
        [Browsable(false)]
        public UltraCalendarLook CalendarLook
        {
            get { return this.calendarLook; }
        }

        /// <summary>
        /// Determines if the specified event is currently in progress.
        /// </summary>
        /// <param name="eventid">The CalendarLookEventIds event identifier</param>
        public bool InProgress(CalendarLookEventIds eventid)
        {
            // The enum is cast to an int index, so enum values must stay contiguous from zero to
            // match the slots sized in the constructor.
            return base.InProgress((int)eventid);
        }

        /// <summary>
        /// Determines if the specified event is enabled.
        /// </summary>
        /// <param name="eventid">The CalendarLookEventIds event identifier</param>
        public bool IsEnabled(CalendarLookEventIds eventid)
        {
            return base.IsEnabled((int)eventid);
        }

        /// <summary>
        /// Enables or disables the firing of specified event.
        /// </summary>
        /// <param name="eventid">The CalendarLookEventIds event identifier</param>
        /// <param name="enabled">true to enabled event or false to disable it.</param>
        public void SetEnabled(CalendarLookEventIds eventid, bool enabled)
        {
            base.SetEnabled((int)eventid, enabled);
        }

        /// <summary>
        /// Enables or disables the firing of events in a predefined group.
        /// </summary>
        /// <param name="group">The CalendarLookEventGroups enumerator which identifies the group from which to return the enabled value.</param>
        public bool IsEnabled(CalendarLookEventGroups group)
        {
            switch (group)
            {
                case CalendarLookEventGroups.AllEvents:
                    // AllEvents uses the base master switch rather than per-event flags.
                    return base.AllEventsEnabled;
                case CalendarLookEventGroups.BeforeEvents:
                    return base.IsEnabled(this.BeforeEventIndexes);
                case CalendarLookEventGroups.AfterEvents:
                    return base.IsEnabled(this.AfterEventIndexes);
            }
            // Any group not listed above reports disabled.
            return false;
        }

        /// <summary>
        /// Enables or disables the firing of events in a predefined group.
        /// </summary>
        /// <param name="group">The CalendarLookEventGroups enumerator which identifies the group to which the new enabled value will be applied.</param>
        /// <param name="enabled">true to enable the firing of all the events in the specified group or false to disable it.</param>
        public void SetEnabled(CalendarLookEventGroups group, bool enabled)
        {
            // Unlisted groups are ignored, so the call has no effect for them.
            switch (group)
            {
                case CalendarLookEventGroups.AllEvents:
                    base.AllEventsEnabled = enabled;
                    break;
                case CalendarLookEventGroups.BeforeEvents:
                    base.SetEnabled(this.BeforeEventIndexes, enabled);
                    break;
                case CalendarLookEventGroups.AfterEvents:
                    base.SetEnabled(this.AfterEventIndexes, enabled);
                    break;
            }
        }

        #endregion Public Methods

        #region Non-Public Methods

        #region Properties (Non Public)

        // These int arrays will be set apon first use.
        //
        // They are static readonly after they are set apon first use.
        //
        protected int[] AfterEventIndexes
        {
            get
            {
                // The lazy initialisation is not locked; concurrent first calls may each build an
                // array, and since the arrays are identical the last write is harmless.
                if (afterEventIndexes == null) // If not set
                {
                    // Construct array for all after events group.
                    //
                    int[] afterEvents = new int[] { 
                        (int)CalendarLookEventIds.CalendarLookChanged };
                    // Assign to static variable.
                    //
                    afterEventIndexes = afterEvents;

                }
                return afterEventIndexes;
            }
        }

        // These int arrays will be set apon first use.
        //
        // They are static readonly after they are set apon first use.
        //
        protected int[] BeforeEventIndexes
        {
            get
            {
                if (beforeEventIndexes == null) // If not set
                {
                    // Construct array for all before events group.
                    //
                    int[] beforeEvents = new int[] { 
                        (int)CalendarLookEventIds.CalendarLookChanged };

                    // Assign to static variable.
                    //
                    beforeEventIndexes = beforeEvents;
                }
                return beforeEventIndexes;
            }
        }
        #endregion Properties

        #region Increment/Decrement

        /// <summary>
        /// Declares that the specified event handler is in progress.
        /// </summary>
        /// <param name="eventid">The event that is in progress.</param>
        internal void IncrementInProgress(CalendarLookEventIds eventid)
        {
            // Calls must be paired with DecrementInProgress, typically in a finally block, or
            // InProgress stays true.
            base.IncrementInProgress((int)eventid);
        }

        /// <summary>
        /// Declares that the specified event handler is no longer in progress.
        /// </summary>
        /// <param name="eventid">The event that is in progress.</param>
        internal void DecrementInProgress(CalendarLookEventIds eventid)
        {
            base.DecrementInProgress((int)eventid);
        }
        #endregion Increment/Decrement

        #region CanFireEvent 

        /// <summary>
        /// Returns true if event can be fired.  
        /// </summary>
        /// <param name="eventid">Id of the event for which to check.</param>
        /// <returns>Boolean denoting whether event can be fired.</returns>
        public bool CanFireEvent(CalendarLookEventIds eventid)
        {
            // Every id, CalendarLookChanged included, follows its enabled flag.
            return this.IsEnabled(eventid);
        }
        #endregion CanFireEvent

        #endregion Non-Public Methods
    }
}
