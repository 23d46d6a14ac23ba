using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using System.Collections;
using System.Reflection;
using System.Drawing.Printing;
using System.Security.Permissions;
using Infragistics.Win.UltraWinTree;
using Infragistics.Win;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinTree
{
	/// <summary>
	/// Represents a tree control that contains hierarchical data.
	/// </summary>
	public partial class UltraTree : UltraControlBase, Infragistics.Shared.IUltraLicensedComponent, ISelectionManager, System.ComponentModel.ISupportInitialize, IScrollableControl, ISilentTextBoxOwner, IImageListProvider
	{
		#region Public Properties

		/// <summary>
		/// Returns a value that determines if the <see cref="NodeConnectorColor"/> property should be serialized.
		/// </summary>
		/// <returns>True if the <see cref="NodeConnectorColor"/> should be serialized.</returns>
		protected bool ShouldSerializeNodeConnectorColor()
		{	
			return this.nodeConnectorColor != System.Drawing.SystemColors.ControlDark;
		}

		/// <summary>
		/// Resets the <see cref="NodeConnectorColor"/> back to its default value
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetNodeConnectorColor()
		{	
			this.NodeConnectorColor = System.Drawing.SystemColors.ControlDark;

			// Notifies after the reset even when the color was already ControlDark.
			this.NotifyPropChange( PropertyIds.NodeConnectorColor );		
		}

		/// <summary>
		/// Specifies the border style of the node connector lines.
		/// </summary>
		[LocalizedDescription("LD_UltraTree_P_NodeConnectorStyle")]
		[LocalizedCategory("LC_Appearance")]
		public NodeConnectorStyle NodeConnectorStyle
		{
			get
			{
				return this.nodeConnectorStyle;
			}
			set
			{
				if ( value != this.nodeConnectorStyle )
				{
					if ( !Enum.IsDefined( typeof(NodeConnectorStyle), value ))
					{
						throw new System.ComponentModel.InvalidEnumArgumentException(SR.GetString("LE_V3_Exception_45"),(int)value, typeof(NodeConnectorStyle));
					}

					this.nodeConnectorStyle = value;

					this.NotifyPropChange( PropertyIds.NodeConnectorStyle );
				}
			}
		}

		/// <summary>
		/// Returns a value that determines if the <see cref="NodeConnectorStyle"/> property should be serialized.
		/// </summary>
		/// <returns>True if the <see cref="NodeConnectorStyle"/> will be serialized.</returns>
		protected bool ShouldSerializeNodeConnectorStyle()
		{
			return ( this.nodeConnectorStyle != NodeConnectorStyle.Default );
		}

		/// <summary>
		/// Resets the <see cref="NodeConnectorStyle"/> back to its default value
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetNodeConnectorStyle()
		{
			// The setter notifies only when the value changes. The extra call below means a reset
			// always notifies, even when the style was already the default.
			this.NodeConnectorStyle = NodeConnectorStyle.Default;

			this.NotifyPropChange( PropertyIds.NodeConnectorStyle );
		}

		/// <summary>
		/// Internal function to get <see cref="NodeConnectorStyle"/> border style
		/// </summary>
		internal UIElementBorderStyle NodeConnectorBorderStyle
		{
			get
			{
				// The cast relies on NodeConnectorStyle values matching UIElementBorderStyle
				// values. Dashed and Dotted are drawn as InsetSoft and RaisedSoft, and Default is
				// drawn as Solid.
				UIElementBorderStyle retVal = (UIElementBorderStyle)this.nodeConnectorStyle;

				switch ( retVal )
				{
					case UIElementBorderStyle.Dashed:
						retVal = UIElementBorderStyle.InsetSoft;
						break;

					case UIElementBorderStyle.Dotted:
						retVal = UIElementBorderStyle.RaisedSoft;
						break;

					case UIElementBorderStyle.Default:
						retVal = UIElementBorderStyle.Solid;                     
						break;
				}

				return retVal;
			}
		}

		internal int NextNodeIndex 
		{ 
			get 
			{ 
				return this.nextNodeIndex; 
			} 
			set 
			{ 
				this.nextNodeIndex = value; 
			} 
		}

		internal void ResetNextNodeIndex()
		{ 
			this.nextNodeIndex = 0; 
		}

		#endregion Public Properties

		#region Mouse Overrides

		/// <summary>
		/// Ends editing when the control is left.
		/// </summary>
		/// <param name="e">The event arguments.</param>
		protected override void OnLeave( EventArgs e )
		{
			base.OnLeave(e);

			this.InternalLostFocus();
		}

		/// <summary>
		/// Ends the edit of the active node when another node is clicked and prepares
		/// the edit timer when an already selected node's text is clicked.
		/// </summary>
		/// <param name="e">The mouse event arguments.</param>
		protected override void OnMouseDown( MouseEventArgs e )
		{
			try
			{
				Infragistics.Win.UIElement element = this.UIElement.ElementFromPoint( new Point( e.X, e.Y ) );

				if ( element != null )
				{
					bool editEnded = false;

					NodeSelectableAreaUIElement selectableArea = element.GetAncestor( typeof(NodeSelectableAreaUIElement) ) as NodeSelectableAreaUIElement;

					UltraTreeNode node = null;

					if ( selectableArea != null )
						node = selectableArea.Node;

					if ( this.ActiveNode != null && this.ActiveNode.IsEditing )
					{
						// A click outside any node, or on a different node, commits the edit in
						// progress.
						if ( selectableArea == null || node != this.ActiveNode )
						{
							this.EndEdit( this.ActiveNode, false );
							editEnded = true;
						}
					}

					if ( selectableArea != null )
					{
						if ( node != this.ActiveNode || !editEnded )
						{
							if ( element.GetAncestor( typeof(NodeTextUIElement) ) != null ||
								element.GetAncestor( typeof(EmbeddableUIElementBase) ) != null )
							{
								// The edit timer is armed only for a single click on the text of a
								// node that is already selected, with neither Ctrl nor Shift down.
								// Any other click on the text stops the timer.
								if ( this.selectedNodes != null && 
									this.selectedNodes.Contains( node ) &&
									e.Clicks == 1 &&
									( Control.ModifierKeys & Keys.Control ) != Keys.Control &&
									( Control.ModifierKeys & Keys.Shift ) != Keys.Shift )
								{
									node.OKToStartTimer = true;
								}
								else
								{
									node.StopMouseTimer();
								}
							}
						}
					}
				}
			}
			finally
			{
				// Called in a finally block so the base handler still runs if ending the edit
				// throws.
				base.OnMouseDown(e);
			}
		}

		/// <summary>
		/// Resets the drag flag when the mouse moves.
		/// </summary>
		/// <param name="e">The mouse event arguments.</param>
		protected override void OnMouseMove( MouseEventArgs e )
		{
			this.dragInProgress = false;

			base.OnMouseMove(e);
		}

		#endregion Mouse Overrides

		#region Public Methods

		#region Collapse All
		/// <summary>
		/// Collapses all nodes in current <see cref="TreeNodesCollection"/>.
        /// </summary>
        /// <remarks>
        /// <seealso cref="ExpandAll()"/>
        /// <seealso cref="UltraTreeNode.Expanded"/>
        /// </remarks>
		public void CollapseAll( )
		{
			this.VisibleNodesManager.IsDirty = true;

			this.InternalExpandNodesCollection( this.nodes, false );
            
			// The old top node may now sit under a collapsed parent, so the view goes back to the
			// first root node. It becomes null when there are no roots.
			this.TopNode = (this.Nodes.Count > 0) ? this.Nodes[0] : null;
		}

		#endregion Collapse All

		#region Expand All

		/// <summary>
		/// Expands tree nodes
		/// </summary>
		/// <param name="expand">Determines which nodes are expanded.</param>
		public void ExpandAll( ExpandAllType expand )
		{		
			// If there are no nodes, then nothing to do
			//
			if ( this.Nodes.Count == 0 )
				return;

			this.VisibleNodesManager.IsDirty = true;

			this.Nodes.ExpandAll( expand );

			// Dirty the whole element tree.
			//
			this.UIElement.DirtyChildElements(true);

			// Do this to cause recalc of viewable area
			base.Update();
			
			// Runs after Update so VisibleIndex reflects the newly expanded nodes.
			this.ScrollbarControl.VScrollPosition = this.TopNode.VisibleIndex; 
		}

		/// <summary>
		/// Expands tree nodes which have child nodes
		/// </summary>
		public void ExpandAll()
		{
			this.ExpandAll( ExpandAllType.OnlyNodesWithChildren );
		}

		/// <summary>
		/// Internal function to expand or collapse nodes in given nodes collection
		/// </summary>
		/// <param name="nodes">The nodes to expand or collapse, including their descendants.</param>
		/// <param name="expand">True to expand, false to collapse.</param>
		internal void InternalExpandNodesCollection(TreeNodesCollection nodes, bool expand)
		{
			if(nodes == null)
				return;
			// Each node is set before its children are visited. The recursion is as deep as the
			// tree.
			for(int i=0; i < nodes.Count; i++)
			{
				if(expand)
					nodes[i].Expanded=true;
				else
					nodes[i].Expanded=false;
				if(nodes[i].HasNodes == true)
					InternalExpandNodesCollection(nodes[i].Nodes, expand);
			}
			return;
		}

		#endregion Expand All

		/// <summary>
		/// Repaints the selection when the control gets the focus.
		/// </summary>
		/// <param name="e">The event arguments.</param>
		protected override void OnGotFocus( EventArgs e )
		{
			// Repaint so the selection highlight reflects the focus state.
			if ( this.hideSelection && this.selectedNodes != null &&
				this.SelectedNodes.Count > 0)
			{
				this.Invalidate();
			}

			base.OnGotFocus(e);
		}

		/// <summary>
		/// Raised when the tree has lost the focus.
		/// </summary>
		/// <param name="e">The event arguments.</param>
		protected override void OnLostFocus(EventArgs e)
		{	
			base.OnLostFocus(e);

			// If this came about by moving the current node into edit mode
			// while in a BeginEdit call, ignore this lost focus event.
			//
			if ( this.inBeginEdit )
				return;

			// Don't commit the end edit if the focus moved to a form
			// related to the active form.
			//
			bool ignoreLostFocus = true;
			try
			{
				ignoreLostFocus = Utilities.IsActiveFormRelated( this );
			}
			catch
			{			
			}

			if ( ignoreLostFocus == false )
				this.InternalLostFocus();
		}
		internal void InternalLostFocus()
		{
			// Do not end the edit if we're in the middle of ending the edit.
			//
			if ( this.InEndEdit == false )
			{
				UltraTreeNode node = this.ActiveNode;

				if ( node != null && node.IsEditing == true )
				{
					this.EndEdit(node, false);
				}

			} // if ( !this.InEndEdit )


			// Repaint so the selection highlight reflects the focus state.
			if ( this.hideSelection && this.selectedNodes != null &&
				this.SelectedNodes.Count > 0)
			{
				this.Invalidate();
			}
		}

		#endregion Public Methods

		#region AutoSize Related

		#region ImageSizeResolved

		internal System.Drawing.Size ImageSizeResolved
		{
			get
			{
				if ( this.HasOverride && this.overrideObj.ShouldSerializeImageSize() )
					return this.overrideObj.ImageSize;

				return new System.Drawing.Size(
					UltraTree.DEFAULT_IMAGES_SIZE,
					UltraTree.DEFAULT_IMAGES_SIZE );
			}
		}

		
		#endregion ImageSizeResolved

		#region ReserveCheckBoxSpaceResolved
		
		internal bool ReserveCheckBoxSpaceResolved
		{
			get
			{
				// Only an override explicitly set to True reserves the space. Default, False, or
				// no override all give false.
				if ( this.HasOverride )
				{
					if ( this.overrideObj.ShouldSerializeReserveCheckBoxSpace() )
					{
						if ( this.overrideObj.ReserveCheckBoxSpace == DefaultableBoolean.True )
							return true;

						return false;
					}
				}

				return false;
			}
		}

		#endregion ReserveCheckBoxSpaceResolved

		#region ReserveImageSpaceResolved

		internal bool ReserveImageSpaceResolved
		{
			get
			{
				if ( this.HasOverride )
				{
					if ( this.overrideObj.ShouldSerializeReserveImageSpace() )
					{
						if ( this.overrideObj.ReserveImageSpace == DefaultableBoolean.True )
							return true;

						return false;
					}
				}
				return false;
			}
		}
		

		#endregion ReserveImageSpaceResolved

		#region SortResolved

		internal SortType SortResolved
		{
			get
			{
				if ( this.HasOverride && this.overrideObj.ShouldSerializeSort() )
					return this.overrideObj.Sort;

				return SortType.None;
			}
		}

		#endregion SortResolved
		#region SortComparerResolved

		internal IComparer SortComparerResolved
		{
			get
			{
				if ( this.HasOverride && this.overrideObj.ShouldSerializeSort() )
					return this.overrideObj.SortComparer;

				return null;
			}
		}

		#endregion SortComparerResolved

		#region NodeStyleResolved

		internal NodeStyle NodeStyleResolved
		{
			get
			{
				if ( this.HasOverride && this.overrideObj.ShouldSerializeNodeStyle() )
					return this.overrideObj.NodeStyle;

				return NodeStyle.Standard;
			}
		}
		#endregion NodeStyleResolved

		internal int RightMostNodePosition
		{
			get
			{
				return this.VisibleNodesManager.ScrollSize.Width;
			}
		}

		#endregion AutoSize Related

		#region ScrollBar Related

		internal bool IsVerticalScrollShown
		{
			get
			{
				if ( this.Scrollable == Scrollbar.Show )
					return true;

				if ( this.Scrollable == Scrollbar.Hide )
					return false;

				if ( this.Scrollable == Scrollbar.ShowIfNeeded &&
					this.AllVisibleNodesAreInView == false )
					return true;
				return false;
			}
		}

		internal bool IsHorizontalScrollShown
		{
			get
			{
				if ( this.Scrollable == Scrollbar.Show )
					return true;

				if ( this.Scrollable == Scrollbar.Hide )
					return false;

				if ( this.Scrollable == Scrollbar.ShowIfNeeded )
				{
					int offSet = 0;
					if ( this.IsVerticalScrollShown )
						offSet = this.ScrollbarControl.VScrollRect.Width;

					// The vertical scrollbar takes up width, so it counts against the room
					// available. When the two are exactly equal, the horizontal bar is still
					// shown.
					if ( this.RightMostNodePosition + offSet >= this.UIElement.RectInsideBorders.Width )
						return true;
				}
				
				return false;
			}
		}

		internal void ShowScrollBar( ScrollBarType scrollBarType, bool show )
		{
			// Only show the scrollbar if the control allows them.
			//
			if ( scrollBarType == ScrollBarType.vertical )
			{
				if ( this.recalcVScrollbars )
					this.ScrollbarControl.ShowVerticalScroll( show );
			}
			else if ( scrollBarType == ScrollBarType.horizontal )
			{
				if ( this.recalcHScrollbars )
					this.ScrollbarControl.ShowHorizontalScroll( show );
			}
			else
				throw new System.ArgumentException( SR.GetString("LE_ArgumentException_27") );
		}

		bool IScrollableControl.IsScrollShown(ScrollBarType scrollBarType)
		{
			if ( scrollBarType == ScrollBarType.vertical )
				return this.IsVerticalScrollShown;
			else if ( scrollBarType == ScrollBarType.horizontal )
				return this.IsHorizontalScrollShown;
			else
				throw new System.ArgumentException( SR.GetString("LE_ArgumentException_27") );
		}

		void IScrollableControl.DirtyControl()
		{
			// Scrolling vertically doesn't change the size or position information,
			// so the child elements aren't dirtied recursively then.
			//
			this.UIElement.DirtyChildElements( !this.IsScrollingVertically );
		}

		Rectangle IScrollableControl.RectInsideBorders
		{
			get
			{
				// If the ui element has no size, use the bounds rect.

				Rectangle availableRect = this.UIElement.RectInsideBorders;

				// Before the element has been laid out, its rectangle can be empty, so the control
				// bounds are used instead.
				if ( availableRect.Height > 0 && availableRect.Width > 0 )
					return availableRect;

				return this.Bounds;
			}
		}

		int IScrollableControl.MaxSize(ScrollBarType scrollBarType)
		{
			if ( scrollBarType == ScrollBarType.vertical )
			{
				if ( this.VisibleNodesArray != null && this.VisibleNodesArray.Count > 0)
				{
					if ( this.AllVisibleNodesAreInView)
						return 0;
					else
						return this.VisibleNodesArray.Count + ((IScrollableControl)this).LargeChange(scrollBarType) -2;
				}
				else
					return 0; 
			}
			else if ( scrollBarType == ScrollBarType.horizontal )
				return this.VisibleNodesManager.ScrollSize.Width;
			else
				throw new System.ArgumentException( SR.GetString("LE_ArgumentException_27") );
		}

		int IScrollableControl.MinSize(ScrollBarType scrollBarType)
		{
			// The minimum vertical size is one node, and the minimum horizontal size is
			// DEFAULT_IMAGES_SIZE pixels.
			if ( scrollBarType == ScrollBarType.vertical )
				return 1;
			else
				return UltraTree.DEFAULT_IMAGES_SIZE;
		}

		int IScrollableControl.LargeChange(ScrollBarType scrollBarType)
		{
			if ( scrollBarType == ScrollBarType.vertical )
			{
				// The large change is based on the viewable area, which is
				// the space that we are allowed to draw in.
				//
				Rectangle largeChangeRect = this.ViewableArea;

				// If there is no height, then we have no viewable nodes.
				//
				if ( largeChangeRect.Height == 0 )
					return 0;

				int averageHeight = this.AverageNodeHeight;

				// Number of whole average-height nodes that fit in the viewable area. When that is
				// more than one, one is taken off. For example, a height of 200 with an average of
				// 20 gives 10, and 9 is returned.
				int largeChange = averageHeight == 0 ? 0 : largeChangeRect.Height / averageHeight;

				// If the viewable area is only one node high, then
				// the large change should be 1 not 0.
				if (largeChange <= 1)
					return largeChange;
				else
					return largeChange -1;
			}
			else
				return 0;
		}

		internal int AverageNodeHeight
		{
			get
			{
				if ( this.VisibleNodesArray.Count == 0 )
					return 0;

				// Integer division of the total scroll height by the node count. For example, 3
				// nodes with a total height of 50 give 16.
				return this.VisibleNodesManager.ScrollSize.Height / this.VisibleNodesArray.Count;
			}
		}

		void IScrollableControl.OnScroll(ScrollBarType scrollBarType, ScrollEventArgs arg, ref int newPosition)
		{
			// Fire the event so the users can monitor the scroll event
			//
			this.FireEvent( TreeEventIds.Scroll, new TreeScrollEventArgs( scrollBarType, arg ) );

			// If we are currently editing a node, end its edit.
			//
			if ( this.ActiveNode != null && this.ActiveNode.IsEditing == true )
				this.ActiveNode.EndEdit(false);

			if ( scrollBarType == ScrollBarType.vertical )
			{		
				UltraTreeNode oldTopNode = this.topNode;
				UltraTreeNode oldBottomNode = this.BottomVisibleNode;

				switch( arg.Type )
				{
					case ScrollEventType.SmallDecrement:
					case ScrollEventType.SmallIncrement:
					case ScrollEventType.LargeDecrement:
					case ScrollEventType.LargeIncrement:
					case ScrollEventType.ThumbTrack:
					case ScrollEventType.First:
					case ScrollEventType.Last:

						// NewValue is taken as an index into the visible nodes. Values outside the
						// array leave the top node unchanged.
						if ( arg.NewValue >= 0 && arg.NewValue < this.VisibleNodesArray.Count )
						{
							// Read before TopNode changes so DoVerticalScroll gets the position
							// the scroll started from.
							int oldPosition = this.ScrollbarControl.VScrollPosition;

							// Force element to update itself before executing code to scroll.
							//
							this.Update();

							this.TopNode = (UltraTreeNode)this.VisibleNodesArray[arg.NewValue];

							if ( arg.NewValue != oldPosition )
								this.DoVerticalScroll( arg, oldTopNode, oldPosition );
						}
						break;
				}

				// The reported position is set to the index of the actual top node, so the thumb
				// lines up with the node that is shown.
				newPosition = this.TopNode.VisibleIndex;
			}
		}

		internal void ScrollLargeChange(ScrollEventType eventType) 
		{ 
			UltraTreeNode node = null; 
			if ( eventType == ScrollEventType.LargeDecrement) 
			{ 
				int firstIdx = this.TopNode.VisibleIndex;

				int currentHeight = this.TopNode.Bounds.Height;
				
				// Walks upward from the node above the top node, adding heights until a page no
				// longer fits. The node just below the one that overflowed becomes the new top.
				for ( int i = firstIdx - 1; i >= 0; i-- ) 
				{ 
					node = (UltraTreeNode)this.VisibleNodesArray[i]; 
					currentHeight += node.ItemHeightResolvedWithSpacing;
					if ( currentHeight > this.ViewableArea.Height )
					{
						// When even the node directly above does not fit with the current top
						// node, that node becomes the top anyway, so the scroll always moves by at
						// least one node.
						if ( i == firstIdx - 1 )
							break;

						node = (UltraTreeNode)this.VisibleNodesArray[i+1];
						break;
					}
				}
			}
			else if( eventType == ScrollEventType.LargeIncrement) 
			{ 
				node = this.BottomVisibleNode;
			}
			else 
			{ 
				throw new System.ArgumentException(
					SR.GetString("LE_ArgumentException_26")); 
			} 
			// When the top node is already index 0, node stays null. The InternalTopNode getter
			// then falls back to the first root node. If the loop ends without overflowing, node
			// is the first visible node.
			this.TopNode = node; 

		} 


		System.Windows.Forms.Control IScrollableControl.Control
		{
			get
			{
				return this;
			}
		}

		internal int GetScrollPosition( ScrollBarType scrollBarType )
		{
			if ( scrollBarType == ScrollBarType.vertical )
				return this.ScrollbarControl.VScrollPosition;
			else if ( scrollBarType == ScrollBarType.horizontal )
				return this.ScrollbarControl.HScrollPosition;
			else
				throw new System.ArgumentException( SR.GetString("LE_ArgumentException_27") );
		}

		internal int VScrollOriginOffSet
		{
			get
			{
				if ( this.nodes != null && this.nodes.Count > 0 )
					return (this.TopNode.Bounds.Top - this.nodes[0].Bounds.Top );

				return 0;
			}

		}

		internal UltraTreeNode InternalTopNode
		{
			get
			{
				if ( this.topNode == null && this.nodes != null && this.nodes.Count > 0 )
					this.topNode = this.nodes[0];

				return this.topNode;
			}
			set
			{
				this.topNode = value;
			}
		}

		/// <summary>
		/// Returns or sets the top node in the UltraTree control.
		/// </summary>
		[Browsable( false )]
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public UltraTreeNode TopNode
		{
			get
			{
				return this.InternalTopNode;
			}
			set
			{
				UltraTreeNode node = value;

				// Every ancestor of the new top node must be expanded, or an ArgumentException is
				// thrown. The check runs even when the value does not change.
				while ( node != null && node.Parent != null )
				{
					if ( node.Parent.Expanded )
						node = node.Parent;
					else
						throw new ArgumentException( SR.GetString("LE_ArgumentException_32") );
				} // while ( node != null && node.Parent != null )


				if ( value != this.InternalTopNode )
				{
					// If we are not already scrolling, since we're setting the top node
					// explicitly, we need to make sure to synch up the scrollbar's
					// position. We don't want to do this if we are scrolling since
					// it would cause a secondary scroll to get fired after the primary
					// scroll that is causing the TopNode to change.
					//
					if ( value != null && this.IsScrollingVertically == false )
						this.ScrollbarControl.VScrollPosition = value.VisibleIndex;

					this.topNode = value;

					NotifyPropChange( PropertyIds.TopNode );
				}
			}
		}

		internal UltraTreeNode BottomVisibleNode
		{
			get
			{
				int topNodeHeight = this.TopNode.ItemHeightResolvedWithSpacing;

				// If the top node is bigger than the entire viewable area, then it must be
				// the bottom visible node.
				
				if ( topNodeHeight>= this.ViewableArea.Height )
					return this.TopNode;
                
				UltraTreeNode returnNode = this.TopNode;
				int testHeight = this.ViewableArea.Top + topNodeHeight;

				// The i >= 0 test never stops the loop. It ends through the break at the end of
				// the array or through a return.
				for ( int i = this.TopNode.VisibleIndex + 1; i >= 0; i++ )
				{
					if ( i < this.VisibleNodesArray.Count)
					{
						returnNode = this.VisibleNodesArray[i] as UltraTreeNode;
						testHeight += returnNode.ItemHeightResolvedWithSpacing;

						// Returns the node before the first one that would run past the bottom, so
						// a partly visible node is not counted. For example, with Top 0, Bottom
						// 100 and nodes 30 high, the running totals are 30, 60, 90 and 120, so the
						// third node is returned.
						if ( testHeight > this.ViewableArea.Bottom )
							return this.VisibleNodesArray[i-1] as UltraTreeNode;
					}
					else
						break;
				}

				return returnNode;
			}
		}

		/// <summary>
		/// Returns the last visible <see cref="UltraTreeNode"/>
		/// </summary>
		internal UltraTreeNode LastVisibleNode
		{
			get
			{
				UltraTreeNode node = null;

				if ( this.VisibleNodesArray != null && this.VisibleNodesArray.Count > 0 )
					node = (UltraTreeNode)this.VisibleNodesArray[this.VisibleNodesArray.Count-1];

				return node;
			}


		}

		/// <summary>
		/// Returns the first visible <see cref="UltraTreeNode"/>
		/// </summary>
		internal UltraTreeNode FirstVisibleNode
		{
			get
			{
				if ( this.VisibleNodesArray != null && this.VisibleNodesArray.Count > 0 )
					return (UltraTreeNode)this.VisibleNodesArray[0];

				return null;
			}
		}

		internal ScrollbarControl ScrollbarControl
		{
			get
			{
				if ( this.scrollbarControl == null )
					this.scrollbarControl = new ScrollbarControl(this);

				return this.scrollbarControl;
			}
		}

		#endregion ScrollBar Related

		#region Root Level and Node Level Overrides

		/// <summary>
		/// Returns whether the root level nodes are indented.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool ShouldIndentRootLevel
		{
			get
			{
				return this.ShowRootLines;
			}
		}

		/// <summary>
		/// Returns whether an override exists for the node level at the specified index.
		/// </summary>
		/// <param name="index">The node level.</param>
		/// <returns>True if an override exists for the level.</returns>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public bool HasNodeLevelOverride( int index )
		{
			if ( this.nodeLevelOverrides != null &&
				this.nodeLevelOverrides.Count > index &&
				this.nodeLevelOverrides[index] != null )
				return true;

			return false;
		}

		#endregion Root Level and Node Level Overrides

		#region Key Mappings

		/// <summary>
		/// Returns the key action mappings of the tree.
		/// </summary>
		internal KeyActionMappingsBase GetKeyActionMappings()
		{
			return this.KeyActionMappings;
		}

		/// <summary>
		/// Callback for <see cref="CurrentState"/>.
		/// </summary>
		internal long GetCurrentState()
        {
			// The state is narrowed to int before it is widened to long.
			return (int)this.CurrentState;
        }

		internal bool PerformKeyAction (Enum actionCode, bool shiftKeyDown, bool ctlKeyDown)
		{
			return this.PerformAction((UltraTreeAction)actionCode, shiftKeyDown, ctlKeyDown);
		}
		/// <summary>
		/// Performs action represented by <paramref name="actionCode"/>.
		/// </summary>
		/// <param name="actionCode">The action to perform.</param>
		/// <param name="shift">True if the shift key is down.</param>
		/// <param name="control">True if the control key is down.</param>
		public virtual bool PerformAction(UltraTreeAction actionCode, bool shift, bool control)
		{
			// Clipboard actions are handled before the ActiveNode null check, so they work even
			// when no node is active.
			if ( !this.KeyActionMappings.IsActionAllowed(actionCode, (long)this.CurrentState) )
				return false;

			#region Clipboard operations


			switch ( actionCode)
			{
				// Cut
				case UltraTreeAction.Cut:
					return this.CutSelectedNodesHelper(false, true);

					// Copy
				case UltraTreeAction.Copy:
					return this.CopySelectedNodesHelper(false, true);

					// Paste
				case UltraTreeAction.Paste:
					return this.PasteNodes();
			}

			#endregion Clipboard operations

			if ( this.ActiveNode == null )
				return false;

			switch (actionCode)
			{	
				#region Node Expansion
				// Expand ActiveNode
				case UltraTreeAction.ExpandNode:
					this.ActiveNode.Expanded = true;
					return true;

				case UltraTreeAction.ExpandAllNode:
					if ( this.ActiveNode.ShowExpansionIndicatorResolved == ShowExpansionIndicator.CheckOnExpand )
					{
						// Force the nodes to be expanded.
						this.ActiveNode.ExpandAll( ExpandAllType.Always );
					}
					else
					{
						this.ActiveNode.ExpandAll( );
					}
					return true;

					// Collapse ActiveNode
				case UltraTreeAction.CollapseNode:
					this.ActiveNode.Expanded = false;
					return true;
				#endregion Node Expansion

				#region Edit Mode Actions

					// Enter Edit mode on selected Node
				case UltraTreeAction.EnterEditMode:
					this.ActiveNode.BeginEdit(false);
					return true;

					// Leave Edit mode on selected Node and do not update the value.
				case UltraTreeAction.ExitEditMode:
					this.ActiveNode.EndEdit(true);
					return true;

					// Leave Edit mode on selected Node and update the value.
				case UltraTreeAction.ExitEditModeAndSave:
					this.ActiveNode.EndEdit(false);
					return true;
				#endregion Edit Mode Actions



					#region Node Navigation (No selection)
					// Activate previous visible node of the node
				case UltraTreeAction.PrevNodeNoSelect:
				{
					UltraTreeNode newPrevNode = this.ActiveNode.PrevVisibleNode;
					if ( !this.IsNodeInFullView(newPrevNode) )
					{
						// The view scrolls by one step before the active node changes when the
						// target is not fully visible. A null target leaves the active node as it
						// is.
						ScrollEventArgs scrollargs = new ScrollEventArgs(ScrollEventType.SmallDecrement , this.ActiveNode.Bounds.Height);
						ScrollbarControl.OnVerticalScroll(null,scrollargs);
					}
					this.ActiveNode = newPrevNode != null ? newPrevNode : this.ActiveNode;
				}
					return true;

					// Activate next visible node of the node
				case UltraTreeAction.NextNodeNoSelect:
				{
					UltraTreeNode newNextNode = this.ActiveNode.NextVisibleNode;
					if ( !this.IsNodeInFullView(newNextNode) )
					{
						ScrollEventArgs scrollargs = new ScrollEventArgs(ScrollEventType.SmallIncrement, this.ActiveNode.Bounds.Height);
						ScrollbarControl.OnVerticalScroll(null,scrollargs);
					}
					this.ActiveNode = newNextNode != null ? newNextNode : this.ActiveNode;
				}
					return true;

					// Go to the first node in a tree view
				case UltraTreeAction.FirstNodeNoSelect:

					if ( this.nodes!= null && this.nodes.Count > 0)
					{
						this.ScrollNodeIntoView( this.nodes[0], false );
						this.ActiveNode = this.nodes[0];
					}

					return true;

					// Activates the last node in the tree and scrolls it into view.
				case UltraTreeAction.LastNodeNoSelect:
				{
					UltraTreeNode node = this.LastVisibleNode;
					
					ScrollNodeIntoView( node, false );

					this.ActiveNode = node != null ? node : this.ActiveNode;
				}
					return true;

					// Move one page up the list without new selection
				case UltraTreeAction.PageUpNoSelect:
				{
					UltraTreeNode ultraTreeNodeTemp = this.InternalTopNode;

					// The first Page Up only moves to the top node in view. A second press scrolls
					// a page and activates the new top node.
					if ( this.ActiveNode != ultraTreeNodeTemp )
					{
						this.ActiveNode = ultraTreeNodeTemp != null ? ultraTreeNodeTemp : this.ActiveNode;
					}
					else
					{
						int newOffSet = this.VScrollOriginOffSet - this.ScrollbarControl.LargeVerticalChange;
						// Clamped so the scroll offset never goes above the first node.
						newOffSet = newOffSet < 0 ? 0 : newOffSet;
						ScrollEventArgs scrollArgs = new ScrollEventArgs(ScrollEventType.LargeDecrement, newOffSet);
						this.ScrollbarControl.OnVerticalScroll(null, scrollArgs);
						this.ActiveNode = this.InternalTopNode;
					}
				}
					return true;

					// Move one page down the list without new selection.
				case UltraTreeAction.PageDownNoSelect:
				{
					// if the active node is already the last, scroll to the bottom
					//
					if (this.ActiveNode == this.BottomVisibleNode)
					{
						int newOffSet = this.ScrollbarControl.LargeVerticalChange + this.VScrollOriginOffSet;

						ScrollEventArgs scrollArgs 
							= new ScrollEventArgs( ScrollEventType.LargeIncrement, newOffSet);

						this.ScrollbarControl.OnVerticalScroll(null, scrollArgs);
					}

					this.ActiveNode = this.BottomVisibleNode;
				}
					return true;
					#endregion Node Navigation (No selection)

				case UltraTreeAction.DeleteNodes:
					this.InternalDeleteNodesHelper( this.selectedNodes );
					return true;

				case UltraTreeAction.ToggleCheckbox:
				{
					// Trigger a click on the check box vs. setting the checked state
					// directly so the check state can modify itself based on the
					// check box style.
					//
					NodeCheckBoxUIElement checkboxElement = this.UIElement.GetDescendant(
						typeof(NodeCheckBoxUIElement),
						this.ActiveNode) as NodeCheckBoxUIElement;

					if ( checkboxElement != null )
						checkboxElement.InternalOnClick();
				}
					return true;

				case UltraTreeAction.CheckOptionButton:
				{
					// This only ever sets Checked, so repeating the action never unchecks the
					// option button.
					if ( this.ActiveNode.CheckedState != CheckState.Checked )
						this.ActiveNode.CheckedState = CheckState.Checked;
				}
					return true;
					
					#region Selection Related

				case UltraTreeAction.ClearAllSelectedNodes:
				{
					this.SelectedNodes.Clear();
					this.UIElement.DirtyChildElements();
				}
					return true;

					// Selects the active node without unselecting it when
					// it is already selected.
				case UltraTreeAction.SelectActiveNode:
				{
					//	Check this node's SelectType.
					if ( this.ActiveNode != null &&
						this.ActiveNode.SelectionTypeResolved == SelectType.None)
					{
						return false;
					}
					// Select the item if it isn't selected already.
					if ( this.ActiveNode != null && this.ActiveNode.Selected == false )
						this.GetSelectionManager().SelectItem( this.ActiveNode, false );

					this.UIElement.DirtyChildElements();
				}
					return true;

				#endregion Selection Related


				default:
				{
					UltraTreeNode selectedNode = this.GetSelectableItem(actionCode,ref shift, control);
                        
					// If we're at the first or last node, use the active node.
					if (selectedNode == null)
					{
						// GetSelectableItem returns null at either end of the visible list.
						// Reselecting the active node keeps the selection from being cleared
						// there.
						if (this.ActiveNode == this.VisibleNodesArray[0] ||
							this.ActiveNode == this.VisibleNodesArray[this.VisibleNodesArray.Count - 1])
						{
							selectedNode = this.ActiveNode;
						}
					}

					if ( selectedNode != null )
					{
						// Extending the selection with Ctrl or Shift is only allowed on the level
						// of the first selected node. Plain navigation to another level is still
						// allowed.
						if(!this.NodeLevelIsCurrentlySelectable(selectedNode.Level))
						{
							if (control || shift)
							{
								return false;
							}
						}
					}

					this.UIElement.DirtyChildElements();
					return this.SelectNode(selectedNode, shift, control);
				}
			} // switch (actionCode)
		}

		/// <summary>
		/// True when nothing is selected, or when the given level matches the level of the first
		/// selected node.
		/// </summary>
		internal bool NodeLevelIsCurrentlySelectable(int level)
		{	
			if(this.SelectedNodes.Count==0)
			{
				return true;
			}
			else if(this.SelectedNodes[0].Level == level)
			{
				return true;
			}
			return false;
		}

		internal UltraTreeNode GetSelectableItem(UltraTreeAction actionCode, ref bool shiftKeyDown, bool ctlKeyDown)
		{
			switch(actionCode)
			{
				#region NextDownNode
				case UltraTreeAction.NextNode:

					UltraTreeNode nextNode = this.ActiveNode.GetNextVisibleNode( false );

					if ( nextNode == null )
						return this.ActiveNode;

					// Exception: if we're already at the bottom, we need to
					// scroll the list up by 1 node.
					if ( this.ActiveNode == this.BottomVisibleNode &&
						this.ActiveNode.IsLastViewableNode == false )
					{
						this.TopNode = this.VisibleNodesArray[this.TopNode.VisibleIndex + 1] as UltraTreeNode;
					}

					return nextNode;
                #endregion NextDownNode

                #region PrevDownNode
				case UltraTreeAction.PrevNode:

					UltraTreeNode prevNode = this.ActiveNode.GetPrevVisibleNode( false );

					if ( prevNode == null )
						return this.ActiveNode;

					// Scrolls so the previous node becomes the top one once it is above the view.
					if ( this.ActiveNode.IsFirstViewableNode == false && 
						prevNode.VisibleIndex < this.TopNode.VisibleIndex )
						this.TopNode = prevNode;

					return prevNode;
                #endregion PrevDownNode

                #region LastNode

				// Go to the last node in the tree and scroll the list down so that it is visible.
				case UltraTreeAction.LastNode:
				{
					UltraTreeNode node = this.LastVisibleNode;
					// Only one step back is taken. If the previous node is also disabled, it is
					// still returned.
					node = node.EnabledResolved ? node : node.GetPrevVisibleNode(false);
					this.ScrollNodeIntoView(node, false);
					
					return node;
				}
                #endregion LastNode

				case UltraTreeAction.PageDown:
				{
					UltraTreeNode lastNode = this.BottomVisibleNode;

					lastNode = lastNode.EnabledResolved ? lastNode : lastNode.GetPrevVisibleNode(false);

					// If the bottom visible node is the same as the active node, 
					// then scroll an additional page so the new node selected
					// is the one at the bottom.
					if (this.ActiveNode == lastNode)
						this.ScrollLargeChange( ScrollEventType.LargeIncrement );

					// We should redetermine the bottom visible node after a scroll.
					//
					lastNode = this.BottomVisibleNode;

					if ( lastNode.EnabledResolved == false )
						return lastNode.GetPrevVisibleNode(false);

					return lastNode;
				}


				case UltraTreeAction.PageUp:
				{
					// Used only to decide whether to scroll. The node returned is read from
					// TopNode after the scroll.
					UltraTreeNode topNode = this.TopNode.EnabledResolved ? this.TopNode : this.TopNode.GetNextVisibleNode(false);

					// Start by scrolling up a whole page so the new node at the
					// top will be legal, then find the new topmost node to select.
					//
					if (this.ActiveNode == topNode)
						this.ScrollLargeChange( ScrollEventType.LargeDecrement );

					if ( this.TopNode.EnabledResolved == false )
						return this.TopNode.GetNextVisibleNode(false);

					return this.TopNode;
				}

				// In "multiple selection" tree views, toggle the selection
				// of the active node
				//
				case UltraTreeAction.ToggleSelection:
                {
                    // An unselected active node is returned so the caller selects it. A selected
                    // one is handled below, and null is returned.
                    if ( this.ActiveNode.Selected == false )
                        return this.ActiveNode;

					ISelectionStrategy strategy = ((ISelectionManager)this).GetSelectionStrategy( this.ActiveNode ); 

					// Toggling only applies under a multiple-selection strategy. Under the two
					// single strategies, nothing happens.
					if ( strategy != null && 
						strategy.GetType() != typeof(Infragistics.Win.UltraWinTree.SelectionStrategySingle) &&
						strategy.GetType() != typeof(Infragistics.Win.UltraWinTree.SelectionStrategySingleAutoDrag) )
					{
						// when it's the control key
						//
						if((Control.ModifierKeys & Keys.Control) != Keys.Control)
						{
							this.InternalSelectItem(this.ActiveNode, true, false);
						}
						else
						{
							this.InternalSelectItem(this.ActiveNode, false, false);
						}
                    }

                    break;
                }
				case UltraTreeAction.FirstNode:
					if ( this.VisibleNodesArray != null && this.VisibleNodesArray.Count > 0 )
					{
						// Set this in case the node is considered disabled
						//
						this.TopNode = (UltraTreeNode)this.VisibleNodesArray[0];

						if ( this.TopNode.EnabledResolved == false )
							return this.TopNode.GetNextVisibleNode(false);

						return this.TopNode;
					}

					return null;

				// Returns a node's parent. 
				case UltraTreeAction.ParentNode:
				{
					// Null for a root node, which the caller then treats like an end of the list.
					UltraTreeNode parent = this.ActiveNode.Parent;

					if ( !this.IsNodeInFullView( parent ) )
						this.ScrollNodeIntoView( parent, false );

					return parent;
				}
				
				default:
                    break;
			} // switch(actionCode)

			return null; 
		}

		internal UltraTreeNode StartSearchNode(System.String letter)
		{
			// Letters typed within the search interval build up one search string. Typing "a" then
			// "b" quickly searches for "ab", while a pause starts again from the new letter alone.
			if (!IsStillCounting(UltraTree.KEYBOARD_SEARCH_INTERVAL))
			{
				this.keyboardSearchString = "";
			}
			this.keyboardSearchString += letter;
			return FindNodeFromActiveNode(this.keyboardSearchString);
		}


		internal bool IsStillCounting(int numOfMilliseconds)
		{	
			// Returns true when the previous call came within numOfMilliseconds of this one. Both
			// branches restart the timer, so the window is measured from the last keystroke, not
			// the first. For example, with an interval of 1000, calls at ticks 5000 and 5600 give
			// true, and a call at 7000 gives false.
			if (this.timerCount + numOfMilliseconds < System.Environment.TickCount)
			{
				this.timerCount = System.Environment.TickCount;
				return false;
			}
			else
			{
				this.timerCount = System.Environment.TickCount;
				return true;
			}
		}

		internal UltraTreeNode FindNodeFromActiveNode(System.String findString)
		{
			// Set once the search has wrapped from the end of the visible list back to the first
			// visible node. A second run past the end returns null, so the loop always ends.
			bool firstTime = false;
			
			// The search starts after the active node, so pressing the same letter again moves on
			// to the next match. ActiveNode must not be null here.
			UltraTreeNode node = this.ActiveNode.NextVisibleNode;
			while ( true )
			{
				if ( node == null )
				{
					if (firstTime)
						return null;
					firstTime = true;
					node = this.FirstVisibleNode;
					continue;
				}

				string matchString = "";

				// Nodes whose text is shorter than the search string keep an empty match string
				// and are skipped.
				if(node.Text.Length >= findString.Length)
					matchString = node.Text.Substring(0, findString.Length);

				if(matchString.Length > 0 && CompareStrings(matchString, findString, false))
					return node;

				// After wrapping, the search stops on reaching the active node again. The match
				// test runs first, so the active node itself can still be returned when nothing
				// else matches.
				if(firstTime && node == this.ActiveNode )
					return null;

				node = node.NextVisibleNode;
			}
		}

		#endregion Key Mappings
	}
}
