using System;
using System.Drawing;
using System.ComponentModel;
using System.Globalization;
using System.Reflection;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using System.Runtime.Serialization.Formatters.Soap;

using System.ComponentModel.Design.Serialization;

using Infragistics.Shared;
using Infragistics.Shared.Serialization;
using Infragistics.Win;
using Infragistics.Win.UltraWinSchedule.Serialization;


namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// <b>Appointment</b> is a ScheduleActivity. Appointments specify Subject, Location, StartDateTime, EndDateTime, BarColor, AllDayEvent, and
	/// can have an Action and Reminder.  Use the ultraCalendar AppointmentDialog to allow end users to modify Appointments.
	/// </summary>
	/// <seealso cref="ScheduleActivity"/>
	/// <seealso cref="AppointmentAction"/>
	[Serializable()]
	[TypeConverter(typeof(Appointment.AppointmentTypeConverter))]
	public partial class Appointment : SubObjectBase, ISerializable, ISelectableItem, IDeserializationCallback, IEditableActivity, ICloneable
	{
		#region Member Variables

		private UltraCalendarInfo	  owningCalendarInfo      = null;
		internal AppointmentDialog	  apptDialog              = null;
		internal ReminderDialog       reminderDialog          = null;

		private AppearanceHolder	  appearanceHolder        = null;
		private Reminder			  reminder                = null;
		private Day                   day                     = null;
		private AppointmentAction     action                  = null;
		internal					  bool allDayEvent        = allDayEventDefault;
		internal                      Color barColor          = barColorDefault;
		private DateTime              startDateTime;
		private DateTime              endDateTime;
		private string				  subject;
		private string				  location;
		private string				  description             = descriptionDefault;
		internal                      bool locked             = lockedDefault;
		internal                      bool visible            = visibleDefault;

		private TimeElapsedEventHandler timeElapsedEventHandler = null;
		private bool                    timerAttached           = false;
		private bool                    isBeingReparented       = false;

		internal static Color    barColorDefault = Color.Blue;
		private static bool      allDayEventDefault = false;
		private static string    locationDefault = ""; 
		private static string    descriptionDefault = ""; 
		private static bool      lockedDefault = false; 
		private static bool      visibleDefault = true; 

		private UltraScheduleControlBase editModeControl = null;
		private object editorContext = null;
		private int originalIndex = 0;

		#endregion //Member Variables

		#region Constructors

		/// <summary>
		/// Constructs an Appointment
		/// </summary>
		/// <param name="startDateTime">DateTime to start the Appointment</param>
		/// <param name="endDateTime">DateTime to end the Appointment</param>
		/// <remarks>
		/// <p class="body">Use the StartDateTime and EndDateTime properties of an Appointment to specify a range of time.</p>
		/// </remarks>
		public Appointment(DateTime startDateTime, DateTime endDateTime)
		{
			if (endDateTime < startDateTime)
			{
				throw new ArgumentException(SR.GetString("LE_ArgumentException_0"));
			}

			GC.SuppressFinalize(this);
			Reset();
			this.startDateTime = startDateTime;
			this.endDateTime = endDateTime;
		}

		internal Appointment(UltraCalendarInfo owningCalendarInfo, DateTime startDateTime, DateTime endDateTime, string subject)
		{
			GC.SuppressFinalize(this);
			Reset();

			this.owningCalendarInfo = owningCalendarInfo;
			this.startDateTime = startDateTime;
			if (endDateTime < startDateTime)
				this.endDateTime = startDateTime.AddMinutes(30);
			else
				this.endDateTime = endDateTime;

			this.subject = subject;
		}

		#endregion Constructors

		#region Reset Methods

		/// <summary>
		/// Resets appointment properties to their default values.
		/// </summary>
		/// <remarks>
		/// <p class="body">Invoking the Reset method explicitly sets the property values to their defaults. This enables dynamic resetting of the appearance.</p>
		/// </remarks>
		/// <seealso cref="AppearanceBase.Reset"/>
		public void Reset()
		{
			this.ResetAction();
			this.ResetAppearance();
			this.ResetDay();
			this.ResetStartDateTime();
			this.ResetEndDateTime();
			this.ResetAllDayEvent();
			this.ResetBarColor();
			this.ResetSubject();
			this.ResetLocation();
			this.ResetLocked();
			this.ResetVisible();
			this.ResetDescription();
			this.ResetReminder();
		}

		/// <summary>
		/// Returns whether any of the properties of the Appointment objec have been modified
		/// </summary>
		/// <returns>Boolean indicating if any property has been modified</returns>
		public bool ShouldSerialize()
		{
			return this.ShouldSerializeAction()
				|| this.ShouldSerializeAppearance()
				|| this.ShouldSerializeAllDayEvent()
				|| this.ShouldSerializeBarColor()
				|| this.ShouldSerializeSubject()
				|| this.ShouldSerializeLocation()
				|| this.ShouldSerializeTag()
				|| this.ShouldSerializeReminder()
				|| this.ShouldSerializeLocked()
				|| this.ShouldSerializeVisible()
				|| this.ShouldSerializeDescription();
		}

		#endregion ResetMethods

		#region Serialization

		/// <summary>
		/// Construct an Appointment from a serialization stream.
		/// </summary>
		/// <param name="info">SerializationInfo to read properties from.</param>
		/// <param name="context">StreamingContext to determine target context.</param>
		protected Appointment(SerializationInfo info, StreamingContext context)
		{
			this.owningCalendarInfo = null;
			this.appearanceHolder = null;
			this.reminder = null;
			this.day = null;
			this.allDayEvent = false;
			this.barColor = barColorDefault;
			this.description = "";
			this.locked = false;
			this.visible = true;
			this.action = null;
			this.timeElapsedEventHandler = null;
			this.timerAttached = false;
			this.apptDialog = null;
			this.isBeingReparented = false;
			this.reminderDialog = null;
			this.editModeControl = null;
			this.editorContext = null;
			this.originalIndex = 0;

			this.Reset();

			SerializationEntry entry;
			SerializationInfoEnumerator iEnum = info.GetEnumerator();

			while (iEnum.MoveNext())
			{
				entry = (SerializationEntry) iEnum.Current;

				switch (entry.Name)
				{
					case "OriginalIndex":
						this.originalIndex = (int)Utils.DeserializeProperty(entry, typeof(int), this.OriginalIndex);
						break;
					case "Action":
						this.action = (AppointmentAction)Utils.DeserializeProperty(entry, typeof(AppointmentAction), this.action);	
						break;
					case "Appearance":
						this.appearanceHolder = (AppearanceHolder)Utils.DeserializeProperty(entry, typeof(AppearanceHolder), this.appearanceHolder);	
						break;
					case "AllDayEvent":
						this.allDayEvent = (bool)Utils.DeserializeProperty(entry, typeof(bool), this.allDayEvent);	
						break;
					case "BarColor":
						this.barColor = (Color)Utils.DeserializeProperty(entry, typeof(Color), this.barColor);	
						break;
					case "Subject":
						this.subject = (string)Utils.DeserializeProperty(entry, typeof(string), this.subject);	
						break;
					case "Location":
						this.location = (string)Utils.DeserializeProperty(entry, typeof(string), this.location);	
						break;
					case "StartDateTime":
						this.startDateTime = (DateTime)Utils.DeserializeProperty(entry, typeof(DateTime), this.startDateTime);	
						break;
					case "EndDateTime":
						this.endDateTime = (DateTime)Utils.DeserializeProperty(entry, typeof(DateTime), this.endDateTime);	
						break;
					case "Tag":
						this.DeserializeTag(entry);
						break;
					case "Description":
						this.description = (string)Utils.DeserializeProperty(entry, typeof(string), this.description);	
						break;
					case "Reminder":
						this.reminder = (Reminder)Utils.DeserializeProperty(entry, typeof(Reminder), this.reminder);	
						break;
				}

			}
		}

		/// <summary>
		///  Serializes this Appointment into a SerializationInfo object.
		/// </summary>
		/// <param name="info">The SerializationInfo to populate with data.</param>
		/// <param name="context">The destination for this serialization.</param>
		void ISerializable.GetObjectData(SerializationInfo info, StreamingContext context)
		{
			if (this.ShouldSerializeAction())
				Utils.SerializeProperty(info, "Action", this.action);

			if (this.ShouldSerializeAppearance())
				Utils.SerializeProperty(info, "Appearance", this.appearanceHolder);

			if (this.ShouldSerializeAllDayEvent())
				Utils.SerializeProperty(info, "AllDayEvent", this.allDayEvent);

			if (this.ShouldSerializeBarColor())
				Utils.SerializeProperty(info, "BarColor", this.barColor);

			if (this.ShouldSerializeSubject())
				Utils.SerializeProperty(info, "Subject", this.subject);

			if (this.ShouldSerializeLocation())
				Utils.SerializeProperty(info, "Location", this.location);

			this.SerializeTag(info);

			if (this.ShouldSerializeDescription())
				Utils.SerializeProperty(info, "Description", this.description);

			Utils.SerializeProperty(info, "StartDateTime", this.startDateTime);
			Utils.SerializeProperty(info, "EndDateTime", this.endDateTime);

			if (this.ShouldSerializeReminder())		
				Utils.SerializeProperty(info, "Reminder", this.reminder);	

			Utils.SerializeProperty(info, "OriginalIndex", this.OriginalIndex);	



			this.GetObjectData(info, context);
		}

		/// <summary>
		/// Invoked during serialization so derived classes can add their own data.
		/// </summary>
		/// <param name="info">The SerializationInfo to populate with data.</param>
		/// <param name="context">The destination for this serialization.</param>
		protected virtual void GetObjectData(SerializationInfo info, StreamingContext context)
		{
		}

		/// <summary>
		/// Invoked when deserialization of the object graph has completed.
		/// </summary>
		/// <param name="sender">The object that initiated the callback.</param>
		protected virtual void OnDeserialization(object sender)
		{
		}
		
		#endregion //Serialization

		#region InitCalendarInfo
		internal void InitCalendarInfo(UltraCalendarInfo calendarInfo)
		{
			owningCalendarInfo = calendarInfo;
			if (owningCalendarInfo != null && appearanceHolder != null)
				appearanceHolder.Collection = this.CalendarInfo.Appearances;
			if (action != null)
				action.InitCalendarInfo(owningCalendarInfo, this);

			if (this.reminder != null)
				this.reminder.InitAppointment(this);

			CheckTimer();
		}
		#endregion

		#region Action
		/// <summary>
		/// <P class="body">Returns or sets the Action assigned to the Appointment.</P>
		/// </summary>
		/// <remarks>
		/// <P class="body">The Action has to be within a valid range (between StartDateTime and EndDateTime) in order for the action to be executed.  
		/// When an Action is Invoked, AppointmentActionInvoked is called for each Appointment that was invoked by the action.</P>
		/// </remarks>
		/// <seealso cref="Infragistics.Win.UltraWinSchedule.AppointmentAction"/>
		[ LocalizedDescription("LD_Appointment_P_Action") ]
		[ LocalizedCategory("LC_Behavior") ]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public AppointmentAction Action
		{
			get
			{
				if (action == null)
				{
					action = new AppointmentAction(this.owningCalendarInfo, this);
					action.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return action;
			}
			set
			{
				if (value != action)
				{
					if (action != null)
						action.SubObjectPropChanged -= this.SubObjectPropChangeHandler;

					if (action != null)
					{
						if (value != null && (value.CalendarInfo != null && value.CalendarInfo != this.CalendarInfo
							|| value.Appointment != null && value.Appointment != this))
						{
							this.action = value.Clone();
						}
						else
							action = value;
					}
					else
						action = value;

					if (action != null)
					{
						action.SubObjectPropChanged += this.SubObjectPropChangeHandler;
						action.InitCalendarInfo(this.CalendarInfo, this);
					}
					CheckTimer();
					NotifyPropChange(PropertyIds.Action);
				}
			}
		}
		/// <summary>
		/// Indicates if the Action property needs persistence.
		/// </summary>
		/// <returns>True if the Action property has been modified and needs to be persisted, false if the value of the Action property is the same as the default value and does not need to be persisted.</returns>
		protected bool ShouldSerializeAction()
		{
			return this.action != null;
		}
		/// <summary>
		/// Resets the Action property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetAction()
		{
			if (null != action)
			{
				action.Reset();
				NotifyPropChange(PropertyIds.Action);
			}
		}

		#endregion //Action

		#region Appearance
		/// <summary>
		/// <P class="body">Returns or sets the AppearanceBase that determines the visual properties of an appointment. </P>
		/// </summary>
		/// <remarks>
		/// <P class="body">The Appearance property determines the visual attributes an Appointment when it is drawn. Once the 
		/// Appearance property has been set, its members can be specified as part of the Appointment. The HasAppearance 
		/// property must be checked prior to getting the Appearance property.</P>
		/// </remarks>
		/// <seealso cref="HasAppearance" />
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public AppearanceBase Appearance
		{
			get
			{
				if (appearanceHolder == null)
				{
					appearanceHolder = new AppearanceHolder();
					appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				if ( this.CalendarInfo != null )
					appearanceHolder.Collection = this.CalendarInfo.Appearances;

				return appearanceHolder.Appearance;
			}
			set
			{
				if (null == appearanceHolder || 
					false == appearanceHolder.HasAppearance || 
					value != appearanceHolder.Appearance)
				{
					if (appearanceHolder == null)
					{
						appearanceHolder = new AppearanceHolder();
						appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}
					if ( this.CalendarInfo != null )
						appearanceHolder.Collection = this.CalendarInfo.Appearances;

					appearanceHolder.Appearance = value;
					NotifyPropChange(PropertyIds.Appearance);
				}
			}
		}

		/// <summary>
		/// Indicates if an Appearance object has been created for this Appointment.
		/// </summary>
		/// <remarks>
		/// HasAppearance will return true if an Appearance object has been created 
		/// for this Appointment.
		/// </remarks>
		/// <seealso cref="AppearanceBase"/>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public bool HasAppearance
		{
			get
			{
				return (appearanceHolder != null && appearanceHolder.HasAppearance);
			}
		}
		/// <summary>
		/// Indicates if the Appearance property needs persistence.
		/// </summary>
		/// <returns>True if the Appearance property has been modified and needs to be persisted, false if the value of the Appearance property is the same as the default value and does not need to be persisted.</returns>
		protected bool ShouldSerializeAppearance()
		{
			return HasAppearance && this.appearanceHolder.ShouldSerialize();
		}
		/// <summary>
		/// Resets the Appearance property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetAppearance()
		{
			if (HasAppearance)
			{
				this.appearanceHolder.Reset();
				NotifyPropChange(PropertyIds.Appearance);
			}
		}

		#endregion //Appearance

		#region AllDayEvent

		/// <summary>
		/// <P class="body">Returns or sets whether an appointment is all day event.</P>
		/// </summary>
		/// <remarks>
		/// <P class="body">Setting this property to true denotes an Appointment as an all day event. All day events require an explicit date change using DayView.AllEventsDay.</P>
		/// </remarks>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LD_Appointment_P_AllDayEvent")]
		public bool AllDayEvent
		{
			get
			{
				return allDayEvent;
			}
			set
			{
				if (value != allDayEvent)
				{
					this.allDayEvent = value;
					NotifyPropChange(PropertyIds.AllDayEvent);
				}
			}
		}

		/// <summary>
		/// Resets the AllDayEvent property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetAllDayEvent()
		{
			AllDayEvent = allDayEventDefault;
		}

		#endregion //AllDayEvent

		#region BarColor
		/// <summary>
		/// <P class="body">Returns or sets the color that is displayed in the BarColor indicator region of the AppointmentHandle.</P>
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_Appointment_P_BarColor")]
		public Color BarColor
		{
			get
			{
				return barColor;
			}
			set
			{
				if (value != barColor)
				{
					this.barColor = value;
					NotifyPropChange(PropertyIds.BarColor);
				}
			}
		}
		/// <summary>
		/// Indicates if the BarColor property needs persistence.
		/// </summary>
		/// <returns>True if the BarColor property has been modified and needs to be persisted, false if the value of the BarColor property is the same as the default value and does not need to be persisted.</returns>
		protected bool ShouldSerializeBarColor()
		{
			return !( barColor == barColorDefault );
		}
		/// <summary>
		/// Resets the BarColor property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetBarColor()
		{
			BarColor = barColorDefault;
		}

		#endregion //BarColor

		#region EndDateTime
		/// <summary>
		/// <P class="body">Returns or sets the ending DateTime of an Appointment.</P>
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_Appointment_P_EndDateTime")]
		public DateTime EndDateTime
		{
			get
			{
				return endDateTime;
			}
			set
			{
				DateTime newVal = UltraCalendarInfo.RemoveSeconds(value);
				
				if (newVal != endDateTime)
				{
					if (newVal < startDateTime)
						startDateTime = newVal;					

					endDateTime = newVal;
					NotifyPropChange(PropertyIds.EndDateTime);
				}
			}
		}

		/// <summary>
		/// Resets the EndDateTime property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetEndDateTime()
		{
			EndDateTime = UltraCalendarInfo.RemoveSeconds(startDateTime.AddMinutes(30));
		}

		#endregion //EndDateTime

		#region StartDateTime

		/// <summary>
		/// <P class="body">Returns or sets the starting DateTime of the Appointment.</P>
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_Appointment_P_StartDateTime")]
		public DateTime StartDateTime
		{
			get
			{
				return this.startDateTime;
			}
			set
			{
				DateTime newVal = UltraCalendarInfo.RemoveSeconds(value);
					
				if (newVal != startDateTime)
				{
					if (newVal > endDateTime)
						this.endDateTime = newVal;
					
					this.startDateTime = newVal;	
					this.day = null;
						NotifyPropChange(PropertyIds.StartDateTime);
				}
			}
		}

		/// <summary>
		/// Resets the StartDateTime property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetStartDateTime()
		{
			if ( this.startDateTime != SetDefaultAppointmentTime(DateTime.Today) )
			{
				startDateTime = SetDefaultAppointmentTime(DateTime.Today);
				NotifyPropChange(PropertyIds.StartDateTime);
				if (startDateTime > endDateTime)
					ResetEndDateTime();
			}
		}
		#endregion //StartDateTime

		#region Subject
		/// <summary>
		/// <P class="body">Returns or sets the text to be displayed as the AppointmentHandle's caption.</P>
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_Appointment_P_Subject")]
		public string Subject
		{
			get
			{
				return subject;
			}
			set
			{
				if (value != subject)
				{
					this.subject = value;
					NotifyPropChange(PropertyIds.Subject);
				}
			}
		}
		static string DefaultSubject
		{
			get { return SR.GetString("DefaultAppointmentSubject"); }
		}

		/// <summary>
		/// Indicates if the Subject property needs persistence.
		/// </summary>
		/// <returns>True if the Subject property has been modified and needs to be persisted, false if the value of the Subject property is the same as the default value and does not need to be persisted.</returns>
		protected bool ShouldSerializeSubject()
		{
			return subject != DefaultSubject;
		}
		/// <summary>
		/// Resets the Subject property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetSubject()
		{
			Subject = DefaultSubject;
		}

		#endregion //Subject

		#region Location
		/// <summary>
		/// <P class="body">Returns or sets the location it is taking place</P>
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_Appointment_P_Location")]
		public string Location
		{
			get
			{
				return location;
			}
			set
			{
				if (value != location)
				{
					this.location = value;
					NotifyPropChange(PropertyIds.Location);
				}
			}
		}
		/// <summary>
		/// Indicates if the Location property needs persistence.
		/// </summary>
		/// <returns>True if the Location property has been modified and needs to be persisted, false if the value of the Location property is the same as the default value and does not need to be persisted.</returns>
		protected bool ShouldSerializeLocation()
		{
			return location != locationDefault;
		}
		/// <summary>
		/// Resets the Location property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetLocation()
		{
			Location = locationDefault;
		}

		#endregion //Location

		#region Reminder
		/// <summary>
		/// <P class="body">Return or Sets the Reminder info.</P>
		/// </summary>
		/// <remarks>
		/// <P class="body">Reminders can be created, and turned on and off with this property.  The HasReminder property should be checked before attempting
		/// to access the reminder property.</P>
		/// </remarks>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LD_Appointment_P_Reminder")]
		public Reminder Reminder
		{
			get
			{
				if (reminder == null)
				{					
					reminder = new Reminder(this);
					reminder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
					
				return reminder;
			}
			set
			{
				if (reminder == null || value != reminder)
				{
					if (reminder != null)
						reminder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;

					if (value != null && value.Owner != null && value.Owner != this)
						reminder = value.Clone();
					else
						reminder = value;

					if (value != null)
					{
						reminder.SubObjectPropChanged += this.SubObjectPropChangeHandler;

						reminder.InitAppointment(this);
					}

					CheckTimer();
					NotifyPropChange(PropertyIds.Reminder);
				}
			}
		}
		/// <summary>
		/// Indicates if the Reminder property needs persistence.
		/// </summary>
		/// <returns>True if the Reminder property has been modified and needs to be persisted, false if the value of the Reminder property is the same as the default value and does not need to be persisted.</returns>
		protected bool ShouldSerializeReminder()
		{
			return this.reminder != null && this.reminder.ShouldSerialize();
		}
		/// <summary>
		/// Resets the Reminder property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetReminder()
		{
			if (null != reminder)
			{
				reminder.Reset();
				NotifyPropChange(PropertyIds.Reminder);
			}
		}

		#endregion //Reminder

		#region Day
		/// <summary>
		/// <P class="body">Returns the Day object that represents the Day of the month on the Caleandar's DayView to which the Appointment's StartDateTime corresponds.</P>
		/// </summary>
		/// <remarks>
		/// <P class="body">Setting the Day property will preserve the time of the Appointment's StartDateTime and EndDateTime, but change the date associated with each.</P>
		/// </remarks>		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Day Day
		{
			get
			{
				if (day == null)
				{
					if (this.CalendarInfo == null)
						return null;
					day = CalendarInfo.GetDay(startDateTime, true);
				}

				return day;
			}
			set
			{
				if (value == null)
					throw new ArgumentNullException(SR.GetString("LE_ArgumentNullException_21"), 
						SR.GetString("LE_ArgumentNullException_9"));
				
				if (day != value || (day == null && startDateTime.Date != value.Date))
				{					
					day = value;
					OffsetStartTime(value.Date.Subtract(startDateTime.Date));
					NotifyPropChange(PropertyIds.Day);
				}
			}
		}
		/// <summary>
		/// Resets the Day property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetDay()
		{
			StartDateTime = SetDefaultAppointmentTime(DateTime.Today);
		}

		#endregion //Day

		#region CalendarInfo
		/// <summary>
		/// Overrides base class property. Overriding property returns/sets the UltraCalendarInfo to which this object belongs.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Always)]
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public UltraCalendarInfo CalendarInfo
		{
			get
			{
				return owningCalendarInfo;
			}
			set
			{
				if (value != owningCalendarInfo)
				{
                    if (value == null)
                        throw new ArgumentNullException(SR.GetString("LER_Exception_NullCalendarInfo"));
					
					// An appointment made with the public constructor has no calendar yet: it is
					// added to the new one's appointments rather than reparented.
					if (this.CalendarInfo == null)
						value.Appointments.Add(this);
					else if (this.CalendarInfo.ReparentAppointment(this, value) )
						NotifyPropChange(PropertyIds.CalendarInfo);
				}
			}
		}

		internal bool IsBeingReparented
		{
			get
			{
				return this.isBeingReparented;
			}
			set
			{
				this.isBeingReparented = value;
			}
		}


		internal void SetAppearancesCollection(AppearancesCollection newVal)
		{
			if ( false == this.IsBeingReparented )
				return;

			if ( this.appearanceHolder == null )
				return;

			this.appearanceHolder.Collection = newVal;

		}

		internal void ClearCalendarInfo()
		{
			if ( false == this.IsBeingReparented )
				return;
			
			this.day = null;

			this.owningCalendarInfo = null;
		}
		#endregion

		/// <summary>
		/// Sets the time to the default for new Appointments. Currently 9:00AM.
		/// </summary>
		private DateTime SetDefaultAppointmentTime(DateTime dateTime)
		{
			DateTime newVal = 
				new DateTime(dateTime.Year, dateTime.Month, dateTime.Day, 9, 0, 0);
			return newVal;
		}

		#region IsSelected

		/// <summary>
		/// Returns True if the Appointment is Selected.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool IsSelected
		{
			get
			{
				return owningCalendarInfo != null && owningCalendarInfo.SelectedAppointments.Exists(this);			
			}
		}

		#endregion //IsSelected

		#region Locked
		/// <summary>
		/// <P class="body">Returns or sets a value indicating whether the Appointment is locked and cannot be modified by the user.</P>
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LD_Appointment_P_Locked")]
		public bool Locked
		{
			get
			{
				return locked;
			}
			set
			{
				if (locked != value)
				{
					locked = value;
					NotifyPropChange(PropertyIds.Locked);
				}
			}
		}
		/// <summary>
		/// Resets the Locked property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetLocked()
		{
			Locked = lockedDefault;
		}

		#endregion //Locked

		#region Visible
		/// <summary>
		/// <P class="body">Determines whether the Appointment will be displayed.</P>
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LD_Appointment_P_Visible")]
		public bool Visible
		{
			get
			{
				return visible;
			}
			set
			{
				if (visible != value)
				{
					visible = value;
					NotifyPropChange(PropertyIds.Visible);
				}
			}
		}
		/// <summary>
		/// Indicates if the Visible property needs persistence.
		/// </summary>
		/// <returns>True if the Visible property has been modified and needs to be persisted, false if the value of the Visible property is the same as the default value and does not need to be persisted.</returns>
		protected bool ShouldSerializeVisible()
		{	
			return visible != visibleDefault;
		}
		/// <summary>
		/// Resets the Visible property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetVisible()
		{
			Visible = visibleDefault;
		}

		#endregion // Visible

		#region Timer / Timer Event

		private void OnTimeElapsed(object sender, TimeElapsedEventArgs e)
		{
			if ( this.IsBeingReparented )
				return;

			// Reminder Processing
			if (reminder != null && reminder.Enabled)
			{
				DateTime time = reminder.ReminderDate;
				if (e.SignalTime < time)
				{   // The event was Snoozed - Reschedule
					e.NextNotification = time;
				}
				else
				{   // The event occured (or was Snoozed for a while)
					if (owningCalendarInfo != null)
						owningCalendarInfo.DisplayReminderDialog(this);
				}
			}

			// Action Processing			
			if (action != null && action.Enabled && e.SignalTime > startDateTime)
			{
				action.Invoke();
				action.Enabled = false;
			}
		}

		internal void CheckTimer()
		{
			if (owningCalendarInfo == null)
			{
				DetachTimer();
				return;
			}

			bool actionEnabled = this.IsActionEnabled; 
			bool reminderEnabled = this.IsReminderEnabled;

			if (actionEnabled || reminderEnabled)
			{
				DateTime nextNotification;
				
				if (actionEnabled && reminderEnabled != false)
					nextNotification = Min(startDateTime, reminder.ReminderDate);
				else if (actionEnabled)
					nextNotification = startDateTime;
				else
					nextNotification = reminder.ReminderDate;

				if (timerAttached)
				{
					TimerServer.NextNotification = nextNotification;
					return;
				}
				
				timerAttached = true;
				TimerServer.Attach(nextNotification, TimeElapsedEventHandler);
				GC.ReRegisterForFinalize(this);
				return;
			}

			DetachTimer();
		}

		private DateTime Min(DateTime d1, DateTime d2)
		{
			if (d1 < d2)
				return d1;
			return d2;
		}

		private TimeElapsedEventHandler TimeElapsedEventHandler
		{
			get
			{
				if (timeElapsedEventHandler == null)
					timeElapsedEventHandler = new TimeElapsedEventHandler(this.OnTimeElapsed);

				return timeElapsedEventHandler;
			}
		}

		private bool IsReminderEnabled
		{
			get { return this.reminder != null && this.reminder.Enabled; }
		}
		private bool IsActionEnabled
		{
			get { return this.action != null && this.action.Enabled; }
		}

		#endregion // Timer / Timer Event

		#region OnSubObjectPropChanged

		/// <summary>
		/// Invoked when a property of any sub-object owned by this object has changed
		/// </summary>
		/// <param name="propChange">Encapsulates information about the change including the source of the change.</param>
		protected override void OnSubObjectPropChanged(PropChangeInfo propChange)
		{
			if (this.HasAppearance && propChange.Source == this.appearanceHolder.RootAppearance)
				this.NotifyPropChange(PropertyIds.Appearance, propChange);
			else if (propChange.Source == this.action)
			{
				if (propChange.PropId is PropertyIds)
				{
					switch ((PropertyIds)propChange.PropId)
					{
						case PropertyIds.Enabled:
						case PropertyIds.Command:
							this.CheckTimer();
							break;
					}
				}

				this.NotifyPropChange(PropertyIds.Action, propChange);
			}
			else if (propChange.Source == reminder)
			{
				if (propChange.PropId is PropertyIds)
				{
					switch ((PropertyIds)propChange.PropId)
					{
						case PropertyIds.DisplayInterval:
						case PropertyIds.DisplayIntervalUnits:
						case PropertyIds.Enabled:
						case PropertyIds.SnoozeInterval:
						case PropertyIds.SnoozeIntervalUnits:
						case PropertyIds.Snoozed:
							this.CheckTimer();
							break;
					}
				}

				this.NotifyPropChange(PropertyIds.Reminder, propChange);
			}
		}

		#endregion // OnSubObjectPropChanged

		#region WakeReminder

		internal void WakeReminder()
		{
			if (reminder != null && reminder.Snoozed == true)
			{
				reminder.Snoozed = false;
				this.CheckTimer();
			}
		}

		#endregion // WakeReminder

		#region OnDispose

		/// <summary>
		/// Invoked when the object gets disposed
		/// </summary>
		protected override void OnDispose()
		{
			this.DetachTimer();

			base.OnDispose();
		}

		#endregion // OnDispose

		#region Destructor

		/// <summary>
		/// Destructor for the Appointment class.
		/// </summary>
		~Appointment()
		{
			DetachTimer();
		}

		#endregion // Destructor

		#region Description

		/// <summary>
		/// Returns or sets the description. It can be used for Notes
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_Appointment_P_Description")]
		public string Description
		{
			get
			{
				return description;
			}
			set
			{
				if (value != description)
				{
					this.description = value;
					NotifyPropChange(PropertyIds.Description);
				}
			}
		}
		/// <summary>
		/// Indicates if the Description property needs persistence.
		/// </summary>
		/// <returns>True if the Description property has been modified and needs to be persisted, false if the value of the Description property is the same as the default value and does not need to be persisted.</returns>
		protected bool ShouldSerializeDescription()
		{
			return description != descriptionDefault;
		}
		/// <summary>
		/// Resets the Description property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetDescription()
		{
			Description = descriptionDefault;
		}

		#endregion // Description

		#region HasAction

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		internal bool HasAction
		{
			get { return this.action != null; }
		}

		#endregion // HasAction

		#region HasReminder

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool HasReminder
		{
			get { return this.reminder != null; }
		}

		#endregion // HasReminder

		#region Methods


		/// <summary>
		/// Sets the Appointment's StartDateTime and EndDateTime properties by intervals specified by the TimeSpan structure from the current values of the StartDateTime and EndDateTime properties.
		/// </summary>
		/// <param name="timeChange">represents a time interval which will be applied to the current value of the StartDateTime and EndDateTime properties</param>
		public void OffsetStartTime(TimeSpan timeChange)
		{
			DateTime tempStartDateTime = startDateTime;
			DateTime tempEndDateTime = endDateTime;

			try
			{
				tempStartDateTime = startDateTime.Add(timeChange);
				tempEndDateTime = endDateTime.Add(timeChange);
			}
			catch (ArgumentException outOfRange)
			{
				throw new Exception(SR.GetString("LE_Exception_3"), outOfRange);
			}

			if (startDateTime.Date != tempStartDateTime.Date)
				day = null;
			startDateTime = tempStartDateTime;
			endDateTime = tempEndDateTime;
			CheckTimer();
			NotifyPropChange(PropertyIds.StartDate);
		}

		#endregion //Methods

		#region ICloneable implementation
		object ICloneable.Clone()
		{
			return this.Clone();
		}

		internal Appointment Clone()
		{
			Appointment appointment =
				new Appointment(this.owningCalendarInfo, this.StartDateTime, this.EndDateTime, this.Subject);
			
			if (this.action != null)
			{
				appointment.action = this.Action.Clone();
				appointment.action.InitCalendarInfo(owningCalendarInfo, appointment);
			}

			if (this.reminder != null)
			{
				appointment.reminder = this.Reminder.Clone();
				appointment.reminder.InitAppointment(appointment);
			}

			if (this.appearanceHolder != null)
			{
				appointment.appearanceHolder = this.appearanceHolder.Clone();
			}

			appointment.allDayEvent = this.AllDayEvent;
			appointment.barColor = this.BarColor;
			appointment.subject = this.Subject;
			appointment.location = this.Location;
			appointment.locked = this.Locked;
			appointment.visible = this.Visible;
			appointment.description = this.Description;
			appointment.tagValue = this.Tag;

			return appointment;
		}
		#endregion

		#region ISelectableItem Members
		/// <summary>
		/// Returns or sets a value indicating if the item is selected (Read/Write)
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual bool Selected
		{ 
			get
			{ 
				return owningCalendarInfo != null && 
					  this.CalendarInfo.SelectedAppointments.Exists(this);
			}
			set
			{
				if(owningCalendarInfo == null)
					return ;

				if (value)
				{
					if (false == this.CalendarInfo.SelectedAppointments.Exists(this))
						this.CalendarInfo.SelectedAppointments.Add(this);
				}
				else
				{
					if (this.CalendarInfo.SelectedAppointments.Exists(this))
						this.CalendarInfo.SelectedAppointments.Remove(this);
				}
			}
		}

        bool ISelectableItem.IsSelectable
        {
            get { return Locked == false && Visible == true; }
        }

        bool ISelectableItem.IsSelected
		{
			get { return this.Selected; }
		}

        bool ISelectableItem.IsDraggable
        {
            get { return true; }
        }

        bool ISelectableItem.IsTabStop
        {
            get { return true; }
		}

		#endregion //ISelectableItem Members

		#region Deserialization methods
		/// <summary>
		/// De-serializes an Appointment from a serialized Appointment
		/// </summary>
		/// <param name="stream">The Input stream</param>
		/// <returns>An Appointment object or null</returns>
		public static Appointment FromBinary(System.IO.Stream stream)
		{
			BinaryFormatter formatter = new BinaryFormatter();
			formatter.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple;
			formatter.Binder = new Infragistics.Win.UltraWinSchedule.Serialization.Binder();
			
			try
			{
				return formatter.Deserialize(stream) as Appointment;
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// Creates a new Appointment from an xml stream containing serialized Appointment information.
		/// </summary>
		/// <param name="stream">The xml stream from which the Appointment is read.</param>
		public static Appointment FromXML(System.IO.Stream stream)
		{
			SoapFormatter formatter = new SoapFormatter();
			formatter.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple;
			formatter.Binder = new Infragistics.Win.UltraWinSchedule.Serialization.Binder();
			
			try
			{
				return formatter.Deserialize(stream) as Appointment;
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// Deserializes an Appointment from a serialized Appointment
		/// </summary>
		/// <param name="bytes">An array of bytes to read from</param>
		/// <returns>An Appointment</returns>
		public static Appointment FromBytes(byte[] bytes)
		{
			System.IO.MemoryStream stream = new System.IO.MemoryStream(bytes);
			try
			{
				return FromBinary(stream);
			}
			catch
			{
				return null;
			}
			finally
			{
				stream.Close();
			}
		}
		#endregion //Deserialization methods

		#region Save Methods

		/// <summary>
		/// Serializes an Appointment to a Stream
		/// </summary>
		/// <param name="stream">The output stream</param>
		public void Save(System.IO.Stream stream)
		{
			BinaryFormatter formatter = new BinaryFormatter();
			formatter.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple;
			formatter.Serialize(stream, this);
		}

		/// <summary>
		/// Serializes a Appointment to an xml stream
		/// </summary>
		/// <param name="stream">The stream to write to.</param>
		public void SaveAsXml(System.IO.Stream stream)
		{
			SoapFormatter formatter = new SoapFormatter();
			formatter.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple;
			formatter.Serialize(stream, this);
		}

		/// <summary>
		/// Serializes a XmlSchedule to an array of bytes
		/// </summary>
		/// <returns>The array of bytes representing the serialized Appointment</returns>
		public byte[] Save()
		{
			System.IO.MemoryStream stream = new System.IO.MemoryStream();
			try
			{
				this.Save(stream);
				return stream.ToArray();
			}
			catch
			{
				return null;
			}
			finally
			{
				stream.Close();
			}
		}

		#endregion //Save methods

		#region OriginalIndex property
		
		internal int OriginalIndex
		{
			get { return this.originalIndex; }
			set { this.originalIndex = value; }
		}

		#endregion //OriginalIndex property

		#region DetachTimer

		private void DetachTimer()
		{
			if (timerAttached)
			{
				TimerServer.Detach(TimeElapsedEventHandler);
				timerAttached = false;
				GC.SuppressFinalize(this);
			}
		}

		#endregion //DetachTimer

		#region IEditableActivity Members


		void IDeserializationCallback.OnDeserialization(object sender)
		{
			if (this.timerAttached == false)
				GC.SuppressFinalize(this);

			OnDeserialization(sender);
		}

		ActivityTypeEnum IEditableActivity.ActivityType
		{
			get{ return ActivityTypeEnum.Appointment;}
		}

		bool IEditableActivity.IsInEditMode
		{
			get	{ return this.editModeControl != null; }
		}

		bool IEditableActivity.IsReadOnly
		{
			get { return this.Locked; }
		}

		void IEditableActivity.ResolveAppearance(IEmbeddableEditorOwner infoProvider, ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			if (null == infoProvider)
				return;

			bool isInEditMode = infoProvider.IsActivityInEditMode(this);

			infoProvider.ResolveEditAppearance(this, isInEditMode, ref appearance, ref requestedProps);
		}

		UltraScheduleControlBase IEditableActivity.EditModeControl
		{
			get
			{
				return this.editModeControl;
			}
			set
			{
				this.editModeControl = value;
			}
		}

		object IEditableActivity.EditorContext
		{
			get
			{
				return this.editorContext;
			}
			set
			{
				this.editorContext = value;
			}
		}

		#endregion //IEditableActivity Members

		#region AppointmentTypeConverter

		/// <summary>
		/// Type converter for the Appointment class.
		/// </summary>
		public sealed class AppointmentTypeConverter : TypeConverter 
		{
			/// <summary>
			/// Returns whether this converter can convert an object of the given type to the type of this converter.
			/// </summary>
			/// <param name="context">A format context.</param>
			/// <param name="destinationType">A Type that represents the type you want to convert to.</param>
			/// <returns>True if this converter can perform the conversion, otherwise false.</returns>
			public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType) 
			{
				if (destinationType == typeof(InstanceDescriptor)) 
				{
					return true;
				}
				return base.CanConvertTo(context, destinationType);
			}
			
			/// <summary>
			/// Converts the given value object to the specified type.
			/// </summary>
			/// <param name="context">A format context.</param>
			/// <param name="culture">A culture info object.</param>
			/// <param name="value">The Object to convert.</param>
			/// <param name="destinationType">The Type to convert <paramref name="value"/> to.</param>
			public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType) 
			{
				if (destinationType == null) 
				{
					throw new ArgumentNullException(SR.GetString("LE_ArgumentNullException_28"));
				}

				if (destinationType == typeof(InstanceDescriptor) && value is Appointment)
				{
					Appointment app = (Appointment)value;

					ConstructorInfo ctor;
					System.Type t = value.GetType();

					if (null != (ctor = t.GetConstructor(new Type[] {typeof(DateTime), typeof(DateTime)})))
					{						
						return new InstanceDescriptor(ctor, new object[] {app.startDateTime, app.endDateTime}, false);
					}
				}

				return base.ConvertTo(context, culture, value, destinationType);
			}
		}

		#endregion //AppointmentTypeConverter
	}
}
