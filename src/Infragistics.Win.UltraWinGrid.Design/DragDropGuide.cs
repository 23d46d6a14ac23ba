using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinGrid.Design
{	
	/// <summary>
	/// A DragWindow used for UltraWinGridBase drag and drop functionality
	/// </summary>
	internal class DragDropGuide : DragWindow
	{
		private const int	ARROW_TIP_HEIGHT	= 16;
		private const int	ARROW_TIP_WIDTH		= 15;


		private const int	ARROW_TAIL_WIDTH	= 20;
		private const int	ARROW_TAIL_HEIGHT	= 8;



		private DropLocation						dropLocation;
		private System.Drawing.Drawing2D.GraphicsPath	gpLeftArrow = null;
		private System.Drawing.Drawing2D.GraphicsPath	gpRightArrow = null;

		private Rectangle							dropRect = Rectangle.Empty;

		/// <summary>
		/// Creates a new DragDropGuide instance.
		/// </summary>
		/// <param name="owner">The owner control. Will serve as the parent.</param>
		/// <param name="dropElemRect">Defines the area of the guide</param>
		/// <param name="dropLocation">The location of the drop area relative to the element's instance</param>
		internal DragDropGuide( Control owner, Rectangle dropElemRect, DropLocation dropLocation ) : base( owner )
		{
			this.Initialize( dropElemRect, dropLocation );
		}

		internal void Initialize( Rectangle dropRect, DropLocation dropLocation )
		{
			// Recalculating only on a change avoids rebuilding paths and repainting on every mouse
			// move when the target has not moved.
			if ( this.dropRect != dropRect ||
				this.dropLocation != dropLocation )
			{
				this.dropRect = dropRect;
				this.dropLocation = dropLocation;

				Rectangle		windowRect;
				Region wndRegion = this.CalcWindowRegion( out windowRect );	

				this.SetBounds( windowRect );
				// Bounds are set before the region so the region applies to the window at its new
				// size.
				this.SetClientRegion( wndRegion );

				if ( null != this.DragControl )
				{
					this.DragControl.Invalidate();
					// Update forces the repaint now so the guide follows the drag without lag.
					this.DragControl.Update();
				}
			}

		}

		/// <summary>
		/// Calculates the region and rectangle of the overall window
		/// </summary>
		/// <param name="windowBounds">Gets the window bounds required to render the window contents</param>
		/// <returns>Region required to render window contents</returns>
		public Region CalcWindowRegion( out Rectangle windowBounds )
		{
			// The old paths are released before new ones are built; each call replaces both
			// arrowheads.
			if ( null != this.gpLeftArrow )
				this.gpLeftArrow.Dispose();
			this.gpLeftArrow = null;

			if ( null != this.gpRightArrow )
				this.gpRightArrow.Dispose();
			this.gpRightArrow = null;

			Region 				region = null;
			
			//define coordinates for the arrow
			Point[] ptArrow = new Point[]	
			{
				new Point( 0, ARROW_TAIL_HEIGHT ),															// tip of the arrow
				new Point( ARROW_TIP_WIDTH, 0 ),															// left point
				new Point( ARROW_TIP_WIDTH, ARROW_TAIL_HEIGHT/2 ),											// bottom middle point
				new Point( (ARROW_TIP_WIDTH + ARROW_TAIL_WIDTH), ARROW_TAIL_HEIGHT/2 ),						// left next to tail
				new Point( (ARROW_TIP_WIDTH + ARROW_TAIL_WIDTH), ARROW_TAIL_HEIGHT + ARROW_TAIL_HEIGHT/2),	// right next to tail
				new Point( ARROW_TIP_WIDTH, ARROW_TAIL_HEIGHT + ARROW_TAIL_HEIGHT/2),						// right middle point
				new Point( ARROW_TIP_WIDTH, ARROW_TIP_HEIGHT ),												// right point
				new Point( 0, ARROW_TAIL_HEIGHT )															// tip of the arrow
			};
			
			//determine the orientation of the arrow (vertical/horizontal)
			int arrow_length;
			// Top and Bottom drops lay the guide along the target's width; Left and Right along
			// its height.
			if( ( DropLocation.Top == this.dropLocation ) || ( DropLocation.Bottom == this.dropLocation ) )
				arrow_length = dropRect.Width;
			else
				arrow_length = dropRect.Height;

			//create the left arrowhead
			System.Drawing.Drawing2D.GraphicsPath gpLeftArrow = new System.Drawing.Drawing2D.GraphicsPath();
			gpLeftArrow.AddPolygon( ptArrow );
			gpLeftArrow.CloseAllFigures();

			//clone a right arrowhead
			System.Drawing.Drawing2D.GraphicsPath gpRightArrow = (System.Drawing.Drawing2D.GraphicsPath)gpLeftArrow.Clone();

			//flip right arrowhead for proper orientation
			System.Drawing.Drawing2D.Matrix mFlip	 = new System.Drawing.Drawing2D.Matrix( -1, 0, 0, 1, ( ARROW_TIP_WIDTH + ARROW_TAIL_WIDTH ), 0 );
			// The left arrowhead is pushed past the far end of the line: tail width 35 plus the
			// line length, e.g. 35 + 100 = 135 for a 100-pixel-wide target, so the two tips face
			// each other across the target's edge.
			System.Drawing.Drawing2D.Matrix mTranslate = new System.Drawing.Drawing2D.Matrix( 1, 0, 0, 1, ( ARROW_TIP_WIDTH + ARROW_TAIL_WIDTH + arrow_length ), 0 );

			// Mirroring about x = 35 turns the arrow to point the other way while keeping it
			// inside 0..35, so it marks the near end of the line.
			gpRightArrow.Transform( mFlip );

			gpLeftArrow.Transform( mTranslate );


			//radically transform the arrowheads into proper location
			System.Drawing.Drawing2D.Matrix mShuffle  = null; 
			if( DropLocation.Left == this.dropLocation || DropLocation.Right == this.dropLocation )
			{
				// Swapping x and y turns the horizontal layout into a vertical one for Left and
				// Right drops; the arrowheads then run along the target's height.
				mShuffle = new System.Drawing.Drawing2D.Matrix( 0, 1, 1, 0, 0, 0 );
				gpLeftArrow.Transform( mShuffle );
				gpRightArrow.Transform( mShuffle );
			}

			//overall region = arrowheads + line
			region = new Region( Rectangle.Empty );
			region.Union( gpLeftArrow );
			region.Union( gpRightArrow );

			
			this.gpLeftArrow = gpLeftArrow;
			this.gpRightArrow = gpRightArrow;

			//window size = arrowhead + line
			windowBounds = this.dropRect;

			if ( DropLocation.Left == this.dropLocation ||
				DropLocation.Right == this.dropLocation )
			{
				if ( DropLocation.Right == this.dropLocation )
				{
					windowBounds.X = this.dropRect.Right;
				}

				// The window is centred on the target's edge: half the 16-pixel tip height on each
				// side.
				windowBounds.X -= ( ARROW_TIP_HEIGHT/2 );
				windowBounds.Y -= ( ARROW_TIP_WIDTH + ARROW_TAIL_WIDTH );
				windowBounds.Width = ARROW_TIP_HEIGHT;
				// The window spans the target plus one 35-pixel arrowhead at each end, e.g. 100 +
				// 70 = 170.
				windowBounds.Height = this.dropRect.Height + 2 * ( ARROW_TIP_WIDTH + ARROW_TAIL_WIDTH );
			}
			else
			{
				if ( DropLocation.Bottom == this.dropLocation )
				{
					windowBounds.Y = this.dropRect.Bottom;
				}

				windowBounds.Y -= ( ARROW_TIP_HEIGHT/2 );
				windowBounds.X -= ( ARROW_TIP_WIDTH + ARROW_TAIL_WIDTH );
				windowBounds.Height = ARROW_TIP_HEIGHT;
				windowBounds.Width = this.dropRect.Width + 2 * ( ARROW_TIP_WIDTH + ARROW_TAIL_WIDTH );
			}

			if ( null != mFlip )
				mFlip.Dispose();
			mFlip = null;

			if ( null != mTranslate )
				mTranslate.Dispose();
			mTranslate = null;

			if ( null != mShuffle )
				mShuffle.Dispose();
			mShuffle = null;

			return region;
		}

		/// <summary>
		/// Paints the drop guide's content
		/// </summary>
		/// <param name="e">PaintEventArgs for creating the correct graphics</param>
		/// <param name="clientRect">Client area</param>
		protected override void OnPaint( PaintEventArgs e, Rectangle clientRect )
		{
			Graphics g = e.Graphics;

			// The whole client area is filled, but only the arrowhead region is visible because of
			// the client region set in Initialize.
			g.FillRectangle( Brushes.Red, this.DragControl.ClientRectangle );

			if ( null != this.gpLeftArrow &&
				null != this.gpRightArrow )
			{				
				Pen p = new Pen( Color.Black, 2 );
				g.DrawPath( p, this.gpLeftArrow );
				g.DrawPath( p, this.gpRightArrow );

				p.Dispose();
				p = null;
			}
		}

		#region Cleanup

		/// <summary>
		/// Frees any unmanaged resources associated with this instance.
		/// </summary>
		public override void Dispose()
		{
			if ( null != this.gpLeftArrow )
				this.gpLeftArrow.Dispose();
			this.gpLeftArrow = null;

			if ( null != this.gpRightArrow )
				this.gpRightArrow.Dispose();
			this.gpRightArrow = null;

			// Paths are released before the base window is disposed so nothing is left holding
			// them.
			base.Dispose ();
		}

		#endregion //Cleanup
	}
}
