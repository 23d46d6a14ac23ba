using System;
using System.Drawing;
using System.ComponentModel;
using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.UltraWinTabs;

namespace Infragistics.Win.UltraWinDock
{
	/// <summary>
	/// This class resolves settings from the <see cref="GroupSettings"/> instance of the associated 
	/// <see cref="DockableGroupPane"/> and the <see cref="UltraDockManager.DefaultGroupSettings"/> 
	/// property.
	/// </summary>
	public class GroupSettingsResolved
	{
		#region Private Variables

		/// <summary>
		/// Built-in fallback used when neither the group nor the manager sets a sliding group
		/// button style.
		/// </summary>
		internal const Infragistics.Win.UIElementButtonStyle	SlidingGroupButtonStyleDefault	= (Infragistics.Win.UIElementButtonStyle)10;
		
		internal const Location									CaptionLocationDefault		= Location.Top;
		internal const DefaultableOrientation					SlidingGroupOrientationDefault	= DefaultableOrientation.Horizontal;
		internal const Location									TabLocationDefault			= Location.Bottom;

		private UltraDockManager								manager				= null;
		private DockableGroupPane								group				= null;

		#endregion // Private Variables

		#region Constructor

		/// <summary>
		/// Initializes a new 'GroupSettingsResolved'.
		/// </summary>
		/// <param name="pane">The <see cref="DockableGroupPane"/> to resolve property settings for.</param>
		public GroupSettingsResolved( DockableGroupPane pane )
		{
			this.group = pane;
		}
		#endregion Constructor
		
		#region Implementation

		#region Private Methods

		#region Manager

		internal UltraDockManager Manager
		{
			get
			{
				// An explicitly assigned manager takes precedence over the group's own manager.
				if ( null != this.manager )
					return this.manager;

				if ( null != this.group )
					return this.Group.Manager;

				return null;
			}
			set
			{
				this.manager = value;
			}
		}

		#endregion // Manager

		#region HasGroup

		private bool HasGroup
		{
			get
			{
				// A disposed group counts as absent, so resolution falls back to manager values
				// and built-in defaults.
				return (null != this.group && !this.group.Disposed);
			}
		}

		#endregion HasGroup

		#region HasManager

		private bool HasManager
		{
			get
			{
				return null != this.Manager;
			}
		}

		#endregion HasManager

		#region Group

		private DockableGroupPane Group
		{
			get
			{
				return this.group;
			}
		}

		#endregion Group

		#endregion Private Methods

		#region Public Methods

		#region ResolveTabAreaAppearance
		
		/// <summary>
		/// Resolves settings from the group's TabAreaAppearance property and the
		/// DefaultGroupSettings.TabAreaAppearance property.
		/// </summary>
		/// <param name="appearance">AppearanceData structure.</param>
		/// <param name="requestedProps">Appearance properties.</param>
		internal void ResolveTabAreaAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			// The group is merged first; MergeData fills only the properties still requested, so
			// group values win over the manager defaults merged next.
			if ( this.HasGroup )
			{
				// get the settings in the GroupSettings instance
				if ( this.Group.GroupSettings.HasTabAreaAppearance )
					this.Group.GroupSettings.TabAreaAppearance.MergeData( ref appearance, ref requestedProps );
			}

			// get the settings in the DefaultGroupSettings instance
			if ( this.HasManager )
			{
				if ( this.Manager.DefaultGroupSettings.HasTabAreaAppearance )
					this.Manager.DefaultGroupSettings.TabAreaAppearance.MergeData( ref appearance, ref requestedProps );
			}


			// The 3D border base defaults to Control only when BackColor is also unset, so a
			// custom back color is not paired with a border base colour it does not match.
			if ( false == appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) &&
				false == appearance.HasPropertyBeenSet( AppearancePropFlags.BorderColor3DBase ) &&
				AppearancePropFlags.BorderColor3DBase == ( requestedProps & AppearancePropFlags.BorderColor3DBase ) )
			{
				// default color to a light gray
				appearance.BorderColor3DBase = SystemColors.Control;
				// The flag is cleared so callers know this property has now been supplied.
				requestedProps &= ~AppearancePropFlags.BorderColor3DBase;
			}

			if ( false == appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) &&
				AppearancePropFlags.BackColor == ( requestedProps & AppearancePropFlags.BackColor ) )
			{
				// For some tab styles use a slightly lighter color
				Color backColor = SystemColors.Control;

				if ( this.HasGroup )
				{	// no tab color stuff if there's no group
					switch ( this.Group.GroupSettingsResolved.TabStyle )
					{
						case TabStyle.WindowsXPCommand:
						case (TabStyle)5:
							// Lightens the Control colour by about 6%, capped at full brightness;
							// a brightness of 0.8 becomes about 0.85.
							float brightness = (float)Math.Min( backColor.GetBrightness() * 1.0627451f, 1f );
							backColor = XPItemColor.ColorFromHLS( backColor.GetHue(), brightness, backColor.GetSaturation() );
							break;
						default:
							break;
					} // switch
				}

				appearance.BackColor = backColor;
				requestedProps &= ~AppearancePropFlags.BackColor;
			}
		}

		#endregion ResolveTabAreaAppearance

		#endregion Public Methods

		#endregion Implementation

		#region Properties

		#region CaptionLocation

		/// <summary>
		/// Returns the resolved <b>CaptionLocation</b> setting for the <see cref="DockableGroupPane"/>.
		/// </summary>
		[Browsable(false)]
		public Location CaptionLocation
		{
			get
			{
				// use the group setting
				if ( this.HasGroup && this.Group.GroupSettings.CaptionLocation != Location.Default )
					return this.Group.GroupSettings.CaptionLocation;

				// use the manager setting
				if ( this.HasManager && this.Manager.DefaultGroupSettings.CaptionLocation != Location.Default )
					return this.Manager.DefaultGroupSettings.CaptionLocation;

				// Default the CaptionLocation to Left if VC style caption is enabled.
				// 
				if ( this.HasManager && this.Manager.IsVCStyleCaption && this.HasGroup )
				{
					// Under VC-style captions, top or bottom docking puts the caption on the left;
					// any other docked location keeps it on top.
					if ( null != this.Group.DockAreaPane )
					{
						switch ( this.Group.DockAreaPane.DockedLocation )
						{
							case DockedLocation.DockedBottom:
							case DockedLocation.DockedTop:
								return Location.Left;
							default:
								return Location.Top;
						}
					}
				}

				// use the base setting
				return GroupSettingsResolved.CaptionLocationDefault;
			}
		}

		#endregion CaptionLocation

		#region CloseButtonBehavior

		/// <summary>
		/// Gets the resolved value for the group's close button behavior.
		/// </summary>
		[Browsable(false)]
		public CloseButtonBehavior CloseButtonBehavior
		{
			get
			{
				// use the group setting
				if ( this.HasGroup && this.Group.GroupSettings.CloseButtonBehavior != CloseButtonBehavior.Default )
					return this.Group.GroupSettings.CloseButtonBehavior;

				// use the manager setting
				if ( this.HasManager && this.Manager.DefaultGroupSettings.CloseButtonBehavior != CloseButtonBehavior.Default )
					return this.Manager.DefaultGroupSettings.CloseButtonBehavior;

				// use the base setting
				return CloseButtonBehavior.CloseActiveTab;
			}
		}
		#endregion CloseButtonBehavior

		#region PinButtonBehavior

		/// <summary>
		/// Gets the resolved value for the group's pin button behavior.
		/// </summary>
		[Browsable(false)]
		public PinButtonBehavior PinButtonBehavior
		{
			get
			{
				// use the group setting
				if ( this.HasGroup && this.Group.GroupSettings.PinButtonBehavior != PinButtonBehavior.Default )
					return this.Group.GroupSettings.PinButtonBehavior;

				// use the manager setting
				if ( this.HasManager && this.Manager.DefaultGroupSettings.PinButtonBehavior != PinButtonBehavior.Default )
					return this.Manager.DefaultGroupSettings.PinButtonBehavior;

				// use the base setting
				return PinButtonBehavior.PinTabGroup;
			}
		}

		#endregion PinButtonBehavior

		#region SlidingGroupButtonStyle

		/// <summary>
		/// Gets the resolved value for the ButtonStyle used to draw the SlidingGroup buttons.
		/// </summary>
		[Browsable(false)]
		public Infragistics.Win.UIElementButtonStyle SlidingGroupButtonStyle
		{
			get
			{
				// use the group setting
				if ( this.HasGroup && this.Group.GroupSettings.SlidingGroupButtonStyle != Infragistics.Win.UIElementButtonStyle.Default )
					return this.Group.GroupSettings.SlidingGroupButtonStyle;

				// use the manager setting
				if ( this.HasManager && this.Manager.DefaultGroupSettings.SlidingGroupButtonStyle != Infragistics.Win.UIElementButtonStyle.Default )
					return this.Manager.DefaultGroupSettings.SlidingGroupButtonStyle;

				// use the base setting
				return SlidingGroupButtonStyleDefault;
			}
		}

		#endregion SlidingGroupButtonStyle

		#region SlidingGroupOrientation

		/// <summary>
		/// Gets the resolved value for the orientation of the SlidingGroup that is displayed when the user tries to
		/// redock a floating group.
		/// </summary>
		[Browsable(false)]
		public DefaultableOrientation SlidingGroupOrientation
		{
			get
			{
				// use the group setting
				if ( this.HasGroup && this.Group.GroupSettings.SlidingGroupOrientation != DefaultableOrientation.Default )
					return this.Group.GroupSettings.SlidingGroupOrientation;

				// use the manager setting
				if ( this.HasManager && this.Manager.DefaultGroupSettings.SlidingGroupOrientation != DefaultableOrientation.Default )
					return this.Manager.DefaultGroupSettings.SlidingGroupOrientation;

				// Group orientation is the opposite of the dock edge, so a top or bottom dock area
				// slides vertically and a left or right one horizontally.
				if ( this.HasGroup && null != this.Group.DockAreaPane )
				{
					// base the orientation on the docked location
					switch ( this.Group.DockAreaPane.DockedLocation )
					{
						case DockedLocation.DockedBottom:
						case DockedLocation.DockedTop:
							return DefaultableOrientation.Vertical;
						case DockedLocation.DockedLeft:
						case DockedLocation.DockedRight:
							return DefaultableOrientation.Horizontal;
					}
				}

				// use the base setting
				return GroupSettingsResolved.SlidingGroupOrientationDefault;
			}
		}

		#endregion SlidingGroupOrientation

		#region TabLocation

		/// <summary>
		/// Gets the resolved value for the location of the tabs of a 
		/// <see cref="DockableGroupPane"/>.
		/// </summary>
		[Browsable(false)]
		public Location TabLocation
		{
			get
			{
				// use the group setting
				if ( this.HasGroup && this.Group.GroupSettings.TabLocation != Location.Default )
					return this.Group.GroupSettings.TabLocation;

				// use the manager setting
				if( this.HasManager && this.Manager.DefaultGroupSettings.TabLocation != Location.Default )
					return this.Manager.DefaultGroupSettings.TabLocation;

				// base the tab location from the caption location
				switch ( this.CaptionLocation )
				{				
					case Location.Top:
						return Location.Bottom;
					case Location.Bottom:
						return Location.Top;
					case Location.Right:
						return Location.Left;
					case Location.Left:
						return Location.Right;
				}

				// use the base setting
				return GroupSettingsResolved.TabLocationDefault;
			}
		}

		#endregion TabLocation

		#region TabSizing

		/// <summary>
		/// Gets the resolved value for how the size of the tab is being calculated.
		/// </summary>
		[Browsable(false)]
		public Infragistics.Win.UltraWinTabs.TabSizing TabSizing
		{
			get
			{
				// use the group setting
				if ( this.HasGroup && this.Group.GroupSettings.TabSizing != Infragistics.Win.UltraWinTabs.TabSizing.Default )
					return this.Group.GroupSettings.TabSizing;

				// use the manager setting
				if ( this.HasManager && this.Manager.DefaultGroupSettings.TabSizing != Infragistics.Win.UltraWinTabs.TabSizing.Default )
					return this.Manager.DefaultGroupSettings.TabSizing;

				// use the base setting
				return (Infragistics.Win.UltraWinTabs.TabSizing)2;
			}
		}

		#endregion TabSizing
		#region IsVerticalTab
		/// <summary>
		/// Returns true when tabs are displayed along the left or right side of a group's caption area.
		/// </summary>
		internal bool IsVerticalTab
		{
			get
			{
				// Reads the resolved location, so a Default setting is mapped through the caption
				// rule before the vertical test.
				Location tabLoc = this.TabLocation;
				return ( tabLoc == Location.Left || tabLoc == Location.Right );
			}
		}
		#endregion IsVerticalTab

		#region TabStyle

		/// <summary>
		/// Gets the resolved value for the style used used to draw the tabs in a 
		/// <see cref="DockableGroupPane"/>.
		/// </summary>
		/// <seealso cref="UltraDockManager.WindowStyle"/>
		[Browsable(false)]
		public Infragistics.Win.UltraWinTabs.TabStyle TabStyle
		{
			get
			{
				// use the group setting
				if ( this.HasGroup && this.Group.GroupSettings.TabStyle != Infragistics.Win.UltraWinTabs.TabStyle.Default )
					return this.Group.GroupSettings.TabStyle;

				// use the manager setting settings
				if ( this.HasManager && this.Manager.DefaultGroupSettings.TabStyle != Infragistics.Win.UltraWinTabs.TabStyle.Default )
					return this.Manager.DefaultGroupSettings.TabStyle;

				// Base the tab style on the dock manager's window style.
				//
				if ( this.HasManager && this.Manager.WindowStyle == Infragistics.Win.UltraWinDock.WindowStyle.VC6 )
					return Infragistics.Win.UltraWinTabs.TabStyle.VC6;

				// use the base setting(s)
				return Infragistics.Win.UltraWinTabs.TabStyle.WindowsXPCommand;
			}
		}

		#endregion // TabStyle
		#endregion Properties
	}
}
