/*
 * Handles dragging explorer bar items and groups through the ISelectionManager callbacks, and
 * declares the control's constants and event keys. While a drag is under way, OnDragMove restarts
 * the hover timer and scrolls. It refreshes the drop target through RefreshDragDropInfo, fires
 * ItemDragOver or GroupDragOver, and sets the cursor from the handler's answer. OnDragEnd then
 * moves or copies the dragged object into the stored target, fires ItemDropped or GroupDropped,
 * and ends with TerminateDragDropOperation. Both callbacks share isInDragOperation,
 * objectBeingDragged, ItemDragDropInfo and GroupDragDropInfo, and OnDragEnd acts only on the
 * targets that OnDragMove left in place.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Drawing.Design;
using Infragistics.Shared;

using Infragistics.Shared.Serialization;
using System.Security.Permissions;

namespace Infragistics.Win.UltraWinExplorerBar
{
	/// <summary>
	/// The Infragistics UltraWinExplorerBar control
	/// </summary>
	public partial class UltraExplorerBar : UltraControlBase, IUltraLicensedComponent, IImageListProvider, ISupportInitialize, ICodeDomSerializableEX, ICodeDomSerializable, ISelectionManager
	{
		#region Member Variables

		private static readonly int     DRAG_HOVER_TIMER_INTERVAL   = 1000;
        private static readonly int     DRAG_SCROLL_TIMER_INTERVAL  = 150;

        private static readonly int		SCROLLBAR_SMALL_CHANGE		= 16;

        internal static readonly int	DEFAULT_NAVIGATION_CURRENT_GROUP_AREA_MIN_HEIGHT	= 100;

        internal static readonly string REG_KEY = "Software\\Infragistics\\UltraWinExplorerBar";

		// Resource IDs of the context menu items created for the overflow area.
		internal static readonly int	MENUITEM_ID_BASE		= 999900;	// 999900 - 999999

        // Resource IDs of the context menu items created for the group area context menus.
        internal static readonly int    GROUP_MENUITEM_ID_BASE  = 999000;   // 999000 - 999899

		internal static readonly int DRAG_SCROLL_AREA_HEIGHT = 16;

		#endregion Member Variables

        #region Events

		#region Object Declarations

		/// <summary>
		/// Each event key is its own new object, so keys are told apart by reference identity
		/// rather than by value.
		/// </summary>
		private static readonly object	EVENT_ACTIVEGROUPCHANGING					= new object();
		private static readonly object	EVENT_ACTIVEGROUPCHANGED					= new object();
		private static readonly object	EVENT_ACTIVEITEMCHANGING					= new object();
		private static readonly object	EVENT_ACTIVEITEMCHANGED						= new object();
		private static readonly object  EVENT_CONTEXTMENUINITIALIZING				= new object();
		private static readonly object	EVENT_GROUPADDING							= new object();
		private static readonly object	EVENT_GROUPADDED							= new object();
		private static readonly object	EVENT_GROUPCLICK							= new object();
		private static readonly object	EVENT_GROUPCOLLAPSING						= new object();
		private static readonly object	EVENT_GROUPCOLLAPSED						= new object();
        private static readonly object  EVENT_GROUPDRAGGING                         = new object();
        private static readonly object  EVENT_GROUPDRAGOVER                         = new object();
        private static readonly object  EVENT_GROUPDROPPED                          = new object();
		private static readonly object	EVENT_GROUPENTERINGEDITMODE					= new object();
		private static readonly object	EVENT_GROUPENTEREDEDITMODE					= new object();
		private static readonly object	EVENT_GROUPEXITINGEDITMODE					= new object();
		private static readonly object	EVENT_GROUPEXITEDEDITMODE					= new object();
		private static readonly object	EVENT_GROUPEXPANDING						= new object();
		private static readonly object	EVENT_GROUPEXPANDED							= new object();
		private static readonly object	EVENT_GROUPREMOVING							= new object();
		private static readonly object	EVENT_GROUPREMOVED							= new object();
		private static readonly object	EVENT_ITEMADDING							= new object();
		private static readonly object	EVENT_ITEMADDED								= new object();
		private static readonly object	EVENT_ITEMCHECKSTATECHANGING					= new object();
		private static readonly object	EVENT_ITEMCHECKSTATECHANGED						= new object();
		private static readonly object	EVENT_ITEMCLICK								= new object();
		private static readonly object	EVENT_ITEMDOUBLECLICK						= new object();
        private static readonly object  EVENT_ITEMDRAGGING                          = new object();
        private static readonly object  EVENT_ITEMDRAGOVER                          = new object();
        private static readonly object  EVENT_ITEMDROPPED                           = new object();
		private static readonly object	EVENT_ITEMENTERINGEDITMODE					= new object();
		private static readonly object	EVENT_ITEMENTEREDEDITMODE					= new object();
		private static readonly object	EVENT_ITEMEXITINGEDITMODE					= new object();
		private static readonly object	EVENT_ITEMEXITEDEDITMODE					= new object();
		private static readonly object	EVENT_ITEMREMOVING							= new object();
		private static readonly object	EVENT_ITEMREMOVED							= new object();
		private static readonly object	EVENT_SELECTEDGROUPCHANGING					= new object();
		private static readonly object	EVENT_SELECTEDGROUPCHANGED					= new object();
		private static readonly object	EDITOR_EVENT_KEYDOWN						= new object();
		private static readonly object	EDITOR_EVENT_KEYPRESS						= new object();
		private static readonly object	EDITOR_EVENT_KEYUP							= new object();

		#endregion Object Declarations
			#region NavigationContextMenu

        private static readonly object  EVENT_NAVIGATIONCONTEXTMENUINITIALIZING             = new object();
        private static readonly object  EVENT_NAVIGATIONOPTIONSDIALOGDISPLAYING 			= new object();

			#endregion NavigationContextMenu

		private static readonly object	EVENT_OPENINNEWWINDOW						= new object();

		#endregion Events
								
		#region ISelectionManager implementation

		/// <summary>
		/// Ignores mouse moves unless a drag is under way, so an ordinary mouse move never changes
		/// cursors or drop targets.
		/// </summary>
		void ISelectionManager.OnDragMove(ref MouseMessageInfo msginfo)
		{
			if ( !this.isInDragOperation )
				return;
			
			// Killing and then starting the hover timer on every move makes it count from the
			// latest mouse position rather than from the start of the drag.
			this.KillDragHoverTimer();
			this.StartDragHoverTimer();

			lastGroupOrItemToReceiveMouseDown = null;

			Point mouseLocation			= new Point( msginfo.X, msginfo.Y );
			Cursor dragOverCursor		= Cursors.No;
			// At most one of these casts is non-null; if objectBeingDragged is neither an item nor
			// a group, neither branch below runs and the cursor is left as it was.
			UltraExplorerBarItem dragItem = this.objectBeingDragged as UltraExplorerBarItem;
			UltraExplorerBarGroup dragGroup = this.objectBeingDragged as UltraExplorerBarGroup;
			this.DoDragScroll();

			// When RefreshDragDropInfo returns false, no DragOver event is raised and the cursor
			// is whatever that call left in dragOverCursor, starting from Cursors.No.
			if ( false == this.RefreshDragDropInfo( mouseLocation, ref dragOverCursor ) )
			{
				System.Windows.Forms.Cursor.Current = dragOverCursor;
				return;
			}

			if ( null != dragItem )
			{
				// raise ItemDragOver
				if (  null != this.ItemDragDropInfo.DropItem ||
					  null != this.ItemDragDropInfo.DropGroup )
				{
					// A drop onto an item targets that item's group; otherwise the drop group
					// itself is the target.
					UltraExplorerBarGroup dropGroup = ( null != this.ItemDragDropInfo.DropItem ) ? this.ItemDragDropInfo.DropItem.Group : this.ItemDragDropInfo.DropGroup;
					// Drop is allowed by default only if the item's resolved style equals the
					// target group's default item style, or the item has its own non-Default
					// style. For example, an item with a Default style that resolves to a style
					// other than the group's default starts out with allowDrop false.
					bool allowDrop = this.ItemDragDropInfo.DragItem.SettingsResolved.Style == dropGroup.DefaultItemStyle;
					if ( this.ItemDragDropInfo.DragItem.Settings.Style != UltraExplorerBarItemStyle.Default )
						allowDrop = true;

					// Only ItemDragOperation.Move maps to a Move action; any other operation type
					// is offered as Copy.
					ItemDragAction dragAction = ( dragItem.DragOperationType == ItemDragOperation.Move ) ? ItemDragAction.Move : ItemDragAction.Copy;
                    ItemDragOverEventArgs itemDragEvent = new ItemDragOverEventArgs( dragItem, allowDrop, dragAction, null, this.PointToScreen( mouseLocation ), dropGroup );
                    
                    FireEvent(UltraExplorerBarEventIds.ItemDragOver, itemDragEvent);

					if ( null != itemDragEvent.DragCursor )
						dragOverCursor = itemDragEvent.DragCursor;

					// A handler's veto clears both drop targets, so OnDragEnd finds nothing to
					// drop onto.
					if ( false == itemDragEvent.AllowDrop )
					{
						this.ItemDragDropInfo.DropItem  = null;
						this.ItemDragDropInfo.DropGroup = null;
						if ( null == itemDragEvent.DragCursor )
							dragOverCursor = Cursors.No;
					}

					// The handler may change the action, and OnDragEnd performs whichever action
					// is stored here.
					this.ItemDragDropInfo.DragAction = itemDragEvent.DragAction;
					// Without a cursor from the handler, the cursor follows the outcome: No when
					// there is no target, the plus cursor for Copy, and the plain drag cursor for
					// Move.
					if ( null == itemDragEvent.DragCursor )
					{
						if ( null == this.ItemDragDropInfo.DropItem &&
							 null == this.ItemDragDropInfo.DropGroup )
							dragOverCursor = Cursors.No;
						else if ( itemDragEvent.DragAction == ItemDragAction.Copy )
							dragOverCursor = this.DragPlusCursor;
						else if ( itemDragEvent.DragAction == ItemDragAction.Move )
							dragOverCursor = this.DragCursor;
					}
				}

				System.Windows.Forms.Cursor.Current = dragOverCursor;
				// Marks child elements dirty so the control redraws with the new drop state.
				this.UIElement.DirtyChildElements( true );
				return;
			}
			else if ( null != dragGroup )
			{	
				// raise GroupDragOver
				if ( null != this.GroupDragDropInfo.DropGroup )
				{
					dragOverCursor = this.DragCursor;
					// The group drag starts as allowed, with no custom cursor, and the handler may
					// change both.
					bool allowDrop = true;
					Cursor cursor = null;
					Point pointToScreen = this.PointToScreen( mouseLocation );
					// Next and Last drop positions are reported as After; First and Previous are
					// reported as Before.
					GroupDropPosition dropPosition = (
						this.GroupDragDropInfo.DropPosition == ItemPosition.Next ||
						this.GroupDragDropInfo.DropPosition == ItemPosition.Last ) ? 
							GroupDropPosition.After :
							GroupDropPosition.Before;
					GroupDragOverEventArgs groupDragEvent = 
						new GroupDragOverEventArgs( dragGroup, allowDrop, cursor, this.GroupDragDropInfo.DropGroup,
                                                    dropPosition, pointToScreen );

                    FireEvent(UltraExplorerBarEventIds.GroupDragOver, groupDragEvent);

					if ( null != groupDragEvent.DragCursor )
						dragOverCursor = groupDragEvent.DragCursor;

					if ( false == groupDragEvent.AllowDrop )
					{
						// Clearing DropGroup makes OnDragEnd skip the group move.
						this.GroupDragDropInfo.DropGroup  = null;
						if ( null == groupDragEvent.DragCursor )
							dragOverCursor = Cursors.No;
					}
				}

				System.Windows.Forms.Cursor.Current = dragOverCursor;
				this.UIElement.DirtyChildElements( true );
			}
				}

		/// <summary>
		/// Acts only if a drag is under way, and stops both timers before dropping so no hover or
		/// scroll tick fires during the change.
		/// </summary>
		void ISelectionManager.OnDragEnd( bool cancelled )
		{
			if ( false == this.isInDragOperation )
				return;

			this.KillDragHoverTimer();
			this.KillDragScrollTimer();
			//
			// do nothing if cancelled.
			if ( false == cancelled )
			{
				// IsBeingRepositioned is set on the dragged item or, failing that, on the dragged
				// group for the duration of the change. The finally block clears it even if a step
				// throws or returns early.
				try
				{
					if ( null != this.ItemDragDropInfo && null != this.ItemDragDropInfo.DragItem )
					    this.ItemDragDropInfo.DragItem.IsBeingRepositioned = true;
					else if ( null != this.GroupDragDropInfo && null != this.GroupDragDropInfo.DragGroup )
					    this.GroupDragDropInfo.DragGroup.IsBeingRepositioned = true;

					// if we have an item
					//
					if ( objectBeingDragged is UltraExplorerBarItem )
					{
						// and a droptarget, move or copy it
						//
						if ( null != this.ItemDragDropInfo.DropItem || null != this.ItemDragDropInfo.DropGroup )
						{
							// The source group is captured before any move, so ItemDropped can
							// report where the item came from.
							UltraExplorerBarGroup oldGroup = this.ItemDragDropInfo.DragItem.Group;
							if ( null != this.ItemDragDropInfo.DropItem )
							{
								if ( this.ItemDragDropInfo.DragAction == ItemDragAction.Move )
								{
									this.ItemDragDropInfo.DragItem.Reposition( this.ItemDragDropInfo.DropItem, this.ItemDragDropInfo.DropPosition );
									this.ItemDragDropInfo.DropItem.EnsureItemInView( false );
								}
								else if ( this.ItemDragDropInfo.DragAction == ItemDragAction.Copy )
								{
									// A copy onto an item that has no group returns here without
									// adding anything; the finally block still clears the
									// repositioning flag.
									if ( null == this.ItemDragDropInfo.DropItem.Group )
										return;

									UltraExplorerBarItem clone = this.ItemDragDropInfo.DragItem.Clone();
									switch ( this.ItemDragDropInfo.DropPosition )
									{
										case ItemPosition.First		: { this.ItemDragDropInfo.DropItem.Group.Items.Insert( 0, clone ); break; }
										case ItemPosition.Last		: { this.ItemDragDropInfo.DropItem.Group.Items.Add( clone ); break; }
										case ItemPosition.Next		: 
                                        {
											// Next appends when the drop item is last and
											// otherwise inserts after it. With 3 items, a drop
											// item at index 2 gives Add, and one at index 0 gives
											// Insert(1, clone).
											if ( this.ItemDragDropInfo.DropItem.Index == this.ItemDragDropInfo.DropItem.Group.Items.Count-1 || 
												 0 == this.ItemDragDropInfo.DropItem.Group.Items.Count )
												this.ItemDragDropInfo.DropItem.Group.Items.Add( clone );
											else
												this.ItemDragDropInfo.DropItem.Group.Items.Insert( this.ItemDragDropInfo.DropItem.Index+1, clone );
											break;
                                        }
										case ItemPosition.Previous	: 
                                        { 
                                            // Inserting at the drop item's own index places the
                                            // clone before it and shifts the drop item down one.
                                            this.ItemDragDropInfo.DropItem.Group.Items.Insert( this.ItemDragDropInfo.DropItem.Index, clone ); 
											break; 
										}
									}
									clone.EnsureItemInView( false );
								}
							}
							else if ( null != this.ItemDragDropInfo.DropGroup )
							{
								if ( this.ItemDragDropInfo.DragAction == ItemDragAction.Move )
								{
									// A move onto a group removes the item from its old group and
									// re-adds the same instance at the end; a copy adds a clone at
									// the end instead.
									oldGroup.Items.Remove( this.ItemDragDropInfo.DragItem );
								}
								UltraExplorerBarItem clone = ( this.ItemDragDropInfo.DragAction == ItemDragAction.Move ) ? this.ItemDragDropInfo.DragItem : this.ItemDragDropInfo.DragItem.Clone();
								this.ItemDragDropInfo.DropGroup.Items.Add( clone );
							}

							// The action reported to ItemDropped is the DragAction actually
							// performed, which a DragOver handler may have changed.
							ItemDragAction dragAction = this.ItemDragDropInfo.DragAction;
							ItemDroppedEventArgs itemDropEvent = new ItemDroppedEventArgs( this.ItemDragDropInfo.DragItem, dragAction, oldGroup );

                            FireEvent(UltraExplorerBarEventIds.ItemDropped, itemDropEvent);

							// now set the flag
							//
							this.VisibleGroupsManager.GroupPositionsDirty = true;

							this.VisibleGroupsManager.VerifyVisibleGroups();

							this.UIElement.DirtyChildElements( true );
						}
					}
					// if we are dragging a group and there is a droptarget, move it
					//
					if ( this.objectBeingDragged is UltraExplorerBarGroup && null != this.GroupDragDropInfo.DropGroup )
					{
						// The original index is read before removal so GroupDropped can report
						// where the group came from.
						int groupIndex = this.GroupDragDropInfo.DragGroup.Index;
						// Removing first means DropGroup.Index is read from the shortened list.
						// Dragging A onto C with Next in A,B,C,D leaves B,C,D, where C is at index
						// 1 and not last, so Insert(2) gives B,C,A,D. Dragging D onto C with Next
						// leaves A,B,C, where C is last, so Add gives A,B,C,D.
						this.Groups.Remove( this.GroupDragDropInfo.DragGroup );
						int droppedGroupIndex;
						switch ( this.GroupDragDropInfo.DropPosition )
						{
							case ItemPosition.First		: { this.Groups.Insert( 0, this.GroupDragDropInfo.DragGroup ); break; }
							case ItemPosition.Last		: { this.Groups.Add( this.GroupDragDropInfo.DragGroup ); break; }
							case ItemPosition.Next		: 
							{
								droppedGroupIndex = this.GroupDragDropInfo.DropGroup.Index;
								if ( droppedGroupIndex == this.Groups.Count-1 )
									this.Groups.Add( this.GroupDragDropInfo.DragGroup );
								else 
									this.Groups.Insert( droppedGroupIndex+1, this.GroupDragDropInfo.DragGroup );
								break;
							}
							case ItemPosition.Previous	: { this.Groups.Insert( this.GroupDragDropInfo.DropGroup.Index, this.GroupDragDropInfo.DragGroup ); break; }
						}

						this.GroupDragDropInfo.DragGroup.EnsureGroupInView();

						GroupDroppedEventArgs groupDropEvent = new GroupDroppedEventArgs( this.GroupDragDropInfo.DragGroup, groupIndex );

                        FireEvent(UltraExplorerBarEventIds.GroupDropped, groupDropEvent);
					}
				}
				finally
				{
					if ( null != this.ItemDragDropInfo && null != this.ItemDragDropInfo.DragItem )
					    this.ItemDragDropInfo.DragItem.IsBeingRepositioned = false;
					else if ( null != this.GroupDragDropInfo && null != this.GroupDragDropInfo.DragGroup )
					    this.GroupDragDropInfo.DragGroup.IsBeingRepositioned = false;
				}
			}

			// Every path that gets past the early return at the top ends the drag here, cancelled
			// or not, unless the copy step above returned early.
			this.TerminateDragDropOperation();
		}

		/// <summary>
		/// No limit is applied, so selection is never refused for exceeding a maximum.
		/// </summary>
		bool ISelectionManager.IsMaxSelectedItemsExceeded(ISelectableItem item)
		{
			return false;
		}

		bool ISelectionManager.DoesDragNeedScrollVertical(Point mouseLocation, ref int timerInterval)
		{
			// NO LONGER USED.  See ISelectionManager.OnDragMove
			return false;
		}
		#endregion  // ISelectionManager implementation

		#region Animation Object Declarations
		/// <summary>
		/// Animation kinds, with explicit values 0 to 4 and None as the zero default.
		/// </summary>
		internal enum AnimationTypes
		{
			None	= 0,
			ListbarSlideUp	= 1,
			ListbarSlideDown	= 2,
			ExplorerBarExpand = 3,
			ExplorerBarCollapse=4,
		}

		#endregion Animation Object Declarations
	}
}
