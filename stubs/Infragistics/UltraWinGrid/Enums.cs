// Stand-in for the enumerations of Infragistics.Win.UltraWinGrid (Infragistics WinForms grid): the values the own code names.
// Where Infragistics.Win.UltraWinGrid's Enums.vb lists an enumeration its values are kept; the rest are numbered here, and the numbers the own code
// casts (actions 7, 34, 39, 44; event ids 4, 60) are given to the members its callers imply.
namespace Infragistics.Win.UltraWinGrid
{
    public enum ErrorType { Data = 1, Mask = 2, Generic = 3 }

    public enum CardScrollbars { None = 0, Horizontal = 1 }

    public enum ChildRow { First = 0, Last = 1 }

    public enum Activation { AllowEdit = 0, ActivateOnly = 1, Disabled = 2, NoEdit = 3 }

    public enum CardStyle { MergedLabels = 0, StandardLabels = 1, VariableHeight = 2, Compressed = 3 }

    public enum LabelPosition { Default = 0, None = 1, Left = 2, Top = 3, Right = 4, Bottom = 5 }

    public enum HeaderClickAction { Default = 0, Select = 1, SortSingle = 2, SortMulti = 3 }

    public enum ButtonDisplayStyle { OnMouseEnter = 0, Always = 1, OnCellActivate = 2, OnRowActivate = 3 }

    public enum ColumnAutoSizeMode { Default = 0, None = 1, VisibleRows = 2, SiblingRowsOnly = 3, AllRowsInBand = 4, AllRows = 5 }

    public enum AllowColMoving { Default = 0, NotAllowed = 1, WithinGroup = 2, WithinBand = 3 }

    public enum PerformAutoSizeType { VisibleRows = 0, AllRowsInBand = 1, None = 2 }

    public enum AllowAddNew { Default = 0, Yes = 1, No = 2, TabRepeat = 3, TemplateOnTop = 4, TemplateOnTopWithTabRepeat = 5, TemplateOnBottom = 6 }

    public enum FilterComparisionOperator { Equals = 0, NotEquals = 1, LessThan = 2, LessThanOrEqualTo = 3, GreaterThan = 4, GreaterThanOrEqualTo = 5, Like = 6, Match = 7, Custom = 8 }

    public enum FilterLogicalOperator { And = 0, Or = 1 }

    public enum CellClickAction { Default = 0, Edit = 1, RowSelect = 2, CellSelect = 3, EditAndSelectText = 4 }

    public enum RefreshRow { RefreshDisplay = 0, FireInitializeRow = 1, ReloadData = 2 }

    public enum SiblingRow { First = 0, Last = 1, Next = 2, Previous = 3, NextVisible = 4, PreviousVisible = 5 }

    public enum SortIndicator { None = 0, Ascending = 1, Descending = 2, Disabled = 3 }

    public enum ColumnStyle { Default = 0, Edit = 1, DropDown = 2, DropDownList = 3, DropDownValidate = 4 }

    public enum UltraComboStyle { DropDown = 0, DropDownList = 1, DropDownValidate = 2 }

    public enum RowFilterMode { Default = 0, AllRowsInBand = 1, SiblingRowsOnly = 2 }

    public enum RowFilterAction { Default = 0, HideFilteredOutRows = 1, DisableFilteredOutRows = 2, AppearancesOnly = 3 }

    public enum ShowExpansionIndicator { Default = 0, Always = 1, Never = 2, CheckOnExpand = 3, CheckOnDisplay = 4 }

    public enum ViewStyleBand { Vertical = 0, Horizontal = 1, OutlookGroupBy = 2 }

    public enum SummaryType { Sum = 0, Average = 1, Minimum = 2, Maximum = 3, Count = 4 }

    public enum Scrollbars { Automatic = 0, None = 1, Horizontal = 2, Vertical = 3, Both = 4 }

    public enum UltraGridAction
    {
        NextCell = 0, PrevCell = 1, NextCellByTab = 2, PrevCellByTab = 3, AboveCell = 4, BelowCell = 5, NextCellInRow = 6,
        FirstCellInRow = 7, PrevCellInRow = 8, LastCellInRow = 9, FirstCellInBand = 10, FirstCellInGrid = 11,
        NextRow = 12, PrevRow = 13, FirstRowInBand = 14, FirstRowInGrid = 15, DataAreaFirstRow = 16, LastRowInGrid = 17,
        CancelCurrentEditMode = 18, DeactivateCell = 19,
        ExitEditMode = 34, ActivateCell = 39, CommitRow = 44, EnterEditMode = 45,
    }

    public enum GridEventIds
    {
        InitializeLayout = 0, InitializeRow = 1, BeforeCellUpdate = 2, CellChange = 3, AfterCellUpdate = 4,
        BeforeCellActivate = 5, AfterCellActivate = 6, BeforeRowActivate = 7, AfterRowActivate = 8, BeforeRowDeactivate = 9,
        BeforeCellDeactivate = 10, BeforeEnterEditMode = 11, BeforeEditModeEnter = 11, AfterExitEditMode = 12,
        BeforeRowsDeleted = 13, AfterRowsDeleted = 14, BeforeSortChange = 15, AfterSortChange = 16,
        BeforeRowFilterDropDown = 17, AfterRowFilterChanged = 18, AfterDataFilterChanged = 18, FilterRow = 19,
        Error = 20, CellDataError = 21, AfterCellListCloseUp = 22, BeforeRowExpanded = 23, CellActivation = 24,
        BeforeCustomRowFilterDialog = 25, BeforeExitEditMode = 60,
    }
}
