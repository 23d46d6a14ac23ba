Imports Infragistics.Shared
Imports Infragistics.Win.Layout
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports Infragistics.Win.UltraWinMaskedEdit

<Serializable(), _
TypeConverter(GetType(UltraGridColumn.UltraGridColumnTypeConverter)), _
DefaultProperty("Key")> _
Partial Public Class UltraGridColumn
	Inherits Infragistics.Shared.KeyedSubObjectBase
	Implements ISerializable, IValueListsCollectionProvider, ILayoutItem, IGridBagConstraint

	Friend Const DEFAULT_PROMPT_CHAR As Char = "_"c
	Friend Const DEFAULT_PAD_CHAR As Char = " "c

	Private Const MIN_COL_WIDTH_SETTING As Integer = 8

	' We need to ensure that the this column is set inside the clone column. This is because during
	' the clone the column may not be added to the cloned band yet and we need a way to tell which
	' column this clone is cloned from. This is also used to figure out whether or not column is
	' in a band clone or not.
	'
	Private _cloneData As ColumnCloneData
	Private tempSortIndicator As SortIndicator

	Private maskInputString As String

	Private _band As UltraGridBand

	Private autoSizeMode As ColumnAutoSizeMode

	Private _cellDisplayStyle As CellDisplayStyle
	Private defaultAddRowCellValue As Object
	Private showInkButton As ShowInkButton

	<EditorBrowsable(EditorBrowsableState.Never)> _
	Public Sub New(ByVal key As String)
		MyBase.New(key)
		Me.Initialize(-1, _
					  0, _
					  -1, _
					  0, _
					  -1, _
					  Infragistics.Win.UltraWinGrid.SortIndicator.None, _
					  False, _
					  Nothing)
	End Sub 'New

	<EditorBrowsable(EditorBrowsableState.Never)> _
	Public Sub New( _
		ByVal key As String, _
		ByVal unboundRelativePosition As Integer)
		MyBase.New(key)
		Me.Initialize(unboundRelativePosition, _
					  0, _
					  -1, _
					  0, _
					  -1, _
					  Infragistics.Win.UltraWinGrid.SortIndicator.None, _
					  False, _
					  Nothing)
	End Sub 'New

	<EditorBrowsable(EditorBrowsableState.Never)> _
	Public Sub New( _
		ByVal key As String, _
		ByVal unboundRelativePosition As Integer, _
		ByVal valueListLink As Object)
		MyBase.New(key)
		Me.Initialize(unboundRelativePosition, _
					  0, _
					  -1, _
					  0, _
					  -1, _
					  Infragistics.Win.UltraWinGrid.SortIndicator.None, _
					  False, _
					  valueListLink)
	End Sub 'New

	<EditorBrowsable(EditorBrowsableState.Never)> _
	Public Sub New( _
		ByVal key As String, _
		ByVal unboundRelativePosition As Integer, _
		ByVal valueListLink As Object, _
		ByVal groupId As Integer, _
		ByVal indexInGroup As Integer, _
		ByVal level As Integer)
		MyBase.New(key)
		Me.Initialize(unboundRelativePosition, _
					  groupId, _
					  indexInGroup, _
					  level, _
					  -1, _
					  Infragistics.Win.UltraWinGrid.SortIndicator.None, _
					  False, _
					  valueListLink)
	End Sub 'New

	<EditorBrowsable(EditorBrowsableState.Never)> _
	Public Sub New( _
		ByVal key As String, _
		ByVal unboundRelativePosition As Integer, _
		ByVal valueListLink As Object, _
		ByVal sortIndex As Integer, _
		ByVal sortIndicator As SortIndicator, _
		ByVal isGroupByColumn As Boolean)
		MyBase.New(key)
		Me.Initialize(unboundRelativePosition, _
					  0, _
					  -1, _
					  0, _
					  sortIndex, _
					  sortIndicator, _
					  isGroupByColumn, _
					  valueListLink)
	End Sub 'New

	<EditorBrowsable(EditorBrowsableState.Never)> _
	Public Sub New( _
		ByVal key As String, _
		ByVal unboundRelativePosition As Integer, _
		ByVal valueListLink As Object, _
		ByVal groupId As Integer, _
		ByVal indexInGroup As Integer, _
		ByVal level As Integer, _
		ByVal sortIndex As Integer, _
		ByVal sortIndicator As SortIndicator, _
		ByVal isGroupByColumn As Boolean)
		MyBase.New(key)
		Me.Initialize(unboundRelativePosition, _
					  groupId, _
					  indexInGroup, _
					  level, _
					  sortIndex, _
					  sortIndicator, _
					  isGroupByColumn, _
					  valueListLink)
	End Sub 'New

	Friend Sub New(ByVal band As UltraGridBand)
		' _band is assigned before Header is touched, because the header is created on first
		' access.
		Me._band = band
		' intialize the flag that prevents infinite recursion
		'
		Me.Header.SetInBeforePosChanged(False)
		Me.Reset()
	End Sub 'New

	Friend Sub New(ByVal band As UltraGridBand, ByVal key As String)
		MyBase.New(key)
		Me._band = band
		' intialize the flag that prevents infinite recursion
		'
		Me.Header.SetInBeforePosChanged(False)
		Me.Reset()
	End Sub 'New

	Private Sub Initialize( _
		ByVal unboundRelativePosition As Integer, _
		ByVal groupId As Integer, _
		ByVal indexInGroup As Integer, _
		ByVal level As Integer, _
		ByVal sortIndex As Integer, _
		ByVal sortIndicator As SortIndicator, _
		ByVal isGroupByColumn As Boolean, _
		ByVal valueListLink As Object)

		' Reset runs first so the values assigned below are not overwritten.
		Me.Reset()
		Me.unboundRelativePosition = unboundRelativePosition
		' A negative unbound position marks the column as bound. The public constructors pass
		' -1 unless told otherwise.
		Me.bound = unboundRelativePosition < 0
		Me._sortIndex = sortIndex
		Me._sortIndicator = sortIndicator
		Me._isGroupByColumn = isGroupByColumn

		Me.level = level
		Me._groupId = groupId
		Me._indexInGroup = indexInGroup

		' A String link is taken as a control name and anything else as a value list id. A
		' link that is not a boxed Integer is ignored, leaving valueListId at its default.
		If valueListLink IsNot Nothing Then
			If TypeOf valueListLink Is String Then
				Me.valueListControlName = TryCast(valueListLink, String)
			Else
				Try
					Me.valueListId = DirectCast(valueListLink, Integer)
				Catch
				End Try
			End If
		End If
	End Sub 'Initialize

	Private ReadOnly Property CloneData() As ColumnCloneData
		Get
			Return Me._cloneData
		End Get
	End Property

	Friend ReadOnly Property SortIndex() As Integer
		Get
			Return Me._sortIndex
		End Get
	End Property

	Friend ReadOnly Property GroupId() As Integer
		Get
			Return Me._groupId
		End Get
	End Property

	Friend ReadOnly Property IndexInGroup() As Integer
		Get
			Return Me._indexInGroup
		End Get
	End Property

	' See the comments for the cloneData field.
	'
	Friend ReadOnly Property ClonedFromColumn() As UltraGridColumn
		Get
			If Me._cloneData Is Nothing Then
				Return Nothing
			End If
			Return Me._cloneData.clonedFromCol
		End Get
	End Property

	Protected Overrides Sub OnDispose()
		If Nothing IsNot Me._header Then
			' Each handler is removed before the object is disposed or reset, so change
			' notifications raised during cleanup no longer reach this column.
			RemoveHandler Me._header.SubObjectPropChanged, AddressOf MyBase.SubObjectPropChangeHandler
			Me._header.Dispose()
			Me._header = Nothing
		End If

		If Nothing IsNot Me.cellAppearanceHolder Then
			RemoveHandler Me.cellAppearanceHolder.SubObjectPropChanged, AddressOf MyBase.SubObjectPropChangeHandler
			Me.cellAppearanceHolder.Reset()
			Me.cellAppearanceHolder = Nothing
		End If

		If Nothing IsNot Me.maskListeralsAppearanceHolder Then
			RemoveHandler Me.maskListeralsAppearanceHolder.SubObjectPropChanged, AddressOf MyBase.SubObjectPropChangeHandler
			Me.maskListeralsAppearanceHolder.Reset()
			Me.maskListeralsAppearanceHolder = Nothing
		End If

		If Nothing IsNot Me.defaultEditorWithCombo Then
			Me.defaultEditorWithCombo.Dispose()
			Me.defaultEditorWithCombo = Nothing
		End If

		If Nothing IsNot Me._rowLayoutColumnInfo Then
			RemoveHandler Me._rowLayoutColumnInfo.SubObjectPropChanged, AddressOf MyBase.SubObjectPropChangeHandler
			Me._rowLayoutColumnInfo = Nothing
		End If

		MyBase.OnDispose()
	End Sub 'OnDispose

	Protected Friend Function ShouldSerialize() As Boolean
		' Unbound columns and columns in a group are always serialized. Bound ungrouped
		' columns are serialized only if some setting differs from its default.
		If Not Me.IsBound OrElse (Nothing IsNot Me.group) OrElse Me._groupId <> 0 Then
			Return True
		End If

		Return Me.ShouldSerializeCellActivation() OrElse _
			Me.ShouldSerializeAutoEdit() OrElse _
			Me.ShouldSerializeAutoSizeEdit() OrElse _
			Me.ShouldSerializeButtonDisplayStyle() OrElse _
			Me.ShouldSerializeCase() OrElse _
			Me.ShouldSerializeCellMultiLine() OrElse _
			Me.ShouldSerializeColSpan() OrElse _
			Me.ShouldSerializeDataType() OrElse _
			Me.ShouldSerializeFieldLen() OrElse _
			Me.ShouldSerializeHeader() OrElse _
			Me.ShouldSerializeHidden() OrElse _
			Me.ShouldSerializeKey() OrElse _
			Me.ShouldSerializeLevel() OrElse _
			Me.ShouldSerializeLockedWidth() OrElse _
			Me.ShouldSerializeMaskClipMode() OrElse _
			Me.ShouldSerializeMaskDataMode() OrElse _
			Me.ShouldSerializeMaskDisplayMode() OrElse _
			Me.ShouldSerializeMaskInput() OrElse _
			Me.ShouldSerializeMinWidth() OrElse _
			Me.ShouldSerializeMaxWidth() OrElse _
			Me.ShouldSerializeNullable() OrElse _
			Me.ShouldSerializePromptChar() OrElse _
			Me.ShouldSerializeProportionalResize() OrElse _
			Me.ShouldSerializeSortIndicatorInternal() OrElse _
			Me.ShouldSerializeStyle() OrElse _
			Me.ShouldSerializeTabStop() OrElse _
			MyBase.ShouldSerializeTag() OrElse _
			Me.ShouldSerializeValueList() OrElse _
			Me.ShouldSerializeVertScrollBar() OrElse _
			Me.ShouldSerializeFormat() OrElse _
			Me.ShouldSerializeWidth() OrElse _
			Me.ShouldSerializeAllowGroupBy() OrElse _
			Me.ShouldSerializeIsGroupByColumn() OrElse _
			Me.ShouldSerializeMaskLiteralsAppearance() OrElse _
			Me.ShouldSerializeCellAppearance() OrElse _
			Me.ShouldSerializeNullText() OrElse _
			Me.ShouldSerializeHiddenWhenGroupBy() OrElse _
			Me.ShouldSerializeMinValue() OrElse _
			Me.ShouldSerializeMaxValue() OrElse _
			Me.ShouldSerializeAllowRowFiltering() OrElse _
			Me.ShouldSerializeAllowRowSummaries() OrElse _
			Me.ShouldSerializeEditorControl() OrElse _
			Me.ShouldSerializeRowLayoutColumnInfo() OrElse _
			Me.ShouldSerializeCellDisplayStyle() OrElse _
			Me.ShouldSerializeDefaultCellValue() OrElse _
			Me.ShouldSerializeUseEditorMaskSettings() OrElse _
			Me.ShouldSerializeShowInkButton()
	End Function 'ShouldSerialize

#Region "Reset"

	''' <summary>
	''' Resets all the properties to their default values.
	''' </summary>
	''' <remarks>
	''' <seealso cref="UltraGridColumn"/>
	''' </remarks>
	<EditorBrowsable(EditorBrowsableState.Advanced)> _
	Public Sub Reset()
		Me.ResetCellActivation()
		Me.ResetAutoEdit()
		Me.ResetAutoSizeEdit()
		Me.ResetButtonDisplayStyle()
		Me.ResetCase()
		Me.ResetCellAppearance()
		Me.ResetCellMultiLine()
		Me.ResetColSpan()
		Me.ResetDataType()
		Me.ResetFieldLen()
		Me.ResetHeader()
		Me.ResetHidden()
		Me.ResetLevel()
		Me.ResetLockedWidth()
		Me.ResetMaskClipMode()
		Me.ResetMaskDataMode()
		Me.ResetMaskDisplayMode()
		Me.ResetMaskInput()
		Me.ResetMaxWidth()
		Me.ResetMinWidth()
		Me.ResetNullable()
		Me.ResetPromptChar()
		Me.ResetProportionalResize()
		Me.ResetSortIndicator()
		Me.ResetStyle()
		Me.ResetTabStop()
		Me.ResetValueList()
		Me.ResetVertScrollBar()
		Me.ResetWidth()
		Me.ResetFormat()
		Me.ResetAllowGroupBy()
		Me.ResetIsGroupByColumn()
		Me.ResetMaskListeralsAppearance()
		Me.ResetHiddenWhenGroupBy()
		Me.ResetNullText()
		Me.ResetMinValue()
		Me.ResetMaxValue()
		Me.ResetAllowRowFiltering()
		Me.ResetAllowRowSummaries()
		Me.ResetEditor()
		Me.ResetEditorControl()
		Me.ResetRowLayoutColumnInfo()
		Me.ResetCellDisplayStyle()
		Me.ResetDefaultCellValue()
		Me.ResetUseEditorMaskSettings()
		Me.ResetShowInkButton()
	End Sub 'Reset

#End Region 'Reset

#Region "Band"

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
	LocalizedCategory("LC_Default"), _
	Browsable(False)> _
	Public ReadOnly Property Band() As UltraGridBand
		Get
			Return Me._band
		End Get
	End Property

#End Region 'Band

#Region "Hidden"

	<LocalizedCategory("LC_Appearance"), _
	LocalizedDescription("LD_AppearanceCache_P_Hidden")> _
	Public Property Hidden() As Boolean
		Get

			' Make chaptered columns always hidden since we never show chaptered columns in
			' any of the view styles.
			'
			If Me.IsChaptered Then
				' This wins over every other rule, including the group-by rules below and
				' _hidden.
				Return True
			End If

			If Nothing IsNot Me._band AndAlso Me.IsGroupByColumn AndAlso ViewStyleBand.OutlookGroupBy = Me.Band.Layout.ViewStyleBand Then

				Dim resolvedHiddenWhenGroupBy As Boolean = False
				Select Case Me._hiddenWhenGroupBy
					Case DefaultableBoolean.True
						resolvedHiddenWhenGroupBy = True
					Case DefaultableBoolean.False
						resolvedHiddenWhenGroupBy = False
					Case Else
						' Default defers to the band's GroupByColumnsHidden setting.
						resolvedHiddenWhenGroupBy = DefaultableBoolean.True = Me.Band.GroupByColumnsHiddenResolved
				End Select

				If resolvedHiddenWhenGroupBy Then
					' The last group-by column stays visible when the band reports no other
					' visible column, so the band is never left with no columns at all.
					If Me Is Me._band.SortedColumns.LastGroupByColumn AndAlso Not Me._band.Columns.AreThereAnyOtherVisibleColumns(Me) Then
						Return False
					Else
						Return True
					End If
				End If

			End If

			Return Me._hidden
		End Get
		Set(ByVal Value As Boolean)
			If Me._hidden <> Value Then

				' Make chaptered columns always hidden since we never show chaptered columns in
				' any of the view styles.
				'
				If Me.IsChaptered AndAlso Not Value Then
					' A chaptered column can be hidden but never shown. The check runs only
					' when the value actually changes.
					Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LE_NotSupportedException_65"))
				End If

				' When changing the hidden property, dirty the row layout cached info so that
				' the cells get positioned properly or get neatly hidden.
				' 
				Me._hidden = Value

				Dim resolvedBand As UltraGridBand = Me.Band
				' The row layout cache is dirtied only when row layout is in use. The fixed
				' headers version below is bumped whenever there is a band.
				If Nothing IsNot resolvedBand AndAlso resolvedBand.UseRowLayoutResolved Then
					resolvedBand.DirtyRowLayoutCachedInfo()
				End If

				If Nothing IsNot Me.Band Then
					Me.Band.BumpFixedHeadersVerifyVersion()
				End If

				MyBase.NotifyPropChange(PropertyIds.Hidden, Nothing)

			End If
		End Set
	End Property

	<EditorBrowsable(EditorBrowsableState.Advanced)> _
	Public Sub ResetHidden()
		Me._hidden = False
		MyBase.NotifyPropChange(PropertyIds.Hidden, Nothing)
	End Sub 'ResetHidden

#End Region 'Hidden

#Region "HiddenWhenGroupBy"

	<LocalizedDescription("LD_AppearanceCache_P_HiddenWhenGroupBy"), _
		LocalizedCategory("LC_Display")> _
	Public Property HiddenWhenGroupBy() As DefaultableBoolean
		Get
			Return Me._hiddenWhenGroupBy
		End Get
		Set(ByVal Value As DefaultableBoolean)
			If Me._hiddenWhenGroupBy <> Value Then
				' The enum is validated only when the value changes, so assigning the current
				' value never throws.
				If Not [Enum].IsDefined(GetType(DefaultableBoolean), Value) Then
					Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_66"))
				Else
					Me._hiddenWhenGroupBy = Value

					' When changing a column's hidden property update version number of the column headers.
					'
					If Nothing IsNot Me.Band Then
						Me.Band.BumpFixedHeadersVerifyVersion()
					End If

					MyBase.NotifyPropChange(PropertyIds.HiddenWhenGroupBy, Nothing)
				End If
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeHiddenWhenGroupBy() As Boolean
		Return Me._hiddenWhenGroupBy <> DefaultableBoolean.Default
	End Function

	Public Sub ResetHiddenWhenGroupBy()
		Me.HiddenWhenGroupBy = DefaultableBoolean.Default
	End Sub
#End Region 'HiddenWhenGroupBy

#Region "Header"

	<LocalizedCategory("LC_Default"), _
	LocalizedDescription("LD_AppearanceCache_P_Header"), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
	Public ReadOnly Property Header() As ColumnHeader
		Get
			' The header is created on first access and hooked for change notification. Use
			' IsHeaderAllocated to test for it without creating one.
			If Nothing Is Me._header Then
				Me._header = New ColumnHeader(Me)
				AddHandler Me._header.SubObjectPropChanged, AddressOf MyBase.SubObjectPropChangeHandler
			End If

			Return Me._header
		End Get
	End Property

	Friend ReadOnly Property IsHeaderAllocated() As Boolean
		Get
			Return Not Nothing Is Me._header
		End Get
	End Property

	Protected Function ShouldSerializeHeader() As Boolean
		' This avoids creating a header just to ask whether it needs saving.
		Return Nothing IsNot Me._header AndAlso Me._header.ShouldSerialize()
	End Function

	<EditorBrowsable(EditorBrowsableState.Advanced)> _
	Public Sub ResetHeader()
		' Nothing is created here. An unallocated header already has default settings.
		If Nothing IsNot Me._header Then
			Me._header.Reset()
		End If
	End Sub

#End Region 'Header

#Region "Width"

	''' <summary>
	''' Resolved cell width based on the style and the data type of the column.
	''' </summary>
	Friend ReadOnly Property CellWidthDefault() As Integer
		Get
			Me._band.ValidateColumnCardFontCache()

			' Only the unclamped width is cached, so later MinWidth or MaxWidth changes apply
			' here without measuring again. A value of 0 or less counts as not cached.
			If Me.cachedCellWidthDefault > 0 Then
				If Me.minWidth > 0 AndAlso Me.cachedCellWidthDefault < Me.minWidth Then
					Return Me.minWidth
				End If
				If Me.maxWidth > 0 AndAlso Me.cachedCellWidthDefault > Me.maxWidth Then
					Return Me.maxWidth
				End If
				Return Me.cachedCellWidthDefault
			End If

			' Without a grid nothing can be measured, so 100 is returned and nothing is
			' cached. The next call tries again.
			If Me.Layout.Grid Is Nothing Then
				Return 100
			End If

			Dim appData As New AppearanceData
			' The same flag value and IsCellOnly context are used in VerifyCardLabelSizeCache
			' and CardCellHeight. Change all three together, or the cached widths and heights
			' will be measured with different fonts.
			Dim flag As AppearancePropFlags = CType(65011720L, AppearancePropFlags)

			Dim resolveContext As New ResolveAppearanceContext(GetType(UltraGridCell), _
																flag)
			' Since this method calculates default cell width of a column which then gets
			' used as preferred logical column width, having this not take into account
			' active appearance and active row is not a big deal. Therefore, set the
			' IsCellOnly property to true.
			'
			resolveContext.IsCellOnly = True

			Me.ResolveAppearance(appData, resolveContext)

			Dim text As String = Nothing
			' The sample text is only measured, never shown. DataType is compared to exact
			' types, so nullable value types and any unlisted type fall through to "WWWg".
			If Me.DataType Is GetType(String) Then
				text = "One sample string"
			ElseIf Me.DataType Is GetType(Date) Then
				text = "23_23_2002"
			ElseIf Me.DataType Is GetType(Boolean) Then
				text = "false"
			ElseIf Me.DataType Is GetType(Integer) OrElse _
				 Me.DataType Is GetType(Single) OrElse _
				 Me.DataType Is GetType(UInteger) Then
				' this can need a lot more than just 5 characters 
				' for a float or integer
				text = "3,456,789"

			ElseIf Me.DataType Is GetType(Long) OrElse _
				 Me.DataType Is GetType(ULong) OrElse _
				 Me.DataType Is GetType(Double) OrElse GetType(Decimal) Is Me.DataType Then

				' this can need a lot more than just 5 characters 
				' for a float or integer
				text = "1,123,456,789"

			ElseIf Me.DataType Is GetType(Short) OrElse _
				Me.DataType Is GetType(UShort) Then
				text = "-13,456"
			ElseIf Me.DataType Is GetType(Byte) OrElse _
				Me.DataType Is GetType(SByte) OrElse _
				Me.DataType Is GetType(Char) Then
				text = "W"
			ElseIf Me.DataType Is GetType(Guid) Then
				text = "{C0E65F47-F307-41d7-ADB3-04CA00C01F10}"
			ElseIf GetType(System.Drawing.Color) Is Me.DataType Then
				text = "(255, 255, 255)"
			Else
				text = "WWWg"
			End If
			Dim borderThickness As Integer = Me.Layout.GetBorderThickness(Me._band.BorderStyleCellResolved)
			' For example, a sample 60 pixels wide with border 1, padding 2 and spacing 0
			' gives 60 + 2 * (1 + 2 + 0) = 66.
			Me.cachedCellWidthDefault = Me.Layout.CalculateFontSize(appData, text).Width + _
				2 * (borderThickness + _
					Me._band.CellPaddingResolved + _
					 Me._band.CellSpacingResolved)

			' We need to add the size of the drop down button in the case of DropDown , DropDownList and DropDownValidate columns
			Select Case Me.GetStyleResolved(Nothing)
				Case ColumnStyle.EditButton, ColumnStyle.DropDown, ColumnStyle.DropDownList, ColumnStyle.DropDownValidate, ColumnStyle.DropDownCalendar
					' Button styles add the system scroll bar width plus 3. With a 17-pixel
					' scroll bar the 66 above becomes 86.
					Me.cachedCellWidthDefault += _
						System.Windows.Forms.SystemInformation.VerticalScrollBarWidth + 3
			End Select

			' Take into account the border when computing the optimal width for a column.
			' 
			If Not Me.Layout.Grid Is Nothing AndAlso TypeOf Me.Layout.Grid Is UltraGrid AndAlso _
				Not Me.Layout.Grid.ControlForGridDisplay Is Nothing AndAlso _
				Me.Layout.Grid.ControlForGridDisplay.Created AndAlso _
				Me.Layout.Grid.ControlForGridDisplay.IsHandleCreated Then
				' Unlike the Min/Max clamp, this cap is stored in the cache. It keeps the
				' default no wider than the grid's client area minus both outer borders, and
				' it applies only once the display control's handle exists.
				Me.cachedCellWidthDefault = Math.Min(Me.cachedCellWidthDefault, _
					Me.Layout.Grid.ControlForGridDisplay.ClientRectangle.Width - _
					2 * Me.Layout.GetBorderThickness(Me.Layout.BorderStyleResolved))
			End If

			If Me.minWidth > 0 AndAlso Me.cachedCellWidthDefault < Me.minWidth Then
				Return Me.minWidth
			End If
			If Me.maxWidth > 0 AndAlso Me.cachedCellWidthDefault > Me.maxWidth Then
				Return Me.maxWidth
			End If
			Return Me.cachedCellWidthDefault
		End Get
	End Property

	''' <summary>
	''' Gets or sets the width of the column.
	''' </summary>
	<LocalizedDescription("LD_AppearanceCache_P_Width"), _
	LocalizedCategory("LC_Appearance")> _
	Public Property Width() As Integer
		Get
			' When row layout is being used, we are not allowing the user to synchronize the 
			' width of the columns, therefore, don't waste time enumerating the 
			' synchronization list.
			'
			If Nothing Is Me.Band OrElse Not Me.Band.UseRowLayoutResolved Then
				' A positive synchronized width overrides the column's own width, except under
				' row layout.
				If Me.synchronizedWidth > 0 Then
					Return Me.synchronizedWidth
				End If
			End If

			' If the width is less than 1, than return the logical default column width which
			' is controlled by ColWidth property under the Override.
			'
			If Me._width < 1 AndAlso Not Me._band Is Nothing Then
				If Me.Band.ColWidthResolved > 0 Then
					Return Me.Band.ColWidthResolved
				Else
					' For example, a 50-pixel label gives 54, and against a 66-pixel cell
					' default the result is 66.
					Return Math.Max(Me.CardLabelSize.Width + 4, Me.CellWidthDefault)
				End If
			End If

			Return Me._width
		End Get
		Set(ByVal Value As Integer)

			If value < 0 Then
				Throw New ArgumentOutOfRangeException(Infragistics.Shared.SR.GetString("LE_ArgumentOutOfRangeException_67"), _
					value, _
					Infragistics.Shared.SR.GetString("LE_ArgumentOutOfRangeException_310"))
			End If

			' Don't allow setting the width of a chaptered column.
			'
			If Me.IsChaptered Then
				' Setting the width of a chaptered column is silently ignored and raises no
				' exception.
				Return
			End If

			If Nothing IsNot Me.Band AndAlso Nothing IsNot Me.Band.Layout Then

				' Once the column is attached to a laid-out band, SetWidth handles the change.
				' The direct assignment below runs only for a column with no band or no
				' layout.
				Me.SetWidth(value, False, True, True, True, True)
				Return

			End If

			If Me._width = value Then
				Return
			End If

			Me._width = value

			MyBase.NotifyPropChange(PropertyIds.Width, Nothing)

		End Set
	End Property

#End Region 'Width

#Region "ShouldSerializeWidth/ResetWidth"

	Protected Function ShouldSerializeWidth() As Boolean
		' Only a positive width is saved. 0 means unset, and Width then falls back to the band
		' or computed defaults.
		Return Me._width > 0
	End Function 'ShouldSerializeWidth

	<EditorBrowsable(EditorBrowsableState.Advanced)> _
	Public Sub ResetWidth()
		Me._width = 0
	End Sub 'ResetWidth

#End Region 'ShouldSerializeWidth/ResetWidth

#Region "Extent"

	''' <summary>
	''' Returns the same value as <see cref="UltraGridColumn.Width"/>.
	''' </summary>
	''' <seealso cref="UltraGridColumn.Width"/>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
	Browsable(False), _
	LocalizedDescription("LD_AppearanceCache_P_Extent")> _
	Public ReadOnly Property Extent() As Integer
		Get
			Return Me.Width
		End Get
	End Property 'Extent

#End Region 'Extent

#Region "Other Properties"

	Private Sub VerifyCardLabelSizeCache()
		_band.ValidateColumnCardFontCache()
		' Size.Empty marks the cache as not computed. If there is no grid, it stays Empty and
		' is retried on the next call.
		If Not Me.cachedCardLabelSize.IsEmpty Then
			Return
		End If

		If Me.Layout.Grid Is Nothing Then Exit Sub

		Dim appData As New AppearanceData
		Dim flag As AppearancePropFlags = CType(65011720L, AppearancePropFlags)

		Dim resolveContext As New ResolveAppearanceContext(GetType(UltraGridCell), _
															flag)
		resolveContext.IsCellOnly = True

		Me.ResolveAppearance(appData, resolveContext)

		Dim text As String = Me.Header.Caption

		If text Is Nothing OrElse text.Length < 1 Then
			text = "Wg"
		End If

		Me.cachedCardLabelSize = Me.Layout.CalculateFontSize(appData, text)

		' Room for the sort indicator is always reserved, whether or not the column is sorted.
		Me.cachedCardLabelSize.Width += SortIndicatorUIElement.SORTIND_WIDTH
	End Sub 'VerifyCardLabelSizeCache

	''' <summary>
	''' Returns the preferred label size of the column.
	''' </summary>
	Friend ReadOnly Property CardLabelSize() As System.Drawing.Size
		Get

			VerifyCardLabelSizeCache()

			' Size is a structure, so the button widths added below change only this copy. The
			' cached label size stays the bare caption plus sort indicator.
			Dim preferredSize As System.Drawing.Size = Me.cachedCardLabelSize

			' account for room for the swap dropdown button
			If Not Me.Header Is Nothing Then
				' These widths are added on every call instead of being cached, so changes to
				' header settings take effect without clearing the font cache.
				If Me.Header.AllowSwapping Then
					preferredSize.Width += SwapButtonUIElement.SWAP_DROPDOWN_BUTTON_WIDTH
				End If

				' we provide room for the filter button
				If Me.Header.AllowRowFiltering Then
					preferredSize.Width += FilterDropDownButtonUIElement.FILTER_DROPDOWN_BUTTON_WIDTH
				End If

				' we provide room for the row summaries button
				If Me.Header.AllowRowSummaries Then
					preferredSize.Width += RowSummariesButtonUIElement.ROW_SUMMARIES_BUTTON_WIDTH
				End If

				If Me.Band.UseFixedHeaders AndAlso FixedHeaderIndicator.None <> Me.Header.FixedHeaderIndicatorResolved Then
					preferredSize.Width += FixedHeaderIndicatorUIElement.FIXED_HEADER_INDICATOR_BUTTON_WIDTH
				End If
			End If

			Return preferredSize
		End Get
	End Property

	''' <summary>
	''' Returns the cell height when using card view
	''' </summary>
	Friend ReadOnly Property CardCellHeight() As Integer
		Get
			Me.VerifyCardLabelSizeCache()

			Dim borderStyle As UIElementBorderStyle = Me.Band.BorderStyleCellResolved
			Dim padding As Integer = Me._band.CellPaddingResolved
			Dim spacing As Integer = Me._band.CellSpacingResolved

			Dim borderThickness As Integer = Me.Band.Layout.GetBorderThickness(borderStyle)

			' When row layout is being used, columns can be of different heights. Therefore
			' use the font height for the column.
			If Not Me.Layout Is Nothing AndAlso Me.Band.UseRowLayoutResolved Then
				Dim appData As New AppearanceData
				Dim flag As AppearancePropFlags = CType(65011720L, AppearancePropFlags)

				Dim resolveContext As New ResolveAppearanceContext(GetType(UltraGridCell), _
																	flag)
				resolveContext.IsCellOnly = True

				Me.ResolveAppearance(appData, resolveContext)

				' For example, a 13-pixel font with border 1, padding 1 and spacing 0 gives 13
				' + 2 * 2 = 17.
				Return Me.Layout.CalculateFontHeight(appData) + 2 * (borderThickness + padding + spacing)
			End If

			' The band's default label height is a floor. With the 17 above and a band default
			' of 20, the result is 20.
			Return Math.Max(Me._band.CardLabelHeightDefault, Me.cachedCardLabelSize.Height + 2 * (borderThickness + padding + spacing))

		End Get
	End Property

	' Cached flag indicating if the column is chaptered or not.
	'
	Private cachedIsChaptered As Boolean = False

	''' <summary>
	''' Returns true if this column holds a child list rather than a simple value.
	''' </summary>
	<System.ComponentModel.BrowsableAttribute(False)> _
	Public ReadOnly Property IsChaptered() As Boolean
		Get

			' This is set only by InitPropertyDescriptor. An unbound column is never
			' chaptered.
			Return Me.cachedIsChaptered

		End Get
	End Property

#End Region 'Other Properties

#Region "InitPropertyDescriptor"

	Friend Sub InitPropertyDescriptor( _
		ByVal propertyDescriptor As PropertyDescriptor, _
		ByVal oldBands() As UltraGridBand)

		Me._propertyDescriptor = propertyDescriptor

		' We should mark a column as hidden if it has BrowsableAttribute of No.
		' Also if the propertyDescriptor is not browsable then always mark the
		' column as hidden.
		'
		If Nothing IsNot Me._propertyDescriptor AndAlso _
			Nothing IsNot Me._propertyDescriptor.Attributes AndAlso _
			Me._propertyDescriptor.Attributes.Contains(System.ComponentModel.BrowsableAttribute.No) Then
			Me._hidden = True
		End If

		' Binding can hide a column but never unhides one that was already hidden.
		If Not Me._hidden AndAlso (Nothing IsNot Me._propertyDescriptor AndAlso Not Me._propertyDescriptor.IsBrowsable) Then
			Me._hidden = True
		End If

		' If the property descriptor is of IList type then the column is chaptered and
		' a child band gets created for it below.
		'
		Me.cachedIsChaptered = Nothing IsNot Me._propertyDescriptor AndAlso GetType(IList).IsAssignableFrom(Me._propertyDescriptor.PropertyType) AndAlso Not GetType(Array).IsAssignableFrom(Me._propertyDescriptor.PropertyType)

		' The image check stays on for a null descriptor, a ValuePropertyDescriptor, or a
		' property typed as Object, Image or an Image subclass. Any other type turns it off.
		Me.shouldCheckForImageCellValue = True
		If Nothing IsNot Me._propertyDescriptor AndAlso Not TypeOf Me._propertyDescriptor Is ValuePropertyDescriptor Then
			Dim propType As Type = Me._propertyDescriptor.PropertyType
			If GetType(Object) IsNot propType AndAlso GetType(System.Drawing.Image) IsNot propType AndAlso Not propType.IsSubclassOf(GetType(System.Drawing.Image)) Then
				Me.shouldCheckForImageCellValue = False
			End If
		End If

		Me.bound = True

		' Arrays implement IList but were excluded above, so an array property stays a plain
		' value column.
		If Me.IsChaptered Then
			Me._dataType = GetType(ChapteredColumnType)

			Dim maxBandDepth As Integer = UltraGridBand.MAX_BAND_DEPTH
			If Nothing IsNot Me.Band.Layout Then
				maxBandDepth = Me.Band.Layout.MaxBandDepthEnforced
			End If

			' A child band is created only below the enforced depth. With a maximum of 100,
			' bands at levels 0 through 98 get children.
			If Me.Band.HierarchicalLevel < maxBandDepth - 1 Then
				' Any exception while binding the child list or adding the band is swallowed,
				' so the column is still marked chaptered and the parent continues.
				Try
					Dim dataMember As String
					' The data member is a dotted path from the root list. For example, a root
					' band gives "Orders", and a band bound to "Orders" gives "Orders.Items".
					If Me.Band.DataMember Is Nothing OrElse Me.Band.DataMember.Length < 1 Then
						dataMember = Me._propertyDescriptor.Name
					Else
						dataMember = Me.Band.DataMember & "." & Me._propertyDescriptor.Name
					End If
					Dim bindingManager As System.Windows.Forms.BindingManagerBase = _
						Me.Band.Layout.Grid.BindingContext(Me.Band.Layout.Grid.DataSource, dataMember)

					' The child band is added before its list manager is set up, and it
					' receives the old bands so earlier band settings can be matched.
					Dim childBand As UltraGridBand = Me.Band.Layout.Bands.InternalAdd(Me.Band, Me, oldBands)
					childBand.InitListManager(bindingManager, dataMember, oldBands)
				Catch
				End Try
			End If
		Else
			' For a non-chaptered column, DataType follows the bound property's type.
			If Nothing IsNot Me._propertyDescriptor Then
				Me._dataType = Me._propertyDescriptor.PropertyType
			End If
		End If
	End Sub 'InitPropertyDescriptor

#End Region 'InitPropertyDescriptor

	' Keep a cache of rows with the same version and the same cell appearance.
	'
	Private cellAppearanceCacheSequence As Integer = 0

	''' <summary>
	''' This is compared with Layout.DrawSequence. A mismatch means the matching cache belongs
	''' to an earlier draw pass.
	''' </summary>
	Private selectedCellAppearanceCacheSequence As Integer = 0

	Friend Function GetCachedCellAppearance(ByVal selected As Boolean, _
											ByRef appData As AppearanceData, _
											ByRef context As ResolveAppearanceContext) As Boolean
		' Only attempt to draw from the cache if we are currently drawing.
		' Also, don't proceed if any props are requested that aren't cacheable.
		'
		If Not Me.Layout.IsDrawing OrElse _
				(CLng(context.UnresolvedProps) And 68719476736L) <> 0L Then
			Return False
		End If

		If selected Then
			' The cache is valid only for the draw pass that stored it. A new
			' Layout.DrawSequence invalidates it without any explicit clearing.
			If Me.selectedCellAppearanceCacheSequence <> Me.Layout.DrawSequence Then
				Return False
			End If

			' Only when UnresolvedProps equals exactly this value is the cached data copied
			' whole and every prop marked resolved. Any other request merges just the
			' still-unresolved props into what the caller already has.
			If CLng(context.UnresolvedProps) = 17179869183L Then
				appData = Me.selectedCellAppearanceCache.data
				context.UnresolvedProps = CType(0L, AppearancePropFlags)
			Else
				AppearanceData.Merge(appData, Me.selectedCellAppearanceCache.data, context.UnresolvedProps)
			End If
		Else
			If Me.cellAppearanceCacheSequence <> Me.Layout.DrawSequence Then
				Return False
			End If

			If CLng(context.UnresolvedProps) = 17179869183L Then
				appData = Me.cellAppearanceCache.data
				context.UnresolvedProps = CType(0L, AppearancePropFlags)
			Else
				AppearanceData.Merge(appData, Me.cellAppearanceCache.data, context.UnresolvedProps)
			End If
		End If

		Return True
	End Function

	''' <summary>
	''' Stamping the current DrawSequence is what makes the cache readable in
	''' GetCachedCellAppearance. Outside drawing nothing is stored.
	''' </summary>
	Friend Sub SetCachedCellAppearance(ByVal selected As Boolean, ByRef appData As AppearanceData)
		' Only cache the data if we are within the draw range.
		'
		If Not Me.Layout.IsDrawing Then
			Return
		End If

		' Selected and unselected cells are cached separately because their appearances
		' resolve differently.
		If selected Then
			If Me.selectedCellAppearanceCache Is Nothing Then
				Me.selectedCellAppearanceCache = New AppearanceCache
			End If

			Me.selectedCellAppearanceCache.data = appData
			Me.selectedCellAppearanceCacheSequence = Me.Layout.DrawSequence
		Else
			If Me.cellAppearanceCache Is Nothing Then
				Me.cellAppearanceCache = New AppearanceCache
			End If

			Me.cellAppearanceCache.data = appData
			Me.cellAppearanceCacheSequence = Me.Layout.DrawSequence
		End If
	End Sub

	Friend Sub ClearDrawCache()
		Me.cellAppearanceCache = Nothing
		Me.selectedCellAppearanceCache = Nothing
	End Sub

	Friend Sub ClearFontCache()
		' Empty and 0 are the "not computed" markers that VerifyCardLabelSizeCache and
		' CellWidthDefault test for.
		Me.cachedCardLabelSize = System.Drawing.Size.Empty
		Me.cachedCellWidthDefault = 0

		If Not Me._band Is Nothing AndAlso Not Me._band.Layout Is Nothing AndAlso Not Me._band.Layout.ColScrollRegions Is Nothing Then
			' Default widths and label sizes feed column metrics, so the grid element and
			' scroll region metrics are dirtied to pick up the new measurements.
			Me.Band.Layout.DirtyGridElement(True)
			Me._band.Layout.ColScrollRegions.DirtyMetrics()
		End If
	End Sub

#Region "Private variables"
	Private _propertyDescriptor As PropertyDescriptor = Nothing

	'The following variables store the layout information
	Private index As Integer = 0
	''' <summary>
	''' Values below 1 mean unset, and Width then returns a default instead.
	''' </summary>
	Friend _width As Integer = 0
	Friend hasWidthSet As Boolean = False
	Private level As Integer = 0
	Private comparer As IComparer = Nothing
	Private groupByEvaluator As IGroupByEvaluator = Nothing
	Private format As String = Nothing
	Private formatInfo As IFormatProvider = Nothing

	Private activation As Activation = Infragistics.Win.UltraWinGrid.Activation.AllowEdit

	Private autoSizeEdit As DefaultableBoolean = DefaultableBoolean.Default

	Private _buttonDisplayStyle As ButtonDisplayStyle = UltraWinGrid.ButtonDisplayStyle.OnMouseEnter

	Private textcase As [Case] = UltraWinGrid.Case.Unchanged

	Private cellMultiLine As DefaultableBoolean = DefaultableBoolean.Default

	Private _dataType As Type = GetType(String)
	Private maskClipMode As MaskMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw

	Private maskDataMode As MaskMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw

	Private maskDisplayMode As MaskMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw

	' Instead of parsing the mask everytime, we keep track of the cached ParsedMask.
	'
	Private _parsedMask As ParsedMask = Nothing

	Private _nullable As Nullable = Infragistics.Win.UltraWinGrid.Nullable.Automatic
	Private _hiddenWhenGroupBy As DefaultableBoolean = DefaultableBoolean.Default

	Private style As ColumnStyle = ColumnStyle.Default

	Private tabStop As Boolean = True

	Private _sortIndicator As SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.None

	Private _isGroupByColumn As Boolean = False

	' Cache for the IsGroupByColumn
	'
	Private tempIsGroupByColumn As Boolean = False
	Private groupByHierarchyVersion As Integer = 0

	Private allowGroupBy As DefaultableBoolean = DefaultableBoolean.Default
	Private promptChar As Char = DEFAULT_PROMPT_CHAR
	Private padChar As Char = DEFAULT_PAD_CHAR
	''' <summary>
	''' 0 means no minimum here and no maximum on the next line.
	''' </summary>
	Private minWidth As Integer = 0
	Private maxWidth As Integer = 0
	Private colSpan As Short = 1
	Private fieldLen As Integer = 0
	Private widthDuringDrag As Integer = 0
	Private relativeOrigin As Integer = 0
	Private autoEdit As Boolean = False

	Private proportionalResize As Boolean = False
	Private lockedWidth As Boolean = False
	Private vertScrollBar As Boolean = False
	''' <summary>
	''' This is set by InitPropertyDescriptor, or by Initialize when the unbound position is
	''' negative.
	''' </summary>
	Private bound As Boolean = False
	Private firstItemInLevel As Boolean = False
	Private lastItemInLevel As Boolean = False
	Private cellAppearanceHolder As AppearanceHolder = Nothing

	Private cellButtonAppearanceHolder As AppearanceHolder = Nothing

	Private maskListeralsAppearanceHolder As AppearanceHolder = Nothing

	Private group As UltraGridGroup = Nothing

	' Value lists
	'
	Private valuelist As IValueList = Nothing

	Private _hidden As Boolean = False
	Private _header As ColumnHeader = Nothing
	Private prevLinkedColumn As UltraGridColumn = Nothing
	Private nextLinkedColumn As UltraGridColumn = Nothing
	Friend isSynchronized As Boolean = False
	''' <summary>
	''' When positive, this overrides _width in the Width getter outside row layout.
	''' </summary>
	Friend synchronizedWidth As Integer = 0
	Private valueListId As Integer = 0
	Private valueListControlName As String = Nothing

	' Value to cache the column's relative position to other unbound columns
	Private unboundRelativePosition As Integer = 0
	Private _sortIndex As Integer = -1
	Private _groupId As Integer = 0

	Private _indexInGroup As Integer = -1

	' Cached card label size
	Private cachedCardLabelSize As System.Drawing.Size = System.Drawing.Size.Empty
	Private cachedCellWidthDefault As Integer = 0
	Private nullText As String = Nothing

	' for row filtering
	Private _allowRowFiltering As DefaultableBoolean = DefaultableBoolean.Default

	Private _allowRowSummaries As AllowRowSummaries = Infragistics.Win.UltraWinGrid.AllowRowSummaries.Default

	' The following two members hold on to all the editing/
	' embedding related information.
	Private editorOwnerInfo As EmbeddableEditorOwnerInfo = Nothing
	Private embeddableEditor As EmbeddableEditorBase = Nothing

	Private editorControl As System.Windows.Forms.Control = Nothing

	' This member var stores the last non-null embedded editor
	Private lastEmbeddableEditor As EmbeddableEditorBase = Nothing

	' This object will be used to store the default editor with combo...
	Private defaultEditorWithCombo As EditorWithCombo = Nothing
	Private defaultEditorDirtyFlag As Boolean = True

	' Used to track the version numbers...
	Friend verifyEditorVersionNumber As Integer = 0

	Private minValue As Object = Nothing
	Private maxValue As Object = Nothing

	Private editorControlName As String = Nothing

	Private cellChildElementsCacheVersion As Integer = 0

	Private _rowLayoutColumnInfo As RowLayoutColumnInfo = Nothing

	' Whether cells of this column may contain an image.
	'
	Private shouldCheckForImageCellValue As Boolean = True

	Private useEditorMaskSettings As Boolean = False

	' Keep a cache of rows with the same version and the same cell appearance.
	'
	Private cellAppearanceCache As AppearanceCache = Nothing
	Private selectedCellAppearanceCache As AppearanceCache = Nothing

	Private verifiedGrandVersion_CellDisplayStyle As Integer = 0
	Private cachedColumnCellDisplayStyle As CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.Default

#End Region 'Private variables

End Class 'UltraGridColumn
