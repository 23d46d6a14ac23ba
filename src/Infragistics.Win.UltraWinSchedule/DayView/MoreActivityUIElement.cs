#region Using directives

using System.Drawing.Design;
using System.Drawing.Text;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.UltraWinSchedule;

#endregion //Using directives	

namespace Infragistics.Win.UltraWinSchedule.DayView
{
	/// <summary>
	/// MoreActivity UIElement
	/// </summary>
	/// <seealso cref="UIElement"/>
	public class MoreActivityUIElement : UIElement
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="MoreActivityUIElement"/> class.
		/// </summary>
		/// <param name="parent">Parent element reference.</param>  
		public MoreActivityUIElement(UIElement parent): base(parent)
		{
		}
	}
}
