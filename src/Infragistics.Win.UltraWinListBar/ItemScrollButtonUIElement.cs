/*
 * Scroll button element that GroupUIElement creates to step through a group's items; it adds
 * nothing beyond its base class.
 */
using System.Windows.Forms;
using Infragistics.Win;
using System.Security.Permissions;

namespace Infragistics.Win.UltraWinListBar
{
	public class ItemScrollButtonUIElement : ScrollButtonUIElement
	{
		/// <summary>
		/// Passes the parent and arrow direction straight to the base; GroupUIElement picks Up,
		/// Down, Left or Right.
		/// </summary>
		public ItemScrollButtonUIElement(	UIElement parent, System.Windows.Forms.ScrollButton direction) : base(parent, direction)
		{
		}
	}
}
