using System;
using System.IO;
using System.Collections;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Resources;
using System.Runtime.Serialization;
using System.Security;
using System.Security.Permissions;
using System.Runtime.Serialization.Formatters.Soap;
using Infragistics.Shared;
using Infragistics.Win.UltraWinDock.Design;
using Infragistics.Win.IGControls;

namespace Infragistics.Win.UltraWinDock
{
	public partial class UltraDockManager : UltraComponentControlManagerBase, IUltraLicensedComponent, ISupportInitialize, ISerializable, IDeserializationCallback, IImageListProvider
	{
		#region Instance Methods
		#region RemoveUnreferencedGroupPanes

		/// <summary>
		/// Removes group panes that no longer add structure. It returns true when at least one pane
		/// was removed, so the caller can run it again until nothing changes. A single pass can
		/// leave a parent that has only just become removable.
		/// </summary>
		private bool RemoveUnreferencedGroupPanes()
		{
			// Nothing is touched while unhooking, while layout is suspended, or while the designer
			// disposes the manager. Returning false here also ends the caller's repeat loop.
			if (this.IsUnhooking || this.IsLayoutSuspended ||( this.IsDesignMode && this.IsDisposing ) )
				return false;

			// The version is bumped before the rebuild so that panesCollection is regenerated. The
			// loop below must not walk stale pane references.
			this.IncrementPanesCollectionVersion();

			this.UpdatePanesCollection();

			// turn off layout while we are working since we might
			// reset some docked properties which might trip layout
			bool oldLayoutStyle = this.SuspendLayout();

			// This becomes true after any removal. It drives the repeat loop in
			// RemoveUnreferencedDockAreas.
			bool somethingRemoved = false;
			
			foreach (System.Collections.DictionaryEntry entry in panesCollection)
			{
				DockableGroupPane groupPane = entry.Value as DockableGroupPane;
				
				// Disposed entries can still be in the collection, so they are skipped.
				if (groupPane == null || groupPane.Disposed)
					continue;

				// get a bool reflecting whether or not it's an areapane
				// to avoid constantly dong 'is' checks
				bool isAreaPane = groupPane is DockAreaPane;

				// get the parent of the group pane
				DockableGroupPane parent = groupPane.Parent;

				// A non-area group with no parent is a root that is not yet placed. It is left
				// alone. Dock areas are always examined, even though they have no parent.
				if (parent != null || isAreaPane)
				{
					// This counts control panes whose docked or floating parent reference points
					// at this group. That is not the same as the number of entries in
					// groupPane.Panes. A hidden or floating pane can reference the group without
					// being listed in it.
					int childPaneCount = 0;
					// count the number of control panes referencing this group pane
					foreach (DockableControlPane pane in this.ControlPanes)
					{
						if (pane.ParentDocked == groupPane || pane.ParentFloating == groupPane)
							childPaneCount++;
					}
	
					// a group pane referenced by fewer than 2 control panes or with
					// the same child pane style as its parent may be removed.
					if (childPaneCount <2 || (!isAreaPane && groupPane.ChildPaneStyle == groupPane.Parent.ChildPaneStyle))
					{
						#region remove pane

						// Reached when fewer than two control panes reference the group, or when a
						// non-area group has the same child pane style as its parent. The branches
						// below handle each shape. A combination that matches none of them is left
						// as it is.
						if (!isAreaPane)
						{
						
						#region remove referencing groups
							// Case: one listed child, which is a control pane, and one reference.
							// The child takes the group's place in the parent.
							if ( groupPane.Panes.Count == 1 && childPaneCount == 1  && groupPane.Panes[0] is DockableControlPane )
							{
								// if the pane has a single control pane child, promote the
								// child pane and remove the group pane
								int count = groupPane.Parent.Panes.IndexOf(groupPane);

								// The child is moved to the group's own index before the group is
								// removed. This keeps the pane in the same visual position among
								// its siblings.
								MovePanes( groupPane.Panes[0], parent, count, false, true );
								groupPane.Parent.Panes.Remove(groupPane);
								somethingRemoved = true;
							}
							else if (groupPane.Panes.Count == 0 && childPaneCount == 1 )
							{
								// Case: an empty group that is still referenced by one control
								// pane. The reference is redirected to the parent. The docked or
								// floating state of the group decides which reference,
								// ParentDocked or ParentFloating, gets rewritten.
								bool isDockedChildPane = groupPane.DockedState == DockedState.Docked;

								foreach ( DockableControlPane tmpCp in this.ControlPanes )
								{
									bool isLoopDocked = tmpCp.DockedState == DockedState.Docked;
									// if we the parents don't match then move the control pane
									// to the parent spot .
									if ( !isDockedChildPane && isLoopDocked && tmpCp.ParentFloating == groupPane )
									{
										// Only control panes that are currently docked have their
										// floating parent moved here.
										tmpCp.SetParentFloating( parent );
									}
										// Its a docked pane so we need to set the ParentDocked
										//
									else if (  isDockedChildPane)
									{
										if ( isLoopDocked && tmpCp.ParentDocked == groupPane )
											tmpCp.SetParentDocked( parent );
									}
								}

								// The group is removed only after the references are redirected,
								// so no control pane is left pointing at a removed group.
								groupPane.Parent.Panes.Remove(groupPane);
								somethingRemoved = true;
							}
							else if ( groupPane.Panes.Count == 0 && childPaneCount == 0 )
							{
								// Case: an empty group that nothing references. It is simply
								// dropped.
								groupPane.Parent.Panes.Remove( groupPane );
								somethingRemoved = true;
							}
								// If the group pane's child pane style is the same as its parent's
								// then merge the group pane's childpanes into the parent and remove
								// the pane.
								//
							else if ( groupPane.ChildPaneStyle == groupPane.Parent.ChildPaneStyle &&
								groupPane.ChildPaneStyle != ChildPaneStyle.TabGroup &&
								groupPane.ChildPaneStyle != ChildPaneStyle.SlidingGroup )
							{
								// Case: the same child style as the parent, and the style is
								// neither tab nor sliding group. The group is flattened into the
								// parent. Its children are inserted at the group's index, walking
								// backwards so the original order is kept. For example, with
								// children A, B, C at index 2: C goes to 2, then B goes to 2 and
								// pushes C to 3, then A goes to 2, giving A, B, C.
								int parentIndex = parent.Panes.IndexOf( groupPane );	

								// Suspend layout on the parent while we do our work
								//
								parent.SuspendPaneLayout();
								
								// Move the pane items up a level
								for (int j = groupPane.Panes.Count - 1; j >= 0; j-- )
								{
									// Pane layout on the parent stays suspended across these
									// moves. This avoids a relayout for each inserted pane.
									MovePanes( groupPane.Panes[j], parent, parentIndex, false, true );
								}
								
								// Resume layout before we are done updating the parent
								//
								parent.ResumePaneLayout();
								
								// If a docked group pane then also move its referencing control panes
								// up a level.
								//
								bool isGroupDocked = groupPane.DockedState == DockedState.Docked;
								
								// Control panes that still reference the flattened group are
								// redirected to the parent. This uses the same rules as the
								// empty-group case above.
								foreach ( DockableControlPane tmpCp2 in this.ControlPanes )
								{
									bool isLoopDocked = tmpCp2.DockedState == DockedState.Docked;

									// if we the parents don't match then move the control pane
									// to the parent spot .
									if ( !isGroupDocked && isLoopDocked && tmpCp2.ParentFloating == groupPane )
									{
										tmpCp2.SetParentFloating( parent );
									}
										// Its a docked pane so we need to set the ParentDocked
										//
									else if ( isGroupDocked )
									{
										if ( isLoopDocked && tmpCp2.ParentDocked == groupPane )
											tmpCp2.SetParentDocked( parent );
									}
								}
								
								// we are done with the group pane so remove it
								//
								parent.Panes.Remove( groupPane );
								// The group is removed from parent.Panes only after its children
								// and the references have moved.
								somethingRemoved = true;
							}
						#endregion remove referencing groups
						}
						else if (isAreaPane
							&& childPaneCount == 0
							&& groupPane.Panes.Count == 1
							&& groupPane.Panes[0] is DockableGroupPane)
						{
							// Replace the area pane's contents with those of its single child group.
							// The dock area is initialized from the child group.

							// get the child group
							DockableGroupPane childGroup = groupPane.Panes[0] as DockableGroupPane;
							// A dock area that has no control pane references and whose only child
							// is a group takes over that group's settings and children.
							// InitializeFrom copies all property categories from the child, so the
							// area's own size is saved first and put back afterwards.
							System.Drawing.Size sz = groupPane.Size;

							// initialize the group with the state of the child group pane
							groupPane.InitializeFrom(childGroup,PropertyCategories.All);

							// before we remove the items, suspend the layout
							// of the pane so that we don't reset the size as we
							// move the panes
							groupPane.SuspendPaneLayout();
							// Layout is suspended before the size is restored, so moving the panes
							// below does not recompute the area's size.
							groupPane.Size = sz;

                            // move all the panes of the group to the dock area. 
							for ( int j = childGroup.Panes.Count - 1; j >= 0; j-- )
							{
								// Each child goes to its own index j, walking backwards. The dock
								// area ends up with the child group's panes in their original
								// order.
								MovePanes( childGroup.Panes[j], groupPane, j,false, true);
							}
							
							// resume the layout
							groupPane.ResumePaneLayout();

							// If a docked group pane then also move its referencing control panes
							// up a level.
							//
							bool isGroupDocked = groupPane.DockedState == DockedState.Docked;
							
							// References to the child group are redirected to the area before the
							// child group is removed. The docked branch here only rewrites panes
							// that are not docked.
							foreach ( DockableControlPane tmpCp3 in this.ControlPanes )
							{
								bool isLoopDocked = tmpCp3.DockedState == DockedState.Docked;

								// if we the parents don't match then move the control pane
								// to the parent spot .
								if ( !isGroupDocked && isLoopDocked && tmpCp3.ParentFloating == childGroup )
								{
									tmpCp3.SetParentFloating( groupPane );
								}
									// Its a docked pane so we need to set the ParentDocked
									//
								else if ( isGroupDocked && !isLoopDocked && tmpCp3.ParentDocked == childGroup  )
									tmpCp3.SetParentDocked( groupPane );
							}

							// remove the child group pane
							groupPane.Panes.Remove(childGroup);
							// The now-empty child group is removed from the area.
							somethingRemoved = true;
						}
						#endregion remove
					}
				}
			} // end for

			// SuspendLayout returned whether layout was already suspended. Layout is resumed only
			// if this method was the one that suspended it, so an outer suspension stays in force.
			if ( !oldLayoutStyle )
				this.ResumeLayout();

			return somethingRemoved;
		}	
		#endregion // RemoveUnreferencedGroupPanes

		#region RemoveUnreferencedDockAreas

		/// <summary>
		/// Drops dock areas that no control pane references, directly, by id, or through a parent
		/// group. The same guards as RemoveUnreferencedGroupPanes apply.
		/// </summary>
		internal void RemoveUnreferencedDockAreas()
		{
			if (this.IsUnhooking || this.IsLayoutSuspended ||( this.IsDesignMode && this.IsDisposing ) )
				return;

			// While disposing, group panes are not collapsed. Otherwise the removal pass is
			// repeated until a pass removes nothing.
			if (!this.IsDisposing)
			{
				// Need to keep removing unreferenced group panes until no more
				// are removed
				//
				while( this.RemoveUnreferencedGroupPanes() ) ;
			}
	
			// We really need to update the panes collection because we might be
			// iterating over stale references.
			this.IncrementPanesCollectionVersion();
			
			// This predicate is tested against the panes under each dock area. Only a control pane
			// reference keeps an area alive.
			DoesPaneMeetCriteria findCriteria = new DoesPaneMeetCriteria(this.DoesDockAreaHaveControlPaneReferenced);

			// Remove DockAreaPanes that has no child DockablePane 
			for (int i =this.DockAreas.Count -1; i >= 0; i--)
			{
				
				// The loop walks backwards so that removing an area does not shift the indexes
				// that are still to be visited.
				DockAreaPane dockArea = this.DockAreas[i]; 
				DockablePaneBase foundPane = null;

				// An area whose Manager is null has no pane search run on it. foundPane stays
				// null, so the area is removed.
				if (dockArea.Manager!= null)
					foundPane = this.FindPaneWithCriteria(dockArea, findCriteria);
				
				if (foundPane == null)
					this.DockAreas.Remove(dockArea);
			}
		}

		#endregion //RemoveUnreferencedDockAreas

		/// <summary>
		/// The predicate for FindPaneWithCriteria. Dock areas are rejected so that areas
		/// referencing each other do not keep each other alive. A pane matches when a docked or
		/// floating parent reference is the area, either by object or by InternalId. The id form
		/// covers references that have not been resolved to an object. A pane also matches when its
		/// parent group belongs to the area.
		/// </summary>
		private bool DoesDockAreaHaveControlPaneReferenced(DockablePaneBase pane, object dockArea)
		{
			// don't remove dock areas that are referenced by other dock areas i.e. look for control panes only
			if (pane is DockAreaPane)
				return false;

			DockAreaPane da = (DockAreaPane)dockArea;

			if (pane.ParentDocked == da || 
				pane.ParentDockedId == da.InternalId ||
				pane.ParentFloating == da || 
				pane.ParentFloatingId == da.InternalId )
				return true;

			// check parents too
			if ( ( pane.ParentDocked != null && pane.ParentDocked.DockAreaPane == da ) ||
					( pane.ParentFloating != null && pane.ParentFloating.DockAreaPane == da ) )
				return true;

			return false;
		}

		#region AfterDragChange
		// Enumerates the floating windows associated with this manager
		// and tells each one to ensure its caption is visible.
		//
		internal void AfterDragChange()
		{
			// Each floating window ensures its caption is visible after a drag has changed the
			// layout.
			foreach ( FloatingWindowContainer child in this.FloatingWindows )
			{
				child.EnsureCaptionIsVisible();
			}
		}
		#endregion AfterDragChange

		#region ResolveCaptionButtonAppearance
		/// <summary>
		/// Fills in only those caption button properties that are requested and not already set. A
		/// property that is supplied is removed from requestedProps, so later resolution steps do
		/// not override it. XOR only clears the bit here, because each branch first checks that the
		/// bit is set.
		/// </summary>
		internal void ResolveCaptionButtonAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			CaptionStyle style = this.CaptionStyleResolved;
			bool vc6Caption = (style == CaptionStyle.VC6);
			bool winCaption = (style == CaptionStyle.Windows);

			if (!appearance.HasPropertyBeenSet((AppearancePropFlags.BackColor))
				&& ((requestedProps & AppearancePropFlags.BackColor) != 0) )
			{
				// VC6 and Windows caption styles use the system control color. Other styles use a
				// transparent back color.
				if (vc6Caption || winCaption)
					appearance.BackColor = SystemColors.Control;
				else
					appearance.BackColor = Color.Transparent;

				requestedProps = requestedProps ^ AppearancePropFlags.BackColor;
			}

			if (!appearance.HasPropertyBeenSet((AppearancePropFlags.ForeColor))
				&& ((requestedProps & AppearancePropFlags.ForeColor) != 0) )
			{
				// For other styles the fore color stays requested, so that later resolution can
				// supply it.
				if (vc6Caption || winCaption)
				{
					appearance.ForeColor = SystemColors.ControlText;
					requestedProps = requestedProps ^ AppearancePropFlags.ForeColor;
				}
			}

			if (!appearance.HasPropertyBeenSet((AppearancePropFlags.BorderColor3DBase))
				&& ((requestedProps & AppearancePropFlags.BorderColor3DBase) != 0) )
			{
				if (vc6Caption || winCaption)
				{
					// This must run after the back color step. It copies whatever BackColor holds
					// at this point, which may be the value just assigned above.
					appearance.BorderColor3DBase = appearance.BackColor;
					requestedProps = requestedProps ^ AppearancePropFlags.BorderColor3DBase;
				}
			}
		}
		#endregion ResolveCaptionButtonAppearance
		
		#region DrawCaptionImageAndText
		internal bool DrawCaptionImageAndText(DockablePaneBase pane)
		{
			if (pane == null)
				return false;

			// Returns false for a null pane. The VC6 caption style omits the image and text,
			// except on the caption of a floating dock area.
			return this.CaptionStyleResolved != CaptionStyle.VC6 || this.IsFloatingDockAreaCaption(pane);
		}
		#endregion DrawCaptionImageAndText
		
		#region IsFloatingDockAreaCaption
		/// <summary>
		/// True for a floating dock area itself. Otherwise it is true for the first visible pane,
		/// or any pane in a tab group, of a floating dock area that does not resolve ShowCaption to
		/// True. A docked area never qualifies.
		/// </summary>
		internal bool IsFloatingDockAreaCaption(DockablePaneBase pane)
		{
			if (pane is DockAreaPane && pane.DockAreaPane.DockedState == DockedState.Floating)
				return true;

			DockAreaPane daPane = pane.DockAreaPane;

			if (daPane == null)
				return false;

			if (daPane.DockedState == DockedState.Docked)
				return false;

			if (daPane.SettingsResolved.ShowCaption == DefaultableBoolean.True)
				return false;

			if (daPane.FirstVisiblePane == pane)
				return true;

			if (daPane.ChildPaneStyle == ChildPaneStyle.TabGroup)
				return true;

			return false;
		}
		#endregion IsFloatingDockAreaCaption

		#region GetImageColorMapTable
		internal System.Drawing.Imaging.ColorMap[] GetImageColorMapTable(object appearanceImage)
		{
			// The manager's own transparent color is the default.
			Color transp = this.ImageTransparentColor;

			// The image list's transparent color takes over only when the appearance image is not
			// an Image object. That is the case where the image comes from the image list.
			if (this.ImageList != null 
				&& this.ImageList.TransparentColor != Color.Transparent
				&& appearanceImage != null
				&& !(appearanceImage is Image))
				transp = this.ImageList.TransparentColor;


			// Null means no color mapping is applied. Otherwise the single entry maps the chosen
			// color to transparent.
			if ( transp == Color.Transparent || transp == Color.Empty)
				return null;
			else
			{
				System.Drawing.Imaging.ColorMap colorMap = new System.Drawing.Imaging.ColorMap();
				colorMap.NewColor = Color.Transparent;
				colorMap.OldColor = transp;

				System.Drawing.Imaging.ColorMap[] toReturn = new System.Drawing.Imaging.ColorMap[1];
				toReturn[0] = colorMap;

				return toReturn;
			}
		}
		#endregion GetImageColorMapTable

		#region GetOwningTabInfo
		/// <summary>
		/// For an unpinned docked control pane, or while a pin or unpin is in progress, the tab
		/// info is looked up in the unpinned tab areas. It is used only if it actually contains the
		/// pane. Otherwise the parent's TabInfo is returned, or null when there is no parent.
		/// </summary>
		internal TabManagerBase GetOwningTabInfo(DockablePaneBase pane)
		{
			if ( pane is DockableControlPane )
			{
				DockableControlPane controlPane = pane as DockableControlPane;

				if ( pane.IsUnpinned || this.isPinning || this.isUnpinning )
				{
					if ( controlPane != null 
						&& controlPane.DockedState == DockedState.Docked )
					{
						DockableGroupPane groupPane = pane.Parent;

						foreach( UnpinnedTabArea area in this.UnpinnedTabAreas )
						{					
							if ( area != null && area.TabGroups != null)
							{
								TabManagerBase info = area.TabGroups.TabInfoFromPane( groupPane );

								if ( info != null 
									&& info.Tabs.Contains( pane ) )
									return info;
							}
						}
					}
				}
			}

			if ( pane.Parent != null )
				return pane.Parent.TabInfo;

			return null;
		}
		#endregion GetOwningTabInfo

		#region ToggleMdiChildState
		/// <summary>
		/// Returns true only when the pane has been turned into an MDI child. Turning the pane back
		/// from an MDI child returns false.
		/// </summary>
		internal bool ToggleMdiChildState( DockableControlPane pane, bool newState )
		{
			// figure out what state the pane is in
			//
			if ( newState )
			{
				// BeginUpdate and EndUpdate are called only when no update batch is already open.
				// This prevents an outer batch from being ended early.
				bool wasUpdating = this.IsUpdating;

				// Start updating if we aren't already
				//
				if ( !wasUpdating )
					this.BeginUpdate();

				// a floating pane is docked first
				//
				if ( pane.DockedState == DockedState.Floating )
					pane.Dock( true );
					
				// A floating pane is docked before it becomes an MDI child.
				this.SetupMdiChildPane( pane);

				// done updating
				//
				if ( !wasUpdating )
					this.EndUpdate();

				return true;
			}
			else
			{
                // when someone converts from mdi child, we want to lose
				// our extra window - so find the parent form and dispose of 
				// it.
				System.Windows.Forms.Control child = pane.Container;
				// The owning MDI child form is captured before reparenting. After the move, the
				// container's parent is no longer that form.
				System.Windows.Forms.Form form = this.GetParent(child) as MdiChildFormBase;

				// move that mdi child back to the authoring form
				//
				ReparentControl( pane.Container, pane.Parent.ContainingControl );

				// Reset the mdi child's window 
				//
				if ( pane.Container != null )
				{
					// The Fill docking applied for the MDI form is cleared. The visibility follows
					// the pane again.
					pane.Container.Dock = DockStyle.None;

					((System.Windows.Forms.Control)pane.Container).Visible = pane.IsVisible;
				}

				// if it's a child of an mdichild form then dispose it
				if ( form != null )
				{
					// The form is removed from MdiChildForms before it is disposed, so the list
					// never holds a disposed form.
					this.MdiChildForms.Remove( form );
					form.Dispose();
				}				
			}

			return false;
		}
		#endregion ToggleMdiChildState        

		#region UpdateControlPaneVisibility

		/// <summary>
		/// MDI child panes are set up again rather than redrawn. Group panes pass the call down to
		/// every child pane.
		/// </summary>
		internal void UpdateControlPaneVisibility( DockablePaneBase pane )
		{
			if ( pane is DockableControlPane )
			{
				DockableControlPane cp = pane as DockableControlPane;

				if ( cp.IsMdiChild )
				{
					this.SetupMdiChildPane( cp);
					return;
				}

				cp.DirtyUIElement();
			}
			else if ( pane is DockableGroupPane )
			{
				// Propagate the call down the hierarchy
				//
				foreach ( DockablePaneBase tmpChild in ((DockableGroupPane)pane).Panes )
				{
					this.UpdateControlPaneVisibility( tmpChild );
				}
			}
		}
		#endregion UpdateControlPaneVisibility

		#region IsSplitterBarRequired
		/// <summary>
		/// The fill area and floating areas get no splitter bar.
		/// </summary>
		internal bool IsSplitterBarRequired(DockAreaPane dockArea)
		{
			if (this.IsFillPane(dockArea))
				return false;

			return dockArea.DockedLocation != DockedLocation.Floating;
		}
		#endregion IsSplitterBarRequired

		#region IsFillPane
		internal bool IsFillPane(DockAreaPane dockArea)
		{
			return this.FillPane == dockArea;
		}
		#endregion IsFillPane

		#region VerifyFillPane
		/// <summary>
		/// Applies Dock styles so that the fill pane fills and the other docked areas dock to their
		/// side. A UserDefined layout is left alone unless reset is true. Floating areas and areas
		/// whose container is missing or being disposed are skipped.
		/// </summary>
		internal void VerifyFillPane(bool reset)
		{
			if (this.IsDisposing)
				return;

			if (!reset && this.LayoutStyle == DockAreaLayoutStyle.UserDefined)
				return;

			DockAreaPane fillPane = this.FillPane;

			bool invalidated = false;


			for (int i = this.DockAreas.Count - 1; i >= 0; i--)
			{
				DockStyle newDockStyle = DockStyle.Fill;
				DockAreaPane area = this.DockAreas[i];

				if (area.DockedState == DockedState.Floating)
					continue;

				// The fill pane's container gets Fill. Every other docked area's container gets
				// the dock style of its side.
				if (area == fillPane)
					newDockStyle = DockStyle.Fill;
				else
					newDockStyle = DockAreaPane.DockedLocationToDockStyle(area.DockedLocation);

				if (area.Container == null ||
					area.Container.IsDisposed ||
					area.Container.Disposing)
					continue;

				// Areas already in the right state are skipped, so no invalidation happens when
				// nothing changes.
				if (area.Container.Dock == newDockStyle)
					continue;

				invalidated = true;

				// The pre-fill size is recorded only when an area starts filling and
				// InitializingComponent is false. It is restored when the area stops filling.
				if (newDockStyle == DockStyle.Fill && !this.InitializingComponent)
				{
					// remember the size the area had before it fills
					area.UnfilledSize = area.Container.Size;
				}

				area.Container.Dock = newDockStyle;

				// if the dock area is no longer the fill pane, restore and reset the unfilled size
				if (newDockStyle != DockStyle.Fill)
				{
					// resize to the unfilled size
					area.Container.Size = area.UnfilledSize;
					// Once restored, the stored size is reset, so it is not reused the next time
					// the area fills.
					area.ResetUnfilledSize();
				}
			}

			if (invalidated)
			{
				this.InvalidatePaneControls(true, false, false);				
			}
		}
		#endregion VerifyFillPane
	
		#endregion Instance Methods
		//=============================================================================================

		#region Internal Properties

		#region FillPane
		private DockAreaPane FillPane
		{
			get
			{
				// There is no fill pane in a UserDefined layout, or when the host already has
				// something that fills it.
				if (this.LayoutStyle == DockAreaLayoutStyle.UserDefined)
					return null;

				if (this.DoesHostControlHaveFilledControl)
					return null;

				// otherwise search the available visible dock areas
				for (int i = this.DockAreas.Count - 1; i >= 0; i--)
				{
					// The last visible docked area in DockAreas is chosen. The order of the
					// collection therefore decides which area fills.
					DockAreaPane pane = this.DockAreas[i];

					if (pane.DockedState != DockedState.Floating && pane.IsVisible)
						return pane;
				}

				return null;
			}
		}
		#endregion FillPane

		#region DoesHostControlHaveFilledControl
		private bool DoesHostControlHaveFilledControl
		{
			get
			{
				if (this.HostControl == null)
					return false;

                // An MDI container form is treated as filled, so no dock area is set to Fill.
                if (this.HostControl is System.Windows.Forms.Form && ((System.Windows.Forms.Form)this.HostControl).IsMdiContainer)
					return true;

				foreach (System.Windows.Forms.Control ctrl in this.HostControl.Controls)
				{
					// The manager's own dock controls do not count as host content.
					if (ctrl is Infragistics.Win.UltraWinDock.DockControlBase)
						continue;

					if (ctrl.Dock == DockStyle.Fill)
						return true;
				}

				return false;
			}
		}
		#endregion DoesHostControlHaveFilledControl

		#endregion Internal Properties
		//=============================================================================================

		#region GetParent
		internal System.Windows.Forms.Control GetParent(System.Windows.Forms.Control child)
		{
			try
			{
				// UIPermission for all windows is asserted before Parent is read. If a
				// SecurityException is still raised, null is returned and callers treat the
				// control as having no parent.
				System.Security.Permissions.UIPermission permission = new System.Security.Permissions.UIPermission(System.Security.Permissions.UIPermissionWindow.AllWindows);
				permission.Assert();
						
				return child.Parent;
			}
			catch (SecurityException)
			{
				return null;
			}
		}
		#endregion GetParent
		
		#region ChangeControlsVisibleState
		
		protected override void ChangeControlsVisibleState()
		{
			if (!this.IsInitialized)
				return;

			this.UpdatePanesCollection();

			bool visible = this.Visible;
			bool inBatch = this.IsUpdating;
			if ( !inBatch )
				this.BeginUpdate();

			try
			{
				// tabAreas is read at indexes 0 to 3, so all four entries must exist once the
				// manager is initialized.
				for (int i = 0; i < 4; i++)
				{
					UnpinnedTabArea tab = this.tabAreas[i];
					tab.UpdateSize();
				}

				foreach (WindowDockingArea windowArea in this.WindowDockingAreas)
				{
					// When the manager is hidden, every docking area is hidden. Otherwise each one
					// follows its dock area's visibility.
					if (!visible || windowArea.DockAreaPane == null)
						windowArea.Visible = false;
					else
						windowArea.Visible = windowArea.DockAreaPane.IsVisible;
				}

				// Now go through the FloatingWindowContainers
				this.ResetFloatingWindowVisibility( visible );

			}
			finally
			{
				if ( !inBatch )
					this.EndUpdate();
			}

		}
		#endregion ChangeControlsVisibleState
		
		#region ChangeControlsEnabledState

		protected override void ChangeControlsEnabledState()
		{
			if (!this.IsInitialized)
				return;

			this.UpdatePanesCollection();

			bool enabled = this.Enabled;
			bool inBatch = this.IsUpdating;
			if ( !inBatch )
				this.BeginUpdate();

			try
			{

				for (int i = 0; i < 4; i++)
				{
					UnpinnedTabArea tab = this.tabAreas[i];
					tab.Enabled = enabled;
				}

				// Now go through the WindowDockingAreas
				//
				foreach (WindowDockingArea child in this.WindowDockingAreas)
				{
					child.Enabled = enabled;
				}

				// Now go through the FloatingWindowContainers
				//
				foreach (FloatingWindowContainer child in this.FloatingWindows)
				{
					child.Enabled = enabled;
				}

			}
			finally
			{
				if ( !inBatch )
					this.EndUpdate();
			}		
		}
		#endregion ChangeControlsEnabledState
	
		//=============================================================================================
		#region Dirty/Invalidate/Reset
		#region DirtyChildElements
		protected override void DirtyChildElements()
		{
			if (!this.IsInitialized)
				return;

			this.InvalidateAutoHideControl( true, false);
			this.InvalidateUnpinnedTabAreas( true, false);
			this.InvalidatePaneControls( true, false, true);
		}
		#endregion DirtyChildElements
	
		#region InvalidateControls
		// update only visible elements
		//
		protected override void InvalidateControls()
		{
			if (!this.IsInitialized)
				return;

			this.InvalidateUnpinnedTabAreas( false, false);
			this.InvalidatePaneControls( false, false, true);
		}
		#endregion InvalidateControls

		#region OnSubObjectPropChanged

		// Processes property change notifications of the sub objects
		//
		protected virtual void OnSubObjectPropChanged( Infragistics.Shared.PropChangeInfo propChangeInfo )
		{
			// handle dirty logic on the panes collection for pane changes
			//
			if (this.IsInitializing == false)
			{
				// Removing or clearing control panes can leave empty dock areas, so they are
				// tidied up. This is not done during initialization.
				switch ((PropertyIds)propChangeInfo.PropId)
				{
					case PropertyIds.ControlPaneRemoved:
					case PropertyIds.ControlPaneClear:
						RemoveUnreferencedDockAreas();
						break;
				}
			}

			Enum id = propChangeInfo.FindTrigger(null).PropId;
			if (id is PropertyIds && (PropertyIds)id == PropertyIds.Pinned)
			{
				this.InvalidateUnpinnedTabAreas(true, true);
			}

			// At design time, Size changes end handling here, after pin processing. The appearance
			// and collection notifications below are not raised for them.
			if (this.IsDesignMode && id is PropertyIds && (PropertyIds)id == PropertyIds.Size)
				return;

			if (this.HasSplitterBarAppearance
				&& propChangeInfo.Source == this.splitterBarAppearanceHolder.RootAppearance)
			{
				this.InvalidateAutoHideControl( true, false);
				this.InvalidatePaneControls( false, false, false);
				this.NotifyPropChange( PropertyIds.SplitterBarAppearance, propChangeInfo );
			}
			else if (this.HasUnpinnedTabAreaAppearance
				&& propChangeInfo.Source == this.unpinnedTabAreaAppearanceHolder.RootAppearance)
			{
				this.InvalidateUnpinnedTabAreas( true, false);
				this.NotifyPropChange( PropertyIds.UnpinnedTabAreaAppearance, propChangeInfo );
			}
			else if (propChangeInfo.Source == this.controlPanes)
			{
				// A null Trigger means the collection itself changed, rather than a pane inside
				// it. Only then does the panes collection need rebuilding.
				if (propChangeInfo.Trigger == null)
					this.IncrementPanesCollectionVersion();

				this.NotifyPropChange( PropertyIds.ControlPanes, propChangeInfo );
			}
			else if (propChangeInfo.Source == this.appearances)
			{
				this.NotifyPropChange( PropertyIds.Appearances, propChangeInfo );
			}
			else if (propChangeInfo.Source == this.dockAreas)
			{
				this.IncrementPanesCollectionVersion();
				this.NotifyPropChange( PropertyIds.DockAreas, propChangeInfo );
			}
			else if (propChangeInfo.Source == this.defaultGroupSettings)
			{
				this.InvalidatePaneControls( true, false, true);
				DirtyTabManagers( Utilities.GetTabChangeType(PropertyIds.DefaultGroupSettings, propChangeInfo) );
				
				// Each dock area resumes layout so that it picks up the changed default settings.
				foreach (DockAreaPane area in this.DockAreas)
					area.ResumeLayout();

				this.NotifyPropChange( PropertyIds.DefaultGroupSettings, propChangeInfo );
			}
			else if (propChangeInfo.Source == this.defaultPaneSettings)
			{
				this.InvalidateUnpinnedTabAreas(true, true);
				this.InvalidatePaneControls( true, false, true);
				DirtyTabManagers( Utilities.GetTabChangeType(PropertyIds.DefaultPaneSettings, propChangeInfo) );

				foreach (DockAreaPane area in this.DockAreas)
					area.ResumeLayout();

				this.NotifyPropChange( PropertyIds.DefaultPaneSettings, propChangeInfo );
			}
		}

		#endregion OnSubObjectPropChanged
		
		#endregion Dirty/Invalidate/Reset
		//=============================================================================================

		#region Overrides
		
		#region Dispose
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				// The flag is set first. The removal methods check IsDisposing and then skip
				// tidying while the collections are being torn down.
				this.isDisposing = true;
	
				this.HostControl = null;

				#region Clean up tool tip
				
				if (this.tooltip != null)
				{
					this.tooltip.Dispose();
					this.tooltip = null;
				}

				#endregion Clean up tool tip

				#region UnpinnedTabAreaAppearance
				if (null != this.unpinnedTabAreaAppearanceHolder)
				{
					// The handler is detached before Reset. This way resetting the appearance does
					// not raise change notifications back into a manager that is being disposed.
					this.unpinnedTabAreaAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
					this.unpinnedTabAreaAppearanceHolder.Reset();
					this.unpinnedTabAreaAppearanceHolder = null;
				}

				#endregion UnpinnedTabAreaAppearance
				
				#region SplitterBarAppearance

				if (null != this.splitterBarAppearanceHolder)
				{
					this.splitterBarAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;	
					this.splitterBarAppearanceHolder.Reset();
					this.splitterBarAppearanceHolder = null;
				}
				#endregion SplitterBarAppearance

				#region Appearance
				if (null != this.appearances && !this.appearances.Disposed)
				{
					this.appearances.SubObjectPropChanged -= this.SubObjectPropChangeHandler;	
					this.appearances.Dispose();
					this.appearances = null;
				}
				#endregion Appearance

				#region DockAreas

				if (null != this.dockAreas && !this.dockAreas.Disposed)
				{
					this.dockAreas.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
					this.dockAreas.Dispose();
					this.dockAreas = null;
				}
				#endregion DockAreas

				#region ControlPanes
				if ( null != this.controlPanes && !this.controlPanes.Disposed)
				{
					this.controlPanes.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
					this.controlPanes.Dispose();
					this.controlPanes = null;
				}
				#endregion ControlPanes

				#region DefaultGroupSettings
				if ( this.defaultGroupSettings != null && this.defaultGroupSettings.Disposed == false )
				{
					this.defaultGroupSettings.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
					this.defaultGroupSettings.Dispose();
					this.defaultGroupSettings = null;
				}
				#endregion DefaultGroupSettings

				#region DefaultPaneSettings
				if ( this.defaultPaneSettings != null && this.defaultPaneSettings.Disposed == false )
				{
					this.defaultPaneSettings.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
					this.defaultPaneSettings.Dispose();
					this.defaultPaneSettings = null;
				}
				#endregion DefaultPaneSettings

				#region free button images
				if ( this.paneButtonImages != null )
				{
					foreach ( Image image in this.paneButtonImages )
					{
						if ( image != null )
							image.Dispose();
					}

					// Closed after the images, which were created from these streams.
					foreach (Stream stream in this.paneButtonImageStreams)
					{
						if (stream!=null)
							stream.Close();
					}

					this.paneButtonImages = null;
					this.paneButtonImageStreams = null;
				}
				#endregion free button images

				#region Dispose of context menu
				if ( this.contextMenuManager != null )
				{
					this.contextMenuManager.Popup -= new EventHandler(this.OnMenuPopup);
					this.contextMenuManager.Dispose();
					this.contextMenuManager = null;
				}
				#endregion Dispose of context menu

				#region Delete saved manager settings
				// Saved settings are removed while disposing, so they do not outlive the manager.
				this.DeleteSavedManagerSettings();
				#endregion Delete saved manager settings

				#region parent manager
				if (this.parentManager != null)
					this.parentManager.Clear();
				#endregion //parent manager
			}

			base.Dispose (disposing);
		}
		#endregion Dispose
		
		#endregion Overrides
		//=============================================================================================

		#region SetupMdiChildPane
		private void SetupMdiChildPane( DockableControlPane pane )
		{
			// Puts the pane into an MDI child form of the host form. A missing or disposed window
			// is replaced with a new one.
			DockableWindow child = pane.Container;

			if (child == null || child.Disposing || child.IsDisposed)
			{
				child = this.CreateDockableWindow ( this.IsInheritedPane( pane ),false );	
				child.ControlPane = pane;
				pane.Container = child;
			}

			child.Enabled = this.Enabled;
			child.Dock = DockStyle.Fill;

			// An existing MDI child form is reused. A new form is created only when the window is
			// not already inside one.
			MdiChildFormBase mdiChildForm  = this.GetParent( child ) as MdiChildFormBase;

			if ( mdiChildForm == null )
			{
				mdiChildForm = this.CreateMdiChildForm( pane );
				// The host must be a Form for the child to get an MDI parent. Otherwise MdiParent
				// is set to null.
				mdiChildForm.MdiParent = this.HostControl as System.Windows.Forms.Form;
			}

			// move the DockableWindow into the child form and the pane's
			// control into the DockableWindow
			//
			ReparentControl( pane.Container, mdiChildForm );
			// The window is reparented before the pane's control is moved into it.
			ReparentControl( pane.Control, pane.Container );

			// initialize the pinned state
			//
			pane.InitializePinnedState( true );

			// The window and the form share one visibility, so a hidden pane does not leave an
			// empty form showing.
			bool isVis = this.IsMdiChildVisible( mdiChildForm );
			child.Visible = isVis;
			mdiChildForm.Visible = isVis;
		}
		#endregion SetupMdiChildPane

		#region SetupPaneControl
		/// <summary>
		/// Creates the docking window for the pane's dock area and places the pane there, or in an
		/// MDI child form, or in the auto-hide control. Group panes recurse into their children.
		/// </summary>
		private void SetupPaneControl( DockablePaneBase pane )
		{
			WindowDockingArea dockingWindow = null;
			DockAreaPane dockArea = pane.DockAreaPane;

			// Create an instance of a DockableWindow and put the UI element for this pane
			// into the content area
			//
			dockingWindow = this.CreateDockAreaContainer ( dockArea );
			
			// Suspend layout so the container isn't sized while
			// the panes are set up.
			//
			dockingWindow.SuspendLayout();

			if ( pane is DockableControlPane )
			{
				DockableControlPane controlPane = pane as DockableControlPane;
				
				// The pane is added only if it is missing, so ControlPanes never holds it twice.
				if (!this.ControlPanes.Contains(pane))
					this.ControlPanes.Add( controlPane );

				// If the pane is an mdi child pane then we need to place it in an mdi child form not
				// the dockablewindow.
				//
				if ( controlPane.IsMdiChild && this.CanCreateMdiChildForms)
				{
					// At design time a hidden container is placed into the AutoHideControl.
					if ( this.IsDesignMode || this.IsInheritedDesignComponent( this ) )
					{
						// At design time the MDI pane also gets a hidden container in the
						// auto-hide control.
						this.CreatePaneContainer( controlPane, dockingWindow );

						controlPane.Container.Visible = false;

						this.ReparentControl( controlPane.Container, this.AutoHideControl );
					}

					this.SetupMdiChildPane( controlPane );
				}
				else
				{
					this.CreatePaneContainer( controlPane, dockingWindow );
					
					if ( pane.IsUnpinned )
					{
						// Unpinned panes are registered with their side's tab area, and their
						// container is placed in the auto-hide control instead of the docking
						// window.
						UnpinnedTabArea tabArea = this.GetUnpinnedAreaForPane( controlPane );
						tabArea.AddUnpinnedPane( controlPane );

						// We want the container's parent to be the autohidecontrol
						this.ReparentControl( controlPane.Container, this.AutoHideControl );
					}
					else
						this.ReparentControl( controlPane.Container, dockingWindow );
				}
			}
			else if ( pane is DockableGroupPane )
			{
				DockableGroupPane groupPane = pane as DockableGroupPane;

				// Now setup all the child panes in the group as needed
				//
				if ( groupPane.HasChildPanes() )
				{
					foreach ( DockablePaneBase child in groupPane.Panes)
					{
						this.SetupPaneControl( child );
					}
				}
			}

			// Set up the dock state
			//
			dockingWindow.Dock = DockAreaPane.DockedLocationToDockStyle( dockArea.DockedLocation );

			// We need to update whether the pane should get filled out.
			//
			this.VerifyFillPane(false);

			// make sure to end the suspend
			//
			dockingWindow.ResumeLayout( true );

			// The InitializePane event is raised only for panes that are not yet initialized.
			if ( !pane.IsInitialized)
				this.OnInitializePane( new InitializePaneEventArgs(pane, pane.AutomaticallyGenerated) );
		}
		#endregion SetupPaneControl

		#region OnBeginInit
		protected virtual void OnBeginInit()
		{
		}
		#endregion OnBeginInit

		#region OnEndInit
		protected virtual void OnEndInit()
		{
		}
		#endregion OnEndInit

		#region GetObjectData
		protected virtual void GetObjectData(SerializationInfo info, StreamingContext context)
		{
		}
		#endregion GetObjectData

		#region OnDeserialization
		protected virtual void OnDeserialization(object sender)
		{
		}
		#endregion OnDeserialization

	}
}
