/*
 * Handles selection, appointment dragging and in-place editing for the day view. The
 * ISelectionManager callbacks turn mouse actions on time slots, visible days, appointments and
 * holidays into changes to the selected time slot range, SelectedVisibleDays and the CalendarInfo
 * selection collections, firing Before/After events and invalidating the affected UI elements. The
 * pivot fields set by SetPivotItem anchor later SelectRange calls. appointmentDragData is created
 * in OnDragStart, used by OnDragMove and cleared in OnDragEnd. For editing,
 * OnEditorBeforeEnterEditMode records activityEnteringEditMode and hooks the editor's events;
 * those handlers promote it to editModeActivity, copy the edited text into the subject on exit,
 * then unhook.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using System.Drawing.Design;
using Infragistics.Win.UltraWinSchedule;
using Infragistics.Win.UltraWinSchedule.DayView;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinSchedule
{
	#region UltraDayView Class

	public partial class UltraDayView : Infragistics.Win.UltraWinSchedule.UltraScheduleControlBase, Infragistics.Shared.IUltraLicensedComponent, ISelectionManager, ISilentTextBoxOwner, IEmbeddableEditorOwner
	{

		#region Constants

        /// <summary>
        /// Static readonly rather than const, so other classes in the assembly read the value at
        /// run time instead of compiling it in.
        /// </summary>
        internal static readonly int MAX_ALL_DAY_EVENT_ROWS = 16;

        internal static readonly int DEFAULT_ALL_DAY_EVENT_AREA_HEIGHT = 25;

        /// <summary>
        /// EditModeOnly is the value ShouldIncludeEditElements tests against. Under it, edit
        /// elements are included only for the activity that is entering or already in edit mode.
        /// </summary>
        private static readonly Infragistics.Win.UltraWinSchedule.ShowEditorButtons defaultShowEditorButtons = Infragistics.Win.UltraWinSchedule.ShowEditorButtons.EditModeOnly;

		#endregion //Constants


		#region Methods


        #region Private/Internal Methods
        /// <summary>
        /// Resolves the appointment editor in order of precedence: an explicitly set
        /// appointmentEditor, then the editor exposed by appointmentEditorControl through
        /// IProvidesEmbeddableEditor, then a lazily created EditorWithText. The fallback is cached
        /// in defaultEditor, so repeated reads return the same instance. This matters because
        /// Editor_OnAfterExitEditMode unhooks events from this property's result, and a removal
        /// only succeeds on the instance that was hooked.
        /// </summary>
        internal EmbeddableEditorBase AppointmentEditorResolved
        {
            get
            {
                if (this.appointmentEditor != null)
                {
                    return this.appointmentEditor;
                }

                if (this.appointmentEditorControl != null)
                {
                    Infragistics.Win.IProvidesEmbeddableEditor ped = this.appointmentEditorControl as Infragistics.Win.IProvidesEmbeddableEditor;
                    return ped.Editor;
                }

                // Created once on first need and reused afterwards, so every later read sees one
                // and the same default editor.
                if (this.defaultEditor == null)
                {
                    this.defaultEditor = new EditorWithText();
                }

                return this.defaultEditor;
            }
        }

        /// <summary>
        /// Lazily creates a single owner bound to this control and caches it, so every caller
        /// shares one owner instance.
        /// </summary>
        internal UltraScheduleControlBaseEmbeddableEditorOwner EmbeddableEditorOwner
        {
            get
            {
                if (this.embeddableEditorOwner == null)
                    this.embeddableEditorOwner = new UltraScheduleControlBaseEmbeddableEditorOwner(this);

                return this.embeddableEditorOwner;
            }
        }

        /// <summary>
        /// Attaches (unhook false) or detaches (unhook true) the same six handlers. Null or
        /// disposed editors are skipped. Hooking twice without an unhook in between attaches each
        /// handler twice, so hook and unhook must stay paired. Here the hook happens in
        /// OnEditorBeforeEnterEditMode and the unhook in Editor_OnAfterExitEditMode.
        /// </summary>
        internal void HookEditorEvents(EmbeddableEditorBase editor, bool unhook)
        {
            if (editor == null || editor.Disposed)
                return;

            if (!unhook)
            {
                editor.ValueChanged += new EventHandler(this.Editor_OnValueChanged);
                editor.BeforeEnterEditMode += new System.ComponentModel.CancelEventHandler(this.Editor_OnBeforeEnterEditMode);
                editor.AfterEnterEditMode += new EventHandler(this.Editor_OnAfterEnterEditMode);
                editor.BeforeExitEditMode += new BeforeExitEditModeEventHandler(this.Editor_OnBeforeExitEditMode);
                editor.AfterExitEditMode += new EventHandler(this.Editor_OnAfterExitEditMode);
                editor.KeyDown += new KeyEventHandler(this.Editor_OnKeyDown);
            }
            else
            {
                // Removing a freshly constructed delegate works because delegates compare equal by
                // target and method, so this detaches the handler added earlier.
                editor.ValueChanged -= new EventHandler(this.Editor_OnValueChanged);
                editor.BeforeEnterEditMode -= new System.ComponentModel.CancelEventHandler(this.Editor_OnBeforeEnterEditMode);
                editor.AfterEnterEditMode -= new EventHandler(this.Editor_OnAfterEnterEditMode);
                editor.BeforeExitEditMode -= new BeforeExitEditModeEventHandler(this.Editor_OnBeforeExitEditMode);
                editor.AfterExitEditMode -= new EventHandler(this.Editor_OnAfterExitEditMode);
                editor.KeyDown -= new KeyEventHandler(this.Editor_OnKeyDown);
            }
        }

        /// <summary>
        /// True when ShowEditorButtons is anything other than EditModeOnly, or when the activity is
        /// the one entering or already in edit mode. Example: under EditModeOnly, an appointment
        /// that is not being edited gets false.
        /// </summary>
        internal bool ShouldIncludeEditElements(IEditableActivity activity)
        {
            return this.ShowEditorButtons != Infragistics.Win.UltraWinSchedule.ShowEditorButtons.EditModeOnly ||
                (activity == this.activityEnteringEditMode || activity == this.editModeActivity);
        }

        #endregion // Private/Internal Methods

        #region ISilentTextBoxOwner Implementation

        /// <summary>
        /// Routes key events from the silent text box into the base control's key handling, so the
        /// control's key events are raised for text-box keys.
        /// </summary>
        void ISilentTextBoxOwner.OnKeyDown(System.Windows.Forms.KeyEventArgs e)
        { 
            base.OnKeyDown(e);
        }

        void ISilentTextBoxOwner.OnKeyPress(System.Windows.Forms.KeyPressEventArgs e)
        {
            base.OnKeyPress(e);
        }

        void ISilentTextBoxOwner.OnKeyUp(System.Windows.Forms.KeyEventArgs e)
        {
            base.OnKeyUp(e);
        }

        /// <summary>
        /// Keys the control claims through IsInputKey are kept from dialog-key processing; all
        /// other keys are handed on to it.
        /// </summary>
        bool ISilentTextBoxOwner.ShouldProcessDialogKey(System.Windows.Forms.Keys keyData)
        {
            return this.IsInputKey(keyData) == false;
        }
        #endregion ISilentTextBoxOwner Implementation

		#region ISelectionManager Implementation

		#region ItemNearestPoint

		/// <summary>
		/// During a drag, maps the mouse point to the item of the same kind as lastItem. A null
		/// lastItem, or any type other than exactly SelectableTimeSlot or VisibleDay, yields null.
		/// For time slots it falls back to the last slot reached by dragging and then to the pivot.
		/// For days it clamps to the first or last visible day outside the day area and otherwise
		/// finds the column under X.
		/// </summary>
		ISelectableItem ISelectionManager.ItemNearestPoint( Point point, ISelectableItem lastItem )
		{
			if ( lastItem == null )
				return null;

			// GetType() comparison matches the exact type only, so an instance of a derived type
			// falls through to the null return at the end.
			if ( lastItem.GetType() == typeof(SelectableTimeSlot) )
			{
				SelectableTimeSlot dummyTimeSlot = lastItem as SelectableTimeSlot;

				if ( dummyTimeSlot == null )
					return null;

				TimeSlotUIElement lastSelectableTimeSlot = this.TimeSlotNearestPoint( point, true );

				if ( lastSelectableTimeSlot == null )
				{
					// When the point maps to no slot, the selection stays where the drag last was.
					// Before any slot has been reached, the pivot slot is used instead.
					if ( this.lastTimeSlotSelectedViaDrag != null )
						return this.lastTimeSlotSelectedViaDrag;
					else
						return this.timeSlotPivot;
				}
				else
				{
					// The UI element's SelectableItem is cast directly, so it has to be a
					// SelectableTimeSlot.
					SelectableTimeSlot lastTimeSlot = (SelectableTimeSlot)lastSelectableTimeSlot.SelectableItem;

					// KLUDGE:
					// Since the TimeSlots are SelectableItems other than the one that is for processing
					// the dragging will be passed in, we have to change the Type to AppointmentDragging
					// to what the moused-over TimeSlot was.
					lastTimeSlot.Type = dummyTimeSlot.Type;

					// Remembered so that a later move onto a point without a slot can return this
					// slot.
					this.lastTimeSlotSelectedViaDrag = lastTimeSlot;
					return lastTimeSlot;
				}
			}
			else if ( lastItem.GetType() == typeof(VisibleDay) )
			{
				VisibleDay dummyVisibleDay = lastItem as VisibleDay;

				if ( dummyVisibleDay == null )
					return null;

				// Assumes the control's element tree contains a DayAreaUIElement; its bounds
				// decide the clamping below.
				DayAreaUIElement dayAreaElement = (DayAreaUIElement)this.ControlUIElement.GetDescendant(typeof(DayAreaUIElement));

				// Left of the day area gives the first visible day and right of it gives the last,
				// so dragging past either edge still extends the selection to that end.
				if ( point.X < dayAreaElement.Rect.Left )
					return this.VisibleDays.FirstVisibleDay;
				else if ( point.X > dayAreaElement.Rect.Right )
					return this.VisibleDays.LastVisibleDay;
				else
				{
					// Child position i is used directly as the VisibleDays index, so the day
					// area's children are taken to be in visible-day order.
					for ( int i = 0; i < dayAreaElement.ChildElements.Count; i++ )
					{
						DayUIElement element = dayAreaElement.ChildElements[i] as DayUIElement;

						if ( element != null )
						{
							if ( element.IsXCoordinateInElement( point.X ) )
								return this.VisibleDays[i];
						}
					}
				}

				// Reached when X lies inside the area but no day column claims it. The pivot day
				// is returned, so the selection collapses back to its anchor.
				return this.visibleDayPivot;
			}

			return null;
		}

		#endregion ItemNearestPoint

		#region OnDragStart

		/// <summary>
		/// Only an Appointment can start a drag; every other item type returns false. The drag is
		/// also refused when no selected appointment is editable. On success it sets the drag
		/// cursor and creates appointmentDragData, whose presence makes OnDragMove and OnDragEnd
		/// act.
		/// </summary>
		bool ISelectionManager.OnDragStart( ISelectableItem item, Point mousePosition )
		{
			if ( item is Appointment )
			{
				bool hasLockedAppointments = false;

				// hasLockedAppointments becomes true as soon as one selected appointment is not
				// Locked. If every selected appointment is Locked, or none is selected, it stays
				// false and the drag is refused.
				foreach ( Appointment appointment in this.CalendarInfo.SelectedAppointments )
				{
					if ( !appointment.Locked )
					{
						hasLockedAppointments = true;
						break;
					}
				}

				// No Appointment's were editable. 
				if ( !hasLockedAppointments )
					return false;

				#region Set Cursor

				// Set the drag cursor.
				if ( (Control.ModifierKeys & Keys.Control) == Keys.Control )
				{
					// Control held at drag start makes the base class aware of the key through
					// ProcessAppointmentDragControlKey(true) and shows DragPlusCursor; otherwise
					// the plain DragCursor is shown.
					base.ProcessAppointmentDragControlKey( true );
					Cursor.Current = this.DragPlusCursor;
				}
				else
					Cursor.Current = this.DragCursor;

				#endregion Set Cursor

				#region Populate AppointmentDragData

				// Resolves the starting drop target three ways from the same point: the visible
				// day, the time slot directly under it, and the nearest time slot element.
				VisibleDay dummyDropDay = this.GetVisibleDayFromPoint( mousePosition );
				TimeSlot dropTimeSlotAt = this.GetTimeSlotFromPoint( mousePosition );
				TimeSlotUIElement nearestTimeSlot = this.TimeSlotNearestPoint( mousePosition, false );

				DateTime startDateTime;
				DateTime endDateTime;

				// Over a time slot, or over no day at all, the nearest slot's bounds become the
				// range. Over a day but not a slot, the whole day is used: from Date at midnight
				// to the latest time of that same day given by ForceLatestTimeOfDay.
				if ( dropTimeSlotAt != null || dummyDropDay == null )
				{
					startDateTime = nearestTimeSlot.StartDateTime;
					endDateTime = nearestTimeSlot.EndDateTime;
				}
				else
				{
					startDateTime = dummyDropDay.Date;
					endDateTime = UltraCalendarInfo.ForceLatestTimeOfDay( dummyDropDay.Date );
				}

				// Records the control, the dragged appointment and the initial range; LastTimeSlot
				// gives later moves a point to compare against.
				this.appointmentDragData = new AppointmentDragData( this, item as Appointment, startDateTime, endDateTime );
				this.appointmentDragData.LastTimeSlot = nearestTimeSlot;

				// The all-day area date is recorded only when the point hit a visible day.
				if ( dummyDropDay != null )
					this.appointmentDragData.LastAllDayEventAreaDragDate = dummyDropDay.Date;
				#endregion Populate AppointmentDragData

				return true;
			}

			return false;
		}
		#endregion OnDragStart

		#region OnDragMove

		/// <summary>
		/// Acts only while a drag started by OnDragStart is in progress. The flag
		/// appointmentsWereDragged is set after each move and is not reset here.
		/// </summary>
		void ISelectionManager.OnDragMove( ref MouseMessageInfo msginfo )
		{
			// ********************************************************
			// MoveOrCopy appointments being dragged.
			// ********************************************************
			if ( this.appointmentDragData != null )
			{
				this.DragAppointments( msginfo );
				this.appointmentsWereDragged = true;
			}
		}
		#endregion OnDragMove

		#region OnDragEnd

		/// <summary>
		/// A cancelled drag restores appointments to their pre-drag positions. In every case the
		/// drag data is cleared, so further OnDragMove calls do nothing, and the cursor goes back
		/// to the default. Without drag data the call has no effect.
		/// </summary>
		void ISelectionManager.OnDragEnd( bool cancelled )
		{
			if ( this.appointmentDragData != null )
			{
				// Cancel the dragging.
				if ( cancelled )
				{
					this.RestoreAppointmentsToPreDragPositions();
				}

				// Reset the AppointmentDragData.
				this.appointmentDragData = null;

				// Reset the cursor.
				Cursor.Current = Cursors.Default;
			}
		}
		#endregion OnDragEnd

		#region SelectItem

		/// <summary>
		/// Dispatches on the item's type. Time slots, visible days, appointments and holidays
		/// return false; any other item returns true. Each branch calls ClearSelections with false,
		/// or with clearExistingSelection, in a different one of its five positions.
		/// </summary>
		bool ISelectionManager.SelectItem( ISelectableItem item, bool clearExistingSelection )
		{
			#region SelectableTimeSlot

			if ( item is SelectableTimeSlot )
			{
				this.ClearSelections( true, false, true, true, true );

				SelectableTimeSlot selTimeSlot = item as SelectableTimeSlot;


				// DayViewDragging replaces the range with this single slot. AppointmentResizing
				// hands the slot to ResizeAppointment. Any other type does nothing beyond the
				// ClearSelections call above.
				if ( selTimeSlot.Type == SelectableTimeSlotType.DayViewDragging )
				{
					this.selectingTimeSlots = true;

					// Create the temporary range.
					SelectedTimeSlotRange tempSelectedTimeSlotRange = new SelectedTimeSlotRange( this, selTimeSlot.StartDateTime, selTimeSlot.EndDateTime );

					// Only fire the selection changed event if the range has changed.
					if ( tempSelectedTimeSlotRange.StartDateTime != this.SelectedTimeSlotRange.StartDateTime ||
						tempSelectedTimeSlotRange.EndDateTime != this.SelectedTimeSlotRange.EndDateTime )
					{
						// Fire BeforeTimeSlotSelectionChanged, which allows handlers to cancel the
						// selection that is about to take place.
						BeforeTimeSlotSelectionChangedEventArgs beforeSelectTimeSlotEventArgs = new BeforeTimeSlotSelectionChangedEventArgs( this.selectedTimeSlotRange, tempSelectedTimeSlotRange );

						// Handlers may cancel. A cancelled change assigns nothing and fires no
						// After event, but ClearSelections at the top of this branch has already
						// run.
						this.FireEvent( DayViewEventIds.BeforeTimeSlotSelectionChanged, beforeSelectTimeSlotEventArgs );

						if ( !beforeSelectTimeSlotEventArgs.Cancel )
						{
							this.selectedTimeSlotRange = tempSelectedTimeSlotRange;
							// The new range is assigned and the day area repainted before
							// AfterTimeSlotSelectionChanged fires, so handlers already see the new
							// range.
							this.ControlUIElement.GetDescendant( typeof( DayAreaUIElement ) ).Invalidate( true );
							this.FireEvent( DayViewEventIds.AfterTimeSlotSelectionChanged, new EventArgs() );
						}
					}
				}
				else if ( selTimeSlot.Type == SelectableTimeSlotType.AppointmentResizing )
					this.ResizeAppointment( selTimeSlot );

				return false;
			}

			#endregion SelectableTimeSlot

			#region VisibleDay

			else if ( item is VisibleDay )
			{
				// Replaces the day selection with this one day. First and last selected days both
				// become this day.
				this.ClearSelections( true, true, false, true, true );
				VisibleDay visibleDay = item as VisibleDay;

				if ( visibleDay != null )
				{
					this.SelectedVisibleDays.Clear();
					this.SelectedVisibleDays.Add( visibleDay );
					this.ControlUIElement.GetDescendant( typeof( AllDayEventAreaUIElement ) ).Invalidate( true );
					
					// Update the first and last visibleDaySelected since none are selected.
					this.firstVisibleDaySelected = visibleDay;
					this.lastVisibleDaySelected = visibleDay;
				}

				return false;
			}

			#endregion VisibleDay
			#region Appointment

			else if ( item is Appointment )
			{
				// Selecting the pivot appointment again while it is already selected leaves the
				// whole selection untouched and only sets selectAppointmentReceived.
				if ( ( item == this.appointmentPivot ) && ( item.IsSelected ) )
				{
					this.selectAppointmentReceived = true;
					return false;
				}

				// clearExistingSelection is passed in the fourth position. The Exists check below
				// keeps an already-selected appointment from being added twice.
				this.ClearSelections( false, true, true, clearExistingSelection, true );
				Appointment appointment = item as Appointment;

				if ( appointment != null )
				{
					if ( !this.CalendarInfo.SelectedAppointments.Exists( appointment ) )
					{
						this.CalendarInfo.SelectedAppointments.Add( appointment );
						this.ControlUIElement.GetDescendant( typeof( DayAreaUIElement ) ).Invalidate( true );
					}

					// We need to know whether or not this was the Appointment that
					// received the select.
					this.selectAppointmentReceived = true;
				}

				return false;
			}
			#endregion Appointment
			#region Holiday

			else if ( item is Holiday )
			{
				// Same early return as for appointments, but no flag is set for holidays.
				if ( ( item == this.holidayPivot ) && ( item.IsSelected ) )
					return false;

				this.ClearSelections( false, true, true, true, clearExistingSelection );
				Holiday holiday = item as Holiday;

				if ( holiday != null )
				{
					if ( !this.CalendarInfo.SelectedHolidays.Exists( holiday ) )
					{
						this.CalendarInfo.SelectedHolidays.Add( holiday );
						this.ControlUIElement.GetDescendant( typeof( DayAreaUIElement ) ).Invalidate( true );
					}
				}

				return false;
			}

			#endregion Holiday
			else
				return true;
		}
		#endregion SelectItem

		#region UnselectItem

		/// <summary>
		/// Mirrors SelectItem. For a time slot the entire range is cleared, whichever slot is
		/// passed. For a visible day all selected days are cleared without firing an event.
		/// Appointments and holidays are removed only if present. Unknown item types return true.
		/// </summary>
		bool ISelectionManager.UnselectItem( ISelectableItem item, bool clearExistingSelection )
		{
			#region SelectableTimeSlot

			if ( item is SelectableTimeSlot )
			{
				this.selectingTimeSlots = true;

				// A null new range tells BeforeTimeSlotSelectionChanged handlers that the
				// selection is being cleared, and they may cancel this.
				BeforeTimeSlotSelectionChangedEventArgs beforeSelectTimeSlotEventArgs = new BeforeTimeSlotSelectionChangedEventArgs( this.selectedTimeSlotRange, null );
				this.FireEvent( DayViewEventIds.BeforeTimeSlotSelectionChanged, beforeSelectTimeSlotEventArgs );

				if ( !beforeSelectTimeSlotEventArgs.Cancel )
				{
					this.selectedTimeSlotRange = null;
					this.ControlUIElement.GetDescendant( typeof( DayAreaUIElement ) ).Invalidate( true );
					this.FireEvent( DayViewEventIds.AfterTimeSlotSelectionChanged, new EventArgs() );
				}

				return false;
			}
			#endregion SelectableTimeSlot

			#region VisibleDay

			else if ( item is VisibleDay )
			{
				this.SelectedVisibleDays.Clear();
				this.ControlUIElement.GetDescendant( typeof( AllDayEventAreaUIElement ) ).Invalidate( true );
				return false;
			}

			#endregion VisibleDay
			#region Appointment

			else if ( item is Appointment )
			{
				this.ClearSelections( true, true, true, clearExistingSelection, true );
				Appointment appointment = item as Appointment;

				if ( ( appointment != null ) && ( this.CalendarInfo.SelectedAppointments.Exists( appointment ) ) )
				{
					this.CalendarInfo.SelectedAppointments.Remove( appointment );
					this.ControlUIElement.GetDescendant( typeof( DayAreaUIElement ) ).Invalidate( true );
				}

				return false;
			}

			#endregion Appointment
			#region Holiday

			else if ( item is Holiday )
			{
				this.ClearSelections( true, true, true, true, clearExistingSelection );
				Holiday holiday = item as Holiday;

				if ( ( holiday != null ) && ( this.CalendarInfo.SelectedHolidays.Exists( holiday ) ) )
				{
					this.CalendarInfo.SelectedHolidays.Remove( holiday );
					this.ControlUIElement.GetDescendant( typeof( DayAreaUIElement ) ).Invalidate( true );
				}

				return false;
			}
			#endregion Holiday

			return true;
		}
		#endregion UnselectItem

		#region SetPivotItem

		/// <summary>
		/// During a range select an existing pivot is kept, so repeated range extensions stay
		/// anchored on the first item. Otherwise the item becomes the new pivot. Example: clicking
		/// day 3 sets the pivot to day 3; a range select on day 5 leaves the pivot at 3, and
		/// SelectRange then adds days 3 to 5.
		/// </summary>
		void ISelectionManager.SetPivotItem( ISelectableItem item, bool IsRangeSelect )
		{
			#region SelectableTimeSlot

			if ( item is SelectableTimeSlot )
			{
				SelectableTimeSlot timeSlot = item as SelectableTimeSlot;

				if ( timeSlot.Type == SelectableTimeSlotType.DayViewDragging )
					this.selectingTimeSlots = true;

				if ( ( IsRangeSelect ) && ( this.timeSlotPivot != null ) )
					return;
				else
				{
					this.timeSlotPivot = timeSlot;

					if ( this.debugging )
						return;
				}
			}

			#endregion SelectableTimeSlot

			#region VisibleDay

			else if ( item is VisibleDay )
			{
				if ( ( IsRangeSelect ) && ( this.visibleDayPivot != null ) )
					return;

				// Replaced whenever this is not a range select, or when no pivot exists yet.
				this.visibleDayPivot = item as VisibleDay;
				return;
			}

			#endregion VisibleDay
			#region Appointment

			else if ( item is Appointment )
			{
				if ( ( IsRangeSelect ) && ( this.appointmentPivot != null ) )
					return;

				this.appointmentPivot = item as Appointment;
				return;
			}

			#endregion Appointment
			#region Holiday

			else if ( item is Holiday )
			{
				if ( ( IsRangeSelect ) && ( this.holidayPivot != null ) )
					return;

				this.holidayPivot = item as Holiday;
				return;
			}

			#endregion Holiday
		}
		#endregion SetPivotItem

		#region SetInitialSelection

		/// <summary>
		/// Intentionally empty: the day view sets no initial selection through this callback.
		/// </summary>
		void ISelectionManager.SetInitialSelection( ISelectableItem item )
		{
			// Don't do anything for a DayView.
		}
		#endregion SetInitialSelection

		#region TranslateItem

		/// <summary>
		/// Leaves the item unchanged; the ref parameter is never reassigned.
		/// </summary>
		void ISelectionManager.TranslateItem( ref ISelectableItem item )
		{
		}
		#endregion TranslateItem

		#region SelectRange

		/// <summary>
		/// Time slots span from timeSlotPivot to the target slot. Visible days add every day
		/// between visibleDayPivot and the target. Appointments and holidays toggle: a range select
		/// on one already selected removes it. Unknown types return true.
		/// </summary>
		bool ISelectionManager.SelectRange( ISelectableItem item, bool clearExistingSelection )
		{
			#region SelectableTimeSlot

			if ( item is SelectableTimeSlot )
			{
				SelectableTimeSlot selTimeSlot = item as SelectableTimeSlot;

				if ( selTimeSlot.Type == SelectableTimeSlotType.DayViewDragging )
				{
					this.selectingTimeSlots = true;

					// Create the temporary range.
					SelectedTimeSlotRange tempSelectedTimeSlotRange = null;

					// The pivot slot is always included, whichever way the drag runs.
					// Example: pivot 10:00–10:30 and target 9:00–9:30 give (10:30, 9:00); target
					// 11:00–11:30 gives (10:00, 11:30). timeSlotPivot must already be set by
					// SetPivotItem before a range select reaches here.
					if ( timeSlotPivot.StartDateTime > selTimeSlot.EndDateTime )
						tempSelectedTimeSlotRange = new SelectedTimeSlotRange( this, timeSlotPivot.EndDateTime, selTimeSlot.StartDateTime );
					else
						tempSelectedTimeSlotRange = new SelectedTimeSlotRange( this, timeSlotPivot.StartDateTime, selTimeSlot.EndDateTime );

					// Only fire the selection changed event if the range has changed.
					if ( tempSelectedTimeSlotRange.StartDateTime != this.SelectedTimeSlotRange.StartDateTime ||
						tempSelectedTimeSlotRange.EndDateTime != this.SelectedTimeSlotRange.EndDateTime )
					{
						// Fire BeforeTimeSlotSelectionChanged, which allows handlers to cancel the
						// selection that is about to take place.
						BeforeTimeSlotSelectionChangedEventArgs beforeSelectTimeSlotEventArgs = new BeforeTimeSlotSelectionChangedEventArgs( this.selectedTimeSlotRange, tempSelectedTimeSlotRange );
						this.FireEvent( DayViewEventIds.BeforeTimeSlotSelectionChanged, beforeSelectTimeSlotEventArgs );

						if ( !beforeSelectTimeSlotEventArgs.Cancel )
						{
							// Unlike SelectItem, ClearSelections runs only after handlers allowed
							// the change, so a cancelled range change leaves other selections
							// intact. Here the After event fires before the repaint.
							this.ClearSelections( true, false, true, true, true );
							this.selectedTimeSlotRange = tempSelectedTimeSlotRange;

							this.FireEvent( DayViewEventIds.AfterTimeSlotSelectionChanged, new EventArgs() );

							this.ControlUIElement.GetDescendant( typeof( DayAreaUIElement ) ).Invalidate( true );
						}
					}
				}
				else if ( selTimeSlot.Type == SelectableTimeSlotType.AppointmentResizing )
                {
                    this.ResizeAppointment( selTimeSlot );
                }

				return false;
			}
			#endregion SelectableTimeSlot

			#region VisibleDay

			else if ( item is VisibleDay )
			{
				// clearExistingSelection goes in the third position, so existing selected days may
				// remain. The loop below then adds the new span without clearing
				// SelectedVisibleDays first.
				this.ClearSelections( true, true, clearExistingSelection, true, true );
				VisibleDay tempVisibleDay = item as VisibleDay;

				if ( tempVisibleDay != null )
				{
					// visibleDayPivot, set by SetPivotItem, supplies the anchor; both indices come
					// from the same VisibleDays collection.
					int pivotItemIndex = this.VisibleDays.GetIndexOf( visibleDayPivot );
					int selectedItemIndex = this.VisibleDays.GetIndexOf( tempVisibleDay );

					// Let's ensure that the pivot item index is before the selected item index.
					if ( pivotItemIndex > selectedItemIndex )
					{
						// The swap makes the loop ascend. Example: pivot at index 4 and clicked
						// day at index 1 become 1 and 4, so days 1, 2, 3 and 4 are added.
						int holder = pivotItemIndex;
						pivotItemIndex = selectedItemIndex;
						selectedItemIndex = holder;
					}

					// Update the first and last visibleDaySelected to match the range.
					this.firstVisibleDaySelected = visibleDayPivot;
					// These keep the pivot and the clicked day as given, whatever their order,
					// while the loop uses the sorted indices.
					this.lastVisibleDaySelected = tempVisibleDay;

					// Loop through the VisibleDays between the pivot and selected items,
					// adding each one.
					for ( int i = pivotItemIndex; i <= selectedItemIndex; i++ )
						this.SelectedVisibleDays.Add( this.VisibleDays[i] );

					this.ControlUIElement.GetDescendant( typeof( AllDayEventAreaUIElement ) ).Invalidate( true );
				}

				return false;
			}

			#endregion VisibleDay
			#region Appointment

			else if ( item is Appointment )
			{
				this.ClearSelections( true, true, true, false, true );
                // Ends any in-place appointment edit before the selection changes.
                this.InPlaceApptEditManager.EndCurrentEdit(true);
				Appointment tempAppointment = item as Appointment;

				if ( tempAppointment != null )
				{
					// Toggle: an absent appointment is added and a present one is removed. Either
					// way the day area is repainted.
					if ( !this.CalendarInfo.SelectedAppointments.Exists( tempAppointment ) )
						this.CalendarInfo.SelectedAppointments.Add( tempAppointment );
					else
						this.CalendarInfo.SelectedAppointments.Remove( tempAppointment );

					this.ControlUIElement.GetDescendant( typeof( DayAreaUIElement ) ).Invalidate( true );
				}

				return false;
			}

			#endregion Appointment
			#region Holiday

			else if ( item is Holiday )
			{
				this.ClearSelections( true, true, true, true, false );
				Holiday tempHoliday = item as Holiday;

				if ( tempHoliday != null )
				{
					// Holidays toggle the same way as appointments, with the fifth ClearSelections
					// position left false.
					if ( !this.CalendarInfo.SelectedHolidays.Exists( tempHoliday ) )
						this.CalendarInfo.SelectedHolidays.Add( tempHoliday );
					else
						this.CalendarInfo.SelectedHolidays.Remove( tempHoliday );

					this.ControlUIElement.GetDescendant( typeof( DayAreaUIElement ) ).Invalidate( true );
				}

				return false;
			}

			#endregion Holiday
			else
				return true;
		}

		#endregion SelectRange

		#region UnselectRange

		/// <summary>
		/// Only DayViewDragging time slots, appointments and holidays are handled. A VisibleDay is
		/// not handled here and returns true, like any unknown type. Other time slot types return
		/// false without changing anything.
		/// </summary>
		bool ISelectionManager.UnselectRange( ISelectableItem item, bool clearExistingSelection )
		{
			#region SelectableTimeSlot

			if ( item is SelectableTimeSlot )
			{
				SelectableTimeSlot selTimeSlot = item as SelectableTimeSlot;

				if ( selTimeSlot.Type == SelectableTimeSlotType.DayViewDragging )
				{
					// Explicit interface members are reachable only through the interface, hence
					// the cast in the call that follows, which clears the whole time slot range.
					this.selectingTimeSlots = true;
					( (ISelectionManager)this ).UnselectItem( item, clearExistingSelection );
				}

				return false;
			}
			#endregion SelectableTimeSlot

			#region Appointment

			else if ( item is Appointment )
			{
				this.ClearSelections( true, true, true, false, true );
				Appointment tempAppointment = item as Appointment;

				if ( ( tempAppointment != null ) && ( this.CalendarInfo.SelectedAppointments.Exists( tempAppointment ) ) )
				{
					this.CalendarInfo.SelectedAppointments.Remove( tempAppointment );
					this.ControlUIElement.GetDescendant( typeof( DayAreaUIElement ) ).Invalidate( true );
				}

				return false;
			}
			#endregion Appointment

			#region Holiday

			else if ( item is Holiday )
			{
				this.ClearSelections( true, true, true, true, false );
				Holiday tempHoliday = item as Holiday;

				if ( ( tempHoliday != null ) && ( this.CalendarInfo.SelectedHolidays.Exists( tempHoliday ) ) )
				{
					this.CalendarInfo.SelectedHolidays.Remove( tempHoliday );
					this.ControlUIElement.GetDescendant( typeof( DayAreaUIElement ) ).Invalidate( true );
				}

				return false;
			}

			#endregion Holiday
			else
				return true;
		}
		#endregion UnselectRange

		#endregion ISelectionManager Implementation


		#region OnBeginInit

		/// <summary>
		/// Thie method is called at the beginning of the control's initialization
		/// phase.  Typically these events are only fired on the designer control.
		/// </summary>
		protected override void OnBeginInit()
		{
			// Set before the base call, so work done by the base during this phase already sees
			// the flag.
			this.isInitializingComponent = true;
			base.OnBeginInit();
		}
		#endregion OnBeginInit

		#region OnEndInit
		/// <summary>
		/// This method is called at the end of the control's initialization phase.
		/// Typically these events are only fired on the designer control.
		/// </summary>
		protected override void OnEndInit()
		{
			// Must set this flag, otherwise Appointment.Editable won't work
			// correctly.
			this.initializing = true;

			// Syncs the root element's rectangle with the client area when the sizes differ, and
			// dirties its children so layout is recomputed with the new size.
			if ( this.ControlUIElement.Rect.Size != this.ClientSize )
			{
				this.ControlUIElement.Rect = this.ClientRectangle;
				this.ControlUIElement.DirtyChildElements();
			}

			// Outside design mode, scrolls to the active day's work start. DaysOfWeek is indexed
			// by the System.DayOfWeek of the active date, and the result carries WorkDayStartTime.
			// Example: an active Monday whose work day starts at 8:30 leads to
			// EnsureTimeSlotVisible(8, 30, true).
			if ( !this.DesignMode )
			{
				// Scroll to the active time.  This has the effect of scroll to the
				// start time of the twenty-four hour clock corresponding to the active
				// day's start work time, and then moving minutes forward so that the
				// active day's time of day is at the top of the time slots being displayed.
				DayOfWeek dayOfWeek = this.CalendarInfo.DaysOfWeek[this.CalendarInfo.ActiveDay.Date.DayOfWeek];

				this.EnsureTimeSlotVisible( dayOfWeek.WorkDayStartTime.Hour, dayOfWeek.WorkDayStartTime.Minute, true );
			}

			// Must set this flag, otherwise Appointment.Editable won't work
			// correctly.
			this.initializing = false;

			// Cleared before base.OnEndInit, so the base's end-of-init work sees initialization as
			// finished.
			this.isInitializingComponent = false;
			base.OnEndInit();
		}

		#endregion // OnEndInit

        #region IEmbeddableEditorOwner Implementation


        /// <summary>
        /// Non-appointments get an empty string. An appointment that is being edited, is entering
        /// edit mode or is an all-day event shows only its Subject. Other appointments get an
        /// optional time range, then the Subject, then the Location in parentheses when the
        /// Location is non-empty.
        /// </summary>
        string IEmbeddableEditorOwner.GetActivityText(IEditableActivity activity)
        {
            Appointment appt = activity as Appointment;
            string displayValue = string.Empty;

            if (appt != null)
            {
                if (this.EditorInfoProvider.IsActivityInEditMode(activity) ||
                    activity == this.activityEnteringEditMode ||
                    appt.AllDayEvent)
                {
                    displayValue = appt.Subject;
                }
                else
                {
                    // Time is displayed for appointments that are not all day and whose
                    // duration differs from the time slot interval.
                    //
                    int apptMinutes = 0;
                    int timeSlotMinutes = 0;

                    // Both minute counts are filled through ref parameters by the base class and
                    // compared below.
                    base.GetVisibleApptAndSlotMinutes(appt, ref apptMinutes, ref timeSlotMinutes);

                    // Example: with 30-minute slots, a 9:00 to 10:00 appointment gives 60 against
                    // 30, so the start-end prefix is added. A 9:00 to 9:30 appointment gives 30
                    // against 30, so only the Subject and Location appear.
                    bool isApptTimeSlotDuration = (apptMinutes == timeSlotMinutes);

                    // Caluclate the required buffer size.
                    //
                    StringBuilder displayValueBuilder;

                    // The extra 25 characters of capacity leave room for the time prefix and
                    // Location. Capacity is only a starting size; the builder grows as needed.
                    if (appt.Subject != null)
                        displayValueBuilder = new StringBuilder(appt.Subject.Length + 25);
                    else
                        displayValueBuilder = new StringBuilder(25);

                    if (!isApptTimeSlotDuration)
                    {
                        displayValueBuilder.Append(UltraScheduleControlBase.GetFormattedAppointmentTime(appt, false));
                        displayValueBuilder.Append("-");
                        displayValueBuilder.Append(UltraScheduleControlBase.GetFormattedAppointmentTime(appt, true));

                        displayValueBuilder.Append(" ");
                    }
                    // Appending a null Subject adds nothing, so the text may hold only the time
                    // prefix and the Location.
                    displayValueBuilder.Append(appt.Subject);

                    if (appt.Location != null && appt.Location.Length > 0)
                    {
                        displayValueBuilder.Append(" (");
                        displayValueBuilder.Append(appt.Location);
                        displayValueBuilder.Append(")");
                    }

                    displayValue = displayValueBuilder.ToString();
                }
            }

            return displayValue;
        }

        /// <summary>
        /// requestedProps lists the properties still to resolve. Each step that sets a property
        /// clears its flag, as the alignment steps do, so earlier sources take precedence. In edit
        /// mode EditAppearance is merged before the appointment or all-day appearance; outside edit
        /// mode only the appointment appearance applies.
        /// </summary>
        void IEmbeddableEditorOwner.ResolveEditAppearance(IEditableActivity activity, bool isInEditMode, ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
        {
            Appointment appt = activity as Appointment;

            if (isInEditMode)
            {
                if (!appt.AllDayEvent)
                {
                    // Resolve the EditAppearance before the default appearance.
                    //
                    if (this.HasEditAppearance)
                    {
                        this.EditAppearance.MergeData(ref appearance, ref requestedProps);
                    }

                    this.ResolveAppointmentAppearance(appt, ref appearance, ref requestedProps);

                    // Maintain the font size of the font from the TextElement elements.
                    //
                    EmbeddableEditorBase editor = this.EditorInfoProvider.GetEditor(appt);
                    // The element being edited may be null, in which case EnsureFontFitsInEditor
                    // receives null.
                    EmbeddableUIElementBase textElement = editor != null ? editor.ElementBeingEdited : null;

                    // Must adjust the font size to fit into the edit box.
                    //
                    this.InPlaceApptEditManager.EnsureFontFitsInEditor(ref appearance, textElement);
                }
                else
                {
                    // Adjust the HAlign and VAlign so the text fits better in the box.
                    // Make it left-aligned and vertically centered.
                    //
                    if ((requestedProps & AppearancePropFlags.TextHAlign) == AppearancePropFlags.TextHAlign)
                    {
                        // Left and middle alignment are applied only if still requested, and their
                        // flags are cleared so later merges cannot override them.
                        appearance.TextHAlign = Infragistics.Win.HAlign.Left;
                        requestedProps &= ~AppearancePropFlags.TextHAlign;
                    }

                    if ((requestedProps & AppearancePropFlags.TextVAlign) == AppearancePropFlags.TextVAlign)
                    {
                        appearance.TextVAlign = Infragistics.Win.VAlign.Middle;
                        requestedProps &= ~AppearancePropFlags.TextVAlign;
                    }

                    if (this.HasEditAppearance)
                    {
                        this.EditAppearance.MergeData(ref appearance, ref requestedProps);
                    }

                    this.ResolveAllDayEventAppearance(appt, ref appearance, ref requestedProps);

                    // Seems like the font when all-day-event is in edit mode is still larger than
                    // the non-all-day font.
                    //
                    {
                        // A scratch appearance requesting only FontData resolves the all-day font
                        // with the extra false argument. The smaller of the two sizes is kept.
                        // Example: 10pt in edit mode against 8.25pt from the scratch resolve gives
                        // 8.25pt.
                        AppearanceData tempAppData = new AppearanceData();
                        AppearancePropFlags tempAppProps = AppearancePropFlags.FontData;

                        this.ResolveAllDayEventAppearance(appt, ref tempAppData, ref tempAppProps, false);

                        appearance.FontData.SizeInPoints = Math.Min(appearance.FontData.SizeInPoints, tempAppData.FontData.SizeInPoints);
                    }
                }
            }
            else
            {
                ResolveAppointmentAppearance(appt, ref appearance, ref requestedProps);
            }

            return;
        }

        /// <summary>
        /// Short-circuits when not in edit mode, so no editor is looked up; otherwise returns the
        /// result of the editor's ExitEditMode.
        /// </summary>
        bool IEmbeddableEditorOwner.ExitEditMode(bool applyChanges)
        {
            // Only exit edit mode if already in edit mode.
            return (this.EditorInfoProvider.IsInEditMode && this.EditorInfoProvider.GetEditor(this.editModeActivity).ExitEditMode(true, applyChanges));
        }

        /// <summary>
        /// Guards run in order: already editing on this control, or read-only, means nothing
        /// happens. Edit mode on another control is exited there first, and this control exits its
        /// own current activity, before the editor enters edit mode on the element.
        /// </summary>
        void IEmbeddableEditorOwner.EnterEditModeOnActivity(IEditableActivity activity, EmbeddableUIElementBase embeddableElement)
        {
            // Return if this activity is already on this control.
            //
            if (activity.EditModeControl == this)
                return;

            if (activity.IsReadOnly)
                return;

            // If the activity is already 'active' on another control, exit edit mode in the other
            // control.
            //
            if (activity.EditModeControl != null)
                activity.EditModeControl.EditorInfoProvider.ExitEditMode(true);

            // If this control is already in edit mode on a different activity, exit edit mode.
            //
            if (this.editModeActivity != null)
                this.EditorInfoProvider.ExitEditMode(true);

            // Entering edit mode raises the editor's Before and After events, which reach the
            // handlers below once OnEditorBeforeEnterEditMode has hooked them.
            EmbeddableEditorBase embeddableEditor = this.EditorInfoProvider.GetEditor(activity);
            embeddableEditor.EnterEditMode(embeddableElement);
        }

        bool IEmbeddableEditorOwner.IsActivityMultiline(IEditableActivity activity)
        {
            // DayView appointments are multi-line.
            return true;
        }

        /// <summary>
        /// The activity is ignored; every activity gets the same resolved appointment editor.
        /// </summary>
        EmbeddableEditorBase IEmbeddableEditorOwner.GetEditor(IEditableActivity activity)
        {
            return this.AppointmentEditorResolved;
        }

        bool IEmbeddableEditorOwner.IsInEditMode
        {
            get
            {
                // editModeActivity is set in Editor_OnBeforeEnterEditMode and cleared in
                // Editor_OnAfterExitEditMode, so this is true exactly between those two handlers.
                return (this.editModeActivity != null);
            }
        }

        bool IEmbeddableEditorOwner.IsKeyMapped(System.Windows.Forms.Keys keyData)
        {
            // The lookup is made against the control's current state flags, cast to long, so
            // whether a key counts as mapped depends on that state.
            return this.KeyActionMappings.IsKeyMapped(keyData, (long)this.CurrentState);
        }

        bool IEmbeddableEditorOwner.IsActivityInEditMode(IEditableActivity activity)
        {
            if (activity == null)
                return false;

            // Requires both the activity's own edit flag and this control as its edit-mode
            // control, so an activity in edit mode on another control gives false.
            return activity.IsInEditMode && (activity.EditModeControl != null) && (activity.EditModeControl == this);
        }

        bool IEmbeddableEditorOwner.OnEditorBeforeEnterEditMode(EmbeddableEditorBase editor, IEditableActivity activity)
        {
            // Null input returns false without storing the activity or hooking any events.
            if (editor == null || activity == null)
                return false;

            // Store the activity entering edit mode so that we can stuff it into the edit mode
            // activity if entering into edit mode is successful.
            //
            this.activityEnteringEditMode = activity;

            // Hook the editor's events so this control is notified of the edit mode changes.
            //
            this.HookEditorEvents(editor, false);

            return true;
        }


        void IEmbeddableEditorOwner.OnActivityDoubleClick(IEditableActivity activity)
        {
            // Only appointments react to a double-click; other activity types fall through and
            // nothing happens.
            switch (activity.ActivityType)
            {
                case ActivityTypeEnum.Appointment:
                    this.DoAppointmentDoubleClick(activity as Appointment);
                    break;
            }
            return;
        }


        bool Infragistics.Win.UltraWinSchedule.IEmbeddableEditorOwner.WrapActivityText(IEditableActivity activity)
        {
            return true;
        }

        #endregion IEmbeddableEditorOwner Implementation


        #region Editor Event Handler Methods

        /// <summary>
        /// Does nothing; it is attached and detached together with the other five handlers.
        /// </summary>
        private void Editor_OnValueChanged(object sender, System.EventArgs e)
        {
        }
        /// <summary>
        /// Promotes the pending activity to editModeActivity, using the owner context of the
        /// element being edited. It returns early when nothing is pending, when another handler
        /// already cancelled, or when the context is not an activity; in those cases
        /// activityEnteringEditMode stays set.
        /// </summary>
        private void Editor_OnBeforeEnterEditMode(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if (this.activityEnteringEditMode == null)
                return;

            if (e.Cancel)
                return;

            EmbeddableEditorBase editor = this.EditorInfoProvider.GetEditor(this.activityEnteringEditMode);

            // The owning context of the editor element should be the edit mode activity.
            //
            IEditableActivity ea = editor.ElementBeingEdited.OwnerContext as IEditableActivity;

            if (ea == null)
                return;

            // Cleared before the assignment below, so ShouldIncludeEditElements and
            // GetActivityText now find the activity through editModeActivity.
            this.activityEnteringEditMode = null;

            ea.EditModeControl = this;
            this.editModeActivity = ea;

            // All day events need to position the element being edited so that it doens't fall
            // on top of the image (drop down) for the editor element.
            //
            Appointment appt = this.editModeActivity as Appointment;
            
            if (
                appt.AllDayEvent &&
                editor.ElementBeingEdited != null
                )
            {
                // For all-day events the edited element is resized to fill its parent's area
                // inside the borders.
                Rectangle rectInsideBorders = editor.ElementBeingEdited.Parent.RectInsideBorders;
                editor.ElementBeingEdited.Rect = rectInsideBorders;
            }


            if (editor.ElementBeingEdited != null)
            {
                // Dirty and verify the child elements of the element being edited.
                // 
                editor.ElementBeingEdited.DirtyChildElements(true);
                // Dirtying and then verifying forces the edited element's children to be laid out
                // again right away for the new state.
                editor.ElementBeingEdited.VerifyChildElements(true);
            }

            return;
        }
        /// <summary>
        /// Runs only once an edit-mode activity exists. It hides any tooltip, puts the caret at the
        /// start with nothing selected, and dirties the element tree so the control redraws.
        /// </summary>
        private void Editor_OnAfterEnterEditMode(object sender, System.EventArgs e)
        {
            if (this.editModeActivity == null)
                return;

            // Hide any ToolTips if they were shown.
            //
            if (this.toolTip != null)
            {
                this.toolTip.Hide();
            }

            // Set the selection start to the beginning of the text.
            //
            EmbeddableEditorBase editor = this.EditorInfoProvider.GetEditor(editModeActivity);

            if (editor.SupportsSelectableText)
            {
                editor.SelectionStart = 0;
                editor.SelectionLength = 0;
            }

            if (this.ControlUIElement != null)
                this.ControlUIElement.DirtyChildElements(true);
        }
        /// <summary>
        /// isInBeforeExitEditMode blocks re-entry, for example when setting Subject or an
        /// AfterAppointmentEdited handler causes another exit. The finally block resets it even if
        /// an exception is thrown. A valid editor value is converted to text; an invalid one keeps
        /// the old Subject. AfterAppointmentEdited fires only when the exit is not cancelled and
        /// changes are applied.
        /// </summary>
        private void Editor_OnBeforeExitEditMode(object sender, BeforeExitEditModeEventArgs e)
        {
            if (this.isInBeforeExitEditMode)
                return;

            try
            {
                this.isInBeforeExitEditMode = true;

                EmbeddableEditorBase editor = this.EditorInfoProvider.GetEditor(this.editModeActivity);

                // Apply the edited text to the appointment's subject.
                //
                if (e.Cancel == false && e.ApplyChanges)
                {
                    switch (this.editModeActivity.ActivityType)
                    {
                        case ActivityTypeEnum.Appointment:
                            Appointment appt = this.editModeActivity as Appointment;
                            string newSubject = editor.IsValid ? editor.DataValueToText(editor.Value, editor.ElementBeingEdited.Owner, editor.ElementBeingEdited.OwnerContext) : appt.Subject;
                            appt.Subject = newSubject;

                            AppointmentEventArgs args = new AppointmentEventArgs(appt);
                            base.FireEvent(DayViewEventIds.AfterAppointmentEdited, args);
                            break;
                    }

                }
            }
            finally
            {
                this.isInBeforeExitEditMode = false;
            }
        }

        private void Editor_OnAfterExitEditMode(object sender, System.EventArgs e)
        {
            // Remove this control as being the edit mode control for the editmode activity.
            //
            switch (this.editModeActivity.ActivityType)
            {
                case ActivityTypeEnum.Appointment:
                    // Unhooks the instance returned by AppointmentEditorResolved, which has to be
                    // the same editor that was hooked for the removal to take effect.
                    this.HookEditorEvents(this.AppointmentEditorResolved, true);
                    break;
            }

            this.editModeActivity.EditModeControl = null;
            // Clearing editModeActivity ends IsInEditMode; clearing EditModeControl lets the
            // activity enter edit mode again here or on another control.
            this.editModeActivity = null;

            if (this.ControlUIElement != null)
                this.ControlUIElement.DirtyChildElements(true);
        }

        private void Editor_OnKeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            // Keys arriving while no activity is in edit mode are ignored.
            if (this.editModeActivity == null)
                return;

            // Stuff the KeyDown message into the UIElement so the KeyActionMappings
            // will get a chance to process them.
            //
            if (this.ControlUIElement != null)
                this.ControlUIElement.ProcessKeyDown(this, e);
        }
        #endregion // Editor Event Handler Methods

		#endregion Methods
	}

	#endregion UltraDayView Class
}
