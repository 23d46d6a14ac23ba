using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using System.Security.Permissions;
using System.Runtime.Serialization;

using Infragistics.Win;
using Infragistics.Shared;
using Infragistics.Shared.Serialization;

using Infragistics.Win.UltraWinTabs;

namespace Infragistics.Win.UltraWinDock
{

	/// <summary>
	/// Represents a group of DockPanes.
	/// </summary>
	/// <remarks>
	/// <p class="body">A <b>DockableGroupPane</b> is contained within an <see cref="UltraWinDock.DockableWindow"/> 
	/// object, and holds a <see cref="UltraWinDock.DockableGroupPane.Panes"/> collection.  Panes can 
	/// contain a <c>DockableGroupPane</c>, which allows for customizable dock layouts and display.</p>
	/// <p class="body">The DockableGroupPane can be displayed with vertical or horizontal split bars, 
	/// or as a tabbed group.  The child panes' groups are shown according to the <see 
	/// cref="UltraWinDock.DockableGroupPane.ChildPaneStyle"/> and containing <see 
	/// cref="UltraWinDock.GroupSettings"/> object.</p>
	/// </remarks>
	[Serializable()]
	public partial class DockableGroupPane : DockablePaneBase, ISerializable, IDeserializationCallback
	{
		#region Constants
		internal const ChildPaneStyle ChildPaneStyleDefault = ChildPaneStyle.HorizontalSplit;
		private const int SelectedTabIndexDefault = 0;		
		#endregion  // Constants		

		#region Member Variables

		private DockablePanesCollection	panes				  = null;
		private PaneSettings			defaultPaneSettings   = null;
		private GroupSettings			groupSettings		  = null;
		private GroupSettingsResolved   groupSettingsResolved = null;
		
		private ChildPaneStyle			childPaneStyle		= ChildPaneStyle.HorizontalSplit;
		private int						selectedTabIndex	= SelectedTabIndexDefault;

		private GroupTabManager			tabInfo				= null; 
		private	TabPaneComparer			tabComparer		    = null;

		#endregion  // Member Variables

		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="DockableGroupPane"/> class.
		/// </summary>
		/// <param name="internalId"></param>
		/// <param name="floatingParentId"></param>
		/// <param name="floatingIndex"></param>
		/// <param name="dockedParentId"></param>
		/// <param name="dockedIndex"></param>
		public DockableGroupPane( Guid internalId,
			Guid floatingParentId, int floatingIndex, 
			Guid dockedParentId, int dockedIndex )
			: base( internalId, floatingParentId, floatingIndex, dockedParentId, dockedIndex ) {}
		
		/// <summary>
		/// Initializes a new instance of the <see cref="DockableGroupPane"/> class.
		/// </summary>
		public DockableGroupPane() {}

		/// <summary>
		/// Initializes a new instance of the <see cref="DockableGroupPane"/> class.
		/// </summary>
		/// <param name="key">A String value that uniquely identifies the <see cref="UltraWinDock.DockablePaneBase"/> in the 
		/// <see cref="UltraWinDock.UltraDockManager"/>'s <see cref="UltraWinDock.UltraDockManager.DockableWindows"/> collection
		/// or the <see cref="UltraWinDock.DockableWindow"/>'s <see cref="UltraWinDock.DockableWindow.Panes"/> collection.</param>
		public DockableGroupPane( string key )
			: base( key ) {}

		/// <summary>
		///  Initializes a new instance of the <see cref="DockableGroupPane"/> class.
		/// </summary>
		/// <param name="key">A String value that uniquely identifies the <see cref="UltraWinDock.DockablePaneBase"/> within the 
		/// <see cref="DockableWindow"/>'s <see cref="DockablePanesCollection"/></param>
		/// <param name="text">Text that can be associated with the <see cref="UltraWinDock.DockablePaneBase"/>.  
		/// The <see cref="DockablePaneBase.Text"/> property can return a value that is different from this.</param>
		public DockableGroupPane( string key, string text )
			: base( key, text ) {}

		/// <summary>
		/// Initializes a new instance of the <see cref="DockableGroupPane"/> class.
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		protected DockableGroupPane( SerializationInfo info, StreamingContext context )
			:
			base( info, context )
		{
			// Entries are matched by name and unknown names are ignored. The event handlers are
			// not attached here; OnDeserializationCallback attaches them after the graph is
			// complete.
			foreach( SerializationEntry entry in info )
			{
				switch( entry.Name )
				{
					case "Panes":
						panes = (DockablePanesCollection)Utils.DeserializeProperty( entry, typeof( DockablePanesCollection ), panes );
						break;

					case "DefaultPaneSettings":
						defaultPaneSettings = (PaneSettings)Utils.DeserializeProperty( entry, typeof( PaneSettings ), defaultPaneSettings );
						break;

					case "GroupSettings":
						groupSettings = (GroupSettings)Utils.DeserializeProperty( entry, typeof( GroupSettings ), groupSettings );
						break;

					case "ChildPaneStyle":
						childPaneStyle = (ChildPaneStyle)Utils.DeserializeProperty( entry, typeof( ChildPaneStyle ), childPaneStyle );
						break;

					case "SelectedTabIndex":
						selectedTabIndex = (int)Utils.DeserializeProperty( entry, typeof( Int32 ), selectedTabIndex );
						break;
				}
			}
		}
		#endregion  // Constructors

		#region Properties

		#region Public

		#region FirstVisiblePane
		/// <summary>
		/// Retrieves the visible pane that appears first out of the
		/// panes that are parented by this group.
		/// </summary>
		[Browsable( false )]
		public DockablePaneBase FirstVisiblePane
		{
			get
			{
				foreach ( DockablePaneBase pane in this.Panes )
				{
					if ( pane.IsVisible )
						return pane;
				}

				return null;
			}
		}
		#endregion // FirstVisiblePane

		#region LastVisiblePane
		/// <summary>
		/// Retrieves the last visible pane out of the
		/// panes that are parented by this group.
		/// </summary>
		[Browsable( false )]
		public DockablePaneBase LastVisiblePane
		{
			get
			{
				for ( int i = this.Panes.Count - 1; i >= 0; i-- )
				{
					DockablePaneBase pane = this.Panes[ i ];

					if ( pane.IsVisible )
						return pane;
				}

				return null;
			}
		}
		#endregion // LastVisiblePane

		#region Panes

		/// <summary>
		/// Returns a collection of the <b>DockablePane</b> objects composed in this <b>DockableGroupPane</b>.
		/// </summary>
		[LocalizedDescription("LD_DockableGroupPane_P_Panes")]
		[LocalizedCategory("LC_Collection")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public DockablePanesCollection Panes
		{
			get 
			{
				// The collection is created on first access and hooked to change notifications
				// right away, so ShouldSerializePanes and HasChildPanes stay false until it is
				// used.
				if ( this.panes == null )
				{
					this.panes = new DockablePanesCollection( this );

					if ( this.Manager != null )
						this.panes.InitControl( this.Manager, this );

					this.panes.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.panes;
			}
		}

		/// <summary>
		/// Returns true if there are child panes
		/// </summary>
		/// <returns></returns>
		public bool HasChildPanes()
		{
			return this.panes != null && this.panes.Count > 0;
		}

		/// <summary>
		/// Returns true if child panes should be serialized
		/// </summary>
		/// <returns></returns>
		protected bool ShouldSerializePanes()
		{
			return this.panes != null && this.panes.Count > 0;
		}

		/// <summary>
		/// Clears the collection of Panes.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Never ) ]
		public void ResetPanes()
		{
			if ( this.panes != null )
				this.panes.Clear();
		} 
		#endregion // Panes

		#region DefaultPaneSettings

		/// <summary>
		/// Returns or sets the defaults from which to create new <see cref="UltraWinDock.DockableControlPane"/> objects in this docked area.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]		
		[LocalizedDescription("LD_DockableGroupPane_P_DefaultPaneSettings")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public PaneSettings DefaultPaneSettings
		{
			get
			{
				if ( null == this.defaultPaneSettings )
				{
					this.defaultPaneSettings = new PaneSettings();
				
					if ( null != this.Manager )
						this.defaultPaneSettings.InitControl( this.Manager );

					this.defaultPaneSettings.SubObjectPropChanged += new PropChangeEventHandler( this.SubObjectPropChangeHandler );
				}
				return this.defaultPaneSettings;
			}
		}
		
		/// <summary>
		/// Returns true if the setting has been allocated
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool HasDefaultPaneSettings
		{
			get		{ return ( null != this.defaultPaneSettings );	}
		}

		/// <summary>
		/// Called to determine whether to persist the specified property
		/// </summary>
		/// <returns></returns>
		protected bool ShouldSerializeDefaultPaneSettings()
		{			
			return ( this.HasDefaultPaneSettings && this.defaultPaneSettings.ShouldSerialize() );
		}

		/// <summary>
		/// Resets <see cref="DefaultPaneSettings"/>
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetDefaultPaneSettings()
		{
			if ( HasDefaultPaneSettings )
				this.defaultPaneSettings.Reset();
		} 
		#endregion // DefaultPaneSettings

		#region GroupSettings

		/// <summary>
		/// Returns <b>GroupSettings</b> object that determine how the <b>UltraDockManager</b> will show child panes.
		/// </summary>
		[LocalizedDescription("LD_DockableGroupPane_P_GroupSettings")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		[LocalizedCategory("LC_Appearance")]
		public GroupSettings GroupSettings
		{
			get
			{
				if ( null == this.groupSettings )
				{
					this.groupSettings = new GroupSettings();
				
					if ( null != this.Manager )
						this.groupSettings.InitControl( this.Manager );

					this.groupSettings.SubObjectPropChanged += new PropChangeEventHandler( this.SubObjectPropChangeHandler );
				}
				return this.groupSettings;
			}
		}
		
		/// <summary>
		/// Returns true if the setting has been allocated
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[EditorBrowsable( EditorBrowsableState.Never )]
		public bool HasGroupSettings
		{
			get		{ return ( null != this.groupSettings );	}
		}

		/// <summary>
		/// Called to determine whether to persist the specified property
		/// </summary>
		/// <returns></returns>
		protected bool ShouldSerializeGroupSettings()
		{			
			return ( this.HasGroupSettings && this.groupSettings.ShouldSerialize() );
		}

		/// <summary>
		/// Resets <see cref="GroupSettings"/>
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public void ResetGroupSettings()
		{
			if ( HasGroupSettings )
				this.groupSettings.Reset();
		} 
		#endregion // GroupSettings

		#region GroupSettingsResolved
		
		/// <summary>
		/// Returns resolved <see cref="GroupSettingsResolved"/>.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public GroupSettingsResolved GroupSettingsResolved
		{
			get
			{
				if ( null == this.groupSettingsResolved )
					this.groupSettingsResolved = new GroupSettingsResolved( this );

				return this.groupSettingsResolved;
			}
		}
		#endregion // GroupSettingsResolved	

		#region ChildPaneStyle
		
		/// <summary>
		/// Returns/sets a value that determines how Panes of this <see cref="UltraWinDock.DockableGroupPane"/> are displayed.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]		
		[DefaultValue(ChildPaneStyle.HorizontalSplit)]
		[LocalizedDescription("LD_DockableGroupPane_P_ChildPaneStyle")]
		public ChildPaneStyle ChildPaneStyle
		{
			get { return this.childPaneStyle;}

			set 
			{
				if ( this.childPaneStyle == value )
					return;

				if (!System.Enum.IsDefined(typeof(ChildPaneStyle), value))
				{
					throw new System.ComponentModel.InvalidEnumArgumentException("value", (int)value, typeof(ChildPaneStyle));
				}
				
				this.childPaneStyle	= value;

				// setting the child pane style affects how we calculate the minmum and maximum size
				this.SyncPaneSize( );

				this.PropertyChanged( PropertyIds.ChildPaneStyle );
			}
		}
		#endregion // ChildPaneStyle	

		#region IsVisible

		/// <summary>
		/// Returns true if the <see cref="UltraWinDock.DockablePaneBase"/> is visible in the <see cref="DockableWindow"/>.
		/// </summary>
		/// <remarks>
		/// <P>The value of the IsVisible property is determined by the values of the each child <see cref="DockablePaneBase"/>.IsVisible properties
		/// and whether this object has the <see cref="DockablePaneBase.Closed"/> property set to false.  This group object is visible 
		/// only when at least one of it's children is <see cref="DockablePaneBase.IsVisible"/>.</P>
		/// </remarks>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public override bool IsVisible
		{
			get
			{
				// A closed group, or one with no Manager, is never visible, whatever its children
				// report. Otherwise it is visible only while at least one child is.
				if ( this.Closed )
				{
					return false;
				}
				else if ( null == this.Manager )
				{
					return false;
				}
				else
				{
					foreach ( DockablePaneBase pane in this.Panes )
					{
						if ( pane.IsVisible )
							return true;
					}

					return false;
				}
			}
		}
		#endregion // IsVisible
		
		#region IsActive
		
		/// <summary>
		/// Returns true if the <b>DockablePaneBase</b> is active and will receive input events.
		/// </summary>
		[Browsable( false )]
		public override bool IsActive 
		{
			get 
			{
				if ( this.panes == null )
					return false;

				foreach ( DockablePaneBase pane in this.Panes )
				{
					// An unpinned control pane that is an MDI child does not make its group count
					// as active, even when the pane itself reports active.
					if ( pane.IsActive && !( pane is DockableControlPane && ( ( (DockableControlPane)pane ).Pinned == false && ( (DockableControlPane)pane ).IsMdiChild == true ) ) )
						return true;
				}

				return false;
			}
		}
		#endregion // IsActive

		#region ActualMinimumSize
		
		/// <summary>
		/// Returns the resolved minimum size
		/// </summary>
		protected internal override Size ActualMinimumSize
		{
			get
			{
				int visiblePanes = this.Panes.GetVisibleCount( );
				Size minSize = base.ActualMinimumSize;

				// if there are no visible panes, use the base minimum size
				//
				if ( visiblePanes == 0 )
					return minSize;

				Size siblingSize = Size.Empty;
				// The minimum is combined per style. In a HorizontalSplit the panes are stacked,
				// so heights add and the widest pane sets the width. In a VerticalSplit widths add
				// and the tallest sets the height. In tab and sliding groups only one pane shows
				// at a time, so the largest of each dimension is used.
				ChildPaneStyle childPaneStyle = this.ChildPaneStyle;

				foreach ( DockablePaneBase pane in this.Panes )
				{
					if ( pane.IsVisible == false )
						continue;

					Size childSize = pane.ActualMinimumSize;

					// An empty child minimum means the child has no minimum, so it adds nothing to
					// the sum.
					if ( childSize.IsEmpty )
						continue;

					switch ( childPaneStyle )
					{
						case ChildPaneStyle.HorizontalSplit:
							siblingSize.Height += childSize.Height;

							if ( siblingSize.Width < childSize.Width )
								siblingSize.Width = childSize.Width;

							break;

						case ChildPaneStyle.VerticalSplit:
							siblingSize.Width  += childSize.Width;

							if ( siblingSize.Height < childSize.Height )
								siblingSize.Height = childSize.Height;

							break;

						case ChildPaneStyle.TabGroup:
						case ChildPaneStyle.SlidingGroup:
							if ( siblingSize.Width < childSize.Width )
								siblingSize.Width = childSize.Width;

							if ( siblingSize.Height < childSize.Height )
								siblingSize.Height = childSize.Height;

							break;
					}
				}

				if ( siblingSize.IsEmpty )
					return minSize;

				if ( minSize.IsEmpty )
					return siblingSize;

				// The result is the larger of the group's own minimum and the combined child
				// minimum in each dimension. Example: own minimum 50x200 and children 120x80 give
				// 120x200.
				if ( minSize.Width < siblingSize.Width )
					minSize.Width = siblingSize.Width;

				if ( minSize.Height < siblingSize.Height )
					minSize.Height = siblingSize.Height;

				return minSize;
			}
		}
		#endregion // ActualMinimumSize

		#region ActualMaximumSize
		
		/// <summary>
		/// Returns the resolved maximum size
		/// </summary>
		protected internal override Size ActualMaximumSize
		{
			get
			{
				int visiblePanes = this.Panes.GetVisibleCount( );
				Size maxSize = base.ActualMaximumSize;

				// if there are no visible panes, use the base maximum size
				//
				if ( visiblePanes == 0 )
					return maxSize;

				// Here an empty (0x0) child maximum means the child is unbounded. In a split, one
				// unbounded child makes the group unbounded along the stacking axis, which is
				// recorded in these flags.
				bool hasHorizontalInfiniteSize = false;
				bool hasVerticalInfiniteSize = false;
				Size siblingSize = Size.Empty;
				ChildPaneStyle childPaneStyle = this.ChildPaneStyle;

				foreach ( DockablePaneBase pane in this.Panes )
				{
					if ( pane.IsVisible == false )
						continue;

					Size childSize = pane.ActualMaximumSize;

					switch ( childPaneStyle )
					{
						case ChildPaneStyle.HorizontalSplit:
							if ( childSize.IsEmpty )
							{
								hasHorizontalInfiniteSize = true;
								continue;
							}
							else
							{
								siblingSize.Height += childSize.Height;

								// The cross-axis maximum keeps the smallest non-zero child
								// maximum. A width of 0 is treated as "not yet set", so the first
								// child always sets it.
								if ( siblingSize.Width <= childSize.Width && siblingSize.Width != 0 )
									continue;

								siblingSize.Width = childSize.Width;
							}
							break;

						case ChildPaneStyle.VerticalSplit:
							if ( childSize.IsEmpty )
							{
								hasVerticalInfiniteSize = true;
								continue;
							}
							else
							{
								siblingSize.Width  += childSize.Width;

								if ( siblingSize.Height <= childSize.Height && siblingSize.Height != 0 )
									continue;

								siblingSize.Height = childSize.Height;
							}
							break;

						case ChildPaneStyle.TabGroup:
						case ChildPaneStyle.SlidingGroup:
							// In tab and sliding groups the smallest child maximum in each
							// dimension wins, with 0 again meaning "not yet set". An unbounded
							// child here contributes 0 and is then replaced by the next child's
							// value.
							if ( siblingSize.Width > childSize.Width || 
								siblingSize.Width == 0  )
								siblingSize.Width = childSize.Width;

							if ( siblingSize.Height > childSize.Height || 
								siblingSize.Height == 0 )
								siblingSize.Height = childSize.Height;

							break;
					}
				}

				// A maximum is never allowed below the minimum, in either the group's own value or
				// the combined child value.
				Size minSize = this.ActualMinimumSize;

				if ( maxSize.IsEmpty == false )
				{
					if ( maxSize.Width < minSize.Width )
						maxSize.Width = minSize.Width;

					if ( maxSize.Height < minSize.Height )
						maxSize.Height = minSize.Height;
				}

				if ( siblingSize.IsEmpty == false )
				{
					if ( siblingSize.Width < minSize.Width )
						siblingSize.Width = minSize.Width;

					if ( siblingSize.Height < minSize.Height )
						siblingSize.Height = minSize.Height;
				}

				// A 0 in a dimension means unbounded. It is applied after the min clamp so the
				// clamp cannot turn an unbounded dimension back into a bound.
				if ( hasHorizontalInfiniteSize == true )
					siblingSize.Height = 0;

				if ( hasVerticalInfiniteSize == true )
					siblingSize.Width = 0;

				if ( maxSize.IsEmpty )
					return siblingSize;

				if ( siblingSize.IsEmpty )
					return maxSize;

				// The group's own maximum is only tightened by the children, and never along an
				// axis where a child is unbounded.
				if ( maxSize.Width > siblingSize.Width && !hasVerticalInfiniteSize )
					maxSize.Width = siblingSize.Width;

				if ( maxSize.Height > siblingSize.Height && !hasHorizontalInfiniteSize )
					maxSize.Height = siblingSize.Height;

				return maxSize;
			}
		}
		
		#endregion // ActualMaximumSize	
	
		#region SelectedTabIndex

		/// <summary>
		/// Returns the index of the selected tab within the 
		/// <see cref="UltraWinDock.DockableGroupPane.Panes"/> collection.
		/// </summary>
		[Browsable(false)]
		[DefaultValue(0)]
		public int SelectedTabIndex
		{
			get	{	return this.selectedTabIndex;	}
			set
			{
				// The tab manager is updated only when a Manager is attached. Without one, only
				// the index is stored and it is resolved on the next SelectedTabPane read.
				if ( value == this.selectedTabIndex )
					return;

				this.selectedTabIndex = value;

				if ( null == this.Manager )
					return;

				// the TabItems appearances are driven by the DockablePanes, which
				// rely on IsSelected to resolve their appearance.  We need to
				// set that on the selected tab pane
				//
				DockablePaneBase selectedPane = this.SelectedTabPane;
				this.TabInfo.SelectedTabItem = selectedPane;

				// call dirty on the tabs collection so item appearances get resolved.
				//
				this.TabInfo.Dirty( true, false, true );

				switch ( this.ChildPaneStyle )
				{
					case ChildPaneStyle.TabGroup:
					case ChildPaneStyle.SlidingGroup:

						// Dirty the element tree to reset the size of children
						this.SyncPaneSize( );

						UIElement groupElement = this.Element;

						if ( groupElement != null )
							groupElement.DirtyChildElements();

						break;
				}
			}
		}

		internal DockablePaneBase SelectedTabPane
		{
			get
			{
				if ( this.panes == null || this.panes.Count == 0 )
					return null;
				
				// make sure the specified pane
				//
				if ( this.selectedTabIndex < 0 )
					return this.FirstVisiblePane;
				
				// make sure the specified pane is within range
				//
				if ( this.selectedTabIndex >= this.panes.Count )
					this.selectedTabIndex = this.panes.Count - 1;

				DockablePaneBase pane = this.Panes[ this.selectedTabIndex ];
			
				// make sure the specified pane is visible
				//
				if ( !pane.IsVisible )
				{
					DockablePaneBase nextPane = this.GetNextVisiblePane( pane );

					if ( nextPane != null )
						pane = nextPane;
					else
						pane = this.GetPreviousVisiblePane( pane );
				}
			
				// update the selected index, just in case we changed the pane
				//
				if ( pane != null )
				{
					this.selectedTabIndex = this.Panes.IndexOf( pane );

					// We have to have the tab info around to resolve appearances.
					//
					try
					{
						if ( pane.Tab != this.TabInfo.SelectedTabItem )
						{
							this.TabInfo.SelectedTabItem = pane.Tab;
							this.TabInfo.Dirty( true, false, true );
						}
					}
					catch
					{
					}
				}
			
				return pane;
			}
			set
			{
				this.SelectedTabIndex = this.Panes.IndexOf( value );
			}
		}
		#endregion // SelectedTabIndex
		
		#endregion  // Public		

		#region Private

		#region ContainingControl
		
		/// <summary>
		/// Returns the window that owns the pane.
		/// </summary>
		protected internal override DockControlBase ContainingControl
		{
			get
			{
				DockableGroupPane parentPane = this.Parent;

				if ( parentPane != null )
					return parentPane.ContainingControl;

				return null;
			}
		}
		#endregion // ContainingControl

		#region MaximizedChild
		
		/// <summary>
		/// Returns the visible pane that is 
		/// maximized, if any.
		/// </summary>
		internal DockablePaneBase MaximizedChild
		{
			get
			{
				int visiblePanes = 0;
				int minPanes	= 0;

				foreach ( DockablePaneBase pane in this.Panes )
				{
					if ( !pane.IsVisible )
						continue;

					visiblePanes++;

					if ( pane.Minimized == true )
						minPanes++;
					else
					{
						if ( pane.Maximized == true )
							return pane;
					}
				}

				// If all of the visible panes are minimized
				// then we can return the first visible pane as the maximized child.
				//
				if ( minPanes == visiblePanes )
				{
					foreach ( DockablePaneBase pane in this.Panes )
					{
						if ( pane.Maximized )
							return pane;
					}

					return this.FirstVisiblePane;
				}
				return null;
			}
		}
		#endregion // MaximizedChild		

		#region HasMaximizedChild
		/// <summary>
		/// Indicates if this group has a maximized child.
		/// </summary>
		internal bool HasMaximizedChild
		{
			get
			{
				return this.MaximizedChild != null;
			}
		}
		#endregion // HasMaximizedChild

		#region TabInfo

		/// <summary>
		/// Returns the group's pane TabManager.
		/// </summary>
		internal GroupTabManager TabInfo
		{
			get
			{
				if ( null == this.tabInfo )
					this.tabInfo = new GroupTabManager( this );

				return this.tabInfo;
			}
		}
		#endregion  // TabInfo

		#region HasChildControlPane
		/// <summary>
		/// Returns true if this group has a control pane
		/// </summary>
		/// <param name="recursive"></param>
		internal bool HasChildControlPane( bool recursive )
		{
			DockableGroupPane pane;

			foreach ( DockablePaneBase childPane in this.Panes )
			{
				if ( childPane is DockableControlPane )
					return true;

				pane = childPane as DockableGroupPane;

				if ( recursive && pane != null &&
					pane.HasChildControlPane( recursive ) )
					return true;
			}			

			return false;
		}
		#endregion // HasChildControlPane
				
		#region HasVisibleChildControlPane
		/// <summary>
		/// Returns true if there's a visible control pane
		/// </summary>
		internal bool HasVisibleChildControlPane
		{
			get
			{
				foreach ( DockablePaneBase childPane in this.Panes )
				{
					if ( childPane is DockableControlPane && childPane.IsVisible )
						return true;

					DockableGroupPane childGroup = childPane as DockableGroupPane;

					if ( childGroup != null && childGroup.HasVisibleChildControlPane )
						return true;
				}			

				return false;
			}
		} 
		#endregion // HasVisibleChildControlPane

		#region HasControlPaneWithFloatingParent
		/// <summary>
		/// Returns true if there's a ControlPane child with a floating parent
		/// </summary>
		internal bool HasControlPaneWithFloatingParent
		{
			get
			{
				foreach ( DockablePaneBase childPane in this.Panes )
				{
					if ( childPane is DockableControlPane && null != childPane.ParentFloating )
						return true;

					DockableGroupPane childGroup = childPane as DockableGroupPane;

					if ( childGroup != null && childGroup.HasControlPaneWithFloatingParent )
						return true;
				}			

				return false;
			}
		} 
		#endregion // HasControlPaneWithFloatingParent

		#region HasControlPaneWithDockedParent
		/// <summary>
		/// Returns true if there's a ControlPane child with a docked parent
		/// </summary>
		internal bool HasControlPaneWithDockedParent
		{
			get
			{
				foreach ( DockablePaneBase childPane in this.Panes )
				{
					if ( childPane is DockableControlPane && null != childPane.ParentDocked )
						return true;

					DockableGroupPane childGroup = childPane as DockableGroupPane;

					if ( childGroup != null && childGroup.HasControlPaneWithDockedParent )
						return true;
				}			

				return false;
			}
		} 
		#endregion // HasControlPaneWithDockedParent

		#region HasControlPaneWithoutFloatingParent
		/// <summary>
		/// Returns true if there's a ControlPane child without a floating parent
		/// </summary>
		internal bool HasControlPaneWithoutFloatingParent
		{
			get
			{
				foreach ( DockablePaneBase childPane in this.Panes )
				{
					if ( childPane is DockableControlPane && null == childPane.ParentFloating )
						return true;

					DockableGroupPane childGroup = childPane as DockableGroupPane;

					if ( childGroup != null && childGroup.HasControlPaneWithoutFloatingParent )
						return true;
				}			

				return false;
			}
		} 
		#endregion // HasControlPaneWithoutFloatingParent

		#region HasControlPaneWithoutDockedParent
		/// <summary>
		/// Returns true if there's a ControlPane child without a docked parent
		/// </summary>
		internal bool HasControlPaneWithoutDockedParent
		{
			get
			{
				foreach ( DockablePaneBase childPane in this.Panes )
				{
					if ( childPane is DockableControlPane && null == childPane.ParentDocked )
						return true;

					DockableGroupPane childGroup = childPane as DockableGroupPane;

					if ( childGroup != null && childGroup.HasControlPaneWithoutDockedParent )
						return true;
				}			

				return false;
			}
		} 
		#endregion // HasControlPaneWithoutDockedParent

		#region TabItemComparer
		/// <summary>
		/// Returns a Custom <see cref="IComparer"/> to sort the tabs.
		/// </summary>
		internal TabPaneComparer TabItemComparer
		{
			get
			{
				// The instance is cached.
				//
				if (null == this.tabComparer)
					this.tabComparer = new TabPaneComparer();

				return this.tabComparer;
			}
		}
		#endregion //TabItemComparer

		#endregion  // Private
		#endregion	// Properties

		#region Methods

		#region Public

		#region GetObjectData
		/// <summary>
		/// Used to serialize this object.
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData( info, context );

			if ( this.ShouldSerializePanes() )
				Utils.SerializeProperty( info, "Panes", this.panes );

			if ( this.ShouldSerializeDefaultPaneSettings() )
				Utils.SerializeProperty( info, "DefaultPaneSettings", this.defaultPaneSettings );

			if ( this.ShouldSerializeGroupSettings() )
				Utils.SerializeProperty( info, "GroupSettings", this.groupSettings );

			// SelectedTabIndex is always written, while ChildPaneStyle is written only when it
			// differs from HorizontalSplit. The deserializing constructor keeps the field default
			// for any entry that is absent.
			if ( this.ChildPaneStyle != ChildPaneStyleDefault )
				Utils.SerializeProperty( info, "ChildPaneStyle", this.childPaneStyle );

			Utils.SerializeProperty( info, "SelectedTabIndex", this.SelectedTabIndex );
		}
		#endregion // GetObjectData
		

		#region Reset
		/// <summary>
		/// Resets the pane to default values.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		public override void Reset()
		{
			base.Reset ();

			this.ResetPanes();
			this.ResetDefaultPaneSettings();
			this.ResetGroupSettings();

			// Setting these through the properties, rather than the fields, runs the resync and
			// change notifications. -1 leaves the selection to be resolved to the first visible
			// pane.
			this.ChildPaneStyle	= ChildPaneStyleDefault;
			this.SelectedTabIndex = -1;
		}
		#endregion // Reset	
	
		#region Close

		/// <summary>
		/// Closes the pane
		/// </summary>
		/// <param name="closeChildPanes"></param>
		public override void Close(bool closeChildPanes)
		{
			// The child panes are only closed when requested.
			if ( closeChildPanes )
			{
				foreach( DockablePaneBase pane in this.Panes )
				{
					// Unpinned panes and panes shown in an MDI child are left open when the group
					// closes its children.
					if ( pane.IsUnpinned || pane.IsVisibleInMdiChild )
						continue;
					
					pane.Close(closeChildPanes);
				}
			}

			base.Close (closeChildPanes);
		}
		#endregion //Close

		#region GetNextVisiblePane
		/// <summary>
		/// Returns the next pane with the <see cref="DockablePaneBase.IsVisible"/>
		/// property set to true relative to the specified pane.
		/// </summary>
		/// <param name="pane">The <see cref="DockablePaneBase"/> to start from</param>
		/// <returns>The <see cref="DockablePaneBase"/> object that is the next <see cref="DockablePaneBase.IsVisible"/> pane
		/// in a <see cref="DockablePanesCollection"/>.</returns>
		/// <remarks>
		/// <p class="body">If the specified <see cref="DockablePaneBase"/> is the last visible pane, this method returns a null (Nothing)
		/// value.</p>
		/// </remarks>
		public DockablePaneBase GetNextVisiblePane( DockablePaneBase pane )
		{
			if ( pane == null )
				return this.FirstVisiblePane;

			int	curIndex = this.Panes.IndexOf( pane );

			if ( curIndex < 0 )
				return null;

			for ( int i = curIndex + 1; i < this.Panes.Count; i++ )
			{
				DockablePaneBase newPane = this.Panes[ i ];

				if ( newPane.IsVisible )
					return newPane;
			}

			return null;
		}
		#endregion // GetNextVisiblePane

		#region GetPreviousVisiblePane

		/// <summary>
		/// Returns the previous pane with the <see cref="DockablePaneBase.IsVisible"/>
		/// property set to true relative to the specified pane.
		/// </summary>
		/// <param name="pane">The <see cref="DockablePaneBase"/> to start from</param>
		/// <returns>The <see cref="DockablePaneBase"/> object that is the previous <see cref="DockablePaneBase.IsVisible"/> pane
		/// in a <see cref="DockablePanesCollection"/>.</returns>
		/// <remarks>
		/// <p class="body">If the specified <see cref="DockablePaneBase"/> is the first visible pane, this method returns a null (Nothing)
		/// value.</p>
		/// </remarks>
		public DockablePaneBase GetPreviousVisiblePane( DockablePaneBase pane )
		{
			if ( pane == null )
				return this.LastVisiblePane;

			int	curIndex = this.Panes.IndexOf( pane );

			if ( curIndex < 0 )
				return null;

			for ( int i = curIndex - 1; i >= 0; i-- )
			{
				DockablePaneBase newPane = this.Panes[ i ];

				if ( newPane.IsVisible )
					return newPane;
			}

			return null;
		}
		#endregion // GetPreviousVisiblePane
		
		#region Pin

		/// <summary>
		/// Pins the pane and any panes under a pinned pane in the collection hierarchy.
		/// </summary>
		public override void Pin()
		{
			base.Pin();

			foreach( DockablePaneBase pane in this.Panes )
			{
				if ( !pane.Closed )
				{
					// MDI-child control panes are skipped, so pinning the group does not pin them.
					if (!(pane is DockableControlPane) || !((DockableControlPane)pane).IsMdiChild)
						pane.Pin();
				}
			}

			// After pinning, the group's own tab is added back to the parent's tab set, which
			// ItemAdded and InternalProcessPaneSize only fill for pinned panes.
			if ( this.Parent != null && !this.Parent.TabInfo.Tabs.Contains( this.Tab ) )
				this.Parent.TabInfo.Tabs.Add( this.Tab );
		}
		#endregion // Pin

		#region Unpin
		
		/// <summary>
		/// Auto-hides the pane if the parent group is also auto-hidden, and also unpins all child panes of the pane.
		/// </summary>
		/// <remarks>
		/// <p class="body">When the <b>Unpin</b> method is called, the pane is auto-hidden and its <see cref="UltraWinDock.DockablePaneBase.Pinned"/> property 
		/// will be set to false.  If this group is located in a docked position, and is part of a tab group, the <see cref="UltraWinDock.DockableWindow"/> 
		/// containing this group will be docked.  If this group is part of a floating tab group, the docked parent window will be docked.</p>
		/// </remarks>
		public override void Unpin()
		{
			base.Unpin();

			foreach( DockablePaneBase pane in this.Panes )
			{
				if ( !pane.Closed )
				{
					// The same MDI-child exclusion as in Pin applies when unpinning.
					if (!(pane is DockableControlPane) || !((DockableControlPane)pane).IsMdiChild)
						pane.Unpin();
				}
			}
		}
		#endregion // Unpin

		#region ShowChildPanes()
		/// <summary>
		/// Shows all the child panes of this DockableGroupPane recursively.
		/// </summary>
		public virtual void ShowChildPanes()
		{
			this.ShowChildPanes( false );
		}
		#endregion // ShowChildPanes()

		#region ShowChildPanes( bool )
		/// <summary>
		/// Shows all the child panes of this DockableGroupPane recursively.
		/// </summary>
		/// <param name="pinChildPanes">True to recursively call Pin on all child panes.</param>
		public virtual void ShowChildPanes( bool pinChildPanes )
		{
			foreach ( DockablePaneBase pane in this.Panes )
			{
				if ( pane is DockableControlPane )
				{
					if ( pinChildPanes )
						( (DockableControlPane)pane ).Pinned = true;

					pane.Closed = false;
				}
				else if ( pane is DockableGroupPane )
					( (DockableGroupPane)pane ).ShowChildPanes( pinChildPanes );
			}

			this.Closed = false;
			this.SyncPaneSize( );
		}
		#endregion // ShowChildPanes( bool )

		#region ToString
		/// <summary>
		/// Casts the object to a string.
		/// </summary>
		/// <returns>A string describing this object.</returns>
		public override string ToString( )
		{
			if ( this.Key != null && this.Key.Length > 0 )
				return string.Format( "DockableGroupPane ({0}) - {1}", this.ChildPaneStyle.ToString( ), this.Key );
			else
				return string.Format( "DockableGroupPane - {0}", this.ChildPaneStyle.ToString( ) );
		}
		#endregion // ToString

		#region Activate
		/// <summary>
		/// Activates the pane and returns true if the activation succeeds.
		/// </summary>
		public override bool Activate()
		{
			if ( this.IsActive )
				return true;

			if ( this.ChildPaneStyle == ChildPaneStyle.TabGroup || this.ChildPaneStyle == ChildPaneStyle.SlidingGroup )
			{
				DockablePaneBase pane = this.SelectedTabPane;

				if ( pane != null && pane.Activate( ) )
					return true;
			}

			foreach ( DockablePaneBase pane in this.Panes )
			{
				if ( pane.IsVisible && pane.Activate() )
					return true;
			}
			
			return false;
		}
		#endregion // Activate

		#region Contains
		/// <summary>
		/// Determines if the specified pane is contained by this group.
		/// </summary>
		/// <param name="pane"></param>
		/// <param name="recursive"></param>
		public bool Contains( DockablePaneBase pane, bool recursive )
		{
			foreach ( DockablePaneBase childPane in this.Panes )
			{
				if ( pane == childPane )
					return true;

				if ( recursive && 
					childPane is DockableGroupPane &&
					( (DockableGroupPane)childPane ).Contains( pane, recursive ) )
					return true;
			}

			return false;
		}
		#endregion // Contains
		#endregion // Public

		#region Protected

		#region DeserializationCallback
		/// <summary>
		/// Allows the object to resolve the deserialization.
		/// </summary>
		/// <param name="parentPane"></param>
		protected internal override void DeserializationCallback( DockableGroupPane parentPane )
		{
			base.DeserializationCallback( parentPane );

			foreach ( DockablePaneBase subPane in this.Panes )
			{
				subPane.DeserializationCallback( this );
			}
		}
		#endregion // DeserializationCallback

		#region InitControl

		/// <summary>
		/// Associates the pane collection with the control.
		/// </summary>
		/// <param name="manager">The dock manager.</param>
		protected internal override void InitControl( UltraDockManager manager )
		{
			// A repeat call with the same manager does nothing, which stops the recursion into
			// children and settings from running twice.
			if( manager == this.Manager )
				return;

			base.InitControl (manager);

			if( this.panes != null )
				this.panes.InitControl( manager, this );

			if ( this.defaultPaneSettings != null )
				this.defaultPaneSettings.InitControl( manager );

			if ( this.groupSettings != null )
				this.groupSettings.InitControl( manager );

			this.SyncPaneSize( );
		}
		#endregion // InitControl
	
		#region HideControls

		/// <summary>
		/// Prepares to restore the control in its preferred location.
		/// </summary>
		protected internal override void HideControls()
		{
			foreach ( DockablePaneBase pane in this.Panes )
			{
				if ( pane.IsVisible )
					pane.HideControls();
			}
		}
		#endregion // HideControls
	
		#region CanParent

		/// <summary>
		/// Indicates if this pane can be a parent to another pane.
		/// </summary>
		protected internal override bool CanParent( DockablePaneBase pane )
		{
			// A group can never parent itself or null, and the decision defers to the nearest
			// ancestor, so the topmost group decides.
			if ( pane == this || pane == null )
				return false;

			if ( this.Parent == null )
				return true;

			return this.Parent.CanParent( pane );
		}
		#endregion // CanParent	
		
		#region CanMaximizePane
		internal bool CanMaximizePane( DockablePaneBase pane )
		{
			if ( !this.Panes.Contains( pane ) )
				return false;

			// Maximizing needs at least two visible panes and only applies to split styles, since
			// tab and sliding groups show one pane at a time.
			if ( this.Panes.GetVisibleCount( ) < 2 )
				return false;

			switch ( this.ChildPaneStyle )
			{
				case ChildPaneStyle.TabGroup:
				case ChildPaneStyle.SlidingGroup:
					return false;

				default:
					return true;
			}
		}
		#endregion // CanMaximizePane

		#region IsPaneMinimized
		internal bool IsPaneMinimized( DockablePaneBase pane )
		{
			if (pane == null)
			{
				throw new ArgumentNullException(SR.GetString("LE_V2_Exception_6"));
			}

			if (!this.Panes.Contains(pane))
			{
				throw new NotSupportedException(SR.GetString("LE_V2_Exception_7"));
			}

			DockablePaneBase maximizedChild = this.MaximizedChild;

			// Any maximized sibling makes every other pane count as minimized. Without one, the
			// pane's own flag decides.
			if ( maximizedChild == pane )
				return false;
			else if ( maximizedChild != null )
				return true;
			else
				return pane.Minimized;
		}
		#endregion // IsPaneMinimized

		#region GetVisibleIndexOf
		/// <summary>
		/// Returns the index of the specified pane excluding
		/// controls that are not visible (but excluding the specified
		/// pane itself).
		/// </summary>
		/// <param name="pane">The pane whose index is desired</param>
		/// <returns>The visible index of the pane</returns>
		internal int GetVisibleIndexOf( DockablePaneBase pane )
		{
			int visIndex = 0;

			foreach ( DockablePaneBase target in this.Panes )
			{
				// The pane itself is counted even when hidden, so a hidden pane gets the index it
				// would take if shown. Example: visible, hidden, target gives 1.
				if ( !target.IsVisibleInDockArea && target != pane )
					continue;

				if ( target == pane )
					return visIndex;

				visIndex++;
			}

			return -1;
		}
		#endregion // GetVisibleIndexOf

		#region CreateNewPane

		/// <summary>
		/// Returns a new, unparented pane of this type.
		/// </summary>
		protected internal override DockablePaneBase CreateNewPane()
		{
			return new DockableGroupPane();
		}
		#endregion // CreateNewPane	
	
		#region InitializeFrom

		/// <summary>
		/// Initializes property values
		/// </summary>
		protected internal override void InitializeFrom( DockablePaneBase source, PropertyCategories categories )
		{
			// nothing to do
			if ( PropertyCategories.None == categories )
				return;

			base.InitializeFrom( source, categories );

			DockableGroupPane sourceGroup = source as DockableGroupPane;

			if ( null == sourceGroup )
				return;			

			// Group settings
			//
			if ( 0 != ( categories & PropertyCategories.GroupSettings ) )
			{
				if ( sourceGroup.HasGroupSettings && sourceGroup.ShouldSerializeGroupSettings() )
					this.GroupSettings.InitializeFrom( sourceGroup.GroupSettings );
				else if ( this.ShouldSerializeGroupSettings() )
					this.GroupSettings.Reset();
			}

			// PaneSettings
			//
			if ( 0 != ( categories & PropertyCategories.DefaultPaneSettings ) )
			{
				if ( sourceGroup.HasDefaultPaneSettings && sourceGroup.ShouldSerializeDefaultPaneSettings() )
					this.DefaultPaneSettings.InitializeFrom( sourceGroup.DefaultPaneSettings );
				else if ( this.ShouldSerializeDefaultPaneSettings() )
					this.DefaultPaneSettings.Reset();
			}

			if ( 0 != ( categories & PropertyCategories.General ) )
			{
				// Fields are copied directly, so no resync or change notification happens here.
				this.childPaneStyle		= sourceGroup.childPaneStyle;
				this.selectedTabIndex	= sourceGroup.selectedTabIndex;
			}
		}
		#endregion // InitializeFrom
	

		#region GetVisibleControlPaneCount

		/// <summary>
		/// Returns a count of the visible DockableControlPanes.
		/// </summary>
		/// <returns></returns>
		internal int GetVisibleControlPaneCount()
		{
			return this.GetVisibleControlPaneCount( this );
		}

		private int GetVisibleControlPaneCount( DockableGroupPane group )
		{
			int count = 0;

			foreach ( DockablePaneBase pane in group.Panes )
			{
				// Only visible subgroups are counted into, so control panes under a hidden group
				// are excluded.
				if ( pane is DockableControlPane && pane.IsVisible )
					count++;
				else if ( pane is DockableGroupPane && pane.IsVisible )
					count += this.GetVisibleControlPaneCount( pane as DockableGroupPane );
			}

			return count;
		}
		#endregion // GetVisibleControlPaneCount
	
		#region DirtyTabInfo
		/// <summary>
		/// Notifies the group pane's tab manager about changes to the collection of
		/// child panes.
		/// </summary>
		/// <param name="changeType"></param>
		/// <param name="recursive"></param>
		internal void DirtyTabInfo( Utilities.TabManagerChangeType changeType, bool recursive )
		{
			// don't do anything unless we're associated with a pane manager.
			if ( null == this.tabInfo )
				return;

			// Only a TabGroup forwards changes to its tab manager, but the recursion continues
			// into subgroups whatever this group's style.
			if ( this.ChildPaneStyle == ChildPaneStyle.TabGroup )
				this.TabInfo.DirtyTabInfo( changeType );

			if ( !recursive )
				return;

			foreach( DockablePaneBase pane in this.Panes )
			{
				if ( pane is DockableGroupPane )
					( (DockableGroupPane)pane ).DirtyTabInfo( changeType, true );
			}
		}
		#endregion // DirtyTabInfo
		#region OnSubObjectPropChanged
		/// <summary>
		/// Called after a property has been changed on an associated object.
		/// </summary>
		/// <param name="propChange">Incoming event info. This object may be re-used
		/// if the ExitEditModeOnLeave property is not set. Therefore, if the event info
		/// needs to be cached, its FreezeSource method should be called to create a copy 
		/// of this object.</param>
		protected override void OnSubObjectPropChanged( PropChangeInfo propChange )
		{
			if ( propChange.Source == this.panes )
			{
				PropChangeInfo trigger = propChange.FindTrigger( null );

				// just resync the pane size
				//
				if ( propChange == trigger )
				{
					this.SyncPaneSize();
				}
				else if ( trigger.PropId is PropertyIds )
				{
					DockablePaneBase pane = trigger.Source as DockablePaneBase;

					if ( pane != null && this.Panes.Contains( pane ) )
					{
						switch ( (PropertyIds)trigger.PropId )
						{
							case PropertyIds.Maximized:
								// If the pane is being maximized, deactivate the (currently?) maximized pane
								//
								if ( pane.Maximized )
								{
									foreach ( DockablePaneBase child in this.Panes )
									{
										if ( child.IsVisible && child != pane )
											child.Maximized = false;
									}
								}
								this.SyncPaneSize();
								break;

							case PropertyIds.Closed:
							case PropertyIds.IsSelectedTab:
							case PropertyIds.Minimized:
							case PropertyIds.MinimumSize:
							case PropertyIds.MaximumSize:
							case PropertyIds.Size:
								this.SyncPaneSize();
								break;
						}
					}
				}

				this.NotifyPropChange( PropertyIds.Panes, propChange );
			}
			else if ( propChange.Source == this.defaultPaneSettings )
			{
				this.DirtyTabInfo( Utilities.GetTabChangeType( PropertyIds.DefaultPaneSettings, propChange ), false );
				this.DirtyUIElement( );
				this.ProcessPaneSize( true, this.Size );
				this.NotifyPropChange( PropertyIds.DefaultPaneSettings, propChange );
			}
			else if ( propChange.Source == this.groupSettings )
			{
				// Group settings changes are classified with the DefaultPaneSettings id, the same
				// as pane settings changes.
				this.DirtyTabInfo( Utilities.GetTabChangeType( PropertyIds.DefaultPaneSettings, propChange ), false );
				this.DirtyUIElement( );
				this.ProcessPaneSize( true, this.Size );
				this.NotifyPropChange( PropertyIds.GroupSettings, propChange );
			}

			base.OnSubObjectPropChanged( propChange );
		}
		#endregion // OnSubObjectPropChanged
		#region PropertyChanged

		/// <summary>
		/// Notifies the ui element about dirty properties
		/// </summary>
		/// <param name="propId"></param>
		protected override void PropertyChanged( PropertyIds propId )
		{
			switch ( propId )
			{
				case PropertyIds.ChildPaneStyle:
					this.SyncPaneSize();
					this.DirtyUIElement();
					break;
			}

			base.PropertyChanged( propId );
		}
		#endregion // PropertyChanged

		#region ItemAdded

		/// <summary>
		/// Called when an item is added to the collection.
		/// </summary>
		/// <param name="pane"></param>
		protected internal virtual void ItemAdded( DockablePaneBase pane )
		{
			// Parent links and the manager are set only once the group is attached to both a
			// manager and a dock area. Otherwise InitControl and OnAddedToCollection set them up
			// later.
			if ( this.Manager != null && this.DockAreaPane != null )
			{
				if ( this.DockedState == DockedState.Floating )
					pane.SetParentFloating( this );
				else
					pane.SetParentDocked( this );

				pane.InitControl( this.Manager );
			}

			// Unpinned panes get no tab in this group. The Contains check keeps a tab from being
			// added twice.
			if ( !pane.IsUnpinned && !this.TabInfo.Tabs.Contains( pane.Tab ) )
				this.TabInfo.Tabs.Add( pane.Tab );

			SynchronizeChildPaneInfo();
		}
		
		#endregion // ItemAdded	

		#region ItemRemoved

		/// <summary>
		/// Called when an item is removed from the collection.
		/// </summary>
		/// <param name="pane"></param>
		protected internal virtual void ItemRemoved( DockablePaneBase pane )
		{
			// The tab is removed before the pane's tab tag is reset, since the tab manager still
			// looks the pane up by its tab.
			TabInfo.Tabs.Remove( pane.Tab );
			pane.ResetTabItemTag();

			SynchronizeChildPaneInfo();
		}

		#region SynchronizeChildPaneInfo
		private void SynchronizeChildPaneInfo()
		{
			// Without a manager, tab sorting and selection are deferred, because SelectedTabPane
			// would drive a tab manager that has not been initialised.
			if ( this.Manager == null )
				return;

			this.TabInfo.Tabs.SortTabs( this.TabItemComparer );

			if ( this.TabInfo.SelectedTabItem != this.SelectedTabPane )
			{
				// Need to set the style of the selected tab appropriately.
				// This is used by the FirstVisibleTabItem.IsActiveGroup to
				// determine which tab we should display first.
				//
				this.TabInfo.SelectedTabItem = this.SelectedTabPane;

				this.TabInfo.Dirty( true, false, true );
			}
		
			ITabItem firstTab = this.TabInfo.FirstDisplayedTabItem;

			// if the first displayed tab is not visible, update it to the
			// first visible tab
			//
			if ( firstTab == null || !firstTab.Visible )
			{
				ITabItem firstVisibleTabItem = this.TabInfo.FirstVisibleTabItem;

				if ( firstVisibleTabItem != null )
					this.TabInfo.FirstDisplayedTabItem = firstVisibleTabItem;
			}
		}

		#endregion // SynchronizeChildPaneInfo
		#endregion // ItemRemoved	

		#region UpdateParent

		internal void UpdateParent( DockedState stateChanging )
		{
			foreach ( DockablePaneBase pane in this.Panes )
			{
				// Every descendant gets the same docked or floating parent link, which records the
				// group that holds it in that state.
				if ( stateChanging == DockedState.Docked )
					pane.SetParentDocked( this );
				else
					pane.SetParentFloating( this );

				if ( pane is DockableGroupPane )
					( (DockableGroupPane)pane ).UpdateParent( stateChanging );
			}
		}
		#endregion // UpdateParent	

		#region OnAddedToCollection
		/// <summary>
		/// Called after being added to the primary collection.
		/// </summary>
		/// <param name="primaryCollection">The primary collection.</param>
		protected override void OnAddedToCollection( KeyedSubObjectsCollectionBase primaryCollection )
		{
			base.OnAddedToCollection( primaryCollection );

			if ( this.DockAreaPane != null )
				this.UpdateParent( this.DockedState );
		}

		#endregion // OnAddedToCollection	
	
		#region GetContentsMargins
		/// <summary>
		/// Gets the contents margins.
		/// </summary>
		protected internal override Margins ContentsMargins
		{
			get
			{
				Margins margins = base.ContentsMargins;

				// if we're displaying the group tabbed, then adjust for the tab area
				//
				if ( this.ChildPaneStyle == ChildPaneStyle.TabGroup && this.Panes.GetVisibleCount() > 1 )
				{
					GroupSettingsResolved settings = this.GroupSettingsResolved;
					Size tabSize = this.TabInfo.TabAreaSize;

					switch ( settings.TabLocation )
					{
						case Location.Left:
							margins.Left += tabSize.Width;
							break;

						case Location.Right:
							margins.Right += tabSize.Width;
							break;

						case Location.Top:
							margins.Top += tabSize.Height;
							break;

						case Location.Bottom:
							margins.Bottom += tabSize.Height;
							break;
					}
				}

				return margins;
			}
		}
		#endregion // GetContentsMargins	
	
		#region GetSplitterRange

		/// <summary>
		/// Returns the range to use with the splitter bar.
		/// </summary>
		/// <param name="paneBefore">The pane to the left/top of the splitter bar.</param>
		/// <param name="paneAfter">The pane to the right/bottom of the splitter bar.</param>
		/// <param name="beforeExtent">The extent of the range relative to the paneBefore.</param>
		/// <param name="afterExtent">The extent of the range relative to the paneAfter.</param>
		internal void GetSplitterRange(DockablePaneBase paneBefore, DockablePaneBase paneAfter, out int beforeExtent, out int afterExtent)
		{
			// A VerticalSplit lays panes out side by side, so splitter movement works on widths.
			// Every other style works on heights.
			bool horizontally = this.ChildPaneStyle == ChildPaneStyle.VerticalSplit;

			Size minA = paneBefore.MinimumSizeResolved;
			Size maxA = paneBefore.MaximumSizeResolved;
			Size minB = paneAfter.MinimumSizeResolved;
			Size maxB = paneAfter.MaximumSizeResolved;

			Size sizeA = paneBefore.DisplaySize;
			Size sizeB = paneAfter.DisplaySize;

			int lengthMinA = horizontally ? minA.Width : minA.Height;
			int lengthMaxA = horizontally ? maxA.Width : maxA.Height;
			int lengthMinB = horizontally ? minB.Width : minB.Height;
			int lengthMaxB = horizontally ? maxB.Width : maxB.Height;

			int lengthA = horizontally ? sizeA.Width : sizeA.Height;
			int lengthB = horizontally ? sizeB.Width : sizeB.Height;

			// if the range does not meet all the requirements for the children,
			// there's no possible range.  continue into the if return statement
			if ((lengthMinA >= lengthMaxA && lengthMaxA != 0) ||
				(lengthMinB >= lengthMaxB && lengthMaxB != 0))
			{
				beforeExtent = 0;
				afterExtent = 0;
				return;
			}

			// calculate the afterExtent, using the pane before as the
			// entire region.
			//
			// if paneBefore is currently < max, use the max
			if ( lengthMaxA != 0  && lengthA >= lengthMaxA )
			{
				afterExtent = 0;
			}
			// if paneAfter is currently < min, return 0
			else if ( lengthB <= lengthMinB )
			{
				afterExtent = 0;
			}
			// if paneBefore's max is set, use the min of the maximum
			// movement allowed based on paneAfter and pane's max. movement
			else if ( lengthMaxA != 0 )
			{
				// The move is limited by both panes. Example: B is 150 long with min 50, A is 100
				// with max 130, giving min(100, 30) = 30.
				afterExtent = Math.Min( lengthB - lengthMinB,  lengthMaxA - lengthA );
			}
			// return the max movement allowed based on paneAfter
			else
			{
				afterExtent = lengthB - lengthMinB;
			}

			// calculate the beforeExtent, using the pane after as the 
			// entire region.
			//
			// if paneAfter's max is set and it's bigger than the region, skip it
			if ( lengthMaxB != 0 && lengthB >= lengthMaxB )
			{
				beforeExtent = 0;
				return;
			}
			// if the length of paneBefore <= length of min, use 0
			else if ( lengthA <= lengthMinA )
			{
				beforeExtent = 0;
				return;
			}
			// if paneAfter's max is set, use the min of the maximum
			// movement allowed based on paneBefore and paneAfter's max. movement
			else if ( lengthMaxB != 0 )
			{
				// The value is negated because moving toward paneBefore reduces its length.
				// Example: A 100 with min 40, B 80 with max 100, giving -min(60, 20) = -20.
				beforeExtent = -Math.Min( lengthA - lengthMinA, lengthMaxB - lengthB );
			}
			// otherwise, return the max movement allowed based on paneBefore
			else
			{
				beforeExtent = -( lengthA - lengthMinA );
			}
		}
		#endregion // GetSplitterRange	
	
		#region SetSlidingGroupItemsSize
        /// <summary>
        /// Sets Sliding Group Items Size to a new size.
        /// </summary>
		/// <param name="availableSize"></param>
		private void SetSlidingGroupItemsSize( Size availableSize )
		{
			// SelectedTabPane may clamp or move the stored selectedTabIndex as a side effect.
			DockablePaneBase selectedPane = this.SelectedTabPane;

			// the selectedtab pane can be null before the dockmanager can has
			// been initialized so set the pane to the first one
			if (selectedPane == null)
			{
				selectedPane = this.FirstVisiblePane;

				if (selectedPane == null)
					return;
			}

			// The stacking direction is taken from the selected pane. Non-selected panes get their
			// fixed sliding-group size along the stack axis and fill the other axis. The selected
			// pane receives whatever length is left over, which can become zero or negative if the
			// fixed panes use more than the available size.
			bool horizontalStack = selectedPane.HasVerticalSlidingGroupButton;
			Size newSize = availableSize;

			// first position the non-selected children
			foreach( DockablePaneBase pane in this.Panes )
			{
				if ( false == pane.IsVisible || pane == selectedPane )
					continue;

				Size groupSize = pane.Metrics.SlidingGroupSize;

				if ( horizontalStack )
					groupSize.Height = newSize.Height;
				else
					groupSize.Width = newSize.Width;

				pane.InternalProcessPaneSize( false, groupSize, groupSize );

				if ( horizontalStack )
					newSize.Width -= groupSize.Width;
				else
					newSize.Height -= groupSize.Height;
			}

			// the remainder of the size should be passed to the selected pane
			selectedPane.InternalProcessPaneSize( false, newSize, newSize );
		}
		#endregion // SetSlidingGroupItemsSize	
	
		#region InternalProcessPaneSize

		/// <summary>
		/// Processes the new size of the pane and updates the tabs of its child panes.
		/// </summary>
		/// <param name="enforceMinMax"></param>
		/// <param name="newSize"></param>
		/// <param name="displaySize"></param>
		protected internal override void InternalProcessPaneSize( bool enforceMinMax, Size newSize, Size displaySize )
		{
			// A suspended layout skips the whole pass, including the tab sync.
			if ( this.IsLayoutSuspended )
				return;

			foreach( DockablePaneBase pane in this.Panes )
			{
				if ( !pane.IsUnpinned && !this.TabInfo.Tabs.Contains( pane.Tab ) )
					this.TabInfo.Tabs.Add( pane.Tab );
			}

			SynchronizeChildPaneInfo();

			// The tab manager's available size is set before the base sizing, which works out the
			// content margins from the tab area size.
			this.TabInfo.AvailableSize	= newSize;	

			base.InternalProcessPaneSize( enforceMinMax, newSize, displaySize );
		}
		#endregion // InternalProcessPaneSize

		#region AdjustChildPaneSize
		/// <summary>
		/// Adjust the sizes of able children based on their min/max sizes and the desired size.
		/// </summary>
		protected override void AdjustChildPaneSize()
		{
			Size newSize = this.ContentsAreaSize;
			ChildPaneStyle childPaneStyle = this.ChildPaneStyle;

			switch ( childPaneStyle )
			{
				case ChildPaneStyle.SlidingGroup:
					this.SetSlidingGroupItemsSize( newSize );
					break;

				case ChildPaneStyle.TabGroup:
				{
					foreach ( DockablePaneBase pane in this.Panes )
					{
						// Every tab gets the full content size, hidden ones included, so switching
						// tabs needs no resize.
						pane.InternalProcessPaneSize( false, newSize, newSize );
					}
					break;
				}

				case ChildPaneStyle.VerticalSplit:
				case ChildPaneStyle.HorizontalSplit:
				{
					this.AdjustSplitGroupPaneSize(newSize);
					break;
				}							
			}
		}
		#endregion // AdjustChildPaneSize

		#region SplitterBarMoved

		/// <summary>
		/// Moves the child panes a specified amount.
		/// </summary>
		/// <param name="childBefore">The pane before the splitter bar.</param>
		/// <param name="childAfter">The pane after the splitter bar.</param>
		/// <param name="ptDelta">The amount to move the children.</param>
		protected internal virtual void SplitterBarMoved( DockablePaneBase childBefore, DockablePaneBase childAfter, Point ptDelta )
		{
			// Get the current sizes
			//
			Size laneSizeChildBefore		= childBefore.Size;
			Size laneSizeChildAfter		= childAfter.Size;
			Size displaySizeChildBefore	= childBefore.DisplaySize;
			Size displaySizeChildAfter	= childAfter.DisplaySize;

			// Find out the proper dimension to work with
			//
			bool horizontally			= this.ChildPaneStyle == ChildPaneStyle.VerticalSplit;
			int laneLengthChildBefore	= horizontally ? laneSizeChildBefore.Width : laneSizeChildBefore.Height;
			int laneLengthChildAfter	= horizontally ? laneSizeChildAfter.Width : laneSizeChildAfter.Height;
			// The delta is applied along the split axis only: X for a vertical split (panes side
			// by side), Y otherwise. The cross-axis component of ptDelta is ignored.
			int lengthDeltaX			= horizontally ? ptDelta.X : ptDelta.Y;

			// Get the pre move lengths of the children
			//
			int displayLengthChildBefore	= horizontally ? displaySizeChildBefore.Width : displaySizeChildBefore.Height;
			int displayLengthChildAfter	= horizontally ? displaySizeChildAfter.Width : displaySizeChildAfter.Height;

			// Get the current total display space
			//
			int totalDisplayLength			= displayLengthChildBefore + displayLengthChildAfter;
			displayLengthChildBefore		= displayLengthChildBefore + lengthDeltaX;
			displayLengthChildAfter		= displayLengthChildAfter - lengthDeltaX;

			// Calc the ratio
			//
			decimal displayRatio = (decimal)displayLengthChildBefore / (decimal)Math.Max(totalDisplayLength, 1);

			// Lane lengths - same as display lengths unless autohide buttons are visible
			//
			int lengthLaneBefore = laneLengthChildBefore + laneLengthChildAfter;
			// The lane total is split by the display ratio, and the cast truncates. Example: lanes
			// 110+110 = 220 at ratio 0.6 gives 132 before. The after pane gets the remainder (88),
			// so the lane total is kept exactly and any rounding loss goes to childAfter.
			int newLaneLengthChildBefore = (int)((decimal)displayRatio * (decimal)lengthLaneBefore);
			int newLaneLengthChildAfter  = lengthLaneBefore - newLaneLengthChildBefore;

			// Assign the lanes
			//
			if ( horizontally )
			{
				laneSizeChildBefore.Width   = newLaneLengthChildBefore;
				laneSizeChildAfter.Width    = newLaneLengthChildAfter;
				displaySizeChildBefore.Width	= displayLengthChildBefore;
				displaySizeChildAfter.Width	= displayLengthChildAfter;
			}
			else
			{
				laneSizeChildBefore.Height  = newLaneLengthChildBefore;
				laneSizeChildAfter.Height   = newLaneLengthChildAfter;
				displaySizeChildBefore.Height = displayLengthChildBefore;
				displaySizeChildAfter.Height = displayLengthChildAfter;
			}

			// Set the new sizes. We can provide a new lane size, but force the display size unless
			// we are setting it to what it already is.
			//
			childBefore.InternalProcessPaneSize( false, laneSizeChildBefore, displaySizeChildBefore );
			childAfter.InternalProcessPaneSize( false, laneSizeChildAfter, displaySizeChildAfter );

			// The element is dirtied only after both children are resized, so the layout never
			// shows one pane moved without its neighbour.
			this.DirtyUIElement();
		}

		#endregion // SplitterBarMoved
		#endregion // Protected

		#endregion  // Methods

		#region ISerializable Members

		void ISerializable.GetObjectData(SerializationInfo info, StreamingContext context)
		{
			this.GetObjectData( info, context );
		}

		#endregion

		#region IDeserializationCallback Members

		void IDeserializationCallback.OnDeserialization(object sender)
		{
			this.OnDeserializationCallback();
		}

		#region OnDeserializationCallback
		/// <summary>
		/// Called immediately after the dock manager has been deserialized.
		/// </summary>
		protected override void OnDeserializationCallback()
		{
			// The PropChanged subscriptions are not part of the serialized state, so they are
			// re-attached here for the sub-objects that were deserialized.
			if ( null != this.panes )
				this.panes.SubObjectPropChanged += new PropChangeEventHandler( this.SubObjectPropChangeHandler );

			if ( null != this.defaultPaneSettings )
				this.defaultPaneSettings.SubObjectPropChanged += new PropChangeEventHandler( this.SubObjectPropChangeHandler );

			if ( null != this.groupSettings )
				this.groupSettings.SubObjectPropChanged += new PropChangeEventHandler( this.SubObjectPropChangeHandler );

			base.OnDeserializationCallback ();
		}
		#endregion //OnDeserializationCallback			

		#endregion
	}
}
