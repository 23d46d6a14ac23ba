namespace Infragistics.Win.UltraWinSchedule
{
	using Infragistics.Shared;
	using Infragistics.Win;
	using Infragistics.Win.UltraWinScrollBar;
	using System;
	using System.ComponentModel;
	using System.Drawing;
	using System.Globalization;
	using System.Runtime.CompilerServices;
	using System.Security.Permissions;
	using System.Windows.Forms;

	/// <summary>
	/// Summary description for UltraMonthViewSingleBase.
	/// </summary>
	public abstract class UltraMonthViewSingleBase : UltraScheduleControlBase, ISelectionManager, ISilentTextBoxOwner, IEmbeddableEditorOwner
	{
		#region Private Variables...

		// Padding and size constants.
		internal const int defaultPadding = 2;
		internal const int headerPadding = 6;
		internal const int clockImageSize = 16;
		internal const int appointmentPadding = 3;
		internal const int notePadding = 3;
		internal const int holidayPadding = 3;
		internal const int dayNumberHeightPadding = 4;
		internal const int interActivityPadding = 1;
		internal const int dayNumberBorderPadding = 1;
		internal const int activityBorderPadding = 1;
		internal const int editTimerInterval = 500;

		// Default values for properties.
		private static readonly ActivityDisplayStyleEnum	defaultActivityDisplayStyle = ActivityDisplayStyleEnum.All;
		private static readonly bool						defaultAppointmentEndTimeVisible = false;
		private static readonly UIElementBorderStyle		defaultBorderStyle = UIElementBorderStyle.Default;
		private static readonly UIElementBorderStyle		defaultBorderStyleDay = UIElementBorderStyle.Default;
		private static readonly DayDisplayStyleEnum			defaultDayDisplayStyle = DayDisplayStyleEnum.Auto;
		private static readonly bool						defaultScrollbarVisible = true;
		private static readonly int							defaultScrollChangeSmall = 1;
		private static readonly TimeDisplayStyleEnum		defaultTimeDisplayStyle = TimeDisplayStyleEnum.Time12Hour;
		private static readonly bool						defaultAutoAppointmentDialog = true;
		private static readonly TipStyleActivity			defaultTipStyleActivity = TipStyleActivity.All;
		private static readonly ShowEditorButtons			defaultShowEditorButtons = ShowEditorButtons.EditModeOnly;
		
		// Delegates for the events of the control.
		private BeforeScrollEventHandler cwBeforeScroll = null;
		private AfterScrollEventHandler cwAfterScroll = null;
		private BeforeAppointmentEditEventHandler cwBeforeAppointmentEdit = null;
		private AfterAppointmentEditEventHandler cwAfterAppointmentEdit = null;
		private BeforeNoteEditEventHandler cwBeforeNoteEdit = null;
		private AfterNoteEditEventHandler cwAfterNoteEdit = null;
		private MoreActivityIndicatorClickedEventHandler cwMoreActivityIndicatorClicked = null;
		private BeforeActivitiesDeletedEventHandler cwBeforeActivitiesDeleted = null;
		private AfterActivitiesDeletedEventHandler cwAfterActivitiesDeleted = null;

		protected UIElementBorderStyle borderStyleDayValue = defaultBorderStyleDay;

		protected UIElementBorderStyle borderStyleValue  = defaultBorderStyle;

		protected ISelectableItem pivotItem = null;
		
		protected bool scrollActionCanceled = false;

		protected bool isDraggingScrollThumb = false;
		
		protected DateTime previousActiveDay = DateTime.Today;
		
		protected int lastScrollValue;

		protected DateTime firstScrollDate = new DateTime();

		protected UltraLicense license = null;

		protected TipStyleActivity activityTipStyle =  defaultTipStyleActivity;

		// Whether we are in the middle of a locked activity drag.
		private bool draggingLockedActivities = false;
        
		#region Shared Variables

		private ActivityDisplayStyleEnum	activityDisplayStyle = defaultActivityDisplayStyle;
		private bool						appointmentEndTimeVisible =  defaultAppointmentEndTimeVisible;
		private DayDisplayStyleEnum			dayDisplayStyle = defaultDayDisplayStyle;
		private bool						scrollbarVisible = defaultScrollbarVisible;
		private int							scrollChangeSmall = defaultScrollChangeSmall;
		private TimeDisplayStyleEnum		timeDisplayStyle = defaultTimeDisplayStyle;
		private bool						autoAppointmentDialog = defaultAutoAppointmentDialog;
		private System.Collections.ArrayList	internalSelection = new System.Collections.ArrayList();
		private bool						justCompletedDrag = false;

		// Drag motion cursors
		private Cursor				dragCursor = null;
		private Cursor				dragPlusCursor = null;
		private ISelectionStrategyFilter selectionStrategyFilter = null;

		// Appearance of the control.
		private AppearanceHolder	controlAppearance = null;

		// Appearance of activities in edit mode.
		private AppearanceHolder	editAppearanceHolder = null;

		// A convenience property to get all events
		private UltraMonthViewSingleEventManager eventManager = null;

		private SelectedDateRanges	initialSelection = null;

		// Editors
		private EmbeddableEditorBase						defaultEditor = null;
		private UltraScheduleControlBaseEmbeddableEditorOwner embeddableEditorOwner = null;
		internal IEditableActivity							editModeActivity = null;
		internal IEditableActivity							activityEnteringEditMode = null;
        private EmbeddableEditorBase appointmentEditor = null;
        private EmbeddableEditorBase noteEditor = null;
        private Control appointmentEditorControl = null;
        private Control noteEditorControl = null;
        private string appointmentEditorControlName = null;
        private string noteEditorControlName = null;
		private ShowEditorButtons showEditorButtons = defaultShowEditorButtons;
		#endregion Shared Variables
		
		// Scrollbar.
		internal ScrollBarInfo	scrollBar = null;
		internal SelectionStrategyBase selectionStrategyDay = null;
		internal SelectionStrategyBase selectionStrategyActivity = null;

		// Tooltips.
		internal ToolTip toolTip;
		internal ToolTip scrollTip;
	
		// This will be set while we're dragging selected activies.
		internal ActivityDragInfo activityDragInfo = new ActivityDragInfo();
		
		// To open the appointment dialog after a deselect.
		internal Timer editTimer = null;
		internal EventHandler editTimerTickHandler;
		internal bool abortEdit = false;
		internal bool editAppointmentOnNextMouseUp = false;

		// Whether we are in the middle of dragging a locked activity.
		internal bool isDraggingActivity = false;

		// Handlers for the CalendarLookChanged and CalendarInfoChanged events.
		private CalendarLookChangedEventHandler calendarLookChangedHandler = null;
		private CalendarInfoChangedEventHandler calendarInfoChangedHandler = null;

		#endregion  //Private Variables

		#region Abstract Members

		/// <summary>
		/// Returns true if the specified key is mapped to an action of the control.
		/// </summary>
		/// <param name="keyData">The key to check.</param>
		/// <returns>True if the key is mapped.</returns>
		protected internal abstract bool IsKeyMapped( Keys keyData );

		/// <summary>
		/// Returns or sets the number of records the display will scroll when the user clicks in the scrollbar track.
		/// </summary>
		public abstract int ScrollChangeLarge
		{
			get;
			set;
		}

		/// <summary>
		/// Returns the first visible day.
		/// </summary>
		public abstract Day FirstVisibleDay
		{
			get;
		}

		#endregion // Abstract Members

		#region Construction/Destructor...

		protected UltraMonthViewSingleBase()
		{
			// The scrollbar is vertical because the views scroll by weeks.
			scrollBar = new ScrollBarInfo( this, Orientation.Vertical, this.Appearances );

			// Together these give flicker-free painting and a full repaint on resize.
			this.SetStyle( ControlStyles.AllPaintingInWmPaint, true );
			this.SetStyle( ControlStyles.ResizeRedraw, true );
			this.SetStyle( ControlStyles.DoubleBuffer, true );
			this.SetStyle( ControlStyles.StandardClick, true );
			this.SetStyle( ControlStyles.StandardDoubleClick, true );
			this.SetStyle( ControlStyles.SupportsTransparentBackColor, true );

			scrollBar.Scroll += this.InternalScrollHandler;
			scrollBar.ValueChanged += this.InternalScrollValueChangedHandler;

			// AutoPopDelay 0 keeps the tip visible until it is hidden.
			this.scrollTip = new ToolTip( this );
			this.scrollTip.AutoPopDelay = 0;
			this.scrollTip.BorderStyle = ToolTipBorderStyle.Flat;
			this.scrollTip.RightMargin = 4;
			this.scrollTip.TopMost = false;

			this.toolTip = new ToolTip( this );
			this.toolTip.AutoPopDelay = 0;
			this.toolTip.BorderStyle = ToolTipBorderStyle.Flat;
			// The activity tooltip waits 750 ms. The scroll tip keeps the default delay.
			this.toolTip.InitialDelay = 750;
		}
		#endregion  //Construction/Destructor

		#region Text [BrowsableAttribute override]

		/// <summary>
		/// Overriden. Returns or sets the text associated with this control.
		/// </summary>
		[Browsable( false ), 
		 EditorBrowsable( EditorBrowsableState.Never )]
		public override string Text
		{
			get
			{
				return base.Text;
			}
			set
			{
				base.Text = value;
			}
		}

		#endregion // Text [BrowsableAttribute override]

		#region CalendarInfoHandlers

		/// <param name="newInfo">New calendar info object.</param>
		/// <param name="oldInfo">Old calendar info object or null if there was none.</param>
		protected override void OnCalendarInfoAttach( UltraCalendarInfo newInfo, UltraCalendarInfo oldInfo)
		{
			// Moves the change handler from the old calendar info to the new one, so events never
			// arrive from a detached info.
			if (oldInfo != null)
			{
				oldInfo.CalendarInfoChanged -= CalendarInfoChangedHandler;
			}
				
			if (newInfo != null)
			{
				newInfo.CalendarInfoChanged += CalendarInfoChangedHandler;

				// The text size for the current calendar info may be different than the
				// old one so dirty the elements.
				this.ControlUIElement.DirtyChildElements( true );
			}
		}

		/// <param name="newLook">New calendar look object.</param>
		/// <param name="oldLook">Old calendar look object or null if there was none.</param>
		protected override void OnCalendarLookAttach( UltraCalendarLook newLook, UltraCalendarLook oldLook)
		{
			if (oldLook != null)
			{
				oldLook.CalendarLookChanged -= CalendarLookChangedHandler;	
			}
				
			if (newLook != null)
			{
				newLook.CalendarLookChanged += CalendarLookChangedHandler;
			}

			// Null during construction, before the scrollbar exists.
			if ( null != this.scrollBar )
				this.scrollBar.ScrollBarLook = this.CalendarLook.ScrollBarLook;

			this.ControlUIElement.Invalidate( true );
			// Forces an immediate repaint so the new look shows before later messages.
			this.Update( );
		}
		#endregion  //CalendarInfoHandlers

		#region Overrides

		#region OnCreateControl
		
		protected override void OnCreateControl()
		{
			// Scrollbar and selection strategies need the handle and CalendarInfo, so they are set
			// up here rather than in the constructor.
			this.InitializeScrollbar();
			this.ResetSelectionStrategyDay();
			this.ResetSelectionStrategyActivity();

			// Resize/SetBounds handler
			this.SizeChanged += this.ControlSizeChangedHandler;
		}
		#endregion  //OnCreateControl

		#region OnMouseDown

		/// <param name="e"></param>
		protected override void OnMouseDown(MouseEventArgs e)
		{
			// Only a left click that wasn't on an appointment time indicator may
			// put the appointment into edit mode on the next mouse up.
			editAppointmentOnNextMouseUp = ( null == this.GetAppointmentTimeFromPoint( e.X, e.Y ) )
				&& MouseButtons.Left == e.Button;

			// Clicking anywhere outside an embeddable editor element commits the current edit. The
			// walk goes up through parents, so clicks on an editor's child elements keep the edit
			// open.
			if ( null != this.editModeActivity && null != this.ControlUIElement )
			{
				// See if the activity being edited was clicked on.
				bool nonEmbeddableElementWasClicked = true;
				UIElement element;

				for ( element = this.ControlUIElement.ElementFromPoint( new Point( e.X, e.Y ) );
					null != element; element = element.Parent )
				{
					if ( element is EmbeddableUIElementBase )
					{
						nonEmbeddableElementWasClicked = false;
						break;
					}
				}

				if ( nonEmbeddableElementWasClicked )
					this.EditorInfoProvider.ExitEditMode( true );
			}
			
			base.OnMouseDown (e);
		}

		#endregion  //OnMouseDown

		#region OnKeyDown

		/// <param name="e"></param>
		protected override void OnKeyDown(KeyEventArgs e)
		{
			base.OnKeyDown (e);

			if (e.Handled)
				return;

			// Keys go to the editor only when it is in edit mode and cannot take focus itself.
			// Otherwise the editor's own window receives them.
			EmbeddableEditorBase editor = EditorInfoProvider.GetEditor( editModeActivity );

			if ( null != editor && editor.IsInEditMode && !editor.CanFocus )
			{
				// If the editcontrol doesn't focus, which is the case for all
				// editors by default, cascade the key event down.
				EmbeddableEditorOwner.RaiseKeyDown( e );
				if ( e.Handled )
					return;
			}

			if (this.IsInputKey(e.KeyData))
			{
				e.Handled = true;
			}

			// Pressing Ctrl during a single-item drag adds a clone of the original as the copy.
			// DuplicatedItem being null keeps auto-repeat from adding more clones.
			if (activityDragInfo.HasItemCopy && null == activityDragInfo.DuplicatedItem)
			{
				if (e.Control)
				{
					e.Handled = true;

					if (activityDragInfo.ItemCopy is Appointment)
					{
						Appointment appointment = activityDragInfo.ItemCopy as Appointment;
						activityDragInfo.DuplicatedItem = CalendarInfo.Appointments.Add(appointment.Clone());
					}
					else
						if (activityDragInfo.ItemCopy is Note)
					{
						Note note = activityDragInfo.ItemCopy as Note;
						activityDragInfo.DuplicatedItem = CalendarInfo.Notes.Add(note.Clone());
					}
				}

				// Refreshes the cursor so the plus sign appears or disappears with Ctrl.
				Cursor.Current = GetDragCursor();
			}
		}

		#endregion  //OnKeyDown

		#region OnKeyPress

		/// <param name="e"></param>
		protected override void OnKeyPress(KeyPressEventArgs e)
		{
			base.OnKeyPress (e);

			if (e.Handled)
				return;

			EmbeddableEditorBase editor = EditorInfoProvider.GetEditor( editModeActivity );

			if ( null != editor && editor.IsInEditMode && !editor.CanFocus )
			{
				// If the editcontrol doesn't focus, which is the case for all
				// editors by default, cascade the key event down.
				EmbeddableEditorOwner.RaiseKeyPress( e );
				if ( e.Handled )
					return;
			}
		}

		#endregion  //OnKeyPress

		#region OnKeyUp

		/// <param name="e"></param>
		protected override void OnKeyUp(KeyEventArgs e)
		{
			base.OnKeyUp (e);

			if (e.Handled)
				return;

			EmbeddableEditorBase editor = EditorInfoProvider.GetEditor( editModeActivity );

			if ( null != editor && editor.IsInEditMode && !editor.CanFocus )
			{
				// If the editcontrol doesn't focus, which is the case for all
				// editors by default, cascade the key event down.
				EmbeddableEditorOwner.RaiseKeyUp( e );
				if ( e.Handled )
					return;
			}

			// Releasing Ctrl removes the clone added in OnKeyDown, turning the copy back into a
			// move.
			if (e.KeyData == Keys.ControlKey)
			{
				if (activityDragInfo.DuplicatedItem != null)
				{
					if (activityDragInfo.DuplicatedItem is Appointment)
					{
						CalendarInfo.Appointments.Remove((Appointment)activityDragInfo.DuplicatedItem);
					}
					else if (activityDragInfo.DuplicatedItem is Note)
					{
						CalendarInfo.Notes.Remove((Note)activityDragInfo.DuplicatedItem);
					}

					activityDragInfo.DuplicatedItem = null;
					e.Handled = true;

					Cursor.Current = GetDragCursor();
				}
			}
		}

		#endregion  //OnKeyUp

		#region OnDoubleClick

		/// <param name="e"></param>
		protected override void OnDoubleClick(EventArgs e)
		{
			// The finally block makes base.OnDoubleClick run even on the early return when
			// AutoAppointmentDialog is off.
			try
			{
				// A double click cancels the pending in-place edit.
				abortEdit = true;

				if ( !this.AutoAppointmentDialog )
					return;

				bool displayDialog = false;
				UIElement element = null;
				// Uses the current cursor position, since EventArgs carries no coordinates.
				Point ptMouse = Cursor.Position;
				ptMouse = this.PointToClient( ptMouse );

				if ( this is UltraMonthViewSingle )
				{
					UltraMonthViewSingle monthView = this as UltraMonthViewSingle;

					for ( element = monthView.UIElement.ElementFromPoint( ptMouse );
						null != element; element = element.Parent )
					{
						if ( element is Infragistics.Win.UltraWinSchedule.MonthViewSingle.DayUIElement )
						{
							Infragistics.Win.UltraWinSchedule.MonthViewSingle.DayUIElement dayElement = 
								element as Infragistics.Win.UltraWinSchedule.MonthViewSingle.DayUIElement;

							// The dialog opens only for enabled dates. A multi-day appointment
							// qualifies if any day it covers is enabled.
							if ( CalendarInfo.IsDateEnabled( dayElement.Date ) )
								displayDialog = true;
						}
						else if ( element is Infragistics.Win.UltraWinSchedule.MonthViewSingle.MultiDayAppointmentUIElement )
						{
							Infragistics.Win.UltraWinSchedule.MonthViewSingle.MultiDayAppointmentUIElement appointmentElement = 
								element as Infragistics.Win.UltraWinSchedule.MonthViewSingle.MultiDayAppointmentUIElement;
							Appointment appointment = appointmentElement.SelectableItem as Appointment;

							if ( this.IsAnyDayInDateRangeEnabled( appointment.StartDateTime, appointment.EndDateTime ) )
								displayDialog = true;
						}
					}
				}
				else if ( this is UltraWeekView )
				{
					UltraWeekView weekView = this as UltraWeekView;

					for ( element = weekView.UIElement.ElementFromPoint( ptMouse );
						null != element; element = element.Parent )
					{
						if ( element is Infragistics.Win.UltraWinSchedule.WeekView.DayUIElement )
						{
							Infragistics.Win.UltraWinSchedule.WeekView.DayUIElement dayElement = 
								element as Infragistics.Win.UltraWinSchedule.WeekView.DayUIElement;

							if ( CalendarInfo.IsDateEnabled( dayElement.Date ) )
								displayDialog = true;
						}
						else if ( element is Infragistics.Win.UltraWinSchedule.MonthViewSingle.MultiDayAppointmentUIElement )
						{
							Infragistics.Win.UltraWinSchedule.MonthViewSingle.MultiDayAppointmentUIElement appointmentElement = 
								element as Infragistics.Win.UltraWinSchedule.MonthViewSingle.MultiDayAppointmentUIElement;
							Appointment appointment = appointmentElement.SelectableItem as Appointment;

							if ( this.IsAnyDayInDateRangeEnabled( appointment.StartDateTime, appointment.EndDateTime ) )
								displayDialog = true;
						}
					}
				}

				if ( displayDialog )
					this.DisplayAppointmentDialog();
			}
			finally
			{
				base.OnDoubleClick(e);
			}
		}

		#endregion //OnDoubleClick

		#region OnEditTimerTick

		/// <summary>
		/// Called when the double click timer has elapsed.
		/// </summary>
		/// <param name="sender">The timer sending this event.</param>
		/// <param name="args">Unused.</param>
		protected void OnEditTimerTick(object sender, EventArgs args)
		{
			// Turn this off and dispose of it.
			editTimer.Enabled = false;
			editTimer.Tick -= editTimerTickHandler;
			// Nulling the timer lets OnMouseUp create a new one next time.
			editTimer = null;

			// Abort this edit operation.
			if (abortEdit)
			{
				abortEdit = false;
				return;
			}

			UIElement element = null;

			if (pivotItem is Appointment)
			{
				Appointment appointment = (Appointment)pivotItem;

				element = GetUIElementFromAppointment(appointment);

				if (element == null)
					return;

				// This shouldn't be the case, but just in case, make sure we don't edit a locked appointment.
				if (appointment.Locked)
					return;

				// Don't do anything if there are more selected appointments than just this one.
				if (CalendarInfo.SelectedAppointments.Count > 1 ||
					CalendarInfo.SelectedHolidays.Count > 0 ||
					CalendarInfo.SelectedNotes.Count > 0)
					return;

				// If an appointment time indicator (e.g. "3:30") is the current owner of
				// the mouse location at this moment, don't edit the appointment.
				Point ptMouse = Cursor.Position;
				ptMouse = this.PointToClient(ptMouse);
				UIElement elementTime = this.GetAppointmentTimeFromPoint(ptMouse.X, ptMouse.Y);
				if (elementTime != null)
					return;
			}

			// Make sure we still have an element
			//
            if (null == element)
                return;

            // Set on mouse down. A right click or a press on a time indicator cancels the edit.
            if ( !this.editAppointmentOnNextMouseUp )
                return;

			this.EditActivity( element.SelectableItem );
		}

		#endregion  //OnEditTimerTick

		#region OnMouseWheel

		/// <param name="e"></param>
		protected override void OnMouseWheel(MouseEventArgs e)
		{
			// While editing, the wheel goes to the editor and the view does not scroll.
			if (this.IsInEditMode)
			{
				base.OnMouseWheel (e);
				return;
			}

			bool scroll = false;

			// A negative delta means wheel down, so the view moves forward one week. Positive
			// moves backward.
			if (e.Delta < 0)
				scroll = ScrollControl(1, false, ScrollEventType.SmallIncrement, true);
			else
				scroll = ScrollControl(1, true, ScrollEventType.SmallDecrement, true);

			// The wheel event is passed on only if a scroll actually happened.
			if (scroll)
				base.OnMouseWheel (e);
		}
		#endregion //OnMouseWheel
        
		#region OnDispose

		/// <param name="disposing"></param>
		protected override void Dispose( bool disposing )
		{
			// Managed members are only touched when disposing is true, not from a finalizer.
			if ( !disposing )
				return;

			if ( null != license )
			{
				license.Dispose();
				license = null;
			}

			if ( null != this.scrollBar )
			{
				// Unhooked before disposing so the scrollbar holds no reference back to this
				// control.
				this.scrollBar.Scroll -= this.internalScrollHandler;
				this.scrollBar.ValueChanged -= this.internalScrollValueChangedHandler;

				this.scrollBar.Dispose();
				this.scrollBar = null;
			}

			if (this.dragCursor != null)
			{
				this.dragCursor.Dispose();
				this.dragCursor = null;
			}

			if (this.dragPlusCursor != null)
			{
				this.dragPlusCursor.Dispose();
				this.dragPlusCursor = null;
			}
		
			if (this.toolTip != null)
			{
				this.toolTip.Dispose();
				this.toolTip = null;
			}

			if ( this.controlAppearance != null )
			{
				this.controlAppearance.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				this.controlAppearance.Reset();
				this.controlAppearance = null;
			}
            
			if ( null != this.defaultEditor )
			{
				// True unhooks the editor events. Each editor is unhooked before it is disposed.
				this.HookEditorEvents( this.defaultEditor, true );
				this.defaultEditor.Dispose( );
				this.defaultEditor = null;
			}

			if ( null != this.appointmentEditor )
			{
				this.HookEditorEvents( this.appointmentEditor, true );
				this.appointmentEditor.Dispose( );
				this.appointmentEditor = null;
			}

			if ( null != this.appointmentEditorControl )
			{
				// The editor controls are owned by the form, but this control disposes them here
				// too.
				IProvidesEmbeddableEditor apec = this.appointmentEditorControl as IProvidesEmbeddableEditor;
				this.HookEditorEvents( apec.Editor, true );
				
				this.appointmentEditorControl.Dispose( );
				this.appointmentEditorControl = null;
			}

			if ( null != this.noteEditor )
			{
				this.HookEditorEvents( this.noteEditor, true );
				this.noteEditor.Dispose( );
				this.noteEditor = null;
			}

			if ( null != this.noteEditorControl )
			{
				IProvidesEmbeddableEditor nec = this.noteEditorControl as IProvidesEmbeddableEditor;
				this.HookEditorEvents( nec.Editor, true );
				
				this.noteEditorControl.Dispose( );
				this.noteEditorControl = null;
			}
            
			base.Dispose( disposing );
		}
		#endregion  //OnDispose

		#region OnSubObjectPropChanged

		/// <param name="propChangeInfo"></param>
		protected override void OnSubObjectPropChanged(PropChangeInfo propChangeInfo)
		{
			// Appearance changes before handle creation are ignored. OnCreateControl builds the
			// elements afterwards.
			if (!Created)
				return;

			if ( this.HasAppearance && propChangeInfo.Source == this.controlAppearance.RootAppearance )
			{
				if (propChangeInfo.PropId is AppearancePropIds)
				{
					AppearancePropIds id = (AppearancePropIds)propChangeInfo.PropId;
                        
					// Determine whether we need to dirty the child elements.
					if ( UltraScheduleControlBase.ShouldDirtyElementsOnAppearancePropChange( id ) )
					{
						this.ControlUIElement.DirtyChildElements( false );
						this.ControlUIElement.VerifyChildElements( true );
					}
                
				}

				this.ControlUIElement.Invalidate( true );
			}

			base.OnSubObjectPropChanged( propChangeInfo );
		}

		#endregion  //OnSubObjectPropChanged

		#region OnBeforeDisplayAppointmentDialog

		/// <param name="e"></param>
		protected override void OnBeforeDisplayAppointmentDialog(DisplayAppointmentDialogEventArgs e)
		{
			// The tooltip is hidden only when the dialog will actually open.
			if (!e.Cancel)
			{
				if ( null != this.toolTip )
					this.toolTip.Hide();
			}
		}

		#endregion  //OnBeforeDisplayAppointmentDialog
		#endregion  //Overrides

		#region Methods...

		#region Virtual/Protected

		#region GetFirstVisibleDateInWeekFromDate

		/// <param name="date"></param>
		protected virtual DateTime GetFirstVisibleDateInWeekFromDate( DateTime date )
		{
			return date;
		}
		#endregion  //GetFirstVisibleDateInWeekFromDate

		#region GetAppointmentTimeFromPoint

		/// <param name="x"></param>
		/// <param name="y"></param>
		protected virtual UIElement GetAppointmentTimeFromPoint( int x, int y )
		{
			return null;
		}
		#endregion  //GetAppointmentTimeFromPoint

		#region ScrollControl
		/// <summary>
		/// Scroll the calendar control a number of scroll records up or down.
		/// </summary>
		/// <param name="numberOfWeeks">Number of scroll records to scroll the control.</param>
		/// <param name="backward">Direction to scroll.</param>
		/// <param name="scrollEventType">Specifies the scroll event type which will be passed in through the events.</param>
		/// <param name="fireEvents">Specifies whether these scrolling actions fire the scroll events..</param>
		/// <returns>True if the scrolling was able to occur.</returns>
		protected internal virtual bool ScrollControl( int numberOfWeeks, bool backward, 
			ScrollEventType scrollEventType, bool fireEvents )
		{
			return false;
		}
		#endregion  //ScrollControl

		#region GetEarliestThumbDate
		/// <summary>
		/// Earliest date the scroll thumb can reach: half the scroll range in weeks before
		/// firstScrollDate. With Minimum 0 and Maximum 100, diff is 50 and the date is 350 days
		/// earlier.
		/// </summary>
		protected DateTime GetEarliestThumbDate()
		{
			// Integer division, so an odd range drops its last week. A range of 0 to 101 still
			// gives 50 weeks.
			int diff = (scrollBar.Maximum - scrollBar.Minimum) / 2;
			System.TimeSpan ts = new TimeSpan(diff * 7, 0, 0, 0);
			DateTime earliestThumbDate = firstScrollDate.Subtract(ts);

			return earliestThumbDate;
		}
		#endregion // GetEarliestThumbDate

		#region GetLatestThumbDate
		/// <summary>
		/// Mirror of GetEarliestThumbDate: half the scroll range in weeks after firstScrollDate, so
		/// both ends sit the same distance from it.
		/// </summary>
		protected DateTime GetLatestThumbDate()
		{
			int diff = (scrollBar.Maximum - scrollBar.Minimum) / 2;
			DateTime latestThumbDate = firstScrollDate.AddDays(diff * 7);

			return latestThumbDate;
		}
		#endregion // GetLatestThumbDate

		#region IsScrollDateWithinRange

		/// <param name="date"></param>
		/// <param name="backward"></param>
		protected virtual bool IsScrollDateWithinRange( DateTime date, bool backward )
		{
			return false;
		}
		#endregion // IsScrollDateWithinRange

		#endregion  //Virtual/Protected

		#endregion  //Methods

		#region Properties

		#region AutoAppointmentDialog

		/// <summary>
		/// Automatically display the default Appointment dialog box for double-clicks. The default is True.
		/// </summary>
		/// <remarks>
		/// <p class="body">Setting this property to True means that the default appointment dialog box is displayed when double-clicking on an Appointment or an empty day area.</p>
		/// </remarks>
		[LocalizedDescription("LD_UltraMonthViewSingleBase_P_AutoAppointmentDialog")]
		[LocalizedCategory("LC_Behavior")]
		public bool AutoAppointmentDialog
		{
			get
			{	
				return autoAppointmentDialog;
			}
			set
			{	
				autoAppointmentDialog = value;
			}
		}
		#endregion //AutoAppointmentDialog

		#region ActivityDisplayStyle

		/// <summary>
		/// Determines which items will be displayed on the calendar. The default is All.
		/// </summary>
		/// <remarks>Modifying ActivityDisplayStyle will change what Appointment, Holiday and Note items are displayed on the calendar (if they exist).</remarks>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraMonthViewSingleBase_P_ActivityDisplayStyle")]
		public ActivityDisplayStyleEnum ActivityDisplayStyle
		{
			get
			{
				return activityDisplayStyle;
			}
			set
			{
				if (value != activityDisplayStyle)
				{
					// Valid values are 0 to 7, which allows combinations of the three activity
					// kinds as flags. Enum.IsDefined would reject combinations.
					if ((int)value < 0 || (int)value > 7)
						throw new ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_99"));

					activityDisplayStyle = value;
					ControlUIElement.DirtyChildElements(true);
				}
			}
		}
		#endregion //ActivityDisplayStyle

		#region BorderStyle

		/// <summary>
		/// Returns or sets the border style for the control. The default is Default.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraMonthViewSingleBase_P_BorderStyle")]
		public UIElementBorderStyle BorderStyle
		{
			get 
			{
				return this.borderStyleValue;
			}
			set
			{
				// Validated before comparison, so an undefined value throws even when it equals
				// the current one.
				if ( !Enum.IsDefined( typeof( UIElementBorderStyle ), value ) )
					throw new ArgumentOutOfRangeException( SR.GetString( "LE_ArgumentOutOfRangeException_100" ) );

				if ( this.borderStyleValue != value )
				{
					this.borderStyleValue = value;
					this.DirtyControlChildElements( true );
				}
			}
		}
		#endregion  //BorderStyle

		#region BorderStyleDay

		/// <summary>
		/// Determines the border style for Day areas. The default is Default.
		/// </summary>
		/// <remarks>Modifying this property affects the border style around the Day areas.</remarks>
		[LocalizedDescription("LD_UltraMonthViewSingleBase_P_BorderStyleDay")]
		[LocalizedCategory("LC_Appearance")]
		public UIElementBorderStyle BorderStyleDay
		{
			get
			{
				return borderStyleDayValue;
			}
			set
			{
				if ( !Enum.IsDefined( typeof( UIElementBorderStyle ), value ) )
					throw new ArgumentOutOfRangeException( SR.GetString( "LE_ArgumentOutOfRangeException_101" ) );

				borderStyleDayValue = value;
				DirtyControlChildElements( true );
			}
		}
		#endregion //BorderStyleDay

		#region DayDisplayStyle

		///<summary>
		///Determines how the date and the month of a Day object are displayed. The default is Auto where the date is displayed only for the first item in a row.
		///</summary>
		///<remarks>
		///<p class="body"><b>DayDisplayStyle</b> Modifies how the date and the month of a displayed Day are shown, providing four different styles.</p>
		///<p>A date can be shown for every day, only for the first day of the week, without the day of the week or automatically which means it is shown only for the first day in a row.</p>
		/// </remarks>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraMonthViewSingleBase_P_DayDisplayStyle")]
		public DayDisplayStyleEnum DayDisplayStyle
		{
			get
			{
				return dayDisplayStyle;
			}
			set
			{
				if (value != dayDisplayStyle)
				{
					if ( !Enum.IsDefined( typeof( DayDisplayStyleEnum ), value ) )
						throw new ArgumentOutOfRangeException( SR.GetString( "LE_ArgumentOutOfRangeException_102" ) );

					dayDisplayStyle = value;
					DirtyControlChildElements(true);
				}
			}
		}
		#endregion //DayDisplayStyle

		#region AppointmentEndTimeVisible

		/// <summary>
		/// Determines if the end time is visible. The default is False.
		/// </summary>
		[LocalizedDescription("LD_UltraMonthViewSingleBase_P_AppointmentEndTimeVisible")]
		[LocalizedCategory("LC_Appearance")]
		public bool AppointmentEndTimeVisible
		{
			get
			{
				return appointmentEndTimeVisible;
			}
			set
			{
				if (appointmentEndTimeVisible != value)
				{
					appointmentEndTimeVisible = value;
					DirtyControlChildElements(true);
				}
			}
		}
		#endregion //AppointmentEndTimeVisible

		#region ScrollbarVisible

		/// <summary>
		/// Determines whether the vertical scrollbar is visible. The default is True.
		/// </summary>
		[LocalizedDescription("LD_UltraMonthViewSingleBase_P_ScrollbarVisible")]
		[LocalizedCategory("LC_Appearance")]
		
		public bool ScrollbarVisible
		{
			get
			{
				return scrollbarVisible;
			}
			set
			{
				if (scrollbarVisible != value)
				{
					scrollbarVisible = value;
					DirtyControlChildElements(true);
				}
			}
		}
		#endregion //ScrollbarVisible

		#region ScrollChangeSmall

		/// <summary>
		/// Returns or sets the number of records the display will scroll when the user clicks on one of the scroll arrows. The default is 1.
		/// </summary>
		/// <remarks>
		/// <p class="body">Setting the <b>ScrollChangeSmall</b> property to a value greater than 1 also causes the <b>BeforeScroll</b> and <b>AfterScroll</b> events to be fired for the number of times defined in <b>ScrollChangeSmall</b>. In this way, if the <b>ScrollChangeSmall</b> value is 2, then the <b>BeforeScroll</b> and <b>AfterScroll</b> events is fired twice for the first scroll (one time for each record).</p>
		/// <p class="body">You can check the <b>ScrollingDateRange</b> of each record by handling the BeforeScroll event of the respective control. For more information, see the help for this event.</p>
		/// <p class="body">To cancel the operation, you can set the <b>Cancel</b> property of the <b>BeforeScrollEventArgs</b> parameter of the <b>BeforeScroll</b> event of the respective control to True.</p>
		/// </remarks>
		[LocalizedDescription("LD_UltraMonthViewSingleBase_P_ScrollChangeSmall")]
		[LocalizedCategory("LC_Behavior")]
		public int ScrollChangeSmall
		{
			get
			{
				return scrollChangeSmall;
			}
			set 
			{
				// Must be at least 1. Zero would make the arrow buttons scroll nothing.
				if (value < 1)
					throw new ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_103"));

				scrollChangeSmall = value;
				// Kept in sync with the scrollbar so the arrow buttons move the same number of
				// records.
				scrollBar.SmallChange = scrollChangeSmall;
			}
		}
		#endregion //ScrollChangeSmall

		#region TimeDisplay

		/// <summary>
		/// Defines how the Time property of an Appointment is displayed. The default is Time12Hour.
		/// </summary>
		/// <remarks>
		/// <p class="body">The <b>TimeDisplayStyle</b> modifies the way the <b>Time</b> property of an <b>Appointment</b> object is displayed. By setting this property to <b>Clock</b>, a clock image is used instead of text.</p>
		/// </remarks>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraMonthViewSingleBase_P_TimeDisplayStyle")]
		public TimeDisplayStyleEnum TimeDisplayStyle
		{
			get
			{
				return timeDisplayStyle;
			}
			set
			{
				if ( ! Enum.IsDefined( typeof( TimeDisplayStyleEnum ), value ) )
					throw new ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_104"));

				timeDisplayStyle = value;
				DirtyControlChildElements(true);
			}
		}
		#endregion //TimeDisplayStyle

		#region EventManager

		/// <summary>
		/// Returns the object that can be used to enable or disable the events of the control.
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ), 
		 Browsable( false )]
		public UltraMonthViewSingleEventManager EventManager
		{
            get
            {
                if ( this.eventManager == null )
                    this.eventManager = new UltraMonthViewSingleEventManager( this );

                return this.eventManager;
            }
		}
		#endregion //EventManager

		#region SelectionManager

		internal ISelectionManager SelectionManager 
		{
			get {	return GetSelectionManager(); }
		}

		#endregion // SelectionManager
        
		#region ControlUIElement

		internal UIElement GetControlUIElement()
		{
			return ControlUIElement;
		}

		#endregion // ControlUIElement

		#region  TipStyleActivity
		/// <summary>
		/// Returns or Sets tooltip given on items of WeekView.
		/// </summary>
		public TipStyleActivity	TipStyleActivity
		{
			get
			{
				return this.activityTipStyle;
			}
			set
			{
				if ( value != this.activityTipStyle ) 
				{
					this.activityTipStyle = value;
					this.NotifyPropChange( PropertyIds.TipStyleActivity );
				}
			}
		}
		#endregion // TipStyleActivity

		#region ShowEditorButtons

		/// <summary>
		/// Gets or sets the property that determines how the up/down buttons are displayed 
		/// for activities while in edit mode.
		/// </summary>
		[LocalizedDescription("LDR_P_ShowEditorButtons")]
		[LocalizedCategory("LC_Behavior")]
		public ShowEditorButtons ShowEditorButtons
		{
			get
			{
				return this.showEditorButtons;
			}
			set
			{
				if ( value != this.showEditorButtons )
				{
					// Validation happens only on a change, so setting the current value never
					// throws.
					if ( ! Enum.IsDefined( typeof( ShowEditorButtons ), value ) )
						throw new ArgumentException( "Invalid ShowEditorButtons value." );

					this.showEditorButtons = value;
					this.NotifyPropChange( PropertyIds.ShowEditorButtons );
					if ( null != this.ControlUIElement )
						this.ControlUIElement.DirtyChildElements( true );
				}
			}
		}

		/// <summary>
		/// Resets the ShowEditorButtons back to its default value which is EditModeOnly.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetShowEditorButtons( )
		{
			this.ShowEditorButtons = defaultShowEditorButtons;
		}

		/// <summary>
		/// Returns true if the ShowEditorButtons value has been changed from its default value.
		/// </summary>
		/// <returns>Returns true if the ShowEditorButtons value has been changed from its default value.</returns>
		protected bool ShouldSerializeShowEditorButtons( )
		{
			return defaultShowEditorButtons != this.showEditorButtons;
		}

		#endregion // ShowEditorButtons

		#region ConvertHAlignVAlignToContentAlignment

		internal ContentAlignment ConvertHAlignVAlignToContentAlignment( HAlign hAlign, VAlign vAlign )
		{
			// Any pair not listed falls back to TopLeft.
			if ( hAlign == HAlign.Left )
			{
				if ( vAlign == VAlign.Top )
					return ContentAlignment.TopLeft;
				if ( vAlign == VAlign.Middle )
					return ContentAlignment.MiddleLeft;
				if ( vAlign == VAlign.Bottom )
					return ContentAlignment.BottomLeft;
			}
			else if ( hAlign == HAlign.Center )
			{
				if ( vAlign == VAlign.Top )
					return ContentAlignment.TopCenter;
				if ( vAlign == VAlign.Middle )
					return ContentAlignment.MiddleCenter;
				if ( vAlign == VAlign.Bottom )
					return ContentAlignment.BottomCenter;
			}
			else if ( hAlign == HAlign.Right )
			{
				if ( vAlign == VAlign.Top )
					return ContentAlignment.TopRight;
				if ( vAlign == VAlign.Middle )
					return ContentAlignment.MiddleRight;
				if ( vAlign == VAlign.Bottom )
					return ContentAlignment.BottomRight;
			}

			return ContentAlignment.TopLeft;
		}

		#endregion // ConvertHAlignVAlignToContentAlignment

		#region Appearance

		#region Appearance

		/// <summary>
		/// Appearance object used for the control behind the text and images. 
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraMonthViewSingleBase_P_Appearance")]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Content ) ]
		public AppearanceBase Appearance
		{
			get
			{
				if ( this.controlAppearance == null )
				{
					this.controlAppearance = new AppearanceHolder();
					this.controlAppearance.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				// Collection is reassigned on every get so the holder follows a change of the
				// Appearances collection.
				this.controlAppearance.Collection = this.Appearances;

				return this.controlAppearance.Appearance;
			}
			set 
			{
				// Assigns when no holder exists, when it holds nothing, or when the value differs.
				// Setting the same appearance again does nothing.
				if ( this.controlAppearance == null || ! this.controlAppearance.HasAppearance || value != this.controlAppearance.Appearance )
				{
					if ( this.controlAppearance == null )
					{
						this.controlAppearance = new AppearanceHolder();
						this.controlAppearance.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.controlAppearance.Collection = this.Appearances;
					this.controlAppearance.Appearance = value;
					this.ControlUIElement.Invalidate();
				}
			}
		}

		/// <summary>
		/// Indicates if an Appearance object has been allocated.
		/// </summary>
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ),
		 Browsable( false ) ]
		public bool HasAppearance
		{
			get { return this.controlAppearance != null; }
		}

		/// <summary>
		/// Returns true if the Appearance should be serialized.
		/// </summary>
		/// <returns>True if the Appearance should be serialized.</returns>
		protected bool ShouldSerializeAppearance()
		{
			return this.HasAppearance && this.controlAppearance.ShouldSerialize();
		}

		/// <summary>
		/// Resets Appearance to empty.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetAppearance()
		{
			if ( this.HasAppearance )
			{
				this.controlAppearance.Reset();
				this.ControlUIElement.DirtyChildElements();
			}
		}
		#endregion // Appearance
		#region EditAppearance
		/// <summary>
		///  Returns or sets the instance of the Appearance object that affects activity in edit mode.
		/// </summary>
		[ LocalizedDescription( "LD_UltraDayView_P_EditAppearance" ) ]
		[ LocalizedCategory("LC_Appearance") ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Content ) ] 
		public AppearanceBase EditAppearance
		{
			get 
			{ 
				// see if appearance has been set up, if not,
				// allocate a new one
				//
				if ( null == this.editAppearanceHolder )
				{ 
					this.editAppearanceHolder = new AppearanceHolder(); 

					// subscribe to the prop change notifications
					//
					this.editAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
				
				this.editAppearanceHolder.Collection = this.Appearances;

				return this.editAppearanceHolder.Appearance;
			}

			set
			{ 
				if ( null == this.editAppearanceHolder || ! this.editAppearanceHolder.HasAppearance || value != this.editAppearanceHolder.Appearance )
				{
					// see if appearance has been set up, if not,
					// allocate a new one
					//
					if ( null == this.editAppearanceHolder )
					{ 
						this.editAppearanceHolder = new AppearanceHolder(); 

						// subscribe to the prop change notifications
						//
						this.editAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}
				
					this.editAppearanceHolder.Collection = this.Appearances;
					this.editAppearanceHolder.Appearance = value;
					this.Invalidate();
					this.NotifyPropChange( PropertyIds.EditAppearance );
				}
			}
		}

		/// <summary>
		/// Returns if the EditAppearance property has been allocated.
		/// </summary>
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ),
		Browsable( false ) ]
		public bool HasEditAppearance
		{
			get { return null != this.editAppearanceHolder && this.editAppearanceHolder.HasAppearance; }
		}

		
		/// <summary>
		/// Returns true if the EditAppearance should be serialized.
		/// </summary>
		/// <returns>True if the EditAppearance should be serialized.</returns>
		protected bool ShouldSerializeEditAppearance( )
		{
			return this.HasEditAppearance && this.editAppearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Resets the EditAppearance property to its default value.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetEditAppearance( )
		{
			if ( this.HasEditAppearance )
			{
				this.editAppearanceHolder.Reset();
			}
		}
		#endregion // EditAppearance

		#endregion // Appearance

		#region AllInOne
		internal void AlignTextUIElement( TextUIElement textUI, Font font, ContentAlignment alignment )
		{
			// The element's control is cast to this type, so it must belong to an
			// UltraMonthViewSingleBase.
			UltraMonthViewSingleBase ultraCalendar = (UltraMonthViewSingleBase)textUI.Control; 
			Graphics gdi = DrawUtility.GetCachedGraphics(ultraCalendar);
			int rightAdjust = 2;
            
			// MeasureString returns a SizeF. ToSize truncates, which is one reason AlignUIElement
			// adds a pixel.
			Size textSize = gdi.MeasureString( textUI.Text, font ).ToSize();
			DrawUtility.ReleaseCachedGraphics( gdi );
			AlignUIElement( textUI, textSize, alignment, rightAdjust );

		}

		internal void AlignImageUIElement( ImageUIElement imageUI, ContentAlignment alignment )
		{
			UltraMonthViewSingleBase ultraCalendar = (UltraMonthViewSingleBase)imageUI.Control; 
			Graphics gdi = DrawUtility.GetCachedGraphics(ultraCalendar);
            
			Size size = new Size( imageUI.ImageRect.Width, imageUI.ImageRect.Height );
            
			DrawUtility.ReleaseCachedGraphics( gdi );
			AlignUIElement( imageUI, size, alignment, 0 );
		}

		/// <summary>
		/// Places the element inside its parent's rect, excluding borders, from a measured size.
		/// TopLeft and any unlisted alignment keep the top-left start.
		/// </summary>
		private void AlignUIElement( UIElement uiElement, Size size, ContentAlignment alignment, int rightAdjust )
		{
			UIElement parent = uiElement.Parent;

			int top;
			int left;

			top = parent.RectInsideBorders.Top;
			left = parent.RectInsideBorders.Left;
            
			switch ( alignment )
			{
				case ContentAlignment.MiddleLeft:
					top = top + parent.RectInsideBorders.Height / 2 - size.Height / 2;
					left = parent.RectInsideBorders.Left;
					break;

				case ContentAlignment.TopCenter:
					// Centres horizontally, offset from the parent's left edge. A parent 100 wide
					// at Left 10 and content 40 wide gives left 10 + 50 - 20 = 40.
					left = parent.RectInsideBorders.Width / 2 - size.Width / 2 + parent.RectInsideBorders.Left;
					break;

				case ContentAlignment.TopLeft:
					left = parent.RectInsideBorders.Left;
					break;

				case ContentAlignment.TopRight:
					// rightAdjust keeps right-aligned content off the right border. Text passes 2
					// and images pass 0.
					left = parent.RectInsideBorders.Right - size.Width - rightAdjust;
					break;
                
				case ContentAlignment.BottomCenter:
					top = parent.RectInsideBorders.Bottom - size.Height;
					left = parent.RectInsideBorders.Width / 2 - size.Width / 2 + parent.RectInsideBorders.Left;
					break;
                
				case ContentAlignment.BottomLeft:
					top = parent.RectInsideBorders.Bottom - size.Height;
					left = parent.RectInsideBorders.Left;
					break;
                
				case ContentAlignment.BottomRight:
					top = parent.RectInsideBorders.Bottom - size.Height;
					left = parent.RectInsideBorders.Right - size.Width - rightAdjust;
					break;

				case ContentAlignment.MiddleCenter:
					top = top + parent.RectInsideBorders.Height / 2 - size.Height / 2;
					left = parent.RectInsideBorders.Width / 2 - size.Width / 2 + parent.RectInsideBorders.Left;
					break;

				case ContentAlignment.MiddleRight:
					top = top + parent.RectInsideBorders.Height / 2 - size.Height / 2;
					left = parent.RectInsideBorders.Right - size.Width - rightAdjust;
					break;
			}

			// One extra pixel in each direction so that rounding in the measured size does not
			// clip the last row or column.
			uiElement.Rect =  new Rectangle( left, top, size.Width + 1, size.Height + 1 );
		}
		#endregion AllInOne

		#endregion  //Properties

		#region IsInDesignMode

		internal bool IsInDesignMode()
		{
			return this.DesignMode;
		}

		#endregion  //IsInDesignMode

		#region IsDaySelected

		internal bool IsDaySelected(DateTime date)
		{
			if ( CalendarInfo.SelectedDateRanges.Exists( date ) )
				return true;
			return false;
		}

		#endregion  //IsDaySelected

		#region IsDayActive

		internal bool IsDayActive(DateTime date)
		{
			if (RemoveTime(CalendarInfo.ActiveDay.Date) == RemoveTime(date))
				return true;
			return false;
		}

		#endregion  //IsDayActive
       
		#region DirtyControlChildElements

		/// <param name="invalidate"></param>
		protected virtual void DirtyControlChildElements(bool invalidate)
		{
			
		}

		#endregion  //DirtyControlChildElements

		#region InitializeScrollbar

		protected virtual void InitializeScrollbar()
		{
			
		}
		#endregion  //InitializeScrollbar

		#region RemoveTime (Internal)

		internal DateTime RemoveTime(DateTime date)
		{
            return UltraCalendarInfo.RemoveTime(date);
		}

		#endregion  //RemoveTime (Internal)

		#region GetWeekNumberFromDateTime

		internal int GetWeekNumberFromDateTime(DateTime date)
		{
			return CalendarInfo.GetWeek( date ).WeekNumber;
		}

		#endregion  // GetWeekNumberFromDateTime

		#region GetTimeWithAMPMDesignator

		/// <summary>
		/// Returns a time string with AM or PM designator (i.e. "3:30AM").
		/// </summary>
		/// <param name="date">Date/Time</param>
		/// <param name="lowerCase">True to use lower case letters for "AM/PM".</param>
		/// <returns>Returns a string representing the time.</returns>
		internal string GetTimeWithAMPMDesignator(DateTime date, bool lowerCase)
		{
			// The designators come from the current culture. If the culture defines none, no
			// suffix is added.
			string amDesignator = DateTimeFormatInfo.CurrentInfo.AMDesignator;
			string pmDesignator = DateTimeFormatInfo.CurrentInfo.PMDesignator;
			string timeString = "";

			if(lowerCase)
			{
				// Case is changed with the current culture so culture-specific casing rules apply
				// to the designator.
				amDesignator = amDesignator.ToLower(CultureInfo.CurrentCulture);
				pmDesignator = pmDesignator.ToLower(CultureInfo.CurrentCulture);
			}
			else
			{
				amDesignator = amDesignator.ToUpper(CultureInfo.CurrentCulture);
				pmDesignator = pmDesignator.ToUpper(CultureInfo.CurrentCulture);
			}

			// Add the AM or PM designator onto the time.
			if (date.Hour < 12)
				timeString = date.ToString("h:mm") + amDesignator;		
			else
				timeString = date.ToString("h:mm") + pmDesignator;

			return timeString;
		}

		#endregion

		#region IsMultiDayAppointment

		/// <summary>
		/// An appointment that starts on one day and ends exactly at midnight of the next counts as
		/// single-day. 9:00 on the 5th to 00:00 on the 6th is not multi-day.
		/// </summary>
		internal bool IsMultiDayAppointment(Appointment appointment)
		{
			// Normal Case
			if (appointment.EndDateTime == appointment.EndDateTime.Date &&
				appointment.EndDateTime.AddDays(-1).Date == appointment.StartDateTime.Date)
				return false;

			// Any difference in day, month or year of the two ends makes the appointment
			// multi-day. Comparing Day alone would miss the same day number in another month.
			if (appointment.StartDateTime.Day != appointment.EndDateTime.Day)
				return true;
			if (appointment.StartDateTime.Month != appointment.EndDateTime.Month)
				return true;
			if (appointment.StartDateTime.Year != appointment.EndDateTime.Year)
				return true;

			return false;
		}
		#endregion

		#region IsMultiDayHoliday

		/// <summary>
		/// Unlike appointments, holidays have no midnight exception. Any change of date between
		/// StartDate and EndDate counts as multi-day.
		/// </summary>
		internal bool IsMultiDayHoliday(Holiday holiday)
		{
			if (holiday.StartDate.Day != holiday.EndDate.Day)
				return true;
			if (holiday.StartDate.Month != holiday.EndDate.Month)
				return true;
			if (holiday.StartDate.Year != holiday.EndDate.Year)
				return true;

			return false;
		}
		#endregion

		#region GetNumberOfVisibleDays
		/// <summary>
		/// Counts only the days of the week marked Visible. The result is 0 to 7.
		/// </summary>
		internal int GetNumberOfVisibleDays()
		{
			int daysVisible = 0;

			foreach( DayOfWeek dayOfWeek in CalendarInfo.DaysOfWeek )
			{
				if ( dayOfWeek.Visible )
					daysVisible++;
			}
            
			return daysVisible;
		}
		#endregion //GetNumberOfVisibleDays

		#region ShowReminder

		/// <summary>
		/// Returns True if we want to display the Reminder Clock.
		/// </summary>
		/// <param name="appointment"></param>
		internal bool ShowReminder(Appointment appointment)
		{
			// Don't allow displaying Reminders when in MonthlyView
			//
			if (this is UltraMonthViewSingle)
				return false;

			// We want to display the Reminder Clock if it is enabled
			if ( appointment.Reminder.Enabled )
				return true;

			return false;
		}
		#endregion

		#region AreBothWeekendDaysVisible

		/// <summary>
		/// Returns true if both Saturday and Sunday are visible.
		/// </summary>
		internal bool AreBothWeekendDaysVisible()
		{
			if (CalendarInfo.DaysOfWeek[DayOfWeekEnum.Saturday].Visible && CalendarInfo.DaysOfWeek[DayOfWeekEnum.Sunday].Visible)
				return true;
			return false;
		}
		#endregion //AreBothWeekendDaysVisible
        
		#region EditActivity

		/// <summary>
		/// Finds the appointment or note element and enters edit mode on its embeddable child. Does
		/// nothing when the element is not on screen.
		/// </summary>
		internal void EditActivity( ISelectableItem item )
		{
			// We can't edit a Day.
			// 
			if ( item is Day )
				return;

			UIElement element = null;
			EmbeddableUIElementBase embeddableElement = null;
			IEditableActivity activity = null;
			Appointment appointment = item as Appointment;
			Note note = item as Note;

			if ( appointment != null )
			{
				// Multi-day elements are searched first, then single-day ones.
				element = this.ControlUIElement.GetDescendant( typeof( UltraWinSchedule.MonthViewSingle.MultiDayAppointmentUIElement ), appointment );
				if ( element == null )
					element = this.ControlUIElement.GetDescendant( typeof( UltraWinSchedule.MonthViewSingle.SingleDayAppointmentUIElement ), appointment );

				if ( element != null )
				{
					embeddableElement = element.GetDescendant( typeof( EmbeddableUIElementBase ) ) as EmbeddableUIElementBase;
					if ( embeddableElement == null )
						return;

					activity = appointment;
				}
			}
			else if ( note != null )
			{
				element = this.ControlUIElement.GetDescendant( typeof( UltraWinSchedule.MonthViewSingle.NoteUIElement ), note );
				if ( element != null )
				{
					embeddableElement = element.GetDescendant( typeof( EmbeddableUIElementBase ) ) as EmbeddableUIElementBase;
					if ( embeddableElement == null )
						return;

					activity = note;
				}
			}
			
			if ( activity != null && !EditorInfoProvider.IsActivityInEditMode( activity ) )
				EditorInfoProvider.EnterEditModeOnActivity( activity, embeddableElement );
		}

		#endregion  //EditActivity

		#region RemoveSelectedActivities

		/// <summary>
		/// Nothing happens, and no events fire, when no appointments or notes are selected.
		/// Selected holidays are never deleted.
		/// </summary>
		internal void RemoveSelectedActivities()
		{
			// There is nothing to remove if there are no selected appointmens or notes.
			// 
			if ( this.CalendarInfo.SelectedAppointments.Count == 0 && this.CalendarInfo.SelectedNotes.Count == 0 )
				return;
			
			BeforeActivitiesDeletedEventArgs e = new BeforeActivitiesDeletedEventArgs( this );
			OnBeforeActivitiesDeleted( e );

			// Handlers may cancel, or turn off the confirmation prompt, through the event
			// arguments.
			if ( e.Cancel )
				return;

			if ( e.DisplayPromptMsg )
			{
				DialogResult result;

				string message = SR.GetString("LDR_UltraMonthViewSingle_DeleteActivitiesMsg");
				string caption = SR.GetString("LDR_UltraMonthViewSingle_DeleteActivitiesCaption");

				NativeWindowMethods.Beep();
				// The default button is No, so Enter does not delete by accident.
				result = MessageBox.Show(message, caption, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2);

				if (result != DialogResult.Yes)
					return;
			}

			// Loops backward because removing an appointment also drops it from the selected
			// collection.
			for (int i = CalendarInfo.SelectedAppointments.Count - 1; i >= 0; i--)
			{
				Appointment appointment = CalendarInfo.SelectedAppointments[i];

				// The pivot is moved to the active day so it never points at a removed item.
				if (this.pivotItem == appointment)
					this.pivotItem = CalendarInfo.ActiveDay;

				// Use the Appointments collection to delete it.
				CalendarInfo.Appointments.Remove(appointment);
			}

			for (int i = CalendarInfo.SelectedNotes.Count - 1; i >= 0; i--)
			{
				Note note = CalendarInfo.SelectedNotes[i];

				if (this.pivotItem == note)
					this.pivotItem = CalendarInfo.ActiveDay;

				// Use the Notes collection to delete it.
				CalendarInfo.Notes.Remove(note);
			}

			OnAfterActivitiesDeleted(new EventArgs());
		}
		#endregion  //RemoveSelectedActivities

		#region ResolveRemainingFontSettings
		/// <summary>
		/// Resolves the font settings that remain to be resolved from the control's appearance.
		/// </summary>
		/// <param name="appData">The appearance data fields to resolve. This parameter is passed by reference.</param>
		/// <param name="requestedProps">The appearance properties to resolve. This parameter is passed by reference.</param>
		internal void ResolveRemainingFontSettings(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
		{
			// Check if we need to resolve font size from the control's appearance.
			if ( 0 != ( AppearancePropFlags.FontSize & requestedProps ) &&
				! appData.HasPropertyBeenSet(AppearancePropFlags.FontSize) )
			{
				AppearancePropFlags tmp = AppearancePropFlags.FontSize;
				this.ResolveControlAppearance( ref appData, ref tmp);
				// The flag is cleared on the caller's set even though a local copy was resolved,
				// so the attribute counts as done.
				requestedProps &= ~AppearancePropFlags.FontSize;
			}
            
			// Check if we need to resolve font name from the control's appearance.
			if ( 0 != ( AppearancePropFlags.FontName & requestedProps ) &&
				! appData.HasPropertyBeenSet(AppearancePropFlags.FontName) )
			{
				AppearancePropFlags tmp = AppearancePropFlags.FontName;
				this.ResolveControlAppearance( ref appData, ref tmp);
				requestedProps &= ~AppearancePropFlags.FontName;
			}
            
			// Check if we need to resolve bold from the control's appearance.
			if ( 0 != ( AppearancePropFlags.FontBold & requestedProps ) &&
				! appData.HasPropertyBeenSet(AppearancePropFlags.FontBold) )
			{
				AppearancePropFlags tmp = AppearancePropFlags.FontBold;
				this.ResolveControlAppearance( ref appData, ref tmp);
				requestedProps &= ~AppearancePropFlags.FontBold;
			}

			// Check if we need to resolve underline from the control's appearance.
			if ( 0 != ( AppearancePropFlags.FontUnderline & requestedProps ) &&
				! appData.HasPropertyBeenSet(AppearancePropFlags.FontUnderline) )
			{
				AppearancePropFlags tmp = AppearancePropFlags.FontUnderline;
                
				this.ResolveControlAppearance( ref appData, ref tmp);
				requestedProps &= ~AppearancePropFlags.FontUnderline;
			}

			// Check if we need to resolve strikeout from the control's appearance.
			if ( 0 != ( AppearancePropFlags.FontStrikeout & requestedProps ) &&
				! appData.HasPropertyBeenSet(AppearancePropFlags.FontStrikeout) )
			{
				AppearancePropFlags tmp = AppearancePropFlags.FontStrikeout;
                
				this.ResolveControlAppearance( ref appData, ref tmp);
				requestedProps &= ~AppearancePropFlags.FontStrikeout;
			}
            
			// Check if we need to resolve italic from the control's appearance.
			if ( 0 != ( AppearancePropFlags.FontItalic & requestedProps ) &&
				! appData.HasPropertyBeenSet(AppearancePropFlags.FontItalic) )
			{
				AppearancePropFlags tmp = AppearancePropFlags.FontItalic;
				this.ResolveControlAppearance( ref appData, ref tmp);
				requestedProps &= ~AppearancePropFlags.FontItalic;
			}
		}
		#endregion  //ResolveRemainingFontSettings

		#region DisplayAppointmentDialog

		/// <summary>
		/// Only a Day or Appointment pivot opens a dialog. Any current edit is committed first so
		/// the dialog shows the latest text.
		/// </summary>
		internal void DisplayAppointmentDialog()
		{
			if(this.pivotItem == null)
				return;

			if (!(pivotItem is Day || pivotItem is Appointment))
				return;

			if ( this.EditorInfoProvider.IsInEditMode )
				this.EditorInfoProvider.ExitEditMode( true );

			if (this.CalendarInfo.SelectedAppointments.Count > 0)
			{
				// Every selected appointment gets its own dialog, one after another.
				foreach (Appointment appointment in CalendarInfo.SelectedAppointments)
				{
					this.CalendarInfo.DisplayAppointmentDialog( appointment );
				}
			}
			else if (CalendarInfo.SelectedDateRanges.Count > 0)
			{
				foreach( DateRange dateRange in CalendarInfo.SelectedDateRanges )
				{
					DateTime startDate = dateRange.StartDate;
					DayOfWeek startDayOfWeek = CalendarInfo.DaysOfWeek[startDate.DayOfWeek];

					DateTime endDate = dateRange.EndDate;
					DayOfWeek endDayOfWeek = CalendarInfo.DaysOfWeek[endDate.DayOfWeek];

					// This code handles the situation of new appointments.
					//
					startDate = new DateTime(startDate.Year,
						startDate.Month,
						startDate.Day,
						startDayOfWeek.WorkDayStartTime.Hour,
						startDayOfWeek.WorkDayStartTime.Minute,
						startDayOfWeek.WorkDayStartTime.Second);

					endDate = new DateTime(endDate.Year,
						endDate.Month,
						endDate.Day,
						endDayOfWeek.WorkDayStartTime.Hour,
						endDayOfWeek.WorkDayStartTime.Minute,
						endDayOfWeek.WorkDayStartTime.Second);

					this.abortEdit = false;

					// Pass in true for the populateWithDefaultValues argument to
					// ensure that the new appointment has a default end date.
					//
					this.CalendarInfo.DisplayAppointmentDialog( startDate, 
						endDate.AddMinutes(30), true );
				}
			}

		}

		#endregion  //DisplayAppointmentDialog

		#region AddNewAppointmentForSelectedDays
		/// <summary>
		/// Adds a new appointment for the last range of selected days and puts it into edit mode.
		/// Nothing is added if no days are selected.
		/// </summary>
		internal void AddNewAppointmentForSelectedDays()
		{
			if (CalendarInfo.SelectedDateRanges.Count == 0)
				return;
           
			// For new appointments, use the last date in the date range that has been selected.
			// This will matches what HitTest ends up returning when the user is dragging the mouse
			//
			DateRange dateRange = CalendarInfo.SelectedDateRanges[CalendarInfo.SelectedDateRanges.Count-1];

			// Just to be safe
			if (dateRange == null)
				return;
			
			DateTime startDate = dateRange.StartDate;
			DayOfWeek startDayOfWeek = CalendarInfo.DaysOfWeek[startDate.DayOfWeek];

			DateTime endDate = dateRange.EndDate;
			DayOfWeek endDayOfWeek = CalendarInfo.DaysOfWeek[endDate.DayOfWeek];

			// This code handles the situation of new appointments.
			//
			startDate = new DateTime(startDate.Year,
				startDate.Month,
				startDate.Day,
				startDayOfWeek.WorkDayStartTime.Hour,
				startDayOfWeek.WorkDayStartTime.Minute,
				startDayOfWeek.WorkDayStartTime.Second);

			endDate = new DateTime(endDate.Year,
				endDate.Month,
				endDate.Day,
				endDayOfWeek.WorkDayStartTime.Hour,
				endDayOfWeek.WorkDayStartTime.Minute,
				endDayOfWeek.WorkDayStartTime.Second);

			// Create a new appointment and in-place edit it.
			// 
			Appointment appointment = this.CalendarInfo.Appointments.Add( startDate, endDate.AddMinutes( 30 ), "" );
			if ( null == appointment )
				return;

			appointment.Selected = true;
			this.pivotItem = appointment;
			// Elements must be rebuilt before EditActivity, which searches the element tree for
			// the new appointment.
			this.ControlUIElement.DirtyChildElements( true );
			this.ControlUIElement.Invalidate( true );

			this.EditActivity( appointment );
		}
		#endregion  //AddNewAppointmentForSelectedDays

		#region DeselectDayIfNoSelectedActivities

		internal void DeselectDayIfNoSelectedActivities(Day day)
		{
			if (day == null)
				return;
			
			// If only an activity was active, deselect the day.
			// If there is an active day, don't deselect the day.
			//
			if (CalendarInfo.DoesDateRangeHaveVisibleActivity(day.Date) == false)
				return;  

			// Search for any selected appointment on the day.
			//
			foreach (Appointment appointment in day.Appointments)
				if (appointment.Selected)
					return;

			// Search for any selected holidays on the day.
			//
			foreach (Holiday holiday in day.Holidays)
				if (holiday.Selected)
					return;

			// Search for any selected notes on the day.
			//
			foreach (Note note in day.Notes)
				if (note.Selected)
					return;

			// If we get here, that means there has been no selected activity on the day,
			// so we are good to deselect the day.
			//
			day.Selected = false;
		}
		#endregion  //DeselectDayIfNoSelectedActivities

		#region IEmbeddableEditorOwner

		#region GetActivityText

		string IEmbeddableEditorOwner.GetActivityText( IEditableActivity activity )
		{
			Appointment appointment = activity as Appointment;
			Note note = activity as Note;
			string text = string.Empty;

			if ( null != appointment )
			{
				// The full subject is shown while editing or entering edit. Otherwise the first
				// line of subject and location is shown, for example "Lunch (Room 2)".
				if ( this.EditorInfoProvider.IsActivityInEditMode( activity ) || activity == this.activityEnteringEditMode )
					text = appointment.Subject;
				else
				{
					string locationStr = "";

					if ( appointment.Location.Length > 0 )
						locationStr = " (" + GetFirstLineOfString( appointment.Location ) + ")";

					text = GetFirstLineOfString( appointment.Subject ) + locationStr;
				}
			}
			else if ( null != note )
			{
				if ( this.EditorInfoProvider.IsActivityInEditMode( activity ) )
					text = note.Description;
				else
					text = GetFirstLineOfString( note.Description );
			}

			return text;
		}

		#endregion // GetActivityText

		#region GetEditor

		EmbeddableEditorBase IEmbeddableEditorOwner.GetEditor( IEditableActivity activity )
		{
			if ( activity is Appointment )
				return this.AppointmentEditorResolved;
			else if ( activity is Note )
				return this.NoteEditorResolved;

			return null;
		}

		#endregion // GetEditor

		#region IsActivityMultiline

		/// <summary>
		/// Notes are multiline. Appointments and holidays are not.
		/// </summary>
		bool IEmbeddableEditorOwner.IsActivityMultiline( IEditableActivity activity )
		{
			if ( activity.ActivityType == ActivityTypeEnum.Appointment )
				return false;

			return true;
		}

		#endregion // IsActivityMultiline

		#region IsActivityInEditMode

		bool IEmbeddableEditorOwner.IsActivityInEditMode( IEditableActivity activity )
		{
			if ( null == activity )
				return false;

			// An activity counts as in edit mode here only when this control is its edit control,
			// since several controls may share an activity.
			return activity.IsInEditMode && null != activity.EditModeControl && activity.EditModeControl == this;
		}

		#endregion // IsActivityInEditMode

		#region ExitEditMode

		bool IEmbeddableEditorOwner.ExitEditMode( bool applyChanges )
		{
			return this.EditorInfoProvider.IsInEditMode && this.EditorInfoProvider.GetEditor( this.editModeActivity ).ExitEditMode( true, applyChanges );
		}

		#endregion // ExitEditMode

		#region EnterEditMode

		void IEmbeddableEditorOwner.EnterEditModeOnActivity( IEditableActivity activity, EmbeddableUIElementBase embeddableElement )
		{
			// Entering edit mode again on the same control does nothing. Another control's edit is
			// ended first, then this control's own edit.
			if ( activity.EditModeControl == this )
				return;

			if ( activity.IsReadOnly )
				return;

			if ( activity.EditModeControl != null )
				activity.EditModeControl.EditorInfoProvider.ExitEditMode( true );

			if ( this.editModeActivity != null )
				this.EditorInfoProvider.ExitEditMode( true );

			this.EditorInfoProvider.GetEditor( activity ).EnterEditMode( embeddableElement );
		}

		#endregion // EnterEditMode

		#region ResolveEditAppearance

		void IEmbeddableEditorOwner.ResolveEditAppearance( IEditableActivity activity, bool isInEditMode, ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			// In edit mode the edit appearance wins, then Window and ControlText colours fill in,
			// then CalendarLook supplies the rest.
			if ( isInEditMode )
			{
				// Get the custom edit appearance first
				if ( this.HasEditAppearance )
					this.EditAppearance.MergeData( ref appearance, ref requestedProps );

				// If we don't have a background color, use the default.
				if ( ( requestedProps & AppearancePropFlags.BackColor ) != 0 &&
					!appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
				{
					appearance.BackColor = SystemColors.Window;
					requestedProps = requestedProps & ~AppearancePropFlags.BackColor;
				}

				// If we don't have a foreground color, use the default.
				if ( ( requestedProps & AppearancePropFlags.ForeColor ) != 0 &&
					!appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) )
				{
					appearance.ForeColor = SystemColors.ControlText;
					requestedProps = requestedProps & ~AppearancePropFlags.ForeColor;
				}

				// If we don't have a horizontal alignment, use the default.
				if ( ( requestedProps & AppearancePropFlags.TextHAlign ) != 0 &&
					!appearance.HasPropertyBeenSet( AppearancePropFlags.TextHAlign ) )
				{
					// In edit mode the text must be left-aligned (because the editor's text box is left-aligned).
					appearance.TextHAlign = isInEditMode ? HAlign.Left : HAlign.Center;
					requestedProps = requestedProps & ~AppearancePropFlags.TextHAlign;
				}

				// Resolve the rest of the appearance from the calendar look.
				if ( activity.ActivityType == ActivityTypeEnum.Appointment )
				{
					Appointment appointment = activity as Appointment;
					this.CalendarLook.ResolveAppointmentAppearance( appointment, ref appearance, ref requestedProps, false );
				}
				else if ( activity.ActivityType == ActivityTypeEnum.Note )
				{
					Note note = activity as Note;
					this.CalendarLook.ResolveNoteAppearance( note, ref appearance, ref requestedProps, false );
				}
			}
			else
			{
				// Outside of edit mode, resolve the activity's regular appearance.
				if ( activity.ActivityType == ActivityTypeEnum.Appointment )
				{
					Appointment appointment = activity as Appointment;
					this.ResolveAppointmentAppearance( appointment, ref appearance, ref requestedProps );
				}
				else if ( activity.ActivityType == ActivityTypeEnum.Note )
				{
					Note note = activity as Note;
					this.ResolveNoteAppearance( note, ref appearance, ref requestedProps );
				}
			}
		}

		#endregion // ResolveEditAppearance
		
		#region IsInEditMode

		bool IEmbeddableEditorOwner.IsInEditMode
		{
			get
			{
				return null != this.editModeActivity;
			}
		}

		#endregion // IsInEditMode

		#region IsKeyMapped

		bool IEmbeddableEditorOwner.IsKeyMapped( Keys keyData )
		{
			return this.IsKeyMapped( keyData );
		}

		#endregion // IsKeyMapped

		#region OnEditorBeforeEnterEditMode

		bool IEmbeddableEditorOwner.OnEditorBeforeEnterEditMode( EmbeddableEditorBase editor, IEditableActivity activity )
		{
			if ( null == editor || null == activity )
				return false;

			// Kept until BeforeEnterEditMode so that GetActivityText returns the full text while
			// the editor loads.
			this.activityEnteringEditMode = activity;
			// Editor events are hooked only for the duration of an edit, and are unhooked in
			// AfterExitEditMode.
			this.HookEditorEvents( editor, false );
			return true;
		}

		#endregion // OnEditorBeforeEnterEditMode

		#region OnActivityDoubleClick

		void IEmbeddableEditorOwner.OnActivityDoubleClick( IEditableActivity activity )
		{
			if ( activity.ActivityType == ActivityTypeEnum.Appointment )
				this.DoAppointmentDoubleClick( activity as Appointment );
		}

		#endregion // OnActivityDoubleClick

		#region WrapActivityText

		bool IEmbeddableEditorOwner.WrapActivityText( IEditableActivity activity )
		{
			return activity.ActivityType == ActivityTypeEnum.Note &&
				activity.IsInEditMode;
		}

		#endregion // WrapActivityText

		#region HookEditorEvents

		internal void HookEditorEvents( EmbeddableEditorBase editor, bool unhook )
		{
			if ( null == editor || editor.Disposed )
				return;

			if ( !unhook )
			{
				editor.ValueChanged += new EventHandler( this.Editor_OnValueChanged );
				editor.BeforeEnterEditMode += new System.ComponentModel.CancelEventHandler( this.Editor_OnBeforeEnterEditMode );
				editor.AfterEnterEditMode += new EventHandler( this.Editor_OnAfterEnterEditMode );
				editor.BeforeExitEditMode += new BeforeExitEditModeEventHandler( this.Editor_OnBeforeExitEditMode );
				editor.AfterExitEditMode += new EventHandler( this.Editor_OnAfterExitEditMode );
				editor.KeyDown += new KeyEventHandler( this.Editor_OnKeyDown );
			}
			else
			{
				editor.ValueChanged -= new EventHandler( this.Editor_OnValueChanged );
				editor.BeforeEnterEditMode -= new System.ComponentModel.CancelEventHandler( this.Editor_OnBeforeEnterEditMode );
				editor.AfterEnterEditMode -= new EventHandler( this.Editor_OnAfterEnterEditMode );
				editor.BeforeExitEditMode -= new BeforeExitEditModeEventHandler( this.Editor_OnBeforeExitEditMode );
				editor.AfterExitEditMode -= new EventHandler( this.Editor_OnAfterExitEditMode );
				editor.KeyDown -= new KeyEventHandler( this.Editor_OnKeyDown );
			}
		}

		#endregion // HookEditorEvents

		#region DoAppointmentDoubleClick

		private void DoAppointmentDoubleClick( Appointment appointment )
		{
		}

		#endregion // DoAppointmentDoubleClick

		#region Editor_OnValueChanged

		private void Editor_OnValueChanged( object sender, EventArgs e )
		{
		}

		#endregion // Editor_OnValueChanged

		#region Editor_OnBeforeEnterEditMode

		private void Editor_OnBeforeEnterEditMode( object sender, System.ComponentModel.CancelEventArgs e )
		{
			if ( null == this.activityEnteringEditMode )
				return;

			// See if the app set this to cancel edit mode.
			if ( e.Cancel )
				return;

			if ( null == this.activityEnteringEditMode )
			{
				e.Cancel = true;
				return;
			}

			EmbeddableEditorBase editor = this.EditorInfoProvider.GetEditor( this.activityEnteringEditMode );
			IEditableActivity activity = editor.ElementBeingEdited.OwnerContext as IEditableActivity;
			if ( null == activity )
				return;

			if ( activity.ActivityType == ActivityTypeEnum.Appointment )
			{
				BeforeAppointmentEditEventArgs args = new BeforeAppointmentEditEventArgs( this, activity as Appointment );
				this.OnBeforeAppointmentEdit( args );

				if ( args.Cancel == true )
				{
					e.Cancel = true;
					return;
				}
			}
			else if ( activity.ActivityType == ActivityTypeEnum.Note )
			{
				BeforeNoteEditEventArgs args = new BeforeNoteEditEventArgs( this, activity as Note );
				this.OnBeforeNoteEdit( args );

				if ( args.Cancel == true )
				{
					e.Cancel = true;
					return;
				}
			}

			// EditModeControl and editModeActivity are set only after the Before*Edit events allow
			// the edit.
			activity.EditModeControl = this;
			this.editModeActivity = activity;
			this.activityEnteringEditMode = null;

			if ( editor.ElementBeingEdited != null )
			{
				// The element is rebuilt so that edit-only buttons and the edit appearance are
				// shown.
				editor.ElementBeingEdited.DirtyChildElements( true );
				editor.ElementBeingEdited.VerifyChildElements( true );
			}
		}

		#endregion // Editor_OnBeforeEnterEditMode

		#region Editor_OnAfterEnterEditMode

		private void Editor_OnAfterEnterEditMode( object sender, EventArgs e )
		{
			if ( this.toolTip != null )
				this.toolTip.Hide();

			EmbeddableEditorBase editor = this.EditorInfoProvider.GetEditor( this.editModeActivity );
			if ( editor.SupportsSelectableText )
			{
				// Starts with no selection, so typing does not overwrite the whole text.
				editor.SelectionStart = 0;
				editor.SelectionLength = 0;
			}

			EditorWithText editorWithText = editor as EditorWithText;
			if ( editorWithText != null && this.editModeActivity.ActivityType == ActivityTypeEnum.Note )
				editorWithText.AcceptsReturn = true;

			if ( null != this.ControlUIElement )
				this.ControlUIElement.DirtyChildElements( true );
		}

		#endregion // Editor_OnAfterEnterEditMode

		#region Editor_OnBeforeExitEditMode

		private void Editor_OnBeforeExitEditMode( object sender, BeforeExitEditModeEventArgs e )
		{
			// Values are written back only when changes are applied and the exit is not cancelled.
			if ( e.Cancel || !e.ApplyChanges )
				return;

			EmbeddableEditorBase editor = this.EditorInfoProvider.GetEditor( this.editModeActivity );
			switch ( this.editModeActivity.ActivityType )
			{
				case ActivityTypeEnum.Holiday:
					break;
				case ActivityTypeEnum.Appointment:
					{
						Appointment appointment = this.editModeActivity as Appointment;
						// An invalid editor value keeps the old subject. The After event still
						// fires with the old text.
						string newSubject = editor.IsValid ? (string)editor.DataValueToText( editor.Value, editor.ElementBeingEdited.Owner, editor.ElementBeingEdited.OwnerContext ) : appointment.Subject;
						string oldSubject = appointment.Subject;
						appointment.Subject = newSubject;

						this.OnAfterAppointmentEdit( new AfterAppointmentEditEventArgs( this, appointment, oldSubject ) );
						break;
					}
				case ActivityTypeEnum.Note:
					{
						Note note = this.editModeActivity as Note;
						string newDescription = editor.IsValid ? (string)editor.DataValueToText( editor.Value, editor.ElementBeingEdited.Owner, editor.ElementBeingEdited.OwnerContext ) : note.Description;
						string oldDescription = note.Description;
						note.Description = newDescription;

						this.OnAfterNoteEdit( new AfterNoteEditEventArgs( this, note, oldDescription ) );
						break;
					}
			}
		}

		#endregion // Editor_OnBeforeExitEditMode

		#region Editor_OnAfterExitEditMode

		private void Editor_OnAfterExitEditMode( object sender, EventArgs e )
		{
			// Unhooked before editModeActivity is cleared, since that field decides which editor
			// is resolved.
			if ( this.editModeActivity.ActivityType == ActivityTypeEnum.Appointment )
				this.HookEditorEvents( this.AppointmentEditorResolved, true );
			else if ( this.editModeActivity.ActivityType == ActivityTypeEnum.Note )
				this.HookEditorEvents( this.NoteEditorResolved, true );

			this.editModeActivity.EditModeControl = null;
			this.editModeActivity = null;

			if ( null != this.ControlUIElement )
				this.ControlUIElement.DirtyChildElements( true );
		}

		#endregion // Editor_OnAfterExitEditMode

		#region Editor_OnKeyDown

		/// <summary>
		/// Keys pressed in the editor are sent on to the control's key processing, which keeps
		/// navigation keys working.
		/// </summary>
		private void Editor_OnKeyDown( object sender, KeyEventArgs e )
		{
			if ( null != this.ControlUIElement )
				this.ControlUIElement.ProcessKeyDown( this, e );
		}

		#endregion // Editor_OnKeyDown

		#endregion // IEmbeddableEditorOwner

		#region ShouldSerialize<property>

		/// <summary>
		/// Returns true if the ActivityDisplayStyle value has been changed from its default value and needs to be serialized.
		/// </summary>
		/// <returns>True if ActivityDisplayStyle value has been changed from its default value and needs to be serialized.</returns>
		protected bool ShouldSerializeActivityDisplayStyle( )
		{
			return defaultActivityDisplayStyle != this.activityDisplayStyle;
		}

		/// <summary>
		/// Returns true if the AppointmentEndTimeVisible value has been changed from its default value and needs to be serialized.
		/// </summary>
		/// <returns>True if AppointmentEndTimeVisible value has been changed from its default value and needs to be serialized.</returns>
		protected bool ShouldSerializeAppointmentEndTimeVisible( )
		{
			return defaultAppointmentEndTimeVisible != this.appointmentEndTimeVisible;
		}

		/// <summary>
		/// Returns true if the BorderStyle value has been changed from its default value and needs to be serialized.
		/// </summary>
		/// <returns>True if BorderStyle value has been changed from its default value and needs to be serialized.</returns>
		protected bool ShouldSerializeBorderStyle( )
		{
			return defaultBorderStyle != this.borderStyleValue;
		}

		/// <summary>
		/// Returns true if the BorderStyleDay value has been changed from its default value and needs to be serialized.
		/// </summary>
		/// <returns>True if BorderStyleDay value has been changed from its default value and needs to be serialized.</returns>
		protected bool ShouldSerializeBorderStyleDay( )
		{
			return defaultBorderStyleDay != this.borderStyleDayValue;
		}

		/// <summary>
		/// Returns true if the DayDisplayStyle value has been changed from its default value and needs to be serialized.
		/// </summary>
		/// <returns>True if DayDisplayStyle value has been changed from its default value and needs to be serialized.</returns>
		protected bool ShouldSerializeDayDisplayStyle( )
		{
			return defaultDayDisplayStyle != this.dayDisplayStyle;
		}

		/// <summary>
		/// Returns true if the ScrollbarVisible value has been changed from its default value and needs to be serialized.
		/// </summary>
		/// <returns>True if ScrollbarVisible value has been changed from its default value and needs to be serialized.</returns>
		protected bool ShouldSerializeScrollbarVisible( )
		{
			return defaultScrollbarVisible != this.scrollbarVisible;
		}

		/// <summary>
		/// Returns true if the ScrollChangeSmall value has been changed from its default value and needs to be serialized.
		/// </summary>
		/// <returns>True if ScrollChangeSmall value has been changed from its default value and needs to be serialized.</returns>
		protected bool ShouldSerializeScrollChangeSmall( )
		{
			return defaultScrollChangeSmall != this.scrollChangeSmall;
		}

		/// <summary>
		/// Returns true if the TimeDisplayStyle value has been changed from its default value and needs to be serialized.
		/// </summary>
		/// <returns>True if TimeDisplayStyle value has been changed from its default value and needs to be serialized.</returns>
		protected bool ShouldSerializeTimeDisplayStyle( )
		{
			return defaultTimeDisplayStyle != this.timeDisplayStyle;
		}

		/// <summary>
		/// Returns true if the AutoAppointmentDialog value has been changed from its default value and needs to be serialized.
		/// </summary>
		/// <returns>True if AutoAppointmentDialog value has been changed from its default value and needs to be serialized.</returns>
		protected bool ShouldSerializeAutoAppointmentDialog( )
		{
			return defaultAutoAppointmentDialog != this.autoAppointmentDialog;
		}

		/// <summary>
		/// Returns true if the TipStyleActivity value has been changed from its default value and needs to be serialized.
		/// </summary>
		/// <returns>True if TipStyleActivity value has been changed from its default value and needs to be serialized.</returns>
		protected bool ShouldSerializeTipStyleActivity( )
		{
			return defaultTipStyleActivity != this.activityTipStyle;
		}
		#endregion // ShouldSerialize<property>

		#region Reset<property>

		/// <summary>
		/// Resets the ActivityDisplayStyle back to its default value which is All.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetActivityDisplayStyle( )
		{
			this.activityDisplayStyle = defaultActivityDisplayStyle;
			this.DirtyControlChildElements( true );
		}

		/// <summary>
		/// Resets the AppointmentEndTimeVisible back to its default value which is false.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetAppointmentEndTimeVisible( )
		{
			this.appointmentEndTimeVisible = defaultAppointmentEndTimeVisible;
			this.DirtyControlChildElements( true );
		}

		/// <summary>
		/// Resets the BorderStyle back to its default value which is Default.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetBorderStyle( )
		{
			this.borderStyleValue = defaultBorderStyle;
			this.DirtyControlChildElements( true );
		}

		/// <summary>
		/// Resets the BorderStyleDay back to its default value which is Default.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetBorderStyleDay( )
		{
			this.borderStyleDayValue = defaultBorderStyleDay;
			this.DirtyControlChildElements( true );
		}

		/// <summary>
		/// Resets the DayDisplayStyle back to its default value which is Auto.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetDayDisplayStyle( )
		{
			this.dayDisplayStyle = defaultDayDisplayStyle;
			this.DirtyControlChildElements( true );
		}

		/// <summary>
		/// Resets the ScrollbarVisible back to its default value which is true.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetScrollbarVisible( )
		{
			this.scrollbarVisible = defaultScrollbarVisible;
			this.DirtyControlChildElements( true );
		}

		/// <summary>
		/// Resets the ScrollChangeSmall back to its default value which is 1.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetScrollChangeSmall( )
		{
			this.scrollChangeSmall = defaultScrollChangeSmall;
			this.DirtyControlChildElements( true );
		}

		/// <summary>
		/// Resets the TimeDisplayStyle back to its default value which is Time12Hour.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetTimeDisplayStyle( )
		{
			this.timeDisplayStyle = defaultTimeDisplayStyle;
			this.DirtyControlChildElements( true );
		}

		/// <summary>
		/// Resets the AutoAppointmentDialog back to its default value which is true.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetAutoAppointmentDialog( )
		{
			this.autoAppointmentDialog = defaultAutoAppointmentDialog;
			this.DirtyControlChildElements( true );
		}

		/// <summary>
		/// Resets the TipStyleActivity back to its default value which is All.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetTipStyleActivity( )
		{
			this.activityTipStyle = defaultTipStyleActivity;
			this.DirtyControlChildElements( true );
		}
		#endregion // Reset<property>

		#region CalendarInfo/LookNotificationHandlers

		/// <summary>
		/// Event handler for the CalendarInfoChanged event.
		/// </summary>
		protected CalendarInfoChangedEventHandler CalendarInfoChangedHandler
		{
			get 
			{ 
				if ( null == this.calendarInfoChangedHandler )
					this.calendarInfoChangedHandler = new CalendarInfoChangedEventHandler( this.OnCalendarInfoChanged );
					
				return this.calendarInfoChangedHandler;
			}
		}
		
		/// <summary>
		/// Event handler for the CalendarLookChanged event.
		/// </summary>
		protected CalendarLookChangedEventHandler CalendarLookChangedHandler
		{
			get 
			{
				if ( null == this.calendarLookChangedHandler )
					this.calendarLookChangedHandler = new CalendarLookChangedEventHandler( this.OnCalendarLookChanged );

				return calendarLookChangedHandler;
			}
		}
		#endregion  //CalendarInfo/LookNotificationHandlers

		#region OnCalendarLookChanged

		/// <param name="sender"></param>
		/// <param name="args"></param>
		protected virtual void OnCalendarLookChanged(object sender, CalendarLookChangedEventArgs args)
		{
			
		}
		#endregion // OnCalendarLookChanged

		#region OnCalendarInfoChanged
        
		/// <param name="sender"></param>
		/// <param name="args"></param>
		protected virtual void OnCalendarInfoChanged(object sender, CalendarInfoChangedEventArgs args)
		{

		}
		#endregion  //OnCalendarInfoChanged
		
		#region InternalScrollHandler
		
		// Internal Scrolling Element notification handlers.
		//
		private ScrollEventHandler	internalScrollHandler = null;

		protected ScrollEventHandler InternalScrollHandler
		{
			get 
			{ 
				if ( null == this.internalScrollHandler )
					this.internalScrollHandler = new ScrollEventHandler( this.OnInternalScroll ); 

				return this.internalScrollHandler;
			}
		}

		/// <param name="sender"></param>
		/// <param name="args"></param>
		protected virtual void OnInternalScroll(object sender, System.Windows.Forms.ScrollEventArgs args)
		{
			
		}
		#endregion  //InternalScrollHandler

		#region InternalScrollValueChangedHandler

		private EventHandler		internalScrollValueChangedHandler = null;
		
		protected EventHandler InternalScrollValueChangedHandler
		{
			get 
			{ 
				if( null == this.internalScrollValueChangedHandler )
					this.internalScrollValueChangedHandler = new EventHandler( this.OnScrollValueChanged );

				return this.internalScrollValueChangedHandler;
			}
		}

		/// <param name="sender"></param>
		/// <param name="args"></param>
		protected virtual void OnScrollValueChanged(object sender, System.EventArgs args)
		{

		}
		#endregion  //InternalScrollValueChangedHandler

		#region ControlSizeChangedHandler

		// UIElement.WndProc intercepts WM_SIZE messages which results in UIElement.ControlSizeChanged
		// method getting called which invokes SizeChanged event of control. But it only does this if
		// the size is different. We need an event that gets called all the time even if the client
		// size is different because the element rects may need adjusting.
		//
		private EventHandler controlSizeChangedHandler = null;

		/// <summary>
		/// Handler for the Control's Size Changed
		/// </summary>
		protected EventHandler ControlSizeChangedHandler 
		{
			get 
			{
				if ( null == controlSizeChangedHandler )
					this.controlSizeChangedHandler = new EventHandler( this.OnControlSizeChanged );
				
				return this.controlSizeChangedHandler;
			}
		}

		/// <param name="sender"></param>
		/// <param name="args"></param>
		protected void OnControlSizeChanged( object sender, EventArgs args)
		{
			this.EditorInfoProvider.ExitEditMode( true );
		}
		#endregion  //ControlSizeChangedHandler

		#region Editors

		/// <summary>
		/// Resolution order is the editor, then the editor control, then a shared EditorWithText
		/// that notes use as well.
		/// </summary>
		internal EmbeddableEditorBase AppointmentEditorResolved
		{
			get
			{
				if ( null != this.appointmentEditor )
					return this.appointmentEditor;

				if ( null != this.appointmentEditorControl )
				{
					IProvidesEmbeddableEditor provider = this.appointmentEditorControl as IProvidesEmbeddableEditor;
					return provider.Editor;
				}

				if ( null == this.defaultEditor )
					this.defaultEditor = new EditorWithText( );

				return this.defaultEditor;
			}
		}

		internal EmbeddableEditorBase NoteEditorResolved
		{
			get
			{
				if ( null != this.noteEditor )
					return this.noteEditor;

				if ( null != this.noteEditorControl )
				{
					IProvidesEmbeddableEditor provider = this.noteEditorControl as IProvidesEmbeddableEditor;
					return provider.Editor;
				}

				if ( null == this.defaultEditor )
					this.defaultEditor = new EditorWithText( );

				return this.defaultEditor;
			}
		}

		internal UltraScheduleControlBaseEmbeddableEditorOwner EmbeddableEditorOwner
		{
			get
			{
				if ( null == this.embeddableEditorOwner )
					this.embeddableEditorOwner = new UltraScheduleControlBaseEmbeddableEditorOwner( this );

				return this.embeddableEditorOwner;
			}
		}

		#endregion // Editors

        #region IsDefaultEditorInUse

		internal bool IsDefaultEditorInUse( IEditableActivity activity )
		{
			if ( activity.ActivityType == ActivityTypeEnum.Appointment )
				return null == this.appointmentEditor && null == this.appointmentEditorControl;
			else if ( activity.ActivityType == ActivityTypeEnum.Note )
				return null == this.noteEditor && null == this.noteEditorControl;
			else
				return false;
		}

        #endregion // IsDefaultEditorInUse

        #region ShouldIncludeEditElements

		internal bool ShouldIncludeEditElements( IEditableActivity activity )
		{
			// Edit buttons are shown always, or only for the activity entering or in edit mode.
			return ShowEditorButtons.Always == this.ShowEditorButtons
				|| activity == this.activityEnteringEditMode || activity == this.editModeActivity;
		}

        #endregion // ShouldIncludeEditElements

        #region ResolveDayAppearance

        /// <summary>
        /// Resolves the appearance for a Day object.
        /// </summary>
        /// <param name="date">The Day to resolve appearance for.</param>
        /// <param name="appData">The appearance properties to resolve.</param>
        /// <param name="requestedProps">The appearance properties to resolve.</param>
        protected internal virtual void ResolveDayAppearance( DateTime date, ref AppearanceData appData, ref AppearancePropFlags requestedProps )
		{ 
        }

        /// <summary>
        /// Resolves the appearance for a selected Day object.
        /// </summary>
        /// <param name="date">The Day object that is selected.</param>
        /// <param name="appData">The appearance properties to resolve.</param>
        /// <param name="requestedProps">The appearance properties to resolve.</param>
        protected internal virtual void ResolveSelectedDayAppearance( DateTime date, ref AppearanceData appData, ref AppearancePropFlags requestedProps )
		{ return; }

        /// <summary>
        /// Resolves the appearance for day headers in the calendar.
        /// </summary>
        /// <param name="date">Date to resolve header appearance for.</param>
        /// <param name="appData">The appearance properties to resolve.</param>
        /// <param name="requestedProps">The appearance properties to resolve.</param>
        protected internal virtual void ResolveDayHeaderAppearance( DateTime date, ref AppearanceData appData, ref AppearancePropFlags requestedProps )
		{
			// Do nothing.
		}

        /// <summary>
        /// Resolves the appearance for a selected Day header object.
        /// </summary>
        /// <param name="date">The Day object that is selected.</param>
        /// <param name="appData">The appearance properties to resolve.</param>
        /// <param name="requestedProps">The appearance properties to resolve.</param>
        protected internal virtual void ResolveSelectedDayHeaderAppearance( DateTime date, ref AppearanceData appData, ref AppearancePropFlags requestedProps )
		{
			// Do nothing.
		}

        /// <summary>
        /// Resolves the appearance for DayOfWeek headers in the calendar.
        /// </summary>
        /// <param name="dayOfWeek">DayOfWeek to resolve header appearance for.</param>
        /// <param name="appData">The appearance properties to resolve.</param>
        /// <param name="requestedProps">The appearance properties to resolve.</param>
        protected internal virtual void ResolveDayOfWeekHeaderAppearance( ref DayOfWeek dayOfWeek, 
            ref AppearanceData appData, ref AppearancePropFlags requestedProps )
		{
			// Do nothing.
		}
        #endregion  //ResolveDayAppearance

        #region ResolveControlAppearance

		/// <summary>
		/// Merge order is the control Appearance, then control properties for whatever is still
		/// unset. Each resolved flag is removed so later resolvers skip it.
		/// </summary>
		internal void ResolveControlAppearance( ref AppearanceData appData, ref AppearancePropFlags requestedProps )
		{
			// Allow user to set custom control appearance first.
			//
			if ( HasAppearance )
				Appearance.MergeData( ref appData, ref requestedProps );

			// If we don't have a background color, use the default.
			//
			if ( ( requestedProps & AppearancePropFlags.BackColor ) != 0 &&
				!appData.HasPropertyBeenSet(AppearancePropFlags.BackColor) )
			{
				appData.BackColor = BackColor;
				requestedProps = requestedProps & ~AppearancePropFlags.BackColor;
			}

			// If we don't have a disabled background color, use the default.
			//
			if ( ( requestedProps & AppearancePropFlags.BackColorDisabled ) != 0 &&
				!appData.HasPropertyBeenSet(AppearancePropFlags.BackColorDisabled) )
			{
				appData.BackColorDisabled = SystemColors.GrayText;
				requestedProps = requestedProps & ~AppearancePropFlags.BackColorDisabled;
			}

			// If we don't have a border color, use the default.
			//
			if ( ( requestedProps & AppearancePropFlags.BorderColor ) != 0 &&
				!appData.HasPropertyBeenSet(AppearancePropFlags.BorderColor) )
			{
				appData.BorderColor = ForeColor;
				requestedProps = requestedProps & ~AppearancePropFlags.BorderColor;
			}

			// If we don't have a background image, use the default.
			//
			if ( ( requestedProps & AppearancePropFlags.ImageBackground ) != 0 &&
				! appData.HasPropertyBeenSet(AppearancePropFlags.ImageBackground) )
			{
				// An image already in appData is kept. BackgroundImage fills in only a null.
				if ( appData.ImageBackground == null )
					appData.ImageBackground = BackgroundImage;

				requestedProps = requestedProps & ~AppearancePropFlags.ImageBackground;
			}

			// Fall back to the control's cursor.
			//
			if ( ( requestedProps & AppearancePropFlags.Cursor ) != 0 &&
				HasAppearance && appData.HasPropertyBeenSet(AppearancePropFlags.Cursor) )
			{
				if ( appData.Cursor == null )
					appData.Cursor = this.Cursor;

				requestedProps = requestedProps & ~AppearancePropFlags.Cursor;
			}
		}
		#endregion  //ResolveControlAppearance

		/// <summary>
		/// Builds default colours for the appointment, then lets CalendarLook merge them with
		/// explicit appearances. Font flags are left for ResolveRemainingFontSettings.
		/// </summary>
		internal void ResolveAppointmentAppearance(Appointment appointment, ref AppearanceData appData, 
			ref AppearancePropFlags requestedProps)
		{
			if ( null != this.CalendarLook ) 
			{
				AppearanceData appearanceData = new AppearanceData();
				appearanceData.BackColor = SystemColors.ControlLight;

				// Multi-day and all-day appointments are drawn as bars with centred text.
				// Single-day ones are transparent unless selected.
				if (IsMultiDayAppointment(appointment) || appointment.AllDayEvent)
				{
					appearanceData.BackColorAlpha = Alpha.UseAlphaLevel;

					if ( ((IEmbeddableEditorOwner)this).IsActivityInEditMode( appointment ) )
					{
						// The edit appearance is merged first so that its settings win over the
						// defaults built below.
						EditAppearance.MergeData( ref appData, ref requestedProps );

						appearanceData.BackColor = SystemColors.Window;
						appearanceData.BackColor2 = Color.Empty;
						appearanceData.ForeColor = SystemColors.WindowText;
					}
					else if (CalendarLook.ViewStyle == ViewStyle.Office2003)
					{
						if (appointment.Selected)
						{
							appearanceData.BackColor = SystemColors.Highlight;
							appearanceData.ForeColor = SystemColors.HighlightText;
						}
						else
						{
							appearanceData.BackColor = Color.White;
							appearanceData.ForeColor = Color.Black;
						}
					}
					else
					{
						// Handle Selected Appointment Processing
						//
						if (appointment.Selected)
						{
							appearanceData.BackColor = SystemColors.Window;
							appearanceData.ForeColor = SystemColors.WindowText;
						}
						else
							appearanceData.BackColor = SystemColors.ControlLight;
					}

					// Left align the text in edit mode, otherwise center it.
					//
					if( EditorInfoProvider.IsActivityInEditMode(appointment) )
					{
						appearanceData.TextHAlign = HAlign.Left;
					}
					else
					{
						appearanceData.TextHAlign = HAlign.Center;						
					}
					appearanceData.TextVAlign = VAlign.Middle;
				}
				else
				{
					if (appointment.Selected)
					{
						appearanceData.BackColorAlpha = Alpha.UseAlphaLevel;
						appearanceData.BackColor = SystemColors.Highlight;
					}
					else
					{
						appearanceData.BackColor = Color.Transparent;
					}
				}

				// A default colour is cleared when the user's appearance, or the selected
				// appearance when selected, already sets it. CalendarLook then keeps the user
				// value.
				if (this.ShouldApplyDefaultAppointmentAppearance(appointment, AppearancePropFlags.BackColor) == false)
				{
					appearanceData.BackColor = Color.Empty;
				}

				if (this.ShouldApplyDefaultAppointmentAppearance(appointment, AppearancePropFlags.ForeColor) == false)
				{
					appearanceData.ForeColor = Color.Empty;
				}

				CalendarLook.ResolveAppointmentAppearance(appointment, ref appData, ref requestedProps,
                    appointment.Selected, ref appearanceData );

				// Remove the font flags so that they don't override anything when we call
				// ResolveRemainingFontSettings.
				//
				requestedProps &= ~( 
					AppearancePropFlags.FontSize | AppearancePropFlags.FontName | 
					AppearancePropFlags.FontBold | AppearancePropFlags.FontItalic | 
					AppearancePropFlags.FontUnderline | AppearancePropFlags.FontStrikeout );
			}
		}

		internal void ResolveNoteAppearance(Note note, ref AppearanceData appData, 
			ref AppearancePropFlags requestedProps)
		{
			if (CalendarLook != null) 
			{
				AppearanceData appearanceData;

				appearanceData = new AppearanceData();
				appearanceData.BackColor = Color.Transparent;
				appearanceData.BorderAlpha = Alpha.UseAlphaLevel;
				appearanceData.TextHAlign = HAlign.Left;
				appearanceData.TextVAlign = VAlign.Middle;

				CalendarLook.ResolveNoteAppearance(note, ref appData, ref requestedProps,
					note.Selected, ref appearanceData );

				// Remove the font flags so that they don't override anything when we call
				// ResolveRemainingFontSettings.
				//
				requestedProps &= ~( 
					AppearancePropFlags.FontSize | AppearancePropFlags.FontName | 
					AppearancePropFlags.FontBold | AppearancePropFlags.FontItalic | 
					AppearancePropFlags.FontUnderline | AppearancePropFlags.FontStrikeout );
			}
		}

		internal void ResolveHolidayAppearance(Holiday holiday, ref AppearanceData appData, 
			ref AppearancePropFlags requestedProps)
		{
			if (CalendarLook != null) 
			{
				AppearanceData appearanceData;

				appearanceData = new AppearanceData();

				// Office2003 uses fixed white and black, or highlight colours when selected. Other
				// styles use the ControlLight defaults.
				if (CalendarLook.ViewStyle == ViewStyle.Office2003)
				{
					if (holiday.Selected)
					{
						appearanceData.BackColor = SystemColors.Highlight;
						appearanceData.ForeColor = SystemColors.HighlightText;
					}
					else
					{
						appearanceData.BackColor = Color.White;
						appearanceData.ForeColor = Color.Black;
					}
				}
				else
				{
					appearanceData.BackColor = SystemColors.ControlLight;

					// Handle MultiDay Holiday and Selected Holiday Appearance
					//
					if (IsMultiDayHoliday(holiday))
					{
						appearanceData.TextHAlign = HAlign.Center;
						appearanceData.TextVAlign = VAlign.Middle;

						if (holiday.Selected)
						{
							appearanceData.BackColor = SystemColors.Window;
							appearanceData.ForeColor = SystemColors.WindowText;
						}
					}
					else
					{
						appearanceData.TextHAlign = HAlign.Left;
						appearanceData.TextVAlign = VAlign.Middle;
					}
				}

				if (this.ShouldApplyDefaultHolidayAppearance(holiday, AppearancePropFlags.BackColor) == false)
				{
					appearanceData.BackColor = Color.Empty;
				}

				if (this.ShouldApplyDefaultHolidayAppearance(holiday, AppearancePropFlags.ForeColor) == false)
				{
					appearanceData.ForeColor = Color.Empty;
				}

				appearanceData.BorderAlpha = Alpha.UseAlphaLevel;

				CalendarLook.ResolveHolidayAppearance(holiday, ref appData, ref requestedProps, 
					holiday.Selected, ref appearanceData );
				
				// Remove the font flags so that they don't override anything when we call
				// ResolveRemainingFontSettings.
				//
				requestedProps &= ~( 
					AppearancePropFlags.FontSize | AppearancePropFlags.FontName | 
					AppearancePropFlags.FontBold | AppearancePropFlags.FontItalic | 
					AppearancePropFlags.FontUnderline | AppearancePropFlags.FontStrikeout );
			}
		}

		#region GetGenericHeaderRect
		internal protected virtual Rectangle GetGenericHeaderRect()
		{
			return new Rectangle(0,0,0,0);
		}
		#endregion

        #region GetRequiredHeaderHeight
        internal protected virtual int GetRequiredHeaderHeight()
		{
			return 0;
		}
		#endregion

        #region GetScrollbarWidth

        internal int GetScrollbarWidth()
		{
			if (!this.ScrollbarVisible)
				return 0;

			return SystemInformation.VerticalScrollBarWidth;
		}
		#endregion  //GetScrollbarWidth

		#region GetPreWeekAreaWidth
		internal protected virtual int GetPreWeekAreaWidth()
		{
			return 0;
		}
		#endregion  //GetPreWeekAreaWidth

		#region MeasureString

		/// <summary>
		/// Resolves the requester's font by its type, then measures the text with it. Unknown
		/// requesters use the control font.
		/// </summary>
		internal Size MeasureString(string text, object requester)
		{
			AppearanceData appData;
			AppearancePropFlags requestedProps;
			
			appData = new AppearanceData();
			requestedProps = 0;
            
			requestedProps = AppearancePropFlags.FontSize | AppearancePropFlags.FontName | AppearancePropFlags.FontBold
				| AppearancePropFlags.FontUnderline | AppearancePropFlags.FontStrikeout
                | AppearancePropFlags.FontItalic;

			if ( requester is Infragistics.Win.UltraWinSchedule.MonthViewSingle.DayUIElement )
			{
				Infragistics.Win.UltraWinSchedule.MonthViewSingle.DayUIElement DayUIElement = (Infragistics.Win.UltraWinSchedule.MonthViewSingle.DayUIElement)requester;
				DateTime date = DayUIElement.Date;
                
				ResolveDayHeaderAppearance( date, ref appData, ref requestedProps );
			}
			else if ( requester is Infragistics.Win.UltraWinSchedule.WeekView.DayUIElement )
			{
				Infragistics.Win.UltraWinSchedule.WeekView.DayUIElement DayUIElement = (Infragistics.Win.UltraWinSchedule.WeekView.DayUIElement)requester;
				DateTime date = DayUIElement.Date;
                
				ResolveDayHeaderAppearance( date, ref appData, ref requestedProps );
			}
			else if ( requester is Infragistics.Win.UltraWinSchedule.MonthViewSingle.SingleDayAppointmentUIElement )
			{
				Infragistics.Win.UltraWinSchedule.MonthViewSingle.SingleDayAppointmentUIElement appointmentUIElement = 
					(Infragistics.Win.UltraWinSchedule.MonthViewSingle.SingleDayAppointmentUIElement)requester;

				ResolveAppointmentAppearance(appointmentUIElement.Appointment, ref appData, ref requestedProps);
			}
			else if ( requester is Infragistics.Win.UltraWinSchedule.MonthViewSingle.MultiDayAppointmentUIElement )
			{
				Infragistics.Win.UltraWinSchedule.MonthViewSingle.MultiDayAppointmentUIElement appointmentUIElement = 
					(Infragistics.Win.UltraWinSchedule.MonthViewSingle.MultiDayAppointmentUIElement)requester;

				ResolveAppointmentAppearance(appointmentUIElement.Appointment, ref appData, ref requestedProps);
			}
            else if (requester is Appointment)
			{
				Appointment appointment = (Appointment)requester;
                
				ResolveAppointmentAppearance(appointment, ref appData, ref requestedProps);
			}
			else if ( requester is Infragistics.Win.UltraWinSchedule.MonthViewSingle.NoteUIElement)
			{
				Infragistics.Win.UltraWinSchedule.MonthViewSingle.NoteUIElement noteUIElement = 
					(Infragistics.Win.UltraWinSchedule.MonthViewSingle.NoteUIElement)requester;

				ResolveNoteAppearance(noteUIElement.Note, ref appData, ref requestedProps);
			}
			else if (requester is Note)
			{
				Note note = (Note)requester;

				ResolveNoteAppearance(note, ref appData, ref requestedProps);
			}
			else if (requester is Infragistics.Win.UltraWinSchedule.MonthViewSingle.SingleDayHolidayUIElement)
			{
				Infragistics.Win.UltraWinSchedule.MonthViewSingle.SingleDayHolidayUIElement holidayUIElement = 
					(Infragistics.Win.UltraWinSchedule.MonthViewSingle.SingleDayHolidayUIElement)requester;

				ResolveHolidayAppearance(holidayUIElement.Holiday, ref appData, ref requestedProps);
			}
			else if (requester is Infragistics.Win.UltraWinSchedule.MonthViewSingle.MultiDayHolidayUIElement)
			{
				Infragistics.Win.UltraWinSchedule.MonthViewSingle.MultiDayHolidayUIElement holidayUIElement = 
					(Infragistics.Win.UltraWinSchedule.MonthViewSingle.MultiDayHolidayUIElement)requester;

				ResolveHolidayAppearance(holidayUIElement.Holiday, ref appData, ref requestedProps);
			}
			else if (requester is Holiday)
			{
				Holiday holiday = (Holiday)requester;
                
				ResolveHolidayAppearance(holiday, ref appData, ref requestedProps);
			}
			else if ( requester is Infragistics.Win.UltraWinSchedule.MonthViewSingle.DayOfWeekHeaderUIElement )
			{
				Infragistics.Win.UltraWinSchedule.MonthViewSingle.DayOfWeekHeaderUIElement weekHeaderUIElement = 
					(Infragistics.Win.UltraWinSchedule.MonthViewSingle.DayOfWeekHeaderUIElement)requester;

				DayOfWeek dayOfWeek = weekHeaderUIElement.DayOfWeek;
                
				ResolveDayOfWeekHeaderAppearance( ref dayOfWeek, ref appData, ref requestedProps );
			}
			else if (requester is DayOfWeek)
			{
				DayOfWeek dayOfWeek = (DayOfWeek)requester;

				ResolveDayOfWeekHeaderAppearance( ref dayOfWeek, ref appData, ref requestedProps );
			}
			else if (requester is UltraMonthViewSingle)
			{
				// The control itself is measured with its own font and returns early. The extra
				// pixel matches the general path below.
				Graphics gdi = DrawUtility.GetCachedGraphics(this);
				Size textSz = gdi.MeasureString(text, this.Font).ToSize();
				textSz.Width = textSz.Width+1;
				DrawUtility.ReleaseCachedGraphics( gdi );
				return textSz;
			}

			Font font = this.Font;
			Font newFont = null;

			// A font is created only when appearance data carries font settings. It is disposed
			// after measuring, never the control's own Font.
			if (appData.HasFontData)
			{
				newFont = appData.CreateFont(font);
            
				if (newFont != null)
					font = newFont;
			}

			Graphics g2 = DrawUtility.GetCachedGraphics(this);
			Size textSize = g2.MeasureString(text, font).ToSize();
			DrawUtility.ReleaseCachedGraphics( g2 );
			if (newFont != null)
				newFont.Dispose();

			// Add 1 to the width to force it to be the max for the bounding size
			textSize.Width += 1;
		
			return textSize;
		}
		#endregion  //MeasureString

		#region Various Constants/Sizes

		internal int AppointmentPadding
		{
			get
			{
				if (CalendarLook.ViewStyle == ViewStyle.Office2003)
				{
					return interActivityPadding;
				}			
				else
				{
					return appointmentPadding;
				}
			}
		}
		internal int NotePadding
		{
			get
			{
				if (CalendarLook.ViewStyle == ViewStyle.Office2003)
				{
					return interActivityPadding;
				}			
				else
				{
					return notePadding;
				}
			}
		}
		internal int HolidayPadding
		{
			get
			{
				if (CalendarLook.ViewStyle == ViewStyle.Office2003)
				{
					return interActivityPadding;
				}			
				else
				{
					return holidayPadding;
				}
			}
		}

		internal int GetClockImageSizeConst()
		{
			return clockImageSize;
		}

		protected internal virtual int DayNumberHeightPadding
		{
			get { return dayNumberHeightPadding; }
		}
		internal int GetDayNumberBorderPaddingConst()
		{
			return dayNumberBorderPadding;
		}
		internal int GetDefaultPaddingConst()
		{
			return defaultPadding;
		}
		internal int GetInterActivityPaddingConst()
		{
			return interActivityPadding;
		}
		#endregion  //Various Constants/Sizes
        
		#region GetAppointmentRectHeight

		internal int GetAppointmentRectHeight(Appointment appointment)
		{
			// "Wj" gives a string with both a tall capital and a descender, so the measured height
			// covers the font's full line.
			Size appointmentSize = MeasureString("Wj", appointment);  // Something needs to be input for the MeasureString to work, just use this as that default

			// NotePadding is added here, and AppointmentPadding below. Both are 1 under Office2003
			// and 3 otherwise.
			int height = appointmentSize.Height + NotePadding;

			int minReqHeight = height;

			if (TimeDisplayStyle == TimeDisplayStyleEnum.Clock)
			{
				// In Clock mode the row must be at least as tall as the 16-pixel clock image.
				minReqHeight = Math.Max(height, GetClockImageSizeConst());
			}

			// Padding above and below. With a text height of 13 outside Office2003: 13 + 3 = 16,
			// then 16 + 6 = 22.
			return minReqHeight + AppointmentPadding * 2;
		}
		#endregion  //GetAppointmentRectHeight

		#region GetNoteRectHeight

		internal int GetNoteRectHeight(Note note)
		{
			Size noteSize = MeasureString("Wj", note);  // Something needs to be input for the MeasureString to work, just use this as that default
			int height = noteSize.Height + NotePadding;

			int minReqHeight = height;

			if (TimeDisplayStyle == TimeDisplayStyleEnum.Clock)
				minReqHeight = Math.Max(height, GetClockImageSizeConst());

			// A 13-pixel font outside Office2003 gives 13 + 3 + 6 = 22.
			return minReqHeight + NotePadding * 2; // *2 cause we want padding on top and bottom
		}

		#endregion  //GetNoteRectHeight

		#region GetHolidayRectHeight

		internal int GetHolidayRectHeight(Holiday holiday)
		{
			Size holidaySize = MeasureString("Wj", holiday);
			int height = holidaySize.Height + HolidayPadding;

			int minReqHeight = height;

			if (TimeDisplayStyle == TimeDisplayStyleEnum.Clock)
				minReqHeight = Math.Max(height, GetClockImageSizeConst());

			// Same rule as notes, using the holiday padding.
			return minReqHeight + HolidayPadding * 2;
		}
		#endregion  //GetHolidayRectHeight

		#region GetAppointmentReminderSize
		internal Size GetAppointmentReminderSize(Appointment appointment)
		{
			// Create a font with the calendarinfo's and control fonts.
			AppearanceData appData;
			AppearancePropFlags requestedProps;

			appData = new AppearanceData();
			requestedProps = AppearancePropFlags.FontSize | AppearancePropFlags.FontName | AppearancePropFlags.FontBold
				| AppearancePropFlags.FontUnderline | AppearancePropFlags.FontStrikeout
				| AppearancePropFlags.FontItalic;

			this.ResolveAppointmentAppearance(appointment, ref appData, ref requestedProps);

			// Falls back to the control's font size when no size was resolved, which shows as less
			// than 1 point.
			float size = appData.FontData.SizeInPoints;

			if (size < 1)
				size = this.Font.SizeInPoints;

			// Only a single "A" is measured. The result sizes the reminder glyph, not any text.
			Font font = new Font("MS Outlook", size);

			Graphics graphics = DrawUtility.GetCachedGraphics(this);
			Size textSize = graphics.MeasureString("A", font).ToSize();
			DrawUtility.ReleaseCachedGraphics( graphics );
			// The font is created per call, so it is disposed here to release its GDI handle.
			font.Dispose();

			return textSize;
		}
		#endregion //GetAppointmentReminderSize

		#region ShouldApplyDefaultHolidayAppearance

		/// <summary>
		/// For a selected holiday only the selected-holiday appearance is checked, so a holiday's
		/// own appearance does not block the default highlight.
		/// </summary>
		internal bool ShouldApplyDefaultHolidayAppearance(Holiday holiday, AppearancePropFlags propFlag)
		{
			if (holiday.Selected)
			{
				// If the selected holiday appearance has the property set, don't apply the default.
				if (CalendarLook.HasSelectedHolidayAppearance &&
					CalendarLook.SelectedHolidayAppearance.HasPropertyBeenSet(propFlag))
				{
					return false;
				}
				else
				{
					return true;
				}
			}

			// If holiday has appearance with the property set, don't apply the default.
			if (holiday.HasAppearance && holiday.Appearance.HasPropertyBeenSet(propFlag))
			{
				return false;
			}

			// Hasn't been set - apply the default
			return true;
		}
		#endregion

		#region ShouldApplyDefaultAppointmentAppearance

		/// <summary>
		/// Same rule as for holidays. When selected, only the selected-appointment appearance
		/// counts.
		/// </summary>
		internal bool ShouldApplyDefaultAppointmentAppearance(Appointment appointment, AppearancePropFlags propFlag)
		{
			if (appointment.Selected)
			{
				// If the selected appointment appearance has the property set, don't apply the default.
				if (CalendarLook.HasSelectedAppointmentAppearance &&
					CalendarLook.SelectedAppointmentAppearance.HasPropertyBeenSet(propFlag))
				{
					return false;
				}
				else
				{
					return true;
				}
			}

			// If appointment has appearance with the property set, don't apply the default.
			if (appointment.HasAppearance && appointment.Appearance.HasPropertyBeenSet(propFlag))
			{
				return false;
			}

			// Hasn't been set - apply the default
			return true;
		}
		#endregion

		#region ShouldDisplayAppointmentTooltips
		internal bool ShouldDisplayAppointmentTooltips 
		{
			get	
			{
				return ((activityTipStyle & TipStyleActivity.Appointments) != 0);
			}
		}

		#endregion // ShouldDisplayAppointmentTooltips
		#region ShouldDisplayNoteTooltips

		internal bool ShouldDisplayNoteTooltips 
		{
			get	
			{
				return ((activityTipStyle & TipStyleActivity.Notes) != 0);
			}
		}
		#endregion //ShouldDisplayNoteTooltips

		#region Events

		/// <summary>
		/// Occurs before the control is scrolled.
		/// </summary>
		[LocalizedDescription("LD_UltraMonthViewSingleBase_E_BeforeScroll")]
		public event BeforeScrollEventHandler BeforeScroll
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.cwBeforeScroll += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.cwBeforeScroll -= value; }
		}

		/// <summary>
		/// Occurs after the control has been scrolled.
		/// </summary>
		[LocalizedDescription("LD_UltraMonthViewSingleBase_E_AfterScroll")]
		public event AfterScrollEventHandler AfterScroll
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.cwAfterScroll += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.cwAfterScroll -= value; }
		}

		/// <summary>
		/// Occurs before an appointment enters edit mode.
		/// </summary>
		[LocalizedDescription("LD_UltraMonthViewSingleBase_E_BeforeAppointmentEdit")]
		public event BeforeAppointmentEditEventHandler BeforeAppointmentEdit
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.cwBeforeAppointmentEdit += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.cwBeforeAppointmentEdit -= value; }
		}

		/// <summary>
		/// Occurs after an appointment has been edited.
		/// </summary>
		[LocalizedDescription("LD_UltraMonthViewSingleBase_E_AfterAppointmentEdit")]
		public event AfterAppointmentEditEventHandler AfterAppointmentEdit
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.cwAfterAppointmentEdit += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.cwAfterAppointmentEdit -= value; }
		}

		/// <summary>
		/// Occurs before a note enters edit mode.
		/// </summary>
		[LocalizedDescription("LD_UltraMonthViewSingleBase_E_BeforeNoteEdit")]
		public event BeforeNoteEditEventHandler BeforeNoteEdit
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.cwBeforeNoteEdit += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.cwBeforeNoteEdit -= value; }
		}

		/// <summary>
		/// Occurs after a note has been edited.
		/// </summary>
		[LocalizedDescription("LD_UltraMonthViewSingleBase_E_AfterNoteEdit")]
		public event AfterNoteEditEventHandler AfterNoteEdit
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.cwAfterNoteEdit += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.cwAfterNoteEdit -= value; }
		}

		/// <summary>
		/// Occurs when a more activity indicator is clicked.
		/// </summary>
		[LocalizedDescription("LD_UltraMonthViewSingleBase_E_MoreActivityIndicatorClicked")]
		public event MoreActivityIndicatorClickedEventHandler MoreActivityIndicatorClicked
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.cwMoreActivityIndicatorClicked += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.cwMoreActivityIndicatorClicked -= value; }
		}

		/// <summary>
		/// Occurs before the selected activities are deleted.
		/// </summary>
		[LocalizedDescription("LD_UltraMonthViewSingleBase_E_BeforeActivitiesDeleted")]
		public event BeforeActivitiesDeletedEventHandler BeforeActivitiesDeleted
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.cwBeforeActivitiesDeleted += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.cwBeforeActivitiesDeleted -= value; }
		}

		/// <summary>
		/// Occurs after the selected activities have been deleted.
		/// </summary>
		[LocalizedDescription("LD_UltraMonthViewSingleBase_E_AfterActivitiesDeleted")]
		public event AfterActivitiesDeletedEventHandler AfterActivitiesDeleted
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.cwAfterActivitiesDeleted += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.cwAfterActivitiesDeleted -= value; }
		}

		/// <summary>
		/// Raises the BeforeScroll event.
		/// </summary>
		/// <param name="e"></param>
		protected internal virtual void OnBeforeScroll( BeforeScrollEventArgs e )
		{
			if ( null == this.cwBeforeScroll )
				return;

			// Events are skipped while disabled through EventManager. The in-progress count is
			// kept balanced even when a handler throws.
			if ( ! this.EventManager.CanFireEvent( UltraMonthViewSingleEventIds.BeforeScroll ) )
				return;

			this.EventManager.IncrementInProgress( UltraMonthViewSingleEventIds.BeforeScroll );
			try
			{
				this.cwBeforeScroll( this, e );
			}
			finally
			{
				this.EventManager.DecrementInProgress( UltraMonthViewSingleEventIds.BeforeScroll );
			}
		}

		/// <summary>
		/// Raises the AfterScroll event.
		/// </summary>
		/// <param name="e"></param>
		protected internal virtual void OnAfterScroll( AfterScrollEventArgs e )
		{
			if ( null == this.cwAfterScroll )
				return;

			if ( ! this.EventManager.CanFireEvent( UltraMonthViewSingleEventIds.AfterScroll ) )
				return;

			this.EventManager.IncrementInProgress( UltraMonthViewSingleEventIds.AfterScroll );
			try
			{
				this.cwAfterScroll( this, e );
			}
			finally
			{
				this.EventManager.DecrementInProgress( UltraMonthViewSingleEventIds.AfterScroll );
			}
		}

		/// <summary>
		/// Raises the BeforeAppointmentEdit event.
		/// </summary>
		/// <param name="e"></param>
		protected internal virtual void OnBeforeAppointmentEdit( BeforeAppointmentEditEventArgs e )
		{
			if ( null == this.cwBeforeAppointmentEdit )
				return;

			if ( ! this.EventManager.CanFireEvent( UltraMonthViewSingleEventIds.BeforeAppointmentEdit ) )
				return;

			this.EventManager.IncrementInProgress( UltraMonthViewSingleEventIds.BeforeAppointmentEdit );
			try
			{
				this.cwBeforeAppointmentEdit( this, e );
			}
			finally
			{
				this.EventManager.DecrementInProgress( UltraMonthViewSingleEventIds.BeforeAppointmentEdit );
			}
		}

		/// <summary>
		/// Raises the AfterAppointmentEdit event.
		/// </summary>
		/// <param name="e"></param>
		protected internal virtual void OnAfterAppointmentEdit( AfterAppointmentEditEventArgs e )
		{
			if ( null == this.cwAfterAppointmentEdit )
				return;

			if ( ! this.EventManager.CanFireEvent( UltraMonthViewSingleEventIds.AfterAppointmentEdit ) )
				return;

			this.EventManager.IncrementInProgress( UltraMonthViewSingleEventIds.AfterAppointmentEdit );
			try
			{
				this.cwAfterAppointmentEdit( this, e );
			}
			finally
			{
				this.EventManager.DecrementInProgress( UltraMonthViewSingleEventIds.AfterAppointmentEdit );
			}
		}

		/// <summary>
		/// Raises the BeforeNoteEdit event.
		/// </summary>
		/// <param name="e"></param>
		protected internal virtual void OnBeforeNoteEdit( BeforeNoteEditEventArgs e )
		{
			if ( null == this.cwBeforeNoteEdit )
				return;

			if ( ! this.EventManager.CanFireEvent( UltraMonthViewSingleEventIds.BeforeNoteEdit ) )
				return;

			this.EventManager.IncrementInProgress( UltraMonthViewSingleEventIds.BeforeNoteEdit );
			try
			{
				this.cwBeforeNoteEdit( this, e );
			}
			finally
			{
				this.EventManager.DecrementInProgress( UltraMonthViewSingleEventIds.BeforeNoteEdit );
			}
		}

		/// <summary>
		/// Raises the AfterNoteEdit event.
		/// </summary>
		/// <param name="e"></param>
		protected internal virtual void OnAfterNoteEdit( AfterNoteEditEventArgs e )
		{
			if ( null == this.cwAfterNoteEdit )
				return;

			if ( ! this.EventManager.CanFireEvent( UltraMonthViewSingleEventIds.AfterNoteEdit ) )
				return;

			this.EventManager.IncrementInProgress( UltraMonthViewSingleEventIds.AfterNoteEdit );
			try
			{
				this.cwAfterNoteEdit( this, e );
			}
			finally
			{
				this.EventManager.DecrementInProgress( UltraMonthViewSingleEventIds.AfterNoteEdit );
			}
		}

		/// <summary>
		/// Raises the MoreActivityIndicatorClicked event.
		/// </summary>
		/// <param name="e"></param>
		protected internal virtual void OnMoreActivityIndicatorClicked( MoreActivityIndicatorClickedEventArgs e )
		{
			if ( null == this.cwMoreActivityIndicatorClicked )
				return;

			if ( ! this.EventManager.CanFireEvent( UltraMonthViewSingleEventIds.MoreActivityIndicatorClicked ) )
				return;

			this.EventManager.IncrementInProgress( UltraMonthViewSingleEventIds.MoreActivityIndicatorClicked );
			try
			{
				this.cwMoreActivityIndicatorClicked( this, e );
			}
			finally
			{
				this.EventManager.DecrementInProgress( UltraMonthViewSingleEventIds.MoreActivityIndicatorClicked );
			}
		}

		/// <summary>
		/// Raises the BeforeActivitiesDeleted event.
		/// </summary>
		/// <param name="e"></param>
		protected internal virtual void OnBeforeActivitiesDeleted( BeforeActivitiesDeletedEventArgs e )
		{
			if ( null == this.cwBeforeActivitiesDeleted )
				return;

			if ( ! this.EventManager.CanFireEvent( UltraMonthViewSingleEventIds.BeforeActivitiesDeleted ) )
				return;

			this.EventManager.IncrementInProgress( UltraMonthViewSingleEventIds.BeforeActivitiesDeleted );
			try
			{
				this.cwBeforeActivitiesDeleted( this, e );
			}
			finally
			{
				this.EventManager.DecrementInProgress( UltraMonthViewSingleEventIds.BeforeActivitiesDeleted );
			}
		}

		/// <summary>
		/// Raises the AfterActivitiesDeleted event.
		/// </summary>
		/// <param name="e"></param>
		protected internal virtual void OnAfterActivitiesDeleted( EventArgs e )
		{
			if ( null == this.cwAfterActivitiesDeleted )
				return;

			if ( ! this.EventManager.CanFireEvent( UltraMonthViewSingleEventIds.AfterActivitiesDeleted ) )
				return;

			this.EventManager.IncrementInProgress( UltraMonthViewSingleEventIds.AfterActivitiesDeleted );
			try
			{
				this.cwAfterActivitiesDeleted( this, e );
			}
			finally
			{
				this.EventManager.DecrementInProgress( UltraMonthViewSingleEventIds.AfterActivitiesDeleted );
			}
		}

		#endregion // Events

		#region Selection Helpers

		/// <summary>
		/// Moves all selected, unlocked appointments and notes by the specified number of days.
		/// </summary>
		/// <param name="numDays">Number of days to move the activities.</param>
		protected void ModifyStartAndEndDatesForSelectionDrag( int numDays )
		{
			// Moves whole days only. Locked items stay where they are.
			TimeSpan offset = new TimeSpan( numDays, 0, 0, 0, 0 );

			foreach ( Appointment appointment in CalendarInfo.Appointments )
			{
				if ( appointment.Selected && ! appointment.Locked )
					appointment.OffsetStartTime( offset );
			}

			foreach ( Note note in CalendarInfo.Notes )
			{
				if ( note.Selected && ! note.Locked )
					note.OffsetDate( offset );
			}
		}

		/// <summary>
		/// Clears the selected appointments, holidays and notes.
		/// </summary>
		protected void ClearAllSelectedActivityCollections()
		{
			if ( CalendarInfo.SelectedAppointments.Count > 0 )
				CalendarInfo.SelectedAppointments.Clear();

			if ( CalendarInfo.SelectedHolidays.Count > 0 )
				CalendarInfo.SelectedHolidays.Clear();

			if ( CalendarInfo.SelectedNotes.Count > 0 )
				CalendarInfo.SelectedNotes.Clear();
		}

		/// <summary>
		/// Synchronizes the selected days with the internal selection.
		/// </summary>
		/// <param name="item"></param>
		protected void UpdateActualSelection( ISelectableItem item )
		{
			if ( item is Day )
			{
				foreach ( DateRange dateRange in CalendarInfo.SelectedDateRanges )
				{
					if ( null != dateRange.Days )
					{
						foreach ( Day day in dateRange.Days )
						{
							if ( ! DoesDayExistInInternalSelection( day ) )
								CalendarInfo.SelectedDateRanges.Remove( day );
						}
					}
				}

				Day selectedDay = null;
				for ( int i = 0; i < internalSelection.Count; i++ )
				{
					if ( internalSelection[i] is Day )
						selectedDay = (Day)internalSelection[i];

					if ( ! CalendarInfo.SelectedDateRanges.Exists( selectedDay.Date ) )
						CalendarInfo.SelectedDateRanges.Add( selectedDay );
				}
			}
		}

		/// <summary>
		/// Returns true if the day is part of the internal selection.
		/// </summary>
		/// <param name="day"></param>
		protected bool DoesDayExistInInternalSelection( Day day )
		{
			Day selectedDay = null;
			for ( int i = 0; i < internalSelection.Count; i++ )
			{
				if ( internalSelection[i] is Day )
					selectedDay = (Day)internalSelection[i];

				if ( RemoveTime( selectedDay.Date ) == RemoveTime( day.Date ) )
					return true;
			}

			return false;
		}

		/// <summary>
		/// Returns true if the item can be selected together with the pivot item.
		/// </summary>
		/// <param name="item"></param>
		protected bool IsSameSelectableTypeAsPivotItem( ISelectableItem item )
		{
			// A Week pivot can extend over days and weeks. A Day pivot takes only days. Any
			// activity pivot takes only activities.
			if ( pivotItem is Week )
			{
				if ( item is Day || item is Week )
					return true;

				return false;
			}

			if ( pivotItem is Day )
			{
				if ( item is Day )
					return true;
			}
			else if ( ! ( item is Day ) )
				return true;

			return false;
		}

		/// <summary>
		/// Selects the appointments between the pivot item and the specified appointment.
		/// </summary>
		/// <param name="endAppointment"></param>
		protected void SelectAppointmentsInRange( Appointment endAppointment )
		{
			SelectAppointmentsInRange( endAppointment, false );
		}

		/// <summary>
		/// Selects or unselects the appointments between the pivot item and the specified appointment.
		/// </summary>
		/// <param name="endAppointment"></param>
		/// <param name="unselect"></param>
		protected void SelectAppointmentsInRange( Appointment endAppointment, bool unselect )
		{
			// Forward: walk the collection and select from the pivot on while the date falls in
			// range, stopping past the end date. Backward: walk in reverse from the pivot to the
			// end item.
			bool backward = false;
			Appointment pivotAppointment = pivotItem as Appointment;
			if ( null == pivotAppointment )
				return;

			DateTime startDate = RemoveTime( pivotAppointment.StartDateTime );
			DateTime endDate = RemoveTime( endAppointment.StartDateTime );

			if ( startDate > endDate )
				backward = true;

			if ( ! backward )
			{
				bool pivotFound = false;
				foreach ( Appointment appointment in CalendarInfo.Appointments )
				{
					if ( appointment == pivotAppointment )
						pivotFound = true;

					if ( pivotFound && RemoveTime( appointment.StartDateTime ) >= startDate && RemoveTime( appointment.StartDateTime ) <= endDate )
						appointment.Selected = ! unselect;

					if ( RemoveTime( appointment.StartDateTime ) > endDate )
						return;
				}
				return;
			}

			bool pivotPassed = false;
			for ( int i = CalendarInfo.Appointments.Count - 1; i >= 0; i-- )
			{
				Appointment appointment = CalendarInfo.Appointments[i];

				if ( appointment == pivotAppointment )
					pivotPassed = true;

				if ( pivotPassed )
					appointment.Selected = ! unselect;

				if ( appointment == endAppointment )
					return;
			}
		}

		/// <summary>
		/// Selects the holidays between the pivot item and the specified holiday.
		/// </summary>
		/// <param name="endHoliday"></param>
		protected void SelectHolidaysInRange( Holiday endHoliday )
		{
			SelectHolidaysInRange( endHoliday, false );
		}

		/// <summary>
		/// Selects or unselects the holidays between the pivot item and the specified holiday.
		/// </summary>
		/// <param name="endHoliday"></param>
		/// <param name="unselect"></param>
		protected void SelectHolidaysInRange( Holiday endHoliday, bool unselect )
		{
			bool backward = false;
			Holiday pivotHoliday = pivotItem as Holiday;
			if ( null == pivotHoliday )
				return;

			DateTime startDate = RemoveTime( pivotHoliday.StartDate );
			DateTime endDate = RemoveTime( endHoliday.StartDate );

			if ( startDate > endDate )
				backward = true;

			if ( ! backward )
			{
				bool pivotFound = false;
				foreach ( Holiday holiday in CalendarInfo.Holidays )
				{
					if ( holiday == pivotHoliday )
						pivotFound = true;

					if ( pivotFound && RemoveTime( holiday.StartDate ) >= startDate && RemoveTime( holiday.StartDate ) <= endDate )
						holiday.Selected = ! unselect;

					if ( RemoveTime( holiday.StartDate ) > endDate )
						return;
				}
				return;
			}

			bool pivotPassed = false;
			for ( int i = CalendarInfo.Holidays.Count - 1; i >= 0; i-- )
			{
				Holiday holiday = CalendarInfo.Holidays[i];

				if ( holiday == pivotHoliday )
					pivotPassed = true;

				if ( pivotPassed )
					holiday.Selected = ! unselect;

				if ( holiday == endHoliday )
					return;
			}
		}

		/// <summary>
		/// Selects the notes between the pivot item and the specified note.
		/// </summary>
		/// <param name="endNote"></param>
		protected void SelectNotesInRange( Note endNote )
		{
			SelectNotesInRange( endNote, false );
		}

		/// <summary>
		/// Selects or unselects the notes between the pivot item and the specified note.
		/// </summary>
		/// <param name="endNote"></param>
		/// <param name="unselect"></param>
		protected void SelectNotesInRange( Note endNote, bool unselect )
		{
			bool backward = false;
			Note pivotNote = pivotItem as Note;
			if ( null == pivotNote )
				return;

			DateTime startDate = RemoveTime( pivotNote.Date );
			DateTime endDate = RemoveTime( endNote.Date );

			if ( startDate > endDate )
				backward = true;

			if ( ! backward )
			{
				bool pivotFound = false;
				foreach ( Note note in CalendarInfo.Notes )
				{
					if ( note == pivotNote )
						pivotFound = true;

					if ( pivotFound && RemoveTime( note.Date ) >= startDate && RemoveTime( note.Date ) <= endDate )
						note.Selected = ! unselect;

					if ( RemoveTime( note.Date ) > endDate )
						return;
				}
				return;
			}

			bool pivotPassed = false;
			for ( int i = CalendarInfo.Notes.Count - 1; i >= 0; i-- )
			{
				Note note = CalendarInfo.Notes[i];

				if ( note == pivotNote )
					pivotPassed = true;

				if ( pivotPassed )
					note.Selected = ! unselect;

				if ( note == endNote )
					return;
			}
		}

		/// <param name="holiday"></param>
		protected virtual UIElement GetUIElementFromHoliday( Holiday holiday )
		{
			return null;
		}

		/// <param name="appointment"></param>
		protected virtual UIElement GetUIElementFromAppointment( Appointment appointment )
		{
			return null;
		}

		/// <param name="note"></param>
		protected virtual UIElement GetUIElementFromNote( Note note )
		{
			return null;
		}

		/// <summary>
		/// Creates the selection strategy for days based on the SelectTypeDay of the calendar info.
		/// </summary>
		protected void ResetSelectionStrategyDay()
		{
			// The AutoDrag day types use the same strategies as their plain types. Activities get
			// distinct AutoDrag strategies below.
			if ( CalendarInfo.SelectTypeDay == SelectType.Extended || CalendarInfo.SelectTypeDay == SelectType.ExtendedAutoDrag )
			{
				selectionStrategyDay = new SelectionStrategyExtended( SelectionManager );
				return;
			}

			if ( CalendarInfo.SelectTypeDay == SelectType.Single || CalendarInfo.SelectTypeDay == SelectType.SingleAutoDrag )
			{
				selectionStrategyDay = new SelectionStrategySingle( SelectionManager );
				return;
			}

			selectionStrategyDay = new SelectionStrategyNone( SelectionManager );
		}

		/// <summary>
		/// Creates the selection strategy for activities based on the SelectTypeActivity of the calendar info.
		/// </summary>
		protected void ResetSelectionStrategyActivity()
		{
			if ( CalendarInfo.SelectTypeActivity == SelectType.Extended )
			{
				selectionStrategyActivity = new SelectionStrategyExtended( SelectionManager );
				return;
			}

			if ( CalendarInfo.SelectTypeActivity == SelectType.Single )
			{
				selectionStrategyActivity = new SelectionStrategySingle( SelectionManager );
				return;
			}

			if ( CalendarInfo.SelectTypeActivity == SelectType.ExtendedAutoDrag )
			{
				selectionStrategyActivity = new SelectionStrategyExtendedAutoDrag( SelectionManager );
				return;
			}

			if ( CalendarInfo.SelectTypeActivity == SelectType.SingleAutoDrag )
			{
				selectionStrategyActivity = new SelectionStrategySingleAutoDrag( SelectionManager );
				return;
			}

			selectionStrategyActivity = new SelectionStrategyNone( SelectionManager );
		}

		#endregion // Selection Helpers

		#region Properties ( Methods that access shared variables )

		#region AppointmentEditor

		/// <summary>
		/// Returns or sets an EmbeddableEditor that will be used for editing Appointment While in Edit Mode.
		/// </summary>		
		[
		DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ),
		Browsable( false )
		]
        public EmbeddableEditorBase AppointmentEditor
        {
            get
            {
                return this.appointmentEditor;
            }
            set
            {
                if (value != appointmentEditor)
                {
					appointmentEditor = value;

					NotifyPropChange(PropertyIds.AppointmentEditor);
                }
            }
        }

		/// <summary>
		/// Resets the AppointmentEditor to its default value which is a null reference (Nothing in Visual Basic) or null reference (nullptr in Managed Extensions for C++).
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetAppointmentEditor( )
		{
			this.AppointmentEditor = null;
		}

		/// <summary>
		/// Returns true if AppointmentEditor needs to be serialized.
		/// </summary>
		/// <returns>True if AppointmentEditor needs to be serialized.</returns>
		public bool ShouldSerializeAppointmentEditor( )
		{
			return null != this.appointmentEditor;
		}

		/// <summary>
		/// Returns or sets the control that contains the embeddable editor to be used for editing the activity being edited.
		/// </summary>
		/// <remarks>
		/// <para class="body">
		/// If set to non-null, AppointmentEditorControl overrides any editor that has been assigned to the AppointmentEditor property.</para>
		/// </remarks>
		[
		LocalizedCategory("LC_Behavior"),
		LocalizedDescription("LDR_P_AppointmentEditorControl"),
		TypeConverter( typeof( EmbeddableEditorBase.EmbeddableEditorControlConverter ) ),
		]
		public Control AppointmentEditorControl
		{
			get
			{
				// Get the actual control on-demand without actually refering to the actual control
				// proeprty in order to break circular reference and avoid memory leaks.
				//
				if ( null == this.appointmentEditorControl && null != appointmentEditorControlName &&
					!IsInitializing && !Disposing && !IsDisposed )
				{
					try
					{
						// The assert is needed to search the form's controls by name under partial
						// trust. If it fails, the name is kept and the search runs again on the
						// next get.
						UIPermission permission = new UIPermission( UIPermissionWindow.AllWindows );

						permission.Assert( );

						Control c = Utilities.FindContainedControlByName( 
							this.FindForm( ), appointmentEditorControlName );

						// Make sure the control implements IProvidesEmbeddableEditor because
						// we'll need to get at the embeddable editor.
						//
						if ( c is IProvidesEmbeddableEditor )
							this.appointmentEditorControl = c;

						// The name is cleared even when no matching control is found, so the
						// search runs only once.
						this.appointmentEditorControlName = null;
					}
					catch ( System.Security.SecurityException )
					{
						// Not running with sufficient permissions
					}
				}

				return this.appointmentEditorControl;
			}
			set
			{
				if ( value != this.appointmentEditorControl )
				{
					// Only controls that expose an embeddable editor are accepted.
					if ( null != value && ! ( value is IProvidesEmbeddableEditor ) )
						throw new ArgumentException( SR.GetString( "LER_Exception_EditorControl", value.Name ) );

					this.appointmentEditorControl = value;
					this.appointmentEditorControlName = null;
					this.NotifyPropChange( PropertyIds.AppointmentEditorControl );
				}
			}
		}

		/// <summary>
		/// Resets the AppointmentEditorControl to its default value which is a null reference (Nothing in Visual Basic) or null reference (nullptr in Managed Extensions for C++).
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetAppointmentEditorControl( )
		{
			this.AppointmentEditorControl = null;
		}

		/// <summary>
		/// Returns true if AppointmentEditorControl needs to be serialized.
		/// </summary>
		/// <returns>True if AppointmentEditorControl needs to be serialized.</returns>
		public bool ShouldSerializeAppointmentEditorControl( )
		{
			return null != this.appointmentEditorControl;
		}
		#endregion // AppointmentEditor

		#region NoteEditor

		/// <summary>
		/// Returns or sets an EmbeddableEditor that will be used for editing Note While in Edit Mode.
		/// </summary>		
		[
		DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ),
		Browsable( false )
		]
        public EmbeddableEditorBase NoteEditor
        {
            get
            {
                return this.noteEditor;
            }
            set
            {
                if (value != noteEditor)
                {
					noteEditor = value;

					NotifyPropChange(PropertyIds.NoteEditor);
                }
            }
        }

		/// <summary>
		/// Resets the NoteEditor to its default value which is a null reference (Nothing in Visual Basic) or null reference (nullptr in Managed Extensions for C++).
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetNoteEditor( )
		{
			this.NoteEditor = null;
		}

		/// <summary>
		/// Returns true if NoteEditor needs to be serialized.
		/// </summary>
		/// <returns>True if NoteEditor needs to be serialized.</returns>
		public bool ShouldSerializeNoteEditor( )
		{
			return null != this.noteEditor;
		}

		/// <summary>
		/// Returns or sets the control that contains the embeddable editor to be used for editing the note activity being edited.
		/// </summary>
		/// <remarks>
		/// <para class="body">
		/// If set to non-null, NoteEditorControl overrides any editor that has been assigned to the NoteEditor property.</para>
		/// </remarks>
		[
		LocalizedCategory("LC_Behavior"),
		LocalizedDescription("LDR_P_NoteEditorControl"),
		TypeConverter( typeof( EmbeddableEditorBase.EmbeddableEditorControlConverter ) ),
		]
		public Control NoteEditorControl
		{
			get
			{
				// Get the actual control on-demand without actually refering to the actual control
				// proeprty in order to break circular reference and avoid memory leaks.
				//
				if ( null == this.noteEditorControl && null != noteEditorControlName &&
					!IsInitializing && !Disposing && !IsDisposed )
				{
					try
					{
						UIPermission permission = new UIPermission( UIPermissionWindow.AllWindows );

						permission.Assert( );

						Control c = Utilities.FindContainedControlByName( 
							this.FindForm( ), noteEditorControlName );

						// Make sure the control implements IProvidesEmbeddableEditor because
						// we'll need to get at the embeddable editor.
						//
						if ( c is IProvidesEmbeddableEditor )
							this.noteEditorControl = c;

						this.noteEditorControlName = null;
					}
					catch ( System.Security.SecurityException )
					{
						// Not running with sufficient permissions
					}
				}

				return this.noteEditorControl;
			}
			set
			{
				if ( value != this.noteEditorControl )
				{
					if ( null != value && ! ( value is IProvidesEmbeddableEditor ) )
						throw new ArgumentException( SR.GetString( "LER_Exception_EditorControl", value.Name ) );

					this.noteEditorControl = value;
					this.noteEditorControlName = null;
					this.NotifyPropChange( PropertyIds.NoteEditorControl );
				}
			}
		}
		/// <summary>
		/// Resets the NoteEditorControl to its default value which is a null reference (Nothing in Visual Basic) or null reference (nullptr in Managed Extensions for C++).
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetNoteEditorControl( )
		{
			this.NoteEditorControl = null;
		}

		/// <summary>
		/// Returns true if NoteEditorControl needs to be serialized.
		/// </summary>
		/// <returns>True if NoteEditorControl needs to be serialized.</returns>
		public bool ShouldSerializeNoteEditorControl( )
		{
			return null != this.noteEditorControl;
		}
		#endregion // NoteEditor

		#region IsInEditMode

		/// <summary>
		/// Returns true if an appointment, note or holiday is being edited.
		/// </summary>
		[Browsable( false ), 
		 DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool IsInEditMode 
		{ 
			get 
			{
				return this.EditorInfoProvider.IsInEditMode;
			}
		}

		#endregion // IsInEditMode

        #region IsAppointmentInEditMode

		/// <summary>
		/// Returns true if an appointment is being edited.
		/// </summary>
		[Browsable( false ), 
		 DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool IsAppointmentInEditMode 
		{ 
			get 
			{
				// Relies on editModeActivity being set whenever the provider reports edit mode.
				return this.IsInEditMode 
					&& this.editModeActivity.ActivityType == ActivityTypeEnum.Appointment;
			}
		}

		#endregion // IsAppointmentInEditMode

		#region IsNoteInEditMode

		/// <summary>
		/// Returns true if a note is being edited.
		/// </summary>
		[Browsable( false ), 
		 DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool IsNoteInEditMode 
		{ 
			get 
			{
				return this.IsInEditMode
					 && this.editModeActivity.ActivityType == ActivityTypeEnum.Note;
			}
		}

		#endregion // IsNoteInEditMode

        #region Hiding Visual Studio propeties

		#region BackColor [BrowsableAttribute override]

		/// <summary>
		/// Overriden. The background color of the control.
		/// </summary>
		[ Browsable( false ), 
          EditorBrowsable( EditorBrowsableState.Never )  ]
		public override Color BackColor 
		{
			get
			{ 
				return base.BackColor;
			}
			set
			{
				base.BackColor = value;
			}
		}

		#endregion  //BackColor [BrowsableAttribute override]

		#region BackgroundImage [BrowsableAttribute override]

		/// <summary>
		/// Overriden. Sets the background image for the control
		/// </summary>
		[ Browsable( false ), 
          EditorBrowsable( EditorBrowsableState.Never )  ]
		public override Image BackgroundImage 
		{
			get
			{ 
				return base.BackgroundImage; 
			}
			set
			{
				base.BackgroundImage = value;
			}
		}

		#endregion  //BackgroundImage [BrowsableAttribute override]

		#region Font [BrowsableAttribute override]

		/// <summary>
		/// Overriden. Returns the font used for the control by default.
		/// </summary>
		[ Browsable( false ), 
          EditorBrowsable( EditorBrowsableState.Never )  ]
		public override System.Drawing.Font Font 
		{
			get
			{ 
				return base.Font; 
			}
			set
			{
				base.Font = value;
			}
		}

		#endregion  //Font [BrowsableAttribute override]

		#region ForeColor [BrowsableAttribute override]

		/// <summary>
		/// Overriden. The fore color of the control.
		/// </summary>
		[ Browsable( false ), 
          EditorBrowsable( EditorBrowsableState.Never )  ]
		public override System.Drawing.Color ForeColor 
		{
			get
			{ 
				return base.ForeColor; 
			}
			set
			{
				base.ForeColor = value;
			}
		}

		#endregion  //ForeColor [BrowsableAttribute override]

        #region Cursor [BrowsableAttribute override]

		/// <summary>
		/// Hidden Cursor proeprty.
		/// </summary>
		[Browsable( false ),
         EditorBrowsable( EditorBrowsableState.Never )  ]
		public override Cursor Cursor 
		{
			get 
			{
				return base.Cursor;
			}
			set 
			{
				base.Cursor = value;
			}
		}
		#endregion // Cursor [BrowsableAttribute override]

		#endregion  //Hiding Visual Studio propeties

		#endregion  //Properties ( Methods that access shared variables )

		#region ISelectionManager methods

		bool ISelectionManager.IsItemSelectableWithCurrentSelection(ISelectableItem item)
		{
			// Handle Selection of Days...
			//
			if (  pivotItem is Week )
			{
				if ( item is Week || item is Day )
					return true;

				return false;
			}
			else
			{
				if (pivotItem is Day)
					if (!(item is Day))
						return false;

				if (!(pivotItem is Day))
					if (item is Day)
						return false;
			}

			return true;
		}

		bool ISelectionManager.OnDragStart(ISelectableItem item, Point mousePosition)
		{
			// Any item other than a day or week starts an activity drag.
			if ( ! (item is Day) && ! ( item is Week ) )
				isDraggingActivity = true;

			// If nothing here can be dragged, then return true so we don't Select or De-select
			// anything.
			//
			if (! ShouldDragCursorBeShown())
			{
				Cursor.Current = Cursors.No;
				draggingLockedActivities = true;
				return true;
			}

			draggingLockedActivities = false;
			Cursor.Current = GetDragCursor();

			// Take a copy of the item being dragged to show a copy while dragging 
			// activities without any selection.
			//
			if ( 1 == this.GetSelectedActivityCount( ) )
			{
				Appointment appointment = item as Appointment;
				Note note = item as Note;

				if ( null != appointment )
					activityDragInfo.ItemCopy = appointment.Clone( );
				else if ( null != note )
					activityDragInfo.ItemCopy = note.Clone( );
			}
			else
			{
				activityDragInfo.ItemCopy = null;
			}

			Day d = this.GetDayFromPoint( mousePosition.X, mousePosition.Y );

			if ( null == d )
				return true;

			activityDragInfo.StartDragDate = d.Date;
			activityDragInfo.LastDragDate = d.Date;

			return true;
		}

		void ISelectionManager.EnterSnakingMode(ISelectableItem item)
		{
			return;
		}

		void ISelectionManager.OnDragMove(ref MouseMessageInfo msginfo)
		{
			if ( draggingLockedActivities )
				return;

			// Just do a hittest and decide on the cursor to use
			//
			Day day = this.GetDayFromPoint( msginfo.X, msginfo.Y );
			if ( null == day )
			{
				Cursor.Current = Cursors.No;
				return;
			}
			Cursor.Current = GetDragCursor();

			// Moves happen only when the mouse enters a different day. The whole selection shifts
			// by the difference in days.
			if ( RemoveTime( day.Date ) == RemoveTime( activityDragInfo.LastDragDate ) )
				return;

			// Calling the following method will take care of updating all the selected
			// activities.
			//
			TimeSpan difference = day.Date.Subtract( RemoveTime( activityDragInfo.LastDragDate ) );
			int dayDelta = difference.Days;
			if ( 0 == dayDelta )
				return;

			this.ModifyStartAndEndDatesForSelectionDrag( dayDelta );

			// LastDragDate tracks the total offset applied so far, so a cancel can move everything
			// back.
			activityDragInfo.LastDragDate = day.Date;

			// Dirty the elements so the activities are updated during the drag.
			//
			ControlUIElement.DirtyChildElements( true );
		}

		void ISelectionManager.OnDragEnd(bool cancelled)
		{
			isDraggingActivity = false;

			draggingLockedActivities = false;
			Cursor.Current = Cursors.Default;
			// Makes the next OnMouseUp skip the in-place edit.
			justCompletedDrag = true;

			// user cancelling drag
			if (cancelled) 
			{
				TimeSpan ts = this.RemoveTime( activityDragInfo.StartDragDate ).Subtract( 
					this.RemoveTime( activityDragInfo.LastDragDate ) );
				int dayDelta = ts.Days;
				this.ModifyStartAndEndDatesForSelectionDrag( dayDelta );
				this.ControlUIElement.DirtyChildElements( true );
				activityDragInfo.Reset( );
				return;
			}

			activityDragInfo.Reset( );
		}

		System.Windows.Forms.Control ISelectionManager.GetControl()
		{
			return this;
		}

		ISelectionStrategy ISelectionManager.GetSelectionStrategy(ISelectableItem item)
		{
			// A filter, when set, replaces both built-in strategies.
			if ( null != this.SelectionStrategyFilter )
				return this.SelectionStrategyFilter.GetSelectionStrategy( item );

			if ( item is Day || item is Week )
				return this.selectionStrategyDay;
			else 
				return this.selectionStrategyActivity;
		}

#region  SelectionStrategyFilter Property

		/// <summary>
		/// A SelectionStrategyFilter object that needs to be hooking to temporarily
		/// return alternative selection strategy(s) for the elements in UltraMonthViewSingle.
		/// If left null, then the built-in selection strategy will be used.
		/// </summary>
		[
		Browsable( false ),
		LocalizedDescription("LD_UltraMonthViewSingleBase_P_SelectionStrategyFilter"),
		DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )
		]
		public ISelectionStrategyFilter SelectionStrategyFilter
		{
			get
			{
				return this.selectionStrategyFilter;
			}
			set
			{
				if ( value != this.selectionStrategyFilter ) 
				{
					this.selectionStrategyFilter = value;
				}
			}
		}

#endregion // SelectionStrategyFilter Property

		bool ISelectionManager.SelectItem(ISelectableItem item, bool clearExistingSelection)
		{
			if (item is Week)
			{
				Week week = item as Week;

				bool selectionOperationApplied = false;
				
				return CalendarInfo.SelectedDateRanges.ApplySelectionChange( 
					this.initialSelection, 
					week.FirstDate, week.LastDate, 
					true, clearExistingSelection, ref selectionOperationApplied );
			}

			if (!IsSameSelectableTypeAsPivotItem(item))
			{
				internalSelection.Clear();

				if (!(pivotItem is Day))
					ClearAllSelectedActivityCollections();
			}

			if (item is Day)
			{
				Day day = item as Day;

				// If we want to select it, and it's already the only one selected, just break
				if (day.Selected && CalendarInfo.SelectedDateRanges.Count == 1 
					&& CalendarInfo.SelectedDateRanges[0].Days.Count == 1)
					return false;

				if (clearExistingSelection)
				{
					internalSelection.Clear();
					CalendarInfo.SelectedDateRanges.Clear();
					ClearAllSelectedActivityCollections();
				}

				if (day != null)
				{
					bool selectionOperationApplied = false;

                    DateTime date = day.Date;

					return CalendarInfo.SelectedDateRanges.ApplySelectionChange( 
						this.initialSelection, 
						date, date, 
						true, clearExistingSelection, ref selectionOperationApplied );
				}
			}

			else
			{
				// We don't want to get an infinite loop on trying to reselect the thing we're selecting
				if (item == pivotItem && item.IsSelected)
					return false;

				if (item is Appointment)
				{
					Appointment appointment = item as Appointment;

					if (clearExistingSelection)
					{
						// If we want to select it, and it's already the only one selected, just break
						if (GetSelectedActivityCount() == 1 && appointment.Selected)
							return false;

						internalSelection.Clear();
						ClearAllSelectedActivityCollections();
						CalendarInfo.SelectedDateRanges.Clear();
					}
						
					if (appointment != null)
					{
						appointment.Selected = true;

						// Selecting an activity also selects the day it starts on, creating that
						// Day if needed.
						Day day = CalendarInfo.GetDay(appointment.StartDateTime, true);
						day.Selected = true;
						return false;
					}
				}
	
				else if (item is Holiday)
				{
					if (clearExistingSelection)
					{
						internalSelection.Clear();
						ClearAllSelectedActivityCollections();
						CalendarInfo.SelectedDateRanges.Clear();
					}
						
					Holiday holiday = item as Holiday;
					
					if (holiday != null)
					{
						holiday.Selected = true;

						Day day = CalendarInfo.GetDay(holiday.StartDate, true);
						day.Selected = true;

						return false;
					}
				}

				else if (item is Note)
				{
					if (clearExistingSelection)
					{
						internalSelection.Clear();
						ClearAllSelectedActivityCollections();
						CalendarInfo.SelectedDateRanges.Clear();
					}
						
					Note note = item as Note;
					
					if (note != null)
					{
						note.Selected = true;

						Day day = CalendarInfo.GetDay(note.Date, true);
						day.Selected = true;

						return false;
					}
				}
			}

			return true;
		}

		void ISelectionManager.TranslateItem(ref ISelectableItem item)
		{
			// Nothing to do
		}

		bool ISelectionManager.UnselectItem(ISelectableItem item, bool clearExistingSelection)
		{
			// Handle case where we dragged from a row and end up back at the begining again
			if (item is Week)
			{
                Week week = item as Week;

                bool selectionOperationApplied = false;

                return CalendarInfo.SelectedDateRanges.ApplySelectionChange(
                    this.initialSelection,
                    week.FirstDate, week.LastDate,
                    false, clearExistingSelection, ref selectionOperationApplied);
			}
		
			// Handle case where we drag-select days and end up back at the first day...
			if (item is Day)
			{
				if (clearExistingSelection)
				{
					internalSelection.Clear();
					CalendarInfo.SelectedDateRanges.Clear();
				}

				Day day = item as Day;

				if (day != null)
				{
					bool selectionOperationApplied = false;
                    DateTime date = day.Date;

					return CalendarInfo.SelectedDateRanges.ApplySelectionChange( 
						this.initialSelection, 
						date, date, 
						false, clearExistingSelection, ref selectionOperationApplied );
				}				
			}

			else
			{
				if (item is Appointment)
				{
					if (clearExistingSelection)
					{
						internalSelection.Clear();
						ClearAllSelectedActivityCollections();
					}

					Appointment appointment = item as Appointment;
					
					if (appointment != null)
					{
						appointment.Selected = false;
						DeselectDayIfNoSelectedActivities(appointment.Day);
						return false;
					}
				}

				else if (item is Holiday)
				{
					if (clearExistingSelection)
					{
						internalSelection.Clear();
						ClearAllSelectedActivityCollections();
					}

					Holiday holiday = item as Holiday;

					if (holiday != null)
					{
						holiday.Selected = false;
						DeselectDayIfNoSelectedActivities(holiday.Day);
						return false;
					}
				}

				else if (item is Note)
				{
					if (clearExistingSelection)
					{
						internalSelection.Clear();
						ClearAllSelectedActivityCollections();
					}

					Note note = item as Note;
					
					if (note != null)
					{
						note.Selected = false;
						DeselectDayIfNoSelectedActivities(note.Day);
						return false;
					}
				}
			}

			return true;
		}

		bool ISelectionManager.ActivateItem(ISelectableItem item)
		{
			// Focus the control to force a "leave" on edited activities.
			if ( null != item && !this.Focused )
			{
				try
				{
					UIPermission permission = null;
					if ( Infragistics.Shared.DisposableObject.HasSamePublicKey( this.GetType( ) ) )
					{
						permission = new UIPermission( UIPermissionWindow.AllWindows );
						permission.Assert( );
					}

					this.Focus( );

					if ( null != permission )
						System.Security.CodeAccessPermission.RevertAssert();
				}
				catch
				{
				}
			}

			if ( item is Day )
			{
				Day day = item as Day;
				day.Activated = true;

				return false;
			}
			return false;
		}
        
		void ISelectionManager.SetPivotItem(ISelectableItem item, bool isRangeSelect)
		{
			// don't allow items to become the pivotitem while doing multiple selection
			// since that's when we end up jumping around in our selection. We need to
			// keep the pivot item constant while this is happening so we get the 
			// expected results
			//
			if (isRangeSelect)
				return;

			pivotItem = item as ISelectableItem;
		}

		ISelectableItem ISelectionManager.GetPivotItem(ISelectableItem item)
		{
			return pivotItem;
		}

		bool ISelectionManager.IsMaxSelectedItemsExceeded(ISelectableItem item)
		{
			if ( item is Week )
			{
				// A week adds 7 days. With 30 selected and a maximum of 35, 37 exceeds it.
				int count = this.CalendarInfo.SelectedDateRanges.SelectedDaysCount + 7;
				return count > this.CalendarInfo.MaxSelectedDays;
			}
			else if (item is Day && CalendarInfo.SelectedDateRanges.SelectedDaysCount == CalendarInfo.MaxSelectedDays)
			{
				return true;
			}

			return false;
		}

		/// <param name="item"></param>
		void ISelectionManager.SetInitialSelection(ISelectableItem item)
		{
			if ( item is Day || item is Week )
			{
				// A snapshot of days, so ApplySelectionChange can rebuild from the pre-drag state.
				this.initialSelection = this.CalendarInfo.SelectedDateRanges.CreateSnapShot( );
			
			}
			else if (item is Appointment)
			{
				foreach(Appointment appointment in CalendarInfo.SelectedAppointments)
					internalSelection.Add(appointment);
			}
			else if (item is Holiday)
			{
				foreach(Holiday holiday in CalendarInfo.SelectedHolidays)
					internalSelection.Add(holiday);
			}
			else if (item is Note)
			{
				foreach(Note note in CalendarInfo.SelectedNotes)
					internalSelection.Add(note);		
			}
		}

		void ISelectionManager.ClearInitialSelection()
		{

			// Days use the snapshot, and activities use the internal list.
			if ( pivotItem is Day || pivotItem is Week )
			{
				initialSelection = null;
			}
			else 
				internalSelection.Clear();

		}

		bool ISelectionManager.SelectRange(ISelectableItem item, bool clearExistingSelection)
		{
			// This might come from dragging down a row of days, because the other dragging dates will
			// only come in singles.
			//
			if (item is Week)
			{
				{

					Week basePivotWeek = pivotItem as Week;
					Week addItemWeek = item as Week;

					bool selectionOperationApplied = false;

					// If our code hasn't figured out which is higher, correct it
					//
					DateTime date1 = basePivotWeek.FirstDate;
					DateTime date2 = addItemWeek.LastDate;
					// Dates are swapped when the pivot week comes after the target, so the range
					// always runs forward.
					if ( date1 > date2 )
					{
						date1 = addItemWeek.FirstDate;
						date2 = basePivotWeek.LastDate;
					}

					return CalendarInfo.SelectedDateRanges.ApplySelectionChange(
						this.initialSelection,
						date1, date2, 
						true, clearExistingSelection, 
						ref selectionOperationApplied );
				}


			}

			else if (item is Day)
			{
				bool selectionOperationApplied = false;

				Day basePivotDay = pivotItem as Day;
				Day addItemDay = item as Day;

				if ( null == basePivotDay )
					return false;

				DateTime date1 = basePivotDay.Date;
				DateTime date2 = addItemDay.Date;

				return CalendarInfo.SelectedDateRanges.ApplySelectionChange(
					this.initialSelection,
					date1, date2, 
					true, clearExistingSelection, ref selectionOperationApplied );
			}

			else if (item is Appointment)
			{
				if (clearExistingSelection)
				{
					internalSelection.Clear();
				}

				Appointment addItemAppt = item as Appointment;

				SelectAppointmentsInRange(addItemAppt);
				UpdateActualSelection(item);

				return false;
			}

			else if (item is Holiday)
			{
				if (clearExistingSelection)
				{
					internalSelection.Clear();
				}

				Holiday addItemHol = item as Holiday;
			
				SelectHolidaysInRange(addItemHol);
				UpdateActualSelection(item);

				return false;
			}

			else if (item is Note)
			{
				if (clearExistingSelection)
				{
					internalSelection.Clear();
				}

				Note addItemNote = item as Note;
			
				SelectNotesInRange(addItemNote);
				UpdateActualSelection(item);

				return false;
			}

			return false;
		}

		void ISelectionManager.OnMouseUp(ref MouseMessageInfo msgInfo)
		{
			// The mouse up that completes a drag is ignored.
			//
			if ( justCompletedDrag )
			{
				justCompletedDrag = false;
				return;
			}

			// Don't do anything to days...
			if (pivotItem is Day)
				return;

			// make sure this was a resultant LButton is being let up....
			if ( msgInfo.Buttons != MouseButtons.Left )
				return;

			// We only want to put the activity into editmode when
			// we click on it and none of the modifiers are down. If ctrl
			// or shift are down, we're navigating and selecting things
			//
			if (Control.ModifierKeys == Keys.None)
			{
				if ( pivotItem is Note )
				{
					Note pivotItemNote = pivotItem as Note;
					//Don't edit readonly items
					if (pivotItemNote.Locked)
						return;
					
					// We shouldn't be allowing editing if any other activities are selectded.
					//
					if ( CalendarInfo.SelectedAppointments.Count > 0 ||
						CalendarInfo.SelectedHolidays.Count > 0 ||
						CalendarInfo.SelectedNotes.Count > 1 )
						return;

					if( Control.ModifierKeys == Keys.None)
						EditActivity(pivotItem);
				}
				else
				{
					// Start the edit timer; a double click aborts the edit.
					//
					if ( null == editTimer )
					{
						editTimer = Utilities.CreateTimer( );
						editTimer.Enabled = false;
						editTimer.Interval = editTimerInterval;

						// The handler must be kept around in order to unregister it
						// from the timer.
						editTimerTickHandler = new EventHandler(OnEditTimerTick);

						editTimer.Tick += editTimerTickHandler;

						editTimer.Enabled = true;
					}
					else
						editTimer.Enabled = true;
				}
			}
		}

		bool ISelectionManager.UnselectRange(ISelectableItem item, bool clearExistingSelection)
		{
			if (item is Week)
			{
				Week basePivotWeek = pivotItem as Week;
				Week addItemWeek = item as Week;

				bool selectionOperationApplied = false;

				return CalendarInfo.SelectedDateRanges.ApplySelectionChange(
					this.initialSelection,
					basePivotWeek.FirstDate, addItemWeek.LastDate, 
					false, clearExistingSelection, ref selectionOperationApplied );


			}

				// In this case we need to remove all the days that we previously had highlighted
				// Then create selection ranges for any normally selected day (one)
				//
			else if (item is Day)
			{
				bool selectionOperationApplied = false;

				Day basePivotDay = pivotItem as Day;
				Day addItemDay = item as Day;
				if ( null == basePivotDay )
					return false;

				DateTime date1 = basePivotDay.Date;
				DateTime date2 = addItemDay.Date;
				

				return CalendarInfo.SelectedDateRanges.ApplySelectionChange(
					this.initialSelection,
					date1, date2, 
					false, clearExistingSelection, ref selectionOperationApplied );
			}

			return false;
		}

		ISelectableItem ISelectionManager.ItemNearestPoint(Point point, ISelectableItem lastItem)
		{
			Appointment appointment;

			// Activities are tested before days because day cells contain them.
			appointment = GetAppointmentFromPoint(point.X, point.Y);

			if (appointment != null)
				return appointment;

			Holiday holiday;

			holiday = GetHolidayFromPoint(point.X, point.Y);

			if (holiday != null)
				return holiday;

			Note note;

			note = GetNoteFromPoint(point.X, point.Y);

			if (note != null)
				return note;

			// We need to check this last because otherwise we might not be able to select
			// appointments, notes or holidays since day cells are bigger.
			//
			Day day;

			day = GetDayFromPoint(point.X, point.Y);

			if (day != null)
				return day;

			return null;
		}

		void ISelectionManager.DoDragScrollVertical( int timerInterval )
		{
			// Do nothing...
		}

		void ISelectionManager.DoDragScrollHorizontal( int timerInterval )
		{
			// Do nothing...
		}

		bool ISelectionManager.DoesDragNeedScrollVertical( Point MouseLoc, ref int nTimerInterval )
		{
			return false;
		}

		bool ISelectionManager.DoesDragNeedScrollHorizontal( Point MouseLoc, ref int nTimerInterval )
		{
			return false;
		}
		#endregion  //ISelectionManager

		#region DragCursor

		internal Cursor DragCursor 
		{
			get
			{
				if ( null == dragCursor ) 
				{
					// Read the resources from the current manifest
					Type type = typeof( UltraMonthViewSingleBase );
					// The cursor is loaded once and disposed in Dispose.
					System.IO.Stream stream = type.Module.Assembly.GetManifestResourceStream(type, "DRAGMOVE.CUR");
					dragCursor = new Cursor(stream);
					stream.Close();
				}
				return this.dragCursor;
			}
		}
		#endregion  //DragCursor

		#region DragPlusCursor

		internal Cursor DragPlusCursor 
		{
			get
			{
				if ( null == dragPlusCursor ) 
				{
					// Read the resources from the current manifest
					Type type = typeof( UltraMonthViewSingleBase );
					System.IO.Stream stream = type.Module.Assembly.GetManifestResourceStream(type, "DragMovePlus.cur");
					dragPlusCursor = new Cursor(stream);
					stream.Close();
				}
				return this.dragPlusCursor;
			}
		}
		#endregion  //DragPlusCursor

		#region Private Methods

		private bool ShouldDragCursorBeShown()
		{
			// Holidays cannot be dragged. Only unlocked appointments or notes allow a drag.
			if (CalendarInfo.SelectedAppointments.Count == 0 && CalendarInfo.SelectedNotes.Count == 0)
				return false;

			foreach (Appointment appointment in CalendarInfo.SelectedAppointments)
			{
				if (appointment.Locked == false)
					return true;
			}

			foreach (Note note in CalendarInfo.SelectedNotes)
			{
				if (note.Locked == false)
					return true;
			}

			return false;
		}
		
		private Cursor GetDragCursor()
		{
			bool copyActivity = false;

			// The copy cursor appears with Ctrl held and exactly one activity, or one already
			// cloned, being dragged.
			if ((Control.ModifierKeys & Keys.Control) != 0)
			{
				if ( this.activityDragInfo.HasItemCopy || GetSelectedActivityCount() == 1 )
					copyActivity = true;
			}

			if (copyActivity)
				return DragPlusCursor;

			return DragCursor;
		}

		private int GetSelectedActivityCount()
		{
			int count = CalendarInfo.SelectedAppointments.Count + 
				CalendarInfo.SelectedHolidays.Count + 
				CalendarInfo.SelectedNotes.Count;
			
			return count;
		}
		
		private bool DoesAppointmentExist(Appointment val)
		{
			foreach (Appointment appointment in CalendarInfo.Appointments)
				if (appointment == val)
					return true;

			return false;
		}
		
		private bool DoesNoteExist(Note val)
		{
			foreach (Note note in CalendarInfo.Notes)
				if (note.Equals(val))
					return true;

			return false;
		}
		#endregion  //Private Methods

		#region Public Virtual Methods...

		#region GetDayFromPoint

		/// <param name="x"></param>
		/// <param name="y"></param>
		public virtual Day GetDayFromPoint(int x, int y)
		{
			return null;
		}
		#endregion  //GetDayFromPoint

		#region GetWeekFromPoint

		/// <param name="x"></param>
		/// <param name="y"></param>
		public virtual Week GetWeekFromPoint(int x, int y)
		{
			return null;
		}
		#endregion  //GetWeekFromPoint

		#region GetAppointmentFromPoint

		/// <param name="x"></param>
		/// <param name="y"></param>
		public virtual Appointment GetAppointmentFromPoint(int x, int y)
		{
			return null;
		}
		#endregion  //GetAppointmentFromPoint

		#region GetHolidayFromPoint

		/// <param name="x"></param>
		/// <param name="y"></param>
		public virtual Holiday GetHolidayFromPoint(int x, int y)
		{
			return null;
		}
		#endregion  //GetHolidayFromPoint

		#region GetNoteFromPoint

		/// <param name="x"></param>
		/// <param name="y"></param>
		public virtual Note GetNoteFromPoint(int x, int y)
		{
			return null;
		}
		#endregion  //GetNoteFromPoint

		#region GetDayOfWeekFromPoint

		/// <param name="x"></param>
		/// <param name="y"></param>
		public virtual DayOfWeek GetDayOfWeekFromPoint(int x, int y)
		{
			return null;
		}
		#endregion //GetDayOfWeekFromPoint

		#endregion  //Public Virtual Methods

		#region ISilentTextBoxOwner Implementation

		void ISilentTextBoxOwner.OnKeyDown(KeyEventArgs e)
		{
			base.OnKeyDown(e);
		}

		void ISilentTextBoxOwner.OnKeyPress(KeyPressEventArgs e)
		{
			base.OnKeyPress(e);
		}

		void ISilentTextBoxOwner.OnKeyUp(KeyEventArgs e)
		{
			base.OnKeyUp(e);
		}

		bool ISilentTextBoxOwner.ShouldProcessDialogKey(Keys keyData)
		{
			// The textbox leaves to dialog-key handling every key this control does not take as
			// input.
			return !IsInputKey(keyData);
		}

		#endregion		// ISilentTextBoxOwner Implementation
	}
}
