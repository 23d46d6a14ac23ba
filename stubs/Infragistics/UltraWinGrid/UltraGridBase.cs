// Stand-in for Infragistics.Win.UltraWinGrid.UltraGridBase (Infragistics WinForms grid): the part the grid, combo and
// drop-down share. It binds to a data source (DataTable, DataView, DataSet with DataMember, IList, the program's list
// classes), makes band 0's columns from the bound item properties, keeps one row per list item with cells that read and
// write the items, raises the grid events, and shows it all in a DataGridView in virtual mode.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinGrid
{
    public abstract class UltraGridBase : System.Windows.Forms.Control, ISupportInitialize
    {
        internal readonly GridView View;
        private readonly Label summaryLabel;
        private object dataSource;
        private string dataMember = string.Empty;
        private IBindingList notifying;
        private RowsCollection rows;
        private readonly List<UltraGridRow> shown = new List<UltraGridRow>();
        private UltraGridRow activeRow;
        private UltraGridCell activeCell;
        private int updateDepth;
        private bool initializing, bindPending, layoutPending, rebuildPending, inLayoutEvent, syncing, committing, reloadPosted;
        private bool rowsDirty;
        private int initializingRows;
        private readonly HashSet<Control> hookedEditors = new HashSet<Control>();

        public event InitializeLayoutEventHandler InitializeLayout;
        public event InitializeRowEventHandler InitializeRow;
        public event BeforeCellUpdateEventHandler BeforeCellUpdate;
        public event CellEventHandler AfterCellUpdate;
        public event CellEventHandler CellChange;
        public event CellEventHandler AfterCellListCloseUp;
        public event ErrorEventHandler Error;
        public event CellDataErrorEventHandler CellDataError;
        public event BeforeRowsDeletedEventHandler BeforeRowsDeleted;
        public event EventHandler AfterRowsDeleted;
        public event BeforeRowFilterDropDownEventHandler BeforeRowFilterDropDown;
        public event AfterRowFilterChangedEventHandler AfterRowFilterChanged;
        public event BeforeCustomRowFilterDialogEventHandler BeforeCustomRowFilterDialog;
        public event FilterRowEventHandler FilterRow;
        public event BeforeSortChangeEventHandler BeforeSortChange;
        public event BandEventHandler AfterSortChange;
        public event EventHandler AfterRowActivate;
        public event CancelEventHandler BeforeRowDeactivate;
        public event CancelableCellEventHandler BeforeCellActivate;
        public event EventHandler AfterCellActivate;
        public event CancelEventHandler BeforeCellDeactivate;
        public event CancelEventHandler BeforeEnterEditMode;
        public event CancelableRowEventHandler BeforeRowExpanded;

        protected UltraGridBase()
        {
            DisplayLayout = new UltraGridLayout(this);
            DisplayLayout.Bands.Add(new UltraGridBand(string.Empty, -1));
            rows = new RowsCollection(this, DisplayLayout.Bands[0], null, new ArrayList()) { Loaded = true };
            View = new GridView(this)
            {
                Dock = DockStyle.Fill, VirtualMode = true, AllowUserToAddRows = false, AllowUserToDeleteRows = false,
                AutoGenerateColumns = false, AllowUserToResizeRows = false, MultiSelect = true, RowHeadersWidth = 24,
                BackgroundColor = SystemColors.Window, EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2,
            };
            // The view has its binding context from the start: Mono's DataGridView makes it when a list cell's items are
            // first used, and then moves the current cell back to the first cell.
            View.BindingContext = new BindingContext();
            summaryLabel = new Label { Dock = DockStyle.Bottom, Visible = false, Height = 18, TextAlign = ContentAlignment.MiddleRight };
            HookView();
            PlaceView();
        }

        // The grid shows its rows in itself; a combo shows them in its drop-down.
        protected virtual void PlaceView()
        {
            Controls.Add(View);
            Controls.Add(summaryLabel);
        }

        public UltraGridLayout DisplayLayout { get; }
        public GridEventManager EventManager { get; } = new GridEventManager();
        public Selected Selected { get; } = new Selected();
        public bool SupportThemes { get; set; } = true;
        public AlphaBlendMode AlphaBlendMode { get; set; }

        protected override Size DefaultSize => new Size(300, 150);

        public object DataSource
        {
            get => dataSource;
            set => SetDataBinding(value, dataMember);
        }

        public RowsCollection Rows
        {
            get
            {
                EnsureRows(rows);
                return rows;
            }
        }

        public UltraGridRow ActiveRow
        {
            get => activeRow;
            set => SetActiveRow(value, false);
        }

        public UltraGridCell ActiveCell
        {
            get => activeCell;
            set => SetActiveCell(value, false);
        }

        private void SetDataBinding(object source, string member)
        {
            if (notifying != null) notifying.ListChanged -= OnListChanged;
            notifying = null;
            dataSource = source;
            dataMember = member ?? string.Empty;
            if (initializing) bindPending = true;
            else Bind();
        }

        public void BeginUpdate()
        {
            updateDepth++;
        }

        public void EndUpdate()
        {
            if (updateDepth > 0) updateDepth--;
            if (updateDepth == 0) ApplyLayout(false);
        }

        public void BeginInit() => initializing = true;

        public void EndInit()
        {
            initializing = false;
            if (bindPending)
            {
                bindPending = false;
                Bind();
            }
            else ApplyLayout(true);
        }

        /// <summary>
        /// In this stub this only holds back layout and row display, the same as BeginUpdate. The
        /// real control's method pauses the syncing of its rows with changes in the bound data
        /// source.
        /// </summary>
        public void SuspendRowSynchronization() => updateDepth++;

        public void ResumeRowSynchronization() => EndUpdate();

        public UltraGridRow GetRow(ChildRow which)
        {
            RowsCollection r = Rows;
            if (r.Count == 0) return null;
            return which == ChildRow.First ? r[0] : r[r.Count - 1];
        }

        // Ends the edit in progress (writing it to the row) and ends any pending item edit on the bound list.
        public void UpdateData()
        {
            if (View.IsCurrentCellInEditMode) View.EndEdit();
            foreach (UltraGridRow r in LoadedCollections().SelectMany(c => c.Items).ToList())
            {
                r.CommitEdit();
                if (r.ListObject is DataRowView v && v.IsEdit) v.EndEdit();
            }
        }

        // ---- binding -------------------------------------------------------------------------------------------

        private void Bind()
        {
            if (View.IsCurrentCellInEditMode) View.CancelEdit();
            activeRow?.CommitEdit();
            activeRow = null;
            activeCell = null;
            Selected.Rows.Clear();
            UltraGridBand band0 = DisplayLayout.Bands[0];
            IList list = null;
            PropertyDescriptorCollection props = null;
            if (dataSource != null)
            {
                list = ListHelper.GetList(dataSource, dataMember);
                props = ListHelper.GetItemProperties(list, null);
            }
            var childBands = new List<UltraGridBand>();
            if (props != null)
            {
                band0.Columns.Rebind(props, ListProperties(props).Select(p => p.Name).ToList());
                AddChildBands(band0, list, new List<PropertyDescriptor>(), props, childBands);
            }
            else band0.Columns.Clear();
            DisplayLayout.Bands.SetChildren(childBands);
            rows = new RowsCollection(this, band0, null, list ?? new ArrayList());
            notifying = list as IBindingList;
            if (notifying != null) notifying.ListChanged += OnListChanged;
            // As the control does, InitializeLayout comes whenever there is a data source, an empty one too.
            inLayoutEvent = true;
            try { if (dataSource != null) Fire(GridEventIds.InitializeLayout, () => InitializeLayout?.Invoke(this, new InitializeLayoutEventArgs(DisplayLayout))); }
            finally { inLayoutEvent = false; }
            LoadRows(rows);
            ApplyLayout(true);
            AfterBind();
        }

        internal virtual void AfterBind() { }

        // A combo's or drop-down's rows are a list to pick from, not cells to edit.
        internal virtual bool ListOnly => false;

        private static IEnumerable<PropertyDescriptor> ListProperties(PropertyDescriptorCollection props)
        {
            foreach (PropertyDescriptor p in props)
                if (typeof(IList).IsAssignableFrom(p.PropertyType) && !p.PropertyType.IsArray) yield return p;
        }

        // Relations of a DataView (and list properties of items) become child bands, two levels deep at most.
        private void AddChildBands(UltraGridBand parent, IList list, List<PropertyDescriptor> path, PropertyDescriptorCollection props, List<UltraGridBand> result)
        {
            // This stub stops adding child bands two levels below band 0. The real control builds
            // deeper hierarchies, up to its layout's MaxBandDepth.
            if (path.Count >= 2 || list == null) return;
            foreach (PropertyDescriptor p in ListProperties(props))
            {
                var accessors = new List<PropertyDescriptor>(path) { p };
                PropertyDescriptorCollection childProps = ListHelper.GetItemProperties(list, accessors.ToArray());
                UltraGridBand band = FindBand(p.Name) ?? new UltraGridBand(p.Name, 0);
                band.Attach(DisplayLayout, parent);
                band.ChildProperty = p;
                band.Columns.Rebind(childProps, ListProperties(childProps).Select(c => c.Name).ToList());
                result.Add(band);
                AddChildBands(band, list, accessors, childProps, result);
            }
        }

        private UltraGridBand FindBand(string key)
        {
            foreach (UltraGridBand b in DisplayLayout.Bands)
                if (b.ParentBand != null && b.Key == key) return b;
            return null;
        }

        private void OnListChanged(object sender, ListChangedEventArgs e)
        {
            if (e.ListChangedType == ListChangedType.ItemChanged)
            {
                View.Invalidate();
                return;
            }
            if (e.ListChangedType == ListChangedType.PropertyDescriptorAdded || e.ListChangedType == ListChangedType.PropertyDescriptorDeleted
                || e.ListChangedType == ListChangedType.PropertyDescriptorChanged) return;
            rowsDirty = true;
            if (IsHandleCreated && !reloadPosted)
            {
                reloadPosted = true;
                BeginInvoke(new Action(() =>
                {
                    reloadPosted = false;
                    if (rowsDirty) Reload(rows);
                }));
            }
        }

        internal void EnsureRows(RowsCollection coll)
        {
            if (coll.Loading) return;
            if (!coll.Loaded || (coll == rows && rowsDirty) || (coll.List != null && (coll != rows || !(coll.List is IBindingList)) && coll.List.Count != coll.Items.Count))
                Reload(coll);
        }

        private void LoadRows(RowsCollection coll)
        {
            coll.Loading = true;
            Loads++;
            try
            {
                // The rows of items still in the list stay, with their unbound cells and settings.
                var kept = coll.Items.ToList();
                coll.Items.Clear();
                IList list = coll.List;
                if (list != null)
                    for (int i = 0; i < list.Count; i++)
                    {
                        UltraGridRow row = kept.FirstOrDefault(r => SameItem(r.ListObject, list[i]));
                        if (row == null) row = new UltraGridRow(coll, list[i], i);
                        else kept.Remove(row);
                        row.ListIndex = i;
                        coll.Items.Add(row);
                    }
                coll.Loaded = true;
                if (coll == rows) rowsDirty = false;
                SortCollection(coll);
                foreach (UltraGridRow r in coll.Items.ToArray()) FireInitializeRow(r);
                FilterCollection(coll);
            }
            finally { coll.Loading = false; }
        }

        // Makes the rows again, keeping the active row and the selection where their items are still there.
        private void Reload(RowsCollection coll)
        {
            object active = activeRow?.ParentCollection == coll ? activeRow.ListObject : null;
            string cellKey = activeCell?.Column.Key;
            var selectedItems = Selected.Rows.All.Where(r => r.ParentCollection == coll).Select(r => r.ListObject).ToList();
            LoadRows(coll);
            if (active != null)
            {
                UltraGridRow again = coll.Items.FirstOrDefault(r => SameItem(r.ListObject, active));
                activeRow = again;
                activeCell = again != null && cellKey != null && again.Band.Columns.Exists(cellKey) ? again.Cells[cellKey] : null;
            }
            foreach (UltraGridRow r in Selected.Rows.All)
                if (r.ParentCollection == coll) Selected.Rows.Remove(r);
            foreach (UltraGridRow r in coll.Items)
                if (selectedItems.Any(o => SameItem(o, r.ListObject))) Selected.Rows.Add(r);
            ShowRows();
        }

        private static bool SameItem(object a, object b)
        {
            if (a is DataRowView va && b is DataRowView vb) return va.Row == vb.Row;
            return ReferenceEquals(a, b);
        }

        // The values InitializeRow's handler writes initialise the row: they raise no BeforeCellUpdate or AfterCellUpdate.
        internal void FireInitializeRow(UltraGridRow row)
        {
            initializingRows++;
            try { Fire(GridEventIds.InitializeRow, () => InitializeRow?.Invoke(this, new InitializeRowEventArgs(row))); }
            finally { initializingRows--; }
        }

        internal bool Fire(GridEventIds id, Action raise) => EventManager.Fire(id, raise);

        // A sort indicator set in code raises BeforeSortChange (which may cancel) and then AfterSortChange on a grid, as
        // the control does, but not within InitializeLayout.
        internal bool SortChange(UltraGridBand band, bool after)
        {
            if (!(this is UltraGrid) || inLayoutEvent) return true;
            if (after) return Fire(GridEventIds.AfterSortChange, () => AfterSortChange?.Invoke(this, new BandEventArgs(band)));
            var e = new BeforeSortChangeEventArgs();
            Fire(GridEventIds.BeforeSortChange, () => BeforeSortChange?.Invoke(this, e));
            return !e.Cancel;
        }

        internal void RefreshRows(RowsCollection coll, RefreshRow action)
        {
            // Reloading the data ends the rows' pending edits first.
            if (action == RefreshRow.ReloadData)
                foreach (UltraGridRow r in coll.Items) r.CommitEdit();
            // A list that tells of no changes is read again when it holds other items than the rows show.
            if (action == RefreshRow.ReloadData || !coll.Loaded || (coll.List != null && (coll.List.Count != coll.Items.Count
                || coll.Items.Any(r => !SameItem(r.ListObject, coll.List[r.ListIndex]))))) Reload(coll);
            else if (action == RefreshRow.FireInitializeRow) FireInitializeRows(coll);
            SortCollection(coll);
            FilterCollection(coll);
            ShowRows();
        }

        // InitializeRow again on the rows and on their child rows (child rows not made yet are made, which raises it).
        private void FireInitializeRows(RowsCollection coll)
        {
            foreach (UltraGridRow r in coll.Items.ToArray())
            {
                FireInitializeRow(r);
                foreach (RowsCollection child in r.ChildCollections().ToList())
                {
                    if (!child.Loaded) EnsureRows(child);
                    else FireInitializeRows(child);
                }
            }
        }

        private IEnumerable<RowsCollection> LoadedCollections()
        {
            var stack = new Stack<RowsCollection>();
            stack.Push(rows);
            while (stack.Count > 0)
            {
                RowsCollection c = stack.Pop();
                yield return c;
                foreach (UltraGridRow r in c.Items)
                    foreach (RowsCollection child in r.LoadedChildren) stack.Push(child);
            }
        }

        // ---- sorting and filtering ------------------------------------------------------------------------------

        private static void SortCollection(RowsCollection coll)
        {
            List<UltraGridColumn> keys = coll.Band?.SortedColumns.Items;
            List<UltraGridRow> ordered = keys == null || keys.Count == 0
                ? coll.Items.OrderBy(r => r.ListIndex).ToList()
                : coll.Items.OrderBy(r => r, Comparer<UltraGridRow>.Create((a, b) =>
                {
                    foreach (UltraGridColumn c in keys)
                    {
                        int n = FilterCondition.Compare(Plain(a.Cells[c].Value), Plain(b.Cells[c].Value));
                        if (n != 0) return c.SortIndicator == SortIndicator.Descending ? -n : n;
                    }
                    return a.ListIndex.CompareTo(b.ListIndex);
                })).ToList();
            coll.Items.Clear();
            coll.Items.AddRange(ordered);
            for (int i = 0; i < ordered.Count; i++) ordered[i].Position = i;
        }

        private static object Plain(object v) => v == DBNull.Value ? null : v;

        private void FilterCollection(RowsCollection coll)
        {
            UltraGridBand band = coll.Band;
            bool any = band != null && band.ColumnFilters.Cast<ColumnFilter>().Any(f => f.FilterConditions.Count > 0);
            foreach (UltraGridRow r in coll.Items)
            {
                if (!any)
                {
                    r.IsFilteredOut = false;
                    continue;
                }
                var e = new FilterRowEventArgs(!band.ColumnFilters.Passes(r));
                Fire(GridEventIds.FilterRow, () => FilterRow?.Invoke(this, e));
                r.IsFilteredOut = e.RowFilteredOut;
            }
        }

        internal bool HidesFilteredRows(UltraGridBand band)
        {
            RowFilterAction action = band?.OwnOverride != null && band.OwnOverride.RowFilterAction != RowFilterAction.Default
                ? band.OwnOverride.RowFilterAction : DisplayLayout.Override.RowFilterAction;
            return action == RowFilterAction.Default || action == RowFilterAction.HideFilteredOutRows;
        }

        internal void ResortAndShow()
        {
            foreach (RowsCollection c in LoadedCollections().ToList()) SortCollection(c);
            ShowRows();
        }

        internal void RefilterAndShow()
        {
            foreach (RowsCollection c in LoadedCollections().ToList()) FilterCollection(c);
            ShowRows();
        }

        internal IEnumerable<UltraGridRow> RowsOfBand(UltraGridBand band, bool shownOnly)
        {
            if (shownOnly) return shown.Where(r => r.Band == band).ToList();
            return LoadedCollections().Where(c => c.Band == band).SelectMany(c => c.Items).ToList();
        }

        // ---- display --------------------------------------------------------------------------------------------

        // Lays out the DataGridView's columns from the bands' columns (rebuild makes them anew).
        internal void ApplyLayout(bool rebuild)
        {
            if (updateDepth > 0 || initializing || inLayoutEvent)
            {
                layoutPending = true;
                rebuildPending |= rebuild;
                return;
            }
            rebuild |= rebuildPending;
            layoutPending = rebuildPending = false;
            bool wasSyncing = syncing;
            syncing = true;
            try
            {
                if (View.IsCurrentCellInEditMode && rebuild) View.EndEdit();
                List<UltraGridColumn> all = AllColumns();
                if (rebuild || View.Columns.Count != all.Count || all.Where((c, i) => View.Columns[i].Tag != c).Any()) BuildColumns(all);
                UpdateColumns();
                UltraGridOverride o = DisplayLayout.Override;
                View.RowHeadersVisible = o.RowSelectors != DefaultableBoolean.False && !ListOnly;
                if (ListOnly)
                {
                    View.ReadOnly = true;
                    View.MultiSelect = false;
                    View.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
                    View.EditMode = DataGridViewEditMode.EditProgrammatically;
                }
                else
                {
                    bool rowSelect = o.CellClickAction == CellClickAction.RowSelect;
                    DataGridViewSelectionMode mode = rowSelect ? DataGridViewSelectionMode.FullRowSelect : DataGridViewSelectionMode.RowHeaderSelect;
                    if (View.SelectionMode != mode) View.SelectionMode = mode;
                    DataGridViewEditMode edit = rowSelect ? DataGridViewEditMode.EditProgrammatically : DataGridViewEditMode.EditOnKeystrokeOrF2;
                    if (View.EditMode != edit) View.EditMode = edit;
                }
                View.ColumnHeadersVisible = DisplayLayout.Bands[0].ColHeadersVisible;
                View.AutoSizeColumnsMode = DisplayLayout.AutoFitColumns ? DataGridViewAutoSizeColumnsMode.Fill : DataGridViewAutoSizeColumnsMode.None;
            }
            finally { syncing = wasSyncing; }
            ShowRows();
        }

        private List<UltraGridColumn> AllColumns()
        {
            var all = new List<UltraGridColumn>();
            foreach (UltraGridBand b in DisplayLayout.Bands)
                all.AddRange(b.Columns.Cast<UltraGridColumn>().OrderBy(c => c.Header.VisiblePosition).ThenBy(c => c.Index));
            return all;
        }

        private void BuildColumns(List<UltraGridColumn> all)
        {
            View.Columns.Clear();
            foreach (UltraGridColumn c in all)
            {
                DataGridViewColumn dc;
                if (c.ValueList != null) dc = new DataGridViewComboBoxColumn { CellTemplate = new ListCell(), DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton, ValueType = typeof(string) };
                else if ((Nullable.GetUnderlyingType(c.DataType) ?? c.DataType) == typeof(bool)) dc = new DataGridViewCheckBoxColumn();
                else dc = new DataGridViewTextBoxColumn();
                dc.Tag = c;
                dc.Name = c.Band.Index + ":" + c.Key;
                dc.SortMode = DataGridViewColumnSortMode.Programmatic;
                View.Columns.Add(dc);
            }
        }

        private void UpdateColumns()
        {
            bool childrenShown = LoadedCollections().Any(c => c.ParentRow != null && c.ParentRow.Expanded);
            foreach (DataGridViewColumn dc in View.Columns)
            {
                var c = (UltraGridColumn)dc.Tag;
                dc.HeaderText = c.Header.Caption;
                dc.Visible = !c.Hidden && (c.Band.ParentBand == null || childrenShown);
                int w = Math.Max(c.Width, dc.MinimumWidth);
                if (dc.Width != w) dc.Width = w;
                dc.ReadOnly = c.EffectiveActivation != Activation.AllowEdit;
                dc.HeaderCell.SortGlyphDirection = c.SortIndicator == SortIndicator.Ascending ? System.Windows.Forms.SortOrder.Ascending
                    : c.SortIndicator == SortIndicator.Descending ? System.Windows.Forms.SortOrder.Descending : System.Windows.Forms.SortOrder.None;
            }
            int position = 0;
            foreach (DataGridViewColumn dc in View.Columns) dc.DisplayIndex = position++;
        }

        // Lists the rows that show (not hidden, not filtered out, children of expanded rows) and redraws.
        internal void ShowRows()
        {
            if (updateDepth > 0 || initializing)
            {
                layoutPending = true;
                return;
            }
            // An edit in progress is written first: the row at its place on screen may change.
            if (View.IsCurrentCellInEditMode && !committing) View.EndEdit();
            EnsureRows(rows);
            shown.Clear();
            AddShown(rows);
            bool wasSyncing = syncing;
            syncing = true;
            try
            {
                if (View.IsCurrentCellInEditMode && View.RowCount != shown.Count) View.EndEdit();
                if (View.RowCount != shown.Count) View.RowCount = shown.Count;
                View.ClearSelection();
                foreach (UltraGridRow r in Selected.Rows)
                {
                    int i = shown.IndexOf(r);
                    if (i >= 0) View.Rows[i].Selected = true;
                }
                MoveViewTo(activeRow, activeCell);
                // No row is active until one is chosen: the view shows none as current.
                if (activeRow == null) View.CurrentCell = null;
            }
            catch (Exception) { }
            finally { syncing = wasSyncing; }
            View.Invalidate();
            ShowSummaries();
        }

        private void AddShown(RowsCollection coll)
        {
            foreach (UltraGridRow r in coll.Items)
            {
                if (!r.IsShown) continue;
                shown.Add(r);
                if (r.Expanded)
                    foreach (RowsCollection child in r.ChildCollections())
                    {
                        EnsureRows(child);
                        AddShown(child);
                    }
            }
        }

        internal void InvalidateRow(UltraGridRow row)
        {
            int i = shown.IndexOf(row);
            if (i >= 0 && i < View.RowCount) View.InvalidateRow(i);
        }

        /// <summary>
        /// This stub shows the summaries as a single line of text in a label at the bottom of the
        /// grid. The real control shows each summary in a summary area under its column.
        /// </summary>
        internal void ShowSummaries()
        {
            var parts = new List<string>();
            foreach (SummaryValue v in rows.Band.Summaries.Count == 0 ? new SummaryValue[0] : new SummaryValuesCollection(rows).Cast<SummaryValue>())
                if (!v.SummarySettings.Hidden) parts.Add(v.SummarySettings.SourceColumn.Header.Caption + ": " + v.SummaryText);
            summaryLabel.Text = string.Join("    ", parts);
            summaryLabel.Visible = parts.Count > 0;
        }

        private void MoveViewTo(UltraGridRow row, UltraGridCell cell)
        {
            int r = row == null ? -1 : shown.IndexOf(row);
            if (r < 0 || r >= View.RowCount) return;
            int c = cell == null ? -1 : ViewColumnOf(cell.Column);
            if (c < 0 && View.CurrentCell != null && View.CurrentCell.RowIndex >= 0 && ((UltraGridColumn)View.Columns[View.CurrentCell.ColumnIndex].Tag).Band == row.Band)
                c = View.CurrentCell.ColumnIndex;
            if (c < 0) c = ViewColumns(row.Band).FirstOrDefault();
            if (c < 0 || !View.Columns[c].Visible) return;
            if (View.CurrentCell != null && View.CurrentCell.RowIndex == r && View.CurrentCell.ColumnIndex == c) return;
            bool wasSyncing = syncing;
            syncing = true;
            try { View.CurrentCell = View[c, r]; }
            catch (Exception) { }
            finally { syncing = wasSyncing; }
        }

        private int ViewColumnOf(UltraGridColumn column)
        {
            for (int i = 0; i < View.Columns.Count; i++)
                if (View.Columns[i].Tag == column) return View.Columns[i].Visible ? i : -1;
            return -1;
        }

        // The shown columns of a band in screen order.
        internal IEnumerable<int> ViewColumns(UltraGridBand band)
        {
            var list = new List<int>();
            for (int i = 0; i < View.Columns.Count; i++)
                if (View.Columns[i].Visible && ((UltraGridColumn)View.Columns[i].Tag).Band == band) list.Add(i);
            if (list.Count == 0) return new[] { -1 };
            return list.OrderBy(i => View.Columns[i].DisplayIndex);
        }

        internal UltraGridRow ShownRow(int index) => index >= 0 && index < shown.Count ? shown[index] : null;

        internal int ShownIndex(UltraGridRow row) => shown.IndexOf(row);

        internal int ShownCount => shown.Count;

        private UltraGridColumn ColumnAt(int index) => index >= 0 && index < View.Columns.Count ? (UltraGridColumn)View.Columns[index].Tag : null;

        internal UltraGridCell CellAt(int rowIndex, int columnIndex)
        {
            UltraGridRow r = ShownRow(rowIndex);
            UltraGridColumn c = ColumnAt(columnIndex);
            return r == null || c == null || c.Band != r.Band ? null : r.Cells[c];
        }

        internal UIElement MakeUIElement() => new UIElement(p =>
        {
            Point q = View.PointToClient(PointToScreen(p));
            DataGridView.HitTestInfo hit = View.HitTest(q.X, q.Y);
            UltraGridRow r = ShownRow(hit.RowIndex);
            UltraGridColumn c = ColumnAt(hit.ColumnIndex);
            UltraGridCell cell = r != null && c != null && c.Band == r.Band ? r.Cells[c] : null;
            if (r == null && c == null) return null;
            return new object[] { cell, r, c, c?.Header };
        });

        // ---- values and text ------------------------------------------------------------------------------------

        internal string FormatValue(UltraGridCell cell)
        {
            object v = cell.Value;
            UltraGridColumn c = cell.Column;
            if (v == null || v == DBNull.Value) return c.NullText ?? string.Empty;
            if (c.Values != null)
            {
                int index = -1;
                string text = c.Values.GetText(v, ref index);
                if (index >= 0) return text;
            }
            // A format the value's type does not take (such as "d" on a Single) shows the value as it is.
            if (!string.IsNullOrEmpty(c.Format) && v is IFormattable f)
                try { return f.ToString(c.Format, CultureInfo.CurrentCulture); } catch (FormatException) { }
            if (v is DateTime d && d.TimeOfDay == TimeSpan.Zero) return d.ToShortDateString();
            return Convert.ToString(v, CultureInfo.CurrentCulture);
        }

        // A check box being edited has no editing control: its text is its edited state, as the click left it.
        internal string CellText(UltraGridCell cell) => IsEditing(cell) ? View.EditingControl.Text
            : cell != null && cell == activeCell && View.IsCurrentCellInEditMode && View.CurrentCell is DataGridViewCheckBoxCell box
                ? Convert.ToString(box.EditedFormattedValue, CultureInfo.CurrentCulture) : FormatValue(cell);

        internal void SetCellText(UltraGridCell cell, string text)
        {
            if (IsEditing(cell)) View.EditingControl.Text = text;
            else UpdateCell(cell, text, true, true);
        }

        // The value written for what was given: a list's data value for its text, the text parsed to the column's type,
        // DBNull or null for nothing.
        private static object ConvertForColumn(UltraGridCell cell, object value, bool fromUser)
        {
            UltraGridColumn c = cell.Column;
            Type t = c.Property?.PropertyType ?? c.DataType;
            if (value is string s && fromUser && c.Values != null)
            {
                int index = -1;
                object dv = c.Values.GetValue(s, ref index);
                if (index >= 0) value = dv;
                else if (s.Length > 0 && (c.Style == ColumnStyle.DropDownList || c.Style == ColumnStyle.DropDownValidate))
                    throw new FormatException("'" + s + "' is not in the list.");
            }
            if (value is string empty && empty.Trim().Length == 0 && fromUser && t != typeof(string) && t != typeof(object)) value = null;
            if (value == null || value == DBNull.Value)
            {
                if (cell.Row.ListObject is DataRowView) return DBNull.Value;
                if (!t.IsValueType || Nullable.GetUnderlyingType(t) != null) return null;
                if (fromUser) throw new FormatException("A value is required.");
                return Activator.CreateInstance(t);
            }
            if (t == typeof(object) || t.IsInstanceOfType(value)) return value;
            Type u = Nullable.GetUnderlyingType(t) ?? t;
            if (value is string text)
            {
                text = text.Trim();
                NumberStyles any = NumberStyles.Number | NumberStyles.AllowCurrencySymbol;
                if (u == typeof(decimal)) return decimal.Parse(text, any, CultureInfo.CurrentCulture);
                if (u == typeof(double)) return double.Parse(text, any, CultureInfo.CurrentCulture);
                if (u == typeof(float)) return float.Parse(text, any, CultureInfo.CurrentCulture);
                if (u == typeof(int) || u == typeof(long) || u == typeof(short))
                    return Convert.ChangeType(long.Parse(text, NumberStyles.Integer | NumberStyles.AllowThousands, CultureInfo.CurrentCulture), u);
                return TypeDescriptor.GetConverter(u).ConvertFromString(null, CultureInfo.CurrentCulture, text);
            }
            if (u.IsEnum) return Enum.ToObject(u, value);
            return Convert.ChangeType(value, u, CultureInfo.CurrentCulture);
        }

        // Writes a value to a cell: BeforeCellUpdate (which may cancel), the write to the bound item, AfterCellUpdate.
        // A value that can't be taken raises Error (and CellDataError first for what the user typed).
        internal bool UpdateCell(UltraGridCell cell, object value, bool fromUser, bool quiet = false)
        {
            object newValue;
            UltraGridColumn c = cell.Column;
            try
            {
                newValue = ConvertForColumn(cell, value, fromUser);
                // What the user gives outside the column's MinValue and MaxValue is refused.
                if (fromUser && newValue != null && ((c.MinValue != null && FilterCondition.Compare(newValue, c.MinValue) < 0)
                    || (c.MaxValue != null && FilterCondition.Compare(newValue, c.MaxValue) > 0)))
                    throw new ArgumentOutOfRangeException(c.Key, value, "Value in the editor is not valid.");
            }
            catch (Exception ex) { return DataError(cell, ex, value, fromUser && !quiet); }
            var before = new BeforeCellUpdateEventArgs(cell, newValue ?? DBNull.Value);
            if (initializingRows == 0) Fire(GridEventIds.BeforeCellUpdate, () => BeforeCellUpdate?.Invoke(this, before));
            if (before.Cancel)
            {
                InvalidateRow(cell.Row);
                return false;
            }
            try { cell.Row.SetValue(cell.Column, newValue); }
            catch (Exception ex) { return DataError(cell, ex.InnerException ?? ex, value, fromUser && !quiet); }
            InvalidateRow(cell.Row);
            if (initializingRows == 0) Fire(GridEventIds.AfterCellUpdate, () => AfterCellUpdate?.Invoke(this, new CellEventArgs(cell)));
            return true;
        }

        private bool DataError(UltraGridCell cell, Exception ex, object value, bool fromUser)
        {
            var cde = new CellDataErrorEventArgs();
            if (fromUser) Fire(GridEventIds.CellDataError, () => CellDataError?.Invoke(this, cde));
            if (cde.RaiseErrorEvent)
            {
                var e = new ErrorEventArgs(ErrorType.Data, "Unable to update the data value: " + ex.Message, new DataErrorInfo(cell, ex, value));
                Fire(GridEventIds.Error, () => Error?.Invoke(this, e));
                if (!e.Cancel)
                {
                    if (!fromUser) throw new InvalidOperationException(e.ErrorText, ex);
                    MessageBox.Show(FindForm(), e.ErrorText, "Data Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
            InvalidateRow(cell.Row);
            return false;
        }

        // ---- active row and cell, selection, editing ----------------------------------------------------------

        internal bool SetActiveRow(UltraGridRow row, bool fromView)
        {
            if (row == activeRow)
            {
                if (!fromView) MoveViewTo(row, activeCell);
                return true;
            }
            if (activeRow != null)
            {
                var e = new CancelEventArgs();
                Fire(GridEventIds.BeforeRowDeactivate, () => BeforeRowDeactivate?.Invoke(this, e));
                if (e.Cancel) return false;
            }
            activeRow?.CommitEdit();
            activeRow = row;
            if (activeCell != null && activeCell.Row != row) activeCell = null;
            if (!fromView) MoveViewTo(row, activeCell);
            if (row != null) Fire(GridEventIds.AfterRowActivate, () => AfterRowActivate?.Invoke(this, EventArgs.Empty));
            return true;
        }

        internal bool SetActiveCell(UltraGridCell cell, bool fromView)
        {
            if (cell == activeCell)
            {
                if (!fromView) MoveViewTo(cell?.Row ?? activeRow, cell);
                return true;
            }
            if (activeCell != null)
            {
                var e = new CancelEventArgs();
                Fire(GridEventIds.BeforeCellDeactivate, () => BeforeCellDeactivate?.Invoke(this, e));
                if (e.Cancel) return false;
            }
            if (cell != null)
            {
                var e = new CancelableCellEventArgs(cell);
                Fire(GridEventIds.BeforeCellActivate, () => BeforeCellActivate?.Invoke(this, e));
                if (e.Cancel) return false;
                if (cell.Row != activeRow && !SetActiveRow(cell.Row, true)) return false;
            }
            activeCell = cell;
            if (cell != null) cell.OriginalValue = cell.Value;
            if (!fromView) MoveViewTo(cell?.Row ?? activeRow, cell);
            if (cell != null) Fire(GridEventIds.AfterCellActivate, () => AfterCellActivate?.Invoke(this, EventArgs.Empty));
            return true;
        }

        internal void SelectRow(UltraGridRow row, bool selected)
        {
            if (selected) Selected.Rows.Add(row);
            else Selected.Rows.Remove(row);
            int i = shown.IndexOf(row);
            if (i < 0 || i >= View.RowCount) return;
            bool wasSyncing = syncing;
            syncing = true;
            try { View.Rows[i].Selected = selected; }
            finally { syncing = wasSyncing; }
        }

        internal bool IsCellSelected(UltraGridCell cell) => Selected.Cells.Contains(cell);

        internal void SelectCell(UltraGridCell cell, bool selected)
        {
            if (selected) Selected.Cells.Add(cell);
            else Selected.Cells.Remove(cell);
        }

        internal bool IsEditing(UltraGridCell cell)
            => cell != null && cell == activeCell && View.IsCurrentCellInEditMode && View.EditingControl != null;

        internal TextBox EditorTextBox(UltraGridCell cell) => IsEditing(cell) ? View.EditingControl as TextBox : null;

        internal bool IsDroppedDown(UltraGridCell cell) => IsEditing(cell) && View.EditingControl is ComboBox cb && cb.DroppedDown;

        internal void SetDroppedDown(UltraGridCell cell, bool value)
        {
            if (cell.Column.ValueList == null) return;
            if (cell != activeCell && !SetActiveCell(cell, false)) return;
            if (!View.IsCurrentCellInEditMode) View.BeginEdit(false);
            if (View.EditingControl is ComboBox cb && cb.DroppedDown != value) cb.DroppedDown = value;
        }

        // The editor shows the cell's value (again) as code sets it, not as typing: no row selected in the list, no CellChange.
        private bool showingValue;

        internal void CancelEdit(UltraGridCell cell)
        {
            if (!IsEditing(cell)) return;
            showingValue = true;
            try { View.EditingControl.Text = FormatValue(cell); }
            finally { showingValue = false; }
        }

        internal bool FireBeforeRowExpanded(UltraGridRow row)
        {
            var e = new CancelableRowEventArgs(row);
            Fire(GridEventIds.BeforeRowExpanded, () => BeforeRowExpanded?.Invoke(this, e));
            if (!e.Cancel) ApplyLayoutLater();
            return !e.Cancel;
        }

        private void ApplyLayoutLater()
        {
            if (IsHandleCreated) BeginInvoke(new Action(() => ApplyLayout(false)));
        }

        internal bool BeginEditing()
        {
            if (activeCell == null) return false;
            MoveViewTo(activeCell.Row, activeCell);
            if (View.IsCurrentCellInEditMode) return true;
            try
            {
                // The editor takes the keys of a grid that has the focus (Mono's BeginEdit leaves the focus on the view).
                bool editing = View.BeginEdit(true);
                if (editing && ContainsFocus) View.EditingControl?.Focus();
                return editing;
            }
            catch (Exception) { return false; }
        }

        internal bool EndEditing(bool cancel)
        {
            if (!View.IsCurrentCellInEditMode) return true;
            try
            {
                // An open list closes up first (Mono raises no DropDownClosed for a list whose editor the edit's end hides).
                if (View.EditingControl is ComboBox cb && cb.DroppedDown) cb.DroppedDown = false;
                if (cancel) View.CancelEdit();
                return View.EndEdit();
            }
            catch (Exception) { return false; }
        }

        // ---- adding and deleting rows -----------------------------------------------------------------------------

        internal UltraGridRow AddNewRow(UltraGridBand band)
        {
            RowsCollection coll = rows;
            if (band.ParentBand != null)
            {
                UltraGridRow parent = activeRow;
                while (parent != null && parent.Band != band.ParentBand) parent = parent.ParentRow;
                if (parent == null) return null;
                coll = parent.ChildCollections().First(c => c.Band == band);
            }
            EndEditing(false);
            IList list = coll.List;
            object item;
            if (list is IBindingList bl && bl.AllowNew)
            {
                item = bl.AddNew();
                if (item is IEditableObject eo)
                {
                    try { eo.EndEdit(); } catch (Exception) { }
                }
            }
            else
            {
                item = Activator.CreateInstance(ListHelper.ItemType(list));
                list.Add(item);
            }
            Reload(coll);
            UltraGridRow row = coll.Items.FirstOrDefault(r => SameItem(r.ListObject, item)) ?? coll.Items.LastOrDefault();
            SetActiveRow(row, false);
            return row;
        }

        internal bool DeleteRows(UltraGridRow[] toDelete, bool displayPrompt)
        {
            if (toDelete.Length == 0) return false;
            var e = new BeforeRowsDeletedEventArgs(toDelete, displayPrompt);
            Fire(GridEventIds.BeforeRowsDeleted, () => BeforeRowsDeleted?.Invoke(this, e));
            if (e.Cancel) return false;
            if (e.DisplayPromptMsg && MessageBox.Show(FindForm(), "Delete the " + toDelete.Length + " selected row(s)?", "Delete Rows",
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes) return false;
            EndEditing(true);
            foreach (IGrouping<RowsCollection, UltraGridRow> g in toDelete.GroupBy(r => r.ParentCollection).ToList())
            {
                foreach (UltraGridRow r in g.OrderByDescending(r => r.ListIndex))
                {
                    if (r.ListObject is DataRowView v) v.Delete();
                    else g.Key.List.RemoveAt(r.ListIndex);
                    Selected.Rows.Remove(r);
                    if (activeRow == r) { activeRow = null; activeCell = null; }
                }
                Reload(g.Key);
            }
            Fire(GridEventIds.AfterRowsDeleted, () => AfterRowsDeleted?.Invoke(this, EventArgs.Empty));
            return true;
        }

        // ---- the DataGridView's events ------------------------------------------------------------------------

        private void HookView()
        {
            View.CellValueNeeded += OnCellValueNeeded;
            View.CellFormatting += OnCellFormatting;
            View.CellValidating += OnCellValidating;
            View.CellBeginEdit += OnCellBeginEdit;
            View.CurrentCellChanged += OnCurrentCellChanged;
            View.SelectionChanged += OnSelectionChanged;
            View.EditingControlShowing += OnEditingControlShowing;
            // Mono's check box cell toggles on a click without making the current cell dirty (no CurrentCellDirtyStateChanged).
            View.CellContentClick += (s, e) =>
            {
                if (View.IsCurrentCellInEditMode && View.CurrentCell is DataGridViewCheckBoxCell && activeCell != null)
                    Fire(GridEventIds.CellChange, () => CellChange?.Invoke(this, new CellEventArgs(activeCell)));
            };
            // The clicked cell's editor takes the keys (Mono's BeginEdit does not move the focus: the first click into the
            // trading invoice's lines, whose GotFocus handler edits and moves on, left the typing in no control).
            View.CellClick += (s, e) =>
            {
                if (!ListOnly && DisplayLayout.Override.CellClickAction != CellClickAction.RowSelect && CellAt(e.RowIndex, e.ColumnIndex) != null
                    && View.BeginEdit(true)) View.EditingControl?.Focus();
            };
            View.ColumnHeaderMouseClick += OnColumnHeaderMouseClick;
            // A click on a row selector makes its row active (Mono's view raises no RowHeaderMouseClick).
            View.MouseClick += (s, e) =>
            {
                DataGridView.HitTestInfo hit = View.HitTest(e.X, e.Y);
                UltraGridRow r = hit.Type == DataGridViewHitTestType.RowHeader ? ShownRow(hit.RowIndex) : null;
                if (r != null && e.Button == MouseButtons.Left) SetActiveRow(r, false);
                if (r != null && e.Button == MouseButtons.Left && r.HasChild()) r.Expanded = !r.Expanded;
            };
            View.ColumnWidthChanged += (s, e) =>
            {
                if (!syncing && e.Column.Tag is UltraGridColumn c) c.TakeWidth(e.Column.Width);
            };
            View.DataError += (s, e) => e.ThrowException = false;
            View.KeyPress += (s, e) => OnKeyPress(e);
            View.KeyUp += (s, e) => OnKeyUp(e);
            View.MouseDown += (s, e) => OnMouseDown(Translate(e));
            View.MouseUp += (s, e) => OnMouseUp(Translate(e));
            View.MouseMove += (s, e) => OnMouseMove(Translate(e));
            View.Click += (s, e) => OnClick(e);
            View.DoubleClick += (s, e) => OnDoubleClick(e);
            View.GotFocus += (s, e) => { if (!View.TakingFocusBack) OnGotFocus(e); };
        }

        private MouseEventArgs Translate(MouseEventArgs e)
        {
            Point p = PointToClient(View.PointToScreen(e.Location));
            return new MouseEventArgs(e.Button, e.Clicks, p.X, p.Y, e.Delta);
        }

        // Keys reach the own code's KeyDown handlers first, also while a cell is being edited; Handled stops the grid's own use.
        internal bool PreviewKey(Keys keyData)
        {
            var e = new KeyEventArgs(keyData);
            OnKeyDown(e);
            if (e.Handled || e.SuppressKeyPress) return true;
            return HandleKey(keyData);
        }

        internal virtual bool HandleKey(Keys keyData) => false;

        internal virtual bool MoveOn(Keys keyData) => false;

        internal int Loads { get; private set; }

        private void OnCellValueNeeded(object sender, DataGridViewCellValueEventArgs e)
        {
            UltraGridCell cell = CellAt(e.RowIndex, e.ColumnIndex);
            if (cell == null)
            {
                e.Value = null;
                return;
            }
            if (View.Columns[e.ColumnIndex] is DataGridViewCheckBoxColumn)
            {
                object v = cell.Value;
                e.Value = v is bool b && b;
            }
            else e.Value = FormatValue(cell);
        }

        private void OnCellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            UltraGridRow r = ShownRow(e.RowIndex);
            UltraGridColumn c = ColumnAt(e.ColumnIndex);
            if (r == null || c == null) return;
            if (c.Band != r.Band)
            {
                e.CellStyle.BackColor = SystemColors.Control;
                return;
            }
            UltraGridOverride o = DisplayLayout.Override;
                        foreach (Appearance a in new[] { o.RowAppearance, o.CellAppearance, c.CellAppearance, r.Appearance })
            {
                if (a == null) continue;
                if (!a.BackColor.IsEmpty) e.CellStyle.BackColor = a.BackColor;
                if (!a.ForeColor.IsEmpty) e.CellStyle.ForeColor = a.ForeColor;
                if (a.TextHAlign == HAlign.Left) e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
                if (a.TextHAlign == HAlign.Center) e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                if (a.TextHAlign == HAlign.Right) e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;
                e.CellStyle.Font = a.ResolveFont(e.CellStyle.Font ?? Font);
            }
            if (r.IsFilteredOut || r.Cells[c].EffectiveActivation == Activation.Disabled) e.CellStyle.ForeColor = SystemColors.GrayText;
        }

        private void OnCellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
        {
            UltraGridCell cell = CellAt(e.RowIndex, e.ColumnIndex);
            bool allowUpdate = DisplayLayout.Override.AllowUpdate != DefaultableBoolean.False;
            if (cell == null || !allowUpdate || cell.EffectiveActivation != Activation.AllowEdit || DisabledByFilter(cell))
            {
                e.Cancel = true;
                return;
            }
            var be = new CancelEventArgs();
            Fire(GridEventIds.BeforeEnterEditMode, () => BeforeEnterEditMode?.Invoke(this, be));
            if (be.Cancel)
            {
                e.Cancel = true;
                return;
            }
            cell.OriginalValue = cell.Value;
            // The list offers the list's current texts (and the cell's own text, so that it shows).
            if (View.Columns[e.ColumnIndex] is DataGridViewComboBoxColumn combo)
            {
                combo.Items.Clear();
                foreach (string text in ListTexts(cell.Column)) combo.Items.Add(text);
                string current = FormatValue(cell);
                if (!combo.Items.Contains(current)) combo.Items.Insert(0, current);
            }
            // A drop-down takes the edited cell's row as its selected one, with RowSelected, as the control does (the screens
            // skip that one selection where the cell holds a value); not the row last chosen in another cell.
            if (cell.Column.ValueList is UltraDropDown list) list.SelectRowCore(list.FindByValue(cell.Value));
        }

        private bool DisabledByFilter(UltraGridCell cell) => cell.Row.IsFilteredOut && DisplayLayout.Override.RowFilterAction == RowFilterAction.DisableFilteredOutRows;

        private void OnCellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {
            if (committing || !View.IsCurrentCellInEditMode) return;
            UltraGridCell cell = CellAt(e.RowIndex, e.ColumnIndex);
            if (cell == null) return;
            object shownValue = View.Columns[e.ColumnIndex] is DataGridViewCheckBoxColumn ? (object)(cell.Value is bool b && b) : FormatValue(cell);
            if (Equals(e.FormattedValue, shownValue)) return;
            committing = true;
            try { UpdateCell(cell, e.FormattedValue, true); }
            finally { committing = false; }
        }

        private void OnCurrentCellChanged(object sender, EventArgs e)
        {
            if (syncing || View.CurrentCell == null) return;
            UltraGridCell cell = CellAt(View.CurrentCell.RowIndex, View.CurrentCell.ColumnIndex);
            UltraGridRow row = ShownRow(View.CurrentCell.RowIndex);
            if (cell != null) SetActiveCell(cell, true);
            else if (row != null) SetActiveRow(row, true);
        }

        private void OnSelectionChanged(object sender, EventArgs e)
        {
            if (syncing) return;
            Selected.Rows.Clear();
            foreach (DataGridViewRow vr in View.SelectedRows)
            {
                UltraGridRow r = ShownRow(vr.Index);
                if (r != null) Selected.Rows.Add(r);
            }
        }

        private void OnEditingControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
        {
            UltraGridCell cell = activeCell;
            if (e.Control is ComboBox cb && cell != null)
            {
                // A drop-down grid takes typed text whatever the style (Mono's list box would select by the last key alone).
                ComboBoxStyle style = cell.Column.Style == ColumnStyle.DropDownList && !(cell.Column.ValueList is UltraDropDown) ? ComboBoxStyle.DropDownList : ComboBoxStyle.DropDown;
                if (cb.DropDownStyle != style) cb.DropDownStyle = style;
                int index = cb.FindStringExact(FormatValue(cell));
                if (index >= 0) cb.SelectedIndex = index;
                // Typing replaces the cell's text, as in a text cell (Mono's combo editor leaves the caret at the start).
                if (style == ComboBoxStyle.DropDown) cb.SelectAll();
            }
            if (hookedEditors.Add(e.Control))
            {
                e.Control.TextChanged += (s, a) =>
                {
                    if (showingValue || !View.IsCurrentCellInEditMode || activeCell == null || View.EditingControl != s) return;
                    // Text typed in a cell with a drop-down selects the drop-down's row it names, as the list follows the typing.
                    SelectInList(((Control)s).Text);
                    Fire(GridEventIds.CellChange, () => CellChange?.Invoke(this, new CellEventArgs(activeCell)));
                };
                e.Control.KeyPress += (s, a) => OnKeyPress(a);
                e.Control.KeyUp += (s, a) => OnKeyUp(a);
                if (e.Control is ComboBox combo)
                {
                    combo.DropDown += (s, a) => (activeCell?.Column.ValueList as UltraDropDown)?.OpenedFor(activeCell);
                    combo.SelectedIndexChanged += (s, a) =>
                    {
                        if (!showingValue && View.EditingControl == combo && activeCell != null) SelectInList(combo.Text);
                    };
                    combo.DropDownClosed += (s, a) =>
                    {
                        if (activeCell == null) return;
                        (activeCell.Column.ValueList as UltraDropDown)?.ClosedFor(activeCell);
                        Fire(GridEventIds.AfterCellListCloseUp, () => AfterCellListCloseUp?.Invoke(this, new CellEventArgs(activeCell)));
                    };
                }
            }
        }

        // The screens' handlers of the selection refresh the rows: the cell stays in edit, as the list is still in use.
        private void SelectInList(string text)
        {
            committing = true;
            try { (activeCell.Column.ValueList as UltraDropDown)?.SelectByText(text); }
            finally { committing = false; }
        }

        private static IEnumerable<string> ListTexts(UltraGridColumn column)
        {
            if (column.ValueList is ValueList vl) return vl.ValueListItems.Cast<ValueListItem>().Select(i => i.DisplayText).ToList();
            if (column.ValueList is UltraDropDown dd) return dd.ItemTexts();
            return new string[0];
        }

        // Left click sorts where the header click action sorts; right click opens the filter list where filtering is allowed.
        private void OnColumnHeaderMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            UltraGridColumn c = ColumnAt(e.ColumnIndex);
            if (c == null) return;
            UltraGridBand band = c.Band;
            UltraGridOverride own = band.OwnOverride;
            if (e.Button == MouseButtons.Left)
            {
                HeaderClickAction action = own != null && own.HeaderClickAction != HeaderClickAction.Default ? own.HeaderClickAction : DisplayLayout.Override.HeaderClickAction;
                if (action != HeaderClickAction.SortSingle && action != HeaderClickAction.SortMulti) return;
                var be = new BeforeSortChangeEventArgs();
                Fire(GridEventIds.BeforeSortChange, () => BeforeSortChange?.Invoke(this, be));
                if (be.Cancel) return;
                SortIndicator next = c.SortIndicator == SortIndicator.Ascending ? SortIndicator.Descending : SortIndicator.Ascending;
                if (action == HeaderClickAction.SortSingle || (ModifierKeys & Keys.Control) == 0)
                    foreach (UltraGridColumn other in band.SortedColumns.Items.ToList())
                        if (other != c) { other.SetSortIndicator(SortIndicator.None); band.SortedColumns.Remove(other); }
                c.Sort(next);
                ApplyLayout(false);
                Fire(GridEventIds.AfterSortChange, () => AfterSortChange?.Invoke(this, new BandEventArgs(band)));
            }
            else if (e.Button == MouseButtons.Right)
            {
                // This stub opens the filter list on a right click on the column header. The real
                // control opens it from a filter icon that it draws in the header.
                DefaultableBoolean allow = c.AllowRowFiltering != DefaultableBoolean.Default ? c.AllowRowFiltering
                    : own != null && own.AllowRowFiltering != DefaultableBoolean.Default ? own.AllowRowFiltering : DisplayLayout.Override.AllowRowFiltering;
                if (allow == DefaultableBoolean.True) ShowFilterList(c);
            }
        }

        private static readonly object FilterAll = "(All)", FilterCustom = "(Custom)", FilterBlanks = "(Blanks)", FilterNonBlanks = "(NonBlanks)";

        private void ShowFilterList(UltraGridColumn c)
        {
            var list = new ValueList();
            foreach (object o in new[] { FilterAll, FilterCustom, FilterBlanks, FilterNonBlanks }) list.ValueListItems.Add(o, (string)o);
            var seen = new HashSet<string>();
            foreach (UltraGridRow r in RowsOfBand(c.Band, false).OrderBy(r => Plain(r.Cells[c].Value), Comparer<object>.Create(FilterCondition.Compare)))
            {
                object v = Plain(r.Cells[c].Value);
                string text = FormatValue(r.Cells[c]);
                if (v != null && seen.Add(text)) list.ValueListItems.Add(v, text);
            }
            var e = new BeforeRowFilterDropDownEventArgs(c, list);
            Fire(GridEventIds.BeforeRowFilterDropDown, () => BeforeRowFilterDropDown?.Invoke(this, e));
            if (e.Cancel) return;
            var menu = new ContextMenuStrip();
            foreach (ValueListItem item in list.ValueListItems)
            {
                ValueListItem chosen = item;
                menu.Items.Add(item.DisplayText, null, (s, a) => ApplyFilter(c, chosen.DataValue));
            }
            menu.Show(View, View.PointToClient(Cursor.Position));
        }

        private void ApplyFilter(UltraGridColumn c, object choice)
        {
            ColumnFilter filter = c.Band.ColumnFilters[c];
            if (choice == FilterCustom)
            {
                var dialog = new CustomRowFiltersDialog(c);
                var e = new BeforeCustomRowFilterDialogEventArgs(dialog);
                Fire(GridEventIds.BeforeCustomRowFilterDialog, () => BeforeCustomRowFilterDialog?.Invoke(this, e));
                if (e.Cancel || dialog.ShowDialog(FindForm()) != DialogResult.OK) return;
                filter.FilterConditions.Clear();
                filter.FilterConditions.Add(dialog.Operator, dialog.CompareValue);
            }
            else
            {
                filter.FilterConditions.Clear();
                if (choice == FilterBlanks) filter.FilterConditions.Add(FilterComparisionOperator.Equals, null);
                else if (choice == FilterNonBlanks) filter.FilterConditions.Add(FilterComparisionOperator.NotEquals, null);
                else if (choice is FilterCondition condition) filter.FilterConditions.Add(condition);
                else if (choice != FilterAll) filter.FilterConditions.Add(FilterComparisionOperator.Equals, choice);
            }
            RefilterAndShow();
            Fire(GridEventIds.AfterRowFilterChanged, () => AfterRowFilterChanged?.Invoke(this, new AfterRowFilterChangedEventArgs()));
        }
    }

    // The list a data source and member stand for, and the properties of its items (as Windows Forms binding finds them).
    internal static class ListHelper
    {
        internal static IList GetList(object source, string member)
        {
            // A DataSet shows its first table (with its relations as child bands) when no member is named.
            if (source is DataSet first && string.IsNullOrEmpty(member)) return first.Tables.Count > 0 ? first.Tables[0].DefaultView : null;
            if (source is DataSet ds)
            {
                string[] parts = member.Split('.');
                IList view = ds.Tables[parts[0]]?.DefaultView;
                return parts.Length == 1 || view == null ? view : GetList(view, string.Join(".", parts, 1, parts.Length - 1));
            }
            object list = source is IListSource ls ? ls.GetList() : source;
            if (string.IsNullOrEmpty(member)) return list as IList;
            var l = list as IList;
            PropertyDescriptor p = GetItemProperties(l, null)?.Find(member, true);
            if (p == null || l == null || l.Count == 0) return null;
            return p.GetValue(l[0]) as IList;
        }

        internal static PropertyDescriptorCollection GetItemProperties(IList list, PropertyDescriptor[] accessors)
        {
            if (list is ITypedList typed) return typed.GetItemProperties(accessors);
            if (accessors != null && accessors.Length > 0)
            {
                Type t = IndexerType(accessors[accessors.Length - 1].PropertyType);
                return t == null ? new PropertyDescriptorCollection(null) : TypeDescriptor.GetProperties(t);
            }
            Type itemType = ItemType(list);
            if (itemType == null) return new PropertyDescriptorCollection(null);
            // A list of simple values (strings, numbers, dates) shows as one column, "Value", holding each item.
            if (itemType.IsPrimitive || itemType == typeof(string) || itemType == typeof(decimal) || itemType == typeof(DateTime))
                return new PropertyDescriptorCollection(new PropertyDescriptor[] { new ValuePropertyDescriptor(itemType) });
            return TypeDescriptor.GetProperties(itemType);
        }

        internal static Type ItemType(IList list)
        {
            if (list == null) return null;
            Type t = IndexerType(list.GetType());
            if (t != null) return t;
            return list.Count > 0 && list[0] != null ? list[0].GetType() : null;
        }

        // The type of a list's typed indexer (Item(Integer) As T), when it is not Object.
        private static Type IndexerType(Type listType)
        {
            if (listType.IsArray) return listType.GetElementType();
            foreach (System.Reflection.PropertyInfo p in listType.GetProperties(System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Instance))
            {
                System.Reflection.ParameterInfo[] args = p.GetIndexParameters();
                if (args.Length == 1 && args[0].ParameterType == typeof(int) && p.PropertyType != typeof(object)) return p.PropertyType;
            }
            return null;
        }
    }

    // The "Value" column of a list of simple values: the item itself.
    internal class ValuePropertyDescriptor : PropertyDescriptor
    {
        private readonly Type type;

        internal ValuePropertyDescriptor(Type type) : base("Value", null) { this.type = type; }

        public override Type ComponentType => type;
        public override Type PropertyType => type;
        public override bool IsReadOnly => true;
        public override bool CanResetValue(object component) => false;
        public override object GetValue(object component) => component;
        public override void ResetValue(object component) { }
        public override void SetValue(object component, object value) => throw new NotSupportedException();
        public override bool ShouldSerializeValue(object component) => false;
    }

    // The DataGridView the rows are shown in; it hands each key to the grid before using it.
    internal class GridView : DataGridView
    {
        private readonly UltraGridBase owner;

        internal GridView(UltraGridBase owner)
        {
            this.owner = owner;
        }

        protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
        {
            const int WM_KEYDOWN = 0x100, WM_SYSKEYDOWN = 0x104;
            int loads = owner.Loads;
            if ((msg.Msg == WM_KEYDOWN || msg.Msg == WM_SYSKEYDOWN) && owner.PreviewKey(keyData)) return true;
            // A KeyDown handler that made the rows again (a line added on Tab) leaves the view's own handling of the key
            // stale: the grid moves on from the active cell itself, as the control does after its KeyDown.
            if (owner.Loads != loads && owner.MoveOn(keyData)) return true;
            return base.ProcessCmdKey(ref msg, keyData);
        }

        // Set while the view takes the focus back from its editor: the focus stays in the grid, it does not come into it.
        internal bool TakingFocusBack { get; private set; }

        // An edit ends with the view holding the focus its editor held, as the control's does (Mono's EndEdit takes the
        // focused editor out first, and the screen around the grid, its active control gone, selected its first control and
        // raised its own Enter again: the trading invoice asked for its starting number on each edit's end). Select, as
        // Focus does nothing while the focus is still coming into the view (a GotFocus handler that edits and moves on).
        protected override void OnCellValidating(DataGridViewCellValidatingEventArgs e)
        {
            if (EditingControl != null && EditingControl.ContainsFocus && (GetContainerControl() as ContainerControl)?.ActiveControl == EditingControl)
            {
                TakingFocusBack = true;
                try { Select(); }
                finally { TakingFocusBack = false; }
            }
            base.OnCellValidating(e);
        }
    }

    // A list cell that shows the text it is given (the grid looks the text up in the column's list itself).
    internal class ListCell : DataGridViewComboBoxCell
    {
        protected override object GetFormattedValue(object value, int rowIndex, ref DataGridViewCellStyle cellStyle,
            TypeConverter valueTypeConverter, TypeConverter formattedValueTypeConverter, DataGridViewDataErrorContexts context)
            => value == null ? string.Empty : value.ToString();

        public override object ParseFormattedValue(object formattedValue, DataGridViewCellStyle cellStyle,
            TypeConverter formattedValueTypeConverter, TypeConverter valueTypeConverter) => formattedValue;
    }

    // The dialog for a custom row filter: one comparison and the value to compare with.
    public class CustomRowFiltersDialog : Form
    {
        private readonly ComboBox operators = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Left = 12, Top = 12, Width = 150 };
        private readonly TextBox value = new TextBox { Left = 170, Top = 12, Width = 150 };

        /// <summary>
        /// This stub's dialog takes a single comparison and passes its value on as the typed text.
        /// The real control's custom filter dialog can combine several conditions.
        /// </summary>
        public CustomRowFiltersDialog(UltraGridColumn column)
        {
            Column = column;
            Text = "Custom filter: " + column.Header.Caption;
            ClientSize = new Size(332, 80);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MinimizeBox = MaximizeBox = false;
            StartPosition = FormStartPosition.CenterParent;
            foreach (FilterComparisionOperator o in Enum.GetValues(typeof(FilterComparisionOperator)))
                if (o != FilterComparisionOperator.Custom) operators.Items.Add(o);
            operators.SelectedIndex = 0;
            var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Left = 164, Top = 46 };
            var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Left = 245, Top = 46 };
            Controls.AddRange(new System.Windows.Forms.Control[] { operators, value, ok, cancel });
            AcceptButton = ok;
            CancelButton = cancel;
        }

        internal UltraGridColumn Column { get; }
        internal FilterComparisionOperator Operator => (FilterComparisionOperator)operators.SelectedItem;
        internal object CompareValue => value.Text;
    }
}
