#region Using directives

using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;

using Infragistics.Win;
using Infragistics.Win.Design;
using Infragistics.Win.UltraWinTabs;

#endregion Using directives

namespace Infragistics.Win.UltraWinDock.Design
{
	#region UnpinnedTabAreaControlDesigner

	/// <summary>
	/// Designer for the UnpinnedTabArea control object.
	/// </summary>
	/// <seealso cref="UnpinnedTabArea"/>
	public class UnpinnedTabAreaControlDesigner : DockableControlDesignerBase
	{
		#region Constructor

		/// <summary>
		/// Initializes a new instance of the UnpinnedTabControlDesigner.
		/// </summary>
		public UnpinnedTabAreaControlDesigner() : base()
		{
		}
		#endregion Constructor

		#region Base Class Overrides

		#region Present

		/// <summary>
		/// Identifies whether a point is considered active
		/// </summary>
		/// <param name="element">Element hit</param>
		/// <param name="pt">Mouse point</param>
		/// <returns>True if active</returns>
		protected override bool IsPointActive(UIElement element, Point pt)
		{
			// Only points over a tab item are active, so clicks on tabs reach the control in the
			// designer.
			return null != element.GetAncestor(typeof(TabItemUIElement));
		}


		/// <summary>
		/// Indicates if a control is a child of this designer view-only control
		/// </summary>
		/// <param name="control">Control to test.</param>
		/// <returns>Always returns false, as the view-only control cannot parent other controls.</returns>
		public override bool CanParent( Control control )
		{
			// The strip cannot hold dropped controls in the designer.
			return false;
		}

		#endregion

		#endregion Base Class Overrides
	}

	#endregion UnpinnedTabAreaControlDesigner
}
