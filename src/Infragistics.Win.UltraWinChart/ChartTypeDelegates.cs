/*
 * Declares two internal delegates: one returns a ChartType, one signals a change.
 */
using System;
using Infragistics.UltraChart.Shared.Styles;

namespace Infragistics.Win.UltraWinChart
{
	internal delegate ChartType ChartTypeAccessor();

	internal delegate void ChartTypeChangedEventHandler( object sender, EventArgs e );
}
