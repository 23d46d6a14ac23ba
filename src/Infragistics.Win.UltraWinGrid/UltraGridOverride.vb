' Holds the behaviour, display and appearance settings of one grid override and keeps them in step
' with their owning layout. Scalar setters store a value only when it changes, then validate or
' clamp it and raise NotifyPropChange with the matching PropertyIds value. Changes made inside
' appearance holders arrive through OnSubObjectPropChanged and are raised again under the slot's
' id from AppearancePropIds. GetObjectData and the deserialization constructor persist and restore
' the settings, restoring holders by slot number; layout stays unset until InitLayout attaches the
' holders to the layout's Appearances. Clone and InitializeFrom copy settings between overrides,
' and the nested type converter trims the designer's property list when the grid is a dropdown.
#Region "Imports"

Imports System.ComponentModel
Imports System.Drawing
Imports System.Runtime.Serialization
Imports Infragistics.Shared
Imports Infragistics.Shared.Serialization

#End Region


''' <summary>
''' Settings for one band or for the whole layout. Each property has an "unset" value that lets
''' an outer level decide: Default for enums, -1 for most integers, 0 for RowSelectorWidth,
''' Nothing for strings and Color.Empty for the separator color. Only values that differ from
''' unset are serialized. Appearances live in a lazily allocated array of holders indexed by
''' OverrideAppearanceIndex.
''' </summary>
<Serializable(), TypeConverter(GetType(UltraGridOverride.UltraGridOverrideTypeConverter))> _
Public Class UltraGridOverride
	Inherits Infragistics.Shared.KeyedSubObjectBase
	Implements ISelectionStrategyProvider, ISerializable

#Region "Constructors"

	''' <summary>
	''' A VB array declaration takes the upper bound, not the length. New AppearanceHolder(32)
	''' {} gives 33 slots, 0 to 32. This constant must name the highest OverrideAppearanceIndex
	''' value, or the top slots will not exist.
	''' </summary>
	Private Const LastOverrideAppearanceIndex As Integer = OverrideAppearanceIndex.TemplateAddRowCellAppearance

	''' <summary>
	''' Constructor
	''' </summary>
	Public Sub New()
		' Needed even with no layout. See Reset for why fields must not keep their zero
		' values.
		Me.Reset()
	End Sub

	''' <summary>
	''' Constructor
	''' </summary>
	''' <param name="layout"></param>
	Public Sub New(ByVal layout As UltraGridLayout)
		' Layout is assigned before Reset, so anything Reset triggers already sees the owning
		' layout.
		Me.layout = layout
		Me.Reset()
	End Sub

	''' <summary>
	''' Constructor
	''' </summary>
	''' <param name="layout">UltraGridLayout</param>
	''' <param name="key">Key for this override</param>
	Public Sub New(ByVal layout As UltraGridLayout, ByVal key As String)
		' Same as the layout constructor, with a key passed to the keyed base.
		MyBase.New(key)
		Me.layout = layout
		' Reset runs after the keyed base constructor and none of its calls writes Key, so the key
		' passed in is unchanged once construction finishes.
		Me.Reset()
	End Sub

	''' <summary>
	''' Used to determine if any properties of this object are worth serializing.
	''' </summary>
	Protected Friend Function ShouldSerialize() As Boolean
		' Returns True if anything in this override differs from its unset value, Tag
		' included. Add every new property here too. Otherwise an override that sets only that
		' property is judged empty. Slots with no entry of their own here, such as Row,
		' MaskLiterals, AddRowCell and TemplateAddRowCell, are covered by
		' ShouldSerializeAppearanceHolders.
		Return Me.ShouldSerializeAllowAddNew() OrElse Me.ShouldSerializeAllowColMoving() OrElse Me.ShouldSerializeAllowColSizing() _
			OrElse Me.ShouldSerializeAllowColSwapping() OrElse Me.ShouldSerializeAllowDelete() OrElse Me.ShouldSerializeAllowGroupMoving() _
			OrElse Me.ShouldSerializeAllowGroupSwapping() OrElse Me.ShouldSerializeAllowUpdate() OrElse Me.ShouldSerializeBorderStyleRow() _
			OrElse Me.ShouldSerializeBorderStyleCell() OrElse Me.ShouldSerializeBorderStyleHeader() OrElse Me.ShouldSerializeBorderStyleCardArea() _
			OrElse Me.ShouldSerializeCellClickAction() OrElse Me.ShouldSerializeCellMultiLine() OrElse Me.ShouldSerializeCellPadding() _
			OrElse Me.ShouldSerializeCellSpacing() OrElse Me.ShouldSerializeCardSpacing() OrElse Me.ShouldSerializeDefaultColWidth() _
			OrElse Me.ShouldSerializeDefaultRowHeight() OrElse Me.ShouldSerializeExpansionIndicator() OrElse Me.ShouldSerializeHeaderClickAction() _
			OrElse Me.ShouldSerializeMaxSelectedCells() OrElse Me.ShouldSerializeMaxSelectedRows() OrElse Me.ShouldSerializeRowSelectors() _
			OrElse Me.ShouldSerializeRowSizing() OrElse Me.ShouldSerializeRowSizingArea() OrElse Me.ShouldSerializeRowSizingAutoMaxLines() _
			OrElse Me.ShouldSerializeRowSpacingBefore() OrElse Me.ShouldSerializeRowSpacingAfter() _
			OrElse Me.ShouldSerializeSelectTypeCell() OrElse Me.ShouldSerializeSelectTypeCol() _
			OrElse Me.ShouldSerializeSelectTypeRow() OrElse Me.ShouldSerializeTipStyleCell() _
			OrElse Me.ShouldSerializeTipStyleRowConnector() OrElse Me.ShouldSerializeActiveCellAppearance() OrElse Me.ShouldSerializeActiveRowAppearance() _
			OrElse Me.ShouldSerializeCellAppearance() OrElse Me.ShouldSerializeEditCellAppearance() OrElse Me.ShouldSerializeHeaderAppearance() _
			OrElse Me.ShouldSerializeRowAlternateAppearance() OrElse Me.ShouldSerializeRowPreviewAppearance() OrElse Me.ShouldSerializeRowSelectorAppearance() _
			OrElse Me.ShouldSerializeSelectedCellAppearance() OrElse Me.ShouldSerializeSelectedRowAppearance() _
			OrElse Me.ShouldSerializeTipStyleScroll() OrElse Me.ShouldSerializeAppearanceHolders() OrElse Me.ShouldSerializeGroupByColumnAppearance() _
			OrElse Me.ShouldSerializeGroupByColumnHeaderAppearance() OrElse Me.ShouldSerializeGroupByRowAppearance() _
			OrElse Me.ShouldSerializeGroupByRowDescriptionMask() OrElse Me.ShouldSerializeGroupByRowPadding() _
			OrElse Me.ShouldSerializeGroupByColumnsHidden() OrElse Me.ShouldSerializeAllowGroupBy() _
			OrElse Me.ShouldSerializeSelectTypeGroupByRow() OrElse MyBase.ShouldSerializeTag() _
			OrElse Me.ShouldSerializeCardAreaAppearance() OrElse Me.ShouldSerializeActiveCardCaptionAppearance() _
			OrElse Me.ShouldSerializeCardCaptionAppearance() OrElse Me.ShouldSerializeSelectedCardCaptionAppearance() _
			OrElse Me.ShouldSerializeNullText() OrElse Me.ShouldSerializeCellButtonAppearance() OrElse Me.ShouldSerializeAllowRowFiltering() _
			OrElse Me.ShouldSerializeRowFilterMode() OrElse Me.ShouldSerializeAllowRowSummaries() OrElse Me.ShouldSerializeBorderStyleSummaryFooter() _
			OrElse Me.ShouldSerializeBorderStyleSummaryValue() OrElse Me.ShouldSerializeBorderStyleSummaryFooterCaption() _
			OrElse Me.ShouldSerializeSummaryFooterAppearance() OrElse Me.ShouldSerializeSummaryValueAppearance() _
			OrElse Me.ShouldSerializeSummaryFooterCaptionVisible() OrElse Me.ShouldSerializeSummaryFooterCaptionAppearance() _
			OrElse Me.ShouldSerializeRowSelectorWidth() OrElse Me.ShouldSerializeBorderStyleRowSelector() OrElse Me.ShouldSerializeAllowRowLayoutCellSizing() _
			OrElse Me.ShouldSerializeAllowRowLayoutLabelSizing() OrElse Me.ShouldSerializeColumnAutoSizeMode() OrElse Me.ShouldSerializeCellDisplayStyle() _
			OrElse Me.ShouldSerializeFixedHeaderIndicator() OrElse Me.ShouldSerializeFixedCellSeparatorColor() _
			OrElse Me.ShouldSerializeFixedHeaderAppearance() OrElse Me.ShouldSerializeFixedCellAppearance() OrElse Me.ShouldSerializeRowFilterAction() _
			OrElse Me.ShouldSerializeFilteredOutRowAppearance() OrElse Me.ShouldSerializeFilteredOutCellAppearance() _
			OrElse Me.ShouldSerializeFilteredInRowAppearance() OrElse Me.ShouldSerializeFilteredInCellAppearance() _
			OrElse Me.ShouldSerializeBorderStyleTemplateAddRow() OrElse Me.ShouldSerializeTemplateAddRowSpacingAfter() _
			OrElse Me.ShouldSerializeTemplateAddRowSpacingBefore() OrElse Me.ShouldSerializeTemplateAddRowAppearance() OrElse Me.ShouldSerializeAddRowAppearance() _
			OrElse Me.ShouldSerializeMinRowHeight() OrElse Me.ShouldSerializeShowInkButton()
	End Function

	''' <summary>
	''' Resets all properties to their default values.
	''' </summary>
	Public Sub Reset()
		' The constructors rely on this method to set every field to its unset value. Without
		' it, fields start at zero, and for the integer properties 0 is a real setting that
		' ShouldSerialize would report (0 >= 0). Each call goes through a setter, so a change
		' notification is raised for every value that actually changes. Every new property
		' needs its Reset call added here.
		Me.ResetAllowAddNew()
		' The order of these scalar resets has no effect on the result: each one touches only its
		' own field, and for SelectType its cached strategy, and raises only its own notification.
		Me.ResetAllowColMoving()
		Me.ResetAllowColSizing()
		Me.ResetAllowColSwapping()
		Me.ResetAllowDelete()
		Me.ResetAllowGroupMoving()
		Me.ResetAllowGroupSwapping()
		Me.ResetAllowUpdate()
		Me.ResetBorderStyleRow()
		Me.ResetBorderStyleCell()
		Me.ResetBorderStyleHeader()
		Me.ResetCellClickAction()
		Me.ResetCellMultiLine()
		' Example at construction: _cellPadding starts at 0, ResetCellPadding passes -1, -1
		' differs from 0, so -1 is stored and a CellPadding notification is raised.
		Me.ResetCellPadding()
		Me.ResetCellSpacing()
		Me.ResetCardSpacing()
		Me.ResetDefaultColWidth()
		Me.ResetDefaultRowHeight()
		Me.ResetExpansionIndicator()
		Me.ResetHeaderClickAction()
		' MaxSelectedCells and MaxSelectedRows move from 0 to -1 here in the same way; left at 0,
		' each would be treated as a set value of 0 and written to the stream.
		Me.ResetMaxSelectedCells()
		Me.ResetMaxSelectedRows()
		Me.ResetRowSelectors()
		Me.ResetRowSizing()
		Me.ResetRowSizingArea()
		Me.ResetRowSizingAutoMaxLines()
		Me.ResetRowSpacingBefore()
		Me.ResetRowSpacingAfter()
		' The three SelectType resets here go through setters that also drop the matching cached
		' selection strategy, but only when the stored value actually changes.
		Me.ResetSelectTypeCell()
		Me.ResetSelectTypeCol()
		Me.ResetSelectTypeRow()
		Me.ResetTipStyleCell()
		Me.ResetTipStyleRowConnector()
		Me.ResetTipStyleScroll()
		'
		' Get rid of any appearance holders.
		'
		Me.ResetActiveCellAppearance()
		' On a new override the holder array is still Nothing, so this and the other single-slot
		' appearance resets return at once; they do real work only when Reset is called on an
		' override already in use.
		Me.ResetActiveRowAppearance()
		Me.ResetCellAppearance()
		Me.ResetEditCellAppearance()
		Me.ResetHeaderAppearance()
		Me.ResetRowAlternateAppearance()
		Me.ResetRowAppearance()
		Me.ResetRowPreviewAppearance()
		Me.ResetRowSelectorAppearance()
		Me.ResetSelectedCellAppearance()
		Me.ResetSelectedRowAppearance()
		' ResetAppearances also reaches slots that have no Reset call above: MaskLiterals,
		' AddRowCell and TemplateAddRowCell. It raises a notification for each allocated slot.
		' ResetAppearanceHolders then resets every holder once more, without notifying.
		Me.ResetAppearances()
		Me.ResetAppearanceHolders()

		Me.ResetGroupByColumnAppearance()
		Me.ResetGroupByColumnHeaderAppearance()
		Me.ResetGroupByRowAppearance()
		' Stores Nothing. An empty string would also be skipped by serialization, but it would
		' still be a different stored value from Nothing.
		Me.ResetGroupByRowDescriptionMask()
		' Passes -1, the only negative the GroupByRowPadding setter accepts. At construction the
		' field initializer has already set -1, so nothing changes and nothing is raised.
		Me.ResetGroupByRowPadding()
		Me.ResetGroupByColumnsHidden()
		Me.ResetAllowGroupBy()
		Me.ResetSelectTypeGroupByRow()
		Me.ResetBorderStyleCardArea()

		Me.ResetCardAreaAppearance()
		Me.ResetActiveCardCaptionAppearance()
		Me.ResetCardCaptionAppearance()
		Me.ResetSelectedCardCaptionAppearance()
		' Stores Nothing rather than an empty string, because ShouldSerializeNullText writes any
		' non-Nothing value, including an empty one.
		Me.ResetNullText()
		Me.ResetCellButtonAppearance()

		Me.ResetAllowRowFiltering()
		Me.ResetRowFilterMode()

		' Summary Display Support
		Me.ResetAllowRowSummaries()
		Me.ResetBorderStyleSummaryFooter()
		Me.ResetBorderStyleSummaryValue()
		Me.ResetBorderStyleSummaryFooterCaption()
		Me.ResetSummaryFooterAppearance()
		Me.ResetSummaryValueAppearance()
		Me.ResetSummaryFooterCaptionVisible()
		Me.ResetSummaryFooterCaptionAppearance()

		' Stores 0, which the RowSelectorWidth setter accepts because it rejects only negatives;
		' at construction the field is already 0, so no notification results.
		Me.ResetRowSelectorWidth()
		Me.ResetBorderStyleRowSelector()
		Me.ResetAllowRowLayoutLabelSizing()
		Me.ResetAllowRowLayoutCellSizing()

		' App Styling
		Me.ResetColumnAutoSizeMode()
		Me.ResetCellDisplayStyle()

		Me.ResetFixedHeaderIndicator()
		' Stores Color.Empty. A new override's field already holds the zero Color, which equals
		' Color.Empty, so this raises nothing at construction.
		Me.ResetFixedCellSeparatorColor()
		Me.ResetFixedHeaderAppearance()
		Me.ResetFixedCellAppearance()

		Me.ResetRowFilterAction()
		Me.ResetFilteredOutRowAppearance()
		Me.ResetFilteredOutCellAppearance()
		Me.ResetFilteredInRowAppearance()
		Me.ResetFilteredInCellAppearance()

		Me.ResetBorderStyleTemplateAddRow()
		Me.ResetTemplateAddRowSpacingAfter()
		Me.ResetTemplateAddRowSpacingBefore()
		Me.ResetTemplateAddRowAppearance()
		Me.ResetAddRowAppearance()

		' Stores -1. The MinRowHeight setter rejects only a new value of 0, so moving the field
		' from its starting 0 to -1 is accepted and notified.
		Me.ResetMinRowHeight()

		Me.ResetShowInkButton()
	End Sub

	''' <summary>
	''' Called when this object has been disposed
	''' </summary>
	Protected Overrides Sub OnDispose()
		' The handler is removed before the holder is reset and cleared. Nothing the holder
		' raises during or after its Reset then reaches this disposed override.
		If Not Me._appearanceHolders Is Nothing Then
			For i As Integer = 0 To Me._appearanceHolders.Length - 1
				If Not (Me._appearanceHolders(i) Is Nothing) Then
					RemoveHandler Me._appearanceHolders(i).SubObjectPropChanged, Me.SubObjectPropChangeHandler
					Me._appearanceHolders(i).Reset()
					' The slot is cleared but the array itself is kept, so after disposal every
					' slot of _appearanceHolders reads Nothing.
					Me._appearanceHolders(i) = Nothing
				End If
			Next i
		End If

		' The base dispose runs last, after the holders are released.
		MyBase.OnDispose()
	End Sub
#End Region	' Constructors

#Region "BaseClass Overrides"

	' Overrode ToString to display the key of this override if any.
	'
	Public Overrides Function ToString() As String
		' An unkeyed override returns its Key as is, which may be Nothing or empty.
		Return Me.Key
	End Function

#End Region	' BaseClass Overrides

#Region "AppearanceHolders Property"

	''' <summary>
	''' Hidden and not browsable because the array is internal storage; GetObjectData writes the
	''' holders itself, naming each entry by its slot number.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
	Private ReadOnly Property AppearanceHolders() As AppearanceHolder()
		Get
			' Reading this property allocates the 33-slot array. Code that only needs to check
			' for holders reads _appearanceHolders directly so it allocates nothing.
			If Me._appearanceHolders Is Nothing Then
				Me._appearanceHolders = New AppearanceHolder(LastOverrideAppearanceIndex) {}
			End If
			' The live array is returned, so GetAppearance, SetAppearance and the deserialization
			' constructor assign slots directly through this property.
			Return Me._appearanceHolders
		End Get
	End Property

	''' <summary>
	''' Reads the field, not the property, so the check never allocates the array. Empty slots
	''' are skipped. One holder with something to save is enough to return True.
	''' </summary>
	Protected Function ShouldSerializeAppearanceHolders() As Boolean
		Dim aH As AppearanceHolder()

		aH = Me._appearanceHolders

		If Not (aH Is Nothing) Then
			For i As Integer = 0 To aH.Length - 1
				' A holder that exists but reports nothing to save does not make this True, for
				' example one allocated only because a property getter was read.
				If Not (aH(i) Is Nothing) AndAlso aH(i).ShouldSerialize() Then
					Return True
				End If
			Next i
		End If

		' Also reached when the array was never allocated.
		Return False
	End Function

	''' <summary>
	''' Resets each allocated holder in place without raising any notification. The holders stay
	''' in their slots and stay hooked.
	''' </summary>
	Public Sub ResetAppearanceHolders()
		Dim aH As AppearanceHolder()

		aH = Me._appearanceHolders

		If Not (aH Is Nothing) Then
			For i As Integer = 0 To (aH.Length - 1)
				' Slots stay allocated and none is set to Nothing, so each holder keeps its place
				' and its event hook.
				If Not (aH(i) Is Nothing) Then aH(i).Reset()
			Next i
		End If
	End Sub

	''' <summary>
	''' Resets all appearance holders to their default values.
	''' </summary>
	Public Sub ResetAppearances()
		' Goes through ResetAppearance, so each allocated slot raises a notification.
		' Unallocated slots stay Nothing.
		Dim appHolder As AppearanceHolder
		' Reads the field, not the AppearanceHolders property, so calling this on an override with
		' no holders allocates nothing.
		Dim appHolders As AppearanceHolder() = Me._appearanceHolders
		If Not appHolders Is Nothing Then
			For i As Integer = 0 To appHolders.Length - 1
				appHolder = appHolders(i)
				If Not appHolder Is Nothing Then
					' The loop counter serves as the slot's enum value; this works because
					' OverrideAppearanceIndex runs from 0 to 32 with no gaps.
					Me.ResetAppearance(CType(i, OverrideAppearanceIndex))
				End If
			Next i
		End If
	End Sub
#End Region	' AppearanceHolders Property

#Region "SelectionStrategyCell Property"

	''' <summary>
	''' Returns Nothing when the layout's grid is not an UltraGrid, for example a dropdown grid,
	''' or when the select type is Default or not listed. Requires layout to be non-Nothing.
	''' </summary>
	Private Function CreateSelectionStrategyHelper(ByVal selectType As SelectType) As SelectionStrategyBase
		' Each call builds a new strategy bound to the grid found here. Caching happens in the
		' four SelectionStrategy properties below, not in this helper.
		Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid = TryCast(Me.layout.Grid, Infragistics.Win.UltraWinGrid.UltraGrid)
		Dim strategy As SelectionStrategyBase = Nothing
		If Not grid Is Nothing Then
			' Each Case maps one SelectType member to its own strategy class. A new SelectType
			' member needs a Case here, or its strategy stays Nothing.
			Select Case selectType
				Case Infragistics.Win.UltraWinGrid.SelectType.None
					strategy = New SelectionStrategyNone(grid)
				Case Infragistics.Win.UltraWinGrid.SelectType.Single
					strategy = New SelectionStrategySingle(grid)
				Case Infragistics.Win.UltraWinGrid.SelectType.Extended
					strategy = New SelectionStrategyExtended(grid)
				Case Infragistics.Win.UltraWinGrid.SelectType.SingleAutoDrag
					strategy = New SelectionStrategySingleAutoDrag(grid)
				Case Infragistics.Win.UltraWinGrid.SelectType.ExtendedAutoDrag
					strategy = New SelectionStrategyExtendedAutoDrag(grid)
			End Select
		End If

		Return strategy
	End Function

	''' <summary>
	''' Private, so only code that holds this override as an ISelectionStrategyProvider can reach
	''' the cell strategy.
	''' </summary>
	Private ReadOnly Property SelectionStrategyCell() As SelectionStrategyBase Implements ISelectionStrategyProvider.SelectionStrategyCell
		Get
			' The strategy is cached until SelectTypeCell changes, because that setter clears
			' it. A Nothing result is built again on every access.
			If Me._selectionStrategyCell Is Nothing Then Me._selectionStrategyCell = Me.CreateSelectionStrategyHelper(Me._selectTypeCell)
			Return Me._selectionStrategyCell
		End Get
	End Property

	''' <summary>
	''' Reached only through ISelectionStrategyProvider. The row strategy is built from
	''' _selectTypeRow and dropped by the SelectTypeRow setter.
	''' </summary>
	Private ReadOnly Property SelectionStrategyRow() As SelectionStrategyBase Implements ISelectionStrategyProvider.SelectionStrategyRow
		Get
			' Cached until SelectTypeRow changes.
			If Me._selectionStrategyRow Is Nothing Then Me._selectionStrategyRow = Me.CreateSelectionStrategyHelper(Me._selectTypeRow)
			Return Me._selectionStrategyRow
		End Get
	End Property

	''' <summary>
	''' Same lazy cache for group-by rows, built from _selectTypeGroupByRow and cleared by the
	''' SelectTypeGroupByRow setter.
	''' </summary>
	Private ReadOnly Property SelectionStrategyGroupByRow() As SelectionStrategyBase Implements ISelectionStrategyProvider.SelectionStrategyGroupByRow
		Get
			' Cached until SelectTypeGroupByRow changes.
			If Me._selectionStrategyGroupByRow Is Nothing Then Me._selectionStrategyGroupByRow = Me.CreateSelectionStrategyHelper(Me._selectTypeGroupByRow)
			Return Me._selectionStrategyGroupByRow
		End Get
	End Property

	''' <summary>
	''' The column strategy pairs _selectTypeCol with the _selectionStrategyColumn cache, and only
	''' the SelectTypeCol setter clears that cache.
	''' </summary>
	Private ReadOnly Property SelectionStrategyColumn() As SelectionStrategyBase Implements ISelectionStrategyProvider.SelectionStrategyColumn
		Get
			' Cached until SelectTypeCol changes.
			If Me._selectionStrategyColumn Is Nothing Then Me._selectionStrategyColumn = Me.CreateSelectionStrategyHelper(Me._selectTypeCol)
			Return Me._selectionStrategyColumn
		End Get
	End Property

#End Region	' SelectionStrategyCell Property

#Region "Private Vars - UltraGridOverride"

	''' <summary>
	''' Nothing after the parameterless and deserialization constructors until InitLayout runs.
	''' Members that use layout.Grid or layout.Override need it set.
	''' </summary>
	Private layout As UltraGridLayout
	''' <summary>
	''' Each enum field holds its type's zero member until Reset stores that type's Default member
	''' through the setter.
	''' </summary>
	Private _allowAddNew As Infragistics.Win.UltraWinGrid.AllowAddNew
	Private _allowColMoving As Infragistics.Win.UltraWinGrid.AllowColMoving
	Private _allowColSizing As Infragistics.Win.UltraWinGrid.AllowColSizing
	Private _allowColSwapping As Infragistics.Win.UltraWinGrid.AllowColSwapping
	Private _allowDelete As Infragistics.Win.DefaultableBoolean
	Private _allowGroupMoving As Infragistics.Win.UltraWinGrid.AllowGroupMoving
	Private _allowGroupSwapping As Infragistics.Win.UltraWinGrid.AllowGroupSwapping
	Private _allowUpdate As Infragistics.Win.DefaultableBoolean
	Private _borderStyleRow As UIElementBorderStyle
	Private _borderStyleCell As UIElementBorderStyle
	Private _borderStyleCardArea As UIElementBorderStyle
	Private _borderStyleHeader As UIElementBorderStyle
	Private _cellClickAction As Infragistics.Win.UltraWinGrid.CellClickAction
	Private _cellMultiLine As Infragistics.Win.DefaultableBoolean
	''' <summary>
	''' After Reset these Int32 fields hold -1 for unset. Their setters turn any negative into -1,
	''' so only 0 and above are real settings.
	''' </summary>
	Private _cellPadding As Int32
	Private _cellSpacing As Int32
	Private _cardSpacing As Int32
	Private _defaultColWidth As Int32
	Private _defaultRowHeight As Int32
	Private _expansionIndicator As Infragistics.Win.UltraWinGrid.ShowExpansionIndicator
	Private _headerClickAction As Infragistics.Win.UltraWinGrid.HeaderClickAction
	Private _maxSelectedCells As Int32
	Private _maxSelectedRows As Int32
	Private _rowSelectors As Infragistics.Win.DefaultableBoolean
	Private _rowSizing As Infragistics.Win.UltraWinGrid.RowSizing
	Private _rowSizingArea As Infragistics.Win.UltraWinGrid.RowSizingArea
	Private _rowSizingAutoMaxLines As Int32
	Private _rowSpacingBefore As Int32
	Private _rowSpacingAfter As Int32
	''' <summary>
	''' Each SelectType field has a cached strategy below, and its setter must clear that cache
	''' whenever the field changes.
	''' </summary>
	Private _selectTypeCell As SelectType
	Private _selectTypeCol As SelectType
	Private _selectTypeRow As SelectType
	Private _tipStyleCell As TipStyle
	Private _tipStyleRowConnector As TipStyle
	Private _tipStyleScroll As TipStyle
	' enhancement for multiple band levels in group by rows
	Private _allowGroupBy As Infragistics.Win.DefaultableBoolean
	Private _groupByColumnsHidden As Infragistics.Win.DefaultableBoolean
	Private _selectTypeGroupByRow As Infragistics.Win.UltraWinGrid.SelectType
	' row filtering properties
	Private _rowFilterMode As Infragistics.Win.UltraWinGrid.RowFilterMode
	Private _allowRowFiltering As Infragistics.Win.DefaultableBoolean
	' Summary Display Support
	Private _allowRowSummaries As Infragistics.Win.UltraWinGrid.AllowRowSummaries
	Private _borderStyleSummaryFooter As UIElementBorderStyle
	Private _borderStyleSummaryValue As UIElementBorderStyle
	Private _borderStyleSummaryFooterCaption As UIElementBorderStyle
	Private _summaryFooterCaptionVisible As Infragistics.Win.DefaultableBoolean
	Private _borderStyleRowSelector As UIElementBorderStyle
	Private _allowRowLayoutCellSizing As RowLayoutSizing
	Private _allowRowLayoutLabelSizing As RowLayoutSizing
	Private _columnAutoSizeMode As Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode
	Private _cellDisplayStyle As Infragistics.Win.UltraWinGrid.CellDisplayStyle
	Private _fixedCellSeparatorColor As Color
	Private _fixedHeaderIndicator As Infragistics.Win.UltraWinGrid.FixedHeaderIndicator
	Private _rowFilterAction As Infragistics.Win.UltraWinGrid.RowFilterAction
	Private _templateAddRowSpacingBefore As Int32
	Private _templateAddRowSpacingAfter As Int32
	Private _borderStyleTemplateAddRow As UIElementBorderStyle
	''' <summary>
	''' Holds -1 or a positive height once Reset has run, because the setter throws on 0 and clamps
	''' other negatives to -1.
	''' </summary>
	Private _minRowHeight As Int32
	Private _showInkButton As Infragistics.Win.UltraWinGrid.ShowInkButton

	''' <summary>
	''' Stays Nothing until an appearance is read or set, copied in by InitializeFrom or Clone, or
	''' restored from a stream.
	''' </summary>
	Private _appearanceHolders() As AppearanceHolder = Nothing

	''' <summary>
	''' Lazy caches read through ISelectionStrategyProvider. Nothing means the strategy has not been
	''' built yet, or that a SelectType setter has cleared it.
	''' </summary>
	Private _selectionStrategyCell As SelectionStrategyBase = Nothing
	Private _selectionStrategyRow As SelectionStrategyBase = Nothing
	Private _selectionStrategyColumn As SelectionStrategyBase = Nothing
	Private _selectionStrategyGroupByRow As SelectionStrategyBase = Nothing

	''' <summary>
	''' -1 marks GroupByRowPadding as unset, 0 does the same for RowSelectorWidth, and Nothing
	''' does it for the two strings.
	''' </summary>
	Private _groupByRowPadding As Int32 = -1
	Private _groupByRowDescriptionMask As String = Nothing
	Private _nullText As String = Nothing
	Private _rowSelectorWidth As Integer = 0

#End Region	' Private Vars - UltraGridOverride

#Region "Initialization and cloning methods"

#Region "Initialize from another override"
	''' <summary>
	''' Initialize this object to the contents of the passed in object
	''' </summary>
	''' <param name="source"></param>
	''' <param name="propertyCategories"></param>
	Friend Sub InitializeFrom(ByVal source As UltraGridOverride, ByVal propertyCategories As Infragistics.Win.PropertyCategories)

		'
		' int's
		'
		Me._defaultColWidth = source._defaultColWidth
		' Fields are copied directly rather than through the setters, so no NotifyPropChange
		' is raised for them.
		Me._defaultRowHeight = source._defaultRowHeight
		Me._cellPadding = source._cellPadding
		Me._cellSpacing = source._cellSpacing
		Me._cardSpacing = source._cardSpacing
		Me._rowSpacingBefore = source._rowSpacingBefore
		Me._rowSpacingAfter = source._rowSpacingAfter
		Me._maxSelectedCells = source._maxSelectedCells
		Me._maxSelectedRows = source._maxSelectedRows
		' The string reference is shared between the two overrides. Strings cannot be modified, so
		' a later NullText assignment on either side replaces the reference and leaves the other
		' override's text as it was.
		Me._nullText = source._nullText

		Me._rowSizingAutoMaxLines = source._rowSizingAutoMaxLines

		Me._borderStyleCell = source._borderStyleCell
		Me._borderStyleCardArea = source._borderStyleCardArea
		Me._borderStyleHeader = source._borderStyleHeader
		Me._borderStyleRow = source._borderStyleRow
		Me._rowSelectors = source._rowSelectors
		Me._allowAddNew = source._allowAddNew
		Me._allowColMoving = source._allowColMoving
		Me._allowColSizing = source._allowColSizing
		Me._allowColSwapping = source._allowColSwapping
		Me._allowDelete = source._allowDelete
		Me._allowGroupMoving = source._allowGroupMoving
		Me._allowGroupSwapping = source._allowGroupSwapping
		Me._allowUpdate = source._allowUpdate
		Me._rowSizing = source._rowSizing

		Me._selectTypeCell = source._selectTypeCell

		Me._selectTypeCol = source._selectTypeCol
		Me._selectTypeRow = source._selectTypeRow
		Me._tipStyleCell = source._tipStyleCell
		Me._tipStyleRowConnector = source._tipStyleRowConnector
		Me._tipStyleScroll = source._tipStyleScroll

		Me._cellMultiLine = source._cellMultiLine
		Me._cellClickAction = source._cellClickAction
		Me._rowSizingArea = source._rowSizingArea
		Me._headerClickAction = source._headerClickAction
		Me._expansionIndicator = source._expansionIndicator
		Me._groupByColumnsHidden = source._groupByColumnsHidden
		Me._groupByRowDescriptionMask = source._groupByRowDescriptionMask
		Me._groupByRowPadding = source._groupByRowPadding
		Me._allowGroupBy = source._allowGroupBy
		Me._selectTypeGroupByRow = source._selectTypeGroupByRow

		Me._allowRowFiltering = source._allowRowFiltering
		Me._rowFilterMode = source._rowFilterMode

		' Summary Display Support
		'
		Me._allowRowSummaries = source._allowRowSummaries
		Me._borderStyleSummaryFooter = source._borderStyleSummaryFooter
		Me._borderStyleSummaryValue = source._borderStyleSummaryValue
		Me._borderStyleSummaryFooterCaption = source._borderStyleSummaryFooterCaption
		Me._summaryFooterCaptionVisible = source._summaryFooterCaptionVisible

		Me._rowSelectorWidth = source._rowSelectorWidth
		Me._borderStyleRowSelector = source._borderStyleRowSelector

		Me._allowRowLayoutCellSizing = source._allowRowLayoutCellSizing
		Me._allowRowLayoutLabelSizing = source._allowRowLayoutLabelSizing

		' App Styling
		'
		Me._columnAutoSizeMode = source._columnAutoSizeMode
		Me._cellDisplayStyle = source._cellDisplayStyle

		Me._fixedHeaderIndicator = source._fixedHeaderIndicator
		' Color is a structure, so the separator color is copied by value.
		Me._fixedCellSeparatorColor = source._fixedCellSeparatorColor

		Me._templateAddRowSpacingAfter = source._templateAddRowSpacingAfter
		Me._templateAddRowSpacingBefore = source._templateAddRowSpacingBefore
		Me._borderStyleTemplateAddRow = source._borderStyleTemplateAddRow

		Me._rowFilterAction = source._rowFilterAction

		Me._minRowHeight = source._minRowHeight

		' This is the last scalar copy. A new scalar field must also be copied in this method, or
		' InitializeFrom leaves the target's old value in place.
		Me._showInkButton = source._showInkButton

		'
		' appearance holders
		'
		If Not source._appearanceHolders Is Nothing Then
			' For each source slot, the old holder in this slot is unhooked first. A clone of
			' the source holder is then installed and hooked, so this override hears changes
			' to its own copy, not to the source's holder. Slots that are empty in the source
			' are cleared here.
			For i As Integer = 0 To source._appearanceHolders.Length - 1
				' Unhook from the old
				If Not Me.AppearanceHolders(i) Is Nothing Then
					' Only the handler is removed. The old holder is neither reset nor disposed
					' here; it is simply detached before the slot is overwritten.
					RemoveHandler Me._appearanceHolders(i).SubObjectPropChanged, Me.SubObjectPropChangeHandler
				End If

				If Not source._appearanceHolders(i) Is Nothing Then
					'  hook the new one
					Me.AppearanceHolders(i) = source._appearanceHolders(i).Clone()
					AddHandler Me._appearanceHolders(i).SubObjectPropChanged, Me.SubObjectPropChangeHandler
				Else
					' Writing Nothing empties the slot, and the holder unhooked just before is
					' dropped.
					Me.AppearanceHolders(i) = Nothing
				End If
			Next
		Else
			' The source has no holders at all, so this override drops its whole array.
			Me._appearanceHolders = Nothing
		End If
		' The key is always copied. Tag is copied only when the source has one worth
		' serializing.
		Me.Key = source.Key

		' When the source has no tag worth serializing, this override keeps whatever tag it
		' already had.
		If source.ShouldSerializeTag() Then
			Me.tagValue = source.Tag
		End If
	End Sub
#End Region	' Initialize from another override

#Region "HasAppearance"

	''' <summary>
	''' Index must be within 0 to LastOverrideAppearanceIndex. This never allocates anything. A
	''' holder can exist without an appearance, for example after Reset, so the holder's own
	''' HasAppearance decides.
	''' </summary>
	Friend Function HasAppearance(ByVal index As OverrideAppearanceIndex) As Boolean
		' With no array, the first test short-circuits and any index returns False. Once the array
		' exists, an index above 32 throws IndexOutOfRangeException.
		Return Not Me._appearanceHolders Is Nothing AndAlso _
				Not (Me._appearanceHolders(index) Is Nothing) AndAlso _
				Me._appearanceHolders(index).HasAppearance
	End Function

	''' <summary>
	''' HasAppearance is checked first so that GetAppearance does not create a holder just to
	''' answer this question.
	''' </summary>
	Friend Function ShouldSerializeAppearance(ByVal index As OverrideAppearanceIndex) As Boolean
		' When a layout is set, this read also points the holder at the layout's Appearances
		' collection, because GetAppearance does that on every call.
		Return Me.HasAppearance(index) AndAlso _
			   Me.GetAppearance(index).ShouldSerialize()
	End Function

	''' <summary>
	''' Raises the general PropertyIds.Appearance, not the slot's own id. Nothing happens for an
	''' unallocated slot, because it is already at its default.
	''' </summary>
	Friend Sub ResetAppearance(ByVal index As OverrideAppearanceIndex)
		If (Not (Me._appearanceHolders Is Nothing)) AndAlso (Not (Me._appearanceHolders(index) Is Nothing)) Then
			' The holder is reset in place, keeps its slot and stays hooked, so changes to an
			' appearance assigned later are still forwarded.
			Me._appearanceHolders(index).Reset()
			Me.NotifyPropChange(PropertyIds.Appearance)
		End If
	End Sub

	''' <summary>
	''' Creates and hooks the holder on first use. Reading a property such as CellAppearance
	''' therefore allocates a slot; use HasCellAppearance to test without allocating. When a
	''' layout is set, the holder is pointed at its Appearances collection again on every call.
	''' </summary>
	Friend Function GetAppearance(ByVal index As OverrideAppearanceIndex) As AppearanceBase
		' Reading through AppearanceHolders allocates the 33-slot array, if needed, before the
		' slot itself is tested.
		If Me.AppearanceHolders(index) Is Nothing Then
			Me.AppearanceHolders(index) = New AppearanceHolder()
			' This hook is what lets OnSubObjectPropChanged map the holder's changes back to the
			' property id of its slot.
			AddHandler Me._appearanceHolders(index).SubObjectPropChanged, Me.SubObjectPropChangeHandler
		End If

		If Not Me.layout Is Nothing Then
			Me._appearanceHolders(index).Collection = Me.layout.Appearances
		End If

		Return Me.AppearanceHolders(index).Appearance
	End Function

	''' <summary>
	''' Skips all work and the notification when the same appearance object is already held. It
	''' runs when the slot is empty, when the holder holds no appearance, or when a different
	''' object is passed.
	''' </summary>
	Private Sub SetAppearance(ByVal index As OverrideAppearanceIndex, ByVal appearance As AppearanceBase)
		' Example: an empty slot passes the first test; a slot holding appearance A that is given
		' A again fails all three tests and nothing happens; a reset holder with no appearance
		' passes the second test, so A is stored and notified.
		If Me.AppearanceHolders(index) Is Nothing OrElse _
			Not Me.AppearanceHolders(index).HasAppearance OrElse _
			Not appearance Is Me.AppearanceHolders(index).Appearance Then

			If Me.AppearanceHolders(index) Is Nothing Then
				' Same create-and-hook step as GetAppearance, so a holder made on either path
				' forwards its changes in the same way.
				Me.AppearanceHolders(index) = New AppearanceHolder()
				AddHandler Me._appearanceHolders(index).SubObjectPropChanged, Me.SubObjectPropChangeHandler
			End If

			If Not Me.layout Is Nothing Then
				' Collection is assigned before Appearance, so the holder already refers to the
				' layout's collection when it receives the new value.
				Me._appearanceHolders(index).Collection = Me.layout.Appearances
			End If

			' Nothing takes this path as well: if the slot held an appearance, Nothing differs
			' from it, replaces it and raises the slot's notification.
			Me.AppearanceHolders(index).Appearance = appearance

			' Raises the slot-specific id from AppearancePropIds, unlike ResetAppearance,
			' which raises the general Appearance id.
			Me.NotifyPropChange(AppearancePropIds(index), Nothing)
		End If
	End Sub
#End Region	' HasAppearance

#Region "Appearance Properties"

	''' <summary>
	''' Slot 0. Visible to the designer and not on the FilterOutProperty list, so it stays in the
	''' property list for dropdown grids too.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_ActiveRowAppearance"), LocalizedCategory("LC_Appearance"), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
	Public Property ActiveRowAppearance() As AppearanceBase
		Get
			' Reading this allocates a holder in slot 0; code that only needs to know whether one
			' exists should call HasActiveRowAppearance.
			Return Me.GetAppearance(OverrideAppearanceIndex.ActiveRow)
		End Get
		Set(ByVal value As AppearanceBase)
			' Assigning the appearance already held does nothing. Any other value, Nothing
			' included, raises PropertyIds.ActiveRowAppearance.
			Me.SetAppearance(OverrideAppearanceIndex.ActiveRow, value)
		End Set
	End Property

	''' <summary>
	''' Hidden and not browsable, so designers show only ActiveRowAppearance itself and not this
	''' test.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
	Public ReadOnly Property HasActiveRowAppearance() As Boolean
		Get
			Return Me.HasAppearance(OverrideAppearanceIndex.ActiveRow)
		End Get
	End Property

	''' <summary>
	''' Part of the class-level ShouldSerialize chain. It returns False for an empty slot without
	''' allocating one.
	''' </summary>
	Protected Friend Function ShouldSerializeActiveRowAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.ActiveRow)
	End Function

	''' <summary>
	''' Resets the holder in place and raises the general Appearance id, not ActiveRowAppearance.
	''' </summary>
	Public Sub ResetActiveRowAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.ActiveRow)
	End Sub

	''' <summary>
	''' Slot 1. Listed in FilterOutProperty, so the type converter removes it from the property list
	''' when the layout's grid is an UltraDropDownBase.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_ActiveCellAppearance"), LocalizedCategory("LC_Appearance"), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
	Public Property ActiveCellAppearance() As AppearanceBase
		Get
			' The first read allocates slot 1; HasActiveCellAppearance tests without that side
			' effect.
			Return Me.GetAppearance(OverrideAppearanceIndex.ActiveCell)
		End Get
		Set(ByVal value As AppearanceBase)
			' Assigning the same object does nothing; a different one raises the
			' ActiveCellAppearance id, entry 1 of AppearancePropIds.
			Me.SetAppearance(OverrideAppearanceIndex.ActiveCell, value)
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property HasActiveCellAppearance() As Boolean
		Get
			Return Me.HasAppearance(OverrideAppearanceIndex.ActiveCell)
		End Get
	End Property

	Protected Friend Function ShouldSerializeActiveCellAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.ActiveCell)
	End Function

	''' <summary>
	''' Called from Reset. It does nothing when slot 1 was never allocated.
	''' </summary>
	Public Sub ResetActiveCellAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.ActiveCell)
	End Sub

	''' <summary>
	''' Slot 2. Its Has, ShouldSerialize and Reset members are declared further down the class
	''' rather than next to this property.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
	LocalizedDescription("LD_UltraGridOverride_P_CellAppearance"), LocalizedCategory("LC_Appearance")> _
	Public Property CellAppearance() As AppearanceBase
		Get
			' The first read allocates slot 2, and with it the whole holder array if there was
			' none.
			Return Me.GetAppearance(OverrideAppearanceIndex.Cell)
		End Get
		Set(ByVal value As AppearanceBase)
			' A change raises PropertyIds.CellAppearance, the id at position 2 of
			' AppearancePropIds.
			Me.SetAppearance(OverrideAppearanceIndex.Cell, value)
		End Set
	End Property

	''' <summary>
	''' Slot 15, on the dropdown filter list. ResetCellButtonAppearance is called from Reset
	''' together with the card appearances.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_CellButtonAppearance"), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), LocalizedCategory("LC_Appearance")> _
	Public Property CellButtonAppearance() As AppearanceBase
		Get
			Return Me.GetAppearance(OverrideAppearanceIndex.CellButton)
		End Get
		Set(ByVal value As AppearanceBase)
			' A change is raised as PropertyIds.CellButtonAppearance, entry 15 of
			' AppearancePropIds.
			Me.SetAppearance(OverrideAppearanceIndex.CellButton, value)
		End Set
	End Property

	''' <summary>
	''' Reads without allocating; use it before CellButtonAppearance when the only question is
	''' whether slot 15 holds anything.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
	Public ReadOnly Property HasCellButtonAppearance() As Boolean
		Get
			Return Me.HasAppearance(OverrideAppearanceIndex.CellButton)
		End Get
	End Property

	Protected Friend Function ShouldSerializeCellButtonAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.CellButton)
	End Function

	Public Sub ResetCellButtonAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.CellButton)
	End Sub

	''' <summary>
	''' Slot 16, removed for dropdown grids. The border of the card area is the separate
	''' BorderStyleCardArea property.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_CardAreaAppearance"), LocalizedCategory("LC_Appearance"), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
	Public Property CardAreaAppearance() As AppearanceBase
		Get
			Return Me.GetAppearance(OverrideAppearanceIndex.CardArea)
		End Get
		Set(ByVal value As AppearanceBase)
			' Raises CardAreaAppearance, entry 16 of AppearancePropIds, when a different
			' appearance is stored.
			Me.SetAppearance(OverrideAppearanceIndex.CardArea, value)
		End Set
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
	Public ReadOnly Property HasCardAreaAppearance() As Boolean
		Get
			Return Me.HasAppearance(OverrideAppearanceIndex.CardArea)
		End Get
	End Property

	Protected Friend Function ShouldSerializeCardAreaAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.CardArea)
	End Function

	Public Sub ResetCardAreaAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.CardArea)
	End Sub

	''' <summary>
	''' Slot 18, one above CardCaption at 17 even though it is declared first; AppearancePropIds
	''' follows the enum order, not the order of declaration.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_ActiveCardCaptionAppearance"), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), LocalizedCategory("LC_Appearance")> _
	Public Property ActiveCardCaptionAppearance() As AppearanceBase
		Get
			Return Me.GetAppearance(OverrideAppearanceIndex.ActiveCardCaption)
		End Get
		Set(ByVal value As AppearanceBase)
			Me.SetAppearance(OverrideAppearanceIndex.ActiveCardCaption, value)
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property HasActiveCardCaptionAppearance() As Boolean
		Get
			Return Me.HasAppearance(OverrideAppearanceIndex.ActiveCardCaption)
		End Get
	End Property

	Protected Friend Function ShouldSerializeActiveCardCaptionAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.ActiveCardCaption)
	End Function

	Public Sub ResetActiveCardCaptionAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.ActiveCardCaption)
	End Sub

	''' <summary>
	''' Slot 17, removed for dropdown grids like the other card appearances.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
	LocalizedDescription("LD_UltraGridOverride_P_CardCaptionAppearance"), LocalizedCategory("LC_Appearance")> _
	Public Property CardCaptionAppearance() As AppearanceBase
		Get
			Return Me.GetAppearance(OverrideAppearanceIndex.CardCaption)
		End Get
		Set(ByVal value As AppearanceBase)
			Me.SetAppearance(OverrideAppearanceIndex.CardCaption, value)
		End Set
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
	Public ReadOnly Property HasCardCaptionAppearance() As Boolean
		Get
			Return Me.HasAppearance(OverrideAppearanceIndex.CardCaption)
		End Get
	End Property

	Protected Friend Function ShouldSerializeCardCaptionAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.CardCaption)
	End Function

	Public Sub ResetCardCaptionAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.CardCaption)
	End Sub

	''' <summary>
	''' Slot 19, the last of the card caption slots; also removed for dropdown grids.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_SelectedCardCaptionAppearance"), LocalizedCategory("LC_Appearance"), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
	Public Property SelectedCardCaptionAppearance() As AppearanceBase
		Get
			Return Me.GetAppearance(OverrideAppearanceIndex.SelectedCardCaption)
		End Get
		Set(ByVal value As AppearanceBase)
			Me.SetAppearance(OverrideAppearanceIndex.SelectedCardCaption, value)
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property HasSelectedCardCaptionAppearance() As Boolean
		Get
			Return Me.HasAppearance(OverrideAppearanceIndex.SelectedCardCaption)
		End Get
	End Property

	Protected Friend Function ShouldSerializeSelectedCardCaptionAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.SelectedCardCaption)
	End Function

	Public Sub ResetSelectedCardCaptionAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.SelectedCardCaption)
	End Sub

	''' <summary>
	''' Slot 14, removed for dropdown grids. Its ShouldSerialize and Reset pair is declared after
	''' Clone.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_MaskLiteralsAppearance"), LocalizedCategory("LC_Appearance"), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
	Public Property MaskLiteralsAppearance() As AppearanceBase
		Get
			' The first read allocates slot 14.
			Return Me.GetAppearance(OverrideAppearanceIndex.MaskLiterals)
		End Get
		Set(ByVal value As AppearanceBase)
			Me.SetAppearance(OverrideAppearanceIndex.MaskLiterals, value)
		End Set
	End Property

	''' <summary>
	''' Hidden test for slot 14 that allocates nothing.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
	Public ReadOnly Property HasMaskLiteralsAppearance() As Boolean
		Get
			Return Me.HasAppearance(OverrideAppearanceIndex.MaskLiterals)
		End Get
	End Property

	''' <summary>
	''' Hidden test for the Cell slot, 2, declared apart from CellAppearance; it allocates nothing.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
	Public ReadOnly Property HasCellAppearance() As Boolean
		Get
			Return Me.HasAppearance(OverrideAppearanceIndex.Cell)
		End Get
	End Property

#End Region	' Appearance Properties

#Region "Clone"

	''' <summary>
	''' MemberwiseClone copies every field. Layout and the cached selection strategies are
	''' references, so the clone shares them with the original. The integer assignments below
	''' repeat what MemberwiseClone already copied.
	''' </summary>
	Friend Function Clone() As UltraGridOverride
		Dim newInstance As UltraGridOverride = DirectCast(Me.MemberwiseClone(), UltraGridOverride)

		newInstance._cellPadding = Me._cellPadding
		newInstance._cellSpacing = Me._cellSpacing
		newInstance._rowSpacingBefore = Me._rowSpacingBefore
		newInstance._rowSpacingAfter = Me._rowSpacingAfter
		newInstance._defaultColWidth = Me._defaultColWidth
		newInstance._defaultRowHeight = Me._defaultRowHeight
		newInstance._maxSelectedRows = Me._maxSelectedRows
		newInstance._maxSelectedCells = Me._maxSelectedCells

		newInstance._rowSizingAutoMaxLines = Me._rowSizingAutoMaxLines

		' MemberwiseClone already copied the key; assigning it again here goes through the base
		' Key property.
		newInstance.Key = Me.Key
		' The tag is taken from the base Tag property, not copied field by field.
		newInstance.tagValue = MyBase.Tag

		If Not Me._appearanceHolders Is Nothing Then
			' The clone gets its own array of the same length, holding each holder's Clone, so
			' the two overrides do not share slots. When this override has no array, the clone
			' keeps the Nothing that MemberwiseClone copied.
			newInstance._appearanceHolders = New AppearanceHolder(Me._appearanceHolders.Length - 1) {}
			For i As Integer = 0 To Me._appearanceHolders.Length - 1
				If Not Me._appearanceHolders(i) Is Nothing Then
					newInstance._appearanceHolders(i) = Me._appearanceHolders(i).Clone()
				Else
					newInstance._appearanceHolders(i) = Nothing
				End If
			Next
		End If

		Return newInstance
	End Function
#End Region	' Clone

#Region "ShouldSerialize and Reset Methods for Properties with Appearance Holders"

	''' <summary>
	''' In the class-level ShouldSerialize chain; it tests slot 2 and does not allocate it when the
	''' slot is empty.
	''' </summary>
	Protected Friend Function ShouldSerializeCellAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.Cell)
	End Function

	''' <summary>
	''' Called from Reset. It returns at once if slot 2 was never allocated.
	''' </summary>
	Public Sub ResetCellAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.Cell)
	End Sub

	Protected Friend Function ShouldSerializeMaskLiteralsAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.MaskLiterals)
	End Function

	Public Sub ResetMaskLiteralsAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.MaskLiterals)
	End Sub

	''' <summary>
	''' Slot 3, removed for dropdown grids.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_EditCellAppearance"), LocalizedCategory("LC_Appearance"), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
	Public Property EditCellAppearance() As AppearanceBase
		Get
			Return Me.GetAppearance(OverrideAppearanceIndex.EditCell)
		End Get
		Set(ByVal value As AppearanceBase)
			' Raises EditCellAppearance, entry 3 of AppearancePropIds.
			Me.SetAppearance(OverrideAppearanceIndex.EditCell, value)
		End Set
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
	Public ReadOnly Property HasEditCellAppearance() As Boolean
		Get
			Return Me.HasAppearance(OverrideAppearanceIndex.EditCell)
		End Get
	End Property

	Protected Friend Function ShouldSerializeEditCellAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.EditCell)
	End Function

	Public Sub ResetEditCellAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.EditCell)
	End Sub

	''' <summary>
	''' Slot 4. FilterOutProperty does not list HeaderAppearance, so it stays visible for dropdown
	''' grids.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
	LocalizedDescription("LD_UltraGridOverride_P_HeaderAppearance"), LocalizedCategory("LC_Appearance")> _
	Public Property HeaderAppearance() As AppearanceBase
		Get
			Return Me.GetAppearance(OverrideAppearanceIndex.Header)
		End Get
		Set(ByVal value As AppearanceBase)
			Me.SetAppearance(OverrideAppearanceIndex.Header, value)
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property HasHeaderAppearance() As Boolean
		Get
			Return Me.HasAppearance(OverrideAppearanceIndex.Header)
		End Get
	End Property

	Protected Friend Function ShouldSerializeHeaderAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.Header)
	End Function

	Public Sub ResetHeaderAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.Header)
	End Sub

	''' <summary>
	''' Slot 6, directly after Row at 5; it is kept for dropdown grids.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_RowAlternateAppearance"), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), LocalizedCategory("LC_Appearance")> _
	Public Property RowAlternateAppearance() As AppearanceBase
		Get
			Return Me.GetAppearance(OverrideAppearanceIndex.RowAlternate)
		End Get
		Set(ByVal value As AppearanceBase)
			Me.SetAppearance(OverrideAppearanceIndex.RowAlternate, value)
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property HasRowAlternateAppearance() As Boolean
		Get
			Return Me.HasAppearance(OverrideAppearanceIndex.RowAlternate)
		End Get
	End Property

	Protected Friend Function ShouldSerializeRowAlternateAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.RowAlternate)
	End Function

	Public Sub ResetRowAlternateAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.RowAlternate)
	End Sub

	''' <summary>
	''' Slot 9. The row selector's width and border style are the separate RowSelectorWidth and
	''' BorderStyleRowSelector properties.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
	LocalizedDescription("LD_UltraGridOverride_P_RowSelectorAppearance"), LocalizedCategory("LC_Appearance")> _
	Public Property RowSelectorAppearance() As AppearanceBase
		Get
			Return Me.GetAppearance(OverrideAppearanceIndex.RowSelector)
		End Get
		Set(ByVal value As AppearanceBase)
			Me.SetAppearance(OverrideAppearanceIndex.RowSelector, value)
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property HasRowSelectorAppearance() As Boolean
		Get
			Return Me.HasAppearance(OverrideAppearanceIndex.RowSelector)
		End Get
	End Property

	Protected Friend Function ShouldSerializeRowSelectorAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.RowSelector)
	End Function

	Public Sub ResetRowSelectorAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.RowSelector)
	End Sub

	''' <summary>
	''' Slot 7, removed for dropdown grids; its entry in AppearancePropIds is the id named
	''' SelectecCellAppearance.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
	LocalizedDescription("LD_UltraGridOverride_P_SelectedCellAppearance"), LocalizedCategory("LC_Appearance")> _
	Public Property SelectedCellAppearance() As AppearanceBase
		Get
			Return Me.GetAppearance(OverrideAppearanceIndex.SelectedCell)
		End Get
		Set(ByVal value As AppearanceBase)
			Me.SetAppearance(OverrideAppearanceIndex.SelectedCell, value)
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property HasSelectedCellAppearance() As Boolean
		Get
			Return Me.HasAppearance(OverrideAppearanceIndex.SelectedCell)
		End Get
	End Property

	Protected Friend Function ShouldSerializeSelectedCellAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.SelectedCell)
	End Function

	Public Sub ResetSelectedCellAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.SelectedCell)
	End Sub

	''' <summary>
	''' Slot 8, kept for dropdown grids.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
	LocalizedDescription("LD_UltraGridOverride_P_SelectedRowAppearance"), LocalizedCategory("LC_Appearance")> _
	Public Property SelectedRowAppearance() As AppearanceBase
		Get
			Return Me.GetAppearance(OverrideAppearanceIndex.SelectedRow)
		End Get
		Set(ByVal value As AppearanceBase)
			Me.SetAppearance(OverrideAppearanceIndex.SelectedRow, value)
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property HasSelectedRowAppearance() As Boolean
		Get
			Return Me.HasAppearance(OverrideAppearanceIndex.SelectedRow)
		End Get
	End Property

	Protected Friend Function ShouldSerializeSelectedRowAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.SelectedRow)
	End Function

	Public Sub ResetSelectedRowAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.SelectedRow)
	End Sub

	''' <summary>
	''' Slot 5, kept for dropdown grids; ResetRowAppearance is called from Reset.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
	LocalizedDescription("LD_UltraGridOverride_P_RowAppearance"), LocalizedCategory("LC_Appearance")> _
	Public Property RowAppearance() As AppearanceBase
		Get
			Return Me.GetAppearance(OverrideAppearanceIndex.Row)
		End Get
		Set(ByVal value As AppearanceBase)
			Me.SetAppearance(OverrideAppearanceIndex.Row, value)
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property HasRowAppearance() As Boolean
		Get
			Return Me.HasAppearance(OverrideAppearanceIndex.Row)
		End Get
	End Property

	Protected Friend Function ShouldSerializeRowAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.Row)
	End Function

	Public Sub ResetRowAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.Row)
	End Sub

	''' <summary>
	''' Slot 10, the last row-level slot before the group-by slots that start at 11.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_RowPreviewAppearance"), LocalizedCategory("LC_Appearance"), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
	Public Property RowPreviewAppearance() As AppearanceBase
		Get
			Return Me.GetAppearance(OverrideAppearanceIndex.RowPreview)
		End Get
		Set(ByVal value As AppearanceBase)
			Me.SetAppearance(OverrideAppearanceIndex.RowPreview, value)
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property HasRowPreviewAppearance() As Boolean
		Get
			Return Me.HasAppearance(OverrideAppearanceIndex.RowPreview)
		End Get
	End Property

	Protected Friend Function ShouldSerializeRowPreviewAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.RowPreview)
	End Function

	Public Sub ResetRowPreviewAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.RowPreview)
	End Sub

	' Summary Display Support
	'
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), LocalizedCategory("LC_Appearance"), _
	LocalizedDescription("LD_UltraGridOverride_P_SummaryFooterAppearance")> _
	Public Property SummaryFooterAppearance() As AppearanceBase
		Get
			' Slot 20; the first read allocates it. The footer's border is the separate
			' BorderStyleSummaryFooter property.
			Return Me.GetAppearance(OverrideAppearanceIndex.SummaryFooterAppearance)
		End Get
		Set(ByVal value As AppearanceBase)
			Me.SetAppearance(OverrideAppearanceIndex.SummaryFooterAppearance, value)
		End Set
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
	Public ReadOnly Property HasSummaryFooterAppearance() As Boolean
		Get
			Return Me.HasAppearance(OverrideAppearanceIndex.SummaryFooterAppearance)
		End Get
	End Property

	Protected Friend Function ShouldSerializeSummaryFooterAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.SummaryFooterAppearance)
	End Function

	Public Sub ResetSummaryFooterAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.SummaryFooterAppearance)
	End Sub

	''' <summary>
	''' Slot 21. Whether the caption is shown at all is controlled by SummaryFooterCaptionVisible, a
	''' separate setting.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), LocalizedCategory("LC_Appearance"), _
	LocalizedDescription("LD_UltraGridOverride_P_SummaryFooterCaptionAppearance")> _
	Public Property SummaryFooterCaptionAppearance() As AppearanceBase
		Get
			Return Me.GetAppearance(OverrideAppearanceIndex.SummaryFooterCaptionAppearance)
		End Get
		Set(ByVal value As AppearanceBase)
			Me.SetAppearance(OverrideAppearanceIndex.SummaryFooterCaptionAppearance, value)
		End Set
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
	Public ReadOnly Property HasSummaryFooterCaptionAppearance() As Boolean
		Get
			Return Me.HasAppearance(OverrideAppearanceIndex.SummaryFooterCaptionAppearance)
		End Get
	End Property

	Protected Friend Function ShouldSerializeSummaryFooterCaptionAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.SummaryFooterCaptionAppearance)
	End Function

	Public Sub ResetSummaryFooterCaptionAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.SummaryFooterCaptionAppearance)
	End Sub

	''' <summary>
	''' Slot 22, the last of the summary slots; kept for dropdown grids.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
	LocalizedDescription("LD_UltraGridOverride_P_SummaryValueAppearance"), LocalizedCategory("LC_Appearance")> _
	Public Property SummaryValueAppearance() As AppearanceBase
		Get
			Return Me.GetAppearance(OverrideAppearanceIndex.SummaryValueAppearance)
		End Get
		Set(ByVal value As AppearanceBase)
			Me.SetAppearance(OverrideAppearanceIndex.SummaryValueAppearance, value)
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property HasSummaryValueAppearance() As Boolean
		Get
			Return Me.HasAppearance(OverrideAppearanceIndex.SummaryValueAppearance)
		End Get
	End Property

	Protected Friend Function ShouldSerializeSummaryValueAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.SummaryValueAppearance)
	End Function

	Public Sub ResetSummaryValueAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.SummaryValueAppearance)
	End Sub

	''' <summary>
	''' Has no LocalizedCategory, unlike its neighbours. On load it is written straight to the
	''' field, while GetObjectData reads it through the property.
	''' </summary>
	<LocalizedDescription("LDR_SummaryFooterCaptionVisible")> _
	Public Property SummaryFooterCaptionVisible() As DefaultableBoolean
		Get
			Return Me._summaryFooterCaptionVisible
		End Get
		Set(ByVal value As DefaultableBoolean)
			' Same change-only check and notification as the other enum setters, but this one
			' throws InvalidEnumArgumentException.
			If Me._summaryFooterCaptionVisible <> value Then
				If Not System.Enum.IsDefined(GetType(DefaultableBoolean), value) Then
					Throw New System.ComponentModel.InvalidEnumArgumentException(SR.GetString("LER_Exception_342"), CInt(value), GetType(DefaultableBoolean))
				End If

				Me._summaryFooterCaptionVisible = value

				Me.NotifyPropChange(PropertyIds.SummaryFooterCaptionVisible)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeSummaryFooterCaptionVisible() As Boolean
		' Only Default counts as unset; any other member is written.
		Return DefaultableBoolean.Default <> Me._summaryFooterCaptionVisible
	End Function

	Public Sub ResetSummaryFooterCaptionVisible()
		' Default is a defined member, so the setter's enum check cannot throw for this call.
		Me.SummaryFooterCaptionVisible = DefaultableBoolean.Default
	End Sub

#End Region	' ShouldSerialize and Reset Methods for Properties with Appearance Holders

#Region "AllowAddNew Property"
	' Property to enable/disable addition of new rows.
	'
	<LocalizedDescription("LD_UltraGridOverride_P_AllowAddNew"), LocalizedCategory("LC_Behavior")> _
	Public Property AllowAddNew() As AllowAddNew
		Get
			' Returns the stored member as is; Default is not resolved against any other level
			' here.
			Return Me._allowAddNew
		End Get
		Set(ByVal Value As AllowAddNew)
			' The enum check runs only when the value changes, and the notification is raised
			' only then. Assigning the current value never throws and never notifies. The
			' other enum-typed setters below follow the same pattern.
			If Value <> Me._allowAddNew Then
				' IsDefined rejects a number that names no member, such as an arbitrary integer
				' cast to AllowAddNew.
				If Not System.Enum.IsDefined(GetType(AllowAddNew), Value) Then
					Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_193"))
				End If

				Me._allowAddNew = Value

				' Passes no inner change info, unlike OnSubObjectPropChanged, which forwards the
				' holder's PropChangeInfo.
				Me.NotifyPropChange(PropertyIds.AllowAddNew, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeAllowAddNew() As Boolean
		' Only Default counts as unset; every other member is written under the name AllowAddNew.
		Return Me._allowAddNew <> Infragistics.Win.UltraWinGrid.AllowAddNew.Default
	End Function

	Public Sub ResetAllowAddNew()
		' Passes Default through the setter, so a notification is raised only if the value was
		' something else.
		Me.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.Default
	End Sub

#End Region

#Region "AllowColMoving Property"

	''' <summary>
	''' Listed in FilterOutProperty, so it is hidden for dropdown grids; on deserialization it is
	''' loaded through this setter.
	''' </summary>
	<LocalizedCategory("LC_Behavior"), LocalizedDescription("LD_UltraGridOverride_P_AllowColMoving")> _
	Public Property AllowColMoving() As AllowColMoving
		Get
			Return Me._allowColMoving
		End Get
		Set(ByVal Value As AllowColMoving)
			If Value <> Me._allowColMoving Then
				If Not System.Enum.IsDefined(GetType(AllowColMoving), Value) Then
					' Throws a plain ArgumentException. The InvalidEnumArgumentException used by
					' later setters derives from ArgumentException, so a handler for
					' ArgumentException catches both.
					Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_194"))
				End If

				Me._allowColMoving = Value

				Me.NotifyPropChange(PropertyIds.AllowColMoving, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeAllowColMoving() As Boolean
		Return Me._allowColMoving <> Infragistics.Win.UltraWinGrid.AllowColMoving.Default
	End Function

	Public Sub ResetAllowColMoving()
		Me.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.Default
	End Sub

#End Region

#Region "AllowColSizing Property"

	''' <summary>
	''' Hidden for dropdown grids by FilterOutProperty; GetObjectData writes the value from the
	''' field.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_AllowColSizing"), LocalizedCategory("LC_Behavior")> _
	Public Property AllowColSizing() As AllowColSizing
		Get
			Return Me._allowColSizing
		End Get
		Set(ByVal Value As AllowColSizing)
			If Value <> Me._allowColSizing Then
				If Not System.Enum.IsDefined(GetType(AllowColSizing), Value) Then
					Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_195"))
				End If

				Me._allowColSizing = Value

				Me.NotifyPropChange(PropertyIds.AllowColSizing, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeAllowColSizing() As Boolean
		Return Me._allowColSizing <> Infragistics.Win.UltraWinGrid.AllowColSizing.Default
	End Function

	Public Sub ResetAllowColSizing()
		Me.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Default
	End Sub

#End Region

#Region "AllowColSwapping Property"

	''' <summary>
	''' Follows the AllowColMoving pattern and is also on the dropdown filter list.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_AllowColSwapping"), LocalizedCategory("LC_Behavior")> _
	Public Property AllowColSwapping() As AllowColSwapping
		Get
			Return Me._allowColSwapping
		End Get
		Set(ByVal Value As AllowColSwapping)
			If Value <> Me._allowColSwapping Then
				If Not System.Enum.IsDefined(GetType(AllowColSwapping), Value) Then
					Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_196"))
				End If

				Me._allowColSwapping = Value

				Me.NotifyPropChange(PropertyIds.AllowColSwapping, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeAllowColSwapping() As Boolean
		Return Me._allowColSwapping <> Infragistics.Win.UltraWinGrid.AllowColSwapping.Default
	End Function

	Public Sub ResetAllowColSwapping()
		Me.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.Default
	End Sub

#End Region

#Region "AllowDelete Property"

	''' <summary>
	''' Any DefaultableBoolean member other than Default is written; the property is hidden for
	''' dropdown grids.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_AllowDelete"), LocalizedCategory("LC_Behavior")> _
	Public Property AllowDelete() As DefaultableBoolean
		Get
			Return Me._allowDelete
		End Get
		Set(ByVal Value As DefaultableBoolean)
			If Value <> Me._allowDelete Then
				If Not System.Enum.IsDefined(GetType(DefaultableBoolean), Value) Then
					Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_197"))
				End If

				Me._allowDelete = Value

				Me.NotifyPropChange(PropertyIds.AllowDelete, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeAllowDelete() As Boolean
		Return Me._allowDelete <> DefaultableBoolean.Default
	End Function

	Public Sub ResetAllowDelete()
		Me.AllowDelete = DefaultableBoolean.Default
	End Sub

#End Region

#Region "AllowGroupMoving Property"

	''' <summary>
	''' On the dropdown filter list; restored through this setter, so an undefined number in a
	''' stream throws during loading.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_AllowGroupMoving"), LocalizedCategory("LC_Behavior")> _
	Public Property AllowGroupMoving() As AllowGroupMoving
		Get
			Return Me._allowGroupMoving
		End Get
		Set(ByVal Value As AllowGroupMoving)
			If Value <> Me._allowGroupMoving Then
				If Not System.Enum.IsDefined(GetType(AllowGroupMoving), Value) Then
					Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_198"))
				End If

				Me._allowGroupMoving = Value

				Me.NotifyPropChange(PropertyIds.AllowGroupMoving, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeAllowGroupMoving() As Boolean
		Return Me._allowGroupMoving <> Infragistics.Win.UltraWinGrid.AllowGroupMoving.Default
	End Function

	Public Sub ResetAllowGroupMoving()
		Me.AllowGroupMoving = Infragistics.Win.UltraWinGrid.AllowGroupMoving.Default
	End Sub

#End Region

#Region "AllowGroupSwapping Property"

	''' <summary>
	''' On the dropdown filter list, alongside AllowGroupMoving.
	''' </summary>
	<LocalizedCategory("LC_Behavior"), LocalizedDescription("LD_UltraGridOverride_P_AllowGroupSwapping")> _
	Public Property AllowGroupSwapping() As AllowGroupSwapping
		Get
			Return Me._allowGroupSwapping
		End Get
		Set(ByVal Value As AllowGroupSwapping)
			If Value <> Me._allowGroupSwapping Then
				If Not System.Enum.IsDefined(GetType(AllowGroupSwapping), Value) Then
					Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_199"))
				End If

				Me._allowGroupSwapping = Value

				Me.NotifyPropChange(PropertyIds.AllowGroupSwapping, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeAllowGroupSwapping() As Boolean
		Return Me._allowGroupSwapping <> Infragistics.Win.UltraWinGrid.AllowGroupSwapping.Default
	End Function

	Public Sub ResetAllowGroupSwapping()
		Me.AllowGroupSwapping = Infragistics.Win.UltraWinGrid.AllowGroupSwapping.Default
	End Sub

#End Region

#Region "AllowGroupBy Property"

	''' <summary>
	''' On the dropdown filter list. GetObjectData writes it through the property rather than the
	''' field; both return the same value.
	''' </summary>
	<LocalizedCategory("LC_Behavior"), LocalizedDescription("LD_UltraGridOverride_P_AllowGroupBy")> _
	Public Property AllowGroupBy() As DefaultableBoolean
		Get
			Return Me._allowGroupBy
		End Get
		Set(ByVal Value As DefaultableBoolean)
			If Value <> Me._allowGroupBy Then
				If Not System.Enum.IsDefined(GetType(DefaultableBoolean), Value) Then
					Throw New ArgumentException(SR.GetString("LE_ArgumentException_98"))
				End If
				Me._allowGroupBy = Value

				Me.NotifyPropChange(PropertyIds.AllowGroupBy, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeAllowGroupBy() As Boolean
		Return Me._allowGroupBy <> DefaultableBoolean.Default
	End Function

	Public Sub ResetAllowGroupBy()
		Me.AllowGroupBy = DefaultableBoolean.Default
	End Sub

#End Region

#Region "RowFilterMode Property"

	''' <summary>
	''' Not on the dropdown filter list, so dropdown grids keep it in the designer.
	''' </summary>
	<LocalizedCategory("LC_Behavior"), LocalizedDescription("LD_UltraGridOverride_P_RowFilterMode")> _
	Public Property RowFilterMode() As RowFilterMode
		Get
			Return Me._rowFilterMode
		End Get
		Set(ByVal Value As RowFilterMode)
			If Value <> Me._rowFilterMode Then
				If Not System.Enum.IsDefined(GetType(RowFilterMode), Value) Then
					Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_200"))
				End If

				Me._rowFilterMode = Value

				Me.NotifyPropChange(PropertyIds.RowFilterMode, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeRowFilterMode() As Boolean
		Return Me._rowFilterMode <> Infragistics.Win.UltraWinGrid.RowFilterMode.Default
	End Function

	Public Sub ResetRowFilterMode()
		Me.RowFilterMode = Infragistics.Win.UltraWinGrid.RowFilterMode.Default
	End Sub
#End Region

#Region "AllowRowFiltering Property"
	' enable/disable row filtering
	'
	<LocalizedDescription("LD_UltraGridOverride_P_AllowRowFiltering"), LocalizedCategory("LC_Behavior")> _
	Public Property AllowRowFiltering() As DefaultableBoolean
		Get
			Return Me._allowRowFiltering
		End Get
		Set(ByVal Value As DefaultableBoolean)
			If Value <> Me._allowRowFiltering Then
				If Not System.Enum.IsDefined(GetType(DefaultableBoolean), Value) Then
					Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_201"))
				End If

				Me._allowRowFiltering = Value

				Me.NotifyPropChange(PropertyIds.AllowRowFiltering, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeAllowRowFiltering() As Boolean
		Return Me._allowRowFiltering <> DefaultableBoolean.Default
	End Function

	Public Sub ResetAllowRowFiltering()
		Me.AllowRowFiltering = DefaultableBoolean.Default
	End Sub
#End Region

#Region "RowFilterAction Property"

	''' <summary>
	''' Throws InvalidEnumArgumentException that names the property; it is set back to Default by
	''' Reset.
	''' </summary>
	<LocalizedCategory("LC_Behavior"), LocalizedDescription("LDR_UltraGridOverride_P_RowFilterAction")> _
	Public Property RowFilterAction() As Infragistics.Win.UltraWinGrid.RowFilterAction
		Get
			Return Me._rowFilterAction
		End Get
		Set(ByVal value As Infragistics.Win.UltraWinGrid.RowFilterAction)
			If value <> Me._rowFilterAction Then
				If Not System.Enum.IsDefined(GetType(Infragistics.Win.UltraWinGrid.RowFilterAction), value) Then
					Throw New System.ComponentModel.InvalidEnumArgumentException("RowFilterAction", CInt(value), GetType(Infragistics.Win.UltraWinGrid.RowFilterAction))
				End If

				Me._rowFilterAction = value

				Me.NotifyPropChange(PropertyIds.RowFilterAction)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeRowFilterAction() As Boolean
		Return Infragistics.Win.UltraWinGrid.RowFilterAction.Default <> Me._rowFilterAction
	End Function

	Public Sub ResetRowFilterAction()
		Me.RowFilterAction = Infragistics.Win.UltraWinGrid.RowFilterAction.Default
	End Sub

#End Region ' RowFilterAction Property

#Region "FilteredOutRowAppearance"

	''' <summary>
	''' Slot 25. To test it without allocating, call
	''' HasAppearance(OverrideAppearanceIndex.FilteredOutRowAppearance).
	''' </summary>
	<LocalizedCategory("LC_Appearance"), LocalizedDescription("LDR_UltraGridOverride_P_FilteredOutRowAppearance"), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
	Public Property FilteredOutRowAppearance() As AppearanceBase
		Get
			Return Me.GetAppearance(OverrideAppearanceIndex.FilteredOutRowAppearance)
		End Get
		Set(ByVal value As AppearanceBase)
			Me.SetAppearance(OverrideAppearanceIndex.FilteredOutRowAppearance, value)
		End Set
	End Property

	''' <summary>
	''' Protected rather than Protected Friend like most ShouldSerialize methods here, but still
	''' part of the class-level chain.
	''' </summary>
	Protected Function ShouldSerializeFilteredOutRowAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.FilteredOutRowAppearance)
	End Function

	Public Sub ResetFilteredOutRowAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.FilteredOutRowAppearance)
	End Sub

#End Region ' FilteredOutRowAppearance

#Region "FilteredOutCellAppearance"

	''' <summary>
	''' Slot 26; it is tested without allocating through HasAppearance with its slot.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
	LocalizedDescription("LDR_UltraGridOverride_P_FilteredOutCellAppearance"), LocalizedCategory("LC_Appearance")> _
	Public Property FilteredOutCellAppearance() As AppearanceBase
		Get
			Return Me.GetAppearance(OverrideAppearanceIndex.FilteredOutCellAppearance)
		End Get
		Set(ByVal value As AppearanceBase)
			Me.SetAppearance(OverrideAppearanceIndex.FilteredOutCellAppearance, value)
		End Set
	End Property

	Protected Function ShouldSerializeFilteredOutCellAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.FilteredOutCellAppearance)
	End Function

	Public Sub ResetFilteredOutCellAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.FilteredOutCellAppearance)
	End Sub

#End Region ' FilteredOutCellAppearance

#Region "FilteredInRowAppearance"

	''' <summary>
	''' Slot 27, matched in AppearancePropIds by FilteredInRowAppearance.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), LocalizedCategory("LC_Appearance"), _
	LocalizedDescription("LDR_UltraGridOverride_P_FilteredInRowAppearance")> _
	Public Property FilteredInRowAppearance() As AppearanceBase
		Get
			Return Me.GetAppearance(OverrideAppearanceIndex.FilteredInRowAppearance)
		End Get
		Set(ByVal value As AppearanceBase)
			Me.SetAppearance(OverrideAppearanceIndex.FilteredInRowAppearance, value)
		End Set
	End Property

	Protected Function ShouldSerializeFilteredInRowAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.FilteredInRowAppearance)
	End Function

	Public Sub ResetFilteredInRowAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.FilteredInRowAppearance)
	End Sub

#End Region ' FilteredInRowAppearance

#Region "FilteredInCellAppearance"

	''' <summary>
	''' Slot 28, the last of the four filter appearances.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
	LocalizedDescription("LDR_UltraGridOverride_P_FilteredInCellAppearance"), LocalizedCategory("LC_Appearance")> _
	Public Property FilteredInCellAppearance() As AppearanceBase
		Get
			Return Me.GetAppearance(OverrideAppearanceIndex.FilteredInCellAppearance)
		End Get
		Set(ByVal value As AppearanceBase)
			Me.SetAppearance(OverrideAppearanceIndex.FilteredInCellAppearance, value)
		End Set
	End Property

	Protected Function ShouldSerializeFilteredInCellAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.FilteredInCellAppearance)
	End Function

	Public Sub ResetFilteredInCellAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.FilteredInCellAppearance)
	End Sub

#End Region ' FilteredInCellAppearance

#Region "AllowRowSummaries Property"
	' Summary Display Support
	'
	<LocalizedDescription("LD_UltraGridOverride_P_AllowRowSummaries"), LocalizedCategory("LC_Behavior")> _
	Public Property AllowRowSummaries() As AllowRowSummaries
		Get
			Return Me._allowRowSummaries
		End Get
		Set(ByVal Value As AllowRowSummaries)
			If Value <> Me._allowRowSummaries Then
				If Not System.Enum.IsDefined(GetType(AllowRowSummaries), Value) Then
					' Example: a value cast from a number that names no AllowRowSummaries member
					' throws here and carries that number; assigning the current value returns
					' before this check is reached.
					Throw New System.ComponentModel.InvalidEnumArgumentException(SR.GetString("LE_ArgumentException_314"), CInt(Value), GetType(AllowRowSummaries))
				End If

				Me._allowRowSummaries = Value

				Me.NotifyPropChange(PropertyIds.AllowRowSummaries, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeAllowRowSummaries() As Boolean
		Return Me._allowRowSummaries <> Infragistics.Win.UltraWinGrid.AllowRowSummaries.Default
	End Function

	Public Sub ResetAllowRowSummaries()
		Me.AllowRowSummaries = Infragistics.Win.UltraWinGrid.AllowRowSummaries.Default
	End Sub
#End Region

#Region "GroupByColumnsHidden Property"

	''' <summary>
	''' On the dropdown filter list. GetObjectData writes it through the property.
	''' </summary>
	<LocalizedCategory("LC_Display"), LocalizedDescription("LD_UltraGridOverride_P_GroupByColumnsHidden")> _
	Public Property GroupByColumnsHidden() As DefaultableBoolean
		Get
			Return Me._groupByColumnsHidden
		End Get
		Set(ByVal Value As DefaultableBoolean)
			If Value <> Me._groupByColumnsHidden Then
				If Not System.Enum.IsDefined(GetType(DefaultableBoolean), Value) Then
					Throw New ArgumentException(SR.GetString("LE_ArgumentException_202"))
				End If

				Me._groupByColumnsHidden = Value

				Me.NotifyPropChange(PropertyIds.GroupByColumnsHidden, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeGroupByColumnsHidden() As Boolean
		Return Me._groupByColumnsHidden <> DefaultableBoolean.Default
	End Function

	Public Sub ResetGroupByColumnsHidden()
		Me.GroupByColumnsHidden = DefaultableBoolean.Default
	End Sub

#End Region

#Region "AllowUpdate Property"

	''' <summary>
	''' On the dropdown filter list; restored through this setter on deserialization.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_AllowUpdate"), LocalizedCategory("LC_Behavior")> _
	Public Property AllowUpdate() As DefaultableBoolean
		Get
			Return Me._allowUpdate
		End Get
		Set(ByVal Value As DefaultableBoolean)
			If Value <> Me._allowUpdate Then
				If Not System.Enum.IsDefined(GetType(DefaultableBoolean), Value) Then
					Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_203"))
				End If

				Me._allowUpdate = Value

				Me.NotifyPropChange(PropertyIds.AllowUpdate, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeAllowUpdate() As Boolean
		Return Me._allowUpdate <> DefaultableBoolean.Default
	End Function

	Public Sub ResetAllowUpdate()
		Me.AllowUpdate = DefaultableBoolean.Default
	End Sub

#End Region

#Region "BorderStyleRow Property"

	''' <summary>
	''' Not on the dropdown filter list, so dropdown grids still show it.
	''' </summary>
	<LocalizedCategory("LC_Appearance"), LocalizedDescription("LD_UltraGridOverride_P_BorderStyleRow")> _
	Public Property BorderStyleRow() As UIElementBorderStyle
		Get
			Return Me._borderStyleRow
		End Get
		Set(ByVal Value As UIElementBorderStyle)
			If Value <> Me._borderStyleRow Then
				If Not System.Enum.IsDefined(GetType(UIElementBorderStyle), Value) Then
					Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_204"))
				End If

				Me._borderStyleRow = Value

				Me.NotifyPropChange(PropertyIds.BorderStyleRow, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeBorderStyleRow() As Boolean
		Return Me._borderStyleRow <> UIElementBorderStyle.Default
	End Function

	Public Sub ResetBorderStyleRow()
		Me.BorderStyleRow = UIElementBorderStyle.Default
	End Sub

#End Region

#Region "BorderStyleSummaryFooter Property"
	'
	' Summary Display Support
	'
	<LocalizedDescription("LD_UltraGridOverride_P_BorderStyleSummaryFooter"), LocalizedCategory("LC_Appearance")> _
	Public Property BorderStyleSummaryFooter() As UIElementBorderStyle
		Get
			Return Me._borderStyleSummaryFooter
		End Get
		Set(ByVal Value As UIElementBorderStyle)
			If Value <> Me._borderStyleSummaryFooter Then
				If Not System.Enum.IsDefined(GetType(UIElementBorderStyle), Value) Then
					' Uses its own resource key for the message, but the exception type is still
					' ArgumentException.
					Throw New System.ArgumentException(SR.GetString("LE_V2_ArgumentException_336"))
				End If

				Me._borderStyleSummaryFooter = Value

				Me.NotifyPropChange(PropertyIds.BorderStyleSummaryFooter, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeBorderStyleSummaryFooter() As Boolean
		Return Me._borderStyleSummaryFooter <> UIElementBorderStyle.Default
	End Function

	Public Sub ResetBorderStyleSummaryFooter()
		Me.BorderStyleSummaryFooter = UIElementBorderStyle.Default
	End Sub
#End Region

#Region "BorderStyleSummaryValue Property"
	'
	' Summary Display Support
	'
	<LocalizedDescription("LD_UltraGridOverride_P_BorderStyleSummaryValue"), LocalizedCategory("LC_Appearance")> _
	Public Property BorderStyleSummaryValue() As UIElementBorderStyle
		Get
			Return Me._borderStyleSummaryValue
		End Get
		Set(ByVal Value As UIElementBorderStyle)
			If Value <> Me._borderStyleSummaryValue Then
				If Not System.Enum.IsDefined(GetType(UIElementBorderStyle), Value) Then
					Throw New System.ArgumentException(SR.GetString("LE_V2_ArgumentException_337"))
				End If

				Me._borderStyleSummaryValue = Value

				Me.NotifyPropChange(PropertyIds.BorderStyleSummaryValue, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeBorderStyleSummaryValue() As Boolean
		Return Me._borderStyleSummaryValue <> UIElementBorderStyle.Default
	End Function

	Public Sub ResetBorderStyleSummaryValue()
		Me.BorderStyleSummaryValue = UIElementBorderStyle.Default
	End Sub
#End Region

#Region "BorderStyleSummaryFooterCaption Property"
	'
	' Summary Display Support
	'
	<LocalizedDescription("LD_UltraGridOverride_P_BorderStyleSummaryFooterCaption"), LocalizedCategory("LC_Appearance")> _
	Public Property BorderStyleSummaryFooterCaption() As UIElementBorderStyle
		Get
			Return Me._borderStyleSummaryFooterCaption
		End Get
		Set(ByVal Value As UIElementBorderStyle)
			If Value <> Me._borderStyleSummaryFooterCaption Then
				If Not System.Enum.IsDefined(GetType(UIElementBorderStyle), Value) Then
					Throw New System.ArgumentException(SR.GetString("LE_V2_ArgumentException_338"))
				End If

				Me._borderStyleSummaryFooterCaption = Value

				Me.NotifyPropChange(PropertyIds.BorderStyleSummaryFooterCaption, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeBorderStyleSummaryFooterCaption() As Boolean
		Return Me._borderStyleSummaryFooterCaption <> UIElementBorderStyle.Default
	End Function

	Public Sub ResetBorderStyleSummaryFooterCaption()
		Me.BorderStyleSummaryFooterCaption = UIElementBorderStyle.Default
	End Sub
#End Region

#Region "BorderStyleCell Property"

	''' <summary>
	''' Kept for dropdown grids and restored through this setter.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_BorderStyleCell"), LocalizedCategory("LC_Appearance")> _
	Public Property BorderStyleCell() As UIElementBorderStyle
		Get
			Return Me._borderStyleCell
		End Get
		Set(ByVal Value As UIElementBorderStyle)
			If Value <> Me._borderStyleCell Then
				If Not System.Enum.IsDefined(GetType(UIElementBorderStyle), Value) Then
					Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_205"))
				End If

				Me._borderStyleCell = Value

				Me.NotifyPropChange(PropertyIds.BorderStyleCell, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeBorderStyleCell() As Boolean
		Return Me._borderStyleCell <> UIElementBorderStyle.Default
	End Function

	Public Sub ResetBorderStyleCell()
		Me.BorderStyleCell = UIElementBorderStyle.Default
	End Sub

#End Region

#Region "BorderStyleCardArea Property"

	''' <summary>
	''' On the dropdown filter list and written under the name BorderStyleCardArea.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_BorderStyleCard"), LocalizedCategory("LC_Appearance")> _
	Public Property BorderStyleCardArea() As UIElementBorderStyle
		Get
			Return Me._borderStyleCardArea
		End Get
		Set(ByVal Value As UIElementBorderStyle)
			If Value <> Me._borderStyleCardArea Then
				If Not System.Enum.IsDefined(GetType(UIElementBorderStyle), Value) Then
					Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_206"))
				End If

				Me._borderStyleCardArea = Value

				Me.NotifyPropChange(PropertyIds.BorderStyleCardArea, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeBorderStyleCardArea() As Boolean
		Return Me._borderStyleCardArea <> UIElementBorderStyle.Default
	End Function

	Public Sub ResetBorderStyleCardArea()
		Me.BorderStyleCardArea = UIElementBorderStyle.Default
	End Sub

#End Region 'BorderStyleCard

#Region "BorderStyleHeader Property"

	''' <summary>
	''' Kept for dropdown grids.
	''' </summary>
	<LocalizedCategory("LC_Appearance"), LocalizedDescription("LD_UltraGridOverride_P_BorderStyleHeader")> _
	Public Property BorderStyleHeader() As UIElementBorderStyle
		Get
			Return Me._borderStyleHeader
		End Get
		Set(ByVal Value As UIElementBorderStyle)
			If Value <> Me._borderStyleHeader Then
				If Not System.Enum.IsDefined(GetType(UIElementBorderStyle), Value) Then
					Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_207"))
				End If

				Me._borderStyleHeader = Value

				Me.NotifyPropChange(PropertyIds.BorderStyleHeader, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeBorderStyleHeader() As Boolean
		Return Me._borderStyleHeader <> UIElementBorderStyle.Default
	End Function

	Public Sub ResetBorderStyleHeader()
		Me.BorderStyleHeader = UIElementBorderStyle.Default
	End Sub

#End Region

#Region "CellClickAction Property"

	''' <summary>
	''' On the dropdown filter list.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_CellClickAction"), LocalizedCategory("LC_Behavior")> _
	Public Property CellClickAction() As CellClickAction
		Get
			Return Me._cellClickAction
		End Get
		Set(ByVal Value As CellClickAction)
			If Value <> Me._cellClickAction Then
				If Not System.Enum.IsDefined(GetType(CellClickAction), Value) Then
					Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_208"))
				End If

				Me._cellClickAction = Value

				Me.NotifyPropChange(PropertyIds.CellClickAction, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeCellClickAction() As Boolean
		Return Me._cellClickAction <> Infragistics.Win.UltraWinGrid.CellClickAction.Default
	End Function

	Public Sub ResetCellClickAction()
		Me.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Default
	End Sub

#End Region

#Region "CellMultiLine Property"

	''' <summary>
	''' Not on the dropdown filter list.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_CellMultiLine"), LocalizedCategory("LC_Behavior")> _
	Public Property CellMultiLine() As DefaultableBoolean
		Get
			Return Me._cellMultiLine
		End Get
		Set(ByVal Value As DefaultableBoolean)
			If Value <> Me._cellMultiLine Then
				If Not System.Enum.IsDefined(GetType(DefaultableBoolean), Value) Then
					Throw New ArgumentException(SR.GetString("LE_ArgumentException_88"))
				End If

				Me._cellMultiLine = Value

				Me.NotifyPropChange(PropertyIds.CellMultiLine, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeCellMultiLine() As Boolean
		Return Me._cellMultiLine <> DefaultableBoolean.Default
	End Function

	Public Sub ResetCellMultiLine()
		Me.CellMultiLine = DefaultableBoolean.Default
	End Sub

#End Region

#Region "CellPadding Property"

	''' <summary>
	''' Restored through this setter, so a value read from a stream gets the same turning of
	''' negatives into -1.
	''' </summary>
	<LocalizedCategory("LC_Display"), LocalizedDescription("LD_UltraGridOverride_P_CellPadding")> _
	Public Property CellPadding() As Integer
		Get
			Return Me._cellPadding
		End Get
		Set(ByVal Value As Integer)
			' The test compares the raw argument, so setting -7 while the field holds -1 passes,
			' stores -1 again and raises a notification.
			If Value <> Me._cellPadding Then
				' Any negative value collapses to -1, meaning unset. For example, 5 is stored
				' as 5 and serialized, -5 is stored as -1 and not serialized, and 0 is a real
				' setting that is serialized.
				If Value < 0 Then
					Me._cellPadding = -1
				Else
					Me._cellPadding = Value
				End If

				Me.NotifyPropChange(PropertyIds.CellPadding, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeCellPadding() As Boolean
		' Example: 0 gives True and is written; -1 gives False.
		Return Me._cellPadding >= 0
	End Function

	Public Sub ResetCellPadding()
		Me.CellPadding = -1
	End Sub

#End Region

#Region "CellSpacing Property"

	''' <summary>
	''' Kept for dropdown grids, because FilterOutProperty does not list it.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_CellSpacing"), LocalizedCategory("LC_Display")> _
	Public Property CellSpacing() As Integer
		Get
			Return Me._cellSpacing
		End Get
		Set(ByVal Value As Integer)
			If Value <> Me._cellSpacing Then
				' Same clamping as CellPadding: negatives become -1 (unset) and 0 is a real
				' value.
				If Value < 0 Then
					Me._cellSpacing = -1
				Else
					Me._cellSpacing = Value
				End If

				Me.NotifyPropChange(PropertyIds.CellSpacing, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeCellSpacing() As Boolean
		Return Me._cellSpacing >= 0
	End Function

	Public Sub ResetCellSpacing()
		Me.CellSpacing = -1
	End Sub

#End Region

#Region "CardSpacing Property"

	''' <summary>
	''' On the dropdown filter list. On load the value goes straight to the field, while
	''' GetObjectData reads it through the property.
	''' </summary>
	<LocalizedCategory("LC_Display"), LocalizedDescription("LD_UltraGridOverride_P_CardSpacing")> _
	Public Property CardSpacing() As Integer
		Get
			Return Me._cardSpacing
		End Get
		Set(ByVal value As Integer)
			If value <> Me._cardSpacing Then
				' Same clamping: negatives become -1 (unset), 0 and above are serialized.
				If value < 0 Then
					Me._cardSpacing = -1
				Else
					Me._cardSpacing = value
				End If

				Me.NotifyPropChange(PropertyIds.CardSpacing, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeCardSpacing() As Boolean
		Return Me._cardSpacing >= 0
	End Function

	Public Sub ResetCardSpacing()
		Me.CardSpacing = -1
	End Sub

#End Region

#Region "DefaultColWidth Property"

	''' <summary>
	''' Kept for dropdown grids; restored through this setter.
	''' </summary>
	<LocalizedCategory("LC_Display"), LocalizedDescription("LD_UltraGridOverride_P_DefaultColWidth")> _
	Public Property DefaultColWidth() As Integer
		Get
			Return Me._defaultColWidth
		End Get
		Set(ByVal Value As Integer)
			If Value <> Me._defaultColWidth Then
				' Negatives become -1 (unset). ShouldSerializeDefaultColWidth treats 0 as set.
				If Value < 0 Then
					Me._defaultColWidth = -1
				Else
					Me._defaultColWidth = Value
				End If

				Me.NotifyPropChange(PropertyIds.DefaultColWidth, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeDefaultColWidth() As Boolean
		' Example: a width of 120 is written, -1 is not, and a requested -30 was already stored as
		' -1 by the setter.
		Return Me._defaultColWidth >= 0
	End Function

	Public Sub ResetDefaultColWidth()
		Me.DefaultColWidth = -1
	End Sub

#End Region

#Region "DefaultRowHeight Property"

	''' <summary>
	''' Kept for dropdown grids; restored through this setter.
	''' </summary>
	<LocalizedCategory("LC_Display"), LocalizedDescription("LD_UltraGridOverride_P_DefaultRowHeight")> _
	Public Property DefaultRowHeight() As Integer
		Get
			Return Me._defaultRowHeight
		End Get
		Set(ByVal Value As Integer)
			If Value <> Me._defaultRowHeight Then
				' Negatives become -1 (unset). ShouldSerializeDefaultRowHeight treats 0 as
				' set.
				If Value < 0 Then
					Me._defaultRowHeight = -1
				Else
					Me._defaultRowHeight = Value
				End If

				Me.NotifyPropChange(PropertyIds.DefaultRowHeight, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeDefaultRowHeight() As Boolean
		' Example: a height of 0 is written; -1 is not.
		Return Me._defaultRowHeight >= 0
	End Function

	Public Sub ResetDefaultRowHeight()
		Me.DefaultRowHeight = -1
	End Sub

#End Region

#Region "ExpansionIndicator Property"

	''' <summary>
	''' On the dropdown filter list.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_ExpansionIndicator"), LocalizedCategory("LC_Display")> _
	Public Property ExpansionIndicator() As ShowExpansionIndicator
		Get
			Return Me._expansionIndicator
		End Get
		Set(ByVal Value As ShowExpansionIndicator)
			If Value <> Me._expansionIndicator Then
				If Not System.Enum.IsDefined(GetType(ShowExpansionIndicator), Value) Then
					Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_209"))
				End If

				Me._expansionIndicator = Value

				Me.NotifyPropChange(PropertyIds.ExpansionIndicator, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeExpansionIndicator() As Boolean
		Return Me._expansionIndicator <> ShowExpansionIndicator.Default
	End Function

	Public Sub ResetExpansionIndicator()
		Me.ExpansionIndicator = ShowExpansionIndicator.Default
	End Sub

#End Region

#Region "HeaderClickAction Property"

	''' <summary>
	''' On the dropdown filter list.
	''' </summary>
	<LocalizedCategory("LC_Behavior"), LocalizedDescription("LD_UltraGridOverride_P_HeaderClickAction")> _
	Public Property HeaderClickAction() As HeaderClickAction
		Get
			Return Me._headerClickAction
		End Get
		Set(ByVal Value As HeaderClickAction)
			If Value <> Me._headerClickAction Then
				If Not System.Enum.IsDefined(GetType(HeaderClickAction), Value) Then
					Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_210"))
				End If

				Me._headerClickAction = Value

				Me.NotifyPropChange(PropertyIds.HeaderClickAction, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeHeaderClickAction() As Boolean
		Return Me._headerClickAction <> Infragistics.Win.UltraWinGrid.HeaderClickAction.Default
	End Function

	Public Sub ResetHeaderClickAction()
		Me.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.Default
	End Sub

#End Region

#Region "MaxSelectedCells Property"

	''' <summary>
	''' On the dropdown filter list.
	''' </summary>
	<LocalizedCategory("LC_Behavior"), LocalizedDescription("LD_UltraGridOverride_P_MaxSelectedCells")> _
	Public Property MaxSelectedCells() As Integer
		Get
			Return Me._maxSelectedCells
		End Get
		Set(ByVal Value As Integer)
			If Value <> Me._maxSelectedCells Then
				' Negatives become -1 (unset). Zero is stored and serialized like any other
				' count.
				If Value < 0 Then
					Me._maxSelectedCells = -1
				Else
					Me._maxSelectedCells = Value
				End If

				Me.NotifyPropChange(PropertyIds.MaxSelectedCells, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeMaxSelectedCells() As Boolean
		' Example: after MaxSelectedCells = 0 this returns True and the 0 is written; after -4 it
		' returns False.
		Return Me._maxSelectedCells >= 0
	End Function

	Public Sub ResetMaxSelectedCells()
		Me.MaxSelectedCells = -1
	End Sub

#End Region

#Region "MaxSelectedRows Property"

	''' <summary>
	''' On the dropdown filter list, like MaxSelectedCells.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_MaxSelectedRows"), LocalizedCategory("LC_Behavior")> _
	Public Property MaxSelectedRows() As Integer
		Get
			Return Me._maxSelectedRows
		End Get
		Set(ByVal Value As Integer)
			If Value <> Me._maxSelectedRows Then
				' Negatives become -1 (unset). Zero is stored and serialized like any other
				' count.
				If Value < 0 Then
					Me._maxSelectedRows = -1
				Else
					Me._maxSelectedRows = Value
				End If

				Me.NotifyPropChange(PropertyIds.MaxSelectedRows, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeMaxSelectedRows() As Boolean
		Return Me._maxSelectedRows >= 0
	End Function

	Public Sub ResetMaxSelectedRows()
		Me.MaxSelectedRows = -1
	End Sub

#End Region

#Region "NullText Property"

	''' <summary>
	''' Marked Localizable, so designer code stores it as a localizable resource; it is kept for
	''' dropdown grids.
	''' </summary>
	<Localizable(True), _
	LocalizedCategory("LC_Display"), _
	LocalizedDescription("LD_UltraGridOverride_P_NullText")> _
	Public Property NullText() As String
		Get
			Return Me._nullText
		End Get
		Set(ByVal Value As String)
			' String.Equals accepts Nothing on either side. Nothing means unset, while an
			' empty string is a set value and is serialized.
			If Not String.Equals(Me._nullText, Value) Then
				' Any string is accepted, the empty string included, with no length check.
				Me._nullText = Value

				Me.NotifyPropChange(PropertyIds.NullText)
			End If
		End Set
	End Property

	Protected Function ShouldSerializeNullText() As Boolean
		' Only Nothing counts as unset. An empty NullText is still written.
		Return Not Me._nullText Is Nothing
	End Function

	Public Sub ResetNullText()
		Me.NullText = Nothing
	End Sub

#End Region

#Region "RowSelectors Property"

	''' <summary>
	''' Kept for dropdown grids.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_RowSelectors"), LocalizedCategory("LC_Display")> _
	Public Property RowSelectors() As DefaultableBoolean
		Get
			Return Me._rowSelectors
		End Get
		Set(ByVal Value As DefaultableBoolean)
			If Value <> Me._rowSelectors Then
				If Not System.Enum.IsDefined(GetType(DefaultableBoolean), Value) Then
					Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_211"))
				End If

				Me._rowSelectors = Value

				Me.NotifyPropChange(PropertyIds.RowSelectors, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeRowSelectors() As Boolean
		Return Me._rowSelectors <> DefaultableBoolean.Default
	End Function

	Public Sub ResetRowSelectors()
		Me.RowSelectors = DefaultableBoolean.Default
	End Sub

#End Region

#Region "RowSizing Property"

	''' <summary>
	''' On the dropdown filter list.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_RowSizing"), LocalizedCategory("LC_Behavior")> _
	Public Property RowSizing() As RowSizing
		Get
			Return Me._rowSizing
		End Get
		Set(ByVal Value As RowSizing)
			If Value <> Me._rowSizing Then
				If Not System.Enum.IsDefined(GetType(RowSizing), Value) Then
					Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_212"))
				End If

				Me._rowSizing = Value

				Me.NotifyPropChange(PropertyIds.RowSizing, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeRowSizing() As Boolean
		Return Me._rowSizing <> Infragistics.Win.UltraWinGrid.RowSizing.Default
	End Function

	Public Sub ResetRowSizing()
		Me.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Default
	End Sub

#End Region

#Region "RowSizingArea Property"

	''' <summary>
	''' Unlike RowSizing, this property is not on the dropdown filter list.
	''' </summary>
	<LocalizedCategory("LC_Behavior"), LocalizedDescription("LD_UltraGridOverride_P_RowSizingArea")> _
	Public Property RowSizingArea() As RowSizingArea
		Get
			Return Me._rowSizingArea
		End Get
		Set(ByVal Value As RowSizingArea)
			If Value <> Me._rowSizingArea Then
				If Not System.Enum.IsDefined(GetType(RowSizingArea), Value) Then
					Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_213"))
				End If

				Me._rowSizingArea = Value

				Me.NotifyPropChange(PropertyIds.RowSizingArea, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeRowSizingArea() As Boolean
		Return Me._rowSizingArea <> Infragistics.Win.UltraWinGrid.RowSizingArea.Default
	End Function

	Public Sub ResetRowSizingArea()
		Me.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.Default
	End Sub

#End Region

#Region "RowSpacingBefore/After Property"

	''' <summary>
	''' Kept for dropdown grids; restored through this setter.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_RowSpacingBefore"), LocalizedCategory("LC_Display")> _
	Public Property RowSpacingBefore() As Integer
		Get
			Return Me._rowSpacingBefore
		End Get
		Set(ByVal Value As Integer)
			If Value <> Me._rowSpacingBefore Then
				' Negatives become -1 (unset).
				If Value < 0 Then
					Me._rowSpacingBefore = -1
				Else
					Me._rowSpacingBefore = Value
				End If

				Me.NotifyPropChange(PropertyIds.RowSpacingBefore, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeRowSpacingBefore() As Boolean
		' Example: 0 spacing is written; -1 is not.
		Return Me._rowSpacingBefore >= 0
	End Function

	Public Sub ResetRowSpacingBefore()
		Me.RowSpacingBefore = -1
	End Sub

	''' <summary>
	''' Mirrors RowSpacingBefore; kept for dropdown grids.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_RowSpacingAfter"), LocalizedCategory("LC_Display")> _
	Public Property RowSpacingAfter() As Integer
		Get
			Return Me._rowSpacingAfter
		End Get
		Set(ByVal Value As Integer)
			If Value <> Me._rowSpacingAfter Then
				' Negatives become -1 (unset).
				If Value < 0 Then
					Me._rowSpacingAfter = -1
				Else
					Me._rowSpacingAfter = Value
				End If

				Me.NotifyPropChange(PropertyIds.RowSpacingAfter, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeRowSpacingAfter() As Boolean
		Return Me._rowSpacingAfter >= 0
	End Function

	Public Sub ResetRowSpacingAfter()
		Me.RowSpacingAfter = -1
	End Sub

#End Region

#Region "RowSizingAutoMaxLines Property"

	''' <summary>
	''' Restored through this setter, so a stored value goes through the same clamping.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_RowSizingAutoMaxLines"), LocalizedCategory("LC_Display")> _
	Public Property RowSizingAutoMaxLines() As Integer
		Get
			Return Me._rowSizingAutoMaxLines
		End Get
		Set(ByVal Value As Integer)
			If Value <> Me._rowSizingAutoMaxLines Then
				' Negatives become -1 (unset). Zero is a set value.
				If Value < 0 Then
					Me._rowSizingAutoMaxLines = -1
				Else
					Me._rowSizingAutoMaxLines = Value
				End If

				Me.NotifyPropChange(PropertyIds.RowSizingAutoMaxLines, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeRowSizingAutoMaxLines() As Boolean
		' Zero is written, because only the -1 unset value is skipped.
		Return Me._rowSizingAutoMaxLines >= 0
	End Function

	Public Sub ResetRowSizingAutoMaxLines()
		Me.RowSizingAutoMaxLines = -1
	End Sub

#End Region

#Region "SelectTypeCell Property"

	''' <summary>
	''' On the dropdown filter list.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_SelectTypeCell"), LocalizedCategory("LC_Behavior")> _
	Public Property SelectTypeCell() As SelectType
		Get
			Return Me._selectTypeCell
		End Get
		Set(ByVal Value As SelectType)
			If Value <> Me._selectTypeCell Then
				If Not System.Enum.IsDefined(GetType(SelectType), Value) Then
					Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_214"))
				End If

				Me._selectTypeCell = Value

				' reset the appropriate selection strategy
				Me._selectionStrategyCell = Nothing

				' The cache is cleared before the notification, so a listener that reads
				' SelectionStrategyCell gets a strategy built for the new value.
				Me.NotifyPropChange(PropertyIds.SelectTypeCell, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeSelectTypeCell() As Boolean
		Return Me._selectTypeCell <> SelectType.Default
	End Function

	Public Sub ResetSelectTypeCell()
		Me.SelectTypeCell = SelectType.Default
	End Sub

#End Region

#Region "SelectTypeCol Property"

	''' <summary>
	''' On the dropdown filter list.
	''' </summary>
	<LocalizedCategory("LC_Behavior"), LocalizedDescription("LD_UltraGridOverride_P_SelectTypeCol")> _
	Public Property SelectTypeCol() As SelectType
		Get
			Return Me._selectTypeCol
		End Get
		Set(ByVal Value As SelectType)
			If Value <> Me._selectTypeCol Then
				If Not System.Enum.IsDefined(GetType(SelectType), Value) Then
					Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_215"))
				End If

				Me._selectTypeCol = Value

				' reset the appropriate selection strategy
				Me._selectionStrategyColumn = Nothing

				' The column cache is already cleared when this notification is raised.
				Me.NotifyPropChange(PropertyIds.SelectTypeCol, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeSelectTypeCol() As Boolean
		Return Me._selectTypeCol <> SelectType.Default
	End Function

	Public Sub ResetSelectTypeCol()
		Me.SelectTypeCol = SelectType.Default
	End Sub

#End Region

#Region "SelectTypeRow Property"

	''' <summary>
	''' On the dropdown filter list.
	''' </summary>
	<LocalizedCategory("LC_Behavior"), LocalizedDescription("LD_UltraGridOverride_P_SelectTypeRow")> _
	Public Property SelectTypeRow() As SelectType
		Get
			Return Me._selectTypeRow
		End Get
		Set(ByVal Value As SelectType)
			If Value <> Me._selectTypeRow Then
				If Not System.Enum.IsDefined(GetType(SelectType), Value) Then
					Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_216"))
				End If

				Me._selectTypeRow = Value

				' reset the appropriate selection strategy
				Me._selectionStrategyRow = Nothing

				' The row cache is already cleared when this notification is raised.
				Me.NotifyPropChange(PropertyIds.SelectTypeRow, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeSelectTypeRow() As Boolean
		Return Me._selectTypeRow <> SelectType.Default
	End Function

	Public Sub ResetSelectTypeRow()
		Me.SelectTypeRow = SelectType.Default
	End Sub

#End Region

#Region "TipStyleCell Property"

	''' <summary>
	''' Kept for dropdown grids.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_TipStyleCell"), LocalizedCategory("LC_Behavior")> _
	Public Property TipStyleCell() As TipStyle
		Get
			Return Me._tipStyleCell
		End Get
		Set(ByVal Value As TipStyle)
			If Value <> Me._tipStyleCell Then
				If Not System.Enum.IsDefined(GetType(TipStyle), Value) Then
					Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_217"))
				End If

				Me._tipStyleCell = Value

				Me.NotifyPropChange(PropertyIds.TipStyleCell, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeTipStyleCell() As Boolean
		Return Me._tipStyleCell <> TipStyle.Default
	End Function

	Public Sub ResetTipStyleCell()
		Me.TipStyleCell = TipStyle.Default
	End Sub

#End Region

#Region "TipStyleRowConnector Property"

	''' <summary>
	''' On the dropdown filter list, unlike TipStyleCell and TipStyleScroll.
	''' </summary>
	<LocalizedCategory("LC_Behavior"), LocalizedDescription("LD_UltraGridOverride_P_TipStyleRowConnector")> _
	Public Property TipStyleRowConnector() As TipStyle
		Get
			Return Me._tipStyleRowConnector
		End Get
		Set(ByVal Value As TipStyle)
			If Value <> Me._tipStyleRowConnector Then
				If Not System.Enum.IsDefined(GetType(TipStyle), Value) Then
					Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_218"))
				End If

				Me._tipStyleRowConnector = Value

				Me.NotifyPropChange(PropertyIds.TipStyleRowConnector, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeTipStyleRowConnector() As Boolean
		Return Me._tipStyleRowConnector <> TipStyle.Default
	End Function

	Public Sub ResetTipStyleRowConnector()
		Me.TipStyleRowConnector = TipStyle.Default
	End Sub

#End Region

#Region "TipStyleScroll Property"

	''' <summary>
	''' Kept for dropdown grids.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_TipStyleScroll"), LocalizedCategory("LC_Behavior")> _
	Public Property TipStyleScroll() As TipStyle
		Get
			Return Me._tipStyleScroll
		End Get
		Set(ByVal Value As TipStyle)
			If Value <> Me._tipStyleScroll Then
				If Not System.Enum.IsDefined(GetType(TipStyle), Value) Then
					Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_219"))
				End If

				Me._tipStyleScroll = Value

				Me.NotifyPropChange(PropertyIds.TipStyleScroll, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeTipStyleScroll() As Boolean
		Return Me._tipStyleScroll <> TipStyle.Default
	End Function

	Public Sub ResetTipStyleScroll()
		Me.TipStyleScroll = TipStyle.Default
	End Sub

#End Region

#Region "SubObjectPropChangeHandler"

	''' <summary>
	''' Maps a change raised by a holder's RootAppearance back to the property id of that slot.
	''' The loop stops at the first match, so if two slots share one root appearance, only the
	''' lower slot is reported. A change from a source matching no slot is not forwarded.
	''' </summary>
	Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As PropChangeInfo)
		If (Not (Me._appearanceHolders Is Nothing)) Then
			For i As Integer = 0 To (Me._appearanceHolders.Length - 1)
				' Holders with no appearance are skipped before RootAppearance is read.
				If ((Not (Me._appearanceHolders(i) Is Nothing)) AndAlso Me._appearanceHolders(i).HasAppearance AndAlso (propChange.Source Is Me._appearanceHolders(i).RootAppearance)) Then
					' Example: a change whose source is the root appearance in slot 7 is raised as
					' AppearancePropIds(7), the id named SelectecCellAppearance, with the original
					' change info attached.
					Me.NotifyPropChange(AppearancePropIds(i), propChange)
					Exit For
				End If
			Next i
		End If
	End Sub
#End Region	' SubObjectPropChangeHandler

#Region "GetAppearenceFontHeight"

	' Needed to access this information from the unmanaged code.
	' 
	Friend Function GetAppearenceFontHeight(ByVal index As OverrideAppearanceIndex) As Integer
		Dim data As Infragistics.Win.AppearanceData
		' A new AppearanceData starts with nothing merged, so everything it ends up holding comes
		' from the two overrides below.
		data = New AppearanceData()
		' The flag set is fixed here; see AppearancePropFlags for its members.
		Dim flags As AppearancePropFlags = CType(65011720L, AppearancePropFlags)

		' This override's own appearance is merged first, so its values take precedence over
		' the layout-level override.
		If Me.HasAppearance(index) Then
			' HasAppearance was checked first, so this GetAppearance call finds an existing holder
			' and allocates nothing.
			Me.GetAppearance(index).MergeData(data, flags)
		End If

		' The layout-level override is consulted only while flags remain and only when it is a
		' different object, so the layout override never merges its own data a second time.
		If flags <> 0 AndAlso Me.layout.HasOverride AndAlso Me.layout.Override.HasAppearance(index) AndAlso Not Me.layout.Override Is Me Then
			Me.layout.Override.GetAppearance(index).MergeData(data, flags)
		End If

		' Needs layout and its Grid to be set, because this line reads both without any test.
		Dim f As Font = Me.layout.Grid.Font
		Dim ownedFont As Font = Nothing

		If data.HasFontData Then
			' The new font is built on top of the grid's font. Only a font created here is
			' disposed after measuring; the grid's own font is never disposed.
			ownedFont = data.CreateFont(f)
			' CreateFont may return Nothing, in which case the grid's font is measured as is.
			If Not ownedFont Is Nothing Then
				f = ownedFont
			End If
		Else
			' A result of 0 means neither override supplies font data for this slot.
			Return 0
		End If

		' Reached only when the grid has no font and no new font was created.
		If f Is Nothing Then Return 0

		' The height calculation itself is done by the layout; this method only decides which font
		' is passed to it.
		Dim fontHeight As Integer = Me.layout.CalculateFontHeight(f)

		If Not ownedFont Is Nothing Then
			' The height has already been copied into an Integer, so the temporary font can be
			' disposed before returning.
			ownedFont.Dispose()
		End If

		Return fontHeight
	End Function

#End Region	' GetAppearenceFontHeight

#Region "GroupByColumnAppearance"

	''' <summary>
	''' Slot 11, on the dropdown filter list with the other group-by appearances.
	''' </summary>
	<LocalizedCategory("LC_Appearance"), _
	LocalizedDescription("LD_UltraGridOverride_P_GroupByColumnAppearance"), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
	Public Property GroupByColumnAppearance() As AppearanceBase
		Get
			Return Me.GetAppearance(OverrideAppearanceIndex.GroupByColumn)
		End Get
		Set(ByVal value As AppearanceBase)
			Me.SetAppearance(OverrideAppearanceIndex.GroupByColumn, value)
		End Set
	End Property

	<Browsable(False), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property HasGroupByColumnAppearance() As Boolean
		Get
			Return Me.HasAppearance(OverrideAppearanceIndex.GroupByColumn)
		End Get
	End Property

	Protected Friend Function ShouldSerializeGroupByColumnAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.GroupByColumn)
	End Function

	Public Sub ResetGroupByColumnAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.GroupByColumn)
	End Sub

#End Region	' GroupByColumnAppearance

#Region "GroupByColumnHeaderAppearance"

	''' <summary>
	''' Slot 12, removed for dropdown grids.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
	LocalizedDescription("LD_UltraGridOverride_P_GroupByColumnHeaderAppearance"), _
	LocalizedCategory("LC_Appearance")> _
	Public Property GroupByColumnHeaderAppearance() As AppearanceBase
		Get
			Return Me.GetAppearance(OverrideAppearanceIndex.GroupByColumnHeader)
		End Get
		Set(ByVal value As AppearanceBase)
			Me.SetAppearance(OverrideAppearanceIndex.GroupByColumnHeader, value)
		End Set
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
	Browsable(False)> _
	Public ReadOnly Property HasGroupByColumnHeaderAppearance() As Boolean
		Get
			Return Me.HasAppearance(OverrideAppearanceIndex.GroupByColumnHeader)
		End Get
	End Property

	Protected Friend Function ShouldSerializeGroupByColumnHeaderAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.GroupByColumnHeader)
	End Function

	Public Sub ResetGroupByColumnHeaderAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.GroupByColumnHeader)
	End Sub

#End Region	' GroupByColumnHeaderAppearance

#Region "GroupByRowAppearance"

	''' <summary>
	''' Slot 13, the last group-by slot before MaskLiterals at 14.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_GroupByRowAppearance"), _
	LocalizedCategory("LC_Appearance"), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
	Public Property GroupByRowAppearance() As AppearanceBase
		Get
			Return Me.GetAppearance(OverrideAppearanceIndex.GroupByRow)
		End Get
		Set(ByVal value As AppearanceBase)
			Me.SetAppearance(OverrideAppearanceIndex.GroupByRow, value)
		End Set
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
	Browsable(False)> _
	Public ReadOnly Property HasGroupByRowAppearance() As Boolean
		Get
			Return Me.HasAppearance(OverrideAppearanceIndex.GroupByRow)
		End Get
	End Property

	Protected Friend Function ShouldSerializeGroupByRowAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.GroupByRow)
	End Function

	Public Sub ResetGroupByRowAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.GroupByRow)
	End Sub

#End Region	' GroupByRowAppearance

#Region "GroupByRowPadding"

	''' <summary>
	''' On the dropdown filter list. Its ShouldSerialize and Reset pair is declared in a later
	''' region.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_GroupByRowPadding"), _
	LocalizedCategory("LC_Display")> _
	Public Property GroupByRowPadding() As Integer
		Get
			Return Me._groupByRowPadding
		End Get
		Set(ByVal Value As Integer)
			If Value <> Me._groupByRowPadding Then

				' Unlike the clamped integer properties, this throws for anything below -1. -1
				' is the only negative accepted, and it means unset.
				If Value < -1 Then
					' Example: -1, 0 and 5 are all stored, while -2 throws; assigning the current
					' value never reaches this check.
					Throw New ArgumentException(SR.GetString("LE_ArgumentException_220"))
				End If

				Me._groupByRowPadding = Value

				Me.NotifyPropChange(PropertyIds.GroupByRowPadding, Nothing)
			End If
		End Set
	End Property

#End Region	' GroupByRowPadding

#Region "GroupByRowDescriptionMask"

	''' <summary>
	''' Localizable and on the dropdown filter list.
	''' </summary>
	<Localizable(True), _
	LocalizedDescription("LD_UltraGridOverride_P_GroupByRowDescriptionMask"), _
	LocalizedCategory("LC_Display")> _
	Public Property GroupByRowDescriptionMask() As String
		Get
			Return Me._groupByRowDescriptionMask
		End Get
		Set(ByVal Value As String)
			' String.Equals accepts Nothing on either side, so switching between Nothing and an
			' empty string counts as a change and raises a notification.
			If Not String.Equals(Value, Me._groupByRowDescriptionMask) Then

				Me._groupByRowDescriptionMask = Value

				Me.NotifyPropChange(PropertyIds.GroupByRowDescriptionMask, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeGroupByRowDescriptionMask() As Boolean
		' Unlike NullText, an empty mask is treated the same as Nothing and is not written.
		Return (Not Me._groupByRowDescriptionMask Is Nothing AndAlso Me._groupByRowDescriptionMask.Length <> 0)
	End Function

	Public Sub ResetGroupByRowDescriptionMask()
		Me.GroupByRowDescriptionMask = Nothing
	End Sub

#End Region	' GroupByRowDescriptionMask

#Region "ShouldSerialize/ResetGroupByRowPadding"

	Protected Friend Function ShouldSerializeGroupByRowPadding() As Boolean
		' Only -1 counts as unset. Zero padding is serialized.
		Return (-1 <> Me._groupByRowPadding)
	End Function

	Public Sub ResetGroupByRowPadding()
		Me.GroupByRowPadding = -1
	End Sub

#End Region	' ShouldSerialize/ResetGroupByRowPadding

#Region "SelectTypeGroupByRow"

	''' <summary>
	''' On the dropdown filter list.
	''' </summary>
	<LocalizedDescription("LD_UltraGridOverride_P_SelectTypeGroupByRow"), _
	LocalizedCategory("LC_Behavior")> _
	Public Property SelectTypeGroupByRow() As Infragistics.Win.UltraWinGrid.SelectType
		Get
			Return Me._selectTypeGroupByRow
		End Get
		Set(ByVal Value As Infragistics.Win.UltraWinGrid.SelectType)
			If Value <> Me._selectTypeGroupByRow Then
				If Not System.Enum.IsDefined(GetType(Infragistics.Win.UltraWinGrid.SelectType), Value) Then
					Throw New ArgumentException(SR.GetString("LE_ArgumentException_221"))
				End If

				Me._selectTypeGroupByRow = Value

				' reset the appropriate selection strategy
				Me._selectionStrategyGroupByRow = Nothing

				' The group-by row cache is already cleared when this notification is raised.
				Me.NotifyPropChange(PropertyIds.SelectTypeGroupByRow, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeSelectTypeGroupByRow() As Boolean
		Return SelectType.Default <> Me._selectTypeGroupByRow
	End Function

	Public Sub ResetSelectTypeGroupByRow()
		Me.SelectTypeGroupByRow = SelectType.Default
	End Sub

#End Region ' SelectTypeGroupByRow

#Region "ISerializable members"

	''' <summary>
	''' Private, so it is reached only through the ISerializable interface.
	''' </summary>
	Private Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
		ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData

		' Cast the context as PropertyCategories to test if we should
		' serialize all properties or not.
		'
		Dim propCat As PropertyCategories = PropertyCategories.All

		' A caller may pass PropertyCategories through the streaming context. When it does
		' not, the value stays at All.
		If TypeOf context.Context Is PropertyCategories Then
			propCat = CType(context.Context, PropertyCategories)
		End If

		' Each value is written only when its ShouldSerialize reports it differs from unset.
		' The names written here must match the Case labels in the deserialization
		' constructor, or the value is ignored on load.
		If Me.ShouldSerializeAllowAddNew() Then
			Utils.SerializeProperty(info, "AllowAddNew", Me._allowAddNew)
		End If

		If Me.ShouldSerializeKey() Then
			' Key is tested with ShouldSerializeKey, which the base class supplies.
			Utils.SerializeProperty(info, "Key", Me.Key)
		End If

		' Called with no test on this side; any condition on writing the tag belongs to
		' SerializeTag.
		Me.SerializeTag(info)

		If Me.ShouldSerializeAllowColMoving() Then
			Utils.SerializeProperty(info, "AllowColMoving", Me._allowColMoving)
		End If

		If Me.ShouldSerializeAllowColSizing() Then
			Utils.SerializeProperty(info, "AllowColSizing", Me._allowColSizing)
		End If

		If Me.ShouldSerializeAllowColSwapping() Then
			Utils.SerializeProperty(info, "AllowColSwapping", Me._allowColSwapping)
		End If

		If Me.ShouldSerializeAllowDelete() Then
			Utils.SerializeProperty(info, "AllowDelete", Me._allowDelete)
		End If

		If Me.ShouldSerializeAllowGroupMoving() Then
			Utils.SerializeProperty(info, "AllowGroupMoving", Me._allowGroupMoving)
		End If

		If Me.ShouldSerializeAllowGroupSwapping() Then
			Utils.SerializeProperty(info, "AllowGroupSwapping", Me._allowGroupSwapping)
		End If

		If Me.ShouldSerializeAllowUpdate() Then
			Utils.SerializeProperty(info, "AllowUpdate", Me._allowUpdate)
		End If

		If Me.ShouldSerializeBorderStyleRow() Then
			Utils.SerializeProperty(info, "BorderStyleRow", Me._borderStyleRow)
		End If

		If Me.ShouldSerializeBorderStyleCardArea() Then
			Utils.SerializeProperty(info, "BorderStyleCardArea", Me._borderStyleCardArea)
		End If

		If Me.ShouldSerializeBorderStyleCell() Then
			Utils.SerializeProperty(info, "BorderStyleCell", Me._borderStyleCell)
		End If

		If Me.ShouldSerializeBorderStyleHeader() Then
			Utils.SerializeProperty(info, "BorderStyleHeader", Me._borderStyleHeader)
		End If

		If Me.ShouldSerializeCellClickAction() Then
			Utils.SerializeProperty(info, "CellClickAction", Me._cellClickAction)
		End If

		If Me.ShouldSerializeCellMultiLine() Then
			Utils.SerializeProperty(info, "CellMultiLine", Me._cellMultiLine)
		End If

		If Me.ShouldSerializeCellPadding() Then
			' Only values of 0 and above are written, so -1 never reaches the stream.
			Utils.SerializeProperty(info, "CellPadding", Me._cellPadding)
		End If

		If Me.ShouldSerializeCellSpacing() Then
			Utils.SerializeProperty(info, "CellSpacing", Me._cellSpacing)
		End If

		If Me.ShouldSerializeDefaultColWidth() Then
			Utils.SerializeProperty(info, "DefaultColWidth", Me._defaultColWidth)
		End If

		If Me.ShouldSerializeDefaultRowHeight() Then
			Utils.SerializeProperty(info, "DefaultRowHeight", Me._defaultRowHeight)
		End If

		If Me.ShouldSerializeExpansionIndicator() Then
			Utils.SerializeProperty(info, "ExpansionIndicator", Me._expansionIndicator)
		End If

		If Me.ShouldSerializeHeaderClickAction() Then
			Utils.SerializeProperty(info, "HeaderClickAction", Me._headerClickAction)
		End If

		If Me.ShouldSerializeMaxSelectedCells() Then
			Utils.SerializeProperty(info, "MaxSelectedCells", Me._maxSelectedCells)
		End If

		If Me.ShouldSerializeMaxSelectedRows() Then
			Utils.SerializeProperty(info, "MaxSelectedRows", Me._maxSelectedRows)
		End If

		If Me.ShouldSerializeNullText() Then
			' May write an empty string, because ShouldSerializeNullText skips only Nothing.
			Utils.SerializeProperty(info, "NullText", Me.NullText)
		End If

		If Me.ShouldSerializeRowSelectors() Then
			Utils.SerializeProperty(info, "RowSelectors", Me._rowSelectors)
		End If

		If Me.ShouldSerializeRowSizing() Then
			Utils.SerializeProperty(info, "RowSizing", Me._rowSizing)
		End If

		If Me.ShouldSerializeRowSizingArea() Then
			Utils.SerializeProperty(info, "RowSizingArea", Me._rowSizingArea)
		End If

		If Me.ShouldSerializeRowSizingAutoMaxLines() Then
			Utils.SerializeProperty(info, "RowSizingAutoMaxLines", Me._rowSizingAutoMaxLines)
		End If

		If Me.ShouldSerializeRowSpacingBefore() Then
			Utils.SerializeProperty(info, "RowSpacingBefore", Me._rowSpacingBefore)
		End If
		If Me.ShouldSerializeRowSpacingAfter() Then
			Utils.SerializeProperty(info, "RowSpacingAfter", Me._rowSpacingAfter)
		End If

		If Me.ShouldSerializeSelectTypeCell() Then
			Utils.SerializeProperty(info, "SelectTypeCell", Me._selectTypeCell)
		End If

		If Me.ShouldSerializeSelectTypeCol() Then
			Utils.SerializeProperty(info, "SelectTypeCol", Me._selectTypeCol)
		End If

		If Me.ShouldSerializeSelectTypeRow() Then
			Utils.SerializeProperty(info, "SelectTypeRow", Me._selectTypeRow)
		End If

		If Me.ShouldSerializeTipStyleCell() Then
			Utils.SerializeProperty(info, "TipStyleCell", Me._tipStyleCell)
		End If

		If Me.ShouldSerializeTipStyleRowConnector() Then
			Utils.SerializeProperty(info, "TipStyleRowConnector", Me._tipStyleRowConnector)
		End If

		If Me.ShouldSerializeTipStyleScroll() Then
			Utils.SerializeProperty(info, "TipStyleScroll", Me._tipStyleScroll)
		End If

		If Me.ShouldSerializeGroupByRowDescriptionMask() Then
			' Written only when non-empty, so an empty mask is not stored and reads back as
			' Nothing.
			Utils.SerializeProperty(info, "GroupByRowDescriptionMask", Me.GroupByRowDescriptionMask)
		End If

		If Me.ShouldSerializeGroupByRowPadding() Then
			' Written through the property; 0 is included, because only -1 is skipped.
			Utils.SerializeProperty(info, "GroupByRowPadding", Me.GroupByRowPadding)
		End If

		If Me.ShouldSerializeGroupByColumnsHidden() Then
			Utils.SerializeProperty(info, "GroupByColumnsHidden", Me.GroupByColumnsHidden)
		End If

		If Me.ShouldSerializeAllowGroupBy() Then
			Utils.SerializeProperty(info, "AllowGroupBy", Me.AllowGroupBy)
		End If

		If Me.ShouldSerializeSelectTypeGroupByRow() Then
			Utils.SerializeProperty(info, "SelectTypeGroupByRow", Me.SelectTypeGroupByRow)
		End If

		If Me.ShouldSerializeAllowRowFiltering() Then
			Utils.SerializeProperty(info, "AllowRowFiltering", Me._allowRowFiltering)
		End If

		If Me.ShouldSerializeRowFilterMode() Then
			Utils.SerializeProperty(info, "RowFilterMode", Me._rowFilterMode)
		End If

		' Summary Display Support
		'
		If Me.ShouldSerializeAllowRowSummaries() Then
			Utils.SerializeProperty(info, "AllowRowSummaries", Me._allowRowSummaries)
		End If
		If Me.ShouldSerializeBorderStyleSummaryFooter() Then
			Utils.SerializeProperty(info, "BorderStyleSummaryFooter", Me._borderStyleSummaryFooter)
		End If
		If Me.ShouldSerializeBorderStyleSummaryValue() Then
			Utils.SerializeProperty(info, "BorderStyleSummaryValue", Me._borderStyleSummaryValue)
		End If
		If Me.ShouldSerializeBorderStyleSummaryFooterCaption() Then
			Utils.SerializeProperty(info, "BorderStyleSummaryFooterCaption", Me._borderStyleSummaryFooterCaption)
		End If
		If Me.ShouldSerializeSummaryFooterCaptionVisible() Then
			Utils.SerializeProperty(info, "SummaryFooterCaptionVisible", Me.SummaryFooterCaptionVisible)
		End If

		If Me.ShouldSerializeCardSpacing() Then
			' Read back into the field, not through this property.
			Utils.SerializeProperty(info, "CardSpacing", Me.CardSpacing)
		End If

		If Me.ShouldSerializeRowSelectorWidth() Then
			' Only a nonzero width is written, so a width of 0 reads back as the unset 0.
			Utils.SerializeProperty(info, "RowSelectorWidth", Me.RowSelectorWidth)
		End If

		If Me.ShouldSerializeBorderStyleRowSelector() Then
			Utils.SerializeProperty(info, "BorderStyleRowSelector", Me.BorderStyleRowSelector)
		End If

		If Me.ShouldSerializeAllowRowLayoutCellSizing() Then
			Utils.SerializeProperty(info, "AllowRowLayoutCellSizing", Me.AllowRowLayoutCellSizing)
		End If

		If Me.ShouldSerializeAllowRowLayoutLabelSizing() Then
			Utils.SerializeProperty(info, "AllowRowLayoutLabelSizing", Me.AllowRowLayoutLabelSizing)
		End If

		' App Styling
		'
		If Me.ShouldSerializeColumnAutoSizeMode() Then
			Utils.SerializeProperty(info, "ColumnAutoSizeMode", Me.ColumnAutoSizeMode)
		End If

		If Me.ShouldSerializeCellDisplayStyle() Then
			Utils.SerializeProperty(info, "CellDisplayStyle", Me.CellDisplayStyle)
		End If

		If Me.ShouldSerializeFixedHeaderIndicator() Then
			Utils.SerializeProperty(info, "FixedHeaderIndicator", Me.FixedHeaderIndicator)
		End If

		If Me.ShouldSerializeFixedCellSeparatorColor() Then
			' Written as a Color structure; the loader reads it back with GetType(Color).
			Utils.SerializeProperty(info, "FixedCellSeparatorColor", Me.FixedCellSeparatorColor)
		End If

		If Me.ShouldSerializeRowFilterAction() Then
			Utils.SerializeProperty(info, "RowFilterAction", Me.RowFilterAction)
		End If

		If Me.ShouldSerializeTemplateAddRowSpacingAfter() Then
			Utils.SerializeProperty(info, "TemplateAddRowSpacingAfter", Me.TemplateAddRowSpacingAfter)
		End If
		If Me.ShouldSerializeTemplateAddRowSpacingBefore() Then
			Utils.SerializeProperty(info, "TemplateAddRowSpacingBefore", Me.TemplateAddRowSpacingBefore)
		End If
		If Me.ShouldSerializeBorderStyleTemplateAddRow() Then
			Utils.SerializeProperty(info, "BorderStyleTemplateAddRow", Me.BorderStyleTemplateAddRow)
		End If

		If Me.ShouldSerializeMinRowHeight() Then
			' Only positive heights reach the stream.
			Utils.SerializeProperty(info, "MinRowHeight", Me.MinRowHeight)
		End If

		If Me.ShouldSerializeShowInkButton() Then
			Utils.SerializeProperty(info, "ShowInkButton", Me.ShowInkButton)
		End If

		If Not Me._appearanceHolders Is Nothing Then
			For i As Integer = 0 To Me._appearanceHolders.Length - 1
				If Not Me._appearanceHolders(i) Is Nothing AndAlso Me._appearanceHolders(i).ShouldSerialize() Then
					' Each holder is written under its slot number as text. For example, the
					' Cell holder in slot 2 is stored as "2". The deserialization constructor
					' recognises these entries by their object type, not by name.
					Utils.SerializeProperty(info, i.ToString(), Me._appearanceHolders(i))
				End If
			Next i
		End If
	End Sub

	' This constructor is necessary in order for ISerializable to 
	' work. It takes care of initializing the appearances collection.
	Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
		' These assignments repeat the field initializers, which have already run by this point in
		' the constructor.
		Me._appearanceHolders = Nothing
		Me._selectionStrategyCell = Nothing
		Me._selectionStrategyRow = Nothing
		Me._selectionStrategyColumn = Nothing
		Me._selectionStrategyGroupByRow = Nothing
		Me._groupByRowPadding = -1
		Me._groupByRowDescriptionMask = Nothing
		Me._nullText = Nothing
		Me._rowSelectorWidth = 0

		' Every property starts at its unset value first. GetObjectData writes only
		' non-default values, so any property absent from the stream must keep the default it
		' gets here.
		Me.Reset()

		' Layout stays Nothing after deserialization. The restored holders are not attached to
		' any Appearances collection until InitLayout is called.
		Me.layout = Nothing

		Dim entry As SerializationEntry
		Dim index As Integer
		Dim appearanceHolder As AppearanceHolder
		' Entries are taken in whatever order the stream holds them; each Case writes a different
		' member, so the order does not change the result.
		Dim enumerator As SerializationInfoEnumerator = info.GetEnumerator()
		While enumerator.MoveNext()
			entry = enumerator.Current
			If entry.ObjectType Is GetType(AppearanceHolder) Then
				' Int32.Parse throws a FormatException if an AppearanceHolder-typed entry has
				' a non-numeric name.
				index = Int32.Parse(entry.Name)
				appearanceHolder = DirectCast(Utils.DeserializeProperty(entry, GetType(AppearanceHolder), Nothing), AppearanceHolder)

				' Out-of-range indices and Nothing holders are dropped silently. A stream with
				' more slots than this enum still loads the slots it knows.
				If Not appearanceHolder Is Nothing AndAlso index >= 0 AndAlso index < Me.AppearanceHolders.Length Then
					' Writing through AppearanceHolders allocates the array at the first restored
					' holder; a stream with no holders leaves _appearanceHolders as Nothing.
					Me.AppearanceHolders(index) = appearanceHolder
					' Hooked here because the holder came from the stream and not from
					' GetAppearance, which would otherwise do the hooking.
					AddHandler Me._appearanceHolders(index).SubObjectPropChanged, Me.SubObjectPropChangeHandler
				End If
			Else
				' Entry names that match no Case here are skipped, so unknown names in the
				' stream are ignored.
				Select Case entry.Name
					Case "Key"
						Me.Key = DirectCast(Utils.DeserializeProperty(entry, GetType(String), Me.Key), String)
					Case "Tag"
						Me.DeserializeTag(entry)
					Case "AllowAddNew"
						' The entries from here through SelectTypeGroupByRow go through the
						' public setters. Each one runs the setter's enum check and raises
						' NotifyPropChange on change. The SelectType entries also clear the
						' cached selection strategy.
						Me.AllowAddNew = DirectCast(Utils.DeserializeProperty(entry, GetType(AllowAddNew), Me.AllowAddNew), AllowAddNew)
					Case "AllowColMoving"
						Me.AllowColMoving = DirectCast(Utils.DeserializeProperty(entry, GetType(AllowColMoving), Me.AllowColMoving), AllowColMoving)
					Case "AllowColSizing"
						Me.AllowColSizing = DirectCast(Utils.DeserializeProperty(entry, GetType(AllowColSizing), Me.AllowColSizing), AllowColSizing)
					Case "AllowColSwapping"
						Me.AllowColSwapping = DirectCast(Utils.DeserializeProperty(entry, GetType(AllowColSwapping), Me.AllowColSwapping), AllowColSwapping)
					Case "AllowDelete"
						Me.AllowDelete = DirectCast(Utils.DeserializeProperty(entry, GetType(DefaultableBoolean), Me.AllowDelete), DefaultableBoolean)
					Case "AllowGroupMoving"
						Me.AllowGroupMoving = DirectCast(Utils.DeserializeProperty(entry, GetType(AllowGroupMoving), Me.AllowGroupMoving), AllowGroupMoving)
					Case "AllowGroupSwapping"
						Me.AllowGroupSwapping = DirectCast(Utils.DeserializeProperty(entry, GetType(AllowGroupSwapping), Me.AllowGroupSwapping), AllowGroupSwapping)
					Case "AllowUpdate"
						Me.AllowUpdate = DirectCast(Utils.DeserializeProperty(entry, GetType(DefaultableBoolean), Me.AllowUpdate), DefaultableBoolean)
					Case "BorderStyleRow"
						Me.BorderStyleRow = DirectCast(Utils.DeserializeProperty(entry, GetType(UIElementBorderStyle), Me.BorderStyleRow), UIElementBorderStyle)
					Case "BorderStyleCell"
						Me.BorderStyleCell = DirectCast(Utils.DeserializeProperty(entry, GetType(UIElementBorderStyle), Me.BorderStyleCell), UIElementBorderStyle)
					Case "BorderStyleCardArea"
						Me.BorderStyleCardArea = DirectCast(Utils.DeserializeProperty(entry, GetType(UIElementBorderStyle), Me.BorderStyleCardArea), UIElementBorderStyle)
					Case "BorderStyleHeader"
						Me.BorderStyleHeader = DirectCast(Utils.DeserializeProperty(entry, GetType(UIElementBorderStyle), Me.BorderStyleHeader), UIElementBorderStyle)
					Case "CellClickAction"
						Me.CellClickAction = DirectCast(Utils.DeserializeProperty(entry, GetType(CellClickAction), Me.CellClickAction), CellClickAction)
					Case "CellMultiLine"
						Me.CellMultiLine = DirectCast(Utils.DeserializeProperty(entry, GetType(DefaultableBoolean), Me.CellMultiLine), DefaultableBoolean)
					Case "CellPadding"
						' A stream written by GetObjectData holds only 0 or more here, so the
						' setter stores it unchanged.
						Me.CellPadding = DirectCast(Utils.DeserializeProperty(entry, GetType(Int32), Me.CellPadding), Int32)
					Case "CellSpacing"
						Me.CellSpacing = DirectCast(Utils.DeserializeProperty(entry, GetType(Int32), Me.CellSpacing), Int32)
					Case "DefaultColWidth"
						Me.DefaultColWidth = DirectCast(Utils.DeserializeProperty(entry, GetType(Int32), Me.DefaultColWidth), Int32)
					Case "DefaultRowHeight"
						Me.DefaultRowHeight = DirectCast(Utils.DeserializeProperty(entry, GetType(Int32), Me.DefaultRowHeight), Int32)
					Case "ExpansionIndicator"
						Me.ExpansionIndicator = DirectCast(Utils.DeserializeProperty(entry, GetType(ShowExpansionIndicator), Me.ExpansionIndicator), ShowExpansionIndicator)
					Case "HeaderClickAction"
						Me.HeaderClickAction = DirectCast(Utils.DeserializeProperty(entry, GetType(HeaderClickAction), Me.HeaderClickAction), HeaderClickAction)
					Case "MaxSelectedCells"
						Me.MaxSelectedCells = DirectCast(Utils.DeserializeProperty(entry, GetType(Int32), Me.MaxSelectedCells), Int32)
					Case "MaxSelectedRows"
						Me.MaxSelectedRows = DirectCast(Utils.DeserializeProperty(entry, GetType(Int32), Me.MaxSelectedRows), Int32)
					Case "NullText"
						' Passes the field rather than the property as the fallback; both hold the
						' same value.
						Me.NullText = DirectCast(Utils.DeserializeProperty(entry, GetType(String), Me._nullText), String)
					Case "RowSelectors"
						Me.RowSelectors = DirectCast(Utils.DeserializeProperty(entry, GetType(DefaultableBoolean), Me.RowSelectors), DefaultableBoolean)
					Case "RowSizing"
						Me.RowSizing = DirectCast(Utils.DeserializeProperty(entry, GetType(RowSizing), Me.RowSizing), RowSizing)
					Case "RowSizingArea"
						Me.RowSizingArea = DirectCast(Utils.DeserializeProperty(entry, GetType(RowSizingArea), Me.RowSizingArea), RowSizingArea)
					Case "RowSizingAutoMaxLines"
						Me.RowSizingAutoMaxLines = DirectCast(Utils.DeserializeProperty(entry, GetType(Int32), Me.RowSizingAutoMaxLines), Int32)
					Case "RowSpacingBefore"
						Me.RowSpacingBefore = DirectCast(Utils.DeserializeProperty(entry, GetType(Int32), Me.RowSpacingBefore), Int32)
					Case "RowSpacingAfter"
						Me.RowSpacingAfter = DirectCast(Utils.DeserializeProperty(entry, GetType(Int32), Me.RowSpacingAfter), Int32)
					Case "SelectTypeCell"
						Me.SelectTypeCell = DirectCast(Utils.DeserializeProperty(entry, GetType(SelectType), Me.SelectTypeCell), SelectType)
					Case "SelectTypeCol"
						Me.SelectTypeCol = DirectCast(Utils.DeserializeProperty(entry, GetType(SelectType), Me.SelectTypeCol), SelectType)
					Case "SelectTypeRow"
						Me.SelectTypeRow = DirectCast(Utils.DeserializeProperty(entry, GetType(SelectType), Me.SelectTypeRow), SelectType)
					Case "TipStyleCell"
						Me.TipStyleCell = DirectCast(Utils.DeserializeProperty(entry, GetType(TipStyle), Me.TipStyleCell), TipStyle)
					Case "TipStyleRowConnector"
						Me.TipStyleRowConnector = DirectCast(Utils.DeserializeProperty(entry, GetType(TipStyle), Me.TipStyleRowConnector), TipStyle)
					Case "TipStyleScroll"
						Me.TipStyleScroll = DirectCast(Utils.DeserializeProperty(entry, GetType(TipStyle), Me.TipStyleScroll), TipStyle)
					Case "GroupByRowDescriptionMask"
						Me.GroupByRowDescriptionMask = DirectCast(Utils.DeserializeProperty(entry, GetType(String), Me.GroupByRowDescriptionMask), String)
					Case "GroupByRowPadding"
						' GetObjectData writes only values other than -1, and the setter accepts
						' any value of -1 or more.
						Me.GroupByRowPadding = DirectCast(Utils.DeserializeProperty(entry, GetType(Int32), Me.GroupByRowPadding), Int32)
					Case "GroupByColumnsHidden"
						Me.GroupByColumnsHidden = DirectCast(Utils.DeserializeProperty(entry, GetType(DefaultableBoolean), Me.GroupByColumnsHidden), DefaultableBoolean)
					Case "AllowGroupBy"
						Me.AllowGroupBy = DirectCast(Utils.DeserializeProperty(entry, GetType(DefaultableBoolean), Me.AllowGroupBy), DefaultableBoolean)
					Case "SelectTypeGroupByRow"
						Me.SelectTypeGroupByRow = DirectCast(Utils.DeserializeProperty(entry, GetType(SelectType), Me.SelectTypeGroupByRow), SelectType)
					Case "AllowRowFiltering"
						' From this entry on, values are written straight to the fields,
						' bypassing the setters. No change notification is raised for these
						' properties while loading.
						Me._allowRowFiltering = DirectCast(Utils.DeserializeProperty(entry, GetType(DefaultableBoolean), Me._allowRowFiltering), DefaultableBoolean)
					Case "RowFilterMode"
						Me._rowFilterMode = DirectCast(Utils.DeserializeProperty(entry, GetType(RowFilterMode), Me._rowFilterMode), RowFilterMode)
					Case "AllowRowSummaries"
						Me._allowRowSummaries = DirectCast(Utils.DeserializeProperty(entry, GetType(AllowRowSummaries), Me._allowRowSummaries), AllowRowSummaries)
					Case "BorderStyleSummaryFooter"
						Me._borderStyleSummaryFooter = DirectCast(Utils.DeserializeProperty(entry, GetType(UIElementBorderStyle), Me._borderStyleSummaryFooter), UIElementBorderStyle)
					Case "BorderStyleSummaryValue"
						Me._borderStyleSummaryValue = DirectCast(Utils.DeserializeProperty(entry, GetType(UIElementBorderStyle), Me._borderStyleSummaryValue), UIElementBorderStyle)
					Case "BorderStyleSummaryFooterCaption"
						Me._borderStyleSummaryFooterCaption = DirectCast(Utils.DeserializeProperty(entry, GetType(UIElementBorderStyle), Me._borderStyleSummaryFooterCaption), UIElementBorderStyle)
					Case "SummaryFooterCaptionVisible"
						Me._summaryFooterCaptionVisible = DirectCast(Utils.DeserializeProperty(entry, GetType(DefaultableBoolean), Me._summaryFooterCaptionVisible), DefaultableBoolean)
					Case "CardSpacing"
						' Written through the property and read back into the field; both hold the
						' same value.
						Me._cardSpacing = DirectCast(Utils.DeserializeProperty(entry, GetType(Int32), Me._cardSpacing), Int32)
					Case "RowSelectorWidth"
						Me._rowSelectorWidth = DirectCast(Utils.DeserializeProperty(entry, GetType(Int32), Me._rowSelectorWidth), Int32)
					Case "BorderStyleRowSelector"
						Me._borderStyleRowSelector = DirectCast(Utils.DeserializeProperty(entry, GetType(UIElementBorderStyle), Me._borderStyleRowSelector), UIElementBorderStyle)
					Case "AllowRowLayoutCellSizing"
						Me._allowRowLayoutCellSizing = DirectCast(Utils.DeserializeProperty(entry, GetType(RowLayoutSizing), Me._allowRowLayoutCellSizing), RowLayoutSizing)
					Case "AllowRowLayoutLabelSizing"
						Me._allowRowLayoutLabelSizing = DirectCast(Utils.DeserializeProperty(entry, GetType(RowLayoutSizing), Me._allowRowLayoutLabelSizing), RowLayoutSizing)
					Case "ColumnAutoSizeMode"
						Me._columnAutoSizeMode = DirectCast(Utils.DeserializeProperty(entry, GetType(ColumnAutoSizeMode), Me._columnAutoSizeMode), ColumnAutoSizeMode)
					Case "CellDisplayStyle"
						Me._cellDisplayStyle = DirectCast(Utils.DeserializeProperty(entry, GetType(CellDisplayStyle), Me._cellDisplayStyle), CellDisplayStyle)
					Case "FixedHeaderIndicator"
						Me._fixedHeaderIndicator = DirectCast(Utils.DeserializeProperty(entry, GetType(FixedHeaderIndicator), Me._fixedHeaderIndicator), FixedHeaderIndicator)
					Case "FixedCellSeparatorColor"
						' Read back as a Color structure, matching what GetObjectData wrote.
						Me._fixedCellSeparatorColor = DirectCast(Utils.DeserializeProperty(entry, GetType(Color), Me._fixedCellSeparatorColor), Color)
					Case "RowFilterAction"
						Me._rowFilterAction = DirectCast(Utils.DeserializeProperty(entry, GetType(RowFilterAction), Me._rowFilterAction), RowFilterAction)
					Case "TemplateAddRowSpacingAfter"
						Me._templateAddRowSpacingAfter = DirectCast(Utils.DeserializeProperty(entry, GetType(Int32), Me._templateAddRowSpacingAfter), Int32)
					Case "TemplateAddRowSpacingBefore"
						Me._templateAddRowSpacingBefore = DirectCast(Utils.DeserializeProperty(entry, GetType(Int32), Me._templateAddRowSpacingBefore), Int32)
					Case "BorderStyleTemplateAddRow"
						Me._borderStyleTemplateAddRow = DirectCast(Utils.DeserializeProperty(entry, GetType(UIElementBorderStyle), Me._borderStyleTemplateAddRow), UIElementBorderStyle)
					Case "MinRowHeight"
						Me._minRowHeight = DirectCast(Utils.DeserializeProperty(entry, GetType(Int32), Me._minRowHeight), Int32)
					Case "ShowInkButton"
						' ShowInkButton is the last named entry. A new property needs its own Case
						' here as well as an entry in GetObjectData.
						Me._showInkButton = DirectCast(Utils.DeserializeProperty(entry, GetType(ShowInkButton), Me._showInkButton), ShowInkButton)
				End Select
			End If
		End While
	End Sub

	''' <summary>
	''' Call this after deserialization or when attaching to a layout, so that restored holders
	''' resolve against the layout's Appearances collection.
	''' </summary>
	Friend Sub InitLayout(ByVal layout As UltraGridLayout)
		' Layout must be assigned before InitAppearanceHolders, which does nothing while layout is
		' Nothing.
		Me.layout = layout
		Me.InitAppearanceHolders()
	End Sub

	Friend Sub InitAppearanceHolders()
		' Does nothing when there are no holders or no layout yet. Only allocated slots are
		' touched.
		If Not Me._appearanceHolders Is Nothing AndAlso Not Me.layout Is Nothing Then
			For i As Integer = 0 To Me._appearanceHolders.Length - 1
				If Not Me._appearanceHolders(i) Is Nothing Then
					' Only the Collection link changes; each holder's appearance and event hook
					' stay as they were.
					Me._appearanceHolders(i).Collection = Me.layout.Appearances
				End If
			Next
		End If
	End Sub

#End Region	' ISerializable members

#Region "RowSelector"

#Region "RowSelectorWidth"

	''' <summary>
	''' Determines the width of the row selectors.
	''' </summary>
	<LocalizedCategory("LC_Display"), LocalizedDescription("LDR_Override_P_RowSelectorWidth")> _
	Public Property RowSelectorWidth() As Integer
		Get
			Return Me._rowSelectorWidth
		End Get
		Set(ByVal Value As Integer)
			If Me._rowSelectorWidth <> Value Then
				' Negative widths throw rather than clamp. Zero is the unset value.
				If Value < 0 Then
					' Example: -3 throws an ArgumentException naming RowSelectorWidth; 0 is stored
					' and means unset; 40 is stored and written.
					Throw New ArgumentException(SR.GetString("LER_ArguementException_3"), "RowSelectorWidth")
				End If

				Me._rowSelectorWidth = Value

				Me.NotifyPropChange(PropertyIds.RowSelectorWidth)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeRowSelectorWidth() As Boolean
		' Zero means unset, so only a positive width is written.
		Return 0 <> Me._rowSelectorWidth
	End Function

	Public Sub ResetRowSelectorWidth()
		Me.RowSelectorWidth = 0
	End Sub

#End Region ' RowSelectorWidth

#Region "BorderStyleRowSelector Property"

	''' <summary>
	''' The border style of the row selector
	''' </summary>
	<LocalizedDescription("LDR_Override_P_BorderStyleRowSelector"), LocalizedCategory("LC_Appearance")> _
	Public Property BorderStyleRowSelector() As UIElementBorderStyle
		Get
			Return Me._borderStyleRowSelector
		End Get
		Set(ByVal value As UIElementBorderStyle)
			If Me._borderStyleRowSelector <> value Then
				If Not System.Enum.IsDefined(GetType(UIElementBorderStyle), value) Then
					' InvalidEnumArgumentException names the property and reports the number that
					' was rejected.
					Throw New System.ComponentModel.InvalidEnumArgumentException("BorderStyleRowSelector", CInt(value), GetType(UIElementBorderStyle))
				End If

				Me._borderStyleRowSelector = value
				Me.NotifyPropChange(PropertyIds.BorderStyleRowSelector)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeBorderStyleRowSelector() As Boolean
		Return UIElementBorderStyle.Default <> Me._borderStyleRowSelector
	End Function

	Public Sub ResetBorderStyleRowSelector()
		Me.BorderStyleRowSelector = UIElementBorderStyle.Default
	End Sub

#End Region ' BorderStyleRowSelector Property

#End Region ' RowSelector

#Region "AllowRowLayoutCellSizing"

	''' <summary>
	''' Indicates whether the cells can be resized in row-layout mode.
	''' </summary>
	<LocalizedCategory("LC_Behavior"), LocalizedDescription("LDR_Override_P_AllowRowLayoutCellSizing")> _
	Public Property AllowRowLayoutCellSizing() As RowLayoutSizing
		Get
			Return Me._allowRowLayoutCellSizing
		End Get
		Set(ByVal value As RowLayoutSizing)
			If Me._allowRowLayoutCellSizing <> value Then
				If Not System.Enum.IsDefined(GetType(RowLayoutSizing), value) Then
					Throw New System.ComponentModel.InvalidEnumArgumentException("AllowRowLayoutCellSizing", _
						CInt(value), GetType(RowLayoutSizing))
				End If

				' On deserialization the value goes straight to the field, so this setter runs
				' only for assignments from code or the designer.
				Me._allowRowLayoutCellSizing = value

				Me.NotifyPropChange(PropertyIds.AllowRowLayoutCellSizing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeAllowRowLayoutCellSizing() As Boolean
		Return RowLayoutSizing.Default <> Me._allowRowLayoutCellSizing
	End Function

	Public Sub ResetAllowRowLayoutCellSizing()
		Me.AllowRowLayoutCellSizing = RowLayoutSizing.Default
	End Sub

#End Region	' AllowRowLayoutCellSizing

#Region "AllowRowLayoutLabelSizing Property"

	''' <summary>
	''' Indicates whether the labels can be resized in row-layout mode.
	''' </summary>
	<LocalizedDescription("LDR_Override_P_AllowRowLayoutLabelSizing"), LocalizedCategory("LC_Behavior")> _
	Public Property AllowRowLayoutLabelSizing() As RowLayoutSizing
		Get
			Return Me._allowRowLayoutLabelSizing
		End Get
		Set(ByVal value As RowLayoutSizing)
			If Me._allowRowLayoutLabelSizing <> value Then
				If Not System.Enum.IsDefined(GetType(RowLayoutSizing), value) Then
					Throw New System.ComponentModel.InvalidEnumArgumentException("AllowRowLayoutLabelSizing", _
						CInt(value), GetType(RowLayoutSizing))
				End If

				' As with cell sizing, loading from a stream writes the field directly and skips
				' this setter.
				Me._allowRowLayoutLabelSizing = value

				Me.NotifyPropChange(PropertyIds.AllowRowLayoutLabelSizing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeAllowRowLayoutLabelSizing() As Boolean
		Return RowLayoutSizing.Default <> Me._allowRowLayoutLabelSizing
	End Function

	Public Sub ResetAllowRowLayoutLabelSizing()
		Me.AllowRowLayoutLabelSizing = RowLayoutSizing.Default
	End Sub

#End Region ' AllowRowLayoutLabelSizing Property

#Region "App Styling"

#Region "ColumnAutoSizeMode Property"

	''' <summary>
	''' Carries no LocalizedCategory or LocalizedDescription, unlike most properties here.
	''' </summary>
	Public Property ColumnAutoSizeMode() As Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode
		Get
			Return Me._columnAutoSizeMode
		End Get
		Set(ByVal value As Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode)
			If Me._columnAutoSizeMode <> value Then
				If Not System.Enum.IsDefined(GetType(Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode), value) Then
					Throw New System.ComponentModel.InvalidEnumArgumentException("ColumnAutoSizeMode", CInt(value), GetType(Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode))
				End If

				Me._columnAutoSizeMode = value

				Me.NotifyPropChange(PropertyIds.ColumnAutoSizeMode)
			End If
		End Set
	End Property

	Public Sub ResetColumnAutoSizeMode()
		Me.ColumnAutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.Default
	End Sub

	Protected Friend Function ShouldSerializeColumnAutoSizeMode() As Boolean
		' Reads the property, which returns the field unchanged.
		Return Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.Default <> Me.ColumnAutoSizeMode
	End Function

#End Region	' ColumnAutoSizeMode Property

#Region "CellDisplayStyle Property"

	''' <summary>
	''' Also carries no localized category or description.
	''' </summary>
	Public Property CellDisplayStyle() As Infragistics.Win.UltraWinGrid.CellDisplayStyle
		Get
			Return Me._cellDisplayStyle
		End Get
		Set(ByVal value As Infragistics.Win.UltraWinGrid.CellDisplayStyle)
			If Me._cellDisplayStyle <> value Then
				If Not System.Enum.IsDefined(GetType(Infragistics.Win.UltraWinGrid.CellDisplayStyle), value) Then
					Throw New System.ComponentModel.InvalidEnumArgumentException("CellDisplayStyle", CInt(value), GetType(Infragistics.Win.UltraWinGrid.CellDisplayStyle))
				End If

				Me._cellDisplayStyle = value

				Me.NotifyPropChange(PropertyIds.CellDisplayStyle)
			End If
		End Set
	End Property

	Public Sub ResetCellDisplayStyle()
		Me.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.Default
	End Sub

	Protected Friend Function ShouldSerializeCellDisplayStyle() As Boolean
		' Only Default counts as unset.
		Return Infragistics.Win.UltraWinGrid.CellDisplayStyle.Default <> Me.CellDisplayStyle
	End Function

#End Region	' CellDisplayStyle Property

#End Region	' App Styling

#Region "FixedHeaderIndicator"

	''' <summary>
	''' Indicates whether the column headers are fixed to the top of the band in a grouped band display.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
	LocalizedDescription("LDR_UltraGridOverride_P_FixedHeaderIndicator"), _
	LocalizedCategory("LC_Behavior")> _
	Public Property FixedHeaderIndicator() As FixedHeaderIndicator
		Get
			Return Me._fixedHeaderIndicator
		End Get
		Set(ByVal value As FixedHeaderIndicator)
			If value <> Me._fixedHeaderIndicator Then
				If Not System.Enum.IsDefined(GetType(FixedHeaderIndicator), value) Then
					' Rejects undefined numbers with the property's name and the bad value.
					Throw New System.ComponentModel.InvalidEnumArgumentException("FixedHeaderIndicator", _
						CInt(value), GetType(FixedHeaderIndicator))
				End If

				Me._fixedHeaderIndicator = value

				Me.NotifyPropChange(PropertyIds.FixedHeaderIndicator)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeFixedHeaderIndicator() As Boolean
		Return Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Default <> Me._fixedHeaderIndicator
	End Function

	Public Sub ResetFixedHeaderIndicator()
		Me.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Default
	End Sub

#End Region	' FixedHeaderIndicator

#Region "FixedCellSeparatorColor"

	''' <summary>
	''' Example: assigning Color.FromArgb(255, 0, 0) while Color.Red is stored counts as a change,
	''' because Color equality also compares the named-color state; the new value is stored and
	''' notified.
	''' </summary>
	<LocalizedDescription("LDR_UltraGridOverride_P_FixedCellSeparatorColor"), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
	LocalizedCategory("LC_Appearance")> _
	Public Property FixedCellSeparatorColor() As Color
		Get
			Return Me._fixedCellSeparatorColor
		End Get
		Set(ByVal value As Color)
			' Color.Empty stands for unset. Any other color, including one with an alpha of
			' zero, counts as set.
			If value <> Me._fixedCellSeparatorColor Then
				Me._fixedCellSeparatorColor = value

				Me.NotifyPropChange(PropertyIds.FixedCellSeparatorColor)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeFixedCellSeparatorColor() As Boolean
		' Any color other than Color.Empty is written.
		Return System.Drawing.Color.Empty <> Me._fixedCellSeparatorColor
	End Function

	Public Sub ResetFixedCellSeparatorColor()
		Me.FixedCellSeparatorColor = System.Drawing.Color.Empty
	End Sub

#End Region	' FixedCellSeparatorColor

#Region "FixedHeaderAppearance and FixedCellAppearance"

	' FixedHeaderAppearance
	'
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
	LocalizedDescription("LDR_UltraGridOverride_P_FixedHeaderAppearance"), LocalizedCategory("LC_Appearance")> _
	Public Property FixedHeaderAppearance() As AppearanceBase
		Get
			' Slot 23; test it without allocating through HasAppearance with its slot.
			Return Me.GetAppearance(OverrideAppearanceIndex.FixedHeaderAppearance)
		End Get
		Set(ByVal value As Infragistics.Win.AppearanceBase)
			Me.SetAppearance(OverrideAppearanceIndex.FixedHeaderAppearance, value)
		End Set
	End Property

	''' <summary>
	''' Protected, yet part of the class-level ShouldSerialize chain.
	''' </summary>
	Protected Function ShouldSerializeFixedHeaderAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.FixedHeaderAppearance)
	End Function

	Public Sub ResetFixedHeaderAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.FixedHeaderAppearance)
	End Sub

	' FixedCellAppearance
	'
	<LocalizedDescription("LDR_UltraGridOverride_P_FixedCellAppearance"), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), LocalizedCategory("LC_Appearance")> _
	Public Property FixedCellAppearance() As AppearanceBase
		Get
			' Slot 24; the first read allocates it.
			Return Me.GetAppearance(OverrideAppearanceIndex.FixedCellAppearance)
		End Get
		Set(ByVal value As AppearanceBase)
			Me.SetAppearance(OverrideAppearanceIndex.FixedCellAppearance, value)
		End Set
	End Property

	Protected Function ShouldSerializeFixedCellAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.FixedCellAppearance)
	End Function

	Public Sub ResetFixedCellAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.FixedCellAppearance)
	End Sub

	' TemplateAddRowCellAppearance
	'
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), LocalizedDescription("LDR_UltraGridOverride_P_TemplateAddRowCellAppearance"), LocalizedCategory("LC_Appearance")> _
	Public Property TemplateAddRowCellAppearance() As AppearanceBase
		Get
			' Slot 32, the highest slot and the value of LastOverrideAppearanceIndex.
			Return Me.GetAppearance(OverrideAppearanceIndex.TemplateAddRowCellAppearance)
		End Get
		Set(ByVal value As AppearanceBase)
			Me.SetAppearance(OverrideAppearanceIndex.TemplateAddRowCellAppearance, value)
		End Set
	End Property

	Protected Function ShouldSerializeTemplateAddRowCellAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.TemplateAddRowCellAppearance)
	End Function

	Public Sub ResetTemplateAddRowCellAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.TemplateAddRowCellAppearance)
	End Sub

	' AddRowCellAppearance
	'
	<LocalizedDescription("LDR_UltraGridOverride_P_AddRowCellAppearance"), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), LocalizedCategory("LC_Appearance")> _
	Public Property AddRowCellAppearance() As AppearanceBase
		Get
			' Slot 31, between TemplateAddRow at 30 and TemplateAddRowCell at 32.
			Return Me.GetAppearance(OverrideAppearanceIndex.AddRowCellAppearance)
		End Get
		Set(ByVal value As AppearanceBase)
			Me.SetAppearance(OverrideAppearanceIndex.AddRowCellAppearance, value)
		End Set
	End Property

	Protected Function ShouldSerializeAddRowCellAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.AddRowCellAppearance)
	End Function

	Public Sub ResetAddRowCellAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.AddRowCellAppearance)
	End Sub

	' TemplateAddRowAppearance
	'
	<LocalizedDescription("LDR_UltraGridOverride_P_TemplateAddRowAppearance"), LocalizedCategory("LC_Appearance"), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
	Public Property TemplateAddRowAppearance() As AppearanceBase
		Get
			' Slot 30; changes are raised as TemplateAddRowAppearance, entry 30 of
			' AppearancePropIds.
			Return Me.GetAppearance(OverrideAppearanceIndex.TemplateAddRowAppearance)
		End Get
		Set(ByVal value As AppearanceBase)
			Me.SetAppearance(OverrideAppearanceIndex.TemplateAddRowAppearance, value)
		End Set
	End Property

	Protected Function ShouldSerializeTemplateAddRowAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.TemplateAddRowAppearance)
	End Function

	Public Sub ResetTemplateAddRowAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.TemplateAddRowAppearance)
	End Sub

	' AddRowAppearance
	'
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), LocalizedDescription("LDR_UltraGridOverride_P_AddRowAppearance"), LocalizedCategory("LC_Appearance")> _
	Public Property AddRowAppearance() As AppearanceBase
		Get
			' Slot 29, the first of the four add-row slots.
			Return Me.GetAppearance(OverrideAppearanceIndex.AddRowAppearance)
		End Get
		Set(ByVal value As AppearanceBase)
			Me.SetAppearance(OverrideAppearanceIndex.AddRowAppearance, value)
		End Set
	End Property

	Protected Function ShouldSerializeAddRowAppearance() As Boolean
		Return Me.ShouldSerializeAppearance(OverrideAppearanceIndex.AddRowAppearance)
	End Function

	Public Sub ResetAddRowAppearance()
		Me.ResetAppearance(OverrideAppearanceIndex.AddRowAppearance)
	End Sub

#End Region	' FixedHeaderAppearance and FixedCellAppearance

#Region "Add Row Styling"

	' TemplateAddRowSpacingBefore
	'
	<LocalizedCategory("LC_Display"), LocalizedDescription("LDR_UltraGridOverride_P_TemplateAddRowSpacingBefore")> _
	Public Property TemplateAddRowSpacingBefore() As Integer
		Get
			Return Me._templateAddRowSpacingBefore
		End Get
		Set(ByVal value As Integer)
			' Example: setting -5 while the field holds -1 stores -1 again and notifies; setting 4
			' stores 4 and makes it serializable.
			If value <> Me._templateAddRowSpacingBefore Then

				' Negatives become -1 (unset), as with RowSpacingBefore.
				If value < 0 Then
					Me._templateAddRowSpacingBefore = -1
				Else
					Me._templateAddRowSpacingBefore = value
				End If

				Me.NotifyPropChange(PropertyIds.TemplateAddRowSpacingBefore, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeTemplateAddRowSpacingBefore() As Boolean
		' Zero spacing is written; -1 is not.
		Return Me._templateAddRowSpacingBefore >= 0
	End Function

	Public Sub ResetTemplateAddRowSpacingBefore()
		Me.TemplateAddRowSpacingBefore = -1
	End Sub

	' TemplateAddRowSpacingAfter
	'
	<LocalizedCategory("LC_Display"), LocalizedDescription("LD_UltraGridOverride_P_TemplateAddRowSpacingAfter")> _
	Public Property TemplateAddRowSpacingAfter() As Integer
		Get
			Return Me._templateAddRowSpacingAfter
		End Get
		Set(ByVal value As Integer)
			' Same handling as TemplateAddRowSpacingBefore: a negative is stored as -1.
			If value <> Me._templateAddRowSpacingAfter Then

				' Negatives become -1 (unset), as with RowSpacingAfter.
				If value < 0 Then
					Me._templateAddRowSpacingAfter = -1
				Else
					Me._templateAddRowSpacingAfter = value
				End If

				Me.NotifyPropChange(PropertyIds.TemplateAddRowSpacingAfter, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeTemplateAddRowSpacingAfter() As Boolean
		Return Me._templateAddRowSpacingAfter >= 0
	End Function

	Public Sub ResetTemplateAddRowSpacingAfter()
		Me.TemplateAddRowSpacingAfter = -1
	End Sub

	' BorderStyleTemplateAddRow
	'
	<LocalizedDescription("LDR_UltraGridOverride_P_BorderStyleTemplateAddRow"), LocalizedCategory("LC_Appearance")> _
	Public Property BorderStyleTemplateAddRow() As UIElementBorderStyle
		Get
			Return Me._borderStyleTemplateAddRow
		End Get
		Set(ByVal value As UIElementBorderStyle)
			If value <> Me._borderStyleTemplateAddRow Then
				If Not System.Enum.IsDefined(GetType(UIElementBorderStyle), value) Then
					' Rejects undefined numbers with an InvalidEnumArgumentException that names
					' BorderStyleTemplateAddRow.
					Throw New System.ComponentModel.InvalidEnumArgumentException("BorderStyleTemplateAddRow", CInt(value), GetType(UIElementBorderStyle))
				End If

				Me._borderStyleTemplateAddRow = value

				Me.NotifyPropChange(PropertyIds.BorderStyleTemplateAddRow, Nothing)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeBorderStyleTemplateAddRow() As Boolean
		Return Me._borderStyleTemplateAddRow <> UIElementBorderStyle.Default
	End Function

	Public Sub ResetBorderStyleTemplateAddRow()
		Me.BorderStyleTemplateAddRow = UIElementBorderStyle.Default
	End Sub

#End Region	' Add Row Styling

#Region "MinRowHeight Property"

	<LocalizedCategory("LC_Behavior"), LocalizedDescription("LDR_UltraGridOverride_P_MinRowHeight")> _
	Public Property MinRowHeight() As Integer
		Get
			Return Me._minRowHeight
		End Get
		Set(ByVal value As Integer)
			' Assigning the current value returns before the zero test. After Reset the field
			' never holds 0, so an assignment of 0 always reaches the test and throws.
			If Me._minRowHeight <> value Then
				' Zero is rejected outright. Negatives clamp to -1, meaning unset: for
				' example, -7 is stored as -1.
				If value = 0 Then
					Throw New ArgumentOutOfRangeException("MinRowHeight", value, SR.GetString("LER_ArguementOutOfRangeException13"))
				End If

				Me._minRowHeight = Math.Max(-1, value)

				Me.NotifyPropChange(PropertyIds.MinRowHeight)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeMinRowHeight() As Boolean
		' Only positive heights are serialized. -1 is unset, and 0 can never be stored.
		Return Me._minRowHeight > 0
	End Function

	Public Sub ResetMinRowHeight()
		Me.MinRowHeight = -1
	End Sub

#End Region	' MinRowHeight Property

#Region "ShowInkButton Property"

	''' <summary>
	''' Declared in the Appearance category; on load it is written straight to the field.
	''' </summary>
	<LocalizedCategory("LC_Appearance"), LocalizedDescription("LDR_UltraGridOverride_P_ShowInkButton")> _
	Public Property ShowInkButton() As Infragistics.Win.UltraWinGrid.ShowInkButton
		Get
			Return Me._showInkButton
		End Get
		Set(ByVal value As Infragistics.Win.UltraWinGrid.ShowInkButton)
			If Me._showInkButton <> value Then
				If Not System.Enum.IsDefined(GetType(Infragistics.Win.UltraWinGrid.ShowInkButton), value) Then
					Throw New System.ComponentModel.InvalidEnumArgumentException("ShowInkButton", CInt(value), GetType(Infragistics.Win.UltraWinGrid.ShowInkButton))
				End If

				Me._showInkButton = value

				Me.NotifyPropChange(PropertyIds.ShowInkButton)
			End If
		End Set
	End Property

	Protected Function ShouldSerializeShowInkButton() As Boolean
		' Protected rather than Protected Friend, but still part of the class-level
		' ShouldSerialize chain.
		Return Infragistics.Win.UltraWinGrid.ShowInkButton.Default <> Me._showInkButton
	End Function

	Public Sub ResetShowInkButton()
		Me.ShowInkButton = Infragistics.Win.UltraWinGrid.ShowInkButton.Default
	End Sub

#End Region	' ShowInkButton Property

#End Region	' Initialization and cloning methods

#Region "AppearancePropIds"

	''' <summary>
	''' Indexed by OverrideAppearanceIndex: entry i must be the property id for slot i, and the
	''' array must hold LastOverrideAppearanceIndex + 1 entries (33). SetAppearance and
	''' OnSubObjectPropChanged look ids up by slot, so a shifted or missing entry reports a
	''' change under the wrong property or goes out of range.
	''' </summary>
	Private Shared ReadOnly AppearancePropIds As PropertyIds() = New PropertyIds() { _
		PropertyIds.ActiveRowAppearance, _
		PropertyIds.ActiveCellAppearance, _
		PropertyIds.CellAppearance, _
		PropertyIds.EditCellAppearance, _
		PropertyIds.HeaderAppearance, _
		PropertyIds.RowAppearance, _
		PropertyIds.RowAlternateAppearance, _
		PropertyIds.SelectecCellAppearance, _
		PropertyIds.SelectedRowAppearance, _
		PropertyIds.RowSelectorAppearance, _
		PropertyIds.RowPreviewAppearance, _
		PropertyIds.GroupByColumnAppearance, _
		PropertyIds.GroupByColumnHeaderAppearance, _
		PropertyIds.GroupByRowAppearance, _
		PropertyIds.MaskLiteralsAppearance, _
		PropertyIds.CellButtonAppearance, _
		PropertyIds.CardAreaAppearance, _
		PropertyIds.CardCaptionAppearance, _
		PropertyIds.ActiveCardCaptionAppearance, _
		PropertyIds.SelectedCardCaptionAppearance, _
		PropertyIds.SummaryFooterAppearance, _
		PropertyIds.SummaryFooterCaptionAppearance, _
		PropertyIds.SummaryValueAppearance, _
		PropertyIds.FixedHeaderAppearance, _
		PropertyIds.FixedCellAppearance, _
		PropertyIds.FilteredOutRowAppearance, _
		PropertyIds.FilteredOutCellAppearance, _
		PropertyIds.FilteredInRowAppearance, _
		PropertyIds.FilteredInCellAppearance, _
		PropertyIds.AddRowAppearance, _
		PropertyIds.TemplateAddRowAppearance, _
		PropertyIds.AddRowCellAppearance, _
		PropertyIds.TemplateAddRowCellAppearance}

#End Region	' AppearancePropIds

#Region "UltraGridOverrideTypeConverter"

	''' <summary>
	''' Public and nested so that the TypeConverter attribute on UltraGridOverride can name it as
	''' UltraGridOverride.UltraGridOverrideTypeConverter.
	''' </summary>
	Public NotInheritable Class UltraGridOverrideTypeConverter
		Inherits System.ComponentModel.ExpandableObjectConverter

		''' <summary>
		''' TypeDescriptor builds the converter named in the attribute by reflection, which needs a
		''' public constructor such as this one.
		''' </summary>
		Public Sub New()
		End Sub

		''' <summary>
		''' Hides properties that do not apply when the layout belongs to a dropdown grid. In
		''' every other case the base list is returned unchanged.
		''' </summary>
		Public Overrides Function GetProperties(ByVal context As ITypeDescriptorContext, ByVal value As Object, ByVal attributes As Attribute()) As PropertyDescriptorCollection
			' The base ExpandableObjectConverter supplies the full list of descriptors; the
			' filtering below only ever removes entries from it.
			Dim props As PropertyDescriptorCollection = MyBase.GetProperties(context, value, attributes)
			' TryCast gives Nothing for a value of any other type, and that skips the filtering.
			Dim ovr As UltraGridOverride = TryCast(value, UltraGridOverride)

			' Filtering applies only when a layout is set and its grid is an
			' UltraDropDownBase.
			If Not props Is Nothing AndAlso Not ovr Is Nothing AndAlso Not ovr.layout Is Nothing AndAlso TypeOf ovr.layout.Grid Is UltraDropDownBase Then
				' The first pass counts the kept properties so the array can be sized exactly.
				' If nothing is kept, New PropertyDescriptor(-1) {} yields an empty array.
				Dim count As Integer = 0
				Dim i As Integer
				For i = 0 To props.Count - 1
					If Not Me.FilterOutProperty(props(i)) Then
						count += 1
					End If
				Next

				Dim filtered As PropertyDescriptor() = New PropertyDescriptor(count - 1) {}
				Dim j As Integer = 0
				' The second pass applies the same test in the same order, so j ends equal to
				' count.
				For k As Integer = 0 To props.Count - 1
					If Not Me.FilterOutProperty(props(k)) Then
						filtered(j) = props(k)
						j += 1
					End If
				Next

				' A new collection is built, and the base collection is left as it was.
				Return New PropertyDescriptorCollection(filtered)
			End If

			Return props
		End Function

		''' <summary>
		''' Matches on DisplayName, so every name listed here must equal the display name the
		''' base converter reports. A property missing from this list stays visible for dropdown
		''' grids.
		''' </summary>
		Private Function FilterOutProperty(ByVal pd As PropertyDescriptor) As Boolean
			' Example: a descriptor named CellAppearance matches no Case, so False is returned and
			' it stays in the list; SelectTypeRow matches, so True removes it.
			Select Case pd.DisplayName
				Case "ActiveCardCaptionAppearance", "ActiveCellAppearance", "CardAreaAppearance", "CardCaptionAppearance", _
					"CellButtonAppearance", "EditCellAppearance", "GroupByColumnAppearance", "GroupByColumnHeaderAppearance", _
					"GroupByRowAppearance", "MaskLiteralsAppearance", "SelectedCardCaptionAppearance", "SelectedCellAppearance", _
					"AllowAddNew", "AllowColMoving", "AllowColSizing", "AllowColSwapping", "AllowDelete", "AllowGroupBy", _
					"AllowGroupMoving", "AllowGroupSwapping", "AllowUpdate", "BorderStyleCardArea", "CardSpacing", _
					"CellClickAction", "ExpansionIndicator", "GroupByColumnsHidden", "GroupByRowDescriptionMask", _
					"GroupByRowPadding", "HeaderClickAction", "MaxSelectedCells", "MaxSelectedRows", "RowSizing", _
					"SelectTypeCell", "SelectTypeCol", "SelectTypeGroupByRow", "SelectTypeRow", "TipStyleRowConnector"
					Return True
			End Select

			Return False
		End Function
	End Class

#End Region	' UltraGridOverrideTypeConverter

#Region "OverrideAppearanceIndex"

	''' <summary>
	''' These values are array slots and also the names under which holders are serialized ("0"
	''' to "32"). Renumbering an existing member makes a saved stream restore an appearance into
	''' a different slot. Add new members at the end, then update LastOverrideAppearanceIndex
	''' and append the matching id to AppearancePropIds.
	''' </summary>
	Friend Enum OverrideAppearanceIndex As Integer
		''' <summary>
		''' Values must stay contiguous from 0, because they index an array of
		''' LastOverrideAppearanceIndex + 1 slots.
		''' </summary>
		ActiveRow = 0
		ActiveCell = 1
		Cell = 2
		EditCell = 3
		Header = 4
		Row = 5
		RowAlternate = 6
		SelectedCell = 7
		SelectedRow = 8
		RowSelector = 9
		RowPreview = 10
		GroupByColumn = 11
		GroupByColumnHeader = 12
		GroupByRow = 13
		MaskLiterals = 14
		CellButton = 15
		CardArea = 16
		CardCaption = 17
		ActiveCardCaption = 18
		SelectedCardCaption = 19
		SummaryFooterAppearance = 20
		SummaryFooterCaptionAppearance = 21
		SummaryValueAppearance = 22
		FixedHeaderAppearance = 23
		FixedCellAppearance = 24
		FilteredOutRowAppearance = 25
		FilteredOutCellAppearance = 26
		FilteredInRowAppearance = 27
		FilteredInCellAppearance = 28
		''' <summary>
		''' AddRowAppearance is 29, and AppearancePropIds has PropertyIds.AddRowAppearance at
		''' position 29, before TemplateAddRowAppearance at 30.
		''' </summary>
		AddRowAppearance = 29
		TemplateAddRowAppearance = 30
		AddRowCellAppearance = 31
		TemplateAddRowCellAppearance = 32
	End Enum

#End Region	' OverrideAppearanceIndex

End Class
