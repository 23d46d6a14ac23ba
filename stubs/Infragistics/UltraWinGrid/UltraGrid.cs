// Stand-in for Infragistics.Win.UltraWinGrid.UltraGrid (Infragistics WinForms grid): the grid control, with the keyboard
// actions (PerformAction) the entry screens use and row deletion.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinGrid
{
    public class UltraGrid : UltraGridBase
    {
        public UltraGrid()
        {
            ActiveRowScrollRegion = new RowScrollRegion(this);
        }

        public RowScrollRegion ActiveRowScrollRegion { get; }

        public bool PerformAction(UltraGridAction action) => PerformAction(action, false, false);

        /// <summary>
        /// Shift and control are ignored here, and any action not handled below does nothing and
        /// returns false. The real control treats the two flags as Shift and Ctrl held down during
        /// the action, and it carries out its other actions too.
        /// </summary>
        public bool PerformAction(UltraGridAction action, bool shift, bool control)
        {
            UltraGridCell cell = ActiveCell;
            UltraGridRow row = ActiveRow;
            switch (action)
            {
                case UltraGridAction.EnterEditMode:
                    return BeginEditing();
                case UltraGridAction.ExitEditMode:
                    return EndEditing(false);
                case UltraGridAction.CancelCurrentEditMode:
                    return EndEditing(true);
                case UltraGridAction.CommitRow:
                    if (!EndEditing(false)) return false;
                    UpdateData();
                    return true;
                case UltraGridAction.DeactivateCell:
                    return EndEditing(false) && SetActiveCell(null, false);
                case UltraGridAction.ActivateCell:
                    return cell != null || (row != null && MoveTo(row, FirstColumn(row.Band)));
                case UltraGridAction.NextCell:
                case UltraGridAction.NextCellByTab:
                    return StepCell(+1, true);
                case UltraGridAction.PrevCell:
                case UltraGridAction.PrevCellByTab:
                    return StepCell(-1, true);
                case UltraGridAction.NextCellInRow:
                    return StepCell(+1, false);
                case UltraGridAction.PrevCellInRow:
                    return StepCell(-1, false);
                case UltraGridAction.FirstCellInRow:
                    return row != null && MoveTo(row, FirstColumn(row.Band));
                case UltraGridAction.FirstCellInBand:
                case UltraGridAction.FirstCellInGrid:
                    return ShownCount > 0 && MoveTo(ShownRow(0), FirstColumn(ShownRow(0).Band));
                case UltraGridAction.FirstRowInBand:
                case UltraGridAction.FirstRowInGrid:
                case UltraGridAction.DataAreaFirstRow:
                    return ShownCount > 0 && MoveTo(ShownRow(0), cell?.Column);
                case UltraGridAction.LastRowInGrid:
                    return ShownCount > 0 && MoveTo(ShownRow(ShownCount - 1), cell?.Column);
                case UltraGridAction.AboveCell:
                case UltraGridAction.PrevRow:
                    return StepRow(-1, action == UltraGridAction.AboveCell);
                case UltraGridAction.BelowCell:
                case UltraGridAction.NextRow:
                    return StepRow(+1, action == UltraGridAction.BelowCell);
            }
            return false;
        }

        // Deletes the selected rows (the active row when none is selected), asking first.
        public void DeleteSelectedRows() => DeleteSelectedRows(true);

        public void DeleteSelectedRows(bool displayPrompt)
        {
            UltraGridRow[] toDelete = Selected.Rows.Count > 0 ? Selected.Rows.All : ActiveRow != null ? new[] { ActiveRow } : new UltraGridRow[0];
            DeleteRows(toDelete, displayPrompt);
        }

        internal override bool HandleKey(Keys keyData)
        {
            if (keyData != Keys.Delete || View.IsCurrentCellInEditMode) return false;
            UltraGridBand band = ActiveRow?.Band ?? DisplayLayout.Bands[0];
            DefaultableBoolean allow = band.OwnOverride != null && band.OwnOverride.AllowDelete != DefaultableBoolean.Default
                ? band.OwnOverride.AllowDelete : DisplayLayout.Override.AllowDelete;
            if (allow == DefaultableBoolean.False || Selected.Rows.Count == 0) return false;
            DeleteSelectedRows(true);
            return true;
        }

        internal override bool MoveOn(Keys keyData)
        {
            if ((keyData & Keys.KeyCode) != Keys.Tab) return false;
            PerformAction((keyData & Keys.Shift) != 0 ? UltraGridAction.PrevCellByTab : UltraGridAction.NextCellByTab);
            return true;
        }

        private UltraGridColumn FirstColumn(UltraGridBand band) => Columns(band).FirstOrDefault();

        // The band's columns a cell can be activated in, in screen order.
        private List<UltraGridColumn> Columns(UltraGridBand band)
            => band.Columns.Cast<UltraGridColumn>().Where(c => !c.Hidden && c.CellActivation != Activation.Disabled)
                .OrderBy(c => c.Header.VisiblePosition).ThenBy(c => c.Index).ToList();

        private bool MoveTo(UltraGridRow row, UltraGridColumn column)
        {
            if (row == null) return false;
            if (column == null || column.Band != row.Band) column = FirstColumn(row.Band);
            if (!EndEditing(false)) return false;
            return column == null ? SetActiveRow(row, false) : SetActiveCell(row.Cells[column], false);
        }

        private bool StepCell(int step, bool wrap)
        {
            UltraGridCell cell = ActiveCell;
            if (cell == null) return ActiveRow != null && MoveTo(ActiveRow, FirstColumn(ActiveRow.Band));
            List<UltraGridColumn> cols = Columns(cell.Row.Band);
            int i = cols.IndexOf(cell.Column) + step;
            if (i >= 0 && i < cols.Count) return MoveTo(cell.Row, cols[i]);
            if (!wrap) return false;
            int r = ShownIndex(cell.Row) + step;
            UltraGridRow next = ShownRow(r);
            if (next == null) return false;
            List<UltraGridColumn> nextCols = Columns(next.Band);
            return MoveTo(next, step > 0 ? nextCols.FirstOrDefault() : nextCols.LastOrDefault());
        }

        private bool StepRow(int step, bool sameBand)
        {
            UltraGridRow row = ActiveRow;
            if (row == null) return ShownCount > 0 && MoveTo(ShownRow(0), null);
            int r = ShownIndex(row) + step;
            UltraGridRow next = ShownRow(r);
            while (next != null && sameBand && next.Band != row.Band) next = ShownRow(r += step);
            return next != null && MoveTo(next, ActiveCell?.Column);
        }
    }

    // The scrolling part of the grid's rows.
    public class RowScrollRegion
    {
        private readonly UltraGridBase grid;

        internal RowScrollRegion(UltraGridBase grid) { this.grid = grid; }

        public void ScrollRowIntoView(UltraGridRow row)
        {
            int i = grid.ShownIndex(row);
            if (i < 0) return;
            try
            {
                if (i < grid.View.FirstDisplayedScrollingRowIndex || i >= grid.View.FirstDisplayedScrollingRowIndex + grid.View.DisplayedRowCount(false))
                    grid.View.FirstDisplayedScrollingRowIndex = i;
            }
            catch (InvalidOperationException) { }
        }
    }
}
