/*
 * Animates explorer-bar groups as they expand or collapse, and listbar groups as the selected
 * group changes, and builds the control's context menus and their click handlers. A pre-animation
 * task switches the group state and dirties the layout. InitializeAnimationVariables then picks
 * step counts and intervals from AnimationSpeed and the group's size. PerformNextAnimationStep
 * paints one frame per paint call from the captured bitmaps and the shared animationRect,
 * animationStepCurrent and animationStepsTotal fields. A post-animation task then raises the
 * property notifications and events. Most menus are built on first access and cached; the menu
 * handlers act on the group or item held in LastContextMenuGroup or LastContextMenuItem.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Resources;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Shared.Serialization;
using Infragistics.Win.IGControls;

namespace Infragistics.Win.UltraWinExplorerBar
{
	/// <summary>
	/// An UltraExplorerBar contains a series of groups that each contain a list of buttons that functions and looks like a series of large icons.  These buttons need not always be single-clickable small executable programs, but can be used to browse through the contents of closed windows. The user can switch between categories of controls from the navigation pane by simply clicking on a different icon.
	/// </summary>
	public partial class UltraExplorerBar : Infragistics.Win.UltraWinExplorerBar.UltraControlBase, System.ComponentModel.ISupportInitialize, Infragistics.Shared.IUltraLicensedComponent, Infragistics.Win.UltraWinExplorerBar.IImageListProvider, Infragistics.Shared.Serialization.ICodeDomSerializable, Infragistics.Shared.Serialization.ICodeDomSerializableEX, Infragistics.Win.UltraWinExplorerBar.ISelectionManager
	{

		#region Animation

		/// <summary>
		/// Paints the control's element tree into g at the origin, then paints each
		/// UltraControlBase child on top at its own location, so the result looks like the control
		/// on screen; child controls of other types are not drawn.
		/// </summary>
		internal void GetControlAsBitmap( Graphics g, System.Drawing.Size controlElementSize )
		{

			// An empty size means the control's current Size is used; otherwise the element is
			// drawn at the given size, which is also passed as an extra argument to Draw.
			if ( controlElementSize == System.Drawing.Size.Empty )
			{
				this.ControlUIElement.Draw( g, new Rectangle( new Point( 0, 0 ), this.Size ), false, this.AlphaBlendMode );  
			}
			else
			{
				this.ControlUIElement.Draw( g, new Rectangle( new Point( 0, 0 ), controlElementSize ), false, this.AlphaBlendMode, controlElementSize );  
			}

			// Draw the contained controls.

			foreach ( System.Windows.Forms.Control control in this.Controls )
			{
				// Only UltraControlBase children expose a MainUIElement to draw here, so any other
				// child is skipped.
				UltraControlBase containedControl = control as UltraControlBase;

				if ( containedControl == null )
					continue;

				// Each child is rendered into its own bitmap at its own size with origin 0,0, then
				// copied unscaled to its Location in g; the bitmap and its Graphics are disposed
				// on every pass, so none outlive one child.
				System.Drawing.Bitmap bmp = new System.Drawing.Bitmap( control.Size.Width, control.Size.Height );
				Graphics containedControlGraphics = Graphics.FromImage( bmp );

				( (IUltraControlElement) containedControl ).MainUIElement.Draw( containedControlGraphics, new Rectangle( 0, 0, control.Size.Width, control.Size.Height ), false, AlphaBlendMode.Optimized );

				g.DrawImageUnscaled( bmp, control.Location.X, control.Location.Y, control.Size.Width, control.Size.Height );
				bmp.Dispose();
				containedControlGraphics.Dispose();
			}
		}

		/// <summary>
		/// Picks step counts and timer intervals for the coming animation from AnimationSpeed, and
		/// resets animationStepCurrent to 1 so each run starts at its first frame. In explorer bar
		/// style it reads animationGroup, so that field must be set before this is called.
		/// </summary>
		private void InitializeAnimationVariables()
		{
			this.animationStepCurrent = 1;

			// In explorer bar style the steps depend on the group's size: container groups by
			// resolved ContainerHeight, item groups by their number of visible rows, with smaller
			// groups getting fewer steps.
			if ( this.IsExplorerBarStyle )
			{
				switch ( AnimationSpeed )
				{
					case AnimationSpeed.Slow:

						this.animationIntervalInitial = 15;
						this.animationIntervalFinal = 5;

						// Example at Slow speed: an item group with 2 visible rows fails this test
						// (count is not 1), matches the next one and gets 7 initial and 11 total
						// steps; a container 20 high gets the same, and a container 40 high falls
						// to the last branch with 5 and 10.
						if ( animationGroup.IsControlContainer && animationGroup.SettingsResolved.ContainerHeight < 15 ||
							!animationGroup.IsControlContainer && animationGroup.VisibleItemsManager.RowHeights.Count == 1 )
						{
							this.animationStepsInitial = 5;
							this.animationStepsTotal = 6;
						}
						else if ( animationGroup.IsControlContainer && animationGroup.SettingsResolved.ContainerHeight < 30 ||
							!animationGroup.IsControlContainer && animationGroup.VisibleItemsManager.RowHeights.Count == 2 )
						{
							this.animationStepsInitial = 7;
							this.animationStepsTotal = 11;
						}
						else
						{
							if ( animationGroup.IsControlContainer )
							{
								this.animationStepsInitial = 5;
								this.animationStepsTotal = 10;
							}
							else
							{
								this.animationStepsInitial = 9;
								this.animationStepsTotal = 16;
							}
						}
						break;

					case AnimationSpeed.Medium:

						this.animationIntervalInitial = 15;
						this.animationIntervalFinal = 5;

						if ( animationGroup.IsControlContainer && animationGroup.SettingsResolved.ContainerHeight < 15 ||
							!animationGroup.IsControlContainer && animationGroup.VisibleItemsManager.RowHeights.Count == 1 )
						{
							this.animationStepsInitial = 3;
							this.animationStepsTotal = 5;
						}
						else if ( animationGroup.IsControlContainer && animationGroup.SettingsResolved.ContainerHeight < 15 ||
							!animationGroup.IsControlContainer && animationGroup.VisibleItemsManager.RowHeights.Count == 2 )
						{
							this.animationStepsInitial = 4;
							this.animationStepsTotal = 8;
						}
						else
						{
							if ( animationGroup.IsControlContainer )
							{
								this.animationStepsInitial = 4;
								this.animationStepsTotal = 8;
							}
							else
							{
								this.animationStepsInitial = 5;
								this.animationStepsTotal = 12;
							}
						}
						break;

					case AnimationSpeed.Fast:

						this.animationIntervalInitial = 15;
						this.animationIntervalFinal = 5;

						if ( animationGroup.IsControlContainer && animationGroup.SettingsResolved.ContainerHeight < 15 ||
							!animationGroup.IsControlContainer && animationGroup.VisibleItemsManager.RowHeights.Count == 1 )
						{
							this.animationStepsInitial = 1;
							this.animationStepsTotal = 2;
						}
						else if ( animationGroup.IsControlContainer && animationGroup.SettingsResolved.ContainerHeight < 15 ||
							!animationGroup.IsControlContainer && animationGroup.VisibleItemsManager.RowHeights.Count == 2 )
						{
							this.animationStepsInitial = 2;
							this.animationStepsTotal = 4;
						}
						else
						{
							if ( animationGroup.IsControlContainer )
							{
								this.animationStepsInitial = 1;
								this.animationStepsTotal = 4;
							}
							else
							{
								this.animationStepsInitial = 3;
								this.animationStepsTotal = 8;
							}
						}
						break;
				}
			}
			else
			{
				switch ( AnimationSpeed )
				{
					case AnimationSpeed.Slow:
						this.animationIntervalInitial = 40;
						this.animationIntervalFinal = 10;
						this.animationStepsInitial = 10;
						this.animationStepsTotal = 25;
						break;
					case AnimationSpeed.Medium:
						this.animationIntervalInitial = 40;
						this.animationIntervalFinal = 10;
						this.animationStepsInitial = 6;
						this.animationStepsTotal = 16;
						break;
					case AnimationSpeed.Fast:
						this.animationIntervalInitial = 40;
						this.animationIntervalFinal = 10;
						this.animationStepsInitial = 4;
						this.animationStepsTotal = 10;
						break;
				}
			}
		}

		/// <summary>
		/// Used internally during animation
		/// </summary>
		internal bool IsAnimationActive
		{
			// True only while a real animation type is set and its timer exists and is enabled; a
			// stopped timer makes this false even if animationType is still set.
			get
			{
				bool isActive = true;

				return animationType != AnimationTypes.None &&
					this.animationTimer != null &&
					animationTimer.Enabled == isActive;
			}
		}

		/// <summary>
		/// Read-only view of animationPending; this property never changes the flag.
		/// </summary>
		internal bool IsAnimationPending
		{
			get
			{
				return this.animationPending;
			}
		}

		/// <summary>
		/// Runs after an explorer-bar expand or collapse animation. The Expanded notification is
		/// sent here because the pre-task changed the state through InternalSetExpanded; the
		/// visible group list is rebuilt, then GroupExpanded or GroupCollapsed is fired according
		/// to the group's state at this point.
		/// </summary>
		private void PerformExplorerBarPostAnimationTasks( UltraExplorerBarGroup group )
		{
			group.InternalNotifyPropChange( Infragistics.Win.UltraWinExplorerBar.PropertyIds.Expanded );

			this.VisibleGroupsManager.VisibleGroupsDirty = true;
			this.VisibleGroupsManager.VerifyVisibleGroups();

			if ( group.Expanded )
			{
				FireEvent( UltraExplorerBarEventIds.GroupExpanded, new GroupEventArgs( group ) );
			}
			else
			{
				FireEvent( UltraExplorerBarEventIds.GroupCollapsed, new GroupEventArgs( group ) );
			}
		}

		/// <summary>
		/// Runs before an explorer-bar animation: flips the group's Expanded state through
		/// InternalSetExpanded, then dirties the group's items, the scroll metrics and the child
		/// elements so the next layout reflects the new state; the matching notification and event
		/// come from PerformExplorerBarPostAnimationTasks.
		/// </summary>
		private void PerformExplorerBarPreAnimationTasks( UltraExplorerBarGroup group )
		{
			group.InternalSetExpanded( !group.Expanded );

			group.VisibleItemsManager.VisibleItemsDirty = true;
			ResetScrollbarMetrics();

			( (UIElement) ControlUIElement ).DirtyChildElements();
		}

		/// <summary>
		/// Runs after a listbar animation and reports the group now selected through the
		/// SelectedGroup property notification and the SelectedGroupChanged event.
		/// </summary>
		private void PerformListbarPostAnimationTasks()
		{
			// SelectedGroup is the ultraexplorerbar group whose 'Items' will be displayed in the 'content' area
			SelectedGroup.InternalNotifyPropChange( Infragistics.Win.UltraWinExplorerBar.PropertyIds.SelectedGroup );
			FireEvent( UltraExplorerBarEventIds.SelectedGroupChanged, new GroupEventArgs( SelectedGroup ) );
		}

		/// <summary>
		/// Writes the selectedGroup field rather than the SelectedGroup property, so no
		/// notification or event is raised here; dirtying items, visible groups and child elements
		/// makes the next layout draw the new selection.
		/// </summary>
		private void PerformListbarPreAnimationTasks( UltraExplorerBarGroup newSelectedGroup )
		{
			selectedGroup = newSelectedGroup;
			newSelectedGroup.VisibleItemsManager.VisibleItemsDirty = true;

			if ( selectedGroup != null )
				selectedGroup.VisibleItemsManager.VisibleItemsDirty = true;

			this.VisibleGroupsManager.VisibleGroupsDirty = true;

			( (UIElement) ControlUIElement ).DirtyChildElements();
		}

		/// <summary>
		/// Draws one frame for the current animationType into pe.Graphics, using
		/// animationStepCurrent out of animationStepsTotal; this method never advances
		/// animationStepCurrent itself.
		/// </summary>
		private void PerformNextAnimationStep( PaintEventArgs pe )
		{
			switch ( animationType )
			{
				case AnimationTypes.ListbarSlideDown:
				{
					// Without the image of the new state there is nothing to reveal, so this paint
					// call draws nothing.
					if ( animationImageAfter == null )
						return;

					int currentHeight = 0;
					// The last step uses the full height because integer division drops the
					// remainder: height 200 over 16 steps gives 12 per step, so step 15 reveals
					// 180 rows and step 16 would stop at 192 without this case.
					if ( this.animationStepCurrent == this.animationStepsTotal )
					{
						currentHeight = animationRect.Height;
					}
					else
					{
						int heightIncrement = this.animationRect.Height / (int) this.animationStepsTotal;
						currentHeight = animationStepCurrent * heightIncrement;
					}

					// The top currentHeight rows of the after image are copied in place, and the
					// top of the before image fills the rest, shifted down by currentHeight, so
					// the new content pushes the old content downward.
					Rectangle srcRect
						= new Rectangle( animationRect.Location,
						new System.Drawing.Size( animationRect.Width, currentHeight ) );

					Rectangle destRect = new Rectangle( animationRect.Location,
						new System.Drawing.Size( animationRect.Width, currentHeight ) );

					pe.Graphics.DrawImage( this.animationImageAfter, destRect, srcRect,
						GraphicsUnit.Pixel );

					srcRect =
						new Rectangle( animationRect.Location,
						new System.Drawing.Size( animationRect.Width, animationRect.Height - currentHeight ) );

					destRect = new Rectangle(
						new Point( animationRect.Left, animationRect.Top + currentHeight ),
						new System.Drawing.Size( animationRect.Width, animationRect.Height - currentHeight ) );

					pe.Graphics.DrawImage( this.animationImageBefore, destRect, srcRect,
						GraphicsUnit.Pixel );
					break;
				}

				case AnimationTypes.ListbarSlideUp:
				{

					if ( animationImageAfter == null )
						return;

					int currentHeight = 0;

					if ( this.animationStepCurrent == this.animationStepsTotal )
					{
						currentHeight = animationRect.Height;
					}
					else
					{
						// Starts from animationSlideUpOffset rows already showing and spreads the
						// rest over the steps: height 200, offset 40 and 8 steps give 20 rows per
						// step, so step 3 shows 40 + 60 = 100 rows.
						currentHeight += this.animationSlideUpOffset;
						int heightIncrement = ( this.animationRect.Height - this.animationSlideUpOffset ) / (int) this.animationStepsTotal;
						currentHeight += animationStepCurrent * heightIncrement;
					}

					// The top currentHeight rows of the after image are drawn against the bottom
					// edge of animationRect, so the revealed band grows upward.
					Rectangle srcRect = new Rectangle( animationRect.Location,
						new System.Drawing.Size( animationRect.Width, currentHeight ) );

					Rectangle destRect = new Rectangle(
						animationRect.Left, animationRect.Bottom - currentHeight,
						animationRect.Width, currentHeight );

					pe.Graphics.DrawImage( this.animationImageAfter, destRect, srcRect,
						GraphicsUnit.Pixel );
					break;

				}

				#region ExplorerBarCollapse Animation

				case AnimationTypes.ExplorerBarCollapse:
				{
					// When a contained control was moved during the previous frame, this paint
					// call only clears the flag and draws nothing.
					if ( animationIgnoreNextPaint )
					{
						animationIgnoreNextPaint = false;
						return;
					}

					if ( animationImage == null )
						return;

					// drawRect takes the bottom height rows of the captured item area and destRect
					// puts them at the top of animationRect, so only part of the content shows as
					// the group shrinks.
					int height = AnimatedExplorerBarStyleGroupHeight;

					Rectangle drawRect = new Rectangle(
						new Point( 0, animationRect.Height - height ),
						new System.Drawing.Size( this.animationRect.Width, height ) );

					Rectangle destRect = new Rectangle(
						this.animationRect.Location,
						new System.Drawing.Size( animationRect.Width, height ) );

					// delta is how far the group shrank since the last frame; every later group's
					// element moves up by that much, and its container control too: last height
					// 120 and new height 95 give delta 25, moving each later group up 25 pixels.
					int delta = animationLastGroupHeight - height;
					animationLastGroupHeight = height;

					for ( int i = this.animationGroup.Index + 1; i < this.Groups.Count; i++ )
					{
						if ( this.Groups[i].UIElement != null )
						{
							this.Groups[i].UIElement.Offset( 0, -delta, true );

							if ( this.Groups[i].IsControlContainer &&
								this.Groups[i].Container != null )
							{
								Point loc = this.Groups[i].Container.Location;
								animationIgnoreNextPaint = true;
								this.Groups[i].Container.Location = new Point( loc.X, loc.Y - delta );
							}
						}
					}

					// The frame is built off-screen: the whole control is drawn into a bitmap, the
					// fading item image is drawn over it, and the bitmap is copied to the screen
					// in one call; the bitmap and its Graphics are disposed at the end of each
					// frame.
					System.Drawing.Bitmap currentBmp = new System.Drawing.Bitmap( this.Size.Width, this.Size.Height );
					Graphics currentBmpGraphics = Graphics.FromImage( currentBmp );

					this.ControlUIElement.Draw( currentBmpGraphics, new Rectangle( new Point( 0, 0 ), this.Size ), false, this.AlphaBlendMode );

					// Opacity falls from 255 at step 1; with 10 total steps the integer division
					// gives 25 per step, so step 5 draws at 255 - 25 * 4 = 155.
					short opacity = (short)( 255 - ( 255 / this.animationStepsTotal * ( animationStepCurrent - 1 ) ) );

					Infragistics.Win.DrawUtility.DrawImage( currentBmpGraphics, this.animationImage, opacity, destRect, drawRect, destRect, null, false );

					pe.Graphics.DrawImage( currentBmp, new Rectangle( 0, 0, this.Size.Width, this.Size.Height ),
						new Rectangle( 0, 0, this.Size.Width, this.Size.Height ),
						GraphicsUnit.Pixel );

					currentBmpGraphics.Dispose();
					currentBmp.Dispose();

					break;

				}

				#endregion

				#region ExplorerBarExpand Animation
				// Mirrors the collapse frame, except that delta is positive as the group grows and
				// later groups move down.
				case AnimationTypes.ExplorerBarExpand:
				{
					if ( animationIgnoreNextPaint )
					{
						animationIgnoreNextPaint = false;
						return;
					}

					if ( animationImage == null )
						return;

					int height = AnimatedExplorerBarStyleGroupHeight;

					Rectangle drawRect = new Rectangle(
						new Point( 0, animationRect.Height - height ),
						new System.Drawing.Size( this.animationRect.Width, height ) );

					Rectangle destRect = new Rectangle(
						this.animationRect.Location,
						new System.Drawing.Size( animationRect.Width, height ) );


					// Example: last height 60 and new height 90 give delta 30, so each later group
					// and its container move 30 pixels down.
					int delta = height - animationLastGroupHeight;
					animationLastGroupHeight = height;

					for ( int i = this.animationGroup.Index + 1; i < this.Groups.Count; i++ )
					{
						if ( this.Groups[i].UIElement != null )
						{
							this.Groups[i].UIElement.Offset( 0, delta, true );

							if ( this.Groups[i].IsControlContainer &&
								this.Groups[i].Container != null )
							{
								Point loc = this.Groups[i].Container.Location;
								animationIgnoreNextPaint = true;
								this.Groups[i].Container.Location = new Point( loc.X, loc.Y + delta );
							}
						}
					}

					System.Drawing.Bitmap currentBmp = new System.Drawing.Bitmap( this.Size.Width, this.Size.Height );
					Graphics currentBmpGraphics = Graphics.FromImage( currentBmp );

					this.ControlUIElement.Draw( currentBmpGraphics, new Rectangle( new Point( 0, 0 ), this.Size ), false, this.AlphaBlendMode ); 

					// Opacity rises with the step: 10 total steps give 25 per step, so step 4
					// draws at 100 and the last step at 250, because the remainder is dropped.
					short opacity = (short)( 255 / this.animationStepsTotal * animationStepCurrent );

					Infragistics.Win.DrawUtility.DrawImage( currentBmpGraphics, this.animationImage, opacity, destRect, drawRect, destRect, null, false );

					pe.Graphics.DrawImage( currentBmp, new Rectangle( 0, 0, this.Size.Width, this.Size.Height ),
						new Rectangle( 0, 0, this.Size.Width, this.Size.Height ),
						GraphicsUnit.Pixel );

					currentBmpGraphics.Dispose();
					currentBmp.Dispose();


					break;

				}

				#endregion

				// With no animation running, a paint call draws nothing here.
				case AnimationTypes.None:
					return;
			}
		}

		/// <summary>
		/// Captures the group's ItemAreaOuterUIElement into animationImage at the element's own
		/// size. The translate moves the element's top-left to the bitmap's origin, so drawing at
		/// its control coordinates lands at 0,0. If the element is missing or has zero width or
		/// height, animationImage keeps its previous value.
		/// </summary>
		private void SetAnimationImage( UltraExplorerBarGroup group )
		{
			UIElement groupUIElement = UltraExplorerBarUtility.GetGroupUIElement( group );
			ItemAreaOuterUIElement outerUIElement = groupUIElement.GetDescendant( typeof( ItemAreaOuterUIElement ) ) as ItemAreaOuterUIElement;

			if ( outerUIElement != null )
			{
				if ( outerUIElement.Rect.Width > 0 )
				{
					if ( outerUIElement.Rect.Height > 0 )
					{
						Graphics g = null;

						this.animationImage = new System.Drawing.Bitmap( outerUIElement.Rect.Size.Width, outerUIElement.Rect.Size.Height );
						g = Graphics.FromImage( this.animationImage );

						g.TranslateTransform( -outerUIElement.Rect.Left, -outerUIElement.Rect.Top );
						g.RenderingOrigin = new Point( -outerUIElement.Rect.Left, -outerUIElement.Rect.Top );

						outerUIElement.Draw( g, new Rectangle( outerUIElement.Rect.Location, outerUIElement.Rect.Size ), false, this.AlphaBlendMode ); 
						g.Dispose();
					}
				}
			}
		}

		/// <summary>
		/// Sets the given visible status to any contained controls
		/// </summary>
		/// <param name="visible">A value indicating whether contained controls should be visible or not visible</param>
		private void SetVisibleStatusOfContainedControls( bool visible )
		{
			// Only UltraControlBase children change; child controls of any other type keep their
			// current visibility.
			foreach ( System.Windows.Forms.Control containedControl in this.Controls )
			{
				if ( containedControl is UltraControlBase )
					containedControl.Visible = visible;
			}
		}

		#endregion

		/// <summary>
		/// More headers can be shown while any group is visible and NavigationMaxGroupHeaders is
		/// not -1; OnQuickCustomizeShowMoreButtons stores -1 once every visible group has a header.
		/// </summary>
		internal bool CanShowMoreNavigationButtons
		{
			get
			{
				if ( this.VisibleGroups.Count == 0 || this.NavigationMaxGroupHeaders == -1 )
					return false;

				return true;
			}
		}

		/// <summary>
		/// Fewer headers can be shown only while at least one navigation group header is showing.
		/// </summary>
		internal bool CanShowFewerNavigationButtons
		{
			get
			{
				if ( this.VisibleGroups.Count == 0 || this.Metrics.NavigationPane.NavigationGroupHeaderCount <= 0 )
					return false;

				return true;
			}
		}

		#region GroupHeaderContextMenu

		/// <summary>
		/// Built on first access, filled with the standard group items and cached, so later calls
		/// return the same menu; GroupItemAreaContextMenu does the same with its own field.
		/// </summary>
		internal Infragistics.Win.IGControls.IGContextMenu GroupHeaderContextMenu
		{
			get
			{
				if ( this.groupHeaderContextMenu == null )
				{
					this.groupHeaderContextMenu = new Infragistics.Win.IGControls.IGContextMenu();
					this.PopulateGroupMenuWithStandardItems( this.groupHeaderContextMenu );
				}

				return this.groupHeaderContextMenu;
			}
		}

		#endregion

		#region GroupItemAreaContextMenu

		internal Infragistics.Win.IGControls.IGContextMenu GroupItemAreaContextMenu
		{
			get
			{
				if ( this.groupItemAreaContextMenu == null )
				{
					this.groupItemAreaContextMenu = new Infragistics.Win.IGControls.IGContextMenu();
					this.PopulateGroupMenuWithStandardItems( this.groupItemAreaContextMenu );
				}

				return this.groupItemAreaContextMenu;
			}
		}

		/// <summary>
		/// Handles the Click event of the ContextMenu_AddGroup menu item.
		/// </summary>
		/// <param name="sender">The object that sent the event.</param>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected void OnContextMenuAddGroup( object sender, System.EventArgs e )
		{
			// A new group with default settings is scrolled into view after it is added.
			UltraExplorerBarGroup g = this.Groups.Add();

			if ( g != null )
				g.EnsureGroupInView();
		}

		/// <summary>
		/// Handles the Click event of the ContextMenu_RemoveGroup menu item.
		/// </summary>
		/// <param name="sender">The object that sent the event.</param>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected void OnContextMenuRemoveGroup( object sender, System.EventArgs e )
		{
			// The stored group must still be in Groups, since it could have been removed after the
			// menu opened; the confirmation box defaults to No (Button2), so pressing Enter keeps
			// the group.
			if ( this.LastContextMenuGroup != null && this.Groups.IndexOf( this.LastContextMenuGroup ) > -1 )
			{
				DialogResult result = MessageBox.Show( this, SR.GetString( "ConfirmGroupRemove", this.LastContextMenuGroup.Text ),
					SR.GetString( "ConfirmGroupRemoveTitle" ), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2 );

				if ( result == DialogResult.Yes )
				{
					this.Groups.Remove( this.LastContextMenuGroup );
					// After removal, visible groups and child elements are marked dirty (the
					// latter only when UIElement exists), so the layout is rebuilt without the
					// group.
					this.VisibleGroupsManager.VisibleGroupsDirty = true;

					if ( this.UIElement != null )
						this.UIElement.DirtyChildElements( true );
				}
			}
		}

		/// <summary>
		/// Handles the Click event of the ContextMenu_RenameGroup menu item.
		/// </summary>
		/// <param name="sender">The object that sent the event.</param>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected void OnContextMenuRenameGroup( object sender, System.EventArgs e )
		{
			// Rename also requires the group to still belong to an explorer bar.
			if ( this.LastContextMenuGroup != null && this.LastContextMenuGroup.ExplorerBar != null &&
				this.Groups.IndexOf( this.LastContextMenuGroup ) > -1 )
				this.LastContextMenuGroup.Rename();
		}

		/// <summary>
		/// Handles the Click event of the ContextMenu_AddItem menu item.
		/// </summary>
		/// <param name="sender">The object that sent the event.</param>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected void OnContextMenuAddItem( object sender, System.EventArgs e )
		{
			if ( this.LastContextMenuGroup != null && this.Groups.IndexOf( this.LastContextMenuGroup ) > -1 )
			{
				// The new item is scrolled into view once added.
				UltraExplorerBarItem it = this.LastContextMenuGroup.Items.Add();

				if ( it != null )
					it.EnsureItemInView( true );
			}
		}

		/// <summary>
		/// Handles the Click event of the ContextMenu_SmallImages menu item.
		/// </summary>
		/// <param name="sender">The object that sent the event.</param>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected void OnContextMenuSmallImages( object sender, System.EventArgs e )
		{
			if ( this.LastContextMenuGroup != null && this.Groups.IndexOf( this.LastContextMenuGroup ) > -1 )
			{
				System.Windows.Forms.MenuItem menuItem = sender as System.Windows.Forms.MenuItem;

				// A checked entry is the style already in use, so clicking it leaves
				// Settings.Style untouched; the other style handlers below follow the same rule
				// with their own GroupStyle.
				if ( menuItem != null && !menuItem.Checked )
					this.LastContextMenuGroup.Settings.Style = GroupStyle.SmallImages;
			}
		}

		/// <summary>
		/// Handles the Click event of the ContextMenu_SmallImagesWithText menu item.
		/// </summary>
		/// <param name="sender">The object that sent the event.</param>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected void OnContextMenuSmallImagesWithText( object sender, System.EventArgs e )
		{
			if ( this.LastContextMenuGroup != null && this.Groups.IndexOf( this.LastContextMenuGroup ) > -1 )
			{
				System.Windows.Forms.MenuItem menuItem = sender as System.Windows.Forms.MenuItem;

				if ( menuItem != null && !menuItem.Checked )
					this.LastContextMenuGroup.Settings.Style = GroupStyle.SmallImagesWithText;
			}
		}

		/// <summary>
		/// Handles the Click event of the ContextMenu_LargeImages menu item.
		/// </summary>
		/// <param name="sender">The object that sent the event.</param>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected void OnContextMenuLargeImages( object sender, System.EventArgs e )
		{
			if ( this.LastContextMenuGroup != null && this.Groups.IndexOf( this.LastContextMenuGroup ) > -1 )
			{
				System.Windows.Forms.MenuItem menuItem = sender as System.Windows.Forms.MenuItem;

				if ( menuItem != null && !menuItem.Checked )
					this.LastContextMenuGroup.Settings.Style = GroupStyle.LargeImages;
			}
		}

		/// <summary>
		/// Handles the Click event of the ContextMenu_LargeImagesWithText menu item.
		/// </summary>
		/// <param name="sender">The object that sent the event.</param>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected void OnContextMenuLargeImagesWithText( object sender, System.EventArgs e )
		{
			if ( this.LastContextMenuGroup != null && this.Groups.IndexOf( this.LastContextMenuGroup ) > -1 )
			{
				System.Windows.Forms.MenuItem menuItem = sender as System.Windows.Forms.MenuItem;

				if ( menuItem != null && !menuItem.Checked )
					this.LastContextMenuGroup.Settings.Style = GroupStyle.LargeImagesWithText;
			}
		}

		/// <summary>
		/// Handles the Click event of the ContextMenu_LargeImagesWithTextBelow menu item.
		/// </summary>
		/// <param name="sender">The object that sent the event.</param>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected void OnContextMenuLargeImagesWithTextBelow( object sender, System.EventArgs e )
		{
			if ( this.LastContextMenuGroup != null && this.Groups.IndexOf( this.LastContextMenuGroup ) > -1 )
			{
				System.Windows.Forms.MenuItem menuItem = sender as System.Windows.Forms.MenuItem;

				if ( menuItem != null && !menuItem.Checked )
					this.LastContextMenuGroup.Settings.Style = GroupStyle.LargeImagesWithTextBelow;
			}
		}
		#endregion

		#region ItemContextMenu

		internal Infragistics.Win.IGControls.IGContextMenu ItemContextMenu
		{
			get
			{
				// Built once with Remove and Rename entries; each MergeOrder is derived from its
				// ContextMenuItemType through UltraExplorerBarUtility.
				if ( this.itemContextMenu == null )
				{
					this.itemContextMenu = new Infragistics.Win.IGControls.IGContextMenu();
					System.Windows.Forms.MenuItem newItem = null;

					newItem = new IGMenuItem( SR.GetString( "ContextMenu_RemoveItem" ), new System.EventHandler( this.OnContextMenuRemoveItem ));
					newItem.MergeOrder = UltraExplorerBarUtility.ContextMenuItemTypeToMergeOrder( ContextMenuItemType.RemoveItem );
					this.itemContextMenu.MenuItems.Add( newItem );

					newItem = new IGMenuItem( SR.GetString( "ContextMenu_RenameItem" ), new System.EventHandler( this.OnContextMenuRenameItem ));
					newItem.MergeOrder = UltraExplorerBarUtility.ContextMenuItemTypeToMergeOrder( ContextMenuItemType.RenameItem );
					this.itemContextMenu.MenuItems.Add( newItem );
				}

				return this.itemContextMenu;
			}
		}

		/// <summary>
		/// Handles the Click event of the ContextMenu_RemoveItem menu item.
		/// </summary>
		/// <param name="sender">The object that sent the event.</param>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected void OnContextMenuRemoveItem( object sender, System.EventArgs e )
		{
			// A non-null ExplorerBar means the item is still attached; removal goes through the
			// item's own group and only after a confirmation that defaults to No.
			if ( this.LastContextMenuItem != null && this.LastContextMenuItem.ExplorerBar != null )
			{
				DialogResult result = MessageBox.Show( this, SR.GetString( "ConfirmItemRemove", this.LastContextMenuItem.Text ),
					SR.GetString( "ConfirmItemRemoveTitle" ), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2 );

				if ( result == DialogResult.Yes )
				{
					this.LastContextMenuItem.Group.Items.Remove( this.LastContextMenuItem );
				}
			}
		}

		/// <summary>
		/// Handles the Click event of the ContextMenu_RenameItem menu item.
		/// </summary>
		/// <param name="sender">The object that sent the event.</param>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected void OnContextMenuRenameItem( object sender, System.EventArgs e )
		{
			if ( this.LastContextMenuItem != null && this.LastContextMenuItem.ExplorerBar != null )
				this.LastContextMenuItem.Rename();
		}

		#endregion

		#region Internal ContextMenu Properties

		/// <summary>
		/// The group whose menu was opened; the group menu handlers act on it and do nothing while
		/// it is null.
		/// </summary>
		internal UltraExplorerBarGroup LastContextMenuGroup
		{
			get
			{
				return this.lastContextMenuGroup;
			}
			set
			{
				this.lastContextMenuGroup = value;
			}
		}

		/// <summary>
		/// The item whose menu was opened; the item menu handlers do nothing while it is null or
		/// detached from an explorer bar.
		/// </summary>
		internal UltraExplorerBarItem LastContextMenuItem
		{
			get
			{
				return this.lastContextMenuItem;
			}
			set
			{
				this.lastContextMenuItem = value;
			}
		}

		#endregion

		#region NavigationContextMenu

		/// <summary>
		/// Built once with Open In New Window and Navigation Pane Options entries, each tagged with
		/// its ContextMenuItemType as MergeOrder.
		/// </summary>
		internal Infragistics.Win.IGControls.IGContextMenu NavigationContextMenu
		{
			get
			{
				if ( this.navigationContextMenu == null )
				{
					this.navigationContextMenu = new Infragistics.Win.IGControls.IGContextMenu();
					System.Windows.Forms.MenuItem newItem = null;

					newItem = new IGMenuItem( SR.GetString( "NavigationContextMenu_OpenInNewWindow" ), new System.EventHandler( this.OnNavigationContextMenuOpenInNewWindow ));
					newItem.MergeOrder = UltraExplorerBarUtility.ContextMenuItemTypeToMergeOrder( ContextMenuItemType.OpenInNewWindow );
					this.navigationContextMenu.MenuItems.Add( newItem );

					newItem = new IGMenuItem( SR.GetString( "NavigationContextMenu_NavigationPaneOptions" ), new System.EventHandler( this.OnNavigationContextMenuNavigationPaneOptions ) );
					newItem.MergeOrder = UltraExplorerBarUtility.ContextMenuItemTypeToMergeOrder( ContextMenuItemType.NavigationPaneOptions );
					this.navigationContextMenu.MenuItems.Add( newItem );
				}

				return this.navigationContextMenu;
			}
		}

		#endregion

		#region NavigationOverflowAreaQuickCustomizeMenu

		/// <summary>
		/// Unlike the other menus, this one is cleared and refilled on every access, so its entries
		/// match the groups at that moment. Its Style follows ViewStyleResolved, with XPExplorerBar
		/// mapped to the Office2003 style; any other view style leaves Style as it was.
		/// </summary>
		internal Infragistics.Win.IGControls.IGContextMenu NavigationOverflowAreaQuickCustomizeMenu
		{
			get
			{
				if ( this.navigationOverflowAreaQuickCustomizeMenu == null )
				{
					this.navigationOverflowAreaQuickCustomizeMenu = new Infragistics.Win.IGControls.IGContextMenu();
				}
				this.navigationOverflowAreaQuickCustomizeMenu.MenuItems.Clear();

				this.PopulateQuickCustomizeMenu( this.navigationOverflowAreaQuickCustomizeMenu );

				switch ( this.ViewStyleResolved )
				{
					case UltraExplorerBarViewStyle.Office2000:
						this.navigationOverflowAreaQuickCustomizeMenu.Style = MenuStyle.Office2000;
						break;
					case UltraExplorerBarViewStyle.Office2003:
						this.navigationOverflowAreaQuickCustomizeMenu.Style = MenuStyle.Office2003;
						break;
					case UltraExplorerBarViewStyle.XP:
						this.navigationOverflowAreaQuickCustomizeMenu.Style = MenuStyle.OfficeXP;
						break;
					case UltraExplorerBarViewStyle.XPExplorerBar:
						this.navigationOverflowAreaQuickCustomizeMenu.Style = MenuStyle.Office2003;
						break;
					default:
						break;
				}

				return this.navigationOverflowAreaQuickCustomizeMenu;
			}
		}
		#endregion

		#region OtherContextMenu

		/// <summary>
		/// Built once with a single Add Group entry.
		/// </summary>
		internal Infragistics.Win.IGControls.IGContextMenu OtherContextMenu
		{
			get
			{
				if ( this.otherContextMenu == null )
				{
					this.otherContextMenu = new Infragistics.Win.IGControls.IGContextMenu();
					System.Windows.Forms.MenuItem newItem = null;

					newItem = new IGMenuItem( SR.GetString( "ContextMenu_AddGroup" ), new System.EventHandler( this.OnContextMenuAddGroup ));
					newItem.MergeOrder = UltraExplorerBarUtility.ContextMenuItemTypeToMergeOrder( ContextMenuItemType.AddGroup );
					this.otherContextMenu.MenuItems.Add( newItem );
				}

				return this.otherContextMenu;
			}
		}

		#endregion

		#region Quick Customize Menu

		/// <summary>
		/// Handles the Click event of the QuickCustomizeMenu show/hide group menu items.
		/// </summary>
		/// <param name="sender">The object that sent the event.</param>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected void OnQuickCustomizeGroupClicked( object sender, System.EventArgs e )
		{
			// Group entries in the quick customize menu carry GROUP_MENUITEM_ID_BASE plus the
			// group's index in MergeOrder, so base + 2 toggles Groups[2]; senders that are not
			// IGMenuItem are ignored.
			Infragistics.Win.IGControls.IGMenuItem menuItem = sender as Infragistics.Win.IGControls.IGMenuItem;

			if ( menuItem == null )
				return;

			if ( menuItem.MergeOrder < GROUP_MENUITEM_ID_BASE || menuItem.MergeOrder > menuItem.MergeOrder + this.Groups.Count )
				return;

			this.ToggleGroupVisibility( this.Groups[ menuItem.MergeOrder - GROUP_MENUITEM_ID_BASE ] );
		}

		/// <summary>
		/// Handles the Click event of the QuickCustomizeMenu navigation pane options menu item.
		/// </summary>
		/// <param name="sender">The object that sent the event.</param>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected void OnQuickCustomizeNavigationPaneOptions( object sender, System.EventArgs e )
		{
			this.DisplayNavigationPaneOptionsDialog();
		}

		/// <summary>
		/// Handles the Click event of the QuickCustomizeMenu show fewer buttons menu item.
		/// </summary>
		/// <param name="sender">The object that sent the event.</param>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected void OnQuickCustomizeShowFewerButtons( object sender, System.EventArgs e )
		{
			// Works only in Outlook navigation pane style and caps the headers at one fewer than
			// are shown now: 4 shown sets NavigationMaxGroupHeaders to 3.
			if ( !this.IsOutlookNavigationPaneStyle )
				return;

			if ( this.CanShowFewerNavigationButtons )
				this.NavigationMaxGroupHeaders = this.Metrics.NavigationPane.NavigationGroupHeaderCount - 1;
		}

		/// <summary>
		/// Handles the Click event of the QuickCustomizeMenu show more buttons menu item.
		/// </summary>
		/// <param name="sender">The object that sent the event.</param>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected void OnQuickCustomizeShowMoreButtons( object sender, System.EventArgs e )
		{
			if ( !this.IsOutlookNavigationPaneStyle )
				return;

			if ( this.CanShowMoreNavigationButtons )
			{
				// Asks for one more header than are shown now; when that equals the visible group
				// count, -1 is stored instead, which turns CanShowMoreNavigationButtons off. With
				// 5 visible groups, 4 shown gives -1 and 3 shown gives 4.
				int newGroups = this.Metrics.NavigationPane.NavigationGroupHeaderCount + 1;

				if ( newGroups == this.VisibleGroups.Count )
				{
					this.NavigationMaxGroupHeaders = -1;
				}
				else
				{
					this.NavigationMaxGroupHeaders = newGroups;
				}

			}
		}
		#endregion

		#region Navigation Context Menu

		/// <summary>
		/// Handles the Click event of the NavigationContextMenu navigation pane options menu item.
		/// </summary>
		/// <param name="sender">The object that sent the event.</param>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected void OnNavigationContextMenuNavigationPaneOptions( object sender, System.EventArgs e )
		{
			this.DisplayNavigationPaneOptionsDialog();
		}

		/// <summary>
		/// Handles the Click event of the NavigationContextMenu open in new window menu item.
		/// </summary>
		/// <param name="sender">The object that sent the event.</param>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected void OnNavigationContextMenuOpenInNewWindow( object sender, System.EventArgs e )
		{
			// Uses lastNavigationContextMenuGroup, a field separate from LastContextMenuGroup, and
			// leaves the opening to handlers of the OpenInNewWindow event.
			OpenInNewWindowEventArgs args = new OpenInNewWindowEventArgs( this.lastNavigationContextMenuGroup );

			this.FireEvent( UltraExplorerBarEventIds.OpenInNewWindow, args );
		}
		#endregion
	}
}
