using System;
using Infragistics.Shared;
using System.Security.Permissions;

namespace Infragistics.Win.UltraWinSchedule
{
    #region SelectableTimeSlot

    /// <summary>
    /// Represents information about an individual selectable time slot in a UltraDayView control.
    /// </summary>
	public class SelectableTimeSlot : ISelectableItem
    {
        #region Variables

        private UltraDayView dayView;
        private DateTime startDateTime;
        private DateTime endDateTime;
        private SelectableTimeSlotType type = SelectableTimeSlotType.TimeSlotSelection;
		/// <summary>
		/// This position is kept as given. It plays no part in equality.
		/// </summary>
		private int overallPosition = 0;// overall position within the total number of time slots that the DayView ever has
            #endregion Variables

        #region Constructor

		internal SelectableTimeSlot( UltraDayView dayView, DateTime startDateTime, 
			DateTime endDateTime, SelectableTimeSlotType type, int overallPosition )
		{
            this.dayView = dayView;
            this.startDateTime  = startDateTime;
            this.endDateTime    = endDateTime;
			this.Type				= type;
			this.overallPosition	= overallPosition;
		}

        #endregion Constructor

		#region Overrides

		/// <summary>
		/// Override of Equals.
		/// </summary>
		/// <param name="obj"></param>
		/// <returns></returns>
		public override bool Equals(object obj) 
		{
			// Only an exact SelectableTimeSlot type can be equal; a subclass never matches.
			// Equality uses the start and end times only, so the day view, the type and the
			// position are ignored.
			return null != obj &&
				typeof( SelectableTimeSlot ) == obj.GetType( ) &&
				((SelectableTimeSlot)obj) == this;
		}
		
		/// <summary>
		/// Determines if the specified objects are equal.
		/// </summary>
		/// <param name="a"></param>
		/// <param name="b"></param>
		/// <returns></returns>
		public static bool operator == ( SelectableTimeSlot a, object b )
		{
			// If a is null and b is not null, a.StartDateTime throws NullReferenceException.
			if ( null == b )
				return object.ReferenceEquals( a, null );

			if ( typeof( SelectableTimeSlot ) != b.GetType( ) )
				return false;

			return a.StartDateTime == ((SelectableTimeSlot)b).StartDateTime && 
				a.EndDateTime == ((SelectableTimeSlot)b).EndDateTime;

		}
		
		/// <summary>
		/// Override of GetHashCode.
		/// </summary>
		/// <returns></returns>
		public override int GetHashCode() 
		{
			// The hash code is built from the start and end times, the same values that equality uses.
			return this.startDateTime.GetHashCode( ) ^ this.endDateTime.GetHashCode( );
		}
		
		/// <summary>
		/// Determines if the specified objects are not equal.
		/// </summary>
		/// <param name="a"></param>
		/// <param name="b"></param>
		/// <returns></returns>
		public static bool operator != ( SelectableTimeSlot a, object b )
		{
			if ( null == b )
				return !object.ReferenceEquals( a, null );

			// If the types don't match, then they are not equal.
			//
			if ( typeof( SelectableTimeSlot ) != b.GetType( ) )
				return true;

			return a.StartDateTime != ((SelectableTimeSlot)b).StartDateTime || 
				a.EndDateTime != ((SelectableTimeSlot)b).EndDateTime;
		}

		#endregion // Overrides

        #region ISelectableItem implementation

        /// <summary>
        /// Time slots are always selectable.
        /// </summary>
        bool ISelectableItem.IsSelectable
        {
            get
            {
                return true;
            }
        }

		#region TabStop Implementation

		/// <summary>
		/// The control supports the 
		/// <see cref="UltraDayView.SelectableItemTabIndex"/> property so this property
		/// returns true.
		/// </summary>
		bool Infragistics.Shared.ISelectableItem.IsTabStop
		{ 
			get { return true; }
		}

		#endregion //TabStop Implementation

        /// <summary>
        /// Time slots are never draggable.
        /// </summary>
        bool ISelectableItem.IsDraggable
        {
            get
            {
                return false;
            }
        }

        /// <summary>
        /// Returns a boolean indicating whether this item is currently selected.
        /// </summary>
        bool ISelectableItem.IsSelected
        {
            get
            {
                // Selection is worked out from the slot's start time alone, by asking the day
                // view.
                return this.dayView.IsDateTimeInSelectedTimeSlotRange( this.StartDateTime );
            }
        }

        #endregion ISelectableItem implementation

        #region Properties

        internal DateTime StartDateTime
        {
            get
            {
                return this.startDateTime;
            }
        }

        internal DateTime EndDateTime
        {
            get
            {
                return this.endDateTime;
            }
        }

		internal SelectableTimeSlotType Type
		{
			get
			{
				return type;
			}
			set
			{
				type = value;
			}
		}

		internal int OverallPosition
		{
			get
			{
				return overallPosition;
			}
		}

        #endregion Properties

        #region Methods

        /// <summary>
        /// Both ends move by the same number of days, so the length of the slot is kept. A
        /// fractional value moves the slot by part of a day.
        /// </summary>
        internal void OffsetTimeSlot(double numberOfDaysToOffset)
        {
            this.startDateTime = this.startDateTime.AddDays(numberOfDaysToOffset);
            this.endDateTime = this.endDateTime.AddDays(numberOfDaysToOffset);
        }
        #endregion Methods
    }

    #endregion SelectableTimeSlot
}
