using System;
using System.Runtime.CompilerServices;
using System.Collections;
using System.Windows.Forms;
using Infragistics.Win.UltraWinSchedule.DayView;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// A collection of <see cref="UltraDayViewKeyActionMapping"/> instances.
	/// </summary> 
	/// <seealso cref="UltraDayViewKeyActionMapping"/>
	/// <seealso cref="Infragistics.Win.UltraWinSchedule.UltraDayView.KeyActionMappings"/>
	public class UltraDayViewKeyActionMappings : KeyActionMappingsBase
	{
		#region Constructor

		/// <summary>
		/// Creates a new instance of the <see cref="UltraDayViewKeyActionMappings"/> class.
		/// </summary>
		public UltraDayViewKeyActionMappings() : base( 75 )
		{
		}
		#endregion Constructor

		// LoadDefaultMappings
		#region LoadDefaultMappings

		/// <summary>
		/// Loads the collection of mappings to their default values.
		/// </summary>
		/// <remarks>
		/// <p class="body">
		/// When you call this method, any mappings that you may have modified in the <see cref="UltraDayViewKeyActionMappings"/> collection will be reloaded with the default values for the
		/// corresponding <see cref="UltraDayViewKeyActionMapping"/> object. To reset a specific key mapping to its default value, you can call the <see cref="KeyActionMappingBase.ResetMapping"/>
		/// method of the <see cref="UltraDayViewKeyActionMapping"/> object.
		/// </p>
		/// </remarks>
		public override void LoadDefaultMappings()
		{
			// Right and Left each appear twice. The time-slot entries disallow VisibleDaySelected
			// and the day entries require it, so at most one entry of each pair applies in a given
			// state.
			UltraDayViewKeyActionMapping[] mappings = new UltraDayViewKeyActionMapping[]
				{
					// Navigate to next day with same TimeSlot
					new UltraDayViewKeyActionMapping( Keys.Right,  UltraDayViewAction.SameTimeSlotNextDay,       UltraDayViewState.AppointmentInEdit|UltraDayViewState.VisibleDaySelected, UltraDayViewState.TimeSlotSelected|UltraDayViewState.NextDayIsInMinMaxRange, SpecialKeys.None, SpecialKeys.None ),
					// Navigate to previous day with same TimeSlot
					new UltraDayViewKeyActionMapping( Keys.Left,   UltraDayViewAction.SameTimeSlotPreviousDay,   UltraDayViewState.AppointmentInEdit|UltraDayViewState.VisibleDaySelected, UltraDayViewState.TimeSlotSelected|UltraDayViewState.PreviousDayIsInMinMaxRange, SpecialKeys.None, SpecialKeys.None ),
					// Navigate to previous TimeSlot
					new UltraDayViewKeyActionMapping( Keys.Up,  UltraDayViewAction.PreviousTimeSlot,           UltraDayViewState.AppointmentInEdit, UltraDayViewState.TimeSlotSelected, SpecialKeys.None, SpecialKeys.None ),
					// Navigate to next TimeSlot
					new UltraDayViewKeyActionMapping( Keys.Down,   UltraDayViewAction.NextTimeSlot,               UltraDayViewState.AppointmentInEdit, UltraDayViewState.TimeSlotSelected, SpecialKeys.None, SpecialKeys.None ),
					// Navigate to first visible day and first TimeSlot
					new UltraDayViewKeyActionMapping( Keys.Home,   UltraDayViewAction.FirstWorkingHourTimeSlot,   UltraDayViewState.AppointmentInEdit, UltraDayViewState.None, SpecialKeys.None, SpecialKeys.None ),
					// Navigate to last visible day and last TimeSlot
					new UltraDayViewKeyActionMapping( Keys.End,    UltraDayViewAction.LastWorkingHourTimeSlot,    UltraDayViewState.AppointmentInEdit, UltraDayViewState.None, SpecialKeys.None, SpecialKeys.None ),
					// Scroll TimeSlots up one page
					new UltraDayViewKeyActionMapping( Keys.PageUp,  UltraDayViewAction.PageUp,                     UltraDayViewState.None, UltraDayViewState.None, SpecialKeys.None, SpecialKeys.None ),
					// Scroll TimeSlots down one page
					new UltraDayViewKeyActionMapping( Keys.PageDown,UltraDayViewAction.PageDown,                   UltraDayViewState.None, UltraDayViewState.None, SpecialKeys.None, SpecialKeys.None ),
					// Select next day
					new UltraDayViewKeyActionMapping( Keys.Right,  UltraDayViewAction.NextVisibleDay,              UltraDayViewState.AppointmentInEdit, UltraDayViewState.VisibleDaySelected, SpecialKeys.None, SpecialKeys.None ),
					// Select previous day
					new UltraDayViewKeyActionMapping( Keys.Left,   UltraDayViewAction.PreviousVisibleDay,          UltraDayViewState.AppointmentInEdit, UltraDayViewState.VisibleDaySelected, SpecialKeys.None, SpecialKeys.None ),
					// Delete selected Appointment
					new UltraDayViewKeyActionMapping( Keys.Delete, UltraDayViewAction.DeleteSelectedAppointments, UltraDayViewState.AppointmentInEdit, UltraDayViewState.AppointmentsSelected, SpecialKeys.None, SpecialKeys.None ),
					// End Edit mode without canceling changes
					new UltraDayViewKeyActionMapping( Keys.Enter,  UltraDayViewAction.EndCurrentEditSaveChanges,   UltraDayViewState.None, UltraDayViewState.AppointmentInEdit, SpecialKeys.All, SpecialKeys.None ),
					// End Edit mode while canceling changes
					new UltraDayViewKeyActionMapping( Keys.Escape, UltraDayViewAction.EndCurrentEditDiscardChanges,UltraDayViewState.None, UltraDayViewState.AppointmentInEdit, SpecialKeys.All, SpecialKeys.None ),
					// Enter Edit Mode
					new UltraDayViewKeyActionMapping( Keys.F2,     UltraDayViewAction.EnterEditMode,              UltraDayViewState.AppointmentInEdit|UltraDayViewState.DraggingAppointments|UltraDayViewState.ResizingAppointment, UltraDayViewState.AppointmentsSelected, SpecialKeys.All, SpecialKeys.None ),
				};

			// Entries are added in array order; where key and state both match more than one
			// entry, this order may decide which one is found first.
			foreach ( UltraDayViewKeyActionMapping mapping in mappings )
			{
				this.Add( mapping ); 
			}	// foreach...		
		}
		#endregion LoadDefaultMappings

		#region Indexer

		/// <summary>
		/// Indexer property.  Returns the <see cref="UltraDayViewKeyActionMapping"/> at the specified position in the collection.
		/// </summary>
		/// <exception cref="ArgumentOutOfRangeException">
		/// <p>The <i>index</i> is less than zero.</p>
		/// <p>-or-</p>
		/// <p><i>index</i> is equal to or greater than <see cref="Infragistics.Shared.ObjectCollectionBase.Count"/>.</p>
		/// </exception>
		public new UltraDayViewKeyActionMapping this[int index] 
		{ 
			get 
			{ 
				// Mappings load on first access, so an indexer read or write on a collection never
				// touched before fills it with the defaults first.
				this.VerifyMappingsAreLoaded();
				return (UltraDayViewKeyActionMapping)this.GetItem(index);
			}
			set 
			{ 
				this.VerifyMappingsAreLoaded();
				
				this.List[index]		= value;
			}
		}
		#endregion Indexer

		// GetEnumerator
		#region GetEnumerator

		/// <summary>
		/// Gets a strongly-typed enumerator that can be used to iterate through the collection.
		/// </summary>
		/// <returns>A <see cref="UltraDayViewKeyActionMappings.UltraDayViewKeyActionMappingEnumerator"/> instance that can be used to iterate through the collection.</returns>
		public UltraDayViewKeyActionMappingEnumerator GetEnumerator()
		{
			this.VerifyMappingsAreLoaded();

			return new UltraDayViewKeyActionMappingEnumerator(this);
		}
		#endregion GetEnumerator
        
		// CopyTo
		#region CopyTo

		/// <summary>
		/// Copies the contents of the collection to a one-dimensional array.
		/// </summary>
		/// <param name="array">The one-dimenstional array which is to contain the entire collection or to which the contents of the collection are to be copied.</param>
		/// <param name="index">The zero-based index in <i>array</i> at which copying begins.</param>
		/// <exception cref="ArgumentNullException"><i>array</i> is a null reference (Nothing in Visual Basic.)</exception>
		/// <exception cref="ArgumentOutOfRangeException">The <i>index</i> is less than zero.</exception>
		/// <exception cref="ArgumentException">
		/// <p>
		/// <i>array</i> is multidimensional.
		/// </p>
		/// -or-
		/// <p>
		/// The number of elements in the source collection is greater than the available space from <i>index</i> to the end of the destination <i>array</i>.
		/// </p>
		/// </exception>
		/// <exception cref="InvalidCastException">The type of the source collection cannot be cast automatically to the type of the destination <i>array</i>.</exception>
		/// <seealso cref="UltraDayViewKeyActionMapping"/>
		/// <seealso cref="UltraDayViewKeyActionMappings"/>
		public new void CopyTo( UltraDayViewKeyActionMapping[] array, int index )
		{
			base.CopyTo ( array, index );
		}
		#endregion CopyTo

		// CreateActionStateMappingsCollection
		#region CreateActionStateMappingsCollection

		/// <summary>
		/// Creates a collecton of <see cref="ActionStateMapping"/> instances containing the mappings for the <see cref="UltraDayView"/>.
		/// </summary>
		/// <returns>A collection of <see cref="ActionStateMapping"/> instances.</returns>
		/// <seealso cref="ActionStateMappingsCollection"/>
		/// <seealso cref="ActionStateMapping"/>
		protected override ActionStateMappingsCollection CreateActionStateMappingsCollection() 
		{
			// These state rules must stay in step with the default key mappings above. The
			// day-to-day moves here require TimeSlotSelected together with the next/previous-day
			// range flags.
			ActionStateMapping[] mappings = new ActionStateMapping[]
			{
				new ActionStateMapping( UltraDayViewAction.SameTimeSlotNextDay			, (long)UltraDayViewState.AppointmentInEdit|(long)UltraDayViewState.VisibleDaySelected, (long)UltraDayViewState.TimeSlotSelected|(long)UltraDayViewState.NextDayIsInMinMaxRange ),
				new ActionStateMapping( UltraDayViewAction.SameTimeSlotPreviousDay		, (long)UltraDayViewState.AppointmentInEdit|(long)UltraDayViewState.VisibleDaySelected, (long)UltraDayViewState.TimeSlotSelected|(long)UltraDayViewState.PreviousDayIsInMinMaxRange ),
				new ActionStateMapping( UltraDayViewAction.PreviousTimeSlot				, (long)UltraDayViewState.AppointmentInEdit, (long)UltraDayViewState.TimeSlotSelected ),
				new ActionStateMapping( UltraDayViewAction.NextTimeSlot					, (long)UltraDayViewState.AppointmentInEdit, (long)UltraDayViewState.TimeSlotSelected ),

				new ActionStateMapping( UltraDayViewAction.FirstWorkingHourTimeSlot		, (long)UltraDayViewState.AppointmentInEdit, 0L ),
				new ActionStateMapping( UltraDayViewAction.LastWorkingHourTimeSlot		, (long)UltraDayViewState.AppointmentInEdit, 0L ),
				new ActionStateMapping( UltraDayViewAction.PageUp						, 0L, 0L ),
				new ActionStateMapping( UltraDayViewAction.PageDown						, 0L, 0L ),
				new ActionStateMapping( UltraDayViewAction.NextVisibleDay				, (long)UltraDayViewState.AppointmentInEdit, (long)UltraDayViewState.VisibleDaySelected ),
				new ActionStateMapping( UltraDayViewAction.PreviousVisibleDay			, (long)UltraDayViewState.AppointmentInEdit, (long)UltraDayViewState.VisibleDaySelected ),
				new ActionStateMapping( UltraDayViewAction.DeleteSelectedAppointments	, (long)UltraDayViewState.AppointmentInEdit, (long)UltraDayViewState.AppointmentsSelected ),
				new ActionStateMapping( UltraDayViewAction.EndCurrentEditSaveChanges	, 0L                              	   , (long)UltraDayViewState.AppointmentInEdit ),
				new ActionStateMapping( UltraDayViewAction.EndCurrentEditDiscardChanges	, 0L                              	   , (long)UltraDayViewState.AppointmentInEdit ),
				new ActionStateMapping( UltraDayViewAction.EnterEditMode				, (long)UltraDayViewState.AppointmentInEdit|(long)UltraDayViewState.DraggingAppointments|(long)UltraDayViewState.ResizingAppointment , (long)UltraDayViewState.AppointmentsSelected )
			};

			return new ActionStateMappingsCollection( mappings );
		}
		#endregion CreateActionStateMappingsCollection

		#region UltraDayViewKeyActionMappingEnumerator class

		/// <summary>
		/// Provides a strongly typed enumerator that can be used to iterate through the items in a <see cref="UltraDayViewKeyActionMappings"/> instance.
		/// </summary>
		public class UltraDayViewKeyActionMappingEnumerator : Infragistics.Shared.DisposableObjectEnumeratorBase
		{
			/// <summary>
			/// Creates a new instance of the <see cref="UltraDayViewKeyActionMappings.UltraDayViewKeyActionMappingEnumerator"/> class.
			/// </summary>
			/// <param name="mappings">The <see cref="UltraDayViewKeyActionMappings"/> instance to enumerate.</param>
			public UltraDayViewKeyActionMappingEnumerator( UltraDayViewKeyActionMappings mappings ) : base ( mappings )
			{
			}
                
			#region Current
			/// <summary>
			/// Gets the current <see cref="UltraDayViewKeyActionMapping"/> instance.
			/// </summary>
			/// <exception cref="InvalidOperationException">
			/// <p>The enumerator has reached the end of the collection</p>
			/// <p>-or-</p>
			/// <p> The enumerator has not been started by calling <see cref="System.Collections.IEnumerator.MoveNext"/>.</p>
			/// </exception>
			public new UltraDayViewKeyActionMapping Current 
			{
				// Current is read through the non-generic IEnumerator and cast, so it throws the
				// same way as the base when it is before the start or past the end.
				get { return (UltraDayViewKeyActionMapping)((IEnumerator)this).Current; }
			}
			#endregion Current
		}
		#endregion UltraDayViewKeyActionMappingEnumerator class
	}
}
