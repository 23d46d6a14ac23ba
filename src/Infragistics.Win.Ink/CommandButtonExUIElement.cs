using Microsoft.Win32;
using System;
using System.Windows.Forms;
using System.Drawing;

using Infragistics.Shared;
using Infragistics.Win;

namespace Infragistics.Win.Ink
{
	/// <summary>
	/// UIElement class for the command buttons in the system menu, such as Full/Compact, Tools, Button/Gesture Selection, etc.
	/// </summary>
	internal class CommandButtonExUIElement : ButtonUIElementBase
	{
		/// <summary>
		/// Buttons draw with the small font unless a caller changes fontSize; InitAppearance maps
		/// Small to 8 points and anything else to 10.
		/// </summary>
		private static readonly CommandButtonFontSize DEFAULT_FONTSIZE = CommandButtonFontSize.Small;

		/// <summary>
		/// Created lazily by AccessibilityInstance and then reused for the life of the element.
		/// </summary>
		private AccessibleObject	accessibleObject = null;

		private CommandButtonFontSize fontSize = DEFAULT_FONTSIZE;

		/// <summary>
		/// CommandButtonExUIElement constructor.
		/// </summary>
		/// <param name="parentElement">The parent element.</param>
		/// <param name="buttonType">The button type; Normal, etc.</param>
		/// <param name="commandButtonDescriptor">The command that should be executed when the button is pressed.</param>
		internal CommandButtonExUIElement(UIElement parentElement, UIElementButtonType buttonType, CommandButtonDescriptor commandButtonDescriptor)
			: base(parentElement)
		{
			// The descriptor is stored as PrimaryContext, and CommandButtonDescriptor reads it
			// back with an 'as' cast, so any other context type would make that property null.
			this.ButtonType = buttonType;
			this.PrimaryContext = commandButtonDescriptor;
		}

		/// <summary>
		/// Called by AppStyling whenever the button has been clicked.
		/// </summary>
		/// <returns>Whether the button was clicked.</returns>
		protected override bool ButtonClick()
		{
			// Post the event off to the UltraPenInputPanel so it can execute the command that this button represents.
			this.UltraPenInputPanel.ProcessButtonClick(this.CommandButtonDescriptor);

			// Returning true reports the click as handled; ProcessButtonClick runs first so the
			// command executes before the base class continues.
			return true;
		}

		/// <summary>
		/// Draws the foreground of the UIElement.
		/// </summary>
		/// <param name="drawParams">Drawing surface, rectangle, clipping region, and appearance.</param>
		protected override void DrawForeground(ref UIElementDrawParams drawParams)
		{
			// Let the base do its stuff.
			base.DrawForeground(ref drawParams);

			// Now draw the text of our button.
			this.DrawButtonText(drawParams);
		}

		/// <summary>
		/// Method called to draw the theme when theming is supported.
		/// </summary>
		/// <param name="drawParams">Drawing surface, rectangle, clipping region, and appearance.</param>
		/// <returns>True when not preferred theme was drawn; false when preferred theme was drawn.</returns>
		protected override bool DrawTheme(ref UIElementDrawParams drawParams)
		{
			// Let the base do its stuff.
			bool returnValue = base.DrawTheme(ref drawParams);
			
			// Now draw the text of our button.
			this.DrawButtonText(drawParams);

			// Return what the base returned, so we duplicate it's result.
			return returnValue;
		}

		/// <summary>
		/// Initializes the appearance object for this UIElement.
		/// </summary>
		/// <param name="appearance">Appearance representing attributes to be drawn.</param>
		/// <param name="requestedProps">Flags indicating which appearance properties are required.</param>
		protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			// The font name is only supplied when it is requested and nothing earlier in the
			// resolution chain has set it, so an explicit appearance still wins.
			if (((requestedProps & AppearancePropFlags.FontName) != 0) && !appearance.HasPropertyBeenSet(AppearancePropFlags.FontName))
			{
				// Set the font name regardless of which size the command buttons are.
				appearance.FontData.Name = "Microsoft Sans Serif";
				// Note: the default font name in Infragistics.Win.AppearanceData is Arial.
				//       We want to use the Microsof Sans Serif font because it is the only font 
				//       given to us in the PenMetrics struct.
				// Turn off the FontName flag since the font name is set here manually.
				requestedProps = requestedProps & ~AppearancePropFlags.FontName;
			}
			// Same rule as the font name: an explicitly set size is kept, and only an unset,
			// requested size gets the default.
			if (((requestedProps & AppearancePropFlags.FontSizeInPoints) != 0) && !appearance.HasPropertyBeenSet(AppearancePropFlags.FontSizeInPoints))
			{
				// Set our font size: 8 points for small buttons, 10 points for large ones.
				// The FontSizeInPoints flag is turned off since the size is set here manually.
				if (this.fontSize == CommandButtonFontSize.Small)
				{
					// Small command buttons use 8 points.
					appearance.FontData.SizeInPoints = 8;
				}
				else
				{
					// Every size other than Small uses 10 points.
					appearance.FontData.SizeInPoints = 10;
				}

				// Clearing the flag stops the base InitAppearance from overwriting the size set
				// above.
				requestedProps = requestedProps & unchecked(~AppearancePropFlags.FontSizeInPoints);
			}

			// Let the base do its stuff.
			base.InitAppearance (ref appearance, ref requestedProps);
		}

		#region IsAccessibleElement

		/// <summary>
		/// Returns true. 
		/// </summary>
		public override bool IsAccessibleElement
		{
			// Every command button is exposed to accessibility clients.
			get { return true; }
		}
		#endregion // IsAccessibleElement

		#region AccessibilityInstance
		
		/// <summary>
		/// Gets the accessibility object for the element.
		/// </summary>
		public override AccessibleObject AccessibilityInstance
		{
			get
			{
				// The panel creates the accessible object once; later calls return the cached
				// instance.
				if (null == this.accessibleObject)
					this.accessibleObject = this.UltraPenInputPanel.CreateAccessibilityInstance(this);
				return this.accessibleObject;
			}
		}
		#endregion //AccessibilityInstance

		/// <summary>
		/// Draws the command buttons text.
		/// </summary>
		/// <param name="drawParams">Standard UIDrawParams.</param>
		void DrawButtonText(UIElementDrawParams drawParams)
		{
			// Determine how large the text strings are around the space they are supposed to be in.
			Size shiftedKeySize			= drawParams.Graphics.MeasureString(this.CommandButtonDescriptor.TextShifted, drawParams.Font).ToSize();
			// Both captions are measured on every draw because the font in drawParams can change
			// between paints.
			Size unshiftedKeySize		= drawParams.Graphics.MeasureString(this.CommandButtonDescriptor.TextUnshifted, drawParams.Font).ToSize();

			// Positions are computed inside the borders so hot or flat border styles do not shift
			// the text onto the border.
			Rectangle innerCaptionRect	= this.RectInsideBorders;
			
			// A shifted key shows only its shifted caption, centred; otherwise both captions are
			// drawn, one in the upper-left area and one in the lower-right area.
			if (this.UltraPenInputPanel.IsKeyShifted(this.CommandButtonDescriptor.Key))
			{
				// Centring example: a 40x30 inner rect and a 10x12 caption give offsets of (15,
				// 9).
				RectangleF captionTextRect		= new Rectangle(innerCaptionRect.Location, shiftedKeySize);
				captionTextRect.Offset((innerCaptionRect.Width - shiftedKeySize.Width) / 2, (innerCaptionRect.Height - shiftedKeySize.Height) / 2);

				drawParams.Graphics.DrawString(
					this.CommandButtonDescriptor.TextShifted,
					drawParams.Font,
					drawParams.TextBrush,
					captionTextRect);
			}
			else
			{
				// The locations account for the fact that the text could be cutoff
				// and for the rect being offset by a border (i.e. hot, flat, etc.)
				//
				RectangleF captionTextRect = new Rectangle(new Point(0, 0), shiftedKeySize);
				// This places the caption's right edge on the horizontal centre line; a caption
				// wider than half the button would start left of the rect and is clamped below.
				captionTextRect.X = innerCaptionRect.X + (innerCaptionRect.Width / 2 - shiftedKeySize.Width);
				
				// Keeps at least a 1 pixel gap from the left inner edge.
				if (captionTextRect.X < innerCaptionRect.X + 1)
					captionTextRect.X = innerCaptionRect.X + 1;

				// This places the caption's bottom edge on the vertical centre line, clamped below
				// to keep a 2 pixel gap from the top.
				captionTextRect.Y = innerCaptionRect.Y + (innerCaptionRect.Height / 2 - shiftedKeySize.Height);

				if (captionTextRect.Y < innerCaptionRect.Y + 2)
					captionTextRect.Y = innerCaptionRect.Y + 2;

				drawParams.Graphics.DrawString(
					this.CommandButtonDescriptor.TextShifted,
					drawParams.Font,
					drawParams.TextBrush,
					captionTextRect);

				// The locations account for the fact that the text could be cutoff
				// and for the rect being offset by a border (i.e. hot, flat, etc.)
				// The descender is built into the could-be-cutoff logic.
				//
				captionTextRect = new Rectangle(new Point(0, 0), unshiftedKeySize);
				// The second caption starts at the centre point and occupies the lower-right
				// quadrant.
				captionTextRect.X = innerCaptionRect.X + innerCaptionRect.Width / 2;

				// Make sure this is setting wholly within the rect
				if (captionTextRect.Right > innerCaptionRect.Right)
					captionTextRect.X = innerCaptionRect.Right - unshiftedKeySize.Width;

				// If the caption would run past the bottom, it is pulled up so it ends 3 pixels
				// above the inner bottom edge.
				captionTextRect.Y = innerCaptionRect.Y + innerCaptionRect.Height / 2;

				if (captionTextRect.Bottom > innerCaptionRect.Bottom)
					captionTextRect.Y = innerCaptionRect.Bottom - unshiftedKeySize.Height-3;

				drawParams.Graphics.DrawString(
					this.CommandButtonDescriptor.TextUnshifted,
					drawParams.Font,
					drawParams.TextBrush,
					captionTextRect);
			}
		}

		/// <summary>
		/// Returns the CommandButtonDescriptor that was associated with this command button
		/// when this UIElement was initialized.
		/// </summary>
		internal CommandButtonDescriptor CommandButtonDescriptor
		{
			get
			{
				// Null if PrimaryContext was not set to a CommandButtonDescriptor.
				return this.PrimaryContext as CommandButtonDescriptor;
			}
		}

		/// <summary>
		/// Returns the UltraPenInputPanelBase instance that created this element.
		/// </summary>
		internal UltraPenInputPanelBase UltraPenInputPanel
		{
			get
			{
				// Null when the owning control is not an UltraPenInputPanelBase; callers here
				// dereference it without checking.
				return this.Control as UltraPenInputPanelBase;
			}
		}
	}
}
