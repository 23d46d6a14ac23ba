using System;

namespace Infragistics.Win.UltraWinTabbedMdi
{
    /// <summary>
    /// Represents the method that will handle the
    /// <see cref="UltraTabbedMdiManager.TabClosing"/> event of a <see cref="UltraTabbedMdiManager"/>.
    /// </summary>
    /// <param name="sender">Object that fired the event.</param>
    /// <param name="e"><see cref="CancelableMdiTabEventArgs"/> associated with the event.</param>
    public delegate void CancelableMdiTabEventHandler( object sender, CancelableMdiTabEventArgs e );

    /// <summary>
    /// Represents the method that will handle a cancelable tab group event.
    /// </summary>
    /// <param name="sender">Object that fired the event.</param>
    /// <param name="e"><see cref="CancelableMdiTabGroupEventArgs"/> associated with the event.</param>
    public delegate void CancelableMdiTabGroupEventHandler( object sender, CancelableMdiTabGroupEventArgs e );

    /// <summary>
    /// Represents the method that will handle the
    /// <see cref="UltraTabbedMdiManager.SplitterDragging"/> event of a <see cref="UltraTabbedMdiManager"/>.
    /// </summary>
    /// <param name="sender">Object that fired the event.</param>
    /// <param name="e"><see cref="MdiSplitterDraggingEventArgs"/> associated with the event.</param>
    public delegate void MdiSplitterDraggingEventHandler( object sender, MdiSplitterDraggingEventArgs e );

    /// <summary>
    /// Represents the method that will handle the
    /// <see cref="UltraTabbedMdiManager.InitializeContextMenu"/> event of a <see cref="UltraTabbedMdiManager"/>.
    /// </summary>
    /// <param name="sender">Object that fired the event.</param>
    /// <param name="e"><see cref="MdiTabContextMenuEventArgs"/> associated with the event.</param>
    public delegate void MdiTabContextMenuEventHandler( object sender, MdiTabContextMenuEventArgs e );

    /// <summary>
    /// Represents the method that will handle the
    /// <see cref="UltraTabbedMdiManager.TabDragOver"/> event of a <see cref="UltraTabbedMdiManager"/>.
    /// </summary>
    /// <param name="sender">Object that fired the event.</param>
    /// <param name="e"><see cref="MdiTabDragOverEventArgs"/> associated with the event.</param>
    public delegate void MdiTabDragOverEventHandler( object sender, MdiTabDragOverEventArgs e );

    /// <summary>
    /// Represents the method that will handle the
    /// <see cref="UltraTabbedMdiManager.TabDropped"/> event of a <see cref="UltraTabbedMdiManager"/>.
    /// </summary>
    /// <param name="sender">Object that fired the event.</param>
    /// <param name="e"><see cref="MdiTabDroppedEventArgs"/> associated with the event.</param>
    public delegate void MdiTabDroppedEventHandler( object sender, MdiTabDroppedEventArgs e );
}
