using System;
using System.ComponentModel;
using System.Security;
using System.Security.Permissions;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win;
using System.ComponentModel.Design;
using Infragistics.Win.UltraWinSchedule.DayView;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// Represents a single day view.
	/// </summary>
	public partial class UltraDayView : UltraScheduleControlBase, ISelectionManager, ISilentTextBoxOwner, IEmbeddableEditorOwner, IUltraLicensedComponent
	{
		/// <summary>
		/// Determines whether an Appearance property has been set for the selected time slots.
		/// </summary>
		[
			DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		[
		Browsable(false)
		]
		public bool HasSelectedTimeSlotAppearance
		{
			get
			{
                return this.selectedTimeSlotAppearanceHolder != null && this.selectedTimeSlotAppearanceHolder.HasAppearance;
			}
		}

		/// <summary>
		/// Used by Infragistics internally to determine if the SelectedTimeSlotAppearance property has been modified in 
		/// manner that requires it to be persisted.
		/// </summary>
		protected bool ShouldSerializeSelectedTimeSlotAppearance()
		{
			return this.HasSelectedTimeSlotAppearance &&
				this.selectedTimeSlotAppearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Resets the value of the Appearance property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetSelectedTimeSlotAppearance()
		{	
			if ( this.HasSelectedTimeSlotAppearance )
				this.selectedTimeSlotAppearanceHolder.Reset();
		}

		/// <summary>
		/// Returns a SelectedTimeSlot object that defines the currently selected time slots.
		/// </summary>
		[
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		[
		Browsable(false)
		]
		public SelectedTimeSlotRange SelectedTimeSlotRange
		{
			get
			{
				// The selection range is created lazily with default values, so this getter never
				// returns null.
				if ( this.selectedTimeSlotRange == null )
					this.SetDefaultSelectedTimeSlotRange();

				return this.selectedTimeSlotRange;
			}
		}

		// Returns the VisibleDaysCollection associated with this control. Items in this collection 
		// must also be added to the parent collection, which is returned by VisibleDays. Changes made to
		// calendar properties of items in this collection will be stored in the parent Visible days collection. 
		[
		LocalizedDescription("LD_UltraDayView_P_SelectedVisibleDays"),
		LocalizedCategory("LC_Misc"),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
		Browsable(false)
		]
		public VisibleDaysCollection SelectedVisibleDays
		{
			get
			{
				if ( this.selectedVisibleDays == null )
					this.selectedVisibleDays = new VisibleDaysCollection ( this );

				return this.selectedVisibleDays;
			}
		}

		/// <summary>
		/// Returns a reference to the Appearance being used by the time slot descriptor area and determines whether the Appearance is defined.
		/// </summary>
		[
		LocalizedDescription("LD_UltraDayView_P_TimeSlotDescriptorAppearance"),
		LocalizedCategory("LC_Appearance"),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content)			
		]
		public AppearanceBase TimeSlotDescriptorAppearance
		{
			get
			{
				// If the appearance holder hasn't been set yet, create one
				//
				if ( this.timeSlotDescriptorAppearanceHolder == null )
				{
					// The holder is created and its change handler attached on first access, so
					// any change to the returned appearance still reaches this control.
					this.timeSlotDescriptorAppearanceHolder = new AppearanceHolder();

					this.timeSlotDescriptorAppearanceHolder.SubObjectPropChanged += new PropChangeEventHandler( this.SubObjectPropChangeHandler );
				}

				// The holder's collection is reassigned on every access so it follows the
				// control's current Appearances collection.
				this.timeSlotDescriptorAppearanceHolder.Collection = this.Appearances;

				return this.timeSlotDescriptorAppearanceHolder.Appearance;
			}

			set
			{
				// The setter proceeds when no holder exists, when the holder has no appearance, or
				// when the value differs. Setting the same appearance again therefore only
				// notifies if none was set before.
				if ( this.timeSlotDescriptorAppearanceHolder == null || !this.timeSlotDescriptorAppearanceHolder.HasAppearance || value != this.timeSlotDescriptorAppearanceHolder.Appearance )
				{
					if ( this.timeSlotDescriptorAppearanceHolder == null )
					{
						this.timeSlotDescriptorAppearanceHolder = new AppearanceHolder();

						this.timeSlotDescriptorAppearanceHolder.SubObjectPropChanged += new PropChangeEventHandler( this.SubObjectPropChangeHandler );
					}

					this.timeSlotDescriptorAppearanceHolder.Collection = this.Appearances;

					this.timeSlotDescriptorAppearanceHolder.Appearance = value;

					// Notify listeners that the control has been modified
					//
					this.Invalidate();

					this.NotifyPropChange(PropertyIds.TimeSlotDescriptorAppearance);
				}
			}
		}

		/// <summary>
		/// Determines whether an Appearance property has been set for the time slot descriptor area.
		/// </summary>
		[
			Browsable(false),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public bool HasTimeSlotDescriptorAppearance
		{
			get
			{
				return this.timeSlotDescriptorAppearanceHolder != null && this.timeSlotDescriptorAppearanceHolder.HasAppearance;
			}
		}

		/// <summary>
		/// Used by Infragistics internally to determine if the Appearance property has been modified in 
		/// manner that requires it to be persisted.
		/// </summary>
		protected bool ShouldSerializeTimeSlotDescriptorAppearance()
		{
			return this.HasTimeSlotDescriptorAppearance &&
				this.timeSlotDescriptorAppearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Resets the value of the Appearance property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetTimeSlotDescriptorAppearance()
		{	
			if ( this.HasTimeSlotDescriptorAppearance )
				this.timeSlotDescriptorAppearanceHolder.Reset();
		}

		// Gets or sets the value that determines how many minutes 
		// each time slot represents.
		[LocalizedCategory("LC_Appearance"),
		LocalizedDescription("LD_UltraDayView_P_TimeSlotInterval")]
		public TimeSlotInterval TimeSlotInterval
		{
			get 
			{
				return this.timeSlotInterval;
			}
			set
			{
				if ( value != this.timeSlotInterval )
				{					
					// An undefined enum value, such as a cast integer, is rejected before any
					// state changes.
					if ( !Enum.IsDefined(typeof(TimeSlotInterval), value) )
						throw new ArgumentException();

					this.timeSlotInterval = value;

					// A time slot collection built for the old interval is dropped so the
					// TimeSlots getter rebuilds it with the new interval. Its handler is detached
					// first so the discarded collection no longer raises change notifications into
					// this control.
					if ( this.timeSlots != null && this.timeSlots.TimeSlotInterval != value )
					{
						this.timeSlots.SubObjectPropChanged -= new PropChangeEventHandler( this.SubObjectPropChangeHandler );
						this.timeSlots = null;
					}

					// Slot count and slot heights depend on the interval, so scroll metrics,
					// descriptor area size, header height and slot height are all marked dirty
					// before the layout is rebuilt.
					this.ResetScrollbarMetrics();
					this.TimeSlotDescriptorAreaMetrics.WidthDirty = true;
					this.TimeSlotDescriptorAreaMetrics.HeightDirty = true;
					this.dayHeaderHeightDirty = true;
					this.timeSlotHeightDirty = true;
					this.ControlUIElement.DirtyChildElements();

					this.NotifyPropChange( PropertyIds.TimeSlotInterval);

					

				}				
			}
		}

		/// <summary>
		/// Used by Infragistics internally to determine if the TimeSlotInterval property has been modified in 
		/// manner that requires it to be persisted.
		/// </summary>
		protected bool ShouldSerializeTimeSlotInterval()
		{
			return this.timeSlotInterval != TimeSlotInterval.FifteenMinutes;
		}

		/// <summary>
		/// Resets the value of the TimeSlotInterval property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetTimeSlotInterval()
		{
			this.TimeSlotInterval = TimeSlotInterval.FifteenMinutes;
		}

		/// <summary>
		/// Returns a reference to the TimeSlotsCollection.
		/// </summary>
		[
		LocalizedCategory("LC_Appearance"),
		LocalizedDescription("LD_UltraDayView_P_TimeSlots"),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
		Browsable(false)
		]
		public TimeSlotsCollection TimeSlots
		{	
			get
			{
				// When items are added during deserialization, the item should be
				// sited so that it can listen for property changes on the container
				//
				if ( timeSlots == null )
				{
					// The collection is created lazily from the current interval. A change to
					// TimeSlotInterval discards it so the next access rebuilds it with the new
					// interval.
					timeSlots = new TimeSlotsCollection(this, this.timeSlotInterval);
					this.timeSlots.SubObjectPropChanged += new PropChangeEventHandler(this.SubObjectPropChangeHandler);
				}
	
				return timeSlots;
			}
		}

		/// <summary>
		/// Returns the main UI element
		/// </summary>
		[
		Browsable(false), 
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public Infragistics.Win.UltraWinSchedule.DayView.UltraDayViewUIElement UIElement
		{
			get
			{
				return this.mainElement;
			}
		}

		// Returns the VisibleDaysCollection associated with this control. Only days in this collection are sited
		// by this control. Changes made to calendar properties of items in this collection will update corresponding
		// calendar properties for this control. 
		[
		LocalizedCategory("LC_Misc"),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
		Browsable(false)
		]
		public VisibleDaysCollection VisibleDays
		{
			get
			{
				if ( this.visibleDays == null )
				{
					// On first access the visible days collection is seeded with the calendar's
					// active day, so it is never empty on creation.
					this.visibleDays = new VisibleDaysCollection ( this );
					this.visibleDays.SubObjectPropChanged += new PropChangeEventHandler( this.SubObjectPropChangeHandler );
					// The change handler is attached before the active day is added.
					this.visibleDays.Add (CalendarInfo.ActiveDay);
				}

				return this.visibleDays;
			}
		}

		/// <summary>
		/// Returns a reference to the Appearance being used to display the working time slots and determines whether the Appearance is defined.
		/// </summary>
		[
		LocalizedDescription("LD_UltraDayView_P_WorkingHourTimeSlotAppearance"),
		LocalizedCategory("LC_Appearance"),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content)			
		]
		public AppearanceBase WorkingHourTimeSlotAppearance
		{
			get
			{
				// If the appearance holder hasn't been set yet, create one
				//
				if ( this.workingHourTimeSlotAppearanceHolder == null )
				{
					// The same lazy creation is used here, so the getter always returns a non-null
					// appearance object.
					this.workingHourTimeSlotAppearanceHolder = new AppearanceHolder();

					this.workingHourTimeSlotAppearanceHolder.SubObjectPropChanged += new PropChangeEventHandler( this.SubObjectPropChangeHandler );
				}

				this.workingHourTimeSlotAppearanceHolder.Collection = this.Appearances;

				return this.workingHourTimeSlotAppearanceHolder.Appearance;
			}

			set
			{
				// The same guard applies as for the descriptor appearance: setting an identical
				// appearance only does work when none is set yet.
				if ( this.workingHourTimeSlotAppearanceHolder == null || !this.workingHourTimeSlotAppearanceHolder.HasAppearance || value != this.workingHourTimeSlotAppearanceHolder.Appearance )
				{
					if ( this.workingHourTimeSlotAppearanceHolder == null )
					{
						this.workingHourTimeSlotAppearanceHolder = new AppearanceHolder();

						this.workingHourTimeSlotAppearanceHolder.SubObjectPropChanged += new PropChangeEventHandler( this.SubObjectPropChangeHandler );
					}

					this.workingHourTimeSlotAppearanceHolder.Collection = this.Appearances;

					this.workingHourTimeSlotAppearanceHolder.Appearance = value;

					// Notify listeners that the control has been modified
					//
					this.Invalidate();

					this.NotifyPropChange(PropertyIds.WorkingHourTimeSlotAppearance);
				}
			}
		}

		/// <summary>
		/// Determines whether an Appearance property has been set for the working hour time slots.
		/// </summary>
		[
			Browsable(false),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public bool HasWorkingHourTimeSlotAppearance
		{
			get
			{
				return this.workingHourTimeSlotAppearanceHolder != null && this.workingHourTimeSlotAppearanceHolder.HasAppearance;
			}
		}

		/// <summary>
		/// Used by Infragistics internally to determine if the Appearance property has been modified in 
		/// manner that requires it to be persisted.
		/// </summary>
		protected bool ShouldSerializeWorkingHourTimeSlotAppearance()
		{
			return this.HasWorkingHourTimeSlotAppearance &&
				this.workingHourTimeSlotAppearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Resets the value of the Appearance property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetWorkingHourTimeSlotAppearance()
		{	
			if ( this.HasWorkingHourTimeSlotAppearance )
				this.workingHourTimeSlotAppearanceHolder.Reset();
		}

		/// <summary>
		/// Returns or sets the EmbeddableEditorBase object that serves as the embedabble editor of the control.
		/// </summary>
		[
			DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
			Browsable( false )
		]
		public EmbeddableEditorBase AppointmentEditor
		{
			get 
			{ 
				return appointmentEditor; 
			}
			set
			{
				if(value != this.appointmentEditor)
				{
					this.appointmentEditor = value;
					this.NotifyPropChange( PropertyIds.AppointmentEditor );
				}
			}
		}

		/// <summary>
		/// Resets the value of the EmbeddableEditor property to its default value (null).
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetAppointmentEditor( )
		{	
			this.AppointmentEditor = null;
		}

		/// <summary>
		/// Used by Infragistics internally to determine if the AppointmentEditor property has been modified in 
		/// manner that requires it to be persisted.
		/// </summary>
		public bool ShouldSerializeAppointmentEditor()
		{
			return ( this.appointmentEditor != null );
		}

		/// <summary>
		/// Returns or sets the ParentControl object that serves as the embedabble editors parent control.
		/// </summary>
		[
		LocalizedCategory("LC_Behavior"),
		LocalizedDescription("LDR_P_AppointmentEditorControl"),
		TypeConverter(typeof(EmbeddableEditorBase.EmbeddableEditorControlConverter)),
		]
		public Control AppointmentEditorControl
		{
			get 
			{
				// Only attempt to find the embeddable editor control if we are not initializing since
				// we can't assume that the parent control is necessarily set yet. This can happen if the
				// control is alone on a form.
				//
				if ( null == this.appointmentEditorControl && null != this.appointmentEditorControlName 
					&& ! this.IsInitializing && ! this.Disposing && ! this.IsDisposed )
				{
					// By asserting UIPermission(UIPermissionWindow.AllWindows) permission, we can get
					// this to work in fully trusted scenarios. Otherwise, use of the Find
					// control by name from the container control should be avoided.
					//
					try
					{
						// The assertion lets the name lookup through the form run in fully trusted
						// callers. If it is denied, the SecurityException is swallowed and the
						// getter returns the current value, which may be null.
						UIPermission perm = new UIPermission( UIPermissionWindow.AllWindows );
						perm.Assert( );

						// The FindForm doesn't search the contained controls if the parent of the controls
						// is null which is what is going to happen when the control is being 
						// initialized. To find the contained controls, use our own version which searches
						// contained controls in addition to using the FindForm.. 
						//
						Control editorControl = Utilities.FindContainedControlByName( this.FindForm( ), this.appointmentEditorControlName );
						
						// A control with the matching name is kept only if it provides an
						// embeddable editor. Otherwise it is ignored.
						if ( editorControl is IProvidesEmbeddableEditor )
							this.appointmentEditorControl = editorControl;

						// We have found the control by name. Set the appointmentEditorControlName to null
						// so that from now on we will just use the appointmentEditorControl object directly
						// and not reset it to null based on the name. The control will now be resetted 
						// only if the appointmentEditorControl is null.
						//
						this.appointmentEditorControlName = null;
					}
					catch ( SecurityException )
					{
					}
				}

				return this.appointmentEditorControl;
			}
			set
			{
				if ( value != this.appointmentEditorControl )
				{
					// Null clears the editor control. Any other control must provide an embeddable
					// editor or the setter throws.
					if (null != value && !(value is IProvidesEmbeddableEditor))
						throw new ArgumentException( SR.GetString( "LER_Exception_EditorControl", value.Name ) );

					this.appointmentEditorControl = value;
					// Setting the control directly clears any stored name, so a later get does not
					// try to resolve the name again.
					this.appointmentEditorControlName = null;

					this.NotifyPropChange( PropertyIds.AppointmentEditorControl );
				}
			}
		}

		/// <summary>
		/// Resets the value of the AppointmentEditorControl property to its default value (null).
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetAppointmentEditorControl( )
		{	
			this.AppointmentEditorControl = null;
		}

		/// <summary>
		/// Used by Infragistics internally to determine if the AppointmentEditorControl property has been modified in 
		/// manner that requires it to be persisted.
		/// </summary>
		public bool ShouldSerializeAppointmentEditorControl()
		{
			return ( this.appointmentEditorControl != null );
		}

		/// <summary>
		/// Returns a value indicating whether an Editor is currently being displayed.
		/// </summary>
		[
		Browsable( false ),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public bool IsInEditMode
		{
			get 
			{
				return this.EditorInfoProvider.IsInEditMode;
			}
		}

		/// <summary>
		/// Returns or sets a value that determines when to show the OK and Cancel buttons on the editor associated with this appointment. 
		/// </summary>
		[
		LocalizedCategory("LC_Behavior"),
		LocalizedDescription("LDR_P_ShowEditorButtons")
		]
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
					if( !Enum.IsDefined( typeof( ShowEditorButtons ), value ) )
						throw new ArgumentException( "Invalid ShowEditorButtons value." );

					this.showEditorButtons = value;

					this.NotifyPropChange( PropertyIds.ShowEditorButtons );

					

					if (this.ControlUIElement != null)		
						this.ControlUIElement.DirtyChildElements( true );
				}
			}
		}

		/// <summary>
		/// Resets the value of the ShowEditorButtons property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetShowEditorButtons()
		{	
			this.ShowEditorButtons = UltraDayView.defaultShowEditorButtons;
		}

		/// <summary>
		/// Used by Infragistics internally to determine if the ShowEditorButtons property has been modified in 
		/// manner that requires it to be persisted.
		/// </summary>
		protected bool ShouldSerializeShowEditorButtons()
		{
			return this.showEditorButtons != UltraDayView.defaultShowEditorButtons;
		}

		/// <summary>
		/// Returns or sets the string to be displayed as an additional time zone handler.
		/// </summary>
		[
		LocalizedCategory("LC_Appearance"),
		LocalizedDescription("LD_UltraDayView_P_AdditionalTimeZoneLabel")
		]
		public string AdditionalTimeZoneLabel
		{
			get
			{
				// A null label is stored as an empty string, so the getter never returns null and
				// the serialization check can read Length directly.
				if ( null == this.additionalTimeZoneLabel )
					this.additionalTimeZoneLabel = string.Empty;

				return this.additionalTimeZoneLabel;
			}
			set
			{
				if ( value != this.additionalTimeZoneLabel )
				{
					this.additionalTimeZoneLabel = value;
					this.NotifyPropChange( PropertyIds.AdditionalTimeZoneLabel );

					

					if (this.ControlUIElement != null)		
						this.ControlUIElement.DirtyChildElements( true );
				}
			}
		}

		/// <summary>
		/// Used by Infragistics internally to determine if the AdditionalTimeZoneLabel property has been modified in 
		/// manner that requires it to be persisted.
		/// </summary>
		protected bool ShouldSerializeAdditionalTimeZoneLabel()
		{
			return this.AdditionalTimeZoneLabel.Length > 0;
		}

		/// <summary>
		/// Resets the value of the AdditionalTimeZoneLabel property to its default value (string.Empty).
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetAdditionalTimeZoneLabel()
		{	
			this.AdditionalTimeZoneLabel = string.Empty;
		}

		/// <summary>
		/// Returns or sets the string to be displayed as the current time zone handler.
		/// </summary>
		[
		LocalizedCategory("LC_Appearance"),
		LocalizedDescription("LD_UltraDayView_P_CurrentTimeZoneLabel")
		]
		public string CurrentTimeZoneLabel
		{
			get
			{
				// Same rule as for the additional label: null is normalized to an empty string on
				// read.
				if ( null == this.currentTimeZoneLabel )
					this.currentTimeZoneLabel = string.Empty;

				return this.currentTimeZoneLabel;
			}
			set
			{
				if ( value != this.currentTimeZoneLabel )
				{
					this.currentTimeZoneLabel = value;
					this.NotifyPropChange( PropertyIds.CurrentTimeZoneLabel );

					

					if (this.ControlUIElement != null)		
						this.ControlUIElement.DirtyChildElements( true );
				}
			}
		}

		/// <summary>
		/// Used by Infragistics internally to determine if the CurrentTimeZoneLabel property has been modified in 
		/// manner that requires it to be persisted.
		/// </summary>
		protected bool ShouldSerializeCurrentTimeZoneLabel()
		{
			return this.CurrentTimeZoneLabel.Length > 0;
		}

		/// <summary>
		/// Resets the value of the CurrentTimeZoneLabel property to its default value (string.Empty).
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetCurrentTimeZoneLabel()
		{	
			this.CurrentTimeZoneLabel = string.Empty;
		}

		/// <summary>
		/// Returns or sets the a value that that represents the addition utc offset for the additional time zone.  
		/// The original time zone utc offset is in relation to UTC, the time of additional time zone would be calculated 
		/// as the (local additional time zone UTC offset + AdditionalTimeZoneUtcOffset). 
		/// </summary>
		[
		LocalizedCategory("LC_Behavior"),
		LocalizedDescription("LD_UltraDayView_P_AdditionalTimeZoneUtcOffset"),
		TypeConverter(typeof(TimeZoneUtcOffsetTypeConverter)),
		Editor(typeof(TimeZoneUtcOffsetTypeEditor), typeof(System.Drawing.Design.UITypeEditor))
		]
		public System.TimeSpan AdditionalTimeZoneUtcOffset
		{
			get
			{
				return this.additionalTimeZoneUtcOffset;
			}
			set
			{
				if ( value != this.additionalTimeZoneUtcOffset )
				{
					// Only the Hours component of the offset is checked, so the allowed range is
					// -13 to +12 whole hours. Extra minutes within those hours pass. For example,
					// 12:30 has Hours 12 and is accepted.
					if ( ( value.Hours > 12) || ( value.Hours < -13) )
						throw new System.Exception( SR.GetString( "LE_UltraDayView_AdditionalTimeZoneUtcOffset_InvalidTimeSpan" ) );

					this.additionalTimeZoneUtcOffset = value;
					this.NotifyPropChange( PropertyIds.AdditionalTimeZoneUtcOffset );

					

					if (this.ControlUIElement != null)		
						this.ControlUIElement.DirtyChildElements( true );
				}
			}
		}

		/// <summary>
		/// Used by Infragistics internally to determine if the AdditionalTimeZoneUtcOffset property has been modified in 
		/// manner that requires it to be persisted.
		/// </summary>
		protected bool ShouldSerializeAdditionalTimeZoneUtcOffset()
		{
			return this.AdditionalTimeZoneUtcOffset != System.TimeSpan.Zero;
		}

		/// <summary>
		/// Resets the value of the AdditionalTimeZoneUtcOffset property to its default value (System.TimeSpan.Zero).
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetAdditionalTimeZoneUtcOffset()
		{	
			this.AdditionalTimeZoneUtcOffset = System.TimeSpan.Zero;
		}

		/// <summary>
		/// Returns or sets whether the AdditionalTimeZoneLabel is visible
		/// </summary>
		[
		LocalizedCategory("LC_Appearance"),
		LocalizedDescription("LD_UltraDayView_P_AdditionalTimeZoneVisible")
		]
		public bool AdditionalTimeZoneVisible
		{
			get
			{
				return this.additionalTimeZoneVisible;
			}
			set
			{
				if ( value != this.additionalTimeZoneVisible )
				{
					this.additionalTimeZoneVisible = value;
					// Showing or hiding the second time zone column changes the width of the
					// descriptor area, so its width is marked dirty.
					this.TimeSlotDescriptorAreaMetrics.WidthDirty = true;

					this.NotifyPropChange( PropertyIds.AdditionalTimeZoneVisible );

					

					if (this.ControlUIElement != null)		
						this.ControlUIElement.DirtyChildElements( true );
				}
			}
		}

		/// <summary>
		/// Resets the value of the AdditionalTimeZoneVisible property to false.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetAdditionalTimeZoneVisible()
		{	
			this.AdditionalTimeZoneVisible = false;
		}

		/// <summary>
		/// Returns or sets if the drop shadow should be visible under the appointment.
		/// </summary>
		[
		LocalizedCategory("LC_Appearance"),
		LocalizedDescription("LD_UltraDayView_P_AppointmentShadowVisible")
		]
		public Infragistics.Win.DefaultableBoolean AppointmentShadowVisible
		{
			get
			{
				return this.appointmentShadowVisible;
			}
			set
			{
				if ( value != this.appointmentShadowVisible )
				{
					this.appointmentShadowVisible = value;
					this.NotifyPropChange( PropertyIds.AppointmentShadowVisible );

					

					if (this.ControlUIElement != null)		
						this.ControlUIElement.DirtyChildElements( true );
				}
			}
		}

		/// <summary>
		/// Used by Infragistics internally to determine if the AppointmentShadowVisible property has been modified in 
		/// manner that requires it to be persisted.
		/// </summary>
		protected bool ShouldSerializeAppointmentShadowVisible()
		{
			return this.AppointmentShadowVisible != Infragistics.Win.DefaultableBoolean.Default;
		}

		/// <summary>
		/// Resets the value of the AppointmentShadowVisible property to its default value (DefaultableBoolean.Default).
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetAppointmentShadowVisible()
		{	
			this.AppointmentShadowVisible = Infragistics.Win.DefaultableBoolean.Default;
		}

		/// <summary>
		/// Returns if the drop shadow should be visible under the appointment.
		/// </summary>
		[
		Browsable( false ),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public bool AppointmentShadowVisibleResolved
		{
			get
			{
				// If the drop shadow is true, return true.
				//
				if ( this.AppointmentShadowVisible == Infragistics.Win.DefaultableBoolean.True )
					return true;

				// If the drop shadow is false, return false.
				//
				if ( this.AppointmentShadowVisible == Infragistics.Win.DefaultableBoolean.False )
					return false;

				// Return whether or not the current calendar look is the Office 2003 view style.
				//
				return this.CalendarLook.ViewStyle == ViewStyle.Office2003;
			}
		}

		/// <summary>
		/// Returns or sets if the current time line should be visible for the days on the current day view.
		/// </summary>
		[
		LocalizedCategory("LC_Appearance"),
		LocalizedDescription("LD_UltraDayView_P_CurrentTimeIndicatorVisible")
		]
		public Infragistics.Win.DefaultableBoolean CurrentTimeIndicatorVisible
		{
			get
			{
				return this.currentTimeIndicatorVisible;
			}
			set
			{
				if ( value != this.currentTimeIndicatorVisible )
				{
					this.currentTimeIndicatorVisible = value;
					this.NotifyPropChange( PropertyIds.CurrentTimeIndicatorVisible );
					// The indicator's visibility is checked again right after the change so the
					// marker shows or hides to match the new setting.
					this.VerifyCurrentTimeIndicatorVisibility();

					

					if (this.ControlUIElement != null)		
						this.ControlUIElement.DirtyChildElements( true );
				}
			}
		}

		/// <summary>
		/// Used by Infragistics internally to determine if the CurrentTimeIndicatorVisible property has been modified in 
		/// manner that requires it to be persisted.
		/// </summary>
		protected bool ShouldSerializeCurrentTimeIndicatorVisible()
		{
			return this.CurrentTimeIndicatorVisible != Infragistics.Win.DefaultableBoolean.Default;
		}

		/// <summary>
		/// Resets the value of the CurrentTimeIndicatorVisible property to its default value (DefaultableBoolean.Default).
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetCurrentTimeIndicatorVisible()
		{	
			this.CurrentTimeIndicatorVisible = Infragistics.Win.DefaultableBoolean.Default;
		}

		/// <summary>
		/// Returns if the current time line should be visible for the days on the current day view.
		/// </summary>
		[
		Browsable( false ),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public bool CurrentTimeIndicatorVisibleResolved
		{
			get
			{
				// If the current time indicator is true, return true.
				//
				if ( this.CurrentTimeIndicatorVisible == Infragistics.Win.DefaultableBoolean.True )
					return true;

				// If the current time indicator is false, return false.
				//
				if ( this.CurrentTimeIndicatorVisible == Infragistics.Win.DefaultableBoolean.False )
					return false;

				// Return whether or not the current calendar look is the Office 2003 view style.
				//
				return this.CalendarLook.ViewStyle == ViewStyle.Office2003;
			}
		}

		/// <summary>
		/// Gets or sets the format string that specifies the style of the text displayed in the day header.
		/// </summary>
		[
		LocalizedCategory("LC_Appearance"),
		LocalizedDescription("LD_UltraDayView_P_DayTextFormat")
		]
		public string DayTextFormat
		{
			get { return this.dayTextFormat; }
			set
			{
				if ( this.dayTextFormat != value )
				{
					this.dayTextFormat = value;
					this.NotifyPropChange( PropertyIds.DayTextFormat );

					

					if (this.ControlUIElement != null)		
						this.ControlUIElement.DirtyChildElements( true );
				}
			}
		}

		/// <summary>
		/// Used by Infragistics internally to determine if the DayTextFormat property has been modified in 
		/// manner that requires it to be persisted.
		/// </summary>
		protected bool ShouldSerializeDayTextFormat()
		{
			// A null or empty format is the default and is not persisted.
			return this.dayTextFormat != null && this.dayTextFormat.Length > 0;
		}

		/// <summary>
		/// Resets the value of the DayTextFormat property to its default value (string.Empty).
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Never ) ]
		public void ResetDayTextFormat()
		{
			this.DayTextFormat = string.Empty;
		}

		/// <summary>
		/// Performs the specified action.
		/// </summary>
		/// <param name="actionCode">The action to be performed.</param>
		/// <returns>True if the actoin was sucessfully performed; otherwise false</returns>
		public virtual bool PerformAction( UltraDayViewAction actionCode )
		{
			return this.PerformKeyAction( actionCode, false, false );
		}

		/// <summary>
		/// Performs the specified action with the specified modifier keys.
		/// </summary>
		/// <param name="actionCode">The action to be performed.</param>
		/// <param name="shift">True if the shift modifier key is pressed.</param>
		/// <param name="control">True if the control modifier key is pressed.</param>
		/// <returns>True if the actoin was sucessfully performed; otherwise false</returns>
		public virtual bool PerformKeyAction( UltraDayViewAction actionCode, bool shift, bool control )
		{
			// Check to see if the action is mapped to a key.  First convert to a mask.												
			UltraDayViewState state = this.CurrentState;
			// The current state is cast to a bit mask so the key action mappings can test the
			// action against every state flag at once.
			long actionMask = (long) state;

			// Verify that the action is allowed - if not, just return false
			//
			if ( !this.KeyActionMappings.IsActionAllowed ( actionCode, actionMask ) )
				return false;

			switch ( actionCode )
			{					
				case UltraDayViewAction.NextTimeSlot:
					return this.PerformActionNextTimeSlot( shift, control );

				case UltraDayViewAction.PreviousTimeSlot:
					return this.PerformActionPreviousTimeSlot( shift, control );

				case UltraDayViewAction.SameTimeSlotNextDay:
					return this.PerformActionSameTimeSlotNextDay( shift, control );

				case UltraDayViewAction.SameTimeSlotPreviousDay:
					return this.PerformActionSameTimeSlotPreviousDay( shift, control );

				case UltraDayViewAction.FirstWorkingHourTimeSlot:
					return this.PerformActionWorkingHourTimeSlot( true, shift, control );

				case UltraDayViewAction.LastWorkingHourTimeSlot:
					return this.PerformActionWorkingHourTimeSlot( false, shift, control );

				case UltraDayViewAction.PageUp:
					return this.PerformActionPageUp( shift, control );

				case UltraDayViewAction.PageDown:
					return this.PerformActionPageDown( shift, control );

				case UltraDayViewAction.NextVisibleDay:
					return this.PerformActionNextVisibleDay( shift, control );

				case UltraDayViewAction.PreviousVisibleDay:
					return this.PerformActionPreviousVisibleDay( shift, control );

				case UltraDayViewAction.DeleteSelectedAppointments:
					return this.PerformActionDeleteSelectedAppointments( shift, control );

				case UltraDayViewAction.EndCurrentEditSaveChanges:
					{
						// The end-edit actions always report success, whether or not an edit was
						// in progress.
						this.InPlaceApptEditManager.EndCurrentEdit( true );

						return true;
					}

				case UltraDayViewAction.EndCurrentEditDiscardChanges:
					{
						this.InPlaceApptEditManager.EndCurrentEdit( false );

						return true;
					}
					
				case UltraDayViewAction.EnterEditMode:

					// Edit mode needs a selected appointment; with none selected the action
					// reports failure.
					if ( this.CalendarInfo.SelectedAppointments.Count == 0 )
						return false;

					// Only the first selected appointment is edited, even when several are
					// selected.
					Appointment appointment = this.CalendarInfo.SelectedAppointments[ 0 ];
					// Only the date parts are compared, so an appointment that crosses midnight
					// matches every visible day from its start date through its end date.
					DateTime startDate = appointment.StartDateTime.Date;
					DateTime endDate = appointment.EndDateTime.Date;

					// The edit opens on the first visible day, in collection order, that falls
					// within the appointment's dates. If no visible day overlaps, nothing is
					// edited and false is returned.
					foreach ( VisibleDay day in this.VisibleDays )
					{
						if ( 
							day.Date >= startDate &&
							day.Date <= endDate )
						{
							DateTime editOccurance = day.Date;
							this.InPlaceApptEditManager.StartEdit( appointment, editOccurance, false, false );
							return true;
						}
					}

					return false;
					
				default:
					return false;									

			}			
		}

		/// <summary>
		/// Ensures that the specified time slots is visible in the display area.
		/// </summary>
		/// <param name="timeSlotIndex">The zero based time slot index of the time slot to be made visible.</param>
		/// <param name="forceIntoFirstTimeSlot">If true, scroll to put the current time slot recognized as the first time slot.</param>		
		/// <returns>True if the time slot needed to be scrolled to be made visible.</returns>
		public bool EnsureTimeSlotVisible( int timeSlotIndex, bool forceIntoFirstTimeSlot )
		{
			// Valid indexes are 0 to TotalTimeSlots - 1. An index outside that range throws before
			// any scroll metrics are reset.
			if ( timeSlotIndex >= this.TotalTimeSlots || timeSlotIndex < 0 )
				throw new ArgumentOutOfRangeException( SR.GetString( "LE_ArgumentOutOfRangeException_75" ), SR.GetString( "LE_V2_Exception_140" ) );
			
			// A slot above the first visible one, or a forced request, becomes the new first
			// visible slot; forcing scrolls even when the slot is already on screen.
			if ( timeSlotIndex < this.FirstVisibleTimeSlotIndex || forceIntoFirstTimeSlot )
			{
				this.ResetScrollbarMetrics();
				this.FirstVisibleTimeSlotIndex = timeSlotIndex;
				return true;
			}
			else if ( timeSlotIndex > this.LastVisibleTimeSlotIndex )
			{
				this.ResetScrollbarMetrics();
				// A slot below the last visible one is scrolled to the bottom edge. With 40
				// visible slots and index 50, the first visible index becomes 50 - 40 + 1 = 11, so
				// slots 11 to 50 are shown.
				this.FirstVisibleTimeSlotIndex = timeSlotIndex - this.TotalVisibleTimeSlots + 1;
				return true;
			}
			else
			{
				// The slot is already between the first and last visible indexes, so nothing
				// scrolls and the caller is told no scroll was needed.
				return false;
			}
		}
		
		/// <summary>
		/// Ensures that the time slot constructed from the time minute difference is visible for the specified calendar occurance.
		/// </summary>
		/// <param name="hour">The hour value to create a time slot with that must be made visible.</param>
		/// <param name="minute">The minute value to create a time slot with that must be made visible.</param>
		/// <param name="forceIntoFirstTimeSlot">If true, scroll to put the current time slot recognized as the first time slot.</param>
		/// <returns>True if the time slot needed to be scrolled to be made visible.</returns>
		public bool EnsureTimeSlotVisible( int hour, int minute, bool forceIntoFirstTimeSlot )
		{
			// Validate the hour value.
			//
			if ( hour < 0 || hour > 23 )
				throw new ArgumentOutOfRangeException( SR.GetString( "LE_ArgumentOutOfRangeException_77" ), SR.GetString( "LE_V2_Exception_141" ) );

			// Validate the minute value.
			//
			if ( minute < 0 || minute > 59 )
				throw new ArgumentOutOfRangeException( SR.GetString( "LE_ArgumentOutOfRangeException_79" ), SR.GetString( "LE_V2_Exception_142" ) );

			// Create a new DateTime object from the hour and minute values
			//
			DateTime timeSlotTime = new DateTime(1, 1, 1, hour, minute, 0);
			
			// Get the time slot from the new time and ensure it is visible, returning
			// the result from this call.
			//
			return this.EnsureTimeSlotVisible( this.TimeSlots.GetTimeSlotFromTime( timeSlotTime ), forceIntoFirstTimeSlot );
		}

		/// <summary>
		/// Ensures that the specified time slot is visible for the specified calendar occurance.
		/// </summary>
		/// <param name="time">The DateTime object that must be visible.</param>
		/// <param name="forceIntoFirstTimeSlot">If true, scroll to put the current time slot recognized as the first time slot.</param>
		/// <returns>True if the time slot needed to be scrolled to be made visible.</returns>
		public bool EnsureTimeSlotVisible( DateTime time, bool forceIntoFirstTimeSlot )
		{						
			// Get the time slot from the new time and ensure it is visible, returning
			// the result from this call.
			//
			return this.EnsureTimeSlotVisible( this.TimeSlots.GetTimeSlotFromTime( time ), forceIntoFirstTimeSlot );
		}

		/// <summary>
		/// Gets the appointment that is in the display area at the specified coordinates.
		/// </summary>
		/// <param name="x">The x coordinate of the POINT structure.</param>
		/// <param name="y">The y coordinate of the POINT structure.</param>
		/// <returns>The appointment instance contained within the display area.</returns>
		public Appointment GetAppointmentFromPoint( int x, int y )
		{
			return this.GetAppointmentFromPoint( new Point( x, y ) );
		}

		/// <summary>
		/// Gets the appointment that is in the display area at the specified coordinates.
		/// </summary>
		/// <param name="point">The structure containing the coordinates to be evaluated.</param>
		/// <returns>The appointment instance contained within the display area.</returns>
		public Appointment GetAppointmentFromPoint( System.Drawing.Point point )
		{
			// Get the appointment being evaluated.
			//
			UIElement element = base.GetAppointmentUIElementFromPoint( point );

			if ( element == null )
				return null;

			// The exact types are compared, so subclasses of these element types return null.
			// All-day events are returned through the same Appointment result.
			if ( element.GetType() == typeof( AppointmentUIElement ) )
				return ( ( AppointmentUIElement ) element ).Appointment;
			else if ( element.GetType() == typeof( AllDayEventUIElement ) )
				return ( ( AllDayEventUIElement ) element ).AllDayEvent;
			else
				return null;												
		}

		/// <summary>
		/// Gets the time slot that is in the display area at the specified coordinates.
		/// </summary>
		/// <param name="x">The x coordinate of the POINT structure.</param>
		/// <param name="y">The y coordinate of the POINT structure.</param>
		/// <returns>The time slot instance contained within the display area.</returns>
		public TimeSlot GetTimeSlotFromPoint( int x, int y )
		{
			return this.GetTimeSlotFromPoint( new Point( x, y ) );
		}

		/// <summary>
		/// Gets the time slot that is in the display area at the specified coordinates.
		/// </summary>
		/// <param name="point">The structure containing the coordinates to be evaluated.</param>
		/// <returns>The time slot instance contained within the display area.</returns>
		public TimeSlot GetTimeSlotFromPoint( System.Drawing.Point point )
		{
			// The nearest time slot element is used, so a point next to a slot can still resolve
			// to that slot. Null is returned when no element is found.
			TimeSlotUIElement timeSlotElement = this.TimeSlotNearestPoint( point, true );

			if ( timeSlotElement != null )
				return ( TimeSlot ) timeSlotElement.GetContext( typeof( TimeSlot ) );
			else
				return null;
		}

		/// <summary>
		/// Gets the time slot from the specified calendar occurance.
		/// </summary>
		/// <param name="time">The DateTime object information that should be evaluated to obtain the corresponding time slot.</param>
		/// <returns>The time slot instance containing the supplied time.</returns>
		public TimeSlot GetTimeSlotFromTime( DateTime time )
		{
			// Return the specified time slot from the collection.
			//
			foreach ( TimeSlot timeSlot in this.TimeSlots )
				if ( timeSlot.ContainsTime( time.Hour, time.Minute ) )
					return timeSlot;

			// If we couldn't locate the requested time slot, throw an exception.
			//
			throw new Exception( SR.GetString( "LE_Exception_81" ) );
		}

		/// <summary>
		/// Gets the visible day from the specified coordinates.
		/// </summary>
		/// <param name="x">The x coordinate of the POINT structure.</param>
		/// <param name="y">The y coordinate of the POINT structure.</param>
		/// <returns>The visible day instance contained within the display area.</returns>
		public VisibleDay GetVisibleDayFromPoint( int x, int y )
		{
			return this.GetVisibleDayFromPoint( new Point( x, y ) );
		}
	}
}
