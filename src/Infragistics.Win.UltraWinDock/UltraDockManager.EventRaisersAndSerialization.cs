#region Using directives

using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Collections;
using System.Drawing;
using System.Diagnostics.CodeAnalysis;
using System.IO;
using System.Windows.Forms;

using Infragistics.Shared;
using Infragistics.Shared.Serialization;

using Infragistics.Win;
using Infragistics.Win.UltraWinDock.Design;
using System.Runtime.Serialization;
using System.Security.Permissions;

#endregion Using directives

namespace Infragistics.Win.UltraWinDock
{
    public partial class UltraDockManager : Infragistics.Win.UltraComponentControlManagerBase, 
        Infragistics.Shared.IUltraLicensedComponent,
		ISupportInitialize, 
        ISerializable,
		IDeserializationCallback, 
        Infragistics.Win.IImageListProvider
	{
		#region Private Members
        /// <summary>
        /// Nested Class containing the actions that can
        /// be performed for a pane.
        /// </summary>
        private enum MenuItemAction
        {
            /// <summary>
            /// Represents the action to hide a DockablePane.
            /// </summary>
            Hide,
            /// <summary>
            /// Represents the action to float a DockablePane.
            /// </summary>
            Float,
            /// <summary>
            /// Represents the action to AutoHide a DockablePane.
            /// </summary>
            AutoHide,
            /// <summary>
            /// Represents the action to Activate a DockablePane.
            /// </summary>
            /// <remarks>
            /// Selects the UnpinnedTab if the DockablePane belongs to one. Otherwise,
            /// MakeVisible of the pane is called.
            /// </remarks>
            Activate,
            /// <summary>
            /// Represents the action to Dock a DockablePane as an MDIChild.
            /// </summary>
            MdiChild
        }

        /// <summary>
        /// Nested structure containing a MenuItemAction and a DockablePaneBase.
        /// </summary>
        /// <remarks>
        /// This structure is passed back from the Builtin menu items as a tag.
        /// </remarks>
        private struct MenuItemInfo
        {
            /// <summary>
            /// The action as defined by the <see cref="MenuItemAction"/> enumeration.
            /// </summary>
            public MenuItemAction action;
            /// <summary>
            /// The pane on which the action should be performed.
            /// </summary>
            public DockablePaneBase   pane;
            /// <summary>
            /// Both fields are set here because a struct constructor must assign every field before
            /// it returns.
            /// </summary>
            internal MenuItemInfo( DockablePaneBase pane, MenuItemAction action )
            { 
                this.action = action;
                this.pane = pane;
            }
        }

        /// <summary>
        /// Determines whether a pane meets the specified criteria.
        /// </summary>
        private delegate bool DoesPaneMeetCriteria( DockablePaneBase pane, object criteria );

        /// <summary>
        /// Determines whether an element of a control at the specified point meets a condition.
        /// </summary>
        internal delegate bool FindElementHandler( Control control, UIElement element, Point pt );
		#endregion Private Members

		#region Instance Properties
		#region Public Properties

		#region About
		/// <summary>
		/// Displays the About dialog at design time.
		/// </summary>
		[DesignOnly(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[ParenthesizePropertyName(true)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		[LocalizedCategory("LC_Design")]
		[MergableProperty(false)]
		[LocalizedDescription("LD_MenuItemInfo_P_About")]
		[Editor(typeof(AboutDialogEditor), typeof(System.Drawing.Design.UITypeEditor))]
		public object About
		{
			// This always returns null. The property exists only so the designer shows an entry
			// whose editor opens the About dialog.
			get { return null; }
		}
		#endregion About

        #endregion Public Properties
        #region Internal Properties

        #region IsInitializingCollections
        /// <summary>
        /// Returns true if the dock manager is initializing its collections.
        /// </summary>
        internal bool IsInitializingCollections => this.initializingCollections;

        #endregion IsInitializingCollections

        #endregion Internal Properties

        #endregion Instance Properties

		#region Private/Internal Methods

		#region Events

		#region OnWhatever
        /// <summary>
        /// Called when AfterPaneButtonClick event is fired internally.
        /// </summary>
        /// <param name="e">The event arguments.</param>
        /// <remarks>
        /// <p class="body">
        /// Invokes AfterPaneButtonClick event.
        /// </p>
        /// </remarks>
        protected virtual void OnAfterPaneButtonClick(PaneButtonEventArgs e)
        {
            // A null argument raises ArgumentException, not ArgumentNullException. Every On*
            // raiser in this region follows the same rule.
            if (e == null)
			{
				throw new ArgumentException( SR.GetString("LE_V2_Exception_50") );
			}

			// Handlers are kept in the component's Events list, keyed by a per-event key. The
			// lookup is null when no one has subscribed, so the event is then skipped.
			PaneButtonEventHandler eh = (PaneButtonEventHandler)this.Events[EventAfterPaneButtonClick];
			if ( eh != null )
            {
                eh(this, e);
            }
        }
        /// <summary>
        /// Called when AfterSplitterDrag event is fired internally.
        /// </summary>
        /// <param name="e">The event arguments.</param>
        /// <remarks>
        /// <p class="body">
        /// Invokes AfterSplitterDrag event.
        /// </p>
        /// </remarks>
        protected virtual void OnAfterSplitterDrag( PanesEventArgs e )
        {
            if (e == null)
			{
				throw new ArgumentException( SR.GetString("LE_V2_Exception_50") );
			}

			PanesEventHandler eh = (PanesEventHandler)this.Events[EventAfterSplitterDrag];
			if ( eh != null )
            {
                eh( this, e );
            }
        }
        /// <summary>
        /// Called when AfterToggleDockState event is fired internally.
        /// </summary>
        /// <param name="e">The event arguments.</param>
        /// <remarks>
        /// <p class="body">
        /// Invokes AfterToggleDockState event.
        /// </p>
        /// </remarks>
        protected virtual void OnAfterToggleDockState( PaneEventArgs e )
        {
            if (e == null)
			{
				throw new ArgumentException( SR.GetString("LE_V2_Exception_50") );
			}

			PaneEventHandler eh = (PaneEventHandler)this.Events[EventAfterToggleDockState];
			if ( eh != null )
            {
                eh( this, e );
            }
        }
        /// <summary>
        /// Called when BeforeDockChangeStart event is fired internally.
        /// </summary>
        /// <param name="e">The event arguments.</param>
        /// <remarks>
        /// <p class="body">
        /// Invokes BeforeDockChangeStart event.
        /// </p>
        /// </remarks>
        protected virtual void OnBeforeDockChangeStart( CancelablePaneEventArgs e   )
        {
            if (e == null)
			{
				throw new ArgumentException( SR.GetString("LE_V2_Exception_50") );
			}

			// Handlers can set Cancel on the shared args. The caller reads that flag after this
			// returns, so the same instance must be passed through unchanged.
			CancelablePaneEventHandler eh = (CancelablePaneEventHandler)this.Events[EventBeforeDockChangeStart];
			if ( eh != null )
            {
                eh( this, e );
            }
        }
        /// <summary>
        /// Called when BeforeDockChange event is fired internally.
        /// </summary>
        /// <param name="e">The event arguments.</param>
        /// <remarks>
        /// <p class="body">
        /// Invokes BeforeDockChange event.
        /// </p>
        /// </remarks>
        protected virtual void OnBeforeDockChange( BeforeDockChangeEventArgs e )
		{
            if (e == null)
			{
				throw new ArgumentException( SR.GetString("LE_V2_Exception_50") );
			}

			// Call the dock manager's handler.
			BeforeDockChangeEventHandler eh = (BeforeDockChangeEventHandler)this.Events[EventBeforeDockChange];
			if ( eh != null )
            {
                eh( this, e );
            }
        }
        /// <summary>
        /// Called when BeforePaneButtonClick event is fired internally.
        /// </summary>
        /// <param name="e">The event arguments.</param>
        /// <remarks>
        /// <p class="body">
        /// Invokes BeforePaneButtonClick event.
        /// </p>
        /// </remarks>
        protected virtual void OnBeforePaneButtonClick( CancelablePaneButtonEventArgs e )
        {
            if (e == null)
			{
				throw new ArgumentException( SR.GetString("LE_V2_Exception_50") );
			}

			CancelablePaneButtonEventHandler eh = (CancelablePaneButtonEventHandler)this.Events[EventBeforePaneButtonClick];
			if ( eh != null )
            {
                eh( this, e );
            }
        }
        /// <summary>
        /// Called when BeforeSplitterDrag event is fired internally.
        /// </summary>
        /// <param name="e">The event arguments.</param>
        /// <remarks>
        /// <p class="body">
        /// Invokes BeforeSplitterDrag event.
        /// </p>
        /// </remarks>
        protected virtual void OnBeforeSplitterDrag( CancelablePanesEventArgs e )
        {
            if (e == null)
			{
				throw new ArgumentException( SR.GetString("LE_V2_Exception_50") );
			}

			CancelablePanesEventHandler eh = (CancelablePanesEventHandler)this.Events[EventBeforeSplitterDrag];
			if ( eh != null )
            {
                eh( this, e );
            }
        }
        /// <summary>
        /// Called when BeforeToggleDockState event is fired internally.
        /// </summary>
        /// <param name="e">The event arguments.</param>
        /// <remarks>
        /// <p class="body">
        /// Invokes BeforeToggleDockState event.
        /// </p>
        /// </remarks>
        protected virtual void OnBeforeToggleDockState( CancelablePaneEventArgs e )
        {
            if (e == null)
			{
				throw new ArgumentException( SR.GetString("LE_V2_Exception_50") );
			}

			CancelablePaneEventHandler eh = (CancelablePaneEventHandler)this.Events[EventBeforeToggleDockState];
			if ( eh != null )
            {
                eh( this, e );
            }
        }
        /// <summary>
        /// Called when DoubleClickSplitterBar event is fired internally.
        /// </summary>
        /// <param name="e">The event arguments.</param>
        /// <remarks>
        /// <p class="body">
        /// Invokes DoubleClickSplitterBar event.
        /// </p>
        /// </remarks>
        protected virtual void OnDoubleClickSplitterBar( PanesEventArgs e )
        {
            if (e == null)
			{
				throw new ArgumentException( SR.GetString("LE_V2_Exception_50") );
			}

			PanesEventHandler eh =  (PanesEventHandler)this.Events[EventDoubleClickSplitterBar];
			if ( eh != null )
            {
                eh( this, e );
            }
        }

        /// <summary>
        /// Called when PaneActivate event is fired internally.
        /// </summary>
        /// <param name="e">The event arguments.</param>
        /// <remarks>
        /// <p class="body">
        /// Invokes PaneActivate event.
        /// </p>
        /// </remarks>
        protected virtual void OnPaneActivate( ControlPaneEventArgs e )
        {
            if (e == null)
			{
				throw new ArgumentException( SR.GetString("LE_V2_Exception_50") );
			}

			ControlPaneEventHandler eh = (ControlPaneEventHandler)this.Events[EventPaneActivate];
			if ( eh != null )
            {
                eh( this, e );
            }
        }
        /// <summary>
        /// Called when PaneDeactivate event is fired internally.
        /// </summary>
        /// <param name="e">The event arguments.</param>
        /// <remarks>
        /// <p class="body">
        /// Invokes PaneDeactivate event.
        /// </p>
        /// </remarks>
        protected virtual void OnPaneDeactivate( ControlPaneEventArgs e )
        {
            if (e == null)
			{
				throw new ArgumentException( SR.GetString("LE_V2_Exception_50") );
            }

			ControlPaneEventHandler eh = (ControlPaneEventHandler)this.Events[EventPaneDeactivate];
			if ( eh != null )
            {
                eh( this, e );
            }
        }
        /// <summary>
        /// Called when InitializePane event is fired internally.
        /// </summary>
        /// <param name="e">The event arguments.</param>
        /// <remarks>
        /// <p class="body">
        /// Invokes InitializePane event.
        /// </p>
        /// </remarks>
        protected virtual void OnInitializePane( InitializePaneEventArgs e )
        {
            if ( e == null )
			{
				throw new ArgumentException( SR.GetString("LE_V2_Exception_50") );
			}

            // Call the handler.
            InitializePaneEventHandler eh = (InitializePaneEventHandler)this.Events[EventInitializePane];
            // Subscribers see the pane before Initialized() is called on it.
            if ( eh != null )
            {
                eh( this, e );
            }

			// Initialized() is called whether or not there are handlers, and always after them.
			// Moving it above the handler call would let the pane finish its setup before
			// subscribers had a chance to configure it.
			e.Pane.Initialized();
        }

        /// <summary>
        /// Called when BeforeShowFlyout event is fired internally.
        /// </summary>
        /// <param name="e">Event arguments</param>
        /// <remarks>
        /// Invokes BeforeShowFlyout event.
        /// </remarks>
        protected virtual void OnBeforeShowFlyout(CancelableControlPaneEventArgs e)
		{
			if (e == null)
			{
				throw new ArgumentException( SR.GetString("LE_V2_Exception_50") );
			}

			CancelableControlPaneEventHandler eh =  (CancelableControlPaneEventHandler)this.Events[EventBeforeShowFlyout];
            if (eh != null)
                eh(this, e);
		}

        /// <summary>
        /// Called when AfterHideFlyout event is fired internally.
        /// </summary>
        /// <param name="e">Event arguments</param>
        /// <remarks>
        /// Invokes AfterHideFlyout event.
        /// </remarks>
        protected virtual void OnAfterHideFlyout(ControlPaneEventArgs e)
		{
			if (e == null)
			{
				throw new ArgumentException(SR.GetString("LE_V2_Exception_50"));
			}

			ControlPaneEventHandler eh = (ControlPaneEventHandler)this.Events[EventAfterHideFlyout];
			if (eh != null)
				eh(this, e);
		}
		#endregion OnWhatever

		#endregion Events

		#region IUltraLicensedComponent Members

		/// <summary>
		/// Returns the <see cref="UltraLicense"/> for the <see cref="UltraDockManager"/> component.
		/// </summary>
		UltraLicense IUltraLicensedComponent.License => this.license;
		#endregion IUltraLicensedComponent Members

		#region IDeserializationCallback
		/// <summary>
		/// The order matters. Each dock area is rebuilt first, then the control-pane collection is
		/// rebuilt from those areas, and only then does the base deserialization logic run.
		/// </summary>
		void IDeserializationCallback.OnDeserialization(object sender)
		{
			// notify dock areas
			DockAreaPane dockArea;
			DockAreaPaneEnumerator enumerator = this.DockAreas.GetEnumerator();
			while (enumerator.MoveNext())
			{
				dockArea = enumerator.Current;
				// A null sender is passed on purpose. The dock area only needs the notification,
				// not the source object.
				dockArea.DeserializationCallback(null);
			}

			// This runs after all dock areas have been notified, so that it sees the panes each
			// area has restored.
			this.InitializeControlPanesCollection();

			this.OnDeserialization(sender);
		}
		#endregion //IDeserializationCallback

		#endregion // Private/Internal Methods
		
		#region Serialization

        ImageList Infragistics.Win.IImageListProvider.ImageList => this.imageList;
        #region ISerializable Members
        /// <summary>
        /// Any earlier snapshot is closed before a new one is taken, so at most one settings stream
        /// is held at a time.
        /// </summary>
        private void SaveManagerSettings()
        {
            DeleteSavedManagerSettings();
            msDockManager = new MemoryStream();
            // The layout is written in binary form to a stream held in memory. LoadManagerSettings
            // reads it back later.
            this.SaveAsBinary(this.msDockManager);
        }

        private void LoadManagerSettings()
        {
            // With no snapshot there is nothing to restore, and the current layout is left as it
            // is.
            if (this.msDockManager == null)
            {
                return;
            }
            // The stream's position is at its end after the save, so it is rewound before reading.
            msDockManager.Position = 0;
            LoadFromBinary(this.msDockManager);
        }

        private void DeleteSavedManagerSettings()
        {
            if (this.msDockManager == null)
            {
                return;
            }
            this.msDockManager.Close();
            msDockManager = null;
        }
        #endregion ISerializable Members

		#endregion // Serialization

		#region ISupportInitialize Members

        /// <summary>
        /// In the designer, when the host is not loading, the existing collections are emptied so
        /// that the serialized code rebuilds them. The flag set below marks this window for other
        /// code.
        /// </summary>
        void ISupportInitialize.BeginInit()
        {
            // if we're on the designer, don't start serializing the properties
            if (base.DesignMode)
            {
                IDesignerHost designerHost = this.DesignerHost;
                bool isInherited = IsInheritedDesignComponent(this);

                // Load the saved properties if we are in the designer.
                //
                if (designerHost != null && !designerHost.Loading)
                {
                    this.initializingCollections = true;

                    // initializingCollections stays true only while these Clear calls run, so code
                    // reached from them can tell the clears are internal.
                    this.DockAreas.Clear();
                    this.ControlPanes.Clear();

                    // tabAreas may not have been created yet, and individual entries may be null,
                    // so both are checked.
                    if (this.tabAreas != null)
                    {
                        foreach (UnpinnedTabArea tabArea in this.tabAreas)
                        {
                            if (tabArea != null)
                                tabArea.TabGroups.Clear();
                        }
                    }

                    this.initializingCollections = false;

                    if (isInherited)
                    {
						// Serialization and re-constitution of the UltraDockManager
						// (for example, in the Form Designer) removes the references
						// to the DockAreaPanes in the panes collection. To work 
						// around that, we'll disable checking when the settings are loaded.
						//
						this.loadingBaseClassSettings = true;
						// The finally block makes sure loadingBaseClassSettings is reset even if
						// loading throws. If it stayed set, later loads would skip their checks.
						try
						{
							// We have to deserialize these ourselves because they're
							// scoped as 'Whidbey Inheritence' scoped
							//
							this.LoadManagerSettings();
						}
						finally
						{
							this.loadingBaseClassSettings = false;
						}
                    }
                }
                else
                    isInherited = false;
            }

			// Both flags are set in every mode, including at design time. EndInit is expected to
			// clear them through InitializeComponent or OnEndInit.
			this.initializing = true;

			this.initializingComponent = true;


			this.OnBeginInit();
		}

		/// <summary>
		/// This check is deferred to the host's message loop. If a previous check is still pending,
		/// no second one is queued.
		/// </summary>
		private void CheckDragDropAllowed()
		{
			if ( checkDragDropInvoke != null && !checkDragDropInvoke.IsCompleted )
				return;

			if ( this.HostControl == null )
				return;

			// A BeginInvoke needs a window handle. Until the handle exists, the check waits for
			// HandleCreated.
			if ( !this.HostControl.IsHandleCreated )
			{
				this.HostControl.HandleCreated += new EventHandler( this.HostControlHandleCreated );	
				return;
			}

			this.checkDragDropInvoke = this.HostControl.BeginInvoke( new MethodInvoker( this.CheckDragDropCallBack ) );
		}

		/// <summary>
		/// This is a one-shot handler: it unhooks itself before queueing the check, so the check is
		/// not queued again if the handle is recreated.
		/// </summary>
		void HostControlHandleCreated( object sender, EventArgs e )
		{
			Control control = sender as Control;
			if ( control != null )
				control.HandleCreated -= new EventHandler( this.HostControlHandleCreated );	

			// This uses this.HostControl and not the sender, so the call is marshalled to the
			// current host control.
			this.checkDragDropInvoke = this.HostControl.BeginInvoke( new MethodInvoker( this.CheckDragDropCallBack ) );
		}

		private void CheckDragDropCallBack( )
		{
			// When there is nothing to warn about, AllowDrop is applied directly. That step is
			// skipped at design time and during disposal.
			if ( this.DesignMode || this.IsDisposing || !this.AllowDrop || this.CanSetAllowDrop )
			{
				if ( !this.DesignMode && !this.IsDisposing )
					this.InitializeAllowDrop( this.AllowDrop );

				return;
			}

			// This is reached only when AllowDrop was requested but cannot be set, and the user is
			// told with an error box.
			string caption = SR.GetString( "AllowDropErrorMessageTitle" );
			string message = SR.GetString( "AllowDropErrorMessage" );

			MessageBox.Show( this.HostControl, message, caption,
				MessageBoxButtons.OK, MessageBoxIcon.Error );
		}

		/// <summary>
		/// All of the runtime setup below is skipped in the designer, but OnEndInit still runs in
		/// both modes.
		/// </summary>
		void ISupportInitialize.EndInit()
		{
			// Make sure we're not in the designer.
			if (!this.DesignMode)
			{
				this.InitializeComponent();

				// A failed snapshot is ignored on purpose, so that loading the form still
				// completes. The saved settings stay null, and a later load does nothing.
				try
				{
					this.SaveManagerSettings();
				}
				catch {}

				// The panes collection must be current before its ids are recorded as inherited.
				this.UpdatePanesCollection();
				
				// 2.0 compatibility: keep a list of which DockablePanes came from inheritence
				//
				if (this.inheritedPaneIds == null)
					this.inheritedPaneIds = new ArrayList(this.panesCollection.Count);
				else
					this.inheritedPaneIds.Clear();

				// Every pane present at the end of initialization is recorded by its
				// InternalIdString. Panes added later are not in this list, and IsInheritedPane
				// returns false for them.
				foreach (DockablePaneBase pane in this.panesCollection.Values)
				{
					this.inheritedPaneIds.Add(pane.InternalIdString);
				}

				this.CheckDragDropAllowed( );
			}

			this.OnEndInit();
		}

        /// <summary>
        /// This returns false before EndInit has run, and whenever this manager is not an inherited
        /// design component, whatever the list contains.
        /// </summary>
        internal bool IsInheritedPane(DockablePaneBase pane)
        {
            if (this.inheritedPaneIds == null)
                return false;

            if (!IsInheritedDesignComponent(this))
                return false;

            return this.inheritedPaneIds.Contains(pane.InternalIdString);
        }

		#endregion
		#region ISerializable Members

		/// <summary>
		/// Called by the runtime to populate a <see cref="SerializationInfo"/> object with the data required to serialize the object.
		/// </summary>
		/// <param name="info">A <see cref="SerializationInfo"/> object that will be populated with the object's serialization data.</param>
		/// <param name="context">A <see cref="StreamingContext"/> object that identifies the serialization's source and destination.</param>		
		void ISerializable.GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// Each value is written only when it differs from its default, which keeps the stream
			// small. A value that is missing therefore has to be read back as its default.
			if (this.ShouldSerializeAppearances()) Utils.SerializeProperty(info, "Appearances", this.appearances);
			if (this.autoHideDelay != AutoHideDelayDefault) Utils.SerializeProperty(info, "AutoHideDelay", this.autoHideDelay);
			if (this.borderStyleSplitterBars != UIElementBorderStyle.Default) Utils.SerializeProperty(info, "BorderStyleSplitterBars", this.borderStyleSplitterBars);
			if (this.borderStyleUnpinnedTabArea != UIElementBorderStyle.Default) Utils.SerializeProperty(info, "BorderStyleUnpinnedTabArea", this.borderStyleUnpinnedTabArea);
			if (this.ShouldSerializeControlPanes()) Utils.SerializeProperty(info, "ControlPanes", this.controlPanes);
			if (this.ShouldSerializeDefaultGroupSettings()) Utils.SerializeProperty(info, "DefaultGroupSettings", this.defaultGroupSettings);
			if (this.ShouldSerializeDefaultPaneSettings()) Utils.SerializeProperty(info, "DefaultPaneSettings", this.defaultPaneSettings);
			if (this.dragWindowStyle != DragWindowStyle.Outline) Utils.SerializeProperty(info, "DragWindowStyle", this.dragWindowStyle);
            if (this.ShouldSerializeCursor()) Utils.SerializeProperty(info, "Cursor", Cursor);
			if (this.ShouldSerializeDockAreas()) Utils.SerializeProperty(info, "DockAreas", this.dockAreas);
			if (this.ShouldSerializeImageSizeCaption()) Utils.SerializeProperty(info, "ImageSizeCaption", this.imageSizeCaption);
			if (this.ShouldSerializeImageSizeTab()) Utils.SerializeProperty(info, "ImageSizeTab", this.imageSizeTab);
			if (this.scaleImages != ScaleImage.OnlyWhenNeeded) Utils.SerializeProperty(info, "ScaleImages", this.scaleImages);
			if (!this.showCloseButton) Utils.SerializeProperty(info, "ShowCloseButton", this.showCloseButton);
			if (!this.showFloatingWindows) Utils.SerializeProperty(info, "ShowFloatingWindows", this.showFloatingWindows);
			if (this.showMaximizeButton) Utils.SerializeProperty(info, "ShowMaximizeButton", this.showMaximizeButton);
			if (this.showMinimizeButton) Utils.SerializeProperty(info, "ShowMinimizeButton", this.showMinimizeButton);
			if (!this.showPinButton) Utils.SerializeProperty(info, "ShowPinButton", this.showPinButton);
			if (!this.showToolTips) Utils.SerializeProperty(info, "ShowToolTips", this.showToolTips);
			if (this.ShouldSerializeSplitterBarAppearance()) Utils.SerializeProperty(info, "SplitterBarAppearance", this.splitterBarAppearanceHolder);
			if (this.ShouldSerializeUnpinnedTabAreaAppearance()) Utils.SerializeProperty(info, "UnpinnedTabAreaAppearance", this.unpinnedTabAreaAppearanceHolder);
			// This value is compared against a literal 5 rather than a named default. If the
			// property's default changes, this line must change too.
			if (this.splitterBarWidth != 5) Utils.SerializeProperty(info, "SplitterBarWidth", this.splitterBarWidth);
			if (!this.useDefaultContextMenus) Utils.SerializeProperty(info, "UseDefaultContextMenus", this.useDefaultContextMenus);
			if (this.showUnpinnedTabAreas != DefaultableBoolean.Default) Utils.SerializeProperty(info, "ShowUnpinnedTabAreas", this.showUnpinnedTabAreas);
			if (this.captionButtonStyle != UIElementButtonStyle.Default) Utils.SerializeProperty(info, "CaptionButtonStyle", this.captionButtonStyle);
			if (!this.hotTracking) Utils.SerializeProperty(info, "HotTracking", this.hotTracking);
			if (this.dragWindowColor != DragWindowColorDefault) Utils.SerializeProperty(info, "DragWindowColor", this.dragWindowColor);
			// The same applies to the opacity default of 0.5 used here.
			if (this.dragWindowOpacity != 0.5) Utils.SerializeProperty(info, "DragWindowOpacity", this.dragWindowOpacity);
			if (this.captionButtonAlignment != CaptionButtonAlignment.RightMost) Utils.SerializeProperty(info, "CaptionButtonAlignment", this.captionButtonAlignment);
			if (!this.showDisabledButtons) Utils.SerializeProperty(info, "ShowDisabledButtons", this.showDisabledButtons);
			if (!this.AnimationEnabled) Utils.SerializeProperty(info, "AnimationEnabled", this.animationEnabled);
			if (this.AnimationSpeed != AnimationSpeed.StandardSpeed) Utils.SerializeProperty(info, "AnimationSpeed", this.AnimationSpeed);
			if (this.WindowStyle != WindowStyle.Standard) Utils.SerializeProperty(info, "WindowStyle", this.WindowStyle);
			if (this.CaptionStyle != CaptionStyle.Default) Utils.SerializeProperty(info, "CaptionStyle", this.CaptionStyle);
			if (this.ShouldSerializeImageTransparentColor()) Utils.SerializeProperty(info, "ImageTransparentColor", ImageTransparentColor);
			if (!this.AllowDrop) Utils.SerializeProperty(info, "AllowDrop", this.AllowDrop);
			if (this.AlphaBlendMode != AlphaBlendMode.Optimized) Utils.SerializeProperty(info, "AlphaBlendMode", this.AlphaBlendMode);
			if (!this.SupportThemes) Utils.SerializeProperty(info, "SupportThemes", this.SupportThemes);
			if (this.FlatMode ) Utils.SerializeProperty(info, "FlatMode", this.FlatMode );
			if (!this.CompressUnpinnedTabs) Utils.SerializeProperty(info, "CompressUnpinnedTabs", this.CompressUnpinnedTabs);
			if (this.UnpinnedTabStyle != UltraWinTabs.TabStyle.Default) Utils.SerializeProperty(info, "UnpinnedTabStyle", this.UnpinnedTabStyle);
			if (this.UnpinnedTabHoverAction != Infragistics.Win.UltraWinDock.UnpinnedTabHoverAction.FlyoutPane) Utils.SerializeProperty(info, "UnpinnedTabHoverAction", this.UnpinnedTabHoverAction);
			if (this.LayoutStyle != DockAreaLayoutStyle.None) Utils.SerializeProperty(info, "LayoutStyle", this.LayoutStyle);

			// The shared base data is added after the manager's own entries, into the same info
			// object.
			this.GetObjectData(info, context);
		}

		#endregion
	}
}
