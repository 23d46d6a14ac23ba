using System;
using System.Diagnostics;
using System.Drawing;

using Infragistics.Win;
using Infragistics.Win.UltraWinTabs;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinDock
{
	/// <summary>
	/// This is an object for accessing the TAB settings from a DockablePaneBase-derived pane,
	/// including realized values (i.e. resolved). We do this instead of putting a ResolveXXX
	/// method on each DockablePaneBase class to avoid bloating the class's public object model.
	/// </summary>
	public class PaneSettingsResolved
	{
		/// <summary>
		/// This is the last fallback for caption borders when no level sets one. Windows and VC6
		/// caption styles override it with None.
		/// </summary>
		internal const UIElementBorderStyle BorderStyleCaptionDefault = UIElementBorderStyle.Solid;
		/// <summary>
		/// This is the last fallback for pane borders when no level sets one.
		/// </summary>
		internal const UIElementBorderStyle BorderStylePaneDefault = UIElementBorderStyle.None;

		/// <summary>
		/// This is set once by the constructor and never null afterwards. All resolution reads
		/// through it at call time, so results track the pane's current parent and manager.
		/// </summary>
		private DockablePaneBase pane = null;
		
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="pane">Underlying pane this object takes its settings from.</param>
		public PaneSettingsResolved( DockablePaneBase pane )
		{
			// Error if null
			if ( pane == null )
			{
				// Every property dereferences the pane without a null check, so a null pane is
				// rejected here.
				throw new ArgumentNullException(SR.GetString("LE_V2_Exception_31"));
			}

			this.pane = pane;
		}

		
		#region Realized (resolved) properties

		/// <summary>
		/// Returns the realized AllowPin value used for this DockablePaneBase. If you want to
		/// check whether this pane has a value set, check pane.Settings.AllowPin instead.
		/// </summary>
		[ System.ComponentModel.Browsable( false ) ]
		public DefaultableBoolean AllowPin
		{
			get 
			{
				// An MDI child control pane can never be pinned. This check runs first, so it
				// overrides even an explicit True on the pane.
				if ( this.pane is DockableControlPane && ((DockableControlPane)this.pane).IsMdiChild )
					return DefaultableBoolean.False;

				// The value is taken from the nearest level that is not Default: the pane, then
				// the parent's DefaultPaneSettings, then the manager's DefaultPaneSettings.
				if ( this.pane.Settings.AllowPin != DefaultableBoolean.Default )
					return this.pane.Settings.AllowPin;

				if ( this.pane.Parent != null && this.pane.Parent.DefaultPaneSettings.AllowPin != DefaultableBoolean.Default )
					return this.pane.Parent.DefaultPaneSettings.AllowPin;

				if ( this.pane.Manager != null && this.pane.Manager.DefaultPaneSettings.AllowPin != DefaultableBoolean.Default )
					return this.pane.Manager.DefaultPaneSettings.AllowPin;

				// The above code hierarchy doesn't apply to group panes.
				if ( this.pane is DockableGroupPane )
				{
					DockableGroupPane groupPane = this.pane as DockableGroupPane;
					DockablePaneBaseEnumerator enumerator = groupPane.Panes.GetEnumerator();

					while ( enumerator.MoveNext() )
					{
						DockablePaneBase childPane = enumerator.Current;

						// A group pane's pinned state can only be set if one of the children
						// is NOT pinned, i.e. floating or docked.
						if ( childPane.IsUnpinned == false &&
							 childPane.Closed == false &&
							 DefaultableBoolean.True == childPane.SettingsResolved.AllowPin )
							 return DefaultableBoolean.True;
					}

					return DefaultableBoolean.False;
				}

				return DefaultableBoolean.True;
			}
		}

		/// <summary>
		/// Returns the realized AllowDragging value used for this DockablePaneBase. If you want to
		/// check whether this pane has a value set, check pane.Settings.AllowDragging instead.
		/// </summary>
		[ System.ComponentModel.Browsable( false ) ]
		public DefaultableBoolean AllowDragging
		{
			get 
			{
				if ( this.pane is DockableControlPane && ((DockableControlPane)this.pane).IsMdiChild )
					return DefaultableBoolean.False;

				// At design time dragging is always allowed, even against an explicit False. MDI
				// child panes are tested first, so they still cannot be dragged.
				if ( this.pane.Manager != null && this.pane.Manager.IsDesignMode )
					return DefaultableBoolean.True;

				if ( this.pane.Settings.AllowDragging != DefaultableBoolean.Default )
					return this.pane.Settings.AllowDragging;

				if ( this.pane.Parent != null && this.pane.Parent.DefaultPaneSettings.AllowDragging != DefaultableBoolean.Default )
					return this.pane.Parent.DefaultPaneSettings.AllowDragging;

				if ( this.pane.Manager != null && this.pane.Manager.DefaultPaneSettings.AllowDragging != DefaultableBoolean.Default )
					return this.pane.Manager.DefaultPaneSettings.AllowDragging;

				// The above code hierarchy doesn't apply to group panes.
				if ( this.pane is DockableGroupPane )
				{
					DockableGroupPane groupPane = this.pane as DockableGroupPane;
					DockablePaneBaseEnumerator enumerator = groupPane.Panes.GetEnumerator();

					while ( enumerator.MoveNext() )
					{
						DockablePaneBase childPane = enumerator.Current;

						// A group pane's allow dragging state can only be set if one of the children
						// is NOT unpinned, i.e. floating or docked.
						if ( childPane.IsUnpinned == false &&
							 childPane.Closed == false &&
							 DefaultableBoolean.True == childPane.SettingsResolved.AllowDragging )
							 return DefaultableBoolean.True;
					}

					return DefaultableBoolean.False;
				}

				return DefaultableBoolean.True;
			}
		}

		/// <summary>
		/// Returns the realized AllowDockLeft value used for this DockablePaneBase. If you want to
		/// check whether this pane has a value set, check pane.Settings.AllowDockLeft instead.
		/// </summary>
		[ System.ComponentModel.Browsable( false ) ]
		public DefaultableBoolean AllowDockLeft
		{
			get 
			{
				if ( this.pane.Settings.AllowDockLeft != DefaultableBoolean.Default )
					return this.pane.Settings.AllowDockLeft;

				if ( this.pane.Parent != null && this.pane.Parent.DefaultPaneSettings.AllowDockLeft != DefaultableBoolean.Default )
					return this.pane.Parent.DefaultPaneSettings.AllowDockLeft;

				if ( this.pane.Manager != null && this.pane.Manager.DefaultPaneSettings.AllowDockLeft != DefaultableBoolean.Default )
					return this.pane.Manager.DefaultPaneSettings.AllowDockLeft;

				// The above code hierarchy doesn't apply to group panes.
				if ( this.pane is DockableGroupPane )
				{
					DockableGroupPane groupPane = this.pane as DockableGroupPane;
					DockablePaneBaseEnumerator enumerator = groupPane.Panes.GetEnumerator();

					while ( enumerator.MoveNext() )
					{
						DockablePaneBase childPane = enumerator.Current;

						// A group pane's allow docking left state can only be set if one of the children
						// is NOT unpinned, i.e. floating or docked.
						if ( childPane.IsUnpinned == false &&
							 childPane.Closed == false &&
							 DefaultableBoolean.True == childPane.SettingsResolved.AllowDockLeft )
							 return DefaultableBoolean.True;
					}

					return DefaultableBoolean.False;
				}

				return DefaultableBoolean.True;
			}
		}

		/// <summary>
		/// Returns the realized AllowDockTop value used for this DockablePaneBase. If you want to
		/// check whether this pane has a value set, check pane.Settings.AllowDockTop instead.
		/// </summary>
		[ System.ComponentModel.Browsable( false ) ]
		public DefaultableBoolean AllowDockTop
		{
			get 
			{
				if ( this.pane.Settings.AllowDockTop != DefaultableBoolean.Default )
					return this.pane.Settings.AllowDockTop;

				if ( this.pane.Parent != null && this.pane.Parent.DefaultPaneSettings.AllowDockTop != DefaultableBoolean.Default )
					return this.pane.Parent.DefaultPaneSettings.AllowDockTop;

				if ( this.pane.Manager != null && this.pane.Manager.DefaultPaneSettings.AllowDockTop != DefaultableBoolean.Default )
					return this.pane.Manager.DefaultPaneSettings.AllowDockTop;

				// The above code hierarchy doesn't apply to group panes.
				if ( this.pane is DockableGroupPane )
				{
					DockableGroupPane groupPane = this.pane as DockableGroupPane;
					DockablePaneBaseEnumerator enumerator = groupPane.Panes.GetEnumerator();

					while ( enumerator.MoveNext() )
					{
						DockablePaneBase childPane = enumerator.Current;

						// A group pane's allow docking top state can only be set if one of the children
						// is NOT unpinned, i.e. floating or docked.
						if ( childPane.IsUnpinned == false &&
							 childPane.Closed == false &&
							 DefaultableBoolean.True == childPane.SettingsResolved.AllowDockTop )
							 return DefaultableBoolean.True;
					}

					return DefaultableBoolean.False;
				}

				return DefaultableBoolean.True;
			}
		}

		/// <summary>
		/// Returns the realized AllowDockRight value used for this DockablePaneBase. If you want to
		/// check whether this pane has a value set, check pane.Settings.AllowDockRight instead.
		/// </summary>
		[ System.ComponentModel.Browsable( false ) ]
		public DefaultableBoolean AllowDockRight
		{
			get 
			{
				if ( this.pane.Settings.AllowDockRight != DefaultableBoolean.Default )
					return this.pane.Settings.AllowDockRight;

				if ( this.pane.Parent != null && this.pane.Parent.DefaultPaneSettings.AllowDockRight != DefaultableBoolean.Default )
					return this.pane.Parent.DefaultPaneSettings.AllowDockRight;

				if ( this.pane.Manager != null && this.pane.Manager.DefaultPaneSettings.AllowDockRight != DefaultableBoolean.Default )
					return this.pane.Manager.DefaultPaneSettings.AllowDockRight;

				// The above code hierarchy doesn't apply to group panes.
				if ( this.pane is DockableGroupPane )
				{
					DockableGroupPane groupPane = this.pane as DockableGroupPane;
					DockablePaneBaseEnumerator enumerator = groupPane.Panes.GetEnumerator();

					while ( enumerator.MoveNext() )
					{
						DockablePaneBase childPane = enumerator.Current;

						// A group pane's allow docking right state can only be set if one of the children
						// is NOT unpinned, i.e. floating or docked.
						if ( childPane.IsUnpinned == false &&
							childPane.Closed == false     &&
							DefaultableBoolean.True == childPane.SettingsResolved.AllowDockRight )
							 return DefaultableBoolean.True;
					}

					return DefaultableBoolean.False;
				}

				return DefaultableBoolean.True;
			}
		}

		/// <summary>
		/// Returns the realized AllowDockBottom value used for this DockablePaneBase. If you want to
		/// check whether this pane has a value set, check pane.Settings.AllowDockBottom instead.
		/// </summary>
		[ System.ComponentModel.Browsable( false ) ]
		public DefaultableBoolean AllowDockBottom
		{
			get 
			{
				if ( this.pane.Settings.AllowDockBottom != DefaultableBoolean.Default )
					return this.pane.Settings.AllowDockBottom;

				if ( this.pane.Parent != null && this.pane.Parent.DefaultPaneSettings.AllowDockBottom != DefaultableBoolean.Default )
					return this.pane.Parent.DefaultPaneSettings.AllowDockBottom;

				if ( this.pane.Manager != null && this.pane.Manager.DefaultPaneSettings.AllowDockBottom != DefaultableBoolean.Default )
					return this.pane.Manager.DefaultPaneSettings.AllowDockBottom;

				// The above code hierarchy doesn't apply to group panes.
				if ( this.pane is DockableGroupPane )
				{
					DockableGroupPane groupPane = this.pane as DockableGroupPane;
					DockablePaneBaseEnumerator enumerator = groupPane.Panes.GetEnumerator();

					while ( enumerator.MoveNext() )
					{
						DockablePaneBase childPane = enumerator.Current;

						// A group pane's allow bottom state can only be set if one of the children
						// is NOT unpinned, i.e. floating or docked.
						if ( childPane.IsUnpinned == false &&
							 childPane.Closed == false &&
							 DefaultableBoolean.True == childPane.SettingsResolved.AllowDockBottom )
							 return DefaultableBoolean.True;
					}

					return DefaultableBoolean.False;
				}

				return DefaultableBoolean.True;
			}
		}

		/// <summary>
		/// Returns the realized AllowClose value used for this DockablePaneBase. If you want to
		/// check whether this pane has a value set, check pane.Settings.AllowClose instead.
		/// </summary>
		[ System.ComponentModel.Browsable( false ) ]
		public DefaultableBoolean AllowClose
		{
			get 
			{
				if ( this.pane.Settings.AllowClose != DefaultableBoolean.Default )
					return this.pane.Settings.AllowClose;

				if ( this.pane.Parent != null && this.pane.Parent.DefaultPaneSettings.AllowClose != DefaultableBoolean.Default )
					return this.pane.Parent.DefaultPaneSettings.AllowClose;

				if ( this.pane.Manager != null && this.pane.Manager.DefaultPaneSettings.AllowClose != DefaultableBoolean.Default )
					return this.pane.Manager.DefaultPaneSettings.AllowClose;

				// The above code hierarchy doesn't apply to group panes.
				if ( this.pane is DockableGroupPane )
				{
					DockableGroupPane groupPane = this.pane as DockableGroupPane;
					DockablePaneBaseEnumerator enumerator = groupPane.Panes.GetEnumerator();

					while ( enumerator.MoveNext() )
					{
						DockablePaneBase childPane = enumerator.Current;

						// A group pane's allow closed state can only be set if one of the children
						// is NOT unpinned, i.e. floating or docked.
						if ( childPane.IsUnpinned == false &&
							 childPane.Closed == false && 
							 DefaultableBoolean.True == childPane.SettingsResolved.AllowClose )
							return DefaultableBoolean.True;
					}

					return DefaultableBoolean.False;
				}

				return DefaultableBoolean.True;
			}
		}

		/// <summary>
		/// Returns the realized AllowFloating value used for this DockablePaneBase. If you want to
		/// check whether this pane has a value set, check pane.Settings.AllowFloating instead.
		/// </summary>
		[ System.ComponentModel.Browsable( false ) ]
		public DefaultableBoolean AllowFloating
		{
			get 
			{
				if ( this.pane.Settings.AllowFloating != DefaultableBoolean.Default )
					return this.pane.Settings.AllowFloating;

				if ( this.pane.Parent != null && this.pane.Parent.DefaultPaneSettings.AllowFloating != DefaultableBoolean.Default )
					return this.pane.Parent.DefaultPaneSettings.AllowFloating;

				if ( this.pane.Manager != null && this.pane.Manager.DefaultPaneSettings.AllowFloating != DefaultableBoolean.Default )
					return this.pane.Manager.DefaultPaneSettings.AllowFloating;

				// The above code hierarchy doesn't apply to group panes.
				if ( this.pane is DockableGroupPane )
				{
					DockableGroupPane groupPane = this.pane as DockableGroupPane;
					DockablePaneBaseEnumerator enumerator = groupPane.Panes.GetEnumerator();

					while ( enumerator.MoveNext() )
					{
						DockablePaneBase childPane = enumerator.Current;

						// A group pane's allow floating state can only be set if one of the children
						// is NOT unpinned, i.e. floating or docked.
						if ( childPane.IsUnpinned == false &&
							 childPane.Closed == false && 
							 DefaultableBoolean.True == childPane.SettingsResolved.AllowFloating )
							 return DefaultableBoolean.True;
					}

					return DefaultableBoolean.False;
				}

				return DefaultableBoolean.True;
			}
		}

		/// <summary>
		/// Returns the realized AllowMaximize value used for this DockablePaneBase. If you want to
		/// check whether this pane has a value set, check pane.Settings.AllowMaximize instead.
		/// </summary>
		[ System.ComponentModel.Browsable( false ) ]
		public DefaultableBoolean AllowMaximize
		{
			get 
			{
				if ( this.pane.Settings.AllowMaximize != DefaultableBoolean.Default )
					return this.pane.Settings.AllowMaximize;

				if ( this.pane.Parent != null && this.pane.Parent.DefaultPaneSettings.AllowMaximize != DefaultableBoolean.Default )
					return this.pane.Parent.DefaultPaneSettings.AllowMaximize;

				if ( this.pane.Manager != null && this.pane.Manager.DefaultPaneSettings.AllowMaximize != DefaultableBoolean.Default )
					return this.pane.Manager.DefaultPaneSettings.AllowMaximize;

				// Unlike the docking and closing settings, maximize has no group-pane aggregation.
				// With nothing set at any level the result is True.
				return DefaultableBoolean.True;
			}
		}

		/// <summary>
		/// Returns the realized AllowMinimize value used for this DockablePaneBase. If you want to
		/// check whether this pane has a value set, check pane.Settings.AllowMinimize instead.
		/// </summary>
		[ System.ComponentModel.Browsable( false ) ]
		public DefaultableBoolean AllowMinimize
		{
			get 
			{
				if ( this.pane.Settings.AllowMinimize != DefaultableBoolean.Default )
					return this.pane.Settings.AllowMinimize;

				if ( this.pane.Parent != null && this.pane.Parent.DefaultPaneSettings.AllowMinimize != DefaultableBoolean.Default )
					return this.pane.Parent.DefaultPaneSettings.AllowMinimize;

				if ( this.pane.Manager != null && this.pane.Manager.DefaultPaneSettings.AllowMinimize != DefaultableBoolean.Default )
					return this.pane.Manager.DefaultPaneSettings.AllowMinimize;

				return DefaultableBoolean.True;
			}
		}

		/// <summary>
		/// Returns the realized AllowResize value used for this DockablePaneBase. If you want to
		/// check whether this pane has a value set, check pane.Settings.AllowResize instead.
		/// </summary>
		[ System.ComponentModel.Browsable( false ) ]
		public DefaultableBoolean AllowResize
		{
			get 
			{
				// Panes can always be resized at design time.
				if ( this.pane.Manager != null && this.pane.Manager.IsDesignMode )
				{
					return DefaultableBoolean.True;
				}

				if ( this.pane.Settings.AllowResize != DefaultableBoolean.Default )
					return this.pane.Settings.AllowResize;

				if ( this.pane.Parent != null && this.pane.Parent.DefaultPaneSettings.AllowResize != DefaultableBoolean.Default )
					return this.pane.Parent.DefaultPaneSettings.AllowResize;

				if ( this.pane.Manager != null && this.pane.Manager.DefaultPaneSettings.AllowResize != DefaultableBoolean.Default )
					return this.pane.Manager.DefaultPaneSettings.AllowResize;

				// The above code hierarchy doesn't apply to group panes.
				if ( this.pane is DockableGroupPane )
				{
					DockableGroupPane groupPane = (DockableGroupPane)this.pane;
					DockablePaneBaseEnumerator enumerator = groupPane.Panes.GetEnumerator();

					while ( enumerator.MoveNext() )
					{
						DockablePaneBase childPane = enumerator.Current;

						// A group pane's allow resize state can only be set if one of the children
						// is NOT unpinned, i.e. floating or docked.
						if ( !childPane.Closed && 
							 !childPane.IsUnpinned && 
							 DefaultableBoolean.True == childPane.SettingsResolved.AllowResize )
							 return DefaultableBoolean.True;
					}

					return DefaultableBoolean.False;
				}

				return DefaultableBoolean.True;
			}
		}

		
		#region CanDisplayAsMdiChild

		/// <summary>
		/// Returns the realized CanDisplayAsMdiChild value used for this DockablePaneBase. If you want to
		/// check whether this pane has a value set, check pane.Settings.CanDisplayAsMdiChild instead.
		/// </summary>
		/// <remarks>
		/// Note: this is a bit different from ShowCaption, etc, because we treat this value cascading
		/// from manager, to dock area, to individual pane, even if a pane is floating. We do this
		/// because e.g. if a user has a floating pane maximized, we need to display it as a MDI child contained
		/// within their own control. But this is no longer the default - must be explicitly false to not
		/// be contained within the user's control. Sigh, every one's different.
		/// </remarks>
		[ System.ComponentModel.Browsable( false ) ]
		public DefaultableBoolean CanDisplayAsMdiChild
		{
			get 
			{
				// HasSettings is tested first, so a pane with no settings object of its own falls
				// straight through to the parent and manager values.
				if ( this.pane.HasSettings && 
					 this.pane.Settings.CanDisplayAsMdiChild != DefaultableBoolean.Default )
					return this.pane.Settings.CanDisplayAsMdiChild;

				if ( this.pane.Parent != null && this.pane.Parent.DefaultPaneSettings.CanDisplayAsMdiChild != DefaultableBoolean.Default )
					return this.pane.Parent.DefaultPaneSettings.CanDisplayAsMdiChild;

				// check from the manager, too - may have set this value specifically to False:
				if ( this.pane.Manager != null && this.pane.Manager.DefaultPaneSettings.CanDisplayAsMdiChild != DefaultableBoolean.Default )
					return this.pane.Manager.DefaultPaneSettings.CanDisplayAsMdiChild;

				// With nothing set anywhere the pane may display as an MDI child. Only an explicit
				// False at some level prevents it.
				return DefaultableBoolean.True;
			}
		}

		#endregion CanDisplayAsMdiChild


		/// <summary>
		/// Returns the realized ShowCaption value used for this DockablePaneBase. If you want to
		/// check whether this pane has a value set, check pane.Settings.ShowCaption instead.
		/// </summary>
		[ System.ComponentModel.Browsable( false ) ]
		public DefaultableBoolean ShowCaption
		{
			get 
			{
				// Control panes that are MDI children never have captions - the container caption
				// does the work for them.
				//
				if ( this.pane is DockableControlPane && ((DockableControlPane)this.pane).IsMdiChild )
					return DefaultableBoolean.False;

				// If the value is set for this pane, use it.
				//
				if ( this.pane.Settings.ShowCaption != DefaultableBoolean.Default )
					return this.pane.Settings.ShowCaption;

				// If the value is set for this pane's parent, use it.
				//
				if ( this.pane.Parent != null && this.pane.Parent.DefaultPaneSettings.ShowCaption != DefaultableBoolean.Default )
					return this.pane.Parent.DefaultPaneSettings.ShowCaption;

				// If the value is set for our manager, use it.
				//
				if ( this.pane.Manager != null && this.pane.Manager.DefaultPaneSettings.ShowCaption != DefaultableBoolean.Default )
					return this.pane.Manager.DefaultPaneSettings.ShowCaption;

				// OK, we're not set anywhere. If we're a floating Dock Area with only
				// a single tab, just present it with no caption.
				//
				if ( this.pane is DockAreaPane && this.pane.DockedState == DockedState.Floating )
				{
					DockAreaPane dap = (DockAreaPane)this.pane;

					// Sliding groups are excluded here; other dock areas with a single visible
					// pane that shows its own caption don't show theirs.
					//
					if ( ChildPaneStyle.SlidingGroup != dap.ChildPaneStyle && dap.Panes.GetVisibleCount() == 1 )
					{
						DockablePaneBase pane = dap.FirstVisiblePane;

						// The child resolves through its own SettingsResolved, so an MDI child
						// control pane here reports False and the dock area keeps its caption.
						if ( pane != null && pane.SettingsResolved.ShowCaption == DefaultableBoolean.True )
							return DefaultableBoolean.False;						
					}

					// Tab groups don't show the caption. All other groups do.
					// 
					if ( ChildPaneStyle.TabGroup == dap.ChildPaneStyle )
						return DefaultableBoolean.False;
					else
						return DefaultableBoolean.True;
				}

				// Panes in a sliding group always show their captions.
				//
				if ( this.pane.PaneStyle == ChildPaneStyle.SlidingGroup )
					return DefaultableBoolean.True;

				// If we're a minimized group pane, always show the caption.
				//
				if ( this.pane is DockableGroupPane )
				{
					// A minimized group pane shows its caption so it remains visible. Dock areas
					// are excluded from this rule.
					if ( ! ( this.pane is DockAreaPane ) && this.pane.MinimizedResolved )
						return DefaultableBoolean.True;

					DockableGroupPane dgp = (DockableGroupPane)this.pane;

					// For a group pane, only a sliding group child style shows a caption. Splits,
					// tab groups and any other value give False.
					switch ( dgp.ChildPaneStyle )
					{
						case ChildPaneStyle.VerticalSplit:
						case ChildPaneStyle.HorizontalSplit:
						case ChildPaneStyle.TabGroup:
						default:
							return DefaultableBoolean.False;
						case ChildPaneStyle.SlidingGroup:
							return DefaultableBoolean.True;
					}
				}
				else
				{
					// A non-group pane shows its caption when its PaneStyle is one of the four
					// listed styles. Any other value gives False.
					switch ( this.pane.PaneStyle )
					{
						case ChildPaneStyle.VerticalSplit:
						case ChildPaneStyle.HorizontalSplit:
						case ChildPaneStyle.TabGroup:
						case ChildPaneStyle.SlidingGroup:
							return DefaultableBoolean.True;
						default:
							return DefaultableBoolean.False;
					}
				}
			}
		}

		/// <summary>
		/// Returns the realized BorderStylePane value used for this DockablePaneBase. If you want to
		/// check whether this pane has a value set, check pane.Settings.BorderStylePane instead.
		/// </summary>
		[ System.ComponentModel.Browsable( false ) ]
		public UIElementBorderStyle BorderStylePane
		{
			get 
			{
				if ( this.pane.Settings.BorderStylePane != UIElementBorderStyle.Default )
					return this.pane.Settings.BorderStylePane;

				if ( this.pane.Parent != null && this.pane.Parent.DefaultPaneSettings.BorderStylePane != UIElementBorderStyle.Default )
					return this.pane.Parent.DefaultPaneSettings.BorderStylePane;

				if ( this.pane.Manager != null && this.pane.Manager.DefaultPaneSettings.BorderStylePane != UIElementBorderStyle.Default )
					return this.pane.Manager.DefaultPaneSettings.BorderStylePane;

				return PaneSettingsResolved.BorderStylePaneDefault;
			}
		}

		/// <summary>
		/// Returns the realized BorderStyleCaption value used for this DockablePaneBase. If you want to
		/// check whether this pane has a value set, check pane.Settings.BorderStyleCaption instead.
		/// </summary>
		[ System.ComponentModel.Browsable( false ) ]
		public UIElementBorderStyle BorderStyleCaption
		{
			get 
			{
				if ( this.pane.Settings.BorderStyleCaption != UIElementBorderStyle.Default )
					return this.pane.Settings.BorderStyleCaption;

				if ( this.pane.Parent != null && this.pane.Parent.DefaultPaneSettings.BorderStyleCaption != UIElementBorderStyle.Default )
					return this.pane.Parent.DefaultPaneSettings.BorderStyleCaption;

				if ( this.pane.Manager != null && this.pane.Manager.DefaultPaneSettings.BorderStyleCaption != UIElementBorderStyle.Default )
					return this.pane.Manager.DefaultPaneSettings.BorderStyleCaption;

				// A caption style of Windows or VC6 turns off the caption border when it is not
				// set anywhere. Other styles, or no manager, use the solid default.
				if ( this.pane.Manager != null )
				{
					switch ( this.pane.Manager.CaptionStyleResolved )
					{
						case CaptionStyle.Windows:
						case CaptionStyle.VC6:
						
							return UIElementBorderStyle.None;
					}
				}

				return PaneSettingsResolved.BorderStyleCaptionDefault;
			}
		}

		/// <summary>
		/// Returns the realized PaddingLeft value used for this DockablePaneBase. If you want to
		/// check whether this pane has a value set, check pane.Settings.PaddingLeft instead.
		/// </summary>
		[ System.ComponentModel.Browsable( false ) ]
		public int PaddingLeft
		{
			get 
			{
				// Here -1 means unset and continues the cascade. An explicit 0 is a real value
				// that stops the cascade and disables the automatic indent below.
				if ( this.pane.Settings.PaddingLeft != -1 )
					return this.pane.Settings.PaddingLeft;

				if ( this.pane.Parent != null && this.pane.Parent.DefaultPaneSettings.PaddingLeft != -1 )
					return this.pane.Parent.DefaultPaneSettings.PaddingLeft;

				if ( this.pane.Manager != null && this.pane.Manager.DefaultPaneSettings.PaddingLeft != -1 )
					return this.pane.Manager.DefaultPaneSettings.PaddingLeft;

				// If this is a picture tab pane, determine whether to indent to match
				// the padding of the slidingMgr. Note that we only do this if the parent's
				// default setting is not specified, because we want to enable someone to
				// really make a custom image fill the whole pane area if they want to.
				//
				GroupSettingsResolved parentSettings = this.pane.ParentGroupSettingsResolved;

				// Debug.Assert runs only in debug builds. A dock area pane reaching here in a
				// release build is not stopped.
				System.Diagnostics.Debug.Assert( !( this.pane is DockAreaPane ), "We shouldn't be getting dock area panes here!" );

				// A pane whose caption is drawn as a floating dock area's caption gets no
				// automatic padding.
				bool isFloatingDockAreaCaption = null != this.pane.Manager && this.pane.Manager.IsFloatingDockAreaCaption( this.pane );

				if ( null != parentSettings && !isFloatingDockAreaCaption )
				{
					// The automatic indent is 2 on the side where a shown caption sits (outside
					// sliding groups), or where the tabs of a tab group sit. For example, a pane
					// showing its caption with CaptionLocation Left and nothing set anywhere
					// resolves to PaddingLeft 2 and 0 on the other sides, unless TabLocation adds
					// one. This uses the resolved ShowCaption, so an MDI child pane never gets the
					// caption indent.
					if ( DefaultableBoolean.True == this.ShowCaption && 
						ChildPaneStyle.SlidingGroup != this.pane.PaneStyle && 
						parentSettings.CaptionLocation == Location.Left )
						return 2;
					else if ( ChildPaneStyle.TabGroup == this.pane.PaneStyle && parentSettings.TabLocation == Location.Left )
						return 2;
				}

				return 0;
			}
		}

		/// <summary>
		/// Returns the realized PaddingRight value used for this DockablePaneBase. If you want to
		/// check whether this pane has a value set, check pane.Settings.PaddingRight instead.
		/// </summary>
		[ System.ComponentModel.Browsable( false ) ]
		public int PaddingRight
		{
			get 
			{
				if ( this.pane.Settings.PaddingRight != -1 )
					return this.pane.Settings.PaddingRight;

				if ( this.pane.Parent != null && this.pane.Parent.DefaultPaneSettings.PaddingRight != -1 )
					return this.pane.Parent.DefaultPaneSettings.PaddingRight;

				if ( this.pane.Manager != null && this.pane.Manager.DefaultPaneSettings.PaddingRight != -1 )
					return this.pane.Manager.DefaultPaneSettings.PaddingRight;

				// If this is a picture tab pane, determine whether to indent to match
				// the padding of the slidingMgr. Note that we only do this if the parent's
				// default setting is not specified, because we want to enable someone to
				// really make a custom image fill the whole pane area if they want to.
				//
				GroupSettingsResolved parentSettings = this.pane.ParentGroupSettingsResolved;

				System.Diagnostics.Debug.Assert( !( this.pane is DockAreaPane ), "We shouldn't be getting dock area panes here!" );

				bool isFloatingDockAreaCaption = null != this.pane.Manager && this.pane.Manager.IsFloatingDockAreaCaption( this.pane );

				if ( null != parentSettings && !isFloatingDockAreaCaption )
				{
					if ( DefaultableBoolean.True == this.ShowCaption && 
						ChildPaneStyle.SlidingGroup != this.pane.PaneStyle && 
						parentSettings.CaptionLocation == Location.Right )
						return 2;
					else if ( ChildPaneStyle.TabGroup == this.pane.PaneStyle && parentSettings.TabLocation == Location.Right )
						return 2;
				}

				return 0;
			}
		}

		/// <summary>
		/// Returns the realized PaddingTop value used for this DockablePaneBase. If you want to
		/// check whether this pane has a value set, check pane.Settings.PaddingTop instead.
		/// </summary>
		[ System.ComponentModel.Browsable( false ) ]
		public int PaddingTop
		{
			get 
			{
				if ( this.pane.Settings.PaddingTop != -1 )
					return this.pane.Settings.PaddingTop;

				if ( this.pane.Parent != null && this.pane.Parent.DefaultPaneSettings.PaddingTop != -1 )
					return this.pane.Parent.DefaultPaneSettings.PaddingTop;

				if ( this.pane.Manager != null && this.pane.Manager.DefaultPaneSettings.PaddingTop != -1 )
					return this.pane.Manager.DefaultPaneSettings.PaddingTop;

				// If this is a picture tab pane, determine whether to indent to match
				// the padding of the slidingMgr. Note that we only do this if the parent's
				// default setting is not specified, because we want to enable someone to
				// really make a custom image fill the whole pane area if they want to.
				//
				GroupSettingsResolved parentSettings = this.pane.ParentGroupSettingsResolved;

				System.Diagnostics.Debug.Assert( !( this.pane is DockAreaPane ), "We shouldn't be getting dock area panes here!" );

				bool isFloatingDockAreaCaption = null != this.pane.Manager && this.pane.Manager.IsFloatingDockAreaCaption( this.pane );

				if ( null != parentSettings && !isFloatingDockAreaCaption )
				{
					if ( DefaultableBoolean.True == this.ShowCaption && 
						ChildPaneStyle.SlidingGroup != this.pane.PaneStyle && 
						parentSettings.CaptionLocation == Location.Top )
						return 2;
					else if ( ChildPaneStyle.TabGroup == this.pane.PaneStyle && parentSettings.TabLocation == Location.Top )
						return 2;
				}

				return 0;
			}
		}

		/// <summary>
		/// Returns the realized PaddingBottom value used for this DockablePaneBase. If you want to
		/// check whether this pane has a value set, check pane.Settings.PaddingBottom instead.
		/// </summary>
		[ System.ComponentModel.Browsable( false ) ]
		public int PaddingBottom
		{
			get 
			{
				if ( this.pane.Settings.PaddingBottom != -1 )
					return this.pane.Settings.PaddingBottom;

				if ( this.pane.Parent != null && this.pane.Parent.DefaultPaneSettings.PaddingBottom != -1 )
					return this.pane.Parent.DefaultPaneSettings.PaddingBottom;

				if ( this.pane.Manager != null && this.pane.Manager.DefaultPaneSettings.PaddingBottom != -1 )
					return this.pane.Manager.DefaultPaneSettings.PaddingBottom;

				// If this is a picture tab pane, determine whether to indent to match
				// the padding of the slidingMgr. Note that we only do this if the parent's
				// default setting is not specified, because we want to enable someone to
				// really make a custom image fill the whole pane area if they want to.
				//
				GroupSettingsResolved parentSettings = this.pane.ParentGroupSettingsResolved;

				System.Diagnostics.Debug.Assert( !( this.pane is DockAreaPane ), "We shouldn't be getting dock area panes here!" );

				bool isFloatingDockAreaCaption = null != this.pane.Manager && this.pane.Manager.IsFloatingDockAreaCaption( this.pane );

				if ( null != parentSettings && !isFloatingDockAreaCaption )
				{
					if ( DefaultableBoolean.True == this.ShowCaption && 
						ChildPaneStyle.SlidingGroup != this.pane.PaneStyle && 
						parentSettings.CaptionLocation == Location.Bottom )
						return 2;
					else if ( ChildPaneStyle.TabGroup == this.pane.PaneStyle && parentSettings.TabLocation == Location.Bottom )
						return 2;
				}

				return 0;
			}
		}

		/// <summary>
		/// Returns the realized TabWidth value used for this DockablePaneBase. If you want to
		/// check whether this pane has a value set, check pane.Settings.TabWidth instead.
		/// </summary>
		[ System.ComponentModel.Browsable( false ) ]
		public int TabWidth
		{
			get 
			{
				if ( this.pane.Settings.TabWidth != -1 )
					return this.pane.Settings.TabWidth;

				if ( this.pane.Parent != null && this.pane.Parent.DefaultPaneSettings.TabWidth != -1 )
					return this.pane.Parent.DefaultPaneSettings.TabWidth;

				if ( this.pane.Manager != null && this.pane.Manager.DefaultPaneSettings.TabWidth != -1 )
					return this.pane.Manager.DefaultPaneSettings.TabWidth;

				// When no level sets a width, -1 is returned unchanged, so callers receive the
				// unset marker rather than a width.
				return -1;
			}
		}

		/// <summary>
		/// Returns the realized DoubleClickAction value used for this DockablePaneBase. If you want to
		/// check whether this pane has a value set, check pane.Settings.DoubleClickAction instead.
		/// </summary>
		[ System.ComponentModel.Browsable( false ) ]
		public PaneDoubleClickAction DoubleClickAction
		{
			get 
			{
				if ( this.pane.Settings.DoubleClickAction != PaneDoubleClickAction.Default )
					return this.pane.Settings.DoubleClickAction;

				if ( this.pane.Parent != null && this.pane.Parent.DefaultPaneSettings.DoubleClickAction != PaneDoubleClickAction.Default )
					return this.pane.Parent.DefaultPaneSettings.DoubleClickAction;

				if ( this.pane.Manager != null && this.pane.Manager.DefaultPaneSettings.DoubleClickAction != PaneDoubleClickAction.Default )
					return this.pane.Manager.DefaultPaneSettings.DoubleClickAction;

				// The above code hierarchy doesn't apply to group panes.
				if ( this.pane is DockableGroupPane )
				{
					DockableGroupPane groupPane = this.pane as DockableGroupPane;
					DockablePaneBaseEnumerator enumerator = groupPane.Panes.GetEnumerator();

					while ( enumerator.MoveNext() )
					{
						DockablePaneBase childPane = enumerator.Current;

						// A group pane's double click action state can only be set if one of 
						// the children is NOT unpinned, i.e. floating or docked.
						if ( childPane.IsUnpinned == false &&
							 childPane.Closed == false )
						{
							if ( PaneDoubleClickAction.ToggleDockedState == childPane.SettingsResolved.DoubleClickAction )
								return PaneDoubleClickAction.ToggleDockedState;
						}
					}

					return PaneDoubleClickAction.None;
				}

				return PaneDoubleClickAction.ToggleDockedState;
			}
		}


		#endregion

		/// <summary>
		/// Indicates whether a fully opaque non-null image has been
		/// assigned to the object by application code or by the control's 
		/// defaulting hierarchy.
		/// </summary>
		internal bool HasTabImage
		{
			get
			{
				// Each level is read only when it already holds settings. A missing level counts
				// as "no image" rather than being consulted.
				PaneSettings localSettings = this.pane.HasSettings ? this.pane.Settings : null;
				if ( IsTabImageSet( localSettings ) )
					return true;

				PaneSettings parentSettings = this.pane.Parent != null && this.pane.Parent.HasDefaultPaneSettings ? this.pane.Parent.DefaultPaneSettings : null;
				if ( IsTabImageSet( parentSettings ) )
					return true;

				PaneSettings mgrSettings = this.pane.Manager != null && this.pane.Manager.HasDefaultPaneSettings ? this.pane.Manager.DefaultPaneSettings : null;
				if ( IsTabImageSet( mgrSettings ) )
					return true;
	
				return false;
			}
		}

		private static bool IsTabImageSet( PaneSettings settings )
		{
			if ( settings == null )
				return false;

			// Check these in the same order as we would resolve them. No need
			// to check the selected tab appearance since we make a copy
			// of the normal one.
			//
			const AppearancePropFlags checkFlag = AppearancePropFlags.Image;

			// The Image property only has to have been set on one of these appearances. The image
			// itself is not inspected.
			if ( settings.HasActiveTabAppearance && settings.ActiveTabAppearance.HasPropertyBeenSet(checkFlag) )
				return true;

			if ( settings.HasHotTrackingTabAppearance && settings.HotTrackingTabAppearance.HasPropertyBeenSet(checkFlag) )
				return true;

			if ( settings.HasTabAppearance && settings.TabAppearance.HasPropertyBeenSet(checkFlag) )
				return true;

			if ( settings.HasAppearance && settings.Appearance.HasPropertyBeenSet(checkFlag) )
				return true;

			return false;
		}
		
		/// <summary>
		/// Resolves the remaining properties in the passed in AppearanceData.
		/// </summary>
		private void ResolveRemainingDefaults( ref AppearanceData appearance,
			ref AppearancePropFlags requestedProps )
		{
			// Each default is written only when nothing earlier set the property and the caller
			// still requests it. Its bit is then cleared so no later step writes it again.
			if ( !appearance.HasPropertyBeenSet(AppearancePropFlags.TextTrimming) &&
				 ( requestedProps & AppearancePropFlags.TextTrimming ) != 0 )
			{
				appearance.TextTrimming = Win.TextTrimming.Word;
				requestedProps &= ~AppearancePropFlags.TextTrimming;
			}

			if ( !appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor) &&
				( requestedProps & AppearancePropFlags.BackColor ) ==
				AppearancePropFlags.BackColor )
			{
				appearance.BackColor = SystemColors.Control;
				requestedProps &= ~AppearancePropFlags.BackColor;
			}
                    
			if ( !appearance.HasPropertyBeenSet(AppearancePropFlags.ForeColor) &&
				( requestedProps & AppearancePropFlags.ForeColor ) ==
				AppearancePropFlags.ForeColor )
			{
				appearance.ForeColor = SystemColors.ControlText;
				requestedProps &= ~AppearancePropFlags.ForeColor;
			}

			if ( !appearance.HasPropertyBeenSet(AppearancePropFlags.BorderColor) &&
				( requestedProps & AppearancePropFlags.BorderColor ) ==
				AppearancePropFlags.BorderColor )
			{
				// The border colour is derived from BackColor, so BackColor must be resolved above
				// this step. For example, an unset BackColor resolves to SystemColors.Control, and
				// the border then becomes DrawUtility.Dark(SystemColors.Control). If BackColor was
				// neither requested nor set, Dark works on whatever appearance.BackColor already
				// holds.
				appearance.BorderColor = DrawUtility.Dark( appearance.BackColor );
				requestedProps &= ~AppearancePropFlags.BorderColor;
			}

			if ( !appearance.HasPropertyBeenSet(AppearancePropFlags.BorderColor3DBase) &&
				( requestedProps & AppearancePropFlags.BorderColor3DBase ) ==
				AppearancePropFlags.BorderColor3DBase )
			{
				// This mirrors BackColor as resolved above, so it must stay after the BackColor
				// step.
				appearance.BorderColor3DBase = appearance.BackColor;
				requestedProps &= ~AppearancePropFlags.BorderColor3DBase;
			}

			// Clear the remaining flags that are not resolved here.
			//
			requestedProps &= ~( (AppearancePropFlags)0x03E00008L );
			requestedProps &= ~( (AppearancePropFlags)0x400000000L );
		}

		/// <summary>
		/// Resolves the AppearanceData to use for rendering the pane.
		/// </summary>
		internal void ResolvePaneAppearance( ref AppearanceData appearance, 
			ref AppearancePropFlags requestedProps )
		{
			// A disposed pane leaves the appearance and the requested flags untouched. The caller
			// keeps whatever it passed in.
			if ( this.pane == null || this.pane.Disposed )
				return;

			bool isActive = this.pane.IsActive;
			this.ResolvePaneAppearance( ref appearance, ref requestedProps, isActive );
		}

		/// <summary>
		/// Resolves the AppearanceData to use for rendering the pane.
		/// </summary>
		internal void ResolvePaneAppearance( ref AppearanceData appearance, 
			ref AppearancePropFlags requestedProps, bool isActive )
		{
			// Values are set with higher precedence earlier
			//
			PaneSettings localSettings = this.pane.HasSettings ? this.pane.Settings : null;
			// A parent or manager level that has no default settings is skipped as null rather
			// than read.
			PaneSettings parentSettings = this.pane.Parent != null && this.pane.Parent.HasDefaultPaneSettings ? this.pane.Parent.DefaultPaneSettings : null;
			PaneSettings mgrSettings = this.pane.Manager != null && this.pane.Manager.HasDefaultPaneSettings ? this.pane.Manager.DefaultPaneSettings : null;
																						  

			// Merge in the active settings, if we have them and are active
			//
			if ( isActive )
			{
				if ( localSettings != null && localSettings.HasActivePaneAppearance )
					localSettings.ActivePaneAppearance.MergeData( ref appearance, ref requestedProps );

				if ( parentSettings != null && parentSettings.HasActivePaneAppearance )
					parentSettings.ActivePaneAppearance.MergeData( ref appearance, ref requestedProps );

				if ( mgrSettings != null && mgrSettings.HasActivePaneAppearance )
					mgrSettings.ActivePaneAppearance.MergeData( ref appearance, ref requestedProps );
			}

			// Merge in the normal (local closest) settings
			//
			if ( localSettings != null && localSettings.HasPaneAppearance )
				localSettings.PaneAppearance.MergeData( ref appearance, ref requestedProps );

			if ( parentSettings != null && parentSettings.HasPaneAppearance )
				parentSettings.PaneAppearance.MergeData( ref appearance, ref requestedProps );

			if ( mgrSettings != null && mgrSettings.HasPaneAppearance )
				mgrSettings.PaneAppearance.MergeData( ref appearance, ref requestedProps );

			// Merge in the general settings
			//
			if ( localSettings != null && localSettings.HasAppearance )
				localSettings.Appearance.MergeData( ref appearance, ref requestedProps );

			if ( parentSettings != null && parentSettings.HasAppearance )
				parentSettings.Appearance.MergeData( ref appearance, ref requestedProps );

			if ( mgrSettings != null && mgrSettings.HasAppearance )
				mgrSettings.Appearance.MergeData( ref appearance, ref requestedProps );

			// Properties that no level supplied fall back to Control colours and word trimming.
			this.ResolveRemainingDefaults( ref appearance, ref requestedProps );
		}

		/// <summary>
		/// Resolves the AppearanceData to use for rendering the pane.
		/// </summary>
		internal void ResolveCaptionAppearance( ref AppearanceData appearance, 
			ref AppearancePropFlags requestedProps )
		{
			if ( this.pane == null || this.pane.Disposed )
				return;

			bool isActive = this.pane.IsActive;
			// Only hot tracking over the caption area counts here, not over a tab or a sliding
			// group.
			bool isHot = this.pane.IsHotTracking( HotTrackPaneArea.Caption );

			this.ResolveCaptionAppearance( ref appearance, ref requestedProps, 
				isActive, isHot );			
		}

		/// <summary>
		/// Resolves the AppearanceData to use for rendering the pane.
		/// </summary>
		internal void ResolveCaptionAppearance( ref AppearanceData appearance, 
			ref AppearancePropFlags requestedProps, bool isActive,
			bool isHot )
		{
			// Values are set with higher precedence earlier
			//
			PaneSettings localSettings = this.pane.HasSettings ? this.pane.Settings : null;
			PaneSettings parentSettings = this.pane.Parent != null && this.pane.Parent.HasDefaultPaneSettings ? this.pane.Parent.DefaultPaneSettings : null;
			UltraDockManager dockMgr = this.pane.Manager;
			PaneSettings mgrSettings = dockMgr != null && this.pane.Manager.HasDefaultPaneSettings ? this.pane.Manager.DefaultPaneSettings : null;
			// Without a manager the caption resolves as VSNet style, not as floating and not as
			// VC.
			CaptionStyle captionStyle = (dockMgr!=null) ? dockMgr.CaptionStyleResolved : CaptionStyle.VSNet;
			bool isFDA = dockMgr!=null ? dockMgr.IsFloatingDockAreaCaption( this.pane ) : false;
			bool isVC = dockMgr!=null ? dockMgr.IsVCStyleCaption : false;

			// When the manager turns hot tracking off, the hot state is ignored even if the caller
			// passed true.
			if ( null != this.pane.Manager && !this.pane.Manager.HotTracking )
				isHot = false;

			// Merge in the hot tracking settings, if we have them and are hot tracking
			//
			if ( isHot )
			{
				if ( localSettings != null && localSettings.HasHotTrackingCaptionAppearance )
					localSettings.HotTrackingCaptionAppearance.MergeData( ref appearance, ref requestedProps );

				if ( parentSettings != null && parentSettings.HasHotTrackingCaptionAppearance )
					parentSettings.HotTrackingCaptionAppearance.MergeData( ref appearance, ref requestedProps );

				if ( mgrSettings != null && mgrSettings.HasHotTrackingCaptionAppearance )
					mgrSettings.HotTrackingCaptionAppearance.MergeData( ref appearance, ref requestedProps );
			}

			// Merge in the active settings, if we have them and are active
			//
			if ( isActive )
			{
				if ( localSettings != null && localSettings.HasActiveCaptionAppearance )
					localSettings.ActiveCaptionAppearance.MergeData( ref appearance, ref requestedProps );

				if ( parentSettings != null && parentSettings.HasActiveCaptionAppearance )
					parentSettings.ActiveCaptionAppearance.MergeData( ref appearance, ref requestedProps );

				// The active caption defaults are filled in here, before the normal
				// CaptionAppearance and the general Appearance are merged. So for an active
				// caption, an unset BackColor, ForeColor or border colour gets the active system
				// colour, and a colour set only in CaptionAppearance or Appearance never reaches
				// it. Put colours meant for the active state in ActiveCaptionAppearance.
				if ( mgrSettings != null && mgrSettings.HasActiveCaptionAppearance )
					mgrSettings.ActiveCaptionAppearance.MergeData( ref appearance, ref requestedProps );

				// Apply the active caption defaults.
				//
				if ( ( ( requestedProps & AppearancePropFlags.BackColor ) != 0 ) &&
					!appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
				{
					// VC-style captions that are not on a floating dock area use control colours.
					// Every other active caption uses the system active caption colours.
					appearance.BackColor = isVC && !isFDA ? SystemColors.Control : SystemColors.ActiveCaption;
					requestedProps &= ~AppearancePropFlags.BackColor;
				}

				if ( ( ( requestedProps & AppearancePropFlags.ForeColor ) != 0 ) &&
					!appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) )
				{
					appearance.ForeColor = isVC && !isFDA ? SystemColors.ControlText : SystemColors.ActiveCaptionText;
					requestedProps &= ~AppearancePropFlags.ForeColor;
				}

				if ( ( ( requestedProps & AppearancePropFlags.BorderColor ) != 0 ) &&
					!appearance.HasPropertyBeenSet( AppearancePropFlags.BorderColor ) )
				{
					// For example, a VSNet-style docked caption gets ActiveCaption as its border.
					// Other non-VC styles get ActiveBorder. VC style that is not floating gets
					// ControlText.
					appearance.BorderColor = isVC && !isFDA
						? SystemColors.ControlText 
						: ( captionStyle == CaptionStyle.VSNet
						? SystemColors.ActiveCaption 
						: SystemColors.ActiveBorder );
					requestedProps &= ~AppearancePropFlags.BorderColor;
				}

				if ( ( ( requestedProps & AppearancePropFlags.BorderColor3DBase ) != 0 ) &&
					!appearance.HasPropertyBeenSet( AppearancePropFlags.BorderColor3DBase ) )
				{
					appearance.BorderColor3DBase = isVC && !isFDA
						? SystemColors.Control
						: SystemColors.ActiveBorder;
					requestedProps &= ~AppearancePropFlags.BorderColor3DBase;
				}

				// The gradient is used only for floating dock area captions, and only when the
				// system reports a non-empty active caption gradient colour. BackGradientStyle is
				// set only together with BackColor2, so a set BackColor2 with an unset style still
				// gets a default direction. A vertical caption gets a vertical gradient.
				if ( isFDA && ( requestedProps & AppearancePropFlags.BackColor2 ) != 0 &&
					!appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor2 ) )
				{
					Color col = NativeWindowMethods.ActiveCaptionGradient;
					if ( !col.IsEmpty )
					{
						appearance.BackColor2 = col;
						requestedProps &= ~AppearancePropFlags.BackColor2;

						if ( ( requestedProps & AppearancePropFlags.BackGradientStyle ) != 0 &&
							!appearance.HasPropertyBeenSet( AppearancePropFlags.BackGradientStyle ) )
						{
							appearance.BackGradientStyle = this.pane.HasVerticalCaption
								? GradientStyle.Vertical
								: GradientStyle.Horizontal;
							requestedProps &= ~AppearancePropFlags.BackGradientStyle;
						}
					}
				}
			}

			// Merge in the normal (local closest) settings
			//
			if ( localSettings != null && localSettings.HasCaptionAppearance )
				localSettings.CaptionAppearance.MergeData( ref appearance, ref requestedProps );

			if ( parentSettings != null && parentSettings.HasCaptionAppearance )
				parentSettings.CaptionAppearance.MergeData( ref appearance, ref requestedProps );

			if ( mgrSettings != null && mgrSettings.HasCaptionAppearance )
				mgrSettings.CaptionAppearance.MergeData( ref appearance, ref requestedProps );

			// Merge in the general settings
			//
			if ( localSettings != null && localSettings.HasAppearance )
				localSettings.Appearance.MergeData( ref appearance, ref requestedProps );

			if ( parentSettings != null && parentSettings.HasAppearance )
				parentSettings.Appearance.MergeData( ref appearance, ref requestedProps );

			if ( mgrSettings != null && mgrSettings.HasAppearance )
				mgrSettings.Appearance.MergeData( ref appearance, ref requestedProps );

			// Apply defaults if any properties are left.
			//
	
			if ( ( requestedProps & AppearancePropFlags.BackColor ) != 0 &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
			{
				// This is the inactive default. A floating dock area caption gets InactiveCaption,
				// or ActiveCaption under VC style. A docked caption gets InactiveCaption only
				// under the Windows caption style and Control otherwise.
				if ( isFDA )
				{
					appearance.BackColor = isVC ? SystemColors.ActiveCaption : SystemColors.InactiveCaption;
				}
				else
				{
					appearance.BackColor = captionStyle == CaptionStyle.Windows ?
						SystemColors.InactiveCaption : 
						SystemColors.Control;
				}
				requestedProps &= ~AppearancePropFlags.BackColor;
			}

			if ( ( requestedProps & AppearancePropFlags.ForeColor ) != 0 &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) )
			{
				if ( isFDA )
				{
					appearance.ForeColor = isVC ? SystemColors.ActiveCaptionText : SystemColors.InactiveCaptionText;
				}
				else
				{
					appearance.ForeColor = captionStyle == CaptionStyle.Windows ? 
						SystemColors.InactiveCaptionText :
						SystemColors.ControlText;
				}
				requestedProps &= ~AppearancePropFlags.ForeColor;
			}

			if ( ( requestedProps & AppearancePropFlags.BorderColor ) != 0 &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.BorderColor ) )
			{
				// A floating dock area border uses the inactive border colour, or the active one
				// under VC style. A docked caption always gets ControlDark.
				appearance.BorderColor = isFDA ? ( isVC ? SystemColors.ActiveBorder : SystemColors.InactiveBorder ) : SystemColors.ControlDark;
				requestedProps &= ~AppearancePropFlags.BorderColor;
			}

			if ( ( requestedProps & AppearancePropFlags.BorderColor3DBase ) != 0 &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.BorderColor3DBase ) )
			{
				// A floating dock area gets the inactive border colour. Any other pane mirrors the
				// BackColor resolved just above, so this step must follow it.
				if ( pane is DockAreaPane && pane.DockedState==DockedState.Floating )
					appearance.BorderColor3DBase = System.Drawing.SystemColors.InactiveBorder;
				else
					appearance.BorderColor3DBase = appearance.BackColor;

				requestedProps &= ~AppearancePropFlags.BorderColor3DBase;
			}

			// Caption text and image default to the left edge and are vertically centred, unlike
			// tabs, which centre their text.
			if ( ( requestedProps & AppearancePropFlags.TextHAlign ) != 0 &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.TextHAlign ) )
			{
				appearance.TextHAlign = HAlign.Left;
				requestedProps &= ~AppearancePropFlags.TextHAlign;
			}

			if ( ( requestedProps & AppearancePropFlags.TextVAlign ) != 0 &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.TextVAlign ) )
			{
				appearance.TextVAlign = VAlign.Middle;
				requestedProps &= ~AppearancePropFlags.TextVAlign;
			}

			if ( ( requestedProps & AppearancePropFlags.ImageHAlign ) != 0 &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.ImageHAlign ) )
			{
				appearance.ImageHAlign = HAlign.Left;
				requestedProps &= ~AppearancePropFlags.ImageHAlign;
			}

			if ( ( requestedProps & AppearancePropFlags.ImageVAlign ) != 0 &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.ImageVAlign ) )
			{
				appearance.ImageVAlign = VAlign.Middle;
				requestedProps &= ~AppearancePropFlags.ImageVAlign;
			}

			// default gradient for inactive caption
			//
			if ( isFDA && ( requestedProps & AppearancePropFlags.BackColor2 ) != 0 &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor2 ) )
			{
				Color col = NativeWindowMethods.InactiveCaptionGradient;
				if ( !col.IsEmpty )
				{
					appearance.BackColor2 = col;
					requestedProps &= ~AppearancePropFlags.BackColor2;

					if ( ( requestedProps & AppearancePropFlags.BackGradientStyle ) != 0 &&
						!appearance.HasPropertyBeenSet( AppearancePropFlags.BackGradientStyle ) )
					{
						appearance.BackGradientStyle = this.pane.HasVerticalCaption
							? GradientStyle.Vertical
							: GradientStyle.Horizontal;
						requestedProps &= ~AppearancePropFlags.BackGradientStyle;
					}
				}
			}

			// BackColor, ForeColor and both border colours have been cleared above whenever they
			// were requested. This call therefore adds the default TextTrimming and clears the
			// flags that are not resolved here.
			ResolveRemainingDefaults( ref appearance, ref requestedProps );
		}


		/// <summary>
		/// Resolves the AppearanceData to use for rendering the pane.
		/// </summary>
		internal void ResolveTabAppearance( ref AppearanceData appearance, 
			ref AppearancePropFlags requestedProps )
		{
			if ( this.pane == null || this.pane.Disposed )
				return;

			bool isActive = this.pane.IsActive;
			bool isHot = this.pane.IsHotTracking( HotTrackPaneArea.Tab );

			this.ResolveTabAppearance( ref appearance, ref requestedProps, 
				isActive, isHot );
		}

		/// <summary>
		/// Resolves the AppearanceData to use for rendering the pane.
		/// </summary>
		internal void ResolveTabAppearance( ref AppearanceData appearance, 
			ref AppearancePropFlags requestedProps, bool isActive,
			bool isHot )
		{
			TabManagerBase tm = null;
			if ( this.pane != null && this.pane.Manager != null )
				tm = this.pane.Manager.GetOwningTabInfo( this.pane );

			// With no owning tab manager the tab counts as not selected.
			bool isSelected = tm != null && tm.SelectedTabItem == this.pane;

			this.ResolveTabAppearance( ref appearance, ref requestedProps, 
				isActive, isHot, isSelected, true );
		}

		/// <summary>
		/// Resolves the AppearanceData to use for rendering the pane.
		/// </summary>
		internal void ResolveTabAppearance( ref AppearanceData appearance, 
			ref AppearancePropFlags requestedProps, Infragistics.Win.UltraWinTabs.TabState state,
			bool resolveDefaults )
		{
			// Each state is tested as a single bit, so a state combining Active, HotTrack and
			// Selected sets all three flags.
			this.ResolveTabAppearance( ref appearance, ref requestedProps, 
				TabState.Active == ( TabState.Active & state ), TabState.HotTrack == ( TabState.HotTrack & state ),
				TabState.Selected == ( TabState.Selected & state ), resolveDefaults );
		}

		/// <summary>
		/// Resolves the AppearanceData to use for rendering the pane.
		/// </summary>
		internal void ResolveTabAppearance( ref AppearanceData appearance, 
			ref AppearancePropFlags requestedProps, bool isActive,
			bool isHot, bool isSelected, bool resolveDefaults )
		{
			// Values are set with higher precedence earlier
			//
			PaneSettings localSettings = this.pane.HasSettings ? this.pane.Settings : null;
			PaneSettings parentSettings = this.pane.Parent != null && this.pane.Parent.HasDefaultPaneSettings ? this.pane.Parent.DefaultPaneSettings : null;
			PaneSettings mgrSettings = this.pane.Manager != null && this.pane.Manager.HasDefaultPaneSettings ? this.pane.Manager.DefaultPaneSettings : null;
			
			// Active state counts only for the selected tab. A tab of the active pane that is not
			// selected resolves like an inactive one. After this, the order is hot tracking, then
			// active, then selected, then normal, then general, so a hot-tracking colour wins over
			// an active one.
			if ( isActive && !isSelected )
				isActive = false;

			if ( null != this.pane.Manager && !this.pane.Manager.HotTracking )
				isHot = false;

			// Merge in the hot tracking settings, if we have them and are hot tracking
			//
			if ( isHot )
			{
				if ( localSettings != null && localSettings.HasHotTrackingTabAppearance )
					localSettings.HotTrackingTabAppearance.MergeData( ref appearance, ref requestedProps );

				if ( parentSettings != null && parentSettings.HasHotTrackingTabAppearance )
					parentSettings.HotTrackingTabAppearance.MergeData( ref appearance, ref requestedProps );

				if ( mgrSettings != null && mgrSettings.HasHotTrackingTabAppearance )
					mgrSettings.HotTrackingTabAppearance.MergeData( ref appearance, ref requestedProps );
			}

			// Merge in the active settings, if we have them and are active
			//
			if ( isActive )
			{
				if ( localSettings != null && localSettings.HasActiveTabAppearance )
					localSettings.ActiveTabAppearance.MergeData( ref appearance, ref requestedProps );

				if ( parentSettings != null && parentSettings.HasActiveTabAppearance )
					parentSettings.ActiveTabAppearance.MergeData( ref appearance, ref requestedProps );

				if ( mgrSettings != null && mgrSettings.HasActiveTabAppearance )
					mgrSettings.ActiveTabAppearance.MergeData( ref appearance, ref requestedProps );
			}

			// Selected is merged after active, so an active colour wins over a selected colour,
			// and both win over the normal TabAppearance.
			if ( isSelected )
			{
				if ( localSettings != null && localSettings.HasSelectedTabAppearance )
					localSettings.SelectedTabAppearance.MergeData( ref appearance, ref requestedProps );

				if ( parentSettings != null && parentSettings.HasSelectedTabAppearance )
					parentSettings.SelectedTabAppearance.MergeData( ref appearance, ref requestedProps );

				if ( mgrSettings != null && mgrSettings.HasSelectedTabAppearance )
					mgrSettings.SelectedTabAppearance.MergeData( ref appearance, ref requestedProps );
			}

			// Merge in the normal (local closest) settings
			//
			if ( localSettings != null && localSettings.HasTabAppearance )
				localSettings.TabAppearance.MergeData( ref appearance, ref requestedProps );

			if ( parentSettings != null && parentSettings.HasTabAppearance )
				parentSettings.TabAppearance.MergeData( ref appearance, ref requestedProps );

			if ( mgrSettings != null && mgrSettings.HasTabAppearance )
				mgrSettings.TabAppearance.MergeData( ref appearance, ref requestedProps );

			// Merge in the general settings
			//
			if ( localSettings != null && localSettings.HasAppearance )
				localSettings.Appearance.MergeData( ref appearance, ref requestedProps );

			if ( parentSettings != null && parentSettings.HasAppearance )
				parentSettings.Appearance.MergeData( ref appearance, ref requestedProps );

			if ( mgrSettings != null && mgrSettings.HasAppearance )
				mgrSettings.Appearance.MergeData( ref appearance, ref requestedProps );

			// Leave default resolution for stuff other than tab appearances.
			//
			if ( !resolveDefaults )
				return;

			TabManagerBase tm = null;
			if ( this.pane != null && this.pane.Manager != null )
				tm = this.pane.Manager.GetOwningTabInfo( this.pane );

			// An active, pinned tab in an Office2003 tab manager, or one with no tab manager, gets
			// plain control colours. This happens before the general tab defaults below.
			if ( isActive && !this.pane.IsUnpinned )
			{
				if ( tm == null || ((ITabProvider)tm).Style == UltraWinTabs.TabStyle.Office2003 )
				{
					if ( ( requestedProps & AppearancePropFlags.BackColor ) != 0 &&
						!appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
					{
						appearance.BackColor = SystemColors.Control;
						requestedProps &= ~AppearancePropFlags.BackColor;
					}
                    
					if ( ( requestedProps & AppearancePropFlags.ForeColor ) != 0 &&
						!appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) )
					{
						appearance.ForeColor = SystemColors.ControlText;
						requestedProps &= ~AppearancePropFlags.ForeColor;
					}

					if ( ( requestedProps & AppearancePropFlags.BorderColor ) != 0 &&
						!appearance.HasPropertyBeenSet( AppearancePropFlags.BorderColor ) )
					{
						appearance.BorderColor = SystemColors.ControlDark;
						requestedProps &= ~AppearancePropFlags.BorderColor;
					}

					if ( ( requestedProps & AppearancePropFlags.BorderColor3DBase ) != 0 &&
						!appearance.HasPropertyBeenSet( AppearancePropFlags.BorderColor3DBase ) )
					{
						appearance.BorderColor3DBase = SystemColors.Control;
						requestedProps &= ~AppearancePropFlags.BorderColor3DBase;
					}
				}
			}

			if ( ( requestedProps & AppearancePropFlags.BackColor ) != 0 &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
			{
				// Selected and unpinned tabs get Control. Other tabs are transparent under
				// Office2003 and Control under any other style.
				if ( isSelected || this.pane.IsUnpinned )
					appearance.BackColor = SystemColors.Control;
				else
				{
					// Use Transparent color so we can pick up the dock window's area color which will
					// be rendered under the tab area when office2003 style is used.
					//
					appearance.BackColor = tm != null && ( ((ITabProvider)tm).Style == UltraWinTabs.TabStyle.Office2003 ) ?
						Color.Transparent : 	SystemColors.Control;
				}

				requestedProps &= ~AppearancePropFlags.BackColor;
			}

			if ( ( requestedProps & AppearancePropFlags.ForeColor ) != 0 &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) )
			{
                // Text colour for a pinned tab that is not selected depends on the tab style:
                // ControlDark for Office2003 and VisualStudio2005, ControlText for the rest.
                // Selected tabs, unpinned tabs and tabs with no tab manager always get
                // ControlText.
                if ( tm != null && !this.pane.IsUnpinned && !isSelected )
                {
                    switch ( ((ITabProvider)tm).Style )
                    {
                        case Infragistics.Win.UltraWinTabs.TabStyle.Office2003:
                            // Non-selected tabs use the SystemColors.ControlDark color.
                            Color controlFgColor = SystemColors.ControlDark;
                            float lightness = controlFgColor.GetBrightness() * 0.8F;
                            Color lightenedColor = XPItemColor.ColorFromHLS(controlFgColor.GetHue(), System.Math.Max(lightness, 0), controlFgColor.GetSaturation());

                            appearance.ForeColor = controlFgColor;
                            break;
                        case Infragistics.Win.UltraWinTabs.TabStyle.Default:
                        default:
                            appearance.ForeColor = System.Drawing.SystemColors.ControlText;
                            break;
                        case Infragistics.Win.UltraWinTabs.TabStyle.VisualStudio2005:
                            appearance.ForeColor = System.Drawing.SystemColors.ControlDark;
                            break;
                    }

                }
                else
                {
                    appearance.ForeColor = SystemColors.ControlText;
                }
                
                requestedProps &= ~AppearancePropFlags.ForeColor;
			}

			if ( ( requestedProps & AppearancePropFlags.BorderColor ) != 0 &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.BorderColor ) )
			{
				appearance.BorderColor = SystemColors.ControlDark;
				requestedProps &= ~AppearancePropFlags.BorderColor;
			}

			if ( ( requestedProps & AppearancePropFlags.BorderColor3DBase ) != 0 &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.BorderColor3DBase ) )
			{
				// This mirrors BackColor when one is set, which is always the case here if
				// BackColor was requested. A tab that neither set nor requested BackColor gets
				// ControlLight.
				appearance.BorderColor3DBase = appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor )
					? appearance.BackColor : SystemColors.ControlLight;
				requestedProps &= ~AppearancePropFlags.BorderColor3DBase;
			}

			if ( ( requestedProps & AppearancePropFlags.TextHAlign ) != 0 &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.TextHAlign ) )
			{
				// Tab text defaults to centred, while the tab image sits at the left.
				appearance.TextHAlign = HAlign.Center;
				requestedProps &= ~AppearancePropFlags.TextHAlign;
			}

			if ( ( requestedProps & AppearancePropFlags.TextVAlign ) != 0 &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.TextVAlign ) )
			{
				appearance.TextVAlign = VAlign.Middle;
				requestedProps &= ~AppearancePropFlags.TextVAlign;
			}

			if ( ( requestedProps & AppearancePropFlags.ImageHAlign ) != 0 &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.ImageHAlign ) )
			{
				appearance.ImageHAlign = HAlign.Left;
				requestedProps &= ~AppearancePropFlags.ImageHAlign;
			}

			if ( ( requestedProps & AppearancePropFlags.ImageVAlign ) != 0 &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.ImageVAlign ) )
			{
				appearance.ImageVAlign = VAlign.Middle;
				requestedProps &= ~AppearancePropFlags.ImageVAlign;
			}

			// Remaining requested properties fall back to the shared defaults, such as word
			// trimming.
			this.ResolveRemainingDefaults( ref appearance, ref requestedProps );
		}

		/// <summary>
		/// Resolves the AppearanceData to use for rendering the pane.
		/// </summary>
		internal void ResolveSlidingGroupAppearance( ref AppearanceData appearance, 
			ref AppearancePropFlags requestedProps )
		{
			if ( this.pane == null || this.pane.Disposed )
				return;
			
			bool isActive = this.pane.IsActive;
			bool isHot = this.pane.IsHotTracking( HotTrackPaneArea.SlidingGroup );

			TabManagerBase tm = null;
			// The owning tab manager decides selection, so a pane outside any tab manager cannot
			// take its selected appearance.
			if ( this.pane != null && this.pane.Manager != null )
				tm = this.pane.Manager.GetOwningTabInfo( this.pane );

			// A sliding group counts as selected when its owning tab manager has it as the
			// selected item. With no tab manager it is never selected.
			bool isSelected = tm != null && tm.SelectedTabItem == this.pane;

			this.ResolveSlidingGroupAppearance( ref appearance, ref requestedProps, 
				isActive, isHot, isSelected );
		}

		/// <summary>
		/// Resolves the AppearanceData to use for rendering the pane.
		/// </summary>
		internal void ResolveSlidingGroupAppearance( ref AppearanceData appearance, 
			ref AppearancePropFlags requestedProps, bool isActive,
			bool isHot, bool isSelected )
		{
			// Values are set with higher precedence earlier
			//
			PaneSettings localSettings = this.pane.HasSettings ? this.pane.Settings : null;
			PaneSettings parentSettings = this.pane.Parent != null && this.pane.Parent.HasDefaultPaneSettings ? this.pane.Parent.DefaultPaneSettings : null;
			PaneSettings mgrSettings = this.pane.Manager != null && this.pane.Manager.HasDefaultPaneSettings ? this.pane.Manager.DefaultPaneSettings : null;

			// Unlike tabs, active and selected states are not tied together here. An active
			// sliding group that is not selected still merges its active appearance.
			if ( null != this.pane.Manager && !this.pane.Manager.HotTracking )
				isHot = false;

			// Merge in the hot tracking settings, if we have them and are hot tracking
			//
			if ( isHot )
			{
				if ( localSettings != null && localSettings.HasHotTrackingSlidingGroupAppearance )
					localSettings.HotTrackingSlidingGroupAppearance.MergeData( ref appearance, ref requestedProps );

				if ( parentSettings != null && parentSettings.HasHotTrackingSlidingGroupAppearance )
					parentSettings.HotTrackingSlidingGroupAppearance.MergeData( ref appearance, ref requestedProps );

				if ( mgrSettings != null && mgrSettings.HasHotTrackingSlidingGroupAppearance )
					mgrSettings.HotTrackingSlidingGroupAppearance.MergeData( ref appearance, ref requestedProps );
			}

			// Merge in the active settings, if we have them and are active
			//
			if ( isActive )
			{
				if ( localSettings != null && localSettings.HasActiveSlidingGroupAppearance )
					localSettings.ActiveSlidingGroupAppearance.MergeData( ref appearance, ref requestedProps );

				if ( parentSettings != null && parentSettings.HasActiveSlidingGroupAppearance )
					parentSettings.ActiveSlidingGroupAppearance.MergeData( ref appearance, ref requestedProps );

				if ( mgrSettings != null && mgrSettings.HasActiveSlidingGroupAppearance )
					mgrSettings.ActiveSlidingGroupAppearance.MergeData( ref appearance, ref requestedProps );
			}

			// Merge in the selected settings, if we have them and are selected
			//
			if ( isSelected )
			{
				if ( localSettings != null && localSettings.HasSelectedSlidingGroupAppearance )
					localSettings.SelectedSlidingGroupAppearance.MergeData( ref appearance, ref requestedProps );

				if ( parentSettings != null && parentSettings.HasSelectedSlidingGroupAppearance )
					parentSettings.SelectedSlidingGroupAppearance.MergeData( ref appearance, ref requestedProps );

				if ( mgrSettings != null && mgrSettings.HasSelectedSlidingGroupAppearance )
					mgrSettings.SelectedSlidingGroupAppearance.MergeData( ref appearance, ref requestedProps );
			}

			// Merge in the normal (local closest) settings
			//
			if ( localSettings != null && localSettings.HasSlidingGroupAppearance )
				localSettings.SlidingGroupAppearance.MergeData( ref appearance, ref requestedProps );

			if ( parentSettings != null && parentSettings.HasSlidingGroupAppearance )
				parentSettings.SlidingGroupAppearance.MergeData( ref appearance, ref requestedProps );

			if ( mgrSettings != null && mgrSettings.HasSlidingGroupAppearance )
				mgrSettings.SlidingGroupAppearance.MergeData( ref appearance, ref requestedProps );

			// Merge in the general settings
			//
			if ( localSettings != null && localSettings.HasAppearance )
				localSettings.Appearance.MergeData( ref appearance, ref requestedProps );

			if ( parentSettings != null && parentSettings.HasAppearance )
				parentSettings.Appearance.MergeData( ref appearance, ref requestedProps );

			if ( mgrSettings != null && mgrSettings.HasAppearance )
				mgrSettings.Appearance.MergeData( ref appearance, ref requestedProps );

			// Apply defaults if any properties are left.
			//

			if ( ( requestedProps & AppearancePropFlags.TextHAlign ) != 0 &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.TextHAlign ) )
			{
				appearance.TextHAlign = HAlign.Center;
				requestedProps &= ~AppearancePropFlags.TextHAlign;
			}

			if ( ( requestedProps & AppearancePropFlags.TextVAlign ) != 0 &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.TextVAlign ) )
			{
				appearance.TextVAlign = VAlign.Middle;
				requestedProps &= ~AppearancePropFlags.TextVAlign;
			}

			ResolveRemainingDefaults( ref appearance, ref requestedProps );
		}



	}
}
