/*
 * Supplies the screen elements a dock manager uses to draw and drive its panes, plus a design-time
 * help dialog. PaneUIElement is bound to one pane by Initialize, which also stores it as the
 * PrimaryContext. On each layout it carves its area into a caption or sliding-group strip and a
 * control area, creating those children lazily. PaneSlidingGroupUIElement looks its pane up
 * through GetContext and forwards hover, click, double-click and press to the pane, the dock
 * manager and its drag manager. PaneSplitterUIElement holds two sibling panes and lets their
 * DockableGroupPane compute and apply each drag.
 */
using System;
using System.Globalization;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Security.Permissions;
using System.Windows.Forms;

using Infragistics.Shared;
using Infragistics.Win;
using SR = Infragistics.Shared.SR;

namespace Infragistics.Win.UltraWinDock
{
	#region PaneSlidingGroupUIElement Class
	/// <summary>
	/// PaneSlidingGroupUIElement class.
	/// </summary>
	public class PaneSlidingGroupUIElement : ImageAndTextButtonUIElement
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="PaneSlidingGroupUIElement"/> class.
		/// </summary>
		/// <param name="parent"></param>
		public PaneSlidingGroupUIElement( UIElement parent ) : base( parent )
		{
			// Turned on so that CharactersRendered is kept up to date; OnMouseHover compares it
			// with the text length to detect a truncated label.
			base.ImageAndTextElement.TextElement.TrackCharactersRendered = true;
		}
		#region WantsMouseHoverNotification
		/// <summary>
		/// Returns true to indicate that the element 
		/// wants mouse hover notification.
		/// </summary>
		protected override bool WantsMouseHoverNotification
		{
			get
			{
				return true;
			}
		}
		#endregion WantsMouseHoverNotification

		#region Pane
		/// <summary>
		/// Gets the associated pane.
		/// </summary>
		public DockablePaneBase Pane
		{
			// Asks the element chain for a DockablePaneBase context; the as-cast yields null when
			// none is found, and every member below checks for that.
			get { return this.GetContext( typeof( DockablePaneBase ), true ) as DockablePaneBase; }
		}
		#endregion Pane

		#region DockManager
		private UltraDockManager DockManager
		{
			// Null whenever the owning control is not an UltraDockManager.
			get { return this.ControlElement.UltraControl as UltraDockManager; }
		}
		#endregion DockManager

		#region ButtonStyle
		/// <summary>
		/// Gets the button style.
		/// </summary>
		public override UIElementButtonStyle ButtonStyle
		{
			get 
			{
				// Falls back to the base style at each missing link (no pane, or no parent group
				// settings); otherwise the parent group's sliding group style is used.
				DockablePaneBase pane = this.Pane;
				if ( pane == null )
					return base.ButtonStyle;

				GroupSettingsResolved groupSettings = pane.ParentGroupSettingsResolved;
				if ( groupSettings == null )
					return base.ButtonStyle;

				return groupSettings.SlidingGroupButtonStyle;
			}
		}
		#endregion ButtonStyle

		#region OnMouseHover
		/// <summary>
		/// Occurs when the mouse hovers over the element.
		/// </summary>
		protected override void OnMouseHover()
		{
			UltraDockManager manager = this.DockManager;
			DockablePaneBase pane = this.Pane;
			if ( manager != null && pane != null )
			{
				// The pane's own tooltip caption wins; only when it is null or empty does the
				// element consider its own text.
				string tip = pane.ToolTipCaption;
				if ( tip == null || tip.Length == 0 )
				{
					TextUIElementBase text = this.ImageAndTextElement.TextElement;
					// The full text becomes the tip only when it was cut off: with 20 characters
					// of text and 12 rendered the tip is the text, but with all 20 rendered the
					// tip stays empty.
					if ( text.Text != null && text.Text.Length > text.CharactersRendered )
						tip = text.Text;
				}
				manager.ShowToolTip( this, tip, false );
			}
			base.OnMouseHover();
		}

		#endregion OnMouseHover

		#region InitAppearance
		/// <summary>
		/// Initialize the button element UIElementButtonStyle
		/// </summary>
		/// <param name="appearance">AppearanceData structure</param>
		/// <param name="requestedProps">AppearancePropFlags externaly setting the requested properties</param>
		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			DockablePaneBase pane = this.Pane;
			if ( pane != null )
			{
				// Keeps the element text in step with the pane text, using a case-sensitive
				// current-culture compare and assigning only when they differ.
				if ( string.Compare( pane.Text, this.Text, false, CultureInfo.CurrentCulture ) != 0 )
					this.Text = pane.Text;
				// The pane's sliding group appearance is resolved before the base call, so it is
				// applied ahead of the base element's defaults.
				pane.SettingsResolved.ResolveSlidingGroupAppearance( ref appearance, ref requestedProps );
			}
			base.InitAppearance( ref appearance, ref requestedProps );
		}
		#endregion InitAppearance

		#region OnClick
		/// <summary>
		/// Occurs when an element is clicked.
		/// </summary>
		protected override void OnClick()
		{
			// Only a left-button click selects the pane's tab; control panes are also activated so
			// their content becomes the active pane.
			if ( base.leftButtonDown )
			{
				DockablePaneBase pane = this.Pane;
				if ( pane != null )
				{
					pane.IsSelectedTab = true;

					DockableControlPane controlPane = pane as DockableControlPane;
					if ( controlPane != null )
						controlPane.Activate();
				}
			}

			base.OnClick();
		}
		#endregion OnClick

		#region CanClickButton
		/// <summary>
		/// Gets flag indicating if the element can be clicked.
		/// </summary>
		protected override bool CanClickButton
		{
			get 
			{
				DockablePaneBase pane = this.Pane;
				// Clickable only when the pane has a parent and that parent has at least one
				// visible pane.
				return ( pane != null && pane.Parent != null && pane.Parent.Panes.GetVisibleCount() > 0 );
			}
		}
		#endregion CanClickButton

		#region OnDoubleClick
		/// <summary>
		/// Called when the element is double clicked (if the double click action
		/// is ToggleDockedState, the docked state of the pane is toggled).
		/// </summary>
		/// <param name="adjustableArea">Indicates the mouse is over an adjustable area.</param>
		protected override void OnDoubleClick( bool adjustableArea )
		{
			// The base handler always runs first; the dock state toggles only for a left-button
			// double-click and only when the resolved action is ToggleDockedState.
			base.OnDoubleClick( adjustableArea );

			DockablePaneBase pane = this.Pane;
			if ( pane == null || base.leftButtonDown == false )
				return;

			if ( pane.SettingsResolved.DoubleClickAction == PaneDoubleClickAction.ToggleDockedState )
				pane.ToggleDockState();
		}
		#endregion OnDoubleClick

		#region OnMouseDown
		/// <summary>
		/// Occurs when the left mouse button is pressed.
		/// </summary>
		/// <param name="e"></param>
		/// <param name="adjustableArea"></param>
		/// <param name="captureMouseForElement"></param>
		protected override bool OnMouseDown( MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement )
		{
			// A left press on a pinned pane, or with no pane found, is offered to the drag manager
			// first; if it takes the press the base handler is skipped and true is returned.
			if ( ( e.Button & MouseButtons.Left ) == MouseButtons.Left )
			{
				DockablePaneBase pane = this.Pane;
				if ( pane == null || pane.IsUnpinned == false )
				{
					if ( DockManager.DragManager.ProcessMouseDown( this, e ) )
						return true;
				}
			}

			return base.OnMouseDown( e, adjustableArea, ref captureMouseForElement );
		}
		#endregion OnMouseDown




	}
	#endregion PaneSlidingGroupUIElement Class

	#region PaneSplitterUIElement Class
	/// <summary>
	/// PaneSplitterUIElement Class
	/// </summary>
	public class PaneSplitterUIElement : PaneSplitterUIElementBase
	{
		/// <summary>
		/// Set together by Initialize: both non-null, distinct, and children of the same parent.
		/// </summary>
		private DockablePaneBase paneBefore = null;
		private DockablePaneBase paneAfter  = null;

		#region Constructor
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="parent"></param>
		/// <param name="verticalSplit"></param>
		/// <param name="paneBefore"></param>
		/// <param name="paneAfter"></param>
		public PaneSplitterUIElement( UIElement parent, bool verticalSplit,
			DockablePaneBase paneBefore, DockablePaneBase paneAfter )
			: base( parent, verticalSplit )
		{
			this.Initialize( paneBefore, paneAfter );
		}
		#endregion Constructor

		#region PaneBefore
		/// <summary>
		/// Gets the pane before the splitter.
		/// </summary>
		public DockablePaneBase PaneBefore
		{
			get { return this.paneBefore; }
		}
		#endregion PaneBefore

		#region PaneAfter
		/// <summary>
		/// Gets the pane after the splitter.
		/// </summary>
		public DockablePaneBase PaneAfter
		{
			get { return this.paneAfter; }
		}
		#endregion PaneAfter

		#region GroupPane
		/// <summary>
		/// Gets the associated group pane.
		/// </summary>
		public DockableGroupPane GroupPane
		{
			get { return this.GetContext( typeof( DockableGroupPane ) ) as DockableGroupPane; }
		}
		#endregion GroupPane

		#region Panes
		/// <summary>
		/// Gets the list of panes associated with this splitter.
		/// </summary>
		protected override DockablePaneBase[] Panes
		{
			get 
			{
				// A new two-element array is built on each call, always in before/after order.
				DockablePaneBase[] array = new DockablePaneBase[2];
				array[0] = this.PaneBefore;
				array[1] = this.PaneAfter;
				return array;
			}
		}
		#endregion Panes

		#region Initialize
		/// <summary>
		/// All three checks run before either field is assigned, so a rejected pair leaves the
		/// element holding its previous panes.
		/// </summary>
		internal void Initialize( DockablePaneBase paneBefore, DockablePaneBase paneAfter )
		{
			if ( paneBefore == null || paneAfter == null )
				throw new ArgumentNullException( SR.GetString("LE_V2_Exception_39") );
			if ( paneBefore == paneAfter )
				throw new ArgumentException( SR.GetString("LE_V2_Exception_40") );
			if ( paneBefore.Parent != paneAfter.Parent )
				throw new NotSupportedException( SR.GetString("LE_V2_Exception_41") );

			this.paneAfter = paneAfter;
			this.paneBefore = paneBefore;
		}
		#endregion Initialize

		#region GetAdjustmentRange
		/// <summary>
		/// Gets the range of adjustment.
		/// </summary>
		/// <param name="point"></param>
		/// <param name="range"></param>
		public override void GetAdjustmentRange( Point point, out UIElementAdjustmentRangeParams range )
		{
			// The base fills the defaults, then the group pane computes how far the bar may travel
			// for this pair of panes.
			base.GetAdjustmentRange( point, out range );

			Rectangle bounds = this.Rect;
			DockableGroupPane groupPane = this.GroupPane;

			int minDelta, maxDelta;
			groupPane.GetSplitterRange( this.paneBefore, this.paneAfter, out minDelta, out maxDelta );
			// For a vertical bar minDelta becomes the farthest move left and maxDelta the farthest
			// move right, with the bar as wide as the element; a horizontal bar maps them to up
			// and down and uses the element height.
			if ( this.IsVerticalSplitterBar )
			{
				range.leftRightAdjustmentBar.Width = bounds.Width;
				range.maxDeltaLeft = minDelta;
				range.maxDeltaRight = maxDelta;
			}
			else
			{
				range.upDownAdjustmentBar.Height = bounds.Height;
				range.maxDeltaUp = minDelta;
				range.maxDeltaDown = maxDelta;
			}
		}
		#endregion GetAdjustmentRange

		#region ApplyAdjustment
		/// <summary>
		/// Applies the resize. 
		/// </summary>
		/// <param name="delta"></param>
		public override void ApplyAdjustment( Point delta )
		{
			DockableGroupPane groupPane = this.GroupPane;
			if ( groupPane == null )
				return;

			// The group pane resizes the two panes first; child elements are then marked dirty so
			// the next layout pass uses the new sizes.
			groupPane.SplitterBarMoved( this.PaneBefore, this.PaneAfter, delta );

			base.ApplyAdjustment( delta );

			if ( this.ControlElement != null )
				this.ControlElement.DirtyChildElements();
		}
		#endregion ApplyAdjustment

		#region Adjustable
		///	<summary>
		///	Returns a boolean indicating if this element can be adjusted.
		///	</summary>
		public override bool Adjustable
		{
			get
			{
				DockableGroupPane groupPane = this.GroupPane;
				if ( groupPane == null )
					return false;

				// if any of the panes is minimized, maximized, don't allow adjustment
				// since the area taken by the pane will be 0.
				if (	this.PaneAfter.MinimizedResolved ||
					this.PaneAfter.MaximizedResolved ||
					this.PaneBefore.MinimizedResolved ||
					this.PaneBefore.MaximizedResolved )
				{
					return false;
				}

                // Only an explicit False on either pane blocks resizing; Default and True both
                // fall through to the base check.
                if (this.PaneBefore.SettingsResolved.AllowResize == DefaultableBoolean.False || 
                    this.PaneAfter.SettingsResolved.AllowResize == DefaultableBoolean.False)
                {
                    return false;
                }

				return base.Adjustable;
			}
		}
		#endregion Adjustable

		#region OnDoubleClick
		/// <summary>
		/// Fires the Splitter Bar Double Clicked event.
		/// </summary>
		/// <param name="adjustableArea">Indicates the mouse is over an adjustable area.</param>
		protected override void OnDoubleClick( bool adjustableArea )
		{
			DockableGroupPane groupPane = this.GroupPane;
			if ( groupPane != null && groupPane.Manager != null )
			{
				// The event args carry both panes in before/after order, and the event fires
				// before the base handler runs.
				PanesEventArgs args = new PanesEventArgs( new DockablePaneBase[] { this.PaneBefore, this.PaneAfter } );

				// fire the DoubleClick event
				groupPane.Manager.FireEvent( DockManagerEventIds.DoubleClickSplitterBar, args );
			}

			base.OnDoubleClick( adjustableArea );
		}
		#endregion OnDoubleClick
	}
	#endregion //PaneSplitterUIElement Class

	#region PaneUIElement Class
	/// <summary>
	/// This element represents a pane and is a container for the caption or
	/// sliding group element and the control area element.
	/// </summary>
	public class PaneUIElement : UIElement
	{
		#region Private variables

		/// <summary>
		/// Children are created on first use and reused on every later layout, so their settings
		/// carry over between passes.
		/// </summary>
		private PaneSlidingGroupUIElement slidingGroupElement = null;
		private PaneCaptionUIElement captionElement = null;
		private PaneControlAreaUIElement controlAreaElement = null;
		private DockablePaneBase pane = null;

		#endregion Private variables

		#region Constructor
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="parent"></param>
		public PaneUIElement( UIElement parent )
			: base( parent )
		{
		}
		#endregion Constructor

		#region SlidingGroupElement
		/// <summary>
		/// Gets the pane sliding group element.
		/// </summary>
		private PaneSlidingGroupUIElement SlidingGroupElement
		{
			get
			{
				if ( null == this.slidingGroupElement )
					this.slidingGroupElement = new PaneSlidingGroupUIElement( this );
				return this.slidingGroupElement;
			}
		}
		#endregion SlidingGroupElement

		#region CaptionElement
		/// <summary>
		/// Gets the pane caption element.
		/// </summary>
		private PaneCaptionUIElement CaptionElement
		{
			get
			{
				if ( null == this.captionElement )
					this.captionElement = new PaneCaptionUIElement( this );
				return this.captionElement;
			}
		}
		#endregion CaptionElement

		#region ControlAreaElement
		/// <summary>
		/// Gets the pane control area. 
		/// </summary>
		private PaneControlAreaUIElement ControlAreaElement
		{
			get
			{
				if ( null == this.controlAreaElement )
					this.controlAreaElement = new PaneControlAreaUIElement( this );
				return this.controlAreaElement;
			}
		}
		#endregion ControlAreaElement

		#region Pane
		/// <summary>
		/// Gets the associated pane.
		/// </summary>
		public DockablePaneBase Pane
		{
			get { return this.pane; }
		}
		#endregion Pane

		#region Initialize
		/// <summary>
		/// Initializes the element with the specified pane.
		/// </summary>
		/// <param name="pane"></param>
		internal void Initialize( DockablePaneBase pane )
		{
			// Storing the pane as PrimaryContext makes it available to context lookups made from
			// the child elements.
			this.pane = pane;

			this.PrimaryContext = pane;
		}
		#endregion Initialize

		#region PositionChildElements
		/// <summary>
		/// Positions child elements.
		/// </summary>
		protected override void PositionChildElements()
		{
			// clear the previous elements
			//
			this.ChildElements.Clear( );

			// Children were cleared above, so with no pane or manager the element is left empty.
			DockablePaneBase pane = this.Pane;
			if ( pane == null || pane.Manager == null )
				return;

			Rectangle workRect = this.RectInsideBorders;
			// With no usable area the pane's controls are hidden and no children are added.
			if ( workRect.Width <= 0 || workRect.Height <= 0 )
			{
				pane.HideControls();
				return;
			}

			this.PositionPaneElements( workRect, pane, null );
		}
		#endregion PositionChildElements

		#region PositionPaneElements
		private void PositionPaneElements( Rectangle workRect, DockablePaneBase pane, UIElementsCollection oldElements )
		{
			// A caption or sliding-group strip is laid out only when ShowCaption resolves to True;
			// otherwise the control area gets the whole rectangle.
			bool showCaption = pane.SettingsResolved.ShowCaption == DefaultableBoolean.True;

			if ( showCaption )
			{
				GroupSettingsResolved groupSettingsResolved = pane.ParentGroupSettingsResolved;

				bool isSlidingGroup = pane.PaneStyle == ChildPaneStyle.SlidingGroup;

				Location location;
				bool vertical;
				// A sliding group header goes on the left when its button is vertical and on top
				// otherwise; a normal caption uses the pane's own location and orientation.
				if ( isSlidingGroup )
				{
					vertical = pane.HasVerticalSlidingGroupButton;
					location = vertical ? Location.Left : Location.Top;
				}
				else
				{
					location = pane.CaptionLocation;
					vertical = pane.HasVerticalCaption;
				}

				// Only the strip's thickness is taken from the metrics; the switch below stretches
				// its length to the work rectangle.
				Size captionSize;
				if ( isSlidingGroup )
					captionSize = pane.Metrics.SlidingGroupSize;
				else
					captionSize = pane.Metrics.CaptionSize;

				// Appearance is resolved here only so that its image can be handed to the strip
				// before it is placed.
				AppearanceData appData = new AppearanceData();
				AppearancePropFlags requestedProps = AppearancePropFlags.All;

				if ( isSlidingGroup )
					pane.SettingsResolved.ResolveSlidingGroupAppearance( ref appData, ref requestedProps, false, false, false );
				else
					pane.SettingsResolved.ResolveCaptionAppearance( ref appData, ref requestedProps, false, false );

				// recyle the image in case it changed
				Image image = appData.GetImage( pane.Manager.ImageList );
				ImageAndTextUIElement imageAndTextUIElement;

				if ( isSlidingGroup )
				{
					this.SlidingGroupElement.Image = image;
					imageAndTextUIElement = this.SlidingGroupElement.ImageAndTextElement;
				}
				else
				{
					this.CaptionElement.ImageAndTextElement.Image = image;
					imageAndTextUIElement = this.CaptionElement.ImageAndTextElement;
				}

				// Gives the image element the manager's color map table for the resolved image.
				imageAndTextUIElement.ImageElement.ColorMaps = pane.Manager.GetImageColorMapTable( appData.Image );

				Point offset;

                // The strip is cut from one side of workRect, and what remains goes to the control
                // area. For workRect (0,0,200,300) and height 20, Top puts the strip at (0,0) with
                // size 200x20 and leaves (0,20,200,280). For Right with width 20, the strip starts
                // at (180,0) with size 20x300 and workRect becomes 180 wide. Unknown values are
                // treated as Top.
                switch( location )
                {
                    case Location.Top:
                    default:
                        offset = workRect.Location;
                        captionSize.Width = workRect.Width;
                        workRect.Height -= captionSize.Height;
                        workRect.Y += captionSize.Height;
                        break;
                    case Location.Bottom:
                        offset = new Point( workRect.X, workRect.Bottom - captionSize.Height );
                        captionSize.Width = workRect.Width;
                        workRect.Height -= captionSize.Height;
                        break;
                    case Location.Left:
                        offset = workRect.Location;
                        captionSize.Height = workRect.Height;
                        workRect.Width -= captionSize.Width;
                        workRect.X += captionSize.Width;
                        break;
                    case Location.Right:
                        offset = new Point( workRect.Right - captionSize.Width, workRect.Y );
                        captionSize.Height = workRect.Height;
                        workRect.Width -= captionSize.Width;
                        break;
                }

                // Vertical strips also rotate their text; alignments are translated and text
                // placement is turned off for both kinds of strip.
                if ( isSlidingGroup )
                {
                    this.SlidingGroupElement.Vertical = vertical;
                    this.SlidingGroupElement.RotateText = vertical;
                    this.SlidingGroupElement.ImageAndTextElement.TranslateAlignments = true;
                    this.SlidingGroupElement.UseTextPlacement = false;
                    this.SlidingGroupElement.Rect = new Rectangle( offset, captionSize );
                    this.ChildElements.Add( this.SlidingGroupElement );
                }
                else
                {
                    this.CaptionElement.ImageAndTextElement.Vertical = vertical;
                    this.CaptionElement.ImageAndTextElement.RotateText = vertical;
                    this.CaptionElement.ImageAndTextElement.TranslateAlignments = true;
                    this.CaptionElement.ImageAndTextElement.UseTextPlacement = false;
                    this.CaptionElement.Rect = new Rectangle( offset, captionSize );
                    this.ChildElements.Add( this.CaptionElement );
                }
			}

			// The control area gets whatever remains of workRect and is added last.
			this.ControlAreaElement.Rect = workRect;

			this.ChildElements.Add( this.ControlAreaElement );
		}
		#endregion PositionPaneElements
	}
	#endregion PaneUIElement Class
}

namespace Infragistics.Win.UltraWinDock.Design
{
	#region QuickHelpForm Class
	/// <summary>
	/// Form used to display help information at design-time.
	/// </summary>
	public class QuickHelpForm : System.Windows.Forms.Form
	{
		/// <summary>
		/// Designer-created controls: a checkbox, an icon, six topic and body label pairs, and the
		/// OK button.
		/// </summary>
		private System.Windows.Forms.CheckBox checkBoxShowNextTime;
		private System.Windows.Forms.PictureBox pictureBox1;
		private System.Windows.Forms.Label labelTopic1;
		private System.Windows.Forms.Label labelBody1;
		private System.Windows.Forms.Button buttonOK;
		private System.Windows.Forms.Label labelBody2;
		private System.Windows.Forms.Label labelTopic2;
		private System.Windows.Forms.Label labelBody3;
		private System.Windows.Forms.Label labelTopic3;
		private System.Windows.Forms.Label labelBody4;
		private System.Windows.Forms.Label labelTopic4;
		private System.Windows.Forms.Label labelBody5;
		private System.Windows.Forms.Label labelTopic5;
		private System.Windows.Forms.Label labelBody6;
		private System.Windows.Forms.Label labelTopic6;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		#region Constructor

		/// <summary>
		/// Constructs a new instance of <see cref="QuickHelpForm"/>
		/// </summary>
		public QuickHelpForm()
		{
			// The localized captions must run after InitializeComponent, or the designer's
			// built-in texts would remain; several labels get their text only from the resources.
			InitializeComponent();
			this.InitializeLocalizedCaptions();
		}

		#endregion // Constructor
	
		#region Dispose()
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Only the components container is disposed here; the child controls are handled by
			// the base Form disposal.
			if( disposing )
			{
				if( components != null )
					components.Dispose();
			}
			base.Dispose( disposing );
		}
		#endregion Dispose()

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(QuickHelpForm));
			this.checkBoxShowNextTime = new System.Windows.Forms.CheckBox();
			this.pictureBox1 = new System.Windows.Forms.PictureBox();
			this.labelTopic1 = new System.Windows.Forms.Label();
			this.labelBody1 = new System.Windows.Forms.Label();
			this.labelBody2 = new System.Windows.Forms.Label();
			this.labelTopic2 = new System.Windows.Forms.Label();
			this.labelBody3 = new System.Windows.Forms.Label();
			this.labelTopic3 = new System.Windows.Forms.Label();
			this.labelBody4 = new System.Windows.Forms.Label();
			this.labelTopic4 = new System.Windows.Forms.Label();
			this.labelBody5 = new System.Windows.Forms.Label();
			this.labelTopic5 = new System.Windows.Forms.Label();
			this.buttonOK = new System.Windows.Forms.Button();
			this.labelBody6 = new System.Windows.Forms.Label();
			this.labelTopic6 = new System.Windows.Forms.Label();
			this.SuspendLayout();
			// 
			// checkBoxShowNextTime
			// 
			this.checkBoxShowNextTime.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
				| System.Windows.Forms.AnchorStyles.Right)));
			this.checkBoxShowNextTime.Checked = true;
			this.checkBoxShowNextTime.CheckState = System.Windows.Forms.CheckState.Checked;
			this.checkBoxShowNextTime.Location = new System.Drawing.Point(16, 324);
			this.checkBoxShowNextTime.Name = "checkBoxShowNextTime";
			this.checkBoxShowNextTime.Size = new System.Drawing.Size(288, 32);
			this.checkBoxShowNextTime.TabIndex = 0;
			this.checkBoxShowNextTime.Text = "Show this dialog when a new UltraDockManager component is created.";
			// 
			// pictureBox1
			// 
			this.pictureBox1.Image = ((System.Drawing.Bitmap)(resources.GetObject("pictureBox1.Image")));
			this.pictureBox1.Location = new System.Drawing.Point(8, 8);
			this.pictureBox1.Name = "pictureBox1";
			this.pictureBox1.Size = new System.Drawing.Size(32, 32);
			this.pictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
			this.pictureBox1.TabIndex = 1;
			this.pictureBox1.TabStop = false;
			// 
			// labelTopic1
			// 
			this.labelTopic1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
				| System.Windows.Forms.AnchorStyles.Right)));
			this.labelTopic1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.labelTopic1.Location = new System.Drawing.Point(56, 8);
			this.labelTopic1.Name = "labelTopic1";
			this.labelTopic1.Size = new System.Drawing.Size(514, 16);
			this.labelTopic1.TabIndex = 2;
			this.labelTopic1.Text = "Creating New Dockable Panes";
			// 
			// labelBody1
			// 
			this.labelBody1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
				| System.Windows.Forms.AnchorStyles.Right)));
			this.labelBody1.Location = new System.Drawing.Point(72, 24);
			this.labelBody1.Name = "labelBody1";
			this.labelBody1.Size = new System.Drawing.Size(498, 32);
			this.labelBody1.TabIndex = 3;
			this.labelBody1.Text = "Select the controls to group together, right click and select the \"Dock Controls" +
				"\" option on the context menu.";
			// 
			// labelBody2
			// 
			this.labelBody2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
				| System.Windows.Forms.AnchorStyles.Right)));
			this.labelBody2.Location = new System.Drawing.Point(72, 72);
			this.labelBody2.Name = "labelBody2";
			this.labelBody2.Size = new System.Drawing.Size(498, 32);
			this.labelBody2.TabIndex = 5;
			this.labelBody2.Text = "Once docked controls have been created, the panes may be dragged around by pressi" +
				"ng down on the caption, tab item or sliding group header of the pane. ";
			// 
			// labelTopic2
			// 
			this.labelTopic2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
				| System.Windows.Forms.AnchorStyles.Right)));
			this.labelTopic2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.labelTopic2.Location = new System.Drawing.Point(56, 56);
			this.labelTopic2.Name = "labelTopic2";
			this.labelTopic2.Size = new System.Drawing.Size(514, 16);
			this.labelTopic2.TabIndex = 4;
			// 
			// labelBody3
			// 
			this.labelBody3.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
				| System.Windows.Forms.AnchorStyles.Right)));
			this.labelBody3.Location = new System.Drawing.Point(72, 120);
			this.labelBody3.Name = "labelBody3";
			this.labelBody3.Size = new System.Drawing.Size(498, 32);
			this.labelBody3.TabIndex = 7;
			this.labelBody3.Text = "If the CTRL key is held down during the dragging of a pane, the drop location for" +
				" the pane will always be a floating window.";
			// 
			// labelTopic3
			// 
			this.labelTopic3.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
				| System.Windows.Forms.AnchorStyles.Right)));
			this.labelTopic3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.labelTopic3.Location = new System.Drawing.Point(56, 104);
			this.labelTopic3.Name = "labelTopic3";
			this.labelTopic3.Size = new System.Drawing.Size(514, 16);
			this.labelTopic3.TabIndex = 6;
			this.labelTopic3.Text = "Preventing Docking";
			// 
			// labelBody4
			// 
			this.labelBody4.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
				| System.Windows.Forms.AnchorStyles.Right)));
			this.labelBody4.Location = new System.Drawing.Point(72, 168);
			this.labelBody4.Name = "labelBody4";
			this.labelBody4.Size = new System.Drawing.Size(498, 32);
			this.labelBody4.TabIndex = 9;
			// 
			// labelTopic4
			// 
			this.labelTopic4.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
				| System.Windows.Forms.AnchorStyles.Right)));
			this.labelTopic4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.labelTopic4.Location = new System.Drawing.Point(56, 152);
			this.labelTopic4.Name = "labelTopic4";
			this.labelTopic4.Size = new System.Drawing.Size(514, 16);
			this.labelTopic4.TabIndex = 8;
			// 
			// labelBody5
			// 
			this.labelBody5.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
				| System.Windows.Forms.AnchorStyles.Right)));
			this.labelBody5.Location = new System.Drawing.Point(72, 216);
			this.labelBody5.Name = "labelBody5";
			this.labelBody5.Size = new System.Drawing.Size(498, 44);
			this.labelBody5.TabIndex = 11;
			this.labelBody5.Text = "When a docked control is cut, deleted or dragged out of the dockable window, the " +
				"associated DockableControlPane is removed. A pane can also be undocked by right " +
				"clicking on the docked control and unchecking \"Dock Controls\" on the context me" +
				"nu.";
			// 
			// labelTopic5
			// 
			this.labelTopic5.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
				| System.Windows.Forms.AnchorStyles.Right)));
			this.labelTopic5.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.labelTopic5.Location = new System.Drawing.Point(56, 200);
			this.labelTopic5.Name = "labelTopic5";
			this.labelTopic5.Size = new System.Drawing.Size(514, 16);
			this.labelTopic5.TabIndex = 10;
			this.labelTopic5.Text = "Removing / Undocking Controls";
			// 
			// buttonOK
			// 
			this.buttonOK.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.buttonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.buttonOK.Location = new System.Drawing.Point(498, 332);
			this.buttonOK.Name = "buttonOK";
			this.buttonOK.Size = new System.Drawing.Size(72, 24);
			this.buttonOK.TabIndex = 12;
			this.buttonOK.Text = "&OK";
			// 
			// labelBody6
			// 
			this.labelBody6.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
				| System.Windows.Forms.AnchorStyles.Right)));
			this.labelBody6.Location = new System.Drawing.Point(72, 276);
			this.labelBody6.Name = "labelBody6";
			this.labelBody6.Size = new System.Drawing.Size(498, 40);
			this.labelBody6.TabIndex = 14;
			this.labelBody6.Text = "When a docked control is selected, an additional property tab in the Properties w" +
				"indow is displayed. This property tab displays the properties of the DockableCon" +
				"trolPane associated with the docked control.";
			// 
			// labelTopic6
			// 
			this.labelTopic6.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
				| System.Windows.Forms.AnchorStyles.Right)));
			this.labelTopic6.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.labelTopic6.Location = new System.Drawing.Point(56, 260);
			this.labelTopic6.Name = "labelTopic6";
			this.labelTopic6.Size = new System.Drawing.Size(514, 16);
			this.labelTopic6.TabIndex = 13;
			this.labelTopic6.Text = "Additional Property Tab For Setting Control Pane Properties";
			// 
			// QuickHelpForm
			// 
			this.AcceptButton = this.buttonOK;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(578, 364);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.labelBody6,
																		  this.labelTopic6,
																		  this.buttonOK,
																		  this.labelBody5,
																		  this.labelTopic5,
																		  this.labelBody4,
																		  this.labelTopic4,
																		  this.labelBody3,
																		  this.labelTopic3,
																		  this.labelBody2,
																		  this.labelTopic2,
																		  this.labelBody1,
																		  this.labelTopic1,
																		  this.pictureBox1,
																		  this.checkBoxShowNextTime});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "QuickHelpForm";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "QuickHelp - UltraDockManager";
			this.ResumeLayout(false);

		}
		#endregion Windows Form Designer generated code

		#region ShowDialogOnNextCreate

		/// <summary>
		/// Determines whether this dialog will be shown the next time a new <see cref="UltraDockManager"/> component is created.
		/// </summary>
		public bool ShowDialogOnNextCreate 
		{ 
			// Mirrors the checkbox, which InitializeComponent starts as checked.
			get { return this.checkBoxShowNextTime.Checked; }
			set { this.checkBoxShowNextTime.Checked = value; }
		}

		#endregion // ShowDialogOnNextCreate

		#region InitializeLocalizedCaptions

		private void InitializeLocalizedCaptions()
		{
			// Each caption is read from the string resources by key and replaces the text set by
			// the designer.
			this.checkBoxShowNextTime.Text = SR.GetString("QuickHelpDlgShowNextTime");

			this.Text = SR.GetString("QuickHelpDlgTitle"); 
			this.labelTopic1.Text = SR.GetString("QuickHelpDlgTopic1");
			this.labelBody1.Text = SR.GetString("QuickHelpDlgBody1");
			this.labelTopic2.Text = SR.GetString("QuickHelpDlgTopic2");
			this.labelBody2.Text = SR.GetString("QuickHelpDlgBody2");
			this.labelTopic3.Text = SR.GetString("QuickHelpDlgTopic3");
			this.labelBody3.Text = SR.GetString("QuickHelpDlgBody3");
			this.labelTopic4.Text = SR.GetString("QuickHelpDlgTopic4");
			this.labelBody4.Text = SR.GetString("QuickHelpDlgBody4");
			this.labelTopic5.Text = SR.GetString("QuickHelpDlgTopic5");
			this.labelBody5.Text = SR.GetString("QuickHelpDlgBody5");
			this.labelTopic6.Text = SR.GetString("QuickHelpDlgTopic6");
			this.labelBody6.Text = SR.GetString("QuickHelpDlgBody6");

			this.buttonOK.Text = SR.GetString("QuickHelpDlgOk");
		}

		#endregion // InitializeLocalizedCaptions
	}
	#endregion // QuickHelpForm Class
}
