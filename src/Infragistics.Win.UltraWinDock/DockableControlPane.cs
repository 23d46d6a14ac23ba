using System;
using System.Drawing;
using System.Security.Permissions;
using System.ComponentModel;
using System.Runtime.Serialization;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Shared.Serialization;

namespace Infragistics.Win.UltraWinDock
{
    /// <summary>
    /// Represents a pane that displays Windows Form's control's such as TextBox, ListView, etc.
    /// </summary>
    [Serializable()]
    public class DockableControlPane : Infragistics.Win.UltraWinDock.DockablePaneBase, ISerializable
    {
        #region Private Members

        /// <summary>
        /// Size.Empty means the flyout size was never set. ShouldSerializeFlyoutSize compares
        /// against it, so only a size the user set is written out.
        /// </summary>
        private static readonly Size FlyoutSizeDefault = Size.Empty;

        /// <summary>
        /// Panes start pinned. GetObjectData writes "Pinned" only when it is false, so a missing
        /// entry on load means pinned.
        /// </summary>
        private const bool PinnedDefault = true;

        private const bool IsMdiChildDefault = false;

        /// <summary>
        /// The dockable window that hosts the pane's Control.
        /// </summary>
        private DockableWindow container = null;

        /// <summary>
        /// The actual control we are being asked to show.
        /// </summary>
        private Control control = null;

        /// <summary>
        /// Size to use when this control is flying out.
        /// </summary>
        private Size flyoutSize = DockableControlPane.FlyoutSizeDefault;

        /// <summary>
        /// Control's original location when this pane was created.
        /// </summary>
        private Rectangle originalControlBounds = System.Drawing.Rectangle.Empty;

        private bool pinned = DockableControlPane.PinnedDefault;

        /// <summary>
        /// We will use the Control's name for serialization purposes
        /// </summary>
        private string controlName = null;

        /// <summary>
        /// This EventHandler will fire when the Container enters the Control
        /// </summary>
        private System.EventHandler containerEnterHandler = null;

        /// <summary>
        /// This EventHandler will fire when the Container leaves the Control
        /// </summary>
        private System.EventHandler containerLeaveHandler = null;

        /// <summary>
        /// This EventHandler will fire when the Control's Focus changes.
        /// </summary>
        private System.EventHandler controlFocusChangeHandler = null;

        /// <summary>
        /// Boolean flag indicating whether the Container has had an Enter event.
        /// </summary>
        private bool enteredContainer = false;

        /// <summary>
        /// The previous container, we will need to know this in order to be
        /// able to re-parent the contained control.
        /// </summary>
        private System.Windows.Forms.Control previousContainer = null;

		/// <summary>
		/// Whether the pane should be displayed as an MDI child Form.
		/// </summary>
		private bool isMdiChild = DockableControlPane.IsMdiChildDefault;

		/// <summary>
		/// The System.Drawing.Icon that should be displayed in an MDI child Form's non-client area. 
		/// </summary>
		private System.Drawing.Icon mdiChildIcon = null;
		
		#endregion Private Members

		#region Constructor(s)

		/// <summary>
		/// Initializes a new instance of the DockableControlPane class.
		/// </summary>
        public DockableControlPane( Guid internalId,
                                    Guid floatingParentId, int floatingIndex,
                                    Guid dockedParentId, int dockedIndex )
			: base( internalId, 
                    floatingParentId, floatingIndex,
                    dockedParentId, dockedIndex )
		{
		}

		/// <summary>
		/// Initializes a new instance of the DockableControlPane class.
		/// </summary>
		public DockableControlPane() : base( ) { }

        /// <summary>
        /// Initializes a new instance of the DockableControlPane class.
        /// </summary>
        /// <param name="control">Control to display in the pane.</param>
        public DockableControlPane( Control control )
            : this( string.Empty, control ) { }

		/// <summary>
		/// Initializes a new instance of the DockableControlPane class.
		/// </summary>
		public DockableControlPane( string key ) : base( key ) { }

        /// <summary>
        /// Initializes a new instance of the DockableControlPane class.
        /// </summary>
        /// <param name="control">Control to display in the pane.</param>
        public DockableControlPane( string key, Control control )
            : this( key, string.Empty, control ) { }

		/// <summary>
		/// Initializes a new instance of the DockableControlPane class.
		/// </summary>
		public DockableControlPane( string key, string text ) 
			: base( key, text )
		{
		}

        /// <summary>
        /// Initializes a new instance of the DockableControlPane class.
        /// </summary>
        /// <param name="control">Control to display in the pane.</param>
        public DockableControlPane( string key, string text, Control control )
            : base( key, text )
        {
            // The control may be null. In that case the name and bounds keep their defaults, and
            // ShouldSerializeOriginalControlBounds stays false until a control or name is
            // assigned.
            this.control = control;
            if ( null != control )
            {
                this.controlName = control.Name;
                // These bounds are restored when UnhookContainedControl hands the control back to
                // its earlier parent.
                this.originalControlBounds = control.Bounds;
            }
        }
		
		#endregion
		
		#region Deserialization Constructor
        
		/// <summary>
		/// Initializes a new instance of the DockableControlPane class.
		/// </summary>
		/// <param name="info">The System.Runtime.Serialization.SerializationInfo to use.</param>
		/// <param name="context">The System.Runtime.Serialization.StreamingContext to use.</param>
		protected DockableControlPane( SerializationInfo info, StreamingContext context )
			: base( info, context )
		{
			// Every field is reset before the entries are read, so an entry missing from the
			// stream leaves the same value a new pane would have. This pairs with GetObjectData,
			// which leaves out default values.
			this.container = null;
		
            // The Control is not deserialized. Only its name is stored and the
            // Control is looked up from that name once a Manager is available.
			this.control = null;

			this.flyoutSize = DockableControlPane.FlyoutSizeDefault;
			
			this.originalControlBounds = Rectangle.Empty;
			
            this.pinned = DockableControlPane.PinnedDefault;

			this.controlName = null;
			this.containerEnterHandler = null;
			this.containerLeaveHandler = null;
			this.controlFocusChangeHandler = null;
			this.enteredContainer = false;
			this.previousContainer = null;
			this.isMdiChild = DockableControlPane.IsMdiChildDefault;
			this.mdiChildIcon = null;

			// Entries are matched by name and unknown names are ignored, so a stream with extra
			// entries still loads.
			foreach( SerializationEntry entry in info )
			{
				switch ( entry.Name )
				{
                    case "ControlName":
						this.controlName = (string)Utils.DeserializeProperty( entry, typeof(string), this.controlName );
						break;

					case "FlyoutSize":
						this.flyoutSize = (Size)Utils.DeserializeProperty( entry, typeof( Size ), this.flyoutSize );
						break;

					case "OriginalControlBounds":
						this.originalControlBounds = (Rectangle)Utils.DeserializeProperty( entry, typeof( Rectangle ), this.originalControlBounds );
						break;

					case "Pinned":
						this.pinned = (bool)Utils.DeserializeProperty( entry, typeof(bool), this.pinned );
						break;

					case "IsMdiChild":
						this.isMdiChild = (bool)Utils.DeserializeProperty( entry, typeof( bool ), this.isMdiChild );
						break;

					case "MdiChildIcon":
						this.mdiChildIcon = (System.Drawing.Icon)Utils.DeserializeProperty( entry, typeof( System.Drawing.Icon ), this.mdiChildIcon );
						break;
				}
			}
		}
		
		#endregion Deserialization Constructor

		#region Public Methods

        #region Reset
        
		/// <summary>
		/// Resets the pane properties to their default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public override void Reset( )
		{
			// Clearing Control goes through the property setter, which unhooks the current control
			// and returns it to its earlier parent before the reference is dropped.
			base.Reset();

			this.Control = null;
            
			// This goes through the Pinned setter, so with a Manager it runs Pin() rather than
			// only changing the field.
			this.Pinned = DockableControlPane.PinnedDefault;

			this.FlyoutSize = DockableControlPane.FlyoutSizeDefault;

			this.IsMdiChild = false;

			this.MdiChildIcon = null;
		}
		
		#endregion Reset

        #region Activate

        /// <summary>
		/// Makes the Control contained within this pane the active control.
		/// </summary>
		/// <returns>True if this pane was successfully activated.</returns>
		public override bool Activate( )
		{
			// Without a Manager there is no active-pane bookkeeping, so activation reports failure
			// instead of throwing.
			if ( null == this.Manager )
				return false;

            return this.Manager.ActivatePane( this, false );
		}

        #endregion Activate

        #region Flyout

        /// <summary>
        /// Flys out the associated pane's control temporarily.
        /// </summary>
        public void Flyout()
        {
			this.Flyout(true, true);
        }

		/// <summary>
		/// Flys out the associated pane's control temporarily, optionally animating it into place.
		/// </summary>
		/// <param name="slide">If true, the pane will slide into its Flyout position rather than jumping into place.</param>
		public void Flyout(bool slide)
		{
			this.Flyout(slide, true);
		}

        /// <summary>
        /// Flys out the associated pane's control temporarily, optionally animating it into place.
        /// </summary>
        /// <param name="slide">If true, the pane will slide into its Flyout position rather than jumping into place.</param>
		/// <param name="activate">If true, the pane will be activated when it is displayed.</param>
		public virtual void Flyout( bool slide, bool activate )
        {
			// Only an unpinned pane can fly out; a pinned pane is already shown in its tab group.
			if ( this.Pinned )
				throw new NotSupportedException( Shared.SR.GetString( "LE_V2_Exception_1" ) );

			if (this.Manager == null)
				throw new NotSupportedException( Shared.SR.GetString( "LE_V2_Exception_2" ) );

            this.Manager.ShowFlyoutPane( this, activate, slide );
        }
			
		#endregion Flyout

        #region GetObjectData

		/// <summary>
		/// Populates a System.Runtime.Serialization.SerializationInfo with the data needed to serialize the target object.
		/// </summary>
		/// <param name="info">The System.Runtime.Serialization.SerializationInfo to populate with data.</param>
		/// <param name="context">The destination for this serialization (see System.Runtime.Serialization.StreamingContext).</param>
		[SecurityPermission( SecurityAction.Demand, Flags=SecurityPermissionFlag.SerializationFormatter )]
		public override void GetObjectData( SerializationInfo info, StreamingContext context )
		{
			base.GetObjectData( info, context );

			// ControlName falls back to the stored name while the control is unresolved, so a
			// layout saved before the control exists still keeps the name.
			if ( this.ControlName != null )
				Utils.SerializeProperty( info, "ControlName", this.ControlName );

			if ( this.ShouldSerializeFlyoutSize( ) )
				Utils.SerializeProperty( info, "FlyoutSize", this.flyoutSize );

			if ( this.ShouldSerializeOriginalControlBounds( ) )
				Utils.SerializeProperty( info, "OriginalControlBounds", this.originalControlBounds );

            // Only false is written; the deserialization constructor assumes true when the entry
            // is absent.
            if (false == this.pinned)
                Utils.SerializeProperty(info, "Pinned", this.pinned);

			if ( this.isMdiChild != DockableControlPane.IsMdiChildDefault )
				Utils.SerializeProperty( info, "IsMdiChild", this.isMdiChild );

			if ( this.mdiChildIcon != null )
				Utils.SerializeProperty( info, "MdiChildIcon", this.mdiChildIcon );
		}
		
		#endregion GetObjectData

		#region Pin/Unpin

		/// <summary>
		/// Undoes the unpinning of the pane
		/// </summary>
		public override void Pin( )
		{
            // This is read before pinning changes the layout. The saved value decides whether the
            // pane is reactivated at the end.
            bool activePane = this.IsActive;

			base.Pin();

			if ( this.Manager != null )
				this.Manager.PinPane( this );

            // The field is set directly, because the Pinned setter would call Pin again.
            this.pinned = true;

            // The tab is put back into the parent's tab list if it is not there. The Contains
            // check keeps it from being listed twice.
            if ( this.Parent != null && !this.Parent.TabInfo.Tabs.Contains( this.Tab ) )
                this.Parent.TabInfo.Tabs.Add( this.Tab );

			// A closed pane stays hidden after pinning.
			if (!this.Closed)
				this.Show();

            if ( activePane )
                this.Activate();

			// This is raised last, so listeners see the final pinned, shown and active state.
			this.NotifyPropChange( PropertyIds.Pinned );
		}

		/// <summary>
		/// Unpins the associated pane
		/// </summary>
		public override void Unpin( )
		{
			base.Unpin();

            // You can't unpin an MDI child form
            if ( this.IsMdiChild )
				throw new NotSupportedException("A pane whose 'IsMdiChild' is true cannot be unpinned.");

			if ( this.Manager != null )
				this.Manager.UnpinPane( this );

            // The field is set directly, because the Pinned setter would call Unpin again.
            this.pinned = false;

			this.NotifyPropChange( PropertyIds.Pinned );
		}

		#endregion Unpin

		#region ToString

		/// <summary>
		/// Returns a string representative of the instance.
		/// </summary>
		/// <returns>A string representative of the instance.</returns>
		public override string ToString( )
		{
            bool unpinned = !this.Pinned;
            bool hasKey = this.Key != null && this.Key.Length > 0;
            bool hasControl = this.Control != null;

            string unpinnedState = string.Empty;
            
            if ( unpinned )
                unpinnedState = Shared.SR.GetString( "DockableControlPaneUnpinnedState" );


            // The branches run from most to least detail over the three flags. For example, a
            // control named "textBox1" with key "Output", unpinned, gives "DockableControlPane
            // (textBox1) - Output [" plus the localized state plus "]".
            if ( hasControl && unpinned && hasKey )
                return string.Format( "DockableControlPane ({0}) - {1} [{2}]", Control.Name, Key, unpinnedState );
            else if ( hasControl && unpinned )
                return string.Format( "DockableControlPane ({0}) [{1}]", Control.Name, unpinnedState );
            else if ( hasControl && hasKey )
                return string.Format( "DockableControlPane ({0}) - {1}", Control.Name, Key );
            else if ( unpinned && hasKey )
                return string.Format( "DockableControlPane - {0} [{1}]", Key, unpinnedState );
            else if ( hasControl )
                return string.Format( "DockableControlPane ({0})", Control.Name );
            else if ( unpinned )
                return string.Format( "DockableControlPane [{0}]", unpinnedState );
            else
                return "DockableControlPane";
		}

		#endregion ToString
		#endregion Public Methods

		#region Internal Methods

		#region InitControl

		/// <summary>
		/// Called when a Manager is (or should be) associated with this object.
		/// </summary>
		/// <param name="manager">The instance of UltraDockManager that should be associated with this object.</param>
		protected internal override void InitControl( UltraDockManager manager )
		{
			// Re-initializing with the same manager does nothing, so repeated calls from the
			// collection do not hook the control twice.
			if ( manager == this.Manager )
				return;

			// The control is handed back while the previous manager is still set, because the
			// unhook needs it.
			if ( manager == null )
				this.UnhookContainedControl();

			base.InitControl (manager);

            // A pane docked in a dock area is forced pinned and not an MDI child. isMdiChild is
            // set directly so that Manager.ToggleMdiChildState is not called.
            if (this.DockAreaPane != null && this.DockedState == DockedState.Docked )
            {
                this.Pinned = true; 
				this.isMdiChild = false;
            }

			// With a manager, the control is moved into the container. With a null manager, the
			// control is handed back to its earlier parent.
			if ( this.Manager != null )
				this.HookContainedControl();
			else
				this.UnhookContainedControl();

            // IsActive returns false when Manager is null, so Manager is set whenever this call
            // runs.
            if ( this.IsActive )
                this.Manager.NotifyPossibleActivePaneChange( );
		}
		
		#endregion

		#region CanParent

		/// <summary>
		/// Returns a boolean indicating if this instance can contain the given pane.
		/// This is called to determine whether a given pane may be added to this instance.
		/// </summary>
		/// <param name="pane">The pane to check.</param>
		/// <returns>true if the pane can participate in a group with this pane.</returns>
		protected internal override bool CanParent( DockablePaneBase pane )
		{
			// Currently, we won't let any other panes be parented underneath us.
			return false;
		}

		#endregion CanParent

		#region DirtyUIElement

		protected internal override void DirtyUIElement()
		{
			base.DirtyUIElement();

			IUltraControlElement container = this.Container;
			if (container != null && container.MainUIElement != null)
				container.MainUIElement.DirtyChildElements(true);
		}

		#endregion // DirtyUIElement

		#region InvalidateUIElement

		protected internal override void InvalidateUIElement()
		{
			base.InvalidateUIElement();

			if (this.Container != null && this.Container.MainUIElement != null)
				this.Container.MainUIElement.Invalidate();
		}

		#endregion // InvalidateUIElement

		#region HideControls

		protected internal override void HideControls( )
		{
			// A pinned container is moved far off-screen to the left rather than made invisible.
			// Unpinned containers are not moved here.
			if (this.Container != null && this.Pinned)
				this.Container.Left = -10000;
		}

		#endregion HideControls

		#region CreateNewPane

		/// <summary>
		/// This gives the base class a new, empty pane of this same type.
		/// </summary>
		protected internal override DockablePaneBase CreateNewPane( )
		{
			return new DockableControlPane();
		}

		#endregion CreateNewPane

		#region InitializeFrom

		protected internal override void InitializeFrom( DockablePaneBase source, PropertyCategories categories )
		{
			// Zero categories means there is nothing to copy, so even the base state is left
			// untouched.
			if ( categories == 0 )
				return;

			base.InitializeFrom( source, categories );

			DockableControlPane controlPane = source as DockableControlPane;

			// If the source is another pane type, only the base properties are copied.
			if ( controlPane == null )
				return;

			if (( PropertyCategories.General & categories ) != 0)
			{
                // Only the name is copied, not the control. The Control getter looks the control
                // up once a manager is present. The fields are set directly, so no pin, unpin or
                // notification runs.
                this.controlName = controlPane.ControlName;
	
				this.flyoutSize = controlPane.FlyoutSize;
				this.originalControlBounds = controlPane.originalControlBounds;
				this.pinned = controlPane.Pinned;
				
			}
		}


		#endregion InitializeFrom

		#region InitializePinnedState
		/// <summary>
		/// This sets only the field; Pin, Unpin and change notification are not run.
		/// </summary>
		internal void InitializePinnedState(bool pinnedState)
		{
			this.pinned = pinnedState;
		}
		#endregion //InitializePinnedState

		#endregion Internal Methods

        #region Private Methods

		#region Container Events
        #region OnControlFocusChanged
        
		/// <summary>
        /// Fired when the Focus for the Control changes
        /// </summary>
        /// <param name="sender">The object which fired this event.</param>
        /// <param name="e">The arguments.</param>
        private void OnControlFocusChanged( object sender, System.EventArgs e )
        {
            if (this.Manager != null)
                this.Manager.NotifyPossibleActivePaneChange();
        }
		
		#endregion OnControlFocusChanged

		#region OnContainerEnter

		/// <summary>
		/// Fired when the Container Enters the child Control.
		/// </summary>
        /// <param name="sender">The object which fired this event.</param>
        /// <param name="e">The arguments.</param>
        private void OnContainerEnter( object sender, System.EventArgs e )
        {
            // The flag is exposed through EnteredContainer.
            this.enteredContainer = true;

            if (this.Manager != null)
                this.Manager.NotifyPossibleActivePaneChange();
        }
		
		#endregion OnContainerEnter

		#region OnContainerLeave

		/// <summary>
		/// Fired when the Container Leaves the child Control.
		/// </summary>
        /// <param name="sender">The object which fired this event.</param>
        /// <param name="e">The arguments.</param>
        private void OnContainerLeave( object sender, System.EventArgs e )
        {
            this.enteredContainer = false;

            if (this.Manager != null)
                this.Manager.NotifyPossibleActivePaneChange();
        }
		
		#endregion OnContainerLeave        
		#endregion Container Events

        #region HookContainer()
        
		/// <summary>
        /// Hooks up events on the Container.
        /// </summary>
        private void HookContainer( )
        {
            // No container yet means nothing to hook; the Container setter calls this again once
            // one is assigned.
            if ( null == this.container )
                return;

            // The Enter/Leave events are not hooked at design time
            bool hookDesignerEvents = this.Manager == null || !this.Manager.IsDesignMode;
			//
            if (hookDesignerEvents)
            {
                // UnhookContainer uses the same design-mode test, so every handler added here is
                // removed there.
                this.container.Enter += this.ContainerEnterHandler;
                this.container.Leave += this.ContainerLeaveHandler;
            }

			// The window uses this back-reference to reach its pane.
			this.container.ControlPane = this;
		}
		
		#endregion HookContainer
        
		#region UnhookContainer()

		/// <summary>
        /// Unhooks events on the Container.
        /// </summary>
        private void UnhookContainer( )
        {
			if ( null == this.container )
				return;

            // See note above in HookContainer
			//
            bool unhookDesignerEvents = this.Manager == null || !this.Manager.IsDesignMode;
            //
            if (unhookDesignerEvents)
            {
                this.container.Enter -= this.ContainerEnterHandler;
                this.container.Leave -= this.ContainerLeaveHandler;
            }

			// The control is returned to its earlier parent before the container link is cleared.
			this.UnhookContainedControl( );

			if ( null != this.container )
				this.container.ControlPane = null;
		}
		
		#endregion UnhookContainer				

		#region Container
		/// <summary>
		/// Gets or sets the Container to use.
		/// </summary>
		internal DockableWindow Container
		{
			get { return this.container; }
			set
			{
                // Assigning the same container again would otherwise unhook and reparent the
                // control for nothing.
                if (this.container == value)
                    return;

				// The order matters: unhook the old container (which also returns the control),
				// switch, hook the new container, then move the control into it.
				this.UnhookContainer();
				this.container = value;
				this.HookContainer();
				this.HookContainedControl();
			}
		}
		#endregion Container
        
        #region ControlName
        
		/// <summary>
        /// Gets the Name of the current Control.
        /// </summary>
        internal string ControlName { get {	return this.Control == null ? this.controlName : this.Control.Name; } }
		
		#endregion ControlName

		#region ContainingControl

		protected internal override DockControlBase ContainingControl
		{
			get { return this.Container; }
		}

		#endregion // ContainingControl

		#region ContainerEnterHandler
		/// <summary>
		/// Gets a cached instance of the event handler for the Enter event
		/// </summary>
		private System.EventHandler ContainerEnterHandler
		{
			get
			{
				// The handler is created once and cached, so the same instance is used for adding
				// and removing.
				if (null == this.containerEnterHandler)
					this.containerEnterHandler = new System.EventHandler(this.OnContainerEnter);

				return this.containerEnterHandler;
			}
		}
		#endregion ContainerEnterHandler
		
		#region ContainerLeaveHandler
		/// <summary>
		/// Gets a cached instance of the event handler for the Leave event
		/// </summary>
		private System.EventHandler ContainerLeaveHandler
		{
			get
			{
				if (null == this.containerLeaveHandler)
					this.containerLeaveHandler = new System.EventHandler(this.OnContainerLeave);

				return this.containerLeaveHandler;
			}
		}
		#endregion
		
		#region ControlFocusChangeHandler

		/// <summary>
		/// Gets a cached instance of the event handler for when the Focus changes.
		/// </summary>
		private System.EventHandler ControlFocusChangeHandler
		{
			get
			{
				if (null == this.controlFocusChangeHandler)
					this.controlFocusChangeHandler = new System.EventHandler(this.OnControlFocusChanged);

				return this.controlFocusChangeHandler;
			}
		}
		#endregion
        
        #region PropertyChanged
        
		/// <summary>
        /// Called when a property of this instance changes.
        /// </summary>
        /// <param name="propId">The ID of the property that changed.</param>
        protected override void PropertyChanged( PropertyIds propId )
        {
			switch ( propId )
			{
                case PropertyIds.Closed:
                {
                    // Keep the Container visibility in synch with this
                    // instance's Visible property.
                    Control container = this.Container;

                    // MDI-child panes are skipped; their container visibility is not driven from
                    // here.
                    if (container != null && this.IsMdiChild == false)
                        container.Visible = this.IsVisible;

                    // Restore the pinned state
                    this.Pinned = DockableControlPane.PinnedDefault;
                    break;
                }

                case PropertyIds.Pinned:
                    // Unpinning a closed pane reopens it.
                    if (!this.Pinned && this.Closed)
                        // Call through to the correct Closed property
                        this.Closed = false;
                    break;
			}

			// The base runs after the container has been synced, so its notification sees the
			// updated state.
			base.PropertyChanged (propId);
        }
		
		#endregion PropertyChanged

		#region HookContainedControl

		/// <summary>
		/// Hooks up events and instance data for the contained control.
		/// </summary>
		private void HookContainedControl()
		{
            // Nothing happens until a control, a manager and a container all exist; the Control
            // getter and setter, the Container setter and InitControl each retry.
            if (this.Control != null && this.Manager != null && this.Container != null)
            { 
                // Cache the previous container so that if we get cleared out
                // later on because of our parent being changed, we will be
                // able to re-parent properly. Only keep track of it if the
                // control's parent is not a DockControlBase.
                Control controlParent = this.Manager.GetParent(this.Control);

                // A parent that is already a dock control belongs to this component. Remembering
                // it would later send the control back into a dock window rather than its own
                // host.
                if (!(controlParent is DockControlBase))
                {
                    this.previousContainer = controlParent;
                }

                // Reparent the Control
                this.Manager.ReparentControl( this.Control, this.Container );

                // If this is the active control notify managaer so that it can
                // update the active pane setting if needed
                //
                if (this.IsActive)
                    this.Manager.NotifyPossibleActivePaneChange();

                // Hook up the Control
                if (!this.Manager.IsDesignMode)
                {
					// Focus and dispose handlers are added only at run time.
					// UnhookContainedControl uses the same test to remove them.
					this.Control.GotFocus += this.ControlFocusChangeHandler;
					this.Control.LostFocus += this.ControlFocusChangeHandler;
					this.Control.Disposed += new EventHandler( this.OnControlDisposed );
                }
            }
		}
		
		#endregion HookContainedControl

        #region UnhookContainedControl
        
		/// <summary>
        /// Unhooks events and instance data for the contained Control.
        /// </summary>
        private void UnhookContainedControl()
        {
            if (null != this.Control && null != this.Manager)
            {
                // Unhook from events as we need to detach from the control
				// whose event handlers we raised.

                if (this.Manager.IsDesignMode == false)
                {
                    this.Control.GotFocus -= this.ControlFocusChangeHandler;
                    this.Control.LostFocus -= this.ControlFocusChangeHandler;
                    // A new delegate for the same target and method compares equal, so this
                    // removes the one added in HookContainedControl.
                    this.Control.Disposed -= new EventHandler( this.OnControlDisposed );
                }

				// A disposed or disposing control is neither reparented nor given back its bounds.
				if (!this.Control.IsDisposed && !this.Control.Disposing)
				{
					// Was there a previous container?
					if (null != this.previousContainer)
					{
						this.Manager.ReparentControl( this.Control, this.previousContainer );
					}
					else
						this.Manager.ReparentControl( this.Control, this.Manager.HostControl );

					// ...And restore it's original location.
					if (!this.originalControlBounds.IsEmpty)
						this.Control.Bounds = this.originalControlBounds;
				}
            }
        }
		
		#endregion UnhookContainedControl

		#region OnControlDisposed

		/// <summary>
		/// Removes the associated instance of DockableControlPane from the DockableControlPanesCollection.
		/// </summary>
		/// <param name="sender">The object which fired this event.</param>
		/// <param name="e">The arguments.</param>
		private void OnControlDisposed(object sender, System.EventArgs e)
		{
			// While the manager is disposing, panes are left in the collection and not removed one
			// by one.
			if ( this.Manager != null && !this.Manager.IsDisposing )
                this.Manager.ControlPanes.Remove( this );
		}
		#endregion OnControlDisposed
		#endregion Private Methods

		#region Public Properties

        #region Control

        /// <summary>
		/// Gets or sets the Windows Forms control associated with this pane.
		/// </summary>
		/// <remarks>
		/// <p class="body">
		/// The contents of this property represent any Windows Forms control that will be
		/// displayed when this pane is active. If this instance is associated with an instance of <see cref="UltraDockManager"/>,
		/// the control will be made a sibling of <see cref="UltraDockManager"/>'s <see cref="UltraDockManager.HostControl"/>.
		/// </p>
		/// </remarks>
		[LocalizedDescription( "LD_DockableControlPane_P_Control")]
		[LocalizedCategory( "LC_Appearance" )]
		[TypeConverter(typeof(Design.ControlPaneControlConverter))]
		[DefaultValue((string)null)]
		[MergableProperty(false)]
		public System.Windows.Forms.Control Control
		{
			get
			{
				// A deserialized pane holds only a name. The first read after a manager is present
				// looks the control up and hooks it.
				if (this.control == null &&
					this.controlName != null && this.Manager != null)
				{
					this.control = Manager.GetControlFromName( this.controlName, false );

					if (null != this.control)
					{
						// In case the ControlName had a path preceeding it, we need to update that here
						this.controlName = control.Name;
						// Hooking here means the first read of Control can reparent the control
						// and add its handlers.
						this.HookContainedControl();
					}
				}
				
				return this.control;
			}
			set
			{
				// Assigning the same instance changes nothing.
				if (this.control == value )
					return;

                // Keep track of whether we're allowed to modify the bounds
                // of the control when reparenting
                bool canModifyBounds = value != null && !IsBeingRepositioned;

                // Temporarily prevent the pane from repositioning itself after we
                // reparent the control (e.g. UnhookContainedControl() and
                // HookContainedControl())
                if ( canModifyBounds )
                    this.IsBeingRepositioned = true;

                // Clean up the current control pane
                this.UnhookContainedControl();

                // The old control was unhooked above, so it is already back with its earlier
                // parent and bounds before the reference is replaced.
                this.control = value;

                if (null != value)
                {
                    this.controlName = value.Name;
                    // These bounds are captured before HookContainedControl reparents the control,
                    // so they are the bounds in its original parent.
                    this.originalControlBounds = value.Bounds;
                }
                else
				{
					this.controlName = null;

					this.originalControlBounds = Rectangle.Empty;
				}

                // Reenable repositioning the pane
                if ( canModifyBounds )
                    this.IsBeingRepositioned = false;

				// Hooking does nothing until both a manager and a container exist.
				this.HookContainedControl();

                this.PropertyChanged( PropertyIds.Control );
			}
		}
		#endregion Control

		#region IsActive

		[ Browsable( false ),
		  DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public override bool IsActive
		{
			get
			{
                // Validation checks
                if ( null == this.Control || 
                    this.Control.Disposing ||
                    null == this.Manager )
                    return false;			

                return this.Manager.IsActivePane( this );               
			}
		}

		#endregion IsActive

		#region IsUnpinned

		internal protected override bool IsUnpinned
		{
			get
			{
				return !this.Pinned;
			}
		}
		#endregion //IsUnpinned

        #region IsVisible

        [Browsable( false ),
        DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
        public override bool IsVisible
        {	
            get
            {
                // We are not visibile if we don't have a parent, we are closed 
				// or a DockArea could not be found.
				//
                if ( null == this.Manager
					|| this.Closed
					|| this.IsAncestorClosed
					|| null == this.DockAreaPane )
                    return false;

                if ( null == this.Parent )
                    return false;

                // If the tab is unpinned, we are not visible
                if (this.DockedState == DockedState.Docked && this.IsUnpinned)
                    return false;

				// A docked MDI-child pane is shown as a form, not inside its dock area.
				if (this.DockedState == DockedState.Docked && this.IsMdiChild)
					return false;

                return true;
            }
		}

		#endregion IsVisible

		#region FlyoutSize
		
		/// <summary>
		/// Gets or sets the size that the Control should be when it is flying out.
		/// </summary>
		/// <remarks>
		/// <p class="body">
		/// This property allows you to specify a size for the Control when it is flying out. 
		/// </p>
		/// </remarks>
		[LocalizedDescription("LD_DockableControlPane_P_FlyoutSize")]
		[LocalizedCategory("LC_Appearance")]
		public System.Drawing.Size FlyoutSize
		{
			get { return this.flyoutSize; }

			set
			{
				this.flyoutSize  = value;
			}
		}

		/// <summary>
		/// Returns true if the Flyout property has been set to a non-default value.
		/// </summary>
		/// <returns>True if the property value has been changed from its default value.</returns>
		protected bool ShouldSerializeFlyoutSize()
		{
			return this.flyoutSize != DockableControlPane.FlyoutSizeDefault;
		}
		/// <summary>
		/// Reinitializes the Flyout property to its default value. 
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetFlyoutSize()
		{
			this.FlyoutSize = DockableControlPane.FlyoutSizeDefault;			
		}
		#endregion FlyoutSize
        
		#region OriginalControlBounds

		/// <summary>
		/// Gets or sets the control's original bounds.
		/// </summary>
		[Browsable(false)]
		public Rectangle OriginalControlBounds
		{
			get { return this.originalControlBounds; }
			set { this.originalControlBounds = value; }
		}

		/// <summary>
		/// Returns true if a control or a control name is associated with this pane.
		/// </summary>
		/// <returns>True if the original control bounds should be serialized.</returns>
		protected bool ShouldSerializeOriginalControlBounds()
		{
			// Bounds only matter when there is a control to restore, so they are saved only when a
			// control or a control name exists.
			return this.control != null || this.controlName != null;
		}
		#endregion OriginalControlBounds

		#region IsFlyoutPaneDisplayed

        [Browsable(false)]
        public bool IsFlyoutPaneDisplayed
        {
            get
            {
                if (this.Manager == null)
                    return false;

                return this.Manager.IsFlyoutPane(this);
            }
        }
        #endregion IsFlyoutPaneDisplayed

        #region Pinned

        /// <summary>
        /// Gets or sets whether the pane is pinned.
        /// </summary>
        /// <remarks>
        /// <p class="body">  If this pane is pinned, it appears as a normal tab in a tab group.
        /// If this tab is unpinned, it appears as a tab in the child DockArea of the AutoHide
        /// Container that corresponds to the TabOrientation of the layout for this Tab.
        /// </p>
        /// </remarks>
        [LocalizedCategory("LC_Appearance")]
        [DefaultValue(DockableControlPane.PinnedDefault)]
        [LocalizedDescription("LD_DockableControlPane_P_Pinned")]
        public bool Pinned
        {
            get
            {
                if (this.Manager != null)
				{ 
					bool foundContainingPane = this.DockAreaPane != null;
				}

                return this.pinned;
            }
            set
            {
                if (this.pinned == value)
                    return;

				// Without a manager the value is only stored; Pin and Unpin need the manager.
				// InitControl later forces docked panes back to pinned.
				if ( this.Manager == null )
				{
					this.pinned = value;
					return;
				}
					
                if (value)
					this.Pin();
                else
					this.Unpin();
            }
        }
		#endregion Pinned

		#region IsMdiChild

		/// <summary>
		/// Gets a value that indicates whether the pane should be displayed in an MDI child <see cref="Form"/>.
		/// </summary>
		/// <remarks>
		/// <b>Note:</b> The <see cref="UltraDockManager"/> must be associated with a Form whose <see cref="Form.IsMdiContainer"/> property is set to true.
		/// </remarks>
		[LocalizedDescription("LD_DockableControlPane_P_IsMdiChild")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue(DockableControlPane.IsMdiChildDefault)]
		public bool IsMdiChild
		{
			get
			{
				// Without a manager the stored value is reported as it is. With a manager that
				// cannot create MDI children, false is reported, but the field keeps its value.
				if ( null == this.Manager )
					return this.isMdiChild;

				if ( false == this.Manager.CanCreateMdiChildForms )
					return false;

				return this.isMdiChild;
			}

			set
			{
				// This compares with the getter, so under such a manager a stored true counts as
				// false.
				if (value == this.IsMdiChild)
					return;

				if (this.Manager == null)
					this.isMdiChild = value;
				else 
				{
					if ( false == this.Manager.CanCreateMdiChildForms )
						throw new NotSupportedException("The owning 'UltraDockManager' must be associated with a Form whose 'IsMdiContainer' is set to true");

					// The manager returns the state it actually reached, and that is what gets
					// stored, which may differ from the value requested.
					this.isMdiChild = this.Manager.ToggleMdiChildState( this, value );
				}

				this.NotifyPropChange( PropertyIds.IsMdiChild );
			}
		}
		#endregion IsMdiChild

		#region EnteredContainer
		internal bool EnteredContainer
		{
			get { return this.enteredContainer; }
		}
		#endregion	// EnteredContainer

		#region ContainsFocus
        internal bool ContainsFocus
        {
			get
			{
				if (null != this.container)
					return this.container.ContainsFocus;

				return false;
			}
        }
		#endregion // ContainsFocus

		#region MdiChildIcon

		/// <summary>
		/// Gets or sets the System.Drawing.Icon that should be displayed in an MDI child Form's non-client area. 
		/// </summary>
		/// <remarks>
		/// <b>Note:</b> This property only applies if the control pane is an MDI child (<see cref="IsMdiChild"/> is true).
		/// </remarks>
		[LocalizedDescription("LD_DockableControlPane_P_MdiChildIcon")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue((string)null)]
		public System.Drawing.Icon MdiChildIcon
		{
			get { return this.mdiChildIcon; }
			set
			{
				if (this.mdiChildIcon == value)
					return;

				this.mdiChildIcon = value;

				this.NotifyPropChange(PropertyIds.MdiChildIcon);
			}
		}
		#endregion // MdiChildIcon

		#region Related to imlementation of ISerializable
		
		void ISerializable.GetObjectData( SerializationInfo info, StreamingContext context )
		{
			// The explicit interface method forwards to the public virtual one, so overrides in
			// subclasses apply.
			this.GetObjectData( info, context );
		}

		#endregion // Related to imlementation of ISerializable

		#endregion Public Properties
    }
}
