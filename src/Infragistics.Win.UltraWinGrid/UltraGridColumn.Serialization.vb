' Decides how a header click affects a column's sort indicator, and saves and restores the
' column's settings through .NET binary serialization. ClickSortIndicator chooses between three
' outcomes: toggling group-by expansion, ignoring the click, or cycling the sort direction and
' passing the result to the band. GetObjectData writes each setting under a fixed string name, and
' only when its ShouldSerialize check passes. The protected constructor first puts every field at
' its default, then calls Reset, and then applies the stored entries by matching those same names.
' Value lists and editor controls are written as names or ids rather than as objects, except for a
' ValueList that is not held by the layout.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.Serialization

Imports Infragistics.Win
Imports Infragistics.Shared.Serialization

Partial Public Class UltraGridColumn
	Inherits Infragistics.Shared.KeyedSubObjectBase
	Implements System.Runtime.Serialization.ISerializable, IValueListsCollectionProvider, Infragistics.Win.Layout.ILayoutItem, Infragistics.Win.Layout.IGridBagConstraint

#Region "Public Properties"

#Region "ClickSortIndicator"

	''' <summary>
	''' Toggles the sort indicator when the user clicks on the column's Header.
	''' </summary>
	''' <remarks>Returns true/false indicating whether or not the indicator was changed</remarks>
	Friend Function ClickSortIndicator() As Boolean

		' if the column has a group by button in its header and it's
		' clicked, toggle the expansion state of the band
		'
		If _sortIndicator <> Infragistics.Win.UltraWinGrid.SortIndicator.None AndAlso _
			Me.IsGroupByColumn Then
			' For a group-by column that already has a sort direction, the click is used for
			' group-by expansion. The sort direction is left untouched, and True is returned at
			' once.
			Me.ClickGroupByButton()
			Return True
		End If

		' If the headerClickAction is not one of the sort actions.. return false
		'

		Dim resetPreviousSort As Boolean = True

		' In SortMulti mode, holding Shift keeps the band's other sorted columns, so columns can
		' be added one by one. SortSingle always replaces any previous sort. In both modes a
		' Disabled indicator consumes the click without changing anything.
		Select Case Me.band.HeaderClickActionResolved
			Case HeaderClickAction.SortMulti
				If (Control.ModifierKeys And Keys.Shift) <> 0 Then
					resetPreviousSort = False
				End If

				If Me.Header.SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Disabled Then
					Return True
				End If

			Case HeaderClickAction.SortSingle
				If Me.Header.SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Disabled Then
					Return True
				End If

			Case Else
				Return False
		End Select

		' toggle the sort indicator
		'
		Dim newSortIndicator As Infragistics.Win.UltraWinGrid.SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.None

		' Cycles the current direction: None becomes Ascending, and Ascending becomes Descending.
		' Descending becomes None only at design time and becomes Ascending at run time, so at run
		' time a sorted column cannot be unsorted by clicking. Any other value leaves
		' newSortIndicator at None.
		Select Case Me._header.SortIndicator
			Case Infragistics.Win.UltraWinGrid.SortIndicator.Ascending
				newSortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Descending

			Case Infragistics.Win.UltraWinGrid.SortIndicator.None
				newSortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending

			Case Infragistics.Win.UltraWinGrid.SortIndicator.Descending
				If Me.Layout.Grid.DesignMode Then
					newSortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.None
				Else
					newSortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending
				End If
		End Select

		' For example, at run time, a SortMulti click with Shift held on a Descending column
		' passes Ascending with resetPreviousSort False. The column's direction flips and the
		' other sorted columns stay as they are.
		Me.band.SetSortedColumn(Me, newSortIndicator, resetPreviousSort)

		Return True
	End Function

#End Region ' ClickSortIndicator

#End Region

#Region "Private Methods"

#Region "ISerializable Members"
	''' <summary>
	''' Each entry name written here must match a Case label in the deserialization constructor
	''' below, or that value is silently dropped when read back. Settings whose ShouldSerialize
	''' check fails are left out entirely, and the constructor's defaults stand in for them.
	''' </summary>
	Private Sub ISerializable_GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

		' CellActivation
		'
		If Me.ShouldSerializeCellActivation() Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "CellActivation", Me.CellActivation)
		End If

		' AutoEdit
		'
		If Me.ShouldSerializeAutoEdit() Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "AutoEdit", Me.AutoEdit)
		End If

		' AutoSizeEdit
		'
		If Me.ShouldSerializeAutoSizeEdit() Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "AutoSizeEdit", Me.AutoSizeEdit)
		End If

		'ButtonDisplayStyle
		If Me.ShouldSerializeButtonDisplayStyle Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "ButtonDisplayStyle", Me.ButtonDisplayStyle)
		End If

		' Case
		'
		If Me.ShouldSerializeCase Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "Case", Me.[Case])
		End If

		' CellAppearance
		'
		If Me.ShouldSerializeCellAppearance Then
			' The holder is written rather than a resolved appearance. The constructor reads it
			' back as an AppearanceHolder and reattaches its change handler.
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "CellAppearanceHolder", Me.cellAppearanceHolder)
		End If

		' CellMultiLine
		'
		If Me.ShouldSerializeCellMultiLine Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "CellMultiLine", Me.CellMultiLine)
		End If

		' ColSpan
		'
		If Me.ShouldSerializeColSpan Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "ColSpan", Me.ColSpan)
		End If

		' DataType
		'
		If Me.ShouldSerializeDataType Then
			' The Type object itself is not written, only its full name as a string. On reading,
			' it is resolved again with Type.GetType.
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "DataType", Me.DataType.FullName)
		End If

		' FieldLen
		'
		If Me.ShouldSerializeFieldLen Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "FieldLen", Me.FieldLen)
		End If

		' Header
		'
		If Me.ShouldSerializeHeader Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "Header", Me.Header)
		End If

		' Hidden
		'
		If Me.ShouldSerializeHidden() Then
			' The backing field is written here, while the constructor restores it through the
			' Hidden property setter.
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "Hidden", Me._hidden)
		End If

		' HiddenWhenGroupBy
		'
		If Me.ShouldSerializeHiddenWhenGroupBy() Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "HiddenWhenGroupBy", Me.HiddenWhenGroupBy)
		End If

		' Key
		'
		If Me.IsBound OrElse Me.ShouldSerializeKey() Then
			' A bound column always writes its Key, even when ShouldSerializeKey is False, so the
			' key survives the round trip.
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "Key", Me.Key)
		End If

		' Tag property
		'
		MyBase.SerializeTag(info)


		' The constructor restores Level into the field _level directly, not through a property.
		If ShouldSerializeLevel Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "Level", Me.Level)
		End If

		' LockedWidth
		'
		If Me.ShouldSerializeLockedWidth Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "LockedWidth", Me.LockedWidth)
		End If

		' MaskClipMode
		'
		If Me.ShouldSerializeMaskClipMode Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "MaskClipMode", Me.MaskClipMode)
		End If

		' MaskDataMode
		'
		If Me.ShouldSerializeMaskDataMode Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "MaskDataMode", Me.MaskDataMode)
		End If

		' MaskDisplayMode
		'
		If Me.ShouldSerializeMaskDisplayMode Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "MaskDisplayMode", Me.MaskDisplayMode)
		End If

		' MaskInput
		'
		If Me.ShouldSerializeMaskInput Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "MaskInput", Me.MaskInput)
		End If

		' MinWidth
		'
		If Me.ShouldSerializeMinWidth Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "MinWidth", Me.MinWidth)
		End If

		' MaxWidth
		'
		If Me.ShouldSerializeMaxWidth Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "MaxWidth", Me.MaxWidth)
		End If


		' Nullable
		'
		If Me.ShouldSerializeNullable Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "Nullable", Me.Nullable)
		End If

		' PromptChar
		'
		If Me.ShouldSerializePromptChar Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "PromptChar", Me.PromptChar)
		End If

		' ProportionalResize
		'
		If Me.ShouldSerializeProportionalResize Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "ProportionalResize", Me.ProportionalResize)
		End If

		' Style
		'
		If Me.ShouldSerializeStyle Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "Style", Me.Style)
		End If

		' TabStop
		'
		If Me.ShouldSerializeTabStop Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "TabStop", Me.TabStop)
		End If

		' AllowRowFiltering
		'
		If Me.ShouldSerializeAllowRowFiltering Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "AllowRowFiltering", Me.AllowRowFiltering)
		End If

		' AllowRowSummaries
		'
		If Me.ShouldSerializeAllowRowSummaries Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "AllowRowSummaries", Me.AllowRowSummaries)
		End If

		' AutoSizeMode
		'
		If Me.ShouldSerializeAutoSizeMode Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "AutoSizeMode", Me.AutoSizeMode)
		End If


		' NullText
		'
		If Me.ShouldSerializeNullText Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "NullText", Me.NullText)
		End If

		' CellDisplayStyle
		If Me.ShouldSerializeCellDisplayStyle Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "CellDisplayStyle", Me.CellDisplayStyle)
		End If

		' A value list is written in one of three forms. An UltraDropDown is written by its
		' control name. A ValueList is written either inline or by its InternalID. When no list is
		' attached, any pending id or control name kept from an earlier deserialization is written
		' again, so a save made before that list is attached still keeps the reference.
		If Me.ShouldSerializeValueList Then
			' Serialize the valuelist depending on what kind of object it is - 
			' a ValuelistBase object, or a UltraDropDown. 
			If TypeOf (_valuelist) Is UltraDropDown Then
				Dim dd As UltraDropDown = CType(_valuelist, UltraDropDown)
				Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "ValueListControl", dd.Name)
			Else
				If TypeOf (_valuelist) Is ValueList Then
					Dim vl As ValueList = CType(_valuelist, ValueList)

					' ValueLists are always added to the band.Layout.ValueLists
					' collection to preserve the keys of the valuelists (otherwise keys are generated at
					' deserialization time).
					'
					If vl.InternalID = 0 OrElse band Is Nothing OrElse band.Layout Is Nothing OrElse Not band.Layout.ValueLists.Contains(vl) Then
						' The list is written inline when it has no id (InternalID 0), when there
						' is no band or layout to hold it, or when the layout's ValueLists does
						' not contain it. Only a list found in that collection with a nonzero id
						' is reduced to ValueListId.
						Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "ValueList", vl)
					Else
						Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "ValueListId", vl.InternalID)
					End If
				Else
					If _valuelist Is Nothing Then
						If valueListId <> 0 Then
							' The id takes priority over the control name. If both were loaded
							' earlier, only ValueListId is written.
							Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "ValueListId", Me.valueListId)
						ElseIf valueListControlName IsNot Nothing Then
							Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "ValueListControl", Me.valueListControlName)
						End If
					End If
				End If
			End If

		End If	' end if ShouldSerializeValueList

		If Me.ShouldSerializeVertScrollBar Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "VertScrollBar", Me.VertScrollBar)
		End If

		If Me.ShouldSerializeWidth Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "Width", Me.Width)
		End If

		If Me.ShouldSerializeFormat Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "Format", Me._format)
		End If

		If Me.ShouldSerializeAllowGroupBy Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "AllowGroupBy", Me._allowGroupBy)
		End If

		' The UnboundRelativePosition of an unbound column
		' needs to be saved, otherwise the items will all get the
		' default relativePosition (e.g. 0) and will get re-ordered
		' when read into memory
		'
		If Not Me.IsBound Then
			' A bound column skips this entry, and its UnboundRelativePosition keeps the value set
			' by Reset on load.
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "UnboundRelativePosition", Me.UnboundRelativePosition)
		End If
		' Written unconditionally, so the constructor always receives a bound flag, whichever
		' other entries are present.
		Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "IsBound", Me.IsBound)

		If Me.ShouldSerializeMaskLiteralsAppearance Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "MaskListeralsAppearanceHolder", Me.maskListeralsAppearanceHolder)
		End If

		If ShouldSerializeCellButtonAppearance Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "CellButtonAppearanceHolder", Me.cellButtonAppearanceHolder)
		End If

		If Me.ShouldSerializeMinValue Then
			' Written with SerializeObjectProperty because the minimum and maximum are untyped
			' objects and may hold values of any type.
			Infragistics.Shared.Serialization.Utils.SerializeObjectProperty(info, "MinValue", _minValue)
		End If

		If Me.ShouldSerializeMaxValue Then
			Infragistics.Shared.Serialization.Utils.SerializeObjectProperty(info, "MaxValue", _maxValue)
		End If

		If ShouldSerializeEditorControl Then
			With Me.EditorControl

				' Serialize the name of the editor control - otherwise it'll be 
				' serialized inline in the InitializeComponent code
				Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "EditorControlName", .Name)
			End With
		End If

		If ShouldSerializeUseEditorMaskSettings Then
			' UseEditorMaskSettings goes through SerializeObjectProperty here, but the constructor
			' reads it back with DeserializeProperty as a Boolean.
			Infragistics.Shared.Serialization.Utils.SerializeObjectProperty(info, "UseEditorMaskSettings", UseEditorMaskSettings)
		End If

		If Me.ShouldSerializeRowLayoutColumnInfo() Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "RowLayoutColumnInfo", Me._rowLayoutColumnInfo)
		End If

		If Me.ShouldSerializeDefaultCellValue Then
			' Writes the field defaultAddRowCellValue, which the constructor fills again from the
			' DefaultCellValue entry.
			Infragistics.Shared.Serialization.Utils.SerializeObjectProperty(info, "DefaultCellValue", defaultAddRowCellValue)
		End If

		If Me.ShouldSerializeShowInkButton Then
			Infragistics.Shared.Serialization.Utils.SerializeObjectProperty(info, "ShowInkButton", Me.ShowInkButton)
		End If


	End Sub 'ISerializable.GetObjectData

	''' <summary>
	''' Every field is set explicitly before any stored entry is applied. Any setting missing from
	''' the stream therefore keeps the value given here, or the one Reset assigns.
	''' </summary>
	Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
		Me.propertyDescriptor = Nothing
		Me.index = 0
		Me._width = 0
		Me.hasWidthSet = False
		Me._level = 0
		Me.comparer = Nothing
		Me.groupByEvaluator = Nothing
		Me._format = Nothing
		Me.formatInfo = Nothing
		Me.activation = Activation.AllowEdit
		Me._autoSizeEdit = DefaultableBoolean.Default
		Me._buttonDisplayStyle = Infragistics.Win.UltraWinGrid.ButtonDisplayStyle.OnMouseEnter
		Me.textcase = Infragistics.Win.UltraWinGrid.[Case].Unchanged
		Me._cellMultiLine = DefaultableBoolean.Default
		Me._dataType = GetType(System.String)
		Me._maskClipMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw
		Me._maskDataMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw
		Me._maskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw
		Me.parsedMask = Nothing
		Me._nullable = Infragistics.Win.UltraWinGrid.Nullable.Automatic
		Me._hiddenWhenGroupBy = DefaultableBoolean.Default
		Me._style = ColumnStyle.Default
		Me._tabStop = True
		Me._sortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.None
		Me._isGroupByColumn = False
		Me.tempIsGroupByColumn = False
		Me.groupByHierarchyVersion = 0
		Me._allowGroupBy = DefaultableBoolean.Default
		Me._promptChar = "_"c
		Me.padChar = " "c
		Me._minWidth = 0
		Me._maxWidth = 0
		Me._colSpan = 1
		Me._fieldLen = 0
		Me.widthDuringDrag = 0
		Me.relativeOrigin = 0
		Me._autoEdit = False
		Me._proportionalResize = False
		Me._lockedWidth = False
		Me._vertScrollBar = False
		Me.bound = False
		Me.firstItemInLevel = False
		Me.lastItemInLevel = False
		Me.cellAppearanceHolder = Nothing
		Me.cellButtonAppearanceHolder = Nothing
		Me.maskListeralsAppearanceHolder = Nothing
		Me.group = Nothing
		Me._valuelist = Nothing
		Me._hidden = False
		Me._header = Nothing
		Me.prevLinkedColumn = Nothing
		Me.nextLinkedColumn = Nothing
		Me.isSynchronized = False
		Me.synchronizedWidth = 0
		Me.valueListId = 0
		Me.valueListControlName = Nothing
		Me._unboundRelativePosition = 0
		Me.sortIndex = -1
		Me.groupId = 0
		Me.indexInGroup = -1
		Me.cachedCardLabelSize = System.Drawing.Size.Empty
		Me.cachedCellWidthDefault = 0
		Me._nullText = Nothing

		Me._allowRowFiltering = DefaultableBoolean.Default

		Me._allowRowSummaries = Infragistics.Win.UltraWinGrid.AllowRowSummaries.Default


		Me.editorOwnerInfo = Nothing
		Me.embeddableEditor = Nothing

		Me._editorControl = Nothing

		Me.lastEmbeddableEditor = Nothing

		Me.defaultEditorWithCombo = Nothing
		Me.defaultEditorDirtyFlag = True

		Me.verifyEditorVersionNumber = 0

		Me._minValue = Nothing
		Me._maxValue = Nothing

		Me.editorControlName = Nothing

		Me.cellChildElementsCacheVersion = 0

		Me._rowLayoutColumnInfo = Nothing

		Me.shouldCheckForImageCellValue = True

		Me.cachedIsChaptered = False

		Me._useEditorMaskSettings = False

		Me.cellAppearanceCacheSequence = 0
		Me.selectedCellAppearanceCacheSequence = 0
		Me.cellAppearanceCache = Nothing
		Me.selectedCellAppearanceCache = Nothing

		Me.verifiedGrandVersion_CellDisplayStyle = 0
		Me.cachedColumnCellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.Default


		' Reset runs before the loop, so stored entries overwrite whatever it sets, and not the
		' other way round.
		Me.Reset()

		' The column has no owning band while the entries are applied, so any property setters
		' called below run with band set to Nothing.
		Me.band = Nothing
		'
		' Enumerate through the SerializationInfo content and 
		' cache off the information - use the Name as the key. 
		'
		For Each thisEntry As SerializationEntry In info

			' get data using the Name as the key
			'
			Dim entryName As String = thisEntry.Name

			' Each recognised name is handled and then continues to the next entry. Names with no
			' matching Case fall through the Select and are ignored, so unknown entries do not
			' cause a failure.
			Select Case entryName
				Case "CellAppearanceHolder"
					' Nothing is the fallback here. The change handler is attached only when a
					' holder was actually read, so property changes inside the holder reach
					' SubObjectPropChangeHandler.
					Me.cellAppearanceHolder = CType(Utils.DeserializeProperty(thisEntry, GetType(AppearanceHolder), Nothing), AppearanceHolder)
					If Not Me.cellAppearanceHolder Is Nothing Then
						AddHandler Me.cellAppearanceHolder.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
					End If
					Continue For

				Case "CellButtonAppearanceHolder"
					Me.cellButtonAppearanceHolder = CType(Utils.DeserializeProperty(thisEntry, GetType(AppearanceHolder), Nothing), AppearanceHolder)
					If Not Me.cellButtonAppearanceHolder Is Nothing Then
						AddHandler Me.cellButtonAppearanceHolder.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
					End If
					Continue For

				Case "Format"
					Me._format = CType(Utils.DeserializeProperty(thisEntry, GetType(String), Me._format), String)
					Continue For
				Case "CellActivation"
					' Most entries pass the value already in place as the third argument and
					' assign the result through the public property setter. Some entries, such as
					' Format, Level and TabStop, write the backing field directly instead.
					Me.CellActivation = CType(Utils.DeserializeProperty(thisEntry, GetType(Activation), Me.CellActivation), Infragistics.Win.UltraWinGrid.Activation)
					Continue For
				Case "AutoEdit"
					Me.AutoEdit = CType(Utils.DeserializeProperty(thisEntry, GetType(Boolean), Me.AutoEdit), Boolean)
					Continue For
				Case "AutoSizeEdit"
					Me.AutoSizeEdit = CType(Utils.DeserializeProperty(thisEntry, GetType(DefaultableBoolean), Me.AutoSizeEdit), DefaultableBoolean)
					Continue For
				Case "ButtonDisplayStyle"
					Me.ButtonDisplayStyle = CType(Utils.DeserializeProperty(thisEntry, GetType(Infragistics.Win.UltraWinGrid.ButtonDisplayStyle), Me.ButtonDisplayStyle), Infragistics.Win.UltraWinGrid.ButtonDisplayStyle)
					Continue For
				Case "Case"
					Me.[Case] = CType(Utils.DeserializeProperty(thisEntry, GetType(Infragistics.Win.UltraWinGrid.[Case]), Me.[Case]), Infragistics.Win.UltraWinGrid.[Case])
					Continue For
				Case "CellMultiLine"
					Me.CellMultiLine = CType(Utils.DeserializeProperty(thisEntry, GetType(DefaultableBoolean), Me.CellMultiLine), DefaultableBoolean)
					Continue For
				Case "ColSpan"
					' ColSpan is read as Int16, so the stored value is converted to that type
					' here.
					Me.ColSpan = CType(Utils.DeserializeProperty(thisEntry, GetType(Int16), Me.ColSpan), Int16)
					Continue For
				Case "DataType"
					Dim dt As String = CType(Utils.DeserializeProperty(thisEntry, GetType(String), Nothing), String)

					' The stored full name is applied only when IsBound is False at this point in
					' the loop. Type.GetType returns Nothing for a name it cannot resolve, and
					' that Nothing replaces the String default set above.
					If dt IsNot Nothing AndAlso Not Me.IsBound Then
						Me._dataType = System.Type.GetType(dt)
					End If

					Continue For
				Case "FieldLen"
					Me.FieldLen = CType(Utils.DeserializeProperty(thisEntry, GetType(Int32), Me.FieldLen), Int32)
					Continue For
				Case "Header"
					' The header is assigned to the field directly, with Nothing as the fallback.
					' If no Header entry exists, _header keeps the value it had after Reset.
					Me._header = CType(Utils.DeserializeProperty(thisEntry, GetType(ColumnHeader), Nothing), ColumnHeader)
					Continue For
				Case "Hidden"
					Me.Hidden = CType(Utils.DeserializeProperty(thisEntry, GetType(Boolean), Me.Hidden), Boolean)
					Continue For
				Case "HiddenWhenGroupBy"
					Me.HiddenWhenGroupBy = CType(Utils.DeserializeProperty(thisEntry, GetType(DefaultableBoolean), Me.HiddenWhenGroupBy), DefaultableBoolean)
					Continue For
				Case "Key"
					Me.Key = CType(Utils.DeserializeProperty(thisEntry, GetType(String), Me.Key), String)
					Continue For
				Case "Level"
					Me._level = CType(Utils.DeserializeProperty(thisEntry, GetType(Int32), Me._level), Int32)
					Continue For
				Case "LockedWidth"
					Me.LockedWidth = CType(Utils.DeserializeProperty(thisEntry, GetType(Boolean), Me.LockedWidth), Boolean)
					Continue For
				Case "MaskClipMode"
					Me.MaskClipMode = CType(Utils.DeserializeProperty(thisEntry, GetType(UltraWinMaskedEdit.MaskMode), Me.MaskClipMode), UltraWinMaskedEdit.MaskMode)
					Continue For
				Case "MaskDataMode"
					Me.MaskDataMode = CType(Utils.DeserializeProperty(thisEntry, GetType(UltraWinMaskedEdit.MaskMode), Me.MaskDataMode), UltraWinMaskedEdit.MaskMode)
					Continue For
				Case "MaskDisplayMode"
					Me.MaskDisplayMode = CType(Utils.DeserializeProperty(thisEntry, GetType(UltraWinMaskedEdit.MaskMode), Me.MaskDisplayMode), UltraWinMaskedEdit.MaskMode)
					Continue For
				Case "MaskInput"
					Me.MaskInput = CType(Utils.DeserializeProperty(thisEntry, GetType(String), Me.MaskInput), String)
					Continue For
				Case "MaxDate"
					' A MaxDate entry loads into the same _maxValue field that a MaxValue entry
					' fills. MinDate is handled the same way for _minValue.
					_maxValue = Infragistics.Shared.Serialization.Utils.DeserializeObjectProperty(thisEntry)
					Continue For
				Case "MinWidth"
					Me.MinWidth = CType(Utils.DeserializeProperty(thisEntry, GetType(Int32), Me.MinWidth), Int32)
					Continue For
				Case "MaxWidth"
					Me.MaxWidth = CType(Utils.DeserializeProperty(thisEntry, GetType(Int32), Me.MaxWidth), Int32)
					Continue For
				Case "MinDate"
					_minValue = Infragistics.Shared.Serialization.Utils.DeserializeObjectProperty(thisEntry)
					Continue For
				Case "Nullable"
					Me.Nullable = CType(Utils.DeserializeProperty(thisEntry, GetType(Infragistics.Win.UltraWinGrid.Nullable), Me.Nullable), Infragistics.Win.UltraWinGrid.Nullable)
					Continue For
				Case "PromptChar"
					Me.PromptChar = CType(Utils.DeserializeProperty(thisEntry, GetType(Char), Me.PromptChar), Char)
					Continue For
				Case "ProportionalResize"
					Me.ProportionalResize = CType(Utils.DeserializeProperty(thisEntry, GetType(Boolean), Me.ProportionalResize), Boolean)
					Continue For
				Case "Style"
					Me.Style = CType(Utils.DeserializeProperty(thisEntry, GetType(Infragistics.Win.UltraWinGrid.ColumnStyle), Me.Style), Infragistics.Win.UltraWinGrid.ColumnStyle)

					Continue For
				Case "TabStop"
					Me._tabStop = CType(Utils.DeserializeProperty(thisEntry, GetType(Boolean), Me._tabStop), Boolean)
					Continue For
				Case "Tag"
					MyBase.DeserializeTag(thisEntry)
					Continue For
				Case "ValueList"
					' Only an inline ValueList is assigned through the property. The
					' ValueListControl and ValueListId entries below just store a pending name or
					' id, and GetObjectData writes these again while no list is attached.
					Me.ValueList = CType(Utils.DeserializeProperty(thisEntry, GetType(ValueList), Nothing), ValueList)

					Continue For

				Case "ValueListControl"
					Me.valueListControlName = CType(Utils.DeserializeProperty(thisEntry, GetType(String), valueListControlName), String)
					Continue For

				Case "ValueListId"
					Me.valueListId = CType(Utils.DeserializeProperty(thisEntry, GetType(Int32), valueListId), Int32)
					Continue For

				Case "VertScrollBar"
					Me.VertScrollBar = CType(Utils.DeserializeProperty(thisEntry, GetType(Boolean), Me.VertScrollBar), Boolean)
					Continue For
				Case "Width"
					Me.Width = CType(Utils.DeserializeProperty(thisEntry, GetType(Int32), Me.Width), Int32)
					Continue For

				Case "AllowGroupBy"
					Me._allowGroupBy = CType(Utils.DeserializeProperty(thisEntry, GetType(DefaultableBoolean), Me._allowGroupBy), DefaultableBoolean)
					Continue For

				Case "UnboundRelativePosition"
					Me._unboundRelativePosition = CType(Utils.DeserializeProperty(thisEntry, GetType(Int32), Me._unboundRelativePosition), Int32)
					Continue For
				Case "IsBound"
					' The bound flag is stored in the field directly. Its value depends on whether
					' this entry has been reached yet in the loop.
					Me.bound = CType(Utils.DeserializeProperty(thisEntry, GetType(Boolean), Me.bound), Boolean)
					Continue For
				Case "MaskListeralsAppearanceHolder"
					Me.maskListeralsAppearanceHolder = CType(Utils.DeserializeProperty(thisEntry, GetType(AppearanceHolder), Nothing), AppearanceHolder)
					If Not Me.maskListeralsAppearanceHolder Is Nothing Then
						AddHandler Me.maskListeralsAppearanceHolder.SubObjectPropChanged, Me.SubObjectPropChangeHandler
					End If
					Continue For
				Case "MinValue"
					' Object properties are read back without a type argument, matching the
					' SerializeObjectProperty calls that wrote them.
					_minValue = Infragistics.Shared.Serialization.Utils.DeserializeObjectProperty(thisEntry)
					Continue For
				Case "MaxValue"
					_maxValue = Infragistics.Shared.Serialization.Utils.DeserializeObjectProperty(thisEntry)
					Continue For

				Case "AllowRowFiltering"
					Me._allowRowFiltering = CType(Utils.DeserializeProperty(thisEntry, GetType(DefaultableBoolean), Me._allowRowFiltering), DefaultableBoolean)
					Continue For

				Case "AllowRowSummaries"
					Me._allowRowSummaries = CType(Utils.DeserializeProperty(thisEntry, GetType(Infragistics.Win.UltraWinGrid.AllowRowSummaries), Me._allowRowSummaries), Infragistics.Win.UltraWinGrid.AllowRowSummaries)
					Continue For

				Case "EditorControlName"
					' Only the editor control's name is kept here, since GetObjectData wrote the
					' name and not the control itself.
					Me.editorControlName = CType(Utils.DeserializeProperty(thisEntry, GetType(String), Me.editorControlName), String)

					Continue For

				Case "RowLayoutColumnInfo"
					' Nothing is the fallback, so a missing or unreadable entry leaves
					' _rowLayoutColumnInfo as set before the loop.
					Me._rowLayoutColumnInfo = CType(Utils.DeserializeProperty(thisEntry, GetType(RowLayoutColumnInfo), Nothing), RowLayoutColumnInfo)
					Continue For

				Case "AutoSizeMode"
					Me._autoSizeMode = CType(Utils.DeserializeProperty(thisEntry, GetType(Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode), Me._autoSizeMode), Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode)
					Continue For

				Case "NullText"
					Me._nullText = CType(Utils.DeserializeProperty(thisEntry, GetType(System.String), Me._nullText), System.String)
					Continue For

				Case "CellDisplayStyle"
					Me._cellDisplayStyle = CType(Utils.DeserializeProperty(thisEntry, GetType(Infragistics.Win.UltraWinGrid.CellDisplayStyle), Me._cellDisplayStyle), Infragistics.Win.UltraWinGrid.CellDisplayStyle)
					Continue For

				Case "DefaultCellValue"
					' The value is restored into the same field that GetObjectData writes under
					' DefaultCellValue.
					Me.defaultAddRowCellValue = Infragistics.Shared.Serialization.Utils.DeserializeObjectProperty(thisEntry)
					Continue For

				Case "UseEditorMaskSettings"
					Me._useEditorMaskSettings = CType(Utils.DeserializeProperty(thisEntry, GetType(Boolean), Me._useEditorMaskSettings), Boolean)
					Continue For

				Case "ShowInkButton"
					' The fallback is the backing field _showInkButton, while the result is
					' assigned through the ShowInkButton property setter.
					Me.ShowInkButton = CType(Utils.DeserializeProperty(thisEntry, GetType(Infragistics.Win.ShowInkButton), Me._showInkButton), Infragistics.Win.ShowInkButton)
					Continue For


			End Select
		Next

	End Sub 'ISerializable.New

#End Region ' ISerializable Members

#End Region

End Class
