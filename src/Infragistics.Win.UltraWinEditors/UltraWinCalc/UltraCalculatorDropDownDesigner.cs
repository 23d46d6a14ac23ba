namespace Infragistics.Win.UltraWinEditors.UltraWinCalc
{
	using System.Drawing.Design;
	using System.Windows.Forms;
	using System.Windows.Forms.Design;

    /// <summary>
    /// The designer for the UltraCalculatorDropDown control.
    /// </summary>
    public class UltraCalculatorDropDownDesigner : UltraControlDesigner
	{
		/// <summary>
		/// Gets the selection rules that indicate the movement capabilities of a component.
		/// </summary>
		public override System.Windows.Forms.Design.SelectionRules SelectionRules
		{
			get
			{
				UltraCalculatorDropDown dropdown = this.Control as UltraCalculatorDropDown;
				// With AutoSize on, the top and bottom sizing handles are removed, so the designer
				// can only resize the width. Otherwise the base rules apply unchanged.
				if ( dropdown != null && dropdown.AutoSize )
					return ( base.SelectionRules & ~SelectionRules.TopSizeable & ~SelectionRules.BottomSizeable );

				return base.SelectionRules;
			}
		}
	}
}
