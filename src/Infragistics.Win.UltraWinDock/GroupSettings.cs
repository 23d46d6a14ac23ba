namespace Infragistics.Win.UltraWinDock
{
    using System;
    using System.ComponentModel;
	using System.Runtime.Serialization;
	using Infragistics.Win;
	using Infragistics.Win.UltraWinTabs;
	using Infragistics.Shared;
	using Infragistics.Shared.Serialization;	
    
	/// <summary>
    /// Class to hold custom settings for the behavior and 
    /// visual format of an individual group.
    /// </summary>
    [Serializable]
    [TypeConverter(typeof(ExpandableObjectConverter))]
    public class GroupSettings : SubObjectBase, ISerializable, IDeserializationCallback
    {
		#region Private Variables

		/// <summary>
		/// Stays null until InitControl is called; while null the tab area appearance is not bound
		/// to the manager's shared Appearances collection.
		/// </summary>
		private UltraDockManager							manager					= null;
		private Location									captionLocation			= Location.Default;
		private CloseButtonBehavior							closeButtonBehavior		= CloseButtonBehavior.Default;
		private PinButtonBehavior							pinButtonBehavior		= PinButtonBehavior.Default;
		/// <summary>
		/// Every field starts at its enum's Default member; Default means "not set here", so the
		/// resolver falls through to the manager's DefaultGroupSettings and then to built-in
		/// values.
		/// </summary>
		private Infragistics.Win.UIElementButtonStyle		slidingGroupButtonStyle	= Infragistics.Win.UIElementButtonStyle.Default;
		private DefaultableOrientation						slidingGroupOrientation	= DefaultableOrientation.Default;
		/// <summary>
		/// Created lazily by the TabAreaAppearance getter, so null means no appearance was ever
		/// requested or set.
		/// </summary>
		private AppearanceHolder							tabAreaAppearanceHolder	= null;
		private Location									tabLocation				= Location.Default;
		private Infragistics.Win.UltraWinTabs.TabSizing		tabSizing				= Infragistics.Win.UltraWinTabs.TabSizing.Default;
		private Infragistics.Win.UltraWinTabs.TabStyle		tabStyle				= Infragistics.Win.UltraWinTabs.TabStyle.Default;

		#endregion // Private Variables

		/// <summary>
		/// Creates a copy of a GroupSettings.
		/// </summary>
		/// <returns></returns>
		public object Clone()
		{
			// InitializeFrom resets the new copy first, so the clone carries only what the source
			// has set; the manager link is not copied.
			GroupSettings groupSettings = new GroupSettings();
			groupSettings.InitializeFrom( this );

			return groupSettings;
		}
		               
        #region Constructor

        /// <summary>
        /// Initializes a new GroupSettings.
        /// </summary>
        public GroupSettings() : base()
        {           
        }

		#endregion // Constructor

		#region Deserialization Constructor

		/// <summary>
		/// Initializes a new <see cref="GroupSettings"/> 
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		protected GroupSettings( SerializationInfo info, StreamingContext context ) : base()
		{
			// Reset fields before being initialized
			this.manager						= null;
			// Same values as the field initializers, written out again here because this
			// constructor fills only the names present in the stream and relies on everything else
			// staying at Default.
			this.captionLocation				= Location.Default;
			this.closeButtonBehavior			= CloseButtonBehavior.Default;
			this.pinButtonBehavior				= PinButtonBehavior.Default;
			this.slidingGroupButtonStyle		= Infragistics.Win.UIElementButtonStyle.Default;
			this.slidingGroupOrientation		= DefaultableOrientation.Default;
			this.tabAreaAppearanceHolder		= null;
			this.tabLocation					= Location.Default;
			this.tabSizing						= TabSizing.Default;
			this.tabStyle						= TabStyle.Default;

			// Members are matched by name in whatever order they arrive; a name with no case is
			// skipped, so unknown entries do not make loading fail.
			SerializationEntry _member;
			SerializationInfoEnumerator _enumerator = info.GetEnumerator( );
			while ( _enumerator.MoveNext( ) ) 
			{
				_member = _enumerator.Current;
				// Process all members
				switch ( _member.Name ) 
				{
					case "CaptionLocation":
						// The current field value is passed as the fallback, so a member that
						// cannot be read leaves the setting at Default.
						this.captionLocation = (Location)Utils.DeserializeProperty( _member, typeof( Location ), this.captionLocation );
						break;

					case "CloseButtonBehavior":
						this.closeButtonBehavior = (CloseButtonBehavior)Utils.DeserializeProperty( _member, typeof( CloseButtonBehavior ), this.closeButtonBehavior );
						break;
					case "PinButtonBehavior":
						this.pinButtonBehavior = (PinButtonBehavior)Utils.DeserializeProperty( _member, typeof( PinButtonBehavior ), this.pinButtonBehavior );
						break;

					case "TabAreaAppearance":
						// No change handler is attached here;
						// IDeserializationCallback.OnDeserialization attaches it once the whole
						// object graph has been loaded.
						this.tabAreaAppearanceHolder = (AppearanceHolder)Utils.DeserializeProperty( _member, typeof( AppearanceHolder ), this.tabAreaAppearanceHolder );
						break;

					case "Tag":
						this.DeserializeTag( _member );
						break;

					// The stream key "SlidingButtonGroupStyle" differs from the property name;
					// GetObjectData writes the same key, and both must change together or saved
					// data stops loading.
					case "SlidingButtonGroupStyle":
						this.slidingGroupButtonStyle = (UIElementButtonStyle)Utils.DeserializeProperty( _member, typeof( UIElementButtonStyle ), this.slidingGroupButtonStyle );
						break;
					
					case "SlidingGroupOrientation":
						this.slidingGroupOrientation = (DefaultableOrientation)Utils.DeserializeProperty( _member, typeof( DefaultableOrientation ), this.slidingGroupOrientation );
						break;

					case "TabLocation":
						this.tabLocation = (Location)Utils.DeserializeProperty( _member, typeof( Location ), this.tabLocation );
						break;

					case "TabSizing":
						this.tabSizing = (TabSizing)Utils.DeserializeProperty( _member, typeof( TabSizing ), this.tabSizing );
						break;

					case "TabStyle":
						this.tabStyle = (TabStyle)Utils.DeserializeProperty( _member, typeof( TabStyle ), this.tabStyle );
						break;	
				}
			}
			// NOTE: If you need the instance to be fully constructed, then use
			// the IDeserializationCallback interface to get a callback that
			// will be invoked when the instance, plus all referenced objects
			// from it's object-tree have been fully deserialized.
		}		
		#endregion	// Deserialization Constructor

		/// <summary>
		/// Implements ISerializable::GetObjectData()
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		void ISerializable.GetObjectData( SerializationInfo info, StreamingContext context )
		{
			// Only values other than Default are written, so a group with nothing set saves no
			// members and loads back as all Default.
			if ( this.captionLocation != Location.Default )
				Utils.SerializeProperty( info, "CaptionLocation", this.captionLocation );

			if ( this.closeButtonBehavior != CloseButtonBehavior.Default )
				Utils.SerializeProperty( info, "CloseButtonBehavior", this.closeButtonBehavior );

			if ( this.pinButtonBehavior != PinButtonBehavior.Default )
				Utils.SerializeProperty( info, "PinButtonBehavior", this.pinButtonBehavior );

			// Writes the holder only when its appearance has content to save, which keeps an empty
			// appearance created by merely reading the getter out of the stream.
			if ( this.ShouldSerializeTabAreaAppearance() )
				Utils.SerializeProperty( info, "TabAreaAppearance", this.tabAreaAppearanceHolder );
			this.SerializeTag( info );

			if ( this.slidingGroupButtonStyle != UIElementButtonStyle.Default )
				Utils.SerializeProperty( info, "SlidingButtonGroupStyle", this.slidingGroupButtonStyle );

			if ( this.slidingGroupOrientation != DefaultableOrientation.Default )
				Utils.SerializeProperty( info, "SlidingGroupOrientation", this.slidingGroupOrientation );

			if ( this.tabLocation != Location.Default )
				Utils.SerializeProperty( info, "TabLocation", this.tabLocation );

			if ( this.tabSizing != TabSizing.Default )
				Utils.SerializeProperty( info, "TabSizing", this.tabSizing );

			if ( this.tabStyle != TabStyle.Default )
				Utils.SerializeProperty( info, "TabStyle", this.tabStyle );

			
			// Written last so that derived classes can add their own members under names that do
			// not clash with the keys above.
			this.GetObjectData( info, context );
		}								
		
		#region Properties

		#region Public Properties

		#region CaptionLocation

		/// <summary>
		/// Gets or sets the location of the group caption label.
		/// </summary>
		/// <remarks>
		/// <p class="body">The <b>CaptionLocation</b> is used to adjust the location of the caption label for this group
		/// relative to its window area. If this property is not set, the control will use the location
		/// suggested by the <see cref="UltraDockManager"/> <see cref="UltraDockManager.DefaultGroupSettings"/>
		/// for this group.</p>
		/// </remarks>
		/// <seealso cref="UltraDockManager.DefaultGroupSettings"/>
		[LocalizedDescription("LD_GroupSettings_P_CaptionLocation")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue( Location.Default )]
		public Location CaptionLocation
		{
			get
			{
				return this.captionLocation;
			}
			set
			{
				// Setting the current value returns early, so no change notification is raised and
				// validation is skipped.
				if ( this.captionLocation == value )
					return;
				
				// Rejects integers cast to Location that are not declared members; Default itself
				// is declared, so it is accepted and clears the setting.
				if ( !Enum.IsDefined( typeof(Location), value ) )
					throw new InvalidEnumArgumentException( "value", (int)value, typeof(Location) );

				this.captionLocation = value;

				// Raised only after the field has changed, so listeners always read the new value.
				this.NotifyPropChange( PropertyIds.CaptionLocation );
			}
		}

		#endregion	// CaptionLocation

		#region CloseButtonBehavior

		/// <summary>
		/// Gets or sets the group's close button behavior.
		/// </summary>
		/// <remarks>
		/// <p class="body"><b>CloseButtonBehavior</b> determines what is affected by pressing the group's close button.
		/// You can close the active pane in the group, the entire group, or the entire dock area.</p>
		/// <p class="body">You can override the group's behavior and prevent the a pane or a group from closing by handling the 
		/// <see cref="UltraDockManager.PaneClosing"/> 
		/// or <see cref="UltraDockManager.GroupClosing"/> event.</p>
		/// </remarks>
		[LocalizedDescription("LD_GroupSettings_P_CloseButtonBehavior")]
		[LocalizedCategory("LC_Behavior")]
		[DefaultValue( CloseButtonBehavior.Default )]
		public CloseButtonBehavior CloseButtonBehavior
		{
			get
			{
				return this.closeButtonBehavior;
			}
			set
			{

				if ( this.closeButtonBehavior == value )
					return;

				// Same rule as the other setters: undeclared values throw and the field is left
				// unchanged.
				if ( !Enum.IsDefined( typeof(CloseButtonBehavior), value ) )
					throw new InvalidEnumArgumentException( "value", (int)value, typeof(CloseButtonBehavior) );

				this.closeButtonBehavior = value;

				this.NotifyPropChange( PropertyIds.CloseButtonBehavior );
			}
		}

		#endregion CloseButtonBehavior

		#region ForceSerialization

		/// <summary>
		/// Used internally to force a GroupSettings to serialize within an AppStateData.
		/// </summary>
		/// <remarks>
		/// <p class="note"><b>Note:</b> This is primarily used by VS.NET generated code.</p>
		/// </remarks>
		[DefaultValue(false)]
		[Browsable(false)]
		[EditorBrowsable( EditorBrowsableState.Never )]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public bool ForceSerialization
		{
			get
			{
				// Check if this is really the DefaultSettings of the control
				if ( this.manager != null && this.manager.IsDesignMode && this == this.manager.DefaultGroupSettings )
				{																				  
					// Check for any inherited settings
					InheritanceAttribute inheritanceAttribute = Utilities.GetInheritanceAttribute( this.manager );

					// On an inherited manager the designer needs an explicit entry when nothing
					// differs from the defaults; returning the negation of ShouldSerialize
					// supplies it only in that case.
					if ( inheritanceAttribute != null && inheritanceAttribute.InheritanceLevel == InheritanceLevel.Inherited )
						return !this.ShouldSerialize();
				}

				return false;
			}
			// The empty setter is there so the designer treats the property as read/write and
			// writes it out; assigned values are thrown away.
			set		// yes it needs a set too! otherwise it won't serialize!
			{
			}
		}

		#endregion ForceSerialization

		#region PinButtonBehavior

		/// <summary>
		/// Gets or sets the group's pin button behavior.
		/// </summary>
		/// <remarks>
		/// <p class="body">When the user clicks in the group's pin button, the <b>PinButtonBehavior</b> determines what is affected. 
		/// You can toggle the auto-hide state of the current pane, the entire group, or the entire dock area.</p>
		/// <p class="body">You can override the group's behavior and prevent the a pane or a group from auto-hiding by 
		/// handling the <see cref="UltraDockManager.PaneAutoHiding"/> 
		/// or <see cref="UltraDockManager.GroupAutoHiding"/> event.</p>
		/// </remarks>
		[LocalizedDescription("LD_GroupSettings_P_PinButtonBehavior")]
		[LocalizedCategory("LC_Behavior")]
		[DefaultValue( PinButtonBehavior.Default )]
		public PinButtonBehavior PinButtonBehavior
		{
			get
			{
				return this.pinButtonBehavior;
			}
			set
			{
				if ( this.pinButtonBehavior == value )
					return;
				
				if ( !Enum.IsDefined( typeof(PinButtonBehavior), value ) )
					throw new InvalidEnumArgumentException( "value", (int)value, typeof(PinButtonBehavior) );

				this.pinButtonBehavior = value;

				this.NotifyPropChange( PropertyIds.PinButtonBehavior );
			}
		}

		#endregion PinButtonBehavior

		#region SlidingGroupButtonStyle

		/// <summary>
		/// Gets or sets the ButtonStyle used to draw the SlidingGroupNoCaption button.
		/// </summary>
		[LocalizedDescription("LD_GroupSettings_P_SlidingGroupButtonStyle")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue( Infragistics.Win.UIElementButtonStyle.Default )]
		public Infragistics.Win.UIElementButtonStyle SlidingGroupButtonStyle
		{
			get
			{
				return this.slidingGroupButtonStyle;
			}
			set
			{
				if ( this.slidingGroupButtonStyle == value )
					return;
				
				if ( !Enum.IsDefined( typeof(Infragistics.Win.UIElementButtonStyle), value ) )
					throw new InvalidEnumArgumentException( "value", (int)value, typeof(Infragistics.Win.UIElementButtonStyle) );

				this.slidingGroupButtonStyle = value;

				this.NotifyPropChange( PropertyIds.SlidingGroupButtonStyle );
			}
		}
		#endregion	// SlidingGroupButtonStyle
	
		#region SlidingGroupOrientation

		/// <summary>
		/// Returns or sets the orientation of the group when the user double clicks on the group's tab and the chooses a
		/// new 'Docked' option from the resulting dropdown.
		/// </summary>
		/// <remarks>
		/// <p class="body">The <b>SlidingGroupOrientation</b> property return or sets the orientation of the group when the user 
		/// chooses a new 'Docked' option from the dropdown that appears after double clicking on the group's tab.</p>
		/// <p class="body">The control's dock orientation initially defaults the setting in the <see cref="UltraDockManager.DefaultGroupSettings"/>
		/// <b>SlidingGroupOrientation</b> property. If that property is not set, the group uses a default setting of DockedLocation.DockedLeft or
		/// DockedLocation.DockedRight for vertical groups, and DockedLocation.DockedTop or DockedLocation.DockedBottom for horizontal groups. </p>
		/// </remarks>
		/// <seealso cref="SlidingGroupButtonStyle"/>
		/// <seealso cref="UltraDockManager.DefaultGroupSettings"/>
		[LocalizedDescription("LD_GroupSettings_P_SlidingGroupOrientation")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue( DefaultableOrientation.Default )]
		public DefaultableOrientation SlidingGroupOrientation
		{
			get
			{
				return this.slidingGroupOrientation;
			}
			set
			{
				if ( this.slidingGroupOrientation == value )
					return;
				
				if ( !Enum.IsDefined( typeof(DefaultableOrientation), value ) )
					throw new InvalidEnumArgumentException( "value", (int)value, typeof(DefaultableOrientation) );

				this.slidingGroupOrientation = value;

				this.NotifyPropChange( PropertyIds.SlidingGroupOrientation );
			}
		}

		#endregion SlidingGroupOrientation

		#region TabAreaAppearance

		/// <summary>
		/// Determines the appearance of the tab area of the contained panes.
		/// </summary>
		[LocalizedDescription("LD_GroupSettings_P_TabAreaAppearance")]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
		public AppearanceBase TabAreaAppearance
		{
			get
			{
				// make sure the appearance exists
				if ( this.tabAreaAppearanceHolder == null )
				{
					this.tabAreaAppearanceHolder = new AppearanceHolder();
					this.tabAreaAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
				// Rebinds to the manager's Appearances collection on every read, so a manager
				// assigned after the holder was created is still picked up.
				if ( this.manager != null )
					this.tabAreaAppearanceHolder.Collection = this.manager.Appearances;
				
				return this.tabAreaAppearanceHolder.Appearance;
			}
			set
			{
				// Skips the work and the notification only when the holder exists, already has an
				// appearance, and that appearance is the same reference as value.
				if ( this.tabAreaAppearanceHolder == null ||
					 !this.tabAreaAppearanceHolder.HasAppearance ||
					 value != this.tabAreaAppearanceHolder.Appearance )
				{
					// make sure the appearance exists
					if ( this.tabAreaAppearanceHolder == null )
					{
						this.tabAreaAppearanceHolder = new AppearanceHolder();
						
						this.tabAreaAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}
					if ( this.manager != null )
						this.tabAreaAppearanceHolder.Collection = this.manager.Appearances;
				
					this.tabAreaAppearanceHolder.Appearance = value;

					this.NotifyPropChange( PropertyIds.TabAreaAppearance );
				}
			}
		}			

		/// <summary>
		/// Returns true if an Appearance object has been allocated.
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool HasTabAreaAppearance
		{ 
			get
			{
				// False both when no holder exists and when a holder exists but has no appearance
				// assigned.
				return this.tabAreaAppearanceHolder != null && this.tabAreaAppearanceHolder.HasAppearance;
			}
		}

		/// <summary>
		/// Returns true if the Appearance object or one of its properties requires serialization
		/// </summary>
		/// <returns></returns>
		protected bool ShouldSerializeTabAreaAppearance()
		{
			return this.HasTabAreaAppearance && this.tabAreaAppearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Resets the appearance of the tab area of the contained panes.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetTabAreaAppearance()
		{
			// Nothing is reset and no notification is raised when no appearance was ever assigned.
			if ( this.HasTabAreaAppearance )
			{
				this.tabAreaAppearanceHolder.Reset();
				this.NotifyPropChange( PropertyIds.TabAreaAppearance );
			}			
		}
 
		#endregion	// TabAreaAppearance

		#region TabLocation

		/// <summary>
		/// Returns or sets the location of the tabs within a tab group.
		/// </summary>
		/// <remarks>
		/// <P class="body">The tab location determines how the tabs are placed relative to the <see cref="CaptionLocation">CaptionLocation</see> property of the group.
		/// For example, a tab group with a CaptionLocation of Location.Top, will have its tabs on the bottom by default unless TabLocation is specified.</p>
		/// <p class="body">If this property is not set, the control defaults to Location.Top or Location.Bottom for horizontal groups, and Location.Left or Location.Right 
		/// for vertical groups depending on the group's <b>CaptionLocation</b> setting. If the <b>CaptionLocation</b> is Location.Top or Location.Left, the control will 
		/// set the property interior to that setting. If the <b>CaptionLocation</b> is set at Location.Left or Location.Right, the control will set the
		/// property to the opposing end of the control. For instance, a setting of Location.Right for the <b>CaptionLocation</b> property and a null value
		/// for <b>TabLocation</b>, will cause the control to set the effective location of the tabs of the group to Location.Left.</p>
		/// </remarks>
		[LocalizedDescription("LD_GroupSettings_P_TabLocation")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue( Location.Default )]
		public Location TabLocation
		{
			get
			{
				return this.tabLocation;
			}
			set
			{
				if ( this.tabLocation == value )
					return;
				
				if ( !Enum.IsDefined( typeof(Location), value ) )
					throw new InvalidEnumArgumentException( "value", (int)value, typeof(Location) );

				this.tabLocation = value;

				this.NotifyPropChange( PropertyIds.TabLocation );
			}
		}

		#endregion // TabLocation

		#region TabSizing

		/// <summary>
		/// Gets or sets how the size of the tab will be calculated.
		/// </summary>
		[LocalizedDescription("LD_GroupSettings_P_TabSizing")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue( Infragistics.Win.UltraWinTabs.TabSizing.Default )]
		public Infragistics.Win.UltraWinTabs.TabSizing TabSizing
		{
			get
			{
				return this.tabSizing;
			}
			set
			{
				if ( this.tabSizing == value )
					return;
				
				if ( !Enum.IsDefined( typeof(Infragistics.Win.UltraWinTabs.TabSizing), value ) )
					throw new InvalidEnumArgumentException( "value", (int)value, typeof(Infragistics.Win.UltraWinTabs.TabSizing) );

				this.tabSizing = value;

				this.NotifyPropChange( PropertyIds.TabSizing );
			}
		}

		#endregion // TabSizing

		#region TabStyle

		/// <summary>
		/// Returns of sets the style used used to draw the tabs in a tab group.
		/// </summary>
		/// <seealso cref="UltraDockManager.WindowStyle"/>
		[LocalizedDescription("LD_GroupSettings_P_TabStyle")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue( Infragistics.Win.UltraWinTabs.TabStyle.Default )]
		public Infragistics.Win.UltraWinTabs.TabStyle TabStyle
		{
			get
			{
				return this.tabStyle;
			}
			set
			{
				if ( this.tabStyle == value )
					return;
				
				if ( !Enum.IsDefined( typeof(Infragistics.Win.UltraWinTabs.TabStyle), value ) )
					throw new InvalidEnumArgumentException( "value", (int)value, typeof(Infragistics.Win.UltraWinTabs.TabStyle) );

				this.tabStyle = value;

				this.NotifyPropChange( PropertyIds.TabStyle );
			}
		}

		#endregion // TabStyle 

		#endregion // Public Properties

		#endregion // Properties

		#region Methods

		#region Public Methods

		#region ShouldSerialize

		/// <summary>
		/// Determines if an instance of a GroupSettings needs serialization.
		/// </summary>
		/// <returns></returns>
		public bool ShouldSerialize()
		{
			// Tag is not part of this test, so a group whose only setting is a Tag counts as not
			// needing serialization here.
			if ( this.CaptionLocation        != Location.Default				||
				 this.CloseButtonBehavior    != CloseButtonBehavior.Default		||
				 this.PinButtonBehavior      != PinButtonBehavior.Default		||
				 this.SlidingGroupButtonStyle != Infragistics.Win.UIElementButtonStyle.Default	||
				 this.TabLocation            != Location.Default				||
				 this.TabSizing              != Infragistics.Win.UltraWinTabs.TabSizing.Default	||
				 this.ShouldSerializeTabAreaAppearance() 							||
				 this.SlidingGroupOrientation != DefaultableOrientation.Default	||
				 this.TabStyle				 != Infragistics.Win.UltraWinTabs.TabStyle.Default )
				return true;
			
			return false;
		}

		#endregion // ShouldSerialize

		#region Reset

		/// <summary>
		/// Resets all properties tp their default values
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void Reset()
		{
			// Uses the property setters, so each property that actually changes raises its own
			// notification; any already at Default stays quiet.
			this.ResetTabAreaAppearance();
			this.ResetTag();
			
			this.CaptionLocation = Location.Default;
			this.CloseButtonBehavior = CloseButtonBehavior.Default;
			this.PinButtonBehavior = PinButtonBehavior.Default;
			this.SlidingGroupButtonStyle = Infragistics.Win.UIElementButtonStyle.Default;
			this.SlidingGroupOrientation = DefaultableOrientation.Default;
			this.TabLocation = Location.Default;
			this.TabSizing = Infragistics.Win.UltraWinTabs.TabSizing.Default;
			this.TabStyle = Infragistics.Win.UltraWinTabs.TabStyle.Default;
		}

		#endregion // Reset

		#endregion	// Public Methods

		#region Internal Methods

		/// <summary>
		/// Internal method
		/// </summary>
		/// <param name="manager"></param>
		internal void InitControl( UltraDockManager manager )
		{
			// Assigning the same manager again does nothing; the appearance holder is not rebound
			// here but on its next access.
			if ( manager == this.manager )
				return;

			this.manager = manager;
		}

		/// <summary>
		/// Initializes this instance of a GroupSettings from a specified one.
		/// </summary>
		/// <param name="source"></param>
		protected internal void InitializeFrom( GroupSettings source )
		{
			// Reset runs before the null check, so InitializeFrom(null) leaves every setting at
			// Default.
			this.Reset();
			
			if ( source == null )
				return;

			if ( source.HasTabAreaAppearance )
			{
				// make sure the appearance exists
				AppearanceBase appearance = this.TabAreaAppearance;
				// Reading TabAreaAppearance above is what guarantees the holder exists before it
				// is copied into.
				this.tabAreaAppearanceHolder.InitializeFrom( source.tabAreaAppearanceHolder );
			}
			else
			{
				if ( this.HasTabAreaAppearance )
					this.tabAreaAppearanceHolder.Reset();
			}
			
			// Fields are assigned directly, so copying from a source raises no per-property
			// notifications.
			this.captionLocation = source.CaptionLocation;
			this.closeButtonBehavior = source.CloseButtonBehavior;
			this.pinButtonBehavior = source.PinButtonBehavior;
			this.slidingGroupButtonStyle = source.SlidingGroupButtonStyle;
			this.slidingGroupOrientation = source.SlidingGroupOrientation;
			this.tabLocation = source.TabLocation;
			this.tabSizing = source.TabSizing;
			this.tabStyle = source.TabStyle;
			
			// The Tag is copied only when the source would serialize it; otherwise the value
			// cleared by Reset remains.
			if ( source.ShouldSerializeTag() )
				this.tagValue = source.Tag;
		}

		#endregion // Internal Methods 

		#region Overrides

		#region OnSubObjectPropChanged
		
		/// <summary>
		/// Called when a property of a subobject has been changed.
		/// </summary>
		/// <param name="propChange">Information about the property change.</param>
		protected override void OnSubObjectPropChanged( PropChangeInfo propChange )
		{
			// Only changes coming from the tab area's root appearance are passed on, tagged as a
			// TabAreaAppearance change.
			if ( this.HasTabAreaAppearance && propChange.Source == this.tabAreaAppearanceHolder.RootAppearance )
				this.NotifyPropChange( PropertyIds.TabAreaAppearance, propChange );
		}

		#endregion	// OnSubObjectPropChanged	
    
		#region OnDispose

		/// <summary>
		/// Called when the object is being disposed.
		/// </summary>
		protected override void OnDispose()
		{
			this.manager = null;

			if ( this.tabAreaAppearanceHolder != null )
			{
				// The handler is removed before the holder is reset, so the reset does not send
				// notifications back into a disposing object.
				this.tabAreaAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				this.tabAreaAppearanceHolder.Reset();
				this.tabAreaAppearanceHolder = null;
			}
			
			base.Dispose();
		}

		#endregion	// OnDispose

		#endregion	// Overrides

		#endregion // Methods

		#region ISerializable Implementation

		/// <summary>
		/// Override of GetObjectData needed by some derived classes
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		protected virtual void GetObjectData( SerializationInfo info, StreamingContext context )
		{
		}

		/// <summary>
		/// Called after deserialization has completed; may be overridden by derived classes.
		/// </summary>
		/// <param name="sender"></param>
		protected virtual void OnDeserialization( Object sender )
		{
		}

		#endregion

		#region IDeserializationCallback

		/// <summary>
		/// Implements IDeserializationCallback::OnDeserialization() to callback when
		/// the instance, plus all referenced objects from it's object-tree have been
		/// fully deserialized.
		/// </summary>
		/// <param name="sender"></param>
		void IDeserializationCallback.OnDeserialization( Object sender )
		{
			// The handler was left off during the deserialization constructor; it is attached here
			// once the holder is fully loaded.
			if ( this.tabAreaAppearanceHolder != null )
				this.tabAreaAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
			
			// Derived classes get their callback only after the handler is attached.
			this.OnDeserialization( sender );
		}

		#endregion	// IDeserializationCallback
    }
}
