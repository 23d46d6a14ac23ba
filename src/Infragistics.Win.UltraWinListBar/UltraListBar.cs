namespace Infragistics.Win.UltraWinListBar
{
	#region Using directives

	using System;
	using System.ComponentModel;
	using System.Windows.Forms;
	using System.Drawing;

	using Infragistics.Shared;
	#endregion


	/// <summary>
	/// Represents an instance of the UltraListBar control.
	/// </summary>
	[ToolboxBitmap(typeof(UltraListBar))]
	[DefaultProperty("Groups")]
	[Designer(typeof(UltraListBarDesigner))]
	[LicenseProvider(typeof(UltraLicenseProvider))]
	[DefaultEvent("ItemSelected")]
	[UltraLicense("UltraListBar")]
	public class UltraListBar : UltraControlBase, IUltraLicensedComponent, IImageListProvider
	{
		/// <summary>
		/// Provides access to a UI element with related information about the visible portions of this control.
		/// </summary>
		/// <value>
		/// Specifies region of the associated control that is visible to the user.
		/// </value>
		/// <returns>
		/// UI element with a backcolor approriate to the control. 
		/// </returns>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public UltraListBarUIElement UIElement 
		{
			get { return this.mainElement;  } 
		}

		#region Fields
		private UltraLicense				license					= null;
		private UltraListBarUIElement		mainElement				= null;
		private GroupsCollection			groups					= null;
		private AppearancesCollection		appearances				= null;
		private Group						selectedGroup			= null;
		private Orientation					orientation				= Orientation.Vertical;
		private UIElementBorderStyle		borderStyle				= UIElementBorderStyle.Default;
		private bool						groupHeadersVisible		= true;
		private Style						defaultStyle			= Style.LargeIcons;
		private Icon						defaultIcon				= null;
		private ContextMenu					ctxmenuGroup			= null;
		private ContextMenu					ctxmenuItem				= null;
		private MenuItem					miRemoveGroup			= null;
		private MenuItem					miLargeIcons			= null;
		private Item						rightClickItem			= null;
		private bool						showContextMenus		= true;
		private MenuItem					miAddItem				= null;
		private MenuItem					miAddGroup				= null;
		private Group						groupBeingRenamed		= null;
		private Item						itemBeingRenamed		= null;
		private TextBox						textBox					= null;
		private ImageList					smallImageList			= null;
		private ImageList					largeImageList			= null;
		private AppearanceHolder			itemAppearanceHolder	= null;
		private AppearanceHolder			headerAppearanceHolder	= null;
		private AppearanceHolder			appearanceHolder		= null;
		private System.Drawing.Image		defaultImageLarge		= null;
		private System.Drawing.Image		defaultImageSmall		= null;
		private bool						fontCreated				= false;
		private Infragistics.Shared.SubObjectPropChangeEventHandler subObjectPropChangeHandler = null;
		#endregion

		#region Constructor
		/// <summary>
		/// Initializes a new <see cref="UltraListBar"/>
		/// </summary>
		public UltraListBar() : base()
		{
			try 
			{
				// A missing licensing file leaves license null rather than failing construction;
				// other validation exceptions still propagate.
				this.license = LicenseManager.Validate(typeof(Infragistics.Win.UltraWinListBar.UltraListBar),this) as UltraLicense;
			} 
			catch (System.IO.FileNotFoundException)
			{
			}

			// This call is required by the Windows.Forms Designer.
			InitializeComponent();

			this.mainElement = new UltraListBarUIElement( this );

			// The base property is set directly, since the override below throws on any set.
			base.TabStop = false;

			this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			this.SetStyle(ControlStyles.UserPaint, true);
			this.SetStyle(ControlStyles.ResizeRedraw, true);
			// Not selectable, so the control never takes focus; in-place editing goes through the
			// child text box instead.
			this.SetStyle(ControlStyles.Selectable, false);
			this.SetStyle(ControlStyles.DoubleBuffer, false);
			this.SetStyle(ControlStyles.StandardClick, true);
			this.SetStyle(ControlStyles.StandardDoubleClick, true);

			this.InitializeMemberVariables();
		}

		#endregion Constructor

		#region IImageListProvider Members

		ImageList IImageListProvider.ImageList
		{
			get
			{
				// A small image list is preferred only when it holds at least one image; otherwise
				// the large list is returned, even when that is null.
				if (null != this.smallImageList && this.smallImageList.Images.Count > 0)
					return this.smallImageList;

				return this.largeImageList;
			}
		}

		#endregion

		private void InitializeComponent()
		{
			// 
			// UltraListBar
			// 
		}

		#region Dispose

		/// <summary>
		/// Releases the resources used by the control.
		/// </summary>
		/// <param name="disposing">true when called from Dispose; false when called from the finalizer.</param>
		protected override void Dispose( bool disposing )
		{
			// Managed cleanup runs only when disposing, since finalizer threads must not touch
			// other managed objects or controls.
			if ( disposing )
			{
				// Commits any pending rename while the text box and target still exist; this runs
				// before the text box is released below.
				this.ExitEditMode();

				if ( null != this.mainElement )
				{
					this.mainElement.Dispose();
					this.mainElement = null;
				}

				// The cached default bitmaps are owned by this control, so they are disposed here
				// and are not left to the finalizer.
				this.ClearDefaultImages();

				if ( null != this.license )
				{
					this.license.Dispose();
					this.license = null;
				}

				// unhook and release the appearance holders
				if ( null != this.appearanceHolder )
				{
					// Each holder is unhooked before Reset so that resetting raises no change
					// notifications back into a control that is being disposed.
					this.appearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
					this.appearanceHolder.Reset();
					this.appearanceHolder = null;
				}

				if ( null != this.itemAppearanceHolder )
				{
					this.itemAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
					this.itemAppearanceHolder.Reset();
					this.itemAppearanceHolder = null;
				}

				if ( null != this.headerAppearanceHolder )
				{
					this.headerAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
					this.headerAppearanceHolder.Reset();
					this.headerAppearanceHolder = null;
				}

				// release the edit text box
				if ( null != this.textBox )
				{
					// Removing a handler with a new delegate instance works because delegate
					// equality compares target and method.
					this.textBox.KeyDown -= new KeyEventHandler( textBox_KeyDown );
					this.textBox.Leave -= new EventHandler( textBox_Leave );
					this.Controls.Remove( this.textBox );
					this.textBox.Dispose();
					this.textBox = null;
				}
			}

			// Base disposal runs last so that the child text box is already out of Controls when
			// the control tears down.
			base.Dispose( disposing );
		}

		#endregion Dispose

		#region Default Images

		private void ClearDefaultImages()
		{
			if ( null != this.defaultImageLarge )
			{
				this.defaultImageLarge.Dispose();
				this.defaultImageLarge = null;
			}

			if ( null != this.defaultImageSmall )
			{
				this.defaultImageSmall.Dispose();
				this.defaultImageSmall = null;
			}
		}

		/// <summary>
		/// Returns the large image shown for items which have no image.
		/// </summary>
		internal System.Drawing.Image DefaultImageLarge
		{
			get
			{
				// Built lazily and cached until DefaultIcon changes or the control is disposed;
				// ClearDefaultImages clears the cache.
				if ( null == this.defaultImageLarge )
				{
					if ( null == this.defaultIcon )
					{
						// load the embedded default icon
						System.IO.Stream stream = this.GetType().Module.Assembly.GetManifestResourceStream( this.GetType(), "Default.ico" );

						// With no embedded resource the image stays null, and every read retries
						// the lookup.
						if ( null != stream )
						{
							// Asks the icon for its 32x32 image; the bitmap copy is kept and the
							// temporary icon is disposed at once.
							Icon icon = new Icon( stream, DEFAULT_LARGE_IMAGE_SIZE, DEFAULT_LARGE_IMAGE_SIZE );

							this.defaultImageLarge = icon.ToBitmap();
							icon.Dispose();
						}
					}
					else
					{
						// A custom DefaultIcon is converted at its own size with no resize, unlike
						// the small image, which always asks for 16x16.
						this.defaultImageLarge = this.defaultIcon.ToBitmap();
					}
				}

				return this.defaultImageLarge;
			}
		}

		/// <summary>
		/// Returns the small image shown for items which have no image.
		/// </summary>
		internal System.Drawing.Image DefaultImageSmall
		{
			get
			{
				if ( null == this.defaultImageSmall )
				{
					Icon icon = null;

					if ( null == this.defaultIcon )
					{
						// load the embedded default icon
						System.IO.Stream stream = this.GetType().Module.Assembly.GetManifestResourceStream( this.GetType(), "Default.ico" );

						if ( null != stream )
							icon = new Icon( stream, DEFAULT_SMALL_IMAGE_SIZE, DEFAULT_SMALL_IMAGE_SIZE );
					}
					else
					{
						// A custom icon is re-read at 16x16 so small-icon groups get the closest
						// image the icon holds.
						icon = new Icon( this.defaultIcon, DEFAULT_SMALL_IMAGE_SIZE, DEFAULT_SMALL_IMAGE_SIZE );
					}

					if ( null != icon )
					{
						this.defaultImageSmall = icon.ToBitmap();
						icon.Dispose();
					}
				}

				return this.defaultImageSmall;
			}
		}

		#endregion Default Images

		#region Appearance Resolution

		internal void ResolveGroupAppearance( ref AppearanceData appData, ref AppearancePropFlags requestedProps )
		{
			// Control-level appearance is merged first, so its explicit settings win over the
			// defaults below.
			if ( this.HasAppearance )
				this.appearanceHolder.Appearance.MergeData( ref appData, ref requestedProps );

			if ( ( requestedProps & AppearancePropFlags.BackColor ) != 0 && !appData.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
			{
				// Flat mode gets a lighter group background than the standard look.
				appData.BackColor = this.FlatMode ? SystemColors.ControlLight : SystemColors.ControlDark;
				requestedProps &= ~AppearancePropFlags.BackColor;
			}

			if ( ( requestedProps & AppearancePropFlags.ImageBackground ) != 0 && !appData.HasPropertyBeenSet( AppearancePropFlags.ImageBackground ) )
			{
				// Only groups inherit the control's background image; headers strip this flag and
				// items leave it to the merged appearances.
				appData.ImageBackground = this.BackgroundImage;
				requestedProps &= ~AppearancePropFlags.ImageBackground;
			}

			this.ResolveRemainingSettings( ref appData, ref requestedProps );
		}

		internal void ResolveHeaderAppearance( ref AppearanceData appData, ref AppearancePropFlags requestedProps )
		{
			// Header appearance goes first, then the header default back color, and only then the
			// control appearance; so the control's BackColor never overrides headers, while its
			// other settings still fill in.
			if ( this.HasHeaderAppearance )
				this.headerAppearanceHolder.Appearance.MergeData( ref appData, ref requestedProps );

			// headers never take the background image of the control
			requestedProps &= ~AppearancePropFlags.ImageBackground;

			if ( ( requestedProps & AppearancePropFlags.BackColor ) != 0 && !appData.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
			{
				appData.BackColor = SystemColors.Control;
				requestedProps &= ~AppearancePropFlags.BackColor;
			}

			if ( this.HasAppearance )
				this.appearanceHolder.Appearance.MergeData( ref appData, ref requestedProps );

			this.ResolveRemainingSettings( ref appData, ref requestedProps );
		}

		internal void ResolveItemAppearance( ref AppearanceData appData, ref AppearancePropFlags requestedProps )
		{
			// Item appearance outranks control appearance, which outranks the item defaults below.
			if ( this.HasItemAppearance )
				this.itemAppearanceHolder.Appearance.MergeData( ref appData, ref requestedProps );

			if ( this.HasAppearance )
				this.appearanceHolder.Appearance.MergeData( ref appData, ref requestedProps );

			if ( ( requestedProps & AppearancePropFlags.BackColor ) != 0 && !appData.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
			{
				appData.BackColor = SystemColors.ControlDark;
				requestedProps &= ~AppearancePropFlags.BackColor;
			}

			if ( ( requestedProps & AppearancePropFlags.ForeColorDisabled ) != 0 && !appData.HasPropertyBeenSet( AppearancePropFlags.ForeColorDisabled ) )
			{
				appData.ForeColorDisabled = SystemColors.ControlLight;
				requestedProps &= ~AppearancePropFlags.ForeColorDisabled;
			}

			if ( ( requestedProps & AppearancePropFlags.TextHAlign ) != 0 && !appData.HasPropertyBeenSet( AppearancePropFlags.TextHAlign ) )
			{
				// small icons show the text beside the image, large icons below it
				appData.TextHAlign = this.SelectedGroup.Style == Style.SmallIcons ? HAlign.Left : HAlign.Center;
				requestedProps &= ~AppearancePropFlags.TextHAlign;
			}

			if ( ( requestedProps & AppearancePropFlags.TextTrimming ) != 0 && !appData.HasPropertyBeenSet( AppearancePropFlags.TextTrimming ) )
			{
				appData.TextTrimming = TextTrimming.Word;
				requestedProps &= ~AppearancePropFlags.TextTrimming;
			}

			this.ResolveRemainingSettings( ref appData, ref requestedProps );
		}

		internal void ResolveRemainingSettings( ref AppearanceData appData, ref AppearancePropFlags requestedProps )
		{
			// nothing left to resolve
			if ( requestedProps == 0 )
				return;

			if ( ( requestedProps & AppearancePropFlags.ForeColor ) != 0 && !appData.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) )
			{
				appData.ForeColor = SystemColors.ControlText;
				requestedProps &= ~AppearancePropFlags.ForeColor;
			}

			if ( ( requestedProps & AppearancePropFlags.ImageHAlign ) != 0 && !appData.HasPropertyBeenSet( AppearancePropFlags.ImageHAlign ) )
			{
				appData.ImageHAlign = HAlign.Left;
				requestedProps &= ~AppearancePropFlags.ImageHAlign;
			}

			if ( ( requestedProps & AppearancePropFlags.ImageVAlign ) != 0 && !appData.HasPropertyBeenSet( AppearancePropFlags.ImageVAlign ) )
			{
				appData.ImageVAlign = VAlign.Middle;
				requestedProps &= ~AppearancePropFlags.ImageVAlign;
			}

			// Catches TextHAlign for groups and headers only; items have already consumed it
			// above.
			if ( ( requestedProps & AppearancePropFlags.TextHAlign ) != 0 && !appData.HasPropertyBeenSet( AppearancePropFlags.TextHAlign ) )
			{
				appData.TextHAlign = HAlign.Center;
				requestedProps &= ~AppearancePropFlags.TextHAlign;
			}

			if ( ( requestedProps & AppearancePropFlags.TextVAlign ) != 0 && !appData.HasPropertyBeenSet( AppearancePropFlags.TextVAlign ) )
			{
				appData.TextVAlign = VAlign.Middle;
				requestedProps &= ~AppearancePropFlags.TextVAlign;
			}

			if ( ( requestedProps & AppearancePropFlags.ImageBackgroundAlpha ) != 0 && !appData.HasPropertyBeenSet( AppearancePropFlags.ImageBackgroundAlpha ) )
			{
				appData.ImageBackgroundAlpha = Alpha.Opaque;
				requestedProps &= ~AppearancePropFlags.ImageBackgroundAlpha;
			}

			if ( ( requestedProps & AppearancePropFlags.ImageBackgroundStyle ) != 0 && !appData.HasPropertyBeenSet( AppearancePropFlags.ImageBackgroundStyle ) )
			{
				appData.ImageBackgroundStyle = ImageBackgroundStyle.Stretched;
				requestedProps &= ~AppearancePropFlags.ImageBackgroundStyle;
			}

			// fall back to the control's font
			if ( ( requestedProps & AppearancePropFlags.FontDataName ) != 0 && !appData.HasPropertyBeenSet( AppearancePropFlags.FontDataName ) )
			{
				appData.FontData.Name = this.Font.Name;
				requestedProps &= ~AppearancePropFlags.FontDataName;
			}

			if ( ( requestedProps & AppearancePropFlags.FontDataSizeInPoints ) != 0 && !appData.HasPropertyBeenSet( AppearancePropFlags.FontDataSizeInPoints ) )
			{
				appData.FontData.SizeInPoints = this.Font.SizeInPoints;
				requestedProps &= ~AppearancePropFlags.FontDataSizeInPoints;
			}

			if ( ( requestedProps & AppearancePropFlags.FontDataBold ) != 0 && !appData.HasPropertyBeenSet( AppearancePropFlags.FontDataBold ) )
			{
				// The control's Font yields definite True or False, never Default, so resolved
				// text never stays indeterminate.
				appData.FontData.Bold = this.Font.Bold ? DefaultableBoolean.True : DefaultableBoolean.False;
				requestedProps &= ~AppearancePropFlags.FontDataBold;
			}

			if ( ( requestedProps & AppearancePropFlags.FontDataItalic ) != 0 && !appData.HasPropertyBeenSet( AppearancePropFlags.FontDataItalic ) )
			{
				appData.FontData.Italic = this.Font.Italic ? DefaultableBoolean.True : DefaultableBoolean.False;
				requestedProps &= ~AppearancePropFlags.FontDataItalic;
			}

			if ( ( requestedProps & AppearancePropFlags.FontDataUnderline ) != 0 && !appData.HasPropertyBeenSet( AppearancePropFlags.FontDataUnderline ) )
			{
				appData.FontData.Underline = this.Font.Underline ? DefaultableBoolean.True : DefaultableBoolean.False;
				requestedProps &= ~AppearancePropFlags.FontDataUnderline;
			}

			if ( ( requestedProps & AppearancePropFlags.FontDataStrikeout ) != 0 && !appData.HasPropertyBeenSet( AppearancePropFlags.FontDataStrikeout ) )
			{
				appData.FontData.Strikeout = this.Font.Strikeout ? DefaultableBoolean.True : DefaultableBoolean.False;
				requestedProps &= ~AppearancePropFlags.FontDataStrikeout;
			}
		}

		#endregion Appearance Resolution

		#region Event Raising Code

		/// <summary>
		/// Occurs when a group header has been selected.
		/// </summary>
		public event GroupEventHandler GroupSelected;

		/// <summary>
		/// This event is NOT supported.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public new event KeyPressEventHandler KeyPress { add {} remove {} }

		/// <summary>
		/// This event is NOT supported.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public new event KeyEventHandler KeyDown { add {} remove {} }

		/// <summary>
		/// This event is NOT supported.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public new event KeyEventHandler KeyUp { add {} remove {} }

		/// <summary>
		/// Occurs when an <see cref="Item"/> has been selected.
		/// </summary>
		public event ItemEventHandler ItemSelected;

		/// <summary>
		/// Occurs before the UltraListBar fires the click event for its default context menu items.
		/// </summary>
		public event BeforeDefaultContextMenuClickEventHandler BeforeDefaultContextMenuClicked;

		/// <summary>
		/// Occurs AFTER the UltraListBar has fired the click event for its default context menu items.
		/// </summary>
		public event AfterDefaultContextMenuClickEventHandler AfterDefaultContextMenuClicked;

		#endregion
    
		#region SubObject Property Change Notification Code

		#region SubObjectPropChangeHandler

		/// <summary>
		/// Event handler for the SubObject PropChanged event
		/// </summary>
		protected Infragistics.Shared.SubObjectPropChangeEventHandler SubObjectPropChangeHandler
		{
			get
			{
				// Created once and cached so that -= in Dispose and in the Groups setter removes
				// the same delegate that += added.
				if (null == this.subObjectPropChangeHandler)
					this.subObjectPropChangeHandler = new Infragistics.Shared.SubObjectPropChangeEventHandler( this.OnSubObjectPropChanged );
	
				return this.subObjectPropChangeHandler;
			}
		}
		#endregion SubObjectPropChangeHandler

		#region OnPropertyChanged
		/// <summary>
		/// Called when a property of the control has changed.
		/// </summary>
		/// <param name="e">Information about the property change.</param>
		protected override void OnPropertyChanged( Infragistics.Shared.PropertyChangedEventArgs e )
		{
			base.OnPropertyChanged( e );

			// redraw everything
			if ( this.Created )
				((UIElement)this.mainElement).DirtyChildElements( true );
		}
		#endregion OnPropertyChanged

		#region OnSubObjectPropChanged
		/// <summary>
		/// Called when properties of a subobject have been changed.
		/// </summary>
		/// <param name="propChangeInfo"></param>
		protected void OnSubObjectPropChanged( PropChangeInfo propChangeInfo )
		{
			// Until we're created there's no use in generating notifications
			if ( !this.Created ) return;

			PropertyIds propid;

			if ( propChangeInfo.Source == this.groups )
				propid = PropertyIds.Groups;
			else if ( propChangeInfo.Source == this.appearances )
				propid = PropertyIds.Appearances;
			else if ( this.HasAppearance == true && propChangeInfo.Source == this.appearanceHolder.RootAppearance )
				propid = PropertyIds.Appearance;
			else if ( this.HasHeaderAppearance == true && this.headerAppearanceHolder.RootAppearance == propChangeInfo.Source )
				propid = PropertyIds.HeaderAppearance;
			else if ( this.HasItemAppearance == true && propChangeInfo.Source == this.itemAppearanceHolder.RootAppearance )
				propid = PropertyIds.ItemAppearance;
			else
				return;	// not presently handled
			
			this.NotifyPropChange( propid, propChangeInfo );
		}

		#endregion OnSubObjectPropChanged

		#endregion

		#region ControlUIElement
		/// <summary>
		/// Overridden. Returns the main UI element displayed in the Infragistics.Win.UltraWinListBar.UltraListBarUIElement.
		/// </summary>
		protected override ControlUIElementBase ControlUIElement 
		{
			get { return this.mainElement; }
		}
		#endregion ControlUIElement
    
		#region Public Properties

		#region Text
		/// <summary>
		/// Overridden. The text associated with this control is not used.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[EditorBrowsable(EditorBrowsableState.Never)]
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

		#endregion Text

		#region TabStop
		/// <summary>
		/// This property is NOT supported.  Any attempt to set it will result in an exception.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public new bool TabStop 
		{
			get 
			{ 
				return false; 
			}
			set 
			{ 
				throw new NotSupportedException(SR.GetString("LE_NotSupportedException_5")); 
			}
		}
		#endregion TabStop

		#region TabIndex
		/// <summary>
		/// This property is NOT supported.  Any attempt to set it will result in an exception.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public new int TabIndex 
		{
			get 
			{ 
				return -1; 
			}
			set 
			{ 
				throw new NotSupportedException(SR.GetString("LE_NotSupportedException_6")); 
			}
		}
		#endregion TabIndex

		#region BackColor

		/// <summary>
		/// Gets/sets the background color of the ultra list bar.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[EditorBrowsable(EditorBrowsableState.Never)]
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

		#endregion BackColor

		#region ForeColor

		/// <summary>
		/// Gets/sets the default text color used while drawing text in the ultra list bar.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public override Color ForeColor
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

		#endregion ForeColor

		#region Groups

		/// <summary>
		/// Returns the collection of groups that exist within the UltraListBar control.
		/// </summary>
		[LocalizedCategory("LC_Data"),
		LocalizedDescription("LD_UltraListBar_P_Groups"),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public GroupsCollection Groups
		{
			get
			{
				if( null == this.groups )
				{
					this.groups = new GroupsCollection( this );

					// hook up to the prop change notifications
					this.groups.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.groups;
			}
			set
			{
				// The reference comparison makes assigning the current collection a no-op with no
				// notification. A null value is dereferenced below before the null check on the
				// stored field.
				if ( this.groups != value )
				{
					GroupsCollection clonedGroups = null;

					// A collection that belongs to a different control is cloned by serialization
					// so both controls don't share one instance. If cloning fails, the original is
					// adopted as it is.
					if (null != value.Control && value.Control != this)
					{
						try
						{
							clonedGroups = DisposableObject.CloneSerializableObject(value, new Serialization.Binder()) as GroupsCollection;
						}
						catch
						{
							clonedGroups = value;
						}
					}
					else
					{
						clonedGroups = value;
					}
					
					// The handler is unhooked from the outgoing collection before replacement, so
					// it stops raising notifications for this control.
					if ( this.groups != null )
					{
						this.groups.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
					}
					
					this.groups = clonedGroups;
					
					if( null != this.groups )
					{
						this.groups.SubObjectPropChanged += this.SubObjectPropChangeHandler;
						// InitControl binds the adopted collection to this control;
						// SetSelectedGroup rejects groups whose Control is another control.
						this.groups.InitControl( this );
					}

					this.NotifyPropChange( PropertyIds.Groups );
				}
			}
		}

		/// <summary>
		/// Used by the Windows Forms designer to determine if the property is to be persisted. Return true
		/// if there is at least two groups in the collection, 
		/// false otherwise.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected bool ShouldSerializeGroups()
		{
			// Two or more groups are always persisted. A single group is persisted only when it
			// has non-default settings, since OnCreateControl recreates one empty group anyway.
			if ( this.Groups.Count > 1 ) return true;

			if ( this.Groups.Count == 1 && this.groups[ 0 ].ShouldSerialize() ) return true;

			return false;
		}


		/// <summary>
		/// Gets the collection of groups for the UltraListBar; used for serialization in the Windows Forms Designer. Use of 
		/// this property was obsoleted; the ShouldSerializeXXXX method 
		/// for the Groups collection property returns false, so this property will never be requested
		/// by designer serialization. However, if the ShouldSerializeGroups should return true, we need 
		/// to protect against any recursion issues that may occur if the Groups reference changes during serialization.
		/// Instead, we'll clone the Groups collection and 
		/// return that copy; any modifications the settings of the properties in the clone in the Properties dialog
		/// will be ignored; note that this change will not appear in the winforms designer until the application 
		/// is reexecuted.
		/// </summary>
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[System.Obsolete("This property is no longer used for design time serialization", false)]
		public GroupsCollection GroupsStreamer
		{
			get 
			{ 
				try
				{
					// The getter hands out a clone so that changes to it do not reach the live
					// collection; when cloning throws it falls back to the live one.
					return DisposableObject.CloneSerializableObject( this.Groups, new Serialization.Binder() ) as GroupsCollection;
				}
				catch (System.Exception)
				{
					return this.Groups;
				}
			}
			set 
			{
				try
				{
					this.Groups = DisposableObject.CloneSerializableObject( value, new Serialization.Binder() ) as GroupsCollection;
				}
				catch (System.Exception)
				{
					this.Groups = value;
				}
			}
		}

		/// <summary>
		/// <b>Note: </b>This method should never be called, except by the designer. This method should not even appear in Intellisense.
		/// This method should have be 'private protected', but because C# doesn't allow this modifier, this method has an <b>EditorBrowsable</b> 
		/// attribute set to EditorBrowsableState.Never. Despite this, Intellisense will still show this method when invoking an instance 
		/// of the UltraListBar.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		protected bool ShouldSerializeGroupsStreamer()
		{
			return false;
		}

		/// <summary>
		/// Clears the <see cref="Groups"/> collection. This is accomplished by calling the Clear method of the collection.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetGroups()
		{
			if( this.groups != null ) 
			{
				this.groups.Clear();
				this.NotifyPropChange( PropertyIds.Groups );
			}
		}
		#endregion

		#region Appearances

		/// <summary>
		/// Returns a collection of appearances.
		/// </summary>
		[LocalizedDescription("LD_UltraListBar_P_Appearances")]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public AppearancesCollection Appearances
		{
			get
			{
				if (this.appearances == null)
				{
                    this.appearances = new AppearancesCollection(this);
					// hook up to the prop change notifications
					this.appearances.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.appearances;
			}
		}

		/// <summary>
		/// Used by the Windows Forms designer to determine if the property is to be persisted.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected bool ShouldSerializeAppearances() 
		{ 
			return this.appearances != null && this.appearances.Count > 0; 
		}

		/// <summary>
		/// Clears the <see cref="Appearances"/> collection. This is accomplished by calling the Clear method of the collection.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetAppearances()
		{
			if( null == this.appearances )
				return;
	
			this.appearances.Clear();
		
			this.NotifyPropChange( PropertyIds.Appearances );
		}

		#endregion




		#region SelectedGroup
		/// <summary>
		/// This method is called after the control has been created.
		/// </summary>
		protected override void OnCreateControl()
		{
			base.OnCreateControl();

			// If there are no groups present in the listbar, add one
			this.EnsureOneGroupExists();

			this.SelectedGroupChanged();
		}

		internal void EnsureOneGroupExists()
		{
			if( this.Groups.Count < 1 )
			{
				this.Groups.Add();
			}
		}
		/// <summary>
		/// Returns or sets the currently selected <see cref="Group"/> instance.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public Group SelectedGroup
		{
			get
			{
				// With nothing explicitly selected, the first group is reported as selected, so
				// callers see a group whenever at least one exists. The field itself stays null
				// until SetSelectedGroup is called.
				if (this.selectedGroup == null && this.Groups.Count > 0)
					return this.groups[0];

				return this.selectedGroup;
			}
		}

		// Internal Version for speed
		internal void SetSelectedGroup(Group group)
		{
			// A group from a different control is refused; null is accepted and clears the
			// explicit selection, after which the getter falls back to the first group.
			if (group != null && group.Control != this)
				throw new ArgumentException(SR.GetString("LE_ArgumentException_7"));

			// Reselecting the same group returns early, so neither the redraw nor the
			// GroupSelected event happens.
			if (this.selectedGroup == group)	// Selecting the same thing
				return;

			// remove the highlight state of the group header of the currently selected group			
			if (this.selectedGroup != null)
			{
				// Dirty the group header so it will redraw non selected
				this.selectedGroup.UIElement.DirtyChildElements();
			}

			// set the new selected groups and fire event accordingly
			this.selectedGroup = group;

			this.SelectedGroupChanged();
		}
		#endregion SelectedGroup

		#region Orientation
		/// <summary>
		/// Returns or sets the orientation of the UltraListBar control within its parent.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraListBar_P_Orientation")]
		public Orientation Orientation
		{
			get
			{
				return this.orientation;
			}

			set
			{
				if (value != this.orientation)
				{
					// An undefined enum value is rejected before it is stored, so the field only
					// ever holds defined values.
					if(!Enum.IsDefined(typeof(Orientation), value))
					{						
						throw new ArgumentException();
					} 

					this.orientation = value;

					// Performance
					((UIElement)this.mainElement).DirtyChildElements();

					// Notify
					this.NotifyPropChange( PropertyIds.Orientation );
				}
			}
		}
		#endregion Orientation

		#region GroupHeadersVisible
		/// <summary>
		/// Gets or sets a value indicating whether the group headers are visible or not.
		/// </summary>
		[Category("Appearance")]
		[Description("Returns/sets whether or not the control displays group headers.")]
		public bool GroupHeadersVisible
		{
			get
			{
				return this.groupHeadersVisible;
			}
			set
			{
				if (value != this.groupHeadersVisible)
				{
					this.groupHeadersVisible = value;

					// Dirty 
					((UIElement)this.mainElement).DirtyChildElements();

					this.NotifyPropChange( PropertyIds.GroupHeadersVisible );
				}
			}
		}
		#endregion GroupHeadersVisible

		#region ShouldSerialize Methods
		/// <summary>
		/// Used by the Windows Forms designer to determine if the property is to be persisted.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool ShouldSerializeOrientation() 
		{
			if (this.orientation != Orientation.Vertical) return true;

			return false;
		}


		/// <summary>
		/// Used by the Windows Forms designer to determine if the property is to be persisted.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool ShouldSerializeGroupHeadersVisible() 
		{
			if (this.groupHeadersVisible == false)
				return true;

			return false;
		}
		#endregion ShouldSerialize Methods

		#region Reset Methods
		/// <summary>
		/// Resets the <c>Orientation</c> property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetOrientation()
		{
			if (this.orientation != Orientation.Vertical) 
			{
				this.orientation = Orientation.Vertical;

				this.NotifyPropChange( PropertyIds.Orientation );
			}
		}


		/// <summary>
		/// Resets the <c>GroupHeadersVisible</c> property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetGroupHeadersVisible()
		{
			if (this.groupHeadersVisible == false) 
			{
				this.groupHeadersVisible = true;

				this.NotifyPropChange( PropertyIds.GroupHeadersVisible );
			}
		}
		#endregion Reset Methods

		#region ShowContextMenus
		/// <summary>
		/// Gets/sets whether to automatically show the default context menu for Groups and Items.
		/// </summary>
		[LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LD_UltraListBar_P_ShowContextMenus")]
		public bool ShowContextMenus
		{
			get
			{
				// At run time an assigned ContextMenu overrides the built-in menus, whatever the
				// stored flag is; in design mode the stored value is always returned.
				if (!this.DesignMode && this.ContextMenu != null)
					return false;

				return this.showContextMenus;
			}
			set
			{
                if(this.showContextMenus != value)
				{
					this.showContextMenus = value;
                    this.NotifyPropChange(PropertyIds.ShowContextMenus);
				}
			}
		}

		/// <summary>
		/// This method should not be called, in most cases!
		/// Used by the Windows Forms designer to determine if the property is to be persisted.
		/// </summary>
		/// <returns>true if the property differs from its default value.</returns>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool ShouldSerializeShowContextMenus() 
		{
			// Only false is persisted because true is the field's default.
			if (!this.showContextMenus) return true;

			return false;
		}

		/// <summary>
		/// Resets the <c>ShowContextMenus</c> property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetShowContextMenus()
		{
			if (!this.showContextMenus) 
			{
				this.showContextMenus = true;

                this.NotifyPropChange(PropertyIds.ShowContextMenus);
			}
		}
		#endregion ShowContextMenus

		#endregion

		#region Event Handlers

		/// <summary>
		/// occurs when the control is resized
		/// this method stretches the main UIElement across the control
		/// </summary>
		/// <param name="e">This parameter is not used.</param>
		protected override void OnResize(EventArgs e) 
		{			
			base.OnResize(e);

			// The main element always covers the whole client area; layout of its children follows
			// from this rectangle.
			this.mainElement.Rect = this.ClientRectangle;
		}



		#endregion

		#region Private Methods

		#region SelectedGroupChanged

		internal void SelectedGroupChanged()
		{
			// Before the handle exists there are no elements to dirty and no GroupSelected is
			// raised; OnCreateControl calls this again once creation is done.
			if( !this.Created )
				return;

			// Dirty the elements
			((UIElement)this.mainElement).DirtyChildElements();

			// Fire the event
			this.OnGroupSelected( new GroupEventArgs( this.SelectedGroup ) );
		}

		/// <summary>
		/// Raises the GroupSelected event.
		/// </summary>
		/// <param name="e">An instance of GroupEventArgs containing information relevant to the event.</param>
		protected virtual void OnGroupSelected( GroupEventArgs e )
		{
			if ( this.GroupSelected != null )
				this.GroupSelected( this, e );
		}

		/// <summary>
		/// Raises the ItemSelected event.
		/// </summary>
		/// <param name="e">An instance of ItemEventArgs containing information relevant to the event.</param>
		protected virtual void OnItemSelected( ItemEventArgs e )
		{
			if ( this.ItemSelected != null )
				this.ItemSelected( this, e );
		}

		/// <summary>
		/// Raises the AfterDefaultContextMenuClicked event.
		/// </summary>
		/// <param name="e">An instance of AfterDefaultContextMenuClickArgs containing information relevant to the event.</param>
		protected virtual void OnAfterDefaultContextMenuClicked( AfterDefaultContextMenuClickArgs e )
		{
			if ( this.AfterDefaultContextMenuClicked != null )
				this.AfterDefaultContextMenuClicked( this, e );
		}

		/// <summary>
		/// Raises the BeforeDefaultContextMenuClicked event.
		/// </summary>
		/// <param name="e">An instance of BeforeDefaultContextMenuClickArgs containing information relevant to the event.</param>
		protected virtual void OnBeforeDefaultContextMenuClicked( BeforeDefaultContextMenuClickArgs e )
		{
			if ( this.BeforeDefaultContextMenuClicked != null )
				this.BeforeDefaultContextMenuClicked( this, e );
		}

		#endregion

		#region SelectedItemChanged

		internal void SelectedItemChanged( Item item )
		{
			// Fire the event
			if (item != null)
				this.OnItemSelected( new ItemEventArgs( item ) );
		}

		#endregion

		#region SmallImageList

		/// <summary>
		/// Returns or sets an ImageList containing small icons displayed when using the SmallIcon style or Item icons.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraListBar_P_SmallImageList")]
		public ImageList SmallImageList
		{
			get
			{
				return this.smallImageList;
			}
			set
			{
				if ( value != this.smallImageList ) 
				{
					this.smallImageList = value;

					// Dirty 
					if ( this.Created && null != this.mainElement )
						((UIElement)this.mainElement).DirtyChildElements( true );

					this.NotifyPropChange( PropertyIds.SmallImageList );
				}
			}
		}

		/// <summary>
		/// Returns true if the SmallImageList property should be persisted.  This method is called by the designer
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool ShouldSerializeSmallImageList()
		{
			return ( null != this.smallImageList );
		}

		/// <summary>
		/// Resets the <c>SmallImageList</c> property back to it's default state.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetSmallImageList()
		{
			if( null != this.smallImageList )
			{
				this.smallImageList = null;
				this.NotifyPropChange( PropertyIds.SmallImageList );
			}
		}
		#endregion SmallImageList

		#region LargeImageList

		/// <summary>
		/// Returns or sets a ImageList containing large icons displayed when using the LargeIcon style or Item icons.
		/// </summary>
		[LocalizedDescription("LD_UltraListBar_P_LargeImageList")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[LocalizedCategory("LC_Appearance")]
		public ImageList LargeImageList
		{
			get
			{
				return this.largeImageList;
			}
			set
			{
				if ( value != this.largeImageList ) 
				{
					this.largeImageList = value;

					// Dirty 
					if ( this.Created && null != this.mainElement )
						((UIElement)this.mainElement).DirtyChildElements( true );

					this.NotifyPropChange( PropertyIds.LargeImageList );
				}
			}
		}

		/// <summary>
		/// Returns true if the LargeImageList property should be persisted.  This method is called by the designer
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool ShouldSerializeLargeImageList()
		{
			return ( null != this.largeImageList );
		}

		/// <summary>
		/// Resets the <c>LargeImageList</c> property back to it's default state.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetLargeImageList()
		{
			if( null != this.largeImageList )
			{
				this.largeImageList = null;
				this.NotifyPropChange( PropertyIds.LargeImageList );
			}
		}

		#endregion LargeImageList

		#region GetGroupContextMenu, OnGroupContextMenuPopup, OnAddGroupClick, OnRemoveGroupClick, OnAddItemClick, OnLargeIconsClick

		// retrieves the default context menu for Groups within the UltraListBar
		internal ContextMenu GetGroupContextMenu()
		{
			// Built once and reused; the separators are plain "-" entries, which WinForms draws as
			// divider lines.
			if ( null == this.ctxmenuGroup )
			{
				this.ctxmenuGroup = new ContextMenu();
				this.ctxmenuGroup.Popup += new EventHandler( this.OnGroupContextMenuPopup );

				this.miAddGroup = new MenuItem( SR.GetString("GroupContextMenuAddGroup") );
				this.miAddGroup.Click += new EventHandler( this.OnAddGroupClick );
				this.ctxmenuGroup.MenuItems.Add( this.miAddGroup );
				
				this.miRemoveGroup = new MenuItem( SR.GetString("GroupContextMenuRemoveGroup") );
				this.miRemoveGroup.Click += new EventHandler( this.OnRemoveGroupClick );
				this.ctxmenuGroup.MenuItems.Add( this.miRemoveGroup );

				this.ctxmenuGroup.MenuItems.Add( new MenuItem( "-" ) );

				this.miAddItem = new MenuItem( SR.GetString("GroupContextMenuAddItem") );
				this.miAddItem.Click += new EventHandler( this.OnAddItemClick );
				this.ctxmenuGroup.MenuItems.Add( this.miAddItem );

				this.ctxmenuGroup.MenuItems.Add( new MenuItem( "-" ) );

				this.miLargeIcons = new MenuItem( SR.GetString("GroupContextMenuLargeIcons") );
				this.miLargeIcons.Click += new EventHandler( this.OnLargeIconsClick );
				this.ctxmenuGroup.MenuItems.Add( this.miLargeIcons );

			}

			return this.ctxmenuGroup;
		}

		// sets the enabled states accordingly
		private void OnGroupContextMenuPopup( object sender, EventArgs e )
		{
			// Enable / Disable RemoveGroup
			this.miRemoveGroup.Enabled = (this.SelectedGroup != null && this.Groups.Count > 1);

			// Check / Uncheck Large Icons
			this.miLargeIcons.Checked = ( this.SelectedGroup.Style == Style.LargeIcons );		

			// Captions are re-read on every popup so the menu follows a change of UI culture after
			// it was first built.
			this.miRemoveGroup.Text = SR.GetString("GroupContextMenuRemoveGroup");
			this.miLargeIcons.Text = SR.GetString("GroupContextMenuLargeIcons");
			this.miAddItem.Text = SR.GetString("GroupContextMenuAddItem");
			this.miAddGroup.Text = SR.GetString("GroupContextMenuAddGroup");
		}

		// handler for default context menu - Add Group
		private void OnAddGroupClick( object sender, EventArgs e )
		{
			// A handler that sets Cancel stops the action, and no After event is raised for it.
			if( this.FireBeforeDefaultContextMenuClickEvent( null, ContextMenuAction.AddGroup ) )
				return;
            
			// add a new group
			Group group = this.Groups.Add();
			
			this.FireAfterDefaultContextMenuClickEvent( group, ContextMenuAction.AddGroup );
		}

		// handler for default context menu - Remove Group
		private void OnRemoveGroupClick( object sender, EventArgs e )
		{
			// Remove is only confirmed after the Before event passes; declining the dialog raises
			// no After event.
			if( this.FireBeforeDefaultContextMenuClickEvent( this.SelectedGroup, ContextMenuAction.RemoveGroup ) )
				return;

			if ( MessageBox.Show( SR.GetString("RemoveGroupDialogMessage", this.SelectedGroup.Text ),
				SR.GetString("RemoveGroupDialogTitle"),
				MessageBoxButtons.YesNo, MessageBoxIcon.Information ) == DialogResult.Yes )
			{
				// remove the group
				this.Groups.Remove( this.SelectedGroup );
				
				// must have a group at all times - if all the groups were removed, add one
				this.EnsureOneGroupExists();

				// set up event args
				this.FireAfterDefaultContextMenuClickEvent( null, ContextMenuAction.RemoveGroup );

			}
		}

		// handler for default context menu - Add item
		private void OnAddItemClick( object sender, EventArgs e )
		{
			if( this.FireBeforeDefaultContextMenuClickEvent( null, ContextMenuAction.AddItem ) )
				return;
            
			// Add Item
			Item item = this.SelectedGroup.Items.Add();

			this.FireAfterDefaultContextMenuClickEvent( item, ContextMenuAction.AddItem );
		}

		// handler for default context menu - Large Icons
		private void OnLargeIconsClick( object sender, EventArgs e )
		{
			if( this.FireBeforeDefaultContextMenuClickEvent( this.SelectedGroup, ContextMenuAction.LargeIcons ) )
				return;

			// A group can be null here only when none exist; the After event is still raised with
			// that value.
			if ( null != this.SelectedGroup )
			{
				// Toggle SmallIcons
				if ( this.miLargeIcons.Checked ) 
				{
					this.SelectedGroup.Style = Style.SmallIcons;
				}
				else
				{
					this.SelectedGroup.Style = Style.LargeIcons;
				}

				// Dirty
				this.SelectedGroup.UIElement.DirtyChildElements();
			}
			this.FireAfterDefaultContextMenuClickEvent( this.SelectedGroup, ContextMenuAction.LargeIcons );
		}

		#endregion GetGroupContextMenu, OnGroupContextMenuPopup, OnAddGroupClick, OnRemoveGroupClick, OnAddItemClick, OnLargeIconsClick

		#region GetItemContextMenu, OnRemoveItemClick

		// retrieves the default context menu for Items within a Group of the UltraListBar
		internal ContextMenu GetItemContextMenu( Item item )
		{
			// keep track of which item was right clicked
			this.rightClickItem = item;

			if ( null == this.ctxmenuItem )
			{
				this.ctxmenuItem = new ContextMenu();
				this.ctxmenuItem.MenuItems.Add( new MenuItem( SR.GetString("ItemContextMenuRemoveItem") , new EventHandler( this.OnRemoveItemClick ) ) );
			}
			return this.ctxmenuItem;
		}

		// handler for default context menu - Remove item
		private void OnRemoveItemClick( object sender, EventArgs e )
		{
			if( this.FireBeforeDefaultContextMenuClickEvent( this.rightClickItem, ContextMenuAction.RemoveItem ) )
				return;

			if ( MessageBox.Show( SR.GetString("RemoveItemDialogMessage", this.rightClickItem.Text ),
				SR.GetString("RemoveItemDialogTitle"), 
				MessageBoxButtons.YesNo, MessageBoxIcon.Information ) == DialogResult.Yes )
			{
				// remove the item
				this.SelectedGroup.Items.Remove( this.rightClickItem );

				// set up the event args
				this.FireAfterDefaultContextMenuClickEvent( null, ContextMenuAction.RemoveItem );
			}
		}

		#endregion GetItemContextMenu, OnRemoveItemClick

		#region ItemAppearances

		/// <summary>
		/// Returns the appearance for item headers when the item is not selected.
		/// </summary>
		[LocalizedDescription("LD_UltraListBar_P_ItemAppearance")]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public AppearanceBase ItemAppearance
		{
			get
			{
				if( null == this.itemAppearanceHolder )
				{
					this.itemAppearanceHolder = new AppearanceHolder();

					// hook up to the prop change notifications
					this.itemAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
				
				// The collection link is refreshed on every read so appearances named by key
				// resolve against this control's Appearances.
				this.itemAppearanceHolder.Collection = this.Appearances;

				return this.itemAppearanceHolder.Appearance;
			}
			set
			{
				// The assignment also goes through when the holder exists without an appearance,
				// even if the value compares equal, so the first assignment always takes effect.
				if( null == this.itemAppearanceHolder || false == this.itemAppearanceHolder.HasAppearance || value != this.itemAppearanceHolder.Appearance )
				{
					if( null == this.itemAppearanceHolder )
					{
						this.itemAppearanceHolder = new AppearanceHolder();

						// hook up to the prop change notifications
						this.itemAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.itemAppearanceHolder.Collection = this.Appearances;

					this.itemAppearanceHolder.Appearance = value;

					this.NotifyPropChange( PropertyIds.ItemAppearance );
				}
			}
		}
		/// <summary>
		/// Indicates whether appearance for item headers is set.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public bool HasItemAppearance
		{
			get
			{
#pragma warning disable 0618

                return this.itemAppearanceHolder != null && this.itemAppearanceHolder.HasAppearance;
#pragma warning restore 0618
			}
		}
		
		/// <summary>
		/// Used by the Windows Forms designer to determine if the property is to be persisted. Returns false if the
		/// editor will specify a reset of the ItemAppearance; this prevents the code serializtion to reset
		/// the ItemAppearance. This behavior does not match the default serialization behavior used by designer serialization. It allows the 
		/// reference of ItemAppearance to be persisted if it contains a subset of properties and if the ResetItemAppearance method has
		/// been called.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool ShouldSerializeItemAppearance()
		{
			return this.HasItemAppearance && this.itemAppearanceHolder.ShouldSerialize();
		}

        /// <summary>
		/// Resets the ItemAppearance property to its default value. Calling this method will cause code serialization
		/// to close a previously opened ShouldSerializeXXXX block. You can also call this method on specific properties on the
		/// lower level object to perform similar results.
		/// <seealso cref="AppearanceBase"/>
		/// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetItemAppearance()
		{
			if ( this.HasItemAppearance )
			{
				this.itemAppearanceHolder.Reset();

				this.NotifyPropChange( PropertyIds.ItemAppearance );
			}
		}
		#endregion

		#region HeaderAppearance

		/// <summary>
		/// Returns the appearance for group headers.
		/// </summary>
		[LocalizedDescription("LD_UltraListBar_P_HeaderAppearance")]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public AppearanceBase HeaderAppearance
		{
			get
			{
				if( null == this.headerAppearanceHolder )
				{
					this.headerAppearanceHolder = new AppearanceHolder();

					// hook up to the prop change notifications
					this.headerAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				this.headerAppearanceHolder.Collection = this.Appearances;

				return this.headerAppearanceHolder.Appearance;
			}
			set
			{
				if( null == this.headerAppearanceHolder || false == this.headerAppearanceHolder.HasAppearance || value != this.headerAppearanceHolder.Appearance )
				{
					if( null == this.headerAppearanceHolder )
					{
						this.headerAppearanceHolder = new AppearanceHolder();
						
						// hook up to the prop change notifications
						this.headerAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.headerAppearanceHolder.Collection = this.Appearances;

					this.headerAppearanceHolder.Appearance = value;

					this.NotifyPropChange( PropertyIds.HeaderAppearance );
				}
			}
		}

		/// <summary>
		/// Indicates whether the appearance for group headers was set.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public bool HasHeaderAppearance
		{
			get
			{
#pragma warning disable 0618
                return this.headerAppearanceHolder != null && this.headerAppearanceHolder.HasAppearance;
#pragma warning restore 0618
			}
		}

		/// <summary>
		/// Used by the Windows Forms designer to determine if the property is to be persisted. Returns false if the
		/// editor will specify a reset of the HeaderAppearance; this prevents the code serializtion to reset
		/// the HeaderAppearance. This behavior does not match the default serialization behavior used by designer serialization. It allows the 
		/// reference of HeaderAppearance to be persisted if it contains a subset of properties and if the ResetHeaderAppearance method has
		/// been called.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool ShouldSerializeHeaderAppearance()
		{
			return this.HasHeaderAppearance && this.headerAppearanceHolder.ShouldSerialize();
		}

        /// <summary>
		/// Resets the HeaderAppearance property to its default value. Calling this method will cause code serialization
		/// to close a previously opened ShouldSerializeXXXX block. You can also call this method on specific properties on the
		/// lower level object to perform similar results.
		/// <seealso cref="AppearanceBase"/>
		/// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetHeaderAppearance()
		{
			if ( this.HasHeaderAppearance )
			{
				this.headerAppearanceHolder.Reset();

				this.NotifyPropChange( PropertyIds.HeaderAppearance );
			}
		}

		#endregion

		#region Appearance

		/// <summary>
		/// Returns the appearance of the entire control.
		/// </summary>
		[LocalizedDescription("LD_UltraListBar_P_Appearance")]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public AppearanceBase Appearance
		{
			get
			{
				if( null == this.appearanceHolder )
				{
					this.appearanceHolder = new AppearanceHolder();
					
					// hook up to the prop change notifications
					this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				this.appearanceHolder.Collection = this.Appearances;
				
				return this.appearanceHolder.Appearance;
			}
			set
			{
				if( null == this.appearanceHolder || false == this.appearanceHolder.HasAppearance || value != this.appearanceHolder.Appearance )
				{
					if( null == this.appearanceHolder )
					{
						this.appearanceHolder = new AppearanceHolder();
	
						// hook up to the prop change notifications
						this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.appearanceHolder.Collection = this.Appearances;

					this.appearanceHolder.Appearance = value;

					this.NotifyPropChange( PropertyIds.Appearance );
				}
			}
		}

		/// <summary>
		/// Indicates whether the appearance is set.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public bool HasAppearance
		{
			get
			{
#pragma warning disable 0618

                return this.appearanceHolder != null && this.appearanceHolder.HasAppearance;
#pragma warning restore 0618
			}
		}

		/// <summary>
		/// Used by the Windows Forms designer to determine if the property is to be persisted. Returns false if the
		/// editor will specify a reset of the Appearance; this prevents the code serializtion to reset
		/// the Appearance. This behavior does not match the default serialization behavior used by designer serialization. It allows the 
		/// reference of Appearance to be persisted if it contains a subset of properties and if the ResetAppearance method has
		/// been called.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool ShouldSerializeAppearance()
		{
			return this.HasAppearance && this.appearanceHolder.ShouldSerialize();
		}
		/// <summary>
		/// Resets the Appearance property to its default value. Calling this method will cause code serialization
		/// to close a previously opened ShouldSerializeXXXX block. You can also call this method on specific properties on the
		/// lower level object to perform similar results.
		/// <seealso cref="AppearanceBase"/>
		/// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetAppearance()
		{
			if ( this.HasAppearance )
			{
				this.appearanceHolder.Reset();

                this.NotifyPropChange(PropertyIds.Appearance);
			}
		}
		#endregion Appearance

		#region DefaultIcon

		/// <summary>
		/// Returns/sets the default icon to show for items which have no image or if the item's image could not be loaded.
		/// </summary>
		[DefaultValue(null)]
		[LocalizedDescription("LD_UltraListBar_P_DefaultIcon")]
		[LocalizedCategory("LC_Appearance")]
		public Icon DefaultIcon
		{
			get
			{
				return this.defaultIcon;
			}
			set
			{
				if ( value != this.defaultIcon ) 
				{
					this.defaultIcon = value;
					// Cached bitmaps come from the old icon, so they are dropped and rebuilt on
					// the next read.
					this.ClearDefaultImages();

					// Dirty 
					((UIElement)this.mainElement).DirtyChildElements();

					this.NotifyPropChange( PropertyIds.DefaultIcon );
				}
			}
		}
		#endregion DefaultIcon

		#region EnterEditModeHelper, FontStyleFromAppearance, ExitEditMode, textBox_KeyDown, textBox_Leave
		/// <summary>
		/// Created on first use and added to Controls once; Dispose unhooks its handlers and
		/// removes it.
		/// </summary>
		private TextBox TextBox
		{
			get
			{
				if ( textBox == null )
				{
					this.textBox = new TextBox();
					
					this.textBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
					this.textBox.Name = "TextBox";
					this.textBox.KeyDown += new KeyEventHandler( textBox_KeyDown );
					this.textBox.Leave += new EventHandler( textBox_Leave );
				
					// add it to the controls list
					this.Controls.Add( textBox );
				}
				
				return this.textBox;
			}
		}

		internal void EnterEditModeHelper( Group group, Item item, Rectangle rect, HorizontalAlignment align )
		{
			// Any edit already in progress is committed, not cancelled, before a new one starts.
			this.ExitEditMode();

			// A non-null group selects group renaming; otherwise item must be non-null, since its
			// Text is read with no check.
			if ( group != null )
			{
				this.groupBeingRenamed = group;
				this.TextBox.Text = group.Text;

				// Minimum edit-box width in pixels.
				const int minWidth = 25;

				// An empty caption or a rectangle narrower than 25 pixels gets a 25-pixel-wide box
				// at the rectangle's height, so there is always room to type; for example a 10x20
				// rect gives a 25x20 box.
				if ( group.Text == String.Empty || rect.Size.Width < minWidth )
				{
					this.TextBox.Size = new Size( minWidth, rect.Size.Height );
				}
				else
				{
					this.TextBox.Size = rect.Size;
				}
			}
			else
			{
				this.itemBeingRenamed = item;
				this.TextBox.Text = item.Text;

				const int minWidth = 25;

				if ( item.Text == String.Empty || rect.Size.Width < minWidth )
				{
					this.TextBox.Size = new Size( minWidth, rect.Size.Height );
				}
				else
				{
					this.TextBox.Size = rect.Size;
				}
			}
			this.TextBox.Location = rect.Location;
			this.TextBox.TextAlign = align;

			// set t he font according to what the Item or Group calls for in the Appearance

			// resolve the options that control the font
			AppearanceData appDataFont = new AppearanceData();
			// Only font settings are requested, so resolution fills in just what CreateFont needs;
			// anything the appearance chain leaves unset falls back to the control's Font in
			// ResolveRemainingSettings.
			AppearancePropFlags requestedProps = AppearancePropFlags.FontData 
				| AppearancePropFlags.FontDataName
				| AppearancePropFlags.FontDataSizeInPoints
				| AppearancePropFlags.FontDataBold
				| AppearancePropFlags.FontDataItalic
				| AppearancePropFlags.FontDataUnderline
				| AppearancePropFlags.FontDataStrikeout;

			if ( group != null )
			{
				group.ResolveHeaderAppearance( ref appDataFont, ref requestedProps );
			}
			else
			{
				item.ResolveAppearance( ref appDataFont, ref requestedProps );
			}

			// CreateFont is given the control's Font as the base that unset font values come from.
			Font fontOrig = this.Font;
			Font fontNew = appDataFont.CreateFont( this.Font );

			// Only a font built from the appearance is owned by this control; when CreateFont
			// returns null the control's own Font is reused, and ExitEditMode must not dispose
			// that one.
			this.fontCreated = fontNew != null ? true : false;

			if ( fontNew == null )
			{
				fontNew = fontOrig;
			}

			this.TextBox.Font = fontNew;

			this.TextBox.Show();

			// Must change focus otherwise this will trigger the listbar codes to end edit mode immediately
			try
			{		
				// Asserting UI permission lets Focus succeed when callers lack window permissions;
				// the assert is only made when this assembly shares the framework's public key,
				// and a SecurityException from either step is swallowed so edit mode still opens,
				// just without focus.
				if ( DisposableObject.HasSamePublicKey( this.GetType() ) )
				{
					// For some reason we get a Security exception with SetFocus
					System.Security.Permissions.UIPermission UIPerm = new System.Security.Permissions.UIPermission( System.Security.Permissions.UIPermissionWindow.AllWindows );
					UIPerm.Assert();
				}

				// Focus must move into the text box here; without it the control's own handling
				// ends edit mode at once. This uses the field directly, which the TextBox property
				// above has already created.
				textBox.Focus();
			}
			catch ( System.Security.SecurityException )
			{
			}
		}

		private System.Drawing.FontStyle FontStyleFromAppearance( AppearanceData appearance )
		{
			System.Drawing.FontStyle fontStyle = FontStyle.Regular;

			if ( DefaultableBoolean.True == appearance.FontData.Bold )
				fontStyle |= FontStyle.Bold;

			if ( DefaultableBoolean.True == appearance.FontData.Italic )
				fontStyle |= FontStyle.Italic;

			if ( DefaultableBoolean.True == appearance.FontData.Underline )
				fontStyle |= FontStyle.Underline;

			if ( DefaultableBoolean.True == appearance.FontData.Strikeout )
				fontStyle |= FontStyle.Strikeout;

			return fontStyle;
		}

		/// <summary>
		/// Ends edit mode, accepting any changes made to the caption of the item/group.
		/// </summary>
		public void ExitEditMode()
		{
			this.ExitEditMode( false );
		}

		/// <summary>
		/// Ends edit mode, optionally discarding any changes made to the caption of the item/group.
		/// </summary>
		/// <param name="cancelChanges">true to revert the caption to it's original value; false to accept the changes.</param>
		public void ExitEditMode( bool cancelChanges )
		{
			// Group rename takes precedence; EnterEditModeHelper clears both targets first and
			// sets only one, so at most one of the two is non-null here.
			if ( this.groupBeingRenamed != null )
			{
				if ( !cancelChanges )
				{
					this.groupBeingRenamed.Text = textBox.Text;
				}

				this.groupBeingRenamed = null;
			}
			else
			if ( this.itemBeingRenamed != null )
			{
				if ( !cancelChanges )
				{
					this.itemBeingRenamed.Text = textBox.Text;
				}

				this.itemBeingRenamed = null;
			}

			// Reached even when nothing was being renamed, so calling this when not editing still
			// creates the text box through the TextBox property.
			this.TextBox.Hide();
			// The created font is swapped out of the text box before it is disposed, so the text
			// box never holds a disposed font. A font that came from the control itself is left
			// alone.
			if ( fontCreated )
			{
				fontCreated = false;

				// Get the this.TextBox.Font changed to something else
				Font font = this.TextBox.Font;
				this.TextBox.Font = Control.DefaultFont;
				font.Dispose();
			}
		}

		private void textBox_KeyDown( object sender, KeyEventArgs e )
		{
			// Escape cancels the rename; Enter commits it. Other keys go to the text box as usual.
			if ( e.KeyCode == Keys.Escape )
			{
				this.ExitEditMode( true );
			}
			else
			if ( e.KeyCode == Keys.Enter )
			{
				this.ExitEditMode();
			}
		}

		private void textBox_Leave( object sender, EventArgs e )
		{
			// Leaving the box commits the edit, so clicking elsewhere keeps the typed text.
			this.ExitEditMode();
		}

		#endregion EnterEditModeHelper, FontStyleFromAppearance, ExitEditMode, textBox_KeyDown, textBox_Leave

		#region DefaultStyle

		/// <summary>
		/// Returns or sets the style that all groups should use when displaying groups. 
		/// </summary>
		[LocalizedDescription("LD_UltraListBar_P_DefaultStyle")]
		[DefaultValue(Style.LargeIcons)]
		[LocalizedCategory("LC_Appearance")]
		public Style DefaultStyle
		{
			get
			{
				return this.defaultStyle;
			}
			set
			{
				if ( value != this.defaultStyle ) 
				{
					if(!Enum.IsDefined(typeof(Style), value))
					{						
						throw new ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_8"));
					} 

					this.defaultStyle = value;

					this.NotifyPropChange( PropertyIds.DefaultStyle );
				}
			}
		}
		#endregion DefaultStyle

		#region BorderStyle

		/// <summary>
		/// Gets or sets the border style of the group header and item buttons.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraListBar_P_BorderStyle")]
		public UIElementBorderStyle BorderStyle
		{
			get
			{
				return this.borderStyle;
			}

			set
			{
				if (value != this.borderStyle)
				{
					if(!Enum.IsDefined(typeof(UIElementBorderStyle), value))
					{						
						throw new ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_9"));
					} 

					this.borderStyle = value;

					// Performance
					((UIElement)this.mainElement).DirtyChildElements();

					// Notify
					this.NotifyPropChange( PropertyIds.BorderStyle );
				}
			}
		}

		internal UIElementButtonStyle ItemButtonStyleResolved
		{
			get
			{
				UIElementButtonStyle btnStyle = this.FlatMode ?
					UIElementButtonStyle.FlatButton :
					UIElementButtonStyle.ButtonSoft;

				// The chosen style is then adjusted for the control's current display settings.
				return DrawUtility.AdjustedButtonStyle( btnStyle, ControlUIElement );
			}
		}

		internal UIElementButtonStyle GroupButtonStyleResolved
		{
			get
			{
				return DrawUtility.AdjustedButtonStyle( UIElementButtonStyle.Button3D, ControlUIElement );
			}
		}

		#endregion BorderStyle

		#region Members that have been "obsoleted"

		/// <summary>
		/// Returns true if the BorderStyle property should be persisted.  This method is called by the designer
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool ShouldSerializeBorderStyle() 
		{
			if (this.borderStyle != UIElementBorderStyle.Default) return true;

			return false;
		}

		/// <summary>
		/// Resets the <c>BorderStyle</c> property back to it's default state.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetBorderStyle()
		{
			// Goes through the property, which already notifies, so the notification below is
			// raised a second time.
			if (this.BorderStyle != UIElementBorderStyle.Default) 
			{
				this.BorderStyle = UIElementBorderStyle.Default;
                
				this.NotifyPropChange( PropertyIds.BorderStyle );
			}
		}

		#endregion Members that have been "obsoleted"

		#region InitializeMemberVariables

		/// <summary>
		/// Initializes each of the member variable members.
		/// </summary>
		internal void InitializeMemberVariables()
		{						
		}

		#endregion InitializeMemberVariables

		#region About

		/// <summary>
		/// Invokes the about box for the UltraListBar control.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[LocalizedCategory("LC_Design")]
		[LocalizedDescription("LD_UltraListBar_P_About")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[DesignOnly(true)]
		[Editor(typeof(AboutDialogEditor), typeof(System.Drawing.Design.UITypeEditor))]
		[ParenthesizePropertyName(true)]
		public object About
		{
			get
			{
				return null;
			}
		}
		#endregion About

		#region IUltraLicensedComponent Members

		UltraLicense IUltraLicensedComponent.License
		{
			get
			{
				return this.license;
			}
		}

		#endregion

		#region DefaultSize

		/// <summary>
		/// The default size of the control.
		/// </summary>
		protected override System.Drawing.Size DefaultSize
		{
			get
			{
				return new Size( 120, 256 );
			}
		}
		#endregion DefaultSize

		#region BackgroundImage
		/// <summary>
		/// Returns or sets the background image displayed in the control. 
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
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
		#endregion BackgroundImage

		#region Serialization Support

		private const int DEFAULT_SMALL_IMAGE_SIZE = 16;
		private const int DEFAULT_LARGE_IMAGE_SIZE = 32;

		/// <summary>
		/// Returns true if the specified point is over an UltraListBar element that is active while in design time.
		/// </summary>
		protected override bool IsPointDesignTimeActive( Point pt )
		{
			// Headers and scroll buttons take mouse input at design time, so the designer lets
			// groups be switched and items be scrolled.
			UIElement elem = this.ControlUIElement.ElementFromPoint( pt );

			if ( null == elem )
				return false;

			// check for header
			GroupHeaderUIElement headerElement = elem.GetAncestor( typeof( GroupHeaderUIElement ) ) as GroupHeaderUIElement;

			if ( headerElement != null )
				return true;

			// check for scroll buttons
			ItemScrollButtonUIElement buttonElement = elem.GetAncestor( typeof( ItemScrollButtonUIElement ) ) as ItemScrollButtonUIElement;

			if ( buttonElement != null )
				return true;

			return base.IsPointDesignTimeActive( pt );
		}

		/// <summary>
		/// Returns whether or not the UltraListBar is being used at design time.
		/// </summary>
		internal bool IsDesignMode
		{
			get
			{
				return this.DesignMode;
			}
		}

		/// <summary>
		/// Fires the BeforeDefaultContextMenuClicked event.
		/// </summary>
		/// <param name="context">The context object.</param>
		/// <param name="action">The action take.</param>
		/// <returns>true if the action was cancelled.</returns>
		private bool FireBeforeDefaultContextMenuClickEvent( object context, ContextMenuAction action )
		{
			BeforeDefaultContextMenuClickArgs e = new BeforeDefaultContextMenuClickArgs( context, action );

			// Exceptions thrown by handlers are swallowed; a Cancel set before the throw still
			// applies.
			try
			{
				this.OnBeforeDefaultContextMenuClicked( e );
			}
			catch
			{}

			// Returns true when the action must be skipped.
			return e.Cancel;
		}

		/// <summary>
		/// Fires the AfterDefaultContextMenuClicked event.
		/// </summary>
		/// <param name="context">The context object.</param>
		/// <param name="action">The action take.</param>
		private void FireAfterDefaultContextMenuClickEvent( object context, ContextMenuAction action )
		{
			// Exceptions in After handlers are swallowed so the menu action is not reported as
			// failed.
			try
			{
				this.OnAfterDefaultContextMenuClicked( new AfterDefaultContextMenuClickArgs( context, action ) );
			}
			catch
			{}
		}

		#endregion

		#endregion
	}
}
