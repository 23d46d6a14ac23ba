using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Imaging;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using Infragistics.Shared;
using Infragistics.Win;
using System.Text;
using System.Text.RegularExpressions;
using System.Globalization;
using System.Security;
using System.Security.Permissions;
using Infragistics.Win.SupportDialogs;
using System.ComponentModel.Design.Serialization;

namespace Infragistics.Win.UltraWinSchedule
{
    /// <summary>
    /// UltraScheduleControlBase class
    /// </summary>
    public abstract class UltraScheduleControlBase : UltraControlBase, ISupportInitialize
	{
		#region Constants
		internal const int VK_F4 = 0x73;
		internal const int VK_TAB = 0x9;
		internal const int VK_PRIOR = 0x21;
		internal const int VK_NEXT = 0x22;
		internal const int VK_END = 0x23;
		internal const int VK_HOME = 0x24;
		internal const int VK_UP = 0x26;
		internal const int VK_DOWN = 0x28;
		internal const int VK_ESCAPE = 0x1B;
		internal const int VK_LEFT = 0x25;
		internal const int VK_RIGHT = 0x27;
		internal const int VK_ENTER = 0x0D;
		internal const int WM_KEYDOWN = 0x0100;
		internal const int WM_KEYUP = 0x0101;
		internal const int WM_CHAR = 0x0102;
		internal const int WM_LBUTTONDOWN = 0x0201;
		internal const int WM_RBUTTONDOWN = 0x0204;

		internal static readonly int MINIMUM_ACTIVITY_TOOLTIP_WIDTH = 152;
		#endregion //Constants

		#region Serialization
		/// <summary>
		/// Serialization Name of the appearances collection.  This could possibly change if a developer wants to translate something...for now, we don't support that.
		/// </summary>
		internal const string serializeAppearances = "Appearances";
		#endregion //Serialization

		#region Member Variables


		private UltraCalendarInfo calendarInfo = null;
		private UltraCalendarLook calendarLook = null;
        private AppearancesCollection appearances = null;

        private bool isInitializing = false;

        private SubObjectPropChangeEventHandler subObjectPropChangeHandler = null;
		private EventHandler disposedEventHandler = null;

		#endregion //Member Variables

        #region Constructor
        /// <summary>
		/// UltraScheduleControl constructor
		/// </summary>
		protected UltraScheduleControlBase() 
		{

        }
        #endregion //Constructor

		#region Overrides

        #region OnSubObjectPropChanged

        /// <summary>
        /// Notifies the control that a change occurred in a contained object's state
        /// </summary>
        /// <param name="propChangeInfo">General information about the change that occurred.</param>
        /// <remarks>
        /// <p class="body">This method must be overridden in derived classes that expose sub-objects. By default UIElementsCollection, reacts to all property changes of a sub object that are communicated to it through the PropChange event.</p>
        /// <p class="body">The provided PropChangeInfo object is used to pass information about the change that occurred between different objects. Each PropChangeInfo object contains the initial change object - Source - and can also contain one or more sub-objects, which are chained into the TrackPropChange property creating a list of the changes that occurred.</p>
        /// <p class="body">Derived classes must override this method to act on these events by calling the base class OnSubObjectPropChanged when appropriate.</p>
        /// <seealso cref="PropChangeInfo"/>
        /// <seealso cref="PropChangeInfo.Source"/>
        /// <seealso cref="Infragistics.Win.UIElementCollection.OnSubObjectPropChanged(PropChangeInfo)"/>
        /// </remarks>
        /// <seealso cref="PropertyChangedEventArgs.ChangeInfo"/>
        protected virtual void OnSubObjectPropChanged(PropChangeInfo propChangeInfo)
        {
			
			// Any change inside the appearances collection is reported as a single Appearances
			// change rather than its nested id.
			if (propChangeInfo.Source == this.appearances)
			{
				this.NotifyPropChange(PropertyIds.Appearances);
				return;
			}
			
            this.NotifyPropChange(propChangeInfo.PropId);
        }
		#endregion //OnSubObjectPropChanged

		#region OnCalendarInfoAttach
		/// <summary>
		/// Called when a new <see cref="UltraCalendarInfo"/> is attached to the control.
		/// </summary>
		/// <param name="newInfo">The new info being attached.</param>
		/// <param name="oldInfo">The old info being detached.</param>
		protected virtual void OnCalendarInfoAttach( UltraCalendarInfo newInfo, UltraCalendarInfo oldInfo )
		{
		}
		#endregion //OnCalendarInfoAttach

		#region OnCalendarLookAttach
		/// <summary>
		/// Called when a new <see cref="UltraCalendarLook"/> is attached to the control.
		/// </summary>
		/// <param name="newLook">The new look being attached.</param>
		/// <param name="oldLook">The old look being detached.</param>
		protected virtual void OnCalendarLookAttach( UltraCalendarLook newLook, UltraCalendarLook oldLook )
		{
		}
		#endregion //OnCalendarLookAttach

        #region OnPropertyChanged
		/// <summary>
		/// Invoked when any property which is set through the designer or code
		/// changes on the control.
		/// </summary>
		/// <param name="e">Parameter which includes the information on the change that occurred.</param>
		/// <seealso cref="PropertyChangedEventArgs"></seealso>
		protected override void OnPropertyChanged(PropertyChangedEventArgs e)
		{
			if ( e.ChangeInfo.PropId is UltraControlPropIds )
			{
				UltraControlPropIds propId = (UltraControlPropIds)e.ChangeInfo.PropId;
				switch( propId )
				{
					case UltraControlPropIds.Anchor:
					case UltraControlPropIds.Dock:
					{
						// Doesn't fix the root cause, but should help make all dirtying of elements consistent
						if ( this.ControlUIElement != null )
							this.ControlUIElement.DirtyChildElements();
						break;
					}
				}
			}

			base.OnPropertyChanged (e);
		}
		#endregion //OnPropertyChanged
        #endregion Overrides

		#region Properties

		#region CalendarInfo
        /// <summary>
		/// Determines the UltraCalendarInfo object that defines the UltraScheduleControl's data. This
		/// object can be shared with other controls.
		/// </summary>
		[TypeConverter(typeof(CalendarInfoConverter))]
		[DefaultValue(null)]
		[LocalizedCategory("LC_Data")]
		public UltraCalendarInfo CalendarInfo
		{
			get
			{
				// Lazily creates a private CalendarInfo owned by this control and hooks its
				// events. Reading the property therefore never returns null.
				if ( null == this.calendarInfo )
				{
					this.calendarInfo = new UltraCalendarInfo( this );
					this.calendarInfo.Disposed += this.DisposedEventHandler;
					this.calendarInfo.BeforeDisplayAppointmentDialog += new DisplayAppointmentDialogEventHandler( OnBeforeDisplayAppointmentDialog );

					this.OnCalendarInfoAttach( this.calendarInfo, null );
				}

				return this.calendarInfo;
			}
			set
			{
				// Events are unhooked from the old info before the new one is attached, so a
				// shared info does not keep calling back into this control.
				if( this.calendarInfo != value )
				{
					UltraCalendarInfo oldInfo = this.calendarInfo;

					// Unhook from the old calendar info and attach to the new...
					if ( null != oldInfo )
					{
						oldInfo.Disposed -= this.DisposedEventHandler;
						oldInfo.BeforeDisplayAppointmentDialog -= new DisplayAppointmentDialogEventHandler( OnBeforeDisplayAppointmentDialog );
					}

					this.calendarInfo = value;

					if ( null != this.calendarInfo )
					{
						this.calendarInfo.Disposed += this.DisposedEventHandler;
						this.calendarInfo.BeforeDisplayAppointmentDialog += new DisplayAppointmentDialogEventHandler( OnBeforeDisplayAppointmentDialog );
					}

					this.OnCalendarInfoAttach( this.calendarInfo, oldInfo );
				}
			}
		}
		#endregion //CalendarInfo

		#region CalendarLook

		/// <summary>
		/// Returns or sets a <see cref="UltraCalendarLook"/> object that contains color, image and border settings that determine the appearance of the <see cref="UltraMonthViewMulti"/>, <see cref="UltraMonthViewSingle"/>, <see cref="UltraDayView"/> or <see cref="UltraWeekView"/> control.
		/// </summary>
		/// <remarks>
		/// <p class="body">The CalendarLook object stores color, image, border setting and other values used to control the appearance of individual controls. By default, one CalendarLook object is used by all Infragistics monthcalendar controls.</p>
		/// <p class="body">By setting the CalendarLook property to a unique CalendarLook object, you can use different color, image, border settings and other values to control the appearance of the specified control, as follows:</p>
		/// <p class="body">
		///		<ul type="disc">
		///		    <li><b>If you assign the same CalendarLook object to two or more controls</b>, the controls will use the same color, image, border settings and other values to control the appearance of all of the controls. Changing the value of a property of the CalendarLook object at run-time will change the appearance of all of the controls. </li>
		///		    <li>
		///		        <b>If you assign a unique CalendarLook object to a control, </b>
		///		        the control will use the color, image, border settings and other values of the CalendarLook object to control its appearance. As with sharing a CalendarLook object, changing the value of a property of the CalendarLook object at run-time will change the appearance of all of the controls using the object. 
		///		    </li>
		///		</ul>
		/// </p>
		/// <p class="body">You can assign separate CalendarLook objects to the <b>CalendarLook</b> property of the <see cref="UltraMonthViewMulti"/>, <see cref="UltraMonthViewSingle"/>, <see cref="UltraDayView"/> or <see cref="UltraWeekView"/> objects to give each one a different appearance.</p>
		/// </remarks>
		/// <seealso cref="UltraCalendarLook"/>
		/// <seealso cref="UltraDayView"/>
		/// <seealso cref="UltraWeekView"/>
		/// <seealso cref="UltraMonthViewMulti"/>
		/// <seealso cref="UltraMonthViewSingle"/>
		[TypeConverter(typeof(CalendarLookConverter))]
		[DefaultValue(null)]
		[LocalizedCategory("LC_Appearance")]
		public UltraCalendarLook CalendarLook
		{
			get 
			{
				// Lazily creates a private CalendarLook. Its Disposed event is hooked so the
				// reference is cleared if it is disposed externally.
				if (null == this.calendarLook)
				{
					this.calendarLook = new UltraCalendarLook( this );
					if ( null != this.calendarLook )
						this.calendarLook.Disposed += this.DisposedEventHandler;

					this.OnCalendarLookAttach( this.calendarLook, null );
				}

				return this.calendarLook;
			}
			set
			{
				if ( this.calendarLook != value )
				{
					UltraCalendarLook oldLook = this.calendarLook;

					// Unhook from the old calendar look...
					if ( null != oldLook )
						oldLook.Disposed -= this.DisposedEventHandler;

					this.calendarLook = value;

					// Hook the new one back up...
					if ( null != this.calendarLook )
						this.calendarLook.Disposed += this.DisposedEventHandler;

					this.OnCalendarLookAttach( this.calendarLook, oldLook );
				}
			}
		}

		#endregion //CalendarLook

		#region Appearances

		/// <summary>
		/// Returns a collection of appearances used to customize the display of parts of the UltraMonthViewMulti, UltraMonthViewSingle, UltraDayView, or UltraWeekView control.
		/// </summary>
		/// <remarks>
		///		<p class="body">The <b>Appearances</b> property provides access to a collection of appearance objects used to control the appearance and behavior of different parts of the .NET monthcalendar control, such as days, dates, months and time slots. For information on the appearance objects, refer to the <see cref="AppearancesCollection"/> and the <see cref="Appearance"/> topics.</p>
		/// </remarks>
		/// <seealso cref="AppearancesCollection"/>
		/// <seealso cref="Appearance"/>
		[LocalizedDescription("LD_UltraScheduleControlBase_P_Appearances")]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public AppearancesCollection Appearances
		{
			get
			{
				if ( this.appearances == null )
				{
					this.appearances = new AppearancesCollection( null );
					((SubObjectBase)this.appearances).SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
				
				return this.appearances;
			}
		}

        /// <summary>
        /// Indicates whether Appearances property should be serialized
        /// </summary>
        /// <returns>True if Appearances should be serialized</returns>
        /// <remarks>
        /// <p class="body">This method is called by the code serializer to determine whether or not the Appearances property should be persisted.</p>
        /// </remarks>
        [EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
		protected bool ShouldSerializeAppearances()
		{
			if ( this.appearances != null && this.appearances.Count > 0 )
				return true;

			return false;
		}

		/// <summary>
		/// Resets the <see cref="UltraScheduleControlBase.Appearances"/> to its default (empty) state.
		/// </summary>
        /// <seealso cref="AppearancesCollection"/>
        /// <seealso cref="Appearance"/>
		[EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)]
		public virtual void ResetAppearances()
		{
			if ( this.appearances != null )
			{
				((SubObjectBase)this.appearances).SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				// Setting the field to null makes the next read create a new, empty collection.
				// The old one is unhooked so it no longer raises notifications here.
				this.appearances = null;
			}
		}
				
		#endregion //Appearances

		#region SubObjectPropChangeHandler
		/// <summary>
		/// The property change handler associated with child appearances.  We need to listen to what is happening on the appearance
		/// that we are a part of so that if the calendar in the grid repaints itself and the appearance has changed.  So we listen
		/// and tell our frame that something has changed.
		/// </summary>
		protected SubObjectPropChangeEventHandler SubObjectPropChangeHandler
		{
			get
			{
				if (this.subObjectPropChangeHandler == null)
				{
					this.subObjectPropChangeHandler = new SubObjectPropChangeEventHandler(this.OnSubObjectPropChanged);
				}
				return this.subObjectPropChangeHandler;
			}
		}
		#endregion //SubObjectPropChangeHandler

		#region DisposedEventHandler
		/// <summary>
		/// EventHandler for the disposed event. Allows us to track when the attached calendar info or calendar look is disposed.
		/// </summary>
		private EventHandler DisposedEventHandler
		{
			get
			{
				if ( null == this.disposedEventHandler )
					this.disposedEventHandler = new EventHandler( this.OnDisposed );

				return this.disposedEventHandler;
			}
		}

		/// <summary>
		/// Called when one of our UIObjects has been disposed.
		/// </summary>
		/// <param name="sender">The disposed UIObject</param>
		/// <param name="e"></param>
		private void OnDisposed( object sender, EventArgs e )
		{
			if( sender == this.calendarLook )
			{
				this.calendarLook.Disposed -= this.DisposedEventHandler;
				this.calendarLook = null;
				this.OnCalendarLookAttach( this.calendarLook, sender as UltraCalendarLook );
			}
			else if ( sender == this.calendarInfo )
			{
				this.calendarInfo.Disposed -= this.DisposedEventHandler;
				this.calendarInfo.BeforeDisplayAppointmentDialog -= new DisplayAppointmentDialogEventHandler( OnBeforeDisplayAppointmentDialog );
				this.calendarInfo = null;
				this.OnCalendarInfoAttach( this.calendarInfo, sender as UltraCalendarInfo );
			}
		}

		private void OnBeforeDisplayAppointmentDialog( object sender, DisplayAppointmentDialogEventArgs e )
		{
			this.OnBeforeDisplayAppointmentDialog( e );
		}

		/// <summary>
		/// Sent to a control before its associated <see cref="CalendarInfo"/> is displayed in an dialog for editing. This event can be used to initialize a custom instance of the AppointmentDialog or descendant control before it is displayed, as well as a <see cref="SupportDialogAddOn"/> if one has been specified but not subscribed to this event.
		/// </summary>
		/// <remarks>
		/// <p class="body">If the <see cref="DisplayAppointmentDialogEventArgs.AppointmentDialog"/> and/or <see cref="DisplayAppointmentDialogEventArgs.AddOn"/> properties were not set in the event args when this event returns, a default instance of the dialog will be displayed and if an addon was specified but not set in an event args then that addon instance will be used by the dialog.</p>
		/// </remarks>
		/// <param name="args">An instance of <see cref="DisplayAppointmentDialogEventArgs"/> which provides information on the appointment, and allows a custom dialog instance to be created for displaying the <see cref="DisplayAppointmentDialogEventArgs.Appointment"/> and/or a custom <see cref="SupportDialogAddOn"/>.</param>
		protected virtual void OnBeforeDisplayAppointmentDialog( DisplayAppointmentDialogEventArgs args )
		{
		}

		#endregion //DisposedEventHandler

		#endregion //Properties

		internal void OnKeyDownForwarded(KeyEventArgs e)
		{
			this.OnKeyDown(e);
		}

		internal void OnKeyPressForwarded(KeyPressEventArgs e)
		{
			this.OnKeyPress(e);
		}

		internal void OnKeyUpForwarded(KeyEventArgs e)
		{
			this.OnKeyUp(e);
		}

		internal void ForwardMouseUp(MouseEventArgs e)
		{
			this.OnMouseUp( e );
		}

		#region PerformAction
		/// <summary>
		/// Communicate action to the control.  The action may occur asynchronously.  
		/// Specify the action value. 
		/// Returns true if the action occurred.
		/// </summary>
		/// <param name="param1"></param>
		/// <param name="param2"></param>
		/// <param name="param3"></param>        
		protected bool PerformAction(int param1, bool param2, bool param3)
		{

			// we don't handle anything - this is here in case a derived class
			// implements it				
			return false;
			
		}
		#endregion //PerformAction

		#region IsInputChar
		/// <summary>
		/// Indicates whether the specified character is a valid input character.
		/// </summary>
		/// <param name="charCode">Character to test</param>
		/// <returns>True if character is valid input character</returns>
		protected override bool IsInputChar (char charCode)
		{
			// Characters typed with Ctrl held are not treated as input characters, so they remain
			// available as shortcut keys.
			if ( ( Control.ModifierKeys & Keys.Control ) == Keys.Control )
				return false;
			return true;
		}
		#endregion

		#region ApplyDayOfWeekDescriptionToFormatString
		/// <summary>
		/// Replaces the culture's day-name tokens with the custom names from CalendarInfo, quoted
		/// as literals. "dddd" must be replaced before "ddd", or the short replacement would
		/// consume part of the long token.
		/// </summary>
		internal void ApplyDayOfWeekDescriptionToFormatString( DateTime date, ref string formatString )
		{
			DayOfWeek day = this.CalendarInfo.DaysOfWeek[ date.DayOfWeek ];

			if ( null == day )
				return;

			if( formatString == null || formatString == string.Empty )
				return;

			if( ( day.LongDescription == null || day.LongDescription.Length == 0 ) &&
				( day.ShortDescription == null || day.ShortDescription.Length == 0 ) )
				return;

			if ( day.LongDescription != null && day.LongDescription.Length > 0 )
			{
				StringBuilder longDesc = new StringBuilder( "'" );
				longDesc.Append( day.LongDescription );
				longDesc.Append( "'" );
				ReplaceIfNotInsideLiteralString( "dddd", longDesc.ToString(), ref formatString );
			}
			
			if ( day.ShortDescription != null && day.ShortDescription.Length > 0 )
			{
				StringBuilder shortDesc = new StringBuilder( "'" );
				shortDesc.Append( day.ShortDescription );
				shortDesc.Append( "'" );
				ReplaceIfNotInsideLiteralString( "ddd", shortDesc.ToString(), ref formatString );
			}
		}
		#endregion //ApplyDayOfWeekDescriptionToFormatString

		#region ApplyMonthOfYearDescriptionToFormatString
		/// <summary>
		/// Same as for day names: "MMMM" is replaced before "MMM" so the long month token is not
		/// split by the short replacement.
		/// </summary>
		internal void ApplyMonthOfYearDescriptionToFormatString( DateTime date, ref string formatString )
		{
			MonthOfYear month = this.CalendarInfo.MonthsOfYear[ date.Month ];

			if ( null == month )
				return;

			if( formatString == null || formatString.Length == 0 )
				return;

			if( ( month.LongDescription == null || month.LongDescription.Length == 0 ) &&
				( month.ShortDescription == null || month.ShortDescription.Length == 0 ) )
				return;

			if ( month.LongDescription != null && month.LongDescription.Length > 0 )
			{
				StringBuilder longDesc = new StringBuilder( "'" );
				longDesc.Append( month.LongDescription );
				longDesc.Append( "'" );
				ReplaceIfNotInsideLiteralString( "MMMM", longDesc.ToString(), ref formatString );
			}
			
			if ( month.ShortDescription != null && month.ShortDescription.Length > 0 )
			{
				StringBuilder shortDesc = new StringBuilder( "'" );
				shortDesc.Append( month.ShortDescription );
				shortDesc.Append( "'" );
				ReplaceIfNotInsideLiteralString( "MMM", shortDesc.ToString(), ref formatString );
			}
		}
		#endregion //ApplyMonthOfYearDescriptionToFormatString

		#region CleanDateTimeFormatForAppointment
		/// <summary>
		/// Trims characters from both ends, one per recursion, until each end is a date token (d,
		/// M, y) or a quote. Example: "d/M/" becomes "d/M". A string with no such character at all
		/// ends up empty.
		/// </summary>
		internal static void StripLiteralsOffEndsOfDateFormatString( ref string val )
		{
			if( val == null || val.Length == 0 )
				return;

			if( !val.EndsWith("d") && !val.EndsWith("M") && !val.EndsWith("y") && !val.EndsWith("'") )
			{
				val = val.Substring( 0, val.Length - 1 );
				StripLiteralsOffEndsOfDateFormatString( ref val );
			}

			if( !val.StartsWith("d") && !val.StartsWith("M") && !val.StartsWith("y") && !val.StartsWith("'") )
			{
				val = val.Substring( 1, val.Length - 1 );
				StripLiteralsOffEndsOfDateFormatString( ref val );
			}
		}
		#endregion //CleanDateTimeFormatForAppointment

		#region ContainsChar
		internal static bool ContainsChar( string text, char character )
		{
			if( text == null || text.Length == 0 )
				return false;

			for( int i = 0; i < text.Length; i++ )
			{
				if( text[i] == character )
					return true;
			}

			return false;
		}
		#endregion //ContainsChar

		#region HasUnmanagedCodeRights
		/// <summary>
		/// Asserts the permission and then demands it. Any security exception is treated as "no
		/// rights".
		/// </summary>
		internal static bool HasUnmanagedCodeRights
		{
			get
			{
				try
				{
					SecurityPermission permission = new SecurityPermission( SecurityPermissionFlag.UnmanagedCode );

					permission.Assert();
					permission.Demand();
					return true;
				}
				catch
				{
					return false;
				}
			}
		}
		#endregion //HasUnmanagedCodeRights

		#region IsAnyDayInDateRangeEnabled
		/// <summary>
		/// The endpoints are tested first, which is cheap. Otherwise every calendar day in between
		/// is walked. Reversed arguments are swapped, and in that case the time-of-day parts are
		/// kept, not truncated.
		/// </summary>
		internal bool IsAnyDayInDateRangeEnabled( DateTime startDate, DateTime endDate )
		{
			if ( this.CalendarInfo.IsDateEnabled( startDate ) || this.CalendarInfo.IsDateEnabled( endDate ) )
				return true;

			DateTime date = startDate.Date;
			DateTime end = endDate.Date;

			if ( startDate > endDate )
			{
				date = endDate;
				end = startDate;
			}

			while( date <= end )
			{
				if ( true == this.CalendarInfo.IsDateEnabled( date ) )
					return true;

				date = date.AddDays( 1 );
			}

			return false;
		}
		#endregion //IsAnyDayInDateRangeEnabled

		#region GetFormattedAppointmentTime
		internal static string GetFormattedAppointmentTime( Appointment appointment, bool endTime )
		{
			if ( null == appointment || appointment.AllDayEvent )
				return string.Empty;

			string amDesignator = CultureInfo.CurrentCulture.DateTimeFormat.AMDesignator.ToLower( CultureInfo.CurrentCulture );
			string pmDesignator = CultureInfo.CurrentCulture.DateTimeFormat.PMDesignator.ToLower( CultureInfo.CurrentCulture );

			// Stripped formatting to remove am/pm and seconds
			string timeFormat = CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern;

			// Removes seconds and the AM/PM designator from the culture's long time pattern. The
			// designator is appended afterwards in lower case and with no space, and only for
			// 12-hour patterns.
			ReplaceIfNotInsideLiteralString("s", string.Empty, ref timeFormat);
			ReplaceIfNotInsideLiteralString("t", string.Empty, ref timeFormat);
			StripLiteralsOffEndsOfTimeFormatString( ref timeFormat );
			
			// A lowercase 'h' means a 12-hour clock, which needs am or pm to be unambiguous. 'H'
			// is 24-hour and gets no designator.
			bool addAMPM = UltraScheduleControlBase.ContainsChar(timeFormat, 'h');

			string timeText = ( endTime ? appointment.EndDateTime : appointment.StartDateTime ).ToString(timeFormat);

			if (addAMPM)
			{
				if ( ( endTime ? appointment.EndDateTime : appointment.StartDateTime ).Hour < 12 )
				{
					timeText += amDesignator;
				}
				else
					timeText += pmDesignator;
			}

			return timeText;
		}
		#endregion //GetFormattedAppointmentTime

		#region GetAppointmentToolTipText
		/// <summary>
		/// Builds "start-end subject (location)". It is empty for all-day events and for null, and
		/// the subject and location are added only when they are non-empty.
		/// </summary>
		internal static string GetAppointmentToolTipText( Appointment appointment )
		{
			if ( null == appointment || appointment.AllDayEvent )
				return string.Empty;

			string timeText = UltraScheduleControlBase.GetFormattedAppointmentTime( appointment, false );

			timeText += "-";
			timeText += UltraScheduleControlBase.GetFormattedAppointmentTime( appointment, true );

			string text = timeText;

			if ( null != appointment.Subject && appointment.Subject.Length > 0 )
			{
				text += " " + appointment.Subject;
			}

			if ( null != appointment.Location && appointment.Location.Length > 0 )
			{
				text += " (" + appointment.Location + ")";
			}

			return text;
		}
		#endregion //GetAppointmentToolTipText

		#region CleanTimeFormatForAppointment
		/// <summary>
		/// Time counterpart of the date trim: the ends must be h, H, m, s, t or a quote. Example:
		/// after seconds and t are removed, "h:mm: " trims to "h:mm".
		/// </summary>
		internal static void StripLiteralsOffEndsOfTimeFormatString( ref string val )
		{
			if( val == null || val.Length == 0 )
				return;

			if( !val.EndsWith("h") && !val.EndsWith("H") && !val.EndsWith("m") && !val.EndsWith("s") &&!val.EndsWith("t") && !val.EndsWith("'") )
			{
				val = val.Substring( 0, val.Length - 1 );
				StripLiteralsOffEndsOfTimeFormatString( ref val );
			}

			if( !val.StartsWith("h") && !val.StartsWith("H") && !val.StartsWith("m") && !val.StartsWith("s")&& !val.StartsWith("t") && !val.StartsWith("'") )
			{
				val = val.Substring( 1, val.Length - 1 );
				StripLiteralsOffEndsOfTimeFormatString( ref val );
			}
		}
		#endregion //CleanTimeFormatForAppointment

		#region CleanFormatString
		// Removes any malformed literals, or device specific characters.
		// 
		internal static void CleanFormatString( ref string formatString )
		{
            if (formatString == null || formatString.Length == 0)
                return;

			try
			{	
				char beginEndToken = '\'';
				int beginEndTokenCount = 0;
				
				// Count all the instances of the ' char within the format string.
				for (int x = 0; x < formatString.Length; x++)
				{
					if (formatString[x] == beginEndToken)
						beginEndTokenCount++;
				}

				// If the count is 1, there is invalid usage, so remove the char.
				if (beginEndTokenCount == 1)
				{
					formatString = formatString.Replace(@"'", string.Empty);
				}
				else if ((beginEndTokenCount% 2) != 0)	// Count is the odd, this is also invalid.
				{
					// Reverse parse all the chars
					for (int x = formatString.Length-1; x > 0; x--)
					{
						if (formatString[x] == beginEndToken)
						{
							if (x == 0)						// Char is the first char, strip it.
							{
								formatString = formatString.Substring(1, formatString.Length-1);
								return;
							}
							else if (x == formatString.Length-1)	// Char is the last char, strip it
							{
								formatString = formatString.Substring(0, formatString.Length-1);
								return;
							}
							else  	// Strip the offending char.
							{
								formatString = formatString.Substring(0, x) + formatString.Substring(x+1, formatString.Length-(x+1));
							}
						}
					}
				}
            } 
            finally
            {
                // We never want to include the back slash, depending on the device
                // and the language it may represent the currency symbol.
                formatString = formatString.Replace(@"\", string.Empty );
            }
		}
		#endregion //CleanFormatString

		#region IsMonthAlternate
		/// <summary>
		/// Alternates by month parity relative to today's month. The month just before or after the
		/// current one is "alternate", and the month two away is not.
		/// </summary>
		internal static bool IsMonthAlternate( DateTime date )
		{
			DateTime today = DateTime.Today;

			int todayMonth = today.Month % 2;
			int shownMonth = date.Month % 2;

			return ( todayMonth != shownMonth );
		}
		#endregion //IsMonthAlternate

		#region ReplaceIfNotInsideLiteralString
		/// <summary>
		/// Replaces oldValue only outside single-quoted literals. After splitting on the quote
		/// character, the even-index parts are outside quotes and the odd-index parts are inside.
		/// Example: "dddd 'dddd'" with "dddd" -&gt; "X" becomes "X 'dddd'". Matching is plain
		/// substring replacement, so "ddd" also matches within "dddd".
		/// </summary>
		internal static void ReplaceIfNotInsideLiteralString( string oldValue, string newValue, ref string val )
		{
			if( val == null || val.Length == 0 )
				return;

			// cannot create const char[] so we have to do this long hand
			char[] charDelimiter = new char[1];
			charDelimiter[0] = '\'';
			string[] parts = val.Split( charDelimiter );

			// If there are only 2 elements in the parts array then it only means that 
			// there is one ( in the string, which will not always be a problem.  So
			// in that case we want to do nothing except clean up just in case there
			// are escape chars.
			if( parts.Length == 2 )
			{
				val = val.Replace( charDelimiter[0].ToString(), string.Empty );
				return;
			}

			bool bInLiteralString = false;

			//now check every part to see if the odd index elements
			int i;
			for( i = 0; i < parts.Length; i++ )
			{
				if( i % 2 == 1 )
				{
					bInLiteralString = true;
				}
				else
				{
					bInLiteralString = false;
				}

				if( !bInLiteralString )
				{
					parts[i] = parts[i].Replace( oldValue, newValue );
				}
			}

			string s = string.Empty;
			char endToken = charDelimiter[0];
			for( int index = 0; index < parts.Length; index++ )
			{
				// Add a " ( ONLY IF:
				//		- the val string starts with an "
				//		- if this is the first element.
				//
				// OR if:
				//		- the val string ends with an "
				//		- this is the last element.
				//
				if( 
					( val.StartsWith( endToken.ToString() ) && index == 0 )
					| 
					( val.EndsWith( endToken.ToString() ) && index == parts.Length-1 ) 
					)
				{
					s += endToken;
				}
				else if ( index == parts.Length-1 && !val.EndsWith(endToken.ToString()) )
				{
					s += parts[index];
				}
				else
				{
				
					s += parts[index] + endToken;
				}
			}

			// Rebuilding the string can leave a doubled quote at the end, and one of the two is
			// dropped.
			if ( s.Length > 1 && s.Substring(s.Length-2, 2) == endToken.ToString() + endToken.ToString() )
				s = s.Substring(0, s.Length-1);

			val = s;
		}
		#endregion //ReplaceIfNotInsideLiteralString

		#region StripYearPortionFromFormatString
		/// <summary>
		/// The regex path is tried first, and any exception it throws falls through to the
		/// culture-pattern heuristics below. On success the method returns without using them.
		/// </summary>
		internal static void StripYearPortionFromFormatString( ref string formatString )
		{
			try
			{
				// We're going to try to use a regular expression to remove the year.
				formatString = UltraScheduleControlBase.RemoveYear( formatString );
			
				return; 
			}
			catch{}

			// With no quoted literals present, every 'y' can be removed blindly.
			if( !UltraScheduleControlBase.ContainsChar( formatString, '\'' ) )
			{
				formatString = formatString.Replace( "y", string.Empty );
				return;
			}

			string yearPattern = string.Empty;
			string yearMonthPattern = CultureInfo.CurrentCulture.DateTimeFormat.YearMonthPattern;
			string monthDayPattern = CultureInfo.CurrentCulture.DateTimeFormat.MonthDayPattern;
			string dateTimePattern = CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern;

			string tempStr = monthDayPattern;

			int index = -1;
			bool found = false;
			// Shortens the month-day pattern one character at a time until it matches a substring
			// of the year-month pattern. The matched part is the month portion they share. An
			// empty match ends the loop with found still false.
			while( tempStr.Length > 0 )
			{
				index = yearMonthPattern.IndexOf( tempStr );
				if ( index >= 0 )
				{
					found = true;
					break;
				}

				tempStr = tempStr.Substring( 0, tempStr.Length - 1 );
			}

			if( !found )
			{
				// In some cases we just can't seem to pin it down.
				// This is just a stop-gap to get us out of trouble.
				UltraScheduleControlBase.ReplaceIfNotInsideLiteralString( "y", string.Empty, ref formatString );
			}
			else
			{
				yearPattern = yearMonthPattern;

				// Taking the shared month portion out of the year-month pattern leaves the year
				// portion with its separators, which is then removed from the format string.
				yearPattern = yearPattern.Replace( tempStr, string.Empty );

				formatString = formatString.Replace( yearPattern, string.Empty );
				UltraScheduleControlBase.ReplaceIfNotInsideLiteralString( "y", string.Empty, ref formatString );
			}
		}

		/// <summary>
		/// Removes year tokens by tokenizing the format with a regex. Separators and literals are
		/// buffered after the last month or day token, so a year token can truncate the separators
		/// that led up to it. Example: "d/M/yyyy" gives "d/M", and "yyyy-MM-dd" gives "MM-dd"
		/// because separators right after the year are skipped.
		/// </summary>
		private static string RemoveYear( string format )
		{
			// This is the regex thingy that finds all our culturalized strings
			
			string regEx = @"(?<literals>('[^']*'))|(?<year>[y]+)|(?<month>[M]+)|(?<era>gg)|(?<day>d+)|(?<separator>[/,.]+)|(?<whitespace>[\f\n\r\t\v\x85\p{Z}]+)|(?<other>[^\f\n\r\t\v\x85\p{Z}'Mdgy]+)";


			// ExplicitCapture keeps only the named groups as captures, so every group index that
			// GroupNameFromNumber resolves maps to one of the named token kinds.
			Regex theRegex = new Regex(regEx, RegexOptions.ExplicitCapture );

			// we found a single date format but it had separators in it.  
			// keep the separators but remove the year
            MatchCollection formatMatches = theRegex.Matches(format);

			// this is the new format string
			StringBuilder sb = new StringBuilder();

			int lastValidPosition = -1;
			int separatorPosition = -1;

			// set once a year has been removed so that the separators following it
			// are dropped until the next month or day part
			bool skipSeparators = false;
			

			// walk the matches
			foreach(Match matches in formatMatches )
			{
				// foreach of the match parts
				for(int i = 0; i < matches.Groups.Count; i++ )
				{
					Group match = matches.Groups[i];

					// only include non empty match groups
					if(match.Success && match.GetType() != typeof(Match))
					{
						// this is the type of match we are evaulating
						string type = theRegex.GroupNameFromNumber(i);

						switch(type)
						{
							case "year":

								// remove everything after the last valid case
								if(lastValidPosition >= 0)
								{
									// truncate the if all we have is white space, separators and quotes
									sb.Remove(lastValidPosition, sb.Length - lastValidPosition );
								}

								// don't collect any more info until we hit a treatable part
								skipSeparators = true;
								break;

							case "month":
							case "day":

								skipSeparators = false;

								// Two month or day tokens with nothing kept between them, for
								// instance after a year and its separators were removed, get a
								// space so that they do not run together.
								if(separatorPosition == sb.Length)
								{
									sb.Append(' ');
								}

								sb.Append(match.Value);
								separatorPosition = sb.Length;

								// don't truncate on the next iteration
								lastValidPosition = -1;
								break;

							case "separator":
							case "literals":
							case "whitespace":
							case "other":

								if(!skipSeparators)
								{
									if(lastValidPosition == -1 )
									{
										lastValidPosition = sb.Length;
									}

									sb.Append(match.Value);
								}

								break;
   
						}
					}
				}
			}

			// return the work
			return sb.ToString();
		}

		#endregion //StripYearPortionFromFormatString
		#region IsFormActive
		/// <summary>
		/// For MDI apps, the form counts as active when it is the active MDI child of its parent,
		/// even if the parent is what Form.ActiveForm reports.
		/// </summary>
		internal static bool IsFormActive(Form form)
		{
			if (form == null)
				return false;

			// if the owner form is active (or the ActiveForm) return true
			//
			if (form == Form.ActiveForm)
				return true;

			// for MDI apps, if this is an MDIChild form, return true if the form is the 
			// active MDIChild of its MDI parent
			//
			if (form.IsMdiChild && 
				form.MdiParent != null &&
				form == form.MdiParent.ActiveMdiChild)
				return true;

			return false;
		}
		#endregion //IsFormActive

		#region GetFirstLineOfString
		/// <summary>
		/// Returns the text up to the first '\n'. A preceding '\r' is kept, and null gives an empty
		/// string.
		/// </summary>
		internal static string GetFirstLineOfString( string text )
		{
			if( text == null || text.Length == 0 )
				return string.Empty;

			bool ret = false;
			int i = 0;

			for( i = 0; i < text.Length; i++ )
			{
				if( text[i] == '\n' )
				{
					ret = true;
					break;
				}
			}

			// line feed is not found, return the same stuff we came in with
			if(!ret)
			{
				return text;

			}
			else
				// line feed was found, return the text before it
				return text.Substring(0, i);
		}
		#endregion //GetFirstLineOfString

		#region Properties

		#region IsDesignMode
		/// <summary>
		/// Internal method to make the DesignMode property of the Control visible.
		/// </summary>
		internal bool IsDesignMode
		{
			get
			{
				return this.DesignMode;
			}
		}
		#endregion IsDesignMode

		#region EditorInfoProvider
		internal IEmbeddableEditorOwner EditorInfoProvider
		{
			get
			{
				return this as IEmbeddableEditorOwner;
			}
		}
		#endregion //EditorInfoProvider

        #endregion Properties

        #region ISupportInitialize

        void ISupportInitialize.BeginInit()
        {
            this.isInitializing = true;
            this.OnBeginInit();
        }

        void ISupportInitialize.EndInit()
        {
            this.isInitializing = false;
            this.OnEndInit();
        }

        /// <summary>
        /// Called to notify the control that a new initialization specified in the call to 
        /// ISupportInitialize.BeginInit is entered.
        /// </summary>
        protected virtual void OnBeginInit() { }
        
        
        /// <summary>
        /// Called to notify the control that the initialization specified in the call to 
        /// ISupportInitialize.EndInit is exited.
        /// </summary>
        protected virtual void OnEndInit() { }

        /// <summary>
        /// Returns true if ISupportInitialize.BeginInit is called but ISupportInitialize.EndInit method hasn't been called yet.
        /// </summary>
        internal bool IsInitializing{ get { return this.isInitializing; } }


		#endregion

		#region ShouldDirtyElementsOnAppearancePropChange
		/// <summary>
		/// Returns false when propId is one of the listed paint-only flags, or is zero, because the
		/// bitwise test (propId &amp; flag) == propId holds for any subset of a flag. Changes to
		/// any other property require the elements to be dirtied.
		/// </summary>
		internal static bool ShouldDirtyElementsOnAppearancePropChange( AppearancePropIds propId )
		{
			if ( ( propId & AppearancePropIds.BackColor ) == propId ||
				( propId & AppearancePropIds.BackColorDisabled ) == propId ||
				( propId & AppearancePropIds.BackHatchStyle ) == propId ||
				( propId & AppearancePropIds.BackGradientStyle ) == propId ||
				( propId & AppearancePropIds.BackGradientAlignment ) == propId ||
				( propId & AppearancePropIds.BorderAlpha ) == propId ||
				( propId & AppearancePropIds.BorderColor ) == propId ||
				( propId & AppearancePropIds.BorderColor2 ) == propId ||
				( propId & AppearancePropIds.BorderColor3DBase ) == propId ||
				( propId & AppearancePropIds.ForeColor ) == propId ||
				( propId & AppearancePropIds.ForeColorDisabled ) == propId ||
				( propId & AppearancePropIds.FontData ) == propId ||
				( propId & AppearancePropIds.Image ) == propId ||
				( propId & AppearancePropIds.ImageHAlign ) == propId ||
				( propId & AppearancePropIds.ImageVAlign ) == propId )
			{
				return false;
			}
			
			return true;
		}
		#endregion //ShouldDirtyElementsOnAppearancePropChange

		 #region ThemesActive
		 internal bool ThemesActive
		 {
		 	get
		 	{
		 		return this.SupportThemes && XPThemes.ThemesSupported && XPThemes.IsThemeActive && XPThemes.AppControlsThemeThemed;
		 	}
		 }
		 #endregion
		
		#region TodayBorderColor
		internal System.Drawing.Color TodayBorderColor
		{
			get
			{
		        // The Standard view style draws no special border for today.
		        if (this.CalendarLook.ViewStyle == ViewStyle.Standard)
		        {
		            return Color.Empty;
				}

				// An explicitly set today-header border color takes priority over the Outlook 2003
				// default.
				if ( this.CalendarLook.HasTodayHeaderAppearance && this.CalendarLook.TodayHeaderAppearance.HasPropertyBeenSet ( AppearancePropFlags.BorderColor ) )
					return this.CalendarLook.TodayHeaderAppearance.BorderColor;

				return Outlook2003Colors.GetTodayBorderColor( this.SupportThemes );
			}
		}
		#endregion //TodayBorderColor
	}
}
