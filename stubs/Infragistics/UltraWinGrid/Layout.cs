// Stand-in for the layout side of Infragistics.Win.UltraWinGrid (Infragistics WinForms grid): layout, override, bands,
// columns, headers, filters, sorted columns and summaries. Settings that show on screen are applied to the grid's
// DataGridView; styling-only settings are kept as plain values.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Runtime.Serialization;

namespace Infragistics.Win.UltraWinGrid
{
    public class UltraGridLayout
    {
        internal UltraGridLayout(UltraGridBase grid)
        {
            Grid = grid;
            Bands = new BandsCollection(this);
            BandsSerializer = Bands;
        }

        public UltraGridBase Grid { get; }
        public BandsCollection Bands { get; }
        // The designer adds its band 0 through this; it is the same collection.
        public BandsCollection BandsSerializer { get; }
        public UltraGridOverride Override { get; } = new UltraGridOverride();
        public Appearance Appearance { get; set; } = new Appearance();
        public AppearancesCollection Appearances { get; } = new AppearancesCollection();
        public ValueListsCollection ValueLists { get; } = new ValueListsCollection();
        public GroupByBox GroupByBox { get; } = new GroupByBox();
        public UIElementBorderStyle BorderStyle { get; set; }
        public UIElementBorderStyle BorderStyleCaption { get; set; }
        public ViewStyleBand ViewStyleBand { get; set; }
        public Scrollbars Scrollbars { get; set; }
        public Image FilterDropDownButtonImage { get; set; }
        public Image FilterDropDownButtonImageActive { get; set; }

        private bool autoFitColumns;
        public bool AutoFitColumns
        {
            get => autoFitColumns;
            set { autoFitColumns = value; Grid?.ApplyLayout(false); }
        }

        public UIElement UIElement => Grid?.MakeUIElement();

        public UltraGridRow ActiveRow => Grid?.ActiveRow;

        // Filters are evaluated again on every row and the display follows.
        public void RefreshFilters() => Grid?.RefilterAndShow();
    }

    public class GroupByBox
    {
        public Appearance Appearance { get; set; } = new Appearance();
        public bool Hidden { get; set; } = true;
    }

    public class UltraGridOverride
    {
        public Appearance CellAppearance { get; set; } = new Appearance();
        public Appearance RowAppearance { get; set; } = new Appearance();
        public Appearance RowAlternateAppearance { get; set; } = new Appearance();
        public Appearance HeaderAppearance { get; set; } = new Appearance();
        public Appearance SummaryFooterAppearance { get; set; } = new Appearance();
        public Appearance ActiveRowAppearance { get; set; } = new Appearance();
        public Appearance ActiveCellAppearance { get; set; } = new Appearance();
        public UIElementBorderStyle BorderStyleCell { get; set; }
        public UIElementBorderStyle BorderStyleRow { get; set; }
        public UIElementBorderStyle BorderStyleSummaryFooter { get; set; }
        public CellClickAction CellClickAction { get; set; }
        public DefaultableBoolean AllowDelete { get; set; }
        public DefaultableBoolean AllowUpdate { get; set; }
        public AllowAddNew AllowAddNew { get; set; }
        public AllowColMoving AllowColMoving { get; set; }
        public int CellSpacing { get; set; } = -1;
        public int CellPadding { get; set; } = -1;
        public DefaultableBoolean RowSelectors { get; set; }
        public RowFilterMode RowFilterMode { get; set; }
        public RowFilterAction RowFilterAction { get; set; }
        public DefaultableBoolean AllowRowFiltering { get; set; }
        public HeaderClickAction HeaderClickAction { get; set; }
        public ShowExpansionIndicator ExpansionIndicator { get; set; }
        public ColumnAutoSizeMode ColumnAutoSizeMode { get; set; }
        public DefaultableBoolean SummaryFooterCaptionVisible { get; set; }
        public int RowSpacingAfter { get; set; }
        public int RowSpacingBefore { get; set; }
        public int MaxSelectedRows { get; set; }

        /// <summary>
        /// MaxSelectedRows keeps its value through this Reset, unlike Infragistics, whose Reset
        /// restores every setting of the override.
        /// </summary>
        public void Reset()
        {
            CellAppearance = new Appearance(); RowAppearance = new Appearance(); RowAlternateAppearance = new Appearance();
            HeaderAppearance = new Appearance(); SummaryFooterAppearance = new Appearance();
            ActiveRowAppearance = new Appearance(); ActiveCellAppearance = new Appearance();
            BorderStyleCell = BorderStyleRow = BorderStyleSummaryFooter = UIElementBorderStyle.Default;
            CellClickAction = CellClickAction.Default; AllowDelete = AllowUpdate = AllowRowFiltering = RowSelectors = DefaultableBoolean.Default;
            AllowAddNew = AllowAddNew.Default; AllowColMoving = AllowColMoving.Default; CellSpacing = CellPadding = -1;
            RowFilterMode = RowFilterMode.Default; RowFilterAction = RowFilterAction.Default; HeaderClickAction = HeaderClickAction.Default;
            ExpansionIndicator = ShowExpansionIndicator.Default; ColumnAutoSizeMode = ColumnAutoSizeMode.Default;
            SummaryFooterCaptionVisible = DefaultableBoolean.Default; RowSpacingAfter = RowSpacingBefore = 0;
        }
    }

    public class BandsCollection : IEnumerable
    {
        private readonly List<UltraGridBand> list = new List<UltraGridBand>();

        internal BandsCollection(UltraGridLayout layout) { Layout = layout; }

        internal UltraGridLayout Layout { get; }

        public int Count => list.Count;

        public UltraGridBand this[int index] => list[index];

        // The designer's band 0 (with its settings) takes the place of the band the grid started with.
        public void Add(UltraGridBand band)
        {
            if (band.ParentIndex < 0 && list.Count > 0 && list[0].Columns.Count == 0) list.RemoveAt(0);
            band.Attach(Layout, band.ParentIndex < 0 ? null : list[band.ParentIndex]);
            list.Insert(band.ParentIndex < 0 ? 0 : list.Count, band);
        }

        internal void SetChildren(IList<UltraGridBand> bands)
        {
            list.RemoveRange(1, list.Count - 1);
            list.AddRange(bands);
        }

        internal int IndexOf(UltraGridBand band) => list.IndexOf(band);

        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }

    public class UltraGridBand
    {
        private UltraGridOverride ovr;
        private bool headerVisible;

        public UltraGridBand(string key, int parentIndex)
        {
            Key = key;
            ParentIndex = parentIndex;
            Columns = new ColumnsCollection(this);
            ColumnFilters = new ColumnFiltersCollection(this);
            SortedColumns = new SortedColumnsCollection(this);
            Summaries = new SummarySettingsCollection(this);
        }

        internal int ParentIndex { get; }
        internal PropertyDescriptor ChildProperty { get; set; }

        internal void Attach(UltraGridLayout layout, UltraGridBand parent)
        {
            Layout = layout;
            ParentBand = parent;
        }

        internal string Key { get; }
        public UltraGridLayout Layout { get; private set; }
        internal UltraGridBand ParentBand { get; private set; }
        public int Index => Layout == null ? 0 : Layout.Bands.IndexOf(this);
        public ColumnsCollection Columns { get; }
        public ColumnFiltersCollection ColumnFilters { get; }
        public SortedColumnsCollection SortedColumns { get; }
        public SummarySettingsCollection Summaries { get; }
        public UltraGridCardSettings CardSettings { get; } = new UltraGridCardSettings();
        public bool CardView { get; set; }
        public string SummaryFooterCaption { get; set; }
        public LabelPosition RowLayoutLabelPosition { get; set; }
        public bool ColHeadersVisible { get; set; } = true;

        public bool HeaderVisible
        {
            get => headerVisible;
            set => headerVisible = value;
        }

        public void ResetHeaderVisible() => headerVisible = false;

        public UltraGridOverride Override => ovr ?? (ovr = new UltraGridOverride());
        internal UltraGridOverride OwnOverride => ovr;

        // Group-by rows are not made by the stand-in, so there is no grouping to clear beyond the columns' flags.
        public void ClearGroupByColumns()
        {
            foreach (UltraGridColumn c in Columns) c.IsGroupByColumn = false;
        }

        // Adds an item to the band's bound list and makes its row the active one.
        public UltraGridRow AddNew() => Layout?.Grid?.AddNewRow(this);

        internal UltraGridBase Grid => Layout?.Grid;

        internal void Changed(bool rebuild) => Layout?.Grid?.ApplyLayout(rebuild);

        internal Activation? EffectiveActivation()
        {
            DefaultableBoolean allow = OwnOverride != null && OwnOverride.AllowUpdate != DefaultableBoolean.Default
                ? OwnOverride.AllowUpdate : (Layout?.Override.AllowUpdate ?? DefaultableBoolean.Default);
            return allow == DefaultableBoolean.False ? Activation.NoEdit : (Activation?)null;
        }
    }

    public class ColumnsCollection : IEnumerable
    {
        private readonly List<UltraGridColumn> list = new List<UltraGridColumn>();

        internal ColumnsCollection(UltraGridBand band) { Band = band; }

        public UltraGridBand Band { get; }

        public int Count => list.Count;

        public UltraGridColumn this[int index] => list[index];

        public UltraGridColumn this[string key] => Find(key) ?? throw new ArgumentException("Key not found: " + key, nameof(key));

        internal UltraGridColumn Find(string key) => list.Find(c => string.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase));

        public bool Exists(string key) => Find(key) != null;

        public UltraGridColumn Add(string key) => Insert(list.Count, key);

        public UltraGridColumn Add(string key, string caption)
        {
            UltraGridColumn c = Add(key);
            c.Header.Caption = caption;
            return c;
        }

        // An unbound column; adding a key that is there already gives back that column.
        public UltraGridColumn Insert(int index, string key)
        {
            UltraGridColumn c = Find(key);
            // Infragistics' Add and Insert refuse a key that the band already has, rather than
            // handing back that column.
            if (c != null) return c;
            c = new UltraGridColumn(key, Band, null);
            list.Insert(Math.Max(0, Math.Min(index, list.Count)), c);
            Band.Changed(true);
            return c;
        }

        public void Remove(string key) => Remove(Find(key));

        public void Remove(int index) => Remove(list[index]);

        public void Remove(UltraGridColumn column)
        {
            if (column == null || !list.Remove(column)) return;
            Band.SortedColumns.Remove(column);
            Band.Changed(true);
        }

        internal int IndexOf(UltraGridColumn column) => list.IndexOf(column);

        internal void Move(UltraGridColumn column, int position)
        {
            List<UltraGridColumn> order = list.Where(c => c != column).OrderBy(c => c.Header.VisiblePosition).ThenBy(c => list.IndexOf(c)).ToList();
            order.Insert(Math.Max(0, Math.Min(position, order.Count)), column);
            for (int i = 0; i < order.Count; i++) order[i].Header.TakePosition(i);
        }

        // The bound columns for a new data source: columns with the same key keep their settings; unbound columns stay.
        internal void Rebind(PropertyDescriptorCollection props, ICollection<string> skip)
        {
            var kept = new List<UltraGridColumn>();
            foreach (PropertyDescriptor p in props)
            {
                if (skip.Contains(p.Name)) continue;
                UltraGridColumn c = Find(p.Name);
                if (c == null)
                {
                    c = new UltraGridColumn(p.Name, Band, p);
                    c.Header.TakePosition(kept.Count);
                }
                c.Property = p;
                kept.Add(c);
            }
            kept.AddRange(list.Where(c => c.Property == null));
            list.Clear();
            list.AddRange(kept);
            List<UltraGridColumn> order = list.OrderBy(c => c.Header.VisiblePosition).ThenBy(c => list.IndexOf(c)).ToList();
            for (int i = 0; i < order.Count; i++) order[i].Header.TakePosition(i);
        }

        internal void Clear() => list.Clear();

        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }

    public class ColumnHeader
    {
        private string caption;
        private int visiblePosition;

        internal ColumnHeader(UltraGridColumn column, int position)
        {
            Column = column;
            visiblePosition = position;
        }

        public UltraGridColumn Column { get; }
        public Appearance Appearance { get; set; } = new Appearance();
        public bool Enabled { get; set; } = true;

        public string Caption
        {
            get => caption ?? Column.Key;
            set { caption = value; Column.Changed(false); }
        }

        // Setting a position moves the column there; the band's other columns keep their order around it.
        public int VisiblePosition
        {
            get => visiblePosition;
            set
            {
                Column.Band.Columns.Move(Column, value);
                Column.Changed(false);
            }
        }

        internal void TakePosition(int value) => visiblePosition = value;
    }

    public class UltraGridColumn
    {
        private bool hidden;
        private int width = 100;
        private string format;
        private Activation cellActivation;
        private SortIndicator sortIndicator;
        private ColumnStyle style;
        private object valueList;
        private Type dataType;

        internal UltraGridColumn(string key, UltraGridBand band, PropertyDescriptor property)
        {
            Key = key;
            Band = band;
            Property = property;
            Header = new ColumnHeader(this, band.Columns.Count);
        }

        internal PropertyDescriptor Property { get; set; }

        public string Key { get; set; }
        public UltraGridBand Band { get; }
        internal int Index => Band.Columns.IndexOf(this);
        public ColumnHeader Header { get; }
        public Appearance CellAppearance { get; set; } = new Appearance();
        public int FieldLen { get; set; }
        public object MinValue { get; set; }
        public object MaxValue { get; set; }
        public bool LockedWidth { get; set; }
        public object DefaultCellValue { get; set; }
        public bool IsGroupByColumn { get; internal set; }
        public string NullText { get; set; }
        public string MaskInput { get; set; }
        public DefaultableBoolean AllowRowFiltering { get; set; }
        public ColumnAutoSizeMode AutoSizeMode { get; set; }
        public ButtonDisplayStyle ButtonDisplayStyle { get; set; }
        public bool HiddenWhenGroupBy { get; set; }

        public void ResetDefaultCellValue() => DefaultCellValue = null;

        public Type DataType
        {
            get => dataType ?? Property?.PropertyType ?? typeof(string);
            set => dataType = value;
        }

        public bool Hidden
        {
            get => hidden;
            set { hidden = value; Changed(false); }
        }

        public int Width
        {
            get => width;
            set { width = value; Changed(false); }
        }

        // A width the user dragged on screen: kept without laying the grid out again.
        internal void TakeWidth(int value) => width = value;

        public string Format
        {
            get => format;
            set { format = value; Changed(false); }
        }

        public Activation CellActivation
        {
            get => cellActivation;
            set { cellActivation = value; Changed(false); }
        }

        public ColumnStyle Style
        {
            get => style;
            set { style = value; Changed(true); }
        }

        // A ValueList or an UltraDropDown: the cells offer its items and show its text for their values.
        public object ValueList
        {
            get => valueList;
            set
            {
                (valueList as UltraDropDown)?.Users.Remove(this);
                valueList = value;
                (valueList as UltraDropDown)?.Users.Add(this);
                Changed(true);
            }
        }

        internal IValueList Values => valueList as IValueList;

        // Setting an indicator sorts the band's rows on this column (after the columns sorted before it).
        public SortIndicator SortIndicator
        {
            get => sortIndicator;
            set
            {
                if (Band.Grid?.SortChange(Band, false) == false) return;
                Sort(value);
                Band.Grid?.SortChange(Band, true);
            }
        }

        internal void Sort(SortIndicator value)
        {
            sortIndicator = value;
            if (value == SortIndicator.Ascending || value == SortIndicator.Descending) Band.SortedColumns.Include(this);
            else Band.SortedColumns.Remove(this);
            Band.Grid?.ResortAndShow();
        }

        internal void SetSortIndicator(SortIndicator value) => sortIndicator = value;

        // Fits the width to the header and the text of the rows asked for.
        public void PerformAutoResize(PerformAutoSizeType type)
        {
            if (type == PerformAutoSizeType.None) return;
            UltraGridBase grid = Band.Grid;
            Font font = grid?.Font ?? System.Windows.Forms.Control.DefaultFont;
            int w = TextWidth(Header.Caption, font);
            if (grid != null)
                foreach (UltraGridRow r in grid.RowsOfBand(Band, type == PerformAutoSizeType.VisibleRows))
                    w = Math.Max(w, TextWidth(r.Cells[this].Text, font));
            Width = w + 12;
        }

        public void PerformAutoResize() => PerformAutoResize(PerformAutoSizeType.VisibleRows);

        private static int TextWidth(string s, Font font) => System.Windows.Forms.TextRenderer.MeasureText(s ?? string.Empty, font).Width;

        internal void Changed(bool rebuild) => Band.Changed(rebuild);

        internal Activation EffectiveActivation => Band.EffectiveActivation() ?? cellActivation;

        public override string ToString() => Key;
    }

    public class UltraGridCardSettings
    {
        public CardStyle Style { get; set; }
        public int CaptionLines { get; set; } = 1;
        public bool AllowSizing { get; set; } = true;
        public string CaptionField { get; set; }
        public CardScrollbars CardScrollbars { get; set; }
        public int MaxCardAreaCols { get; set; }
        public int MaxCardAreaRows { get; set; }
        public bool AutoFit { get; set; }
        public bool ShowCaption { get; set; } = true;

        public void Reset()
        {
            Style = CardStyle.MergedLabels; CaptionLines = 1; AllowSizing = true; CaptionField = null;
            CardScrollbars = CardScrollbars.None; MaxCardAreaCols = MaxCardAreaRows = 0; AutoFit = false; ShowCaption = true;
        }
    }

    public class SortedColumnsCollection : IEnumerable
    {
        private readonly List<UltraGridColumn> list = new List<UltraGridColumn>();
        private readonly UltraGridBand band;

        internal SortedColumnsCollection(UltraGridBand band) { this.band = band; }

        public object[] All => list.ToArray();

        public void Add(string key, bool descending) => Add(band.Columns[key], descending);

        public void Add(UltraGridColumn column, bool descending)
        {
            column.SortIndicator = descending ? SortIndicator.Descending : SortIndicator.Ascending;
        }

        internal void Include(UltraGridColumn c)
        {
            if (!list.Contains(c)) list.Add(c);
        }

        internal void Remove(UltraGridColumn c) => list.Remove(c);

        internal List<UltraGridColumn> Items => list;

        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }

    [Serializable]
    public class FilterCondition : ISerializable
    {
        public FilterCondition(UltraGridColumn column, FilterComparisionOperator comparisionOperator, object compareValue)
        {
            Column = column;
            ComparisionOperator = comparisionOperator;
            CompareValue = compareValue;
        }

        protected FilterCondition(SerializationInfo info, StreamingContext context)
        {
            ComparisionOperator = (FilterComparisionOperator)info.GetInt32("ComparisionOperator");
            CompareValue = info.GetValue("CompareValue", typeof(object));
        }

        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("ComparisionOperator", (int)ComparisionOperator);
            info.AddValue("CompareValue", CompareValue);
        }

        public UltraGridColumn Column { get; }
        public FilterComparisionOperator ComparisionOperator { get; set; }
        public object CompareValue { get; set; }

        // Whether a row's value in the column meets the condition.
        public virtual bool MeetsCriteria(UltraGridRow row) => Meets(row.Cells[Column].Value);

        internal bool Meets(object value)
        {
            if (value == DBNull.Value) value = null;
            object other = CompareValue == DBNull.Value ? null : CompareValue;
            switch (ComparisionOperator)
            {
                case FilterComparisionOperator.Equals: return Compare(value, other) == 0;
                case FilterComparisionOperator.NotEquals: return Compare(value, other) != 0;
                case FilterComparisionOperator.LessThan: return Compare(value, other) < 0;
                case FilterComparisionOperator.LessThanOrEqualTo: return Compare(value, other) <= 0;
                case FilterComparisionOperator.GreaterThan: return Compare(value, other) > 0;
                case FilterComparisionOperator.GreaterThanOrEqualTo: return Compare(value, other) >= 0;
                case FilterComparisionOperator.Like:
                    return Microsoft.VisualBasic.CompilerServices.LikeOperator.LikeString(Convert.ToString(value), Convert.ToString(other),
                        Microsoft.VisualBasic.CompareMethod.Text);
                case FilterComparisionOperator.Match:
                    return System.Text.RegularExpressions.Regex.IsMatch(Convert.ToString(value), Convert.ToString(other));
                default: return true;
            }
        }

        // Values compare as their own type where the other converts to it, else as text ignoring case.
        internal static int Compare(object a, object b)
        {
            if (a == null || b == null) return a == null ? (b == null ? 0 : -1) : 1;
            if (a.GetType() != b.GetType() && a is IConvertible && b is IConvertible)
            {
                try { b = Convert.ChangeType(b, a.GetType(), System.Globalization.CultureInfo.CurrentCulture); }
                catch (Exception) { return string.Compare(a.ToString(), b.ToString(), StringComparison.CurrentCultureIgnoreCase); }
            }
            if (a is string sa) return string.Compare(sa, b.ToString(), StringComparison.CurrentCultureIgnoreCase);
            if (a is IComparable ca) return ca.CompareTo(b);
            return string.Compare(a.ToString(), b.ToString(), StringComparison.CurrentCultureIgnoreCase);
        }
    }

    public class FilterConditionsCollection : IEnumerable
    {
        private readonly List<FilterCondition> list = new List<FilterCondition>();
        private readonly ColumnFilter filter;

        internal FilterConditionsCollection(ColumnFilter filter) { this.filter = filter; }

        internal int Count => list.Count;

        public FilterCondition Add(FilterComparisionOperator op, object compareValue) => Add(new FilterCondition(filter.Column, op, compareValue));

        // The grid filters its rows again on each change, as the column's filter then reads.
        public FilterCondition Add(FilterCondition condition)
        {
            list.Add(condition);
            filter.Column.Band.Grid?.RefilterAndShow();
            return condition;
        }

        public void Clear()
        {
            list.Clear();
            filter.Column.Band.Grid?.RefilterAndShow();
        }

        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }

    public class ColumnFilter
    {
        internal ColumnFilter(UltraGridColumn column)
        {
            Column = column;
            FilterConditions = new FilterConditionsCollection(this);
        }

        public UltraGridColumn Column { get; }
        public FilterConditionsCollection FilterConditions { get; }
        public FilterLogicalOperator LogicalOperator { get; set; }

        internal bool Passes(UltraGridRow row)
        {
            if (FilterConditions.Count == 0) return true;
            bool any = false, all = true;
            foreach (FilterCondition c in FilterConditions)
            {
                bool ok = c.MeetsCriteria(row);
                any |= ok;
                all &= ok;
            }
            return LogicalOperator == FilterLogicalOperator.Or ? any : all;
        }
    }

    public class ColumnFiltersCollection : IEnumerable
    {
        private readonly Dictionary<UltraGridColumn, ColumnFilter> filters = new Dictionary<UltraGridColumn, ColumnFilter>();
        private readonly UltraGridBand band;

        internal ColumnFiltersCollection(UltraGridBand band) { this.band = band; }

        public ColumnFilter this[string key] => this[band.Columns[key]];

        public ColumnFilter this[int index] => this[band.Columns[index]];

        public ColumnFilter this[UltraGridColumn column]
        {
            get
            {
                if (!filters.TryGetValue(column, out ColumnFilter f)) filters[column] = f = new ColumnFilter(column);
                return f;
            }
        }

        public void ClearAllFilters()
        {
            foreach (ColumnFilter f in filters.Values) f.FilterConditions.Clear();
        }

        internal bool Passes(UltraGridRow row)
        {
            foreach (ColumnFilter f in filters.Values)
                if (band.Columns.IndexOf(f.Column) >= 0 && !f.Passes(row)) return false;
            return true;
        }

        public IEnumerator GetEnumerator() => filters.Values.GetEnumerator();
    }

    public class SummarySettings
    {
        internal SummarySettings(string key, SummaryType type, UltraGridColumn column, UltraGridBand band)
        {
            Key = key;
            SummaryType = type;
            SourceColumn = column;
            Band = band;
        }

        internal string Key { get; }
        internal SummaryType SummaryType { get; }
        internal UltraGridColumn SourceColumn { get; }
        internal UltraGridBand Band { get; }
        public Appearance Appearance { get; set; } = new Appearance();
        /// <summary>
        /// Shows the bare value by default, where Infragistics puts the kind of summary before it,
        /// as in Sum = 5.
        /// </summary>
        private string displayFormat = "{0}";
        private bool hidden;

        public string DisplayFormat
        {
            get => displayFormat;
            set { displayFormat = value; Refresh(); }
        }

        public bool Hidden
        {
            get => hidden;
            set { hidden = value; Refresh(); }
        }

        // Works the summary out again and shows it.
        public void Refresh() => Band.Grid?.ShowSummaries();
    }

    public class SummarySettingsCollection : IEnumerable
    {
        private readonly List<SummarySettings> list = new List<SummarySettings>();
        private readonly UltraGridBand band;

        internal SummarySettingsCollection(UltraGridBand band) { this.band = band; }

        public int Count => list.Count;

        public SummarySettings this[int index] => list[index];

        public SummarySettings this[string key] => list.Find(s => string.Equals(s.Key, key, StringComparison.OrdinalIgnoreCase))
            ?? throw new ArgumentException("Key not found: " + key);

        public SummarySettings Add(string key, SummaryType type, UltraGridColumn column)
        {
            // A summary whose key is taken is replaced here, case ignored, where Infragistics
            // refuses a key already in the collection.
            list.RemoveAll(s => string.Equals(s.Key, key, StringComparison.OrdinalIgnoreCase));
            var s = new SummarySettings(key, type, column, band);
            list.Add(s);
            band.Grid?.ShowSummaries();
            return s;
        }

        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }

    public class SummaryValue
    {
        internal SummaryValue(SummarySettings settings, object value)
        {
            SummarySettings = settings;
            Value = value;
        }

        internal SummarySettings SummarySettings { get; }
        public object Value { get; }

        internal string SummaryText => string.Format(SummarySettings.DisplayFormat ?? "{0}", Value);
    }

    public class SummaryValuesCollection : IEnumerable
    {
        private readonly List<SummaryValue> list = new List<SummaryValue>();

        internal SummaryValuesCollection(RowsCollection rows)
        {
            if (rows.Band == null) return;
            foreach (SummarySettings s in rows.Band.Summaries) list.Add(new SummaryValue(s, Calculate(s, rows)));
        }

        // Sum, average, minimum, maximum or count over the rows not filtered out.
        private static object Calculate(SummarySettings s, RowsCollection rows)
        {
            decimal sum = 0; int count = 0; object min = null, max = null;
            foreach (UltraGridRow r in rows)
            {
                if (r.IsFilteredOut) continue;
                object v = r.Cells[s.SourceColumn].Value;
                count++;
                if (v == null || v == DBNull.Value) continue;
                if (min == null || FilterCondition.Compare(v, min) < 0) min = v;
                if (max == null || FilterCondition.Compare(v, max) > 0) max = v;
                try { sum += Convert.ToDecimal(v); } catch (Exception) { }
            }
            switch (s.SummaryType)
            {
                case SummaryType.Count: return count;
                case SummaryType.Average: return count == 0 ? 0m : sum / count;
                case SummaryType.Minimum: return min;
                case SummaryType.Maximum: return max;
                default: return sum;
            }
        }

        public int Count => list.Count;

        public SummaryValue this[int index] => list[index];

        public SummaryValue this[string key] => list.Find(v => string.Equals(v.SummarySettings.Key, key, StringComparison.OrdinalIgnoreCase))
            ?? throw new ArgumentException("Key not found: " + key);

        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }
}
