using System;
using System.Drawing;
using System.Collections;
using Infragistics.Win;
using Infragistics.Shared;
using Infragistics.Shared.Serialization;
using System.ComponentModel;
using System.Security.Permissions;
using System.Windows.Forms;
namespace Infragistics.Win.UltraWinTree
{
    #region Base class UltraTree

	public partial class UltraTree : Infragistics.Win.UltraControlBase, 
		Infragistics.Shared.IUltraLicensedComponent, 
		ISelectionManager,
		ISupportInitialize,
		IScrollableControl,
		ISilentTextBoxOwner,
		IImageListProvider
	{
        #region Infrastructure

		#region SelectNode

		/// <summary>
		/// Selects a node through its selection strategy, as a keyboard action would. Returns false
		/// for a null node or when no strategy is found.
		/// </summary>
		internal bool SelectNode( UltraTreeNode node, bool shift, bool control )
		{
			if ( null != node )
			{
				ISelectionStrategy strategy = ((ISelectionManager)this).GetSelectionStrategy(node);

				if ( null != strategy )
				{
					// Only the two single strategies use the three-argument overload. All other
					// strategies get the four-argument one, with control passed twice.
					if ( strategy.GetType() == typeof(SelectionStrategySingle) ||
						 strategy.GetType() == typeof(SelectionStrategySingleAutoDrag) )
					{
						return strategy.ProcessKeyBoardItem(node, shift, control);
					}
					else
					{
						return strategy.ProcessKeyBoardItem(node, shift, control, control);
					}
				}
			}

			return false;
		}

		#endregion //SelectNode

		#region OnDragEnter

		protected override void OnDragEnter( DragEventArgs drgevent )
		{
			// Lets the hover timer tick expand nodes for drags that started outside this control,
			// not only for this control's own drags.
			this.isInExternalDragDropOperation = true;

			base.OnDragEnter( drgevent );
		}

		#endregion // OnDragEnter
	
		#region OnDragLeave
		protected override void OnDragLeave(EventArgs e)
		{
			// The finally clears the flag even if the handler throws, so later hover ticks don't
			// act on a finished drag.
			try
			{
				base.OnDragLeave( e );
			}
			finally
			{
				this.isInExternalDragDropOperation = false;
			}
		}
		#endregion //OnDragLeave

		#region OnDragDrop
		protected override void OnDragDrop(DragEventArgs drgevent)
		{
			// Same as OnDragLeave: the flag is cleared even if the drop handler throws.
			try
			{
				base.OnDragDrop( drgevent );
			}
			finally
			{
				this.isInExternalDragDropOperation = false;
			}
		}
		#endregion //OnDragDrop

		#region OnDragOver

		protected override void OnDragOver( DragEventArgs drgevent )
		{
            // Reset the hot tracking node so the hot tracking state doesn't linger.
            //
            if ( null != this.HotTrackingNode )
                this.HotTrackingNode = null;
			
			// Handle auto scrolling during drags.
            //
            if ( this.allowAutoDragScrolling )
            {
                Rectangle controlClientRect = this.DisplayRectangle;
                // DragEventArgs coordinates are in screen space, hence the conversion.
                Point point = this.PointToClient( new Point( drgevent.X, drgevent.Y ) );
                
                if ( this.IsVerticalScrollShown )
                {
                    // The upper zone is limited to the top half. When the threshold exceeds half
                    // the height, the two halves split the control instead of both zones matching.
                    // Example: with Top 0, Bottom 40 and a threshold of 30, Y 10 scrolls up and Y
                    // 25 scrolls down.
                    if ( point.Y >= 0 && point.Y < controlClientRect.Height / 2 &&
                        point.Y < controlClientRect.Top + this.autoDragScrollThreshold )
                    {
                        // Each DragOver event scrolls one small step, so the scroll speed follows
                        // how often DragOver is raised.
                        ScrollbarControl.ScrollVertical( ScrollEventType.SmallDecrement );
                    }
                    else if ( point.Y <= controlClientRect.Bottom &&
                        point.Y > controlClientRect.Bottom - this.autoDragScrollThreshold )
                    {
                        ScrollbarControl.ScrollVertical( ScrollEventType.SmallIncrement );
                    }
                }

                if ( this.IsHorizontalScrollShown )
                {
                    // The same half-width rule applies horizontally.
                    if ( point.X >= 0 && point.X < controlClientRect.Width / 2 &&
                        point.X < controlClientRect.Left + this.autoDragScrollThreshold )
                    {
                        ScrollbarControl.ScrollHorizontal( ScrollEventType.SmallDecrement );
                    }
                    else if ( point.X < controlClientRect.Right &&
                        point.X > controlClientRect.Right - this.autoDragScrollThreshold )
                    {
                        ScrollbarControl.ScrollHorizontal( ScrollEventType.SmallIncrement );
                    }
                }
            }

            //	Handle node expansion/collapsion on hover.
            //
            Point clientPoint = new Point( drgevent.X, drgevent.Y );
            clientPoint = this.PointToClient( clientPoint );
            UltraTreeNode currentHoverNode = this.GetNodeFromPoint( clientPoint );

            // The timer is armed only when the hovered node changes, including a change to null
            // over empty space. The tick checks again that the cursor is still on that node.
            if ( currentHoverNode != this.lastHoverNode )
            {
				// The timer is dropped after every tick. A new one is built here and picks up the
				// current autoDragExpandDelay.
				if ( null == this.dragHoverTimer )
				{
					this.dragHoverTimer = Utilities.CreateTimer();
					this.dragHoverTimerTickHandler = new EventHandler( this.OnDragHoverTimerTick );
					this.dragHoverTimer.Tick += this.dragHoverTimerTickHandler;
					this.dragHoverTimer.Interval = this.autoDragExpandDelay;
				}
                
                this.lastHoverNode = currentHoverNode;
                this.dragHoverTimer.Enabled  = true;
            }
			
			base.OnDragOver( drgevent );
		}

		#endregion // OnDragOver

		// Override mouse wheel messages to implement scrolling.
		#region OnMouseWheel

		protected override void OnMouseWheel( MouseEventArgs e )
		{
			// The finally runs the base handler, and with it the MouseWheel event, even on the
			// early return below.
			try
			{
				// Don't do anything if there are no scroll bars visible.
				if ( this.AllVisibleNodesAreInView )
					return;

				// 120 is one wheel notch, and integer division drops partial notches. A delta
				// under 120 therefore yields the current position. Example: +240 gives 2, a
				// position two above the top node's visible index, and SmallDecrement. -120 gives
				// -1, a position one below, and SmallIncrement.
				int nodes				= e.Delta / 120;

				int scrollPosition		= this.TopNode.VisibleIndex - nodes;
				ScrollEventType  type	= ( nodes < 0 ) 
					? ScrollEventType.SmallIncrement
					: ScrollEventType.SmallDecrement;

				ScrollEventArgs args	= new ScrollEventArgs( type, scrollPosition );

				this.ScrollbarControl.OnVerticalScroll( null, args );
			}
			finally
			{
				base.OnMouseWheel( e );
			}
		}

		#endregion OnMouseWheel 

		#region OnResize

		protected override void OnResize( EventArgs e )
		{			
			base.OnResize (e);

			this.ScrollbarControl.SetVScrollbarDirty( true );
			this.ScrollbarControl.SetHScrollbarDirty( true );

			// During initialization only the dirty flags are set, and no recalculation happens
			// here.
			if ( !this.initializing )
			{
				this.ScrollbarControl.RecalcHScroll();
				this.ScrollbarControl.RecalcVScroll();

                // When everything fits, the first visible node becomes the top node so no scroll
                // offset is left over.
                if ( this.AllVisibleNodesAreInView && this.VisibleNodesArray.Count > 0 )
                    this.TopNode = this.VisibleNodesArray[0] as UltraTreeNode;
			}
		}

		#endregion OnResize

		
		#region IsPointDesignTimeActive
		protected override bool IsPointDesignTimeActive( Point pt )
		{
			UIElement dt = this.ControlUIElement.ElementFromPoint( pt );

			if ( null != dt )
			{
				// Expansion indicators, check boxes and option buttons stay active at design time.
				if (dt is ExpansionIndicatorUIElement || dt.GetAncestor(typeof(OptionButtonUIElement)) != null || dt.GetAncestor(typeof(CheckBoxUIElement)) != null )
					return true;	
			}
			
			return base.IsPointDesignTimeActive( pt );
		}
		#endregion

        #endregion // Infrastructure

		#region ScrollBarLook

		/// <summary>
		/// Determines the look and feel of the control's scrollbars.
		/// </summary>
		/// <remarks>
		/// <seealso cref="ResetScrollBarLook"/>
		/// <seealso cref="ShouldSerializeScrollBarLook"/>
		/// <seealso cref="ScrollBarLook"/>
		/// </remarks>
		[ LocalizedDescription("LD_UltraTree_P_ScrollBarLook")]
		[ LocalizedCategory("LC_Appearance")]
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Infragistics.Win.UltraWinScrollBar.ScrollBarLook ScrollBarLook
		{
			get
			{
				// The look is created on demand, and again if it was disposed. It is wired into
				// the scrollbars and hooked for change notifications only when the scrollbar
				// control already exists.
				if ( null == this.scrollbarLook ||
					this.scrollbarLook.Disposed )
				{
					this.scrollbarLook = new Infragistics.Win.UltraWinScrollBar.ScrollBarLook( this.Appearances );

					if ( null != this.scrollbarControl )
					{
						if ( null != this.ScrollbarControl.VerticalScroll )
							this.ScrollbarControl.VerticalScroll.ScrollBarLook = this.scrollbarLook;

						if ( null != this.ScrollbarControl.HorizontalScroll )
							this.ScrollbarControl.HorizontalScroll.ScrollBarLook = this.scrollbarLook;

						this.scrollbarLook.SubObjectPropChanged += new SubObjectPropChangedHandler( this.SubObjectPropChangeHandler );

						this.scrollbarLook.InitializeAppearances( this.Appearances );
					}
				}

				return this.scrollbarLook;
			}
			set
			{
				if ( this.scrollbarLook == value )
					return;

				// The handler is removed from the old look before replacing it, so it is never
				// hooked twice and the old look stops calling back. A null value clears the
				// scrollbars' look, and the getter creates a new one on the next read.
				if ( null != this.scrollbarLook )
					this.scrollbarLook.SubObjectPropChanged -= new SubObjectPropChangedHandler( this.SubObjectPropChangeHandler );

				this.scrollbarLook = value;

				if ( null != this.scrollbarControl )
				{
					if ( null != this.ScrollbarControl.VerticalScroll )
						this.ScrollbarControl.VerticalScroll.ScrollBarLook = this.scrollbarLook;

					if ( null != this.ScrollbarControl.HorizontalScroll )
						this.ScrollbarControl.HorizontalScroll.ScrollBarLook = this.scrollbarLook;
				}

				if ( null != this.scrollbarLook )
				{
					this.scrollbarLook.SubObjectPropChanged += new SubObjectPropChangedHandler( this.SubObjectPropChangeHandler );

					this.scrollbarLook.InitializeAppearances( this.Appearances );
				}
                
                this.NotifyPropChange( PropertyIds.ScrollBarLook, null );
			}
		}

		#endregion // ScrollBarLook

		#region Font

		/// <summary>
		/// Gets or sets the font that will be used for the nodes' text.
		/// </summary>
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
		#endregion Font

		#region ShouldSerializeScrollBarLook

		/// <summary>
		/// Used by the Visutal Designer to determine if the property should be serialised. (Internal Use Only)
		/// </summary>
		protected bool ShouldSerializeScrollBarLook()
		{
			// Reads the field, not the property, so this check never creates a look.
			return null != this.scrollbarLook &&
				this.scrollbarLook.ShouldSerialize();
		}

		#endregion // ShouldSerializeScrollBarLook

		#region ResetScrollBarLook

		/// <summary>
		/// Resets the <see cref="ScrollBarLook"/> to its default state.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetScrollBarLook( )
		{
			// Does nothing when no look has been created yet.
			if ( null != this.scrollbarLook )
				this.scrollbarLook.Reset();
		}

		#endregion // ResetScrollBarLook

        #region ResetExpansionIndicator


		/// <summary>
		/// Resets the <see cref="UltraTreeNode.ForceSuppresionOfExpansionIndicator"/> on all nodes to false.
		/// </summary>
		public void ResetExpansionIndicator( )
		{
			// Resets every node at every depth, starting from the roots.
			this.ResetExpansionIndicator( this.Nodes, true );
		}

		/// <summary>
		/// Resets the <see cref="UltraTreeNode.ForceSuppresionOfExpansionIndicator"/> on nodes up to the
		/// specified depth.
		/// </summary>
		/// <param name="level">Specifies the depth of the nodes to be reset.</param>
		public void ResetExpansionIndicator( int level )
		{
			// Level 0 resets only the root nodes. A positive level is passed to each root node to
			// reach deeper. A negative level throws.
			if ( level < 0 )
				throw new System.ArgumentException( SR.GetString( "LE_ArgumentException_29" ) );

			int nodesCount = this.Nodes.Count;
			
			for ( int i = 0; i < nodesCount; i++ )
			{
				UltraTreeNode thisNode = this.nodes[i];

				if ( level > 0 )
					thisNode.ResetForceSuppresionOfExpansionIndicator( level );
				else
					thisNode.ForceSuppresionOfExpansionIndicator = false;
			}

			((UIElement)this.UIElement).DirtyChildElements( );
		}

		/// <summary>
		/// Resets the <see cref="UltraTreeNode.ForceSuppresionOfExpansionIndicator"/> on the specified node.
		/// </summary>
		/// <param name="node">Node whose <see cref="UltraTreeNode.ForceSuppresionOfExpansionIndicator"/> is to be reset to false.</param>
		public void ResetExpansionIndicator( UltraTreeNode node )
		{
			if ( null == node )
				throw new System.ArgumentException( SR.GetString( "LE_ArgumentException_30" ) );

			node.ForceSuppresionOfExpansionIndicator = false;

			((UIElement)this.UIElement).DirtyChildElements( );
		}

		/// <summary>
		/// Resets the <see cref="UltraTreeNode.ForceSuppresionOfExpansionIndicator"/> on all nodes.
		/// </summary>
		/// <param name="nodesCollection">Nodes to be reset.</param>
		/// <param name="resetAllDescendants">True to reset all descendants of a specified node, false otherwise.</param>
		public void ResetExpansionIndicator( TreeNodesCollection nodesCollection,
			bool resetAllDescendants )
		{
			if ( null == nodesCollection )
				throw new System.ArgumentException( SR.GetString( "LE_ArgumentException_31" ) );

			for ( int i = 0; i < nodesCollection.Count; i++ )
			{
				UltraTreeNode thisNode = nodesCollection[i];

				// Each node in the collection resets either its whole subtree or only itself. Only
				// the collection's own nodes are visited here.
				if ( resetAllDescendants )
					thisNode.ResetForceSuppresionOfExpansionIndicator();
				else
					thisNode.ForceSuppresionOfExpansionIndicator = false;
			}

			((UIElement)this.UIElement).DirtyChildElements( );
		}

		#endregion ResetExpansionIndicator

		#region OnKeyboardTimerTick

		/// <summary>
		/// Called when the keyboard timer ticks.
		/// </summary>
		protected void OnKeyboardTimerTick( Object sender, EventArgs args )
		{
			// The timer fires once like the drag hover timer: it is stopped, unhooked and
			// released. The search string is emptied, so the next typed key starts from nothing.
			this.keyboardTimer.Enabled = false;
			this.keyboardTimer.Tick -= this.keyboardTimerTickHandler;
			this.keyboardTimer		= null;

			// Reset the search characters.
			//
			this.keyboardSearchString	= "";
		}

		#endregion // OnKeyboardTimerTick

		#region OnDragHoverTimerTick

		/// <summary>
		/// Called when the drag hover timer ticks.
		/// </summary>
		protected void OnDragHoverTimerTick( Object sender, EventArgs args )
		{
			// The timer fires once: it is stopped, unhooked and released, so the next hover change
			// in OnDragOver builds a fresh one.
			this.dragHoverTimer.Enabled  = false;
			this.dragHoverTimer.Tick -= this.dragHoverTimerTickHandler;
            this.dragHoverTimerTickHandler = null;
			this.dragHoverTimer = null;

			// If we're not in a drag-n-drop operation then do nothing.
			//
			if ( !this.dragInProgress && !this.isInExternalDragDropOperation )
				return;

			//	Use the cursor position to get our current location.
			//
			Point dragScreenPoint = System.Windows.Forms.Cursor.Position;
			// A tick carries no drag coordinates, so the current cursor position is used instead.
			// The cursor must still be over the node that armed the timer, and that node must
			// allow expansion on hover.
			dragScreenPoint = this.PointToClient( dragScreenPoint );
			UltraTreeNode currentNode = this.GetNodeFromPoint( dragScreenPoint );

			if ( null != currentNode && currentNode == this.lastHoverNode &&
				currentNode.ShouldExpandOnHover( ) )
			{
				currentNode.Expanded = true;
			}
		}

		#endregion 

        #region ToolTip


		internal ToolTip ToolTip
		{
			get
			{
				if ( null == this.toolTip )
				{
					this.toolTip			= new ToolTip( this );
					this.toolTip.AutoPopDelay	= 5000;
					this.toolTip.InitialDelay	= 0;
					this.toolTip.TopMost		= false;
					this.toolTip.RightMargin	= 2 ;
				}

				return this.toolTip;
			}
		}

        #endregion ToolTip

        #region IsInFullRowSelectMode

        internal bool IsInFullRowSelectMode
        {
            get
            {
                // Full row select takes effect only when neither lines nor root lines are shown.
                return this.FullRowSelect && !this.ShowLines && !this.ShowRootLines;
            }
        }

        #endregion // IsInFullRowSelectMode

		#region OnKeyDownForwarded
		internal void OnKeyDownForwarded(System.Windows.Forms.KeyEventArgs e)
		{
			this.OnKeyDown(e);
		}
		#endregion //OnKeyDownForwarded

		#region AllVisibleNodesAreInView
		
		/// <summary>
		/// Indicates whether all visible nodes are in view.
		/// </summary>
		/// <remarks>
		/// All visible nodes are in view if those nodes take up less space than the
		/// viewable region (the area <b>UltraTree</b> has to show the nodes).
		/// </remarks>
		internal bool AllVisibleNodesAreInView
		{
			get
			{
				// With fewer than two visible nodes this is always true, whatever their height.
				// Otherwise, for example, a viewable height of 200 and a scroll height of 180 give
				// true.
				if ( this.VisibleNodesArray.Count < 2 )
					return true;

				return this.ViewableArea.Height >= this.VisibleNodesManager.ScrollSize.Height;
			}
		}
		#endregion // AllVisibleNodesAreInView

		#region ISilentTextBoxOwner implementation
		void ISilentTextBoxOwner.OnKeyDown( System.Windows.Forms.KeyEventArgs e ) { this.OnKeyDown( e ); }
		void ISilentTextBoxOwner.OnKeyPress( System.Windows.Forms.KeyPressEventArgs e ) { this.OnKeyPress( e ); }
		void ISilentTextBoxOwner.OnKeyUp( System.Windows.Forms.KeyEventArgs e ) { this.OnKeyUp( e ); }
		bool ISilentTextBoxOwner.ShouldProcessDialogKey( System.Windows.Forms.Keys keyData )
		{
			return !this.IsInputKey( keyData );
		}
        #endregion // ISilentTextBoxOwner implementation

		#region IImageListProvider Members

		ImageList IImageListProvider.ImageList
		{
			get { return this.imageList; }
		}

		#endregion IImageListProvider Members
     
		#region Overrides for Scrolling


		internal static bool HasUnmanagedCodeRights
		{
			get
			{
				try 
				{
					// Assert succeeds only if this assembly itself holds the permission, and it
					// stops the stack walk at this frame. The Demand therefore tests this
					// assembly, not its callers. Any exception means no rights.
					SecurityPermission sp = new SecurityPermission(SecurityPermissionFlag.UnmanagedCode);
					sp.Assert();
					sp.Demand();
					return true;
				}
				catch {}

				return false;
			}
		}


		internal static void ApplyTransparentColor( ImageUIElement imageElement, 
			Color transparentColor )
		{
			// Color.Transparent means there is no transparent color. Any other color is mapped to
			// transparent in the image element.
			if ( Color.Transparent != transparentColor )
			{
				System.Drawing.Imaging.ColorMap[ ] colorMaps = new System.Drawing.Imaging.ColorMap[ 1 ];
				colorMaps[0] = new System.Drawing.Imaging.ColorMap( );
				colorMaps[0].NewColor = Color.Transparent;
				colorMaps[0].OldColor = transparentColor;
				imageElement.ColorMaps = colorMaps;
			}
		}

		

		internal VisibleNodesManager VisibleNodesManager
		{
			get
			{
				if ( null == this.visibleNodesManager )
					this.visibleNodesManager = new VisibleNodesManager( this );

				return this.visibleNodesManager;
			}
		}


		internal System.Collections.ArrayList VisibleNodesArray
		{
			get
			{
				return this.VisibleNodesManager.VisibleNodes;
			}
		}

		internal UltraTreeNode TopRootNode
		{
			get
			{
				// Walks up from the top node to its level-0 ancestor. If none is found, the top
				// node itself, or null, is returned.
				if ( this.TopNode != null && 0 == this.TopNode.Level )
				{
					return this.TopNode;
				}

				for( UltraTreeNode tmp = null != this.TopNode ? this.TopNode.Parent : null; tmp != null; tmp = tmp.Parent )
				{
					if ( 0 == tmp.Level )
						return tmp;
				}

				return this.TopNode;
			}
		}


		internal uint VerticalPositionVersion
		{
			get
			{
				return this.verticalPositionVersion;
			}
			set
			{
				this.verticalPositionVersion = value;
			}
		}


		/// <summary>
		/// Updates the cached overall top on the nodes starting with start-index 
		/// and ending with the end index (inclusive).
		/// </summary>
		/// <param name="startIndex">Index of the starting node from which to start updating the cached tops.
		/// This should normally be the visible index of the old top node if scroll position went down and new
		/// node is above old top node or this should be the last visible node's index if scroll position went
		/// up.</param>
		/// <param name="endIndex">Index of the last node whose cached overall top is to be updated. </param>
		internal void CalculateOverallTops( int startIndex, int endIndex )
		{
			// An empty list, a negative start, or an end that is not after the start leaves all
			// cached tops untouched.
			if ( this.VisibleNodesArray.Count == 0 ||
				endIndex <= startIndex ||
				startIndex < 0 )
			{
				return;
			}

			// The node at startIndex must already have a correct OverallTop. It seeds the loop and
			// is not rewritten. endIndex must be below the list count.
			UltraTreeNode prev = this.VisibleNodesArray[ startIndex ] as UltraTreeNode;
			int nextTop = prev.OverallTop + prev.ItemHeightResolved + prev.NodeSpacingAfterResolved;

			for ( int i = startIndex + 1; i <= endIndex; i++ )
			{
				UltraTreeNode node = this.VisibleNodesArray[ i ] as UltraTreeNode;

				// Setting the cached overall top directly rather than via the OverallTop property
				// because we don't want to set a metrics dirty flag on ourselves since the metrics
				// are still valid we just don't have the calculated tops.
				//
				node.cachedOverallTop = nextTop + node.NodeSpacingBeforeResolved;
				node.VerticalPositionVersion = this.VerticalPositionVersion;

				// Example: a seed node at top 100 that is 18 high with 2 spacing after gives
				// nextTop 120. A next node with 3 spacing before gets top 123, and nextTop becomes
				// 143 if that node is also 18 high with 2 spacing after.
				nextTop += node.ItemHeightResolved + node.NodeSpacingAfterResolved;
			}
		}

		// Set when handling vertical scroll events.
		//
		internal bool IsScrollingVertically
		{
			get
			{
				return this.isScrollingVertically;
			}
			set
			{
				this.isScrollingVertically = value;
			}
		}
		
		private void DoVerticalScroll( ScrollEventArgs arg, 
			UltraTreeNode prevTopNode, int prevScrollPos )
		{
			// Does nothing when the position is unchanged. Every other path either repaints
			// everything or moves pixels by the summed node heights.
			if ( arg.NewValue == prevScrollPos )
				return;

			// We can't do optimized scrolling if Appearance will cause the tree to be transparent.
			//
			if ( !this.CanOptimizeVerticalScroll )
			{
				this.UIElement.DirtyChildElements( true );
				return;
			}
			
			switch( arg.Type )
			{
				case ScrollEventType.ThumbPosition:
				case ScrollEventType.EndScroll:
					return;

                // Jumps to the first or last position always repaint all nodes instead of copying
                // pixels.
                case ScrollEventType.First:
                case ScrollEventType.Last:
					this.UIElement.DirtyChildElements( true );
                    break;

				default:
					bool checkBottom = arg.NewValue > prevScrollPos && ! ( arg.NewValue < ( this.VisibleNodesArray.Count - this.ScrollbarControl.LargeVerticalChange ) - 2 /* 2 to account for partial nodes */ );
					bool checkTop = arg.NewValue < prevScrollPos && ! ( arg.NewValue > this.ScrollbarControl.LargeVerticalChange + 2 );

					// Check the bottom/top nodes. If we are scrolling down but the last visible
					// top node less the large change will be same a the new top node, then have
					// to repaint. Same applies when scrolling up.
					//
					if ( checkBottom && arg.NewValue > prevScrollPos || 
						checkTop && arg.NewValue < prevScrollPos )
					{
						this.UIElement.DirtyChildElements( true );
						return;
					}
	
					if ( null == prevTopNode )
						prevTopNode = this.VisibleNodesArray[0] as UltraTreeNode;

                    // Defer painting until the scrolling below is done.
                    //
					this.UIElement.DirtyChildElements(false);
                    // Flushes pending paints so the pixels that ScrollControl copies below are
                    // current. Copying stale pixels would carry them into the moved region.
                    base.Update( );

					Rectangle vpRect = this.ViewableArea;
					Rectangle vpToScroll = vpRect;
					Rectangle entireBoundToScroll = vpRect;
					int scrollOffset = 0;
					int scrollHeight = 0;

					UltraTreeNode _tmpNode = null;

					// Sums the full heights, spacing included, of the nodes that leave the view
					// (scrolling down) or enter it (scrolling up). This is the distance the
					// content moves.
					if ( arg.NewValue > prevScrollPos )
					{
						for ( int i = prevScrollPos; i < arg.NewValue; i++ )
						{
							_tmpNode = this.VisibleNodesArray[ i ] as UltraTreeNode;
							// Scroll by the entire node's height including the node spacing.
							//
							scrollHeight += _tmpNode.ItemHeightResolvedWithSpacing;
						}
					}
					else
					{
						for ( int i = arg.NewValue; i < prevScrollPos; i++ )
						{
							_tmpNode = this.VisibleNodesArray[ i ] as UltraTreeNode;
							// Scroll by the entire node's height including the node spacing.
							//
							scrollHeight += _tmpNode.ItemHeightResolvedWithSpacing;
						}
					}

					// The offset is negative when scrolling down, so the content moves up.
					// Example: going from position 5 to 7, with nodes 5 and 6 each 20 pixels high,
					// gives scrollHeight 40 and scrollOffset -40.
					scrollOffset = arg.NewValue <= prevScrollPos ? scrollHeight : -scrollHeight;
				
					vpToScroll.Offset( 0, scrollOffset );

					// Do not allow scrolling outside the viewable region.
					//
					vpToScroll = Rectangle.Intersect( vpToScroll, vpRect );

					// When content moves up, the exposed strip is at the bottom. Otherwise it
					// stays at the top, where entireBoundToScroll already starts. Continuing the
					// example, a viewable area with Bottom 300 gives a strip from Y 260 that is 40
					// pixels high.
					if ( scrollOffset < 0 )
					{
						entireBoundToScroll.Y = this.ViewableArea.Bottom - scrollHeight;
					} 

					entireBoundToScroll.Height = scrollHeight;

					Rectangle updateRect;

					updateRect = new Rectangle();

					base.ScrollControl( 0, scrollOffset, vpRect, vpToScroll, ref updateRect, 
						true, true, true, (short)0 ); 

					// Only the exposed strip is invalidated, because ScrollControl already moved
					// the rest of the view. The Update below paints the strip at once.
					this.Invalidate( entireBoundToScroll );

					base.Update();

					break;
			}

		}

		
		/// <summary>
		/// Returns true if we can do optimized scrolling by repainting just the new locations the 
		/// nodes get scrolled to rather then having to repaint all the nodes.
		/// </summary>
		internal bool CanOptimizeVerticalScroll
		{
			get
			{
				// If there is no appearance object then there is no reason we would want to 
				// do a vertical scroll the normal way causing a paint of the entire tree.
				//
				if ( !this.HasAppearance )
					return true;

				// Copying pixels moves the background along with the nodes. So only a background
				// that is constant along Y can be copied, and an image background cannot.
				if ( null != this.Appearance.ImageBackground )
					return false;

				// Horizontal gradients vary only with X, so rows copied vertically still match.
				// Other gradient styles are accepted only when BackColor2 is empty.
				switch ( this.Appearance.BackGradientStyle )
				{
					case GradientStyle.Default :
					case GradientStyle.None :
					case GradientStyle.Horizontal : 
					case GradientStyle.HorizontalBump :
						return true;
				}
				if (this.Appearance.BackColor2.Equals( Color.Empty )) 
					return true; 
				return false;
			}
		}	


		#endregion

        #region VerifyTopNode


		internal void VerifyTopNode( int lastTopNodeVisibleIndex )
		{
			// The finally below syncs the scroll position with the top node even if a step here
			// throws. It uses 0 when there is no top node.
			try
			{
				// If all nodes are in view then make the top node the first visible node
				// to avoid any weird scrolling effects that can occur when you have a height
				// limit on the control such that there is a fractional amount of a node we 
				// can't display cause that fraction happens to end up in the center making
				// it impossible to scroll to the top or bottom.
				//
				if ( this.AllVisibleNodesAreInView && this.VisibleNodesArray.Count > 0 )
					this.TopNode = this.VisibleNodesArray[0] as UltraTreeNode;
				
				if ( null != this.TopNode &&
					this.TopNode.VisibleIndex > -1 && 
					this.TopNode.VisibleIndex < this.VisibleNodesArray.Count )
				{
					// The top node is valid.
					//
					return;
				}
			
				// An empty list clears the top node. Otherwise the node at the previous top's
				// index is used while that index is in range, and the first node is used when it
				// is not.
				if ( 0 == this.VisibleNodesArray.Count )
				{
					this.TopNode = null;
				}
				else if ( lastTopNodeVisibleIndex >= 0 && lastTopNodeVisibleIndex < this.VisibleNodesArray.Count )
				{
					if ( null == this.TopNode || this.TopNode.VisibleIndex != lastTopNodeVisibleIndex )
						this.TopNode = this.VisibleNodesArray[lastTopNodeVisibleIndex] as UltraTreeNode;
				}
				else
				{
					this.TopNode = this.VisibleNodesArray[0] as UltraTreeNode;
				}
			}
			finally
			{
				// Set the scroll position to the visible index of the TopNode.
				//
				this.ScrollbarControl.VScrollPosition = null != this.TopNode ? this.TopNode.VisibleIndex : 0;
			}
		}

		#endregion VerifyTopNode

		#region IsOnNodePropertyEditor

		internal bool IsOnNodePropertyEditor
		{
			get
			{
				return this.isOnNodePropertyEditor;
			}
			set 
			{
				this.isOnNodePropertyEditor = value;
			}
		}

		#endregion IsOnNodePropertyEditor

		#region ShowingTipForNode


		internal UltraTreeNode ShowingTipForNode
		{
			get
			{
				return this.showingTipForNode;
			}
			set
			{
				this.showingTipForNode = value;
			}
		}

		#endregion ShowingTipForNode

		#region SerializationHelper
		protected internal virtual void SerializationHelper(
			System.Runtime.Serialization.SerializationInfo info, 
			System.Runtime.Serialization.StreamingContext context )
		{
			// Each property is written only when its ShouldSerialize method says so. Fields are
			// read directly, so no lazily created object is built just to save it. The string
			// names are the keys stored in info, and renaming one changes the saved data.
			if (this.ShouldSerializeAllowAutoDragScrolling())
				Utils.SerializeProperty( info, "AllowAutoDragScrolling", this.allowAutoDragScrolling );

			if (this.ShouldSerializeAllowKeyboardSearch())
				Utils.SerializeProperty( info, "AllowKeyboardSearch", this.allowKeyboardSearch );

			if (this.ShouldSerializeAppearance())
				Utils.SerializeProperty( info, "Appearance", this.appearanceHolder );

			if (this.ShouldSerializeAppearances())
				Utils.SerializeProperty( info, "Appearances", this.appearances );

			if (this.ShouldSerializeAutoDragExpandDelay())
				Utils.SerializeProperty( info, "AutoDragExpandDelay", this.autoDragExpandDelay );

			if (this.ShouldSerializeBorderStyle())
				Utils.SerializeProperty( info, "BorderStyle", this.borderStyle );

			if (this.ShouldSerializeExpansionIndicatorColor())
				Utils.SerializeProperty( info, "ExpansionIndicatorColor", this.expansionIndicatorColor );

			if (this.ShouldSerializeFullRowSelect())
				Utils.SerializeProperty( info, "FullRowSelect", this.fullRowSelect );

			if (this.ShouldSerializeHideSelection())
				Utils.SerializeProperty( info, "HideSelection", this.hideSelection );

			if (this.ShouldSerializeImagePadding())
				Utils.SerializeProperty( info, "ImagePadding", this.imagePadding);

            if (this.ShouldSerializeImageTransparentColor())
				Utils.SerializeProperty( info, "ImageTransparentColor", this.imageTransparentColor );

			if (this.ShouldSerializeIndent())
				Utils.SerializeProperty( info, "Indent", this.indent );

			if (this.ShouldSerializeLeftImagesSize())
				Utils.SerializeProperty( info, "LeftImagesSize", this.leftImagesSize );

			if (this.ShouldSerializeNodeConnectorColor())
				Utils.SerializeProperty( info, "NodeConnectorColor", this.nodeConnectorColor );

			if (this.ShouldSerializeNodeConnectorStyle())
				Utils.SerializeProperty( info, "NodeConnectorStyle", this.nodeConnectorStyle );

			if (this.ShouldSerializeNodeLevelOverrides())
				Utils.SerializeProperty( info, "NodeLevelOverrides", this.nodeLevelOverrides );

			if (this.ShouldSerializeNodes())
				Utils.SerializeProperty( info, "Nodes", this.nodes ); 

			if (this.ShouldSerializeOverride())
				Utils.SerializeProperty( info, "Override", this.overrideObj );

			if (this.ShouldSerializePathSeparator())
				Utils.SerializeProperty( info, "PathSeparator", this.pathSeparator );

			if (this.ShouldSerializeRightImagesSize())
				Utils.SerializeProperty( info, "RightImagesSize", this.rightImagesSize );

			if (this.ShouldSerializeScrollable())
				Utils.SerializeProperty( info, "Scrollable", this.scrollable );

			if (this.ShouldSerializeScrollBarLook())
				Utils.SerializeProperty( info, "ScrollBarLook", this.scrollbarLook );

			if (this.ShouldSerializeShowLines())
				Utils.SerializeProperty( info, "ShowLines", this.showLines );

			if (this.ShouldSerializeShowRootLines())
				Utils.SerializeProperty( info, "ShowRootLines", this.showRootLines );

		}


		#endregion SerializationHelper

		#region MouseDownTimer
		internal Timer MouseDownTimer
		{
			get
			{
				if (this.mouseDownTimer == null)
					this.mouseDownTimer = Utilities.CreateTimer();

				return this.mouseDownTimer;
			}
		}
		#endregion MouseDownTimer

		#region Dispose

		protected override void Dispose( bool disposing )
		{
			if ( disposing )
			{
				// Timers are disabled before disposal so that no further tick runs.
				if ( null != this.mouseDownTimer )
				{
					this.mouseDownTimer.Enabled = false;
					this.mouseDownTimer.Dispose( );
					this.mouseDownTimer = null;
				}

				if ( null != this.keyboardTimer )
				{
					this.keyboardTimer.Enabled = false;
					this.keyboardTimer.Dispose( );
					this.keyboardTimer = null;
				}

				if ( null != this.dragHoverTimer )
				{
					this.dragHoverTimer.Enabled = false;
					this.dragHoverTimer.Dispose( );
					this.dragHoverTimer = null;
				}

				if ( null != this.labelEditNode )
				{
					this.labelEditNode.Dispose( );
					this.labelEditNode = null;
				}
			}

			base.Dispose( disposing );
		}

		#endregion // Dispose

		#region MetricsVersion

		internal int MetricsVersion
		{
			get
			{
				return this.metricsVersion;
			}
		}
	
		internal void BumpMetricsVersion()
		{
			this.metricsVersion++;
		}
		#endregion MetricsVersion

		#region LabelEditNode
		internal LabelEditNodeBase LabelEditNode
		{
			get
			{
				if (this.labelEditNode == null)
				{
					// The permission check picks the editing class once. The result is cached for
					// the life of the control.
					if (UltraTree.HasUnmanagedCodeRights)
						this.labelEditNode = new LabelEditNode(this);
					else
						this.labelEditNode = new LabelEditNodeBase(this);
				}

				return this.labelEditNode;
			}
		}
		#endregion LabelEditNode

		
		#region OnBeginInit
		
		/// <summary>
		/// Called when BeginInit method is invoked.
		/// </summary>
		protected virtual void OnBeginInit( )
		{
		}
		#endregion OnBeginInit

		#region OnEndInit
		
		/// <summary>
		/// Called when EndInit method is invoked.
		/// </summary>
		protected virtual void OnEndInit( )
		{
		}

		#endregion OnEndInit

		#region DefaultEditor
		internal EmbeddableEditorBase DefaultEditor
		{
			get
			{
				// The default editor is rebuilt if it was disposed, so callers never get a
				// disposed instance from here.
				if (this.defaultEditor == null || this.defaultEditor.Disposed)
				{
					this.defaultEditor = new EditorWithText(this.EditorOwner);
				}

				return this.defaultEditor;
			}
		}
		#endregion DefaultEditor

		#region EditorResolved

		/// <summary>
		/// The resolved editor - returns an override editor if one exists, otherwise a default editor
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public EmbeddableEditorBase EditorResolved
		{
			get
			{
				EmbeddableEditorBase resolvedEditor = null;

				if (this.HasOverride)
				{
					resolvedEditor = this.overrideObj.EditorResolved;

					if (resolvedEditor != null)
						return resolvedEditor;
				}

				// With no override editor and no ink provider on the UI element, this returns
				// null, so callers must handle null.
				if (this.UIElement.GetInkProvider() == null)
					return null;

				return this.DefaultEditor;
			}
		}
		#endregion EditorResolved

		#region EditorOwner
		internal UltraTree.UltraTreeEditorOwner EditorOwner
		{
			get
			{
				if (this.editorOwner == null)
					this.editorOwner = new UltraTree.UltraTreeEditorOwner(this);

				return this.editorOwner;
			}
		}
		#endregion EditorOwner

		#region IsDesignMode

		internal bool IsDesignMode
		{
			get
			{
				return base.DesignMode;
			}
		}

		#endregion // IsDesignMode 

		#region UnHookFromEditorEvents

		internal void UnHookFromEditorEvents( Infragistics.Win.EmbeddableEditorBase editor )
		{
			if ( null == editor )
				return;

			// Unhook from the events hooked up in HookIntoEditorEvents
			editor.BeforeEnterEditMode -= new System.ComponentModel.CancelEventHandler(this.OnEditor_BeforeEnterEditMode);
			editor.AfterEnterEditMode -= new System.EventHandler(this.OnEditor_AfterEnterEditMode);
			editor.BeforeExitEditMode -= new BeforeExitEditModeEventHandler(this.OnEditor_BeforeExitEditMode);
			editor.AfterExitEditMode -= new System.EventHandler(this.OnEditor_AfterExitEditMode);
			editor.KeyDown -= new KeyEventHandler(this.OnEditor_KeyDown);
			editor.KeyPress -= new KeyPressEventHandler(this.OnEditor_KeyPress);
			editor.KeyUp -= new KeyEventHandler(this.OnEditor_KeyUp);
			editor.ValueChanged -= new System.EventHandler(this.OnEditor_ValueChanged);
		}

		#endregion // UnHookFromEditorEvents

		#region HookIntoEditorEvents

		internal void HookIntoEditorEvents( Infragistics.Win.EmbeddableEditorBase editor )
		{
			if (editor == null)
				return;

			// Must list the same handlers as UnHookFromEditorEvents. Removing a new delegate
			// instance works because delegates compare by target and method.
			editor.BeforeEnterEditMode += new System.ComponentModel.CancelEventHandler(this.OnEditor_BeforeEnterEditMode);
			editor.AfterEnterEditMode	+= new System.EventHandler(this.OnEditor_AfterEnterEditMode);
			editor.BeforeExitEditMode	+= new BeforeExitEditModeEventHandler(this.OnEditor_BeforeExitEditMode);
			editor.AfterExitEditMode	+= new System.EventHandler(this.OnEditor_AfterExitEditMode);
			editor.KeyDown += new KeyEventHandler(this.OnEditor_KeyDown);
			editor.KeyPress += new KeyPressEventHandler(this.OnEditor_KeyPress);
			editor.KeyUp += new KeyEventHandler(this.OnEditor_KeyUp);
			editor.ValueChanged += new System.EventHandler(this.OnEditor_ValueChanged);
		}
		#endregion HookIntoEditorEvents

		#region OnEditor_KeyDown

		internal void OnEditor_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			// This recorded key data is reset to 0 when editing starts.
			lastEditorKeyDownKeyData = e.KeyData;

			// Calls the base class directly, skipping any OnKeyDown override on this class, unlike
			// OnKeyDownForwarded.
			base.OnKeyDown(e);

			if (e.Handled)
				return;
		}
		#endregion OnEditor_KeyDown

		#region OnEditor_KeyPress

		internal void OnEditor_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			base.OnKeyPress(e);

			if (e.Handled)
				return;
		}
		#endregion OnEditor_KeyPress

		#region OnEditor_KeyUp

		internal void OnEditor_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			base.OnKeyUp(e);
			
			if (e.Handled)
				return;
		}
		#endregion OnEditor_KeyUp

		#region OnEditor_AfterEnterEditMode

		internal void OnEditor_AfterEnterEditMode(object sender, System.EventArgs e)
		{
			// Clears the key recorded in OnEditor_KeyDown, so a key pressed before this edit
			// session isn't read as part of it.
			this.lastEditorKeyDownKeyData = 0;
		}
		#endregion OnEditor_AfterEnterEditMode

		#region OnEditor_BeforeEnterEditMode

		internal void OnEditor_BeforeEnterEditMode(object sender, System.ComponentModel.CancelEventArgs e)
		{		
		}
		#endregion OnEditor_BeforeEnterEditMode

		#region OnEditor_BeforeExitEditMode

		internal void OnEditor_BeforeExitEditMode(object sender, BeforeExitEditModeEventArgs e)
		{
			// An editor that closes by itself ends the tree's edit, cancelling it when changes are
			// not applied. The inEndEdit check keeps EndEdit from running again when the tree's
			// own EndEdit is what closes the editor.
			if (!this.inEndEdit && this.ActiveNode != null && this.ActiveNode.IsEditing)
				this.EndEdit(this.ActiveNode, !e.ApplyChanges, false);

			if (this.ActiveNode != null)
			{
				// The node's size is recalculated and its parent's child elements are rebuilt now,
				// so the node fits its final text.
				this.ActiveNode.RecalcSize = true;
				UIElement uiElement = this.ActiveNode.UIElement;

				if (uiElement != null)
				{
					uiElement.Parent.DirtyChildElements(true);
					uiElement.Parent.VerifyChildElements(true);
				}
			}
		}
		#endregion OnEditor_BeforeExitEditMode

		#region OnEditor_ValueChanged

		private void OnEditor_ValueChanged(object sender, System.EventArgs e)
		{
			if (this.ActiveNode != null)
			{
				// The size is recalculated on each value change so the node follows the typed
				// text. Layout is only marked dirty here, not rebuilt.
				this.ActiveNode.RecalcSize = true;
				UIElement uiElement = this.ActiveNode.UIElement;

				if (uiElement != null)
					uiElement.Parent.DirtyChildElements(true);
			}
		}
		#endregion OnEditor_ValueChanged
	}
    
	#endregion
}
