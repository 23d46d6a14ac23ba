/*
 * Shows bold 12-point text, left-aligned, vertically centred and wrapped over multiple lines, on a
 * back colour it paints itself.
 */
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;

namespace Infragistics.Win.UltraWinGrid.Design
{
	//=======================================================
	internal class LabelUIElement : TextUIElement
	{
		internal LabelUIElement(UIElement parent, string text):base(parent, text)
		{
			this.MultiLine = true;
			this.WrapText = true;
		}

		protected override bool DrawsBackColor
		{
			get
			{
				return true;
			}
		}

		protected override void InitAppearance(ref AppearanceData appData, ref AppearancePropFlags flags)
		{
			appData.FontData.SizeInPoints = 12.0f;
			appData.FontData.Bold = DefaultableBoolean.True;
			appData.TextHAlign = HAlign.Left;
			appData.TextVAlign = VAlign.Middle;

			// Clearing these bits from the requested flags marks font and alignment as resolved
			// here.
			flags &= ~(AppearancePropFlags.FontData | AppearancePropFlags.TextHAlign | AppearancePropFlags.TextVAlign);
		}
	}
	//
	//=======================================================
}
