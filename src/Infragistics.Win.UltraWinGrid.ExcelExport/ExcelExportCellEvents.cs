#region using


#endregion

namespace Infragistics.Win.UltraWinGrid.ExcelExport
{
	#region CellExportingEventHandler
	/// <summary>
	/// Represents the method that will handle the Grid.CellExporting event.
	/// </summary>
	public delegate void CellExportingEventHandler(object sender, CellExportingEventArgs e);
	#endregion //CellExportingEventHandler

	#region CellExportedEventHandler
	/// <summary>
	/// Represents the method that will handle the Grid.CellExported event.
	/// </summary>
	public delegate void CellExportedEventHandler(object sender, CellExportedEventArgs e);
	#endregion //CellExportedEventHandler
}
