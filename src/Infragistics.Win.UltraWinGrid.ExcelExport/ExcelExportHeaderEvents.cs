#region using

using System;

#endregion

namespace Infragistics.Win.UltraWinGrid.ExcelExport
{
    #region Enum HeaderTypes
    /// <summary>
    /// Used by <see cref="HeaderRowExportingEventArgs"/>.<b>Type</b> to indicate what type of header row is being exported.
    /// </summary>
    public enum HeaderTypes
    {
         /// <summary>
         /// BandHeaders indicates the header is a Band Header.
         /// </summary>
        BandHeader,

        /// <summary>
        /// GroupHeaders indicates the header is a Group Header.
        /// </summary>
        GroupHeader,
        
        /// <summary>
        /// ColumnHeaders indicates the header is a Column Header.
        /// </summary>
        ColumnHeader
    }
    #endregion Enum HeaderTypes
    #region HeaderRowExportingEventHandler
    /// <summary>
    /// Represents the method that will handle the Grid.HeaderRowExporting event.
    /// </summary>
    public delegate void  HeaderRowExportingEventHandler(object sender, HeaderRowExportingEventArgs e);
    #endregion //HeaderRowExportingEventHandler
    #region HeaderRowExportedEventHandler
    /// <summary>
    /// Represents the method that will handle the Grid.HeaderRowExported event.
    /// </summary>
    public delegate void HeaderRowExportedEventHandler(object sender, HeaderRowExportedEventArgs e);
    #endregion //HeaderRowExportedEventHandler
    #region HeaderCellExportingEventHandler
    /// <summary>
    /// Represents the method that will handle the Grid.HeaderCellExporting event.
    /// </summary>
    public delegate void HeaderCellExportingEventHandler(object sender, HeaderCellExportingEventArgs e);
    #endregion //HeaderCellExportingEventHandler
    #region HeaderCellExportedEventHandler
    /// <summary>
    /// Represents the method that will handle the Grid.HeaderCellExported event.
    /// </summary>
    public delegate void HeaderCellExportedEventHandler(object sender, HeaderCellExportedEventArgs e);
    #endregion //HeaderCellExportedEventHandler
}
