/*
 * Declares part of a dock manager component: the defaults and backing fields for its docking,
 * unpinned tab area, caption, drag window and animation settings, plus its constructors and a few
 * properties. The public constructors validate the license, and one of them also registers the
 * component with a container. The deserialization constructor walks each persisted entry by name
 * and writes the matching field or base property, so any setting without an entry keeps its field
 * initializer value. Appearances creates its collection on first read and keeps the sub-object
 * change handler attached to whichever collection is current. ActivePane asks for a recheck while
 * it has no pane, and AutoHideDelay clamps its value and notifies on change.
 */
#region Using Directives

using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Imaging;
using System.IO;
using System.Runtime.Serialization;
using System.Windows.Forms;
using System.Drawing.Drawing2D;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;

using Infragistics.Shared;
using Infragistics.Shared.Serialization;
using Infragistics.Win;
using Infragistics.Win.IGControls;

using Infragistics.Win.UltraWinDock;
using Infragistics.Win.UltraWinDock.Design;
using Infragistics.Win.UltraWinTabs;
using System.Collections.Specialized;

using SerializationUtils = Infragistics.Shared.Serialization.Utils;

#endregion // Using Directives

namespace Infragistics.Win.UltraWinDock
{
    #region UltraDockManager Class

	[Serializable]
	[LicenseProvider(typeof(UltraLicenseProvider))]
	[ToolboxBitmapAttribute(typeof(UltraDockManager))]
    [ToolboxItemFilter("System.Windows.Forms", ToolboxItemFilterType.Allow)]
	[DesignerSerializer(typeof(Design.DockManagerSerializer), typeof(CodeDomSerializer))]
	[Designer( typeof( UltraDockManagerDesigner ), typeof( IDesigner ) )]
	[UltraLicense("UltraDockManager")]
	[DefaultProperty( "DockAreas" )]
	[DefaultEvent( "BeforeDockChange" )] 
	[LocalizedUltraPropertyPage( "DockablePanesPropertyPageTabCaption", typeof( DockablePanesPropertyPage ) )] 
    [PropertyTab(typeof(ControlPanePropertyTab), PropertyTabScope.Document)]
    public partial class UltraDockManager : UltraComponentControlManagerBase, IUltraLicensedComponent, ISupportInitialize, System.Runtime.Serialization.ISerializable, System.Runtime.Serialization.IDeserializationCallback, IImageListProvider
    {
        #region Constants

        /// <summary>
        /// Defaults for the settings below; each one seeds the matching field initializer, and
        /// AutoHideDelayDefault also feeds the DefaultValue attribute on AutoHideDelay, so a
        /// designer treats 500 as an unchanged value.
        /// </summary>
        private const int AutoHideDelayDefault = 500;
        private const UIElementBorderStyle BorderStyleUnpinnedTabAreaDefault = UIElementBorderStyle.None;
        private const UIElementBorderStyle BorderStyleSplitterBarsDefault = UIElementBorderStyle.None;
        private const DragWindowStyle DragWindowStyleDefault = DragWindowStyle.Outline;
        private const ScaleImage ScaleImagesDefault = ScaleImage.OnlyWhenNeeded;
        private const bool ShowFloatingWindowsDefault = true;
        private const bool ShowPinButtonDefault = true;
        private const bool ShowCloseButtonDefault = true;
        private const bool ShowMaximizeButtonDefault = false;
        private const bool ShowMinimizeButtonDefault = false;
        private const bool ShowToolTipsDefault = true;
        private const int SplitterBarWidthDefault = 5;
        private const bool UseDefaultContextMenusDefault = true;
        private const bool HotTrackingDefault = true;
        private const double DragWindowOpacityDefault = 0.5;
        private const CaptionButtonAlignment CaptionButtonAlignmentDefault = CaptionButtonAlignment.Far;
        private const bool ShowDisabledButtonsDefault = true;
        private const AnimationSpeed AnimationSpeedDefault = AnimationSpeed.StandardSpeed;
        private const bool AnimationEnabledDefault = true;
        private const WindowStyle WindowStyleDefault = WindowStyle.VSNet;
        private const bool AllowDropDefault = true;
        private const bool CompressUnpinnedTabsDefault = true;
        private const UnpinnedTabHoverAction UnpinnedTabHoverActionDefault = UnpinnedTabHoverAction.Flyout;
        private const DockAreaLayoutStyle LayoutStyleDefault = DockAreaLayoutStyle.Standard;

        #endregion Constants

         #region Private Members

        /// <summary>
        /// Exposes the static default image size to other types in the assembly; imageSizeCaption
        /// and imageSizeTab below also start from this same value.
        /// </summary>
        internal static Size DefaultImageSizeCaption { get { return DefaultImageSize; } }

        private bool isSerializing;
        private ArrayList inheritedPaneIds;

        private DockEventManager eventManager = null;

        private ContainerControl hostControl = null;
        private AppearancesCollection appearances = null;
		/// <summary>
		/// Backing field for ActivePane; it starts null, and the ActivePane getter asks for a
		/// recheck whenever it is still null.
		/// </summary>
		private DockableControlPane activePane = null;
		/// <summary>
		/// Starts at the 500 default; the AutoHideDelay setter keeps it at 0 or above, while the
		/// deserialization constructor writes it directly.
		/// </summary>
		private int autoHideDelay = AutoHideDelayDefault;
		/// <summary>
		/// Both the splitter and tab area border styles start at UIElementBorderStyle.Default, not
		/// at the None values held by the BorderStyleSplitterBarsDefault and
		/// BorderStyleUnpinnedTabAreaDefault constants.
		/// </summary>
		private UIElementBorderStyle borderStyleUnpinnedTabArea = UIElementBorderStyle.Default;
		private UIElementBorderStyle borderStyleSplitterBars = UIElementBorderStyle.Default;
		private DockableControlPanesCollection controlPanes = null;
		private PaneSettings defaultPaneSettings = null;
		private GroupSettings defaultGroupSettings = null;
		private DragWindowStyle dragWindowStyle = DragWindowStyleDefault;
		private ImageList imageList = null;
		private Size imageSizeCaption = DefaultImageSize;
		private Size imageSizeTab = DefaultImageSize;
		private DockAreasCollection dockAreas = null;
		private ScaleImage scaleImages = ScaleImagesDefault;
		private bool showFloatingWindows = ShowFloatingWindowsDefault;
		private bool showPinButton = ShowPinButtonDefault;
		private bool showCloseButton = ShowCloseButtonDefault;
		private bool showMaximizeButton = ShowMaximizeButtonDefault;
		private bool showMinimizeButton = ShowMinimizeButtonDefault;
		private bool showToolTips = ShowToolTipsDefault;
		private AppearanceHolder splitterBarAppearanceHolder = null;
		private int splitterBarWidth = SplitterBarWidthDefault;
		private AppearanceHolder unpinnedTabAreaAppearanceHolder = null;
        private bool useDefaultContextMenus = UseDefaultContextMenusDefault;
		/// <summary>
		/// Three-state value that starts at Default, meaning neither True nor False has been set on
		/// it explicitly.
		/// </summary>
		private DefaultableBoolean showUnpinnedTabAreas = DefaultableBoolean.Default;
		private UIElementButtonStyle captionButtonStyle = UIElementButtonStyle.Default;
		private bool hotTracking = HotTrackingDefault;
		private double dragWindowOpacity = DragWindowOpacityDefault;
		private Color dragWindowColor = DragWindowColorDefault;
		/// <summary>
		/// The hot-tracked pane and its area are kept as a pair; hotTrackingArea starts at None
		/// while no pane is set.
		/// </summary>
		private DockablePaneBase hotTrackingPane = null;
		private HotTrackPaneArea hotTrackingArea = HotTrackPaneArea.None;
		private CaptionButtonAlignment captionButtonAlignment = CaptionButtonAlignmentDefault;
		private bool showDisabledButtons = ShowDisabledButtonsDefault;
		private bool layoutSuspended = false;
        private AnimationSpeed animationSpeed = AnimationSpeedDefault;
        private bool animationEnabled = AnimationEnabledDefault;
		private WindowStyle windowStyle = WindowStyleDefault;
		private CaptionStyle captionStyle = CaptionStyle.Default;
		private Color imageTransparentColor = Color.Transparent;
		private bool allowDrop = AllowDropDefault;
        private bool compressUnpinnedTabs = CompressUnpinnedTabsDefault;
        private TabStyle unpinnedTabStyle = TabStyle.Default;
        private UnpinnedTabHoverAction unpinnedTabHoverAction = UnpinnedTabHoverActionDefault;
        private DockAreaLayoutStyle layoutStyle = LayoutStyleDefault;

        /// <summary>
        /// Fixed array of four slots, created with every slot null; the list of uninitialized tab
        /// areas starts null as well.
        /// </summary>
        private UnpinnedTabArea[] tabAreas = new UnpinnedTabArea[4];
        private ArrayList uninitializedTabAreas = null;

        private AutoHideControl autoHideControl = null;

        private ArrayList windowDockingAreas = null;
        private ArrayList dockableWindows = null;
          
        private ArrayList floatingWindows = null;
        private ArrayList mdiChildForms = null;

        private ArrayList unusedDockableWindows = null;
        private ArrayList unusedWindowDockingAreas = null;
        private ArrayList unusedFloatingWindows = null;
        private Image[] paneButtonImages = null;
        private Stream[] paneButtonImageStreams = null;

        /// <summary>
        /// Holds the result of license validation in the public constructor; it stays null if
        /// validation throws FileNotFoundException or returns a license of another type, and the
        /// deserialization constructor never sets it.
        /// </summary>
        private UltraLicense license = null;

        /// <summary>
        /// Set only by the constructor that takes a container; it is null otherwise.
        /// </summary>
        private IContainer container = null;

        
        private SubObjectPropChangeEventHandler subObjectPropChangeHandler = null;

		private bool initializing = false;
		/// <summary>
		/// The two version counters start one apart, Int32.MinValue + 1 against Int32.MinValue, so
		/// any comparison of them reports a difference until lastCheckedPanesCollectionVersion is
		/// brought level; panesCollection itself starts null.
		/// </summary>
		private int panesCollectionVersion = unchecked(Int32.MinValue + 1);
		private int lastCheckedPanesCollectionVersion = Int32.MinValue;
		private HybridDictionary panesCollection = null;

		private bool isDisposing = false;
        private Infragistics.Win.ToolTip tooltip = null;



        private EventHandler formDeactivateHandler = null;
        private EventHandler formActivateHandler = null;

        private EventHandler formLoadHandler = null;

        private DragManager dragManager = null;

        private bool isHostFormActive = false;
        private Form hookedHostControlForm = null;

        private IGContextMenu contextMenuManager = null;

        private EventHandler menuItemClickHandler = null;

        private bool initializingComponent = false;


        private UIElement lastEnteredElement = null;

        private bool hideFloatingWindows = false;

        private UIElement dragOverElement = null;

        private bool isLoadingFromStream = false;
        private bool isUnpinning = false;
        private bool isPinning = false;
        private bool isResuming = false;
        private UIElement elementFromPoint = null;
        private bool isUnhooking = false;
        private bool isCheckingActivePane = false;
        private ControlParentManager parentManager = null;
        private Form hookedHostFormParent = null;
        private bool initializingCollections = false;
        private bool loadingBaseClassSettings = false;
        private MemoryStream msDockManager = null;
        private IAsyncResult checkDragDropInvoke = null;

        #region static stuff
        /// <summary>
        /// Static values shared by every instance; DefaultImageSize seeds both per-instance image
        /// sizes, and DragWindowColorDefault seeds dragWindowColor.
        /// </summary>
        private static readonly Size DefaultImageSize;
        private static readonly Size MinimumImageSize;
        private static readonly Size DefaultResolvedImageSize;
        private static readonly Color DragWindowColorDefault;
        private static readonly bool areLayeredWindowsSupported;
        private static readonly bool isXP;


        /// <summary>
        /// Each event key is its own object instance, so keys compare by reference and one event's
        /// key can never match another's.
        /// </summary>
        private static readonly object EventAfterDockChange = new object();

        private static readonly object EventAfterPaneButtonClick = new object();

        private static readonly object EventAfterSplitterDrag = new object();

        private static readonly object EventBeforeDockChange = new object();

        private static readonly object EventBeforeDockChangeStart = new object();

        private static readonly object EventBeforePaneButtonClick = new object();

        private static readonly object EventBeforeSplitterDrag = new object();

        private static readonly object EventDoubleClickSplitterBar = new object();

        private static readonly object EventInitializePane = new object();

        private static readonly object EventPaneActivate = new object();

        private static readonly object EventPaneDeactivate = new object();

        private static readonly object EventBeforeToggleDockState = new object();

        private static readonly object EventAfterToggleDockState = new object();

        private static readonly object EventBeforeShowFlyout = new object();

        private static readonly object EventAfterHideFlyout = new object();

        #endregion Static Classes
        
        #endregion Private Members

        #region Constructor

        /// <summary>
        /// The parameterless constructor is used directly and through the container constructor, so
        /// license validation runs first on both paths.
        /// </summary>
        public UltraDockManager()
              : base()
        {

            // Only FileNotFoundException is caught here; any other exception from validation, such
            // as a LicenseException for an invalid license, propagates out of the constructor.
            try
            {
                // The 'as' cast leaves license null when the returned license is not an
                // UltraLicense, and that null is not reported.
                this.license = LicenseManager.Validate(typeof(UltraDockManager), this) as UltraLicense;
            }
            catch (FileNotFoundException)
		    {
		    }           
          
        }

        /// <summary>
        /// Chains to the parameterless constructor, so license validation has already run before
        /// the container is stored.
        /// </summary>
        public UltraDockManager( IContainer container )
            : this()
        {
            // Stored before the null check, so the field mirrors the argument even when it is
            // null.
            this.container = container;

            // A null container registers nothing; otherwise Add places this component in the
            // container, which ties this component's lifetime to that container.
            if ( null != this.container )
                this.container.Add( this );
        }

        /// <summary>
        /// Constructor used during deserialization to restore the persisted settings.
        /// </summary>
        protected UltraDockManager( SerializationInfo info, StreamingContext context )
        {
            // This constructor does not chain to this(), so no license validation runs; field
            // initializers still run first, so any setting without an entry keeps its default.
            foreach ( SerializationEntry entry in info )
            {
                // Entries are matched by exact name; an unrecognized name falls through the switch
                // and is ignored, and if a name appears twice, the later entry wins.
                switch ( entry.Name )
                {
                    case "Appearances":
                        // Each case passes the entry, the target type and the field's current
                        // value to DeserializeProperty and casts the result back; assignments go
                        // straight to fields, so property setters and their change notifications
                        // do not run here.
                        this.appearances = (AppearancesCollection)SerializationUtils.DeserializeProperty( entry, typeof( AppearancesCollection ), this.appearances );
                        break;
                    case "AutoHideDelay":
                        // Unlike the AutoHideDelay setter, this assignment does not pass the value
                        // through Math.Max, so the stored delay is exactly the persisted value.
                        this.autoHideDelay = (int)SerializationUtils.DeserializeProperty( entry, typeof( int ), this.autoHideDelay );
                        break;
                    case "BorderStyleSplitterBars":
                        this.borderStyleSplitterBars = (UIElementBorderStyle)SerializationUtils.DeserializeProperty( entry, typeof( UIElementBorderStyle ), this.borderStyleSplitterBars );
                        break;
                    case "BorderStyleUnpinnedTabArea":
                        this.borderStyleUnpinnedTabArea = (UIElementBorderStyle)SerializationUtils.DeserializeProperty( entry, typeof( UIElementBorderStyle ), this.borderStyleUnpinnedTabArea );
                        break;
                    case "ControlPanes":
                        this.controlPanes = (DockableControlPanesCollection)SerializationUtils.DeserializeProperty( entry, typeof( DockableControlPanesCollection ), this.controlPanes );
                        break;
                    case "DefaultGroupSettings":
                        this.defaultGroupSettings = (GroupSettings)SerializationUtils.DeserializeProperty( entry, typeof( GroupSettings ), this.defaultGroupSettings );
                        break;
                    case "DefaultPaneSettings":
                        this.defaultPaneSettings = (PaneSettings)SerializationUtils.DeserializeProperty( entry, typeof( PaneSettings ), this.defaultPaneSettings );
                        break;
                    case "DragWindowStyle":
                        this.dragWindowStyle = (DragWindowStyle)SerializationUtils.DeserializeProperty( entry, typeof( DragWindowStyle ), this.dragWindowStyle );
                        break;
                    case "Cursor":
                        // A few entries, such as Cursor, SupportThemes, FlatMode and
                        // AlphaBlendMode, target base-class properties instead of fields, so their
                        // base setters run during deserialization.
                        base.Cursor = (System.Windows.Forms.Cursor)SerializationUtils.DeserializeProperty( entry, typeof( System.Windows.Forms.Cursor ), base.Cursor );
                        break;
                    case "DockAreas":
                        this.dockAreas = (DockAreasCollection)SerializationUtils.DeserializeProperty( entry, typeof( DockAreasCollection ), this.dockAreas );
                        break;
                    case "ImageSizeCaption":
                        this.imageSizeCaption = (Size)SerializationUtils.DeserializeProperty( entry, typeof( Size ), this.imageSizeCaption );
                        break;
                    case "ImageSizeTab":
                        this.imageSizeTab = (Size)SerializationUtils.DeserializeProperty( entry, typeof( Size ), this.imageSizeTab );
                        break;
                    case "ScaleImages":
                        this.scaleImages = (ScaleImage)SerializationUtils.DeserializeProperty( entry, typeof( ScaleImage ), this.scaleImages );
                        break;
                    case "ShowCloseButton":
                        this.showCloseButton = (bool)SerializationUtils.DeserializeProperty( entry, typeof( bool ), this.showCloseButton );
                        break;
                    case "ShowFloatingWindows":
                        this.showFloatingWindows = (bool)SerializationUtils.DeserializeProperty( entry, typeof( bool ), this.showFloatingWindows );
                        break;
                    case "ShowMaximizeButton":
                        this.showMaximizeButton = (bool)SerializationUtils.DeserializeProperty( entry, typeof( bool ), this.showMaximizeButton );
                        break;
                    case "ShowMinimizeButton":
                        this.showMinimizeButton = (bool)SerializationUtils.DeserializeProperty( entry, typeof( bool ), this.showMinimizeButton );
                        break;
                    case "ShowPinButton":
                        this.showPinButton = (bool)SerializationUtils.DeserializeProperty( entry, typeof( bool ), this.showPinButton );
                        break;
                    case "ShowToolTips":
                        this.showToolTips = (bool)SerializationUtils.DeserializeProperty( entry, typeof( bool ), this.showToolTips );
                        break;
                    case "SplitterBarAppearance":
                        this.splitterBarAppearanceHolder = (AppearanceHolder)SerializationUtils.DeserializeProperty( entry, typeof( AppearanceHolder ), this.splitterBarAppearanceHolder );
                        break;
                    case "UnpinnedTabAreaAppearance":
                        this.unpinnedTabAreaAppearanceHolder = (AppearanceHolder)SerializationUtils.DeserializeProperty( entry, typeof( AppearanceHolder ), this.unpinnedTabAreaAppearanceHolder );
                        break;
                    case "SplitterBarWidth":
                        this.splitterBarWidth = (int)SerializationUtils.DeserializeProperty( entry, typeof( int ), this.splitterBarWidth );
                        break;
                    case "UseDefaultContextMenus":
                        this.useDefaultContextMenus = (bool)SerializationUtils.DeserializeProperty( entry, typeof( bool ), this.useDefaultContextMenus );
                        break;
                    case "ShowUnpinnedTabAreas":
                        this.showUnpinnedTabAreas = (DefaultableBoolean)SerializationUtils.DeserializeProperty( entry, typeof( DefaultableBoolean ), this.showUnpinnedTabAreas );
                        break;
                    case "CaptionButtonStyle":
                        this.captionButtonStyle = (UIElementButtonStyle)SerializationUtils.DeserializeProperty( entry, typeof( UIElementButtonStyle ), this.captionButtonStyle );
                        break;
                    case "HotTracking":
                        this.hotTracking = (bool)SerializationUtils.DeserializeProperty( entry, typeof( bool ), this.hotTracking );
                        break;
                    case "DragWindowColor":
                        this.dragWindowColor = (Color)SerializationUtils.DeserializeProperty( entry, typeof( Color ), this.dragWindowColor );
                        break;
                    case "DragWindowOpacity":
                        this.dragWindowOpacity = (double)SerializationUtils.DeserializeProperty( entry, typeof( double ), this.dragWindowOpacity );
                        break;
                    case "CaptionButtonAlignment":
                        this.captionButtonAlignment = (CaptionButtonAlignment)SerializationUtils.DeserializeProperty( entry, typeof( CaptionButtonAlignment ), this.captionButtonAlignment );
                        break;
                    case "ShowDisabledButtons":
                        this.showDisabledButtons = (bool)SerializationUtils.DeserializeProperty( entry, typeof( bool ), this.showDisabledButtons );
                        break;
                    case "AnimationEnabled":
                        this.animationEnabled = (bool)SerializationUtils.DeserializeProperty( entry, typeof( bool ), this.animationEnabled );
                        break;
                    case "AnimationSpeed":
                        this.animationSpeed = (AnimationSpeed)SerializationUtils.DeserializeProperty( entry, typeof( AnimationSpeed ), this.animationSpeed );
                        break;
                    case "WindowStyle":
                        this.windowStyle = (WindowStyle)SerializationUtils.DeserializeProperty( entry, typeof( WindowStyle ), this.windowStyle );
                        break;
                    case "CaptionStyle":
                        this.captionStyle = (CaptionStyle)SerializationUtils.DeserializeProperty( entry, typeof( CaptionStyle ), this.captionStyle );
                        break;
                    case "ImageTransparentColor":
                        this.imageTransparentColor = (Color)SerializationUtils.DeserializeProperty( entry, typeof( Color ), this.imageTransparentColor );
                        break;
                    case "AllowDrop":
                        this.allowDrop = (bool)SerializationUtils.DeserializeProperty( entry, typeof( bool ), this.allowDrop );
                        break;
                    case "SupportThemes":
                        base.SupportThemes = (bool)SerializationUtils.DeserializeProperty( entry, typeof( bool ), base.SupportThemes );
                        break;
                    case "AlphaBlendEnabled":
                        // AlphaBlendEnabled is written through this type's own property rather
                        // than base or a field, so whatever its setter does on this type runs
                        // here.
                        this.AlphaBlendEnabled = (bool)SerializationUtils.DeserializeProperty( entry, typeof( bool ), this.AlphaBlendEnabled );
                        break;
                    case "FlatMode":
                        base.FlatMode = (bool)SerializationUtils.DeserializeProperty( entry, typeof( bool ), base.FlatMode );
                        break;
                    case "AlphaBlendMode":
                        base.AlphaBlendMode = (AlphaBlendMode)SerializationUtils.DeserializeProperty( entry, typeof( AlphaBlendMode ), base.AlphaBlendMode );
                        break;
                    case "CompressUnpinnedTabs":
                        this.compressUnpinnedTabs = (bool)SerializationUtils.DeserializeProperty( entry, typeof( bool ), this.compressUnpinnedTabs );
                        break;
                    case "UnpinnedTabStyle":
                        this.unpinnedTabStyle = (TabStyle)SerializationUtils.DeserializeProperty( entry, typeof( TabStyle ), this.unpinnedTabStyle );
                        break;
                    case "UnpinnedTabHoverAction":
                        this.unpinnedTabHoverAction = (UnpinnedTabHoverAction)SerializationUtils.DeserializeProperty( entry, typeof( UnpinnedTabHoverAction ), this.unpinnedTabHoverAction );
                        break;
                    case "LayoutStyle":
                        this.layoutStyle = (DockAreaLayoutStyle)SerializationUtils.DeserializeProperty( entry, typeof( DockAreaLayoutStyle ), this.LayoutStyle );
                        break;
                }
            }
        }

        #endregion Constructor

        #region Properties

        #region Public Properties

        #region Appearances
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[LocalizedDescription("LD_UltraDockManager_P_Appearances")]
		[LocalizedCategory("LC_Appearance")]
        public AppearancesCollection Appearances
        {
            // Creates the collection on first read, so the getter never returns null; a newly
            // created collection is hooked to the change handler once, at creation.
            get
            {
                if ( null == this.appearances )
                {
                    this.appearances = new AppearancesCollection( this );

                    // Hook the collection up into the prop change notification
                    // system.
                    //
                    this.appearances.SubObjectPropChanged += this.SubObjectPropChangeHandler;
                }

                // Returns the same instance on every later read until the setter or
                // ResetAppearances replaces it.
                return this.appearances;
            }

            set
            {
                // Assigning the instance already held does nothing, so the handler is not attached
                // twice and no notification is raised.
                if ( this.appearances != value )
                {
                    // The old collection is unhooked before it is replaced, so it stops forwarding
                    // its changes to this manager.
                    if ( null != this.appearances )
                        this.appearances.SubObjectPropChanged -= this.SubObjectPropChangeHandler;

                    this.appearances = value;

                    // Null is accepted; the next read of the getter then creates a fresh, empty
                    // collection.
                    if ( null != this.appearances )
                        this.appearances.SubObjectPropChanged += this.SubObjectPropChangeHandler;

                    // The notification comes after the swap, so listeners that read Appearances
                    // see the new collection.
                    this.NotifyPropChange( PropertyIds.Appearances );
                }
            }
        }

        /// <summary>
        /// Indicates whether the <see cref="Appearances"/> property should be persisted.
        /// </summary>
        [EditorBrowsable( EditorBrowsableState.Never )]
        protected bool ShouldSerializeAppearances()
        {
            // Since the appearances collection may exist without holding any
            // appearances, also check for Count > 0.
            //
			return null != this.appearances && this.appearances.Count > 0;
        }

        /// <summary>
        /// Resets the Appearances property to its default state.
        /// </summary>
        [EditorBrowsable( EditorBrowsableState.Never )]
        public void ResetAppearances()
        {
            // When no collection has been created yet, nothing happens, not even a notification.
            if ( null != this.appearances )
            {
                // Unhook first, so the discarded collection no longer reports its changes into
                // this manager.
                this.appearances.SubObjectPropChanged -= this.SubObjectPropChangeHandler;

                // Clearing the field instead of emptying the collection means the next read of
                // Appearances builds a new, empty collection with the handler attached.
                this.appearances = null;
                    this.NotifyPropChange( PropertyIds.Appearances );
            }
        }
        #endregion Appearances        

        #region ActivePane

        /// <summary>
        /// Returns the pane that is currently active (as a result of the user
        /// clicking on it or calling its <see cref="UltraDockManager.ControlPanes"/> <see cref="Infragistics.Win.UltraWinDock.PaneBase.Activate"/> method.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public DockableControlPane ActivePane
        {
            // Every read while the field is null calls NotifyPossibleActivePaneChange again, so
            // repeated reads with no active pane repeat that call each time.
            get 
            {
                // If the activePane is null make one last attempt to
                // get what should be the active pane.
                //
                if ( null == this.activePane )
                    this.NotifyPossibleActivePaneChange();

                // Returns whatever the field holds after that call, which can still be null.
                return this.activePane; 
            }
        }

		#endregion ActivePane

        #region AutoHideDelay

        /// <summary>
        /// Returns or sets the number of milliseconds before a previously displayed
        /// flyout automatically closes.
        /// </summary>
        /// <remarks>
        /// <p class="body">Values less than 0 are treated as 0.</p>
        /// <p class="body">The default value for this property is 500.</p>
        /// </remarks>
        /// <seealso cref="UltraDockManager.UnpinnedTabHoverAction"/>
        [LocalizedCategory("LC_Behavior")]
        [LocalizedDescription("LD_UltraDockManager_P_AutoHideDelay")]
        [DefaultValue(AutoHideDelayDefault)]
        public int AutoHideDelay
        {
            // Returns the stored value, which is at least 0 after any assignment made through the
            // setter.
            get
            {
                return this.autoHideDelay;
            }
            set
            {
                // The comparison uses the raw value before clamping: with the delay at 0, setting
                // -5 passes this test, stores Math.Max(0, -5) = 0 and still raises the
                // notification even though the value did not change.
                if (this.autoHideDelay == value)
                    return;

                // Don't allow to set the value to anything less than 0.
                //
                this.autoHideDelay = Math.Max( 0, value );

                // Setting 750 when the delay is 500 stores 750 and raises this notification;
                // setting 500 again returns early at the equality check above.
                this.NotifyPropChange(PropertyIds.AutoHideDelay);
            }
        }

        #endregion AutoHideDelay
            
        #endregion Public Properties

        #endregion Properties
    }

    #endregion UltraDockManager Class
}
