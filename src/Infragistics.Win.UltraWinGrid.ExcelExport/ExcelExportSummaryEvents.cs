#region using


#endregion

namespace Infragistics.Win.UltraWinGrid.ExcelExport
{
    #region SummaryRowExportingEventHandler
    /// <summary>
    /// Represents the method that will handle the Grid.SummaryRowExporting event.
    /// </summary>
    public delegate void SummaryRowExportingEventHandler(object sender, SummaryRowExportingEventArgs e);
    #endregion //SummaryRowExportingEventHandler
    #region SummaryRowExportedEventHandler
    /// <summary>
    /// Represents the method that will handle the Grid.SummaryRowExported event.
    /// </summary>
    public delegate void SummaryRowExportedEventHandler(object sender, SummaryRowExportedEventArgs e);
    #endregion //SummaryRowExportedEventHandler
    #region SummaryCellExportingEventHandler
    /// <summary>
    /// Represents the method that will handle the Grid.SummaryCellExporting event.
    /// </summary>
    public delegate void SummaryCellExportingEventHandler(object sender, SummaryCellExportingEventArgs e);
    #endregion //SummaryCellExportingEventHandler
    #region SummaryCellExportedEventHandler
    /// <summary>
    /// Represents the method that will handle the Grid.SummaryCellExported event.
    /// </summary>
    public delegate void SummaryCellExportedEventHandler(object sender, SummaryCellExportedEventArgs e);
    #endregion //SummaryCellExportedEventHandler
}
