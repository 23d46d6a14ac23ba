/*
 * Declares a read-only UltraLicense property, hidden from IntelliSense by EditorBrowsable.
 */
using System.ComponentModel;

namespace Infragistics.Win.UltraWinChart.WinChartHelper.Shared
{
	[EditorBrowsable( EditorBrowsableState.Never )]
	public interface IUltraLicensedComponent
	{
		UltraLicense License { get; }
	}
}
