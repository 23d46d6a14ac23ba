using System;
using System.ComponentModel.Design;
using Infragistics.Win;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Soap;
using System.Resources;


using Infragistics.Shared;
using Infragistics.Shared.Serialization;
using ITabItem = Infragistics.Win.UltraWinTabs.ITabItem;

namespace Infragistics.Win.UltraWinDock
{
	/// <summary>
	/// An abstract base class pane in the Ultra DockManager.
	/// </summary>
	[Serializable()]
	[TypeConverter( typeof( PaneBaseConverter ) )]
	public abstract partial class DockablePaneBase : KeyedSubObjectBase, ISerializable, ICloneable, IDeserializationCallback, ITabItem
	{
		#region Constants
		private const bool		ClosedDefault				= false;
		internal const int		ParentIndexDefault			= -1;
		private const bool		MaximizedDefault			= false;
		private const bool		MinimizedDefault			= false;

		internal static readonly Size	DefaultSize;
		internal static readonly Size	DefaultResolvedSize;
		#endregion Constants

		#region Private Members
		private readonly Guid	internalId;
		private UltraDockManager manager						= null;
		private string			internalIdString				= null;
		private bool			closed							= ClosedDefault;
		private DockableGroupPane parentDocked					= null;
		private DockableGroupPane parentFloating				= null;
		private Guid			serializedDockedParentId		= Guid.Empty;
		private Guid			serializedFloatingParentId		= Guid.Empty;
		private int				floatingParentIndex				= ParentIndexDefault;
		private int				dockedParentIndex				= ParentIndexDefault;
		private bool			maximized						= MaximizedDefault;
		private bool			minimized						= MinimizedDefault;
		private PaneSettings			settings				= null;
		private PaneSettingsResolved	settingsResolved		= null;
		private string			toolTipCaption					= string.Empty;
		private string			toolTipTab						= null;
		private string			text							= string.Empty;
		private string			textTab							= null;
		private PaneMetrics		metrics							= null;
		private bool			initialized						= false;
		private Size			minimumSize						= DefaultSize;
		private Size			maximumSize						= DefaultSize;
		private bool			automaticallyGenerated			= false;
		private bool			isBeingRepositioned				= false;
		private Size			dockedSize						= Size.Empty;
		private Size			floatingSize					= Size.Empty;
		private bool			suspendPaneLayout				= false;

		private Size			contentsAreaSize				= Size.Empty;
		private Size			size							= DefaultSize;	// The size of this pane
		private Size			displaySize						= DefaultSize;	// The actual managed size
		#endregion Private Members
		
		#region ITabItem Interface Implementation
		private object			tabItemTagValue					= null;
		#endregion ITabItem Interface Implementation
		
		#region Constructor
		/// <summary>
		/// Hidden constructor
		/// </summary>
		protected DockablePaneBase( Guid internalId, Guid floatingParentId, int floatingIndex, Guid dockedParentId, int dockedIndex )
		{
			// A caller passing Guid.Empty gets a freshly generated id, so a pane never carries the
			// empty id that the parent-id fields use to mean "no parent".
			if ( internalId == Guid.Empty )
				this.internalId = Guid.NewGuid( );
			else
				this.internalId = internalId;

			// The serialized ids and indexes are kept until ParentDocked and ParentFloating
			// resolve them through the manager; the live parent references stay null here.
			this.serializedFloatingParentId		= floatingParentId;
			this.serializedDockedParentId		= dockedParentId;
			this.floatingParentIndex			= floatingIndex;
			this.dockedParentIndex				= dockedIndex;
		}
		
		/// <summary>
		/// Initializes a new instance of <see cref="Infragistics.Win.UltraWinDock.DockablePaneBase"/>
		/// </summary>
		protected DockablePaneBase( ) : this( (string)null )
		{
		}
		/// <summary>
		/// Initializes a new instance of <see cref="Infragistics.Win.UltraWinDock.DockablePaneBase"/>
		/// </summary>
		/// <param name="key">The unique key associated with this pane.</param>
		protected DockablePaneBase( string key ) : base( key )
		{
			// Every pane created through the keyed constructors gets a new id; only the
			// deserialization path and the id-taking constructor can restore an earlier one.
			this.internalId = Guid.NewGuid( );
		}
		
		/// <summary>
		/// Initializes a new instance of <see cref="Infragistics.Win.UltraWinDock.DockablePaneBase"/>
		/// </summary>
		/// <param name="key">The unique key associated with this pane.</param>
		/// <param name="text">The text to be displayed for this pane.</param>
		protected DockablePaneBase( string key, string text ) : this( key )
		{
			// The text is assigned to the field directly, so no property-change notification is
			// raised while the pane is being built.
			this.text			= text;
		}		
		#endregion Constructor
		
		#region ISerializable Implementation
		/// <summary>
		/// This table maps serialized entry names to switch cases in the deserialization
		/// constructor. It is filled lazily on the first deserialization and shared by all panes.
		/// </summary>
		private static readonly Hashtable Properties = new Hashtable( 36, 0.5f );
		/// <summary>
		/// Deserialization Constructor.  
		/// </summary>
		/// <param name="info">Contains serialization information.</param>
		/// <param name="context">Contains serialization context.</param>
		protected DockablePaneBase( SerializationInfo info, StreamingContext context ) 
		{
			// The table is filled only once. Adding a new serialized property means adding its
			// name here and a matching case below, or the entry is silently skipped.
			if ( DockablePaneBase.Properties.Count == 0 )
			{
				DockablePaneBase.Properties.Add( "Tag", 0);
				DockablePaneBase.Properties.Add( "Closed", 1);
				DockablePaneBase.Properties.Add( "Settings", 2);
				DockablePaneBase.Properties.Add( "Maximized", 3);
				DockablePaneBase.Properties.Add( "Minimized", 4);
				DockablePaneBase.Properties.Add( "MaximumSize", 5);
				DockablePaneBase.Properties.Add( "MinimumSize", 6);
				DockablePaneBase.Properties.Add( "Text", 7);
				DockablePaneBase.Properties.Add( "TextTab", 8);
				DockablePaneBase.Properties.Add( "ToolTipCaption", 9);
				DockablePaneBase.Properties.Add( "ToolTipTab", 10);
				DockablePaneBase.Properties.Add( "Id", 11);
				DockablePaneBase.Properties.Add( "FloatingParentId", 12);
				DockablePaneBase.Properties.Add( "DockedParentId", 13);
				DockablePaneBase.Properties.Add( "Size", 14);
				DockablePaneBase.Properties.Add( "FloatingSize", 15);
				DockablePaneBase.Properties.Add( "DockedSize", 16);
				DockablePaneBase.Properties.Add( "Key", 17);
			};
			// ResetControlFields
			this.manager							= null;
			// Every field is reset to its declared default before the entries are read, because
			// only values that differed from the default were written by GetObjectData.
			this.internalIdString					= null;
			this.closed								= DockablePaneBase.ClosedDefault;
			this.parentDocked						= null;
			this.parentFloating						= null;
			this.serializedDockedParentId			= Guid.Empty;
			this.serializedFloatingParentId			= Guid.Empty;
			this.floatingParentIndex				= DockablePaneBase.ParentIndexDefault;
			this.dockedParentIndex					= DockablePaneBase.ParentIndexDefault;
			this.maximized							= DockablePaneBase.MaximizedDefault;
			this.minimized							= DockablePaneBase.MinimizedDefault;
			this.settings							= null;
			this.settingsResolved					= null;
			this.toolTipCaption						= string.Empty;
			this.toolTipTab							= null;
			this.text								= string.Empty;
			this.textTab							= null;
			this.metrics							= null;
			this.initialized						= false;
			this.minimumSize						= DefaultSize;
			this.maximumSize						= DefaultSize;
			this.automaticallyGenerated				= false;
			this.isBeingRepositioned				= false;
			this.dockedSize							= Size.Empty;
			this.floatingSize						= Size.Empty;
			this.suspendPaneLayout					= false;
			this.contentsAreaSize					= Size.Empty;
			this.size								= DefaultSize;
			this.displaySize						= DefaultSize;
			this.tabItemTagValue					= null;

			// Iterate through the Serialization collection and restore state.
			foreach( SerializationEntry entry in info )
			{
				// An unknown entry name yields -1 and falls to the default case, so newer or
				// foreign entries are ignored rather than failing the load.
				switch( DockablePaneBase.Properties[ entry.Name ] as int? ?? -1 )
				{
					case 0:
						DeserializeTag( entry );
						break;
					case 1:
						this.closed					= (bool)Utils.DeserializeProperty( entry, typeof( bool ), this.closed );
						break;
					case 2:
						this.settings				= (PaneSettings)Utils.DeserializeProperty( entry, typeof( PaneSettings ), this.settings );
						break;
					case 3:
						this.maximized				= (bool)Utils.DeserializeProperty( entry, typeof( bool ), this.maximized );
						break;
					case 4:
						this.minimized				= (bool)Utils.DeserializeProperty( entry, typeof( bool ), this.minimized );
						break;
					case 5:
						this.maximumSize			= (Size)Utils.DeserializeProperty( entry, typeof( Size ), this.maximumSize );
						break;
					case 6:
						this.minimumSize			= (Size)Utils.DeserializeProperty( entry, typeof( Size ), this.minimumSize );
						break;
					case 7:
						this.text					= (string)Utils.DeserializeProperty( entry, typeof( string ), this.text );
						break;
					case 8:
						this.textTab				= (string)Utils.DeserializeProperty( entry, typeof( string ), this.textTab );
						break;
					case 9:
						this.toolTipCaption			= (string)Utils.DeserializeProperty( entry, typeof( string ), this.toolTipCaption );
						break;
					case 10:
						this.toolTipTab				= (string)Utils.DeserializeProperty( entry, typeof( string ), this.toolTipTab );
						break;
					case 11:
						// The stored id replaces the one generated at construction, so the
						// parent-id links in other panes still match after a round trip.
						this.internalId				= (Guid)Utils.DeserializeProperty( entry, typeof( Guid ), this.internalId );
						break;
					case 12:
						this.serializedFloatingParentId	= (Guid)Utils.DeserializeProperty( entry, typeof( Guid ), this.serializedFloatingParentId );
						break;
					case 13:
						this.serializedDockedParentId	= (Guid)Utils.DeserializeProperty( entry, typeof( Guid ), this.serializedDockedParentId );
						break;
					case 14:
						this.size					= (Size)Utils.DeserializeProperty( entry, typeof( Size ), size );
						break;
					case 15:
						this.floatingSize			= (Size)Utils.DeserializeProperty( entry, typeof( Size ), this.floatingSize );
						break;	
					case 16:
						this.dockedSize				= (Size)Utils.DeserializeProperty( entry, typeof( Size ), this.dockedSize );
						break;		
					case 17:
						// The key goes through the Key property instead of a field, so any
						// handling in the base setter applies during deserialization.
						this.Key					= (string)Utils.DeserializeProperty( entry, typeof( string ), Key );
						break;

					default:
						break;
				}
			}
		}
		#endregion ISerializable Implementation
		
		#region Properties
		#region Public Properties

		#region Manager
		/// <summary>
		/// Returns the associated instance of <see cref="UltraDockManager"/> control.
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Browsable( false )]
		public UltraDockManager Manager
		{
			get
			{
				return this.manager;
			}						
		}
		#endregion Manager

		#region IsActive
		/// <summary>
		/// Returns whether this pane is currently active.
		/// </summary>
		[Browsable( false )]
		public abstract bool IsActive
		{
			get;
		}
		#endregion IsActive

		#region IsVisible
		/// <summary>
		/// Returns whether this pane is currently visible.
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public abstract bool IsVisible
		{
			get;
		}
		#endregion IsVisible

		#region Closed
		/// <summary>
		/// Returns or sets a value indicating whether this pane is closed.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_DockablePaneBase_P_Closed")]
		[DefaultValue( ClosedDefault )]
		[RefreshProperties(RefreshProperties.Repaint)]
		public virtual bool Closed
		{
			get
			{
				return this.closed;
			}
			set
			{
				// Setting the same value again is a no-op and raises no notification.
				if ( this.closed == value )
					return;

				// Controls are hidden before the flag flips, so HideControls still sees the pane
				// as open.
				if ( value == true )
					this.HideControls( );

				this.closed = value;

				// Visibility is updated only after the flag is cleared, so the manager sees the
				// pane as open when it recomputes.
				if ( value == false && this.Manager != null )
					this.Manager.UpdateControlPaneVisibility( this );

				this.PropertyChanged( PropertyIds.Closed );
			}
		}
		#endregion Closed

		#region Settings
		/// <summary>
		/// Returns a reference to the <see cref="PaneSettings"/> object for this instance.
		/// </summary>
		[LocalizedCategory( "LC_Appearance" )]
		[LocalizedDescription( "LD_DockablePaneBase_P_Settings" )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public PaneSettings Settings
		{
			get
			{
				// Settings are created lazily so HasSettings and ShouldSerializeSettings can tell
				// whether a pane ever had its own settings. Reading this property always creates
				// them.
				if ( this.settings == null )
				{
					this.settings			= new PaneSettings( );

					if ( this.Manager != null )
						this.settings.InitControl( this.Manager );

					// The handler is attached only here and in OnDeserializationCallback, because
					// a deserialized settings object bypasses this getter.
					this.settings.SubObjectPropChanged	+= new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );
				}
				return this.settings;
			}
		}

		/// <summary>
		/// Returns a value indicating whether there are settings associated with this instance of <see cref="DockablePaneBase"/>.
		/// </summary>
		[Browsable( false )]
		[EditorBrowsable( EditorBrowsableState.Advanced  )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool HasSettings
		{
			get
			{
				return this.settings != null;
			}
		}
		/// <summary>
		/// Returns a value indicating whether the <b>Settings</b> property should be persisted.
		/// </summary>
		/// <returns></returns>
		protected bool ShouldSerializeSettings() 
		{ 
			// Checking HasSettings first avoids creating a settings object just to ask whether it
			// should be persisted.
			return this.settings != null && this.settings.ShouldSerialize( );
		}

		/// <summary>
		/// Resets the <see cref="Settings"/> property to its default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced  )]
		public void ResetSettings( )
		{
			// Nothing is created when no settings exist, because they would already be in their
			// default state.
			if ( this.settings != null )
				this.settings.Reset( );
		}
		#endregion Settings

		#region SettingsResolved
		/// <summary>
		/// Returns the resolved settings associated with this instance.
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public PaneSettingsResolved SettingsResolved
		{
			get
			{
				if ( this.settingsResolved == null )
					this.settingsResolved	= new PaneSettingsResolved( this );

				return this.settingsResolved;
			}
		}
		#endregion SettingsResolved

		#region DockAreaPane
		/// <summary>
		/// Gets an object that represents the base dock area pane for this pane.
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Browsable( false )]
		public DockAreaPane DockAreaPane
		{
			get
			{
				// A dock area pane is its own root, so the search ends here instead of walking
				// further up.
				if ( this is DockAreaPane )
					return (DockAreaPane)this;

				if ( this.Parent != null )
					return this.Parent.DockAreaPane;

				// Parent could be unassigned since serialization property restoration is unordered.
				return null;
			}
		}		
		#endregion DockAreaPane

		#region Index
		/// <summary>
		/// Returns the index of this pane within the panes of its parent group, or -1 if it has none.
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Browsable( false )]
		public int Index
		{
			get 
			{ 
				DockableGroupPane parent	= this.Parent;
				// The Contains check guards against a pane whose collection still names a group
				// that no longer lists it; in that case -1 is returned.
				if ( parent != null && parent.Panes.Contains( this ) )
					return parent.Panes.IndexOf( this );

				return DockablePaneBase.ParentIndexDefault;
			}
		}
		#endregion Index

		#region Parent
		/// <summary>
		/// Returns the <see cref="DockableGroupPane"/> object that is the parent of this instance.
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Browsable( false )]
		public DockableGroupPane Parent
		{
			get	
			{ 
				// The parent is derived from the owning collection, not stored, so it changes as
				// soon as the pane moves between collections.
				DockablePanesCollection panes	= this.PrimaryCollection as DockablePanesCollection;
				return panes != null ? panes.Group : null;
			}
		}
		#endregion Parent

		#region Element
		/// <summary>
		/// Returns the <see cref="PaneUIElement"/> associated with this instance of <see cref="DockablePaneBase"/>.
		/// </summary>
		/// <remarks>
		/// <p class="body">An <b>Element</b> is the display representation of a pane to the user.  An element exists 
		/// after a pane has been displayed on the screen at least once.  Since panes are displayed lazily, 
		/// it is possible to have a newly added pane without an element.  It is also possible to have 
		/// a pane that is currently hidden without an element (<b>IsVisible</b> == false).  After a <b>Pane</b>'s element is
		/// created, its element remains cached until the <b>UltraDockManager</b>'s <b>Theme</b> changes.
		/// </p>
		/// </remarks>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public PaneUIElement Element
		{
			get
			{
				if ( this.Manager == null )
					return null;

				return this.Manager.GetPaneUIElement( this, false );
			}
		}		
		#endregion Element

		#region IsSelectedTab
		/// <summary>
		/// Returns or sets a flag indicating whether this is the selected tab in its parent group.
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool IsSelectedTab
		{
			get
			{
				return ( this.Parent != null &&
						this.Parent.SelectedTabPane == this );
			}
			set
			{
				// An unpinned pane ignores tab selection in both directions.
				if ( this.IsUnpinned )
					return;

				DockableGroupPane parent		= this.Parent;
				// Without a parent group there is no selected-tab slot to change, so the setter
				// throws.
				if ( parent == null )
					throw new NotSupportedException( SR.GetString("LE_V2_Exception_8") );

				if ( value == true )
				{
					parent.SelectedTabPane		= this;
				}
				else
				{
					// Clearing the flag on a pane that is not selected leaves the group untouched.
					if ( parent.SelectedTabPane != this )
						return;

					// Selection passes to the first visible pane, or to the next visible one when
					// this pane is the first, so the group does not end up pointing at the pane
					// being deselected.
					if ( this != parent.FirstVisiblePane )
						parent.SelectedTabPane	= parent.FirstVisiblePane;
					else
						parent.SelectedTabPane	= parent.GetNextVisiblePane( this );
				}
			}
		}
		#endregion IsSelectedTab

		#region MinimumSize
		/// <summary>
		/// Returns or sets a value indicating the smallest size, in pixels, a pane can be resized to.
		/// </summary>
		/// <remarks>
		/// <p class="body">Constrains the size of the <see cref="DockablePaneBase"/>'s <see cref="Size"/> and the <see cref="UltraDockManager"/>'s splitter size.
		/// The resulting min and max values are also implicitly constrained by the following properties: 
		/// <list type="bullet">
		/// <item><see cref="DockAreaPane.DefaultPaneMinimumSize"/></item>
		/// <item><see cref="DockAreaPane.DefaultPaneMaximumSize"/></item>
		/// <item><see cref="DefaultGroup.MinimumSize"/></item>
		/// <item><see cref="DefaultGroup.MaximumSize"/></item>
		/// <item><see cref="DefaultPaneSettings.MinimumSize"/></item>
		/// <item><see cref="DefaultPaneSettings.MaximumSize"/></item>
		/// </list>
		/// </p>
		/// <p class="body">
		/// The resolved minimum size is the most restrictive resulting value of the above properties.
		/// </p>
		/// </remarks>
		[LocalizedDescription("LD_DockablePaneBase_P_MinimumSize")]
		[LocalizedCategory( "LC_Appearance" )]
		public Size MinimumSize
		{
			get 
			{ 
				return this.minimumSize; 
			}
			set
			{
				if ( this.minimumSize == value )
					return;

				// Each dimension must be at least DefaultSize, which doubles as the "unset"
				// marker, so a smaller value is rejected.
				if ( value.Width < DefaultSize.Width || value.Height < DefaultSize.Height )
					throw new ArgumentOutOfRangeException(string.Format (SR.GetString("LE_V2_Exception_9"), DefaultSize) );

				this.minimumSize = value;
				this.PropertyChanged( PropertyIds.MinimumSize );
			}
		}
		/// <summary>
		/// Returns a value indicating whether the <b>MinimumSize</b> property should be persisted.
		/// </summary>
		/// <returns>True, if the <b>MinimumSize</b> should be persisted; otherwise, false.</returns>
		protected bool ShouldSerializeMinimumSize() 
		{ 
			// Matching DefaultSize means "not set", so the value is neither persisted nor written
			// by GetObjectData.
			return this.minimumSize != DockablePaneBase.DefaultSize; 
		}
		/// <summary>
		/// Resets the <see cref="MinimumSize"/> property to its default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced  )]
		public void ResetMinimumSize( ) 
		{ 
			this.MinimumSize = DockablePaneBase.DefaultSize;
		}
		#endregion MinimumSize

		#region MaximumSize
		/// <summary>
		/// Returns or sets a value indicating the largest size, in pixels, a pane can be resized to.
		/// </summary>
		/// <remarks>
		/// <p class="body">Constrains the size of the <see cref="DockablePaneBase"/>'s <see cref="Size"/> and the <see cref="UltraDockManager"/>'s splitter size.
		/// The resulting min and max values are also implicitly constrained by the following properties: 
		/// <list type="bullet">
		/// <item><see cref="DockAreaPane.DefaultPaneMinimumSize"/></item>
		/// <item><see cref="DockAreaPane.DefaultPaneMaximumSize"/></item>
		/// <item><see cref="DefaultGroup.MinimumSize"/></item>
		/// <item><see cref="DefaultGroup.MaximumSize"/></item>
		/// <item><see cref="DefaultPaneSettings.MinimumSize"/></item>
		/// <item><see cref="DefaultPaneSettings.MaximumSize"/></item>
		/// </list>
		/// </p>
		/// <p class="body">
		/// The resolved maximum size is the most restrictive resulting value of the above properties.
		/// </p>
		/// </remarks>
		[LocalizedCategory( "LC_Appearance" )]
		[LocalizedDescription("LD_DockablePaneBase_P_MaximumSize")]
		public Size MaximumSize
		{
			get	
			{ 
				return this.maximumSize; 
			}
			set
			{
				if ( this.maximumSize == value )
					return;

				// The same lower bound as MinimumSize applies, so DefaultSize also marks an unset
				// maximum.
				if ( value.Width < DefaultSize.Width || value.Height < DefaultSize.Height )
					throw new ArgumentOutOfRangeException(string.Format (SR.GetString("LE_V2_Exception_10") , DefaultSize) );

				this.maximumSize = value;
				
				this.PropertyChanged( PropertyIds.MaximumSize );
			}
		}
		/// <summary>
		/// Returns a value indicating whether the <b>MaximumSize</b> property should be persisted.
		/// </summary>
		/// <returns>True, if the <b>MaximumSize</b> should be persisted; otherwise, false.</returns>
		protected bool ShouldSerializeMaximumSize() 
		{ 
			return this.maximumSize != DockablePaneBase.DefaultSize; 
		}
		/// <summary>
		/// Resets the <see cref="MaximumSize"/> property to its default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced  )]
		public void ResetMaximumSize( ) 
		{ 
			this.MaximumSize = DockablePaneBase.DefaultSize; 
		}
		#endregion MaximumSize

		#region MinimumSizeResolved
		/// <summary>
		/// Gets the min size after resolving all constraining properties.
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Browsable( false )]
		public virtual Size MinimumSizeResolved
		{
			get
			{
				// The caption, or the sliding group button, is added to the minimum only along the
				// axis it occupies. Example: with a vertical caption 20 pixels wide and a minimum
				// width of 10, the resolved minimum width is 20 and the height is unchanged.
				Size result					= this.ActualMinimumSize;

				if ( this.SettingsResolved.ShowCaption == DefaultableBoolean.True )
				{
					// A sliding group pane is sized by its group button instead of its caption.
					if ( this.PaneStyle == ChildPaneStyle.SlidingGroup )
					{
						Size slidingGroupSize	= this.Metrics.SlidingGroupSize;
						if ( this.HasVerticalSlidingGroupButton )
						{
							if ( result.Width < slidingGroupSize.Width )
								result.Width	= slidingGroupSize.Width;
						}
						else
						{
							if ( result.Height < slidingGroupSize.Height )
								result.Height	= slidingGroupSize.Height;
						}
					}
					else
					{
						Size captionSize		= this.Metrics.CaptionSize;
						if ( this.HasVerticalCaption )
						{
							if ( result.Width < captionSize.Width )
								result.Width	= captionSize.Width;
						}
						else
						{
							if ( result.Height < captionSize.Height )
								result.Height	= captionSize.Height;
						}
					}
				}
				return result;
			}
		}
		#endregion MinimumSizeResolved
	
		#region MaximumSizeResolved
		/// <summary>
		/// Gets the max size after resolving all constraining properties.
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Browsable( false )]
		public virtual Size MaximumSizeResolved
		{
			get
			{
				return this.ActualMaximumSize;
			}
		}
		#endregion MaximumSizeResolved

		#region ActualMinimumSize
		/// <summary>
		/// Returns the minimum size of the pane before the caption is taken into account.
		/// </summary>
		protected internal virtual Size ActualMinimumSize
		{
			get
			{
				return this.MinimumSize;
			}
		}
		#endregion ActualMinimumSize

		#region ActualMaximumSize
		/// <summary>
		/// Returns the maximum size of the pane.
		/// </summary>
		protected internal virtual Size ActualMaximumSize
		{
			get
			{
				return this.MaximumSize;
			}
		}
		#endregion ActualMaximumSize

		#region Text
		/// <summary>
		/// Returns or sets the text to be displayed by this pane.
		/// </summary>
		/// <remarks>
		/// <p class="body">If a tab text is not provided through a value in the <see cref="TextTab"/>,
		/// property, the value returned in the <see cref="TextTab"/> property will default to the value in this
		/// Text property.</p>
		/// </remarks>
		[LocalizedDescription("LD_DockablePaneBase_P_Text")]
		[Localizable(true)]
		[LocalizedCategory( "LC_Appearance" )]
		[DefaultValue( "" )]
		public string Text
		{
			get
			{
				return this.text;
			}
			set
			{
				// The reference-equality check on strings works here because string equality
				// compares by value.
				if ( this.text == value )
					return;

				this.text = value;
				// The owning tab manager is dirtied so the tab is re-measured with the new text.
				// TextTabResolved falls back to Text, so this change can alter the tab too.
				if ( this.Manager != null )
				{
					TabManagerBase tabInfo	= this.Manager.GetOwningTabInfo( this );
					if ( tabInfo != null )
						tabInfo.DirtyTabItem( this, true, true, false );
				}

				this.PropertyChanged(PropertyIds.Text);
			}
		}
		
		/// <summary>
		/// Returns or sets text to be displayed by this pane.
		/// </summary>
		/// <remarks>
		/// <p class="body">If a tab text is not provided through a value in the <see cref="TextTab"/>
		/// property, the value returned in the <see cref="TextTab"/> property will default to the value in this
		/// <see cref="Text"/> property.</p>
		/// </remarks>
		[DefaultValue(null)]
		[LocalizedDescription("LD_DockablePaneBase_P_TextTab")]
		[Localizable(true)]
		[LocalizedCategory( "LC_Appearance" )]
		public string TextTab
		{
			get
			{
				return this.textTab;
			}
			set
			{
				if ( this.textTab == value )
					return;

				this.textTab = value;
				if ( this.Manager != null )
				{
					TabManagerBase tabInfo	= this.Manager.GetOwningTabInfo( this );
					if ( tabInfo != null )
						tabInfo.DirtyTabItem( this, true, true, false );
				}

				this.PropertyChanged( PropertyIds.TextTab );
			}
		}
		
		/// <summary>
		/// Returns or sets the resolved value of the <see cref="TextTab"/> property.
		/// </summary>
		/// <remarks>
		/// <p class="body">If a tab text is not provided through a value in the <see cref="TextTab"/>,
		/// property, the value returned in the <b>TextTab</b> property will default to the value in the 
		/// <see cref="Text"/> property.</p>
		/// </remarks>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public string TextTabResolved
		{
			get
			{
				// Only null falls back to Text. An empty TextTab shows an empty tab.
				return this.TextTab == null ? this.Text : this.TextTab;
			}
		}
		#endregion Text

		#region ToolTipTab
		/// <summary>
		/// Returns or sets the tooltip text to be displayed in the <see cref="UltraDockManager"/>'s tab area when
		/// it is displaying panes using the standard tab controls.
		/// </summary>
		[Localizable(true)]
		[LocalizedCategory( "LC_Appearance" )]
		[DefaultValue(null)]
		[LocalizedDescription("LD_DockablePaneBase_P_ToolTipTab")]
		public string ToolTipTab
		{
			get
			{
				return this.toolTipTab;
			}
			set
			{
				if ( this.toolTipTab == value )
					return;

				this.toolTipTab = value;

				this.PropertyChanged( PropertyIds.ToolTipTab );
			}
		}
		#endregion ToolTipTab

		#region ToolTipCaption
		/// <summary>
		/// Returns or sets the tooltip text to be displayed in the caption region of the <see cref="UltraDockManager"/>'s
		/// child panes.
		/// </summary>
		[Localizable(true)]
		[LocalizedCategory( "LC_Appearance" )]
		[DefaultValue("")]
		[LocalizedDescription("LD_DockablePaneBase_P_ToolTipCaption")]
		public string ToolTipCaption
		{
			get
			{
				return this.toolTipCaption;
			}
			set
			{
				if ( this.toolTipCaption == value )
					return;

				this.toolTipCaption = value;

				this.PropertyChanged( PropertyIds.ToolTipCaption );
			}
		}
		#endregion ToolTipCaption

		#region DockedState
		/// <summary>
		/// Returns an object indicating whether this pane is currently floating above the 
		/// <see cref="UltraDockManager"/>'s dock areas, or docked within one of the dock areas.
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public DockedState DockedState
		{
			get	
			{
				DockAreaPane pane	= this.DockAreaPane;
				// DockedState can only be worked out through a dock area ancestor, so a detached
				// pane, or one still being deserialized, throws here.
				if ( pane == null )
					throw new NotSupportedException( SR.GetString("LE_V2_Exception_11") );

				return pane.DockedLocation == DockedLocation.Floating ? 
					DockedState.Floating : 
					DockedState.Docked;
			}
		}
		#endregion DockedState

		#region Maximized
		/// <summary>
		/// Returns or sets a value indicating whether the pane is currently maximized within its <see cref="Parent"/>
		/// group.
		/// </summary>
		[LocalizedCategory( "LC_Appearance" )]
		[DefaultValue( MaximizedDefault )]
		[LocalizedDescription("LD_DockablePaneBase_P_Maximized")]
		public bool Maximized
		{
			get
			{
				return this.maximized;
			}
			set
			{
				if ( this.maximized == value )
					return;

				// Maximizing clears the minimized flag. Minimizing does not clear maximized, so
				// both can be true, and ProcessButtonClick and MaximizedResolved deal with that
				// case.
				this.maximized = value;
				if ( value == true && minimized == true )
					this.minimized = false;

				this.PropertyChanged( PropertyIds.Maximized );
			}
		}

		#region MaximizedResolved
		/// <summary>
		/// Returns or sets whether the pane is currently maximized after looking at other constraining properties.
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Browsable( false )]
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public bool MaximizedResolved
		{
			get
			{
				switch ( this.PaneStyle )
				{
					// Tab and sliding group children fill their group by design, so they are never
					// reported as maximized or minimized.
					case ChildPaneStyle.TabGroup:
					case ChildPaneStyle.SlidingGroup:
						return false;

					default:
						// A minimized state takes priority over a stored Maximized flag.
						if ( this.MinimizedResolved )
							return false;

						return this.Maximized;
				}
			}
		}
		#endregion MaximizedResolved
		#endregion Maximized

		#region Minimized
		/// <summary>
		/// Returns or sets a value indicating whether the <see cref="DockablePaneBase"/> is currently minimized.
		/// </summary>
		[DefaultValue( MinimizedDefault )]
		[LocalizedCategory( "LC_Appearance" )]
		[LocalizedDescription("LD_DockablePaneBase_P_Minimized")]
		public bool Minimized
		{
			get
			{
				return this.minimized;
			}
			set
			{
				if ( this.minimized == value )
					return;

				this.minimized = value;

				this.PropertyChanged( PropertyIds.Minimized );
			}
		}

		#region MinimizedResolved
		/// <summary>
		/// Returns or sets whether the <see cref="DockablePaneBase"/> is currently minimized after looking at other constraining properties.
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Browsable( false )]
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public bool MinimizedResolved
		{
			get
			{
				switch ( this.PaneStyle )
				{
					case ChildPaneStyle.TabGroup:
					case ChildPaneStyle.SlidingGroup:
						return false;

					default:
						DockableGroupPane parent		= this.Parent;
						// The parent group makes the final decision, because it may refuse to
						// minimize a pane. The pane's own flag is used only when there is no
						// parent.
						return parent != null ? parent.IsPaneMinimized( this ) : this.Minimized;
				}
			}
		}
		#endregion MinimizedResolved
		#endregion Minimized

		#region NestDepth
		/// <summary>
		/// Gets or sets descendent child level.
		/// </summary>
		[Browsable( false )]
		public int NestDepth
		{
			get
			{
				// A root pane has depth 0. Each group level above adds 1.
				return this.Parent == null ? 0 : this.Parent.NestDepth + 1;
			}
		}
		#endregion NestDepth

		#region ParentDocked
		/// <summary>
		/// Returns or sets the pane that is the group parent of this pane in a docked state.
		/// </summary>
		[Browsable( false )]
		public DockableGroupPane ParentDocked
		{
			get
			{
				// ParentDocked is sometimes NULL while initializing
				if ( this.parentDocked == null && this.ParentDockedId != Guid.Empty )
					this.parentDocked		= this.Manager.PaneFromId( this.ParentDockedId ) as DockableGroupPane;
				
				return this.parentDocked;
			}
		}
		#endregion ParentDocked

		#region ParentFloating
		/// <summary>
		/// Returns or sets the pane that is the group parent of this pane in a floating state.
		/// </summary>
		[Browsable( false )]
		public DockableGroupPane ParentFloating
		{
			get
			{
				// ParentFloating is sometimes NULL while initializing
				if ( this.parentFloating == null && this.ParentFloatingId != Guid.Empty )
					this.parentFloating		= this.Manager.PaneFromId( this.ParentFloatingId ) as DockableGroupPane; 

				return this.parentFloating;
			}
		}
		#endregion ParentFloating
		
		#endregion Public Properties
		#endregion Properties
		
		#region Methods
		/// <summary>
		/// Activates this pane. 
		/// </summary>
		/// <returns>True, if the activation is successful; otherwise, false.</returns>
		public abstract bool Activate();

		#region Abstract Members
		/// <summary>
		/// Creates a new, empty instance of the derived pane type.
		/// </summary>
		/// <returns>The new pane.</returns>
		protected internal abstract DockablePaneBase CreateNewPane();

		/// <summary>
		/// Hides the controls displayed by this pane.
		/// </summary>
		protected internal abstract void HideControls();

		/// <summary>
		/// Returns the control that contains this pane.
		/// </summary>
		protected internal abstract DockControlBase ContainingControl
		{
			get;
		}

		/// <summary>
		/// Returns whether the specified pane may be a child of this pane.
		/// </summary>
		/// <param name="pane">The prospective child pane.</param>
		/// <returns>True, if the pane may be a child of this pane; otherwise, false.</returns>
		protected internal abstract bool CanParent( DockablePaneBase pane );
		#endregion Abstract Members
	
		#region ShouldSerialize
		/// <summary>
		/// Returns a boolean value indicating whether the properties on this object should be serialized. 
		/// </summary>
		/// <returns>
		/// True, if properties on the object have been modified from their original values;
		/// otherwise, false.
		/// </returns>
		[EditorBrowsable( EditorBrowsableState.Advanced  )]
		public virtual bool ShouldSerialize()
		{
			return true;
		}
		#endregion ShouldSerialize

		#region GetObjectData
		/// <summary>
		/// This member supports the framework infrastructure and is not intended to be 
		/// used directly from your code. 
		/// </summary>
		/// <param name="info">A <see cref="SerializationInfo"/> object where the serializable data will be stored.</param> 
		/// <param name="context">A <see cref="StreamingContext"/> that contains the source and destination of the serialized stream.</param> 
		public virtual void GetObjectData (SerializationInfo info, StreamingContext context)
		{
			if( info == null )
				throw new ArgumentNullException( SR.GetString("LE_V2_Exception_12") );

			// Serialize only when data is differ from the default value.
			if( this.closed ) 
				Utils.SerializeProperty( info, "Closed", this.closed );
			
			// Serialize only when data is differ from the default value.
			if ( this.ShouldSerializeSettings( ) ) 
				Utils.SerializeProperty( info, "Settings", this.settings );
			
			// Serialize only when data is differ from the default value.
			if ( this.maximized ) 
				Utils.SerializeProperty( info, "Maximized", this.maximized );

			// Serialize only when data is differ from the default value.
			if ( this.minimized ) 
				Utils.SerializeProperty( info, "Minimized", this.minimized );
			
			// Serialize only when data is differ from the default value.
			if ( this.ShouldSerializeMaximumSize() ) 
				Utils.SerializeProperty( info, "MaximumSize", this.maximumSize );

			// Serialize only when data is differ from the default value.
			if ( this.ShouldSerializeMinimumSize() ) 
				Utils.SerializeProperty( info, "MinimumSize", this.minimumSize );

			// Serialize only when data is differ from the default value.
			if( ! string.Empty.Equals( this.Text ) )
				Utils.SerializeProperty( info, "Text", this.Text );

			// Serialize only when data is differ from the default value.
			if( ! string.Empty.Equals( this.TextTab ) )
				Utils.SerializeProperty( info, "TextTab", this.TextTab );

			// Serialize only when data is differ from the default value.
			if( ! string.Empty.Equals( this.ToolTipCaption ) )
				Utils.SerializeProperty( info, "ToolTipCaption", this.ToolTipCaption );

			// Serialize only when data is differ from the default value.
			if( ! string.Empty.Equals( this.ToolTipTab ) )
				Utils.SerializeProperty( info, "ToolTipTab", this.toolTipTab );

			// GetObjectData when data is differ from the default value.
			base.SerializeTag( info );

			// Serialize only when data is differ from the default value.
			if ( ShouldSerializeSize() )
				Utils.SerializeProperty( info, "Size", this.size );

			// The id and both parent ids are always written, even when empty, so the pane links
			// can be rebuilt on load.
			Utils.SerializeProperty( info, "Id", this.internalId );

			// These go through the properties so that a live parent's id is saved in preference to
			// a stale serialized one.
			Utils.SerializeProperty( info, "DockedParentId", this.ParentDockedId );
			Utils.SerializeProperty( info, "FloatingParentId", this.ParentFloatingId );

			// An empty floating or docked size means the pane has never been in that state, so
			// nothing is written.
			if ( ! this.FloatingSize.IsEmpty )
				Utils.SerializeProperty( info, "FloatingSize", this.FloatingSize );

			if( ! this.DockedSize.IsEmpty )
				Utils.SerializeProperty( info, "DockedSize", this.DockedSize );

			// Serialize only when data is differ from the default value.
			if( this.ShouldSerializeKey() )
				Utils.SerializeProperty( info, "Key", this.Key );
		}
		#endregion GetObjectData

		#region Close 
		/// <summary>
		/// Sets this pane to be closed.
		/// </summary>
		public void Close()
		{ 
			this.Close( false );
		}
		
		/// <summary>
		/// Sets this pane to be closed.
		/// </summary>
		/// <param name="closeChildPane">If a group is being closed, this parameter indicates whether panes beneath this group should also be closed.</param>
		public virtual void Close( bool closeChildPane )
		{
			// The closeChildPane flag is not used by the base class; only group-aware overrides
			// act on it.
			this.Closed = true;
		}
		#endregion Close

		#region Show
		/// <summary>
		/// Causes the pane to no longer be closed, and any ancestor group panes to show.
		/// </summary>
		/// <remarks>
		/// <p class="body">Call this method to show the pane if it had been closed.  This overload
		/// will also cause any ancestor groups which are closed to show as well.</p>
		/// </remarks>
		public virtual void Show( )
		{
			// if pane is set to show only through a click on the unpinned arrow, 
			// then don't include any code to mark it as no longer closed.
			if ( this.IsUnpinned )
				return;

			// The pane reopens itself before its ancestors, and Show walks up one parent at a
			// time, so a whole closed chain is reopened.
			this.Closed = false;
			DockablePaneBase parent	= this.Parent;
			if ( parent != null )
				parent.Show( );
		}
		#endregion Show
		#region ToggleDockState
		/// <summary>
		/// Toggles the dock state of this pane.
		/// </summary>
		/// <remarks>
		/// <p class="body">If the pane is currently in a docked state, it will be floated, and visa versa.
		/// This will be performed recursively for all contained panes, if this is a group.</p>
		/// </remarks>
		public void ToggleDockState( )
		{	
			if ( this.Manager != null )
			{
				// Listeners can cancel the toggle before any layout work starts.
				CancelablePaneEventArgs cancelArgs	= new CancelablePaneEventArgs( this );

				this.Manager.FireEvent( DockManagerEventIds.BeforeToggleDockState, cancelArgs );

				if ( cancelArgs.Cancel )
					return;
			}
			// Layout is suspended around the move so that intermediate sizes are not applied while
			// panes are changing parents.
			if ( this.Manager != null )
				this.Manager.SuspendLayout( );

			switch ( this.DockedState )
			{
				case DockedState.Floating:
					if ( this is DockableControlPane )
					{
						// A control pane gets back the size it last had in the target state before
						// it moves. An empty stored size keeps the current size.
						if ( ! this.DockedSize.IsEmpty )
							this.size = this.DockedSize;
					}					
					
					// Passing true restores the previous docked or floating ancestry, when there
					// is one.
					this.Dock( true );
					break;
				case DockedState.Docked:
					if ( this is DockableControlPane )
					{
						if ( ! this.FloatingSize.IsEmpty )
							this.size = this.FloatingSize;
					}

					this.Float( true );
					break;
			}

			if ( this.Manager != null )
				this.Manager.ResumeLayout( );

			// Activation happens after layout resumes, so the pane is already in its new place.
			this.Activate( );

			if ( this.Manager != null )
			{
				PaneEventArgs paneArgs	= new PaneEventArgs( this );
				this.Manager.FireEvent( DockManagerEventIds.AfterToggleDockState, paneArgs );
			}
		}
		#endregion ToggleDockState

		#region Dock
		/// <summary>
		/// Docks this pane to the side of the <b>UltraDockManager</b> control specified by the argument.
		/// </summary>
		/// <param name="side">The side of the <see cref="UltraDockManager"/> to which this pane is to be docked.</param>
		/// <returns>The base </returns>
		public DockAreaPane Dock( DockedSide side )
		{
			if ( this.Manager == null )
				throw new ArgumentNullException( SR.GetString("LE_V2_Exception_13") );

			// The pane is docked at its current display size. With maintainPreviousState false,
			// earlier ancestry is not restored.
			return this.Manager.DockPane( this, false, side, this.DisplaySize );
		}

		/// <summary>
		/// Docks this pane to a default side instantly.
		/// </summary>
		/// <param name="maintainPreviousState">
		/// Whether the previously docked dock area should be maintained. 
		/// If 'maintainPreviousState' is False, then the pane is floated.
		/// If 'maintainPreviousState' is True, then the pane will be docked on the same
		/// side as it was previously (if available).
		/// </param>
		public void Dock( bool maintainPreviousState )
		{
			if ( this.Manager == null )
				throw new ArgumentNullException( SR.GetString("LE_V2_Exception_13") );

			UltraDockManager manager	= this.Manager;
			// The active pane is saved before docking because DockPane may change it.
			DockableControlPane activePane	= manager.ActivePane;
			// Right is the fallback side when the pane is not currently docked.
			DockedSide side			= DockedSide.Right;

			// If the Pane has previous parents (it's been floating/docked before), retain its previous state.
			if ( this.DockAreaPane != null && this.DockAreaPane.DockedState != DockedState.Floating ) 
				side				= DockAreaPane.DockedLocationToDockedSide( this.DockAreaPane.DockedLocation );

			this.Manager.DockPane( this, maintainPreviousState, side, this.DisplaySize );

			// If the pane we are docking is not a control pane that replaced the active pane
			// then restore focus back where it was.
			if ( activePane != null && manager.ControlPanes.Contains( activePane ) )
				activePane.Activate();
		}
		#endregion Dock
		
		#region Float
		/// <summary>
		/// The pane is made into a floating pane.
		/// </summary>
		/// <remarks>
		/// <p class="body">A floating location is not specified, so it will be placed at a default location of 
		/// (0,0) within the parent container, the <see cref="UltraDockManager">UltraDockManager's</see> parent.</p>
		/// </remarks>
		public void Float( ) { this.Float( false ); }
		
		/// <summary>
		/// The pane is made into a floating pane.
		/// </summary>
		/// <param name="maintainPreviousState">
		/// Whether the previously docked dock area should be maintained. 
		/// If 'maintainPreviousState' is False, then the pane is just floated in the current location.
		/// If 'maintainPreviousState' is True, then the pane will restored to its floated state
		/// including the previous ancestors and their size and position.
		/// </param>
		public void Float( bool maintainPreviousState ) 
		{ 
			this.Float( maintainPreviousState, DockAreaPane.FloatingLocationDefault );
		}
		
		/// <summary>
		/// The pane is made into a floating pane.
		/// </summary>
		/// <param name="maintainPreviousState">Whether the previously docked dock area should be maintained. If 'maintainPreviousState' is False, then the pane is just floated in the current location. If 'maintainPreviousState' is True, then the pane will restored to its floated state including the previous ancestors and their size and position.</param>
		/// <param name="point">The location at which to float this pane.</param>
		public void Float( bool maintainPreviousState, Point point ) 
		{
			// The float rectangle uses the pane's current display size at the given point.
			this.Float( maintainPreviousState, new Rectangle( point, this.DisplaySize ) );
		}
		
		/// <summary>
		/// The pane is made into a floating pane.
		/// </summary>
		/// <param name="maintainPreviousState">Whether the previously docked dock area should be maintained. If 'maintainPreviousState' is False, then the pane is just floated in the current location. If 'maintainPreviousState' is True, then the pane will restored to its floated state including the previous ancestors and their size and position.</param>
		/// <param name="rect">The location and size at which to float this pane.</param>
		public void Float( bool maintainPreviousState, Rectangle rect ) 
		{ 
			if (this.Manager == null)
				throw new ArgumentNullException ( SR.GetString("LE_V2_Exception_14") );

			UltraDockManager manager	= this.Manager;
			// Saved for the same reason as in Dock: floating may change the active pane.
			DockableControlPane activePane	= manager.ActivePane;
			
			this.Manager.FloatPane(this, maintainPreviousState, rect);
			
			// If the pane we are floating is not a control pane that replaced the active pane
			// then restore focus back where it was.
			if ( activePane != null && manager.ControlPanes.Contains( activePane ) )
				activePane.Activate();
		}
		#endregion Float

		#region Pin
		/// <summary>
		/// Makes the pane un-unpinned.
		/// </summary>
		/// <remarks>
		/// Valid only for panes which are docked.  If called against a floating pane
		/// then <see cref="NotSupportedException"/> will be thrown.
		/// </remarks>
		public virtual void Pin( )
		{
			// The base class only validates the state. The actual pin and unpin work happens in
			// overrides.
			if ( this.DockedState == DockedState.Floating )
				throw new NotSupportedException( SR.GetString("LE_V2_Exception_15") );
		}
		#endregion Pin
		#region Unpin
		/// <summary>
		/// Makes the pane un-unpinned.
		/// </summary>
		/// <remarks>
		/// If called against a floating pane, then <see cref="NotSupportedException"/> will be thrown.
		/// </remarks>
		public virtual void Unpin( )
		{
			if ( this.DockedState == DockedState.Floating )
				throw new NotSupportedException( SR.GetString("LE_V2_Exception_15") );
		}
		#endregion Unpin
		#region Reposition
		/// <summary>
		/// Repositions this pane to another <see cref="DockableGroupPane"/> at the end of its list of panes.
		/// </summary>
		/// <param name="newGroup">An instance of <see cref="DockableGroupPane"/> into which this pane and its contents are to be inserted at the end of the group's list of panes.</param>
		[ EditorBrowsable( EditorBrowsableState.Never ) ]
		[ Obsolete( "When option explicit is off, using this method causes an overload resolution failure in VB.Net. This method has been replaced by the RepositionToGroup method. This method will be removed in a future version of the control. The new method is 'RepositionToGroup( DockableGroupPane )'." ) ]
		public void Reposition( DockableGroupPane newGroup )
		{
			// Appends to the end of the group, matching the RepositionToGroup overload without an
			// index.
			this.RepositionToGroup( newGroup, newGroup.Panes.Count );
		}
		/// <summary>
		/// Repositions this pane to another <see cref="DockableGroupPane"/> at a specified index within its list of panes.
		/// </summary>
		/// <param name="newGroup">An instance of <see cref="DockableGroupPane"/> into which this pane and its contents are to be inserted at the specified location.</param>
		/// <param name="newIndex">The index into the new group's list of panes where this pane is to be inserted.</param>
		[ EditorBrowsable( EditorBrowsableState.Never ) ]
		[ Obsolete( "When option explicit is off, using this method causes an overload resolution failure in VB.Net. This method has been replaced by the RepositionToGroup method. This method will be removed in a future version of the control. The new method is 'RepositionToGroup( DockableGroupPane, Integer )'." ) ]
		public void Reposition( DockableGroupPane newGroup, int newIndex )
		{
			this.RepositionToGroup( newGroup, newIndex );
		}
		/// <summary>
		/// Repositions this pane to another pane through a relative argument.
		/// </summary>
		/// <param name="relativePane">The pane to which this pane is to be positioned relatively.</param>
		/// <param name="relationship">The relative arrangement of this pane to the 'relativePane'.</param>
		[ Obsolete("When option explicit is off, using this method causes an overload resolution failure in VB.Net. This method has been replaced by the RepositionToPane method. This method will be removed in a future version of the control. The new method is 'RepositionToPane( DockablePaneBase, PanePosition )'.") ]
		[ EditorBrowsable( EditorBrowsableState.Never ) ]
		public void Reposition( DockablePaneBase relativePane, PanePosition relationship )
		{
			this.RepositionToPane( relativePane, relationship );
		}
		
		/// <summary>
		/// Repositions this pane to the end of another <see cref="DockableGroupPane"/>.
		/// Not valid for Docked Docking areas.
		/// </summary>
		/// <param name="newGroup">An instance of <see cref="DockableGroupPane"/> to which this pane will be added at the end, along with its contents.</param>
		public void RepositionToGroup( DockableGroupPane newGroup )
		{
			if ( newGroup == null )
				throw new ArgumentNullException( SR.GetString("LE_V2_Exception_58") );
			
			// The pane is placed after the last existing pane.
			this.RepositionToGroup( newGroup, newGroup.Panes.Count );
		}

		/// <summary>
		/// Repositions this pane to another <see cref="DockableGroupPane"/> at a specified index within its list of panes.
		/// </summary>
		/// <param name="newGroup">An instance of <see cref="DockableGroupPane"/> into which this pane is to be inserted.</param>
		/// <param name="newIndex">The index within the group's list of panes</param>
		public void RepositionToGroup( DockableGroupPane newGroup, int newIndex )
		{
			// A dock area pane is a root and cannot be placed inside a group.
			if ( this is DockAreaPane )
				throw new NotSupportedException( SR.GetString("LE_V2_Exception_59") );

			if ( newGroup == null )
				throw new ArgumentNullException( SR.GetString("LE_V2_Exception_58") );
			
			// The target group decides through CanParent which kinds of pane it accepts.
			if ( ! this.CanParentTo( newGroup ) )
				throw new NotSupportedException( SR.GetString("LE_V2_Exception_60") );

			// Manager must be set here; the move is done entirely by the manager.
			this.Manager.MovePanes( this, newGroup, newIndex, false );
		}
		
		/// <summary>
		/// Repositions this pane to another pane through a relative argument.	
		/// </summary>
		/// <param name="relativePane">The pane to which this pane is to be positioned relatively.</param>
		/// <param name="relationship">The relative arrangement of this pane to the 'relativePane'.</param>
		public void RepositionToPane( DockablePaneBase relativePane, PanePosition relationship )
		{
			if ( relativePane == null )
				throw new ArgumentNullException( SR.GetString("LE_V2_Exception_61") );
			
			if ( relationship == PanePosition.Parent )
			{
				if ( ! ( relativePane is DockableGroupPane ) )
					throw new NotSupportedException( SR.GetString("LE_V2_Exception_62") );
				
				// With PanePosition.Parent the pane is moved into the group here, and nothing
				// further is done.
				this.RepositionToGroup( (DockableGroupPane) relativePane );
				return;
			}
			else
			{
				if ( relativePane is DockAreaPane || this is DockAreaPane )
					throw new NotSupportedException( SR.GetString("LE_V2_Exception_63") );
			}

			DockableGroupPane parent		= relativePane.Parent;
			if ( parent == null )
				throw new NotSupportedException( SR.GetString("LE_V2_Exception_64"));
			
			switch( relationship )
			{
				case PanePosition.First:
				{
					RepositionToGroup( parent, 0 );
					return;
				}
				case PanePosition.Last:
				{
					RepositionToGroup( parent );
					return;
				}
				case PanePosition.Next:
				case PanePosition.Previous:
				{
					// Next inserts one position after relativePane; Previous inserts at
					// relativePane's index, which pushes it down by one.
					int index			= parent.Panes.IndexOf( relativePane );
					if ( relationship == PanePosition.Next )
						index++;

					RepositionToGroup( parent, index );
					break;
				}
			}
		}
		#endregion Reposition

		#region InitializeFrom
		/// <summary>
		/// Initializes the current instance from another instance.
		/// </summary>
		/// <param name="source">The source from which to initialize this dock area.</param>
		/// <param name="categories">The categories of properties to copy.</param>
		protected internal virtual void InitializeFrom( DockablePaneBase source, 
			PropertyCategories categories )
		{
			if ( categories == PropertyCategories.None )
				return;

			if ( (categories & PropertyCategories.Settings) != 0 )
			{
				// Copy the settings sub object unless it is the default instance
				//
				if ( source.HasSettings && source.ShouldSerializeSettings( ) )
					this.Settings.InitializeFrom( source.Settings );
				else if ( this.ShouldSerializeSettings( ) )
					this.settings.Reset( );
			}

			// copy the general properties
			//
			if ( ( categories & PropertyCategories.General ) != 0 )
			{
				// Fields are copied directly, so no change notifications or size processing happen
				// during the copy.
				this.closed			= source.closed;
				this.maximized		= source.maximized;
				this.maximumSize	= source.maximumSize;
				this.minimized		= source.minimized;
				this.minimumSize	= source.minimumSize;
				this.size			= source.size;
				this.text			= source.text;
				this.textTab		= source.textTab;
				this.toolTipCaption	= source.toolTipCaption;
				this.toolTipTab		= source.toolTipTab;
				this.displaySize	= source.displaySize;
                
                // Don't copy across even if its a null.
                //
                if ( source.ShouldSerializeTag() )
                    this.tagValue = source.Tag;
			}
		}

		#endregion InitializeFrom

		#endregion Methods
		
		#region Internal Properties/Methods
		#region InternalId
		/// <summary>
		/// Returns the unique identifier of this pane.
		/// </summary>
		protected internal Guid InternalId
		{
			get { return this.internalId; }
		}

		internal string InternalIdString
		{
			get
			{
				// The string form is cached because the id cannot change after construction.
				if ( this.internalIdString == null )
					this.internalIdString	= this.internalId.ToString( );

				return this.internalIdString;
			}
		}
		#endregion InternalId

		#region ParentIndex
		internal int ParentDockedIndex
		{
			get { return this.dockedParentIndex; }
		}

		internal int ParentFloatingIndex
		{
			get { return this.floatingParentIndex; }
		}
		#endregion
	
		#region ParentId
		internal Guid ParentDockedId
		{
			// A live parent reference takes priority. The serialized id is used only until the
			// parent is resolved.
			get { return this.parentDocked == null ? this.serializedDockedParentId : this.parentDocked.InternalId; }
		}

		internal Guid ParentFloatingId
		{
			get { return this.parentFloating == null ? this.serializedFloatingParentId : this.parentFloating.InternalId; }
		}

		// called by derived classes which support FC
		internal void SetParentFloating( DockableGroupPane pane )
		{
			// The live reference and the serialized id are updated together so ParentFloatingId
			// stays consistent either way.
			this.parentFloating = pane;
			if ( pane == null )
				this.serializedFloatingParentId = Guid.Empty;
			else
				this.serializedFloatingParentId = pane.InternalId;
		}
		
		internal void SetParentDocked( DockableGroupPane pane )
		{
			this.parentDocked	= pane;
			if ( pane == null )
				this.serializedDockedParentId = Guid.Empty;
			else
				this.serializedDockedParentId = pane.InternalId;
		}

		#endregion ParentId
		
		#region HasParent
		// Whether a pane has a container parent.
		// Can be used for containers to determine whether they are child panes or not
		//
		internal bool HasParent
		{
			get{ return this.Parent != null; }
		}
		#endregion HasParent

		#region IsUnpinned
		/// <summary>
		/// Returns whether this pane is displayed as an unpinned tab.
		/// </summary>
		protected internal virtual bool IsUnpinned
		{
			get
			{
				return false;
			}
		}
		#endregion IsUnpinned
		
		#region PaneStyle
		/// <summary>
		/// Returns a value indicating what type of pane this pane is to its parent, i.e. a horizontal split,
		/// a tab group, etc.
		/// </summary>
		internal ChildPaneStyle PaneStyle
		{
			get
			{
				// If this is an unpinned tab, then always treat it as a split irrespective of its parent.
				//
				if ( this.IsUnpinned )
					return ChildPaneStyle.VerticalSplit;

				if ( this.IsVisibleInMdiChild )
					return ChildPaneStyle.VerticalSplit;

				// If this pane has no parent, treat it as a horizontal split.
				//
				if ( this.Parent == null )
					return ChildPaneStyle.HorizontalSplit;

				// Return its parent's child style
				//
				return this.Parent.ChildPaneStyle;
			}
		}
		#endregion PaneStyle

		#region CaptionLocation
		internal Location CaptionLocation
		{
			get
			{
				GroupSettingsResolved gsr	= this.ParentGroupSettingsResolved;
				// Without parent group settings, no caption position can be resolved.
				if ( gsr == null )
					return Location.Default;

				if ( this.Parent == null )
					return gsr.CaptionLocation;

				if ( this.IsUnpinned )
					return Location.Top;

				switch ( this.PaneStyle )
				{
					case ChildPaneStyle.VerticalSplit:
						// A minimized pane puts its caption on the edge it collapses against: the
						// left for vertical splits and the top for horizontal ones.
						if ( this.MinimizedResolved )
							return Location.Left;
						break;
					case ChildPaneStyle.HorizontalSplit:
						if ( this.MinimizedResolved )
							return Location.Top;
						break;
				}

				return gsr.CaptionLocation;
			}
		}
		#endregion CaptionLocation

		#region ParentGroupSettingsResolved
		/// <summary>
		/// Returns the resolved group settings associated with the parent instance of <see cref="DockableGroupPane"/>
		/// that is hosting this instance in its <see cref="DockableGroupPane.Panes"/> collection.
		/// </summary>
		protected internal virtual GroupSettingsResolved ParentGroupSettingsResolved
		{
			get
			{
				return this.Parent != null ? this.Parent.GroupSettingsResolved : null;
			}
		}
		#endregion ParentGroupSettingsResolved

		#region Metrics
		/// <summary>
		/// Returns the metrics object for the pane.
		/// </summary>
		protected internal virtual PaneMetrics Metrics
		{
			get
			{
				if ( metrics == null )
					metrics	= new PaneMetrics( this );
				return metrics;
			}
		}
		#endregion Metrics

		#region HasVerticalCaption
		internal bool HasVerticalCaption
		{
			get
			{
				// A hidden caption is never treated as vertical, whatever its location.
				if ( this.SettingsResolved.ShowCaption == DefaultableBoolean.False )
					return false;

				Location captionLocation	= this.CaptionLocation;
				return	captionLocation == Location.Left ||
						captionLocation == Location.Right;
			}
		}
		#endregion HasVerticalCaption

		#region HasVerticalSlidingGroupButton
		internal bool HasVerticalSlidingGroupButton
		{
			get
			{
				if ( this.PaneStyle != ChildPaneStyle.SlidingGroup )
					return false;

				GroupSettingsResolved gsr	= this.ParentGroupSettingsResolved;
				if ( gsr == null )
					return false;

				return gsr.SlidingGroupOrientation == DefaultableOrientation.Vertical;
			}
		}
		#endregion HasVerticalSlidingGroupButton

		#region Tab
		internal ITabItem Tab { get { return this; } }
		#endregion Tab

		#region IsAncestorClosed
		internal bool IsAncestorClosed
		{
			get
			{
				// Walks every ancestor, not only the direct parent, so a pane under any closed
				// group is hidden.
				for ( DockableGroupPane parent = this.Parent; parent != null; parent = parent.Parent )
				{
					if ( parent.Closed )
						return true;
				}
				return false;
			}
		}
		#endregion IsAncestorClosed

		#region IsBeingRepositioned
		internal bool IsBeingRepositioned
		{
			get { return this.isBeingRepositioned; }
			set { this.isBeingRepositioned = value; }
		}
		#endregion IsBeingRepositioned

		#region DockedSize
		internal Size DockedSize
		{
			get
			{
				return this.dockedSize;
			}
		}
		#endregion DockedSize

		#region FloatingSize
		internal Size FloatingSize
		{
			get
			{
				return this.floatingSize;
			}
		}
		#endregion FloatingSize

		#region IsVisibleInUnpinnedTabArea
		internal bool IsVisibleInUnpinnedTabArea
		{
			get
			{
				if ( this.IsUnpinned == false )
					return false;

				// if the visibility is controlled by a mdi child then
				// don't show it as an unpinned tab
				//
				if ( this.IsVisibleInMdiChild )
					return false;

				// An unpinned pane appears in the unpinned tab area only while Closed is not set; its
				// slide-out display is managed separately from Closed.
				return ! this.Closed;
			}
		}
		#endregion IsVisibleInUnpinnedTabArea
		
		#region IsVisibleInDockArea
		internal bool IsVisibleInDockArea
		{
			get
			{
				// if this pane is unpinned or has an unpinned ancestor
				// then return false.
				if ( this.IsUnpinned )
					return false;

				// A pane with a closed ancestor is hidden even when it is open itself.
				if ( this.Closed || this.IsAncestorClosed )
					return false;

				// if the visibility is controlled by a mdi child then
				// don't show it in the dock area
				//
				if ( this.IsVisibleInMdiChild )
					return false;

				return true;
			}
		}
		#endregion IsVisibleInDockArea

		#region IsVisibleInMdiChild
		internal bool IsVisibleInMdiChild
		{
			get
			{
				DockableControlPane cPane	= this as DockableControlPane;
				if ( cPane == null  )
					return false;

				if ( !cPane.IsMdiChild )
					return false;

				// For an MDI child pane, Closed means it is shown as an MDI child rather than in a
				// dock area.
				return this.Closed;
			}
		}
		#endregion IsVisibleInMdiChild
		
		#region IsInitialized
		/// <summary>
		/// Returns whether the pane has been initialized.
		/// </summary>
		[Browsable( false )]
		public bool IsInitialized
		{
			get
			{
				return this.initialized;
			}
		}
		#endregion IsInitialized

		#region Initialized
		internal void Initialized()
		{
			this.initialized = true;
		}
		#endregion Initialized

		#region Reset
		/// <summary>
		/// Resets contents of pane to the default state.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced  )]
		public virtual void Reset( ) 
		{ 
			this.ResetMaximumSize( );
			this.ResetMinimumSize( );
			this.ResetSettings( );
			this.ResetTag( );
			this.ResetKey( );
			this.ResetSize( );
			
			// These go through the property setters, so each reset raises its change notification
			// and, for Text, dirties the tab.
			this.Closed				= false;
			this.Maximized			= false;
			this.Minimized			= false;
			this.Text				= string.Empty;
			this.TextTab			= null;
			this.ToolTipCaption			= string.Empty;
			this.ToolTipTab			= null;
		}
		#endregion Reset

		#region ProcessButtonClick
		internal void ProcessButtonClick( PaneButton button )
		{
			switch ( button )
			{
				case PaneButton.Close:
				{
					// A tab or sliding group may be closed as a whole.
					DockablePaneBase paneToClose	= this;
					// When the group's close behavior is CloseTabGroup, the close button closes
					// the whole tab or sliding group.
					if ( this.IsInTabOrSlidingGroup &&
						this.ParentGroupSettingsResolved != null &&
						this.ParentGroupSettingsResolved.CloseButtonBehavior == CloseButtonBehavior.CloseTabGroup )
						paneToClose					= this.Parent;

					paneToClose.Close( true );
					break;
				}
				case PaneButton.Minimize:
					this.Minimized					= ! this.Minimized;
					break;
				case PaneButton.Maximize:
					// When both flags are set, the first Maximize click only clears Minimized,
					// which brings back the maximized look.
					if ( this.Minimized && this.Maximized )
						this.Minimized				= false;
					else
						this.Maximized				= ! this.Maximized;
					break;
				case PaneButton.Pin:
				{
					// A tab or sliding group may be pinned as a whole.
					DockablePaneBase paneToPin		= this;
					if ( this.IsInTabOrSlidingGroup &&
						this.ParentGroupSettingsResolved != null &&
						this.ParentGroupSettingsResolved.PinButtonBehavior == PinButtonBehavior.PinTabGroup )
						paneToPin					= this.Parent;

					// The pin button on an unpinned pane pins it. On a docked pane it unpins it.
					// Floating panes have no pin action, so they throw.
					if ( this.IsUnpinned )
					{
						paneToPin.Pin( );
						break;
					}

					switch ( this.DockedState )
					{
						case DockedState.Floating:
							throw new NotSupportedException( SR.GetString("LE_V2_Exception_16") );
						case DockedState.Docked:
							paneToPin.Unpin( );
							break;
					}
					break;
				}
			}
		}

		private bool IsInTabOrSlidingGroup
		{
			get
			{
				DockableGroupPane parent	= this.Parent;
				return parent != null &&
					( parent.ChildPaneStyle == ChildPaneStyle.TabGroup ||
					  parent.ChildPaneStyle == ChildPaneStyle.SlidingGroup );
			}
		}
		#endregion ProcessButtonClick

		#region InitControl
		/// <summary>
		/// Associates this pane with the specified <see cref="UltraDockManager"/>.
		/// </summary>
		/// <param name="manager">The owning manager.</param>
		protected internal virtual void InitControl( UltraDockManager manager )
		{
			// Calling this again with the same manager does nothing.
			if ( manager == this.manager )
				return;

			this.manager	= manager;

			// Settings that already exist are handed the new manager. Settings created later get
			// it in the Settings getter.
			if ( this.settings != null )
				this.settings.InitControl( this.manager );
		}
		#endregion InitControl

		#region CanParentTo
		internal bool CanParentTo( DockableGroupPane pane )
		{
			if ( pane == null )
				return false;

			return pane.CanParent( this );
		}
		#endregion CanParentTo

		#region DisplaysButtons
		internal bool DisplaysButtons
		{
			get
			{
				if ( this.IsUnpinned )
					return this.ShowButton( PaneButton.Close ) || this.ShowButton( PaneButton.Pin );

				switch ( this.DockedState )
				{
					case DockedState.Docked:
						return this.ShowButton( PaneButton.Close ) ||
							this.ShowButton( PaneButton.Maximize ) ||
							this.ShowButton( PaneButton.Minimize ) ||
							this.ShowButton( PaneButton.Pin );
					case DockedState.Floating:
						// A floating dock area only offers a close button.
						if ( this is DockAreaPane )
							return this.ShowButton( PaneButton.Close );

						return this.ShowButton( PaneButton.Close ) ||
							this.ShowButton( PaneButton.Maximize ) ||
							this.ShowButton( PaneButton.Minimize );
					default:
						return false;
				}
			}
		}
		#endregion DisplaysButtons

		#region ShowButton
		internal bool ShowButton( PaneButton button )
		{
			if ( this.Manager == null )
				return false;

			if ( this.PaneStyle == ChildPaneStyle.SlidingGroup )
				return false;

			// Unless the manager shows disabled buttons, a disabled button is hidden entirely.
			if ( ! this.Manager.ShowDisabledButtons && ! this.IsButtonEnabled( button ) )
				return false;

			switch ( button )
			{
				case PaneButton.Close:
					return this.Manager.ShowCloseButton;
				case PaneButton.Maximize:
					return this.Manager.ShowMaximizeButton && ! this.IsUnpinned;
				case PaneButton.Minimize:
					return this.Manager.ShowMinimizeButton && ! this.IsUnpinned;
				case PaneButton.Pin:
					return this.Manager.ShowPinButton && this.DockedState != DockedState.Floating;
				default:
					return false;
			}
		}
		#endregion ShowButton

		#region IsButtonEnabled
		internal bool IsButtonEnabled( PaneButton button )
		{
			if ( this.Manager == null )
				return false;

			switch ( button )
			{
				case PaneButton.Close:
					return this.SettingsResolved.AllowClose == DefaultableBoolean.True;

				case PaneButton.Pin:
					if ( this.DockedState == DockedState.Floating )
						return false;

					return this.SettingsResolved.AllowPin == DefaultableBoolean.True;

				case PaneButton.Maximize:
				{
					DockableGroupPane parent	= this.Parent;
					if ( parent == null )
						return false;

					if ( this.SettingsResolved.AllowMaximize == DefaultableBoolean.False )
						return false;

					// An already maximized pane keeps its button enabled so it can be restored.
					if ( this.Maximized )
						return true;

					if ( ! parent.CanMaximizePane( this ) )
						return false;

					// Maximizing only makes sense if another visible pane is not minimized.
					foreach ( DockablePaneBase pane in parent.Panes )
					{
						if ( pane != this && pane.IsVisibleInDockArea && ! pane.Minimized )
							return true;
					}
					return false;
				}

				case PaneButton.Minimize:
				{
					DockableGroupPane parent	= this.Parent;
					if ( parent == null )
						return false;

					// At least two visible panes are needed, or there is nothing for a minimized
					// pane to give space to.
					if ( parent.Panes.GetVisibleCount( ) < 2 )
						return false;

					if ( this.PaneStyle == ChildPaneStyle.TabGroup )
						return false;

					if ( this.SettingsResolved.AllowMinimize != DefaultableBoolean.True )
						return false;

					// A pane cannot be minimized while a sibling is maximized.
					foreach ( DockablePaneBase pane in parent.Panes )
					{
						if ( pane != this && pane.IsVisibleInDockArea && pane.Maximized )
							return false;
					}
					return true;
				}

				default:
					return false;
			}
		}
		#endregion IsButtonEnabled

		#region IsHotTracking
		internal bool IsHotTracking( HotTrackPaneArea area )
		{
			if ( this.manager == null )
				return false;

			return this.Manager.IsHotTracking( this, area );
		}
		#endregion IsHotTracking

		#region AutomaticallyGenerated
		/// <summary>
		/// Returns or sets a flag indicating whether this group was created through serialization or
		/// at design-time.
		/// </summary>
		internal bool AutomaticallyGenerated
		{
			get	
			{
				return this.automaticallyGenerated;
			}
			set
			{
				this.automaticallyGenerated	= value;
			}
		}
		#endregion AutomaticallyGenerated
		#region StoreCurrentIndexes
		internal void StoreCurrentIndexes( )
		{
			// The current index and size are recorded under the state the pane is in now, so a
			// later dock or float can restore them. The walk recurses into child panes.
			if ( this.DockAreaPane != null && this.DockedState == DockedState.Floating )
			{
				this.floatingParentIndex	= this.Index;
				this.floatingSize			= this.size;
			}
			else if ( this.Parent != null ) // IsHiddenInParent
			{
				this.dockedParentIndex		= this.Index;
				this.dockedSize				= this.size;
			}

			if ( this is DockableGroupPane )
			{
				foreach ( DockablePaneBase pane in ( this as DockableGroupPane ).Panes )
				{
					pane.StoreCurrentIndexes( );
				}
			}
		}
		#endregion StoreCurrentIndexes
		#region IsMnemonic
		internal bool IsMnemonic( char charCode )
		{
			if ( this.Closed )
				return false;
			
			if ( ! this.IsVisible && ! this.IsUnpinned )
				return false;

			// Unpinned and tab panes match on their tab text; sliding groups match on the pane
			// text.
			if ( this.IsUnpinned )
				return Control.IsMnemonic( charCode, this.TextTabResolved );

			if ( PaneStyle == ChildPaneStyle.TabGroup )
				return Control.IsMnemonic( charCode, this.TextTabResolved );

			if ( PaneStyle == ChildPaneStyle.SlidingGroup )
				return Control.IsMnemonic( charCode, this.Text );

			return false;
		}
		#endregion IsMnemonic
		#region ProcessMnemonic
		internal bool ProcessMnemonic( char charCode )
		{
			if ( ! IsMnemonic( charCode ) )
				return false;

			this.Activate( );
			return true;
		}
		#endregion ProcessMnemonic
		#region SuspendPaneLayout
		internal void SuspendPaneLayout( )
		{
			this.suspendPaneLayout	= true;
		}
		#endregion SuspendPaneLayout
		#region ResumePaneLayout
		internal void ResumePaneLayout( )
		{
			this.suspendPaneLayout	= false;
		}
		#endregion ResumePaneLayout

		#region DirtyContainingTabInfo
		internal void DirtyContainingTabInfo( PropertyIds property, PropChangeInfo propChange )
		{
			if ( this.Manager == null )
				return;
			
			// The change type is always worked out as a Settings change, whatever property
			// argument is passed.
			Utilities.TabManagerChangeType changeType	= Utilities.GetTabChangeType( PropertyIds.Settings, propChange );
			if ( changeType == Utilities.TabManagerChangeType.None )
				return;

			// Dirty the parent, all the parent's folder panes will be dirted, and if the parent
			// is a TabInfo, then it will be dirtied as well.
			//
			DockableGroupPane parent	= this.Parent;
			// Dirtying the parent also re-lays out sibling tabs, because tab widths depend on each
			// other.
			if ( parent != null )
				parent.DirtyTabInfo( changeType, false );

			// Location of a pane also affects the unpinned tabs, so dirty the unpinned tab areas also.
			if ( this.IsUnpinned )
			{
				TabManagerBase tabInfo	= this.Manager.GetOwningTabInfo( this );
				if ( tabInfo != null )
					tabInfo.DirtyTabInfo( changeType );
			}
		}
		#endregion DirtyContainingTabInfo
		#endregion Internal Properties/Methods

		#region OnSubObjectPropChanged
		/// <summary>
		/// Called when a property on this object or a subordinate object has been modified.
		/// </summary>
		/// <param name="propChange">An object providing information on the property which has changed, and the source of the property change notification.</param>
		protected override void OnSubObjectPropChanged( PropChangeInfo propChange )
		{
			// If a Sub Object notifies you of a property change, refire the event up the chain
			//
			if ( propChange.Source == this.Settings )
			{
				this.DirtyContainingTabInfo( PropertyIds.Settings, propChange );
				
				// Settings changes are forwarded upward as Settings changes and redrawn at once.
				this.NotifyPropChange( PropertyIds.Settings, propChange );
				this.InvalidateUIElement( );
			}

			base.OnSubObjectPropChanged( propChange );
		}
		#endregion OnSubObjectPropChanged

		#region PropertyChanged
		/// <summary>
		/// Called when a property on this object has been modified.
		/// </summary>
		/// <param name="propId">The identifier of the associated property.</param>
		protected virtual void PropertyChanged( PropertyIds propId )
		{
			// Notify the listeners that the underlying UltraDockManager's structure
			// has changed, this will in turn cause the dock areas to redraw themselves
			//
			this.NotifyPropChange( propId );
		}
		#endregion PropertyChanged
		#region DirtyUIElement
		/// <summary>
		/// Marks the associated element as dirty.
		/// </summary>
		protected internal virtual void DirtyUIElement( )
		{
			UIElement element	= this.Element;
			
			if ( element != null )
				element.DirtyChildElements( true );
		}
		#endregion DirtyUIElement
		#region InvalidateUIElement
		/// <summary>
		/// Invalidates the associated element.
		/// </summary>
		protected internal virtual void InvalidateUIElement( )
		{
			UIElement element	= this.Element;
			if ( element != null )
				element.Invalidate( );
		}
		#endregion InvalidateUIElement
		#region OnRemovedFromCollection
		/// <summary>
		/// Callback that notifies an object that it has been removed from a <see cref="KeyedSubObjectsCollectionBase"/>
		/// </summary>
		/// <param name="primaryCollection">The collection from which this object is being removed.</param>
		protected override void OnRemovedFromCollection( KeyedSubObjectsCollectionBase primaryCollection )
		{
			// Only membership in a panes collection affects the primary collection, and therefore
			// Parent; other collections are ignored.
			if ( primaryCollection is DockablePanesCollection )
				base.OnRemovedFromCollection( primaryCollection );
		}
		#endregion OnRemovedFromCollection
	
		#region OnAddedToCollection
		/// <summary>
		/// Callback that notifies an object that it has been added to a <see cref="KeyedSubObjectsCollectionBase"/>
		/// </summary>
		/// <param name="primaryCollection">The collection to which this object is being added.</param>
		protected override void OnAddedToCollection( KeyedSubObjectsCollectionBase primaryCollection )
		{
			if ( primaryCollection is DockablePanesCollection )
				base.OnAddedToCollection( primaryCollection );
		}
		#endregion OnAddedToCollection

		#region DeserializationCallback
		/// <summary>
		/// Invoked when this object has been deserialized and added
		/// to the parent's collection.  Initializes the object.
		/// </summary>
		/// <param name="parentPane">The parent group pane to which this pane was added.</param>
		protected internal virtual void DeserializationCallback( DockableGroupPane parentPane )
		{
			// The pane is attached to its parent's collection after deserialization, which is what
			// gives it a Parent.
			if ( parentPane != null )
				this.OnAddedToCollection( parentPane.Panes );
		}
		#endregion DeserializationCallback
		
		#region ICloneable Implementation
		object ICloneable.Clone( )
		{
			// Create an instance of the derived class
			//
			DockablePaneBase newOne		= this.CreateNewPane( );

			// set what property group to copy
			//
			PropertyCategories categories = PropertyCategories.General |
				PropertyCategories.Settings	| PropertyCategories.GroupSettings | 
				PropertyCategories.DefaultPaneSettings;

			// initialize the new one from this one
			//
			newOne.InitializeFrom( this, categories );

			return newOne;
		}
		#endregion ICloneable Implementation

		#region IsLayoutSuspended
		/// <summary>
		/// Returns whether the layout of this pane is currently suspended.
		/// </summary>
		protected bool IsLayoutSuspended
		{
			get
			{
				// Layout counts as suspended with no manager, while the manager is suspended,
				// while this pane is suspended, or while any ancestor is.
				if ( this.Manager == null )
					return true;

				if ( this.Manager.IsLayoutSuspended )
					return true;

				if ( this.suspendPaneLayout )
					return true;

				// otherwise the layout is suspended when the parent's layout is
				//
				return this.Parent != null && this.Parent.IsLayoutSuspended;
			}
		}
		#endregion IsLayoutSuspended
		#region DefaultPaneSize
		/// <summary>
		/// Returns the size to use if the <see cref="Size"/> property has not been set.
		/// </summary>
		protected virtual Size DefaultPaneSize { get { return DefaultResolvedSize; } }
		#endregion DefaultPaneSize
		#region Size

		#region Size Property
		/// <summary>
		/// Returns or sets the size, in pixels, of this pane.
		/// </summary>
		/// <remarks>
		/// <p class="body">This property provides the ability to initialize the size of the pane within its
		/// containing group.  If an element within a group has been displayed through the user interacting
		/// with the <see cref="UltraDockManager"/>, its <b>Size</b> will be adjusted every time the user
		/// changes the size of a splitter, causing the display to lay itself out based on the adjusted value.
		/// If a pane has been displayed at least once you may still change the size of the pane through code
		/// based on the constraints of the manager and its ancestors as well as the other constraining sizes
		/// <see cref="MinimumSize"/> and <see cref="MaximumSize"/>.
		/// </p>
		/// <p class="body">
		/// The <see cref="MinimumSize"/>, <see cref="MaximumSize"/>,
		/// <see cref="MinimumSizeResolved"/> and <see cref="MaximumSizeResolved"/> properties of a pane
		/// do not constrain the size indicated by the <b>Size</b> property.
		/// </p>
		/// </remarks>
		[Browsable( false )]
		public Size Size
		{
			get
			{
				Size s					= this.size;

				// Return the default size if Size is unset
				//
				if ( s.Width == DefaultSize.Width )
					s.Width				= this.DefaultPaneSize.Width;

				if ( s.Height == DefaultSize.Height )
					s.Height			= this.DefaultPaneSize.Height;

				return s;
			}
			set
			{ 
				// A size below -1 becomes zero.
				//
				if ( value.Width < -1 )
					value.Width			= 0;

				if ( value.Height < -1 )
					value.Height		= 0;
 
				this.ProcessPaneSize( true, value );

				this.PropertyChanged( PropertyIds.Size );
			}
		}

		/// <summary>
		/// Returns a value indicating whether the <b>Size</b> property should be persisted.
		/// </summary>
		/// <returns>True, if the <b>Size</b> should be persisted; otherwise, false.</returns>
		protected bool ShouldSerializeSize() 
		{ 
			// This compares the resolved Size, which already has defaults substituted, against
			// DefaultSize.
			return this.Size != DockablePaneBase.DefaultSize;
		}
		/// <summary>
		/// Resets the <see cref="Size"/> property to its default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced  )]
		public void ResetSize( ) 
		{ 
			this.Size = DefaultSize;
		}
		#endregion Size Property

		#region EnforceMinMax
		/// <summary>
		/// Returns a size based on the contraints imposed upon it.
		/// </summary>
		/// <param name="requestedSize">The size of the pane to which to enforce the constraints.</param>
		/// <returns>The resulting size of the pane after imposing all constraints on it.</returns>
		protected virtual Size EnforceMinMax( Size requestedSize )
		{
			bool allowWidthConstraint	= true;
			bool allowHeightConstraint	= true;

			// Only the axis a split divides is constrained: width in a vertical split, height in a
			// horizontal one. Tab and sliding group children are left unchanged.
			switch ( PaneStyle )
			{
				case ChildPaneStyle.VerticalSplit:
					allowHeightConstraint = false;
					break;
				case ChildPaneStyle.HorizontalSplit:
					allowWidthConstraint = false;
					break;
				default:
					return requestedSize;
			}
			return EnforceMinMax( requestedSize, allowWidthConstraint, allowHeightConstraint );
		}
		#endregion EnforceMinMax
		#region EnforceMinMax with additional arguments
		/// <summary>
		/// Returns a size based on the contraints imposed upon it.
		/// </summary>
		/// <param name="requestedSize">The size of the pane to which to enforce the constraints.</param>
		/// <param name="width">True, if this pane can have its width constrained; otherwise false.</param>
		/// <param name="height">True, if this pane can have its height constrained; otherwise false.</param>
		/// <returns>The resulting size of the pane after imposing all constraints on it.</returns>
		protected Size EnforceMinMax( Size requestedSize, bool width, bool height )
		{
			Size result				= requestedSize;
			Size minSize			= this.MinimumSize;
			Size maxSize			= this.MaximumSize;

			if ( width && minSize.Width >= 0 && result.Width < minSize.Width )
				result.Width		= minSize.Width;

			// A maximum applies only when it is larger than the minimum. Example: min width 50 and
			// max width 40 means the max is ignored, so a request of 100 stays 100.
			if ( width && maxSize.Width >= 0 && maxSize.Width > minSize.Width && result.Width > maxSize.Width )
				result.Width		= maxSize.Width;
			
			if ( height && minSize.Height >= 0 && result.Height < minSize.Height )
				result.Height		= minSize.Height;

			if ( height && maxSize.Height >= 0 && maxSize.Height > minSize.Height && result.Height > maxSize.Height )
				result.Height		= maxSize.Height;

			return result;
		}
		#endregion EnforceMinMax with additional arguments

		#region ContentsMargins

		/// <summary>
		/// Returns the space required around the displayed content of this pane represented as a <see cref="Margins"/> object.
		/// </summary>
		protected internal virtual Margins ContentsMargins
		{
			get
			{
				Margins contents	= new Margins();
				PaneSettingsResolved settingsResolved	= this.SettingsResolved;
				if ( settingsResolved.ShowCaption == DefaultableBoolean.True )
				{
					if ( this.PaneStyle == ChildPaneStyle.SlidingGroup )
					{
						Size slidingGroupSize	= this.Metrics.SlidingGroupSize;
						if ( this.HasVerticalSlidingGroupButton )
							contents.Left		+= slidingGroupSize.Width;
						else
							contents.Top		+= slidingGroupSize.Height;
					}
					else
					{
						Size captionSize		= this.Metrics.CaptionSize;
						// The caption adds margin only on the side where it sits.
						switch ( this.CaptionLocation )
						{
							case Location.Left:
								contents.Left	+= captionSize.Width;
								break;
							case Location.Right:
								contents.Right	+= captionSize.Width;
								break;
							case Location.Top:
								contents.Top	+= captionSize.Height;
								break;
							case Location.Bottom:
								contents.Bottom += captionSize.Height;
								break;
						}
					}
				}

                const Border3DSide BorderEdges = Border3DSide.All;

				UIElementBorderWidths borderWidths = DrawUtility.CalculateBorderWidths( settingsResolved.BorderStylePane );
			    // Border widths come before padding, so padding sits inside the border.
			    contents.Inflate( borderWidths, BorderEdges );

				contents.Left		+= settingsResolved.PaddingLeft;
				contents.Right		+= settingsResolved.PaddingRight;
				contents.Top		+= settingsResolved.PaddingTop;
				contents.Bottom		+= settingsResolved.PaddingBottom;

				return contents;
			}
		}

		#endregion ContentsMargins

		#region ContentsAreaSize
		internal Size ContentsAreaSize
		{
			get
			{
				return this.contentsAreaSize;
			}
		}
		#endregion ContentsAreaSize

		#region DisplaySize
		/// <summary>
		/// Gets the actual display size, used when the parent is a horizontal or vertical split
		/// pane styles.
		/// </summary>
		protected internal Size DisplaySize
		{
			get
			{
				return this.displaySize;
			}
		}
		#endregion DisplaySize

		/// <summary>
		/// Reprocesses the current size and display size of the pane without enforcing the min/max constraints.
		/// </summary>
		protected void SyncPaneSize()
		{
			this.InternalProcessPaneSize( false, this.Size, this.DisplaySize );
		}

		#region ProcessPaneSize
		/// <summary>
		/// Called to set the size of a pane.  Semantically equivalent to calling <see cref="InternalProcessPaneSize"/>.
		/// </summary>
		/// <param name="enforceMinMax">True if the new size is to be restricted by min/max constraints</param>
		/// <param name="newSize">New size for the pane</param>
		protected internal void ProcessPaneSize( bool enforceMinMax, Size newSize )
		{
			// All three sizes take the requested value first, so they are correct even when layout
			// is suspended and the early return below is taken.
			this.size					= newSize;
			this.displaySize			= newSize;
			this.contentsAreaSize		= newSize;

			if ( this.IsLayoutSuspended )
				return;
			
			// If we have a parent control pane, it will be out-of-sync
			// with us so we need to resync it here.
			//
			if ( this.Parent != null )
				this.Parent.InternalProcessPaneSize( enforceMinMax, this.Parent.Size, this.Parent.DisplaySize );
			else
				this.InternalProcessPaneSize( enforceMinMax, newSize, newSize );
		}
		#endregion ProcessPaneSize

		#region InternalProcessPaneSize
		/// <summary>
		/// Updates the size, display size and contents area size of the pane.
		/// When overriding this method, call the base class implementation.
		/// </summary>
		/// <param name="enforceMinMax">True if the new size is to be restricted by min/max constraints</param>
		/// <param name="newSize">Size that the pane would like to have based on splitter positions.</param>
		/// <param name="displaySize">Actual size which the MDI window should appear</param>
		protected internal virtual void InternalProcessPaneSize( bool enforceMinMax, Size newSize, Size displaySize )
		{
			this.displaySize			= displaySize;
			this.contentsAreaSize		= displaySize;

			if ( this.IsLayoutSuspended )
			{
				// When the UltraDockManager object is starting up, we don't want to alter the sizes of these
				// objects based on geometric calculations that might be incorrect during startup, however
				// we still want to remember the "pre-resized" position, so we store it in the same property
				// as if it were resized (since it is).  Later, when the various component objects are finished
				// intializing (via UltraDockManager.InitializeLayout, we will try to resize everything again with
				// accurate values for those other component objects.
				//
				this.size				= newSize;
				// While layout is suspended, the requested size is kept without constraints or
				// margins so it can be applied once layout resumes.
				return;
			}

			if ( enforceMinMax == true )
				this.displaySize = this.size	= this.EnforceMinMax(newSize);
			else 
				this.size					= newSize;

			Margins margins				= this.ContentsMargins;
			
			// The content area is the display size minus the caption, border and padding. Example:
			// 200x150 with a 20-pixel top caption and 1-pixel borders gives 198x128.
			contentsAreaSize.Width		-= margins.Left + margins.Right;
			contentsAreaSize.Height		-= margins.Bottom + margins.Top;

			// Let derived panes adjust their children.
			this.AdjustChildPaneSize();
		}
		#endregion InternalProcessPaneSize

		#region AdjustChildPaneSize
		/// <summary>
		/// This method is empty, but it is the virtual method of ensuring the size of this pane is
		/// appropriate based on some internal criteria.
		/// 
		/// <p class="body">When derived, this would be used to inject some criteria to the general framework
		/// during sizing, and ensure that the size constraints are followed, such as maximum and minimum sizes.
		/// </p>
		/// </summary>
		protected virtual void AdjustChildPaneSize( )
		{
		}
		#endregion AdjustChildPaneSize

		#region InitializeSize
		/// <summary>
		/// Optimized method for resetting only the Size, while ignoring first chance events and bounds checking.
		/// </summary>
		/// <param name="size">Initial size of the pane</param>
		internal void InitializeSize( Size size )
		{
			// Only the stored size is set; no constraints, layout or notifications.
			this.size					= size;
		}
		#endregion InitializeSize
		#endregion Size

		#region ISerializable Members

		void ISerializable.GetObjectData( SerializationInfo info, StreamingContext context )
		{
			this.GetObjectData( info, context );
		}

		#endregion

		#region ITabItem Implementation
		#region AllowMoving
		bool ITabItem.AllowMoving
		{
			get
			{
				// Tabs cannot be dragged to a new order through the tab control.
				return false;
			}
		}
		#endregion AllowMoving
		#region Enabled
		bool ITabItem.Enabled
		{
			get
			{
				// Panes are always enabled.
				//
				return true;
			}
		}
		#endregion Enabled
		#region FixedWidth
		int ITabItem.FixedWidth
		{
			get
			{
				return this.SettingsResolved.TabWidth;
			}
		}
		#endregion FixedWidth
		
		#region HotTrack
		bool ITabItem.HotTrack 
		{ 
			get
			{
				// Always return true to support hot tracking upon mouse movement.
				//
				return true;
			}
		}
		#endregion HotTrack
		#region ImageSize
		Size ITabItem.ImageSize
		{
			get
			{
				// Resolve the image size
				//
				if ( this.SettingsResolved.HasTabImage )
				{
					// Get the size from the manager.
					if ( this.Manager != null )
						return this.Manager.ImageSizeTabResolved;

					// With no manager, a 16x16 image size is assumed.
					return new System.Drawing.Size(16, 16);
				}

				// Otherwise, return the default value
				return Size.Empty;
			}
		}
		#endregion ImageSize
		#region Index
		int ITabItem.Index
		{
			get
			{
				// Index is the index of this Pane within the tabs of its owning tab manager.
				// If there is no owning tab manager, then the Index is 0.
				//
				if ( this.Manager != null )
				{
					TabManagerBase tabInfo	= this.Manager.GetOwningTabInfo( this );
					if ( tabInfo != null )
						return tabInfo.Tabs.IndexOf( this );
				}
				// A pane with no owning tab manager reports index 0, not -1.
				return 0;
			}
		}
		#endregion Index
		#region Tag
		internal void ResetTabItemTag()
		{
			this.tabItemTagValue = null;
		}

		object ITabItem.Tag
		{
			get
			{
				return this.tabItemTagValue;
			}
			set
			{
				// Just associate the value with the tab item if desired by the user.
				//
				this.tabItemTagValue	= value;
			}
		}
		#endregion Tag
		#region Text
		string ITabItem.Text
		{
			get
			{
				// Return the resolved tab text.
				return this.TextTabResolved;
			}
		}
		#endregion Text
		#region ToolTipText
		string ITabItem.ToolTipText 
		{ 
			get
			{
				// Return the ToolTipTab value if set; otherwise, ToolTipCaption.
				return this.ToolTipTab != null ? this.ToolTipTab : this.ToolTipCaption;
			}
		}
		#endregion ToolTipText
		#region Visible
		bool ITabItem.Visible 
		{ 
			get
			{
				// Pin status
				if ( this.IsUnpinned )
					return this is DockableControlPane && this.Closed == false && ((DockableControlPane)this).Control != null;

				// Otherwise, just return whether this Pane is visible or not.
				return this.IsVisible;
			}
		}
		#endregion Visible
		#region ResolveAppearance
		void ITabItem.ResolveAppearance( UltraWinTabs.TabState state, ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			// Pass this request to the resolved settings class.
			this.SettingsResolved.ResolveTabAppearance( ref appearance, ref requestedProps, state, true );
		}
		#endregion ResolveAppearance
		#endregion ITabItem Implementation

		#region IDeserializationCallback Implementation

		void IDeserializationCallback.OnDeserialization( object sender )
		{
			this.OnDeserializationCallback();
		}

		#endregion

		#region OnDeserializationCallback
		/// <summary>
		/// Invoked when this object has been deserialized.
		/// </summary>
		protected virtual void OnDeserializationCallback()
		{
			// Settings need this catch since they are deserialized before being
			// added to their collection.
			if ( this.settings != null )
				this.settings.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.SubObjectPropChangeHandler );


			// The display size starts equal to the restored size until the first layout pass.
			this.displaySize = this.size;
		}
		#endregion OnDeserializationCallback
	}
}
