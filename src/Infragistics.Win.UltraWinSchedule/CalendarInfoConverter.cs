/*
 * Builds a ComponentConverter for UltraCalendarInfo components but turns off the property listing
 * that converter normally offers.
 */
using System.ComponentModel;

namespace Infragistics.Win.UltraWinSchedule
{
    [EditorBrowsable(EditorBrowsableState.Never)]
    public class CalendarInfoConverter : ComponentConverter
    {

        public CalendarInfoConverter() : base(typeof(UltraCalendarInfo))
        {}


        public override bool GetPropertiesSupported(ITypeDescriptorContext context)
        {
            // Returning false keeps property grids from showing the value as expandable.
            return false;
        }
    }
}
