/*
 * Streams a calendar look's per-year look data as one serializable unit. On save, GetObjectData
 * writes a count of the owner's YearLookHash under serializeCount, then one entry per YearLook
 * that reports ShouldSerialize, named by its year. On load, the protected constructor sizes an
 * array from that count and fills it with YearLook entries in arrival order, and the result is
 * read through DeserializedYearLooks.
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
	/// Summary description for CalendarLookstreamer.
	/// </summary>
	[ Serializable(),
	EditorBrowsable(EditorBrowsableState.Advanced)	
	]
	public class CalendarLookStreamer: ISerializable 
	{
		/// <summary>
		/// One constant names the count entry for both writing and reading, so the two sides always
		/// match.
		/// </summary>
		private const string serializeCount = "Count";

		
		/// <summary>
		/// Set only by the internal constructor and read by GetObjectData.
		/// </summary>
		private UltraCalendarLook						owningCalendarLook = null;
		private YearLook[]								deserializedYearLooks			= null;

		#region Constructor

		internal CalendarLookStreamer( UltraCalendarLook owningCalendarLook )
		{
			this.owningCalendarLook = owningCalendarLook;
		}
		#endregion Constructor

		#region Constructor (Deserialization)
		
		// This constructor is necessary because the class is Serializable.
		//
		[System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags=System.Security.Permissions.SecurityPermissionFlag.SerializationFormatter)]
		protected CalendarLookStreamer(SerializationInfo info, StreamingContext context)
		{
			// Next free slot in deserializedYearLooks.
			int i = 0;
			
			foreach (SerializationEntry entry in info)
			{
				// SerializationEntry.ObjectType is used because entry.Value returns null
				// for Nullable properties.
				//
				if (entry.ObjectType == typeof(YearLook))
				{
					// Entries are recognised by type; their year-number names are not used on
					// load.
					YearLook year  = (YearLook)Utils.DeserializeProperty( entry, typeof(YearLook), null );
					// Stored in arrival order, not by year.
					deserializedYearLooks[i] = year;
					i++;
				}
					// Since all other "small-size" properties are set to NOT serialize only
					// the count gets serialized.
					//
				else switch ( entry.Name )
				{
					case serializeCount:
						int count = (int)Utils.DeserializeProperty( entry, typeof(int), 0 );
						// Sized by the full hash count at save time, so slots for skipped looks
						// stay null.
						deserializedYearLooks = new YearLook[ count ];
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
			// The count is added first, so the array exists before any YearLook entry is stored
			// into it.
			Utils.SerializeProperty( info, serializeCount, this.owningCalendarLook.YearLookHash.Count );

			YearLook year = null;

			foreach( DictionaryEntry kvpEntry in this.owningCalendarLook.YearLookHash )
			{
				// The as cast yields null for hash values that are not YearLook, and the check
				// below skips them.
				year = kvpEntry.Value as YearLook;

				// A look for the year 2004 would be written under the entry name "2004".
				if ( year != null && year.ShouldSerialize() )
					Utils.SerializeProperty( info, year.Year.ToString(), year );
			}
		}

		#endregion ISerializable Implementation

		#region Internal Properties
		
		/// <summary>
		/// Available after deserialization and may contain trailing null slots.
		/// </summary>
		internal YearLook[] DeserializedYearLooks
		{
			get { return this.deserializedYearLooks; }
		}

		#endregion Internal Properties
	}
}
