/*
 * Draws an hour label for the day view's time-slot descriptors as a text element created with "99"
 * as its initial text. Its appearance comes from the day view first and then from the text element
 * base. The static helper fills in font defaults, large or small, from constants on
 * TimeSlotDescriptorUIElement.
 */
#region Using directives

using Infragistics.Win;
using Infragistics.Win.UltraWinSchedule;


#endregion //Using directives	

namespace Infragistics.Win.UltraWinSchedule.DayView
{
	/// <summary>
	/// Hour UIElement
	/// </summary>
	/// <seealso cref="UIElement"/>
	public class HourUIElement : TextUIElement
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="HourUIElement"/> class.
		/// </summary>
		/// <param name="parent">Parent element reference.</param>  
		public HourUIElement(UIElement parent): base(parent, "99")
		{
		}

		/// <summary>
		/// Initializes appearance.
		/// </summary>
		protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			// The day view gets the first chance at the requested properties; the base call then
			// works only with what requestedProps still holds.
			this.DayView.ResolveHourElementAppearance(ref appearance, ref requestedProps);
			base.InitAppearance(ref appearance, ref requestedProps);
		}

		internal UltraDayView DayView
		{
			get{return (UltraDayView)this.Control;}
		}


		/// <summary>
		/// Each font property gets the large or small default only if it is still requested and not
		/// already set on the appearance, and its flag is then cleared. For example, with FontName
		/// and FontBold requested and FontBold already set, only the name is filled in and only
		/// FontName is cleared; FontBold stays requested for later resolution.
		/// </summary>
		internal static void SetFontAppearanceDefaults( bool useLargeFont, 
			ref AppearanceData appearance, 
			ref AppearancePropFlags requestedProps )
		{
			if ( ( requestedProps & AppearancePropFlags.FontName ) == AppearancePropFlags.FontName  &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.FontName ) )
			{
				appearance.FontData.Name = useLargeFont ? 
					TimeSlotDescriptorUIElement.LARGE_FONT_NAME : TimeSlotDescriptorUIElement.SMALL_FONT_NAME;

				// Clearing the flag marks the name as resolved, so a later resolution step in the
				// same chain does not fill it again.
				requestedProps &= ~AppearancePropFlags.FontName;
			}

			if ( ( requestedProps & AppearancePropFlags.FontSizeInPoints ) == AppearancePropFlags.FontSizeInPoints  &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.FontSizeInPoints ) )
			{
				appearance.FontData.SizeInPoints = useLargeFont ? 
					TimeSlotDescriptorUIElement.LARGE_FONT_SIZE : TimeSlotDescriptorUIElement.SMALL_FONT_SIZE;

				requestedProps &= ~AppearancePropFlags.FontSizeInPoints;
			}

			if ( ( requestedProps & AppearancePropFlags.FontBold ) == AppearancePropFlags.FontBold  &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.FontBold ) )
			{
				appearance.FontData.Bold = useLargeFont ? 
					TimeSlotDescriptorUIElement.LARGE_FONT_BOLD : TimeSlotDescriptorUIElement.SMALL_FONT_BOLD;

				requestedProps &= ~AppearancePropFlags.FontBold;
			}

			if ( ( requestedProps & AppearancePropFlags.FontItalic ) == AppearancePropFlags.FontItalic  &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.FontItalic ) )
			{
				appearance.FontData.Italic = useLargeFont ? 
					TimeSlotDescriptorUIElement.LARGE_FONT_ITALIC : TimeSlotDescriptorUIElement.SMALL_FONT_ITALIC;

				requestedProps &= ~AppearancePropFlags.FontItalic;
			}

			if ( ( requestedProps & AppearancePropFlags.FontUnderline ) == AppearancePropFlags.FontUnderline  &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.FontUnderline ) )
			{
				appearance.FontData.Underline = useLargeFont ? 
					TimeSlotDescriptorUIElement.LARGE_FONT_UNDERLINE : TimeSlotDescriptorUIElement.SMALL_FONT_UNDERLINE;

				requestedProps &= ~AppearancePropFlags.FontUnderline;
			}

			if ( ( requestedProps & AppearancePropFlags.FontStrikeout ) == AppearancePropFlags.FontStrikeout  &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.FontStrikeout ) )
			{
				appearance.FontData.Strikeout = useLargeFont ? 
					TimeSlotDescriptorUIElement.LARGE_FONT_STRIKEOUT : TimeSlotDescriptorUIElement.SMALL_FONT_STRIKEOUT;

				requestedProps &= ~AppearancePropFlags.FontStrikeout;
			}
		}
	}
}
