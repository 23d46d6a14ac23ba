#region Using directives

using System;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.ComponentModel.Design;
using Infragistics.Win;

#endregion Using directives

namespace Infragistics.Win.UltraWinMaskedEdit
{
	#region UltraMaskedEditDesigner class

	/// <summary>
	/// Custom designer for the <see cref="UltraMaskedEdit"/> control and classes derived from it.
	/// </summary>
	/// <remarks>
	/// See <see cref="UltraControlDesigner"/> for a description of extensibility points within the
	/// designer using which designer behaviors can be customized.
	/// </remarks>
	[CLSCompliant(false)]
	public class UltraMaskedEditDesigner : Infragistics.Win.UltraControlDesigner
	{
		#region CONSTRUCTOR
		/// <summary>
		/// Constructor
		/// </summary>
		public UltraMaskedEditDesigner()
		{
		}
		#endregion CONSTRUCTOR

		#region SelectionRules
		/// <summary>
		/// Indicates selection and resizing behavior of the component, such as whether the component is resizable.
		/// </summary>
		public override SelectionRules SelectionRules
		{
			get
			{
				UltraMaskedEdit editor = this.Control as UltraMaskedEdit;
				// When the control is not auto-sized, or is not an UltraMaskedEdit at all, the
				// base rules apply unchanged.
				if (editor != null && !editor.AutoSize)
					return base.SelectionRules;

				// An auto-sized control sets its own height, so only the left and right edges are
				// offered for sizing, never the top or bottom.
				SelectionRules retVal = SelectionRules.Visible;
				// A locked control keeps only the Visible and Locked rules, which means it can be
				// neither moved nor resized.
				if ((base.SelectionRules & SelectionRules.Locked) != 0)
					retVal |= SelectionRules.Locked;
				else
					retVal |= (SelectionRules.Moveable | SelectionRules.LeftSizeable | SelectionRules.RightSizeable);

				return retVal;
			}
		}
		#endregion SelectionRules
	}
	#endregion UltraMaskedEditDesigner class
}
