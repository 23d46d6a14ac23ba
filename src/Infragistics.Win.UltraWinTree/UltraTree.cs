using System;
using System.Drawing.Design;
using System.ComponentModel;
using System.Collections.Specialized;
using System.Drawing;
using System.Resources;
using System.Security;
using System.Windows.Forms;
using System.Reflection;
using System.Runtime.Serialization.Formatters.Soap;
using System.Threading;


using Infragistics.Win;
using Infragistics.Shared;

using Infragistics.Win.UltraWinScrollBar;
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using System.Diagnostics.CodeAnalysis;
using System.Drawing.Text;

namespace Infragistics.Win.UltraWinTree
{
	#region UltraTree

	/// <summary>
	/// A Windows treeview control with more extensive functionality than the standard treeview control. 
	/// </summary>
	/// <remarks>
	/// <p class="body">The most notable built-in features of the UltraTree control are: </p>
	/// <ol>
	/// <li>Programmatically indented branches</li>
	/// <li>Multiple selection</li>
	/// <li>Drag and drop of nodes within and between controls</li>
	/// <li>Context-aware clipboard commands</li>
	/// </ol>
	/// </remarks>

	[System.ComponentModel.DefaultEvent("AfterSelect")]
	[System.ComponentModel.Designer(typeof(Infragistics.Win.UltraWinTree.Design.UltraTreeDesigner))]
	[System.ComponentModel.LicenseProvider(typeof(Infragistics.Shared.UltraLicenseProvider))]
	[UltraLicense( "UltraTree" )]
	[ToolboxBitmap(typeof(UltraTree))]
    [DefaultProperty("Nodes")]
	public partial class UltraTree : UltraControlBase,
        Infragistics.Shared.IUltraLicensedComponent,
		ISelectionManager,
		ISupportInitialize,
		IScrollableControl,
		ISilentTextBoxOwner,
		IImageListProvider
	{
		#region Constants
		/// <summary>
		/// Default width and height, in pixels, for node images when no size is set.
		/// </summary>
		internal const int DEFAULT_IMAGES_SIZE		= 16;

		// TreeView by default snaps to parent connector lines and also add a margin space
		// at the top left which results in difficulty in selection nodes and not all the space is usable.
		// Thus the new default indent is 19.
		//
		internal const int DEFAULT_INDENT = 19;

		// TreeView adds a little space (looks like 2 pixels y and 3 pixels x) to the node images and
		// node text. Reduced the padding to 3 pixels.
		//
		internal const int DEFAULT_IMAGE_PADDING = 3;

		/// <summary>
		/// Time window, in milliseconds of a Windows Forms timer, for keyboard search. It
		/// determines how long typed characters are collected into one search string.
		/// </summary>
		internal const int KEYBOARD_SEARCH_INTERVAL = 500;

		// Set this value to 15 pixels so that the user doesn't need to be very accurate when hovering the mouse
		// at the edge of the control when drag scrolling.
		private const int autoDragScrollThreshold = 15;

		/// <summary>
		/// In milliseconds, so 2000 is a two-second hover over a node during a drag.
		/// </summary>
		internal const int AUTO_DRAG_HOVER_INTERVAL_DEFAULT = 2000;
		#endregion Constants

		private int imagePadding;

        private Infragistics.Shared.UltraLicense license = null;

		#region Private Members

		private UltraTreeUIElement				element = null;
		private UIElementBorderStyle			borderStyle;
		private TreeNodesCollection				nodes;
		private Override						overrideObj;

		private Infragistics.Shared.SubObjectPropChangeEventHandler subObjectPropChangeHandler = null;

		private int nextNodeIndex;
		private UltraTreeNode					activeNode  = null;
		private UltraTreeNode					hotTrackingNode = null;
		private int								indent;
		/// <summary>
		/// The selection as it stood when a selection gesture began. It is kept apart from the live
		/// selectedNodes.
		/// </summary>
		private SelectedNodesCollection			initialSelection  = null;
		private SelectedNodesCollection	        selectedNodes = null;
		/// <summary>
		/// Anchor node for range selection. A range extends from this node to the node being
		/// clicked.
		/// </summary>
		private UltraTreeNode					pivotItem	= null;
		private Scrollbar						scrollable	= null;
		private ISelectionStrategyFilter		selectionStrategyFilter;
		private ISelectionStrategy				defaultSelectionStrategy;
		private bool							showLines;
		private bool							showRootLines;
		private Color							nodeConnectorColor;
		private NodeConnectorStyle				nodeConnectorStyle;		
		private Color							expansionIndicatorColor;
		private bool							hideSelection;
		private ImageList						imageList = null;
		private Size							leftImagesSize;
		private Size							rightImagesSize;
		private NodeLevelOverridesCollection	nodeLevelOverrides;
		private string							pathSeparator;
		private AppearanceHolder				appearanceHolder;
		private AppearancesCollection			appearances;
		private ScrollbarControl				scrollbarControl;

		private bool recalcVScrollbars;
		private bool recalcHScrollbars;

		private TreeKeyActionMappings			keyActionMappings;

		private UltraTreeNode					topNode;

		// These are used to store temp edit control.
		//
		internal LabelEditNodeBase				labelEditNode		= null;
		/// <summary>
		/// Holds which events are in progress or suppressed. FireEvent consults it before every
		/// event.
		/// </summary>
		private TreeEventManager				eventManager		= null;
		/// <summary>
		/// Lookup of node keys across the whole tree.
		/// </summary>
		private HybridDictionary				treeNodeKeys		= null;

		// This boolean is always true while the underlying tree is being initialized 
		// and/or loaded
		//
		private bool							initializing		= false;

		// Used to search the tree by pressing keyboard chars.
		//
		private bool allowKeyboardSearch = true;
		/// <summary>
		/// Characters typed so far for keyboard search. It is null when no search is pending.
		/// </summary>
		private string keyboardSearchString = null;
		private int timerCount;

		private Infragistics.Win.UltraWinScrollBar.ScrollBarLook scrollbarLook;

		internal System.EventHandler keyboardTimerTickHandler;

		internal System.Windows.Forms.Timer keyboardTimer = null;
		private bool allowAutoDragScrolling = true;

		internal System.EventHandler dragHoverTimerTickHandler;
		internal System.Windows.Forms.Timer dragHoverTimer = null;
		private UltraTreeNode lastHoverNode;
		/// <summary>
		/// 2000 matches AUTO_DRAG_HOVER_INTERVAL_DEFAULT. While the field holds that value, it
		/// counts as the default delay.
		/// </summary>
		private int autoDragExpandDelay = 2000; // the default type-defined value indicates default AutoDragExpandDelay
		internal bool dragInProgress = false;

		internal ToolTip toolTip;

		private bool fullRowSelect;

		private string oldLabelEditText = null;

		private VisibleNodesManager visibleNodesManager;

		/// <summary>
		/// A counter that changes when the vertical scroll position changes, so cached positions
		/// can be compared against it.
		/// </summary>
		private uint verticalPositionVersion;

		private bool isScrollingVertically;
		private bool isOnNodePropertyEditor;
		private Color imageTransparentColor;

		// Added a flag indicating whether we are in an external drag/drop operation
		private bool isInExternalDragDropOperation;

		private EditorWithText defaultEditor;
		private UltraTreeEditorOwner editorOwner;
		/// <summary>
		/// The last key combination seen by the editor during label editing. Keys.None means no key
		/// has been recorded yet.
		/// </summary>
		private Keys lastEditorKeyDownKeyData = Keys.None;
		/// <summary>
		/// Reentrancy flags, so that beginning or ending a label edit is not reentered while one is
		/// already running.
		/// </summary>
		private bool inBeginEdit = false, inEndEdit = false;

		private UltraTreeNode showingTipForNode = null;

		private bool isDeserializing = false;

		private System.Windows.Forms.Timer mouseDownTimer;

		/// <summary>
		/// Version number for layout metrics. It is compared in the same way to detect stale
		/// measurements.
		/// </summary>
		private int metricsVersion;

		#region Events
		
		#region FireEvent

		/// <summary>
		/// Central dispatcher for every tree event. Each guard returns quietly, so an event that is
		/// suppressed, blocked or unknown raises nothing and throws nothing. While the control is
		/// initializing or loading, no event reaches host code at all.
		/// </summary>
		internal void FireEvent( TreeEventIds id, EventArgs e )
		{
			// This check comes first so that nothing is counted by the event manager during
			// initialization.
			if ( this.Initializing )
				return;

			// The event manager decides whether this id may fire now. It can refuse an event
			// because of another event that is already in progress.
			if ( !this.EventManager.CanFireEvent( id ) )
				return;

			// A value cast into TreeEventIds that is not a declared member has no case in the
			// switch below. Returning here keeps the in-progress count from being touched for such
			// a value.
			if ( !Enum.IsDefined( typeof( TreeEventIds ), id ) )
				return;

			// Marks the event as in progress before any handler runs. CanFireEvent can then see it
			// if a handler triggers another event.
			this.EventManager.IncrementInProgress( id );

			// Each case casts e to the argument type its On method expects. A mismatched EventArgs
			// throws InvalidCastException, and the finally block below still balances the count.
			try 
			{
				switch ( id )
				{
					case TreeEventIds.AfterActivate :
						this.OnAfterActivate( (NodeEventArgs)e );
						break;
					case TreeEventIds.AfterCheck :
						this.OnAfterCheck( (NodeEventArgs)e );
						break;
					case TreeEventIds.AfterCollapse :
						this.OnAfterCollapse( (NodeEventArgs)e );
						break;
					case TreeEventIds.AfterCopy :
						this.OnAfterCopy( (AfterCopyEventArgs)e );
						break;
					case TreeEventIds.AfterCut :
						this.OnAfterCut( (AfterCutEventArgs)e );
						break;
					case TreeEventIds.AfterDelete :
						this.OnAfterDelete( e );
						break;
					case TreeEventIds.AfterExpand :
						this.OnAfterExpand( (NodeEventArgs)e );
						break;
					case TreeEventIds.AfterLabelEdit :
						this.OnAfterLabelEdit( (NodeEventArgs)e );
						break;
					case TreeEventIds.AfterPaste :
						this.OnAfterPaste( (AfterPasteEventArgs)e );
						break;
					case TreeEventIds.AfterSelect :
						this.OnAfterSelect( (SelectEventArgs)e );
						break;
					case TreeEventIds.BeforeActivate :
						this.OnBeforeActivate( (CancelableNodeEventArgs)e );
						break;
					case TreeEventIds.BeforeCheck :
						this.OnBeforeCheck( (BeforeCheckEventArgs)e );
						break;
					case TreeEventIds.BeforeCollapse :
						this.OnBeforeCollapse( (CancelableNodeEventArgs)e );
						break;
					case TreeEventIds.BeforeCopy :
						this.OnBeforeCopy( (BeforeCopyEventArgs)e );
						break;
					case TreeEventIds.BeforeCut :
						this.OnBeforeCut( (BeforeCutEventArgs)e );
						break;
					case TreeEventIds.BeforeDelete :
						this.OnBeforeDelete( (BeforeNodesDeletedEventArgs)e );
						break;
					case TreeEventIds.BeforeExpand :
						this.OnBeforeExpand( (CancelableNodeEventArgs)e );
						break;
					case TreeEventIds.BeforeLabelEdit :
						this.OnBeforeLabelEdit( (CancelableNodeEventArgs)e );
						break;
					case TreeEventIds.BeforePaste :
						this.OnBeforePaste( (BeforePasteEventArgs)e );
						break;
					case TreeEventIds.BeforeSelect :
						this.OnBeforeSelect( (BeforeSelectEventArgs)e );
						break;
					case TreeEventIds.PasteError :
						this.OnPasteError( (PasteErrorEventArgs)e );
						break;
					case TreeEventIds.SelectionDragStart :
						// SelectionDragStart ignores e; OnSelectionDragStart builds its own empty
						// EventArgs.
						this.OnSelectionDragStart( );
						break;
					case TreeEventIds.ValidateLabelEdit :
						this.OnValidateLabelEdit( (ValidateLabelEditEventArgs)e );
						break;

						// Fire the Scroll event.
						// 
					case TreeEventIds.Scroll :
						this.OnScroll( (TreeScrollEventArgs)e );
						break;
				}
			}
			finally
			{
				// This runs in finally so that an exception thrown by a handler cannot leave the
				// id marked in progress. If it stayed marked, later firings of the same id could
				// be blocked.
				this.EventManager.DecrementInProgress( id );
			}
		}

		#endregion FireEvent
		

		/// <summary>
		/// Occurs when a node is activated.
		/// </summary>
		[LocalizedDescription("LD_UltraTree_E_AfterActivate")]
		public event AfterNodeChangedEventHandler AfterActivate
		{
			// Handlers are stored in the Component Events list under a per-event key, so events
			// with no subscribers take no field of their own.
			add
			{
				Events.AddHandler(EVENT_AFTERACTIVATE, value );
			}
			remove
			{
				Events.RemoveHandler(EVENT_AFTERACTIVATE, value );
			}
		}

		/// <summary>
		/// Occurs when the checked state of a node changes.
		/// </summary>
		[LocalizedDescription("LD_UltraTree_E_AfterCheck")]
		public event AfterNodeChangedEventHandler AfterCheck
		{
			add
			{
				Events.AddHandler(EVENT_AFTERCHECK, value );
			}
			remove
			{
				Events.RemoveHandler(EVENT_AFTERCHECK, value );
			}
		}

		/// <summary>
		/// Occurs when a node is collapsed.
		/// </summary>
		[LocalizedDescription("LD_UltraTree_E_AfterCollapse")]
		public event AfterNodeChangedEventHandler AfterCollapse
		{
			add
			{
				Events.AddHandler(EVENT_AFTERCOLLAPSE, value );
			}
			remove
			{
				Events.RemoveHandler(EVENT_AFTERCOLLAPSE, value );
			}
		}

		/// <summary>
		/// Occurs after a selection has been copied to the internal clipboard.
		/// </summary>
		/// <seealso cref="AfterCopyEventArgs"/>
		/// <seealso cref="BeforeCopyEventHandler"/>
		[LocalizedDescription("LD_UltraTree_E_AfterCopy")]
		public event AfterCopyEventHandler AfterCopy
		{
			add
			{
				Events.AddHandler(EVENT_AFTERCOPY, value );
			}
			remove
			{
				Events.RemoveHandler(EVENT_AFTERCOPY, value );
			}
		}

		/// <summary>
		/// Occurs after a selection has been cut to the internal clipboard.
		/// </summary>
		/// <seealso cref="AfterCutEventArgs"/>
		/// <seealso cref="BeforeCutEventHandler"/>
		[LocalizedDescription("LD_UltraTree_E_AfterCut")]
		public event AfterCutEventHandler AfterCut
		{
			add
			{
				Events.AddHandler(EVENT_AFTERCUT, value );
			}
			remove
			{
				Events.RemoveHandler(EVENT_AFTERCUT, value );
			}
		}

		/// <summary>
		/// Occurs after a node has been deleted by a user.
		/// </summary>
		[LocalizedDescription("LD_UltraTree_E_AfterDelete")]
		public event ChangedEventHandler AfterDelete
		{
			add
			{
				Events.AddHandler(EVENT_AFTERDELETE, value );
			}
			remove
			{
				Events.RemoveHandler(EVENT_AFTERDELETE, value );
			}
		}

		/// <summary>
		/// Occurs when a node is expanded.
		/// </summary>
		[LocalizedDescription("LD_UltraTree_E_AfterExpand")]
		public event AfterNodeChangedEventHandler AfterExpand
		{
			add
			{
				Events.AddHandler(EVENT_AFTEREXPAND, value );
			}
			remove
			{
				Events.RemoveHandler(EVENT_AFTEREXPAND, value );
			}
		}

		/// <summary>
		/// Occurs when the label of a node is successfully edited by a user.
		/// </summary>
		[LocalizedDescription("LD_UltraTree_E_AfterLabelEdit")]
		public event AfterNodeChangedEventHandler AfterLabelEdit
		{
			add
			{
				Events.AddHandler(EVENT_AFTERLABELEDIT, value );
			}
			remove
			{
				Events.RemoveHandler(EVENT_AFTERLABELEDIT, value );
			}
		}

		/// <summary>
		/// Occurs after the contents of the clipboard are added to the tree.
		/// </summary>
		/// <seealso cref="AfterPasteEventArgs"/>
		/// <seealso cref="BeforePasteEventHandler"/>
		[LocalizedDescription("LD_UltraTree_E_AfterPaste")]
		public event AfterPasteEventHandler AfterPaste
		{
			add
			{
				Events.AddHandler(EVENT_AFTERPASTE, value );
			}
			remove
			{
				Events.RemoveHandler(EVENT_AFTERPASTE, value );
			}
		}

		/// <summary>
		/// Occurs after the selection state of one or more nodes is changed.
		/// </summary>
		[LocalizedDescription("LD_UltraTree_E_AfterSelect")]
		public event AfterNodeSelectEventHandler AfterSelect
		{
			add
			{
				Events.AddHandler(EVENT_AFTERSELECT, value );
			}
			remove
			{
				Events.RemoveHandler(EVENT_AFTERSELECT, value );
			}
		}

		/// <summary>
		/// Occurs when a node is being activated.
		/// </summary>
		[LocalizedDescription("LD_UltraTree_E_BeforeActivate")]
		public event BeforeNodeChangedEventHandler BeforeActivate
		{
			add
			{
				Events.AddHandler(EVENT_BEFOREACTIVATE, value );
			}
			remove
			{
				Events.RemoveHandler(EVENT_BEFOREACTIVATE, value );
			}
		}

		/// <summary>
		/// Occurs when a node's checkbox is being changed.
		/// </summary>
		[LocalizedDescription("LD_UltraTree_E_BeforeCheck")]
		public event BeforeCheckEventHandler BeforeCheck
		{
			add
			{
				Events.AddHandler(EVENT_BEFORECHECK, value );
			}
			remove
			{
				Events.RemoveHandler(EVENT_BEFORECHECK, value );
			}
		}

		/// <summary>
		/// Occurs when a node is about to be collapsed.
		/// </summary>
		[LocalizedDescription("LD_UltraTree_E_BeforeCollapse")]
		public event BeforeNodeChangedEventHandler BeforeCollapse
		{
			add
			{
				Events.AddHandler(EVENT_BEFORECOLLAPSE, value );
			}
			remove
			{
				Events.RemoveHandler(EVENT_BEFORECOLLAPSE, value );
			}
		}

		/// <summary>
		/// Occurs before a selection is copied to the internal clipboard.
		/// </summary>
		/// <seealso cref="BeforeCopyEventArgs"/>
		/// <seealso cref="AfterCopyEventHandler"/>
		[LocalizedDescription("LD_UltraTree_E_BeforeCopy")]
		public event BeforeCopyEventHandler BeforeCopy
		{
			add
			{
				Events.AddHandler(EVENT_BEFORECOPY, value );
			}
			remove
			{
				Events.RemoveHandler(EVENT_BEFORECOPY, value );
			}
		}

		/// <summary>
		/// Occurs before a selection is cut to the internal clipboard.
		/// </summary>
		/// <seealso cref="BeforeCutEventArgs"/>
		/// <seealso cref="AfterCutEventHandler"/>
		[LocalizedDescription("LD_UltraTree_E_BeforeCut")]
		public event BeforeCutEventHandler BeforeCut
		{
			add
			{
				Events.AddHandler(EVENT_BEFORECUT, value );
			}
			remove
			{
				Events.RemoveHandler(EVENT_BEFORECUT, value );
			}
		}

		/// <summary>
		/// Occurs before a node is about to be deleted.
		/// </summary>
		[LocalizedDescription("LD_UltraTree_E_BeforeDelete")]
		public event BeforeNodeDeleteChangedEventHandler BeforeDelete
		{
			add
			{
				Events.AddHandler(EVENT_BEFOREDELETE, value );
			}
			remove
			{
				Events.RemoveHandler(EVENT_BEFOREDELETE, value );
			}
		}

		/// <summary>
		/// Occurs when label editing for a node is about to start.
		/// </summary>
		[LocalizedDescription("LD_UltraTree_E_BeforeLabelEdit")]
		public event BeforeNodeChangedEventHandler BeforeLabelEdit
		{
			add
			{
				Events.AddHandler(EVENT_BEFORELABELEDIT, value );
			}
			remove
			{
				Events.RemoveHandler(EVENT_BEFORELABELEDIT, value );
			}
		}

		/// <summary>
		/// Occurs when a node is about to be expanded.
		/// </summary>
		[LocalizedDescription("LD_UltraTree_E_BeforeExpand")]
		public event BeforeNodeChangedEventHandler BeforeExpand
		{
			add
			{
				Events.AddHandler(EVENT_BEFOREEXPAND, value );
			}
			remove
			{
				Events.RemoveHandler(EVENT_BEFOREEXPAND, value );
			}
		}

		/// <summary>
		/// Occurs before the current contents of the internal clipboard are added to the tree.
		/// </summary>
		/// <seealso cref="BeforePasteEventArgs"/>
		/// <seealso cref="AfterPasteEventHandler"/>
		[LocalizedDescription("LD_UltraTree_E_BeforePaste")]
		public event BeforePasteEventHandler BeforePaste
		{
			add
			{
				Events.AddHandler(EVENT_BEFOREPASTE, value );
			}
			remove
			{
				Events.RemoveHandler(EVENT_BEFOREPASTE, value );
			}
		}

		/// <summary>
		/// Occurs before the selection state of one or more nodes is changed.
		/// </summary>
		[LocalizedDescription("LD_UltraTree_E_BeforeSelect")]
		public event BeforeNodeSelectEventHandler BeforeSelect
		{
			add
			{
				Events.AddHandler(EVENT_BEFORESELECT, value );
			}
			remove
			{
				Events.RemoveHandler(EVENT_BEFORESELECT, value );
			}
		}

		/// <summary>
		/// Occurs when an error happens during a paste operation.
		/// </summary>
		/// <seealso cref="UltraTree.BeforePaste"/>
		/// <seealso cref="PasteErrorEventArgs"/>
		/// <seealso cref="BeforePasteEventArgs"/>
		/// <seealso cref="AfterPasteEventHandler"/>
		[LocalizedDescription("LD_UltraTree_E_PasteError")]
		public event PasteErrorEventHandler PasteError
		{
			add
			{
				Events.AddHandler(EVENT_PASTEERROR, value );
			}
			remove
			{
				Events.RemoveHandler(EVENT_PASTEERROR, value );
			}
		}

		/// <summary>
		/// Occurs when the UltraTree is scrolled. Scrolling refers to the amount of the UltraTree that can be viewed through the visible client area.
		/// </summary>
		[LocalizedDescription("LD_UltraTree_E_Scroll")]
		public event TreeScrollEventHandler Scroll
		{
			add
			{
				Events.AddHandler(EVENT_SCROLL, value);
			}
			remove
			{
				Events.RemoveHandler(EVENT_SCROLL, value);
			}
		}

		/// <summary>
		/// Occurs when drag and drop operation has been initiated on the UltraTree when dragging over the selection.
		/// </summary>
		[LocalizedDescription("LD_UltraTree_E_SelectionDragStart")]
		public event EventHandler SelectionDragStart
		{
			add
			{
				Events.AddHandler(EVENT_SELECTIONDRAGSTART, value );
			}
			remove
			{
				Events.RemoveHandler(EVENT_SELECTIONDRAGSTART, value );
			}
		}

		/// <summary>
		/// Occurs when the editing control loses focus.  Allows the item to be canceled.
		/// </summary>
		[LocalizedDescription("LD_UltraTree_E_event")]
		public event ValidateLabelEditEventHandler ValidateLabelEdit
		{
			add
			{
				Events.AddHandler(EVENT_VALIDATELABELEDIT, value );
			}
			remove
			{
				Events.RemoveHandler(EVENT_VALIDATELABELEDIT, value );
			}
		}

		/// <summary>
		/// Raises the AfterActivate event.
		/// </summary>
		/// <param name="e">A NodeEventArgs that contains the event data.</param>
		protected virtual void OnAfterActivate(NodeEventArgs e)
		{
			// Handlers are read from the Events list at the moment of raising. A subscription
			// added or removed by a handler takes effect on the next raise.
			AfterNodeChangedEventHandler handler
				= (AfterNodeChangedEventHandler)this.Events[EVENT_AFTERACTIVATE];

			if( handler != null)
				handler( this, e );
		}

		/// <summary>
		/// Raises the AfterCheck event.
		/// </summary>
		/// <param name="e">A NodeEventArgs that contains the event data.</param>
		protected virtual void OnAfterCheck(NodeEventArgs e)
		{
			AfterNodeChangedEventHandler handler
				= (AfterNodeChangedEventHandler)this.Events[EVENT_AFTERCHECK];

			if( handler != null)
				handler( this, e );
		}

		/// <summary>
		/// Raises the AfterCollapse event.
		/// </summary>
		/// <param name="e">A NodeEventArgs that contains the event data.</param>
		protected virtual void OnAfterCollapse(NodeEventArgs e)
		{
			AfterNodeChangedEventHandler handler
				= (AfterNodeChangedEventHandler)this.Events[EVENT_AFTERCOLLAPSE];

			if( handler != null)
				handler( this, e );
		}

		/// <summary>
		/// Raises the AfterCopy event.
		/// </summary>
		/// <seealso cref="UltraTree.AfterCopy"/>
		/// <param name="e">A AfterCopyEventArgs that contains the event data.</param>
		protected virtual void OnAfterCopy(AfterCopyEventArgs e)
		{
			AfterCopyEventHandler handler = ( AfterCopyEventHandler )this.Events[EVENT_AFTERCOPY];

			if( handler != null )
				handler( this, e );
		}

		/// <summary>
		/// Raises the AfterCut event.
		/// </summary>
		/// <seealso cref="UltraTree.AfterCut"/>
		/// <param name="e">A AfterCutEventArgs that contains the event data.</param>
		protected virtual void OnAfterCut(AfterCutEventArgs e)
		{
			AfterCutEventHandler handler = ( AfterCutEventHandler )this.Events[EVENT_AFTERCUT];

			if( handler != null )
				handler( this, e );
		}

		/// <summary>
		/// Raises the AfterDelete event.
		/// </summary>
		/// <seealso cref="UltraTree.AfterDelete"/>
		/// <param name="e">The EventArgs that contains the event data.</param>
		protected virtual void OnAfterDelete(EventArgs e)
		{
			ChangedEventHandler handler = (ChangedEventHandler)this.Events[EVENT_AFTERDELETE];

			if( handler != null )
				handler( this, e );
		}

		/// <summary>
		/// Raises the AfterExpand event.
		/// </summary>
		/// <param name="e">A NodeEventArgs that contains the event data.</param>
		protected virtual void OnAfterExpand(NodeEventArgs e)
		{
			AfterNodeChangedEventHandler handler
				= (AfterNodeChangedEventHandler)this.Events[EVENT_AFTEREXPAND];

			if( handler != null)
				handler( this, e );
		}

		/// <summary>
		/// Raises the AfterLabelEdit event.
		/// </summary>
		/// <param name="e">A NodeEventArgs that contains the event data.</param>
		protected virtual void OnAfterLabelEdit(NodeEventArgs e)
		{
			AfterNodeChangedEventHandler handler
				= (AfterNodeChangedEventHandler)this.Events[EVENT_AFTERLABELEDIT];

			if( handler != null)
				handler( this, e );
		}

		/// <summary>
		/// Raises the AfterPaste event.
		/// </summary>
		/// <param name="e">A AfterPasteEventArgs that contains the event data.</param>
		protected virtual void OnAfterPaste(AfterPasteEventArgs e)
		{
			AfterPasteEventHandler handler = ( AfterPasteEventHandler )this.Events[EVENT_AFTERPASTE];

			if( handler != null ) 
				handler( this, e );
		}

		/// <summary>
		/// Raises the AfterSelect event.
		/// </summary>
		/// <param name="e">A SelectEventArgs that contains the event data.</param>
		protected virtual void OnAfterSelect(SelectEventArgs e)
		{
			AfterNodeSelectEventHandler handler
				= (AfterNodeSelectEventHandler)this.Events[EVENT_AFTERSELECT];

			if( handler != null)
				handler( this, e );

			// The handlers run first, with the selection as it arrived. The appearance work below
			// is only done when at least one node was newly selected.
			if(e.NewSelections.Count == 0)
				return;
			
			// Nodes that have their own selected appearance may change size when selected, for
			// example through a different font. Those nodes are flagged for remeasuring.
			bool someNodeAppearancesChanged = false;
			UltraTreeNode node;
			
			NodeEnumerator nodesEnumerator = e.NewSelections.GetEnumerator();
			while ( nodesEnumerator.MoveNext() )
			{
				node = nodesEnumerator.Current;
				
				if( node.HasSelectedNodeAppearance )
                {
                    someNodeAppearancesChanged = true;
                    node.RecalcSize = true;
                }
			}

			// Child elements are dirtied only once, after the loop, and only if a node actually
			// needs remeasuring. This avoids a relayout for plain selections. When no UI element
			// exists yet, there is nothing to dirty.
			if ( someNodeAppearancesChanged && null != this.UIElement)
				this.UIElement.DirtyChildElements();
		}

		/// <summary>
		/// Raises the BeforeActivate event.
		/// </summary>
		/// <param name="e">A CancelableNodeEventArgs that contains the event data.</param>
		protected virtual void OnBeforeActivate(CancelableNodeEventArgs e)
		{
			BeforeNodeChangedEventHandler handler
				= (BeforeNodeChangedEventHandler)this.Events[EVENT_BEFOREACTIVATE];

			if( handler != null)
				handler( this, e );
		}

		/// <summary>
		/// Raises the BeforeCheck event.
		/// </summary>
		/// <param name="e">A BeforeCheckEventArgs that contains the event data.</param>
		protected virtual void OnBeforeCheck(BeforeCheckEventArgs e)
		{
			BeforeCheckEventHandler handler
				= (BeforeCheckEventHandler)this.Events[EVENT_BEFORECHECK];

			if( handler != null)
				handler( this, e );
		}

		/// <summary>
		/// Raises the BeforeCollapse event.
		/// </summary>
		/// <param name="e">A CancelableNodeEventArgs that contains the event data.</param>
		protected virtual void OnBeforeCollapse(CancelableNodeEventArgs e)
		{
			BeforeNodeChangedEventHandler handler
				= (BeforeNodeChangedEventHandler)this.Events[EVENT_BEFORECOLLAPSE];

			if( handler != null)
				handler( this, e );
		}

		/// <summary>
		/// Raises the BeforeCopy event.
		/// </summary>
		/// <seealso cref="UltraTree.BeforeCopy"/>
		/// <param name="e">A BeforeCopyEventArgs that contains the event data.</param>
		protected virtual void OnBeforeCopy(BeforeCopyEventArgs e)
		{
			BeforeCopyEventHandler handler = ( BeforeCopyEventHandler )this.Events[EVENT_BEFORECOPY];

			if( handler != null )
				handler( this, e );
		}

		/// <summary>
		/// Raises the BeforeCut event.
		/// </summary>
		/// <seealso cref="UltraTree.BeforeCut"/>
		/// <param name="e">A BeforeCutEventArgs that contains the event data.</param>
		protected virtual void OnBeforeCut(BeforeCutEventArgs e)
		{
			BeforeCutEventHandler handler = ( BeforeCutEventHandler )this.Events[EVENT_BEFORECUT];

			if( handler != null )
				handler( this, e );
		}

		/// <summary>
		/// Raises the BeforeDelete event.
		/// </summary>
		/// <param name="e">A BeforeNodesDeletedEventArgs that contains the event data.</param>
		protected virtual void OnBeforeDelete(BeforeNodesDeletedEventArgs e)
		{
			BeforeNodeDeleteChangedEventHandler handler
				= (BeforeNodeDeleteChangedEventHandler)this.Events[EVENT_BEFOREDELETE];

			if( handler != null )
				handler( this, e );
		}

		/// <summary>
		/// Raises the BeforeExpand event.
		/// </summary>
		/// <param name="e">A CancelableNodeEventArgs that contains the event data.</param>
		protected virtual void OnBeforeExpand(CancelableNodeEventArgs e)
		{
			BeforeNodeChangedEventHandler handler
				= (BeforeNodeChangedEventHandler)this.Events[EVENT_BEFOREEXPAND];

			if( handler != null)
				handler( this, e );
		}

		/// <summary>
		/// Raises the BeforeLabelEdit event.
		/// </summary>
		/// <param name="e">A CancelableNodeEventArgs that contains the event data.</param>
		protected virtual void OnBeforeLabelEdit(CancelableNodeEventArgs e)
		{
			BeforeNodeChangedEventHandler handler
				= (BeforeNodeChangedEventHandler)this.Events[EVENT_BEFORELABELEDIT];

			if( handler != null)
				handler( this, e );
		}

		/// <summary>
		/// Raises the BeforePaste event.
		/// </summary>
		/// <param name="e">A BeforePasteEventArgs that contains the event data.</param>
		/// <seealso cref="UltraTree.BeforePaste"/>
		protected virtual void OnBeforePaste(BeforePasteEventArgs e)
		{
			BeforePasteEventHandler handler = ( BeforePasteEventHandler ) this.Events[EVENT_BEFOREPASTE];

			if( handler != null ) 
				handler( this, e );
		}

		/// <summary>
		/// Raises the BeforeSelect event.
		/// </summary>
		/// <param name="e">A BeforeSelectEventArgs that contains the event data.</param>
		protected virtual void OnBeforeSelect(BeforeSelectEventArgs e)
		{
			BeforeNodeSelectEventHandler handler
				= (BeforeNodeSelectEventHandler)this.Events[EVENT_BEFORESELECT];

			if( handler != null)
				handler( this, e );
		}

		/// <summary>
		/// Raises the PasteError event.
		/// </summary>
		/// <param name="e">A PasteErrorEventArgs that contains the event data.</param>
		/// <seealso cref="UltraTree.BeforePaste"/>
		/// <seealso cref="UltraTree.PasteError"/>
		/// <seealso cref="BeforePasteEventArgs"/>
		/// <seealso cref="AfterPasteEventHandler"/>
		protected virtual void OnPasteError(PasteErrorEventArgs e)
		{
			PasteErrorEventHandler handler = ( PasteErrorEventHandler )this.Events[EVENT_PASTEERROR];

			if( handler != null )
				handler( this, e );
		}

		/// <summary>
		/// Raises the Scroll event.
		/// </summary>
		protected virtual void OnScroll(TreeScrollEventArgs e)
		{
			TreeScrollEventHandler handler = (TreeScrollEventHandler)this.Events[EVENT_SCROLL];

			if (handler != null)
				handler(this, e);
		}

		/// <summary>
		/// Raises the SelectionDragStart event
		/// </summary>
		protected virtual void OnSelectionDragStart( )
		{
			// The event carries no data, so a new EventArgs is passed each time instead of a
			// shared one.
			EventHandler eh = (EventHandler)this.Events[EVENT_SELECTIONDRAGSTART];

			if (eh != null)
				eh(this, new EventArgs());
		}

		/// <summary>
		/// Raises the ValidateLabelEdit event.
		/// </summary>
		/// <param name="e">EventArgs that contains the event data.</param>
		protected virtual void OnValidateLabelEdit(ValidateLabelEditEventArgs e)
		{
			// Handlers can cancel the edit through the arguments; the caller reads the result
			// after this returns.
			ValidateLabelEditEventHandler handler
				= (ValidateLabelEditEventHandler)this.Events[EVENT_VALIDATELABELEDIT];

			if( handler != null )
				handler( this, e );
		}

		#endregion Events

		#endregion Private Members

		#region Public Properties	

		#region About
		/// <summary>
		/// Displays the version of the UltraTree.
		/// </summary>
		/// <value>
		/// If an object is assigned to this property instead of leaving it empty the Design-Time Editor for it will 
		/// appear modal at design time. This editor is known as an Ellipses editor and replaces the PropertyGrid 
		/// normal custom editor window which may only be dismissed by selecting another property in the PropertyGrid 
		/// or hitting Enter.
		/// </value>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[DesignOnly(true)]
		[LocalizedDescription("LD_UltraTree_P_About")]
		[LocalizedCategory("LC_Design")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[ParenthesizePropertyName(true)]
		[EditorAttribute(typeof(Infragistics.Shared.AboutDialogEditor), typeof(System.Drawing.Design.UITypeEditor))]
		public object About 
		{
			// Always null. The property exists only so the designer shows the about dialog editor;
			// it holds no value.
			get{ return null; }
		}		
		#endregion About				
	
		#endregion Public Properties
	
        #region IUltraLicensedComponent Members

        /// <summary>
        /// Explicit implementation, so the license is reachable only through
        /// IUltraLicensedComponent. It stays null until assigned elsewhere.
        /// </summary>
        Infragistics.Shared.UltraLicense Shared.IUltraLicensedComponent.License
        {
            get
            {
                return license;
            }
        }
        #endregion
		
		#region Protected Properties

		#region SubObjectPropChangeHandler
		/// <summary>
		/// Created lazily and then cached, so every subscription and unsubscription uses the same
		/// delegate instance. A new instance on each get would make removing the handler fail to
		/// match the one that was added.
		/// </summary>
		protected Infragistics.Shared.SubObjectPropChangeEventHandler SubObjectPropChangeHandler 
		{
			get
			{
				if ( this.subObjectPropChangeHandler == null )
					this.subObjectPropChangeHandler = new Infragistics.Shared.SubObjectPropChangeEventHandler( this.OnSubObjectPropChanged );
				return this.subObjectPropChangeHandler;
			}
		}
		#endregion SubObjectPropChangeHandler
		
		#endregion Protected Properties

    }
    #endregion

}
