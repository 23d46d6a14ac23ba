using System;
using System.Windows.Forms;
using System.ComponentModel;

using Microsoft.Win32;
using System.Runtime.Serialization;
using System.Security; 

using Infragistics.Shared;
using Infragistics.Shared.Serialization;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinDock
{
	/// <summary>
	/// Represents the look and feel of a pane.
	/// </summary>
	[Serializable]
    [TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
	public class PaneSettings : Infragistics.Shared.SubObjectBase, ISerializable, IDeserializationCallback
	{
		// Constants
		//
		internal const int PaddingDefault = -1;
		internal const int TabWidthDefault = -1;
		private const int PaddingMinimum = -1;
		private const int TabWidthMinimum = -1;

		// Private vars
		//
		private UltraDockManager	manager								= null;

		// Pane settings
		//
		private AppearanceHolder	appearanceHolder					= null;
		private AppearanceHolder	activeCaptionAppearanceHolder		= null;
		private AppearanceHolder	activePaneAppearanceHolder			= null;
		private AppearanceHolder	activeTabAppearanceHolder			= null;
		DefaultableBoolean	    	allowPin							= DefaultableBoolean.Default;
		DefaultableBoolean	    	allowDragging						= DefaultableBoolean.Default;
		DefaultableBoolean	    	allowDockLeft						= DefaultableBoolean.Default;
		DefaultableBoolean	    	allowDockTop						= DefaultableBoolean.Default;
		DefaultableBoolean	    	allowDockRight						= DefaultableBoolean.Default;
		DefaultableBoolean	    	allowDockBottom						= DefaultableBoolean.Default;
		DefaultableBoolean	    	allowClose							= DefaultableBoolean.Default;
		DefaultableBoolean	    	allowFloating						= DefaultableBoolean.Default;
		DefaultableBoolean	    	allowMaximize						= DefaultableBoolean.Default;
		DefaultableBoolean	    	allowMinimize						= DefaultableBoolean.Default;
		DefaultableBoolean	    	allowResize							= DefaultableBoolean.Default;
		UIElementBorderStyle		borderStylePane						= UIElementBorderStyle.Default;
		UIElementBorderStyle		borderStyleCaption					= UIElementBorderStyle.Default;
		AppearanceHolder			captionAppearanceHolder				= null;
		AppearanceHolder			hotTrackingCaptionAppearanceHolder	= null;
		AppearanceHolder			hotTrackingTabAppearanceHolder		= null;
		DefaultableBoolean	    	showCaption							= DefaultableBoolean.Default;
		int							paddingLeft							= PaddingDefault;
		int							paddingRight						= PaddingDefault;
		int							paddingTop							= PaddingDefault;
		int							paddingBottom						= PaddingDefault;
		AppearanceHolder			paneAppearanceHolder				= null;
		AppearanceHolder			tabAppearanceHolder					= null;
		int							tabWidth							= TabWidthDefault;
		AppearanceHolder			selectedTabAppearanceHolder			= null;
		AppearanceHolder			activeSlidingGroupAppearanceHolder	= null;
		AppearanceHolder			hotTrackingSlidingGroupAppearanceHolder	= null;
		AppearanceHolder			slidingGroupAppearanceHolder		= null;
		AppearanceHolder			selectedSlidingGroupAppearanceHolder = null;
		PaneDoubleClickAction		doubleClickAction					= PaneDoubleClickAction.Default;
		DefaultableBoolean			canDisplayAsMdiChild				= DefaultableBoolean.Default;

		
        #region Constructor
        
        /// <summary>
		/// Initializes a new instance of the <see cref="PaneSettings"/> class.
		/// </summary>
		public PaneSettings()
		{
		}
		#endregion //Constructor

        #region Deserialization Constructor
        
        /// <summary>
        /// Initializes a new instance of the <see cref="PaneSettings"/> class and deserializes its data.
        /// </summary>
        /// <param name="info"><see cref="SerializationInfo"/>Serialization Info</param>
        /// <param name="context"><see cref="StreamingContext"/>Streaming Context</param>
        protected PaneSettings(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            this.manager            = null;
            this.appearanceHolder   = null;
            this.activeCaptionAppearanceHolder   = null;
            this.activePaneAppearanceHolder   = null;
            this.activeTabAppearanceHolder   = null;
            this.allowPin   = DefaultableBoolean.Default;
            this.allowDragging   = DefaultableBoolean.Default;
            this.allowDockLeft   = DefaultableBoolean.Default;
            this.allowDockTop   = DefaultableBoolean.Default;
            this.allowDockRight   = DefaultableBoolean.Default;
            this.allowDockBottom   = DefaultableBoolean.Default;
            this.allowClose   = DefaultableBoolean.Default;
            this.allowFloating   = DefaultableBoolean.Default;
            this.allowMaximize   = DefaultableBoolean.Default;
            this.allowMinimize   = DefaultableBoolean.Default;
            this.allowResize   = DefaultableBoolean.Default;
            this.borderStylePane   = UIElementBorderStyle.Default;
            this.borderStyleCaption   = UIElementBorderStyle.Default;
            this.captionAppearanceHolder   = null;
            this.hotTrackingCaptionAppearanceHolder   = null;
            this.hotTrackingTabAppearanceHolder   = null;
            this.showCaption   = DefaultableBoolean.Default;
            this.paddingLeft   = PaddingDefault;
            this.paddingRight   = PaddingDefault;
            this.paddingTop   = PaddingDefault;
            this.paddingBottom   = PaddingDefault;
            this.paneAppearanceHolder   = null;
            this.tabAppearanceHolder   = null;
            this.tabWidth   = TabWidthDefault;
            this.activeSlidingGroupAppearanceHolder   = null;
            this.hotTrackingSlidingGroupAppearanceHolder   = null;
            this.slidingGroupAppearanceHolder   = null;
            this.doubleClickAction   = PaneDoubleClickAction.Default;
            this.canDisplayAsMdiChild   = DefaultableBoolean.Default;

            // Loop through our serialization info and update the corresponding properties
            // 
            foreach ( SerializationEntry entry in info )
            {
                switch ( entry.Name )
                {
                    case "Appearance":   
						this.appearanceHolder = (AppearanceHolder)Utils.DeserializeProperty( entry, typeof(AppearanceHolder), this.appearanceHolder );
						break;
					case "ActiveCaptionAppearance":   
						this.activeCaptionAppearanceHolder = (AppearanceHolder)Utils.DeserializeProperty( entry, typeof(AppearanceHolder), this.activeCaptionAppearanceHolder );
						break;
					case "ActivePaneAppearance":   
						this.activePaneAppearanceHolder = (AppearanceHolder)Utils.DeserializeProperty( entry, typeof(AppearanceHolder), this.activePaneAppearanceHolder );
						break;
					case "ActiveTabAppearance":   
						this.activeTabAppearanceHolder = (AppearanceHolder)Utils.DeserializeProperty( entry, typeof(AppearanceHolder), this.activeTabAppearanceHolder );
						break;
					case "CaptionAppearance":   
						this.captionAppearanceHolder = (AppearanceHolder)Utils.DeserializeProperty( entry, typeof(AppearanceHolder), this.captionAppearanceHolder );
						break;
					case "HotTrackingCaptionAppearance":   
						this.hotTrackingCaptionAppearanceHolder = (AppearanceHolder)Utils.DeserializeProperty( entry, typeof(AppearanceHolder), this.hotTrackingCaptionAppearanceHolder );
						break;
					case "HotTrackingTabAppearance":   
						this.hotTrackingTabAppearanceHolder = (AppearanceHolder)Utils.DeserializeProperty( entry, typeof(AppearanceHolder), this.hotTrackingTabAppearanceHolder );
						break;
					case "PaneAppearance":   
						this.paneAppearanceHolder = (AppearanceHolder)Utils.DeserializeProperty( entry, typeof(AppearanceHolder), this.paneAppearanceHolder );
						break;
					case "TabAppearance":   
						this.tabAppearanceHolder = (AppearanceHolder)Utils.DeserializeProperty( entry, typeof(AppearanceHolder), this.tabAppearanceHolder );
						break;
					case "Tag":
						this.DeserializeTag(entry);
						break;
					case "AllowClose":
						this.allowClose = (DefaultableBoolean)Utils.DeserializeProperty( entry, typeof(DefaultableBoolean), allowClose );
						break;
					case "AllowDockBottom":
						this.allowDockBottom = (DefaultableBoolean)Utils.DeserializeProperty( entry, typeof(DefaultableBoolean), allowDockBottom );
						break;
					case "AllowDockingLeft":
						this.allowDockLeft = (DefaultableBoolean)Utils.DeserializeProperty( entry, typeof(DefaultableBoolean), allowDockLeft );
						break;
					case "AllowDockingRight":
						this.allowDockRight = (DefaultableBoolean)Utils.DeserializeProperty( entry, typeof(DefaultableBoolean), allowDockRight );
						break;
					case "AllowDockingTop":
						this.allowDockTop = (DefaultableBoolean)Utils.DeserializeProperty( entry, typeof(DefaultableBoolean), allowDockTop );
						break;
					case "AllowMinimize":
						this.allowMinimize = (DefaultableBoolean)Utils.DeserializeProperty( entry, typeof(DefaultableBoolean), allowMinimize );
						break;
					case "AllowMaximize":
						this.allowMaximize = (DefaultableBoolean)Utils.DeserializeProperty( entry, typeof(DefaultableBoolean), allowMaximize );
						break;
					case "AllowPin":
						this.allowPin = (DefaultableBoolean)Utils.DeserializeProperty( entry, typeof(DefaultableBoolean), allowPin );
						break;
					case "AllowDragging":
						this.allowDragging = (DefaultableBoolean)Utils.DeserializeProperty( entry, typeof(DefaultableBoolean), allowDragging );
						break;
					case "AllowFloating":
						this.allowFloating = (DefaultableBoolean)Utils.DeserializeProperty( entry, typeof(DefaultableBoolean), allowFloating );
						break;
					case "AllowResize":
						this.allowResize = (DefaultableBoolean)Utils.DeserializeProperty( entry, typeof(DefaultableBoolean), allowResize );
						break;
					case "ShowCaption":
						this.showCaption = (DefaultableBoolean)Utils.DeserializeProperty( entry, typeof(DefaultableBoolean), showCaption );
						break;
					case "BorderStyleCaption":
						this.borderStyleCaption = (UIElementBorderStyle)Utils.DeserializeProperty( entry, typeof(UIElementBorderStyle), borderStyleCaption );
						break;
					case "BorderStylePane":
						this.borderStylePane = (UIElementBorderStyle)Utils.DeserializeProperty( entry, typeof(UIElementBorderStyle), borderStylePane );
						break;
					case "PaddingBottom":
						this.paddingBottom = (int)Utils.DeserializeProperty( entry, typeof(int), paddingBottom );
						break;
					case "PaddingLeft":
						this.paddingLeft = (int)Utils.DeserializeProperty( entry, typeof(int), paddingLeft );
						break;
					case "PaddingRight":
						this.paddingRight = (int)Utils.DeserializeProperty( entry, typeof(int), paddingRight );
						break;
					case "PaddingTop":
						this.paddingTop = (int)Utils.DeserializeProperty( entry, typeof(int), paddingTop );
						break;
					case "TabWidth":
						this.tabWidth = (int)Utils.DeserializeProperty( entry, typeof(int), tabWidth );
						break;
					case "ActiveSlidingGroupAppearance":
						this.activeSlidingGroupAppearanceHolder = (AppearanceHolder)Utils.DeserializeProperty( entry, typeof(AppearanceHolder), this.activeSlidingGroupAppearanceHolder );
						break;
					case "HotTrackingSlidingGroupAppearance":
						this.hotTrackingSlidingGroupAppearanceHolder = (AppearanceHolder)Utils.DeserializeProperty( entry, typeof(AppearanceHolder), this.hotTrackingSlidingGroupAppearanceHolder );
						break;
					case "SlidingGroupAppearance":
						this.slidingGroupAppearanceHolder = (AppearanceHolder)Utils.DeserializeProperty( entry, typeof(AppearanceHolder), this.slidingGroupAppearanceHolder );
						break;
					case "DoubleClickAction":
						this.doubleClickAction = (PaneDoubleClickAction)Utils.DeserializeProperty( entry, typeof(PaneDoubleClickAction), this.doubleClickAction );
						break;
					case "CanDisplayAsMdiChild":
						this.canDisplayAsMdiChild = (DefaultableBoolean)Utils.DeserializeProperty( entry, typeof(DefaultableBoolean), this.canDisplayAsMdiChild );
						break;
					case "SelectedSlidingGroupAppearance":
						this.selectedSlidingGroupAppearanceHolder = (AppearanceHolder)Utils.DeserializeProperty( entry, typeof(AppearanceHolder), this.selectedSlidingGroupAppearanceHolder );
						break;
					case "SelectedTabAppearance":
						this.selectedTabAppearanceHolder = (AppearanceHolder)Utils.DeserializeProperty( entry, typeof(AppearanceHolder), this.selectedTabAppearanceHolder );
						break;
                }
            }
        }
        
        #endregion //Deserialization Constructor

        #region ISerializable Implementation
        
        void ISerializable.GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            if ( this.ShouldSerializeAppearance( ) )
                Utils.SerializeProperty( info, "Appearance", this.appearanceHolder );

            if ( this.ShouldSerializeActiveCaptionAppearance( ) )   
                Utils.SerializeProperty( info, "ActiveCaptionAppearance", this.activeCaptionAppearanceHolder );

            if ( this.ShouldSerializeActivePaneAppearance( ) )   
                Utils.SerializeProperty( info, "ActivePaneAppearance", this.activePaneAppearanceHolder );

            if ( this.ShouldSerializeActiveTabAppearance( ) )   
                Utils.SerializeProperty( info, "ActiveTabAppearance", this.activeTabAppearanceHolder );

            if ( this.ShouldSerializeCaptionAppearance( ) )   
                Utils.SerializeProperty( info, "CaptionAppearance", this.captionAppearanceHolder );

            if ( this.ShouldSerializeHotTrackingCaptionAppearance( ) )   
                Utils.SerializeProperty( info, "HotTrackingCaptionAppearance", this.hotTrackingCaptionAppearanceHolder );

            if ( this.ShouldSerializeHotTrackingTabAppearance( ) )   
                Utils.SerializeProperty( info, "HotTrackingTabAppearance", this.hotTrackingTabAppearanceHolder );

            if ( this.ShouldSerializePaneAppearance( ) )   
                Utils.SerializeProperty( info, "PaneAppearance", this.paneAppearanceHolder );

            if ( this.ShouldSerializeTabAppearance( ) )   
                Utils.SerializeProperty( info, "TabAppearance", this.tabAppearanceHolder );

            // Call SerializeTag to serialize the Tag property

            this.SerializeTag(info);

            if ( this.AllowClose != DefaultableBoolean.Default )   
                Utils.SerializeProperty( info, "AllowClose", this.AllowClose );

            if ( this.AllowDockBottom != DefaultableBoolean.Default )   
                Utils.SerializeProperty( info, "AllowDockBottom", this.AllowDockBottom );

            if ( this.AllowDockLeft != DefaultableBoolean.Default )   
                Utils.SerializeProperty( info, "AllowDockingLeft", this.AllowDockLeft );

            if ( this.AllowDockRight != DefaultableBoolean.Default )   
                Utils.SerializeProperty( info, "AllowDockingRight", this.AllowDockRight );

            if ( this.AllowDockTop != DefaultableBoolean.Default )   
                Utils.SerializeProperty( info, "AllowDockingTop", this.AllowDockTop );

            if ( this.AllowMinimize != DefaultableBoolean.Default )   
                Utils.SerializeProperty( info, "AllowMinimize", this.AllowMinimize );

            if ( this.AllowMaximize != DefaultableBoolean.Default )   
                Utils.SerializeProperty( info, "AllowMaximize", this.AllowMaximize );

            if ( this.AllowPin != DefaultableBoolean.Default )   
                Utils.SerializeProperty( info, "AllowPin", this.AllowPin );

            if ( this.AllowDragging != DefaultableBoolean.Default )   
                Utils.SerializeProperty( info, "AllowDragging", this.AllowDragging );

            if ( this.AllowFloating != DefaultableBoolean.Default )   
                Utils.SerializeProperty( info, "AllowFloating", this.AllowFloating );

            if ( this.AllowResize != DefaultableBoolean.Default )   
                Utils.SerializeProperty( info, "AllowResize", this.AllowResize );

            if ( this.ShowCaption != DefaultableBoolean.Default )   
                Utils.SerializeProperty( info, "ShowCaption", this.ShowCaption );

            if ( this.BorderStyleCaption != UIElementBorderStyle.Default )   
                Utils.SerializeProperty( info, "BorderStyleCaption", this.BorderStyleCaption );

            if ( this.BorderStylePane != UIElementBorderStyle.Default )   
                Utils.SerializeProperty( info, "BorderStylePane", this.BorderStylePane );

            if ( this.PaddingBottom != PaddingDefault )   
                Utils.SerializeProperty( info, "PaddingBottom", this.PaddingBottom );

            if ( this.PaddingLeft != PaddingDefault )   
                Utils.SerializeProperty( info, "PaddingLeft", this.PaddingLeft );

            if ( this.PaddingRight != PaddingDefault )   
                Utils.SerializeProperty( info, "PaddingRight", this.PaddingRight );

            if ( this.PaddingTop != PaddingDefault )   
                Utils.SerializeProperty( info, "PaddingTop", this.PaddingTop );

            if ( this.TabWidth != TabWidthDefault )   
                Utils.SerializeProperty( info, "TabWidth", this.TabWidth );

            if ( this.ShouldSerializeActiveSlidingGroupAppearance( ) )   
                Utils.SerializeProperty( info, "ActiveSlidingGroupAppearance", this.activeSlidingGroupAppearanceHolder );

            if ( this.ShouldSerializeHotTrackingSlidingGroupAppearance( ) )   
                Utils.SerializeProperty( info, "HotTrackingSlidingGroupAppearance", this.hotTrackingSlidingGroupAppearanceHolder );

            if ( this.ShouldSerializeSlidingGroupAppearance( ) )   
                Utils.SerializeProperty( info, "SlidingGroupAppearance", this.slidingGroupAppearanceHolder );

            if ( this.DoubleClickAction != PaneDoubleClickAction.Default )   
                Utils.SerializeProperty( info, "DoubleClickAction", this.DoubleClickAction );

			if ( this.CanDisplayAsMdiChild != DefaultableBoolean.Default )   
				Utils.SerializeProperty( info, "CanDisplayAsMdiChild", this.canDisplayAsMdiChild );

			if ( this.ShouldSerializeSelectedSlidingGroupAppearance( ) )   
				Utils.SerializeProperty( info, "SelectedSlidingGroupAppearance", this.selectedSlidingGroupAppearanceHolder );

			if ( this.ShouldSerializeSelectedTabAppearance( ) )   
				Utils.SerializeProperty( info, "SelectedTabAppearance", this.selectedTabAppearanceHolder );


			this.GetObjectData( info, context );
        }
        #endregion //ISerializable Implementation	
    
        #region Clone

		/// <summary>
		/// Returns a clone copy of this instance. The new object will have all the 
		/// same settings as this object.
		/// </summary>
		public object Clone()
		{
			PaneSettings clone = new PaneSettings();
			clone.InitializeFrom( this );
			return clone;
		}
		
        #endregion //Clone

        #region Appearance

		/// <summary>
		/// Returns or sets an Appearance object that determines the formatting of all panes.
		/// </summary>
		/// <remarks>
		/// <p class="body">When a user first clicks a pane to give it focus, it becomes the active pane. The ActivePaneAppearance property lets you specify a different Appearance effect for the active pane and the Appearance property lets you determine the appearance for the pane when it is not active This property all the appearance that determines the formatting of inactive panes.</p>
		/// <p class="body">For information about how to use an Appearance object, see "Displaying Objects with Appearance Settings" in the Windows Forms User's Guide.</p>
		/// </remarks>
		/// <seealso cref="ActivePaneAppearance"/>  
		[ LocalizedDescription("LD_PaneSettings_P_Appearance") ]
		[ LocalizedCategory("LC_Appearance")]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]
		public AppearanceBase Appearance
		{
			get
			{
				if ( null == this.appearanceHolder )
				{
					this.appearanceHolder = new AppearanceHolder();
					this.appearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
				}

				if ( null != this.manager )
					this.appearanceHolder.Collection = manager.Appearances;

				return this.appearanceHolder.Appearance;
			}

			set 
			{
				if ( null == this.appearanceHolder || !this.appearanceHolder.HasAppearance || value != this.appearanceHolder.Appearance )
				{
					if ( null == this.appearanceHolder )
					{
						this.appearanceHolder = new AppearanceHolder();

						if ( null != manager )
							appearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
					}

					if ( null != manager )
						appearanceHolder.Collection = manager.Appearances;

					this.appearanceHolder.Appearance = value;

					NotifyPropChange( PropertyIds.Appearance );
				}
			}
		}

		/// <summary>
		/// Returns whether an Appearance instance has been created.
		/// </summary>
		/// <remarks>
		/// <p class="body">For information about how to use an Appearance object, see "Displaying Objects with Appearance Settings" in the Windows Forms User's Guide.</p>
		/// </remarks>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ), Browsable(false)]
		public bool HasAppearance 
		{ 
			get { return this.appearanceHolder != null && this.appearanceHolder.HasAppearance; }
		}

		/// <summary>
		/// Returns whether an Appearance instance has been created and needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeAppearance() 
		{ 
			return this.HasAppearance && this.appearanceHolder.ShouldSerialize( ); 
		}
	
		/// <summary>
		/// Resets the Appearance by releasing it.
		/// </summary>
		/// <remarks>
		/// Resets the Appearance by releasing it, which causes the handle to be decremented.
		/// </remarks>
		[EditorBrowsableAttribute(EditorBrowsableState.Advanced)]
		public void ResetAppearance() 
		{
			if ( this.HasAppearance ) 
			{
				this.appearanceHolder.Reset( );
				this.NotifyPropChange( PropertyIds.Appearance );
			}
		}

		/// <summary>
		/// Returns or sets an object that specifies how to display an active pane.
		/// </summary>
		/// <remarks>
		/// <p class="body">When a user first clicks a pane to give it focus, it becomes the active pane. The ActivePaneAppearance property lets you specify a different Appearance effect for the active pane and the Appearance property lets you determine the appearance for the pane when it is not active This property all the appearance that determines the formatting of inactive panes.</p>
		/// <p class="body">To use the ActivePaneAppearance property in code, you assign an Appearance object to it and assign Appearance object's property values.</p>
		/// </remarks>
		/// <seealso cref="Appearance"/>  
		[ LocalizedCategory("LC_Appearance")]
		[ LocalizedDescription("LD_PaneSettings_P_ActivePaneAppearance") ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]
		public AppearanceBase ActivePaneAppearance
		{
			get
			{
				if ( null == this.activePaneAppearanceHolder )
				{
					this.activePaneAppearanceHolder = new AppearanceHolder();
					this.activePaneAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
				}

				if ( null != manager )
					this.activePaneAppearanceHolder.Collection = manager.Appearances;

				return this.activePaneAppearanceHolder.Appearance;
			}

			set 
			{
				if ( null == this.activePaneAppearanceHolder || !this.activePaneAppearanceHolder.HasAppearance || value != this.activePaneAppearanceHolder.Appearance )
				{
					if ( null == this.activePaneAppearanceHolder )
					{
						this.activePaneAppearanceHolder = new AppearanceHolder();
						if ( null != manager )
							this.activePaneAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
					}

					if ( null != manager )
						this.activePaneAppearanceHolder.Collection = manager.Appearances;

					this.activePaneAppearanceHolder.Appearance = value;

					NotifyPropChange( PropertyIds.ActivePaneAppearance );
				}
			}
		}

		/// <summary>
		/// Returns whether an ActivePaneAppearance instance has been created.
		/// </summary>
		/// <remarks>
		/// <p class="body">When a user first clicks a pane to give it focus, it becomes the active pane. The ActivePaneAppearance property lets you specify a different Appearance effect for the active pane and the Appearance property lets you determine the appearance for the pane when it is not active This property all the appearance that determines the formatting of inactive panes.</p>
		/// <p class="body">For information about how to use an Appearance object, see "Displaying Objects with Appearance Settings" in the Windows Forms User's Guide.</p>
		/// </remarks>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ), Browsable(false)]
		public bool HasActivePaneAppearance 
		{ 
			get { return null != this.activePaneAppearanceHolder && this.activePaneAppearanceHolder.HasAppearance; }
		}

		/// <summary>
		/// Returns whether an Appearance instance has been created and needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeActivePaneAppearance() 
		{ 
			return this.HasActivePaneAppearance && this.activePaneAppearanceHolder.ShouldSerialize( ); 
		}
	
		/// <summary>
		/// Resets the ActivePaneAppearance by releasing it.
		/// </summary>
		/// <remarks>
		/// <p class="body">When a user first clicks a pane to give it focus, it becomes the active pane. The ActivePaneAppearance property lets you specify a different Appearance effect for the active pane and the Appearance property lets you determine the appearance for the pane when it is not active This property all the appearance that determines the formatting of inactive panes.</p>
		/// Resets the ActivePaneAppearance by releasing it, which causes the handle to be decremented.
		/// </remarks> 
		/// <seealso cref="Appearance"/>  
		[EditorBrowsableAttribute(EditorBrowsableState.Advanced)]
		public void ResetActivePaneAppearance() 
		{
			if ( this.HasActivePaneAppearance ) 
			{
				this.activePaneAppearanceHolder.Reset( );
				this.NotifyPropChange( PropertyIds.ActivePaneAppearance );
			}
		}
		
		/// <summary>
		/// Returns or sets an object that specifies how to display an active caption (caption of an active pane).
		/// </summary>
		/// <remarks>
		/// <p class="body">To use the ActiveCaptionAppearance property in code, you assign an Appearance object to it and assign Appearance object's property values.</p>
		/// </remarks>
		/// <seealso cref="Appearance"/>  
		[ LocalizedCategory("LC_Appearance")]
		[ LocalizedDescription("LD_PaneSettings_P_ActiveCaptionAppearance") ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]
		public AppearanceBase  ActiveCaptionAppearance
		{
			get
			{
				if ( null == this.activeCaptionAppearanceHolder )
				{
					this.activeCaptionAppearanceHolder = new AppearanceHolder();
					this.activeCaptionAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
				}

				if ( null != manager )
					this.activeCaptionAppearanceHolder.Collection = manager.Appearances;

				return this.activeCaptionAppearanceHolder.Appearance;
			}

			set 
			{
				if ( null == this.activeCaptionAppearanceHolder || !this.activeCaptionAppearanceHolder.HasAppearance || value != this.activeCaptionAppearanceHolder.Appearance )
				{
					if ( null == this.activeCaptionAppearanceHolder )
					{
						this.activeCaptionAppearanceHolder = new AppearanceHolder();
						if ( null != manager )
							this.activeCaptionAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
					}

					if ( null != manager )
						this.activeCaptionAppearanceHolder.Collection = manager.Appearances;

					this.activeCaptionAppearanceHolder.Appearance = value;

					NotifyPropChange( PropertyIds.ActiveCaptionAppearance );
				}
			}
		}

		/// <summary>
		/// Returns whether an ActiveCaptionAppearance instance has been created.
		/// </summary>
		/// <remarks>
		/// <p class="body">For information about how to use an Appearance object, see "Displaying Objects with Appearance Settings" in the Windows Forms User's Guide.</p>
		/// </remarks>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ), Browsable(false)]
		public bool HasActiveCaptionAppearance 
		{ 
			get { return null != this.activeCaptionAppearanceHolder && this.activeCaptionAppearanceHolder.HasAppearance; }
		}

		/// <summary>
		/// Returns whether an Appearance instance has been created and needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeActiveCaptionAppearance() 
		{ 
			return this.HasActiveCaptionAppearance && this.activeCaptionAppearanceHolder.ShouldSerialize( ); 
		}
	
		/// <summary>
		/// Resets the ActiveCaptionAppearance by releasing it.
		/// </summary>
		[EditorBrowsableAttribute(EditorBrowsableState.Advanced)]
		public void ResetActiveCaptionAppearance() 
		{
			if ( this.HasActiveCaptionAppearance ) 
			{
				this.activeCaptionAppearanceHolder.Reset( );
				this.NotifyPropChange( PropertyIds.ActiveCaptionAppearance );
			}
		}


		/// <summary>
		/// Returns or sets an object that specifies how to display a caption within inactive panes.
		/// </summary>
		/// <remarks>
		/// <p class="body">To use the CaptionAppearance property in code, you assign an Appearance object to it and assign Appearance object's property values.</p>
		/// </remarks>
		/// <seealso cref="Appearance"/>  
		[ LocalizedCategory("LC_Appearance")]
		[ LocalizedDescription("LD_PaneSettings_P_CaptionAppearance") ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]
		public AppearanceBase CaptionAppearance
		{
			get
			{
				if ( null == this.captionAppearanceHolder )
				{
					this.captionAppearanceHolder = new AppearanceHolder();
					this.captionAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
				}

				if ( null != manager )
					this.captionAppearanceHolder.Collection = manager.Appearances;

				return this.captionAppearanceHolder.Appearance;
			}

			set 
			{
				if ( null == this.captionAppearanceHolder || !this.captionAppearanceHolder.HasAppearance || value != this.captionAppearanceHolder.Appearance )
				{
					if ( null == this.captionAppearanceHolder )
					{
						this.captionAppearanceHolder = new AppearanceHolder();
						if ( null != manager )
							this.captionAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
					}

					if ( null != manager )
						this.captionAppearanceHolder.Collection = manager.Appearances;

					this.captionAppearanceHolder.Appearance = value;

					NotifyPropChange( PropertyIds.CaptionAppearance );
				}
			}
		}

		/// <summary>
		/// Returns whether an CaptionAppearance instance has been created.
		/// </summary>
		/// <remarks>
		/// <p class="body">For information about how to use an Appearance object, see "Displaying Objects with Appearance Settings" in the Windows Forms User's Guide.</p>
		/// </remarks>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ), Browsable(false)]
		public bool HasCaptionAppearance 
		{ 
			get { return null != this.captionAppearanceHolder && this.captionAppearanceHolder.HasAppearance; }
		}

		/// <summary>
		/// Returns whether an Appearance instance has been created and needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeCaptionAppearance() 
		{ 
			return this.HasCaptionAppearance && this.captionAppearanceHolder.ShouldSerialize( ); 
		}
	
		/// <summary>
		/// Resets the CaptionAppearance by releasing it.
		/// </summary>
		[EditorBrowsableAttribute(EditorBrowsableState.Advanced)]
		public void ResetCaptionAppearance() 
		{
			if ( this.HasCaptionAppearance ) 
			{
				this.captionAppearanceHolder.Reset( );
				this.NotifyPropChange( PropertyIds.CaptionAppearance );
			}
		}


		/// <summary>
		/// Returns or sets an object that specifies how to display a hot tracking caption.
		/// </summary>
		/// <remarks>
		/// <p class="body">To use the HotTrackingCaptionAppearance property in code, you assign an Appearance object to it and assign Appearance object's property values.</p>
		/// </remarks>
		/// <seealso cref="Appearance"/>  
		[ LocalizedCategory("LC_Appearance")]
		[ LocalizedDescription("LD_PaneSettings_P_HotTrackingCaptionAppearance") ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]
		public AppearanceBase HotTrackingCaptionAppearance
		{
			get
			{
				if ( null == this.hotTrackingCaptionAppearanceHolder )
				{
					this.hotTrackingCaptionAppearanceHolder = new AppearanceHolder();
					this.hotTrackingCaptionAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
				}

				if ( null != manager )
					this.hotTrackingCaptionAppearanceHolder.Collection = manager.Appearances;

				return this.hotTrackingCaptionAppearanceHolder.Appearance;
			}

			set 
			{
				if ( null == this.hotTrackingCaptionAppearanceHolder || !this.hotTrackingCaptionAppearanceHolder.HasAppearance || value != this.hotTrackingCaptionAppearanceHolder.Appearance )
				{
					if ( null == this.hotTrackingCaptionAppearanceHolder )
					{
						this.hotTrackingCaptionAppearanceHolder = new AppearanceHolder();
						if ( null != manager )
							this.hotTrackingCaptionAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
					}

					if ( null != manager )
						this.hotTrackingCaptionAppearanceHolder.Collection = manager.Appearances;

					this.hotTrackingCaptionAppearanceHolder.Appearance = value;

					NotifyPropChange( PropertyIds.HotTrackingCaptionAppearance );
				}
			}
		}

		/// <summary>
		/// Returns whether an HotTrackingCaptionAppearance instance has been created.
		/// </summary>
		/// <remarks>
		/// <p class="body">For information about how to use an Appearance object, see "Displaying Objects with Appearance Settings" in the Windows Forms User's Guide.</p>
		/// </remarks>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ), Browsable(false)]
		public bool HasHotTrackingCaptionAppearance 
		{ 
			get { return null != this.hotTrackingCaptionAppearanceHolder && this.hotTrackingCaptionAppearanceHolder.HasAppearance; }
		}

		/// <summary>
		/// Returns whether an Appearance instance has been created and needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeHotTrackingCaptionAppearance() 
		{ 
			return this.HasHotTrackingCaptionAppearance && this.hotTrackingCaptionAppearanceHolder.ShouldSerialize( ); 
		}
	
		/// <summary>
		/// Resets the HotTrackingCaptionAppearance by releasing it.
		/// </summary>
		[EditorBrowsableAttribute(EditorBrowsableState.Advanced)]
		public void ResetHotTrackingCaptionAppearance() 
		{
			if ( this.HasHotTrackingCaptionAppearance ) 
			{
				this.hotTrackingCaptionAppearanceHolder.Reset( );
				this.NotifyPropChange( PropertyIds.HotTrackingCaptionAppearance );
			}
		}

		/// <summary>
		/// Returns or sets an object that specifies how to display a hot tracking tab.
		/// </summary>
		/// <remarks>
		/// <p class="body">To use the HotTrackingTabAppearance property in code, you assign an Appearance object to it and assign Appearance object's property values.</p>
		/// </remarks>
		/// <seealso cref="Appearance"/>
		[ LocalizedCategory("LC_Appearance")]
		[ LocalizedDescription("LD_PaneSettings_P_HotTrackingTabAppearance") ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]
		public AppearanceBase HotTrackingTabAppearance
		{
			get
			{
				if ( null == this.hotTrackingTabAppearanceHolder )
				{
					this.hotTrackingTabAppearanceHolder = new AppearanceHolder();
					this.hotTrackingTabAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
				}

				if ( null != manager )
					this.hotTrackingTabAppearanceHolder.Collection = manager.Appearances;

				return this.hotTrackingTabAppearanceHolder.Appearance;
			}

			set 
			{
				if ( null == this.hotTrackingTabAppearanceHolder || !this.hotTrackingTabAppearanceHolder.HasAppearance || value != this.hotTrackingTabAppearanceHolder.Appearance )
				{
					if ( null == this.hotTrackingTabAppearanceHolder )
					{
						this.hotTrackingTabAppearanceHolder = new AppearanceHolder();
						if ( null != manager )
							this.hotTrackingTabAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
					}

					if ( null != manager )
						this.hotTrackingTabAppearanceHolder.Collection = manager.Appearances;

					this.hotTrackingTabAppearanceHolder.Appearance = value;

					NotifyPropChange( PropertyIds.HotTrackingTabAppearance );
				}
			}
		}

		/// <summary>
		/// Returns whether an HotTrackingTabAppearance instance has been created.
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ), Browsable(false)]
		public bool HasHotTrackingTabAppearance 
		{ 
			get { return null != this.hotTrackingTabAppearanceHolder && this.hotTrackingTabAppearanceHolder.HasAppearance; }
		}

		/// <summary>
		/// Returns whether an HotTrackingTabAppearance instance has been created and needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeHotTrackingTabAppearance() 
		{ 
			return this.HasHotTrackingTabAppearance && this.hotTrackingTabAppearanceHolder.ShouldSerialize( ); 
		}
	
		/// <summary>
		/// Resets the HotTrackingTabAppearance by releasing it.
		/// </summary>
		[EditorBrowsableAttribute(EditorBrowsableState.Advanced)]
		public void ResetHotTrackingTabAppearance() 
		{
			if ( this.HasHotTrackingTabAppearance ) 
			{
				this.hotTrackingTabAppearanceHolder.Reset( );
				this.NotifyPropChange( PropertyIds.HotTrackingTabAppearance );
			}
		}


		/// <summary>
		/// Returns or sets an object that specifies how to display an inactive pane.
		/// </summary>
		/// <remarks>
		/// <p class="body">To use the Appearance property in code, you assign an Appearance object to it and assign Appearance object's property values.</p>
		/// </remarks>
		/// <seealso cref="Appearance"/>
		[ LocalizedCategory("LC_Appearance")]
		[ LocalizedDescription("LD_PaneSettings_P_PaneAppearance") ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]
		public AppearanceBase PaneAppearance
		{
			get
			{
				if ( null == this.paneAppearanceHolder )
				{
					this.paneAppearanceHolder = new AppearanceHolder();
					this.paneAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
				}

				if ( null != manager )
					this.paneAppearanceHolder.Collection = manager.Appearances;

				return this.paneAppearanceHolder.Appearance;
			}

			set 
			{
				if ( null == this.paneAppearanceHolder || !this.paneAppearanceHolder.HasAppearance || value != this.paneAppearanceHolder.Appearance )
				{
					if ( null == this.paneAppearanceHolder )
					{
						this.paneAppearanceHolder = new AppearanceHolder();
						if ( null != manager )
							this.paneAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
					}

					if ( null != manager )
						this.paneAppearanceHolder.Collection = manager.Appearances;

					this.paneAppearanceHolder.Appearance = value;

					NotifyPropChange( PropertyIds.PaneAppearance );
				}
			}
		}

		/// <summary>
		/// Returns whether an PaneAppearance instance has been created.
		/// </summary>
		/// <remarks>
		/// <p class="body">For information about how to use an Appearance object, see "Displaying Objects with Appearance Settings" in the Windows Forms User's Guide.</p>
		/// </remarks>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ), Browsable(false)]
		public bool HasPaneAppearance 
		{ 
			get { return null != this.paneAppearanceHolder && this.paneAppearanceHolder.HasAppearance; }
		}

		/// <summary>
		/// Returns whether an Appearance instance has been created and needs to be serialized.
		/// </summary>
		protected bool ShouldSerializePaneAppearance() 
		{ 
			return this.HasPaneAppearance && this.paneAppearanceHolder.ShouldSerialize( ); 
		}
	
		/// <summary>
		/// Resets the PaneAppearance by releasing it.
		/// </summary>
		[EditorBrowsableAttribute(EditorBrowsableState.Advanced)]
		public void ResetPaneAppearance() 
		{
			if ( this.HasPaneAppearance ) 
			{
				this.paneAppearanceHolder.Reset( );
				this.NotifyPropChange( PropertyIds.PaneAppearance );
			}
		}


		/// <summary>
		/// Returns or sets an object that specifies how to display a pane tab.
		/// </summary>
		/// <remarks>
		/// <p class="body">To use the TabAppearance property in code, you assign an Appearance object to it and assign Appearance object's property values.</p>
		/// </remarks>
		/// <seealso cref="Appearance"/>
		[ LocalizedCategory("LC_Appearance")]
		[ LocalizedDescription("LD_PaneSettings_P_TabAppearance") ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]
		public AppearanceBase TabAppearance
		{
			get
			{
				if ( null == this.tabAppearanceHolder )
				{
					this.tabAppearanceHolder = new AppearanceHolder();
					this.tabAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
				}

				if ( null != manager )
					this.tabAppearanceHolder.Collection = manager.Appearances;

				return this.tabAppearanceHolder.Appearance;
			}

			set 
			{
				if ( null == this.tabAppearanceHolder || !this.tabAppearanceHolder.HasAppearance || value != this.tabAppearanceHolder.Appearance )
				{
					if ( null == this.tabAppearanceHolder )
					{
						this.tabAppearanceHolder = new AppearanceHolder();
						if ( null != manager )
							this.tabAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
					}

					if ( null != manager )
						this.tabAppearanceHolder.Collection = manager.Appearances;

					this.tabAppearanceHolder.Appearance = value;

					NotifyPropChange( PropertyIds.TabAppearance );
				}
			}
		}

		/// <summary>
		/// Returns whether an TabAppearance instance has been created.
		/// </summary>
		/// <remarks>
		/// <p class="body">For information about how to use an Appearance object, see "Displaying Objects with Appearance Settings" in the Windows Forms User's Guide.</p>
		/// </remarks>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ), Browsable(false)]
		public bool HasTabAppearance 
		{ 
			get { return null != this.tabAppearanceHolder && this.tabAppearanceHolder.HasAppearance; }
		}

		/// <summary>
		/// Returns whether an TabAppearance instance has been created and needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeTabAppearance() 
		{ 
			return this.HasTabAppearance && this.tabAppearanceHolder.ShouldSerialize( ); 
		}
	
		/// <summary>
		/// Resets the TabAppearance by releasing it.
		/// </summary>
		[EditorBrowsableAttribute(EditorBrowsableState.Advanced)]
		public void ResetTabAppearance() 
		{
			if ( this.HasTabAppearance ) 
			{
				this.tabAppearanceHolder.Reset( );
				this.NotifyPropChange( PropertyIds.TabAppearance );
			}
		}



		/// <summary>
		/// Returns or sets an object that specifies how to display an active tab.
		/// </summary>
		/// <remarks>
		/// <p class="body">To use the ActiveTabAppearance property in code, you assign an Appearance object to it and assign Appearance object's property values.</p>
		/// </remarks>
		/// <seealso cref="Appearance"/>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_PaneSettings_P_ActiveTabAppearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]
		public AppearanceBase ActiveTabAppearance
		{
			get
			{
				if ( null == this.activeTabAppearanceHolder )
				{
					this.activeTabAppearanceHolder = new AppearanceHolder();
					this.activeTabAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
				}

				if ( null != manager )
					this.activeTabAppearanceHolder.Collection = manager.Appearances;

				return this.activeTabAppearanceHolder.Appearance;
			}

			set 
			{
				if ( null == this.activeTabAppearanceHolder || !this.activeTabAppearanceHolder.HasAppearance || value != this.activeTabAppearanceHolder.Appearance )
				{
					if ( null == this.activeTabAppearanceHolder )
					{
						this.activeTabAppearanceHolder = new AppearanceHolder();
						if ( null != manager )
							this.activeTabAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
					}

					if ( null != manager )
						this.activeTabAppearanceHolder.Collection = manager.Appearances;

					this.activeTabAppearanceHolder.Appearance = value;

					NotifyPropChange( PropertyIds.ActiveTabAppearance );
				}
			}
		}

		/// <summary>
		/// Returns whether an ActiveTabAppearance instance has been created.
		/// </summary>
		/// <remarks>
		/// <p class="body">For information about how to use an Appearance object, see "Displaying Objects with Appearance Settings" in the Windows Forms User's Guide.</p>
		/// </remarks>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ), Browsable(false)]
		public bool HasActiveTabAppearance 
		{ 
			get { return null != this.activeTabAppearanceHolder && this.activeTabAppearanceHolder.HasAppearance; }
		}

		/// <summary>
		/// Returns whether an ActiveTabAppearance instance has been created and needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeActiveTabAppearance() 
		{ 
			return this.HasActiveTabAppearance && this.activeTabAppearanceHolder.ShouldSerialize( ); 
		}
	
		/// <summary>
		/// Resets the ActiveTabAppearance by releasing it.
		/// </summary>
		[EditorBrowsableAttribute(EditorBrowsableState.Advanced)]
		public void ResetActiveTabAppearance() 
		{
			if ( this.HasActiveTabAppearance ) 
			{
				this.activeTabAppearanceHolder.Reset( );
				this.NotifyPropChange( PropertyIds.ActiveTabAppearance );
			}
		}



		/// <summary>
		/// Returns or sets an object that specifies how to display a pane sliding group.
		/// </summary>
		/// <remarks>
		/// <p class="body">To use the SlidingGroupAppearance property in code, you assign an Appearance object to it and assign Appearance object's property values.</p>
		/// <p class="body">For information about how to use an Appearance object, see "Displaying Objects with Appearance Settings" in the Windows Forms User's Guide.</p>
		/// </remarks>
		/// <seealso cref="Appearance"/>
		[ LocalizedCategory("LC_Appearance")]
		[ LocalizedDescription("LD_PaneSettings_P_SlidingGroupAppearance") ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]
		public AppearanceBase SlidingGroupAppearance
		{
			get
			{
				if ( null == this.slidingGroupAppearanceHolder )
				{
					this.slidingGroupAppearanceHolder = new AppearanceHolder();
					this.slidingGroupAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
				}

				if ( null != manager )
					this.slidingGroupAppearanceHolder.Collection = manager.Appearances;

				return this.slidingGroupAppearanceHolder.Appearance;
			}

			set 
			{
				if ( null == this.slidingGroupAppearanceHolder || !this.slidingGroupAppearanceHolder.HasAppearance || value != this.slidingGroupAppearanceHolder.Appearance )
				{
					if ( null == this.slidingGroupAppearanceHolder )
					{
						this.slidingGroupAppearanceHolder = new AppearanceHolder();
						if ( null != manager )
							this.slidingGroupAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
					}

					if ( null != manager )
						this.slidingGroupAppearanceHolder.Collection = manager.Appearances;

					this.slidingGroupAppearanceHolder.Appearance = value;

					NotifyPropChange( PropertyIds.SlidingGroupAppearance );
				}
			}
		}

		/// <summary>
		/// Returns whether an SlidingGroupAppearance instance has been created.
		/// </summary>
		/// <remarks>
		/// <p class="body">For information about how to use an Appearance object, see "Displaying Objects with Appearance Settings" in the Windows Forms User's Guide.</p>
		/// </remarks>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ), Browsable(false)]
		public bool HasSlidingGroupAppearance 
		{
			get { return null != this.slidingGroupAppearanceHolder && this.slidingGroupAppearanceHolder.HasAppearance; }
		}

		/// <summary>
		/// Returns whether an SlidingGroupAppearance instance has been created and needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeSlidingGroupAppearance() 
		{ 
			return this.HasSlidingGroupAppearance && this.slidingGroupAppearanceHolder.ShouldSerialize( ); 
		}
	
		/// <summary>
		/// Resets the SlidingGroupAppearance by releasing it.
		/// </summary>
		[EditorBrowsableAttribute(EditorBrowsableState.Advanced)]
		public void ResetSlidingGroupAppearance() 
		{
			if ( this.HasSlidingGroupAppearance ) 
			{
				this.slidingGroupAppearanceHolder.Reset( );
				this.NotifyPropChange( PropertyIds.SlidingGroupAppearance );
			}
		}

		/// <summary>
		/// Returns or sets an object that specifies how to display an active pane sliding group.
		/// </summary>
		/// <remarks>
		/// <p class="body">To use the ActiveSlidingGroupAppearance property in code, you assign an Appearance object to it and assign Appearance object's property values.</p>
		/// <p class="body">For information about how to use an Appearance object, see "Displaying Objects with Appearance Settings" in the Windows Forms User's Guide.</p>
		/// </remarks>
		/// <seealso cref="Appearance"/>
		[ LocalizedCategory("LC_Appearance")]
		[ LocalizedDescription("LD_PaneSettings_P_ActiveSlidingGroupAppearance") ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]
		public AppearanceBase ActiveSlidingGroupAppearance
		{
			get
			{
				if ( null == this.activeSlidingGroupAppearanceHolder )
				{
					this.activeSlidingGroupAppearanceHolder = new AppearanceHolder();
					this.activeSlidingGroupAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
				}

				if ( null != manager )
					this.activeSlidingGroupAppearanceHolder.Collection = manager.Appearances;

				return this.activeSlidingGroupAppearanceHolder.Appearance;
			}

			set 
			{
				if ( null == this.activeSlidingGroupAppearanceHolder || !this.activeSlidingGroupAppearanceHolder.HasAppearance || value != this.activeSlidingGroupAppearanceHolder.Appearance )
				{
					if ( null == this.activeSlidingGroupAppearanceHolder )
					{
						this.activeSlidingGroupAppearanceHolder = new AppearanceHolder();
						if ( null != manager )
							this.activeSlidingGroupAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
					}

					if ( null != manager )
						this.activeSlidingGroupAppearanceHolder.Collection = manager.Appearances;

					this.activeSlidingGroupAppearanceHolder.Appearance = value;

					NotifyPropChange( PropertyIds.ActiveSlidingGroupAppearance );
				}
			}
		}

		/// <summary>
		/// Returns whether an ActiveSlidingGroupAppearance instance has been created.
		/// </summary>
		/// <remarks>
		/// <p class="body">For information about how to use an Appearance object, see "Displaying Objects with Appearance Settings" in the Windows Forms User's Guide.</p>
		/// </remarks>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ), Browsable(false)]
		public bool HasActiveSlidingGroupAppearance 
		{
			get { return null != this.activeSlidingGroupAppearanceHolder && this.activeSlidingGroupAppearanceHolder.HasAppearance; }
		}

		/// <summary>
		/// Returns whether an ActiveSlidingGroupAppearance instance has been created and needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeActiveSlidingGroupAppearance() 
		{ 
			return this.HasActiveSlidingGroupAppearance && this.activeSlidingGroupAppearanceHolder.ShouldSerialize( ); 
		}
	
		/// <summary>
		/// Resets the ActiveSlidingGroupAppearance by releasing it.
		/// </summary>
		[EditorBrowsableAttribute(EditorBrowsableState.Advanced)]
		public void ResetActiveSlidingGroupAppearance() 
		{
			if ( this.HasActiveSlidingGroupAppearance ) 
			{
				this.activeSlidingGroupAppearanceHolder.Reset( );
				this.NotifyPropChange( PropertyIds.ActiveSlidingGroupAppearance );
			}
		}


		/// <summary>
		/// Returns or sets an object that specifies how to display a pane sliding group.
		/// </summary>
		/// <remarks>
		/// <p class="body">To use the HotTrackingSlidingGroupAppearance property in code, you assign an Appearance object to it and assign Appearance object's property values.</p>
		/// </remarks>
		/// <seealso cref="Appearance"/>
		[ LocalizedCategory("LC_Appearance")]
		[ LocalizedDescription("LD_PaneSettings_P_HotTrackingSlidingGroupAppearance") ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]
		public AppearanceBase HotTrackingSlidingGroupAppearance
		{
			get
			{
				if ( null == this.hotTrackingSlidingGroupAppearanceHolder )
				{
					this.hotTrackingSlidingGroupAppearanceHolder = new AppearanceHolder();
					this.hotTrackingSlidingGroupAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
				}

				if ( null != manager )
					this.hotTrackingSlidingGroupAppearanceHolder.Collection = manager.Appearances;

				return this.hotTrackingSlidingGroupAppearanceHolder.Appearance;
			}

			set 
			{
				if ( null == this.hotTrackingSlidingGroupAppearanceHolder || !this.hotTrackingSlidingGroupAppearanceHolder.HasAppearance || value != this.hotTrackingSlidingGroupAppearanceHolder.Appearance )
				{
					if ( null == this.hotTrackingSlidingGroupAppearanceHolder )
					{
						this.hotTrackingSlidingGroupAppearanceHolder = new AppearanceHolder();
						if ( null != manager )
							this.hotTrackingSlidingGroupAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
					}

					if ( null != manager )
						this.hotTrackingSlidingGroupAppearanceHolder.Collection = manager.Appearances;

					this.hotTrackingSlidingGroupAppearanceHolder.Appearance = value;

					NotifyPropChange( PropertyIds.HotTrackingSlidingGroupAppearance );
				}
			}
		}

		/// <summary>
		/// Returns whether an HotTrackingSlidingGroupAppearance instance has been created.
		/// </summary>
		/// <remarks>
		/// <p class="body">For information about how to use an Appearance object, see "Displaying Objects with Appearance Settings" in the Windows Forms User's Guide.</p>
		/// </remarks>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ), Browsable(false)]
		public bool HasHotTrackingSlidingGroupAppearance 
		{ 
			get { return null != this.hotTrackingSlidingGroupAppearanceHolder && this.hotTrackingSlidingGroupAppearanceHolder.HasAppearance; }
		}

		/// <summary>
		/// Returns whether an HotTrackingSlidingGroupAppearance instance has been created and needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeHotTrackingSlidingGroupAppearance() 
		{ 
			return this.HasHotTrackingSlidingGroupAppearance && this.hotTrackingSlidingGroupAppearanceHolder.ShouldSerialize( ); 
		}
	
		/// <summary>
		/// Resets the HotTrackingSlidingGroupAppearance by releasing it.
		/// </summary>
		[EditorBrowsableAttribute(EditorBrowsableState.Advanced)]
		public void ResetHotTrackingSlidingGroupAppearance() 
		{
			if ( this.HasHotTrackingSlidingGroupAppearance ) 
			{
				this.hotTrackingSlidingGroupAppearanceHolder.Reset( );
				this.NotifyPropChange( PropertyIds.HotTrackingSlidingGroupAppearance );
			}
		}

		/// <summary>
		/// Returns or sets an object that specifies how to display a pane sliding group tab.
		/// </summary>
		/// <remarks>
		/// <p class="body">To use the SelectedSlidingGroupAppearance property in code, you assign an Appearance object to it and assign Appearance object's property values.</p>
		/// </remarks>
		/// <seealso cref="Appearance"/>
		[ LocalizedCategory("LC_Appearance")]
		[ LocalizedDescription("LD_PaneSettings_P_SelectedSlidingGroupAppearance") ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]
		public AppearanceBase SelectedSlidingGroupAppearance
		{
			get
			{
				if ( null == this.selectedSlidingGroupAppearanceHolder )
				{
					this.selectedSlidingGroupAppearanceHolder = new AppearanceHolder();
					this.selectedSlidingGroupAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
				}

				if ( null != manager )
					this.selectedSlidingGroupAppearanceHolder.Collection = manager.Appearances;

				return this.selectedSlidingGroupAppearanceHolder.Appearance;
			}

			set 
			{
				if ( null == this.selectedSlidingGroupAppearanceHolder || !this.selectedSlidingGroupAppearanceHolder.HasAppearance || value != this.selectedSlidingGroupAppearanceHolder.Appearance )
				{
					if ( null == this.selectedSlidingGroupAppearanceHolder )
					{
						this.selectedSlidingGroupAppearanceHolder = new AppearanceHolder();
						if ( null != manager )
							this.selectedSlidingGroupAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
					}

					if ( null != manager )
						this.selectedSlidingGroupAppearanceHolder.Collection = manager.Appearances;

					this.selectedSlidingGroupAppearanceHolder.Appearance = value;

					NotifyPropChange( PropertyIds.SelectedSlidingGroupAppearance );
				}
			}
		}

		/// <summary>
		/// Returns whether an SelectedSlidingGroupAppearance instance has been created.
		/// </summary>
		/// <remarks>
		/// <p class="body">For information about how to use an Appearance object, see "Displaying Objects with Appearance Settings" in the Windows Forms User's Guide.</p>
		/// </remarks>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ), Browsable(false)]
		public bool HasSelectedSlidingGroupAppearance 
		{ 
			get { return null != this.selectedSlidingGroupAppearanceHolder && this.selectedSlidingGroupAppearanceHolder.HasAppearance; }
		}

		/// <summary>
		/// Returns whether an SelectedSlidingGroupAppearance instance has been created and needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeSelectedSlidingGroupAppearance() 
		{ 
			return this.HasSelectedSlidingGroupAppearance && this.selectedSlidingGroupAppearanceHolder.ShouldSerialize( ); 
		}
	
		/// <summary>
		/// Resets the SelectedSlidingGroupAppearance by releasing it.
		/// </summary>
		[EditorBrowsableAttribute(EditorBrowsableState.Advanced)]
		public void ResetSelectedSlidingGroupAppearance() 
		{
			if ( this.HasSelectedSlidingGroupAppearance ) 
			{
				this.selectedSlidingGroupAppearanceHolder.Reset( );
				this.NotifyPropChange( PropertyIds.SelectedSlidingGroupAppearance );
			}
		}

		/// <summary>
		/// Returns or sets an object that specifies how to display a pane sliding group tab.
		/// </summary>
		/// <remarks>
		/// <p class="body">To use the SelectedTabAppearance property in code, you assign an Appearance object to it and assign Appearance object's property values.</p>
		/// </remarks>
		/// <seealso cref="Appearance"/>
		[ LocalizedCategory("LC_Appearance")]
		[ LocalizedDescription("LD_PaneSettings_P_SelectedTabAppearance") ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]
		public AppearanceBase SelectedTabAppearance
		{
			get
			{
				if ( null == this.selectedTabAppearanceHolder )
				{
					this.selectedTabAppearanceHolder = new AppearanceHolder();
					this.selectedTabAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
				}

				if ( null != manager )
					this.selectedTabAppearanceHolder.Collection = manager.Appearances;

				return this.selectedTabAppearanceHolder.Appearance;
			}

			set 
			{
				if ( null == this.selectedTabAppearanceHolder || !this.selectedTabAppearanceHolder.HasAppearance || value != this.selectedTabAppearanceHolder.Appearance )
				{
					if ( null == this.selectedTabAppearanceHolder )
					{
						this.selectedTabAppearanceHolder = new AppearanceHolder();
						if ( null != manager )
							this.selectedTabAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
					}

					if ( null != manager )
						this.selectedTabAppearanceHolder.Collection = manager.Appearances;

					this.selectedTabAppearanceHolder.Appearance = value;

					NotifyPropChange( PropertyIds.SelectedTabAppearance );
				}
			}
		}

		/// <summary>
		/// Returns whether an SelectedTabAppearance instance has been created.
		/// </summary>
		/// <remarks>
		/// <p class="body">For information about how to use an Appearance object, see "Displaying Objects with Appearance Settings" in the Windows Forms User's Guide.</p>
		/// </remarks>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ), Browsable(false)]
		public bool HasSelectedTabAppearance 
		{ 
			get { return null != this.selectedTabAppearanceHolder && this.selectedTabAppearanceHolder.HasAppearance; }
		}

		/// <summary>
		/// Returns whether an SelectedTabAppearance instance has been created and needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeSelectedTabAppearance() 
		{ 
			return this.HasSelectedTabAppearance && this.selectedTabAppearanceHolder.ShouldSerialize( ); 
		}
	
		/// <summary>
		/// Resets the SelectedTabAppearance by releasing it.
		/// </summary>
		[EditorBrowsableAttribute(EditorBrowsableState.Advanced)]
		public void ResetSelectedTabAppearance() 
		{
			if ( this.HasSelectedTabAppearance ) 
			{
				this.selectedTabAppearanceHolder.Reset( );
				this.NotifyPropChange( PropertyIds.SelectedTabAppearance );
			}
		}
		#endregion //Appearance

        #region AllowPin

		/// <summary>
		/// Returns or sets a value that determines whether the pane will display the auto hide and close buttons on its caption area.
		/// </summary>
		/// <remarks>
		/// <p class="body">This property lets you specify if a user can pin panes. A user can pin panes by clicking the two Pin buttons on the caption area of a pane. If the pane is restored, it is called Auto hide and if the pane is hidden, it is called Hide.</p>
		/// <p class="body">All of Pane's properties that determine its behavior also have a PaneDockingManager and UltraDockManager property, which let you specify this as a generic setting for all panes in the PaneDockingManager or UltraDockManager. Property names for these settings are only excluded of "Allow" prefix, i.e. DockLeft, DockTop, DockRight, DockBottom, Close, Floating, Dragging and Pin. To change defaults set on the pane level so that all panes are affected, use the DefaultSettings.PaneSettings property.  When this property is specified, on the DefaultSettings.PaneSettings, it changes the default for all panes.</p>
		/// <seealso cref="AllowDragging"/>
		/// <seealso cref="AllowDockLeft"/>
		/// <seealso cref="AllowDockTop"/>
		/// <seealso cref="AllowDockRight"/>
		/// <seealso cref="AllowDockBottom"/>
		/// <seealso cref="AllowClose"/>
		/// <seealso cref="AllowFloating"/>
		/// <seealso cref="AllowMaximize"/>
		/// <seealso cref="AllowMinimize"/>
		/// <seealso cref="AllowResize"/>
		/// <seealso cref="UltraDockManager.DefaultSettings"/>  
		/// </remarks>
		[ DefaultValue( DefaultableBoolean.Default ) ]
		[ LocalizedDescription("LD_PaneSettings_P_AllowPin") ]
		[ LocalizedCategory("LC_Behavior") ]
		public DefaultableBoolean AllowPin
		{
			get
			{
				return this.allowPin;
			}

			set
			{
				if( this.allowPin == value )
					return;

				if ( !Enum.IsDefined( typeof(DefaultableBoolean), value ) )
					throw new System.ComponentModel.InvalidEnumArgumentException("value", (int)value, typeof(DefaultableBoolean));

				this.allowPin = value;
				NotifyPropChange(  PropertyIds.AllowPin );
			}
		}
		#endregion //AllowPin

        #region AllowDragging

		/// <summary>
		/// Returns or sets a value that determines whether the pane can be dragged to a new location on the form.
		/// </summary>
		/// <remarks>
		/// <p class="body">This property determines whether a user can move panes. Panes usually are movable using the drag-n-drop mechanism. However, if you set this property to False, a pane cannot be moved. Instead, it will snap back into its original position after each attempt to move it.</p>
		/// <p class="body">All of Pane's properties that determine its behavior also have a PaneDockingManager and UltraDockManager property, which let you specify this as a generic setting for all panes in the PaneDockingManager or UltraDockManager.  Property names for these settings are only excluded of "Allow" prefix, i.e. DockLeft, DockTop, DockRight, DockBottom, Close, Floating, Dragging and Pin. To change defaults set on the pane level so that all panes are affected, use the DefaultSettings.PaneSettings property.  When this property is specified, on the DefaultSettings.PaneSettings, it changes the default for all panes.</p>
		/// <seealso cref="AllowDockLeft"/>
		/// <seealso cref="AllowDockTop"/>
		/// <seealso cref="AllowDockRight"/>
		/// <seealso cref="AllowDockBottom"/>
		/// <seealso cref="AllowClose"/>
		/// <seealso cref="AllowPin"/>
		/// <seealso cref="AllowFloating"/>
		/// <seealso cref="AllowMaximize"/>
		/// <seealso cref="AllowMinimize"/>
		/// <seealso cref="AllowResize"/>
		/// <seealso cref="UltraDockManager.DefaultSettings"/>  
		/// </remarks>
		[ DefaultValue( DefaultableBoolean.Default ) ]
		[ LocalizedDescription("LD_PaneSettings_P_AllowDragging") ]
		[ LocalizedCategory("LC_Behavior") ]
		public DefaultableBoolean AllowDragging
		{
			get
			{
				return this.allowDragging;
			}

			set
			{
				if( this.allowDragging == value )
					return;

				if ( !Enum.IsDefined( typeof(DefaultableBoolean), value ) )
					throw new System.ComponentModel.InvalidEnumArgumentException("value", (int)value, typeof(DefaultableBoolean));

				this.allowDragging = value;
				NotifyPropChange(  PropertyIds.AllowDragging );
			}
		}
		#endregion //AllowDragging

        #region AllowDockLeft

		/// <summary>
		/// Returns or sets a value that determines if the pane can be docked to the left of a UltraDockManager or PaneDockingManager.
		/// </summary>
		/// <remarks>
		/// <p class="body">Pane dock mechanism allows you to attach panes to the UltraDockManager object or the PaneDockingManager object. After a pane is docked, it cannot be moved by dragging. Instead, use the drop-down Pin list box or the Pin button, which switches between Pin and Unpin modes. With this functionality, a docked pane can be auto hidden. In the hidden mode, it can automatically pop up when you move the mouse over its caption. If you want to pin a pane to a UltraDockManager or PaneDockingManager, make sure that at least one of the AllowDockLeft, AllowDockTop, AllowDockRight, AllowDockBottom properties is True.</p>
		/// <p class="body">All of Pane's properties that determine its behavior also have a PaneDockingManager and UltraDockManager property, which let you specify this as a generic setting for all panes in the PaneDockingManager or UltraDockManager. Property names for these settings are only excluded of "Allow" prefix, i.e. DockLeft, DockTop, DockRight, DockBottom, Close, Floating, Dragging and Pin. To change defaults set on the pane level so that all panes are affected, use the DefaultSettings.PaneSettings property.  When this property is specified, on the DefaultSettings.PaneSettings, it changes the default for all panes.</p>
		/// <seealso cref="AllowDragging"/>
		/// <seealso cref="AllowDockTop"/>
		/// <seealso cref="AllowDockRight"/>
		/// <seealso cref="AllowDockBottom"/>
		/// <seealso cref="AllowClose"/>
		/// <seealso cref="AllowPin"/>
		/// <seealso cref="AllowFloating"/>
		/// <seealso cref="AllowMaximize"/>
		/// <seealso cref="AllowMinimize"/>
		/// <seealso cref="AllowResize"/>
		/// <seealso cref="UltraDockManager.DefaultSettings"/>  
		/// </remarks>
		[ DefaultValue( DefaultableBoolean.Default ) ]
		[ LocalizedDescription("LD_PaneSettings_P_AllowDockLeft") ]
		[ LocalizedCategory("LC_Behavior") ]
		public DefaultableBoolean AllowDockLeft
		{
			get
			{
				return this.allowDockLeft;
			}

			set
			{
				if( this.allowDockLeft == value )
					return;

				if ( !Enum.IsDefined( typeof(DefaultableBoolean), value ) )
					throw new System.ComponentModel.InvalidEnumArgumentException("value", (int)value, typeof(DefaultableBoolean));

				this.allowDockLeft = value;
				NotifyPropChange(  PropertyIds.AllowDockLeft );
			}
		}
		#endregion //AllowDockLeft

        #region AllowDockTop

		/// <summary>
		/// Returns or sets a value that determines if the pane can be docked to the top of a UltraDockManager or PaneDockingManager.
		/// </summary>
		/// <remarks>
		/// <p class="body">Pane dock mechanism allows you to attach panes to the UltraDockManager object or the PaneDockingManager object. After a pane is docked, it cannot be moved by dragging. Instead, use the drop-down Pin list box or the Pin button, which switches between Pin and Unpin modes. With this functionality, a docked pane can be auto hidden. In the hidden mode, it can automatically pop up when you move the mouse over its caption. If you want to pin a pane to a UltraDockManager or PaneDockingManager, make sure that at least one of the AllowDockLeft, AllowDockTop, AllowDockRight, AllowDockBottom properties is True.</p>
		/// <p class="body">All of Pane's properties that determine its behavior also have a PaneDockingManager and UltraDockManager property, which let you specify this as a generic setting for all panes in the PaneDockingManager or UltraDockManager. Property names for these settings are only excluded of "Allow" prefix, i.e. DockLeft, DockTop, DockRight, DockBottom, Close, Floating, Dragging and Pin. To change defaults set on the pane level so that all panes are affected, use the DefaultSettings.PaneSettings property.  When this property is specified, on the DefaultSettings.PaneSettings, it changes the default for all panes.</p>
		/// <seealso cref="AllowDragging"/>
		/// <seealso cref="AllowDockLeft"/>
		/// <seealso cref="AllowDockRight"/>
		/// <seealso cref="AllowDockBottom"/>
		/// <seealso cref="AllowClose"/>
		/// <seealso cref="AllowPin"/>
		/// <seealso cref="AllowFloating"/>
		/// <seealso cref="AllowMaximize"/>
		/// <seealso cref="AllowMinimize"/>
		/// <seealso cref="AllowResize"/>
		/// <seealso cref="UltraDockManager.DefaultSettings"/>  
		/// </remarks>
		[ DefaultValue( DefaultableBoolean.Default ) ]
		[ LocalizedDescription("LD_PaneSettings_P_AllowDockTop") ]
		[ LocalizedCategory("LC_Behavior") ]
		public DefaultableBoolean AllowDockTop
		{
			get
			{
				return this.allowDockTop;
			}

			set
			{
				if( this.allowDockTop == value )
					return;

				if ( !Enum.IsDefined( typeof(DefaultableBoolean), value ) )
					throw new System.ComponentModel.InvalidEnumArgumentException("value", (int)value, typeof(DefaultableBoolean));

				this.allowDockTop = value;
				NotifyPropChange(  PropertyIds.AllowDockTop );
			}
		}
		#endregion //AllowDockTop

        #region AllowDockRight

		/// <summary>
		/// Returns or sets a value that determines if the pane can be docked to the right of a UltraDockManager or PaneDockingManager.
		/// </summary>
		/// <remarks>
		/// <p class="body">Pane dock mechanism allows you to attach panes to the UltraDockManager object or the PaneDockingManager object. After a pane is docked, it cannot be moved by dragging. Instead, use the drop-down Pin list box or the Pin button, which switches between Pin and Unpin modes. With this functionality, a docked pane can be auto hidden. In the hidden mode, it can automatically pop up when you move the mouse over its caption. If you want to pin a pane to a UltraDockManager or PaneDockingManager, make sure that at least one of the AllowDockLeft, AllowDockTop, AllowDockRight, AllowDockBottom properties is True.</p>
		/// <p class="body">All of Pane's properties that determine its behavior also have a PaneDockingManager and UltraDockManager property, which let you specify this as a generic setting for all panes in the PaneDockingManager or UltraDockManager. Property names for these settings are only excluded of "Allow" prefix, i.e. DockLeft, DockTop, DockRight, DockBottom, Close, Floating, Dragging and Pin. To change defaults set on the pane level so that all panes are affected, use the DefaultSettings.PaneSettings property.  When this property is specified, on the DefaultSettings.PaneSettings, it changes the default for all panes.</p>
		/// <seealso cref="AllowDragging"/>
		/// <seealso cref="AllowDockLeft"/>
		/// <seealso cref="AllowDockTop"/>
		/// <seealso cref="AllowDockBottom"/>
		/// <seealso cref="AllowClose"/>
		/// <seealso cref="AllowPin"/>
		/// <seealso cref="AllowFloating"/>
		/// <seealso cref="AllowMaximize"/>
		/// <seealso cref="AllowMinimize"/>
		/// <seealso cref="AllowResize"/>
		/// <seealso cref="UltraDockManager.DefaultSettings"/>  
		/// </remarks>
		[ DefaultValue( DefaultableBoolean.Default ) ]
		[ LocalizedDescription("LD_PaneSettings_P_AllowDockRight") ]
		[ LocalizedCategory("LC_Behavior") ]
		public DefaultableBoolean AllowDockRight
		{
			get
			{
				return this.allowDockRight;
			}

			set
			{
				if( this.allowDockRight == value )
					return;

				if ( !Enum.IsDefined( typeof(DefaultableBoolean), value ) )
					throw new System.ComponentModel.InvalidEnumArgumentException("value", (int)value, typeof(DefaultableBoolean));

				this.allowDockRight = value;
				NotifyPropChange(  PropertyIds.AllowDockRight );
			}
		}
		#endregion //AllowDockRight

        #region AllowDockBottom

		/// <summary>
		/// Returns or sets a value that determines if the pane can be docked to the bottom of a UltraDockManager or PaneDockingManager.
		/// </summary>
		/// <remarks>
		/// <p class="body">Pane dock mechanism allows you to attach panes to the UltraDockManager object or the PaneDockingManager object. After a pane is docked, it cannot be moved by dragging. Instead, use the drop-down Pin list box or the Pin button, which switches between Pin and Unpin modes. With this functionality, a docked pane can be auto hidden. In the hidden mode, it can automatically pop up when you move the mouse over its caption. If you want to pin a pane to a UltraDockManager or PaneDockingManager, make sure that at least one of the AllowDockLeft, AllowDockTop, AllowDockRight, AllowDockBottom properties is True.</p>
		/// <p class="body">All of Pane's properties that determine its behavior also have a PaneDockingManager and UltraDockManager property, which let you specify this as a generic setting for all panes in the PaneDockingManager or UltraDockManager. Property names for these settings are only excluded of "Allow" prefix, i.e. DockLeft, DockTop, DockRight, DockBottom, Close, Floating, Dragging and Pin. To change defaults set on the pane level so that all panes are affected, use the DefaultSettings.PaneSettings property.  When this property is specified, on the DefaultSettings.PaneSettings, it changes the default for all panes.</p>
		/// <seealso cref="AllowDragging"/>
		/// <seealso cref="AllowDockLeft"/>
		/// <seealso cref="AllowDockTop"/>
		/// <seealso cref="AllowDockRight"/>
		/// <seealso cref="AllowClose"/>
		/// <seealso cref="AllowPin"/>
		/// <seealso cref="AllowFloating"/>
		/// <seealso cref="AllowMaximize"/>
		/// <seealso cref="AllowMinimize"/>
		/// <seealso cref="AllowResize"/>
		/// <seealso cref="UltraDockManager.DefaultSettings"/>  
		/// </remarks>
		[ DefaultValue( DefaultableBoolean.Default ) ]
		[ LocalizedDescription("LD_PaneSettings_P_AllowDockBottom") ]
		[ LocalizedCategory("LC_Behavior") ]
		public DefaultableBoolean AllowDockBottom
		{
			get
			{
				return this.allowDockBottom;
			}

			set
			{
				if( this.allowDockBottom == value )
					return;

				if ( !Enum.IsDefined( typeof(DefaultableBoolean), value ) )
					throw new System.ComponentModel.InvalidEnumArgumentException("value", (int)value, typeof(DefaultableBoolean));

				this.allowDockBottom = value;
				NotifyPropChange(  PropertyIds.AllowDockBottom );
			}
		}
		#endregion //AllowDockBottom

        #region AllowClose

		/// <summary>
		/// Returns or sets a value that determines whether a user can use the close button on the caption area to close the pane.
		/// </summary>
		/// <remarks>
		/// <p class="body">The AllowClose property lets one determine if a pane can be closed by a user. This is useful in applications where panes cannot be hidden.</p>
		/// <p class="body">All of Pane's properties that determine its behavior also have a PaneDockingManager and UltraDockManager property, which let you specify this as a generic setting for all panes in the PaneDockingManager or UltraDockManager. Property names for these settings are only excluded of "Allow" prefix, i.e. DockLeft, DockTop, DockRight, DockBottom, Close, Floating, Dragging and Pin. To change defaults set on the pane level so that all panes are affected, use the DefaultSettings.PaneSettings property.  When this property is specified, on the DefaultSettings.PaneSettings, it changes the default for all panes.</p>
		/// <seealso cref="AllowDragging"/>
		/// <seealso cref="AllowDockLeft"/>
		/// <seealso cref="AllowDockTop"/>
		/// <seealso cref="AllowDockRight"/>
		/// <seealso cref="AllowDockBottom"/>
		/// <seealso cref="AllowPin"/>
		/// <seealso cref="AllowFloating"/>
		/// <seealso cref="AllowMaximize"/>
		/// <seealso cref="AllowMinimize"/>
		/// <seealso cref="AllowResize"/>
		/// <seealso cref="UltraDockManager.DefaultSettings"/>  
		/// </remarks>
		[ DefaultValue( DefaultableBoolean.Default ) ]
		[ LocalizedDescription("LD_PaneSettings_P_AllowClose") ]
		[ LocalizedCategory("LC_Behavior") ]
		public DefaultableBoolean AllowClose
		{
			get
			{
				return this.allowClose;
			}

			set
			{
				if( this.allowClose == value )
					return;

				if ( !Enum.IsDefined( typeof(DefaultableBoolean), value ) )
					throw new System.ComponentModel.InvalidEnumArgumentException("value", (int)value, typeof(DefaultableBoolean));

				this.allowClose = value;
				NotifyPropChange(  PropertyIds.AllowClose );
			}
		}
		#endregion //AllowClose

        #region AllowFloating

		/// <summary>
		/// Returns or sets a value that determines if the pane can be floated by a user.
		/// </summary>
		/// <remarks>
		/// <p class="body">The AllowFloating property determines whether panes can be floated. A floating pane can be moved around as needed and is not anchored under the UltraDockManager.</p>
		/// <p class="body">All of Pane's properties that determine its behavior also have a PaneDockingManager and UltraDockManager property, which let you specify this as a generic setting for all panes in the PaneDockingManager or UltraDockManager.  Property names for these settings are only excluded of "Allow" prefix, i.e. DockLeft, DockTop, DockRight, DockBottom, Close, Floating, Dragging and Pin. To change defaults set on the pane level so that all panes are affected, use the DefaultSettings.PaneSettings property.  When this property is specified, on the DefaultSettings.PaneSettings, it changes the default for all panes.</p>
		/// <seealso cref="AllowDragging"/>
		/// <seealso cref="AllowDockLeft"/>
		/// <seealso cref="AllowDockTop"/>
		/// <seealso cref="AllowDockRight"/>
		/// <seealso cref="AllowDockBottom"/>
		/// <seealso cref="AllowClose"/>
		/// <seealso cref="AllowPin"/>
		/// <seealso cref="AllowMaximize"/>
		/// <seealso cref="AllowMinimize"/>
		/// <seealso cref="AllowResize"/>
		/// <seealso cref="UltraDockManager.DefaultSettings"/>  
		/// </remarks>
		[ DefaultValue( DefaultableBoolean.Default ) ]
		[ LocalizedDescription("LD_PaneSettings_P_AllowFloating") ]
		[ LocalizedCategory("LC_Behavior") ]
		public DefaultableBoolean AllowFloating
		{
			get
			{
				return this.allowFloating;
			}

			set
			{
				if( this.allowFloating == value )
					return;

				if ( !Enum.IsDefined( typeof(DefaultableBoolean), value ) )
					throw new System.ComponentModel.InvalidEnumArgumentException("value", (int)value, typeof(DefaultableBoolean));

				this.allowFloating = value;
				NotifyPropChange(  PropertyIds.AllowFloating );
			}
		}
		#endregion //AllowFloating

        #region AllowMaximize

		/// <summary>
		/// Returns or sets a value that determines whether a pane is maximized when a user double clicks on the caption area of the pane.
		/// </summary>
		/// <remarks>
		/// <p class="body">When you set this property to True, a user can maximize a pane by clicking twice on the caption area of the pane. This lets a pane cover the entire area of a UltraDockManager.</p>
		/// <p class="body">All of Pane's properties that determine its behavior also have a PaneDockingManager and UltraDockManager property, which let you specify this as a generic setting for all panes in the PaneDockingManager or UltraDockManager. Property names for these settings are only excluded of "Allow" prefix, i.e. DockLeft, DockTop, DockRight, DockBottom, Close, Floating, Dragging and Pin. To change defaults set on the pane level so that all panes are affected, use the DefaultSettings.PaneSettings property.  When this property is specified, on the DefaultSettings.PaneSettings, it changes the default for all panes.</p>
		/// <seealso cref="AllowDragging"/>
		/// <seealso cref="AllowDockLeft"/>
		/// <seealso cref="AllowDockTop"/>
		/// <seealso cref="AllowDockRight"/>
		/// <seealso cref="AllowDockBottom"/>
		/// <seealso cref="AllowClose"/>
		/// <seealso cref="AllowPin"/>
		/// <seealso cref="AllowFloating"/>
		/// <seealso cref="AllowMinimize"/>
		/// <seealso cref="AllowResize"/>
		/// <seealso cref="UltraDockManager.DefaultSettings"/>  
		/// </remarks>
		[ DefaultValue( DefaultableBoolean.Default ) ]
		[ LocalizedDescription("LD_PaneSettings_P_AllowMaximize") ]
		[ LocalizedCategory("LC_Behavior") ]
		public DefaultableBoolean AllowMaximize
		{
			get
			{
				return this.allowMaximize;
			}

			set
			{
				if( this.allowMaximize == value )
					return;

				if ( !Enum.IsDefined( typeof(DefaultableBoolean), value ) )
					throw new System.ComponentModel.InvalidEnumArgumentException("value", (int)value, typeof(DefaultableBoolean));

				this.allowMaximize = value;
				NotifyPropChange(  PropertyIds.AllowMaximize );
			}
		}
		#endregion //AllowMaximize

        #region AllowMinimize

		/// <summary>
		/// Returns or sets a value that determines whether a pane is expanded when double clicked the caption area.
		/// </summary>
		/// <remarks>
		/// <p class="body">When you set this property to True, a user can minimize a pane by clicking twice on the caption area of the pane. If the pane is maximized to cover the entire area of UltraDockManager object, the pane will be restored. Otherwise, it will be maximized.</p>
		/// <p class="body">All of Pane's properties that determine its behavior also have a PaneDockingManager and UltraDockManager property, which let you specify this as a generic setting for all panes in the PaneDockingManager or UltraDockManager. Property names for these settings are only excluded of "Allow" prefix, i.e. DockLeft, DockTop, DockRight, DockBottom, Close, Floating, Dragging and Pin. To change defaults set on the pane level so that all panes are affected, use the DefaultSettings.PaneSettings property.  When this property is specified, on the DefaultSettings.PaneSettings, it changes the default for all panes.</p>
		/// <seealso cref="AllowDragging"/>
		/// <seealso cref="AllowDockLeft"/>
		/// <seealso cref="AllowDockTop"/>
		/// <seealso cref="AllowDockRight"/>
		/// <seealso cref="AllowDockBottom"/>
		/// <seealso cref="AllowClose"/>
		/// <seealso cref="AllowPin"/>
		/// <seealso cref="AllowFloating"/>
		/// <seealso cref="AllowResize"/>
		/// <seealso cref="UltraDockManager.DefaultSettings"/>  
		/// </remarks>
		[ DefaultValue( DefaultableBoolean.Default ) ]
		[ LocalizedDescription("LD_PaneSettings_P_AllowMinimize") ]
		[ LocalizedCategory("LC_Behavior") ]
		public DefaultableBoolean AllowMinimize
		{
			get
			{
				return this.allowMinimize;
			}

			set
			{
				//if it's already set to the desired value, then bail out
				if( this.allowMinimize == value )
					return;

				if ( !Enum.IsDefined( typeof(DefaultableBoolean), value ) )
					throw new System.ComponentModel.InvalidEnumArgumentException("value", (int)value, typeof(DefaultableBoolean));

				this.allowMinimize = value;
				NotifyPropChange(  PropertyIds.AllowMinimize );
			}
		}
		#endregion //AllowMinimize

        #region AllowResize

		/// <summary>
		/// Returns or sets a value that determines whether a user can resize the width or height of the pane using the borders of the pane.
		/// </summary>
		/// <remarks>
		/// <p class="body">This property determines whether a user can resize the width and height of panes. Resizing can be done by dragging the left, right, top or bottom border of a pane.</p>
		/// <p class="body">All of Pane's properties that determine its behavior also have a PaneDockingManager and UltraDockManager property, which let you specify this as a generic setting for all panes in the PaneDockingManager or UltraDockManager. Property names for these settings are only excluded of "Allow" prefix, i.e. DockLeft, DockTop, DockRight, DockBottom, Close, Floating, Dragging and Pin. To change defaults set on the pane level so that all panes are affected, use the DefaultSettings.PaneSettings property.  When this property is specified, on the DefaultSettings.PaneSettings, it changes the default for all panes.</p>
		/// <seealso cref="AllowDragging"/>
		/// <seealso cref="AllowDockLeft"/>
		/// <seealso cref="AllowDockTop"/>
		/// <seealso cref="AllowDockRight"/>
		/// <seealso cref="AllowDockBottom"/>
		/// <seealso cref="AllowClose"/>
		/// <seealso cref="AllowPin"/>
		/// <seealso cref="AllowFloating"/>
		/// <seealso cref="AllowMaximize"/>
		/// <seealso cref="AllowMinimize"/>
		/// <seealso cref="UltraDockManager.DefaultSettings"/>  
		/// </remarks>
		[ DefaultValue( DefaultableBoolean.Default ) ]
		[ LocalizedDescription("LD_PaneSettings_P_AllowResize") ]
		[ LocalizedCategory("LC_Behavior") ]
		public DefaultableBoolean AllowResize
		{
			get
			{
				return this.allowResize;
			}

			set
			{
				if( this.allowResize == value )
					return;

				if ( !Enum.IsDefined( typeof(DefaultableBoolean), value ) )
					throw new System.ComponentModel.InvalidEnumArgumentException("value", (int)value, typeof(DefaultableBoolean));

				this.allowResize = value;
				NotifyPropChange(  PropertyIds.AllowResize );
			}
		}
		#endregion //AllowResize

        #region CanDisplayAsMdiChild

		/// <summary>
		/// Returns or sets a value that determines whether the pane can be displayed as an MDI Child of the UltraDockManager's container control.
		/// </summary>
		[ DefaultValue( DefaultableBoolean.Default ) ]
		[ LocalizedDescription("LD_PaneSettings_P_CanDisplayAsMdiChild") ]
		[ LocalizedCategory("LC_Behavior") ]
		public DefaultableBoolean CanDisplayAsMdiChild
		{
			get { return this.canDisplayAsMdiChild; }

			set
			{
				if ( this.canDisplayAsMdiChild == value )
					return;

				if ( !Enum.IsDefined( typeof(DefaultableBoolean), value ) )
					throw new System.ComponentModel.InvalidEnumArgumentException("value", (int)value, typeof(DefaultableBoolean));

				this.canDisplayAsMdiChild = value;
				this.NotifyPropChange(  PropertyIds.CanDisplayAsMdiChild );
			}
		}
		#endregion //CanDisplayAsMdiChild

		#region ForceSerialization

		/// <summary>
		/// Returns or sets a value indicating whether properties having default values should be serialized.
		/// </summary>
		[ DefaultValue(false) ]
		[ Browsable(false) ]
		[ EditorBrowsable( EditorBrowsableState.Never ) ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]
		public bool ForceSerialization
		{
			get
			{
				// This one is only interesting if the UltraDockManager is being designed and this
				// object is the UltraDockManager.DefaultPaneSettings.
				//
				if (this.manager != null &&
					this.manager.IsDesignMode &&
					this == this.manager.DefaultPaneSettings)
				{
					InheritanceAttribute inheritanceAttr = (InheritanceAttribute) Infragistics.Win.Utilities.GetInheritanceAttribute(
						this.manager as System.ComponentModel.Component);

					// If the manager is inherited, force serialization when nothing else would be serialized.
					//
					if (inheritanceAttr != null && inheritanceAttr.InheritanceLevel == InheritanceLevel.Inherited)
						return (this.ShouldSerialize() == false);
				}

				return false;
			}
			set
			{

			}
		}

		#endregion //ForceSerialization

        #region ShowCaption

		/// <summary>
		/// Returns or sets a value that determines whether the caption area will appear on the pane.
		/// </summary>
		/// <remarks>
		/// <p class="body">The ShowCaption property determines whether the caption will appear on the pane. The caption usually contains buttons that allow maximization, closing, and auto hiding of the pane. If the ShowCaption property is False, you need to supply other ways to let users use these operations for the pane.</p>
		/// <p class="body">All of Pane's properties that determine its behavior also have a PaneDockingManager and UltraDockManager property, which let you specify this as a generic setting for all panes in the PaneDockingManager or UltraDockManager. Property names for these settings are only excluded of "Allow" prefix, i.e. DockLeft, DockTop, DockRight, DockBottom, Close, Floating, Dragging and Pin. To change defaults set on the pane level so that all panes are affected, use the DefaultSettings.PaneSettings property.  When this property is specified, on the DefaultSettings.PaneSettings, it changes the default for all panes.</p>
		/// <seealso cref="UltraDockManager.DefaultSettings"/>  
		/// </remarks>
		[ DefaultValue( DefaultableBoolean.Default ) ]
		[ LocalizedDescription("LD_PaneSettings_P_ShowCaption") ]
		[ LocalizedCategory("LC_Appearance") ]
		public DefaultableBoolean ShowCaption
		{
			get
			{
				return this.showCaption;
			}

			set
			{
				if( this.showCaption == value )
					return;

				if ( !Enum.IsDefined( typeof(DefaultableBoolean), value ) )
					throw new System.ComponentModel.InvalidEnumArgumentException("value", (int)value, typeof(DefaultableBoolean));

				this.showCaption = value;
				this.NotifyPropChange(  PropertyIds.ShowCaption );
			}
		}
		#endregion //ShowCaption

        #region BorderStylePane

		/// <summary>
		/// Returns or sets a value that determines the border style of a pane.
		/// </summary>
		/// <remarks>
		/// <p class="body">The BorderStylePane property lets you apply a standard or ui element-specific border to a pane.</p>
		/// <p class="body">All of Pane's properties that determine its behavior also have a PaneDockingManager and UltraDockManager property, which let you specify this as a generic setting for all panes in the PaneDockingManager or UltraDockManager. Property names for these settings are only excluded of "Allow" prefix, i.e. DockLeft, DockTop, DockRight, DockBottom, Close, Floating, Dragging and Pin. To change defaults set on the pane level so that all panes are affected, use the DefaultSettings.PaneSettings property.  When this property is specified, on the DefaultSettings.PaneSettings, it changes the default for all panes.</p>
		/// <seealso cref="UltraDockManager.DefaultSettings"/>  
		/// </remarks>
		[ DefaultValue( UIElementBorderStyle.Default ) ]
		[ LocalizedDescription("LD_PaneSettings_P_BorderStylePane") ]
		[ LocalizedCategory("LC_Appearance") ]
		public UIElementBorderStyle BorderStylePane
		{
			get
			{
				return this.borderStylePane;
			}

			set
			{
				if( this.borderStylePane == value )
					return;

				if ( !Enum.IsDefined( typeof(UIElementBorderStyle), value ) )
					throw new System.ComponentModel.InvalidEnumArgumentException("value", (int)value, typeof(UIElementBorderStyle));

				this.borderStylePane = value;
				this.NotifyPropChange(  PropertyIds.BorderStylePane );
			}
		}
		#endregion //BorderStylePane

        #region BorderStyleCaption

		/// <summary>
		/// Returns or sets a value that determines the border style of a pane's caption.
		/// </summary>
		/// <remarks>
		/// <p class="body">The BorderStyleCaption property lets you apply a standard or ui element-specific border to the caption area of a pane.</p>
		/// <p class="body">All of Pane's properties that determine its behavior also have a PaneDockingManager and UltraDockManager property, which let you specify this as a generic setting for all panes in the PaneDockingManager or UltraDockManager. Property names for these settings are only excluded of "Allow" prefix, i.e. DockLeft, DockTop, DockRight, DockBottom, Close, Floating, Dragging and Pin. To change defaults set on the pane level so that all panes are affected, use the DefaultSettings.PaneSettings property.  When this property is specified, on the DefaultSettings.PaneSettings, it changes the default for all panes.</p>
		/// <seealso cref="UltraDockManager.DefaultSettings"/>  
		/// </remarks>
		[ DefaultValue( UIElementBorderStyle.Default ) ]
		[ LocalizedDescription("LD_PaneSettings_P_BorderStyleCaption") ]
		[ LocalizedCategory("LC_Appearance") ]
		public UIElementBorderStyle BorderStyleCaption
		{
			get
			{
				return this.borderStyleCaption;
			}

			set
			{
				if( this.borderStyleCaption == value )
					return;

				if ( !Enum.IsDefined( typeof(UIElementBorderStyle), value ) )
					throw new System.ComponentModel.InvalidEnumArgumentException("value", (int)value, typeof(UIElementBorderStyle));

				this.borderStyleCaption = value;
				this.NotifyPropChange(  PropertyIds.BorderStyleCaption );
			}
		}
		#endregion //BorderStyleCaption

        #region PaddingLeft

		/// <summary>
		/// Returns or sets the width of the empty area around the content of the pane. 
		/// </summary>
		/// <remarks>
		/// <p class="body">The PaddingLeft property only affects the left side of the content area. It does not apply to the tab or caption area of a pane.</p>
		/// <p class="body">All of Pane's properties that determine its behavior also have a PaneDockingManager and UltraDockManager property, which let you specify this as a generic setting for all panes in the PaneDockingManager or UltraDockManager. Property names for these settings are only excluded of "Allow" prefix, i.e. DockLeft, DockTop, DockRight, DockBottom, Close, Floating, Dragging and Pin. To change defaults set on the pane level so that all panes are affected, use the DefaultSettings.PaneSettings property.  When this property is specified, on the DefaultSettings.PaneSettings, it changes the default for all panes.</p>
		/// <seealso cref="PaddingRight"/>
		/// <seealso cref="PaddingTop"/>
		/// <seealso cref="PaddingBottom"/>
		/// <seealso cref="UltraDockManager.DefaultSettings"/>  
		/// </remarks>
		[ DefaultValue( PaddingDefault ) ]
		[ LocalizedDescription("LD_PaneSettings_P_PaddingLeft") ]
		[ LocalizedCategory("LC_Appearance") ]
		public int PaddingLeft
		{
			get
			{
				return this.paddingLeft;
			}

			set
			{
				if( this.paddingLeft == value )
					return;

				if ( value < PaddingMinimum)
					throw new System.ArgumentOutOfRangeException( string.Format(SR.GetString("LE_V2_Exception_38"), PaddingMinimum) );

				this.paddingLeft = value;

				this.NotifyPropChange(  PropertyIds.PaddingLeft );
			}
		}
		#endregion //PaddingLeft

        #region PaddingRight

		/// <summary>
		/// Returns or sets the width of the empty area on the right edge of a pane.
		/// </summary>
		/// <remarks>
		/// <p class="body">The PaddingRight property specifies the width of the empty area on the right side of a pane. To set the width of the empty area on other sides of the pane, use the PaddingTop, PaddingLeft, or PaddingBottom properties.</p>
		/// <p class="body">All of Pane's properties that determine its behavior also have a PaneDockingManager and UltraDockManager property, which let you specify this as a generic setting for all panes in the PaneDockingManager or UltraDockManager. Property names for these settings are only excluded of "Allow" prefix, i.e. DockLeft, DockTop, DockRight, DockBottom, Close, Floating, Dragging and Pin. To change defaults set on the pane level so that all panes are affected, use the DefaultSettings.PaneSettings property.  When this property is specified, on the DefaultSettings.PaneSettings, it changes the default for all panes.</p>
		/// <seealso cref="PaddingLeft"/>
		/// <seealso cref="PaddingTop"/>
		/// <seealso cref="PaddingBottom"/>
		/// <seealso cref="UltraDockManager.DefaultSettings"/>  
		/// </remarks>
		[ DefaultValue( PaddingDefault ) ]
		[ LocalizedDescription("LD_PaneSettings_P_PaddingRight") ]
		[ LocalizedCategory("LC_Appearance") ]
		public int PaddingRight
		{
			get
			{
				return this.paddingRight;
			}

			set
			{
				if( this.paddingRight == value )
					return;

				if ( value < PaddingMinimum )
					throw new System.ArgumentOutOfRangeException( string.Format(SR.GetString("LE_V2_Exception_38"), PaddingMinimum) );

				this.paddingRight = value;

				this.NotifyPropChange(  PropertyIds.PaddingRight );
			}
		}
		#endregion //PaddingRight

        #region PaddingTop

		/// <summary>
		/// Returns or sets the width of the empty area around the inside edge of the top of the pane.
		/// </summary>
		/// <remarks>
		/// <p class="body">The PaddingTop property only affects the top side of the content area. It does not apply to the tab or caption area of a pane.</p>
		/// <p class="body">All of Pane's properties that determine its behavior also have a PaneDockingManager and UltraDockManager property, which let you specify this as a generic setting for all panes in the PaneDockingManager or UltraDockManager. Property names for these settings are only excluded of "Allow" prefix, i.e. DockLeft, DockTop, DockRight, DockBottom, Close, Floating, Dragging and Pin. To change defaults set on the pane level so that all panes are affected, use the DefaultSettings.PaneSettings property.  When this property is specified, on the DefaultSettings.PaneSettings, it changes the default for all panes.</p>
		/// <seealso cref="PaddingLeft"/>
		/// <seealso cref="PaddingRight"/>
		/// <seealso cref="PaddingBottom"/>
		/// <seealso cref="UltraDockManager.DefaultSettings"/>  
		/// </remarks>
		[ DefaultValue( PaddingDefault ) ]
		[ LocalizedDescription("LD_PaneSettings_P_PaddingTop") ]
		[ LocalizedCategory("LC_Appearance") ]
		public int PaddingTop
		{
			get
			{
				return this.paddingTop;
			}

			set
			{
				if( this.paddingTop == value )
					return;

				if ( value < PaddingMinimum )
					throw new System.ArgumentOutOfRangeException( string.Format(SR.GetString("LE_V2_Exception_38"), PaddingMinimum) );

				this.paddingTop = value;

				this.NotifyPropChange(  PropertyIds.PaddingTop );
			}
		}
		#endregion //PaddingTop

        #region PaddingBottom

		/// <summary>
		/// Returns or sets the width of the empty area around the bottom edge of the pane.
		/// </summary>
		/// <remarks>
		/// <p class="body">The PaddingBottom property only affects the bottom side of the content area. It does not apply to the tab or caption area of a pane.</p>
		/// <p class="body">All of Pane's properties that determine its behavior also have a PaneDockingManager and UltraDockManager property, which let you specify this as a generic setting for all panes in the PaneDockingManager or UltraDockManager. Property names for these settings are only excluded of "Allow" prefix, i.e. DockLeft, DockTop, DockRight, DockBottom, Close, Floating, Dragging and Pin. To change defaults set on the pane level so that all panes are affected, use the DefaultSettings.PaneSettings property.  When this property is specified, on the DefaultSettings.PaneSettings, it changes the default for all panes.</p>
		/// <seealso cref="PaddingTop"/>
		/// <seealso cref="PaddingLeft"/>
		/// <seealso cref="PaddingRight"/>
		/// <seealso cref="UltraDockManager.DefaultSettings"/>  
		/// </remarks>
		[ DefaultValue( PaddingDefault ) ]
		[ LocalizedDescription("LD_PaneSettings_P_PaddingBottom") ]
		[ LocalizedCategory("LC_Appearance") ]
		public int PaddingBottom
		{
			get
			{
				return this.paddingBottom;
			}

			set
			{
				if( this.paddingBottom == value )
					return;

				if ( value < PaddingMinimum )
					throw new System.ArgumentOutOfRangeException( string.Format(SR.GetString("LE_V2_Exception_38"), PaddingMinimum) );

				this.paddingBottom = value;

				this.NotifyPropChange(  PropertyIds.PaddingBottom );
			}
		}
		#endregion //PaddingBottom

        #region TabWidth

		/// <summary>
		/// Returns or sets the horizontal width of a pane tab in the tab control.
		/// </summary>
		/// <remarks>
		/// <p class="body">The TabWidth property allows you to set the width to be used for displaying tabs in the tab control.</p>
		/// <p class="body">All of Pane's properties that determine its behavior also have a PaneDockingManager and UltraDockManager property, which let you specify this as a generic setting for all panes in the PaneDockingManager or UltraDockManager. Property names for these settings are only excluded of "Allow" prefix, i.e. DockLeft, DockTop, DockRight, DockBottom, Close, Floating, Dragging and Pin. To change defaults set on the pane level so that all panes are affected, use the DefaultSettings.PaneSettings property.  When this property is specified, on the DefaultSettings.PaneSettings, it changes the default for all panes.</p>
		/// <seealso cref="PaddingLeft"/>
		/// <seealso cref="PaddingRight"/>
		/// <seealso cref="PaddingTop"/>
		/// <seealso cref="PaddingBottom"/>
		/// <seealso cref="UltraDockManager.DefaultSettings"/>  
		/// </remarks>
		[ LocalizedDescription("LD_PaneSettings_P_TabWidth") ]
		[ LocalizedCategory("LC_Appearance") ]
		[ DefaultValue( TabWidthDefault ) ]
		public int TabWidth
		{
			get
			{
				return this.tabWidth;
			}

			set
			{
				if( this.tabWidth == value )
					return;

				if ( value < TabWidthMinimum )
					throw new System.ArgumentOutOfRangeException( string.Format(SR.GetString("LE_V2_Exception_38"), TabWidthMinimum) );

				this.tabWidth = value;

				this.NotifyPropChange(  PropertyIds.TabWidth );
			}
		}
		#endregion //TabWidth

        #region DoubleClickAction

		/// <summary>
		/// Returns or sets a value indicating the action that will be taken when the user double-clicks on the tab or button of a pane.
		/// </summary>
		[ LocalizedDescription("LD_PaneSettings_P_DoubleClickAction") ]
		[ LocalizedCategory("LC_Behavior") ]
		[ DefaultValue(PaneDoubleClickAction.Default) ]
		public PaneDoubleClickAction DoubleClickAction
		{
			get
			{
				return this.doubleClickAction;
			}

			set
			{
				if( this.doubleClickAction == value )
					return;

				if ( !Enum.IsDefined( typeof(PaneDoubleClickAction), value ) )
					throw new System.ComponentModel.InvalidEnumArgumentException("value", (int)value, typeof(PaneDoubleClickAction));

				this.doubleClickAction = value;

				this.NotifyPropChange(  PropertyIds.DoubleClickAction );
			}
		}
		#endregion //DoubleClickAction

        #region ShouldSerialize

		/// <summary>
		/// Returns true if any property on the PaneSettings object requires that it be serialized.
		/// </summary>
		public bool ShouldSerialize()
		{
			return this.ShouldSerializeTag()							|| 
				this.allowClose				!= DefaultableBoolean.Default	|| 
				this.allowDockBottom		!= DefaultableBoolean.Default	|| 
				this.allowDockLeft			!= DefaultableBoolean.Default	|| 
				this.allowDockRight			!= DefaultableBoolean.Default	|| 
				this.allowDockTop			!= DefaultableBoolean.Default	|| 
				this.allowDragging			!= DefaultableBoolean.Default	|| 
				this.allowFloating			!= DefaultableBoolean.Default	|| 
				this.allowMaximize			!= DefaultableBoolean.Default	|| 
				this.allowMinimize			!= DefaultableBoolean.Default	|| 
				this.allowResize			!= DefaultableBoolean.Default	|| 
				this.allowPin				!= DefaultableBoolean.Default	||
				this.borderStyleCaption		!= UIElementBorderStyle.Default	|| 
				this.borderStylePane		!= UIElementBorderStyle.Default	||
				this.paddingBottom			!= PaddingDefault				||
				this.paddingLeft			!= PaddingDefault				||
				this.paddingRight			!= PaddingDefault				||
				this.paddingTop				!= PaddingDefault				||
				this.tabWidth				!= TabWidthDefault				||
				this.showCaption			!= DefaultableBoolean.Default	|| 
				this.doubleClickAction		!= PaneDoubleClickAction.Default ||
				this.canDisplayAsMdiChild	!= DefaultableBoolean.Default	||
				ShouldSerializeActiveCaptionAppearance(		)			|| 
				ShouldSerializeActivePaneAppearance(		)			||
				ShouldSerializeActiveTabAppearance(			)			||
				ShouldSerializeCaptionAppearance(			)			||
				ShouldSerializeHotTrackingCaptionAppearance()			||
				ShouldSerializeHotTrackingTabAppearance(	)			||
				ShouldSerializePaneAppearance(				)			||
				ShouldSerializeTabAppearance(				)			||
				this.ShouldSerializeActiveSlidingGroupAppearance()		||
				this.ShouldSerializeHotTrackingSlidingGroupAppearance()	||
				this.ShouldSerializeSlidingGroupAppearance()			||
				this.ShouldSerializeSelectedSlidingGroupAppearance()	||
				this.ShouldSerializeSelectedTabAppearance()				||
				ShouldSerializeAppearance(					)			;
		}
		#endregion //ShouldSerialize

        #region Reset
        
        /// <summary>
		/// Resets all properties of the PaneSettings object to their default values.
		/// </summary>
		[EditorBrowsableAttribute(EditorBrowsableState.Advanced)]
		public void Reset()
		{
			this.ResetAppearance();
			this.ResetActiveCaptionAppearance();
			this.ResetActivePaneAppearance();
			this.ResetActiveTabAppearance();
			this.ResetCaptionAppearance();
			this.ResetHotTrackingCaptionAppearance();
			this.ResetHotTrackingTabAppearance();
			this.ResetPaneAppearance();
			this.ResetTabAppearance();
			this.ResetActiveSlidingGroupAppearance();
			this.ResetHotTrackingSlidingGroupAppearance();
			this.ResetSlidingGroupAppearance();
			this.ResetTag();
			this.AllowClose = DefaultableBoolean.Default;
			this.AllowDockBottom = DefaultableBoolean.Default;
			this.AllowDockLeft = DefaultableBoolean.Default;
			this.AllowDockRight = DefaultableBoolean.Default;
			this.AllowDockTop = DefaultableBoolean.Default;
			this.AllowDragging = DefaultableBoolean.Default;
			this.AllowFloating = DefaultableBoolean.Default;
			this.AllowMaximize = DefaultableBoolean.Default;
			this.AllowMinimize = DefaultableBoolean.Default;
			this.AllowPin = DefaultableBoolean.Default;
			this.AllowResize = DefaultableBoolean.Default;
			this.ShowCaption = DefaultableBoolean.Default;
			this.CanDisplayAsMdiChild = DefaultableBoolean.Default;
			this.BorderStyleCaption = UIElementBorderStyle.Default;
			this.BorderStylePane = UIElementBorderStyle.Default;
			this.PaddingBottom = PaneSettings.PaddingDefault;
			this.PaddingTop = PaneSettings.PaddingDefault;
			this.PaddingLeft = PaneSettings.PaddingDefault;
			this.PaddingRight = PaneSettings.PaddingDefault;
			this.TabWidth = TabWidthDefault;
			this.DoubleClickAction = PaneDoubleClickAction.Default;
			this.ResetSelectedSlidingGroupAppearance();
			this.ResetSelectedTabAppearance();
		}
		#endregion //Reset

        #region InitControl

		internal void InitControl( UltraDockManager manager )
		{
			if ( manager == this.manager )
				return;

			this.manager = manager;
		}
		#endregion //InitControl

        #region InitializeFrom
		
		/// <summary>
		/// Initializes the object from another PaneSettings object.
		/// </summary>
		protected internal void InitializeFrom(PaneSettings source)
		{
			this.Reset();

			if(null == source)
				return;

			// Accessing each appearance property makes sure its holder exists.
			//
			if ( source.HasAppearance )
			{
				_ = this.Appearance;
				this.appearanceHolder.InitializeFrom( source.appearanceHolder );
			}
			else if ( this.HasAppearance )
			{
				this.appearanceHolder.Reset();
			}
			if ( source.HasActiveCaptionAppearance )
			{
				_ = this.ActiveCaptionAppearance;
				this.activeCaptionAppearanceHolder.InitializeFrom( source.activeCaptionAppearanceHolder );
			}
			else if ( this.HasActiveCaptionAppearance )
			{
				this.activeCaptionAppearanceHolder.Reset();
			}
			if ( source.HasActivePaneAppearance )
			{
				_ = this.ActivePaneAppearance;
				this.activePaneAppearanceHolder.InitializeFrom( source.activePaneAppearanceHolder );
			}
			else if ( this.HasActivePaneAppearance )
			{
				this.activePaneAppearanceHolder.Reset();
			}
			if ( source.HasActiveSlidingGroupAppearance )
			{
				_ = this.ActiveSlidingGroupAppearance;
				this.activeSlidingGroupAppearanceHolder.InitializeFrom( source.activeSlidingGroupAppearanceHolder );
			}
			else if ( this.HasActiveSlidingGroupAppearance )
			{
				this.activeSlidingGroupAppearanceHolder.Reset();
			}
			if ( source.HasActiveTabAppearance )
			{
				_ = this.ActiveTabAppearance;
				this.activeTabAppearanceHolder.InitializeFrom( source.activeTabAppearanceHolder );
			}
			else if ( this.HasActiveTabAppearance )
			{
				this.activeTabAppearanceHolder.Reset();
			}
			if ( source.HasCaptionAppearance )
			{
				_ = this.CaptionAppearance;
				this.captionAppearanceHolder.InitializeFrom( source.captionAppearanceHolder );
			}
			else if ( this.HasCaptionAppearance )
			{
				this.captionAppearanceHolder.Reset();
			}
			if ( source.HasHotTrackingCaptionAppearance )
			{
				_ = this.HotTrackingCaptionAppearance;
				this.hotTrackingCaptionAppearanceHolder.InitializeFrom( source.hotTrackingCaptionAppearanceHolder );
			}
			else if ( this.HasHotTrackingCaptionAppearance )
			{
				this.hotTrackingCaptionAppearanceHolder.Reset();
			}
			if ( source.HasHotTrackingSlidingGroupAppearance )
			{
				_ = this.HotTrackingSlidingGroupAppearance;
				this.hotTrackingSlidingGroupAppearanceHolder.InitializeFrom( source.hotTrackingSlidingGroupAppearanceHolder );
			}
			else if ( this.HasHotTrackingSlidingGroupAppearance )
			{
				this.hotTrackingSlidingGroupAppearanceHolder.Reset();
			}
			if ( source.HasHotTrackingTabAppearance )
			{
				_ = this.HotTrackingTabAppearance;
				this.hotTrackingTabAppearanceHolder.InitializeFrom( source.hotTrackingTabAppearanceHolder );
			}
			else if ( this.HasHotTrackingTabAppearance )
			{
				this.hotTrackingTabAppearanceHolder.Reset();
			}
			if ( source.HasPaneAppearance )
			{
				_ = this.PaneAppearance;
				this.paneAppearanceHolder.InitializeFrom( source.paneAppearanceHolder );
			}
			else if ( this.HasPaneAppearance )
			{
				this.paneAppearanceHolder.Reset();
			}
			if ( source.HasSlidingGroupAppearance )
			{
				_ = this.SlidingGroupAppearance;
				this.slidingGroupAppearanceHolder.InitializeFrom( source.slidingGroupAppearanceHolder );
			}
			else if ( this.HasSlidingGroupAppearance )
			{
				this.slidingGroupAppearanceHolder.Reset();
			}
			if ( source.HasTabAppearance )
			{
				_ = this.TabAppearance;
				this.tabAppearanceHolder.InitializeFrom( source.tabAppearanceHolder );
			}
			else if ( this.HasTabAppearance )
			{
				this.tabAppearanceHolder.Reset();
			}
			if ( source.HasSelectedSlidingGroupAppearance )
			{
				_ = this.SelectedSlidingGroupAppearance;
				this.selectedSlidingGroupAppearanceHolder.InitializeFrom( source.selectedSlidingGroupAppearanceHolder );
			}
			else if ( this.HasSelectedSlidingGroupAppearance )
			{
				this.selectedSlidingGroupAppearanceHolder.Reset();
			}
			if ( source.HasSelectedTabAppearance )
			{
				_ = this.SelectedTabAppearance;
				this.selectedTabAppearanceHolder.InitializeFrom( source.selectedTabAppearanceHolder );
			}
			else if ( this.HasSelectedTabAppearance )
			{
				this.selectedTabAppearanceHolder.Reset();
			}

			this.allowClose				= source.AllowClose;
			this.allowPin				= source.AllowPin;
			this.allowDragging			= source.AllowDragging;
			this.allowFloating			= source.AllowFloating;
			this.allowMaximize			= source.AllowMaximize;
			this.allowMinimize			= source.AllowMinimize;
			this.allowResize			= source.AllowResize;
			this.allowDockBottom		= source.AllowDockBottom;
			this.allowDockLeft			= source.AllowDockLeft;
			this.allowDockRight			= source.AllowDockRight;
			this.allowDockTop			= source.AllowDockTop;
			this.showCaption			= source.ShowCaption;
			this.borderStyleCaption		= source.BorderStyleCaption;
			this.borderStylePane		= source.BorderStylePane;
			this.paddingBottom			= source.PaddingBottom;
			this.paddingLeft			= source.PaddingLeft;
			this.paddingTop				= source.PaddingTop;
			this.paddingRight			= source.PaddingRight;
			this.tabWidth				= source.TabWidth;
			this.doubleClickAction		= source.DoubleClickAction;
			this.canDisplayAsMdiChild	= source.canDisplayAsMdiChild;

			if ( source.ShouldSerializeTag())
				this.tagValue = source.Tag;
		}
		#endregion //InitializeFrom

        #region SubObjectPropertyChanged
		
		/// <summary>
		/// Invoked when a property of a sub object changes.
		/// </summary>
		/// <param name="propChange"><see cref="PropChangeInfo"/> object that describes the source of the property change notification.</param>
		protected override void OnSubObjectPropChanged( PropChangeInfo propChange )
		{
			if ( this.HasAppearance			&&
				(propChange.Source == this.appearanceHolder.RootAppearance) )
			{
				this.NotifyPropChange( PropertyIds.Appearance, propChange );
			}
			else if ( this.HasActiveCaptionAppearance			&&
				(propChange.Source == this.activeCaptionAppearanceHolder.RootAppearance) )
			{
				this.NotifyPropChange( PropertyIds.ActiveCaptionAppearance, propChange );
			}
			else if ( this.HasActivePaneAppearance			&&
				(propChange.Source == this.activePaneAppearanceHolder.RootAppearance) )
			{
				this.NotifyPropChange( PropertyIds.ActivePaneAppearance, propChange );
			}
			else if ( this.HasActiveTabAppearance			&&
				(propChange.Source == this.activeTabAppearanceHolder.RootAppearance) )
			{
				this.NotifyPropChange( PropertyIds.ActiveTabAppearance, propChange );
			}
			else if ( this.HasCaptionAppearance			&&
				(propChange.Source == this.captionAppearanceHolder.RootAppearance) )
			{
				this.NotifyPropChange( PropertyIds.CaptionAppearance, propChange );
			}
			else if ( this.HasHotTrackingCaptionAppearance			&&
				(propChange.Source == this.hotTrackingCaptionAppearanceHolder.RootAppearance) )
			{
				this.NotifyPropChange( PropertyIds.HotTrackingCaptionAppearance, propChange );
			}
			else if ( this.HasHotTrackingTabAppearance			&&
				(propChange.Source == this.hotTrackingTabAppearanceHolder.RootAppearance) )
			{
				this.NotifyPropChange( PropertyIds.HotTrackingTabAppearance, propChange );
			}
			else if ( this.HasTabAppearance			&&
				(propChange.Source == this.tabAppearanceHolder.RootAppearance) )
			{
				this.NotifyPropChange( PropertyIds.TabAppearance, propChange );
			}
			else if ( this.HasPaneAppearance			&&
				(propChange.Source == this.paneAppearanceHolder.RootAppearance) )
			{
				this.NotifyPropChange( PropertyIds.PaneAppearance, propChange );
			}
			else if ( this.HasActiveSlidingGroupAppearance			&&
				(propChange.Source == this.activeSlidingGroupAppearanceHolder.RootAppearance) )
			{
				this.NotifyPropChange( PropertyIds.ActiveSlidingGroupAppearance, propChange );
			}
			else if ( this.HasHotTrackingSlidingGroupAppearance			&&
				(propChange.Source == this.hotTrackingSlidingGroupAppearanceHolder.RootAppearance) )
			{
				this.NotifyPropChange( PropertyIds.HotTrackingSlidingGroupAppearance, propChange );
			}
			else if ( this.HasSlidingGroupAppearance			&&
				(propChange.Source == this.slidingGroupAppearanceHolder.RootAppearance) )
			{
				this.NotifyPropChange( PropertyIds.SlidingGroupAppearance, propChange );
			}
			base.OnSubObjectPropChanged( propChange );
		}
		#endregion //OnSubObjectPropertyChanged

        #region Dispose
		
		/// <summary>
		/// Invoked when this instance is being disposed.
		/// </summary>
		protected override void OnDispose()
		{
			this.manager = null;

			// Release all subobjects
			//
			if ( null != this.activeCaptionAppearanceHolder )
			{
				this.activeCaptionAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				this.activeCaptionAppearanceHolder.Reset();
				this.activeCaptionAppearanceHolder = null;
			}
			if ( null != this.activePaneAppearanceHolder )
			{
				this.activePaneAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				this.activePaneAppearanceHolder.Reset();
				this.activePaneAppearanceHolder = null;
			}
			if ( null != this.activeTabAppearanceHolder )
			{
				this.activeTabAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				this.activeTabAppearanceHolder.Reset();
				this.activeTabAppearanceHolder = null;
			}
			if ( null != this.captionAppearanceHolder )
			{
				this.captionAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				this.captionAppearanceHolder.Reset();
				this.captionAppearanceHolder = null;
			}
			if ( null != this.hotTrackingCaptionAppearanceHolder )
			{
				this.hotTrackingCaptionAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				this.hotTrackingCaptionAppearanceHolder.Reset();
				this.hotTrackingCaptionAppearanceHolder = null;
			}
			if ( null != this.hotTrackingTabAppearanceHolder )
			{
				this.hotTrackingTabAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				this.hotTrackingTabAppearanceHolder.Reset();
				this.hotTrackingTabAppearanceHolder = null;
			}
			if ( null != this.paneAppearanceHolder )
			{
				this.paneAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				this.paneAppearanceHolder.Reset();
				this.paneAppearanceHolder = null;
			}
			if ( null != this.tabAppearanceHolder )
			{
				this.tabAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				this.tabAppearanceHolder.Reset();
				this.tabAppearanceHolder = null;
			}
			if ( null != this.slidingGroupAppearanceHolder )
			{
				this.slidingGroupAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				this.slidingGroupAppearanceHolder.Reset();
				this.slidingGroupAppearanceHolder = null;
			}
			if ( null != this.activeSlidingGroupAppearanceHolder )
			{
				this.activeSlidingGroupAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				this.activeSlidingGroupAppearanceHolder.Reset();
				this.activeSlidingGroupAppearanceHolder = null;
			}
			if ( null != this.hotTrackingSlidingGroupAppearanceHolder )
			{
				this.hotTrackingSlidingGroupAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				this.hotTrackingSlidingGroupAppearanceHolder.Reset();
				this.hotTrackingSlidingGroupAppearanceHolder = null;
			}
			if ( null != this.appearanceHolder )
			{
				this.appearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				this.appearanceHolder.Reset();
				this.appearanceHolder = null;
			}

			base.Dispose();
		}
		#endregion //OnDispose

        #region ISerializable / IDeserializationCallback Implementation
		
		#region GetObjectData

		//  This method was added so derived classes could serialize additional
		//  members.
		//
		/// <summary>
		/// Serializes the object
		/// </summary>
		protected virtual void GetObjectData(SerializationInfo info, StreamingContext context)
		{
		}
		#endregion //GetObjectData	

		#region OnDeserialization
		
		/// <summary>
		/// Invoked during deserialization
		/// </summary>
		protected virtual void OnDeserialization(object sender)
		{
		}
        #endregion //OnDeserialization

        #region IDeserializationCallback.OnDeserialization

        void IDeserializationCallback.OnDeserialization(object sender)
        {
            // Hook up property notifications -- they didn't get serialized
            //
            if ( null != this.activeCaptionAppearanceHolder )
            {
                this.activeCaptionAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
            }
            if ( null != this.activePaneAppearanceHolder )
            {
                this.activePaneAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
            }
            if ( null != this.activeTabAppearanceHolder )
            {
                this.activeTabAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
            }
            if ( null != this.captionAppearanceHolder )
            {
                this.captionAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
            }
            if ( null != this.hotTrackingCaptionAppearanceHolder )
            {
                this.hotTrackingCaptionAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
            }
            if ( null != this.hotTrackingTabAppearanceHolder )
            {
                this.hotTrackingTabAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
            }
            if ( null != this.paneAppearanceHolder )
            {
                this.paneAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
            }
            if ( null != this.tabAppearanceHolder )
            {
                this.tabAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
            }
            if ( null != this.slidingGroupAppearanceHolder )
            {
                this.slidingGroupAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
            }
            if ( null != this.activeSlidingGroupAppearanceHolder )
            {
                this.activeSlidingGroupAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
            }
            if ( null != this.hotTrackingSlidingGroupAppearanceHolder )
            {
                this.hotTrackingSlidingGroupAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
            }
            if ( null != this.appearanceHolder )
            {
                this.appearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
            }
			if ( null != this.selectedSlidingGroupAppearanceHolder )
			{
                this.selectedSlidingGroupAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
			}
			if ( null != this.selectedTabAppearanceHolder )
			{
                this.selectedTabAppearanceHolder.SubObjectPropChanged +=new PropChangeEventHandler(this.SubObjectPropChangeHandler);
			}

			this.OnDeserialization( sender );
        }
        #endregion //IDeserializationCallback.OnDeserialization
		#endregion //ISerializable / IDeserializationCallback Implementation
	}
}
