#region using

using System;

#endregion

namespace Infragistics.Win.UltraWinGrid.ExcelExport
{
    #region Enums
    /// <summary>
    /// Enum used for BeginExportEventArgs.SetFileLimitBehaviour()
    /// </summary>
    public enum FileLimitBehaviour
    {
        /// <summary>
        /// Don't export data and throw a FileLimitExceededException. The export stops at that point.
        /// </summary>
        ThrowException,

        /// <summary>
        /// Don't export data if its beyond file size limit and mark it so that EndExportEventHandler.FileLimitReached is data is truncated else not
        /// </summary>
        TruncateData
    }
    #endregion Enums

	#region BeginExportEventHandler
	/// <summary>
	/// Represents the method that will handle the Grid.BeginExport event.
	/// </summary>
	public delegate void BeginExportEventHandler(object sender, BeginExportEventArgs e);
	#endregion //BeginExportEventHandler

	#region EndExportEventHandler
	/// <summary>
	/// Represents the method that will handle the Grid.EndExport event.
	/// </summary>
	public delegate void EndExportEventHandler(object sender, EndExportEventArgs e);
	#endregion //EndExportEventHandler
}
