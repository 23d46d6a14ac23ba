using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace Infragistics.Win.UltraWinEditors
{
    /// <summary>
    /// Extends design time support for the <see cref="UltraComboEditor"/> control.
    /// </summary>
    public class UltraComboEditorDesigner : Infragistics.Win.UltraControlDesigner
    {
		/// <summary>
		/// The selection rules allowed for the object.
		/// </summary>
		public override System.Windows.Forms.Design.SelectionRules SelectionRules
		{
			get
			{
				// The cast yields null for any other control, which keeps the base rules
				// unchanged.
				UltraComboEditor combo = this.Control as UltraComboEditor;

				if ( null != combo && combo.AutoSize )
				{
					// With AutoSize the height is computed by the control, so only the top and
					// bottom grab handles are removed; width stays sizeable.
					return base.SelectionRules 
						& ~(   SelectionRules.TopSizeable 
							| SelectionRules.BottomSizeable );
				}
				else
					return base.SelectionRules;
			}
		}
	}
}
