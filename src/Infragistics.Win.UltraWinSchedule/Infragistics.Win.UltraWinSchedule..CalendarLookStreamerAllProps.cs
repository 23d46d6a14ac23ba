/*
 * Holds a calendar look's state for .NET serialization: one constructor captures an owning look
 * and a category filter, and the other rebuilds state from a SerializationInfo. When reading,
 * entries are matched by name and placed into typed collections, the tag, the scroll bar look, or
 * an appearance slot in an array indexed by CalendarLookAppearanceIndex. Writing does not read
 * these fields. GetObjectData hands the SerializationInfo to the owning look's SerializationHelper
 * together with the stored categories.
 */
using Infragistics.Win.UltraWinScrollBar;
using Infragistics.Shared.Serialization;
using System.Runtime.Serialization;


namespace Infragistics.Win.UltraWinSchedule
{
	[ System.Serializable() ]
	public class CalendarLookStreamerAllProps : ISerializable
	{
		/// <summary>
		/// Assigned only by the internal constructor; the deserializing constructor sets it to
		/// null. GetObjectData calls through this reference.
		/// </summary>
		private UltraCalendarLook owningCalendarLook = null;
		internal AppearancesCollection appearances = null;
		/// <summary>
		/// One slot per CalendarLookAppearanceIndex value, addressed by casting the enum member to
		/// int. Slots with no matching entry stay null.
		/// </summary>
		internal AppearanceHolder[] appearanceHolders = null;
		internal DaysOfWeekLookCollection daysOfWeekLook = null;
		internal DaysOfMonthLookCollection daysOfMonthLook = null;
		internal DaysOfYearLookCollection daysOfYearLook = null;
		internal MonthsOfYearLookCollection monthsOfYearLook = null;
		internal WeeksOfYearLookCollection weeksOfYearLook = null;
		internal object tagValue = null;
		internal CalendarLookStreamer calendarLookStreamer = null;
		/// <summary>
		/// Not used while reading; GetObjectData passes it to the owning look's
		/// SerializationHelper.
		/// </summary>
		private CalendarLookCategories categories = CalendarLookCategories.None;
		internal ScrollBarLook scrollBarLook = null;

		internal CalendarLookStreamerAllProps( UltraCalendarLook owningCalendarLook,
												CalendarLookCategories categories )
		{
			this.owningCalendarLook = owningCalendarLook;
			this.categories = categories;

			// Sizing by the enum's value count, then indexing with an int cast, relies on the enum
			// values running from 0 to count minus 1. A value outside that range would make an
			// index throw.
			int appearanceCount = System.Enum.GetValues( typeof(UltraCalendarLook.CalendarLookAppearanceIndex) ).Length;
			appearanceHolders = new AppearanceHolder[ appearanceCount ];
		}

		protected CalendarLookStreamerAllProps( SerializationInfo info, StreamingContext context )
		{
			// Every field is set to its empty default before reading, so anything not present in
			// the stream stays null or None.
			owningCalendarLook = null;
			appearances = null;
			appearanceHolders = null;
			daysOfWeekLook = null;
			daysOfMonthLook = null;
			daysOfYearLook = null;
			monthsOfYearLook = null;
			weeksOfYearLook = null;
			tagValue = null;
			calendarLookStreamer = null;
			categories = CalendarLookCategories.None;
			scrollBarLook = null;

			// The array must exist before the loop, because the appearance cases write straight
			// into it.
			int appearanceCount = System.Enum.GetValues( typeof(UltraCalendarLook.CalendarLookAppearanceIndex) ).Length;
			appearanceHolders = new AppearanceHolder[ appearanceCount ];

			SerializationEntry	entry;
			// Entries are visited in stored order and each case handles one name on its own. If a
			// name appears twice, the later entry overwrites the earlier one.
			SerializationInfoEnumerator e = info.GetEnumerator();
			while ( e.MoveNext() )
			{
				entry = e.Current;

				switch ( entry.Name )
				{
					case "Appearances" :
					{
						// The field's current value is passed along. Here that is null unless an
						// earlier entry with the same name already set it.
						appearances = (AppearancesCollection) Utils.DeserializeProperty( entry, typeof(AppearancesCollection), appearances );
						break;
					}
					case "ActiveDayAppearance" :
					{
						// Using 'as' rather than a cast means a value of another type stores null
						// in the slot instead of throwing.
						appearanceHolders[ (int) UltraCalendarLook.CalendarLookAppearanceIndex.ActiveDay ] = entry.Value as AppearanceHolder;
						break;
					}
					case "AllDayEventAppearance" :
					{
						appearanceHolders[ (int) UltraCalendarLook.CalendarLookAppearanceIndex.AllDayEvent ] = entry.Value as AppearanceHolder;
						break;
					}
					case "AlternateMonthAppearance" :
					{
						appearanceHolders[ (int) UltraCalendarLook.CalendarLookAppearanceIndex.AlternateMonth ] = entry.Value as AppearanceHolder;
						break;
					}
					case "AlternateMonthDayAppearance" :
					{
						appearanceHolders[ (int) UltraCalendarLook.CalendarLookAppearanceIndex.AlternateMonthDay ] = entry.Value as AppearanceHolder;
						break;
					}
					case "AlternateMonthHeaderAppearance" :
					{
						appearanceHolders[ (int) UltraCalendarLook.CalendarLookAppearanceIndex.AlternateMonthHeader ] = entry.Value as AppearanceHolder;
						break;
					}
					case "AppointmentAppearance" :
					{
						appearanceHolders[ (int) UltraCalendarLook.CalendarLookAppearanceIndex.Appointment ] = entry.Value as AppearanceHolder;
						break;
					}
					case "DayAppearance" :
					{
						appearanceHolders[ (int) UltraCalendarLook.CalendarLookAppearanceIndex.Day ] = entry.Value as AppearanceHolder;
						break;
					}
					case "DayOfWeekHeaderAppearance" :
					{
						appearanceHolders[ (int) UltraCalendarLook.CalendarLookAppearanceIndex.DayOfWeekHeader ] = entry.Value as AppearanceHolder;
						break;
					}
					case "DayWithActivityAppearance" :
					{
						appearanceHolders[ (int) UltraCalendarLook.CalendarLookAppearanceIndex.DayWithActivity ] = entry.Value as AppearanceHolder;
						break;
					}
					case "HolidayAppearance" :
					{
						appearanceHolders[ (int) UltraCalendarLook.CalendarLookAppearanceIndex.Holiday ] = entry.Value as AppearanceHolder;
						break;
					}
					case "MonthAppearance" :
					{
						appearanceHolders[ (int) UltraCalendarLook.CalendarLookAppearanceIndex.Month ] = entry.Value as AppearanceHolder;
						break;
					}
					case "MonthHeaderAppearance" :
					{
						appearanceHolders[ (int) UltraCalendarLook.CalendarLookAppearanceIndex.MonthHeader ] = entry.Value as AppearanceHolder;
						break;
					}
					case "NoteAppearance" :
					{
						appearanceHolders[ (int) UltraCalendarLook.CalendarLookAppearanceIndex.Note ] = entry.Value as AppearanceHolder;
						break;
					}
					case "SelectedAppointmentAppearance" :
					{
						appearanceHolders[ (int) UltraCalendarLook.CalendarLookAppearanceIndex.SelectedAppointment ] = entry.Value as AppearanceHolder;
						break;
					}
					case "SelectedDayAppearance" :
					{
						appearanceHolders[ (int) UltraCalendarLook.CalendarLookAppearanceIndex.SelectedDay ] = entry.Value as AppearanceHolder;
						break;
					}
					case "SelectedHolidayAppearance" :
					{
						appearanceHolders[ (int) UltraCalendarLook.CalendarLookAppearanceIndex.SelectedHoliday ] = entry.Value as AppearanceHolder;
						break;
					}
					case "SelectedNoteAppearance" :
					{
						appearanceHolders[ (int) UltraCalendarLook.CalendarLookAppearanceIndex.SelectedNote ] = entry.Value as AppearanceHolder;
						break;
					}
					case "TrailingDayAppearance" :
					{
						appearanceHolders[ (int) UltraCalendarLook.CalendarLookAppearanceIndex.TrailingDay ] = entry.Value as AppearanceHolder;
						break;
					}
					case "MonthDayAppearance" :
					{
						appearanceHolders[ (int) UltraCalendarLook.CalendarLookAppearanceIndex.MonthDay ] = entry.Value as AppearanceHolder;
						break;
					}
					case "WeekAppearance" :
					{
						appearanceHolders[ (int) UltraCalendarLook.CalendarLookAppearanceIndex.Week ] = entry.Value as AppearanceHolder;
						break;
					}
					case "WeekHeaderAppearance" :
					{
						appearanceHolders[ (int) UltraCalendarLook.CalendarLookAppearanceIndex.WeekHeader ] = entry.Value as AppearanceHolder;
						break;
					}
					case "TodayAppearance" :
					{
						appearanceHolders[ (int) UltraCalendarLook.CalendarLookAppearanceIndex.Today ] = entry.Value as AppearanceHolder;
						break;
					}
					// The switch compares names exactly, including case, so this key has to match
					// the stored name character for character.
					case "todayHeaderAppearance" :
					{
						appearanceHolders[ (int) UltraCalendarLook.CalendarLookAppearanceIndex.TodayHeader ] = entry.Value as AppearanceHolder;
						break;
					}
					case "CalendarLookStreamer" :
					{
						calendarLookStreamer = (CalendarLookStreamer) Utils.DeserializeProperty( entry, typeof(CalendarLookStreamer), calendarLookStreamer );
						break;
					}
					case "DaysOfWeekLook" :
					{
						daysOfWeekLook = (DaysOfWeekLookCollection) Utils.DeserializeProperty( entry, typeof(DaysOfWeekLookCollection), daysOfWeekLook );
						break;
					}
					case "DaysOfMonthLook" :
					{
						daysOfMonthLook = (DaysOfMonthLookCollection) Utils.DeserializeProperty( entry, typeof(DaysOfMonthLookCollection), daysOfMonthLook );
						break;
					}
					case "DaysOfYearLook" :
					{
						daysOfYearLook = (DaysOfYearLookCollection) Utils.DeserializeProperty( entry, typeof(DaysOfYearLookCollection), daysOfYearLook );
						break;
					}
					case "MonthsOfYearLook" :
					{
						monthsOfYearLook = (MonthsOfYearLookCollection) Utils.DeserializeProperty( entry, typeof(MonthsOfYearLookCollection), monthsOfYearLook );
						break;
					}
					case "WeeksOfYearLook" :
					{
						weeksOfYearLook = (WeeksOfYearLookCollection) Utils.DeserializeProperty( entry, typeof(WeeksOfYearLookCollection), weeksOfYearLook );
						break;
					}
					case "Tag" :
					{
						// The tag can be of any type, so it is read with the object overload
						// rather than a typed DeserializeProperty call.
						tagValue = Utils.DeserializeObjectProperty( entry );
						break;
					}
					case "ScrollBarLook" :
					{
						scrollBarLook = (ScrollBarLook) Utils.DeserializeProperty( entry, typeof(ScrollBarLook), scrollBarLook );						
						break;
					}
					// Unrecognised names are skipped, so extra entries in the stream do not stop
					// deserialization.
					default :
					{
						break;
					}
				}
			}
		}

		/// <summary>
		/// Nothing is written here directly. The owning look fills the SerializationInfo, with the
		/// categories chosen at construction passed along.
		/// </summary>
		void ISerializable.GetObjectData( SerializationInfo info, StreamingContext context )
		{
			owningCalendarLook.SerializationHelper( info, context, this.categories );
		}
	}
}
