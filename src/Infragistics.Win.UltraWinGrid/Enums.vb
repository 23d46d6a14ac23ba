' Declares the grid's option enumerations, most of them public and a few Friend ones kept inside
' the assembly, plus two Friend interfaces. Many option enums put a [Default] or similar member at
' 0, which is also the value every unassigned enum field holds, so an unset option lands on that
' member. Where 0 is a concrete choice instead, an unset field means that choice. Values are
' written out explicitly, so they are not always zero-based or contiguous, and some members are
' bit combinations.
#Region "Imports"

#End Region

#Region "WebInternals"
Friend Enum DimOriginBase ' (for internal use)
	Absolute
	Normalized
	OnScreen
	Relative
End Enum
#End Region '"WebInternals"

#Region "WinArgsEnums"

''' <summary>
''' Numbering starts at 1, so an ErrorType left at its default of 0 matches no named member.
''' </summary>
Public Enum ErrorType
	Data = 1
	[Mask] = 2
	Generic = 3
End Enum

#End Region '"WinArgsEnums"

#Region "PublicEnums"

Public Enum EventGroups
	AllEvents = 0

	BeforeEvents = 1

	AfterEvents = 2
End Enum

Public Enum CardScrollbars
	None = 0

	Horizontal = 1
End Enum

Public Enum ChildRow
	First = 0

	Last = 1
End Enum

''' <summary>
''' Case is a Visual Basic keyword, so the brackets let it serve as the type name, and code that
''' names this type must write [Case] as well.
''' </summary>
Public Enum [Case]
	Unchanged = 0

	Lower = 1

	Upper = 2
End Enum

''' <summary>
''' This shares its simple name with System.Nullable, so code that imports both System and this
''' namespace may need to qualify it.
''' </summary>
Public Enum Nullable
	Automatic = 0

	[Null] = 1

	EmptyString = 2

	[Nothing] = 3
End Enum

''' <summary>
''' AllowEdit is 0, so an Activation field that was never set means editing is allowed.
''' </summary>
Public Enum Activation
	AllowEdit = 0

	ActivateOnly = 1

	Disabled = 2

	NoEdit = 3
End Enum

''' <summary>
''' Under Flags the values combine with Or, but DataRowsOnly is 0, the empty set, so (x And
''' DataRowsOnly) is always 0 and it can only be tested with =.
''' </summary>
<System.Flags()> _
Friend Enum IncludeRowTypes
	DataRowsOnly = 0

	TemplateAddRow = 1
End Enum

Public Enum AddNewBoxStyle
	Full = 0

	Compact = 1
End Enum

Public Enum CardStyle
	MergedLabels = 0

	StandardLabels = 1

	VariableHeight = 2

	Compressed = 3
End Enum

Public Enum ClippingOverride
	Auto = 0

	Yes = 1

	No = 2
End Enum

Public Enum ColumnClipMode
	[Default] = 0

	RepeatClippedColumns = 1

	SplitClippedColumns = 2
End Enum

Public Enum GroupByBoxStyle
	Full = 0

	Compact = 1
End Enum

Public Enum LabelPosition
	[Default] = 0

	None = 1

	Left = 2

	Top = 3

	Right = 4

	Bottom = 5
End Enum

Public Enum HeaderClickAction
	[Default] = 0

	[Select] = 1

	SortSingle = 2

	SortMulti = 3
End Enum

Public Enum CellDisplayStyle
	[Default] = 0

	PlainText = 1

	FormattedText = 2

	FullEditorDisplay = 3
End Enum

Public Enum ButtonDisplayStyle
	OnMouseEnter = 0

	Always = 1

	OnCellActivate = 2

	OnRowActivate = 3
End Enum

Public Enum AllowColSizing
	[Default] = 0

	None = 1

	Synchronized = 2

	Free = 3
End Enum

Public Enum ColumnAutoSizeMode
	[Default] = 0

	None = 1

	VisibleRows = 2

	SiblingRowsOnly = 3

	AllRowsInBand = 4
End Enum

Public Enum PosChanged
	Moved = 0

	Swapped = 1

	Sized = 2
End Enum

''' <summary>
''' [True] and [False] are members 1 and 2, not Booleans; CInt(True) is -1 and CInt(False) is 0,
''' which is Default, so a Boolean cannot be cast straight to this enum.
''' </summary>
Public Enum AllowRowSummaries
	[Default] = 0

	[True] = 1

	[False] = 2

	BasedOnDataType = 3

	SingleSummary = 4

	SingleSummaryBasedOnDataType = 5
End Enum

Public Enum AllowGroupMoving
	[Default] = 0

	NotAllowed = 1

	WithinBand = 2
End Enum

Public Enum AllowColSwapping
	[Default] = 0

	NotAllowed = 1

	WithinGroup = 2

	WithinBand = 3
End Enum

Public Enum AllowColMoving
	[Default] = 0

	NotAllowed = 1

	WithinGroup = 2

	WithinBand = 3
End Enum

Public Enum AllowGroupSwapping
	[Default] = 0

	NotAllowed = 1

	WithinBand = 2
End Enum

''' <summary>
''' None is 2 rather than 0, so the default value of this type is VisibleRows.
''' </summary>
Public Enum PerformAutoSizeType
	VisibleRows = 0

	AllRowsInBand = 1

	None = 2
End Enum

Public Enum AllowAddNew
	[Default] = 0

	[Yes] = 1

	[No] = 2

	TabRepeat = 3

	TemplateOnTop = 4

	TemplateOnTopWithTabRepeat = 5

	TemplateOnBottom = 6
End Enum

Public Enum FixedHeaderIndicator
	[Default] = 0

	None = 1

	Button = 2

	InSwapDropDown = 3
End Enum

Public Enum DataErrorSource
	CellUpdate = 0

	RowUpdate = 1

	RowAdd = 2

	RowDelete = 3

	Unspecified = 4
End Enum

Public Enum BandOrigin
	PreRowArea = 0

	RowSelector = 1

	RowCellArea = 2
End Enum

Public Enum FilterComparisionOperator
	[Equals] = 0

	NotEquals = 1

	LessThan = 2

	LessThanOrEqualTo = 3

	GreaterThan = 4

	GreaterThanOrEqualTo = 5

	[Like] = 6

	[Match] = 7

	Custom = 8
End Enum

Public Enum FilterLogicalOperator
	[And] = 0

	[Or] = 1
End Enum

''' <summary>
''' Several members include the Bands bit 4: Groups 12 is 8 Or 4, UnboundColumns 20 is 16 Or 4,
''' SortedColumns 36 is 32 Or 4, Summaries 2052 is 2048 Or 4, and ColumnFilters 4100 is 4096 Or 4.
''' All is -1, every bit set, so (All And x) equals x for every member.
''' </summary>
Public Enum PropertyCategories
	AppearanceCollection = 1

	Bands = 4

	Groups = 12

	UnboundColumns = 20

	SortedColumns = 36

	ColScrollRegions = 64

	RowScrollRegions = 128

	General = 256

	ValueLists = 1024

	Summaries = 2052

	ColumnFilters = 4100

	All = -1
End Enum

Public Enum CellClickAction
	[Default] = 0

	Edit = 1

	RowSelect = 2

	CellSelect = 3
End Enum

''' <summary>
''' Left is 6 and Right is 7, skipping 4 and 5, so the values cannot be used as a dense array index.
''' </summary>
Public Enum ColScrollAction
	LineLeft = 0

	LineRight = 1

	PageLeft = 2

	PageRight = 3

	Left = 6

	Right = 7
End Enum

#End Region '"PublicEnums"

#Region "InternalEnums"

Friend Enum DragObjectType
	Column = 0

	Group = 1
End Enum

Friend Enum DropLocation
	Before = 0

	After = 1
End Enum

Friend Enum CurrentCursor
	None = 0

	Valid = 1

	Invalid = 2
End Enum

Friend Enum DragType
	Bitmap = 0
End Enum

#End Region '"InternalEnums"

''' <summary>
''' Being Friend, this can only be implemented inside the assembly; an owner exposes its
''' ScrollableRowCountManager, its layout, whether child rows can scroll, and OnRowCountDirtied.
''' </summary>
Friend Interface IScrollableRowCountManagerOwner

	ReadOnly Property ScrollableRowCountManager() As ScrollableRowCountManager

	ReadOnly Property CanScrollChildRows() As Boolean
	Sub OnRowCountDirtied()

	ReadOnly Property Layout() As UltraGridLayout
End Interface

''' <summary>
''' All four strategies, for cells, rows, columns and group-by rows, are typed as
''' SelectionStrategyBase, so callers use them only through that base type.
''' </summary>
Friend Interface ISelectionStrategyProvider

	ReadOnly Property SelectionStrategyCell() As SelectionStrategyBase

	ReadOnly Property SelectionStrategyRow() As SelectionStrategyBase

	ReadOnly Property SelectionStrategyColumn() As SelectionStrategyBase

	ReadOnly Property SelectionStrategyGroupByRow() As SelectionStrategyBase

End Interface
