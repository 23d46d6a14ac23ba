/*
 * Lists two int-backed product kinds, WinForms and WebForms, hidden from IntelliSense.
 */
using System.ComponentModel;

namespace Infragistics.Win.UltraWinChart.WinChartHelper.Shared
{
	[EditorBrowsable( EditorBrowsableState.Never )]
	public enum ProductType : int
	{
		WinFormsComponent = 0,
		WebFormsComponent = 1,
	}
}
