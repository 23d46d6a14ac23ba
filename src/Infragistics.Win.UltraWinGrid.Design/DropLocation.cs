/*
 * Declares four edge positions, left, top, right and bottom, for drops.
 */
using System.Windows.Forms;

using Infragistics.Shared;
using Infragistics.Win.UltraWinGrid;

namespace Infragistics.Win.UltraWinGrid.Design
{
	internal enum DropLocation
	{
		Left,
		Top,
		Right,
		Bottom
	};
	

}
