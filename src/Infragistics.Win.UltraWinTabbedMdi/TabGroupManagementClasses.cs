using System;
using System.Collections.Specialized;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

using Infragistics.Win;
using Infragistics.Win.UltraWinTabs;

namespace Infragistics.Win.UltraWinTabbedMdi
{
    #region TabGroupInfoManager Class

    /// <summary>
    /// A hashtable indexed by a MdiTabGroup object that lets you retrieve a TabGroupInfo object
    /// that stores information about the geometry of the control portion of the MdiTabGroup, its
    /// splitter and its form position.
    /// </summary>
    internal class TabGroupInfoManager
    {
        /// <summary>
        /// Extra room added to the tab row height for every tab style except DropDownList, so the
        /// tab strip does not sit flush against the document area.
        /// </summary>
        private const int TabGroupPadding = 2;

        /// <summary>
        /// One border style is shared by the border-width calculation here and by whatever draws
        /// the tab group control. If the two differ, the sizes no longer match the drawn border.
        /// </summary>
        internal const UIElementBorderStyle TabGroupControlBorderStyle = UIElementBorderStyle.RaisedSoft;

        /// <summary>
        /// The cached MDI client location. It is used to turn the relative rectangles stored in
        /// each TabGroupInfo into client coordinates.
        /// </summary>
        private Point mdiClientLocation = Point.Empty;
        /// <summary>
        /// While this flag is set, the location is read from the manager again instead of from the
        /// cache.
        /// </summary>
        private bool mdiClientLocationDirty = true;
        /// <summary>
        /// Set when groups may have been added, removed or resized. It forces a resync of the
        /// dictionary before any per-group recalculation.
        /// </summary>
        private bool tabGroupCollectionDirty = true;
        private HybridDictionary tabGroupInfos = null;

        /// <summary>
        /// Refers to the UltraTabbedMdiManager.
        /// </summary>
        private UltraTabbedMdiManager manager = null;

        internal TabGroupInfoManager( UltraTabbedMdiManager manager )
        {
            this.manager = manager;
        }

        /// <summary>
        /// The dictionary is created on first use. Code that must not create it checks the
        /// tabGroupInfos field for null instead.
        /// </summary>
        private HybridDictionary TabGroupInfos
        {
            get
            {
                if (null == this.tabGroupInfos)
                {
                    this.tabGroupInfos = new HybridDictionary( 3 );
                }

                return this.tabGroupInfos;
            }
        }

        private bool IsVerticalGroups { get { return Orientation.Vertical == this.manager.Orientation; } }

        private Point MdiClientLocation
        { 
            get 
            { 
                // The manager is queried whenever the flag is set. DirtyMdiClientLocation is the
                // only method here that sets the flag.
                if (this.mdiClientLocationDirty) 
                    this.mdiClientLocation = this.manager.MdiClientLocation;
                
                return this.mdiClientLocation;
            }
        }

        /// <summary>
        /// The order matters: the dictionary must hold one entry per group before
        /// RecalculateTabGroupInfos runs. Otherwise the per-group lookups return null.
        /// </summary>
        private void VerifyMetrics()
        {
            // Only do this if we're dirty.

            if ( this.tabGroupCollectionDirty )
            {
                this.tabGroupCollectionDirty = false;

                // Recalculate the collection of TabGroupInfo objects so it has one entry per
                // MdiTabGroup.

                this.ResyncTabGroupCollection();

                // Recalculate the metrics for all Tab Group Info objects.

                this.RecalculateTabGroupInfos();
            }
            else
            {
                // This path expects every group to already have an entry. The lookup cast yields
                // null for a group the dictionary does not hold.
                foreach (MdiTabGroup tabGroup in this.manager.TabGroups)
                {
                    TabGroupInfo tempTabGroupInfo = this.TabGroupInfos[tabGroup] as TabGroupInfo;

                    if (tempTabGroupInfo.Dirty)
                        this.RecalculateTabGroupInfo(tabGroup);
                }
            }
        }

        /// <summary>
        /// Resyncs only when the dictionary is missing or lacks this group. After that, only this
        /// group is recalculated, and only if it is dirty.
        /// </summary>
        private void VerifyTabGroupMetrics( MdiTabGroup tabGroup )
        {
            // Reading the field first avoids creating the dictionary just to test it.
            if (null == this.tabGroupInfos || !this.TabGroupInfos.Contains(tabGroup))
                this.ResyncTabGroupCollection();

            TabGroupInfo tempTabGroupInfo = this.TabGroupInfos[tabGroup] as TabGroupInfo;

            if ( true == tempTabGroupInfo.Dirty )
                this.RecalculateTabGroupInfo( tabGroup );
        }

        /// <summary>
        /// Make sure the hashtable of Tab GroupInfo objects has one entry per Tab GRoup object
        /// </summary>
        /// <returns>
        /// true if the collection was changed
        /// </returns>
        private bool ResyncTabGroupCollection()
        {
            // When the counts match and every group is already a key, the existing entries and
            // their dirty flags are left alone.
            if ( false == this.IsResyncNeeded() )
                return false;

            TabGroupInfo[] tabGroupInfoCollection = null;

            // Copy the current MdiTabGroupInfo objects into a tempoary array for reuse.

            if (null != this.tabGroupInfos && this.tabGroupInfos.Count > 0)
            {
                // Old entries are copied out and the dictionary is cleared. The TabGroupInfo
                // objects are then reused by position, not by the group they described.
                tabGroupInfoCollection = new TabGroupInfo[this.TabGroupInfos.Count];
                this.TabGroupInfos.Values.CopyTo( tabGroupInfoCollection, 0 );
                this.TabGroupInfos.Clear();
            }

            // Populate the hashtable with one entry per MdiTabGroup. If there are existing
            // TabGroupInfo objects we'll use those, otherwise create new ones. Note, we
            // can probably do alittle better on the dirty flags. For now, they are all
            // dirty.

            int idx = 0;

            foreach ( MdiTabGroup tabGroup in this.manager.TabGroups )
            {
                TabGroupInfo tempTabGroupInfo = null;

                if (null != tabGroupInfoCollection && idx < tabGroupInfoCollection.Length)
                {
                    // A reused object may still hold another group's rectangles, so it is marked
                    // dirty. It will be recalculated before its values are read.
                    tempTabGroupInfo = tabGroupInfoCollection[idx];
                    tempTabGroupInfo.Dirty = true;
                    idx++;
                }
                else
                {
                    // New TabGroupInfo objects start dirty. Old objects beyond the current group
                    // count are dropped.
                    tempTabGroupInfo = new TabGroupInfo();
                }

                this.TabGroupInfos.Add(tabGroup, tempTabGroupInfo );
            }

            // The collection changed.

            return true;
        }
        

        /// <summary>
        /// Nees to return true if the collection of TabGroupInfo objects doesn't match the MdiTabGroup
        /// collection.
        /// </summary>
        /// <returns></returns>
        private bool IsResyncNeeded()
        {
            // Check to see if the MdiTabGroup collection has more entries than the TabGroupInfo
            // collection.

            int tabGroupInfoCount = (null == this.tabGroupInfos) ? 0 : this.tabGroupInfos.Count;
            // HasTabGroups is checked before reading TabGroups.Count, so a manager with no groups
            // counts as zero.
            int tabGroupCount = this.manager.HasTabGroups ? this.manager.TabGroups.Count : 0;

            if ( tabGroupCount != tabGroupInfoCount )
                return true;

            // The collections have the same count but make sure the MdiTabGroup collection doesn't
            // contain any new ones.

            foreach ( MdiTabGroup tabGroup in this.manager.TabGroups )
            {
                // Equal counts alone are not enough, because a group may have been swapped for a
                // new one.
                if ( false == this.TabGroupInfos.Contains( tabGroup ) )
                    return true;
            }

            return false;
        }

        private void RecalculateTabGroupInfos()
        {
            foreach ( MdiTabGroup tabGroup in this.manager.TabGroups )
            {
                this.RecalculateTabGroupInfo( tabGroup );
            }
        }

        /// <summary>
        /// Splits a group's area into a splitter, a tab strip (the tab group control) and the form
        /// rectangle. Everything is relative to the MDI client origin. Example: with vertical
        /// groups, extent 200, common extent 500, tab row 24 with TopLeft tabs and splitter 4, the
        /// splitter is (196,0,4,500). The control is (0,0,196,24) and the form is (0,24,196,476).
        /// </summary>
        private void RecalculateTabGroupInfo( MdiTabGroup tabGroup )
        {
            TabGroupInfo tempTabGroupInfo = this.TabGroupInfos[tabGroup] as TabGroupInfo;

            bool isVerticalMdiGroups = this.IsVerticalGroups;
            int commonMdiClientExtent = this.manager.CommonMdiClientExtent;
            Infragistics.Win.UltraWinTabs.TabOrientation tabOrientation = tabGroup.SettingsResolved.TabOrientation;
            bool isVerticalTabsOrientation = IsVerticalTabOrientation( tabOrientation );
            int tabRowHeight;

            // With left or right tabs, the tab area's width is the thickness of the tab row.
            if (isVerticalTabsOrientation)
                tabRowHeight = tabGroup.TabManager.TabAreaSize.Width;
            else
                tabRowHeight = tabGroup.TabManager.TabAreaSize.Height;
                
            if (tabGroup.SettingsResolved.TabStyle != TabStyle.DropDownList)
                tabRowHeight += TabGroupPadding;

            // Extent runs along the direction the groups are stacked. The common MDI client extent
            // is the other dimension, shared by all groups.
            int tabGroupExtent = tabGroup.Extent;
            Point tabGroupOriginRelativeToMdiClientRect = this.GetRelativeTabGroupOrigin( tabGroup );
            Size areaSize;

            if ( isVerticalMdiGroups )
                areaSize = new Size( tabGroupExtent, commonMdiClientExtent );
            else
                areaSize = new Size( commonMdiClientExtent, tabGroupExtent );

            // Get the Tab Group Area.

            Rectangle unallocatedClientRect = new Rectangle( tabGroupOriginRelativeToMdiClientRect, areaSize );

            // Only one of the two conditional CalcSplitterRect calls below runs, so at most one
            // splitter is cut from the area.
            bool splitterPresent = this.NeedsSplitter( tabGroup );
            int splitterWidth = ( false == splitterPresent ) ? 0 : this.manager.SplitterWidth;

            Rectangle unallocatedTabGroupClientRect, tabGroupControlClientRect = Rectangle.Empty;
            Rectangle splitterClientRect = Rectangle.Empty;

            // Should we allocate the correct dimensions to the tab group control and
            // splitter rectangles before or after the tab group area. It depends on whether
            // there are vertical tabs or not on the next group (i.e. the tabs are on the left
            // or the right).

            bool allocateSplitterBeforeTabGroupArea = AllocateSplitterRectBeforeTabGroup( tabOrientation, isVerticalMdiGroups );

            // Only the horizontal-groups branch removes the tab group border from the control
            // size.
            if (isVerticalMdiGroups)
            {
                // Calc the splitters rectangle before or after allocating the tab group control.

                if (splitterPresent && allocateSplitterBeforeTabGroupArea)
                    splitterClientRect = this.CalcSplitterRect(splitterWidth, ref unallocatedClientRect);

                // Calc the rect for the tab group control, leaving what's left after the control
                // in the unallocatedClientRect rect.

                Size tabGroupControlSize = this.CalcTabGroupControlSize( tabRowHeight, unallocatedClientRect.Width, unallocatedClientRect.Height, tabOrientation );

                // The call shrinks unallocatedClientRect by the control's size. The splitter step
                // after it then works on what is left.
                tabGroupControlClientRect = this.CalcTabGroupControlRectangle( tabOrientation, tabGroupControlSize, ref unallocatedClientRect );

                // Calc the splitters rectangle before or after allocating the tab group control.

                if (true == splitterPresent && false == allocateSplitterBeforeTabGroupArea)
                    splitterClientRect = this.CalcSplitterRect(splitterWidth, ref unallocatedClientRect);

                // What remains after the splitter and control are cut out is the form rectangle.
                unallocatedTabGroupClientRect = unallocatedClientRect;
            }
            else 
            {
                // Calc the splitters rectangle before or after allocating the tab group control.

                if (true == splitterPresent && allocateSplitterBeforeTabGroupArea)
                    splitterClientRect = this.CalcSplitterRect(splitterWidth, ref unallocatedClientRect);

                // Calc the rect for the tab group control, leaving what's left after the control
                // in the unallocatedClientRect rect.

                Size tabGroupControlSize = this.CalcTabGroupControlSize( tabRowHeight, unallocatedClientRect.Height, unallocatedClientRect.Width, tabOrientation );

                // Take the tab group's border widths off the control size.
                //
                tabGroupControlSize = this.RemoveTabGroupBorder( tabGroup, tabGroupControlSize );

                tabGroupControlClientRect = this.CalcTabGroupControlRectangle( tabOrientation, tabGroupControlSize, ref unallocatedClientRect );

                // Calc the splitters rectangle before or after allocating the tab group control.

                if (true == splitterPresent && false == allocateSplitterBeforeTabGroupArea)
                    splitterClientRect = this.CalcSplitterRect(splitterWidth, ref unallocatedClientRect);

                // Assign what's left as the tab group area.

                unallocatedTabGroupClientRect = unallocatedClientRect;
            }

            // Now the rectangle left over is the form area. The unallocated client rectangle represents
            // the form area.

            tempTabGroupInfo.FormRectangle = unallocatedTabGroupClientRect;
            tempTabGroupInfo.SplitterRectangle = splitterClientRect;
            tempTabGroupInfo.TabGroupControlRectangle = tabGroupControlClientRect;
            // The full area is rebuilt from the original origin and size, because
            // unallocatedClientRect has been shrunk by this point.
            tempTabGroupInfo.TabGroupArea = new Rectangle( tabGroupOriginRelativeToMdiClientRect, areaSize );

            // The flag is cleared only after all four rectangles are stored.
            tempTabGroupInfo.Dirty = false;
        }

        /// <summary>
        /// Returns true when the tab orientation runs along the group stacking: vertical tabs with
        /// vertical groups, or horizontal tabs with horizontal groups. CalcSplitterRect still takes
        /// the right or bottom edge in both cases. This value only decides whether the splitter is
        /// cut before or after the control.
        /// </summary>
        static bool AllocateSplitterRectBeforeTabGroup( Infragistics.Win.UltraWinTabs.TabOrientation tabOrientation, bool isVerticalGroup )
        {
            switch ( tabOrientation )
            {
					#region Case LeftTop.LeftBottom.RightTop.RightBottom

                case Infragistics.Win.UltraWinTabs.TabOrientation.LeftTop:
                case Infragistics.Win.UltraWinTabs.TabOrientation.LeftBottom:
                case Infragistics.Win.UltraWinTabs.TabOrientation.RightTop:
                case Infragistics.Win.UltraWinTabs.TabOrientation.RightBottom:

                    return isVerticalGroup;

					#endregion // Case LeftTop.LeftBottom.RightTop.RightBottom

            }

            return !isVerticalGroup;
        }

        /// <summary>
        /// The origin is the sum of the extents of the groups that come before this one. Example:
        /// with vertical groups of extents 150 and 200, the third group starts at X = 350. Y is
        /// always 0 for vertical groups and X for horizontal ones.
        /// </summary>
        private Point GetRelativeTabGroupOrigin( MdiTabGroup tabGroup)
        {
            Point origin = Point.Empty;
            bool isVerticalGroups = this.IsVerticalGroups;

            // Calculate the location by the Extents of the preceding tab groups.

            foreach ( MdiTabGroup tempTabGroup in this.manager.TabGroups )
            {
                if ( tempTabGroup == tabGroup )
                    break;

                if ( isVerticalGroups )
                    origin.X += tempTabGroup.Extent;
                else
                    origin.Y += tempTabGroup.Extent;
            }

            return origin;
        }

        /// <summary>
        /// Convert a relative point to an actual physical point.
        /// </summary>
        /// <param name="relativeOrigin"></param>
        /// <returns></returns>
        private Point GetActualTabGroupOrigin( Point relativeOrigin )
        {
            // Grab the client area.

            Point origin = this.MdiClientLocation;
            origin.Offset( relativeOrigin.X, relativeOrigin.Y );
            return origin;
        }

        /// <summary>
        /// Returns the strip's thickness across the tab row, and the passed extent along it. For
        /// vertical groups with left or right tabs this gives (tabRowHeight, commonExtent). For
        /// horizontal groups with top tabs it gives (commonExtent, tabRowHeight).
        /// </summary>
        private Size CalcTabGroupControlSize( int tabRowHeight, int tabGroupExtent, int commonExtent, UltraWinTabs.TabOrientation tabOrientation )
        {
            switch ( tabOrientation )
            {
					#region Case TopLeft.TopRight.BottomLeft.BottomRight.LeftTop.LeftBottom.RightTop.RightBottom

                case Infragistics.Win.UltraWinTabs.TabOrientation.LeftTop:
                case Infragistics.Win.UltraWinTabs.TabOrientation.LeftBottom:
                case Infragistics.Win.UltraWinTabs.TabOrientation.RightTop:
                case Infragistics.Win.UltraWinTabs.TabOrientation.RightBottom:

                    if ( this.IsVerticalGroups )
                        return new Size( tabRowHeight, commonExtent );
                    else
                        return new Size( tabRowHeight, tabGroupExtent );

                case Infragistics.Win.UltraWinTabs.TabOrientation.TopLeft:
                case Infragistics.Win.UltraWinTabs.TabOrientation.TopRight:
                case Infragistics.Win.UltraWinTabs.TabOrientation.BottomLeft:
                case Infragistics.Win.UltraWinTabs.TabOrientation.BottomRight:
                default:

                    if ( this.IsVerticalGroups )
                        return new Size( tabGroupExtent, tabRowHeight );
                    else
                        return new Size( commonExtent, tabRowHeight );

					#endregion // Case TopLeft.TopRight.BottomLeft.BottomRight.LeftTop.LeftBottom.RightTop.RightBottom
            }
        }

        /// <summary>
        /// Takes the control's strip off the matching edge of tabGroupArea and returns that strip.
        /// Orientations not listed fall to the bottom case.
        /// </summary>
        private Rectangle CalcTabGroupControlRectangle( UltraWinTabs.TabOrientation tabOrientation, Size tabGroupControlSize, ref Rectangle tabGroupArea )
        {
            Rectangle controlRect = tabGroupArea;

            switch ( tabOrientation )
            {
                    #region Case TopLeft.TopRight.BottomLeft.BottomRight.LeftTop.LeftBottom.RightTop.RightBottom

                    case Infragistics.Win.UltraWinTabs.TabOrientation.BottomLeft:
                    case Infragistics.Win.UltraWinTabs.TabOrientation.BottomRight:
                    default:
                    {
                        // Adjust the tab group area.

                        tabGroupArea.Height -= tabGroupControlSize.Height;

                        // Template the control rectangle along the bottom edge.

                        return new Rectangle( controlRect.Left, controlRect.Bottom - tabGroupControlSize.Height, controlRect.Width, tabGroupControlSize.Height );
                    }
                    case Infragistics.Win.UltraWinTabs.TabOrientation.TopLeft:
                    case Infragistics.Win.UltraWinTabs.TabOrientation.TopRight:
                    {
                        // Adjust the tab group area.

                        tabGroupArea.Y += tabGroupControlSize.Height;
                        tabGroupArea.Height -= tabGroupControlSize.Height;

                        // Template the control rectangle along the top edge

                        return new Rectangle( controlRect.Left, controlRect.Top, controlRect.Width, tabGroupControlSize.Height );
                    }

                    case Infragistics.Win.UltraWinTabs.TabOrientation.LeftTop:
                    case Infragistics.Win.UltraWinTabs.TabOrientation.LeftBottom:
                    {
                        // Adjust the tab group area.

                        tabGroupArea.X += tabGroupControlSize.Width;
                        tabGroupArea.Width -= tabGroupControlSize.Width;

                        // Template the control rectangle along the left edge

                        return new Rectangle( controlRect.Left, controlRect.Top, tabGroupControlSize.Width, controlRect.Height );
                    }
                    
                    case Infragistics.Win.UltraWinTabs.TabOrientation.RightTop:
                    case Infragistics.Win.UltraWinTabs.TabOrientation.RightBottom:
                    {
                        // Adjust the tab group area.

                        tabGroupArea.Width -= tabGroupControlSize.Width;

                        // Template the control rectangle along the right edge

                        return new Rectangle( controlRect.Right - tabGroupControlSize.Width, controlRect.Top, tabGroupControlSize.Width, controlRect.Height );
                    }

                    #endregion // Case TopLeft.TopRight.BottomLeft.BottomRight.LeftTop.LeftBottom.RightTop.RightBottom
            }
        }

        /// <summary>
        /// Calc the splitter rect at the front of the allocated client rect
        /// </summary>
        /// <param name="splitterWidth"></param>
        /// <param name="tabGroupArea"></param>
        /// <returns></returns>
        private Rectangle CalcSplitterRect( int splitterWidth, ref Rectangle tabGroupArea )
        {
            // A zero width leaves the area untouched and yields an empty splitter.
            if (0 == splitterWidth)
                return Rectangle.Empty;

            Rectangle splitterRect = tabGroupArea;

            // The splitter takes the trailing edge. Example: in area (0,0,200,500) with width 4,
            // the splitter is (196,0,4,500) and the area becomes (0,0,196,500).
            if ( this.IsVerticalGroups )
            {
                tabGroupArea.Width  -= splitterWidth;
                return new Rectangle( splitterRect.Right - splitterWidth, splitterRect.Top, splitterWidth, splitterRect.Height );
            }
            else
            {
                tabGroupArea.Height  -= splitterWidth;
                return new Rectangle( splitterRect.Left, splitterRect.Bottom - splitterWidth, splitterRect.Width, splitterWidth );
            }
        }

        internal void DirtyMdiClientLocation()
        {
            this.mdiClientLocationDirty = true;
        }

        /// <summary>
        /// A change in extent moves the origin of every group after this one, so all groups are
        /// marked dirty.
        /// </summary>
        internal void DirtyTabGroupExtent()
        {
            this.DirtyAllTabGroups();
        }

        internal void DirtyAllTabGroups()
        {
            // The collection flag is set along with the per-entry flags, so VerifyMetrics also
            // resyncs the dictionary.
            this.tabGroupCollectionDirty = true;

            foreach (TabGroupInfo tabGroupInfo in this.TabGroupInfos.Values)
                tabGroupInfo.Dirty = true;
        }

        internal void DirtyTabGroup(MdiTabGroup tabGroup)
        {
            // With no dictionary yet, everything will be computed fresh on first use anyway.
            if (null == this.tabGroupInfos)
                return;

            if (false == this.tabGroupInfos.Contains(tabGroup))
            {
                // A group the dictionary does not know means the collection changed, so everything
                // is marked dirty.
                this.DirtyAllTabGroups();
                return;
            }

			TabGroupInfo tempTabGroupInfo = this.TabGroupInfos[tabGroup] as TabGroupInfo;
            Debug.Assert( null != tempTabGroupInfo, "TabGroupInfo object not found", "" );

            tempTabGroupInfo.Dirty = true;
        }
    
        /// <summary>
        /// Uses the current common MDI client extent.
        /// </summary>
        internal Size CalcMaxAvailableTabGroupSize( MdiTabGroup tabGroup )
        {
            // Grab the common extent

            return this.CalcMaxAvailableTabGroupSize( tabGroup, this.manager.CommonMdiClientExtent );
        }

        /// <summary>
        /// Returns the group's size without the border and without a splitter placed before the
        /// control. The tab strip is not subtracted. Example: vertical groups, extent 200, common
        /// 500, splitter 4 placed before gives 196 x 500 less border widths.
        /// </summary>
        internal Size CalcMaxAvailableTabGroupSize( MdiTabGroup tabGroup, int commonExtent )
        {
            // Grab the tab group's extent.
            int tabGroupExtent = tabGroup.Extent;

            Infragistics.Win.UltraWinTabs.TabOrientation tabOrientation = tabGroup.SettingsResolved.TabOrientation;
            bool isVerticalGroups = this.IsVerticalGroups;

            Size groupSize;

            if ( isVerticalGroups )
                groupSize = new Size( tabGroupExtent, commonExtent );
            else
                groupSize = new Size( commonExtent, tabGroupExtent );

            // If there's a splitter allocated before the tab group, subtract its size.

            if ( this.NeedsSplitter( tabGroup ) && AllocateSplitterRectBeforeTabGroup( tabOrientation, this.IsVerticalGroups ) )
            {
                int splitterWidth = this.manager.SplitterWidth;

                if ( isVerticalGroups )
                    groupSize.Width -= splitterWidth;
                else
                    groupSize.Height -= splitterWidth;
            }

            groupSize = this.RemoveTabGroupBorder( tabGroup, groupSize );
        
            return groupSize;
        }

        /// <summary>
        /// Both sides of each axis are removed. A Border3DSide of 0 is passed through to
        /// CalculateBorderWidths unchanged.
        /// </summary>
        private Size RemoveTabGroupBorder( MdiTabGroup tabGroup, Size tabGroupSize )
        {
            Border3DSide borderSide = this.GetTabGroupBorderSide( tabGroup );
            UIElementBorderWidths borderWidths = DrawUtility.CalculateBorderWidths( TabGroupControlBorderStyle, borderSide );
            tabGroupSize.Width  -= borderWidths.Left + borderWidths.Right;
            tabGroupSize.Height -= borderWidths.Top + borderWidths.Bottom;
            return tabGroupSize;
        }

        internal bool NeedsSplitter( MdiTabGroup tabGroup )
        {
            // If the splitter is disabled or this is the last tab group, then it shouldn't be there.

            if ( 0 == this.manager.SplitterWidth )
                return false;

            if ( false == this.manager.HasTabGroups )
                return false;

            // The last group never gets a splitter. An empty collection returns false before this
            // index is read.
            if ( this.manager.TabGroups[this.manager.TabGroups.Count - 1] == tabGroup )
                return false;

            return true;
        }

        internal Rectangle GetTabGroupControlRectangle( MdiTabGroup tabGroup )
        {
            this.VerifyTabGroupMetrics( tabGroup );

            TabGroupInfo tempTabGroupInfo = this.TabGroupInfos[tabGroup] as TabGroupInfo;
            Rectangle tabGroupControlRect = tempTabGroupInfo.TabGroupControlRectangle;
            // Stored rectangles are relative to the MDI client, so they are shifted here into
            // client coordinates.
            tabGroupControlRect.Offset( this.MdiClientLocation );
            return tabGroupControlRect;
        }

        internal Rectangle GetSplitterControlRectangle( MdiTabGroup tabGroup )
        {
            this.VerifyTabGroupMetrics( tabGroup );

            TabGroupInfo tempTabGroupInfo = this.TabGroupInfos[tabGroup] as TabGroupInfo;
            Rectangle splitterRect = tempTabGroupInfo.SplitterRectangle;
            splitterRect.Offset( this.MdiClientLocation );
            return splitterRect;
        }

        internal Rectangle GetFormPosition( MdiTabGroup tabGroup )
        {
            this.VerifyTabGroupMetrics( tabGroup );

            TabGroupInfo tempTabGroupInfo = this.TabGroupInfos[tabGroup] as TabGroupInfo;
            // The form rectangle is returned still relative to the MDI client. GetTabGroupFormRect
            // and GetTabGroupDropRect offset it themselves.
            return tempTabGroupInfo.FormRectangle;
        }

        /// <summary>
        /// Left and right orientations count as vertical. All others, including unlisted values,
        /// count as horizontal.
        /// </summary>
        internal static bool IsVerticalTabOrientation( Infragistics.Win.UltraWinTabs.TabOrientation tabOrientation )
        {
            // Grab the vertical tabs orientation.

            switch (tabOrientation)
            {
					#region Case LeftTop.LeftBottom.RightTop.RightBottom

                case Infragistics.Win.UltraWinTabs.TabOrientation.LeftTop:
                case Infragistics.Win.UltraWinTabs.TabOrientation.LeftBottom:
                case Infragistics.Win.UltraWinTabs.TabOrientation.RightTop:
                case Infragistics.Win.UltraWinTabs.TabOrientation.RightBottom:

                    return true;
				
					#endregion // Case LeftTop.LeftBottom.RightTop.RightBottom

            }

            return false;
        }


        internal Rectangle GetTabGroupArea( MdiTabGroup tabGroup )
        {
            this.VerifyTabGroupMetrics( tabGroup );

            TabGroupInfo tempTabGroupInfo = this.TabGroupInfos[tabGroup] as TabGroupInfo;
            Rectangle tabGroupArea = tempTabGroupInfo.TabGroupArea;
            tabGroupArea.Offset( this.MdiClientLocation );
            return tabGroupArea;
        }

        /// <summary>
        /// Returns 0, meaning no sides, for a null group, for a group whose splitter comes before
        /// its control, and for the last group.
        /// </summary>
        internal Border3DSide GetTabGroupBorderSide( MdiTabGroup tabGroup )
        {
            // No tab group, no border side.
            if (null == tabGroup)
                return 0;

            Infragistics.Win.UltraWinTabs.TabOrientation tabOrientation = tabGroup.SettingsResolved.TabOrientation;
            bool isVerticalGroups = this.IsVerticalGroups;

            // If there's a splitter, there shouldn't be any treatments on the top or on the left
            // side. The splitter handles that.

            if ( this.NeedsSplitter( tabGroup ) && AllocateSplitterRectBeforeTabGroup( tabOrientation, this.IsVerticalGroups ) )
                return 0;

            // The last tab group gets no border side.

            if ( this.manager.TabGroups[this.manager.TabGroups.Count - 1] == tabGroup )
                return 0;

            bool isVerticalTabOrientation = Utilities.IsVerticalTabOrientation( tabOrientation );

            // Only these two combinations get a border side: Right for vertical groups with
            // horizontal tabs, and Bottom for horizontal groups with vertical tabs.
            if ( isVerticalGroups && false == isVerticalTabOrientation )
                return Border3DSide.Right;

            if ( false == isVerticalGroups )
            {
                if ( isVerticalTabOrientation )
                    return Border3DSide.Bottom;
            }

            return 0;
        }

        /// <summary>
        /// The drop target is the form rectangle. When the splitter follows the control, the
        /// splitter is joined to it so the target has no gap. If the form rectangle is empty, only
        /// the splitter is returned.
        /// </summary>
        internal Rectangle GetTabGroupDropRect( MdiTabGroup tabGroup )
        {
            Rectangle formRect = this.GetFormPosition( tabGroup );

            formRect.Offset(this.MdiClientLocation);

            // If there's no splitter we're set since the rect stands alone.

            if (false == this.NeedsSplitter(tabGroup))
                return formRect;

            // If there's a splitter but the group is minimized or maximized 
            // we should only return the splitter.

            if (formRect.Width <= 0 || formRect.Height <= 0)
                return this.GetSplitterControlRectangle(tabGroup);

            // If the splitter is before the tab group, return the tab group because
            // it's there regardless of whether or not we're minimized or maximized.

            if (AllocateSplitterRectBeforeTabGroup(tabGroup.SettingsResolved.TabOrientation, this.IsVerticalGroups))
                return formRect;

            // Splitter is after, return both as one rect.

            return Rectangle.Union( formRect, this.GetSplitterControlRectangle(tabGroup));
        }

        internal Rectangle GetTabGroupFormRect( MdiTabGroup tabGroup )
        {
            Rectangle formRect = this.GetFormPosition( tabGroup );
            formRect.Offset(this.MdiClientLocation);
            return formRect;
        }

        internal void RemoveUnusedTabGroups()
        {
            this.ResyncTabGroupCollection();
        }
    }

    #endregion // TabGroupInfoManager Class

    #region TabGroupInfo Class

    /// <summary>
    /// Cached rectangles for one tab group, all relative to the MDI client origin. A new instance
    /// starts dirty, so it is calculated before first use.
    /// </summary>
    internal class TabGroupInfo
    {
        private bool dirty = true;
        private Rectangle tabGroupArea = Rectangle.Empty;
        private Rectangle tabGroupControlRect = Rectangle.Empty;
        private Rectangle splitterRect = Rectangle.Empty;
        private Rectangle formRect = Rectangle.Empty;

        internal TabGroupInfo(){}

        internal Rectangle TabGroupArea
        {
            get { return this.tabGroupArea; }
            set { this.tabGroupArea = value; }
        }

        internal Rectangle TabGroupControlRectangle
        {
            get { return this.tabGroupControlRect; }
            set { this.tabGroupControlRect = value; }
        }

        internal Rectangle SplitterRectangle
        {
            get { return this.splitterRect; }
            set { this.splitterRect = value; }
        }

        internal Rectangle FormRectangle
        {
            get { return this.formRect; }
            set { this.formRect = value; }
        }

        internal bool Dirty
        {
            get { return this.dirty; }
            set { this.dirty = value; }
        }

    } 
    
    #endregion // TabGroupInfo Class

}
