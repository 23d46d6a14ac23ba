/*
 * Carries all calendar info settings through standard .NET serialization. Saving is handed off
 * entirely: GetObjectData calls the owner's SerializationHelper with the categories chosen at
 * construction. Loading is done here: the protected constructor first resets every field to its
 * default, then overwrites each field whose entry name appears in the stream. The fields are
 * internal so code elsewhere in the assembly can read the loaded values, including the nested
 * CalendarInfoStreamer that holds the per-year data.
 */
using System;
using System.Runtime.Serialization;
using Infragistics.Shared;
using System.Runtime.Serialization.Formatters;
using Infragistics.Shared.Serialization;
using System.Globalization;
using System.Drawing;

namespace Infragistics.Win.UltraWinSchedule
{
	#region CalendarInfoStreamerAllProps

	/// <summary>
	/// Summary description for CalendarInfoStreamerAllProps.
	/// </summary>
	[ Serializable() ]
	public class CalendarInfoStreamerAllProps : ISerializable 
	{

		#region Private Members

		/// <summary>
		/// Set only by the internal constructor used for saving; the deserialization constructor
		/// sets it to null.
		/// </summary>
		private UltraCalendarInfo						owningCalendarInfo							= null;
		/// <summary>
		/// The internal fields below are the loaded results. Any field whose entry is absent from
		/// the stream keeps the default shown here.
		/// </summary>
		internal AppearancesCollection					appearances									= null;
		internal DateTime								minDate										= UltraCalendarInfo.minDateDefault;
		internal DateTime								maxDate										= UltraCalendarInfo.maxDateDefault;
		/// <summary>
		/// Defaults to 500 when no "MaxSelectedDays" entry is read.
		/// </summary>
		internal int									maxSelectedDays								= 500;
		internal CalendarWeekRule						weekRule									= CalendarWeekRule.FirstFourDayWeek;
		internal FirstDayOfWeek							firstDayOfWeek								= FirstDayOfWeek.Default;
		internal AppointmentsCollection					appointments								= null;
		internal HolidaysCollection						holidays									= null;
		internal NotesCollection						notes										= null;
		internal DaysOfWeekCollection					daysOfWeek									= null;
		internal DaysOfMonthCollection					daysOfMonth									= null;
		internal DaysOfYearCollection					daysOfYear									= null;
		internal MonthsOfYearCollection					monthsOfYear								= null;
		internal WeeksOfYearCollection 					weeksOfYear									= null;
		internal object									tagValue									= null;
		/// <summary>
		/// Holds the year-level data; its DeserializedYears array carries the Year objects read
		/// from the stream.
		/// </summary>
		internal CalendarInfoStreamer					calendarInfoStreamer						= null;
		internal SelectType								selectTypeActivity							= SelectType.ExtendedAutoDrag;
		internal SelectType								selectTypeDay								= SelectType.Extended;
		internal DateTime								workDayStartTime							= UltraCalendarInfo.workDayStartTimeDefault;
		internal DateTime								workDayEndTime								= UltraCalendarInfo.workDayEndTimeDefault;
		internal Image									reminderImage								= null;

		#region Save/Reset Flags

		//CalendarInfoCategories

		CalendarInfoCategories							categories									= CalendarInfoCategories.None;

		#endregion Save/Reset Flags

		#endregion Private Members

		#region Constructor

		/// <summary>
		/// Used when saving. Both arguments are kept for GetObjectData, which needs the owner to do
		/// the actual writing.
		/// </summary>
		internal CalendarInfoStreamerAllProps( UltraCalendarInfo owningCalendarInfo, CalendarInfoCategories categories )
		{
			this.owningCalendarInfo = owningCalendarInfo;
			// Forwarded unchanged to SerializationHelper. The deserialization constructor resets
			// it to None, since it is not read back from the stream.
			this.categories = categories;
		}
		#endregion Constructor

		#region Constructor (Deserialization)
		
		// This constructor is necessary because the class is Serializable.
		//
		[System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags=System.Security.Permissions.SecurityPermissionFlag.SerializationFormatter)]
		protected CalendarInfoStreamerAllProps(SerializationInfo info, StreamingContext context) 
		{
			#region Default Property Values
			
			// Assign all properties to nulls or their default values.
			//
			this.owningCalendarInfo							= null;
			// These assignments repeat the field initializers so that each field starts from a
			// known default before any entry is applied.
			this.appearances								= null;
			this.minDate									= UltraCalendarInfo.minDateDefault;
			this.maxDate									= UltraCalendarInfo.maxDateDefault;
			this.maxSelectedDays							= 500;
			this.weekRule									= CalendarWeekRule.FirstFourDayWeek;
			this.firstDayOfWeek								= FirstDayOfWeek.Default;
			this.appointments								= null;
			this.holidays									= null;
			this.notes										= null;
			this.daysOfWeek									= null;
			this.daysOfMonth								= null;
			this.daysOfYear									= null;
			this.monthsOfYear								= null;
			this.weeksOfYear								= null;
			this.tagValue									= null;
			this.calendarInfoStreamer						= null;
			this.selectTypeActivity							= SelectType.ExtendedAutoDrag;
			this.selectTypeDay								= SelectType.Extended;
			this.workDayStartTime							= UltraCalendarInfo.workDayStartTimeDefault;
			this.workDayEndTime								= UltraCalendarInfo.workDayEndTimeDefault;
			this.reminderImage								= null;

			//CalendarInfoCategories

			this.categories = CalendarInfoCategories.None;

			#endregion Default Property Values

			#region Read all Property Values

			// Read all the property values from the serialized data
			//
			foreach ( SerializationEntry entry in info )
			{
				// Dispatches on the entry name. Unrecognised names fall through and are ignored,
				// and a name appearing twice leaves the later value in place. Each typed call
				// passes the field's current value as the third argument.
				switch ( entry.Name )
				{
					case "Appearances":
						// Collections arrive as whole objects and replace the null default.
						this.appearances						= (AppearancesCollection)Utils.DeserializeProperty( entry, typeof(AppearancesCollection), this.appearances);
						break;
				
					case "Appointments":
						this.appointments						= (AppointmentsCollection)Utils.DeserializeProperty( entry, typeof(AppointmentsCollection), this.appointments);
						break;

					case "CalendarInfoStreamer":
						// The nested streamer is read back as its own object, so its constructor
						// rebuilds the year array from its own entries.
						this.calendarInfoStreamer				= (CalendarInfoStreamer)Utils.DeserializeProperty( entry, typeof(CalendarInfoStreamer), this.calendarInfoStreamer);
						break;

					case "DaysOfWeek":
						this.daysOfWeek							= (DaysOfWeekCollection)Utils.DeserializeProperty( entry, typeof(DaysOfWeekCollection), this.daysOfWeek);
						break;

					case "DaysOfMonth":
						this.daysOfMonth						= (DaysOfMonthCollection)Utils.DeserializeProperty( entry, typeof(DaysOfMonthCollection), this.daysOfMonth);
						break;

					case "DaysOfYear":
						this.daysOfYear							= (DaysOfYearCollection)Utils.DeserializeProperty( entry, typeof(DaysOfYearCollection) , this.daysOfYear );
						break;

					case "MonthsOfYear":
						this.monthsOfYear						= (MonthsOfYearCollection)Utils.DeserializeProperty( entry, typeof(MonthsOfYearCollection) , this.monthsOfYear );
						break;

					case "WeeksOfYear":
						this.weeksOfYear						= (WeeksOfYearCollection)Utils.DeserializeProperty( entry, typeof(WeeksOfYearCollection) , this.weeksOfYear );
						break;

					case "FirstDayOfWeek":
						// Enum values are restored through the same typed helper, with the enum
						// type passed in.
						this.firstDayOfWeek						= (FirstDayOfWeek)Utils.DeserializeProperty( entry, typeof(FirstDayOfWeek), this.firstDayOfWeek);
						break;

					case "Holidays":
						this.holidays							= (HolidaysCollection)Utils.DeserializeProperty( entry, typeof(HolidaysCollection), this.holidays);
						break;

					case "MaxDate":
						// MinDate and MaxDate are read independently, and no ordering between them
						// is checked here.
						this.maxDate							= (DateTime)Utils.DeserializeProperty( entry, typeof(DateTime), this.maxDate);
						break;

					case "MaxSelectedDays":
						// Taken as stored; no range check is applied.
						this.maxSelectedDays					= (int)Utils.DeserializeProperty( entry, typeof(int), this.maxSelectedDays);
						break;

					case "MinDate":
						this.minDate							= (DateTime)Utils.DeserializeProperty( entry, typeof(DateTime), this.minDate);
						break;

					case "Notes":
						this.notes								= (NotesCollection)Utils.DeserializeProperty( entry, typeof(NotesCollection), this.notes);
						break;

					case "SelectTypeActivity":
						this.selectTypeActivity					= (SelectType)Utils.DeserializeProperty( entry, typeof(SelectType), this.selectTypeActivity);
						break;

					case "SelectTypeDay":
						this.selectTypeDay						= (SelectType)Utils.DeserializeProperty( entry, typeof(SelectType), this.selectTypeDay);
						break;

					case "Tag":
						// Tag can hold any object, so it uses the untyped helper with no target
						// type and no fallback value.
						this.tagValue							= Utils.DeserializeObjectProperty( entry );
						break;

					case "WeekRule":
						this.weekRule							= (CalendarWeekRule)Utils.DeserializeProperty( entry, typeof(CalendarWeekRule), this.weekRule);
						break;

					case "WorkDayStartTime":
						// The start and end times are read separately, and no check here relates
						// them to each other.
						this.workDayStartTime					= (DateTime)Utils.DeserializeProperty( entry, typeof(DateTime), this.workDayStartTime);
						break;

					case "WorkDayEndTime":
						this.workDayEndTime						= (DateTime)Utils.DeserializeProperty( entry, typeof(DateTime), this.workDayEndTime);
						break;

					case "ReminderImage":
						// The image is restored as an Image object and replaces the null default.
						this.reminderImage						= (Image)Utils.DeserializeProperty( entry, typeof(Image), this.reminderImage);
						break;
				}
			}
			// end foreach deserialization entries
			#endregion Read all Property Values
		}
		#endregion Constructor (Deserialization)
		
		#region ISerializable Implementation

		/// <summary>
		/// Serializes the object
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		[System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags=System.Security.Permissions.SecurityPermissionFlag.SerializationFormatter)]
		void ISerializable.GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// All writing is done by the owner, based on the categories given at construction, so
			// which entries appear in the stream is decided there.
			owningCalendarInfo.SerializationHelper( info, context, this.categories );
		}
		#endregion ISerializable Implementation

	}
	#endregion CalendarInfoStreamerAllProps
}
