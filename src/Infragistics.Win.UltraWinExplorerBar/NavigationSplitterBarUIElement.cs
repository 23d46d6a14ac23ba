namespace Infragistics.Win.UltraWinExplorerBar
{
	using System.Drawing;
	using System.Windows.Forms;
	
	/// <summary>
	/// UIElement for naviagtion splitter.
	/// </summary>
	public class NavigationSplitterBarUIElement : UIElement
	{
		/// <summary>
		/// Constructor. Infrastructure. Do not use.
		/// </summary>
		/// <param name="parent"></param>
		public NavigationSplitterBarUIElement(UIElement parent) : base(parent)
		{
		}

		/// <summary>
		/// Border sides of the element.
		/// </summary>
		public override Border3DSide BorderSides
		{
			get
			{
				// The Office2000 style gets a full border; the other styles get only a bottom
				// line.
				return ( this.ExplorerBar.IsViewStyleOffice2000 ? Border3DSide.All : Border3DSide.Bottom );
			}
		}

		/// <summary>
		/// Returns the style of the border to use when drawing element's borders.
		/// </summary>
		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				return UIElementBorderStyle.Solid;
			}
		}

		/// <summary>
		/// Overriden. Returns true.
		/// </summary>
		protected override bool ClipSelf
		{
			get
			{
				return true;
			}
		}

		/// <summary>
		/// Overriden. Returns Cursors.SizeNS cursor.
		/// </summary>
		public override System.Windows.Forms.Cursor Cursor
		{
			get
			{
				// There will be no sense in showing the resize cursor
				// when the containing explorer bar is disabled.
				// 
				return ! this.ExplorerBar.Enabled && ! this.ExplorerBar.IsDesignMode ? base.Cursor : Cursors.SizeNS;
			}
		}

		/// <summary>
		/// Draw border. Overriden.
		/// </summary>
		/// <param name="drawParams">UIEElementDrawParams params.</param>
		protected override void DrawForeground(ref UIElementDrawParams drawParams)
		{
			Rectangle rectInsideBorders = this.RectInsideBorders;
			
			// The brushes are created on every paint and disposed at the end of this method.
			Brush darkBrush		= Utilities.CreateSolidBrush( this.ExplorerBar.IsViewStyleOffice2003 ? Office2003Colors.OutlookNavPaneSplitterDarkSquare : SystemColors.ControlDarkDark );
			Brush lightBrush	= Utilities.CreateSolidBrush( this.ExplorerBar.IsViewStyleOffice2003 ? Office2003Colors.OutlookNavPaneSplitterLightSquare : SystemColors.ControlLightLight );
			Brush midBrush		= Utilities.CreateSolidBrush( this.ExplorerBar.IsViewStyleOffice2003 ? Office2003Colors.OutlookNavPaneSplitterMiddleSquare : SystemColors.Control );

			// Number of dots to draw and their location.
			//
			const int DotsWidth			= 2;
			const int DotsHeight		= 2;
			const int DotsContainerCnt	= 4;
			const int NumberOfDots		= 9;
			// Each dot takes a 4 pixel step, so nine dots span 36 pixels. A 100 pixel wide
			// interior starts the first dot 32 pixels in.
			const int DotsContainerWidth	= DotsContainerCnt * NumberOfDots;

			// Number of pixels from the left and top of the splitter
			// bar. +1 from the top so there is one pixel space from
			// the top inside the border.
			//
			int xPos = rectInsideBorders.X +
				( rectInsideBorders.Width - DotsContainerWidth ) / 2;
			// Dots sit one pixel below the top of the interior.
			int yPos = rectInsideBorders.Y + 1;

			for ( int i = 0; i < NumberOfDots; i++ )
			{
				// The light square goes one pixel down and right first. The dark square drawn over
				// it leaves light only on the lower right, and the shared pixel is then filled
				// with the middle colour.
				drawParams.Graphics.FillRectangle( lightBrush,
					xPos + 1, 
					yPos + 1,
					DotsWidth,
					DotsHeight );

				drawParams.Graphics.FillRectangle( darkBrush,
					xPos, 
					yPos,
					DotsWidth,
					DotsHeight );

				// Fill the middle intersection square.
				drawParams.Graphics.FillRectangle( midBrush,
					xPos + 1, 
					yPos + 1,
					1,
					1 );

				// Squares of 2 pixels plus the 1 pixel offset fit within the 4 pixel step, leaving
				// a gap between dots.
				xPos += DotsContainerCnt;
			}

			darkBrush.Dispose();
			lightBrush.Dispose();
			midBrush.Dispose();
		}

		/// <summary>
		/// Draws image background for the element. Does not raise the DrawBackColor event.
		/// </summary>
		/// <param name="drawParams">The draw params.</param>
		protected override void DrawImageBackground( ref UIElementDrawParams drawParams )
		{
			// Overriden so that no image background is drawn for the splitter bar.
		}

		/// <summary>
		/// Overriden. Called to initialize the appearance.
		/// </summary>
		/// <param name="appearance">The appearance object to resolve the properties onto.</param>
		/// <param name="requestedProps">List of properties that are being requested.</param>
		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps ) 
		{	
			// Initalize the appearance using the UltraExplorerBar's
			// ResolveNavigationSplitterAppearance method.
			//
			this.ExplorerBar.ResolveNavigationSplitterAppearance( ref appearance, ref requestedProps );
		}

		/// <summary>
		/// Called when the mouse button is pressed down when over the element.
		/// </summary>
		/// <param name="e">Specifies standard mouse event arguments.</param>
		/// <param name="adjustableArea">If false then this element is a non-resizable hot spot element, caption, statusarea, etc...</param>
		/// <param name="captureMouseForElement">If you need to capture the mouse and events come to the element you return, set this value to the element that you want events to go to.</param>
		/// <returns>True if the MouseDown was handled. To handle set captureMouseForElement to the element that should get the mouse events.</returns>
		protected override bool OnMouseDown( System.Windows.Forms.MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement )
		{
			// Shouldn't start the dragging if the bar is disabled.
			//
			if ( 0 != ( e.Button & MouseButtons.Left ) && this.ExplorerBar.Enabled )
			{
				// Capturing keeps move and up events coming to this element while dragging, even
				// outside its bounds.
				captureMouseForElement = this;
				this.ExplorerBar.OnDragSplitterBegin( );
				return true;
			}

			return base.OnMouseDown (e, adjustableArea, ref captureMouseForElement);
		}

		/// <summary>
		/// Handles the OnMouseMove event
		/// </summary>
		/// <param name="e">The MouseEventArgs</param>
		protected override void OnMouseMove(System.Windows.Forms.MouseEventArgs e)
		{
			// Shouldn't do anything if the bar is disabled.
			// 
			if ( this.ExplorerBar.DraggingSplitterBar && 0 != ( e.Button & MouseButtons.Left ) && this.ExplorerBar.Enabled )
			{
				this.ExplorerBar.OnDragSplitterMove( new Point( e.X, e.Y ) );
			}

			base.OnMouseMove(e);
		}

		/// <summary>
		/// Called when a mouse button is released.
		/// </summary>
		/// <param name="e">Specifies standard mouse event arguments.</param>
		/// <returns>True if the MouseUp was handled.</returns>
		protected override bool OnMouseUp(System.Windows.Forms.MouseEventArgs e)
		{
			// The drag is ended whether or not the bar is enabled, so the dragging state does not
			// stay set.
			if ( this.ExplorerBar.DraggingSplitterBar )
				this.ExplorerBar.OnDragSplitterEnd( );

			return base.OnMouseUp (e);
		}

		/// <summary>
		/// UltraExplorerbar this object belongs to.
		/// </summary>
		public UltraExplorerBar ExplorerBar
		{
			get
			{
				// This is null when the element's control is not an UltraExplorerBar; the other
				// members use it without a check.
				return this.Control as UltraExplorerBar;
			}
		}
	}
}
