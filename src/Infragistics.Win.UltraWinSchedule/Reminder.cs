using System;
using System.Drawing.Design;
using System.Globalization;
using System.Reflection;
using System.Security.Permissions;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Runtime.Serialization;

using Infragistics.Shared;
using Infragistics.Shared.Serialization;

namespace Infragistics.Win.UltraWinSchedule
{
    /// <summary>
    /// Reminder
    /// </summary>
	[Serializable]	
	[TypeConverter( typeof( Reminder.ReminderTypeConverter ) )]
	public partial class Reminder : SubObjectBase, ISerializable
     {
        #region Private Members

        //
        // Default values.
        //
		private const string				dialogTextDefault				= "";
		/// <summary>
		/// The defaults give a reminder that is disabled and set to 15 minutes before the start.
		/// The default snooze is 5 minutes.
		/// </summary>
		private const int					displayIntervalDefault			= 15;
		private const DisplayIntervalUnits	displayIntervalUnitsDefault		= DisplayIntervalUnits.Minutes;
		private const bool					enabledDefault					= false;
		private const SnoozeIntervalUnits	snoozeIntervalUnitsDefault		= SnoozeIntervalUnits.Minutes;
		private const int					snoozeIntervalDefault			= 5;
		private const bool					snoozedDefault					= false;

		private const int					intervalMinValue				= 0;

        private string dialogText;
		private int displayInterval;
		private DisplayIntervalUnits displayIntervalUnits;
		private bool enabled;
		private SnoozeIntervalUnits snoozeIntervalUnits;
		private int snoozeInterval;
		private bool snoozed;

		private Appointment owningAppointment						= null;

		/// <summary>
		/// DateTime.MaxValue marks a reminder that has never been snoozed.
		/// </summary>
		private DateTime					snoozeTime		= DateTime.MaxValue;

		#endregion Private Members

		#region Constructors

		/// <summary>
		/// Creates a new <see cref="Reminder"/>.
		/// </summary>
		public Reminder()
		{
			this.Reset();
		}

		/// <summary>
		/// Reset runs through the public setters, so each default raises NotifyPropChange while the
		/// owner is already set.
		/// </summary>
		internal Reminder( Appointment owningAppointment )
		{
			this.owningAppointment = owningAppointment;
			this.Reset();
		}

		#endregion Constructors

		#region Public Methods

		/// <summary>
		/// Resets appointment reminder properties to their default values.
		/// </summary>
		public void Reset()
		{
			this.ResetDialogText();
			this.ResetDisplayInterval();
			this.ResetDisplayIntervalUnits();
			this.ResetEnabled();
			this.ResetSnoozed();
			this.ResetSnoozeInterval();
			this.ResetSnoozeIntervalUnits();
			this.ResetSnoozeTime();
		}

		/// <summary>
		/// Returns a boolean indicating whether any of the properties of the Reminder object need to be
		/// serialized.
		/// </summary>
		/// <returns>True if any of the properties need to be serialized; otherwise false.</returns>
		/// <remarks>This method is intended to be used by the underlying serialization code to determine at
		/// run time whether it should serialize the properties of the Appointment Reminder object.
		/// You should not call it directly in code.</remarks>
		public bool ShouldSerialize()
		{
			// The snooze properties are not part of this test, and GetObjectData does not write
			// them either, so the snooze state never survives serialization.
			return this.ShouldSerializeDialogText()
				|| this.ShouldSerializeDisplayInterval()
				|| this.ShouldSerializeDisplayIntervalUnits()
				|| this.ShouldSerializeEnabled()
                || base.ShouldSerializeTag();
		}

        #endregion Public Methods

		#region ISerializable Implementation

		/// <summary>
		/// Constructor used during deserialization.
		/// </summary>
		/// <param name="info">The serialized data.</param>
		/// <param name="context">The serialization context.</param>
		protected Reminder( SerializationInfo info, StreamingContext context )
		{
			// Every field is reset to its default first, so any property missing from the stream
			// keeps its default value. Names the switch does not know are skipped.
			this.owningAppointment						= null;

			this.snoozeTime				= DateTime.MaxValue;
			this.Reset();

			SerializationEntry enumerator;
			SerializationInfoEnumerator infoEnumerator = info.GetEnumerator( );
			while ( infoEnumerator.MoveNext( ) )
			{
				enumerator = infoEnumerator.Current;
				switch ( enumerator.Name )
				{
					case "DialogText":
						this.dialogText					= (string)Utils.DeserializeProperty( enumerator, typeof( string ), this.dialogText);
						break;

					case "DisplayInterval":
						this.displayInterval		    = (int)Utils.DeserializeProperty( enumerator, typeof( int ), this.displayInterval);
						break;

					case "DisplayIntervalUnits":
						this.displayIntervalUnits		= (DisplayIntervalUnits)Utils.DeserializeProperty( enumerator, typeof( DisplayIntervalUnits ), this.displayIntervalUnits);
						break;

					case "Enabled":
						this.enabled				    = (bool)Utils.DeserializeProperty( enumerator, typeof( bool ), this.enabled);
                        break;

                    case "Tag":
						this.DeserializeTag(enumerator);
						break;

					default:
						break;
				}
			}
		}
		
		/// <summary>
		/// Stores the properties of the reminder that need to be serialized.
		/// </summary>
		/// <param name="info">The object receiving the serialized data.</param>
		/// <param name="context">The serialization context.</param>
		void System.Runtime.Serialization.ISerializable.GetObjectData( SerializationInfo info, StreamingContext context )
		{
			if ( this.ShouldSerializeDialogText() )
				Utils.SerializeProperty( info, "DialogText", this.dialogText);

			if ( this.ShouldSerializeDisplayInterval() )
				Utils.SerializeProperty( info, "DisplayInterval", this.displayInterval);

			if ( this.ShouldSerializeDisplayIntervalUnits() )
				Utils.SerializeProperty( info, "DisplayIntervalUnits", this.displayIntervalUnits);

			if ( this.ShouldSerializeEnabled() )
				Utils.SerializeProperty( info, "Enabled", this.enabled);

            this.SerializeTag( info );
		}
        #endregion ISerializable Implementation

        #region Internal Methods

        /// <summary>
		/// Initializes <see cref="Reminder.Owner"/>.
        /// </summary>
        /// <param name="appointment"></param>
		internal void InitAppointment( Appointment appointment )
		{
			owningAppointment = appointment;
		}

		#endregion Internal Methods

        #region Public Properties

		/// <summary>
		/// Returns the <see cref="Appointment"/> object to which the <see cref="Reminder"/> object belongs.
		/// </summary>
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ),
		EditorBrowsable( EditorBrowsableState.Never ) ]
		public Appointment Owner
		{
			get
			{
				return owningAppointment;
			}
		}

		/// <summary>
		/// Returns or sets a text string that's included in the Reminder dialog box (Infragistics.Win.UltraWinSchedule.ReminderWindow) above the alert text.
		/// </summary>
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Visible) ]
		public String DialogText
		{
			get
			{
				return this.dialogText;
			}

			set
			{
				// The change notification is raised only when the value actually changes. Setting
				// the same value is a no-op.
				if ( value != this.dialogText )
				{
					this.dialogText = value;
					this.NotifyPropChange( PropertyIds.DialogText );
				}
			}
		}

		/// <summary>
		/// Returns a boolean indicating whether the <see cref="DialogText"/> property needs to be serialized.
		/// </summary>
		/// <returns>True if the <see cref="DialogText"/> property needs to be serialized; otherwise false.</returns>
		/// <remarks>This method is intended to be used by the underlying serialization code to determine at
		/// run time whether it should serialize the <see cref="DialogText"/> property. You should not call
		/// it directly in code.
		/// </remarks>
		protected bool ShouldSerializeDialogText()
		{
			return this.dialogText != dialogTextDefault;
		}

		/// <summary>
		/// Resets the <see cref="DialogText"/> property to its default value.
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		public void ResetDialogText()
		{
			this.DialogText = dialogTextDefault;
		}

		/// <summary>
		/// Returns or sets the amount of time between scheduled appointment and reminder time.
		/// </summary>
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Visible) ]
		public int DisplayInterval
		{
			get
			{
				return this.displayInterval;
			}

			set
			{
				if (value != this.displayInterval)
				{
					// A negative value is rejected, and the field and notification stay untouched.
					// Zero is allowed.
					if (value < intervalMinValue)
					{
						string paramName = SR.GetString("LER_Exception_367", intervalMinValue);
						throw new ArgumentOutOfRangeException(paramName);
					}
					
					this.displayInterval = value;
					this.NotifyPropChange( PropertyIds.DisplayInterval );
				}
			}
		}

		/// <summary>
		/// Returns a boolean indicating whether the <see cref="DisplayInterval"/> property needs to be serialized.
		/// </summary>
		/// <returns>True if the <see cref="DisplayInterval"/> property needs to be serialized; otherwise false.</returns>
		/// <remarks>This method is intended to be used by the underlying serialization code to determine at
		/// run time whether it should serialize the <see cref="DisplayInterval"/> property. You should not call
		/// it directly in code.
		/// </remarks>
		protected bool ShouldSerializeDisplayInterval()
		{
			return this.displayInterval != displayIntervalDefault;
		}

		/// <summary>
		/// Resets the <see cref="DisplayInterval"/> property to its default value.
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		public void ResetDisplayInterval()
		{
			this.DisplayInterval = displayIntervalDefault;
		}

		/// <summary>
		/// Returns or sets the units of time (see <see cref="DisplayIntervalUnits"/> enumerated values).
		/// </summary>
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Visible) ]
		public DisplayIntervalUnits DisplayIntervalUnits
		{
			get
			{
				return this.displayIntervalUnits;
			}

			set
			{
				if ( value != this.displayIntervalUnits )
				{
					this.displayIntervalUnits = value;
					this.NotifyPropChange( PropertyIds.DisplayIntervalUnits );
				}
			}
		}

		/// <summary>
		/// Returns a boolean indicating whether the <see cref="DisplayIntervalUnits"/> property needs to be serialized.
		/// </summary>
		/// <returns>True if the <see cref="DisplayIntervalUnits"/> property needs to be serialized; otherwise false.</returns>
		/// <remarks>This method is intended to be used by the underlying serialization code to determine at
		/// run time whether it should serialize the <see cref="DisplayIntervalUnits"/> property. You should not call
		/// it directly in code.
		/// </remarks>
		protected bool ShouldSerializeDisplayIntervalUnits()
		{
			return this.displayIntervalUnits != displayIntervalUnitsDefault;
		}

		/// <summary>
		/// Resets the <see cref="DisplayIntervalUnits"/> property to its default value.
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		public void ResetDisplayIntervalUnits()
		{
			this.DisplayIntervalUnits = displayIntervalUnitsDefault;
		}

		/// <summary>
		/// Returns or sets whether the reminder is shown (Specify true for "on").
		/// </summary>
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Visible) ]
		public Boolean Enabled 
		{
			get
			{
				return this.enabled;
			}

			set
			{
				if ( value != this.enabled )
				{
					this.enabled = value;
					this.NotifyPropChange( PropertyIds.Enabled );
				}
			}
		}

		/// <summary>
		/// Resets the <see cref="Enabled"/> property to its default value.
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		public void ResetEnabled()
		{
			this.Enabled = enabledDefault;
		}

		/// <summary>
		/// Snoozes reminder for specified interval and interval unit.
		/// </summary>
		/// <param name="intervalUnits">The units of the snooze interval.</param>
		/// <param name="interval">The length of the snooze interval.</param>
		/// <remarks>
		/// <para class="body">If you specify any of the "Before" interval units (SnoozeIntervalUnits.MinutesBefore, 
		/// SnoozeIntervalUnits.HoursBefore, SnoozeIntervalUnits.DaysBefore, SnoozeIntervalUnits.MonthsBefore), then
		/// the reminder time is computed from the start of the owning appointment.</para>
		/// </remarks>
		public void Snooze( SnoozeIntervalUnits intervalUnits, int interval )
		{
			// This check runs before any state changes, so a rejected call leaves the reminder as
			// it was.
			if ( interval < intervalMinValue )
			{
				throw new System.ArgumentOutOfRangeException( SR.GetString("LER_Exception_369"), interval, SR.GetString("LE_V2_Exception_127", intervalMinValue));
			}


			this.snoozeInterval = interval;
			this.snoozeIntervalUnits = intervalUnits;
			// The snooze start is taken from local time. Relative units count from this moment,
			// while the "Before" units ignore it and count back from the appointment start.
			this.snoozeTime = DateTime.Now;
			this.snoozed = true;

			// The Snoozed notification is raised even if the reminder was already snoozed, because
			// the fields are written directly rather than through the setters.
			this.NotifyPropChange(PropertyIds.Snoozed);
		}

		/// <summary>
		/// Returns or sets whether the reminder is in "snoozed" state.
		/// </summary>
		/// <remarks>
		/// <para class="body">This property is managed by the control. All you do is check it to determine if it's in
		/// a snoozed state.</para>
		/// </remarks>
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
		 Browsable(false) ]
		public bool Snoozed
		{
			get
			{
				return this.snoozed;
			}

			set
			{
				if (this.snoozed != value)
				{
					this.snoozed = value;

					this.NotifyPropChange(PropertyIds.Snoozed);
				}
			}
		}

		/// <summary>
		/// Resets the <see cref="Snoozed"/> property to its default value.
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		public void ResetSnoozed()
		{
			this.Snoozed = snoozedDefault;
		}
		
		/// <summary>
		/// Returns or sets the units of time for snooze operations.
		/// </summary>
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
		Browsable(false) ]
		public SnoozeIntervalUnits SnoozeIntervalUnits
		{
			get
			{
				return this.snoozeIntervalUnits;
			}

			set
			{
				if (this.snoozeIntervalUnits != value)
				{
					this.snoozeIntervalUnits = value;

					this.NotifyPropChange(PropertyIds.SnoozeIntervalUnits);
				}
			}
		}

		/// <summary>
		/// Resets the <see cref="SnoozeIntervalUnits"/> property to its default value.
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		public void ResetSnoozeIntervalUnits()
		{
			this.SnoozeIntervalUnits = snoozeIntervalUnitsDefault;
		}


		/// <summary>
		/// Gets/sets the amount of time to pass between operations.
		/// </summary>
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
		Browsable(false) ]
		public int SnoozeInterval
		{
			get
			{
				return this.snoozeInterval;
			}

			set
			{
				if (this.snoozeInterval != value)
				{
					if ( value < intervalMinValue )
					{
						string paramName = SR.GetString("LER_Exception_370", intervalMinValue);
						throw new ArgumentOutOfRangeException(paramName);
					}
					
					this.snoozeInterval = value;

					this.NotifyPropChange(PropertyIds.SnoozeInterval);
				}
			}
		}

		/// <summary>
		/// Resets the <see cref="SnoozeInterval"/> property to its default value.
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		public void ResetSnoozeInterval()
		{
			this.SnoozeInterval = snoozeIntervalDefault;
		}

		/// <summary>
		/// Returns or sets the DateTime that indicates when the reminder was snoozed.
		/// </summary>
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
		Browsable(false) ]
		public DateTime SnoozeTime
		{
			get
			{
				return this.snoozeTime;
			}

			set
			{
				if (this.snoozeTime != value)
				{
					this.snoozeTime = value;

					this.NotifyPropChange(PropertyIds.SnoozeTime);
				}
			}
		}

		/// <summary>
		/// Resets the <see cref="SnoozeTime"/> property to its default value.
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		public void ResetSnoozeTime()
		{
			this.SnoozeTime = DateTime.MaxValue;
		}
        #endregion Public Properties

        #region Internal Properties

        /// <summary>
		/// Returns the date at which the appointment's reminder should be displayed.
		/// </summary>
		internal DateTime ReminderDate
		{
			get
			{
				// owningAppointment is used without a null check. For a reminder built with the
				// parameterless or deserialization constructor, it must be set through
				// InitAppointment before this is read.
				DateTime baseTime = this.owningAppointment.StartDateTime;
				try
				{
					DateTime snoozeTime = this.SnoozeTime;

					if (this.Snoozed)
					{
						// The interval is widened to long before the Add calls. Months are capped
						// back to int for AddMonths.
						long tmpSnoozeInterval = this.SnoozeInterval;

						switch(this.SnoozeIntervalUnits)
						{
							case SnoozeIntervalUnits.Days:
								// Days, Hours and Minutes count forward from the snooze time.
								// Example: snoozed at 10:00 for 5 Minutes gives 10:05.
								return snoozeTime.AddDays(tmpSnoozeInterval);
							case SnoozeIntervalUnits.DaysBefore:
								return baseTime.AddDays(-tmpSnoozeInterval);
							case SnoozeIntervalUnits.Hours:
								return snoozeTime.AddHours(tmpSnoozeInterval);
							case SnoozeIntervalUnits.HoursBefore:
								return baseTime.AddHours(-tmpSnoozeInterval);
							case SnoozeIntervalUnits.Minutes:
								return snoozeTime.AddMinutes(tmpSnoozeInterval);
							case SnoozeIntervalUnits.MinutesBefore:
								return baseTime.AddMinutes(-tmpSnoozeInterval);
							case SnoozeIntervalUnits.Months:
								return snoozeTime.AddMonths((int)Math.Min(tmpSnoozeInterval, int.MaxValue));
							case SnoozeIntervalUnits.MonthsBefore:
								return baseTime.AddMonths(-(int)Math.Min(tmpSnoozeInterval, int.MaxValue));
							default:
								return baseTime;
						}
					}
					else
					{
						long tmpDisplayInterval = this.DisplayInterval;

						switch(this.DisplayIntervalUnits)
						{
							case DisplayIntervalUnits.Days:
								// The reminder date comes before the start. Example: a start of
								// 14:00 with the default 15 Minutes gives 13:45.
								return baseTime.AddDays(-tmpDisplayInterval);
							case DisplayIntervalUnits.Hours:
								return baseTime.AddHours(-tmpDisplayInterval);
							case DisplayIntervalUnits.Minutes:
								return baseTime.AddMinutes(-tmpDisplayInterval);
							case DisplayIntervalUnits.Months:
								return baseTime.AddMonths(-(int)Math.Min(tmpDisplayInterval, int.MaxValue));
							default:
								return baseTime;
						}
					}
				}
				catch (Exception) //The resulting date was out of range
				{
					return baseTime;
				}
			}
		}

		/// <summary>
		/// Creates an exact duplicate of this object.
		/// </summary>
		/// <returns></returns>
		internal Reminder Clone()
		{
			// This constructor calls Reset, which raises change notifications on the new object
			// before the fields are copied over it. The copied fields are then written directly,
			// so no further notifications are raised.
			Reminder result = new Reminder( this.owningAppointment );

			result.dialogText					= this.DialogText;
			result.displayInterval				= this.DisplayInterval;
			result.displayIntervalUnits			= this.DisplayIntervalUnits;
			result.enabled						= this.Enabled;
			result.snoozed						= this.Snoozed;
			result.snoozeInterval				= this.SnoozeInterval;
			result.snoozeIntervalUnits			= this.SnoozeIntervalUnits;
			result.snoozeTime					= this.SnoozeTime;

			return result;
		}
		#endregion Internal Properties

        /// <summary>
        /// Type converter that allows a <see cref="Reminder"/> to be converted to an <see cref="InstanceDescriptor"/>.
        /// </summary>
        public sealed class ReminderTypeConverter : TypeConverter
        {

            /// <summary>
            /// Returns whether the value can be converted to the specified type.
            /// </summary>
            /// <param name="context"></param>
            /// <param name="destinationType"></param>
            /// <returns></returns>
            public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
            {
                if (destinationType == typeof(InstanceDescriptor))
                {
                    return true;
                }

                return base.CanConvertTo(context, destinationType);
            }

            /// <summary>
            /// Converts the value to the specified type.
            /// </summary>
            /// <param name="context"></param>
            /// <param name="culture"></param>
            /// <param name="value"></param>
            /// <param name="destinationType"></param>
            /// <returns></returns>
            public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
            {
                if (null == destinationType)
                {
                    throw new ArgumentNullException(SR.GetString("LE_ArgumentNullException_28"));
                }

                // The designer recreates a Reminder through the public parameterless constructor
                // with no arguments. This type converter emits no property values.
                if (destinationType == typeof(InstanceDescriptor) && value is Reminder)
                {
                    ConstructorInfo ctor;
                    ctor = typeof(Reminder).GetConstructor(new Type[0]);
                    if (null != ctor)
                    {
                        return new InstanceDescriptor(ctor, new object[0], false);
                    }
                }

                return base.ConvertTo(context, culture, value, destinationType);
            }
        }
    }
}
