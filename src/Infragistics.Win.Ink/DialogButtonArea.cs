using System;
using Microsoft.Win32;
using Infragistics.Win;
using Infragistics.Shared;
using System.Drawing.Drawing2D;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.Ink
{
	/// <summary>
	/// Represents the UIElement associated with the button area of the inking dialog (dock to bottom).
	/// </summary>
	public class DialogButtonAreaUIElement : UIElement
	{
		/// <summary>
		/// Creates a new DialogButtonAreaUIElement.
		/// </summary>
		/// <param name="parent">Parent element. Must be supplied.</param>
		public DialogButtonAreaUIElement( UIElement parent ) : base( parent )
		{

		}
	}

	/// <summary>
	/// Represents an abstract object that can be used to create a UIElement with rounded corners (if supported).
	/// </summary>
	public abstract class RoundedRectUIElement : UIElement
	{
		/// <summary>
		/// Creates a new RoundedRectUIElement (abstract class so this constructor is called from a derived class).
		/// </summary>
		/// <param name="parent">Parent element. Must be supplied.</param>
		public RoundedRectUIElement( UIElement parent ) : base( parent )
		{

		}

		/// <summary>
		/// Indicates whether children are clipped to the element rectangle - always clipped if rounded corners.
		/// </summary>
		protected override bool ClipSelf
		{
			// Always clip. In Full mode the base is drawn above this element and would otherwise
			// paint over the rounded corners, and Compact mode has smaller corner artifacts of its
			// own.
			get
			{
				// Clip no matter what. If we don't do this, then when in Full mode, we draw the base
				// above this one so we need to make sure we clip the corners.
				// There are other issues as well with the drawing of the corners that are albiet smaller
				// in the compact mode. To make sure all is well, we'll always clip.
				return true;
			}
		}

		/// <summary>
		/// Draws the backcolor of the UIElement.
		/// </summary>
		/// <param name="drawParams">Drawing surface, rectangle, clipping region, and appearance.</param>
		protected override void DrawBackColor( ref UIElementDrawParams drawParams )
		{
			// Have the base draw the background color no matter what (look and feel).
			base.DrawBackColor( ref drawParams );

			// The base background is always drawn first; the rounded border is only added on top.
			if ( this.DrawRoundedBorders )
			{
				// Shift our drawing rect
				Rectangle targetRect    = this.Rect;
				// Shrinking by one pixel keeps the right and bottom edges of the path inside Rect,
				// since a pen draws on the pixel at Right and Bottom.
				targetRect.Width		-= 1;
				targetRect.Height		-= 1;

				// Get the path for our rounded rectangle
				GraphicsPath path       = DrawUtility.GetRoundedRectPath( targetRect, this.CornerRadius );

				// Anti-alias the rounded border explicitly so it looks nice.
				SmoothingMode smoothingMode  = drawParams.Graphics.SmoothingMode;
				// Saved above and restored below so later drawing is not anti-aliased.
				drawParams.Graphics.SmoothingMode = SmoothingMode.AntiAlias;

				// Rounded rects have their own BorderColor option
				Color color = this.BorderColor;

				// Border colour falls back from BorderColor to the appearance border colour to the
				// back colour, so a border is always drawn in some colour.
				if ( color == Color.Empty )
					color = drawParams.AppearanceData.BorderColor;

				if ( color == Color.Empty )
					color = drawParams.AppearanceData.BackColor;

				// Get the pen for drawing the border of our rounded rect
				Pen borderPen = drawParams.GetPen( DrawCache.PenType.SingleSolid, color );

				// Clip to our drawing area
				Region saveClipRegion = drawParams.Graphics.Clip;
				// Clipping to Rect keeps anti-aliased edge pixels from bleeding outside the
				// element.
				drawParams.Graphics.Clip = new Region( this.Rect );

				// Draw the border
				drawParams.Graphics.DrawPath( borderPen, path );

				// Reset the clipping region
				drawParams.Graphics.Clip = saveClipRegion;
				// The saved clip is a copy returned by the Clip getter, so it is disposed after
				// being restored.
				saveClipRegion.Dispose();
				saveClipRegion = null;

				// Reset our smoothing mode to what it was previously
				drawParams.Graphics.SmoothingMode = smoothingMode;

				// Dispose the path
				path.Dispose();
				path = null;
			}
		}

		/// <summary>
		/// Returns the Region that represents this element (takes borders into consideration).
		/// </summary>
		public override Region Region
		{
			get
			{
				// Shift our drawing rect
				Rectangle targetRect    = this.Rect;
				// Same one-pixel shrink as DrawBackColor so the region matches the drawn border.
				targetRect.Width		-= 1;
				targetRect.Height		-= 1;

				GraphicsPath path       = DrawUtility.GetRoundedRectPath( targetRect, this.CornerRadius );
				// A new Region is returned on every call; the caller owns it.
				Region region			= new Region( path );
				path.Dispose();

				return region;
			}
		}

		/// <summary>
		/// The border color to use for this object - if empty, use the AppearanceData instead.
		/// </summary>
		protected virtual System.Drawing.Color BorderColor
		{
			get { return Color.Empty; }
		}

		/// <summary>
		/// Size of corner radius.
		/// </summary>
		protected virtual int CornerRadius 
		{
			get
			{
				// Radius in pixels used for both the drawn border and the Region.
				return 7;
			}
		}

		/// <summary>
		/// Determines whether rounded borders are drawn.
		/// </summary>
		protected virtual bool DrawRoundedBorders
		{
			get
			{
				return true;
			}
		}
	}
	
	/// <summary>
	/// Represents the UIElement associated with the gesture panel/InkOverlay.
	/// </summary>
	public class GesturePanelUIElement : RoundedRectUIElement
	{
		/// <summary>
		/// Creates a new GesturePanelUIElement.
		/// </summary>
		/// <param name="parent">Parent element. Must be supplied.</param>
		public GesturePanelUIElement( UIElement parent ) : base( parent )
		{

		}

		/// <summary>
		/// Draws the foreground of the UIElement.
		/// </summary>
		/// <param name="drawParams">Drawing surface, rectangle, clipping region, and appearance.</param>
		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
			// The base draws first so the message is painted over it.
			base.DrawForeground( ref drawParams );

			//
			// Render the gesture panel text 
			//

			Rectangle bounds = this.RectInsideBorders;

			// Use the localized string
			//
			string gesturePanelString;

			// When recognition is unavailable the panel shows a different message instead of the
			// gesture prompt.
			if ( this.UltraPenInputPanel.IsInkRecognitionAvailable )
				gesturePanelString	= Shared.SR.GetString("InkArea_GesturePanel");
			else
				gesturePanelString	= Shared.SR.GetString("GesturePanel_RecognitionNotAvailable");

			Size size			= drawParams.Graphics.MeasureString( gesturePanelString, drawParams.Font ).ToSize();

			// The text is centred inside the borders; text wider than the bounds gives a negative
			// offset and is cut off by the clip.
			drawParams.Graphics.DrawString(
				gesturePanelString,
				drawParams.Font,
				drawParams.TextBrush,
				(float)bounds.X + ( bounds.Width - size.Width ) / 2,
				(float)bounds.Y + ( bounds.Height - size.Height ) / 2 );
		}

		/// <summary>
		/// Initializes the appearance object for this UIElement.
		/// </summary>
		/// <param name="appearance">Appearance representing attributes to be drawn.</param>
		/// <param name="requestedProps">Flags indicating which appearance properties are required.</param>
		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			//
			// Set the appearance for the gesture panel
			//
			if ( this.UltraPenInputPanel == null )
				return;

			// The panel supplies all gesture-panel appearance; the base InitAppearance is never
			// called here.
			this.UltraPenInputPanel.ResolveGesturePanelAppearance( ref appearance, ref requestedProps );
		}

		internal UltraPenInputPanelBase UltraPenInputPanel
		{
			// Null when the owning control is not an UltraPenInputPanelBase.
			get { return this.Control as UltraPenInputPanelBase; }
		}
	}
}
