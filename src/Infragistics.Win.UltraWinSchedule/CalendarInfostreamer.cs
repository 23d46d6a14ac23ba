/*
 * Streams a calendar's per-year data as one serializable unit. On save, GetObjectData writes a
 * "count" entry followed by one entry per Year from the owner's YearHash that reports
 * ShouldSerialize, named by its year number. On load, the protected constructor uses the count to
 * size an array and fills it with each Year entry in the order the entries arrive. Other code then
 * reads that array through DeserializedYears.
 */
using System;
using System.Runtime.Serialization;
using Infragistics.Shared;
using System.Runtime.Serialization.Formatters;
using Infragistics.Shared.Serialization;
using System.Collections;
using System.ComponentModel;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// Summary description for CalendarInfostreamer.
	/// </summary>
	[ Serializable(),
	EditorBrowsable(EditorBrowsableState.Advanced)	
	]
	public class CalendarInfoStreamer: ISerializable 
	{

		#region Private Members

		/// <summary>
		/// Set only by the internal constructor. After deserialization it stays null, and
		/// GetObjectData then writes nothing.
		/// </summary>
		private UltraCalendarInfo						owningCalendarInfo = null;
		/// <summary>
		/// Filled only by the deserialization constructor and left null on an instance built for
		/// saving.
		/// </summary>
		private Year[]									deserializedYears			= null;

		#endregion Private Members

		#region Constructor

		internal CalendarInfoStreamer( UltraCalendarInfo owningCalendarInfo )
		{
			this.owningCalendarInfo = owningCalendarInfo;
		}
		#endregion Constructor

		#region Constructor (Deserialization)

		// This constructor is necessary because the class is Serializable.
		//
		[System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags=System.Security.Permissions.SecurityPermissionFlag.SerializationFormatter)]
		protected CalendarInfoStreamer(SerializationInfo info, StreamingContext context)
		{
			// Index of the next free slot in deserializedYears. It advances once per Year entry
			// read.
			int i = 0;
			
			foreach (SerializationEntry entry in info)
			{
				// SerializationEntry.ObjectType is used because entry.Value returns null
				// for Nullable properties.
				//
				if (entry.ObjectType == typeof(Year))
				{
					// Entries are matched by type, not by name, so the year-number names written
					// on save are not used here.
					Year year  = (Year)Utils.DeserializeProperty( entry, typeof(Year), null );
					// Years land in arrival order, not by year number.
					deserializedYears[i] = year;
					i++;
				}
					// Since all other "small-size" properties are set to NOT serialize only
					// the count gets serialized.
					//
				else switch ( entry.Name )
				{
					case "count":
						// The count is YearHash.Count at save time, which includes years skipped
						// by ShouldSerialize. For example, 5 years with 3 saved gives an array of
						// 5 whose last 2 slots stay null.
						int count = (int)Utils.DeserializeProperty( entry, typeof(int), 0 );
						deserializedYears = new Year[ count ];
						break;
				}
			} //end foreach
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
			if ( this.owningCalendarInfo == null )
				return;

			#region Years

			// The count is added before any Year, so on load the array exists before the first
			// Year entry is stored into it.
			Utils.SerializeProperty( info, "count", this.owningCalendarInfo.YearHash.Count );

			foreach( DictionaryEntry kvpEntry in this.owningCalendarInfo.YearHash )
			{
				// Only years reporting ShouldSerialize are written; the year 2004 would be stored
				// under the entry name "2004".
				if ( ((Year)kvpEntry.Value).ShouldSerialize() )
					Utils.SerializeProperty( info, ((Year)kvpEntry.Value).YearNumber.ToString(), (Year)kvpEntry.Value );
			}

			#endregion Years
		}
		#endregion ISerializable Implementation

		#region Internal Properties
	
		/// <summary>
		/// Read after deserialization. It may hold trailing null slots when fewer years were saved
		/// than counted.
		/// </summary>
		internal Year[] DeserializedYears
		{
			get { return this.deserializedYears; }
		}

		#endregion Internal Properties
	}
}
