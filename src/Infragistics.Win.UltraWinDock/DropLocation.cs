/*
 * Works out where a dragged dockable pane would land and then applies that move. HitTest reads the
 * cursor position and the Ctrl key, finds the docking element under the cursor, and records the
 * planned change in the shared DropInfo: its kind, target parent, index and side. It also computes
 * the screen rectangle for the drop indicator, checks the pane's Allow settings and raises
 * BeforeDockChange. ProcessDrop later carries out whatever the last HitTest recorded, with manager
 * layout suspended, and then raises AfterDockChange. dropInfo, dropRect and tabLocation are
 * rewritten by every HitTest, so ProcessDrop is only meaningful after at least one HitTest.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using Infragistics.Win;
using Infragistics.Win.UltraWinTabs;

namespace Infragistics.Win.UltraWinDock
{
	/// <summary>
	/// Helper class used to calculate the drop location in relation to the mouse. 
	/// </summary>
	internal class DropLocation
	{                
        /// <summary>
        /// The pane being dragged. Every candidate target is compared against it, and its Manager
        /// is cached in the constructor, so it must not be null.
        /// </summary>
        private DockablePaneBase dragPane = null;

        // We keep track of where the mouse was relative to where the generatting 
        // mouse down was in the pane when the drag started.. This way, we can position
        // up a floating window accordingly 
        private decimal offsetX = 0;
        /// <summary>
        /// Both offsets are fractions of the pane size, not pixels. GetFloatRect multiplies them by
        /// the floating width and height, so offsetX 0.25 on a 200-wide pane places the rectangle
        /// 50 pixels left of the cursor.
        /// </summary>
        private decimal offsetY = 0;
        
        private UltraDockManager dockManager = null;
        /// <summary>
        /// One DropInfo instance is reused for the whole drag. HitTest resets it on each call, the
        /// Initialize helpers fill it in, and ProcessDrop acts on whatever it last held.
        /// </summary>
        private DropInfo dropInfo = new DropInfo();
        /// <summary>
        /// Screen rectangle of the drop indicator from the last HitTest. ProcessDrop uses its
        /// location for floating windows and its size when docking a new area.
        /// </summary>
        private Rectangle dropRect = Rectangle.Empty;
        /// <summary>
        /// Only GetRect changes this away from Default, and only for tab-group targets. HitTest
        /// puts it back to Default before each evaluation.
        /// </summary>
        private Location tabLocation = Location.Default;
        /// <summary>
        /// Records whether Ctrl was held during the most recent HitTest.
        /// </summary>
        private bool wasControlKeyDown = false;        

        /// <summary>
        /// The pane's Manager is read immediately, so a null dragPane throws here rather than
        /// later.
        /// </summary>
        internal DropLocation( DockablePaneBase dragPane, decimal offsetX, decimal offsetY )
        {
            this.dragPane = dragPane;
            this.dockManager = dragPane.Manager;
            this.offsetX = offsetX;
            this.offsetY = offsetY;            
        }
      

        /// <summary>
        /// Reflects the full outcome of the last HitTest: a recognized target, the Allow settings
        /// and any BeforeDockChange cancel. ProcessDrop does nothing while this is false.
        /// </summary>
        internal bool IsValidDropLocation
        {
            get 
            {
                return this.dropInfo.IsValidLocation; 
            }
        }

        internal DockablePaneBase DragPane
        {
            get 
            {
                return this.dragPane; 
            }
        }

        /// <summary>
        /// Reads the global modifier state at the moment of the call, not from a stored key event,
        /// so each HitTest sees the live Ctrl state.
        /// </summary>
        private bool IsControlKeyDown
        {
            get 
            {
				return ( ( Control.ModifierKeys & Keys.Control ) != 0 );                
            }
        }

        private UltraDockManager DockManager
        {
            get
            {
                return this.dockManager;
            }
        }           

        /// <summary>
        /// Position of the dragged pane's dock area within the manager's DockAreas. Returns 0 when
        /// either the manager or the pane is null. HitTest uses it as the index for a Ctrl-forced
        /// floating drop.
        /// </summary>
        private int CurrentDockAreaIndex
        {
            get 
            {
                if ( null != this.DockManager && null != this.DragPane )
                    return this.DockManager.DockAreas.IndexOf( this.DragPane.DockAreaPane );

                return 0;
            }
        }

		/// <summary>
		/// True when the dragged pane currently sits in a floating window.
		/// </summary>
		private bool IsFloating
		{
            get
            {
                return this.DragPane.DockedState == DockedState.Floating;
            }
		}

		/// <summary>
		/// Screen-coordinate rectangle of the last computed drop indicator.
		/// </summary>
		internal Rectangle DisplayRect
		{
            get
            {
                return this.dropRect;
            }
		}

		/// <summary>
		/// Where the indicator should draw its tab strip when the drop target is a tab group. It is
		/// Default for all other targets.
		/// </summary>
		internal Location TabLocation
		{
			get
			{
				return this.tabLocation;
			}
		}

        /// <summary>
        /// Starts a drop that creates a new docking area. The case is switched to
        /// FloatingWindowReposition only when all three hold: the dragged pane is itself a floating
        /// DockAreaPane and the target is Floating. In that case the existing window is moved
        /// instead of a new area being created.
        /// </summary>
        private void 
            InitializeNewDockAreaDropInfo( 
                DockedLocation   newLocation,    // dockedLocation of new dockarea  
                int              newIndex        // position of dockarea in collection
            )
        {          
            this.dropInfo.DockLocation = newLocation;
            this.dropInfo.PaneIndex = newIndex;

            // Example: dragging the whole floating area with Ctrl held gives
            // FloatingWindowReposition. Dragging one child pane out of that floating area gives
            // NewDockArea, because the child is not a DockAreaPane.
            if ( this.IsFloating == true && newLocation == DockedLocation.Floating && this.DragPane is DockAreaPane )
                this.dropInfo.DockType = DockChangeType.FloatingWindowReposition;
            else
                this.dropInfo.DockType = DockChangeType.NewDockArea;
        }


        // Returns false if no element or an invalid element ( like reserve pane stuff )

        private bool InitializDropInfoFromElement( UIElement element )
        {                                    
            // Maps each recognized element kind to a planned drop. It returns false for null or
            // for any element type not matched below, and HitTest then marks the location invalid.
            if ( element == null )
                return false;
            
            DockablePaneBase     compareToPane = this.DragPane;         
      
            // Hovering a splitter between docking areas plans a new area on the same side,
            // directly after the area that owns the splitter. For example, a sibling at index 2
            // gives insertion index 3.
            if ( element is WindowDockingAreaSplitterUIElement )
            {
                DockAreaPane sibling = element.GetContext( typeof(DockAreaPane), true ) as DockAreaPane;
                DockedLocation location = sibling.DockedLocation;
                int insertionPoint = this.DockManager.DockAreas.IndexOf( sibling ) + 1;

                this.InitializeNewDockAreaDropInfo( location, insertionPoint );
            }                                 
            else if ( element is PaneCaptionUIElement )
            {
                // Hovering a caption adds the dragged pane next to the captioned pane. If the
                // caption belongs to a group, it joins or wraps that group instead.
                DockablePaneBase dockPane = element.GetContext( typeof( DockablePaneBase ), true ) as DockablePaneBase;

                // go to sibling level
                if ( dockPane is DockableGroupPane )
                {
                    // A tab group receives the pane as its last tab. A split or sliding group is
                    // wrapped, at its parent's level, in a new tab group containing it and the
                    // dragged pane.
                    DockableGroupPane parentPane = (DockableGroupPane)dockPane;
                    switch ( parentPane.ChildPaneStyle )
                    {
                        case ChildPaneStyle.TabGroup: 
                            this.InitializeNewChildPane( parentPane, parentPane.Panes.Count );
                            break;
                        case ChildPaneStyle.VerticalSplit:
                        case ChildPaneStyle.HorizontalSplit:
                        case ChildPaneStyle.SlidingGroup:
                            this.InitializeNewGroupPane( parentPane.Parent, ChildPaneStyle.TabGroup, parentPane, false );
                            break;
                    }
                }
                else
                    this.InitializeNewGroupPane( dockPane.Parent, ChildPaneStyle.TabGroup, dockPane, false );
            }
            else if ( element is PaneSlidingGroupUIElement )
            {
                // Hovering a sliding-group button inserts the dragged pane at the hovered pane's
                // index within the same group.
                DockablePaneBase pane = element.GetContext( typeof(DockablePaneBase ), true ) as DockablePaneBase;
                DockableGroupPane groupPane = pane.Parent;
                
                int insertionPoint = groupPane.Panes.IndexOf( pane );
            
                // If we are in the same group, be careful about what we insert after
                // If we are below, we are inserting after, which does nothing if we are right after.
                // Ditto if we are above...              
                
                if ( groupPane == compareToPane.Parent )
                {
                    // When the pane is dragged within its own group over its own button, the index
                    // is moved one past its current position. For example, dragged pane at index 2
                    // hovering index 2 gives 3.
                    int compareIndex = groupPane.Panes.IndexOf( compareToPane );

                    if ( insertionPoint == compareIndex )
                        insertionPoint++;                    
                }                                        

                this.InitializeNewChildPane( groupPane, insertionPoint );
            }
            else if ( element is PaneSplitterUIElement )
            {
                // Hovering the splitter between two panes inserts at the index of the pane after
                // the splitter, so the dragged pane lands between the two.
                PaneSplitterUIElement splitter = (PaneSplitterUIElement)element;
                DockableGroupPane groupPane = splitter.GroupPane;                
                
                this.InitializeNewChildPane( groupPane, groupPane.Panes.IndexOf( splitter.PaneAfter ) );
            }
            else if ( element is TabItemUIElement || element is TabItemButtonUIElement )
            {
                // Dropping on a tab always targets the tab's group as a tab group, at the hovered
                // tab's index.
                DockablePaneBase dockPane = element.GetContext( typeof( DockablePaneBase), true ) as DockablePaneBase;
            
                DockableGroupPane groupPane = dockPane.Parent;

                this.dropInfo.PaneStyle = ChildPaneStyle.TabGroup;

                int insertionPoint = groupPane.Panes.IndexOf( dockPane );

                // See above

                if ( groupPane == compareToPane.Parent )
                {
                    int compareIndex = groupPane.Panes.IndexOf( compareToPane );

                    // Hovering the dragged pane's own tab leaves the index at the pane's current
                    // position.
                    if ( insertionPoint == compareIndex && dockPane != this.dragPane )
                        insertionPoint++;
                }
                this.InitializeNewChildPane( groupPane, insertionPoint );       
            }
            else if ( element is TabRowUIElement || element is TabGroupUIElement )
            {
                // Hovering the tab row or the tab group area appends the pane as the last tab.
                DockableGroupPane groupPane = element.GetContext( typeof( DockableGroupPane), true ) as DockableGroupPane;

                int insertionPoint = groupPane.Panes.Count;

                this.dropInfo.PaneStyle = ChildPaneStyle.TabGroup;

                // If the dragged pane already belongs to this group, its own slot is not counted.
                // For example, four tabs including the dragged one give index 3, the last
                // position.
                if ( compareToPane.Parent == groupPane )
                    insertionPoint--;

                this.InitializeNewChildPane( groupPane, insertionPoint );       
            }
            else
                return false;

            return true;
        }

        private void 
            InitializeNewGroupPane( 
                DockableGroupPane   parent,             
                ChildPaneStyle      paneStyleParent,    // the type of the parent group pane
                DockablePaneBase    siblingPane,
                bool                beforeSibling
            )
        {
            // If the type of the parent pane and our sibling match,
            // use a child pane, otherwise set up a new group around the sibling
            
            if ( parent != null && paneStyleParent == siblingPane.PaneStyle )
            {
                // Splitting in the same direction as the parent just inserts beside the sibling.
                // beforeSibling false places it one past the sibling, so a sibling at index 1
                // gives 2.
                int insertionPoint = parent.Panes.IndexOf( siblingPane );
                if ( !beforeSibling )
                    insertionPoint++;

                this.InitializeNewChildPane( parent, insertionPoint );   
            }
            else
            {                
                // Otherwise a new group of paneStyleParent is planned around the sibling. A null
                // parent means the sibling is a dock area itself, and ProcessDrop then builds a
                // new DockAreaPane instead of a nested group.
                this.dropInfo.DockLocation = siblingPane.DockAreaPane.DockedLocation;  
                this.dropInfo.DockType = DockChangeType.NewGroup;
                this.dropInfo.NewSibling = siblingPane;
                this.dropInfo.PaneStyle = paneStyleParent;
                this.dropInfo.NewParent = parent;

                // PaneIndex here is the dragged pane's slot inside the new two-member group. 0
                // puts it before the sibling and 1 puts it after.
                if ( beforeSibling )
				{
					this.dropInfo.PaneIndex = 0;
				}
                else
				{
					this.dropInfo.PaneIndex = 1;
				}
            }
        }

        
        private void 
            InitializeNewChildPane( 
                DockableGroupPane   parent,            
                int                 newIndex
            )
        {
            // The target side always comes from the parent's dock area, and the pane style from
            // the parent's own child style.
            this.dropInfo.DockLocation = parent.DockAreaPane.DockedLocation;   
            this.dropInfo.NewParent = parent;
            this.dropInfo.PaneIndex = newIndex;
            this.dropInfo.PaneStyle = parent.ChildPaneStyle;

            // Moving within the same parent counts as a reposition. Any other parent makes it a
            // new sibling. GetRect and ProcessDrop treat the two kinds differently.
            if ( this.dragPane.Parent == parent )
                this.dropInfo.DockType = DockChangeType.SiblingPaneReposition;
            else
                this.dropInfo.DockType = DockChangeType.NewSiblingPane;
        }


        internal bool HitTest()
        {  
            // Evaluates the drop target for the current cursor position and Ctrl state. The answer
            // is left in IsValidDropLocation, DisplayRect and TabLocation rather than in the
            // return value.
            Point    pt             = Control.MousePosition;                 
            bool     controlDown    = this.IsControlKeyDown; 
                       
            this.wasControlKeyDown   = controlDown;

            // Reset dropInfo regardless of control char     

            this.dropInfo.Reset();        
            
            this.dropInfo.Location = pt;

            this.tabLocation = Location.Default;             
                
            // Default style is the dragged pane's own. The Initialize helpers overwrite it when
            // they pick a target group.
            this.dropInfo.PaneStyle = this.DragPane.PaneStyle;                
                
            // Starts out valid. The steps below can only clear this flag: an unrecognized element,
            // a missing element in GetRect, a disallowed side or a cancelled event.
            this.dropInfo.IsValidLocation = true;

            // Holding Ctrl skips all hit testing and always plans a floating drop. It becomes a
            // window move if the pane is already a floating area.
            if ( true == controlDown )
            {
                this.InitializeNewDockAreaDropInfo( 
                    DockedLocation.Floating, 
                    this.CurrentDockAreaIndex );
            }
            else
            {
                // Control panes are included in the search, because the ignoreControlPane argument
                // is false.
                UIElement element = this.ElementFromPoint( pt, false );

                // If we don't hit within a control that we recogonize, then we try
                // for an area location              
                if ( element == null || this.DockManager.IsInheritedDesignComponent( element.Control ) )
                {                   
                    // With no usable element under the cursor, the drop is judged only by how
                    // close the cursor is to the edges of the docking areas.
                    int index = 0;
                    DockedLocation location = this.LocationFromPoint( pt, out index );

                    this.InitializeNewDockAreaDropInfo( location, index );                   
                }
                else
                {
                    // Walks up from the hit element to the nearest element that can accept a drop,
                    // skipping anything that belongs to the dragged pane itself.
                    UIElement compareElement = GetKnownDropElement( element, this.dragPane );                    

                    if ( compareElement == null )
                    {
                        // When nothing was found, the element is fetched again and the lookup is
                        // repeated before falling back to floating.
                        UIElement other = this.ElementFromPoint( pt, false );
                        element = other;                        
                        compareElement = this.GetKnownDropElement( other, this.dragPane );
                    }

                    if ( compareElement != null )
                    { 
                        // Over a pane's content area, the drop splits next to that pane on
                        // whichever edge the cursor is near.
                        if ( compareElement is PaneUIElement )
                        {
                            DockablePaneBase dockPane = element.GetContext( typeof(DockablePaneBase), true) as DockablePaneBase;
                        
                            // Climbs out of tab and sliding groups, so an edge split applies to
                            // the whole group rather than to one member. element follows along so
                            // that its rectangle is used below.
                            while ( dockPane != null && (dockPane.PaneStyle == ChildPaneStyle.SlidingGroup || dockPane.PaneStyle == ChildPaneStyle.TabGroup ) )
                            {
                                dockPane = dockPane.Parent;
                                if ( dockPane != null )
                                    element = dockPane.Element;
                            }

                            Rectangle rect = element.Control.RectangleToScreen(element.Rect);

                            // The range -28 to 0 means the cursor must be within 28 pixels inside
                            // an edge. For example, left edge at 100 with pt.X 120 gives leftDelta
                            // -20, which picks left when Y is inside. pt.X 140 gives -40 and no
                            // side, so the result is Floating.
                            DockedLocation location = DockedLocationFromPoint( rect, pt, -28, 0 );

                            // Left and right plan a vertical split, top and bottom a horizontal
                            // split. Left and top insert before the pane, right and bottom after
                            // it.
                            switch ( location )
                            {
                                case DockedLocation.Floating:
                                    // Being away from every edge of the hovered pane floats the
                                    // dragged pane as a new area, appended after all existing
                                    // ones.
                                    this.InitializeNewDockAreaDropInfo( location, this.DockManager.DockAreas.Count );
                                    break;
                                case DockedLocation.DockedLeft:
                                    this.InitializeNewGroupPane( dockPane.Parent, ChildPaneStyle.VerticalSplit, dockPane, true );
                                    break;
                                case DockedLocation.DockedRight:
                                    this.InitializeNewGroupPane( dockPane.Parent, ChildPaneStyle.VerticalSplit, dockPane, false );
                                    break;
                                case DockedLocation.DockedBottom:
                                    this.InitializeNewGroupPane( dockPane.Parent, ChildPaneStyle.HorizontalSplit, dockPane, false );
                                    break;
                                case DockedLocation.DockedTop:
                                    this.InitializeNewGroupPane( dockPane.Parent, ChildPaneStyle.HorizontalSplit, dockPane, true );
                                    break;
                            }
                        }
                        else if ( this.InitializDropInfoFromElement( compareElement ) == false )
                        {                            
                            this.dropInfo.IsValidLocation = false;
                        }

                    }
                    else
                    {
                        // No acceptable drop element was found under the cursor, so the pane
                        // floats as a new last area.
                        this.InitializeNewDockAreaDropInfo( 
                            DockedLocation.Floating, 
                            this.DockManager.DockAreas.Count );
                    }
                }
            }               

            // The rectangle is computed before the Allow checks. GetRect can also set tabLocation,
            // and for a NewSiblingPane with no element it clears IsValidLocation.
            this.dropRect = this.GetRect( this.dropInfo, pt ); 
                
            // If we do have a valid location that changes the docked side, check whether
            // docking to that side is allowed

            if ( this.dropInfo.IsValidLocation )
            {
                // Both reposition kinds keep the pane on its current side: a floating window stays
                // floating and a sibling reposition keeps the same parent. For all other kinds, a
                // side is checked only when it differs from the dragged pane's current side, and
                // any value other than True rejects the drop.
                switch ( this.dropInfo.DockType )
                {
                    case DockChangeType.FloatingWindowReposition:
                        break;
                    case DockChangeType.SiblingPaneReposition:
                        break;
                    default:
                        DockedLocation dragPaneLocation = this.dragPane.DockAreaPane.DockedLocation;

                        if ( dragPaneLocation != this.dropInfo.DockLocation )
                        {
                            switch ( this.dropInfo.DockLocation )
                            {
                                case DockedLocation.DockedTop:
                                    this.dropInfo.IsValidLocation = ( this.dragPane.SettingsResolved.AllowDockTop == DefaultableBoolean.True );                                
                                    break;
                                case DockedLocation.DockedBottom:
                                    this.dropInfo.IsValidLocation = ( this.dragPane.SettingsResolved.AllowDockBottom == DefaultableBoolean.True );                                
                                    break;
                                case DockedLocation.DockedLeft:
                                    this.dropInfo.IsValidLocation = ( this.dragPane.SettingsResolved.AllowDockLeft == DefaultableBoolean.True );                                
                                    break;
                                case DockedLocation.DockedRight:
                                    this.dropInfo.IsValidLocation = ( this.dragPane.SettingsResolved.AllowDockRight == DefaultableBoolean.True );                                
                                    break;
                                case DockedLocation.Floating:
                                    this.dropInfo.IsValidLocation = ( this.dragPane.SettingsResolved.AllowFloating == DefaultableBoolean.True );                                
                                    break;
                            }
                        }
                        break;
                }
            }            

          
            // If we do have a valid drag rect, poll the user for before docking info

            if ( this.dropInfo.IsValidLocation )
            {
                // Offers the planned change to handlers. Setting Cancel marks the location
                // invalid. This runs on every HitTest that reaches a valid location, so handlers
                // see it repeatedly while the mouse moves.
                BeforeDockChangeEventArgs args = new BeforeDockChangeEventArgs(
                    this.dropInfo.DockLocation, 
                    this.dropInfo.DockType, 
                    this.dropInfo.NewParent, 
                    this.dropInfo.PaneIndex,
                    this.dragPane );

                this.DockManager.FireEvent( DockManagerEventIds.BeforeDockChange, args );

                if ( args.Cancel )
                {                    
					this.dropInfo.IsValidLocation = false;
                }
            }
            
            // Always true. Callers read IsValidDropLocation for the actual verdict.
            return true;
        }


 
        internal void ProcessDrop()
        {
            // Carries out the plan left by the last HitTest. It must not run on an invalid plan,
            // because fields such as NewSibling or NewParent may be unset.
            if ( !this.IsValidDropLocation )
                return;

            // Layout stays suspended across all the collection changes below. AfterDockChange is
            // raised before ResumeLayout, so its handlers run while layout is still suspended.
            this.DockManager.SuspendLayout();

            switch( this.dropInfo.DockType )
            {
                case DockChangeType.FloatingWindowReposition:
                    // A whole floating window just moves to where the indicator was drawn. Its
                    // size is left unchanged.
                    this.dragPane.DockAreaPane.FloatingLocation = this.dropRect.Location;                    
                    break;
                case DockChangeType.NewDockArea:                    
                    // The PaneIndex recorded by HitTest becomes the dock-area index. The
                    // indicator's size becomes the new area's size. A Floating location uses the
                    // whole indicator rectangle instead.
                    switch ( this.dropInfo.DockLocation )
                    {
                        case DockedLocation.DockedBottom:
                            this.DockManager.DockPane( this.dragPane, DockedSide.Bottom, this.dropInfo.PaneIndex, this.dropRect.Size );
                            break;
                        case DockedLocation.DockedLeft:
                            this.DockManager.DockPane( this.dragPane, DockedSide.Left, this.dropInfo.PaneIndex, this.dropRect.Size );
                            break;
                        case DockedLocation.DockedRight:
                            this.DockManager.DockPane( this.dragPane, DockedSide.Right, this.dropInfo.PaneIndex, this.dropRect.Size );
                            break;
                        case DockedLocation.DockedTop:
                            this.DockManager.DockPane( this.dragPane, DockedSide.Top, this.dropInfo.PaneIndex, this.dropRect.Size );
                            break;
                        case DockedLocation.Floating:
                            this.DockManager.FloatPane( this.dragPane, false, this.dropRect );
                            break;
                    }                     
                    break;
                case DockChangeType.NewGroup:
                    
                    // If sibling and new parent match and length of new parent is equal to 2,
                    // then treat the new parent as a sibling...         
                    
                    DockableGroupPane newParent = null;
                    
                    // With a parent group, a new nested group of the planned style takes the
                    // sibling's slot in that parent. The sibling then moves into the new group at
                    // 0 and the dragged pane at PaneIndex.
                    if ( this.dropInfo.NewParent != null )
                    {
                        newParent = new DockableGroupPane();

                        newParent.ChildPaneStyle = this.dropInfo.PaneStyle;

                        // When the parent holds exactly these two panes, the dragged one is
                        // leaving, so the new group ends up replacing the parent's whole content
                        // and takes the parent's size. Otherwise it takes the sibling's size.
                        if ( this.dropInfo.NewSibling.Parent == this.dragPane.Parent && this.dropInfo.NewParent.Panes.Count == 2 )                        
                            newParent.Size = this.dropInfo.NewParent.DisplaySize;                        
                        else
                            newParent.Size = this.dropInfo.NewSibling.DisplaySize;

                        int newPaneLocation = this.dropInfo.NewParent.Panes.IndexOf( this.dropInfo.NewSibling );
                        this.dropInfo.NewParent.Panes.Insert( newParent, newPaneLocation );
                    }
                    else
                    {
                        // Without a parent, the sibling is a dock area, so a new DockAreaPane on
                        // the same side is created to hold both panes.
                        DockAreaPane newDockArea = new DockAreaPane( this.dropInfo.DockLocation );

                        newDockArea.ChildPaneStyle = this.dropInfo.PaneStyle;
                        
                        newDockArea.Size = this.dropInfo.NewSibling.DisplaySize;

                        int insertionPoint = 0;

                        // A dock-area sibling gives up its index and floating position to the new
                        // area. Any other sibling puts the new area last, at the indicator's
                        // location.
                        if ( this.dropInfo.NewSibling is DockAreaPane )
                        {
                            insertionPoint = this.DockManager.DockAreas.IndexOf( this.dropInfo.NewSibling );
                            newDockArea.FloatingLocation = ((DockAreaPane)this.dropInfo.NewSibling).FloatingLocation;
                        }
                        else
                        {
                            insertionPoint = this.DockManager.DockAreas.Count;
                            newDockArea.FloatingLocation = this.dropRect.Location;
                        }

                        this.DockManager.DockAreas.Insert( newDockArea, insertionPoint );
                        
                        newParent = newDockArea;
                    }                

					// let pane know its being moved.
					this.DockManager.RepositionPane( this.dropInfo.NewSibling, newParent, 0, false, false );

					// The fourth argument to RepositionPane is true for tab and sliding targets
					// and false for splits.
					bool simple = this.dropInfo.PaneStyle == ChildPaneStyle.TabGroup || this.dropInfo.PaneStyle == ChildPaneStyle.SlidingGroup;
                    this.DockManager.RepositionPane( this.DragPane, newParent, this.dropInfo.PaneIndex, simple, true );  

                    break;            
            
                case DockChangeType.NewSiblingPane:
                {                    
                    // Same argument rule as for a new group, applied to joining an existing
                    // parent.
                    bool isSimple = this.dropInfo.PaneStyle == ChildPaneStyle.TabGroup || this.dropInfo.PaneStyle == ChildPaneStyle.SlidingGroup;                    
                    this.DockManager.RepositionPane( this.DragPane, this.dropInfo.NewParent, this.dropInfo.PaneIndex, isSimple, true );
                    break;
                }
                case DockChangeType.SiblingPaneReposition:        
                    // Moving within the same parent always passes false for the fourth argument,
                    // whatever the group style.
                    this.DockManager.RepositionPane( this.DragPane, this.dropInfo.NewParent, this.dropInfo.PaneIndex, false, true );
                    break;            
            }

            PaneEventArgs pa = new PaneEventArgs( this.dragPane );

            // Raised after every applied drop of every kind, including a plain floating window
            // move.
            this.DockManager.FireEvent( DockManagerEventIds.AfterDockChange, pa );

            this.DockManager.ResumeLayout();           
        } 

	    static bool OutputDebug = false;


        private Rectangle NewDockAreaRect( DropInfo dropInfo, Point pt )
        {
            // A floating target just uses the cursor-anchored float rectangle. Docked targets are
            // fitted into the manager's containing rectangle, converted to screen coordinates.
            if ( dropInfo.DockState == DockedState.Floating )
                return this.GetFloatRect( pt );

            Rectangle innerBounds = this.DockManager.InnerDockedControlsBounds;
            // The level passed depends on PaneIndex. Index 1 passes PRIORITY_LEVEL_DOCKED_WINDOW
            // itself, and index 3 passes that constant minus 2.
            Rectangle containingRect = this.DockManager.ContainingRect( DockingAreaManager.PRIORITY_LEVEL_DOCKED_WINDOW - (dropInfo.PaneIndex - 1) );
            
            containingRect = this.DockManager.RectangleToScreen( containingRect );

            HAlign halign = HAlign.Left;
            VAlign valign = VAlign.Middle;
            Size rectSize;

            // If we a sibling, use the dragPanes size, otherwise use the area size     

            if ( this.dragPane.Parent == null )
                rectSize = this.dragPane.DisplaySize;
            else
            {
                // A split member keeps its own size. Members of other group styles use their
                // parent group's size, since the whole group is what moves.
                switch ( this.dragPane.PaneStyle )
                {
                    case ChildPaneStyle.HorizontalSplit:
                    case ChildPaneStyle.VerticalSplit:                    
                        rectSize = this.dragPane.DisplaySize;
                        break;
                    default:
                        rectSize = this.dragPane.Parent.DisplaySize  ; 
                        break;
                }
            }

            Rectangle rect = new Rectangle( Point.Empty, rectSize );
            
            switch ( dropInfo.DockLocation )
            {
                case DockedLocation.DockedBottom:
                case DockedLocation.DockedTop:
                    // Top and bottom areas span the full container width, and their height is
                    // capped at half the inner bounds. For example, inner height 600 and pane
                    // height 400 give 300.
                    rect.Height = Math.Min ( innerBounds.Height / 2, rect.Height );
                    rect.Width = containingRect.Width;
                    
                    halign = HAlign.Left;
                    valign = dropInfo.DockLocation == DockedLocation.DockedBottom ? VAlign.Bottom : VAlign.Top;
                    break;
                case DockedLocation.DockedLeft:
                case DockedLocation.DockedRight:                
                default:
                    
                    // Left and right areas, and any other location, span the full container
                    // height, with width capped at half the inner width.
                    rect.Width = Math.Min( innerBounds.Width / 2, rect.Width  );
                    rect.Height = containingRect.Height;
                    
                    halign = dropInfo.DockLocation == DockedLocation.DockedRight ? HAlign.Right: HAlign.Left;
                    valign = VAlign.Top;

                    break;
            }
            
            // Adjust dims within containing rect
            DrawUtility.AdjustHAlign( halign, ref rect, containingRect );
            // Alignment pins the rectangle to the matching edge of the container, so it previews
            // where the new area will appear.
            DrawUtility.AdjustVAlign( valign, ref rect, containingRect );

            return rect;
        }

        private Rectangle FloatingWindowRepositionRect( DropInfo dropInfo, Point pt )
        {
            // A floating window move always follows the cursor, adjusted by the drag offsets.
            return this.GetFloatRect( pt );
        }

        private Rectangle GetRect( DropInfo dropInfo, Point pt )
        {            
            // Builds the indicator rectangle for each kind of drop, in screen coordinates. Kinds
            // or styles not handled fall through to Rectangle.Empty at the end.
            switch( dropInfo.DockType )
            {
                case DockChangeType.FloatingWindowReposition:
                {
                    return GetFloatRect( pt );                    
                }
                case DockChangeType.NewDockArea:
                {                    
                    // Sizing for a new docked area follows the same rules as NewDockAreaRect:
                    // floating follows the cursor, while docked areas are sized from the dragged
                    // pane and capped at half the inner bounds.
                    if ( dropInfo.DockState == DockedState.Floating )
                        return GetFloatRect( pt );

                    Rectangle innerBounds = this.DockManager.InnerDockedControlsBounds;
                    // PaneIndex selects the containing level, with index 1 mapping to
                    // PRIORITY_LEVEL_DOCKED_WINDOW.
                    Rectangle containingRect = this.DockManager.ContainingRect( DockingAreaManager.PRIORITY_LEVEL_DOCKED_WINDOW - (dropInfo.PaneIndex - 1) );
            
                    containingRect = this.DockManager.RectangleToScreen( containingRect );

                    HAlign halign = HAlign.Left;
                    VAlign valign = VAlign.Middle;
                    Size rectSize;

                    // If we a sibling, use the dragPanes size, otherwise use the area size     

                    if ( this.dragPane.Parent == null )
                        rectSize = this.dragPane.DisplaySize;
                    else
                    {
                        // Split members use their own size, and other members use their parent
                        // group's size.
                        switch ( this.dragPane.PaneStyle )
                        {
                            case ChildPaneStyle.HorizontalSplit:
                            case ChildPaneStyle.VerticalSplit:                    
                                rectSize = this.dragPane.DisplaySize;
                                break;
                            default:
                                rectSize = this.dragPane.Parent.DisplaySize  ; 
                                break;
                        }
                    }

                    Rectangle rect = new Rectangle( Point.Empty, rectSize );
            
                    switch ( dropInfo.DockLocation )
                    {
                        case DockedLocation.DockedBottom:
                        case DockedLocation.DockedTop:
                            // Horizontal edge: full container width, and height at most half the
                            // inner height.
                            rect.Height = Math.Min ( innerBounds.Height / 2, rect.Height );
                            rect.Width = containingRect.Width;
                    
                            halign = HAlign.Left;
                            valign = dropInfo.DockLocation == DockedLocation.DockedBottom ? VAlign.Bottom : VAlign.Top;
                            break;
                        case DockedLocation.DockedLeft:
                        case DockedLocation.DockedRight:                
                        default:
                    
                            // Vertical edge or default: full container height, and width at most
                            // half the inner width.
                            rect.Width = Math.Min( innerBounds.Width / 2, rect.Width  );
                            rect.Height = containingRect.Height;
                    
                            halign = dropInfo.DockLocation == DockedLocation.DockedRight ? HAlign.Right: HAlign.Left;
                            valign = VAlign.Top;

                            break;
                    }
            
                    // Adjust dims within containing rect
                    DrawUtility.AdjustHAlign( halign, ref rect, containingRect );
                    // Pins the preview to the chosen edge of the container rectangle.
                    DrawUtility.AdjustVAlign( valign, ref rect, containingRect );

                    return rect;
                }
                case DockChangeType.NewGroup:
                {
                    // A new group is previewed over the sibling's on-screen area. A sibling
                    // without an element yields an empty rectangle, but the drop stays valid.
                    DockablePaneBase compareToPane = this.dropInfo.NewSibling;
                    UIElement groupElement = compareToPane.Element;

                    if ( groupElement == null )
                        return Rectangle.Empty;

                    Rectangle groupRect = groupElement.Rect;
										
                    // Convert to screen 																			
                    groupRect = groupElement.Control.RectangleToScreen( groupRect );

                    switch( dropInfo.PaneStyle )
                    {
                        case ChildPaneStyle.VerticalSplit:
                        case ChildPaneStyle.HorizontalSplit:
                        case ChildPaneStyle.SlidingGroup:
                        {                                
                            // Split previews cover half of the sibling. For example, width 300
                            // becomes 150, placed in the left or right half by PaneIndex 0 or 1.
                            // Sliding groups keep the full sibling rectangle.
                            Rectangle tempRect = groupRect;
                            
                            switch ( dropInfo.PaneStyle )
                            {
                                case ChildPaneStyle.VerticalSplit:
                                    tempRect.Width /= 2;
                                    if ( dropInfo.PaneIndex == 0 )
                                        DrawUtility.AdjustHAlign( HAlign.Left, ref tempRect, groupRect );
                                    else
                                        DrawUtility.AdjustHAlign( HAlign.Right, ref tempRect, groupRect );
                                break;
                                case ChildPaneStyle.HorizontalSplit:
                                    tempRect.Height /= 2;
                                    if ( dropInfo.PaneIndex == 0 )
                                        DrawUtility.AdjustVAlign( VAlign.Top, ref tempRect, groupRect );
                                    else
                                        DrawUtility.AdjustVAlign( VAlign.Bottom, ref tempRect, groupRect );
                                break;
                                case ChildPaneStyle.SlidingGroup:
                                    break;
                            }                            
                            groupRect = tempRect;
                            break;
                        }
                        case ChildPaneStyle.TabGroup:
                        {   
                            // Tab previews keep the whole sibling rectangle and choose where to
                            // draw tabs: a group sibling's own setting, else the new parent's when
                            // it has one pane, else Bottom.
                            if ( compareToPane is DockableGroupPane )
                                this.tabLocation = ((DockableGroupPane)compareToPane).GroupSettingsResolved.TabLocation;
                            else  if ( this.dropInfo.NewParent != null && this.dropInfo.NewParent.Panes.Count == 1 )
                                this.tabLocation = this.dropInfo.NewParent.GroupSettingsResolved.TabLocation;
                            else
                                this.tabLocation = Location.Bottom;

                            break;
                        }
                    }

                    return groupRect;
                }
                case DockChangeType.NewSiblingPane:
                {                    
                    // Joining an existing group needs that group's element. Without it, this is
                    // the one branch in GetRect that marks the drop invalid.
                    DockableGroupPane compareToPane = this.dropInfo.NewParent;
                    UIElement compareToElement = compareToPane.Element;
                
                    if ( compareToElement == null )
                    {
                        dropInfo.IsValidLocation = false;
                        return Rectangle.Empty;
                    }
                
                    // A tab target previews the whole group. It takes the group's tab location
                    // only while the group has a single pane.
                    if ( this.dropInfo.PaneStyle == ChildPaneStyle.TabGroup )
                    {                        
                        if ( compareToPane.Panes.Count == 1 )
                            this.tabLocation = compareToPane.GroupSettingsResolved.TabLocation;
                        
                        return compareToElement.Control.RectangleToScreen( compareToElement.Rect );
                    }
                    else
                    {                        
                        // Split and sliding previews are measured inside the group's pane control
                        // area rather than its full bounds.
                        compareToElement = compareToElement.GetDescendant( typeof( PaneControlAreaUIElement ) );
                        
                        Rectangle rect = compareToElement.Control.RectangleToScreen( compareToElement.Rect );
						
                        // Clamps the target index to the range 0 to Count. For example, 7 with 3
                        // panes becomes 3, and -1 becomes 0.
                        int newPaneIndex = Math.Max( 0, Math.Min( compareToPane.Panes.Count, this.dropInfo.PaneIndex ) );

					    Rectangle compareRect = rect;

                        switch ( this.dropInfo.PaneStyle )
                        {
                            case ChildPaneStyle.VerticalSplit:
                            case ChildPaneStyle.HorizontalSplit:
                                // Predicts the dragged pane's slot by sharing the space in
                                // proportion to pane sizes. The total is the visible panes plus
                                // the dragged pane, and one divider is removed per visible pane.
                                // Example: width 400, visible panes of 100 and 100, divider 4,
                                // dragged pane 200 gives total 400 and usable 392. Index 1 is then
                                // offset by 98 plus 4 and is 196 wide.
                                Size totalSize = Size.Empty;
                                bool vertical = ( this.dropInfo.PaneStyle == ChildPaneStyle.VerticalSplit );
                                Size sibRectSize = rect.Size;
                                int dividerSize = this.DockManager.SplitterBarWidth;

                                foreach ( DockablePaneBase p in compareToPane.Panes )
                                {											
                                    if ( p.IsVisible )
                                    {
                                        if ( vertical )
                                        {
                                            totalSize.Width += p.Size.Width;
                                            sibRectSize.Width -= dividerSize;
                                        }
                                        else
                                        {
                                            totalSize.Height += p.Size.Height;
                                            sibRectSize.Height -= dividerSize;
                                        }
                                    }
                                } 
                                
                                if ( vertical )
                                    totalSize.Width += this.dragPane.Size.Width;
                                else 
                                    totalSize.Height += this.dragPane.Size.Height;

								for ( int i = 0; i < newPaneIndex; i++ )
								{
									DockablePaneBase pane = compareToPane.Panes[i];

									if ( pane.IsVisible )
									{                                        
                                        if ( vertical )
                                        {
                                            // Decimal math before truncating to int avoids
                                            // integer-division loss. Max with 1 avoids dividing by
                                            // zero when every size is zero.
                                            int offsetX = (int)( (decimal)pane.Size.Width / (decimal)Math.Max( totalSize.Width, 1 ) * (decimal)sibRectSize.Width );
                                            compareRect.Offset( offsetX + dividerSize, 0 );
                                        }
                                        else
                                        {
                                            int offsetY = (int)( (decimal)pane.Size.Height / (decimal)Math.Max( totalSize.Height, 1 ) * (decimal)sibRectSize.Height );
                                            compareRect.Offset( 0, offsetY + dividerSize );
                                        }
									}
								}

								compareRect.Size = sibRectSize;

                                if ( vertical )
                                    compareRect.Width = (int)( (decimal)this.dragPane.Size.Width / (decimal)Math.Max( totalSize.Width, 1 ) * (decimal)sibRectSize.Width );                                
                                else
									compareRect.Height = (int)( (decimal)this.dragPane.Size.Height / (decimal)Math.Max( totalSize.Height, 1 ) * (decimal)sibRectSize.Height );									

                                // In case we got sized odd by dividers...
								compareRect.Intersect( rect );													
            
								// Clipping to the control area keeps rounding and divider
								// subtraction from spilling past the group's edge.
								return compareRect;
                            case ChildPaneStyle.SlidingGroup:
								// Sliding groups subtract each visible pane's button size from the
								// available length, then skip the buttons before the index.
								// Example: height 300 with three 20-high buttons leaves 240, and
								// index 2 starts 40 down.
								bool vert = ( compareToPane.GroupSettingsResolved.SlidingGroupOrientation == DefaultableOrientation.Vertical );
											
								Size slideRectSize = rect.Size;

								foreach ( DockablePaneBase p in compareToPane.Panes )
								{											
									if ( p.IsVisible )
									{													
										if ( vert )
											slideRectSize.Width -= p.Metrics.SlidingGroupSize.Width;
										else
											slideRectSize.Height -= p.Metrics.SlidingGroupSize.Height;
									}
								} 
											
								compareRect.Size = slideRectSize;

								for ( int i = 0; i < newPaneIndex; i++ )
								{
									DockablePaneBase p = compareToPane.Panes[i];
												
									if ( p.IsVisible )
									{													
										if ( vert )
											compareRect.Offset( p.Metrics.SlidingGroupSize.Width, 0 );
										else
											compareRect.Offset( 0, p.Metrics.SlidingGroupSize.Height );
									}
								}
									  
                                // In case we got sized odd by slider bars...
								compareRect.Intersect( rect );

								return compareRect;
                        }
                    }
                    // Reached only for a split or sliding style not matched above, ending in an
                    // empty rectangle.
                    break;
                }
                case DockChangeType.SiblingPaneReposition:
                {
                    // Repositioning inside the same parent previews at the dragged pane's own
                    // size, walked along the group's layout.
                    DockableGroupPane compareToPane = this.dropInfo.NewParent;
                    
                    UIElement compareToElement = compareToPane.Element;
                
                    // Tab groups preview the whole group, since a moved tab does not change the
                    // content area.
                    if ( this.dropInfo.PaneStyle == ChildPaneStyle.TabGroup )
                    {                         
                        return compareToElement.Control.RectangleToScreen( compareToElement.Rect );
                    }

                    compareToElement = compareToElement.GetDescendant( typeof( PaneControlAreaUIElement ) );

                    Rectangle rect = compareToElement.Control.RectangleToScreen( compareToElement.Rect );

                    UIElement dragPaneElement = this.dragPane.Element;

                    // Keeps the dragged pane's current size but starts from the control area's
                    // top-left corner, so the offsets below are measured from the first slot.
                    Rectangle dragPaneRect = dragPaneElement.Control.RectangleToScreen( dragPaneElement.Rect );
                    
                    // Adjust rect to virtualize the current position as offset from locator -
                    // this insures it is aligned correctly
                    dragPaneRect.Location = rect.Location;

                    switch ( this.dropInfo.PaneStyle )
                    {
                        case ChildPaneStyle.HorizontalSplit:
                        {
                            int dividerSize = this.DockManager.SplitterBarWidth;
											
                            int totalLength = 0;

                            // Adds each other pane's height plus a divider until PaneIndex panes
                            // have been counted, skipping the dragged pane. Example: panes A (100
                            // high), dragged, B (80 high), divider 4 and PaneIndex 2 give an
                            // offset of 188.
                            for ( int i = 0; i < compareToPane.Panes.Count; i++ )
                            {																			
                                if ( totalLength >= this.dropInfo.PaneIndex )
                                    break;

                                DockablePaneBase pane = compareToPane.Panes[i];
												
                                if ( pane != this.dragPane )
                                {
                                    totalLength++;
                                    dragPaneRect.Offset( 0, pane.DisplaySize.Height + dividerSize );
                                }
                            }
                                                      
                            // Clipping can shrink the preview, or leave it empty, when the slot
                            // runs past the group's edge.
                            dragPaneRect.Intersect( rect );                                    
                            return dragPaneRect;
                        }
                        case ChildPaneStyle.VerticalSplit:
                        {
                            int dividerSize = this.DockManager.SplitterBarWidth;
											
                            int totalLength = 0;

                            // Same walk as the horizontal case, but along widths.
                            for ( int i = 0; i < compareToPane.Panes.Count; i++ )
                            {																			
                                if ( totalLength >= this.dropInfo.PaneIndex )
                                    break;

                                DockablePaneBase pane = compareToPane.Panes[i];
												
                                if ( pane != this.dragPane )
                                {
                                    totalLength++;
                                    dragPaneRect.Offset( pane.DisplaySize.Width + dividerSize, 0 );
                                }
                            }
                                                      
                            dragPaneRect.Intersect( rect );                                    
                            return dragPaneRect;
                        }
                        case ChildPaneStyle.SlidingGroup:
                        {
                            // Sliding layouts have no dividers and are not clipped. The direction
                            // comes from the dragged pane's button orientation.
                            bool vertical = this.dragPane.HasVerticalSlidingGroupButton;

                            int totalLength = 0;

                            for ( int i = 0; i < compareToPane.Panes.Count; i++ )
                            {																			
                                if ( totalLength >= this.dropInfo.PaneIndex )
                                    break;

                                DockablePaneBase pane = compareToPane.Panes[i];

                                if ( pane != this.dragPane )
                                {
                                    totalLength++;

                                    if ( vertical )
                                        dragPaneRect.Offset( pane.DisplaySize.Width, 0 );
                                    else
                                        dragPaneRect.Offset( 0, pane.DisplaySize.Height );
                                }
                            }
                            return dragPaneRect;
                        }
                    }
                    break;
                }
            }
            // Any drop kind not handled above gets no indicator rectangle.
            return Rectangle.Empty;
        }


        // This goes through the hierarchy of elements and returns the first known drop element,
        // ignoring reserve panes type of stuff .. If it finds a valid element that is also in the dragPane hierarchy, it keeps looking

        private UIElement GetKnownDropElement( UIElement element, DockablePaneBase paneToIgnore )
        {
            // Tab items are returned as soon as they are met, even when they belong to the dragged
            // pane. Other recognized elements are accepted only if their pane is neither the
            // dragged pane nor, when it is a group, any pane inside it. An unrecognized chain
            // returns null.
            DockableGroupPane paneToIgnoreGroup = paneToIgnore as DockableGroupPane;

            for ( UIElement tempElement = element; tempElement != null; tempElement = tempElement.Parent )
            {                
                // Special control case. Used for tabs on the sliding group, but normally can only be
                // docked to existing pane.

                if ( tempElement is TabItemUIElement || tempElement is TabItemButtonUIElement )
                    return tempElement;

                if ( tempElement is WindowDockingAreaSplitterUIElement ||
                     tempElement is PaneCaptionUIElement ||    
                     tempElement is PaneSlidingGroupUIElement ||
                     tempElement is PaneSplitterUIElement ||
                     tempElement is TabRowUIElement ||
                     tempElement is TabGroupUIElement ||
                     tempElement is PaneUIElement  )
                { 
                    DockablePaneBase pane = tempElement.GetContext( typeof(DockablePaneBase), true) as DockablePaneBase;
                    
                    if ( pane != null && paneToIgnore != pane )
                    {
                        bool found = false;

                        // The true argument to Contains is passed so that nested descendants of a
                        // dragged group are skipped as well.
                        if ( paneToIgnoreGroup != null && paneToIgnoreGroup.Contains( pane, true ) )                                                    
                            found = true;
                    
                        if ( !found )
                            return tempElement;                        
                    }
                }
            }

            return null;
        }

        // Used for window border docking.

        private static DockedLocation DockedLocationFromPoint( Rectangle rect, Point pt, int minDelta, int maxDelta )
        {
            // Each delta is positive when the point lies outside that edge and negative when
            // inside. A side qualifies when its delta falls within minDelta to maxDelta.
            int leftDelta = rect.Left - pt.X;
            int topDelta = rect.Top - pt.Y;

            int bottomDelta = pt.Y - rect.Bottom;
            int rightDelta = pt.X - rect.Right;

            bool left = leftDelta <= maxDelta && leftDelta >= minDelta;
            bool right = rightDelta <= maxDelta && rightDelta >= minDelta;
            bool top = topDelta <= maxDelta && topDelta >= minDelta;
            bool bottom = bottomDelta <= maxDelta && bottomDelta >= minDelta;

            // If both top and bottom satisfy the criteria, take the closest             
            if ( top )
            {
                if ( bottom )
                {
                    if ( topDelta < bottomDelta )
                        bottom = false;
                    else 
                        top = false;
                }
            }

            // same
            if ( left )
            {
                if ( right )
                {
                    if ( leftDelta < rightDelta )
                        right = false;
                    else 
                        left = false;
                }
            }

            // Only one left. Now figure out direction in case we're inside corner
            //
            // This point gets evaluated if we have selected two directions ( left - top, etc ) and 
            // if both directions satisfied the below criteria 

            bool isCorner = false;

            if ( top || bottom )
            {
                if ( left || right )
                {
                    // When both a vertical and a horizontal side qualify, the edge with the
                    // smaller distance in absolute terms wins. For example, 5 pixels inside the
                    // left edge and 20 inside the top edge gives left.
                    int opposingMaxDelta = top ? topDelta : bottomDelta; 
                    int opposingAxisMaxDelta = left ? leftDelta : rightDelta;
					
                    // If this is true, we stay with opposing axis (we get here because the calculated val has been negated ) 
                    bool callForOpposingAxis = ( System.Math.Abs( opposingAxisMaxDelta ) < System.Math.Abs( opposingMaxDelta ) );
                        						
                    if ( callForOpposingAxis )					
                        top = bottom = false;
					else
                        left = right = false;

                    isCorner = true;
                }
            }

            // if we got here, we went left-right, but need to see if we're inside the Horz min or max boundaries.

            if ( !isCorner && ( top || bottom ) )
            {
                // Outside a corner, a top or bottom hit counts only when X lies within the
                // rectangle's width, and a left or right hit only when Y lies within its height.
                if ( pt.X < rect.Left || pt.X > rect.Right )
                    top = bottom = false;
            }
            else if ( !isCorner && ( left || right ) )
                if ( pt.Y < rect.Top || pt.Y > rect.Bottom)
                    left = right = false;
            
			// At most one side remains. Checks run left, right, top, bottom, and no side means
			// Floating.
			if ( left )
				return DockedLocation.DockedLeft;
			if ( right )
				return DockedLocation.DockedRight;
			if ( top )
				return DockedLocation.DockedTop;
			if ( bottom )
				return DockedLocation.DockedBottom;

            return DockedLocation.Floating;        
        }


        // Evaluate area     
        private DockedLocation LocationFromPoint( Point pt, out int dockAreaIndex )
        {
            // Inside the unpinned tab area, the cursor must be within 11 pixels inside the inner
            // dock area's edge, and the index is the area count. Outside it, the cursor must be
            // within 24 pixels beyond the edge, with index 0. For example, left edge at 50 and
            // pt.X 40 gives leftDelta 10, which means left.
            Rectangle unpinnedTabAreaBounds = this.dockManager.InnerUnpinnedTabAreaBounds;
            unpinnedTabAreaBounds = this.dockManager.RectangleToScreen( unpinnedTabAreaBounds );

            if ( unpinnedTabAreaBounds.Contains( pt ) )
            {                
                dockAreaIndex = this.DockManager.DockAreas.Count;

                Rectangle innerBounds = this.DockManager.InnerDockAreaBounds;
                innerBounds = this.DockManager.RectangleToScreen( innerBounds );

                return DockedLocationFromPoint( innerBounds, pt, -11, 0 );
            }
            else
            {
                DockedLocation location = DockedLocationFromPoint( unpinnedTabAreaBounds, pt, 0, 24 );
        
                dockAreaIndex = 0;        
                return location;
            }
        }
        
        
        // Call this instead of UIElement elementFromPoint from manager....        
        private UIElement ElementFromPoint( Point pt, bool ignoreControlPane )
        {   
            // Auto-hide and unpinned tab areas are excluded from the search. A dragged
            // DockAreaPane passes its container window to the locator together with the pane.
            WindowDockingArea wda = null;

            PaneLocator pl = new PaneLocator( this.DockManager );

            if ( this.dragPane is DockAreaPane )
                wda = ((DockAreaPane)this.dragPane).Container;

            pl.IncludeControlPanes = !ignoreControlPane;            
            pl.IncludeAutoHideControl = false;
            pl.IncludeUnpinnedTabAreas = false;  
			pl.FindPaneElement( pt, wda, this.dragPane );            
			
            return pl.Element;           
        }

        private Rectangle GetFloatRect( Point pt )
        {                     
            // Size rule: a pane inside a floating window uses that window's size. A sliding-group
            // member uses its parent's size. Any other pane uses its own size.
            DockablePaneBase pane = this.dragPane;              
				
            Size currentSize;

            // Check in case we are a child pane being dragged away .. Floating size of floatingParent is accurate in this case, whereas the pane's displaysize/size
			// is accurate compared to floatingParent.Panes(0 ). 
            if ( pane.ParentFloating != null )
                currentSize = pane.ParentFloating.DisplaySize;							
      
			// Check in case we are a child pane in a sliding group...
			else if ( pane.Parent != null && pane.PaneStyle == ChildPaneStyle.SlidingGroup )
				currentSize = pane.Parent.DisplaySize; 
			else
				currentSize = pane.DisplaySize;


            // The rectangle starts at the cursor and is shifted back by the grab offsets.
            Rectangle dropRect = new Rectangle( pt, currentSize );
        
            // On sizing, we need to offset our size by the size we were dragging at..             

            int xOffset = (int)( offsetX * (decimal)currentSize.Width );
            // Example: offsetY 0.1 on a 300-high pane gives a shift of 30 pixels, so the cursor
            // stays at the same relative spot on the pane it was grabbed.
            int yOffset = (int)( offsetY * (decimal)currentSize.Height );            
						
            dropRect.Offset( -xOffset, -yOffset );

            return dropRect;
        }

    }
}
