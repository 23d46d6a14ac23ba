#region Using directives

using System;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Soap;
using System.Text;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.UltraWinDock.Design;

#endregion // Using directives

namespace Infragistics.Win.UltraWinDock
{
	public partial class UltraDockManager : UltraComponentControlManagerBase, IUltraLicensedComponent, ISupportInitialize, ISerializable, IDeserializationCallback, IImageListProvider
	{
		#region BorderStyleUnpinnedTabArea

		/// <summary>
		/// Determines the border line style of the unpinned tab areas
		/// </summary>
		/// <remarks>
		/// <para class="body">Use this property to specify the border line style of the UltraDockManager auto-hide tab regions.</para>
		/// <seealso cref="ShowUnpinnedTabAreas"/>
		/// </remarks>
		[LocalizedDescription("LD_UltraDockManager_P_BorderStyleUnpinnedTabArea")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue(UIElementBorderStyle.Default)]
		public UIElementBorderStyle BorderStyleUnpinnedTabArea
		{
			get
			{
				return this.borderStyleUnpinnedTabArea;
			}
			set
			{
				// Returning early on an unchanged value avoids a repaint and a property change
				// notification.
				if (this.borderStyleUnpinnedTabArea == value )
					return;

				// The cast does not validate, so an integer outside the enum would be accepted
				// without this check.
				if ( !Enum.IsDefined(typeof(UIElementBorderStyle), (UIElementBorderStyle)value) )
					throw new InvalidEnumArgumentException("value", (int)value, typeof(UIElementBorderStyle));

				this.borderStyleUnpinnedTabArea = value;

				// Both tab areas are invalidated because a border change can affect layout as well
				// as painting.
				this.InvalidateUnpinnedTabAreas( true, true );

				this.NotifyPropChange( PropertyIds.BorderStyleUnpinnedTabArea );
			}
		}

		#endregion // BorderStyleUnpinnedTabArea

		#region BorderStyleUnpinnedTabAreaResolved

		/// <summary>
		/// Returns the resolved border style of the unpinned tab areas.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public UIElementBorderStyle BorderStyleUnpinnedTabAreaResolved
		{
			get
			{
				UIElementBorderStyle borderStyle = this.borderStyleUnpinnedTabArea;

				// Default resolves to no border for the tab areas. FlatMode may still change the
				// final style in AdjustBorderStyle.
				if ( borderStyle == UIElementBorderStyle.Default )
					borderStyle = UIElementBorderStyle.None;

				return DrawUtility.AdjustBorderStyle( borderStyle, this.FlatMode );
			}
		}

		#endregion //BorderStyleUnpinnedTabAreaResolved

		#region BorderStyleSplitterBars

		/// <summary>
		/// Determines the border line style of UltraDockManager's splitter bars
		/// </summary>
		/// <remarks>
		/// <para class="body">Use this property to specify the border line style of the splitter bars that separate UltraDockManager's docking areas from the Client Area (the area of the control where controls are not docked) as well as the splitter bars between docking areas.</para>
		/// <para class="body">The width of the splitter bars is determined using the <see cref="SplitterBarWidth"/> property.</para>
		/// <para class="body">The splitter bars can appear differently depending on the <see cref="WindowStyle"/> the UltraDockManager is using. For example, for the <b>VC6</b> window style, the splitter bars are boldened up a little.</para>
		/// <seealso cref="WindowStyle"/>
		/// <seealso cref="SplitterBarWidth"/>
		/// </remarks>
		[LocalizedDescription("LD_UltraDockManager_P_BorderStyleSplitterBars")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue(UIElementBorderStyle.Default)]
		public UIElementBorderStyle BorderStyleSplitterBars
		{
			get
			{
				return this.borderStyleSplitterBars;
			}
			set
			{
				if (this.borderStyleSplitterBars == value )
					return;

				if ( !Enum.IsDefined(typeof(UIElementBorderStyle), (UIElementBorderStyle)value) )
					throw new InvalidEnumArgumentException("value", (int)value, typeof(UIElementBorderStyle));

				this.borderStyleSplitterBars = value;
				// Splitter bars are child elements, so marking them dirty makes them repaint with
				// the new border.
				this.DirtyChildElements( );
				this.NotifyPropChange( PropertyIds.BorderStyleSplitterBars );
			}
		}

		#endregion // BorderStyleSplitterBars

		#region BorderStyleSplitterBarsResolved

		/// <summary>
		/// Returns the resolved border style of the splitter bars.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public UIElementBorderStyle BorderStyleSplitterBarsResolved
		{
			get
			{
				UIElementBorderStyle borderStyle = this.borderStyleSplitterBars;

				// Default resolves by priority: VC6 window style first, then design mode (a dotted
				// bar keeps the splitter visible on the design surface), otherwise no border.
				if ( borderStyle == UIElementBorderStyle.Default )
				{
					// The VC6 check comes before design mode, so a VC6 manager shows RaisedSoft
					// splitters even at design time.
					if ( this.WindowStyle == WindowStyle.VC6 )
						borderStyle = UIElementBorderStyle.RaisedSoft;
					else if ( this.IsDesignMode )
						borderStyle = UIElementBorderStyle.Dotted;
					else
						borderStyle = UIElementBorderStyle.None;
				}

				// FlatMode is applied last, after Default has been resolved, so it may replace the
				// explicitly set style as well.
				return DrawUtility.AdjustBorderStyle( borderStyle, this.FlatMode );
			}
		}

		#endregion //BorderStyleSplitterBarsResolved

		#region ControlPanes

		/// <summary>
		/// A collection of controls to dockable windows (panes).
		/// </summary>
		/// <remarks>
		/// <para class="body">The ControlPanes is a collection of dockable windows (panes). Each DockableControlPane in the collection has a ControlContainer property which specifies the control that's dockable and docked in that pane. To make a control dockable use the <see cref="UltraDockManager.AddControlPane"/> method.</para>
		/// <seealso cref="UltraDockManager.ControlPanes"/>
		/// <seealso cref="UltraDockManager.AddControlPane"/>
		/// </remarks>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		[LocalizedDescription("LD_UltraDockManager_P_ControlPanes")]
		[LocalizedCategory("LC_Collection")]
		public DockableControlPanesCollection ControlPanes
		{
			get
			{
				// Created on first access; wired to the control only once initialization has
				// finished, otherwise the control is wired later during initialization.
				if ( null == this.controlPanes )
				{
					this.controlPanes = new DockableControlPanesCollection( );

					if ( this.IsInitialized )
						controlPanes.InitControl( this );

					// attach the property change handler to the new collection
					//
					this.controlPanes.SubObjectPropChanged += this.subObjectPropChangeHandler;
				}

				return this.controlPanes;
			}
		}

		/// <summary>
		/// Returns true if the ControlPanes collection is not null or empty.
		/// </summary>
		/// <returns></returns>
		protected bool ShouldSerializeControlPanes()
		{
			// Serialize only when the collection exists and has at least one pane; an empty
			// collection writes nothing.
			return ( null != this.controlPanes && 0 < this.controlPanes.Count );
		}

		/// <summary>
		/// Resets the ControlPanes collection to an empty state.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetControlPanes( )
		{
			// Clears the existing collection instead of discarding it, so the property change
			// handler stays attached. Does nothing if the collection was never created.
			if ( null != this.controlPanes )
				this.controlPanes.Clear( );
		}

		#endregion //ControlPanes

		#region DefaultPaneSettings

		/// <summary>
		/// Returns an instance of PaneSetting.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraDockManager_P_DefaultPaneSettings")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public PaneSettings DefaultPaneSettings
		{
			get
			{
				if ( null == this.defaultPaneSettings )
				{
					this.defaultPaneSettings = new PaneSettings( );

					// set control to this object
					this.defaultPaneSettings.InitControl( this );

					// attach the property change handler to the appearance property
					this.defaultPaneSettings.SubObjectPropChanged += this.SubObjectPropChangeHandler;

				}

				return this.defaultPaneSettings;
			}
		}

		/// <summary>
		/// HasDefaultPaneSettings returns true if the PaneSettings has been created.
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public bool HasDefaultPaneSettings
		{
			get
			{
				return ( null != this.defaultPaneSettings );
			}
		}

		/// <summary>
		/// Returns true if the PaneSettings should be serialized.
		/// </summary>
		protected bool ShouldSerializeDefaultPaneSettings( )
		{
			// Reading DefaultPaneSettings here creates the settings object if it does not exist
			// yet, so the field access after the || is never null.
			return this.DefaultPaneSettings.ShouldSerialize() || this.defaultPaneSettings.ForceSerialization;
		}

		/// <summary>
		/// Provides ability to reset the DefaultPaneSettings to its default state
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetDefaultPaneSettings()
		{
			// No settings object means nothing to reset; returning early avoids creating one just
			// to reset it.
			if( !HasDefaultPaneSettings )
				return;

			this.defaultPaneSettings.Reset ();
		}

		#endregion //DefaultPaneSettings

		#region DefaultGroupSettings

		/// <summary>
		/// Returns an instance of GroupSettings.
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		[LocalizedDescription("LD_UltraDockManager_P_DefaultGroupSettings")]
		[LocalizedCategory("LC_Appearance")]
		public GroupSettings DefaultGroupSettings
		{
			get
			{
				if ( null == this.defaultGroupSettings )
				{
					this.defaultGroupSettings = new GroupSettings( );

					// set control to this object
					this.defaultGroupSettings.InitControl( this );

					// attach the property change handler to the appearance property
					this.defaultGroupSettings.SubObjectPropChanged += this.SubObjectPropChangeHandler;

				}

				return this.defaultGroupSettings;
			}
		}

		/// <summary>
		/// HasDefaultGroupSettings returns true if the GroupSettings has been created.
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public bool HasDefaultGroupSettings
		{
			get
			{
				return ( null != this.defaultGroupSettings );
			}
		}

		/// <summary>
		/// Returns true if the GroupSettings should be serialized.
		/// </summary>
		protected bool ShouldSerializeDefaultGroupSettings( )
		{
			// Reading DefaultGroupSettings here creates the object first, so defaultGroupSettings
			// is never null by the time the || is evaluated.
			return this.DefaultGroupSettings.ShouldSerialize() || this.defaultGroupSettings.ForceSerialization;
		}

		/// <summary>
		/// Provides ability to reset the DefaultGroupSettings to its default state
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )] 
		public void ResetDefaultGroupSettings()
		{
			// Returning early avoids creating the settings object only to reset it.
			if( !HasDefaultGroupSettings )
				return;

			this.defaultGroupSettings.Reset ();
		}

		#endregion //DefaultGroupSettings

        #region DragWindowStyle

        /// <summary>
		/// Specifies the style of the drag window when an dockable window (pane) is dragged
		/// </summary>
		/// <remarks>
		/// <para class="body">Use one of <b>DragWindowStyle</b> enumeration values with this property to specify the style of the drag window when user drags a dockable window (pane) or an unpinned (auto-hide) tab with his mouse.</para>
		/// </remarks>
		[LocalizedDescription("LD_UltraDockManager_P_DragWindowStyle")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue(DragWindowStyle.Outline)]
		public DragWindowStyle DragWindowStyle
		{
			get
			{
				return this.dragWindowStyle;
			}
			set
			{
				if ( this.dragWindowStyle == value )
					return;

				// Rejects integers cast to DragWindowStyle that are not defined in the enum.
				if ( !Enum.IsDefined(typeof(DragWindowStyle), (DragWindowStyle)value) )
					throw new InvalidEnumArgumentException("value", (int)value, typeof(DragWindowStyle));

				this.dragWindowStyle = value;
				this.NotifyPropChange( PropertyIds.DragWindowStyle );
			}
		}

		#endregion // DragWindowStyle

		#region DragWindowStyleResolved

		/// <summary>
		/// Returns an appropriate drag window style based on the OS.
		/// </summary>
		/// <remarks>
		/// <para class="body">This property returns an appropriate drag window style. On XP and above operating systems, layered windows are supported. Hence it returns the <see cref="dragWindowStyle"/> as is. However on 2000, layered windows are not supported so it always returns <b>Outline</b>.</para>
		/// </remarks>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public DragWindowStyle DragWindowStyleResolved
		{
			get
			{
				// On Windows 2000 layered windows are not supported so we need to always
				// use outline.
				//
				return this.areLayeredWindowsSupported ? dragWindowStyle : DragWindowStyle.Outline;
			}
		}

		#endregion // DragWindowStyleResolved

		#region ImageList

		/// <summary>
		/// Indicates ImageList used to provide images for caption and tabs found within the UltraDockManager. 
		/// </summary>
		[ DefaultValue( null )]
		[ LocalizedDescription("LD_UltraDockManager_P_ImageList")]
		[ LocalizedCategory("LC_Appearance")]
		public System.Windows.Forms.ImageList ImageList 
		{
			get 
			{
				return this.imageList;
			}
			set 
			{
				if (this.imageList == value)
					return;

				this.imageList = value;
				this.DirtyChildElements( );

				// Tab managers are dirtied only outside initialization, so image list changes
				// during a batch load do not each trigger tab work.
				if ( !this.IsInitializing )
					this.DirtyTabManagers( Utilities.GetTabChangeType( PropertyIds.ImageList ) );
				
				NotifyPropChange( PropertyIds.ImageList );
			}
		}

		#endregion //ImageList

		#region ImageSizeCaption

		/// <summary>
		/// Determines the size of the images that appear in the captions of floating windows and dock areas.
		/// </summary>
		/// <remarks>
		/// <para class="body">Use this property to specify the size of the images that appear in the captions of floating windows and dock areas. This property affects all panes and docking areas. The image that is specified using the <see cref="Infragistics.Win.UltraWinDock.DockableWindow.Image"/> or <see cref="Infragistics.Win.UltraWinDock.DockableWindow.ImageIndex"/> property of the pane is the one that appears in the caption.</para>
		/// <para class="body">If the width or the height of the size is smaller than the minimum image size, an exception is thrown.</para>
		/// </remarks>
		[LocalizedDescription("LD_UltraDockManager_P_ImageSizeCaption")]
		[LocalizedCategory("LC_Appearance")]
		public Size ImageSizeCaption
		{
			get
			{
				return this.imageSizeCaption;
			}
			set
			{
				if ( imageSizeCaption == value )
					return;


				// Either dimension below the minimum is rejected, and the stored size stays
				// unchanged. For example, a width of 0 throws even if the height is large.
				if ( value.Width < MinimumImageSize.Width || value.Height < MinimumImageSize.Height )
					throw new ArgumentOutOfRangeException( string.Format( SR.GetString( "LE_V2_Exception_42"), MinimumImageSize.ToString() ) );

				this.imageSizeCaption = value;

				// A caption image size change affects the auto-hide flyout and pane captions. The
				// tab areas are not affected.
				this.InvalidateAutoHideControl( true, true );
				this.InvalidatePaneControls( true, false, true );
				this.DirtyChildElements( );

				this.NotifyPropChange( PropertyIds.ImageSizeCaption );
			}
		}

		/// <summary>
		/// Returns true if the ImageSizeCaption should be serialized.
		/// </summary>
		/// <returns>True if ImageSizeCaption is not the same as default value.</returns>
		protected bool ShouldSerializeImageSizeCaption( )
		{
			// Compares against DefaultImageSize, not against ImageSizeCaptionResolved, so a
			// caption size left at the default is not serialized even though the resolved size may
			// differ.
			return this.imageSizeCaption != DefaultImageSize;
		}

		/// <summary>
		/// Resets ImageSizeCaption to the default value.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetImageSizeCaption( )
		{
			// Goes through the setter so the change repaints and notifies listeners.
			this.ImageSizeCaption = DefaultImageSize;
		}

		/// <summary>
		/// Returns the default caption image size.
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public Size ImageSizeCaptionResolved
		{
			get
			{
				// DefaultImageSize acts as a "not set" marker: when the stored size equals it, the
				// caption falls back to DefaultImageSizeCaption instead.
				return this.imageSizeCaption != UltraDockManager.DefaultImageSize
					? this.imageSizeCaption : this.DefaultImageSizeCaption;
			}
		}

		#endregion //ImageSizeCaption

		#region ImageSizeTab

		/// <summary>
		/// Determines the size of the images that appear in dockable windows' (panes') tab items.
		/// </summary>
		/// <remarks>
		/// <para class="body">Use this property to specify the size of the images that appear in dockable window (pane) tab items. This property affects all panes. The image that is specified using the <see cref="Infragistics.Win.UltraWinDock.DockableWindow.Image"/> or <see cref="Infragistics.Win.UltraWinDock.DockableWindow.ImageIndex"/> property of the pane is the one that appears in the tabs.</para>
		/// <para class="body">If the width or the height of the size is smaller than the minimum image size, an exception is thrown.</para>
		/// </remarks>
		[LocalizedDescription("LD_UltraDockManager_P_ImageSizeTab")]
		[LocalizedCategory("LC_Appearance")]
		public Size ImageSizeTab
		{
			get
			{
				return this.imageSizeTab;
			}
			set
			{
				if ( imageSizeTab == value )
					return;

				// The same minimum-size rule applies as for captions; a rejected value leaves
				// imageSizeTab as it was.
				if ( value.Width < MinimumImageSize.Width || value.Height < MinimumImageSize.Height )
					throw new ArgumentOutOfRangeException( string.Format( SR.GetString( "LE_V2_Exception_43"), MinimumImageSize.ToString() ) );

				this.imageSizeTab = value;

				// Invalidation and tab manager updates are skipped while initializing.
				// DirtyChildElements and the notification still run either way.
				if ( !this.IsInitializing )
				{
					this.InvalidateUnpinnedTabAreas( true, true );
					this.InvalidatePaneControls( true, false, true );           
					this.DirtyTabManagers( Utilities.GetTabChangeType( PropertyIds.ImageSizeTab ) );
				}

				this.DirtyChildElements( );

				this.NotifyPropChange( PropertyIds.ImageSizeTab );
			}
		}

		/// <summary>
		/// Returns true if the ImageSizeTab should be serialized.
		/// </summary>
		/// <returns>True if ImageSizeTab is not the same as default value.</returns>
		protected bool ShouldSerializeImageSizeTab( )
		{
			return this.imageSizeTab != UltraDockManager.DefaultImageSize;
		}

		/// <summary>
		/// Resets ImageSizeTab to the default value.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetImageSizeTab( )
		{
			// Goes through the setter, so the minimum-size check and the repaint both apply.
			this.ImageSizeTab = UltraDockManager.DefaultImageSize;
		}

		/// <summary>
		/// Returns the default Tab image size.
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public Size ImageSizeTabResolved
		{
			get
			{
				// Same "not set" rule as the caption size, but the tab fallback is
				// DefaultResolvedImageSize.
				return this.imageSizeTab != UltraDockManager.DefaultImageSize
					? this.imageSizeTab : this.DefaultResolvedImageSize;
			}
		}

		#endregion //ImageSizeTab

		#region DockAreas

		/// <summary>
		/// Accesses the current collection of docking areas.
		/// </summary>
		/// <remarks>
		/// <para class="body">This collection can be used to add predefined docking areas to UltraDockManager (at design time or at run time). A docking area represents a docking border to which you can add dockable windows (panes). Panes can also be setup to auto-hide a.k.a. unpin  or float.</para>
		/// </remarks>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		[LocalizedDescription("LD_UltraDockManager_P_DockAreas")]
		[LocalizedCategory("LC_Collection")]
		public DockAreasCollection DockAreas
		{
			get
			{
				
				// Created lazily; InitControl runs only after initialization has finished,
				// otherwise the control is wired later during initialization.
				if ( null == this.dockAreas )
				{
					this.dockAreas = new DockAreasCollection( );

					if ( this.IsInitialized )
						this.dockAreas.InitControl( this );

					// attach the property change handler to the new collection
					//
					this.dockAreas.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.dockAreas;
			}
		}

		/// <summary>
		/// Returns true if the DockAreas collection is not null or empty.
		/// </summary>
		/// <returns></returns>
		protected bool ShouldSerializeDockAreas()
		{
			// An empty collection is not serialized.
			return ( null != this.dockAreas && 0 < this.dockAreas.Count );
		}
        
		#endregion //DockAreas

		#region ScaleImages

		/// <summary>
		/// Determines the method used for displaying images in captions and tabs.
		/// </summary>
		/// <remarks>
		/// <para class="body">Use this property to specify how images appear in captions and tabs. The images in all captions and tabs are scaled according to the specified method.</para>
		/// <para class="body">Images can be scaled to the sizes specified by <see cref="ImageSizeTab"/> and <see cref="ImageSizeCaption"/> always, never or only when needed.</para>
		/// </remarks>
		[DefaultValue(ScaleImage.OnlyWhenNeeded)]
		[LocalizedDescription("LD_UltraDockManager_P_ScaleImages")]
		[LocalizedCategory("LC_Appearance")]
		public ScaleImage ScaleImages
		{
			get
			{
				return this.scaleImages;
			}
			set
			{
				if ( this.scaleImages == value )
					return;

				if ( !Enum.IsDefined(typeof(ScaleImage), (ScaleImage)value) )
					throw new InvalidEnumArgumentException("value", (int)value, typeof(ScaleImage));

				this.scaleImages = value;

				// Outside initialization every image surface is refreshed: unpinned tabs, pane
				// controls, the auto-hide control and the tab managers.
				if ( !this.IsInitializing )
				{
					this.InvalidateUnpinnedTabAreas( true, true );
					this.InvalidatePaneControls( true, false, true );
					this.InvalidateAutoHideControl( true, true );
					this.DirtyTabManagers( Utilities.GetTabChangeType( PropertyIds.ScaleImages ) );
				}
				
				this.DirtyChildElements( );

				this.NotifyPropChange( PropertyIds.ScaleImages );
			}
		}

		#endregion //ScaleImages

		#region ShowPinButton

		/// <summary>
		/// Specifies if the pin buttons are visible on non-"unpinned" (docked) dockable windows (panes).
		/// </summary>
		/// <remarks>
		/// <para class="body">For more information on the pin button see <see cref="DockableWindow"/> and <see cref="ControlPane"/> classes.</para>
		/// <para class="body">In addition to <b>UltraDockManager.ShowPinButton</b> property which is a control-wide setting, each pane has a <see cref="DockableWindow.ShowPinButton"/> property which allows you to specify the visibility of pin buttons for individual panes. This setting also works with UltraDockManager.<b>ShowPinButton</b> to determine if the pane is to show it's pin button. For example, if for a pane UltraDockManager.ShowPinButton property is true and individual pane's <see cref="DockableWindow.ShowPinButton"/> property is set to <b>False</b> then that pane's pin button will not be visible whereas other panes' pin buttons are.</para>
		/// </remarks>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraDockManager_P_ShowPinButton")]
		[DefaultValue(true)]
		public bool ShowPinButton
		{
			get
			{
				return this.showPinButton;
			}
			set
			{
				if ( this.showPinButton == value )
					return;

				this.showPinButton = value;
				// The resolved visibility of the unpinned tab areas depends on ShowPinButton when
				// ShowUnpinnedTabAreas is Default, so it has to be recomputed here.
				ResetUnpinnedTabAreaVisibility();
			    this.DirtyChildElements();
				this.NotifyPropChange( PropertyIds.ShowPinButton );
			}
		}

		#endregion //ShowPinButton

		#region ShowCloseButton

		/// <summary>
		/// Specifies if the close buttons are visible on the dockable windows (panes).
		/// </summary>
		/// <remarks>
		/// <para class="body">Set this property to <b>True</b> to show close buttons on dockable windows (panes) or to <b>False</b> to hide them.</para>
		/// <para class="body">In addition to <b>UltraDockManager.ShowCloseButton</b> property which is a control-wide setting, each pane has a <see cref="DockableWindow.ShowCloseButton"/> property which allows you to specify the visibility of close buttons for individual panes. This setting also works with UltraDockManager.<b>ShowCloseButton</b> to determine if the pane is to show it's close button. For example, if for a pane UltraDockManager.ShowCloseButton property is true and individual pane's <see cref="DockableWindow.ShowCloseButton"/> property is set to <b>False</b> then that pane's close button will not be visible whereas other panes' close buttons are.</para>
		/// </remarks>        
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraDockManager_P_ShowCloseButton")]
		[DefaultValue(true)]
		public bool ShowCloseButton
		{
			get
			{
				return this.showCloseButton;
			}
			set
			{
				if ( this.showCloseButton == value )
					return;

				this.showCloseButton = value;
			    this.DirtyChildElements();
				this.NotifyPropChange( PropertyIds.ShowCloseButton );
			}
		}

		#endregion //ShowCloseButton

		#region ShowMaximizeButton

		/// <summary>
		/// Specifies if the maximize buttons are visible on the floating dockable windows (panes).
		/// </summary>
		/// <remarks>
		/// <para class="body">Set this property to <b>True</b> to show maximize buttons on floating dockable windows (panes) or to <b>False</b> to hide them.</para>
		/// <para class="body">In addition to <b>UltraDockManager.ShowMaximizeButton</b> property which is a control-wide setting, each pane has a <see cref="DockableWindow.ShowMaximizeButton"/> property which allows you to specify the visibility of maximize button of individual panes. This setting also works with UltraDockManager.<b>ShowMaximizeButton</b> to determine if the pane is to show it's maximize buttons. For example, if for a floating pane UltraDockManager.ShowMaximizeButton property is true and the pane's <see cref="DockableWindow.ShowMaximizeButton"/> property is set to <b>False</b> then that pane's maximize button will not be visible.</para>
		/// </remarks>
		[DefaultValue(false)]
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraDockManager_P_ShowMaximizeButton")]
		public bool ShowMaximizeButton
		{
			get
			{
				return this.showMaximizeButton;
			}
			set
			{
				if ( this.showMaximizeButton == value )
					return;

				this.showMaximizeButton = value;
			    DirtyChildElements();
				this.NotifyPropChange( PropertyIds.ShowMaximizeButton );
			}
		}

		#endregion //ShowMaximizeButton

		#region ShowMinimizeButton

		/// <summary>
		/// Specifies if the minimize buttons are visible on the floating dockable windows (panes).
		/// </summary>
		/// <remarks>
		/// <para class="body">Set this property to <b>True</b> to show minimize buttons on floating dockable windows (panes) or to <b>False</b> to hide them.</para>
		/// <para class="body">In addition to <b>UltraDockManager.ShowMinimizeButton</b> property which is a control-wide setting, each pane has a <see cref="DockableWindow.ShowMinimizeButton"/> property which allows you to specify the visibility of minimize button of individual panes. This setting also works with UltraDockManager.<b>ShowMinimizeButton</b> to determine if the pane is to show it's minimize button. For example, if for a floating pane UltraDockManager.ShowMinimizeButton property is true and the pane's <see cref="DockableWindow.ShowMinimizeButton"/> property is set to <b>False</b> then that pane's minimize button will not be visible.</para>
		/// </remarks>                
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraDockManager_P_ShowMinimizeButton")]
		[DefaultValue(false)]
		public bool ShowMinimizeButton
		{
			get
			{
				return this.showMinimizeButton;
			}
			set
			{
				if ( this.showMinimizeButton == value )
					return;

				this.showMinimizeButton = value;
			    DirtyChildElements();
				this.NotifyPropChange( PropertyIds.ShowMinimizeButton );
			}
		}

		#endregion //ShowMinimizeButton

		#region ShowFloatingWindows

		/// <summary>
		/// Determines if floating windows are visible.
		/// </summary>
		/// <remarks>
		/// <para class="body">Set this property to <b>True</b> to make the floating windows visible (if they have been hidden) or to <b>False</b> to hide them.</para>
		/// </remarks>
		[ LocalizedCategory("LC_Appearance")]
		[ LocalizedDescription("LD_UltraDockManager_P_ShowFloatingWindows")]
		[ DefaultValue(true)]
		[ Browsable(false)]
		public bool ShowFloatingWindows
		{
			get
			{
				return showFloatingWindows;
			}
			set
			{
				if ( this.showFloatingWindows == value )
					return;

				this.showFloatingWindows = value;

				// Shows or hides the existing floating windows to match the new value.
				ResetFloatingWindowVisibility( value );
				
				this.NotifyPropChange( PropertyIds.ShowFloatingWindows );
			}
		}

		#endregion //ShowFloatingWindows

		#region ShowToolTips

		/// <summary>
		/// Specifies whether to show tool tips on captions and tab items of the panes.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraDockManager_P_ShowToolTips")]
		[DefaultValue(true)]
		public bool ShowToolTips
		{
			get
			{
				return this.showToolTips;
			}
			set
			{
				if ( this.showToolTips == value )
					return;

				this.showToolTips = value;
				// Only the flag and the notification change here; nothing is repainted.
				this.NotifyPropChange(PropertyIds.ShowToolTips);
			}
		}

		#endregion // ShowToolTips

		#region ShowUnpinnedTabAreas

		/// <summary>
		/// Determines if the unpinned tab areas are displayed.
		/// </summary>
		/// <remarks>
		/// <para class="body">Use this property to specify if the unpinned tab areas are to be shown.</para>
		/// </remarks>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraDockManager_P_ShowUnpinnedTabAreas")]
		[DefaultValue(DefaultableBoolean.Default)]
		public DefaultableBoolean ShowUnpinnedTabAreas
		{
			get
			{
				return this.showUnpinnedTabAreas;
			}
			set
			{
				if ( this.showUnpinnedTabAreas == value )
					return;

				if ( !Enum.IsDefined(typeof(DefaultableBoolean), (DefaultableBoolean)value) )
					throw new InvalidEnumArgumentException("value", (int)value, typeof(DefaultableBoolean));

				this.showUnpinnedTabAreas = value;
				// Recomputes the visible state because the resolved value may have changed.
				ResetUnpinnedTabAreaVisibility();
				this.NotifyPropChange( PropertyIds.ShowUnpinnedTabAreas );
			}
		}

		/// <summary>
		/// Whether the unpinned tab areas are visible.
		/// </summary>
		/// <remarks>
		/// <para class="body">Determines whether the unpinned tab areas are visible. This property depends on the ShowUnpinnedTabAreas and ShowPinButton properties.</para>
		/// </remarks>
		[Browsable(false)]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public DefaultableBoolean ShowUnpinnedTabAreasResolved
		{
			get
			{
				// An explicit True or False wins. Default follows ShowPinButton, so hiding pin
				// buttons also hides the tab areas unless this setting overrides it.
				if ( this.ShowUnpinnedTabAreas != DefaultableBoolean.Default )
					return this.ShowUnpinnedTabAreas;
				else return this.ShowPinButton ? DefaultableBoolean.True : DefaultableBoolean.False;
			}
		}

		#endregion // ShowUnpinnedTabAreas

		#region SplitterBarAppearance

		/// <summary>
		/// Provides access to the splitter bar's appearance properties.
		/// </summary>
		[LocalizedDescription("LD_UltraDockManager_P_SplitterBarAppearance")]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
		public AppearanceBase SplitterBarAppearance
		{
			get
			{
				if( null == this.splitterBarAppearanceHolder )
				{
					this.splitterBarAppearanceHolder = new AppearanceHolder( );

					// attach the property change handler to the appearance property
					this.splitterBarAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				// The holder is rebound to the current Appearances collection on every read, so an
				// appearance that refers to that collection resolves against it.
				this.splitterBarAppearanceHolder.Collection = this.Appearances;

				return this.splitterBarAppearanceHolder.Appearance;
			}

			set
			{
				// The value is applied when no holder or appearance exists yet, or when it differs
				// from the current one. Assigning the same appearance again does nothing.
				if ( null == this.splitterBarAppearanceHolder || !this.splitterBarAppearanceHolder.HasAppearance ||
					value != this.splitterBarAppearanceHolder.Appearance )
				{
					if ( null == this.splitterBarAppearanceHolder )
					{
						this.splitterBarAppearanceHolder = new AppearanceHolder( );
						// attach the property change handler to the appearance property
						this.splitterBarAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					// The collection is set before the appearance so the holder can resolve the
					// value against Appearances.
					this.splitterBarAppearanceHolder.Collection = this.Appearances;
					this.splitterBarAppearanceHolder.Appearance = value;
					this.InvalidateControls( );

					this.NotifyPropChange(PropertyIds.SplitterBarAppearance);
				}        
			}
		}

		/// <summary>
		/// Indicates whether the splitter bar appearance has been created.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool HasSplitterBarAppearance
		{
			get
			{
				return ( null != this.splitterBarAppearanceHolder ) && this.splitterBarAppearanceHolder.HasAppearance;
			}
		}

		/// <summary>
		/// Returns true if the splitter bar appearance should be serialized.
		/// </summary>
		/// <returns>True if appearance has been created and should be serialized.</returns>
		protected bool ShouldSerializeSplitterBarAppearance()
		{
			// A holder without an appearance, or with only default values, writes nothing.
			return this.HasSplitterBarAppearance && this.splitterBarAppearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Resets the Splitter bar appearance.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetSplitterBarAppearance()
		{
			// Resetting only repaints and notifies when there is an appearance to clear.
			if ( this.HasSplitterBarAppearance )
			{
				this.splitterBarAppearanceHolder.Reset( );
				this.InvalidateControls( );
				this.NotifyPropChange( PropertyIds.SplitterBarAppearance );
			}
		}

		#endregion // SplitterBarAppearance

		#region UnpinnedTabAreaAppearance

		/// <summary>
		/// Provides access to the unpinned tab areas' appearance properties.
		/// </summary>
		/// <remarks>
		/// <seealso cref="BorderStyleUnpinnedTabArea"/>
		/// </remarks>
		[LocalizedDescription("LD_UltraDockManager_P_UnpinnedTabAreaAppearance")]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
		public AppearanceBase UnpinnedTabAreaAppearance
		{
			get
			{
				if( null == this.unpinnedTabAreaAppearanceHolder )
				{
					this.unpinnedTabAreaAppearanceHolder = new AppearanceHolder( );

					// attach the property change handler to the appearance property
					//
					this.unpinnedTabAreaAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				// Rebinding on each read keeps the holder in step with the current Appearances
				// collection.
				this.unpinnedTabAreaAppearanceHolder.Collection = this.Appearances;

				return this.unpinnedTabAreaAppearanceHolder.Appearance;
			}

			set
			{
				// Same change test as SplitterBarAppearance: a missing holder, a missing
				// appearance, or a different value.
				if ( null == this.unpinnedTabAreaAppearanceHolder || !this.unpinnedTabAreaAppearanceHolder.HasAppearance ||
					value != this.unpinnedTabAreaAppearanceHolder.Appearance )
				{
					if ( null == this.unpinnedTabAreaAppearanceHolder )
					{
						this.unpinnedTabAreaAppearanceHolder = new AppearanceHolder( );

						// attach the property change handler to the appearance property
						this.unpinnedTabAreaAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.unpinnedTabAreaAppearanceHolder.Collection = this.Appearances;
					this.unpinnedTabAreaAppearanceHolder.Appearance = value;
					// Only the unpinned tab areas depend on this appearance, so only they are
					// invalidated.
					this.InvalidateUnpinnedTabAreas( true, false );

					this.NotifyPropChange(PropertyIds.UnpinnedTabAreaAppearance);
				}        
			}
		}

		/// <summary>
		/// Indicates whether the unpinned tab area appearance has been created.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool HasUnpinnedTabAreaAppearance
		{
			get
			{
				return ( null != this.unpinnedTabAreaAppearanceHolder ) && this.unpinnedTabAreaAppearanceHolder.HasAppearance;
			}
		}

		/// <summary>
		/// Returns true if the unpinned tab area appearance should be serialized.
		/// </summary>
		/// <returns>True if appearance has been created and should be serialized.</returns>
		protected bool ShouldSerializeUnpinnedTabAreaAppearance()
		{
			return this.HasUnpinnedTabAreaAppearance && this.unpinnedTabAreaAppearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Resets the Unpinned tab area appearance.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetUnpinnedTabAreaAppearance()
		{
			if ( this.HasUnpinnedTabAreaAppearance )
			{
				this.unpinnedTabAreaAppearanceHolder.Reset( );
				this.InvalidateUnpinnedTabAreas( true, false );
				this.NotifyPropChange( PropertyIds.UnpinnedTabAreaAppearance );
			}
		}

		#endregion // UnpinnedTabAreaAppearance

		#region SplitterBarWidth

		/// <summary>
		/// Width in pixels of UltraDockManager's splitter bars.
		/// </summary>
		[LocalizedDescription("LD_UltraDockManager_P_SplitterBarWidth")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue( 5 )]
		public int SplitterBarWidth
		{
			get
			{
				return this.splitterBarWidth;
			}
			set
			{
				// The comparison uses the raw value while the stored value is clamped. Setting -3
				// stores 0, and setting a negative value again when 0 is stored still notifies.
				if ( this.splitterBarWidth == value )
					return;
				this.splitterBarWidth = Math.Max(0, value);
				this.DirtyChildElements( );
				this.NotifyPropChange( PropertyIds.SplitterBarWidth );
			}
		}

		#endregion SplitterBarWidth

		#region UseDefaultContextMenus

		/// <summary>
		/// Use UltraDockManager's default context menus.
		/// </summary>
		/// <remarks>
		/// <para class="body">When set to <b>true</b> (the default), the UltraDockManager will automatically handle the display of context menus for caption or tab items. Set this property to <b>false</b> if you wish to programmatically control the display of context menus.</para>
		/// </remarks>
		[DefaultValue( true )]
		[LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LD_UltraDockManager_P_UseDefaultContextMenus")]
		public bool UseDefaultContextMenus
		{
			get
			{
				return useDefaultContextMenus;
			}
            
			set
			{
				if ( useDefaultContextMenus == value )
					return;

				useDefaultContextMenus = value;

				// The context menus are rebuilt only after initialization; before that, the new
				// flag is picked up when initialization completes.
				if ( this.IsInitialized )
					InitializeContextMenus();

				this.NotifyPropChange( PropertyIds.UseDefaultContextMenus );
			}
		}
		#endregion //UseDefaultContextMenus
	
		#region EventManager

		/// <summary>
		/// Returns an instance of UltraDockManagerEventManager class.
		/// </summary>
		/// <remarks>
		/// <para class="body">The EventManager allows you to temporarily disable events for a particular group or all events in the UltraDockManager control. This is useful when you are batch initializing a control. An example is shown below.</para>
		/// <para>ultraDockManager.<b>EventManager</b>.SetEnabled(  <see cref="Infragistics.Win.UltraWinDock.DockEventGroup">DockEventGroup</see>.All, false);</para>
		/// <para>// batch initialize it</para>
		/// <para>ultraDockManager.<b>EventManager</b>.SetEnabled(  <see cref="Infragistics.Win.UltraWinDock.DockEventGroup">DockEventGroup</see>.All, true);</para>
		/// <para class="body">See <see cref="Infragistics.Win.UltraWinDock.DockEventGroup">DockEventGroup Enum</see> for a list of all available events.</para>
		/// </remarks>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Browsable(false)]
        public DockEventManager EventManager
		{
			get
			{
				// Created on first use; the event manager keeps a reference back to this dock
				// manager.
				if ( null == this.eventManager )
					this.eventManager = new DockEventManager( this );
				
				return this.eventManager;
			}
		}

		#endregion //EventManager
		
		#region HostControl

		/// <summary>
		/// Specifies the container in which the contents of UltraDockManager control are contained.
		/// </summary>
		/// <remarks>
		/// <para class="body">You can use an instance of UltraDockManager to embed forms hosted in non Forms based applications.</para>
		/// <para>With this property you can specify a container control (such as a Panel control) in which the contents of the Control (Client Area as well as the docked and floating control panes) will be contained. Obviously in main forms on Forms based application, HostControl is not necessary because Form instances host the controls.</para>
		/// <para>In this case, HostControl must be non null. That is, you must specify a UserControl, Panel or some other type of container in which UltraDockManager should host it's contents. Note, it is necessary that <b>HostControl</b> is set before the <see cref="Control.FindForm">UltraDockManager.FindForm()</see> and <see cref="UltraDockManager.HostControl"/> property are called, because those two property and method require HostControl to be set.</para>
		/// <seealso cref="Control.FindForm"/>
		/// </remarks>
		[ DefaultValue(null)]
		[ Browsable(false)]		
		public System.Windows.Forms.ContainerControl HostControl
		{
			get  
			{
				return this.hostControl;
			}
			set 
			{ 
				if (hostControl == value)
					return;                    

				// The component is torn down before the host changes so that nothing stays
				// attached to the old container.
				this.UninitializeComponent( );
            
				// The old host is unregistered as a docking area parent before the field is
				// replaced; afterwards the reference would be lost.
				if ( hostControl != null )
					DockingAreaManager.UnregisterDockingAreaParent( hostControl );

				this.hostControl = value;

				// Setting null leaves the component uninitialized with no parent registered. A
				// non-null host is registered and, if initialization is already done, built again
				// inside it.
				if ( this.hostControl != null )
				{
					DockingAreaManager.RegisterDockingAreaParent( hostControl );

					if ( this.IsInitialized )
						this.InitializeComponent( );
				}
			}
		}

		#endregion HostControl

		#region CaptionButtonStyle

		/// <summary>
		/// Determines the style of caption buttons
		/// </summary>
		[LocalizedDescription("LD_UltraDockManager_P_CaptionButtonStyle")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue(UIElementButtonStyle.Default)]
		public UIElementButtonStyle CaptionButtonStyle
		{
			get
			{
				return this.captionButtonStyle;
			}
			set
			{
				if ( value == this.captionButtonStyle )
					return;

				if ( !Enum.IsDefined(typeof(UIElementButtonStyle), (UIElementButtonStyle)value) )
					throw new InvalidEnumArgumentException("value", (int)value, typeof(UIElementButtonStyle));

				this.captionButtonStyle = value;
				this.DirtyChildElements( );
				this.NotifyPropChange( PropertyIds.CaptionButtonStyle );
			}
		}

		#endregion // CaptionButtonStyle

		#region CaptionButtonStyleResolved

		/// <summary>
		/// Resolved CaptionButtonStyle based on DefaultValue, WindowStyle, etc...
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public UIElementButtonStyle CaptionButtonStyleResolved
		{
			get
			{
				UIElementButtonStyle style = this.captionButtonStyle;

				// Default follows the resolved caption style: Windows and VC6 captions get XP
				// command buttons, and every other style gets plain buttons.
				if ( UIElementButtonStyle.Default == style )
				{
					switch (this.CaptionStyleResolved)
					{
					case CaptionStyle.Windows:
					case CaptionStyle.VC6:

						style = UIElementButtonStyle.WindowsXPCommandButton;
						break;

					default:

						style = UIElementButtonStyle.Button;
						break;
					}
				}

				// FlatMode adjusts the style last, including a style that was set explicitly.
				return DrawUtility.AdjustedButtonStyle( style, FlatMode );
			}
		}

		#endregion // CaptionButtonStyleResolved
	}
}
