#region using


#endregion

namespace Infragistics.Win.UltraWinGrid.ExcelExport
{
    #region InitializeColumnEventHandler
    /// <summary>
    /// Represents the method that will handle the Grid.InitializeColumn event.
    /// </summary>
    public delegate void InitializeColumnEventHandler(object sender, InitializeColumnEventArgs e);
    #endregion //InitializeColumnEventHandler
}
