using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

using Infragistics.Win;

namespace Infragistics.Win.UltraWinEditors
{
	/// <summary>
	/// Designer class for the UltraDateTimeEditor
	/// </summary>
	public class UltraDateTimeEditorDesigner : UltraControlDesigner
	{
        /// <summary>
        /// Gets a set of rules concerning the movement capabilities of a component.
        /// </summary>
		public override SelectionRules SelectionRules 
		{
			get 
			{
				// The cast yields null for a control of another type, which then gets the base
				// rules unchanged.
				UltraDateTimeEditor ctrl = base.Control as UltraDateTimeEditor;

				// When the control autosizes, its height can't be changed
				// by sizing the top or bottom edge.
				//
				if ( null != ctrl && ctrl.AutoSize )
					return base.SelectionRules & ~SelectionRules.TopSizeable 
						& ~SelectionRules.BottomSizeable;

				// Width remains sizeable in every case; only vertical sizing is removed under
				// AutoSize.
				return base.SelectionRules;
			}
		}
	}
}
