using System;
using System.Diagnostics;
using Infragistics.Shared;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Interop;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using Infragistics.Win.UltraWinScrollBar;
using System.CodeDom.Compiler;
using System.CodeDom;
using Infragistics.Shared.Serialization;
using Infragistics.Win.Design;
using Infragistics.Win;
using Win = Infragistics.Win;

namespace Infragistics.Win.UltraWinExplorerBar
{
	#region UltraExplorerBar

	public partial class UltraExplorerBar : UltraControlBase, IUltraLicensedComponent, IImageListProvider, ISupportInitialize, ICodeDomSerializableEX, ICodeDomSerializable, ISelectionManager
	{
		#region ProcessMnemonic

        /// <summary>
        /// Processes a mnemonic character.
        /// </summary>
        /// <param name="charCode">The character to process.</param>
        /// <returns>true if the character was processed as a mnemonic by the control; otherwise, false.</returns>
        protected override bool ProcessMnemonic( char charCode )
        {
            // in design mode, don't do anything but see if the default processing wants to do something
            if ( this.DesignMode )
                return base.ProcessMnemonic( charCode );

            // With no UI element there is nothing laid out to activate, so default processing
            // decides.
            if ( this.UIElement == null )
                return base.ProcessMnemonic( charCode );

            // With no active group or item the scan starts at the first entry.
            int iStart = 0;

            if ( this.ActiveGroup != null )
                iStart = this.ActiveGroup.ActivateableIndex + 1;
            else if ( this.ActiveItem != null )
                iStart = this.ActiveItem.ActivateableIndex + 1;

            int iLoop = 0;

            // Scans every activateable group and item at most once, starting just past the active
            // one and wrapping to index 0, so repeated presses of the same mnemonic cycle through
            // matching entries. iLoop counts entries visited across both passes; with 5 entries
            // and the active at index 3, the order is 4, 0, 1, 2, 3.
            while ( iLoop < this.ActivateableGroupsAndItems.Count )
            {
                for ( int i = iStart; i < this.ActivateableGroupsAndItems.Count; i++ )
                {
                    // Stops the first pass as well once every entry has been visited, so the
                    // wrapped pass never looks at an entry twice.
                    if ( iLoop >= this.ActivateableGroupsAndItems.Count )
                        break;

                    iLoop++;

                    object obj = this.ActivateableGroupsAndItems[i];

                    UltraExplorerBarGroup group = obj as UltraExplorerBarGroup;

                    if ( group != null )
                    {
                        if ( Control.IsMnemonic( charCode, group.Text ) )
                        {
                            // Focus is taken before activation only when the control accepts
                            // focus; a SecurityException from Focus is swallowed so the mnemonic
                            // still activates the group.
                            if ( !this.Focused && this.AcceptsFocusResolved )
                                try
                                {
                                    // Calling focus w/o a UIPermission object can throw a security exception, 
                                    // so we need to assert with UIPermission.
                                    if (DisposableObject.HasSamePublicKey(this.GetType()))
                                    {
                                        // The assert is made only when this type's assembly shares
                                        // the public key checked by HasSamePublicKey; otherwise
                                        // Focus runs under the caller's own permissions.
                                        System.Security.Permissions.UIPermission uiPerm = new System.Security.Permissions.UIPermission(
                                            System.Security.Permissions.UIPermissionWindow.AllWindows);
                                        uiPerm.Assert();
                                        this.Focus();
                                    }
                                    else    // If no public key, then demand and pass up the stack.
                                    {
                                        this.Focus(); 
                                    }
                                }
                                catch (System.Security.SecurityException)
                                {
                                }
                            if ( group != this.ActiveGroup )
                            {
                                this.ActiveGroup = group;

                                // An ActiveGroupChanging handler may cancel the change; the group
                                // is then skipped and the search continues with the next match.
                                if ( this.ActiveGroup != group )
                                    continue;
                            }

                            // In explorer bar style the mnemonic toggles the group open or closed;
                            // in other styles it selects the group.
                            if ( this.IsExplorerBarStyle )
                                group.Expanded = !group.Expanded;
                            else
                                group.Selected = true;

                            return true;
                        }
                    }
                    else
                    {
                        UltraExplorerBarItem item = obj as UltraExplorerBarItem;

                        if ( item != null && Control.IsMnemonic( charCode, item.Text ) )
                        {
                            if ( item != this.ActiveItem )
                            {
                                this.ActiveItem = item;

                                // An ActiveItemChanging handler may cancel the change; the item is
                                // then skipped and the search continues.
                                if ( this.ActiveItem != item )
                                    continue;
                            }

                            // A matching item ends the scan and is reported as handled. Only Button
                            // and StateButton styles get an action here.
                            switch ( item.SettingsResolved.Style )
                            {
                                case ItemStyle.Button:
                                    {
                                        this.FireEvent( UltraExplorerBarEventIds.ItemClick, new ItemEventArgs( item ) );
                                        break;
                                    }

                                case ItemStyle.StateButton:
                                    {
                                        // A state button is only ever checked by a mnemonic, never
                                        // unchecked.
                                        if ( !item.Checked )
                                            item.Checked = true;
                                        break;
                                    }
                            }

                            return true;
                        }
                    }
                }

                // The second pass starts over from the first entry to wrap around.
                iStart = 0;
            }

            return base.ProcessMnemonic( charCode );
        }

		#endregion // ProcessMnemonic

		#region OnPropertyChanged

		/// <summary>
		/// Called when [property changed].
		/// </summary>
		/// <param name="e">The <see cref="PropertyChangedEventArgs"/> instance containing the event data.</param>
		protected override void OnPropertyChanged(PropertyChangedEventArgs e)
		{
			base.OnPropertyChanged( e );

			PropertyIds propId = (PropertyIds)e.ChangeInfo.PropId;

			switch ( propId ) 
			{
				case PropertyIds.Appearance:
					if ( this.UIElement != null )
						this.UIElement.DirtyChildElements( true );
					break;	
				case PropertyIds.ActiveGroup:
				case PropertyIds.SelectedGroup:
                case PropertyIds.ActiveItem:
				case PropertyIds.Groups:
                case PropertyIds.Items:
				case PropertyIds.Style:
                {
                    // A style change invalidates the scroll position stored for every group's
                    // items.
                    if ( (PropertyIds)e.ChangeInfo.PropId == PropertyIds.Style )
                        this.ResetAllGroupItemScrollPositions();

					if ( propId == PropertyIds.ActiveGroup )
					{
                        // When groups are rendered with large header images the visible group
                        // layout is not rebuilt on an active group change.
                        bool isRenderedWithLargeImages = 
                            this.IsExplorerBarStyle
                            && this.IsViewStyleExplorerBar
                            && this.UseLargeGroupHeaderImagesResolved;

						if ( !isRenderedWithLargeImages && this.UIElement != null )
						{
							// Both flags are set before VerifyVisibleGroups so it recalculates the
							// visible groups and their positions rather than keeping the cached
							// ones.
							this.VisibleGroupsManager.GroupPositionsDirty = true;
							this.VisibleGroupsManager.VisibleGroupsDirty = true;
							this.VisibleGroupsManager.VerifyVisibleGroups();
							this.UIElement.DirtyChildElements( true );
						}
					}

                    // Any exception from updating the verb status is swallowed so a property
                    // change notification is never interrupted by it.
                    try
                    {
                        this.ContextMenuManager.SetVerbsEnabledStatus();
                    }
                    catch (Exception ex)
                    {
                        GC.KeepAlive(ex);
                    }
					break;
                }
                case PropertyIds.NavigationOverflowButtonAreaAppearance:
                    {
                        // The overflow button area element exists only in the Outlook navigation
                        // pane style.
                        if (this.IsOutlookNavigationPaneStyle)
                            this.NavigationAreaUIElement.DirtyChildElements(true);
                        break;
                    }
                case PropertyIds.NavigationSplitterAppearance:
                    {
                        if (this.IsOutlookNavigationPaneStyle)
                            this.UIElement.DirtyChildElements(true);
                        break;
                    }

                case PropertyIds.ScrollBarLook:
                    {
                        this.UIElement.DirtyChildElements(true);
                        break;
                    }
			}

            // The same PropId is checked again as a base control property id, so control-level
            // changes such as Font are handled here as well.
            switch ((UltraControlPropIds)e.ChangeInfo.PropId)
            {
                case UltraControlPropIds.Font:
					// A font change affects the size of every hosted container control.
					this.AllContainerControlsNeedRefresh = true;

					if ( this.UIElement != null )
						this.UIElement.DirtyChildElements( true );
                    break;                    
            }
        }

		#endregion // OnPropertyChanged

		#region OnSubObjectPropChanged

		/// <summary>
		/// Handles the changes to a sub object property
		/// </summary>
		/// <param name="propChangeInfo">The <see cref="PropChangeInfo"/> instance containing the event data.</param>
		protected void OnSubObjectPropChanged( PropChangeInfo propChangeInfo )
		{
			// only process this if the control has been created
			// because this call might occur as the control is
			// being constructed (e.g. from the reset call) and
			// some code may not be able to execute beucase it
			// presumes the control has been constructed.
			//
			if ( !this.Created )
				return;

			// see which sub obj fired the notification
			//
			if ( this.HasAppearance && propChangeInfo.Source == this.appearanceHolder.RootAppearance )
			{
				// The first branch catches every change to the root appearance, so the later
				// branch testing the same source is never reached.
				this.NotifyPropChange( PropertyIds.Appearance, propChangeInfo );

                // Changes to the font should cause the item positions to be dirtied
                if ( propChangeInfo.FindPropId( AppearancePropIds.FontData ) != null
                    || propChangeInfo.FindPropId( AppearancePropIds.FontData_BoldAsInt ) != null )
                    this.VisibleGroupsManager.GroupPositionsDirty = true;

				this.AllContainerControlsNeedRefresh = true;

                this.ControlUIElement.DirtyChildElements();
			}
			else if ( propChangeInfo.Source == this.groupSettings )
			{
				this.NotifyPropChange( PropertyIds.GroupSettings, propChangeInfo );
				
				// If the group style changed, we should clear the cached information because the item style or the group style may have changed,
				// affecting the item sort
				if ( propChangeInfo.FindPropId( PropertyIds.Style ) != null )
                {
					// A style change can alter item metrics and sort order, so cached metrics are
					// cleared.
					this.Metrics.Item.ResetCachedMetrics();
                    this.ResetAllGroupItemScrollPositions();
                }

				// Group positions are now dirty
				this.VisibleGroupsManager.GroupPositionsDirty = true;

				// If the HeaderVisible property changed, the activateable groups may have changed
				if ( propChangeInfo.FindPropId( PropertyIds.HeaderVisible ) != null )
				{
					this.VisibleGroupsManager.ActivateableGroupsDirty = true;
				}

				// If the sort comparer changed, we must sort the items again
				if ( propChangeInfo.FindPropId( PropertyIds.ItemSort ) != null || propChangeInfo.FindPropId( PropertyIds.ItemSortComparer ) != null )
				{
					// Both version counters are bumped so the visible items are re-sorted with the
					// new sort setting or comparer.
					VisibleItemsVersion++;
					this.itemSortVersion++;
				}

				// Any group settings change bumps the item height and position versions, whatever
				// property changed.
				this.BumpItemHeightVersion();
				this.BumpItemPositionsVersion();
				this.AllContainerControlsNeedRefresh = true;

                this.ControlUIElement.DirtyChildElements();
			}
			else if ( propChangeInfo.Source == this.itemSettings )
			{
				this.NotifyPropChange( PropertyIds.ItemSettings, propChangeInfo );

				// Font changes to the item settings should cause the positions to change.
				//
                bool itemLayoutChanged =
                    propChangeInfo.FindPropId( AppearancePropIds.FontData ) != null
                    || propChangeInfo.FindPropId( AppearancePropIds.FontData_BoldAsInt ) != null
                    || propChangeInfo.FindPropId( PropertyIds.Style ) != null
                    || propChangeInfo.FindPropId( PropertyIds.Indent ) != null
                    || propChangeInfo.FindPropId( PropertyIds.Height ) != null
                    || propChangeInfo.FindPropId( PropertyIds.MaxLines ) != null;

                // Only changes that affect item size or placement force a relayout of groups and
                // items; other item setting changes just repaint.
                if (itemLayoutChanged)
                {
                    this.VisibleGroupsManager.GroupPositionsDirty = true;
                    this.BumpItemHeightVersion();
                    this.BumpItemPositionsVersion();
                }

                this.ControlUIElement.DirtyChildElements();
			}
			else if ( this.HasAppearance && propChangeInfo.Source == this.appearanceHolder.RootAppearance )
			{
				this.NotifyPropChange( PropertyIds.Appearance, propChangeInfo );
			}
			else if ( propChangeInfo.Source == this.appearances )
			{
				this.NotifyPropChange( PropertyIds.Appearances, propChangeInfo );
			}
			else if ( propChangeInfo.Source == this.groups )
			{
				this.NotifyPropChange( PropertyIds.Groups, propChangeInfo );
				
				// The style of the groups should affect the item positions because this can affect the item sort order
				this.VisibleGroupsManager.VisibleGroupsDirty = true;
				this.VisibleGroupsManager.ActivateableGroupsDirty = true;

                bool groupLayoutChanged =
                    propChangeInfo.FindPropId( PropertyIds.Style ) != null
                    || propChangeInfo.FindPropId( PropertyIds.ItemAreaOuterMargins ) != null
                    || propChangeInfo.FindPropId( PropertyIds.ItemAreaInnerMargins ) != null
                    || propChangeInfo.FindPropId( PropertyIds.BorderStyleItemArea ) != null
                    || propChangeInfo.FindPropId( PropertyIds.MaxLines ) != null
                    || propChangeInfo.FindPropId( PropertyIds.ContainerHeight ) != null;

                if ( groupLayoutChanged )
                {
                    this.VisibleGroupsManager.GroupPositionsDirty = true;
                    this.BumpItemHeightVersion();
                    this.BumpItemPositionsVersion();
                }

                this.ControlUIElement.DirtyChildElements();
			}
			else if ( propChangeInfo.Source == this.margins )
			{
				this.NotifyPropChange( PropertyIds.Margins, propChangeInfo );
				// The resolved margins are recalculated on next use.
				this.marginsResolvedDirty = true;

				// Group positions are now dirty
				this.VisibleGroupsManager.GroupPositionsDirty = true;

                this.ControlUIElement.DirtyChildElements();
			}
			else if ( this.scrollBarLook == propChangeInfo.Source )
			{
				this.NotifyPropChange( PropertyIds.ScrollBarLook, propChangeInfo );
			}
            else if ( this.HasNavigationOverflowButtonAreaAppearance && 
                propChangeInfo.Source == this.navigationOverflowButtonAreaAppearanceHolder.RootAppearance )
            {
                this.NotifyPropChange( PropertyIds.NavigationOverflowButtonAreaAppearance, propChangeInfo);
            }
            else if ( this.HasNavigationSplitterAppearance &&
                propChangeInfo.Source == this.navigationSplitterAppearanceHolder.RootAppearance )
            {
                this.NotifyPropChange( PropertyIds.NavigationSplitterAppearance, propChangeInfo);
            }
		}

		/// <summary>
		/// Called when [sub object prop changed].
		/// </summary>
		protected SubObjectPropChangeEventHandler SubObjectPropChangeHandler
		{
			get
			{
				// The handler is created once and cached, so the same delegate instance is used
				// for every += and -=; a new delegate each time would still unsubscribe by
				// equality, but one instance avoids needless allocations.
				if ( this.subObjectPropChangeHandler == null )
				{
					// create a handler for sub obj prop changed notifications
					//
					this.subObjectPropChangeHandler = new SubObjectPropChangeEventHandler(this.OnSubObjectPropChanged);
				}

				return this.subObjectPropChangeHandler;
			}
		}

		#endregion // OnSubObjectPropChanged

		#region UltraExplorerBar public properties

		#region AcceptsFocus

		/// <summary>
		/// Indicates wheter the control can receive focus. 
		/// </summary>
		[ LocalizedDescription("LD_UltraExplorerBar_P_AcceptsFocus")]
		[ LocalizedCategory("LC_Appearance")]
		public DefaultableBoolean AcceptsFocus
		{
			get 
			{ 
				return this.acceptsFocus; 
			}

			set
			{
				if ( value != this.acceptsFocus )
				{
					this.acceptsFocus = value;

                    // The focus setting is applied to the control's Selectable style right away.
                    this.VerifySelectableControlStyleSetting( );

					this.ControlUIElement.DirtyChildElements( );
					
					this.NotifyPropChange( PropertyIds.AcceptsFocus );
				}						
			}
		}

		/// <summary>
		/// Used by the ui designers to determine if AcceptsFocus property should be persisted.
		/// </summary>
		protected bool ShouldSerializeAcceptsFocus()
		{	
			return DefaultableBoolean.Default != this.acceptsFocus;
		}

		/// <summary>
		/// Resets AcceptsFocus property to its default value.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetAcceptsFocus()
		{
			this.AcceptsFocus = DefaultableBoolean.Default;
		}

		/// <summary>
		/// Returns resolved AcceptsFocus setting.
		/// </summary>
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		[ Browsable( false ) ]
		public bool AcceptsFocusResolved
		{
			get
			{
				switch ( this.AcceptsFocus )
				{
					// By default only the explorer bar style accepts focus.
					case DefaultableBoolean.Default: return this.IsExplorerBarStyle;
						
					case DefaultableBoolean.True: return true;				
					case DefaultableBoolean.False: return false;
					
						default: Debug.Assert( false ); return false;
				}
			}
		}

		#endregion // AcceptsFocus

		#region ActiveGroup

		/// <summary>
		/// Returns or sets the group that is the active group. Active group gets focused when the control is focused.
		/// </summary>
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		[ Browsable( false ) ]
		public UltraExplorerBarGroup ActiveGroup
		{
			get 
			{ 
				return this.activeGroup; 
			}
			set
			{
				if ( value != this.activeGroup )
				{
					// The group must belong to this control and be activateable; either failure
					// throws before the changing event is raised.
					if ( value != null && value.ExplorerBar != this )
						throw new ArgumentException( SR.GetString("LE_V2_Exception_25") );

					if ( value != null && ! value.IsActivateable )
						throw new ArgumentException( SR.GetString("LE_V2_Exception_26") );
					
					// Setting a group active clears the active item, so at most one of ActiveGroup
					// and ActiveItem is non-null.
					CancelableGroupEventArgs e = new CancelableGroupEventArgs( value, false );

					this.FireEvent( UltraExplorerBarEventIds.ActiveGroupChanging, e );
				
					if ( !e.Cancel )
					{
						// set this flag to prevent leaveeditorhandler from doing processing
						// when we are exiting editmode due to an explicit call to
						// ExitEditMode.
						//
						this.dontProcessOnLeaveEditor = true;
					
						try
						{
							UltraExplorerBarGroup oldActiveGroup = this.activeGroup;
							UltraExplorerBarItem oldActiveItem = this.activeItem;
							
							this.activeGroup = value;
							this.activeItem = null;

							// this variable is used to indicate that the 'Next Page'
							// button has focus and should be rendered as such
							//
							this.isQuickCustomizeButtonActive = false;

							this.ControlUIElement.DirtyChildElements();
						
							this.NotifyPropChange( PropertyIds.ActiveGroup );

							this.FireEvent( UltraExplorerBarEventIds.ActiveGroupChanged, new GroupEventArgs( value ) );

							// Edit mode on the previous active object is ended after the changed
							// event is raised, while dontProcessOnLeaveEditor is still true.
							if ( oldActiveItem != null && oldActiveItem.IsInEditMode )
								this.ExitEditMode(oldActiveItem);
							else if ( oldActiveGroup != null && oldActiveGroup.IsInEditMode )
								this.ExitEditMode(oldActiveGroup);
						}
						finally
						{
							// The flag is reset in finally so an exception from a handler or
							// ExitEditMode cannot leave it set.
							this.dontProcessOnLeaveEditor = false;
						}
					}
				}
			}
		}

		#endregion // ActiveGroup

		#region ActiveItem

		/// <summary>
		/// Returns or sets the item that is the active item.
		/// </summary>
		[ Browsable( false ) ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public UltraExplorerBarItem ActiveItem
		{
			get 
			{ 
				return this.activeItem; 
			}
			set
			{
				if ( value != this.activeItem )
				{
					if ( value != null && value.ExplorerBar != this )
						throw new ArgumentException( SR.GetString("LE_V2_Exception_27") );

					// In explorer bar style an item in a collapsed group cannot become active.
					if ( this.IsExplorerBarStyle && ( value != null ) && ( value.Group != null ) && ! value.Group.Expanded )
						throw new ArgumentException( SR.GetString("LER_Exception_CannotActivateItemInCollapsedGroup"));

					if ( value != null && ! value.IsActivateable )
						throw new ArgumentException( SR.GetString("LE_V2_Exception_28") );

					CancelableItemEventArgs e = new CancelableItemEventArgs( value, false );

					this.FireEvent( UltraExplorerBarEventIds.ActiveItemChanging, e );
				
					if ( !e.Cancel )
					{
						// set this flag to prevent leaveeditorhandler from doing processing
						// when we are exiting editmode due to an explicit call to
						// ExitEditMode.
						//
						this.dontProcessOnLeaveEditor = true;
					
						try
						{
							UltraExplorerBarItem oldActiveItem = this.activeItem;
							
							UltraExplorerBarGroup oldActiveGroup = this.activeGroup;

							this.activeItem = value;
							// Setting an item active clears the active group, keeping the two
							// mutually exclusive.
							this.activeGroup = null;

							// this variable is used to indicate that the 'Next Page'
							// button has focus and should be rendered as such
							//
							this.isQuickCustomizeButtonActive = false;

							this.ControlUIElement.DirtyChildElements();
						
							this.NotifyPropChange( PropertyIds.ActiveItem );

							this.FireEvent( UltraExplorerBarEventIds.ActiveItemChanged, new ItemEventArgs( value ) );

							if ( oldActiveItem != null && oldActiveItem.IsInEditMode )
								this.ExitEditMode(oldActiveItem);
							else if ( oldActiveGroup != null && oldActiveGroup.IsInEditMode )
								this.ExitEditMode(oldActiveGroup);
						}
						finally
						{
							this.dontProcessOnLeaveEditor = false;
						}
					}
				}
			}
		}

		#endregion // ActiveItem

		#region AnimationEnabled

		/// <summary>
		/// Gets/sets whether animation is enabled.
		/// </summary>
		[ LocalizedCategory("LC_Behavior")]
		[ LocalizedDescription("LD_UltraExplorerBar_P_AnimationEnabled")]
		public bool AnimationEnabled
		{
			get
			{
				return this.animationEnabled;
			}
			set
			{
				if ( value != this.animationEnabled )
				{
					this.animationEnabled = value;					

					this.NotifyPropChange( PropertyIds.AnimationEnabled );
				}
			}
		}		

		/// <summary>
		/// Used by the ui designers to determine if AnimationEnabled property
		/// should be persisted. That is if it's been set to a non-default value.
		/// </summary>
		protected bool ShouldSerializeAnimationEnabled()
		{	
			bool val = true;
			return val != this.animationEnabled;
		}

		/// <summary>
		/// Used to reset AnimationEnabled to its default value.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetAnimationEnabled()
		{
			this.AnimationEnabled = true;
		}

		#endregion // AnimationEnabled

        #region AnimationSpeed

        /// <summary>
        /// Gets/sets the speed of the animation.
        /// </summary>
        [ LocalizedCategory( "LC_Behavior" ) ]
        [ LocalizedDescription( "LD_UltraExplorerBar_P_AnimationSpeed" ) ]
        public AnimationSpeed AnimationSpeed
        {
            get
            {
                return this.animationSpeed;
            }
            set
            {
                if ( value != this.animationSpeed )
                {
                    // Values outside the AnimationSpeed enum are rejected; Medium is the default.
                    if ( !Enum.IsDefined( typeof( AnimationSpeed ), value ) )
                        throw new InvalidEnumArgumentException( SR.GetString( "LE_V2_Exception_29"));

                    this.animationSpeed = value;					

                    this.NotifyPropChange( PropertyIds.AnimationSpeed );
                }
            }
        }		

        /// <summary>
        /// Used by the ui designers to determine if AnimationSpeed property
        /// should be persisted. That is if it's been set to a non-default value.
        /// </summary>
        protected internal bool ShouldSerializeAnimationSpeed()
        {	
            return Infragistics.Win.UltraWinExplorerBar.AnimationSpeed.Medium != this.animationSpeed;
        }

        /// <summary>
        /// Used to reset AnimationSpeed to its default value.
        /// </summary>
        [ EditorBrowsable( EditorBrowsableState.Advanced ) ]
        public void ResetAnimationSpeed()
        {
            this.AnimationSpeed = Infragistics.Win.UltraWinExplorerBar.AnimationSpeed.Medium;
        }

        #endregion // AnimationSpeed

		#region Appearance
		
		/// <summary>
		/// Returns or sets the appearance associated with this object.
		/// </summary>
		[ LocalizedCategory("LC_Appearance")]
		[ LocalizedDescription("LD_UltraExplorerBar_P_Appearance")]
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Visible) ]
		public AppearanceBase Appearance
		{
			get
			{	
				// The holder is created on first access and subscribed so that changes to the root
				// appearance reach OnSubObjectPropChanged.
				if ( this.appearanceHolder == null )
				{
					this.appearanceHolder = new AppearanceHolder();
					this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
            
				// The collection is reassigned on every access so the holder always resolves
				// against the current Appearances collection, which can be replaced.
				this.appearanceHolder.Collection = this.Appearances;

				return this.appearanceHolder.Appearance;
			}
			set
			{
				// The setter also runs when no appearance is allocated yet, even if value equals
				// the current one.
				if ( this.appearanceHolder == null || 
					 !this.appearanceHolder.HasAppearance ||
					 value != this.appearanceHolder.Appearance )
				{
					if ( this.appearanceHolder == null )
					{
						this.appearanceHolder = new AppearanceHolder();
						this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.appearanceHolder.Collection = this.Appearances;

					this.appearanceHolder.Appearance = value;

					this.NotifyPropChange( PropertyIds.Appearance );
				}
			}
		}

        
		/// <summary>
		/// Returns true if an Apperance object has been allocated.
		/// </summary>
		[ Browsable (false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) ]
		public bool HasAppearance
		{
			get
			{
				return this.appearanceHolder != null && this.appearanceHolder.HasAppearance;
			}
		}


		/// <summary>
		/// Used by the designers to determine if Appearance should be serialized.
		/// </summary>
		protected bool ShouldSerializeAppearance()        
		{
			return this.HasAppearance && this.appearanceHolder.ShouldSerialize();
		}
        
		/// <summary>
		/// Resets Appearance to its default value.
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Advanced) ]
		public void ResetAppearance()        
		{
			if ( this.HasAppearance )
 			{
				this.appearanceHolder.Reset();
				this.NotifyPropChange( PropertyIds.Appearance );
			}
		}



		#endregion // Appearance

		#region Appearances

		/// <summary>
		/// Returns/sets a collection of embeddable UltraExplorerBarAppearance objects.
		/// </summary>
		[ LocalizedCategory("LC_Appearance")]
		[ LocalizedDescription("LD_UltraExplorerBar_P_Appearances")]
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Content) ]
		public AppearancesCollection Appearances
		{
			get
			{
				if ( this.appearances == null )
				{
					this.appearances = new AppearancesCollection( this );
					this.appearances.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.appearances;
			}
			set
			{
				if ( value != this.appearances )
				{
					// The handler is moved from the old collection to the new one so only the
					// current collection raises notifications here.
					if ( this.appearances != null )
						this.appearances.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
					this.appearances = value;
					if ( this.appearances != null )
						this.appearances.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
			}
		}

		/// <summary>
		/// Used by the designers to determine if Appearances should be serialized.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Never ) ]
		protected bool ShouldSerializeAppearances()
		{	
			if ( this.appearances != null && this.appearances.Count > 0 )
				return true;

			return false;
		}
		
		/// <summary>
		/// Resets Appearances to its default value.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Never ) ]
		public virtual void ResetAppearances()
		{	
			if ( this.appearances != null ) 
			{
				this.appearances.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				// Clearing the field lets the getter create a fresh empty collection on next
				// access.
				this.appearances = null;
			}
		}

		#endregion // Appearances

		#region BackColor

		/// <summary>
		/// Gets or sets the background color of the control.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Never ) ]
		[ Browsable( false ), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public override Color BackColor
		{
			get
			{
				return base.BackColor;
			}
			set
			{
				base.BackColor = value;
			}
		}

		#endregion // BackColor

		#region BackgroundImage
 
		/// <summary>
		/// Gets or sets the image displayed on this element. 
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Never ) ]
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) ]
		[ Browsable( false ) ]
		public override Image BackgroundImage
		{            
			get
			{
				return base.BackgroundImage;
			}
			set
			{
				base.BackgroundImage = value;
			}
		}

		#endregion // BackgroundImage

		#region BorderStyle

		/// <summary>
		/// Gets/sets the border style for the control.
		/// </summary>
		[ LocalizedCategory("LC_Appearance") ]
		[ LocalizedDescription( "LD_UltraExplorerBar_P_BorderStyle" ) ]
		public Win.UIElementBorderStyle BorderStyle
		{
			get
			{
				return this.borderStyle;
			}

			set
			{
				if ( value != this.borderStyle )
				{
					if ( !Enum.IsDefined(typeof(UIElementBorderStyle), value ) )
						throw new ArgumentOutOfRangeException(SR.GetString("LE_V2_Exception_30"));	

					this.borderStyle = value;
					this.ResetScrollbarMetrics();
					this.ControlUIElement.DirtyChildElements();

					this.NotifyPropChange( PropertyIds.BorderStyle );
				}
			}
		}

		/// <summary>
		/// Used by the Microsoft Visual Studio Windows Forms designer to determine if the <see cref="BorderStyle"/> property has changed and needs to be persisted in code.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		protected bool ShouldSerializeBorderStyle()
		{	
			return this.borderStyle != Win.UIElementBorderStyle.Default;
		}

		/// <summary>
		/// Resets the property value to its default.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetBorderStyle()
		{
			this.BorderStyle = Win.UIElementBorderStyle.Default;
		}

		/// <summary>
		/// Returns the resolved value of the <see cref="BorderStyle"/> property.
		/// </summary>
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		[ Browsable( false ) ]
		public UIElementBorderStyle BorderStyleResolved
		{
			get
			{
				// A Default border resolves by view style: none for the explorer bar view style,
				// solid for the XP and Office 2003 view styles, inset for all others.
				if ( this.BorderStyle == UIElementBorderStyle.Default )
				{
					if ( this.IsViewStyleExplorerBar )
						return UIElementBorderStyle.None;
				
					if ( this.IsViewStyleXP )
						return UIElementBorderStyle.Solid;
					
					if ( this.IsViewStyleOffice2003 )
						return UIElementBorderStyle.Solid;
					
					return UIElementBorderStyle.Inset;
				}
				else
				{
					return this.BorderStyle;
				}
			}
		}

		#endregion // BorderStyle

        #region CheckedItem

        /// <summary>
        /// Returns the checked item.
        /// </summary>
        [ Browsable( false ) ]
        [ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
        public UltraExplorerBarItem CheckedItem
        {
            get 
            {
                UltraExplorerBarItem checkedItem = null;

                // If the check style is exclusive within the group then get it from ActiveGroup 
                // or the ActiveItem.Group rather than from the Checked property of the items.
                if ( this.StateButtonCheckStyleResolved == StateButtonCheckStyle.ExclusiveWithinGroup )
                {
                    if ( null != this.ActiveGroup )
                        checkedItem = this.ActiveGroup.CheckedItem;
                    else if ( null != this.ActiveItem )
                        checkedItem = this.ActiveItem.Group.CheckedItem;
                }
                else if ( this.StateButtonCheckStyleResolved == StateButtonCheckStyle.ExclusiveWithinControl )
                {
					// Under ExclusiveWithinControl the first group with a checked item wins, in
					// Groups order.
					foreach ( UltraExplorerBarGroup group in this.Groups )
                    {
                        if ( group.CheckedItem != null )
                        {
                            checkedItem = group.CheckedItem;
                            break;
                        }
                    }
                }

                // A checked item is reported only when its resolved style is StateButton; any
                // other style, including a non-exclusive check style, yields null.
                if ( checkedItem != null && checkedItem.SettingsResolved.Style == ItemStyle.StateButton )
                    return checkedItem;

                return null; 
            }
            set
            {
                // Assigning null does nothing; it does not uncheck the current item.
                if ( null != value )
                    value.Checked = true;
            }
        }

        #endregion // CheckedItem

		#region Columns

		/// <summary>
		/// Indicates number of columns to arrange the groups in.
		/// </summary>
		[ LocalizedCategory("LC_Appearance")]
		[ LocalizedDescription("LD_UltraExplorerBar_P_ColumnCount")]
		public int ColumnCount
		{
			get
			{
				return this.columnCount;
			}
			set
			{
				if ( value != this.columnCount )
				{
					// The column count must be 1 to 10; 1 is the default.
					if ( value < 1 || value > 10 )
						throw new ArgumentOutOfRangeException( SR.GetString("LE_V2_Exception_31"));
					
					this.columnCount = value;

					// Group positions are now dirty
					this.VisibleGroupsManager.GroupPositionsDirty = true;

                    // For OUtlook Navigation Pane style, columncount does not count and so no
                    // need to dirty everything because visible groups and item positions will
                    // stay the same.
                    // 
                    if ( this.IsExplorerBarStyle )
                        this.ControlUIElement.DirtyChildElements();	
					
					this.NotifyPropChange( PropertyIds.ColumnCount );
				}						
			}
		}

		/// <summary>
		/// Used by the ui designers to determine if ColumnCount property
		/// should be persisted. That is if it's been set to a non-default value.
		/// </summary>
		protected internal bool ShouldSerializeColumnCount()
		{	
			return 1 != this.columnCount;
		}

		/// <summary>
		/// Used to reset ColumnCount to its default value.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetColumnCount()
		{
			this.ColumnCount = 1;
		}

		#endregion // Columns
        
		#region ColumnSpacing

        /// <summary>
        /// This determines the amount of space between the columns of displayed group headers.
        /// </summary>
        [ LocalizedCategory("LC_Appearance")]
        [ LocalizedDescription("LD_UltraExplorerBar_P_ColumnSpacing")]
        public int ColumnSpacing
        {
            get
            {
                return this.columnSpacing;
            }

            set
            {
                if (value != this.columnSpacing)
                {
                    // The spacing must be 0 to 100; 5 is the default.
                    if (value < 0 || value > 100)
						throw new ArgumentOutOfRangeException( SR.GetString("LE_V2_Exception_32"));
                    
                    this.columnSpacing = value;

					// Group positions are now dirty
					this.VisibleGroupsManager.GroupPositionsDirty = true;

                    // For OUtlook Navigation Pane style, columncount does not count and so no
                    // need to dirty everything because visible groups and item positions will
                    // stay the same.
                    // 
                    if ( this.IsExplorerBarStyle )
                        this.ControlUIElement.DirtyChildElements();
				
                    this.NotifyPropChange(PropertyIds.ColumnSpacing);
                }
            }
        }

		/// <summary>
		/// Used by the ui designers to determine if ColumnSpacing property
		/// should be persisted. That is if it's been set to a non-default value.
		/// </summary>
		protected internal bool ShouldSerializeColumnSpacing()
		{	
			return 5 != this.columnSpacing;
		}

		/// <summary>
		/// Used to reset ColumnSpacing to its default value.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetColumnSpacing()
		{
			this.ColumnSpacing = 5;
		}

		#endregion // ColumnSpacing

		#endregion // UltraExplorerBar public properties
	}

    #endregion // UltraExplorerBar
}
