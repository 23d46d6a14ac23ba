namespace Infragistics.Win.UltraWinSchedule
{
	using System;
	using System.ComponentModel;
	using System.Security.Permissions;   
	using Infragistics.Shared;
	using Infragistics.Shared.Serialization;
	using System.Runtime.Serialization;

	/// <summary>
	/// Represents a single day in a calendar.
	/// </summary>
	[Serializable() ]
	public class Day : SubObjectBase, ISerializable, ISelectableItem
	{
		/// <summary>
		/// Enabled is omitted from serialization when it equals this default.
		/// </summary>
		private const bool enabledDefault = true;

		internal const string Name = "Infragistics.Win.UltraWinSchedule";

		private UltraCalendarInfo owningCalendarInfo = null;
		private Month owningMonth = null;
		
		private DateTime			date;
		private AppointmentsSubsetCollection appointments;
		private HolidaysSubsetCollection holidays;
		private NotesSubsetCollection notes;
		private bool				enabled;

		private bool wasInitializeEventInvoked = false;

        /// <summary>
		/// Restores all properties of the object to their default values.
		/// </summary>
		public void Reset()
		{
			this.Reset( false );
		}

		/// <summary>
		/// Passing true also allows InitializeDay to fire again for this Day.
		/// </summary>
		internal void Reset( bool resetInitializedFlag )
		{
			this.ResetEnabled();
			base.ResetTag();

			if ( resetInitializedFlag )
				this.wasInitializeEventInvoked = false;
		}

		/// <summary>
		/// The owners are assigned after construction. Until this is called, properties that go
		/// through CalendarInfo or Week throw.
		/// </summary>
		internal void InitCalendarInfo( UltraCalendarInfo owningCalendarInfo, Month owningMonth )
		{
			this.owningCalendarInfo = owningCalendarInfo;
			this.owningMonth = owningMonth;
		}

		#region Serialization/Deserialization

		#region Constructor needed for deserialization.

		protected Day( SerializationInfo info, StreamingContext context ) 
		{
			this.owningCalendarInfo = null;
			this.owningMonth = null;

			this.appointments = null;
			this.holidays = null;
			this.notes = null;
			
			this.wasInitializeEventInvoked = false;

			// Reset sets enabled to its default before any entries are read, so a stream with no
			// "Enabled" entry yields an enabled day.
			this.Reset();

			SerializationEntry          entry;
			SerializationInfoEnumerator e = info.GetEnumerator();
			while ( e.MoveNext() )
			{
				entry = e.Current;

				switch ( entry.Name )
				{
					case "Date":
					{
						this.date = (DateTime) Utils.DeserializeProperty( entry, typeof(DateTime), this.date );
						break;
					}

					case "Enabled":
					{
						this.enabled = (bool) Utils.DeserializeProperty(entry, typeof(bool), this.enabled);
						break;
					}

					case "Tag":
					{
						this.DeserializeTag( entry );
						break;
					}

					default :
					{
						break;
					}
				}
			}
		}
		#endregion //Constructor needed for deserialization.

		#region ISerializable Members

		/// <summary>
		/// Date is always written. Enabled and Tag are written only when they differ from their
		/// defaults.
		/// </summary>
		void ISerializable.GetObjectData( SerializationInfo info, StreamingContext context )
		{
			// Do not serialize if default since it will be created on demand.
			if ( this.ShouldSerializeEnabled() == true )
			{
				Utils.SerializeProperty( info, "Enabled", this.enabled );
			}

			// Serialization of the tag property
			this.SerializeTag( info );

			Utils.SerializeProperty( info, "Date", this.date );
		}

		/// <summary>
		/// A day with only default values need not be persisted, because it can be recreated on
		/// demand.
		/// </summary>
		internal bool ShouldSerialize()
		{
			return ( this.ShouldSerializeEnabled() || 
					 this.ShouldSerializeTag() );
		}

		#endregion //ISerializable Members

		#endregion //Serialization/Deserialization

		#region Public Properties

		/// <summary>
		/// Returns the day number in the current month (for a particular days).
		/// </summary>
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public int DayNumber
		{
			get 
			{
				return this.date.Day;
			}
		}

		/// <summary>
		/// Returns the DateTime object for the selected days
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public DateTime Date
		{
			get 
			{
				return this.date;
			}
		}

		/// <summary>
		/// Returns a DayOfWeek object for this Day.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public DayOfWeek DayOfWeek
		{
			get 
			{
				return this.CalendarInfo.DaysOfWeek[this.date.DayOfWeek];
			}
		}

		/// <summary>
		/// Returns the day of the year as an integer.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int DayOfYear
		{
			get 
			{
				return this.date.DayOfYear;
			}
		}

		/// <summary>
		/// Returns a reference to the Month that this Day belongs to.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Month Month
		{
			get 
			{
				return this.owningMonth;
			}
		}

		/// <summary>
		/// Returns a reference to the Week that this Day belongs to.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Week Week
		{
			get 
			{
				return this.owningCalendarInfo.GetWeek( this.date );
			}
		}

		/// <summary>
		/// Returns the items appointments collection for this days.
		/// </summary>
		[ LocalizedDescription("LD_Day_P_Appointments")]
		[ LocalizedCategory("LC_Data")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public AppointmentsSubsetCollection Appointments
		{
			get
			{ 
				if( null == this.appointments )
				{
					// Subsets are built once, for a range that starts and ends on this date. If
					// they are built before InitCalendarInfo is called, they keep a null owner.
					this.appointments = new AppointmentsSubsetCollection( this.owningCalendarInfo, this.date, this.date, true );
				}

				return this.appointments; 
			}
		}

		/// <summary>
		/// Returns the items holiday's collection for this days.
		/// </summary>
		[ LocalizedDescription("LD_Day_P_Holidays")]
		[ LocalizedCategory("LC_Data")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public HolidaysSubsetCollection Holidays
		{
			get
			{ 
				if( null == this.holidays )
				{
					this.holidays = new HolidaysSubsetCollection( this.owningCalendarInfo, this.date, this.date );
				}

				return this.holidays; 
			}
		}

		/// <summary>
		/// Returns the items notes for this days.
		/// </summary>
		[ LocalizedDescription("LD_Day_P_Notes")]
		[ LocalizedCategory("LC_Data")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public NotesSubsetCollection Notes
		{
			get
			{ 
				if( null == this.notes )
				{
					this.notes = new NotesSubsetCollection( this.owningCalendarInfo, this.date, this.date );
				}

				return this.notes; 
			}
		}
		
		#endregion //Public Properties

		#region Enabled

		/// <summary>Enabled</summary>
		/// <remarks>
		/// <p class="body">
		/// If <b>Enabled</b> is <b>false</b>,
		/// the behavior changes in the following ways: 
		/// <ul>
		/// <li>mouse events over the day are not received (e.g. BeforeDaySelect, BeforeDayActivate, BeforeEnterEditMode, DayDown, DayUp, DayMove, DayClick, DayDoubleClick, DayDrag, DayDragOver, DayDragDrop, DayDragEnter, DayDragLeave, DayDragRaiseStop, DayDragRaiseStart)</li>
		/// <li>can'y select or activate the date.</li>
		/// </ul>
		/// Set <b>Enabled</b> to <b>false</b> to make the date appear disabled, and to override any resolution of the enabled state from the dates collection.</p>
		/// <p class="body">
		/// To influence whether the date gets painted as enabled or not,
		/// see <b>EnabledResolved</b>. Note, even if <b>Enabled</b> is
		/// <b>true</b>, the enabled state can still be resolved to false by the calendar.</p>
		/// </remarks>
		/// <example>
		/// <p class="body">
		/// To prevent the date with the 5th day of December in year 2003 from being selected, we could do the following:
		/// <code>
		/// private void ultraCalendar1_InitializeDay( System.Object sender, Infragistics.Win.UltraWinSchedule.InitializeDayEventArgs e )
		/// {
		/// 	if ( e.Day.Date.Day == 5 &&
		/// 		 e.Day.Date.Year == 2003 &amp;&amp; 
		/// 		 e.Day.Date.Month == 12 )
		/// 	{
		/// 		e.Day.Enabled = false;
		/// 	}
		/// }
		/// </code>
		/// </p>
		/// </example>
		[ LocalizedDescription("LD_Day_P_Enabled")]
		[ LocalizedCategory("LC_Behavior")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public bool Enabled
		{
			get
			{
				return this.enabled;
			}

			set
			{
				// Change notification is raised only when the value actually changes.
				if ( value != this.enabled  )
				{
					this.enabled = value;

					this.NotifyPropChange( PropertyIds.Enabled );
				}
			}
		}

		/// <summary>
		/// Indicates if the properties current value is not its default. This is used by the 
		/// property grid to show the value in a different font if the property is not set to the
		/// default value.
		/// </summary>
		/// <returns>A bool which if true indicates that the property is not at its default value.</returns>
		protected bool ShouldSerializeEnabled()
		{
			bool defValue = enabledDefault;

			return enabled != defValue ;
		}

		/// <summary>
		/// Resets the Enabled property to its default value.
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Advanced) ]
		public void ResetEnabled()
		{
			this.Enabled = Day.enabledDefault;
		}

		#endregion //Enabled

		#region HasActivity

		/// <summary>
		/// Returns true if the Appointments, Holidays, or Notes collection has Items
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable( false )]
		public bool HasActivity
		{
			get
			{
				// Reading this property builds all three subset collections as a side effect.
				return 0 < this.Appointments.Count || 
					0 < this.Holidays.Count || 
					0 < this.Notes.Count;
			}
		}

		#endregion //HasActivity

		#region CalendarInfo

		/// <summary>
		/// Returns a reference to the UltraCalendarInfo object that owns this object.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public UltraCalendarInfo CalendarInfo
		{
			get
			{
				return this.owningCalendarInfo;
			}
		}
		
		#endregion //CalendarInfo

		#region EnabledResolved

		/// <summary>
		/// Indicates whether the day should appear enabled or not.
		/// </summary>
		/// <remarks>
		/// <p class="body">
		/// <b>EnabledResolved</b> also gets resolve from the
		/// collections the day belongs to – e.g. the calendar’s
		/// <b>Dates</b> collection. Even though the day’s
		/// <b>Enabled</b> property may be <b>true</b>, the day
		/// can still be disabled. Also note, when the calendar’s
		/// <b>EnabledResolved</b> property is <b>false</b>,
		/// it forcibly disables all dates within it.
		/// </p>
		/// </remarks>
		[ LocalizedDescription("LD_Day_P_EnabledResolved")]
		[ LocalizedCategory("LC_Behavior")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool EnabledResolved
		{
			get
			{
				// Goes through the calendar, which can disable the day even when Enabled is true.
				return this.CalendarInfo.IsDateEnabled( this.date );
			}
		}

		#endregion // EnabledResolved

		#region Selected

		/// <summary>
		/// Indicates if the day is selected.
		/// </summary>
		/// <remarks>
		/// <p class="body">
		/// This property returns true if the date is currently
		/// selected within the Calendar.</p>
		/// </remarks>
		public virtual bool Selected
		{
			get 
			{
				// Selection lives in the calendar's SelectedDateRanges, not in this object, so it
				// reflects any range that covers the date.
				return this.CalendarInfo.SelectedDateRanges.Exists( this.date );
			}
			set 
			{
				// If set to true, add it to the SelectedDateRanges list
				if ( value == true )
				{
					// The Exists check keeps the same date from being added twice to the ranges.
					if ( false == this.CalendarInfo.SelectedDateRanges.Exists( this.date ) )
					{
						this.CalendarInfo.SelectedDateRanges.Add( this );
					}
				}
					// Else, remove it from the SelectedDateRanges list
				else
				{
					if ( this.CalendarInfo.SelectedDateRanges.Exists( this.date ) == true )
					{
						this.CalendarInfo.SelectedDateRanges.Remove( this );						
					}
				}
			}
		}
		#endregion //Selected

		#region Activated

		/// <summary>
		/// Indicates if the day is active, and if so, activates the Day.
		/// </summary>
		public virtual bool Activated
		{
			get
			{
				// If this Day is the active Day, return true for this property
				if ( this == this.CalendarInfo.ActiveDay )
				{
					return true;
				}

				return false;
			}

			// Setting false does nothing. A day stops being active only when another day becomes
			// active.
			set
			{
				// If set to true, and this isn't the active Day, set it 
				// to the active Day. 
				if ( value && this != this.CalendarInfo.ActiveDay )
				{
					this.CalendarInfo.ActiveDay = this;
				}
			}
		}

		#endregion //Activated

		#region ISelectableItem Members

		bool ISelectableItem.IsSelectable 
		{ 
			get
			{ 
				// A day is selectable only when all of these hold: the current selected-day count
				// is within MaxSelectedDays, the day is enabled, and the date lies within MinDate
				// through MaxDate. The count is the number already selected, not including this
				// day.
				if ( this.CalendarInfo.SelectedDateRanges.SelectedDaysCount <= this.CalendarInfo.MaxSelectedDays &&
					this.EnabledResolved == true &&
					this.Date <= this.CalendarInfo.MaxDate &&
					this.Date >= this.CalendarInfo.MinDate )
				{
					return true;
				}
				else								
				{
					return false;
				}
			}
		}

		bool ISelectableItem.IsTabStop { get { return true; } }

		bool ISelectableItem.IsDraggable { get { return false; } }

		bool ISelectableItem.IsSelected
		{
			get 
			{
				return this.Selected;
			}
		}

		#endregion //ISelectableItem Members

		#region Internal Methods

		/// <summary>
		/// Verifies if a Day is within the MinDate/MaxDate range.
		/// </summary>
		internal bool IsInMinDateMaxDateRange()
		{
			// Strip the time off the current Day date that we are testing
			DateTime tmpDate = new DateTime( this.Date.Year, this.Date.Month, this.Date.Day );

			if ( tmpDate >= this.CalendarInfo.MinDate && 
				tmpDate <= this.CalendarInfo.MaxDate )
			{
				return true;
			}
			else
			{
				return false;
			}
		}

		#endregion //Internal Methods

		#region Base Class Overrides

		/// <summary>
		/// Returns a string representation of the Day.
		/// </summary>
		public override string ToString()
		{
			// The "U" format converts the date to universal time before formatting it.
			return this.GetType().Name + " {Date = " + this.date.ToString("U") + "}";
		}

		#endregion //Base Class Overrides

		#region WasInitializeEventInvoked

		internal bool WasInitializeEventInvoked
		{
			get { return this.wasInitializeEventInvoked; }
			set { this.wasInitializeEventInvoked = value; }
		}

		/// <summary>
		/// Raises InitializeDay at most once per Day until Reset(true) clears the flag. The flag is
		/// set before the event fires, so a handler that comes back here does not fire it again.
		/// </summary>
		internal void VerifyInitializeEventWasInvoked()
		{
			if ( this.wasInitializeEventInvoked == false && 
				 this.owningCalendarInfo != null )
			{
				this.wasInitializeEventInvoked = true;
				this.owningCalendarInfo.FireInitializeDay( new InitializeDayEventArgs( this ) );
			}
		}

		#endregion //WasInitializeEventInvoked
	}
}
