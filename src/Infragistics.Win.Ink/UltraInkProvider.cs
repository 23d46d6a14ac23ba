#region Using directives

using System;
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using Infragistics.Win.UltraWinMaskedEdit;
using Infragistics.Win.Ink;
using System.Drawing;
using System.Drawing.Design;

#endregion // Using directives

namespace Infragistics.Win.Ink
{
	#region UltraInkProvider

	/// <summary>	
	/// Provides Ink supports to the embeddable editors.
	/// </summary>
	/// 
	[UltraLicense( "UltraInkProvider" )]
	[LicenseProvider( typeof( UltraLicenseProvider ) )]
	[ToolboxBitmap( typeof( UltraInkProvider ) )]
	[ToolboxItemFilter( "System.Windows.Forms", ToolboxItemFilterType.Allow )]

	[DefaultProperty( "InputMode" )]
	[DefaultEvent( "PenInputPanelDroppingDown" )]
	public class UltraInkProvider : UltraComponentControlManagerBase, 
									Infragistics.Shared.IUltraLicensedComponent,
									IInkProvider,
									IImageListProvider, 
									ISelectionManager,
									ISupportInitialize
	{
		#region Constructors

		/// <summary>
		/// UltraInkProvider constructor
		/// </summary>		
		public UltraInkProvider()
			: base()
		{
			try
			{
				// When validation fails because the license file is missing, license stays null
				// and construction still succeeds.
				this.license = System.ComponentModel.LicenseManager.Validate(typeof(UltraInkProvider), this) as UltraLicense;
			}
			catch (System.IO.FileNotFoundException)
			{
				// License file could not be located. Design environment may not be
				// installed properly.
			}

		}

		/// <summary>
		/// Creates an new instance of UltraInkProvider associated with a IContainer.
		/// </summary>
		public UltraInkProvider( System.ComponentModel.IContainer container ) : this()
		{
			// A null container is allowed, and the component is then simply left unsited.
			if ( null != container )
				container.Add( this );
		}

		#endregion // Constructors
		
		#region Designer Methods Region

		/// <summary>
		/// Returns version information for this component
		/// </summary>
		[
		DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ),
		ParenthesizePropertyName( true )
, Editor(typeof(Infragistics.Shared.AboutDialogEditor), typeof(UITypeEditor))
		,DesignOnly(true)
		, LocalizedDescription("LD_UltraInkProvider_P_About")
		, LocalizedCategory("LC_Design")
		,EditorBrowsable(EditorBrowsableState.Never)
		]
		public object About
		{
			get
			{
				// This property exists only to show the about editor in the designer and carries
				// no value.
				return null;
			}
		}
		#endregion 

		#region IUltraLicensedComponent Members

		Infragistics.Shared.UltraLicense Infragistics.Shared.IUltraLicensedComponent.License
		{
		    get { return this.license; }
		}

		#endregion

		#region Events

		private static readonly object EVENT_PENINPUTPANELDROPPINGDOWN = new object( );
		
		private static readonly object EVENT_PENINPUTPANELCLOSEDUP = new object( );
		
		// Events

		/// <summary>
		/// Invoked when the InkProvider is about to Drop down the PenInputPanel.
		/// </summary>
		[ LocalizedDescription("LD_UltraInkProvider_E_PenInputPanelDroppingDown") ]
		public event PenInputPanelDroppingDownEventHandler PenInputPanelDroppingDown
		{
			add { this.Events.AddHandler( UltraInkProvider.EVENT_PENINPUTPANELDROPPINGDOWN, value ); }
			remove { this.Events.RemoveHandler( UltraInkProvider.EVENT_PENINPUTPANELDROPPINGDOWN, value ); }
		}
		
		/// <summary>
		/// Invoked when the InkProvider is about to Close Up the PenInputPanel.
		/// </summary>
		[ LocalizedDescription("LD_UltraInkProvider_E_PenInputPanelClosedUp") ]
		public event PenInputPanelClosedUpEventHandler PenInputPanelClosedUp
		{
			add { this.Events.AddHandler( UltraInkProvider.EVENT_PENINPUTPANELCLOSEDUP, value ); }
			remove { this.Events.RemoveHandler( UltraInkProvider.EVENT_PENINPUTPANELCLOSEDUP, value ); }
		}

		/// <summary>
		/// Raises the PenInputPanelDroppingDown event.
		/// </summary>
		/// <param name="e">Instance of PenInputPanelDroppingDownEventArgs.</param>
		/// <seealso cref="PenInputPanelDroppingDown"/>
		/// <seealso cref="PenInputPanelDroppingDownEventArgs"/>
		/// <remarks>If you override this method, you must call the base class 
		/// OnPenInputPanelDroppingDown method to ensure that the PenInputPanelDroppingDown event is fired so 
		/// that user attached event handlers will receive notification of the event.</remarks>
		protected virtual void OnPenInputPanelDroppingDown( PenInputPanelDroppingDownEventArgs e )
		{
			// Null arguments are rejected before any handler runs.
			if ( null == e )
			{
				throw new System.ArgumentException( "Invalid event arguments!" );
			}

			PenInputPanelDroppingDownEventHandler eventHandler = (PenInputPanelDroppingDownEventHandler)this.Events[UltraInkProvider.EVENT_PENINPUTPANELDROPPINGDOWN];
			if ( eventHandler != null )
				eventHandler( this, e );
		}

		/// <summary>
		/// Raises the PenInputPanelClosedUp event.
		/// </summary>
		/// <param name="e">Instance of PenInputPanelClosedUpEventArgs.</param>
		/// <seealso cref="PenInputPanelClosedUp"/>
		/// <seealso cref="PenInputPanelClosedUpEventArgs"/>
		/// <remarks>If you override this method, you must call the base class 
		/// OnPenInputPanelClosedUp method to ensure that the PenInputPanelClosedUp event is fired so 
		/// that user attached event handlers will receive notification of the event.</remarks>
		protected virtual void OnPenInputPanelClosedUp( PenInputPanelClosedUpEventArgs e )
		{
			if ( null == e )
			{
				throw new System.ArgumentException( "Invalid event arguments!" );
			}

			PenInputPanelClosedUpEventHandler eventHandler = (PenInputPanelClosedUpEventHandler)this.Events[UltraInkProvider.EVENT_PENINPUTPANELCLOSEDUP];
			if ( eventHandler != null )
				eventHandler( this, e );
		}
		
		internal void FireEvent( UltraInkProviderEventIds id, EventArgs e )
		{
			// Check whether the id is any member of the enum.
			if ( Enum.IsDefined( typeof( UltraInkProviderEventIds ), id ) == false )
				return;

			// Use the EventManager to decide whether the event may be fired.
			//
			if ( ! this.EventManager.CanFireEvent( id ) )
				return;

			// The in-progress count is raised around the dispatch, and the finally block lowers it
			// even if a handler throws. This is what lets the event manager tell whether an event
			// is currently firing.
			this.EventManager.IncrementInProgress( id );

			try
			{
				switch ( id )
				{
					// The `as` cast yields null for mismatched args, and the On* method then
					// throws.
					case UltraInkProviderEventIds.PenInputPanelDroppingDown:	this.OnPenInputPanelDroppingDown( e as PenInputPanelDroppingDownEventArgs ); break;
				
					case UltraInkProviderEventIds.PenInputPanelClosedUp:		this.OnPenInputPanelClosedUp( e as PenInputPanelClosedUpEventArgs ); break;
				}
			}
			finally
			{
				this.EventManager.DecrementInProgress( id );
			}
		}

		#endregion // Events

		#region Methods

		#region ChangeControlsEnabledState

		/// <summary>
		/// Changes the enabled state of the child controls.
		/// </summary>
		protected override void ChangeControlsEnabledState()
		{
			// do nothing for now
		}

		#endregion //ChangeControlsEnabledState

		#region ChangeControlsVisibleState

		/// <summary>
		/// Changes the visible state of the child controls.
		/// </summary>
		protected override void  ChangeControlsVisibleState()
		{
			// do nothing for now
		}

		#endregion //ChangeControlsVisibleState

		#region DirtyChildElements

		/// <summary>
		/// Override method that is called when the child elements need to be reloaded.
		/// </summary>
		protected override void DirtyChildElements()
		{
			// The base class's request to reload child elements applies only to a panel that is
			// currently shown, and no repaint is forced.
			this.DirtyPenInputPanelChildElements(false);
		}

		#endregion //DirtyChildElements

		#region Dispose

		/// <summary>
		/// Disposes of the control resources
		/// </summary>
		/// <param name="disposing">indicates whether the control is being disposed</param>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				// The provider is unregistered before the panel is torn down, so the manager no
				// longer asks a disposed provider for buttons.
				if (this.containingControl != null)
					InkProviderManager.UnRegisterInkProvider(this.containingControl);

				if (this.defaultInkEditorPopupButtonImage != null)
				{
					this.defaultInkEditorPopupButtonImage.Dispose();
					this.defaultInkEditorPopupButtonImage = null;
				}
				if (this.inkEditorPopupButtonImageStream != null)
				{
					this.inkEditorPopupButtonImageStream.Close();
					this.defaultInkEditorPopupButtonImage = null;
				}

				if (this.penInputPanel != null)
				{
					// The panel's handlers are detached before the panel is disposed, so that late
					// requests from it cannot reach this provider.
					this.penInputPanel.OnCancelRequested -= this.OnPenInputPanelCancelRequested;
					this.penInputPanel.OnCommitRequested -= this.OnPenInputPanelCommitRequested;
					this.penInputPanel.Dispose();
					this.penInputPanel = null;
				}
			}

			base.Dispose(disposing);
		}

		#endregion //Dispose

		#region InvalidateControls

		/// <summary>
		/// Override method that is called when the child elements need to be invalidated.
		/// </summary>
		protected override void InvalidateControls()
		{
			if ( this.IsPenInputPanelCurrentlyVisible )
				this.penInputPanel.Invalidate( );
		}

		#endregion //InvalidateControls

		#region Site

		/// <summary>
		/// Gets or sets the component's ISite.
		/// </summary>
		public override ISite Site
		{
			get
			{
				return base.Site;
			}
			set
			{
				// The provider is unregistered from its form before the site is cleared, so the
				// manager drops it when the component is removed from the designer.
				if ( null == value && null != this.ContainingControl )
					InkProviderManager.UnRegisterInkProvider( this.containingControl );

				base.Site = value;

				// At design time the containing control comes from the designer host. Registration
				// waits until EndInit if the component is still initializing.
				if ( value != null && value.DesignMode )
				{
					this.containingControl = this.GetContainingControl( );

					if ( ! this.initializing )
						InkProviderManager.RegisterInkProvider( this as IInkProvider, this.ContainingControl );
				}
			}
		}

		#endregion // Site

		#region OnPropertyChanged

		/// <summary>
		/// Called when a property of the ultra control changes
		/// </summary>
		/// <param name="e">Instance of the PropertyChangedEventArgs class.</param>
		protected override void OnPropertyChanged( PropertyChangedEventArgs e )
		{
			base.OnPropertyChanged( e );

			// Property ids come from two enums: the provider's own and the base component's. Each
			// is handled in its own branch.
			if ( e.ChangeInfo.PropId is PropertyIds )
			{
				switch ( (PropertyIds)e.ChangeInfo.PropId )
				{
					case PropertyIds.Appearance:
					case PropertyIds.InputMode:
					case PropertyIds.InputModeSelectable:
					case PropertyIds.ShowGesturePanel:
					case PropertyIds.TextAreaAppearance:
						// Changes that affect the panel's layout dirty its child elements. That
						// has an effect only while the panel is shown.
						this.DirtyPenInputPanelChildElements( true );
						break;
					case PropertyIds.InkAreaAppearance:
						// Ink area and gesture panel appearances are also pushed to the panel
						// object. The panel is created on demand here if it does not exist yet.
						this.UltraPenInputPanel.OnInkProviderInkAreaAppearanceChanged( e.ChangeInfo );
						this.DirtyPenInputPanelChildElements( true );
						break;
					case PropertyIds.GesturePanelAppearance:
						this.UltraPenInputPanel.OnInkProviderGesturePanelAppearanceChanged( e.ChangeInfo );
						this.DirtyPenInputPanelChildElements( true );
						break;
					case PropertyIds.ShowInkButton:
						// The ink button lives on editors across the form, so every control in the
						// container is dirtied. Nothing happens when there is no containing
						// control.
						if ( this.ContainingControl != null )
							InkProviderManager.DirtyUltraControlElementsInContainer( this.ContainingControl, true );
						break;
				}
			}
			else if ( e.ChangeInfo.PropId is UltraComponentPropIds )
			{
				switch ( (UltraComponentPropIds)e.ChangeInfo.PropId )
				{
					case UltraComponentPropIds.Enabled:
					case UltraComponentPropIds.Visible:
						// Enabled and Visible change the button's size and state, so the editors
						// in the container are re-laid out.
						if ( this.ContainingControl != null )
							InkProviderManager.DirtyUltraControlElementsInContainer( this.ContainingControl, true );
						break;
				}
			}
		}

		#endregion
		
		#region OnSubObjectPropChanged

		/// <summary>
		/// Called when a sub object has notified of a property change
		/// </summary>
		/// <param name="propChangeInfo">The information about the source property change</param>
		protected void OnSubObjectPropChanged( PropChangeInfo propChangeInfo )
		{
			// If onSubObjectPropChanged got called before we were initialized
			// just ignore it. Doing so will get to clean this object in the
			// dispose method without worrying about initialization
			if ( this.Initialized )
			{
				// The sender is matched against each holder's root appearance, and only the first
				// match is forwarded. Only the main appearance also dirties the panel directly,
				// while the others rely on OnPropertyChanged reacting to the forwarded id.
				if ( this.HasAppearance && propChangeInfo.Source == this.appearanceHolder.RootAppearance )
				{
					this.NotifyPropChange( PropertyIds.Appearance, propChangeInfo );
					this.DirtyPenInputPanelChildElements( true );
					return;
				}
				if ( this.HasGesturePanelAppearance && propChangeInfo.Source == this.gesturePanelAppearanceHolder.RootAppearance )
				{
					this.NotifyPropChange( PropertyIds.GesturePanelAppearance, propChangeInfo );
					return;
				}
				if ( this.HasInkAreaAppearance && propChangeInfo.Source == this.inkAreaAppearanceHolder.RootAppearance )
				{
					this.NotifyPropChange( PropertyIds.InkAreaAppearance, propChangeInfo );
					return;
				}
				if ( this.HasTextAreaAppearance && propChangeInfo.Source == this.textAreaAppearanceHolder.RootAppearance )
				{
					this.NotifyPropChange( PropertyIds.TextAreaAppearance, propChangeInfo );

					return;
				}
				if ( this.HasMaskCharacterAppearance && propChangeInfo.Source == this.maskCharacterAppearanceHolder.RootAppearance )
				{
					this.NotifyPropChange( PropertyIds.MaskCharacterAppearance, propChangeInfo );
					return;
				}
				if ( this.HasActiveMaskCharacterAppearance && propChangeInfo.Source == this.activeMaskCharacterAppearanceHolder.RootAppearance )
				{
					this.NotifyPropChange( PropertyIds.ActiveMaskCharacterAppearance, propChangeInfo );
					return;
				}
				if ( this.HasInvalidMaskCharacterAppearance && propChangeInfo.Source == this.invalidMaskCharacterAppearanceHolder.RootAppearance )
				{
					this.NotifyPropChange( PropertyIds.InvalidMaskCharacterAppearance, propChangeInfo );
					return;
				}
			}
		}




		/// <summary>
		/// Internal handler for the SubObjectPropChanged event
		/// </summary>
		protected SubObjectPropChangeEventHandler SubObjectPropChangeHandler
		{
			get
			{
				// A single delegate instance is cached, so that the -= in the Appearances setter
				// and in ResetAppearances removes the same delegate that += added.
				if ( null == this.subObjectPropChangeHandler )
					this.subObjectPropChangeHandler = new SubObjectPropChangeEventHandler( this.OnSubObjectPropChanged );

				return this.subObjectPropChangeHandler;
			}
		}
		#endregion // OnSubObjectPropChanged

		#endregion // Methods

		#region Properties



		internal AppearanceHolder ActiveMaskCharacterAppearanceHolder
		{
			get
			{
				return this.activeMaskCharacterAppearanceHolder;
			}
		}

		/// <summary>
		/// Appearance for mask characters.
		/// </summary>
		[ LocalizedDescription("LD_UltraInkProvider_P_ActiveMaskCharacterAppearance") ]
		[ LocalizedCategory("LC_Appearance") ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]
		public Infragistics.Win.AppearanceBase ActiveMaskCharacterAppearance
		{
			get
			{
				if ( null == this.activeMaskCharacterAppearanceHolder )
				{
					this.activeMaskCharacterAppearanceHolder = new AppearanceHolder( );
					this.activeMaskCharacterAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				// The holder is pointed at the current Appearances collection on every access, so
				// it follows a collection that has been replaced or reset.
				this.activeMaskCharacterAppearanceHolder.Collection = this.Appearances;

				return this.activeMaskCharacterAppearanceHolder.Appearance;
			}
			set
			{
				// A set is applied when there is no holder yet, when the holder has no appearance,
				// or when the value differs. Setting the current appearance again is a no-op and
				// raises no change notification.
				if ( null == this.activeMaskCharacterAppearanceHolder ||
					!this.activeMaskCharacterAppearanceHolder.HasAppearance ||
					value != this.activeMaskCharacterAppearanceHolder.Appearance )
				{
					if ( null == this.activeMaskCharacterAppearanceHolder )
					{
						this.activeMaskCharacterAppearanceHolder = new AppearanceHolder( );
						this.activeMaskCharacterAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.activeMaskCharacterAppearanceHolder.Collection = this.Appearances;

					this.activeMaskCharacterAppearanceHolder.Appearance = value;
					this.NotifyPropChange( PropertyIds.ActiveMaskCharacterAppearance );
				}
			}
		}

		/// <summary>
		/// HasActiveMaskCharacterAppearance
		/// </summary>
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		[ Browsable( false ) ]
		public bool HasActiveMaskCharacterAppearance
		{
			get
			{
				return null != this.activeMaskCharacterAppearanceHolder && this.activeMaskCharacterAppearanceHolder.HasAppearance;
			}
		}

		/// <summary>
		/// Returns whether the appearance needs to be serialized (called by the code
		/// generator)
		/// </summary>
		/// <returns>Returns true if the designer has set this Appearance</returns>
		protected bool ShouldSerializeActiveMaskCharacterAppearance()
		{
			// An appearance is serialized only when one is set and the holder itself reports
			// content worth writing.
			return this.HasActiveMaskCharacterAppearance && this.activeMaskCharacterAppearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Resets the Appearance back to new (call this method from the property grid)
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetActiveMaskCharacterAppearance()
		{
			// Reset raises a change notification only when an appearance was set, so resetting an
			// unset appearance is silent.
			if ( this.HasActiveMaskCharacterAppearance )
			{
				this.activeMaskCharacterAppearanceHolder.Reset( );
				this.NotifyPropChange( PropertyIds.ActiveMaskCharacterAppearance );
			}
		}

		internal AppearanceHolder AppearanceHolder
		{
			get
			{
				return this.appearanceHolder;
			}
		}

		/// <summary>
		/// provides the ability to specify formatting/appearance related properties.
		/// </summary>
		/// <remarks>
		/// <p><seealso cref="AppearanceBase"/> <seealso cref="AppearancesCollection"/></p>		
		/// </remarks>
		[ LocalizedCategory("LC_Appearance") ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]
		[ LocalizedDescription("LD_UltraInkProvider_P_Appearance") ]
		public Infragistics.Win.AppearanceBase Appearance
		{
			get
			{
				if ( null == this.appearanceHolder )
				{
					this.appearanceHolder = new AppearanceHolder( );
					this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				this.appearanceHolder.Collection = this.Appearances;

				return this.appearanceHolder.Appearance;
			}
			set
			{
				if ( null == this.appearanceHolder || !this.appearanceHolder.HasAppearance ||
					value != this.appearanceHolder.Appearance )
				{
					if ( null == this.appearanceHolder )
					{
						this.appearanceHolder = new AppearanceHolder( );
						this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.appearanceHolder.Collection = this.Appearances;

					this.appearanceHolder.Appearance = value;
					
					this.NotifyPropChange( PropertyIds.Appearance );
				}
			}
		}

		/// <summary>
		/// For internal use by the designer
		/// </summary>
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		[ Browsable( false ) ]
		public bool HasAppearance
		{
			get
			{
				return null != this.appearanceHolder && this.appearanceHolder.HasAppearance;
			}
		}


		/// <summary>
		/// Returns whether the appearance needs to be serialized (called by the code
		/// generator)
		/// </summary>
		/// <returns>Returns true if the designer has set this Appearance</returns>
		protected bool ShouldSerializeAppearance()
		{
			return this.HasAppearance && this.appearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Resets the Appearance back to new (call this method from the property grid)
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetAppearance()
		{
			if ( this.HasAppearance )
			{
				this.appearanceHolder.Reset( );
				this.NotifyPropChange( PropertyIds.Appearance );
			}
		}

		/// <summary>
		/// Returns a collection of Appearance objects
		/// </summary>
		/// <remarks>
		/// <p><seealso cref="AppearanceBase"/> <seealso cref="Appearance"/></p>
		/// </remarks>
		[ LocalizedCategory("LC_Appearance") ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Content ) ]
		[ LocalizedDescription("LD_UltraInkProvider_P_Appearances") ]
		public Infragistics.Win.AppearancesCollection Appearances
		{
			get
			{
				if ( null == this.appearances )
				{
					this.appearances = new AppearancesCollection( this );
					this.appearances.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
				return this.appearances;
			}
			set
			{
				// Handlers move from the old collection to the new one, so that only the current
				// collection reports changes. Setting null detaches without attaching anything.
				if ( value != this.appearances )
				{
					if ( null != this.appearances )
						this.appearances.SubObjectPropChanged -= this.SubObjectPropChangeHandler;

					this.appearances = value;

					if ( null != this.appearances )
						this.appearances.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
			}
		}
		/// <summary>
		/// returns true if the appearances need to be serialized (called by the code
		/// generator).
		/// </summary>
		/// <returns>Returns true if the appearance needs to be serialized.</returns>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		protected bool ShouldSerializeAppearances()
		{
			// A collection is serialized only when it exists and holds at least one appearance.
			if ( null != this.appearances && this.appearances.Count > 0 )
				return true;

			return false;
		}

		/// <summary>
		/// Rests the Appearances. Called by the design time code generator.
		/// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
		public virtual void ResetAppearances( )
		{
		    // Resetting drops the collection after unhooking it. The next Appearances get creates
		    // a fresh, empty one.
		    if (null != this.appearances)
		    {
		        this.appearances.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
		        this.appearances = null;
		    }
		}

		/// <summary>
		/// The form associated with this instance of UltraInkProvider
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never), Browsable(false) ]
		public System.Windows.Forms.ContainerControl ContainingControl
		{
			get
			{
				return this.containingControl;
			}
			set
			{
				if ( value != this.containingControl )
				{
					// The old form is always unregistered first, so one provider is never
					// registered with two forms at once.
					if ( null != this.containingControl )
						InkProviderManager.UnRegisterInkProvider( this.containingControl );

					// At run time the provider is registered here only outside initialization.
					// During initialization EndInit performs the registration instead, and at
					// design time the Site setter does.
					if ( ! this.initializing && !this.DesignMode )
						InkProviderManager.RegisterInkProvider( this, value );	

					this.containingControl = value;
				}
			}
		}

		/// <summary>
		/// Indicates whether the ContainingControl needs to be serialized.
		/// </summary>
		/// <remarks>Infragistics internal use only.
		/// </remarks>
		protected bool ShouldSerializeContainingControl()
		{
			// The form reference is serialized whenever one is set, so the generated code can
			// assign it at run time and trigger registration.
			return this.containingControl != null;
		}

		#region EventManager

		/// <summary>
		/// Returns a reference to the EventManager used by this object.
		/// </summary>
		/// <remarks>
		/// <p class="body">The event manager allows you to enable/disable certain events or all events 
		/// for an instance of a control or component.  You may wish to disable an event or all events 
		/// when you are doing work that could cause those events to fire but you do not want them to.  
		/// For example you may wish to suspend verification and other editing events while you are 
		/// programmatically updating a group of cells.</p>
		/// </remarks>
		[ Browsable( false ), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public Infragistics.Win.Ink.UltraInkProviderEventManager EventManager
		{
			get
			{
				if ( null == this.eventManager )
					this.eventManager = new UltraInkProviderEventManager( this );

				return this.eventManager;
			}
		}

		#endregion // EventManager

		#region GesturePanelAppearance

		/// <summary>
		/// provides the ability to specify formatting/appearance related properties.
		/// </summary>
		[ LocalizedCategory("LC_Appearance") ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]
		[ LocalizedDescription("LD_UltraInkProvider_P_GesturePanelAppearance") ]
		public Infragistics.Win.AppearanceBase GesturePanelAppearance
		{
			get 
			{
				if ( null == this.gesturePanelAppearanceHolder )
				{
					this.gesturePanelAppearanceHolder = new AppearanceHolder( );
					this.gesturePanelAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				this.gesturePanelAppearanceHolder.Collection = this.Appearances;

				return this.gesturePanelAppearanceHolder.Appearance;
			}
			set 
			{
				if ( null == this.gesturePanelAppearanceHolder || !this.gesturePanelAppearanceHolder.HasAppearance ||
					value != this.gesturePanelAppearanceHolder.Appearance )
				{
					if ( null == this.gesturePanelAppearanceHolder )
					{
						this.gesturePanelAppearanceHolder = new AppearanceHolder( );
						this.gesturePanelAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.gesturePanelAppearanceHolder.Collection = this.Appearances;

					this.gesturePanelAppearanceHolder.Appearance = value;

					this.NotifyPropChange( PropertyIds.GesturePanelAppearance );
				}
			}
		}

		/// <summary>
		/// HasGesturePanelAppearance
		/// </summary>
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		[ Browsable( false ) ]
		public bool HasGesturePanelAppearance
		{
			get
			{
				return null != this.gesturePanelAppearanceHolder && this.gesturePanelAppearanceHolder.HasAppearance;
			}
		}

		/// <summary>
		/// Returns whether the appearance needs to be serialized (called by the code
		/// generator)
		/// </summary>
		/// <returns>Returns true if the designer has set this Appearance</returns>
		protected bool ShouldSerializeGesturePanelAppearance()
		{
			return this.HasGesturePanelAppearance && this.gesturePanelAppearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Resets the Appearance back to new (call this method from the property grid)
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetGesturePanelAppearance()
		{
			if ( this.HasGesturePanelAppearance )
			{
				this.gesturePanelAppearanceHolder.Reset( );
				this.NotifyPropChange( PropertyIds.GesturePanelAppearance );
			}
		}

		#endregion // GesturePanelAppearance

		internal AppearanceHolder GesturePanelAppearanceHolder
		{
			get
			{
				return this.gesturePanelAppearanceHolder;
			}
		}

		#region InkAreaAppearance

		/// <summary>
		/// provides the ability to specify formatting/appearance related properties.
		/// </summary>
		[ LocalizedCategory("LC_Appearance") ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]
		[ LocalizedDescription("LD_UltraInkProvider_P_InkAreaAppearance") ]
		public Infragistics.Win.AppearanceBase InkAreaAppearance
		{
			get 
			{
				if ( null == this.inkAreaAppearanceHolder )
				{
					this.inkAreaAppearanceHolder = new AppearanceHolder( );
					this.inkAreaAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				this.inkAreaAppearanceHolder.Collection = this.Appearances;

				return this.inkAreaAppearanceHolder.Appearance;
			}
			set 
			{
				if ( null == this.inkAreaAppearanceHolder || !this.inkAreaAppearanceHolder.HasAppearance ||
					value != this.inkAreaAppearanceHolder.Appearance )
				{
					if ( null == this.inkAreaAppearanceHolder )
					{
						this.inkAreaAppearanceHolder = new AppearanceHolder( );
						this.inkAreaAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.inkAreaAppearanceHolder.Collection = this.Appearances;

					this.inkAreaAppearanceHolder.Appearance = value;

					this.NotifyPropChange( PropertyIds.InkAreaAppearance );
				}
			}
		}
		/// <summary>
		/// HasInkAreaAppearance
		/// </summary>
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		[ Browsable( false ) ]
		public bool HasInkAreaAppearance
		{
			get
			{
				return null != this.inkAreaAppearanceHolder && this.inkAreaAppearanceHolder.HasAppearance;
			}
		}

		/// <summary>
		/// Returns whether the appearance needs to be serialized (called by the code
		/// generator)
		/// </summary>
		/// <returns>Returns true if the designer has set this Appearance</returns>
		protected bool ShouldSerializeInkAreaAppearance()
		{
			return this.HasInkAreaAppearance && this.inkAreaAppearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Resets the Appearance back to new (call this method from the property grid)
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetInkAreaAppearance()
		{
			if ( this.HasInkAreaAppearance )
			{
				this.inkAreaAppearanceHolder.Reset( );
				this.NotifyPropChange( PropertyIds.InkAreaAppearance );
			}
		}

		#endregion // InkAreaAppearance

		internal AppearanceHolder InkAreaAppearanceHolder
		{
			get
			{
				return this.inkAreaAppearanceHolder;
			}
		}

		#region InputMode
		
		/// <summary>
		/// Indicates the mode this control is in.
		/// </summary>
		[ LocalizedCategory("LC_Behavior") ]
		[ LocalizedDescription("LD_UltraInkProvider_P_InputMode") ]
		public Infragistics.Win.Ink.InputMode InputMode
		{
			get { return inputMode; }
			set
			{
				if ( value != this.inputMode )
				{
					// The value is validated only when it differs from the current one, so setting
					// the current value never throws.
					if ( !Enum.IsDefined( typeof( Infragistics.Win.Ink.InputMode ), value ) )
						throw new System.ComponentModel.InvalidEnumArgumentException("Invalid value for InputMode!");

					this.inputMode = value;

					// The panel is dirtied before listeners are notified. OnPropertyChanged
					// dirties it again for this id, which does no harm.
					this.DirtyPenInputPanelChildElements( true );

					this.NotifyPropChange( PropertyIds.InputMode );
				}
			}
		}

		/// <summary>
		/// Returns whether or not the InputMode should be serialized.
		/// </summary>
		/// <returns>True if the InputMode should be serialized.</returns>
		protected internal bool ShouldSerializeInputMode()
		{
			// Ink is the default mode, so it is not written out.
			return this.inputMode != InputMode.Ink;
		}

		/// <summary>
		/// Resets the InputMode to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetInputMode()
		{
			// Reset goes through the setter, so an unchanged value causes no notification.
			this.InputMode = InputMode.Ink;
		}

		#endregion // InputMode
		
		#region InputModeSelectable

		/// <summary>
		/// Indicates whether the user can switch input mode.  The default is True.
		/// </summary>
		[ LocalizedDescription("LD_UltraInkProvider_P_InputModeSelectable") ]
		[ LocalizedCategory("LC_Behavior") ]
		public Boolean InputModeSelectable
		{
			get { return inputModeSelectable; }
			set
			{
				if ( value != this.inputModeSelectable )
				{
					this.inputModeSelectable = value;

					// Selectability affects only the button area, so only that element is dirtied.
					this.DirtyPenInputPanelButtonAreaElement( true );

					this.NotifyPropChange( PropertyIds.InputModeSelectable );
				}
			}
		}

		/// <summary>
		/// Returns whether or not the InputModeSelectable should be serialized.
		/// </summary>
		/// <returns>True if the InputModeSelectable should be serialized.</returns>
		protected internal bool ShouldSerializeInputModeSelectable()
		{
			Boolean fTrue = true;
			// True is the default, so only false is serialized.
			return this.inputModeSelectable != fTrue; 
		}

		/// <summary>
		/// Resets the InputModeSelectable to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetInputModeSelectable()
		{
			this.InputModeSelectable = true;
		}

		#endregion // InputModeSelectable

		#region InvalidMaskCharacterAppearance

		/// <summary>
		/// provides the ability to specify formatting/appearance related properties.
		/// </summary>
		[ LocalizedCategory("LC_Appearance") ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]
		[ LocalizedDescription("LD_UltraInkProvider_P_InvalidMaskCharacterAppearance") ]
		public Infragistics.Win.AppearanceBase InvalidMaskCharacterAppearance
		{
			get 
			{
				if ( null == this.invalidMaskCharacterAppearanceHolder )
				{
					this.invalidMaskCharacterAppearanceHolder = new AppearanceHolder( );
					this.invalidMaskCharacterAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				this.invalidMaskCharacterAppearanceHolder.Collection = this.Appearances;

				return this.invalidMaskCharacterAppearanceHolder.Appearance;
			}
			set 
			{
				if ( null == this.invalidMaskCharacterAppearanceHolder || !this.invalidMaskCharacterAppearanceHolder.HasAppearance ||
					value != this.invalidMaskCharacterAppearanceHolder.Appearance )
				{
					if ( null == this.invalidMaskCharacterAppearanceHolder )
					{
						this.invalidMaskCharacterAppearanceHolder = new AppearanceHolder( );
						this.invalidMaskCharacterAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.invalidMaskCharacterAppearanceHolder.Collection = this.Appearances;

					this.invalidMaskCharacterAppearanceHolder.Appearance = value;

					this.NotifyPropChange( PropertyIds.InvalidMaskCharacterAppearance );
				}
			}
		}

		/// <summary>
		/// HasInvalidMaskCharacterAppearance
		/// </summary>
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		[ Browsable( false ) ]
		public bool HasInvalidMaskCharacterAppearance
		{
			get
			{
				return null != this.invalidMaskCharacterAppearanceHolder && this.invalidMaskCharacterAppearanceHolder.HasAppearance;
			}
		}

		/// <summary>
		/// Returns whether the appearance needs to be serialized (called by the code
		/// generator)
		/// </summary>
		/// <returns>Returns true if the designer has set this Appearance</returns>
		protected bool ShouldSerializeInvalidMaskCharacterAppearance()
		{
			return this.HasInvalidMaskCharacterAppearance && this.invalidMaskCharacterAppearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Resets the Appearance back to new (call this method from the property grid)
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetInvalidMaskCharacterAppearance()
		{
			if ( this.HasInvalidMaskCharacterAppearance )
			{
				this.invalidMaskCharacterAppearanceHolder.Reset( );
				this.NotifyPropChange( PropertyIds.InvalidMaskCharacterAppearance );
			}
		}

		#endregion // InvalidMaskCharacterAppearance

		internal AppearanceHolder InvalidMaskCharacterAppearanceHolder
		{
			get
			{
				return this.invalidMaskCharacterAppearanceHolder;
			}
		}

		#region IsInkRecognitionAvailable

		/// <summary>
		/// Indicates whether ink recognition is available.
		/// </summary>
		[ LocalizedDescription("LD_UltraInkProvider_P_IsInkRecognitionAvailable") ]
		[ LocalizedCategory("LC_Behavior") ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		[ Browsable( false ) ]
		public Boolean IsInkRecognitionAvailable
		{
			get
			{
				// Reading this creates the panel when it does not exist yet.
				return this.UltraPenInputPanel.IsInkRecognitionAvailable;
			}
		}

		#endregion // IsInkRecognitionAvailable

		#region IsPenInputPanelPoppedUp

		/// <summary>
		/// Indicates whether the pen input panel is popped up.
		/// </summary>
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		[ Browsable( false ) ]
		public Boolean IsPenInputPanelPoppedUp
		{
			get
			{
				// Reporting popped up requires a panel, a panel UI element and the popped-up flag,
				// so a panel whose element is not built yet counts as not shown.
				return null != this.penInputPanel && this.penInputPanel.UIElement != null && this.isPenInputPanelPoppedUp;
			}
		}

		#endregion // IsPenInputPanelPoppedUp

		#region IsTextDirty

		/// <summary>
		/// Indicates whether ink to text conversion needs to be redone
		/// </summary>
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		[ Browsable( false ) ]
		public Boolean IsTextDirty
		{
			get 
			{ 
				// The underlying field could be null.
				//
				return null != this.penInputPanel && this.penInputPanel.IsTextDirty;
			}
		}

		#endregion // IsTextDirty

		#region MaskCharacterAppearance

		/// <summary>
		/// provides the ability to specify formatting/appearance related properties.
		/// </summary>
		[ LocalizedCategory("LC_Appearance") ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]
		[ LocalizedDescription("LD_UltraInkProvider_P_MaskCharacterAppearance") ]
		public Infragistics.Win.AppearanceBase MaskCharacterAppearance
		{
			get 
			{
				if ( null == this.maskCharacterAppearanceHolder )
				{
					this.maskCharacterAppearanceHolder = new AppearanceHolder( );
					this.maskCharacterAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				this.maskCharacterAppearanceHolder.Collection = this.Appearances;

				return this.maskCharacterAppearanceHolder.Appearance;
			}
			set 
			{
				if ( null == this.maskCharacterAppearanceHolder || !this.maskCharacterAppearanceHolder.HasAppearance ||
					value != this.maskCharacterAppearanceHolder.Appearance )
				{
					if ( null == this.maskCharacterAppearanceHolder )
					{
						this.maskCharacterAppearanceHolder = new AppearanceHolder( );
						this.maskCharacterAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.maskCharacterAppearanceHolder.Collection = this.Appearances;

					this.maskCharacterAppearanceHolder.Appearance = value;

					this.NotifyPropChange( PropertyIds.MaskCharacterAppearance );
				}
			}
		}
		/// <summary>
		/// HasMaskCharacterAppearance
		/// </summary>
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		[ Browsable( false ) ]
		public bool HasMaskCharacterAppearance
		{
			get
			{
				return null != this.maskCharacterAppearanceHolder && this.maskCharacterAppearanceHolder.HasAppearance;
			}
		}

		/// <summary>
		/// Returns whether the appearance needs to be serialized (called by the code
		/// generator)
		/// </summary>
		/// <returns>Returns true if the designer has set this Appearance</returns>
		protected bool ShouldSerializeMaskCharacterAppearance()
		{
			return this.HasMaskCharacterAppearance && this.maskCharacterAppearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Resets the Appearance back to new (call this method from the property grid)
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetMaskCharacterAppearance()
		{
			if ( this.HasMaskCharacterAppearance )
			{
				this.maskCharacterAppearanceHolder.Reset( );
				this.NotifyPropChange( PropertyIds.MaskCharacterAppearance );
			}
		}

		#endregion // MaskCharacterAppearance

		internal AppearanceHolder MaskCharacterAppearanceHolder
		{
			get
			{
				return this.maskCharacterAppearanceHolder;
			}
		}

		#region PenPressureIgnored

		/// <summary>
		/// Indicates whether pen pressure information is properly used.
		/// </summary>
		/// <remarks>
		/// <p class="body">If set to True, a constant pressure value (default = 0.5) is utilized, and the PenThickness property determines the width of the ink stroke. This property has no effect on the Clipboard.</p>
		/// </remarks>
		[ LocalizedDescription("LD_UltraInkProvider_P_PenPressureIgnored") ]
		[ LocalizedCategory("LC_Appearance") ]
		public Boolean PenPressureIgnored
		{
			get { return this.penPressureIgnored; }
			set
			{
				if ( value != this.penPressureIgnored )
				{
					this.penPressureIgnored = value;

					// Pressure and thickness changes are pushed straight to the panel object,
					// which is created on demand, so the ink settings are in place before the
					// first popup.
					this.UltraPenInputPanel.OnInkProviderPenPressureIgnoredChanged( penPressureIgnored );

					this.NotifyPropChange( PropertyIds.PenPressureIgnored );
				}
			}
		}

		/// <summary>
		/// Resets the PenPressureIgnored to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetPenPressureIgnored()
		{
			// Reset goes through the setter, so the panel is updated as well.
			this.PenPressureIgnored = false;
		}

		#endregion // PenPressureIgnored

		#region PenThickness

		/// <summary>
		/// Indicates the thickness of the pen.  Only applicable when PenPressureIgnore is set to true.  The range of values for PenThickness is 1 to 20.  The default value is 1.
		/// </summary>
		[ LocalizedDescription("LD_UltraInkProvider_P_PenThickness") ]
		[ LocalizedCategory("LC_Appearance") ]
		public int PenThickness
		{
			get { return this.penThickness; }
			set
			{
				if ( value != this.penThickness )
				{
					// Valid values are 1 through 20 inclusive. For example, 0 and 21 are rejected,
					// while 1 and 20 are accepted.
					if ( value < 1 || value > 20 )
						throw new System.ComponentModel.InvalidEnumArgumentException("Invalid value for PenThickness! Valid range is 1 to 20.");

					this.penThickness = value;

					this.UltraPenInputPanel.OnInkProviderPenThicknessChanged( penThickness );

					this.NotifyPropChange( PropertyIds.PenThickness );
				}
			}
		}

		/// <summary>
		/// Returns whether or not the PenThickness should be serialized.
		/// </summary>
		/// <returns>True if the PenThickness should be serialized.</returns>
		protected internal bool ShouldSerializePenThickness()
		{
			return this.penThickness != DEFAULT_PEN_THICKNESS;
		}

		/// <summary>
		/// Resets the PenThickness to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetPenThickness()
		{
			// Reset goes through the property setter, so the panel receives the new thickness and
			// listeners are notified.
			this.PenThickness = DEFAULT_PEN_THICKNESS;
		}

		#endregion // PenThickness

		#region ShowGesturePanel

		/// <summary>
		/// Indicates whether the gesture panel is displayed.  The default is True.
		/// </summary>
		[ LocalizedCategory("LC_Appearance") ]
		[ LocalizedDescription("LD_UltraInkProvider_P_ShowGesturePanel") ]
		public Boolean ShowGesturePanel
		{
			get { return showGesturePanel; }
			set
			{
				if ( value != this.showGesturePanel )
				{
					this.showGesturePanel = value;

					// The gesture panel sits inside the ink area, so only that element is dirtied.
					this.DirtyPenInputPanelInkAreaElement( true );

					this.NotifyPropChange( PropertyIds.ShowGesturePanel );
				}
			}
		}

		/// <summary>
		/// Returns whether or not the ShowGesturePanel should be serialized.
		/// </summary>
		/// <returns>True if the ShowGesturePanel should be serialized.</returns>
		protected internal bool ShouldSerializeShowGesturePanel()
		{
			Boolean fTrue = true;
			// True is the default, so only false is serialized.
			return this.showGesturePanel != fTrue; 
		}

		/// <summary>
		/// Resets the ShowGesturePanel to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetShowGesturePanel()
		{
			this.ShowGesturePanel = true;
		}

		#endregion // ShowGesturePanel
		
		#region TextAreaAppearance

		/// <summary>
		/// provides the ability to specify formatting/appearance related properties.
		/// </summary>
		[ LocalizedCategory("LC_Appearance") ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]
		[ LocalizedDescription("LD_UltraInkProvider_P_TextAreaAppearance") ]
		public Infragistics.Win.AppearanceBase TextAreaAppearance
		{
			get 
			{
				if ( null == this.textAreaAppearanceHolder )
				{
					this.textAreaAppearanceHolder = new AppearanceHolder( );
					this.textAreaAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				this.textAreaAppearanceHolder.Collection = this.Appearances;

				return this.textAreaAppearanceHolder.Appearance;
			}
			set 
			{
				if ( null == this.textAreaAppearanceHolder || !this.textAreaAppearanceHolder.HasAppearance ||
					value != this.textAreaAppearanceHolder.Appearance )
				{
					if ( null == this.textAreaAppearanceHolder )
					{
						this.textAreaAppearanceHolder = new AppearanceHolder( );
						this.textAreaAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.textAreaAppearanceHolder.Collection = this.Appearances;

					this.textAreaAppearanceHolder.Appearance = value;

					this.NotifyPropChange( PropertyIds.TextAreaAppearance );
				}
			}
		}
		/// <summary>
		/// HasTextAreaAppearance
		/// </summary>
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		[ Browsable( false ) ]
		public bool HasTextAreaAppearance
		{
			get
			{
				return null != this.textAreaAppearanceHolder && this.textAreaAppearanceHolder.HasAppearance;
			}
		}

		/// <summary>
		/// Returns whether the appearance needs to be serialized (called by the code
		/// generator)
		/// </summary>
		/// <returns>Returns true if the designer has set this Appearance</returns>
		protected bool ShouldSerializeTextAreaAppearance()
		{
			return this.HasTextAreaAppearance && this.textAreaAppearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Resets the Appearance back to new (call this method from the property grid)
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetTextAreaAppearance()
		{
			if ( this.HasTextAreaAppearance )
			{
				this.textAreaAppearanceHolder.Reset( );
				this.NotifyPropChange( PropertyIds.TextAreaAppearance );
			}
		}

		#endregion // TextAreaAppearance

		internal AppearanceHolder TextAreaAppearanceHolder
		{
			get
			{
				return this.textAreaAppearanceHolder;
			}
		}

		#region TextRecognitionDelay

		/// <summary>
		/// Indicates the length of time, in milliseconds, to wait before automatically invoking text recognition after ink input.  The range of values for this property is 300 to 10,000.  The default value is 700.
		/// </summary>
		[ LocalizedCategory("LC_Behavior") ]
		[ LocalizedDescription("LD_UltraInkProvider_P_TextRecognitionDelay") ]
		public int TextRecognitionDelay
		{
			get { return textRecognitionDelay; }
			set
			{
				if ( value != this.textRecognitionDelay )
				{
					// Valid values are 300 through 10000 milliseconds inclusive. An unchanged
					// value skips the check.
					if ( value < 300 || value > 10000 )
						throw new System.ComponentModel.InvalidEnumArgumentException("Invalid value for TextRecognitionDelay! Valid range is 300 - 10,000");

					this.textRecognitionDelay = value;

					this.NotifyPropChange( PropertyIds.TextRecognitionDelay );
				}
			}
		}

		/// <summary>
		/// Returns whether or not the TextRecognitionDelay should be serialized.
		/// </summary>
		/// <returns>True if the TextRecognitionDelay should be serialized.</returns>
		protected internal bool ShouldSerializeTextRecognitionDelay()
		{
			// Values equal to 700 are not serialized.
			return this.textRecognitionDelay != DEFAULT_TEXT_RECOGNITION_DELAY;
		}

		/// <summary>
		/// Resets the TextRecognitionDelay to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetTextRecognitionDelay()
		{
			// Reset goes through the setter, so the range check applies and the default passes it.
			this.TextRecognitionDelay = DEFAULT_TEXT_RECOGNITION_DELAY;
		}

		#endregion // TextRecognitionDelay

		#region ShowInkButton

		/// <summary>
		/// Indicates whether the Ink button is visible on embeddable editors.
		/// </summary>
		/// <remarks>
		/// <p class="body">You can hide the button for individual editors by setting their <see cref="EmbeddableEditorBase.InkEditorButtonVisible"/> property to <b>False</b>.</p>
		/// </remarks>
		[ LocalizedCategory("LC_Appearance") ]
		[ LocalizedDescription("LD_UltraInkProvider_P_ShowInkButton") ]
		[ DefaultValue( ShowInkButton.Default ) ]
		public ShowInkButton ShowInkButton
		{
			get { return this.showInkButton; }
			set
			{
				// Undefined values are rejected even when they match the current value.
				if ( ! System.Enum.IsDefined( typeof( ShowInkButton ), value ) )
					throw new System.ComponentModel.InvalidEnumArgumentException( "value", (int)value, typeof( ShowInkButton ) );

				if ( this.showInkButton != value )
				{
					this.showInkButton = value;

					this.NotifyPropChange( PropertyIds.ShowInkButton );
				}
			}
		}
		#endregion // ShowInkButton

		#region Private/Internal Properties

		internal IDesignerHost DesignerHost
		{
			get
			{
				// This returns null outside a designer, which makes GetContainingControl return
				// null.
				return this.GetService( typeof( IDesignerHost ) ) as IDesignerHost;
			}
		}

		private bool Initialized
		{
		    get { return ! this.initializing; }
		}

		/// <summary>
		/// This has the same test as IsPenInputPanelPoppedUp and is used internally to guard panel
		/// element access.
		/// </summary>
		private bool IsPenInputPanelCurrentlyVisible
		{
			get { return null != this.penInputPanel && this.penInputPanel.UIElement != null && this.isPenInputPanelPoppedUp; }
		}

		private UltraPenInputPanelInternal UltraPenInputPanel
		{
			get 
			{ 
				// The panel is created once and reused for every editor, with its commit and
				// cancel requests wired back to this provider. Dispose is the only place that
				// releases it.
				if ( null == this.penInputPanel )
				{
					this.penInputPanel = new UltraPenInputPanelInternal( this );

					this.penInputPanel.OnCancelRequested += this.OnPenInputPanelCancelRequested;
					
					this.penInputPanel.OnCommitRequested += this.OnPenInputPanelCommitRequested;
				}

				return this.penInputPanel; 
			}
		}

		#endregion //Private/Internal Properties

		#region Private/Internal Methods

		#region DirtyPenInputPanelButtonAreaElement

		void DirtyPenInputPanelButtonAreaElement( bool invalidate )
		{
			// The dirty helpers act only while the panel is visible. A hidden panel is rebuilt
			// from the current properties when it is next shown.
			if ( this.IsPenInputPanelCurrentlyVisible )
				this.penInputPanel.DirtyButtonAreaElement( invalidate );
		}

		#endregion DirtyPenInputPanelButtonAreaElement

		#region DirtyPenInputPanelChildElements

		void DirtyPenInputPanelChildElements( bool invalidate )
		{
			if ( this.IsPenInputPanelCurrentlyVisible )
				this.penInputPanel.UIElement.DirtyChildElements( invalidate );
		}

		#endregion DirtyPenInputPanelChildElements

		#region DirtyPenInputPanelInkAreaElement

		void DirtyPenInputPanelInkAreaElement( bool invalidate )
		{
			if ( this.IsPenInputPanelCurrentlyVisible )
				this.penInputPanel.DirtyInkAreaElement( invalidate );
		}

		#endregion DirtyPenInputPanelInkAreaElement

		#region GetContainingControl

		private System.Windows.Forms.ContainerControl GetContainingControl()
		{
			IDesignerHost host = this.DesignerHost;
			// The first component of the designer container is taken as the containing control.
			// When there is no host or the container is empty, null is returned.
			if (host != null && host.Container != null && host.Container.Components.Count > 0)
				return host.Container.Components[0] as System.Windows.Forms.ContainerControl;

			return null;
		}

		#endregion // GetContainingControl

		#region GetEmbeddableEditor

		/// <summary>
		/// This returns null when the element has no embeddable ancestor.
		/// </summary>
		EmbeddableEditorBase GetEmbeddableEditor(UIElement element)
		{
			EmbeddableUIElementBase ued = this.GetEmbeddableElement( element );

			if ( ued != null )
				return ued.Editor;

			return null;
		}

		#endregion GetEmbeddableEditor

		#region GetEmbeddableElement

		private EmbeddableUIElementBase GetEmbeddableElement(UIElement element)
		{
			// This walks up from the button to the enclosing embeddable element. It returns null
			// when the button is not inside one.
			return element.GetAncestor(typeof(EmbeddableUIElementBase)) as EmbeddableUIElementBase;
		}

		#endregion GetEmbeddableElement

		internal System.Drawing.Image GetDefaultInkEditorPopupButtonImage()
		{
			// The image and its stream are loaded once and kept together. Image.FromStream
			// requires the stream to remain open for the image's lifetime, so the stream is closed
			// only in Dispose.
			if ( this.defaultInkEditorPopupButtonImage == null )
			{
				System.Type type = typeof(UltraInkProvider);
				// The resource name is resolved relative to this type's namespace.
				this.inkEditorPopupButtonImageStream = type.Module.Assembly.GetManifestResourceStream(type, "DefaultInkEditorPopupButtonImage.ico" );
				this.defaultInkEditorPopupButtonImage = Image.FromStream( this.inkEditorPopupButtonImageStream );
			}

			return this.defaultInkEditorPopupButtonImage;
		}

		/// <summary>
		/// The handler is cached, so the drop-down manager always receives the same delegate for
		/// the close callback.
		/// </summary>
		internal EventHandler CloseUpEventHandler
		{
			get
			{
				if ( null == this.closeUpEventHandler )
					this.closeUpEventHandler = new EventHandler( OnUltraPenInputPanelClosed );

				return this.closeUpEventHandler;
			}
		}

		internal void OnEditorBeforeExitEditMode( object sender, BeforeExitEditModeEventArgs e )
		{
			// A cancelled exit keeps the panel open with its pending state unchanged.
			if ( !e.Cancel )
			{
				// When exit from edit mode is not cancelled, the editor's ApplyChanges value
				// decides whether the closing panel writes its text back.
				this.commitPenInputPanelChanges = e.ApplyChanges;

				// Just to be safe, close the dropdown always when the editor exits the edit mode.
				// 
				DropDownManager.CloseDropDown( this.ContainingControl );
			}
		}

		/// <summary>
		/// Called when PanelCancelRequested event has fired on ultraPenInputPanel.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">Event Arguments.</param>
		internal void OnPenInputPanelCancelRequested(object sender, System.EventArgs e)
		{
			// The commit flag must be set before the drop-down is closed, because closing runs
			// OnUltraPenInputPanelClosed, which reads it.
			this.commitPenInputPanelChanges = false;

			DropDownManager.CloseDropDown( this.ContainingControl );
		}

		/// <summary>
		/// Called when PanelCommitRequested event has fired on ultraPenInputPanel.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="e">Event Arguments.</param>
		internal void OnPenInputPanelCommitRequested(object sender, System.EventArgs e)
		{
			// The commit flag is set before closing for the same reason as the cancel path: the
			// close handler reads it synchronously.
			this.commitPenInputPanelChanges = true;

			DropDownManager.CloseDropDown( this.ContainingControl );
		}

		/// <summary>
		/// Called when dropdown containing penInputPanel is closed.
		/// </summary>
		protected internal virtual void OnUltraPenInputPanelClosed( object sender, System.EventArgs e)
		{
			// Raise the PenInputPanelClosedUp event first with the edited text. The user
			// can change the edited text and whether the changes get committed.
			//
			this.isPenInputPanelPoppedUp = false;

			// The panel's text is read before the event fires, so handlers receive what the user
			// produced and can change it.
			string editedText = this.UltraPenInputPanel.Text;

			// The closed-up event receives the text captured at drop-down time, the panel's
			// current text and the pending commit flag, so a handler can see both the before and
			// after values when it decides what to keep.
			PenInputPanelClosedUpEventArgs pIPClosedUpEventArgs = new PenInputPanelClosedUpEventArgs( this.currentEmbeddableEditorControl, this.currentEmbeddableEditor, this.originalEditText, editedText, this.commitPenInputPanelChanges);
			
			this.FireEvent( UltraInkProviderEventIds.PenInputPanelClosedUp, pIPClosedUpEventArgs );

			// User should have a chance to change anything that we pass to the event. Since, once can change
			// edited text from within the event we need to get the new edited text.
			//
			editedText = pIPClosedUpEventArgs.EditedText;
			// The handler may have flipped CommitChanges, so the field is reloaded from the event
			// args and the branch below follows the handler's choice rather than the one made by
			// the button or editor.
			this.commitPenInputPanelChanges = pIPClosedUpEventArgs.CommitChanges;


			if ( this.commitPenInputPanelChanges )
			{
				// The editor is written to only when committing and the edited text differs from
				// the original by a case-sensitive ordinal comparison. For example, "abc" and
				// "ABC" count as different and are written back, while identical text leaves the
				// editor's value untouched.
				if ( this.currentEmbeddableEditor != null && string.Compare( this.originalEditText, editedText, false ) != 0 )
				{
					try
					{
						// Masked editors take text through SetText so the mask is applied, and all
						// other editors receive the string directly as their Value.
						if ( this.currentEmbeddableEditor is EditorWithMask )
							( (EditorWithMask)this.currentEmbeddableEditor ).SetText( editedText );
						else
							this.currentEmbeddableEditor.Value = editedText;
					}
					catch 
					{ 
						// SetText can throw exceptions if the text is not valid for
						// the given masking/data-type. Ignore the exception.
					}
				}
			}
			// The handler was attached when the panel dropped down, so it is detached here to keep
			// a later exit from edit mode on this editor from reaching the provider once the panel
			// is gone.
			if ( this.currentEmbeddableEditor != null )
				this.currentEmbeddableEditor.BeforeExitEditMode -= this.OnEditorBeforeExitEditMode;
			
			// The per-drop-down state is cleared so the next popup starts from nothing and no
			// editor reference outlives the panel session.
			this.originalEditText = string.Empty;
			this.commitPenInputPanelChanges = false;

			this.currentEmbeddableEditor = null;
			this.currentEmbeddableEditorControl = null;

			// The panel's final text is remembered so the next popup can tell whether the editor's
			// text has changed since the panel last showed it. If it has not, the panel keeps its
			// current contents instead of being reinitialized.
			this.lastEditorValue = this.UltraPenInputPanel.Text;
		}

		#endregion // Private/Internal Methods

		#region IInkProvider Implementation

		#region IInkProvider.GetInkEditorPopupButtonSize

		/// <summary>
		/// Returns the preferred size of the InkEditor popup button.
		/// </summary>
		/// <param name="maximumSize">The maximum size for the popup button of the InkEditor.</param>
		/// <returns>The preferred size</returns>
		Size IInkProvider.GetInkEditorPopupButtonSize( Size maximumSize )
		{
			// A hidden provider reserves no space for the button.
			if ( !this.Visible )
				return Size.Empty;

			// The button is at most 24 pixels wide and always takes the full available height. For
			// example, a maximum of 30×18 gives 24×18, and a maximum of 16×18 gives 16×18.
			return new Size( Math.Min( INK_EDITOR_POPUPBUTTON_PREFERRED_WIDTH, maximumSize.Width ), maximumSize.Height );
		}

		#endregion IInkProvider.GetInkEditorPopupButtonSize

		#region IInkProvider.GetInkEditorPopupButtonUIElement

		/// <summary>
		/// Returns the UIElement to use for the InkEditor popup button.
		/// </summary>
		/// <param name="parentElement">The parent UIElement for the Popup button element.</param>
		/// <param name="previousElement">The previous element for the Popup button if its being reposistioned.</param>
		/// <returns>InkEditorPopupButtonUIElement that will be used as the Popup button element.</returns>
		Infragistics.Win.InkEditorPopupButtonUIElement IInkProvider.GetInkEditorPopupButtonUIElement( UIElement parentElement, UIElement previousElement )
		{
			// When the provider is not visible, no button element is returned, which matches the
			// empty size reported by GetInkEditorPopupButtonSize.
			if ( !this.Visible )
				return null;

			// Reuse the existing element instead of recreating it, since recreating it
			// can cause problems when the available space is tight.
			// 
			InkEditorPopupButtonUIElement pbe = previousElement as InkEditorPopupButtonUIElement;

			if ( pbe == null )
			{
				// Enabled is copied from the provider for both new and reused elements, so
				// disabling the provider disables every ink button.
				pbe = new InkEditorPopupButtonUIElement( parentElement, this.GetDefaultInkEditorPopupButtonImage( ), UIElementButtonType.PushButton );
				pbe.Enabled = this.Enabled;
			}
			else
			{
				// A reused element only has its image refreshed, while its position and parent
				// stay as the layout gave them.
				pbe.Initialize( this.GetDefaultInkEditorPopupButtonImage( ) );
				pbe.Enabled = this.Enabled;
			}
			return pbe;
		}

		#endregion IInkProvider.GetInkEditorPopupButtonUIElement

		#region IInkProvider.PopupUltraPenInputPanel

		/// <summary>
		/// Displays the internal penInputPanel.
		/// </summary>
		/// <param name="inkEditorPopupButtonElement">The popup button element next to which the panel is displayed.</param>
		void IInkProvider.PopupUltraPenInputPanel( InkEditorPopupButtonUIElement inkEditorPopupButtonElement )
		{
			// Both the button rectangle and its bottom-right corner are converted to screen
			// coordinates, because the drop-down manager positions the panel in screen space.
			Rectangle excludeRectInScreen = inkEditorPopupButtonElement.Control.RectangleToScreen( inkEditorPopupButtonElement.Rect );

			Point pt = inkEditorPopupButtonElement.Control.PointToScreen(new Point( inkEditorPopupButtonElement.Rect.Right, inkEditorPopupButtonElement.Rect.Bottom));

			// open the dropdown next to the inkEditorPopupButtonElement
			EmbeddableUIElementBase embeddableElement = this.GetEmbeddableElement( inkEditorPopupButtonElement );


			// Without an embeddable editor ancestor nothing happens: the panel is not shown and no
			// state changes.
			this.currentEmbeddableEditor = this.GetEmbeddableEditor( inkEditorPopupButtonElement );
			if (this.currentEmbeddableEditor != null)
			{
				// The panel edits on behalf of an editor that is in edit mode, so edit mode is
				// entered first when needed.
				if (!embeddableElement.IsInEditMode)
					this.currentEmbeddableEditor.EnterEditMode(embeddableElement);

				// Entering edit mode can fail or be refused, and in that case no panel is shown
				// and no state is recorded.
				if (!embeddableElement.IsInEditMode)
					return;

				// The control is taken from the element being edited after edit mode is entered,
				// because before that point there may be no element being edited.
				this.currentEmbeddableEditorControl = this.currentEmbeddableEditor.ElementBeingEdited.Control;
	
				// Get original text to be edited.
				//
				this.originalEditText = this.currentEmbeddableEditor is EditorWithMask ? 
					((EditorWithMask)this.currentEmbeddableEditor).GetText( MaskMode.IncludeLiterals ) :
					this.currentEmbeddableEditor.CurrentEditText;

				// Now that we have a copy of editor's instnace, we need to fire the PenInputPanelDroppingDown
				// event. This gives the user a chance to change the text to be edited.
				//
				PenInputPanelDroppingDownEventArgs pIPArgs = new PenInputPanelDroppingDownEventArgs( this.currentEmbeddableEditorControl, this.currentEmbeddableEditor, this.originalEditText );
			
				this.FireEvent( UltraInkProviderEventIds.PenInputPanelDroppingDown, pIPArgs );

				// A drop-down handler may replace the text to be edited, and that replacement
				// becomes the baseline the closed-up logic compares against.
				this.originalEditText = pIPArgs.Text;

				// If the lastEditor is a different editor, or if the currentEmbeddableEditor.Value has changed
				// we should re-initialize the penInputPanel with the new value
				if (this.lastEditor != this.currentEmbeddableEditor ||
					this.lastEditorOwner != embeddableElement.Owner ||
					this.lastEditorValue != this.originalEditText ||
					this.lastOwnerContext != embeddableElement.OwnerContext)
				{
					if (this.currentEmbeddableEditor is EditorWithMask)
						 this.UltraPenInputPanel.Initialize( this.originalEditText, this.currentEmbeddableEditor as EditorWithMask, embeddableElement);
					else
						this.UltraPenInputPanel.Initialize( this.originalEditText);
				}

				// The editor's selection is copied into the panel's text editor, so the caret and
				// selection match what the user had in the field.
				this.UltraPenInputPanel.TextEditorBase.SetSelection(this.currentEmbeddableEditor.SelectionStart, 
												this.currentEmbeddableEditor.SelectionLength);
				
				this.lastEditor = this.currentEmbeddableEditor;
				this.lastEditorOwner = embeddableElement.Owner;
				// lastEditorValue is cleared here and only set again when the panel closes. If the
				// panel does not close normally, the next popup sees a mismatch and reinitializes.
				this.lastEditorValue = string.Empty;
				this.lastOwnerContext = embeddableElement.OwnerContext;

				// Flat mode and theme support are copied on every popup, because the panel is a
				// separate control that does not observe these provider properties itself.
				this.UltraPenInputPanel.FlatMode = this.FlatMode;
				this.UltraPenInputPanel.SupportThemes = this.SupportThemes;

				// This handler closes the panel when the editor leaves edit mode, and it is
				// removed again in OnUltraPenInputPanelClosed.
				this.currentEmbeddableEditor.BeforeExitEditMode += this.OnEditorBeforeExitEditMode;
			}
			else
			{
				return;
			}

			try
			{
				// The panel is dropped below the button's screen rectangle, and that rectangle is
				// passed as the exclusion area so the panel does not cover the button that opened
				// it.
				DropDownManager.DropDown( this.ContainingControl,
										  this.UltraPenInputPanel,
										  null,
								  this.CloseUpEventHandler,
								  excludeRectInScreen,
								  this.penInputPanel.Size,

								  pt,

								  true,
								  false, 
								  true, 
								  true, 
								DropDownPosition.BelowExclusionRect, false);
				
				// The popped-up flag is set only after DropDown returns without throwing, so a
				// failed drop-down leaves the provider reporting that no panel is shown.
				this.isPenInputPanelPoppedUp = true;
			}
			catch 
			{
			}
		}
		#endregion // IInkProvider.PopupUltraPenInputPanel

		#region IInkProvider.IsUltraPenInputPanelPoppedUp

		/// <summary>
		/// Returns a boolean value indicating whether the penInputPanel is visible on the screen.
		/// </summary>
		bool IInkProvider.IsUltraPenInputPanelPoppedUp
		{
			get 
			{ 
				return this.isPenInputPanelPoppedUp; 
			}
		}

		#endregion // IInkProvider.IsUltraPenInputPanelPoppedUp

		#region IInkProvider.IsVisible

		/// <summary>
		/// Indicates whether it makes sense for the ink editor popup button to be visible
		/// or not such that if the button is dropped down, penInputPanel is visible and usable.
		/// </summary>
		bool IInkProvider.IsVisible
		{
			// This follows the component's Visible flag only. The per-editor button visibility is
			// decided elsewhere.
			get { return this.Visible; }
		}

		#endregion // IInkProvider.IsVisible

		#region CurrentEditor

		EmbeddableEditorBase IInkProvider.CurrentEditor
		{
			get
			{
				// While the panel is closed no current editor is reported, even though the field
				// may still hold one for a moment during close.
				if ( this.isPenInputPanelPoppedUp )
					return this.currentEmbeddableEditor;
				return null;
			}
		}

		#endregion // CurrentEditor

		#region CloseUltraPenInputPanel

		void IInkProvider.CloseUltraPenInputPanel( bool applyChanges  )
		{
			if ( !this.isPenInputPanelPoppedUp )
				return;

			// The caller's choice is stored before closing, so the close handler applies or
			// discards the text accordingly. When no panel is up, the call does nothing.
			this.commitPenInputPanelChanges = applyChanges;

			DropDownManager.CloseDropDown( this.ContainingControl );
		}

		#endregion // CloseUltraPenInputPanel

		#region IsInkRecognitionAvailable

		bool IInkProvider.IsInkRecognitionAvailable
		{
			get
			{
				return this.IsInkRecognitionAvailable;
			}
		}

		#endregion // IsInkRecognitionAvailable

		#region ShowInkButton

		Infragistics.Win.Ink.ShowInkButton IInkProvider.ShowInkButton
		{
			get
			{
				// This returns the stored setting, which includes Default.
				return this.showInkButton;
			}
		}

		#endregion // ShowInkButton

		#endregion //IInkProvider Implementation

		#region IImageListProvider Members (used for scrollbars)	

		System.Windows.Forms.ImageList IImageListProvider.ImageList
		{
			// The provider supplies no image list.
			get { return null; }
		}

		#endregion // IImageListProvider Members (used for scrollbars)
		
		#region ISelectionMananger

		bool ISelectionManager.ActivateItem( Infragistics.Shared.ISelectableItem item )
		{
			// Selection calls are forwarded to the panel only while it is popped up. Otherwise
			// each call returns a fixed default: true for actions, false for queries and null for
			// items.
			return (isPenInputPanelPoppedUp) ? ((ISelectionManager)this.UltraPenInputPanel).ActivateItem(item) : true;
		}

		void ISelectionManager.ClearInitialSelection () 
		{
			if (isPenInputPanelPoppedUp)
				((ISelectionManager)this.UltraPenInputPanel).ClearInitialSelection();
		}

		void ISelectionManager.DoDragScrollHorizontal(int timerInterval)
		{	
			if (isPenInputPanelPoppedUp)
				((ISelectionManager)this.UltraPenInputPanel).DoDragScrollHorizontal(timerInterval);
		}
		
		void ISelectionManager.DoDragScrollVertical( int timerInterval )
		{
			if (isPenInputPanelPoppedUp)
				((ISelectionManager)this.UltraPenInputPanel).DoDragScrollVertical(timerInterval);
		}

		bool ISelectionManager.DoesDragNeedScrollHorizontal(Point MouseLoc, ref int nTimerInterval)
		{
			return (isPenInputPanelPoppedUp) ? ((ISelectionManager)this.UltraPenInputPanel).DoesDragNeedScrollHorizontal(MouseLoc, ref nTimerInterval) : false;
		}
		
		bool ISelectionManager.DoesDragNeedScrollVertical(Point MouseLoc, ref int nTimerInterval)
		{
			return (isPenInputPanelPoppedUp) ? ((ISelectionManager)this.UltraPenInputPanel).DoesDragNeedScrollVertical(MouseLoc, ref nTimerInterval) : false;
		}

		void ISelectionManager.EnterSnakingMode( Infragistics.Shared.ISelectableItem item )
		{
			if (isPenInputPanelPoppedUp)
				((ISelectionManager)this.UltraPenInputPanel).EnterSnakingMode(item);
		}

		System.Windows.Forms.Control ISelectionManager.GetControl()
		{
			// This check also requires the panel's UI element, unlike the other forwards, which
			// test only the popped-up flag.
			return (this.IsPenInputPanelCurrentlyVisible) ? this.UltraPenInputPanel : null;
		}

		Infragistics.Shared.ISelectableItem ISelectionManager.GetPivotItem( Infragistics.Shared.ISelectableItem item )
		{
			return (isPenInputPanelPoppedUp) ? ((ISelectionManager)this.UltraPenInputPanel).GetPivotItem(item) : null;
		}

		ISelectionStrategy ISelectionManager.GetSelectionStrategy( Infragistics.Shared.ISelectableItem item )
		{
			return (isPenInputPanelPoppedUp) ? ((ISelectionManager)this.UltraPenInputPanel).GetSelectionStrategy(item) : null;
		}

		bool ISelectionManager.IsItemSelectableWithCurrentSelection( Infragistics.Shared.ISelectableItem item )
		{
			return (isPenInputPanelPoppedUp) ? ((ISelectionManager)this.UltraPenInputPanel).IsItemSelectableWithCurrentSelection(item) : false;
		}

		bool ISelectionManager.IsMaxSelectedItemsExceeded( Infragistics.Shared.ISelectableItem item )
		{
			return (isPenInputPanelPoppedUp) ? ((ISelectionManager)this.UltraPenInputPanel).IsMaxSelectedItemsExceeded(item) : true;
		}

		Infragistics.Shared.ISelectableItem ISelectionManager.ItemNearestPoint( Point point, Infragistics.Shared.ISelectableItem lastItem  )
		{
			return (isPenInputPanelPoppedUp) ? ((ISelectionManager)this.UltraPenInputPanel).ItemNearestPoint(point, lastItem) : null;
		}

		void ISelectionManager.OnDragEnd( bool cancelled )
		{
			if (isPenInputPanelPoppedUp)
				((ISelectionManager)this.UltraPenInputPanel).OnDragEnd( cancelled );
		}

		void ISelectionManager.OnDragMove( ref MouseMessageInfo msginfo )
		{
			if (isPenInputPanelPoppedUp)
				((ISelectionManager)this.UltraPenInputPanel).OnDragMove( ref msginfo );
		}

		bool ISelectionManager.OnDragStart( Infragistics.Shared.ISelectableItem item, Point mousePosition )
		{
			return (isPenInputPanelPoppedUp) ? ((ISelectionManager)this.UltraPenInputPanel).OnDragStart( item, mousePosition ) : true;
		}

		void ISelectionManager.OnMouseUp( ref MouseMessageInfo msginfo )
		{
			if (isPenInputPanelPoppedUp)
				((ISelectionManager)this.UltraPenInputPanel).OnMouseUp( ref msginfo );
		}

		bool ISelectionManager.SelectItem( Infragistics.Shared.ISelectableItem item, bool clearExistingSelection )
		{
			return (isPenInputPanelPoppedUp) ? ((ISelectionManager)this.UltraPenInputPanel).SelectItem( item, clearExistingSelection ) : true;
		}

		bool ISelectionManager.SelectRange( Infragistics.Shared.ISelectableItem item, bool clearExistingSelection )
		{
			return (isPenInputPanelPoppedUp) ? ((ISelectionManager)this.UltraPenInputPanel).SelectRange( item, clearExistingSelection ) : true;
		}

		void ISelectionManager.SetInitialSelection( Infragistics.Shared.ISelectableItem item )
		{
			if (isPenInputPanelPoppedUp)
				((ISelectionManager)this.UltraPenInputPanel).SetInitialSelection( item );
		}

		void ISelectionManager.SetPivotItem( Infragistics.Shared.ISelectableItem item, bool IsRangeSelect )
		{
			if (isPenInputPanelPoppedUp)
				((ISelectionManager)this.UltraPenInputPanel).SetPivotItem( item, IsRangeSelect );
		}

		void ISelectionManager.TranslateItem( ref Infragistics.Shared.ISelectableItem item )
		{
			if (isPenInputPanelPoppedUp)
				((ISelectionManager)this.UltraPenInputPanel).TranslateItem( ref item );
		}

		bool ISelectionManager.UnselectItem( Infragistics.Shared.ISelectableItem item, bool clearExistingSelection )
		{
			return (isPenInputPanelPoppedUp) ? ((ISelectionManager)this.UltraPenInputPanel).UnselectItem( item, clearExistingSelection ) : true;		
		}
				
		bool ISelectionManager.UnselectRange( Infragistics.Shared.ISelectableItem item, bool clearExistingSelection )
		{
			return (isPenInputPanelPoppedUp) ? ((ISelectionManager)this.UltraPenInputPanel).UnselectRange( item, clearExistingSelection ) : true;
		}


		#endregion ISelectionMananger

		#region ISupportInitialize Members

		void ISupportInitialize.BeginInit()
		{
			// While initializing, registration is deferred and sub-object notifications are
			// ignored.
			this.initializing = true;
		}

		void ISupportInitialize.EndInit()
		{
			// Registration happens only after initialization ends, so the manager sees a fully
			// configured provider.
			this.initializing = false;

			// Without a containing control nothing is registered. A provider that is never given a
			// form therefore shows no buttons.
			if ( this.ContainingControl != null )
				InkProviderManager.RegisterInkProvider( this, this.ContainingControl );
		}

		#endregion //ISupportInitialize Members

		#endregion // Properties

		#region Private/Internal Fields and Constants

		private Infragistics.Shared.UltraLicense license = null;

		/// <summary>
		/// This is the preferred ink button width in pixels, clamped by the space the editor
		/// offers.
		/// </summary>
		private static readonly int INK_EDITOR_POPUPBUTTON_PREFERRED_WIDTH	= 24;
		
		// CloseUpEventHandler instance is created "on demand".
		//
		private EventHandler closeUpEventHandler				= null;

		private System.Windows.Forms.ContainerControl containingControl = null;

		private Image	defaultInkEditorPopupButtonImage = null;
		private System.IO.Stream inkEditorPopupButtonImageStream = null;

		/// <summary>
		/// Indicates whether penInputPanel UIElement is displayed on the screen.
		/// </summary>
		private bool isPenInputPanelPoppedUp = false;

		// penInputPanel instance is created "on demand".
		//
		private UltraPenInputPanelInternal penInputPanel			= null;
		
		// currentEmbeddableEditor is reset everytime penInputPanel is dropped/closed.
		//
		private EmbeddableEditorBase currentEmbeddableEditor	= null;

		// This is used to keep track of which control the currentEmbeddableEditor editor
		// editor is on.
		//
		private Control currentEmbeddableEditorControl			= null;

		// commitPenInputPanelChanges is reset everytime penInputPanel is dropped/closed.
		//
		private bool	commitPenInputPanelChanges				= false;

		// originalEditText is reset everytime penInputPanel is dropped/closed.
		//
		private string	originalEditText						= string.Empty;

		/// <summary>
		/// Indicates whether or not the InkProvider is currently in initialization mode
		/// </summary>
		private bool	initializing							= false;

		// We need to keep track of what the value of the last editor was so we know if we need
		// to change anything in the penInputPanel when we redisplay it
		private EmbeddableEditorOwnerBase lastEditorOwner = null;
		private EmbeddableEditorBase lastEditor			= null;
		private object lastOwnerContext					= null;
		/// <summary>
		/// These fields describe the editor and text the panel was last initialized for.
		/// PopupUltraPenInputPanel compares against them to decide whether the panel must be
		/// reinitialized.
		/// </summary>
		private string lastEditorValue					= string.Empty;

		#endregion // Private/Internal Fields and Constants

		#region Private Fields and Constants

		// ShowGesturePanel Property
		private bool showGesturePanel							= true;
	
		// InkMode Property
		private InputMode inputMode								= Infragistics.Win.Ink.InputMode.Ink;
	
		// InputModeSelectable Property
		private bool inputModeSelectable						= true;	
		// Appearance-related members
		private AppearanceHolder appearanceHolder	= null;
		private AppearancesCollection appearances	= null;
		private AppearanceHolder gesturePanelAppearanceHolder	= null;
		private AppearanceHolder inkAreaAppearanceHolder	= null;
		private AppearanceHolder textAreaAppearanceHolder	= null;
		private AppearanceHolder maskCharacterAppearanceHolder = null;
		private AppearanceHolder activeMaskCharacterAppearanceHolder = null;
		private AppearanceHolder invalidMaskCharacterAppearanceHolder = null;

		private UltraInkProviderEventManager eventManager		= null;

		// TextRecognitionDelay
		private int textRecognitionDelay						= DEFAULT_TEXT_RECOGNITION_DELAY;
		/// <summary>
		/// These defaults back the Should/Reset methods and the field initializers, so all three
		/// agree on the default value.
		/// </summary>
		internal static readonly int DEFAULT_TEXT_RECOGNITION_DELAY = 700;

		// PenThickness
		private int penThickness								= DEFAULT_PEN_THICKNESS;
		internal static readonly int DEFAULT_PEN_THICKNESS		= 1;

		// PenPressureIgnored
		private bool penPressureIgnored = false;

		// ShowInkButton
		private ShowInkButton showInkButton = ShowInkButton.Default;

		#endregion // Private Fields and Constants

		#region Other Fields and Methods

		private SubObjectPropChangeEventHandler subObjectPropChangeHandler = null;

		#endregion //Other Fields and Methods
	}

	#endregion // UltraInkProvider
}
