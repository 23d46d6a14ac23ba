/*
 * Builds the area of a dockable pane that sits under the caption, taking its border style and
 * appearance from the pane's resolved settings. On each layout pass, PositionChildElements keeps
 * the old child collection aside and shrinks the inner rectangle by the padding. It then either
 * places the pane's hosted control directly or, for a group pane, lays out the child panes
 * according to the group's ChildPaneStyle: split with splitter bars, tabbed, or sliding. The
 * helpers take reusable elements out of the old collection, reinitialize them or create new ones,
 * and add them to the fresh collection. Each helper uses up a shared work rectangle, and panes
 * left without space have their controls hidden.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using Infragistics.Win;
using Infragistics.Win.UltraWinTabs;

namespace Infragistics.Win.UltraWinDock
{
	/// <summary>
	/// Represents the <see cref="PaneUIElement"/> in non caption portion of either a floating pane
	/// (when the border style is default) or a pinned pane's popup or a docked pane.
	/// </summary>
	public class PaneControlAreaUIElement : UIElement
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="PaneControlAreaUIElement"/> class.
		/// </summary>
		/// <param name="parent">Owning UIElement.</param>
		public PaneControlAreaUIElement(UIElement parent) : base( parent )
		{
		}

		/// <summary>
		/// Looks up the owning pane from the element's context; it yields null when no
		/// DockablePaneBase is found, and every member here checks for that.
		/// </summary>
		private DockablePaneBase Pane
		{
			get
			{
				return this.GetContext( typeof( DockablePaneBase ), true ) as DockablePaneBase;
			}
		}

		#region Base Class Overrides

		#region BorderStyle
		/// <summary>
		/// Returns the border style of a <see cref="UIElement"/>.
		/// </summary>
		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				DockablePaneBase pane = this.Pane;

				// Without a pane there is no settings object to read, so no border is drawn.
				if ( pane != null )
					return pane.SettingsResolved.BorderStylePane;

				return UIElementBorderStyle.None;
			}
		}
		#endregion //BorderStyle

		#region InitAppearance

		/// <summary>
		/// Called when the appearance is being initialized.
		/// </summary>
		/// <param name="appearance">Structure whose properties to populate</param>
		/// <param name="requestedProps">Flags indicating which properties are required</param>
		protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			DockablePaneBase pane = this.Pane;

			// The pane's resolved settings are applied before the base call, with IsActive passed
			// so an active pane can resolve a different appearance from an inactive one.
			if ( pane != null )
				pane.SettingsResolved.ResolvePaneAppearance( ref appearance, ref requestedProps, pane.IsActive );

			base.InitAppearance( ref appearance, ref requestedProps );
		}
		#endregion //InitAppearance

		#region PositionChildElements
		/// <summary>
		/// Positions the immediate child UIElements of this control.
		/// </summary>
		protected override void PositionChildElements()
		{
			// The old children are held aside and the collection is cleared so that the layout
			// starts empty; the helpers below pull matching elements back out of oldElements to
			// reuse them.
			UIElementsCollection oldElements = this.ChildElements;
			this.childElementsCollection = null;

			DockablePaneBase pane = this.Pane;

			// Returning here leaves the element with no children at all.
			if ( pane == null || pane.Manager == null )
				return;

			
			// Padding is removed from the area inside the borders; e.g. 0,0,200x100 with left 4,
			// right 6, top 2, bottom 3 becomes 4,2,190x95.
			Rectangle workRect = this.RectInsideBorders;
			PaneSettingsResolved isr = pane.SettingsResolved;
			int paddingLeft   = isr.PaddingLeft;
			int paddingRight  = isr.PaddingRight;
			int paddingBottom = isr.PaddingBottom;
			int paddingTop    = isr.PaddingTop;

			workRect.Width  -= paddingLeft + paddingRight;
			workRect.Height -= paddingTop  + paddingBottom;

			workRect.X += paddingLeft;
			workRect.Y += paddingTop;
			
			// A pane that is neither a group nor a control pane gets no children.
			if ( pane is DockableGroupPane )
				this.PositionChildPanes( workRect, (DockableGroupPane)pane, oldElements );
			else
			if ( pane is DockableControlPane )
				this.PositionChildControl( workRect, (DockableControlPane)pane );
		}

		/// <summary>
		/// The hosted control is a real window, not a UIElement, so it is moved into this element's
		/// control and given the work rectangle as its bounds.
		/// </summary>
		private void PositionChildControl( Rectangle workRect, DockableControlPane pane  )
		{
			if ( pane.Control == null )
				return;

			// Reparents through the manager when the control is not inside the host or the manager
			// reports a different parent.
			if ( ! this.Control.Contains( pane.Control ) ||
				pane.Manager.GetParent( pane.Control ) != this.Control )
				pane.Manager.ReparentControl( pane.Control, this.Control );

			// Bounds are set only for a created, live handle, and any exception thrown while
			// setting them is ignored.
			if ( pane.Control.IsHandleCreated &&
				! pane.Control.IsDisposed &&
				! pane.Control.Disposing &&
				pane.Control.Created )
			{
				try
				{
					pane.Control.Bounds = workRect;
				}
				catch
				{
				}
			}

		}

		private void PositionChildPanes( Rectangle				workRect, 
										 DockableGroupPane		group, 
										 UIElementsCollection	oldElements )
		{
			// Styles not listed here leave the group with no child elements.
			switch ( group.ChildPaneStyle )
			{
				case ChildPaneStyle.HorizontalSplit:
					this.PositionSplitPanes( workRect, group, false, oldElements );
					break;

				case ChildPaneStyle.VerticalSplit:
					this.PositionSplitPanes( workRect, group, true, oldElements );
					break;

				case ChildPaneStyle.TabGroup:
					this.PositionTabPanes( workRect, group, oldElements );
					break;

				case ChildPaneStyle.SlidingGroup:
					this.PositionSlidingGroupPanes( workRect, group, oldElements );
					break;
			}
		}


		/// <summary>
		/// Converts the dock Location into the tab control's TabLocation; Default and any unlisted
		/// value map to Bottom.
		/// </summary>
		private TabLocation GetTabLocation(Location location)
		{
			switch (location)
			{
				case Location.Left:		return TabLocation.Left;
				case Location.Right:	return TabLocation.Right;
				case Location.Top:		return TabLocation.Top;

				case Location.Default:
				case Location.Bottom:
				default:
					return TabLocation.Bottom;
			}
		}

		private void PositionTabPanes( Rectangle				workRect, 
									   DockableGroupPane		group, 
									   UIElementsCollection		oldElements )
		{
			// A tab strip is shown only for two or more visible panes; with one visible pane, that
			// pane gets the whole rectangle.
			if (group.Panes.GetVisibleCount() > 1)
			{
				// An old tab element is reused only if it belongs to this group's TabInfo;
				// otherwise TabInfo creates a new one.
				UIElement tabElem = UIElement.ExtractExistingElement(oldElements, typeof(TabGroupUIElement), true) as UIElement;
				
				if (tabElem == null ||
					(tabElem is TabGroupUIElement && ((TabGroupUIElement)tabElem).TabManager != group.TabInfo))
					tabElem = group.TabInfo.CreateTabAreaUIElement(this);

				Location location = group.GroupSettingsResolved.TabLocation;
				bool isVertical = group.GroupSettingsResolved.IsVerticalTab;

				// set the TabGroup's AvailableSize so it can calculate its TabAreaSize
				group.TabInfo.AvailableSize = workRect.Size;
				// Vertical tabs use up width and horizontal tabs use up height.
				int tabSpace = isVertical 
					? group.TabInfo.TabAreaSize.Width
					: group.TabInfo.TabAreaSize.Height;

				Size tabSize;

				// The tab area is capped to the space available; e.g. vertical tabs needing 30 in
				// a 20-wide rect take all 20, leaving width 0, so no active pane is positioned
				// below.
				if (isVertical)
					tabSize = new Size(Math.Min(tabSpace, workRect.Width), workRect.Height);
				else
					tabSize = new Size(workRect.Width, Math.Min(tabSpace, workRect.Height));

				// Left and Top tabs move the origin past the strip, while Right and Bottom only
				// shrink the size; a Location not listed leaves both the tab rect and workRect
				// unchanged.
				switch (location)
				{
					case Location.Left:
						tabElem.Rect = new Rectangle(workRect.X,
							workRect.Y,
							tabSize.Width,
							tabSize.Height);
						workRect.Width -= tabSize.Width;
						workRect.X += tabSize.Width;
						break;
					case Location.Top:
						tabElem.Rect = new Rectangle(workRect.X,
							workRect.Y,
							tabSize.Width,
							tabSize.Height);
						workRect.Height -= tabSize.Height;
						workRect.Y += tabSize.Height;
						break;
					case Location.Right:
						tabElem.Rect = new Rectangle(workRect.Right - tabSize.Width,
							workRect.Y,
							tabSize.Width,
							tabSize.Height);
						workRect.Width -= tabSize.Width;
						break;
					case Location.Bottom:
						tabElem.Rect = new Rectangle(workRect.X,
							workRect.Bottom - tabSize.Height,
							tabSize.Width,
							tabSize.Height);
						workRect.Height -= tabSize.Height;
						break;
				}

				this.ChildElements.Add(tabElem);
			}

			// ---------------------------------------------------
			// size and position the pane that is active in the tab
			// ---------------------------------------------------

			DockablePaneBase activePane = null;

			// When nothing is left, activePane stays null and the loop at the end hides every
			// visible pane.
			if (workRect.Width > 0 && workRect.Height > 0)
			{
				activePane = group.SelectedTabPane;

				// If there is no selected pane (i.e. no tabitem)
				// then get the first visilbe pane and use it for
				// the active pane
				if (activePane == null)
					activePane = group.FirstVisiblePane;

				// Returning here also skips the hiding loop.
				if (activePane == null)
					return;

				// A control pane is shown through a placeholder element, reusing one from the old
				// children when possible.
				if (activePane is DockableControlPane)
				{
					DockableWindowPlaceholderUIElement placeholder = UIElement.ExtractExistingElement(oldElements, typeof(DockableWindowPlaceholderUIElement), true) as DockableWindowPlaceholderUIElement;

					if (placeholder == null)
						placeholder = new DockableWindowPlaceholderUIElement((DockableControlPane)activePane, this);
					else
						placeholder.Initialize((DockableControlPane)activePane);

					placeholder.Rect = workRect;

					this.ChildElements.Add(placeholder);
				}
				else
				{
					PaneUIElement paneElem = null;

					// If we don't already have an element to reuse then
					// create a new one
					if (paneElem == null)
						paneElem = new PaneUIElement(this);

					// Any other pane, such as a nested group, is shown through a PaneUIElement
					// that lays out its own contents.
					paneElem.Initialize(activePane);
					paneElem.Rect = workRect;

					this.ChildElements.Add(paneElem);
				}
			}

			// --------------------------------
			// hide all non-active panes
			// --------------------------------
			foreach (DockablePaneBase pane in group.Panes)
			{
				// Only the active pane stays shown; the controls of the other visible panes are
				// hidden.
				if (pane.IsVisible && pane != activePane)
					pane.HideControls();
			}

		}

		/// <summary>
		/// Lays out visible panes one after another in a single row or column, each pane taking its
		/// DisplaySize along the run and the full extent across it.
		/// </summary>
		private void PositionSlidingGroupPanes( Rectangle				workRect, 
									            DockableGroupPane		group, 
									            UIElementsCollection	oldElements )
		{
			// Vertical orientation places panes left to right with full height, and horizontal
			// orientation stacks them top to bottom with full width.
			bool isVertical = group.GroupSettingsResolved.SlidingGroupOrientation == DefaultableOrientation.Vertical;

			foreach ( DockablePaneBase pane in group.Panes )
			{
				if ( !pane.IsVisible )
					continue;

				// we are out of space, make sure to hide any remaining panes.
				if ( workRect.Width <= 0 || workRect.Height <= 0 )
				{
					pane.HideControls();
					continue;
				}

				// E.g. vertical, workRect 300 wide, DisplaySize width 120: the pane gets 120 x
				// full height, and the next one starts 120 further right with 180 left.
				Rectangle paneRect = new Rectangle( workRect.Location, pane.DisplaySize );

				if ( paneRect.Width > workRect.Width || ! isVertical )
					paneRect.Width = workRect.Width;

				if ( paneRect.Height > workRect.Height || isVertical )
					paneRect.Height = workRect.Height;

				// A pane of any other type is skipped through continue and uses up no space.
				if ( pane is DockableGroupPane )
				{
					PaneUIElement paneElem = UIElement.ExtractExistingElement( oldElements, typeof(PaneUIElement), true ) as PaneUIElement;

					if (paneElem == null)
						paneElem = new PaneUIElement(this);

					paneElem.Initialize( pane );
					paneElem.Rect = paneRect;

					this.ChildElements.Add( paneElem );
				}
				else if ( pane is DockableControlPane )
				{
					DockableWindowPlaceholderUIElement placeholder = UIElement.ExtractExistingElement( oldElements, typeof(DockableWindowPlaceholderUIElement), true ) as DockableWindowPlaceholderUIElement;

					if (placeholder == null)
						placeholder = new DockableWindowPlaceholderUIElement((DockableControlPane)pane, this);
					else
						placeholder.Initialize((DockableControlPane)pane);

					placeholder.Rect = paneRect;

					this.ChildElements.Add(placeholder);
				}
				else
					continue;

				// The origin advances and the size shrinks; panes past the edge are clipped by the
				// width and height caps and, once the space is used up, hidden.
				if ( isVertical )
				{
					workRect.X     += paneRect.Width;
					workRect.Width -= paneRect.Width;
				}
				else
				{
					workRect.Y      += paneRect.Height;
					workRect.Height -= paneRect.Height;
				}
			}
		}
		
		/// <summary>
		/// Lays out the visible panes with a splitter bar between each adjacent pair; verticalSplit
		/// true places them side by side, and false stacks them.
		/// </summary>
		private void PositionSplitPanes( Rectangle				workRect, 
										 DockableGroupPane		group, 
										 bool					verticalSplit, 
										 UIElementsCollection	oldElements )
		{
			// Counts down as panes are placed, so the last placed pane gets all the space that
			// remains whatever its DisplaySize.
			int remainingPanes = group.Panes.GetVisibleCount();

			DockablePaneBase prevPane = null;
			foreach (DockablePaneBase pane in group.Panes)
			{
				if (pane.IsVisible == false)
					continue;

				// we are out of space, make sure to hide any remaining panes.
				if ( workRect.Height <= 0 || workRect.Width <= 0 )
				{
					pane.HideControls();
					continue;
				}
				
				remainingPanes--;

				// The first pane placed has no splitter before it; every later one is preceded by
				// a bar tied to it and the pane before it.
				if (prevPane != null)
					this.PositionSplitterBar( ref workRect, prevPane, pane, verticalSplit, oldElements );

				// the splitter bar may have used up the remaining space
				if ( workRect.Height <= 0 || workRect.Width <= 0 )
				{
					pane.HideControls();
					continue;
				}

				// Add an element for the pane
				Rectangle paneRect = new Rectangle(workRect.Location, Size.Empty);

				Size displaySize = pane.DisplaySize;

				// E.g. vertical, 300 wide, two panes, first DisplaySize width 100,
				// SplitterBarWidth 4: first 100 wide, bar 4, second gets the remaining 196.
				if ( verticalSplit )
				{
					paneRect.Height = workRect.Height;

					if ( remainingPanes == 0   || 
						 displaySize.Width > workRect.Width ) 
						paneRect.Width = workRect.Width;
					else
						paneRect.Width = displaySize.Width;
				}
				else
				{
					paneRect.Width = workRect.Width;

					if ( remainingPanes == 0   || 
						 displaySize.Height > workRect.Height ) 
						paneRect.Height = workRect.Height;
					else
						paneRect.Height = displaySize.Height;
				}

				// Control panes use placeholders and all other panes use PaneUIElement, each
				// reused from the old children when one is available.
				if ( pane is DockableControlPane )
				{
					DockableWindowPlaceholderUIElement placeholder = UIElement.ExtractExistingElement(oldElements, typeof(DockableWindowPlaceholderUIElement), true) as DockableWindowPlaceholderUIElement;

					if (placeholder == null)
						placeholder = new DockableWindowPlaceholderUIElement((DockableControlPane)pane, this);
					else
						placeholder.Initialize((DockableControlPane)pane);

					placeholder.Rect = paneRect;

					this.ChildElements.Add(placeholder);
				}
				else
				{
					PaneUIElement paneElem = UIElement.ExtractExistingElement(oldElements, typeof(PaneUIElement), true) as PaneUIElement;

					if (paneElem == null)
						paneElem = new PaneUIElement(this);

					paneElem.Initialize(pane);
					paneElem.Rect = paneRect;

					this.ChildElements.Add(paneElem);
				}

				// The origin moves past the placed pane so the next splitter and pane follow it.
				if ( verticalSplit )
				{
					workRect.X     += paneRect.Width;
					workRect.Width -= paneRect.Width;
				}
				else 
				{
					workRect.Y	    += paneRect.Height;
					workRect.Height -= paneRect.Height;
				}

				prevPane = pane;
			}
		}

		/// <summary>
		/// Adds one splitter bar at the start of workRect, which is passed by reference so the
		/// caller's remaining space shrinks by the bar.
		/// </summary>
		private void PositionSplitterBar( ref Rectangle			workRect, 
										  DockablePaneBase		paneBefore, 
										  DockablePaneBase		paneAfter, 
										  bool					verticalSplitter,
										  UIElementsCollection	oldElements)
		{
			PaneSplitterUIElement elem = UIElement.ExtractExistingElement(oldElements, typeof(PaneSplitterUIElement), true) as PaneSplitterUIElement;

			// An old splitter is reused only when its orientation matches; otherwise a new one is
			// built for this pair of panes.
			if (elem == null || elem.IsVerticalSplitterBar != verticalSplitter)
				elem = new PaneSplitterUIElement(this, verticalSplitter, paneBefore, paneAfter);
			else
				elem.Initialize(paneBefore, paneAfter);
			
			// The bar takes the manager's SplitterBarWidth along the split axis and the full work
			// extent across it; if the bar is wider than the space left, workRect turns
			// non-positive, which the caller checks.
			int width  = verticalSplitter ? paneBefore.Manager.SplitterBarWidth  : workRect.Width;
			int height = verticalSplitter ? workRect.Height : paneBefore.Manager.SplitterBarWidth;

			Rectangle rect = new Rectangle(workRect.X, workRect.Y, width, height);
			
			if ( verticalSplitter )
			{
				workRect.X     += rect.Width;
				workRect.Width -= rect.Width;
			}
			else 
			{
				workRect.Y	    += rect.Height;
				workRect.Height -= rect.Height;
			}

			elem.Rect = rect;
			this.ChildElements.Add(elem);
		}


		#endregion //PositionChildElements

		#endregion //Base Class Overrides
	}
}
