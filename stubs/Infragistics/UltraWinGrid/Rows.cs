// Stand-in for the row side of Infragistics.Win.UltraWinGrid (Infragistics WinForms grid): rows, cells, their collections,
// the selection and the event manager. A row stands for one item of the bound list; a cell reads and writes the item's
// property (or column of a DataRowView) named by its column's key, or holds its own value in an unbound column.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Infragistics.Win.UltraWinGrid
{
    /// <summary>
    /// Rows are made only when needed: every count, index, enumeration or summary first asks the
    /// grid to build the collection's rows, and enumeration walks a copy of the row list. Each row
    /// reads and writes its bound item through the column's property and keeps unbound values in
    /// its own dictionary. A row makes its child collections on demand, one for each band whose
    /// parent band is the row's own band and which has a child property. A cell's effective
    /// activation combines its own, its row's and its column's settings and takes the most
    /// restrictive of them. Selection, expansion, deletion and editing are all handed back to the
    /// grid.
    /// </summary>
    public class RowsCollection : IEnumerable
    {
        internal readonly List<UltraGridRow> Items = new List<UltraGridRow>();

        internal RowsCollection(UltraGridBase grid, UltraGridBand band, UltraGridRow parentRow, IList list)
        {
            Grid = grid;
            Band = band;
            ParentRow = parentRow;
            List = list;
        }

        internal UltraGridBase Grid { get; }
        internal IList List { get; set; }
        internal bool Loaded { get; set; }
        internal bool Loading { get; set; }
        public UltraGridBand Band { get; internal set; }
        public UltraGridRow ParentRow { get; }

        public int Count
        {
            get
            {
                Grid.EnsureRows(this);
                return Items.Count;
            }
        }

        public UltraGridRow this[int index]
        {
            get
            {
                Grid.EnsureRows(this);
                return Items[index];
            }
        }

        public UltraGridRow GetItem(int index) => this[index];

        // ReloadData makes the rows again from the list; FireInitializeRow raises InitializeRow on each row again;
        // RefreshDisplay redraws. Each evaluates the filters again.
        public void Refresh(RefreshRow action) => Grid.RefreshRows(this, action);

        public SummaryValuesCollection SummaryValues
        {
            get
            {
                Grid.EnsureRows(this);
                return new SummaryValuesCollection(this);
            }
        }

        public void ExpandAll(bool recursive)
        {
            foreach (UltraGridRow r in this)
            {
                r.Expanded = true;
                if (recursive)
                    foreach (RowsCollection c in r.ChildCollections()) c.ExpandAll(true);
            }
        }

        public IEnumerator GetEnumerator()
        {
            Grid.EnsureRows(this);
            return new RowEnumerator(Items.ToArray());
        }
    }

    public class RowEnumerator : IEnumerator
    {
        private readonly UltraGridRow[] rows;
        private int position = -1;

        internal RowEnumerator(UltraGridRow[] rows) { this.rows = rows; }

        public UltraGridRow Current => rows[position];

        object IEnumerator.Current => Current;

        public bool MoveNext() => ++position < rows.Length;

        public void Reset() => position = -1;
    }

    public class UltraGridRow
    {
        private readonly Dictionary<UltraGridColumn, object> unbound = new Dictionary<UltraGridColumn, object>();
        private readonly Dictionary<UltraGridBand, RowsCollection> children = new Dictionary<UltraGridBand, RowsCollection>();
        private CellsCollection cells;
        private bool hidden;
        private bool expanded;
        private Activation activation;
        private bool inEdit;

        internal UltraGridRow(RowsCollection parentCollection, object listObject, int listIndex)
        {
            ParentCollection = parentCollection;
            ListObject = listObject;
            ListIndex = listIndex;
        }

        internal UltraGridBase Grid => ParentCollection.Grid;
        internal int Position { get; set; }

        public RowsCollection ParentCollection { get; }
        public UltraGridBand Band => ParentCollection.Band;
        public object ListObject { get; }
        public int ListIndex { get; internal set; }
        public int Index => Position;
        public bool IsFilteredOut { get; internal set; }
        public Appearance Appearance { get; set; } = new Appearance();
        public ShowExpansionIndicator ExpansionIndicator { get; set; }
        public UltraGridRow ParentRow => ParentCollection.ParentRow;
        public bool IsActiveRow => Grid.ActiveRow == this;

        public CellsCollection Cells => cells ?? (cells = new CellsCollection(this));

        public bool Hidden
        {
            get => hidden;
            set { hidden = value; Grid.ShowRows(); }
        }

        public Activation Activation
        {
            get => activation;
            set { activation = value; Grid.InvalidateRow(this); }
        }

        public bool Selected
        {
            get => Grid.Selected.Rows.Contains(this);
            set => Grid.SelectRow(this, value);
        }

        /// <summary>
        /// This property is internal in this stub, so code outside the library cannot read or set
        /// it, unlike the Infragistics UltraGridRow, whose Expanded property is public. Here it can
        /// be changed only through RowsCollection.ExpandAll.
        /// </summary>
        internal bool Expanded
        {
            get => expanded;
            set
            {
                if (value == expanded) return;
                if (value && !Grid.FireBeforeRowExpanded(this)) return;
                expanded = value;
                Grid.ShowRows();
            }
        }

        public bool HasParent() => ParentRow != null;

        public bool HasChild() => ChildCollections().Any(c => c.Count > 0);

        public UltraGridRow GetChild(ChildRow which)
        {
            RowsCollection c = ChildCollections().FirstOrDefault(x => x.Count > 0);
            return c == null ? null : which == ChildRow.First ? c[0] : c[c.Count - 1];
        }

        public bool HasNextSibling() => Index < ParentCollection.Count - 1;

        public UltraGridRow GetSibling(SiblingRow which)
        {
            RowsCollection rows = ParentCollection;
            int i = Index;
            switch (which)
            {
                case SiblingRow.First: return rows.Count > 0 ? rows[0] : null;
                case SiblingRow.Last: return rows.Count > 0 ? rows[rows.Count - 1] : null;
                case SiblingRow.Next: return i + 1 < rows.Count ? rows[i + 1] : null;
                case SiblingRow.Previous: return i > 0 ? rows[i - 1] : null;
                case SiblingRow.NextVisible:
                    for (int k = i + 1; k < rows.Count; k++) if (rows[k].IsShown) return rows[k];
                    return null;
                case SiblingRow.PreviousVisible:
                    for (int k = i - 1; k >= 0; k--) if (rows[k].IsShown) return rows[k];
                    return null;
            }
            return null;
        }

        internal bool IsShown => !hidden && !(IsFilteredOut && Grid.HidesFilteredRows(Band));

        // Removes the row's item from the bound list (after BeforeRowsDeleted, without its prompt).
        public bool Delete() => Delete(false);

        public bool Delete(bool displayPrompt) => Grid.DeleteRows(new[] { this }, displayPrompt);

        public void Refresh() => Grid.InvalidateRow(this);

        internal object GetValue(UltraGridColumn column)
        {
            if (column.Property != null)
            {
                try { return column.Property.GetValue(ListObject); }
                catch (Exception) { return null; }
            }
            if (unbound.TryGetValue(column, out object v)) return v;
            return column.DefaultCellValue;
        }

        // A bound item that is an IEditableObject is put in edit before its first cell is written (BeginEdit) and
        // taken out when the row's update is committed (EndEdit), as a bound grid does.
        internal void SetValue(UltraGridColumn column, object value)
        {
            if (column.Property == null)
            {
                unbound[column] = value;
                return;
            }
            if (!inEdit && ListObject is System.ComponentModel.IEditableObject item)
            {
                item.BeginEdit();
                inEdit = true;
            }
            column.Property.SetValue(ListObject, value);
        }

        internal void CommitEdit()
        {
            if (!inEdit) return;
            inEdit = false;
            ((System.ComponentModel.IEditableObject)ListObject).EndEdit();
        }

        internal IEnumerable<RowsCollection> ChildCollections()
        {
            if (Band?.Layout == null) yield break;
            foreach (UltraGridBand b in Band.Layout.Bands)
            {
                if (b.ParentBand != Band || b.ChildProperty == null) continue;
                if (!children.TryGetValue(b, out RowsCollection rows))
                {
                    IList list = null;
                    try { list = b.ChildProperty.GetValue(ListObject) as IList; } catch (Exception) { }
                    children[b] = rows = new RowsCollection(Grid, b, this, list ?? new ArrayList());
                }
                yield return rows;
            }
        }

        internal IEnumerable<RowsCollection> LoadedChildren => children.Values;
    }

    // Group-by rows are not made by the stand-in (it does not group); the type is here for the code's type tests.
    public class UltraGridGroupByRow : UltraGridRow
    {
        internal UltraGridGroupByRow(RowsCollection parentCollection, object value) : base(parentCollection, null, -1)
        {
            Value = value;
            Rows = new RowsCollection(parentCollection.Grid, parentCollection.Band, this, new ArrayList());
        }

        public RowsCollection Rows { get; }
        public object Value { get; }
        public string Description => Convert.ToString(Value);
    }

    public class CellsCollection : IEnumerable
    {
        private readonly Dictionary<UltraGridColumn, UltraGridCell> cells = new Dictionary<UltraGridColumn, UltraGridCell>();
        private readonly UltraGridRow row;

        internal CellsCollection(UltraGridRow row) { this.row = row; }

        public UltraGridCell this[string key] => this[row.Band.Columns[key]];

        public UltraGridCell this[int index] => this[row.Band.Columns[index]];

        public UltraGridCell this[UltraGridColumn column]
        {
            get
            {
                if (!cells.TryGetValue(column, out UltraGridCell c)) cells[column] = c = new UltraGridCell(row, column);
                return c;
            }
        }

        public IEnumerator GetEnumerator()
        {
            var list = new List<UltraGridCell>();
            foreach (UltraGridColumn c in row.Band.Columns) list.Add(this[c]);
            return list.GetEnumerator();
        }
    }

    public class UltraGridCell
    {
        private Activation activation;

        internal UltraGridCell(UltraGridRow row, UltraGridColumn column)
        {
            Row = row;
            Column = column;
        }

        public UltraGridRow Row { get; }
        public UltraGridColumn Column { get; }
        public object ValueList { get => Column.ValueList; set { if (Column.ValueList != value) Column.ValueList = value; } }

        // Writing goes through BeforeCellUpdate to the bound item, then AfterCellUpdate; a cell being edited shows the
        // value written in its editor, as the control does, so the edit's end keeps it.
        public object Value
        {
            get => Row.GetValue(Column);
            set { if (Row.Grid.UpdateCell(this, value, false)) Row.Grid.CancelEdit(this); }
        }

        // The text shown: the editor's text while editing, else the value as the column formats or lists it.
        public string Text
        {
            get => Row.Grid.CellText(this);
            set => Row.Grid.SetCellText(this, value);
        }

        // The value as it was when the cell was last activated or entered edit mode.
        public object OriginalValue { get; internal set; }

        public Activation Activation
        {
            get => activation;
            set { activation = value; Row.Grid.InvalidateRow(Row); }
        }

        internal Activation EffectiveActivation
        {
            get
            {
                Activation[] all = { activation, Row.Activation, Column.EffectiveActivation };
                if (Array.IndexOf(all, Activation.Disabled) >= 0) return Activation.Disabled;
                if (Array.IndexOf(all, Activation.NoEdit) >= 0) return Activation.NoEdit;
                if (Array.IndexOf(all, Activation.ActivateOnly) >= 0) return Activation.ActivateOnly;
                return Activation.AllowEdit;
            }
        }

        public bool Selected
        {
            get => Row.Grid.IsCellSelected(this);
            set => Row.Grid.SelectCell(this, value);
        }

        public bool DroppedDown
        {
            get => Row.Grid.IsDroppedDown(this);
            set => Row.Grid.SetDroppedDown(this, value);
        }

        public int SelStart
        {
            get => Row.Grid.EditorTextBox(this)?.SelectionStart ?? 0;
            set { var t = Row.Grid.EditorTextBox(this); if (t != null) t.SelectionStart = value; }
        }

        public int SelLength
        {
            get => Row.Grid.EditorTextBox(this)?.SelectionLength ?? 0;
            set { var t = Row.Grid.EditorTextBox(this); if (t != null) t.SelectionLength = value; }
        }

        public string SelText
        {
            get => Row.Grid.EditorTextBox(this)?.SelectedText ?? string.Empty;
            set { var t = Row.Grid.EditorTextBox(this); if (t != null) t.SelectedText = value; }
        }

        // Drops the edit in progress: the editor shows the cell's value again.
        public void CancelUpdate() => Row.Grid.CancelEdit(this);

        public void Refresh() => Row.Grid.InvalidateRow(Row);
    }

    public class SelectedRowsCollection : IEnumerable
    {
        private readonly List<UltraGridRow> list = new List<UltraGridRow>();

        public SelectedRowsCollection() { }

        public int Count => list.Count;

        public UltraGridRow this[int index] => list[index];

        internal bool Contains(UltraGridRow row) => list.Contains(row);

        internal void Add(UltraGridRow row)
        {
            if (!list.Contains(row)) list.Add(row);
        }

        internal void Remove(UltraGridRow row) => list.Remove(row);

        internal void Clear() => list.Clear();

        internal UltraGridRow[] All => list.ToArray();

        public IEnumerator GetEnumerator() => list.ToArray().GetEnumerator();
    }

    /// <summary>
    /// Nothing in this stub adds to this list, so Selected.Columns is always empty, unlike the
    /// Infragistics grid, where selecting column headers fills it.
    /// </summary>
    public class SelectedColsCollection : IEnumerable
    {
        private readonly List<ColumnHeader> list = new List<ColumnHeader>();

        public SelectedColsCollection() { }

        public int Count => list.Count;

        public ColumnHeader this[int index] => list[index];

        public IEnumerator GetEnumerator() => list.ToArray().GetEnumerator();
    }

    public class Selected
    {
        public Selected() { }

        public SelectedRowsCollection Rows { get; } = new SelectedRowsCollection();
        public SelectedColsCollection Columns { get; } = new SelectedColsCollection();
        internal HashSet<UltraGridCell> Cells { get; } = new HashSet<UltraGridCell>();
    }

    // Events switched off here are not raised; an event (but InitializeRow, raised for child rows too) is also not raised again
    // while its own handler runs.
    public class GridEventManager
    {
        private readonly HashSet<GridEventIds> disabled = new HashSet<GridEventIds>();
        private readonly HashSet<GridEventIds> inProgress = new HashSet<GridEventIds>();

        internal GridEventManager() { }

        public void SetEnabled(GridEventIds eventId, bool enabled)
        {
            if (enabled) disabled.Remove(eventId);
            else disabled.Add(eventId);
        }

        internal bool Fire(GridEventIds eventId, Action raise)
        {
            if (disabled.Contains(eventId) || (inProgress.Contains(eventId) && eventId != GridEventIds.InitializeRow)) return false;
            bool outer = inProgress.Add(eventId);
            try { raise(); }
            finally { if (outer) inProgress.Remove(eventId); }
            return true;
        }
    }
}
