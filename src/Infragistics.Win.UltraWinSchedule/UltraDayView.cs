using System;
using System.ComponentModel;
using System.Drawing;

using System.Drawing.Imaging;
using System.Windows.Forms;
using System.Drawing.Design;
using System.Runtime.CompilerServices;
using System.Runtime.Serialization.Formatters.Soap;
using System.Text;

using Infragistics.Shared.Serialization;
using Infragistics.Shared;
using Infragistics.Win.UltraWinScrollBar;
using Infragistics.Win;

using Infragistics.Win.UltraWinSchedule.DayView;


using Infragistics.Win.UltraWinSchedule;

namespace Infragistics.Win.UltraWinSchedule
{
	#region UltraDayView

	/// <summary>
	/// <b>UltraDayView</b> is a control that allows you to show activities in a Time-Grid.
	/// </summary>
	[ToolboxBitmap(typeof(UltraDayView ))]
	[DefaultProperty( "TimeSlotInterval" )]
	[DefaultEvent("BeforeTimeSlotSelectionChanged")]
	[UltraLicense( "UltraDayView" )]		
	[Designer( typeof( UltraControlDesigner ) )]
	[LicenseProvider(typeof(UltraLicenseProvider))]
	public partial class UltraDayView : UltraScheduleControlBase, Infragistics.Shared.IUltraLicensedComponent, ISelectionManager, ISilentTextBoxOwner, IEmbeddableEditorOwner
	{
		

		#region Member Variables

		private bool						debugging							= false;
		private UltraLicense				license								= null;
		private DayView.UltraDayViewUIElement				mainElement							= null;
		private UIElementBorderStyle		borderStyle							= UIElementBorderStyle.Default;
		
		// appearances
		private AppearanceHolder			appearanceHolder					= null;
		private AppearanceHolder			allDayEventAreaAppearanceHolder		= null;
		private AppearanceHolder			editAppearanceHolder				= null;
		private AppearanceHolder			nonWorkingHourTimeSlotAppearanceHolder = null;
		private AppearanceHolder			workingHourTimeSlotAppearanceHolder = null;
		private AppearanceHolder			selectedVisibleDayAppearanceHolder	= null;
		private AppearanceHolder			selectedTimeSlotAppearanceHolder	= null;
		private AppearanceHolder			timeSlotDescriptorAppearanceHolder	= null;
        


		private Color						idleTimeBarColor					= Color.White;
		

		// time slots

		private TimeSlotsCollection			timeSlots							= null;
		private int							firstVisibleTimeSlotIndex			= 0;
		private TimeSlotInterval			timeSlotInterval					= TimeSlotInterval.FifteenMinutes;

		private int							timeSlotHeight						= 0;
		/// <summary>
		/// Starts dirty so the first read computes the height. Resizing sets it dirty again.
		/// </summary>
		private bool						timeSlotHeightDirty					= true;
		private bool						inTimeSlotHeight_get				= false;

		
		// time slot descriptor area
		private TimeSlotDescriptorAreaMetrics timeSlotDescriptorAreaMetrics = null;

		// visible days settings
		private int							dayHeaderHeight						= 0;
		/// <summary>
		/// Starts dirty so the header height is measured on first use.
		/// </summary>
		private bool						dayHeaderHeightDirty				= true;

		private VisibleDaysCollection		visibleDays							= null;
		private VisibleDaysCollection		selectedVisibleDays					= null;
		/// <summary>
		/// There is one entry per possible visible day, sized to the collection's maximum. Being
		/// bytes, each extra width can only hold 0 to 255.
		/// </summary>
		private byte[]						dayExtraWidth						= new byte[ VisibleDaysCollection.MAX_VISIBLE_DAYS ];
		/// <summary>
		/// A value of -1 means the extra widths have not yet been computed for any day count or
		/// control width. Any real count or width differs from it, so the first layout always
		/// computes them.
		/// </summary>
		private int							dayExtraWidthBasedOnCount			= -1;
		private int							dayExtraWidthBasedOnControlWidth	= -1;

		private VisibleDay					firstVisibleDaySelected				= null;
		private VisibleDay					lastVisibleDaySelected				= null;

		// scrollbars
		internal ScrollBarInfo				scrollBar							= null;

		// this is used when the control resizes, font changes or scrollbar visibility changes
		private bool						resetScrollBarMetrics				= true;

		// calendar event handlers 
		private CalendarInfoChangedEventHandler		calendarInfoChangedEventHandler		= null;
		private CalendarLookChangedEventHandler		calendarLookChangedEventHandler		= null;

		// miscellaneous images
		private System.Drawing.Image		reminderImage						= null;
		private Image						moreItemsUpImage					= null;
		private Image						moreItemsDownImage					= null;

		// drag and drop cursors
		private Cursor						dragCursor							= null;
		private Cursor						dragPlusCursor						= null;

		private bool						showMoreItemsUpIndicator			= false;
		private bool						showMoreItemsDownIndicator			= false;

		private bool						autoAppointmentDialog				= true;

		// managers
		private DayViewEventManager		eventManager						= null;
		private AllDayEventManager		allDayEventManager					= null;
		private AppointmentResizeData	apptResizeData						= null;
		private AppointmentDragData		appointmentDragData					= null;

		// activity selection
		private SelectableTimeSlot		timeSlotPivot						= null;
		private SelectableTimeSlot		lastTimeSlotSelectedViaDrag			= null;

		private SelectedTimeSlotRange	selectedTimeSlotRange				= null;
		private bool					selectingTimeSlots					= false;

		private VisibleDay				visibleDayPivot						= null;
		private Appointment				appointmentPivot					= null;
		private Holiday					holidayPivot						= null;

		// manage when to call Update on control
		private bool					selectAppointmentReceived			= false;
		private bool					appointmentsWereDragged				= false;
		private bool					doubleClickReceived					= false;


		// manage tooltip
		private ToolTip					toolTip								= null;

		// manage editing directly on the grid
		private InPlaceApptEditManager	inPlaceApptEditManager				= null;

		// key action mappings
		private UltraDayViewKeyActionMappings keyActionMappings				= null;
		
		private bool					selectedDaysChangeTriggeredInternally	= false;

		private bool					hideTimeSlotDescriptorArea				= false;
		private bool					scrollbarVisible						= true;


		// Flag to indicate if the control is being initialized.
		//
		private bool					initializing							= false;

		private int minimumVisibleTimeSlots	= 0;

		// We need to be able to ignore calls to ShowToday until after the
		// control is initialized.
		//
		private bool isInitializingComponent = false;

		// If we need a default editor we save it and use it when we 
		// try to get an editor for an activity that doesn't have one
		private EmbeddableEditorBase defaultEditor = null;

		// We should not hook the properties of the owner because
		// anyone can get to it if they add our control to a form.
		// Instead we create an editor owner that is internal and allow the 
		// control to talk to it.
		// 
		private UltraScheduleControlBaseEmbeddableEditorOwner embeddableEditorOwner = null;

		// We need to track the activity we are in edit mode on so we can determine whether we are
		// in edit mode on a particular activity.
		internal IEditableActivity editModeActivity = null;

		/// <summary>
		/// This is captured once when the control is constructed, not refreshed on each access.
		/// </summary>
		internal System.DateTime childElementsPositioningDate = System.DateTime.Today;

		internal IEditableActivity activityEnteringEditMode = null;

		private EmbeddableEditorBase					appointmentEditor		= null;
		private System.Windows.Forms.Control			appointmentEditorControl	= null;
		private string								appointmentEditorControlName = null;

			
		/// <summary>
		/// It is initialized from defaultShowEditorButtons, so resetting to that value restores the
		/// initial state.
		/// </summary>
		private ShowEditorButtons showEditorButtons			= defaultShowEditorButtons;

		private bool				isInBeforeExitEditMode	= false;

		private int calculatedTimeSlotHeight = 0;

		private DefaultableBoolean appointmentShadowVisible = DefaultableBoolean.Default;

		private string additionalTimeZoneLabel = String.Empty;
		private string currentTimeZoneLabel = String.Empty;
		private bool additionalTimeZoneVisible = false;
		
		/// <summary>
		/// The offset starts at zero, the same as UTC, until it is set.
		/// </summary>
		private TimeSpan additionalTimeZoneUtcOffset = TimeSpan.Zero;
		private System.Windows.Forms.Timer currentTimeIndicatorTimer = null;
		private DefaultableBoolean currentTimeIndicatorVisible = DefaultableBoolean.Default;
		
		private string dayTextFormat = String.Empty;
		
		private System.Windows.Forms.ScrollEventHandler scrollHandler = null;
		private System.EventHandler scrollValueChangedHandler = null;
        
        #endregion Member Variables
        
		#region Constructor
		
		/// <summary>
		/// Ctor
		/// </summary>
		public UltraDayView()
		{
			try
			{
				// Validation can fail when a file is missing. In that case the exception is
				// swallowed and the license stays null, and the License property then returns
				// null. Any other validation exception propagates out of the constructor.
				license = System.ComponentModel.LicenseManager.Validate( typeof(UltraDayView), this ) as UltraLicense;
			}
			catch (System.IO.FileNotFoundException)
			{
			}
            
			// UserPaint together with AllPaintingInWmPaint makes the control paint everything
			// itself in WM_PAINT, with no separate background erase pass.
			this.SetStyle( System.Windows.Forms.ControlStyles.UserPaint, true );
			this.SetStyle( System.Windows.Forms.ControlStyles.AllPaintingInWmPaint, true );
			// Framework double buffering is turned off here.
			this.SetStyle( System.Windows.Forms.ControlStyles.DoubleBuffer, false );

			this.SetStyle( (System.Windows.Forms.ControlStyles)WM_KEYDOWN, true );

			// ResizeRedraw repaints the whole client area on every resize, not just the newly
			// exposed part.
			this.SetStyle( System.Windows.Forms.ControlStyles.ResizeRedraw, true );
			// StandardDoubleClick lets the framework raise DoubleClick for this control.
			this.SetStyle( System.Windows.Forms.ControlStyles.StandardDoubleClick, true );

			// The all-day event manager exists from construction onward. It is created here rather
			// than on first use, so code may use the field without a null check.
			this.allDayEventManager = new AllDayEventManager( this );
        }
		#endregion Constructor 
			
		#region Properties

			#region Public Properties

				#region About

				/// <summary>
				/// Returns license information for this control. 
				/// </summary>
				/// <remarks>
				/// <p class="body">You can use this member to display information about this control's license in design or runtime mode.</p>
				/// </remarks>
				[EditorBrowsable( EditorBrowsableState.Never )]
				[ LocalizedDescription("LD_UltraDayView_P_About") ]
				[LocalizedCategory("LC_Design")]
				[DesignOnly(true)]
				[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
				[ParenthesizePropertyName( true )]
				[ Editor( typeof(AboutDialogEditor), typeof(System.Drawing.Design.UITypeEditor) ) ]
				public object About
				{
					get 
					{ 						
						// This always returns null. The property exists only so the designer can
						// show the About editor.
						return null;
					}
				}


				#endregion About

				#region License

				/// <summary>
				/// Returns an instance of the license applied to a designer-activated control. This property is not available in run-time mode.
				/// </summary>
				/// <remarks>
				/// <p class="body">For run-time scenarios, a <b>license</b> instance does not exist, as such, the member is scoped to design-time only.</p>
				/// </remarks>
				/// <returns>
				/// An object derived from <b>System.ComponentModel.License</b>. If a control is being activated in run-time mode, and not through the designer, then <b>NULL</b> will be returned.
				/// </returns>
				/// <seealso cref="UltraLicense"/>
				Infragistics.Shared.UltraLicense Infragistics.Shared.IUltraLicensedComponent.License 
				{
					// This is null whenever license validation in the constructor threw
					// FileNotFoundException.
					get { return this.license; }
				}

				#endregion License

			#endregion Public Properties

		#endregion Properties
		
		#region Methods

			#region Protected Methods

			/// <summary>
			/// Destroys the control
			/// </summary>
			protected override void Dispose(bool disposing)
			{
				// Release the managed objects.
				if( disposing )
				{
					// Releasing only happens when disposing is true. On the finalizer path managed
					// objects are left alone and only base.Dispose runs.
					if ( this.license != null )
					{
						this.license.Dispose();
						this.license = null;
					}

					// event handlers
					if ( this.scrollBar != null )
					{
						// Handlers are detached before the scrollbar is disposed, so a late scroll
						// notification cannot call back into a control that is being torn down.
						this.scrollBar.Scroll			-=	this.ScrollHandler;

						this.scrollBar.ValueChanged		-= ScrollValueChangedHandler;

						this.scrollBar.Dispose();
						this.scrollBar = null;
					}
					

					if (this.reminderImage != null)
					{
						this.reminderImage.Dispose();
						this.reminderImage				= null;
					}

					if (this.dragCursor != null)
					{
						this.dragCursor.Dispose();
						this.dragCursor							= null;
					}

					if (this.dragPlusCursor != null)
					{
						this.dragPlusCursor.Dispose();
						this.dragPlusCursor						= null;
					}


					// tooltips
					if ( this.toolTip != null )
					{
						this.toolTip.Dispose();
						this.toolTip						= null;
					}

					if ( this.inPlaceApptEditManager != null )
					{
						this.inPlaceApptEditManager.OnDispose();
						this.inPlaceApptEditManager			= null;
					}

					// appearance holders
					if (this.appearanceHolder != null)
					{
						// Each appearance holder is unhooked before Reset. Otherwise resetting it
						// would raise SubObjectPropChanged back into this control during disposal.
						this.appearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
						this.appearanceHolder.Reset();
						this.appearanceHolder = null;
					}

					if (this.allDayEventAreaAppearanceHolder != null)
					{
						this.allDayEventAreaAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
						this.allDayEventAreaAppearanceHolder.Reset();
						this.allDayEventAreaAppearanceHolder = null;
					}

					if (this.editAppearanceHolder != null)
					{
						this.editAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
						this.editAppearanceHolder.Reset();
						this.editAppearanceHolder = null;
					}

					if (this.nonWorkingHourTimeSlotAppearanceHolder != null) 
					{
						this.nonWorkingHourTimeSlotAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
						this.nonWorkingHourTimeSlotAppearanceHolder.Reset();
						this.nonWorkingHourTimeSlotAppearanceHolder = null;
					}

					if (this.selectedTimeSlotAppearanceHolder != null)
					{
						this.selectedTimeSlotAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
						this.selectedTimeSlotAppearanceHolder.Reset();
						this.selectedTimeSlotAppearanceHolder = null;
					}

					if (this.selectedVisibleDayAppearanceHolder != null)
					{
						this.selectedVisibleDayAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
						this.selectedVisibleDayAppearanceHolder.Reset();
						this.selectedVisibleDayAppearanceHolder = null;
					}

					if (this.workingHourTimeSlotAppearanceHolder != null)
					{
						this.workingHourTimeSlotAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
						this.workingHourTimeSlotAppearanceHolder.Reset();
						this.workingHourTimeSlotAppearanceHolder = null;
					}

					if (this.timeSlotDescriptorAppearanceHolder != null)
					{
						this.timeSlotDescriptorAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
						this.timeSlotDescriptorAppearanceHolder.Reset();
						this.timeSlotDescriptorAppearanceHolder = null;
					}

					// Editor events are unwired before Dispose, so disposing the editor cannot
					// raise events into this control.
					if ( null != this.defaultEditor )
					{
						// Use new method to unwire events
						//
						this.HookEditorEvents( this.defaultEditor, true );

						this.defaultEditor.Dispose();
						this.defaultEditor = null;
					}

					if (null != this.appointmentEditor)
					{
						// Use new method to unwire events
						//
						this.HookEditorEvents( this.appointmentEditor, true );

						this.appointmentEditor.Dispose();
						this.appointmentEditor = null;
					}

					if (null != this.appointmentEditorControl)
					{
						// The editor hosted by the control is reached through
						// IProvidesEmbeddableEditor so its events can be unwired before the
						// control itself is disposed.
						IProvidesEmbeddableEditor iEditor = this.appointmentEditorControl as IProvidesEmbeddableEditor;
						this.HookEditorEvents( iEditor.Editor, true );
						
						this.appointmentEditorControl.Dispose();
						this.appointmentEditorControl = null;
					}

					if ( null != this.currentTimeIndicatorTimer )
					{
						// Unhooking Tick before disposing the timer ensures no current-time
						// refresh fires after this point.
						this.currentTimeIndicatorTimer.Tick -= new EventHandler(this.OnCurrentTimeIndicatorTimerTick);
						this.currentTimeIndicatorTimer.Dispose();
						this.currentTimeIndicatorTimer = null;
					}
				}

				// The base class is always disposed last and on both paths, after this control's
				// own resources are released.
				base.Dispose( disposing );
			}

			/// <summary>
			/// Overridden ControlUIElement property, returns UltraDayView UIElement.
			/// </summary>
			protected override ControlUIElementBase ControlUIElement
			{
				get
				{
					// The main UI element is created lazily on first access. From then on this
					// property never returns null.
					if (this.mainElement == null)
						this.mainElement = new DayView.UltraDayViewUIElement(this);

					return mainElement;
				}
			}



			/// <summary>
			/// Return the default size for use by the <b>PreferredSize</b> and <b>GetPreferredSize</b> members.
			/// </summary>
			/// <returns>A <b>System.Drawing.Size</b> structure that represents the default size.</returns> 
			protected override System.Drawing.Size DefaultSize 
			{
				get
				{
					// The default size is 224 x 168 pixels. PreferredSize and GetPreferredSize use
					// it when no size is set.
					return new Size(224, 168);
				}
			}

			/// <summary>
			/// Determines whether the specified key is a regular input key
			/// or a special key that requires preprocessing.  
			/// </summary>
			/// <param name="keyData">The keys to test.</param>
			/// <returns><b>true</b> if the specified key is a regular input key or if a preprocessing key is not required.</returns>
			protected override bool IsInputKey(System.Windows.Forms.Keys keyData)
			{
                // Keys are claimed only while focus is inside the control, so a form keeps its
                // normal key handling otherwise.
                if (!this.ContainsFocus)
                    return false;

                // Any key mapped for the current state counts as an input key. That keeps keys
                // like the arrows from being consumed as dialog navigation before KeyDown reaches
                // the mapping logic.
                if (this.KeyActionMappings.IsKeyMapped((System.Windows.Forms.Keys)keyData, (long)this.CurrentState))
                    return true;
                
                return base.IsInputKey(keyData);
			}

			/// <summary>
			/// Called when the control is resized.
			/// </summary>
			/// <param name="eventArgs">EventArgs object</param>
			protected override void OnResize(System.EventArgs eventArgs)
			{
				base.OnResize(eventArgs);

				// The order matters here. Scrollbar metrics and cached heights are invalidated
				// first, so the child elements rebuilt below are measured against the new size.
				this.ResetScrollbarMetrics();
				// Time slot height depends on the client height, so it is recalculated on the next
				// read.
				this.timeSlotHeightDirty = true;
				this.TimeSlotDescriptorAreaMetrics.HeightDirty = true;

				if (this.ControlUIElement != null)
				{
					// The ControlUIElement getter never returns null, so this branch always runs.
					// Passing false dirties the child elements and VerifyChildElements then
					// rebuilds them at once.
					this.ControlUIElement.DirtyChildElements(false);
					this.ControlUIElement.VerifyChildElements();
				}
			}

			/// <summary>
			/// Called when a key is pressed down.
			/// </summary>
			/// <param name="e">KeyEventArgs object</param>
			protected override void OnKeyDown(System.Windows.Forms.KeyEventArgs e)
			{
				// The base runs first so user KeyDown handlers can mark the key handled and stop
				// the control's own processing.
				base.OnKeyDown(e);

				if (e.Handled)
					return;

				// GetEditor is called with editModeActivity, which may be null when nothing is
				// being edited. The editor null check below covers that case.
				EmbeddableEditorBase editor = EditorInfoProvider.GetEditor(this.editModeActivity);

				// pass the key on to an editor that is in edit mode but cannot take the focus
				if (editor != null && editor.IsInEditMode && !editor.CanFocus)
				{
					this.EmbeddableEditorOwner.RaiseKeyDown(e);

					if (e.Handled)
						return;
				}

				// pressing the control key while dragging appointments switches to copying
				if (this.appointmentDragData != null && e.Control)
				{
					this.ProcessAppointmentDragControlKey(true);
					// Update forces the drag feedback to repaint immediately, so the switch to
					// copy mode shows before the next mouse move.
					this.ControlUIElement.DirtyChildElements(true);
					this.Update();
					// The plus cursor signals that the dragged appointments will be copied rather
					// than moved.
					System.Windows.Forms.Cursor.Current = this.DragPlusCursor;
					e.Handled = true;
				}
			}

			/// <summary>
			/// Called when a character key is pressed.
			/// </summary>
			/// <param name="e">KeyPressEventArgs object</param>
			protected override void OnKeyPress(System.Windows.Forms.KeyPressEventArgs e)
			{
				base.OnKeyPress(e);

				if (e.Handled)
					return;

				// Same forwarding rule as in OnKeyDown: only an editor in edit mode that cannot
				// take focus gets the character.
				EmbeddableEditorBase editor = EditorInfoProvider.GetEditor(this.editModeActivity);

				if (editor != null && editor.IsInEditMode && !editor.CanFocus)
					this.EmbeddableEditorOwner.RaiseKeyPress(e);
			}

			/// <summary>
			/// Single entry point for raising the day view events. Every event goes through here so
			/// the event manager can suppress it and can track that it is in progress.
			/// </summary>
			internal void FireEvent( DayViewEventIds id, EventArgs e )
			{
				// The event manager can disable an event. When it does, the event is dropped here
				// before any handler or argument check runs.
				if (!this.EventManager.CanFireEvent(id))
					return;

				// can't assert in the ct since this is caused by passing an invalid value through an overload
				if (!Enum.IsDefined(typeof(DayViewEventIds), id))
					return;

				// The in-progress count is raised before the handler runs and lowered in the
				// finally block. This keeps it balanced even when a handler throws.
				this.EventManager.IncrementInProgress(id);

				try
				{
					// Each case checks for subscribers first because the On* methods invoke the
					// delegate directly. The argument is cast with "as", so an args object of the
					// wrong type reaches the On* method as null, and that method throws
					// ArgumentNullException.
					switch( id )
					{
						case DayViewEventIds.BeforeAppointmentEdited:
							if ( this.beforeAppointmentEditedHandler != null )
							{
								this.OnBeforeAppointmentEdited( e as CancelableAppointmentEventArgs );
							}
							break;
						case DayViewEventIds.AfterAppointmentEdited:
							if ( this.afterAppointmentEditedHandler != null )
							{
								this.OnAfterAppointmentEdited( e as AppointmentEventArgs );
							}
							break;
						case DayViewEventIds.BeforeAppointmentsMoved:
							if ( this.beforeAppointmentsMovedHandler !=null )
							{
								this.OnBeforeAppointmentsMoved( e as CancelableAppointmentsEventArgs );
							}
							break;
						case DayViewEventIds.AfterAppointmentsMoved:
							if ( this.afterAppointmentsMovedHandler != null )
							{
								this.OnAfterAppointmentsMoved( e as AfterAppointmentsMovedEventArgs );
							}
							break;
						case DayViewEventIds.BeforeAppointmentResized:
							if ( this.beforeAppointmentResizedHandler != null )
							{
								this.OnBeforeAppointmentResized( e as BeforeAppointmentResizedEventArgs );
							}
							break;
						case DayViewEventIds.AfterAppointmentResized:
							if ( this.afterAppointmentResizedHandler != null )
							{
								this.OnAfterAppointmentResized( e as AppointmentEventArgs );
							}
							break;
						case DayViewEventIds.BeforeTimeSlotSelectionChanged:
							if ( this.beforeTimeSlotSelectionChangedHandler != null )
							{
								this.OnBeforeTimeSlotSelectionChanged( e as BeforeTimeSlotSelectionChangedEventArgs );
							}
							break;
						case DayViewEventIds.AfterTimeSlotSelectionChanged:
							if ( this.afterTimeSlotSelectionChangedHandler != null )
							{
								this.OnAfterTimeSlotSelectionChanged( e );
							}
							break;
						case DayViewEventIds.BeforeAppointmentToolTipDisplayed:
							if ( this.beforeAppointmentToolTipDisplayedHandler != null )
							{
								this.OnBeforeAppointmentToolTipDisplayed( e as BeforeAppointmentToolTipDisplayedEventArgs );
							}
							break;
						case DayViewEventIds.BeforeAppointmentsDeleted:
							if ( this.beforeAppointmentsDeletedHandler != null )
							{
								this.OnBeforeAppointmentsDeleted( e as BeforeAppointmentsDeletedEventArgs );
							}
							break;
						case DayViewEventIds.AfterAppointmentsDeleted:
							if ( this.afterAppointmentsDeletedHandler != null )
							{
								this.OnAfterAppointmentsDeleted( e );
							}
							break;
						case DayViewEventIds.BeforeScroll:
							if ( this.beforeScrollHandler != null )
							{
								this.OnBeforeScroll( e as BeforeDayViewScrollEventArgs );
							}
							break;
						case DayViewEventIds.AfterScroll:
							if ( this.afterScrollHandler != null )
							{
								this.OnAfterScroll( e as AfterDayViewScrollEventArgs );
							}
							break;						
						case DayViewEventIds.InitializeVisibleDay:
							if ( this.initializeVisibleDayHandler != null )
							{
								this.OnInitializeVisibleDay( e as VisibleDayEventArgs );
							}
							break;
					}
				}
				finally
				{
					// This must stay in finally, or an exception from a handler would leave the
					// event counted as in progress.
					this.EventManager.DecrementInProgress(id);
				}

			}

		#endregion Protected Methods

		#endregion Methods
        
        #region Events
        
        #region BeforeAppointmentEdited
		/// <summary>
		/// Event occurs when an Appointment has gone into edit mode.
		/// </summary>
		/// <remarks>
		/// <para class="body">
		/// Firing of this event can be controled be using the <see cref="EventManager"/> object.
		/// </para>
		/// </remarks>
		[ LocalizedDescription("LD_UltraDayView_E_BeforeAppointmentEdited") ]
        public event BeforeAppointmentEditedEventHandler BeforeAppointmentEdited
		{ 
			// Synchronized accessors lock on the control instance, so concurrent adds and removes
			// do not lose a handler from the delegate chain.
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			add
			{ 
				beforeAppointmentEditedHandler += value;
			} 

			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			remove
			{ 
				beforeAppointmentEditedHandler -= value;
			} 
		}
        private BeforeAppointmentEditedEventHandler beforeAppointmentEditedHandler; 

		/// <summary>
		/// Fires the BeforeAppointmentEdited event
		/// </summary>
		/// <param name="e">CancelableAppointmentEventArgs object</param>
		protected virtual void OnBeforeAppointmentEdited(CancelableAppointmentEventArgs e)
		{
			if (null == e)
				throw new System.ArgumentNullException( SR.GetString("LE_ArgumentNullException_59"), SR.GetString("LE_V2_Exception_138"));

			// Callers must ensure a handler is attached. FireEvent checks this, but calling this
			// method directly with no subscribers dereferences a null delegate.
			this.beforeAppointmentEditedHandler(this, e);
		}

		#endregion BeforeAppointmentEdited

		#region AfterAppointmentEdited

		/// <summary> 
		/// Event occurs when an Appointment as been edited and the edit has been committed.
		/// </summary>
		/// <remarks>
		/// <para class="body">
		/// Firing of this event can be controled be using the <see cref="EventManager"/> object.
		/// </para>
		/// </remarks>
		[ LocalizedDescription("LD_UltraDayView_E_AfterAppointmentEdited") ]
		public event AfterAppointmentEditedEventHandler AfterAppointmentEdited
		{ 
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			add
			{ 
				afterAppointmentEditedHandler += value;
			} 

			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			remove
			{ 
				afterAppointmentEditedHandler -= value;
			} 
			
		}
		private AfterAppointmentEditedEventHandler afterAppointmentEditedHandler;

		/// <summary>
		/// Fires the AfterAppointmentEdited event
		/// </summary>
		/// <param name="e">AppointmentEventArgs object</param>
		protected virtual void OnAfterAppointmentEdited(AppointmentEventArgs e)
		{
			if (null == e)
				throw new System.ArgumentNullException( SR.GetString("LE_ArgumentNullException_59"), SR.GetString("LE_ArgumentNullException_61"));

			// As with the other On* methods, this expects at least one subscriber, which FireEvent
			// checks before calling it.
			this.afterAppointmentEditedHandler(this, e);
		}

		#endregion AfterAppointmentEdited

		#region BeforeAppointmentsMoved
        /// <summary>
        /// Event occurs when Appointments are about to be moved (by dragging) to a new TimeSlot.
        /// </summary>
        /// <remarks>
        /// <para class="body">
        /// Firing of this event can be controled be using the <see cref="EventManager"/> object.
        /// </para>
        /// </remarks>
		[ LocalizedDescription("LD_UltraDayView_E_BeforeAppointmentsMoved") ]
		public event BeforeAppointmentsMovedEventHandler BeforeAppointmentsMoved
		{ 
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			add
			{ 
				beforeAppointmentsMovedHandler += value;
			} 

			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			remove
			{ 
				beforeAppointmentsMovedHandler -= value;
			} 		
		}
        private BeforeAppointmentsMovedEventHandler beforeAppointmentsMovedHandler;

		/// <summary>
		/// Fires the BeforeAppointmentsMoved event
		/// </summary>
		/// <param name="e">CancelableAppointmentsEventArgs object</param>
		protected virtual void OnBeforeAppointmentsMoved(CancelableAppointmentsEventArgs e)
		{
			if (null == e)
				throw new System.ArgumentNullException( SR.GetString("LE_ArgumentNullException_59"), SR.GetString("LE_ArgumentNullException_62"));

			this.beforeAppointmentsMovedHandler(this, e);
		}

		#endregion BeforeAppointmentsMoved

        #region AfterAppointmentsMoved
		/// <summary> 
		/// Event occurs after Appointments have been moved to a new TimeSlot.
		/// </summary>
		/// <remarks>
		/// <para class="body">
		/// Firing of this event can be controled be using the <see cref="EventManager"/> object.
		/// </para>
		/// </remarks>
		[ LocalizedDescription("LD_UltraDayView_E_AfterAppointmentsMoved") ]
		public event AfterAppointmentsMovedEventHandler AfterAppointmentsMoved
		{ 
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			add
			{ 
				afterAppointmentsMovedHandler += value;
			} 

			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			remove
			{ 
				afterAppointmentsMovedHandler -= value;
			} 
			
		}
        private AfterAppointmentsMovedEventHandler afterAppointmentsMovedHandler;

		/// <summary>
		/// Fires the AfterAppointmentsMoved event.
		/// </summary>
		/// <param name="e">AfterAppointmentsMovedEventArgs object</param>
		protected virtual void OnAfterAppointmentsMoved ( AfterAppointmentsMovedEventArgs e)
		{
			if (null == e)
				throw new System.ArgumentNullException( SR.GetString("LE_ArgumentNullException_59"), SR.GetString("LE_ArgumentNullException_63"));

			this.afterAppointmentsMovedHandler(this, e);
		}

		#endregion AfterAppointmentsMoved

		#region BeforeAppointmentResized
		/// <summary>
		/// Event occurs when an appointment is about to be resized (by clicking on its leading or trailing edge and dragging)
		/// </summary>
		/// <remarks>
		/// <para class="body">
		/// Firing of this event can be controled be using the <see cref="EventManager"/> object.
		/// </para>
		/// </remarks>
		[ LocalizedDescription("LD_UltraDayView_E_BeforeAppointmentResized") ]
		public event BeforeAppointmentResizedEventHandler BeforeAppointmentResized
		{ 
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			add
			{ 
				beforeAppointmentResizedHandler += value;
			} 

			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			remove
			{ 
				beforeAppointmentResizedHandler -= value;
			} 		
		}
        private BeforeAppointmentResizedEventHandler beforeAppointmentResizedHandler;

		/// <summary>
		/// Fires the BeforeAppointmentResized event
		/// </summary>
		/// <param name="e">BeforeAppointmentResizedEventArgs object</param>
		protected virtual void OnBeforeAppointmentResized(BeforeAppointmentResizedEventArgs e)
		{
			if (null == e)
				throw new System.ArgumentNullException( SR.GetString("LE_ArgumentNullException_59"), SR.GetString("LE_ArgumentNullException_64"));

			this.beforeAppointmentResizedHandler(this, e);
		}

		#endregion BeforeAppointmentResized

		#region AfterAppointmentResized
		/// <summary>
		/// event AfterAppointmentResized fires after appointment was resized on page.
		/// </summary>
		/// <remarks>
		/// <para class="body">
		/// Firing of this event can be controled be using the <see cref="EventManager"/> object.
		/// </para>
		/// </remarks>
		[ LocalizedDescription("LD_UltraDayView_E_AfterAppointmentResized") ]
		public event AfterAppointmentResizedEventHandler AfterAppointmentResized
		{ 
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			add
			{ 
				afterAppointmentResizedHandler += value;
			} 

			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			remove
			{ 
				afterAppointmentResizedHandler -= value;
			} 
			
		}
        private AfterAppointmentResizedEventHandler afterAppointmentResizedHandler;

		/// <summary>
		/// Fires the AfterAppointmentResized event.
		/// </summary>
		/// <param name="e">AppointmentEventArgs object</param>
		protected virtual void OnAfterAppointmentResized(AppointmentEventArgs e)
		{
			if (null == e)
				throw new System.ArgumentNullException( SR.GetString("LE_ArgumentNullException_59"), SR.GetString("LE_ArgumentNullException_65"));

			this.afterAppointmentResizedHandler(this, e);
		}

		#endregion AfterAppointmentResized

		#region BeforeTimeSlotSelectionChanged
		/// <summary>
		/// Event occurs when the TimeSlot selection is about to be changed.
		/// </summary>
		/// <remarks>
		/// <para class="body">
		/// Firing of this event can be controled be using the <see cref="EventManager"/> object.
		/// </para>
		/// </remarks>
		[ LocalizedDescription("LD_UltraDayView_E_BeforeTimeSlotSelectionChanged") ]
		public event BeforeTimeSlotSelectionChangedEventHandler BeforeTimeSlotSelectionChanged
		{ 
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			add
			{ 
				beforeTimeSlotSelectionChangedHandler += value;
			} 

			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			remove
			{ 
				beforeTimeSlotSelectionChangedHandler -= value;
			} 		
		}
        private BeforeTimeSlotSelectionChangedEventHandler beforeTimeSlotSelectionChangedHandler;

		/// <summary>
		/// Fires the BeforeTimeSlotSelectionChanged event
		/// </summary>
		/// <param name="e">BeforeTimeSlotSelectionChangedEventArgs object</param>
		protected virtual void OnBeforeTimeSlotSelectionChanged(BeforeTimeSlotSelectionChangedEventArgs e)
		{
			if (null == e)
				throw new System.ArgumentNullException( SR.GetString("LE_ArgumentNullException_59"), SR.GetString("LE_ArgumentNullException_66"));

			this.beforeTimeSlotSelectionChangedHandler(this, e);
		}

		#endregion BeforeTimeSlotSelectionChanged

		#region AfterTimeSlotSelectionChanged
		/// <summary>
		/// Event occurs after the TimeSlot selection has changed.
		/// </summary>
		/// <remarks>
		/// <para class="body">
		/// Firing of this event can be controled be using the <see cref="EventManager"/> object.
		/// </para>
		/// </remarks>
		[ LocalizedDescription("LD_UltraDayView_E_AfterTimeSlotSelectionChanged") ]
		public event AfterTimeSlotSelectionChangedEventHandler AfterTimeSlotSelectionChanged
		{ 
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			add
			{ 
				afterTimeSlotSelectionChangedHandler += value;
			} 

			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			remove
			{ 
				afterTimeSlotSelectionChangedHandler -= value;
			} 
			
		}
        private AfterTimeSlotSelectionChangedEventHandler afterTimeSlotSelectionChangedHandler;

		/// <summary>
		/// Fires the AfterTimeSlotSelectionChanged event
		/// </summary>
		/// <param name="e">EventArgs object</param>
		protected virtual void OnAfterTimeSlotSelectionChanged(EventArgs e)
		{
			if (null == e)
				throw new System.ArgumentNullException( SR.GetString("LE_ArgumentNullException_59"), SR.GetString("LE_ArgumentNullException_67"));

			this.afterTimeSlotSelectionChangedHandler(this, e);
		}

		#endregion AfterTimeSlotSelectionChanged

		#region BeforeAppointmentToolTipDisplayed

		/// <summary><para>
		/// Event occurs when the tool tip for the appointment is about to be displayed.
		/// </para></summary>
		/// <remarks>
		/// <para class="body">
		/// Firing of this event can be controled be using the <see cref="EventManager"/> object.
		/// </para>
		/// </remarks>
		[ LocalizedDescription("LD_UltraDayView_E_BeforeAppointmentToolTipDisplayed") ]
		public event BeforeAppointmentToolTipDisplayedEventHandler BeforeAppointmentToolTipDisplayed
		{ 
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			add
			{ 
				beforeAppointmentToolTipDisplayedHandler += value;
			} 

			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			remove
			{ 
				beforeAppointmentToolTipDisplayedHandler -= value;
			} 		
		}
        private BeforeAppointmentToolTipDisplayedEventHandler beforeAppointmentToolTipDisplayedHandler;

		/// <summary>
		/// Fires the BeforeAppointmentToolTipDisplayed event
		/// </summary>
		/// <param name="e">BeforeAppointmentToolTipDisplayedEventArgs object</param>
		protected virtual void OnBeforeAppointmentToolTipDisplayed(BeforeAppointmentToolTipDisplayedEventArgs e)
		{
			if (null == e)
				throw new System.ArgumentNullException( SR.GetString("LE_ArgumentNullException_59"), SR.GetString("LE_ArgumentNullException_68"));

			this.beforeAppointmentToolTipDisplayedHandler(this, e);
		}


		#endregion BeforeAppointmentToolTipDisplayed

        #region BeforeAppointmentsDeleted
		/// <summary>
		/// Event occurs when Appointment(s) are about to be deleted.
		/// </summary>
		/// <remarks>
		/// <para class="body">
		/// Firing of this event can be controled be using the <see cref="EventManager"/> object.
		/// </para>
		/// </remarks>
		[ LocalizedDescription("LD_UltraDayView_E_BeforeAppointmentsDeleted") ]
		public event BeforeAppointmentsDeletedEventHandler BeforeAppointmentsDeleted
		{ 
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			add
			{ 
				beforeAppointmentsDeletedHandler += value;
			} 

			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			remove
			{ 
				beforeAppointmentsDeletedHandler -= value;
			} 		
		}
		private BeforeAppointmentsDeletedEventHandler beforeAppointmentsDeletedHandler;

		/// <summary>
		/// Fires the BeforeAppointmentsDeleted event
		/// </summary>
		/// <param name="e">BeforeAppointmentsDeletedEventArgs object</param>
		protected virtual void OnBeforeAppointmentsDeleted(BeforeAppointmentsDeletedEventArgs e)
		{
			if (null == e)
				throw new System.ArgumentNullException( SR.GetString("LE_ArgumentNullException_59"), SR.GetString("LE_ArgumentNullException_69"));

			this.beforeAppointmentsDeletedHandler(this, e);
		}

		#endregion

        #region AfterAppointmentsDeleted
		/// <summary>
		/// Event occurs after Appointment(s) have been deleted.
		/// </summary>
		/// <remarks>
		/// <para class="body">
		/// Firing of this event can be controled be using the <see cref="EventManager"/> object.
		/// </para>
		/// </remarks>
		[ LocalizedDescription("LD_UltraDayView_E_AfterAppointmentsDeleted") ]
		public event AfterAppointmentsDeletedEventHandler AfterAppointmentsDeleted
		{ 
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			add
			{ 
				afterAppointmentsDeletedHandler += value;
			} 

			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			remove
			{ 
				afterAppointmentsDeletedHandler -= value;
			} 
			
		}
        private AfterAppointmentsDeletedEventHandler afterAppointmentsDeletedHandler;

		/// <summary>
		/// Fires the AfterAppointmentsDeleted event
		/// </summary>
		/// <param name="e">EventArgs object</param>
		protected virtual void OnAfterAppointmentsDeleted(EventArgs e)
		{
			if (null == e)
				throw new System.ArgumentNullException( SR.GetString("LE_ArgumentNullException_59"), SR.GetString("LE_ArgumentNullException_70"));

			this.afterAppointmentsDeletedHandler(this, e);
		}

		#endregion // AfterAppointmentsDeleted

		#region BeforeScroll
		/// <summary>
		/// Event occurs before the view is scrolled.
		/// </summary>
		/// <remarks>
		/// <para class="body">
		/// Firing of this event can be controled be using the <see cref="EventManager"/> object.
		/// </para>
		/// </remarks>
		[ LocalizedDescription("LD_UltraDayView_E_BeforeScroll") ]
		public event BeforeDayViewScrollEventHandler BeforeScroll
		{ 
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			add
			{ 
				beforeScrollHandler += value;
			} 

			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			remove
			{ 
				beforeScrollHandler -= value;
			} 		
		}
        private BeforeDayViewScrollEventHandler beforeScrollHandler;

		/// <summary>
		/// Fires the BeforeScroll event
		/// </summary>
		/// <param name="e">BeforeDayViewScrollEventArgs object</param>
		protected virtual void OnBeforeScroll(BeforeDayViewScrollEventArgs e)
		{
			if (null == e)
				throw new System.ArgumentNullException( SR.GetString("LE_ArgumentNullException_59"), SR.GetString("LE_ArgumentNullException_71"));

			this.beforeScrollHandler(this, e);
		}

		#endregion BeforeScroll

		#region AfterScroll
		/// <summary>
		/// Event occurs after the view has been scrolled.
		/// </summary>
		/// <remarks>
		/// <para class="body">
		/// Firing of this event can be controled be using the <see cref="EventManager"/> object.
		/// </para>
		/// </remarks>
		[ LocalizedDescription("LD_UltraDayView_E_AfterScroll") ]
		public event AfterDayViewScrollEventHandler AfterScroll
		{ 
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			add
			{ 
				afterScrollHandler += value;
			} 

			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			remove
			{ 
				afterScrollHandler -= value;
			} 
			
		}
        private AfterDayViewScrollEventHandler afterScrollHandler;

		/// <summary>
		/// Fires the AfterScroll event
		/// </summary>
		/// <param name="e">AfterDayViewScrollEventArgs object</param>
		protected virtual void OnAfterScroll(AfterDayViewScrollEventArgs e)
		{
			if (null == e)
				throw new System.ArgumentNullException( SR.GetString("LE_ArgumentNullException_59"), SR.GetString("LE_ArgumentNullException_72"));

			this.afterScrollHandler(this, e);
		}

		#endregion // AfterScroll

		#region InitializeVisibleDay
		/// <summary>
		/// Event fires when Visible Day is about to get initialized or loaded or prepared to display.
		/// </summary>
		/// <remarks>
		/// <para class="body">
		/// This event fires right before the visible day is about to getting loaded. Serves
		///	as an indication to modifying the visible day with your own
		///	property settings specific to this visible day. Eg. Caption, Foreground ... etc.
		///	This event does not contribute to appointments in anyway, also, time slots are fixed
		///	for all visible days.
		/// </para>
		/// <para class="body">
		/// Firing of this event can be controled be using the <see cref="EventManager"/> object.
		/// </para>
		/// </remarks>
		[ LocalizedDescription("LD_UltraDayView_E_InitializeVisibleDay") ]
		public event InitializeVisibleDayEventHandler	InitializeVisibleDay
		{ 
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			add
			{ 
				initializeVisibleDayHandler += value;
			} 

			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			remove
			{ 
				initializeVisibleDayHandler -=value;
			} 
			
		}
        private InitializeVisibleDayEventHandler initializeVisibleDayHandler;

		/// <summary>
		/// Fires the InitializeVisibleDay event.
		/// </summary>
		/// <param name="e">VisibleDayEventArgs object.</param>
		protected virtual void OnInitializeVisibleDay( VisibleDayEventArgs e)
		{
			if (null == e)
				throw new System.ArgumentNullException( SR.GetString("LE_ArgumentNullException_59"), SR.GetString("LE_ArgumentNullException_72"));

			this.initializeVisibleDayHandler(this, e);	
		}
		#endregion 
        #endregion Events
    }

	#endregion UltraDayView
}
