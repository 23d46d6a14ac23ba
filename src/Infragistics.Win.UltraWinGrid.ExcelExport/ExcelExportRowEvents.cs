#region using


#endregion

namespace Infragistics.Win.UltraWinGrid.ExcelExport
{
	#region InitializeRowEventHandler
	/// <summary>
	/// Represents the method that will handle the Grid.InitializeRowEventHandler event.
	/// </summary>
	public delegate void InitializeRowEventHandler(object sender, ExcelExportInitializeRowEventArgs e);
	#endregion //InitializeRowEventHandler

	#region RowExportingEventHandler
	/// <summary>
	/// Represents the method that will handle the Grid.RowExporting event.
	/// </summary>
	public delegate void RowExportingEventHandler(object sender, RowExportingEventArgs e);
	#endregion //RowExportingEventHandler

	#region RowExportedEventHandler
	/// <summary>
	/// Represents the method that will handle the Grid.RowExported event.
	/// </summary>
	public delegate void RowExportedEventHandler(object sender, RowExportedEventArgs e);
	#endregion //RowExportedEventHandler
}
