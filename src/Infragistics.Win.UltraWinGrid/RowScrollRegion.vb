#Region "Imports"

Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Globalization
Imports System.Runtime.Serialization

Imports Infragistics.Win

#End Region

#Region "RowScrollRegion Class"

''' <summary>
''' Represents a visible row region in the grid's display layout.
''' </summary>
''' <remarks>
''' <p class="body">Row scroll regions allow the user to scroll a portion of the grid rows while leaving other portions unscrolled. Row scroll regions are split horizontally. Each row scroll region has its own vertical scroll position, and also has its own scrollbar.</p>
''' <p class="body">When the user or developer scrolls a row scroll region, only the rows in that row scroll region are scrolled. The other row scroll regions are unaffected. The default row scroll region is the one at index 0.</p>
''' </remarks>
<TypeConverter(GetType(RowScrollRegion.RowScrollRegionTypeConverter))> _
<Serializable()> _
Public NotInheritable Class RowScrollRegion
	Inherits ScrollRegionBase
	Implements ISerializable

	Friend scrollOffsetValue As Int32

	Private scrollTipRectValue As Rectangle

	Private pivotItem As GridItemBase

	Private visibleRowsValue As VisibleRowsCollection = Nothing
	Private firstRowValue As UltraGridRow = Nothing
	Private destroyVisibleRowsValue As Boolean = True
	Private scrollbarFactor As Int32 = 1
	Private forceScroll As Boolean = False

	Private isScrollTipActive As Boolean = False
	Friend lastScrollDelta As Integer = 0

	Private rowsScrolledDuringDrag As Integer = 0

	' Keeps RegenerateVisibleRows from recursing into itself.
	'
	Private regeneratingRows As Boolean = False

	Friend dontUpdateInOnScroll As Boolean = False

	' Cache of the max scroll position, verified against the layout's grand verify version.
	'
	Private cachedMaxScrollPosition As Int32 = -1
	''' <summary>
	''' -1 together with a cached value of -1 means never computed.
	''' </summary>
	Private verifiedMaxScrollPositionVersion As Int32 = -1
	Private inGetMaxScrollPosition As Boolean = False

#Region "Constructors"

	''' <summary>
	''' Initializes a new instance of a <see cref="RowScrollRegion"/>
	''' </summary>
	''' <param name="rowScrollRegions">RowScrollRegionsCollection</param>
	Friend Sub New(ByVal rowScrollRegions As RowScrollRegionsCollection)
		MyBase.New(rowScrollRegions)
		Me.scrollTipRectValue = Rectangle.Empty
	End Sub

	''' <summary>
	''' Initializes a new instance of a <see cref="RowScrollRegion"/>
	''' </summary>
	<EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> _
	Public Sub New(ByVal extent As Integer)
		Me.Extent = extent
		Me.scrollTipRectValue = Rectangle.Empty
	End Sub

	Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
		MyBase.New(info, context)
	End Sub

#End Region

#Region "Base Overrides"

	Friend ReadOnly Property ScrollTipRect() As Rectangle
		Get
			Return Me.scrollTipRectValue
		End Get
	End Property

	Friend Sub InitializeFrom(ByVal rsr As RowScrollRegion)
		CopyState(Me, rsr)
		' Visible rows belong to one region, so they are dropped and rebuilt for this one.
		Me.destroyVisibleRowsValue = True
		Me.visibleRowsValue = Nothing

		If rsr.ShouldSerializeTag() Then
			Me.tagValue = rsr.Tag
		End If
	End Sub

	Private Sub System_Runtime_Serialization_ISerializable_GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
		Me.GetObjectData(info, context)
	End Sub

	Friend Shadows ReadOnly Property ClonedFrom() As RowScrollRegion
		Get
			Return DirectCast(MyBase.ClonedFrom, RowScrollRegion)
		End Get
	End Property

	''' <summary>
	''' Returns whether the object should be serialized. 
	''' </summary>
	Public Overrides Function ShouldSerialize() As Boolean
		Return MyBase.ShouldSerialize()
	End Function

	''' <summary>
	''' Reset the property on the object back to it's default value. 
	''' </summary>
	Public Overrides Sub Reset()
		MyBase.Reset()
	End Sub

	''' <summary>
	''' Always returns true.
	''' </summary>
	Protected Overrides ReadOnly Property IsVerticalScrollbar() As Boolean
		Get
			Return True
		End Get
	End Property

#End Region 'Base Overrides

	''' <summary>
	''' Returns the collection of visible rows in the region.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property VisibleRows() As VisibleRowsCollection
		Get
			If Me.visibleRowsValue Is Nothing Then
				Me.visibleRowsValue = New VisibleRowsCollection(Me)
			End If

			Return Me.visibleRowsValue
		End Get
	End Property

	Friend Sub OnRowPropChange(ByVal vr As VisibleRow, ByVal propChange As Infragistics.Shared.PropChangeInfo)
		Dim row As UltraGridRow = vr.Row

		' Some rows had an expanded state change or were deleted.
		'
		Dim resetRows As Boolean = False

		' The size changed so mark the whole grid dirty
		'
		Dim resizeAll As Boolean = False

		Dim invalidateAll As Boolean = True

		' When rows are deleted, invalidate everything from that row down.
		Dim invalidateRowsDown As Boolean = False
		Dim cellChanged As UltraGridCell = Nothing

		If TypeOf propChange.PropId Is PropertyIds Then

			Select Case DirectCast(propChange.PropId, PropertyIds)
				Case PropertyIds.Expanded
					' An expand or collapse changes both which rows show and their positions,
					' so the layout is dirtied and the rows are rebuilt.
					resetRows = True
					resizeAll = True

				Case PropertyIds.Activation, PropertyIds.Selected
					' Selection and activation repaint the row in every region, so the
					' single-region invalidate at the end is skipped.
					row.InvalidateItemAllRegions(True)
					invalidateAll = False

				Case PropertyIds.Delete
					resetRows = True
					invalidateRowsDown = True

				Case PropertyIds.Height, PropertyIds.RowSpacingBefore _
					, PropertyIds.RowSpacingAfter, PropertyIds.Hidden, PropertyIds.Width _
					, PropertyIds.AutoPreviewHidden
					resizeAll = True

				Case PropertyIds.Cells
					Dim changedCellPropChange As Infragistics.Shared.PropChangeInfo = propChange.FindPropId(PropertyIds.Cell)

					If changedCellPropChange IsNot Nothing Then
						cellChanged = TryCast(changedCellPropChange.Source, UltraGridCell)

						If cellChanged Is Nothing Then
							Return
						End If

						If TypeOf changedCellPropChange.PropId Is PropertyIds Then
							Select Case DirectCast(changedCellPropChange.PropId, PropertyIds)
								Case PropertyIds.TabStop
									' A TabStop change needs no repaint.
									cellChanged = Nothing
									invalidateAll = False
							End Select
						End If
					End If
			End Select

		End If

		If resetRows Then
			Me.SetDestroyVisibleRows(True)
		End If

		If resizeAll Then
			Me.Layout.DirtyGridElement()

			Me.SetDestroyVisibleRows(True)
			Return
		ElseIf invalidateRowsDown Then
			Dim rectOfRowsDown As New Rectangle(0, 0, 0, 0)

			Me.GetRegionRect(rectOfRowsDown)
			' OrigTop is the row's offset within the region. The rect covers everything from
			' the deleted row down to the region's bottom.
			rectOfRowsDown.Y += vr.OrigTop
			rectOfRowsDown.Height -= vr.OrigTop
			Me.Invalidate(rectOfRowsDown)
			Me.Layout.DirtyGridElement()
			Me.SetDestroyVisibleRows(True)
			Return

		ElseIf invalidateAll Then
			If cellChanged IsNot Nothing AndAlso Not (cellChanged Is Nothing) Then
				cellChanged.InvalidateItem(Me)
			Else
				row.InvalidateItem(Me)
			End If

		End If
	End Sub

	Friend ReadOnly Property DestroyVisibleRows() As Boolean
		Get
			Return Me.destroyVisibleRowsValue
		End Get
	End Property

	''' <summary>
	''' Gets a value indicating whether a scrollbar will be shown in this row scroll region.
	''' </summary>
	Friend Overrides Function WillScrollbarBeShown(ByVal fAssumeColScrollbarsVisible As Boolean) As Boolean
		If Me.Layout.Bands.Count < 1 Then
			Return False
		End If

		' Bands in card view without group-by rows don't scroll.
		'
		If Me.Layout.Bands(0).CardView Then
			If Not Me.Layout.Bands(0).HasGroupBySortColumns OrElse Not Me.Layout.Bands(0).Layout.ViewStyleImpl.SupportsGroupByRows Then
				Return False
			End If
		End If

		Dim resolvedScrollbar As Scrollbar = Me.ScrollbarResolved

		Select Case resolvedScrollbar

			Case Infragistics.Win.UltraWinGrid.Scrollbar.Show, Infragistics.Win.UltraWinGrid.Scrollbar.ShowIfNeeded

				' Rows are rebuilt first so that ShowIfNeeded decides from the current rows.
				If Me.DestroyVisibleRows Then
					Me.RegenerateVisibleRows()
				End If

				If Infragistics.Win.UltraWinGrid.Scrollbar.Show = resolvedScrollbar Then
					Return True
				End If

				If Me.VisibleRows.Count < 1 Then
					Return False
				End If

				' ShowIfNeeded shows the bar unless the absolute first row is at the top and
				' the last row is fully visible.
				Return (Me.VisibleRows.Item(0).IsAbsoluteFirstRow() = False) OrElse (Me.IsLastRowVisible(fAssumeColScrollbarsVisible) = False)

			Case Infragistics.Win.UltraWinGrid.Scrollbar.Hide
				Return False

		End Select

		' Scrollbar values not handled above show the bar.
		Return True
	End Function 'WillScrollbarBeShown

	''' <summary>
	''' Sets the pivot item used during drag selection.
	''' </summary>
	Public Sub SetPivotItem(ByVal gridItem As GridItemBase)
		Me.pivotItem = gridItem
		' A new pivot restarts the drag scroll count.
		Me.rowsScrolledDuringDrag = 0
	End Sub

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Overrides ReadOnly Property Rect() As Rectangle
		Get
			' Base on the data area.
			Dim area As Rectangle = Me.Layout.DataArea

			area.Height = Me.Extent

			' Adjust Top according to origin.
			area.Offset(0, Me.Origin - area.Top)

			Return area
		End Get
	End Property

	''' <summary>
	''' Scrolls this <b>RowScrollRegion</b> to the end of its content.
	''' </summary>
	Friend Sub ScrollToEnd()
		Dim f As Boolean = Me.forceScroll

		Me.forceScroll = True

		Try
			' Any exception from the scroll is discarded. forceScroll is restored either way.
			Me.OnScroll(Me.ScrollBarInfo, ScrollEventType.Last)
		Catch
		End Try

		Me.forceScroll = f
	End Sub

	Friend Sub RegenerateVisibleRows()
		Me.RegenerateVisibleRows(True)
	End Sub

	Friend Sub RegenerateVisibleRows(ByVal resetScrollInfo As Boolean)
		If Me.regeneratingRows Then
			Return
		End If

		' Only do this if the visible rows have been destroyed.
		'
		If Me.destroyVisibleRowsValue Then
			' The flag is cleared before rebuilding so that nested calls skip the rebuild, and
			' regeneratingRows blocks reentry.
			Me.destroyVisibleRowsValue = False
			Me.regeneratingRows = True
			Try
				' Passing True keeps the cached max scroll position. Its version check still
				' decides whether it is recomputed.
				Me.EnsureScrollRegionFilled(True)

				Me.Layout.ViewStyleImpl.RecreateRowList(Me)

				If Me.scrollbarPositionDirty Then
					Me.PositionScrollbar(True)
				End If

				If resetScrollInfo Then
					Me.ResetScrollInfo()
				End If
			Finally
				Me.regeneratingRows = False
			End Try
		End If
	End Sub

	' When a row is deleted, the first row may have to be moved to a row that stays.
	'
	Friend Sub AdjustFirstRow(ByVal rowBeingDeleted As UltraGridRow)
		' Go up the group by row hierarchy and find the top group by row that's parent
		' of rowBeingDeleted.
		'
		If Not rowBeingDeleted Is Nothing AndAlso TypeOf rowBeingDeleted.ParentRow Is UltraGridGroupByRow Then
			Dim gbr As UltraGridGroupByRow = CType(rowBeingDeleted.ParentRow, UltraGridGroupByRow)
			If 1 = gbr.Rows.Count AndAlso gbr.Rows(0) Is rowBeingDeleted Then
				While TypeOf gbr.ParentRow Is UltraGridGroupByRow
					gbr = CType(gbr.ParentRow, UltraGridGroupByRow)
				End While
				rowBeingDeleted = gbr
			End If
		End If

		' If the firstRow or firstRow's parental hierarchy contains rowBeingDeleted then
		' we need to adjust firstRow.
		'
		If Not Me.firstRowValue Is Nothing Then
			If Me.firstRowValue Is rowBeingDeleted OrElse Me.firstRowValue.IsDescendantOf(rowBeingDeleted) Then
				Dim newFirstRow As UltraGridRow = Nothing

				' When the first row is the current add row and template add rows are on, the
				' template add row takes its place.
				If Not Me.firstRowValue.ParentCollection Is Nothing AndAlso Me.firstRowValue.ParentCollection.TemplateRowLocationDefault <> TemplateAddRowLocation.None AndAlso Me.firstRowValue Is Me.firstRowValue.ParentCollection.CurrentAddRow Then
					newFirstRow = Me.firstRowValue.ParentCollection.TemplateAddRow
				End If

				' Otherwise the next visible row is used, then the previous one. If neither
				' exists, the first row is left unchanged.
				If newFirstRow Is Nothing Then
					newFirstRow = Me.firstRowValue.GetNextVisibleRow(True)
					If newFirstRow Is Nothing Then
						newFirstRow = Me.firstRowValue.GetPrevVisibleRow()
					End If
				End If

				If Not newFirstRow Is Nothing Then
					Me.firstRowValue = newFirstRow
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Gets or sets the first row in the region.
	''' </summary>
	Public Property FirstRow() As UltraGridRow
		Get
			Dim isHidden As Boolean
			Dim verifyFlag As Boolean

			' Walks up the parent chain until it reaches a row that is still valid, not hidden
			' and has all ancestors expanded.
			Do While Me.firstRowValue IsNot Nothing
				isHidden = Me.firstRowValue.HiddenResolved

				' The HiddenResolved logic may null out the first row.
				If Me.firstRowValue Is Nothing Then
					Exit Do
				End If

				If isHidden AndAlso Me.Layout.ViewStyleImpl IsNot Nothing Then
					verifyFlag = False
					isHidden = Me.Layout.ViewStyleImpl.VerifyShouldRemoveHiddenRow(Me, Me.firstRowValue, verifyFlag)
				End If

				If Me.firstRowValue.AllAncestorsExpanded AndAlso _
					Me.firstRowValue.IsStillValid AndAlso Not isHidden Then
					Exit Do
				End If

				Me.firstRowValue = Me.firstRowValue.ParentRow
			Loop

			' If no such ancestor exists, the first visible row is used. If there is none,
			' Rows(0) is used, unless the view style says it should be removed.
			If Me.firstRowValue Is Nothing Then
				Me.firstRowValue = Me.Layout.Rows.GetFirstVisibleRow()
			End If

			If Me.firstRowValue Is Nothing Then

				Dim layout As UltraGridLayout = Me.Layout

				If layout IsNot Nothing AndAlso _
					layout.Bands IsNot Nothing AndAlso layout.Bands.Count > 0 AndAlso _
					layout.Rows IsNot Nothing AndAlso layout.Rows.Count > 0 Then

					Dim firstRowInCollection As UltraGridRow = layout.Rows(0)

					verifyFlag = False
					If Not Me.Layout.ViewStyleImpl.VerifyShouldRemoveHiddenRow(Me, firstRowInCollection, verifyFlag) Then
						Me.firstRowValue = firstRowInCollection
					End If
				End If
			End If

			Return Me.firstRowValue
		End Get
		Set(ByVal value As UltraGridRow)

			' Setting the same row does nothing, not even invalidation.
			If value Is Me.firstRowValue Then
				Return
			End If

			If value IsNot Nothing AndAlso value.Band.Layout IsNot Me.Layout Then
				Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_247"))
			End If

			' If there's a pending edit operation in the grid, then complete that
			' and repaint the grid.
			'
			If Me.Layout IsNot Nothing AndAlso Me.Layout.Grid IsNot Nothing AndAlso _
				Me.Layout.Grid.TempActiveRow IsNot Nothing AndAlso _
				Me.Layout.Grid.ActiveRow IsNot Me.Layout.Grid.TempActiveRow Then

				Me.Layout.Grid.PaintTimer_Tick(Nothing, Nothing)
			End If

			Me.firstRowValue = value

			If Me.firstRowValue IsNot Nothing Then
				' The new first row's ancestors are expanded so that it can be displayed.
				Me.firstRowValue.ExpandAncestors()
			End If

			Me.SetDestroyVisibleRows()
			Me.VisibleRows.Dirty = True
			Me.Invalidate()
		End Set
	End Property

	''' <summary>
	''' Used to set the first row without invalidating the region or destroying the visible rows.
	''' </summary>
	Friend Property InternalFirstRow() As UltraGridRow
		Get
			Return Me.firstRowValue
		End Get
		Set(ByVal value As UltraGridRow)
			Me.firstRowValue = value
		End Set
	End Property

	Friend Function GetPivotItem() As GridItemBase
		Return Me.pivotItem
	End Function

	''' <summary>
	''' Gets or sets the extent of the region, in pixels.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Property Height() As Int32
		Get
			Return Me.GetClippedExtent()
		End Get
		Set(ByVal value As Int32)
			Dim extent As Int32 = value

			If extent <> Me.Extent Then
				Me.Extent = extent

				' If the grid is disposed off then the layout may be null.
				'
				If Not Me.Layout Is Nothing Then
					Me.Layout.DirtyGridElement(True)
				End If

				MyBase.NotifyPropChange(PropertyIds.Height, Nothing)
			End If
		End Set
	End Property

	Friend Function GetClippedExtent() As Int32
		Dim extent As Int32 = Me.Extent

		If extent > 0 Then
			' For display, print and export layouts, the extent is cut off at the data area's
			' bottom. Such a layout with no UI element yields 0.
			If Me.Layout.IsDisplayLayout OrElse Me.Layout.IsPrintLayout OrElse Me.Layout.IsExportLayout Then
				Dim groElement As UIElement = Me.Layout.GetUIElement(False)

				If Not groElement Is Nothing Then
					groElement = groElement.GetDescendant(GetType(DataAreaUIElement))

					If Not groElement Is Nothing Then
						Dim clientRect As Rectangle = groElement.RectInsideBorders

						If extent > (clientRect.Bottom - Me.Origin) Then
							extent = (clientRect.Bottom - Me.Origin)
						End If
					End If
				Else
					extent = 0
				End If
			End If
		End If

		If extent < 0 Then
			extent = 0
		End If

		Return extent
	End Function

	''' <summary>
	''' Returns the width of the region, in pixels.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property Width() As Integer
		Get
			Dim boundsToClipTo As Rectangle = Me.Layout.ClientRect

			Dim element As UIElement = Me.Layout.GetUIElement(True)
			If Not element Is Nothing Then
				element = element.GetDescendant(GetType(DataAreaUIElement))
				If Not element Is Nothing Then
					' The width is clipped to both the client rect and the data area, never
					' negative.
					boundsToClipTo = Rectangle.Intersect(boundsToClipTo, element.RectInsideBorders)
				End If
			End If

			Dim result As Integer = boundsToClipTo.Width
			If result < 0 Then
				result = 0
			End If

			Return result
		End Get
	End Property

	''' <summary>
	''' Scrolls the row scroll region using the specified action.
	''' </summary>
	''' <param name="action">An enumeration of the different row scroll actions.</param>
	Public Sub Scroll(ByVal action As RowScrollAction)
		If Me.IsClone Then
			' Clones cannot be scrolled through this method.
			Throw New InvalidOperationException(Infragistics.Shared.SR.GetString("LE_InvalidOperationException_248"))
		End If

		Dim type As ScrollEventType = ScrollEventType.SmallDecrement

		Select Case action

			Case RowScrollAction.LineUp
				type = ScrollEventType.SmallDecrement

			Case RowScrollAction.LineDown
				type = ScrollEventType.SmallIncrement

			Case RowScrollAction.PageUp
				type = ScrollEventType.LargeDecrement

			Case RowScrollAction.PageDown
				type = ScrollEventType.LargeIncrement

			Case RowScrollAction.Top
				type = ScrollEventType.First

			Case RowScrollAction.Bottom
				type = ScrollEventType.Last

			Case Else
				Throw New System.ComponentModel.InvalidEnumArgumentException()

		End Select

		Me.OnScroll(Me.ScrollBarInfo, type)

		' Each call counts as a complete scroll.
		Me.lastScrollType = ScrollEventType.EndScroll
	End Sub

	Public Sub ScrollCellIntoView(ByVal cell As UltraGridCell, ByVal colScrollRegion As ColScrollRegion)
		' Don't bother scrolling if the cell is hidden as it will do no good
		'
		If cell.InternalHidden Then
			Return
		End If

		' If no column region specified, use the active or the first visible one
		Dim region As ColScrollRegion = Me.Layout.ValidateColRegionParam(colScrollRegion)

		ScrollRowIntoView(cell.Row)

		If cell.Row.IsCard Then
			' If the cell's row is a card, then scroll the card into view in the parent
			' collection of the row.
			'
			cell.Row.ParentCollection.ScrollCardIntoView(cell.Row, region)
		Else
			' Have the column region scroll the column into view
			region.ScrollColIntoView(cell.Column)
		End If
	End Sub

	Friend ReadOnly Property SafeExtent() As Integer
		Get
			' An extent of 0 is treated as not yet laid out, so the UI element is requested
			' before reading it.
			If Me.Extent = 0 Then
				Me.Layout.GetUIElement(False)
			End If

			Return Me.Extent
		End Get
	End Property

	Friend Overrides Sub SetOriginAndExtent(ByVal origin As Integer, ByVal extent As Integer)
		' Only a change in extent, not origin, discards the visible rows and invalidates the
		' cached max scroll position.
		Dim resetVisibleRows As Boolean = (extent <> Me.Extent)

		MyBase.SetOriginAndExtent(origin, extent)

		If resetVisibleRows Then
			Me.SetDestroyVisibleRows()
			Me.verifiedMaxScrollPositionVersion -= 1
		End If
	End Sub

	Private ReadOnly Property SafeOrigin() As Integer
		Get
			If Me.Extent = 0 Then
				Me.Layout.GetUIElement(False)
			End If

			Return Me.Origin
		End Get
	End Property

	Friend ReadOnly Property ClippedExtent() As Integer
		Get
			Dim extent As Integer = Me.SafeExtent

			If extent > 0 AndAlso Me.Layout.IsDisplayLayout Then
				Dim groElement As UIElement = Me.Layout.GetUIElement(False)

				If Not groElement Is Nothing Then
					groElement = groElement.GetDescendant(GetType(DataAreaUIElement))

					If Not groElement Is Nothing Then
						Dim clientRect As Rectangle = groElement.RectInsideBorders

						If extent > (clientRect.Bottom - Me.SafeOrigin) Then
							extent = (clientRect.Bottom - Me.Origin)
						End If
					Else
						extent = 0
					End If
				End If
			End If
			If extent < 0 Then
				extent = 0
			End If

			Return extent
		End Get
	End Property

	''' <summary>
	''' The index of this <b>RowScrollRegion</b> in the Layout's RowScrollRegions collection
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), MergableProperty(False)> _
	Public ReadOnly Property Index() As Integer
		Get
			If Me.collectionValue Is Nothing Then
				' A region not in a collection reports -1.
				Return -1
			End If

			Return DirectCast(collectionValue, RowScrollRegionsCollection).IndexOf(Me)
		End Get
	End Property

	''' <summary>
	''' Splits the row region. Shares the extent of this row scroll region with the newly created row scroll region.
	''' </summary>
	''' <returns>A <b>RowScrollRegion</b> object.</returns>
	Public Function Split() As RowScrollRegion
		Return Me.Split(0)
	End Function

	''' <summary>
	''' Splits the row region.
	''' </summary>
	''' <param name="extent">The height of the newly created row region.</param>
	''' <returns>A <b>RowScrollRegion</b> object.</returns>
	''' <remarks>
	''' <p class="body">The original row scroll region's extent is adjusted so it does not overlap with the newly created row scroll region. The new row scroll region is placed above it.</p>
	''' </remarks>
	Public Function Split(ByVal extent As Integer) As RowScrollRegion
		Dim grid As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)

		If grid Is Nothing Then
			Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LE_NotSupportedException_51"))
		End If

		' Fixed regions can't be split.
		If Me.SizingMode = Infragistics.Win.UltraWinGrid.SizingMode.Fixed Then
			Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LE_NotSupportedException_52"))
		End If

		' If the region is a clone no split is allowed.
		If Not Me.ClonedFrom Is Nothing Then
			Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_249"))
		End If

		' The extent cannot be negative.
		If extent < 0 Then
			Throw New ArgumentOutOfRangeException(Infragistics.Shared.SR.GetString("LE_ArgumentOutOfRangeException_250"))
		End If

		If Me.Layout.MaxRowScrollRegions > 0 AndAlso _
			Me.Layout.RowScrollRegions.Count >= Me.Layout.MaxRowScrollRegions Then
			Throw New InvalidOperationException(Infragistics.Shared.SR.GetString("LE_InvalidOperationException_251"))
		End If

		Me.Layout.GetUIElement(True, True)

		Dim lgLgn As Integer = Me.ClippedExtent
		Dim rgLgn As Integer = extent
		Dim splitBarWidth As Integer = Me.Layout.SplitterBarWidth
		' An explicit extent must leave room for the new region plus the splitter bar inside
		' the current clipped extent.
		If extent > 0 AndAlso lgLgn < rgLgn + splitBarWidth Then
			Throw New InvalidOperationException(Infragistics.Shared.SR.GetString("LE_InvalidOperationException_56"))
		End If

		If rgLgn <= 0 OrElse lgLgn - rgLgn <= splitBarWidth Then
			' If the extent of the newly created region is 0 or is too large then
			' split it around the center.

			Dim temp As Integer = lgLgn
			' Splits around the center. For example, with 300 pixels and a 5 pixel splitter
			' bar, the original keeps (300 - 5) \ 2 = 147, and the new region gets 300 - (147
			' + 5) = 148.
			lgLgn = (lgLgn - splitBarWidth) \ 2
			rgLgn = temp - (lgLgn + splitBarWidth)
		ElseIf rgLgn < lgLgn Then
			' If the extent of the newly created region is less than that of the
			' original region then adjust the extent of that region
			lgLgn -= rgLgn + splitBarWidth
		Else
			Throw New InvalidOperationException(Infragistics.Shared.SR.GetString("LE_InvalidOperationException_56"))
		End If

		If lgLgn <= 0 OrElse rgLgn <= 0 Then
			Throw New InvalidOperationException(Infragistics.Shared.SR.GetString("LE_InvalidOperationException_57"))
		End If

		' cache the index of this region so if there is an intervening insert into the
		' rowscrollregion collection, this region index will stay consistent
		'
		Dim myIndex As Integer = Me.Index

		Dim newLeft As New RowScrollRegion(DirectCast(Me.collectionValue, RowScrollRegionsCollection))

		' The new region takes this region's current origin, so it sits on top. This region is
		' moved down only after the event is not cancelled, so a cancelled split leaves it
		' unchanged.
		newLeft.SetOriginAndExtent(Me.Origin, rgLgn)

		Dim e As New BeforeRowRegionSplitEventArgs(Me, newLeft)

		grid.FireEvent(GridEventIds.BeforeRowRegionSplit, e)

		If e.Cancel Then
			Return Nothing
		End If

		Me.SetOriginAndExtent(Me.Origin + rgLgn + splitBarWidth, lgLgn)

		Me.Layout.RowScrollRegions.InternalInsert(newLeft, myIndex)

		' Mark layout dirty so collection of UIElements get regenerated.
		Me.Layout.DirtyGridElement()

		MyBase.NotifyPropChange(PropertyIds.Width)

		Return newLeft
	End Function 'Split

	''' <summary>
	''' Returns the ui element at the intersection of this row scroll region and the specified column scroll region.
	''' </summary>
	''' <param name="csr">Specifies the column scroll region that should be used to retrieve the ui element.</param>
	Public Function GetUIElement(ByVal csr As ColScrollRegion) As RowColRegionIntersectionUIElement

		Dim element As UIElement = Me.Layout.GetUIElement(True)
		Dim visibleCsr As ColScrollRegion = Me.Layout.ValidateColRegionParam(csr)

		element = element.GetDescendant(GetType(RowColRegionIntersectionUIElement), New Object() {visibleCsr, Me})

		Return DirectCast(element, RowColRegionIntersectionUIElement)
	End Function

	''' <summary>
	''' Returns the top of the region, in pixels.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property Top() As Integer
		Get
			Return Me.SafeOrigin
		End Get
	End Property

	Friend Function GetClientHeight(ByVal csr As ColScrollRegion) As Integer
		If Me.IsClone Then
			Return Me.ClonedFrom.GetClientHeight(csr)
		End If

		If csr Is Nothing Then
			csr = Me.Layout.GetActiveColScrollRegion(True)
		End If

		If csr Is Nothing Then
			Throw New InvalidOperationException(Infragistics.Shared.SR.GetString("LE_InvalidOperationException_252"))
		End If

		' Use clipped extent since the extent may be greater than the grid's client height.
		'
		Dim height As Integer = Me.ClippedExtent

		' Only the last visible region loses height to a horizontal scrollbar. The result
		' never goes below 0.
		If Me.IsLastVisibleRegion AndAlso csr.WillScrollbarBeShown() Then
			height -= SystemInformation.HorizontalScrollBarHeight

			If height < 0 Then
				height = 0
			End If
		End If

		Return height
	End Function

	''' <summary>
	''' Scrolls the row into view so the entire row is visible or as much of it will fit into the region.
	''' </summary>
	''' <param name="row">The row that should be scrolled into view.</param>
	Public Sub ScrollRowIntoView(ByVal row As UltraGridRow)
		Me.ScrollRowIntoView(row, True)
	End Sub

	Friend Sub ScrollRowIntoView(ByVal row As UltraGridRow, ByVal exitEditMode As Boolean)
		Me.RegenerateVisibleRows()

		' Save the first visible row so we know whether we changed the scroll position.
		'
		Dim originalFirstRow As UltraGridRow = Me.FirstRow

		If row.Layout IsNot Me.Layout Then
			Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_253"))
		End If

		If row.HiddenResolved Then
			Return
		End If

		If row.IsCard Then
			' If the row is a card, then scroll the card into view in the parent
			' collection of the row.
			'
			row.ParentCollection.ScrollCardIntoView(row, Me)
			Return
		End If

		Dim rowToScrollTo As VisibleRow

		Dim clientHeight As Integer = Me.GetClientHeight(Me.Layout.GetActiveColScrollRegion(False))

		' A region with no client height cannot measure rows, so the row simply becomes the
		' first row.
		If clientHeight = 0 Then
			Me.SetFirstRow(row, False)
			Me.SetDestroyVisibleRows(True)
			Return
		End If

		Dim scrolled As Boolean

		' While the row is visible but extends past the bottom, the region scrolls down one
		' line at a time. The row list is verified each pass because each scroll changes it.
		Do
			scrolled = False
			Me.Layout.ViewStyleImpl.VerifyRowList(Me)

			Dim count As Int32 = Me.VisibleRows.Count

			For i As Int32 = 0 To count - 1
				rowToScrollTo = Me.VisibleRows(i)

				If rowToScrollTo.Row Is row Then
					If Me.VisibleRows(0) Is rowToScrollTo Then
						Return
					End If

					If rowToScrollTo.GetTopOfRow() + row.TotalHeight <= clientHeight Then
						Return
					End If

					Try
						Me.dontUpdateInOnScroll = True
						scrolled = Me.OnScroll(Me.ScrollBarInfo, ScrollEventType.SmallIncrement, exitEditMode, False)
						If scrolled Then
							Me.lastScrollType = ScrollEventType.EndScroll
						End If
					Finally
						Me.dontUpdateInOnScroll = False
					End Try

					If Not scrolled Then
						Return
					End If

					Exit For
				End If
			Next i
		Loop While scrolled

		Me.SetFirstRow(row, False)
		Me.SetDestroyVisibleRows()

		Me.RegenerateVisibleRows(False)

		' If making the row first leaves the last row in view, the region steps back up one
		' line at a time. It stops at the last first row that still shows the last row, so no
		' empty space is left below.
		If Me.IsLastRowVisible(True) Then
			Try
				Me.dontUpdateInOnScroll = True

				Dim lastFirstRow As UltraGridRow = Nothing

				Do
					lastFirstRow = Me.FirstRow
					Me.OnScroll(Me.ScrollBarInfo, ScrollEventType.SmallDecrement, exitEditMode, False)
				Loop While lastFirstRow IsNot Me.FirstRow AndAlso Me.IsLastRowVisible(False)

				If Not lastFirstRow Is Nothing Then
					row = lastFirstRow
					Me.SetFirstRow(row, False)
					Me.SetDestroyVisibleRows()
					Me.RegenerateVisibleRows(False)
				End If
			Finally
				Me.dontUpdateInOnScroll = False
			End Try
		End If

		' When the result is just one row above the original position, that single line is
		' redone through OnScroll from the original position. This makes it go through the
		' normal scroll painting.
		If Me.VisibleRows.Count > 1 AndAlso originalFirstRow Is Me.VisibleRows(1).Row Then
			' Restore the original scroll position.
			'
			Me.SetFirstRow(originalFirstRow, False)

			Me.SetDestroyVisibleRows()
			Me.RegenerateVisibleRows(False)
			Me.OnScroll(Me.ScrollBarInfo, ScrollEventType.SmallDecrement, exitEditMode, False)
			Return
		End If

		Me.Invalidate()
		Me.ResetScrollInfo()

		CType(Me.Layout.Grid, System.Windows.Forms.Control).Update()
	End Sub 'ScrollRowIntoView

	''' <summary>
	''' Scrolls the row into view so that if the row is shorter than the scroll region, then the entire row is visible.
	''' </summary>
	''' <param name="row">The row which should be scrolled into view.</param>
	''' <param name="exitEditMode">A boolean flag indicating wether to automatically exit any active edit operation.</param>
	Friend Overloads Sub EnsureRowIsFullyInView(ByVal row As UltraGridRow, ByVal exitEditMode As Boolean)
		Me.EnsureRowIsFullyInView(row, exitEditMode, True)
	End Sub

	' scrollWholeCardArea determines whether the whole card area or just the card row
	' is scrolled into view.
	'
	Friend Overloads Sub EnsureRowIsFullyInView(ByVal row As UltraGridRow, ByVal exitEditMode As Boolean, _
		ByVal scrollWholeCardArea As Boolean)

		Dim visibleRowCount As Integer = Me.VisibleRows.Count

		Dim minScrollValue As Integer = 0
		Dim scrollAmount As Integer = 0
		Dim fRowFound As Boolean = False
		Dim vr As VisibleRow
		Dim clientHeight As Integer = Me.GetClientHeight(Me.Layout.GetActiveColScrollRegion(False))
		Dim i As Integer

		For i = 0 To visibleRowCount - 1
			vr = Me.VisibleRows(i)

			If row.IsCard Then
				If row.ParentCollection Is vr.Row.ParentCollection Then
					fRowFound = True

					If Not scrollWholeCardArea Then
						minScrollValue = row.CardHeight
					Else
						minScrollValue = vr.Band.CalculateRequiredCardAreaHeight(1)
					End If
				End If
			ElseIf vr.Row Is row Then
				fRowFound = True

				minScrollValue = row.TotalHeight
			End If

			If fRowFound Then
				If i = 0 OrElse vr.Tier = 0 Then
					Return
				Else
					' If the current position of the row is too close to the bottom of the
					' visible area, then we need to scroll.
					'
					Dim topOfRow As Integer
					' Pixels left below the row's top. For example, a client height of 400 and
					' a top of 380 leave 20, so a 50 pixel row needs scrollAmount 30.
					topOfRow = clientHeight - vr.GetTopOfRow(True)

					If topOfRow >= minScrollValue Then
						Return
					End If

					scrollAmount = minScrollValue - topOfRow
				End If
				Exit For
			End If
		Next i

		If Not fRowFound Then
			' If the row is not in the visible area, then simply make it the first row.
			'
			If exitEditMode AndAlso Not (Me.Layout.ActiveCell Is Nothing) Then
				Me.Layout.ActiveCell.ExitEditMode()
			End If
			Me.SetFirstRow(row, True)
			Me.SetDestroyVisibleRows()
			Return
		End If

		If scrollAmount < 1 Then
			Return
		End If

		' Exit edit mode before scrolling
		If exitEditMode AndAlso Not (Me.Layout.ActiveCell Is Nothing) Then
			Me.Layout.ActiveCell.ExitEditMode()
		End If

		Dim firstCalculatebleRowTop As Integer = Me.Layout.ViewStyleImpl.GetFixedHeaderHeight()
		fRowFound = False
		For i = 1 To visibleRowCount - 1 ' index starts at 1 because the first row in the array is ignored.
			vr = Me.VisibleRows(i)

			If row.IsCard Then
				If row.ParentCollection Is vr.Row.ParentCollection Then
					fRowFound = True
				End If
			ElseIf vr.Row Is row Then
				fRowFound = True
			End If

			' Finds the first row, past the first, whose top clears scrollAmount plus the
			' fixed header height. Tiers below 2 scroll one line; others become the first row
			' directly.
			If fRowFound OrElse vr.GetTop() >= (scrollAmount + firstCalculatebleRowTop) Then
				If vr.Tier < 2 Then
					If Me.OnScroll(Me.ScrollBarInfo, ScrollEventType.SmallIncrement, exitEditMode, False) Then
						Me.lastScrollType = ScrollEventType.EndScroll
					End If
				Else
					Me.SetFirstRow(vr.Row, True)
					Me.SetDestroyVisibleRows()
				End If
				Return
			End If
		Next i
	End Sub ' EnsureRowIsFullyInView

	''' <summary>
	''' Sets the destroyVisibleRows flag in this region.
	''' </summary>
	Friend Sub SetDestroyVisibleRows()
		Me.SetDestroyVisibleRows(True, False)
	End Sub

	''' <summary>
	''' Sets the destroyVisibleRows flag in this region.
	''' </summary>
	Friend Sub SetDestroyVisibleRows(ByVal [Set] As Boolean)
		Me.SetDestroyVisibleRows([Set], False)
	End Sub

	Friend Sub SetDestroyVisibleRows(ByVal [Set] As Boolean, ByVal setScrollToBeginning As Boolean)
		' When rows collection is cleared, the layout may be null.
		'
		If Me.Layout IsNot Nothing Then
			Me.Layout.DirtyGridElement(False, False)
		End If

		Me.destroyVisibleRowsValue = [Set]

		If setScrollToBeginning Then
			Me.SetPivotItem(Nothing)
			Me.SetFirstRow(Nothing)
		End If
	End Sub

	Private Sub GetRegionRect(ByRef regionRect As Rectangle)
		Me.GetRegionRect(regionRect, Nothing, True, False)
	End Sub

	Private Sub GetRegionRect(ByRef regionRect As Rectangle, ByVal csr As ColScrollRegion)
		Me.GetRegionRect(regionRect, csr, True, False)
	End Sub

	Private Sub GetRegionRect(ByRef regionRect As Rectangle, ByVal csr As ColScrollRegion, ByVal clipToParent As Boolean)
		Me.GetRegionRect(regionRect, csr, clipToParent, False)
	End Sub

	Private Sub GetRegionRect(ByRef regionRect As Rectangle, ByVal colRegion As ColScrollRegion, ByVal clipToParent As Boolean, ByVal clipToDataArea As Boolean)
		If Not Me.ClonedFrom Is Nothing Then
			Me.ClonedFrom.GetRegionRect(regionRect)

			Return
		End If

		Dim dataAreaBounds As New Rectangle(0, 0, 0, 0)
		Dim dataAreaElement As UIElement = Nothing

		Dim layoutElement As UIElement = Me.Layout.GetUIElement(False)

		If Not layoutElement Is Nothing Then
			dataAreaElement = layoutElement.GetDescendant(GetType(DataAreaUIElement))

			If Not dataAreaElement Is Nothing Then
				dataAreaBounds = dataAreaElement.RectInsideBorders
			End If
		End If

		' If colRegion is Nothing then we get the origin and extent
		' of the whole data area
		'
		If Not colRegion Is Nothing Then
			regionRect.X = colRegion.Origin
			regionRect.Width = colRegion.Extent
		ElseIf Not dataAreaElement Is Nothing Then
			regionRect = dataAreaElement.Rect
		Else
			regionRect.X = Me.Layout.GetColScrollRegions(False).GetNextVisibleRegion(Nothing, False).Origin
			Dim lastVisibleCSR As ColScrollRegion = CType(Me.Layout.GetColScrollRegions(False).LastVisibleRegion, ColScrollRegion)
			regionRect.Width = lastVisibleCSR.Origin + lastVisibleCSR.Extent - regionRect.X
		End If

		regionRect.Y = Me.Origin
		regionRect.Height = Me.Extent

		' Intersect with the boundaries of the data area.
		'
		If clipToDataArea AndAlso Not dataAreaElement Is Nothing Then
			regionRect = Rectangle.Intersect(regionRect, dataAreaBounds)
		End If

		' If scrollbars are visible for the corresponding scroll
		' regions then reduce the size of the region
		'
		If Not colRegion Is Nothing AndAlso colRegion.WillScrollbarBeShown() Then
			regionRect.Height -= SystemInformation.HorizontalScrollBarHeight
		End If

		If Me.WillScrollbarBeShown() Then
			regionRect.Width -= SystemInformation.VerticalScrollBarWidth
		End If

		If clipToParent Then
			Me.Layout.ClipToParent(regionRect, True)
		End If
	End Sub

	Friend Function ScrollRows(ByVal scrollType As ScrollEventType, ByRef src As ScrollRowsContext) As Boolean
		' This only runs on a clone made by OnScroll. On the original it does nothing and
		' returns False.
		If Not Me.IsClone Then
			Return False
		End If

		Dim viewStyleImpl As ViewStyleBase = Me.Layout.ViewStyleImpl
		If viewStyleImpl Is Nothing Then
			Return False
		End If

		Dim newFirstRowScrollPos As Integer
		Dim tmpRow As UltraGridRow
		Dim rowScrollRange As Integer

		Select Case scrollType
			Case ScrollEventType.ThumbTrack
				rowScrollRange = Me.Layout.RowScrollRange - 1

				' The track position times scrollbarFactor is clamped to the last scroll
				' position.
				newFirstRowScrollPos = src.scrollTrackPos * Me.scrollbarFactor

				If newFirstRowScrollPos > rowScrollRange Then
					newFirstRowScrollPos = rowScrollRange
				End If

				tmpRow = Me.Layout.GetRowAtScrollPos(newFirstRowScrollPos)

				If Not tmpRow Is Nothing AndAlso tmpRow.Band.ScrollTipsEnabled Then
					Dim toolTip As ToolTip = Me.Layout.Grid.TooltipTool

					If Not toolTip Is Nothing Then
						' Use the cloned from region since the clone has an empty client rect.
						Dim rectScroll As Rectangle = Me.ClonedFrom.ScrollbarRect

						' The scrollbar rect is widened by one scrollbar width on each side.
						' The tip is then kept left of its left edge.
						rectScroll.X -= SystemInformation.VerticalScrollBarWidth
						rectScroll.Width += 2 * SystemInformation.VerticalScrollBarWidth

						' Convert into screen co-ordinates.
						rectScroll = CType(Me.Layout.Grid, System.Windows.Forms.Control).RectangleToScreen(rectScroll)

						Dim cursorPosition As Point = System.Windows.Forms.Cursor.Position

						' The tip's anchor is fixed when the tip first appears. It uses the
						' cursor Y, but never above the scrollbar top.
						If Not Me.ClonedFrom.isScrollTipActive Then
							' Only reset the scroll tip rect if we aren't already showing one.
							Dim tipStartRect As Rectangle = Me.ClonedFrom.scrollTipRectValue
							tipStartRect.X = rectScroll.X
							tipStartRect.Y = Math.Max(cursorPosition.Y, rectScroll.Y)
							tipStartRect.Size = Size.Empty
							Me.ClonedFrom.scrollTipRectValue = tipStartRect

							Me.ClonedFrom.isScrollTipActive = True
						End If

						Dim columnIndex As Integer = 0
						Dim strTip As String = tmpRow.GetScrollTip(columnIndex)

						If Not strTip Is Nothing AndAlso strTip.Length > 0 Then
							toolTip.SetMargin(3, 3, 0, 0)
							toolTip.ToolTipText = strTip

							Dim sizeReq As Size = toolTip.CalcRequiredSize()

							' A tip that would cross the left edge is shifted left. For
							' example, X 500, width 120 and edge 480 moves it by -140 to X
							' 360, ending at 480.
							If (Me.ClonedFrom.ScrollTipRect.X + sizeReq.Width) > rectScroll.Left Then
								Dim tipRect As Rectangle = Me.ClonedFrom.scrollTipRectValue
								tipRect.Offset(-(tipRect.X + sizeReq.Width - rectScroll.Left), 0)
								Me.ClonedFrom.scrollTipRectValue = tipRect
							End If
							' The tip rect only grows during one drag, never shrinks.
							If Me.ClonedFrom.ScrollTipRect.Width < sizeReq.Width Then
								Dim rectToSetWidth As Rectangle = Me.ClonedFrom.scrollTipRectValue
								rectToSetWidth.Width = sizeReq.Width
								Me.ClonedFrom.scrollTipRectValue = rectToSetWidth
							End If
							If Me.ClonedFrom.ScrollTipRect.Height < sizeReq.Height Then
								Dim rectToSetHeight As Rectangle = Me.ClonedFrom.scrollTipRectValue
								rectToSetHeight.Height = sizeReq.Height
								Me.ClonedFrom.scrollTipRectValue = rectToSetHeight
							End If

							toolTip.AutoPopDelay = 0
							toolTip.Font = CType(Me.Layout.Grid, System.Windows.Forms.Control).Font

							' The tip is shown again only if it is hidden or no longer covers
							' the required rect.
							If Not toolTip.Control.Visible OrElse (Not toolTip.Control.Bounds.Contains(Me.ClonedFrom.scrollTipRectValue)) Then
								toolTip.Show(Me.ClonedFrom.scrollTipRectValue, 0, True, True, True, rectScroll, True, False)
							End If
						End If

					End If
				End If

				' Unless ScrollStyle is Immediate, thumb tracking only updates the tip. Rows
				' move at ThumbPosition.
				If ScrollStyle.Immediate <> Me.Layout.ScrollStyle Then
					Return False
				End If

				If newFirstRowScrollPos > rowScrollRange Then
					newFirstRowScrollPos = rowScrollRange
				End If

				tmpRow = Me.Layout.GetRowAtScrollPos(newFirstRowScrollPos)

				' Don't regenerate the visible rows if the first row is not changing
				'
				Dim isFirstRowDifferent As Boolean = Me.firstRowValue IsNot tmpRow

				Me.SetFirstRow(tmpRow)

				If isFirstRowDifferent Then
					viewStyleImpl.RecreateRowList(Me)
				End If

				Me.ClonedFrom.SetDestroyVisibleRows(True)
				src.invalidate = True
				src.scrollDelta = 0

			Case ScrollEventType.ThumbPosition
				rowScrollRange = Me.Layout.RowScrollRange - 1

				newFirstRowScrollPos = src.scrollTrackPos * Me.scrollbarFactor

				If newFirstRowScrollPos > rowScrollRange Then
					newFirstRowScrollPos = rowScrollRange
				End If

				tmpRow = Me.Layout.GetRowAtScrollPos(newFirstRowScrollPos)

				Dim isFirstRowDifferent As Boolean = Me.firstRowValue IsNot tmpRow

				Me.SetFirstRow(tmpRow)
				If isFirstRowDifferent Then
					viewStyleImpl.RecreateRowList(Me)
				End If

				Me.ClonedFrom.SetDestroyVisibleRows(True)
				src.invalidate = True
				src.scrollDelta = 0

			Case ScrollEventType.EndScroll

				' Hide the scroll tip once we let go of the thumb
				If Me.ClonedFrom.isScrollTipActive Then
					Me.ClonedFrom.isScrollTipActive = False

					Dim tt As ToolTip = Me.Layout.Grid.TooltipTool

					If Not tt Is Nothing Then
						tt.Hide()
					End If
				End If
				viewStyleImpl.ScrollRows(src)

			Case Else
				viewStyleImpl.ScrollRows(src)

		End Select

		' InternalScrollToNewFirstRow fails only when BeforeRowRegionScroll is cancelled. If
		' the view style had already shifted pixels, the original region is repainted whole.
		If Not Me.InternalScrollToNewFirstRow(False) Then
			If Me.scrollOffsetValue <> 0 Then
				' The scrolling was cancelled, so repaint the region.
				Dim regionRect As New Rectangle(0, 0, 0, 0)

				Me.ClonedFrom.GetRegionRect(regionRect, Nothing, False)

				viewStyleImpl.ScrollRowsCancelled(src)

				If Not Me.Layout.Grid Is Nothing Then
					Me.Layout.Grid.ControlForGridDisplay.Invalidate(regionRect, False)
				End If
			End If
			Return False
		End If

		Return True
	End Function

	Friend Overrides Function OnScroll(ByVal scrollBar As UltraWinScrollBar.ScrollBarInfo, ByVal scrollType As ScrollEventType, ByVal exitEditMode As Boolean, ByVal invalidateRegion As Boolean) As Boolean
		If Not Me.Layout.ActiveCell Is Nothing Then
			If exitEditMode Then
				Me.Layout.ActiveCell.ExitEditMode()

				' If we couldn't exit the edit mode then don't let them scroll.
				'
				If Not Me.Layout.ActiveCell Is Nothing AndAlso Me.Layout.ActiveCell.IsInEditMode Then
					scrollBar.CancelScroll(True)
					Return False
				End If
			End If
		End If

		' Scrolling is done on a clone. Only InternalScrollToNewFirstRow copies the result
		' back, so a cancelled BeforeRowRegionScroll leaves this region as it was.
		Dim rsr As RowScrollRegion = Me.Clone()

		' If Clone returns null then the clone operation has been cancelled
		'
		If rsr Is Nothing Then
			Return False
		End If

		Dim isUpdating As Boolean = Not Me.Layout Is Nothing AndAlso Not Me.Layout.Grid Is Nothing AndAlso Me.Layout.Grid.IsUpdating

		' Don't update the control when the user is zipping through the scrollbar.
		'
		Dim updateFromVisibleRows As Boolean = Not isUpdating AndAlso Not Me.dontUpdateInOnScroll AndAlso _
			(ScrollEventType.LargeDecrement <> scrollType AndAlso _
			 ScrollEventType.LargeIncrement <> scrollType AndAlso _
			 ScrollEventType.ThumbPosition <> scrollType AndAlso _
			 Not (ScrollEventType.ThumbTrack = scrollType))

		Dim control As System.Windows.Forms.Control = Nothing
		If (Not Me.Layout Is Nothing) AndAlso (Not Me.Layout.Grid Is Nothing) Then
			control = Me.Layout.Grid.ControlForGridDisplay
		End If

		' Update the control first so that any pending paint gets processed.
		'
		If updateFromVisibleRows AndAlso Not isUpdating AndAlso Not Me.Layout.Grid Is Nothing AndAlso Not control Is Nothing AndAlso control.Created Then
			control.Update()
		End If

		Dim oldFirstRow As UltraGridRow = Me.firstRowValue

		Dim scrollableArea As New Rectangle(0, 0, 0, 0)
		Me.GetRegionRect(scrollableArea, Nothing, False, True)

		Dim wereCardsInView As Boolean = Me.AreCardsInView(True)

		' Do the actual scrolling.
		'
		Dim src As New ScrollRowsContext(scrollType, rsr, Me.ScrollBarInfo.Value, _
			Me.ScrollBarInfo.Minimum, Me.ScrollBarInfo.Maximum, scrollableArea)

		' forceScroll applies to this one scroll only and is cleared as soon as it is passed
		' on.
		src.forceScroll = Me.forceScroll
		Me.forceScroll = False

		Dim scrollOk As Boolean = rsr.ScrollRows(scrollType, src)

		If Not scrollOk Then
			Return False
		End If

		Me.ResetScrollInfo()

		Try
			If updateFromVisibleRows AndAlso Not control Is Nothing AndAlso control.Created Then
				Me.Layout.UIElement.InternalSuspendSyncMouseEnter()
				control.Update()
			End If

			If Not control Is Nothing AndAlso control.Created Then
				Dim rowScrollRegions As RowScrollRegionsCollection = Me.Layout.RowScrollRegions

				' Invalidate the area under the col scroll regions without a scrollbar
				' and exclude the horizontal scrollbar area from the scrolled area.
				'
				If Not rowScrollRegions Is Nothing AndAlso Me.IsLastVisibleRegion Then
					Dim scrollbarArea As Rectangle = scrollableArea
					scrollbarArea.Y = scrollableArea.Bottom - SystemInformation.HorizontalScrollBarHeight

					Dim colScrollRegions As ColScrollRegionsCollection = Me.Layout.GetColScrollRegions(False)
					For i As Integer = 0 To colScrollRegions.Count - 1
						Dim csr As ColScrollRegion = colScrollRegions(i)
						If csr.WillScrollbarBeShown() Then
							scrollableArea.Height = scrollbarArea.Top - scrollableArea.Top
						Else
							scrollbarArea.X = csr.Origin
							scrollbarArea.Width = csr.Extent
							If Not isUpdating Then
								control.Invalidate(scrollbarArea, False)
							End If
						End If
					Next i
				End If

				wereCardsInView = wereCardsInView OrElse Me.AreCardsInView(True)
				If src.scrollDelta <> 0 OrElse wereCardsInView Then
					Dim scrollParam As Short = 0

					src.scrollRect.X = scrollableArea.Left
					src.scrollRect.Width = scrollableArea.Width
					src.scrollRect = Rectangle.Intersect(src.scrollRect, scrollableArea)

					If scrollType = ScrollEventType.LargeDecrement OrElse scrollType = ScrollEventType.LargeIncrement Then
						invalidateRegion = True
					End If

					If Not updateFromVisibleRows Then
						invalidateRegion = True
					End If

					' Pixels are copied only for a scrollable background with no cards in view
					' and a non-empty scroll rect. Every other case repaints the whole
					' scrollable area and resets the cached scroll origin.
					If Not wereCardsInView AndAlso Me.Layout.IsBackgroundScrollable(True) AndAlso Not src.scrollRect.IsEmpty AndAlso Not invalidateRegion Then
						Dim destRect As Rectangle = src.scrollRect
						Dim exposedRect As Rectangle = src.scrollRect

						destRect.Offset(0, src.scrollDelta)
						destRect = Rectangle.Intersect(destRect, scrollableArea)

						If Not destRect.IsEmpty Then
							If src.invalidate Then
								src.invalidRect.X = scrollableArea.Left
								src.invalidRect.Width = scrollableArea.Right - src.invalidRect.X
								src.invalidRect = Rectangle.Intersect(src.invalidRect, scrollableArea)

								Dim overlap As Rectangle = Rectangle.Intersect(src.invalidRect, destRect)

								' If the area already due for repaint overlaps the top or
								' bottom of the destination, the destination is trimmed so
								' those pixels are not copied and then painted again.
								If Not overlap.IsEmpty Then
									If overlap.Top = destRect.Top Then
										destRect.Y = overlap.Bottom
									ElseIf overlap.Bottom = destRect.Bottom Then
										destRect.Height = overlap.Top - destRect.Top
									End If
								End If
							End If

							' A negative delta moves content up, so the strip exposed is below
							' the destination; otherwise it is above.
							If src.scrollDelta < 0 Then
								exposedRect.Y = destRect.Bottom
								exposedRect.Height = scrollableArea.Bottom - exposedRect.Top
							Else
								exposedRect.Height = destRect.Top - exposedRect.Top
							End If

							exposedRect = Rectangle.Intersect(exposedRect, scrollableArea)

							Me.cachedScrollOriginValue -= src.scrollDelta

							Dim updateRect As Rectangle = Rectangle.Empty

							If Not isUpdating Then
								If TypeOf control Is UltraGridBase Then
									DirectCast(control, UltraGridBase).InternalScrollControl(0, src.scrollDelta, scrollableArea, destRect, updateRect, False, True, True, scrollParam)
								Else
									DrawUtility.ScrollControl(control, 0, src.scrollDelta, scrollableArea, destRect, updateRect, False, True, True, scrollParam)
								End If

								control.Invalidate(exposedRect, False)
								control.Update()
							End If
						Else
							src.invalidRect = scrollableArea
							src.invalidate = True
							Me.cachedScrollOriginValue = ScrollRegionBase.SCROLL_ORIGIN_BASE
						End If
					Else
						src.invalidRect = scrollableArea
						src.invalidate = True
						Me.cachedScrollOriginValue = ScrollRegionBase.SCROLL_ORIGIN_BASE
					End If
				End If

				' Invalidate the invalidated area.
				If src.invalidate Then
					src.invalidRect = Rectangle.Intersect(src.invalidRect, scrollableArea)
					If Not src.invalidRect.IsEmpty AndAlso Not isUpdating Then
						control.Invalidate(src.invalidRect, False)
					End If
				End If

				If updateFromVisibleRows AndAlso Not isUpdating Then
					control.Update()
				End If
			End If
		Finally
			' Mouse-enter syncing was suspended before the first Update; it is resumed here
			' even if painting throws.
			If Not control Is Nothing AndAlso control.Created AndAlso Me.Layout.UIElement.InternalIsSyncMouseEnterSuspended Then
				Me.Layout.UIElement.InternalResumeSyncMouseEnter()

				If updateFromVisibleRows Then
					control.Update()
				End If
			End If
		End Try

		' AfterRowRegionScroll is raised only when the first row actually changed.
		If oldFirstRow IsNot Me.firstRowValue AndAlso Not Me.Layout.Grid Is Nothing Then
			Me.Layout.Grid.FireAfterRowRegionScroll(New RowScrollRegionEventArgs(Me))
		End If

		Return True
	End Function

	Friend Function Clone() As RowScrollRegion
		' MemberwiseClone shares references. The visible rows are reset so the clone builds
		' its own collection instead of modifying the original's.
		Dim clonedRegion As RowScrollRegion = DirectCast(MyBase.MemberwiseClone(), RowScrollRegion)

		If clonedRegion Is Nothing Then
			Return Nothing
		End If

		' Other code gets the first row's index, scroll position etc off of the source.
		'
		clonedRegion.clonedFromRegion = Me

		' Set the visible rows to null so it gets regenerated for the clone.
		'
		clonedRegion.visibleRowsValue = Nothing

		If clonedRegion.VisibleRows Is Nothing Then
			Return Nothing
		End If

		clonedRegion.extentLastResize = Me.extentLastResize
		clonedRegion.scrollOffsetValue = Me.ScrollOffset
		clonedRegion.lastScrollDelta = Me.lastScrollDelta
		clonedRegion.lastScrollType = Me.lastScrollType

		clonedRegion.tagValue = MyBase.Tag

		Me.CopyState(clonedRegion, Me)

		' The memberwise copy already holds the same first row, so this call returns early and
		' does not dirty the grid element.
		clonedRegion.SetFirstRow(Me.firstRowValue)

		Return clonedRegion
	End Function 'Clone

	' Copies the public properties from one region into another.
	'
	Friend Sub CopyState(ByVal target As RowScrollRegion, ByVal source As RowScrollRegion)
		target.Extent = source.Extent
		target.Origin = source.Origin
		target.Scrollbar = source.Scrollbar
		target.SizingMode = source.SizingMode
		target.Hidden = source.Hidden
	End Sub

	Private Function GetScrollPosition() As Integer
		If Me.firstRowValue Is Nothing Then
			Return 0
		End If

		' A top-level first row with no previous sibling, counting the template add row, is
		' always reported at position 0.
		If Me.firstRowValue.ParentRow Is Nothing AndAlso Not Me.firstRowValue.HasPrevSibling(True, IncludeRowTypes.TemplateAddRow) Then
			Return 0
		End If

		Return Me.firstRowValue.ScrollPosition
	End Function

	' Returns the last scroll position which may be scrolled to.
	'
	Friend Function GetMaxScrollPosition() As Integer
		Return Me.GetMaxScrollPosition(False)
	End Function

	Friend Function GetMaxScrollPosition(ByVal scrollToFill As Boolean) As Integer
		Dim layout As UltraGridLayout = Me.Layout

		' With ScrollToLastItem, no probing is done and the result is not cached: the maximum
		' is simply the last scroll position.
		If layout Is Nothing OrElse ScrollBounds.ScrollToLastItem = layout.ScrollBounds Then
			Dim max As Integer = 0

			If Not layout Is Nothing Then
				max = layout.RowScrollRange - 1

				' If the last row is the only visible row in its collection, then
				' adjust the last row scroll position.
				'
				If layout.ViewStyleImpl.HasMultiRowTiers Then
					Dim lastRow As UltraGridRow
					lastRow = layout.GetRowAtScrollPos(max)

					While max > 0 AndAlso Not lastRow Is Nothing AndAlso Not lastRow.ParentCollection Is Nothing AndAlso 1 = lastRow.ParentCollection.VisibleRowCount
						max -= 1
						lastRow = lastRow.ParentRow
					End While
				End If
			End If

			Return max
		End If

		' The cached value is reused only while the layout's GrandVerifyVersion is unchanged.
		' Callers decrement verifiedMaxScrollPositionVersion to force a recompute, because a
		' version just matched to the layout then no longer matches it.
		If Me.cachedMaxScrollPosition < 0 OrElse Me.verifiedMaxScrollPositionVersion <> layout.GrandVerifyVersion Then
			' Guard against infinite recursion.
			If Me.inGetMaxScrollPosition Then
				Return layout.RowScrollRange - 1
			End If

			Dim oldDontUpdateInOnScroll As Boolean = Me.dontUpdateInOnScroll
			Dim oldDestroyVisibleRows As Boolean = Me.destroyVisibleRowsValue
			Dim oldFirstRow As UltraGridRow = Me.FirstRow

			' The probing below moves firstRowValue and rebuilds the row list many times.
			' Updates in OnScroll are suppressed, and destroyVisibleRowsValue is cleared so
			' nothing regenerates rows mid-probe. All of this state is restored in the Finally
			' block.
			Me.dontUpdateInOnScroll = True

			Me.destroyVisibleRowsValue = False

			Me.inGetMaxScrollPosition = True

			Try
				Dim cnt As Integer = layout.RowScrollRange

				' If there is only one row, then don't bother calculating the max scroll index.
				'
				If cnt <= 1 Then
					' For 0 or 1 positions, the maximum is 0.
					Me.cachedMaxScrollPosition = Math.Max(0, cnt - 1)
					Me.verifiedMaxScrollPositionVersion = layout.GrandVerifyVersion
				Else
					Dim maxScrollPositionIndex As Integer = cnt - 1
					Dim scrollbarVisibility As ScrollbarVisibility = If(layout.ColScrollRegions.AreScrollbarsVisible(True), ScrollbarVisibility.Visible, ScrollbarVisibility.Hidden)
					Dim lastVisibleRow As UltraGridRow = Nothing

					While maxScrollPositionIndex >= 0
						Dim row As UltraGridRow = layout.GetRowAtScrollPos(maxScrollPositionIndex)
						If row Is Nothing Then
							Exit While
						End If

						Me.firstRowValue = row
						layout.ViewStyleImpl.RecreateRowList(Me)

						If Not IsLastRowVisible(scrollbarVisibility) Then
							Exit While
						End If

						lastVisibleRow = Me.firstRowValue

						maxScrollPositionIndex -= 1
					End While

					' If even the last scroll position does not show the last row completely,
					' the maximum falls back to RowScrollRange - 1.
					Me.cachedMaxScrollPosition = If(Not lastVisibleRow Is Nothing, lastVisibleRow.ScrollPosition, cnt - 1)

					' Restore the first visible row.
					Me.firstRowValue = oldFirstRow
					layout.ViewStyleImpl.RecreateRowList(Me)

					' When scrolling to fill, scroll the last visible row into view.
					'
					If scrollToFill AndAlso Not lastVisibleRow Is Nothing AndAlso IsLastRowVisible(scrollbarVisibility) Then
						' oldFirstRow is reassigned here so that the Finally block, which
						' restores firstRowValue from oldFirstRow, keeps the filled position
						' instead of undoing it.
						oldFirstRow = lastVisibleRow
						Me.firstRowValue = oldFirstRow
						layout.ViewStyleImpl.RecreateRowList(Me)
					End If
				End If

				Me.verifiedMaxScrollPositionVersion = layout.GrandVerifyVersion
			Finally
				Me.inGetMaxScrollPosition = False

				Me.dontUpdateInOnScroll = oldDontUpdateInOnScroll
				Me.destroyVisibleRowsValue = oldDestroyVisibleRows
				Me.firstRowValue = oldFirstRow
			End Try
		End If

		Return Me.cachedMaxScrollPosition
	End Function

	Friend Sub EnsureScrollRegionFilled()
		Me.EnsureScrollRegionFilled(False)
	End Sub

	Friend Sub EnsureScrollRegionFilled(ByVal calledFromRegenerateVisibleRows As Boolean)
		If Not Me.Layout Is Nothing AndAlso Me.Layout.ScrollBounds = ScrollBounds.ScrollToFill Then
			If Not calledFromRegenerateVisibleRows Then
				' Forces the max scroll position to be recomputed. RegenerateVisibleRows skips
				' this.
				Me.verifiedMaxScrollPositionVersion -= 1
			End If

			Me.GetMaxScrollPosition(True)
		End If
	End Sub

	Protected Overrides Sub ResetScrollInfo()
		If Me.IsClone Then
			Me.ClonedFrom.ResetScrollInfo()
			Return
		End If

		If Me.scrollBarInfoValue Is Nothing Then
			Return
		End If

		' If there are no bands then there's nothing to scroll.
		If Me.Layout.Bands.Count < 1 Then
			Return
		End If

		Dim value As Integer
		Dim max As Integer = Me.GetMaxScrollPosition()

		' The largeChange is 2/3 of the number of rows that fit inside the current extent.
		Dim largeChange As Integer = CInt(Fix(Me.Extent / Math.Max(Me.Layout.BandZero.RowHeightResolved, Me.Layout.BandZero.GetMinRowHeight()) * (2.0 / 3.0)))
		value = Me.GetScrollPosition()

		' With few rows, largeChange is capped at max. When max is 0, largeChange becomes 0,
		' max drops to -1, and it is then raised back to the minimum below.
		If largeChange > max Then
			largeChange = max
		End If

		' The maximum is padded by largeChange - 1, as on a standard scrollbar where the
		' highest reachable value is Maximum - LargeChange + 1. For example, max 50 with
		' largeChange 10 gives Maximum 59, whose highest reachable value is 50.
		max += largeChange - 1

		Me.scrollbarFactor = 1

		Dim minimum As Integer = 0
		Dim currentMax As Integer = max
		Dim currentLargeChange As Integer = largeChange
		Dim currentValue As Integer = value

		' A disabled grid keeps its current scrollbar values.
		If Not Me.Layout.Grid.Enabled Then
			Return
		End If

		Dim willScrollbarBeVisible As Boolean
		If Me.VisibleRows.Count < 1 Then
			willScrollbarBeVisible = False
		Else
			willScrollbarBeVisible = Not Me.VisibleRows(0).IsFirstRow OrElse _
				Not Me.IsLastRowVisible(True)
		End If

		' Scrollbar values are written only when the region is not showing everything. The
		' value is clamped into the range. Any exception while assigning is discarded.
		If willScrollbarBeVisible Then
			Try
				If minimum < 0 Then
					minimum = 0
				End If

				If currentMax < minimum Then
					currentMax = minimum
				End If

				Me.ScrollBarInfo.Minimum = minimum
				Me.ScrollBarInfo.Maximum = currentMax
				Me.ScrollBarInfo.LargeChange = currentLargeChange
				Me.ScrollBarInfo.Value = Math.Max(minimum, Math.Min(currentMax, currentValue))
			Catch
			End Try
		End If
	End Sub

	Friend Function IsFirstRowVisible() As Boolean
		Dim firstVisibleRow As VisibleRow = If(Me.VisibleRows.Count > 0, Me.VisibleRows(0), Nothing)

		Return Not (firstVisibleRow Is Nothing) AndAlso firstVisibleRow.IsAbsoluteFirstRow()
	End Function

	''' <summary>
	''' Returns true of false depending on whether last row is visible in the region.
	''' </summary>
	Friend Function IsLastRowVisible() As Boolean
		Return Me.IsLastRowVisible(False)
	End Function

	Friend Function IsLastRowVisible(ByVal assumeColScrollbarsVisible As Boolean) As Boolean
		Return IsLastRowVisible(If(assumeColScrollbarsVisible, RowScrollRegion.ScrollbarVisibility.Visible, RowScrollRegion.ScrollbarVisibility.Check))
	End Function

	Friend Function IsLastRowVisible(ByVal colScrollbarVisibility As RowScrollRegion.ScrollbarVisibility) As Boolean

		If Me.VisibleRows.Count < 1 Then
			Return False
		End If

		Dim lastRow As VisibleRow = Me.VisibleRows(Me.VisibleRows.Count - 1)
		Dim scrollbarHeight As Integer = SystemInformation.HorizontalScrollBarHeight
		Dim regionBottom As Integer = Me.Origin + Me.Extent

		' A single visible row that is the absolute last row counts as visible regardless of
		' height.
		If Me.VisibleRows.Count = 1 AndAlso lastRow.IsAbsoluteLastRow(True) Then
			Return True
		End If

		' If the last row is not visible then return false.
		If regionBottom < lastRow.BottomInClient Then
			Return False
		End If

		' Take into account the horizontal scrollbar of the last region.
		'
		If Me.IsLastVisibleRegion Then
			Dim hasHorzScrollbar As Boolean

			If ScrollbarVisibility.Visible = colScrollbarVisibility Then
				hasHorzScrollbar = True
			ElseIf ScrollbarVisibility.Hidden = colScrollbarVisibility Then
				hasHorzScrollbar = False
			Else
				hasHorzScrollbar = Me.Layout.GetColScrollRegions(False).AreScrollbarsVisible(True)
			End If

			If hasHorzScrollbar Then
				regionBottom -= scrollbarHeight

				If regionBottom <= lastRow.BottomInClient Then
					Return False
				End If
			End If
		End If

		If Not lastRow.IsAbsoluteLastRow(True) Then
			Return False
		End If

		' Take into account any summaries shown with the last row.
		'
		Dim lastRowHeight As Integer = lastRow.BottomWithRowSpacingInClient + lastRow.GetHeightForSummariesHelper()

		If regionBottom < lastRowHeight Then
			Return False
		End If

		Return True
	End Function 'IsLastRowVisible

	Private Function InternalScrollToNewFirstRow(ByVal invalidate As Boolean) As Boolean
		If Not Me.IsClone Then
			Return False
		End If

		Dim newRowsNeedToBeGenerated As Boolean = False

		' BeforeRowRegionScroll is raised only when the first row changes. Cancelling leaves
		' the original region untouched.
		If Me.ClonedFrom.firstRowValue IsNot Me.firstRowValue Then
			newRowsNeedToBeGenerated = True

			' Fire the BeforeRowRegionScroll event on the grid; it can be cancelled.
			'
			Dim bgCtrl As UltraGridBase = Me.Layout.Grid
			If Not bgCtrl Is Nothing Then
				Dim beforeRowRegionScrollEventArgs As New BeforeRowRegionScrollEventArgs(Me, Me.ClonedFrom)
				bgCtrl.FireBeforeRowRegionScroll(beforeRowRegionScrollEventArgs)
				Dim cancel As Boolean = beforeRowRegionScrollEventArgs.Cancel

				If cancel Then
					Return False
				End If
			End If
		End If

		' Copy the state of this region to the cloned from region
		Me.ClonedFrom.scrollOffsetValue = Me.scrollOffsetValue
		Me.ClonedFrom.lastScrollDelta = Me.lastScrollDelta
		Me.ClonedFrom.lastScrollType = Me.lastScrollType

		' A clone with no rows clears the original's rows.
		If Not Me.visibleRowsValue Is Nothing Then
			Me.ClonedFrom.VisibleRows.CopyFrom(Me.VisibleRows)
		Else
			Me.ClonedFrom.VisibleRows.InternalClear()
		End If

		Me.ClonedFrom.SetFirstRow(Me.firstRowValue, invalidate)

		If newRowsNeedToBeGenerated Then
			Me.ClonedFrom.SetDestroyVisibleRows(True)
		End If

		Return True

	End Function 'InternalScrollToNewFirstRow

	Friend Sub SetFirstRow(ByVal newFirstRow As UltraGridRow)
		Me.SetFirstRow(newFirstRow, True)
	End Sub

	Friend Sub SetFirstRow(ByVal newFirstRow As UltraGridRow, ByVal invalidate As Boolean)
		' If setting firstRow to the same row as the current one, then 
		' don't bother invalidating anything.
		'
		If Me.firstRowValue Is newFirstRow Then
			Return
		End If

		' Setting the first row on a clone never dirties the grid element.
		If invalidate AndAlso Not Me.IsClone Then
			Me.Layout.DirtyGridElement(False)
		End If

		Me.firstRowValue = newFirstRow
	End Sub

	Friend Shadows Property LastScrollType() As ScrollEventType
		Get
			Return MyBase.lastScrollType
		End Get
		Set(ByVal Value As ScrollEventType)
			MyBase.lastScrollType = Value
		End Set
	End Property

	Friend Property ScrollOffset() As Integer
		Get
			Return Me.scrollOffsetValue
		End Get
		Set(ByVal Value As Integer)
			Me.scrollOffsetValue = Value
		End Set
	End Property

	Friend Sub ClearVisibleRows()
		' Uses the field directly, so the collection must already exist.
		Me.visibleRowsValue.InternalClear()
	End Sub

	Friend Sub PopFrontVisibleRow()
		Dim tmpRow As VisibleRow = Me.VisibleRows(0)

		If Not tmpRow Is Nothing Then
			Me.VisibleRows.InternalRemove(tmpRow)
		End If
	End Sub

	Friend Overrides Sub CheckIfSizeChanged()
		Dim grid As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)

		If grid Is Nothing Then
			Return
		End If

		' A size change arriving during AfterColRegionSize is deferred. The interruption makes
		' the grid element dirty after the next AfterRowRegionSize.
		If grid.IsEventInProgress(GridEventIds.AfterColRegionSize) Then
			Me.eventInterrupted = True
			Return
		End If

		If Not (grid.Visible) OrElse Me.Hidden OrElse grid.FirstDraw Then
			Return
		End If

		' Use ClippedExtent instead of Extent since Extent may be more than the
		' grid's client area.
		'
		Dim currExtent As Int32 = Me.ClippedExtent

		' AfterRowRegionSize is raised only when the clipped extent differs from the last one
		' reported.
		If currExtent <> Me.extentLastResize Then
			Me.extentLastResize = currExtent

			Dim e As New RowScrollRegionEventArgs(Me)

			grid.FireEvent(GridEventIds.AfterRowRegionSize, e)

			If Me.eventInterrupted Then
				Me.Layout.DirtyGridElement(False, True)
			End If
		End If
	End Sub 'CheckIfSizeChanged

	Friend Sub RemoveVisibleRow(ByVal visibleRow As VisibleRow)
		Me.visibleRowsValue.InternalRemove(visibleRow)
	End Sub

	Friend Sub PopBackVisibleRow()
		Dim temp As VisibleRow = Me.visibleRowsValue.LastRow

		If Not temp Is Nothing Then
			Me.visibleRowsValue.InternalRemove(temp)
		End If
	End Sub

	Friend Overrides Sub PositionScrollbar(ByVal resetScrollInfo As Boolean)
		If Not Me.scrollBarInfoValue Is Nothing AndAlso Me.scrollBarInfoValue.IsThumbInDrag Then
			Return
		End If

		' If we don't know the scrollbar rect, we have to wait until it's set
		'
		If Not Me.scrollbarRectSet Then
			Me.scrollbarPositionDirty = True

			Return
		End If

		If Me.IsClone Then
			Me.clonedFromRegion.PositionScrollbar(resetScrollInfo)

			Return
		End If

		Me.scrollbarPositionDirty = False

		' determine if a scrollbar needs to be shown
		Dim scrollbarVisible As Boolean = Me.WillScrollbarBeShown() AndAlso Not Me.Hidden

		' Recache the scrollbar rect if it isn't consistent with the scrollbar visibility.
		'
		If scrollbarVisible <> Not Me.ScrollbarRect.IsEmpty Then
			Me.scrollbarRectSet = False
			Me.scrollbarPositionDirty = True

			Me.Layout.DirtyGridElement()

			scrollbarVisible = Not scrollbarVisible
		ElseIf resetScrollInfo Then
			Me.ResetScrollInfo()
		End If

		Me.ShowScrollbar(scrollbarVisible, resetScrollInfo)
	End Sub

	Friend Function GetLastVisibleRow(ByVal band As UltraGridBand) As UltraGridRow
		If Me.visibleRowsValue Is Nothing OrElse Me.visibleRowsValue.Count <= 0 Then
			Return Nothing
		End If

		Dim i As Int32

		' Only consider rows whose bottom is within the client area of the region.
		'
		Dim regionClientHeight As Int32 = Me.GetClientHeight(Me.Layout.GetActiveColScrollRegion(False))

		For i = Me.visibleRowsValue.Count - 1 To 0 Step -1
			' Only rows ending within the client height count, checked from the bottom up.
			If Me.visibleRowsValue(i).Bottom <= regionClientHeight AndAlso Me.visibleRowsValue(i).Band Is band Then
				Return Me.visibleRowsValue(i).Row
			End If
		Next i
		Return Nothing
	End Function

	''' <summary>
	''' Returns the visible row in the VisibleRows collection associated with the specified row.
	''' </summary>
	Friend Function GetVisibleRow(ByVal row As UltraGridRow) As VisibleRow
		If Me.VisibleRows Is Nothing Then Return Nothing

		For i As Integer = 0 To Me.VisibleRows.Count - 1
			Dim vr As VisibleRow = Me.VisibleRows(i)

			If row Is vr.Row Then
				Return vr
			End If
		Next

		Return Nothing
	End Function

	Friend Function GetFirstVisibleRow(ByVal band As UltraGridBand) As UltraGridRow
		If Me.visibleRowsValue Is Nothing OrElse Me.visibleRowsValue.Count <= 0 Then
			Return Nothing
		End If

		' Only consider rows that are in the client rect.
		'
		Dim partialyVisibleRowClientRect As New Rectangle(0, 0, 0, 0)

		Me.GetRegionRect(partialyVisibleRowClientRect, Me.Layout.GetActiveColScrollRegion(False))

		Dim i As Integer
		For i = 0 To Me.visibleRowsValue.Count - 1
			Dim rowTop As Integer

			' Tops are converted from region offsets to grid coordinates. The scan stops once
			' a row starts at or below the bottom.
			rowTop = Me.visibleRowsValue(i).GetTopOfRow() + Me.Origin

			If rowTop >= partialyVisibleRowClientRect.Bottom Then
				Return Nothing
			End If

			If rowTop >= partialyVisibleRowClientRect.Top AndAlso Me.visibleRowsValue(i).Band Is band Then
				Return Me.visibleRowsValue(i).Row
			End If
		Next i
		Return Nothing
	End Function

	Friend Sub KybdScroll(ByVal scrollType As ScrollEventType)
		Me.OnScroll(Me.ScrollBarInfo, scrollType)
		Me.lastScrollType = ScrollEventType.EndScroll
	End Sub

	Friend Function AreRowsSelectionCompatible(ByVal row1 As UltraGridRow, ByVal row2 As UltraGridRow) As Boolean
		' If two rows are not in the same band then return false
		'
		If row1.Band IsNot row2.Band Then
			Return False
		End If

		If TypeOf row1 Is UltraGridGroupByRow AndAlso Not TypeOf row2 Is UltraGridGroupByRow Then
			Return False
		End If

		If TypeOf row2 Is UltraGridGroupByRow AndAlso Not TypeOf row1 Is UltraGridGroupByRow Then
			Return False
		End If

		If TypeOf row1 Is UltraGridGroupByRow AndAlso TypeOf row2 Is UltraGridGroupByRow AndAlso _
			DirectCast(row1, UltraGridGroupByRow).Column IsNot DirectCast(row2, UltraGridGroupByRow).Column Then

			Return False
		End If

		If Not row1.CanSelectRow OrElse Not row2.CanSelectRow OrElse row1.IsUnModifiedAddRowFromTemplate OrElse row2.IsUnModifiedAddRowFromTemplate Then
			Return False
		End If

		Return True
	End Function

	Friend Function AreCardsInView(ByVal nonScrollableCardsOnly As Boolean) As Boolean
		If Me.Hidden Then Return False
		Dim cnt As Integer
		Dim i As Integer

		If Not Me.visibleRowsValue Is Nothing Then

			cnt = Me.visibleRowsValue.Count

			For i = 0 To cnt - 1

				If Me.visibleRowsValue(i).IsCardArea Then
					If nonScrollableCardsOnly Then
						' Compressed style cards are always considered present.
						'
						If Not Me.visibleRowsValue(i).Row Is Nothing AndAlso Me.visibleRowsValue(i).Row.Band.CardView AndAlso Me.visibleRowsValue(i).Row.Band.HasCardSettings AndAlso CardStyle.Compressed = Me.visibleRowsValue(i).Row.Band.CardSettings.StyleResolved Then
							Return True
						End If

						Dim screenBottom As Integer = Me.Extent

						If Not Me.Layout.AutoFitColumns AndAlso Me.IsLastVisibleRegion Then
							screenBottom -= SystemInformation.HorizontalScrollBarHeight
						End If

						' A card area taller than one card row needs, or one reaching the
						' bottom, counts as not scrollable by pixel copy.
						If Me.VisibleRows(i).Band.CalculateRequiredCardAreaHeight(1) < Me.VisibleRows(i).GetTotalHeight() Then
							Return True
						End If

						If Me.visibleRowsValue(i).Bottom >= screenBottom Then
							Return True
						End If
					Else
						Return True
					End If
				End If
			Next i
		End If

		Return False
	End Function

	Friend Function GetNearestSameBandRow(ByVal point As Point, ByVal LastGridItem As GridItemBase) As VisibleRow
		If Me.VisibleRows.Count < 1 OrElse LastGridItem Is Nothing Then
			Return Nothing
		End If

		Dim visibleRect As New Rectangle(0, 0, 0, 0)

		Me.GetRegionRect(visibleRect, Me.Layout.Grid.ActiveColScrollRegion)

		' Find the pivot row if it's compatible with the last grid item.
		'
		Dim pivotRow As UltraGridRow = Nothing

		If Not Me.pivotItem Is Nothing AndAlso Me.pivotItem.GetType() Is LastGridItem.GetType() Then
			pivotRow = Me.pivotItem.GetRow()

			If Not pivotRow Is Nothing AndAlso Not Me.AreRowsSelectionCompatible(pivotRow, LastGridItem.GetRow()) Then
				pivotRow = Nothing
			End If
		End If

		Dim nearestVisibleRow As VisibleRow = Nothing
		Dim lastItemVisibleRow As VisibleRow = Nothing
		Dim currentRow As UltraGridRow
		Dim vr As VisibleRow
		Dim pivotRowTop As Integer = 0
		Dim pivotRowBottom As Integer = 0
		Dim rowTop, rowBottom As Integer
		Dim foundPivotRow As Boolean = False
		Dim i As Integer

		For i = 0 To Me.visibleRowsValue.Count - 1
			vr = Me.visibleRowsValue(i)

			If Not vr.Row Is Nothing AndAlso Not vr.Row.HiddenResolved Then
				If Not pivotRow Is Nothing Then
					If vr.Row IsNot pivotRow Then
						Continue For
					End If

					pivotRowTop = Me.Origin + vr.GetTopOfRow()
					pivotRowBottom = pivotRowTop + vr.Row.TotalHeight
					foundPivotRow = True
					Exit For
				End If

				If LastGridItem.GetRow() Is vr.Row Then
					lastItemVisibleRow = vr
					Exit For
				End If
			End If
		Next i

		' If the pivot row is scrolled out of view, use the edge of the region
		' it was scrolled past.
		'
		If Not foundPivotRow Then
			' With the pivot row scrolled out, a positive drag count places it at the region's
			' top and a negative count at the bottom.
			If Me.rowsScrolledDuringDrag > 0 Then
				pivotRowTop = visibleRect.Top
				pivotRowBottom = visibleRect.Top
			End If

			If Me.rowsScrolledDuringDrag < 0 Then
				pivotRowTop = visibleRect.Bottom
				pivotRowBottom = visibleRect.Bottom
			End If
		End If

		' Above the region, the top row is returned if its selection is compatible.
		If point.Y < visibleRect.Top AndAlso Me.AreRowsSelectionCompatible(LastGridItem.GetRow(), Me.visibleRowsValue(0).Row) Then
			Return Me.visibleRowsValue(0)
		End If

		' Below the region, the lowest row fully inside is returned, unless it is incompatible
		' or hidden.
		If point.Y > visibleRect.Bottom Then
			For j As Integer = Me.visibleRowsValue.Count - 1 To 0 Step -1
				Dim candidate As VisibleRow = Me.visibleRowsValue(j)

				If candidate.Bottom <= visibleRect.Bottom Then
					If Not Me.AreRowsSelectionCompatible(LastGridItem.GetRow(), candidate.Row) OrElse candidate.Row.HiddenResolved Then
						Exit For
					End If

					Return candidate
				End If
			Next j
		End If

		' Search from the top when the mouse is above the pivot row, otherwise from the bottom.
		'
		Dim searchDownwards As Boolean = point.Y <= pivotRowTop OrElse pivotRow Is Nothing
		Dim visibleIndex As Integer = If(searchDownwards, 0, Me.visibleRowsValue.Count - 1)

		While visibleIndex >= 0 AndAlso visibleIndex < Me.visibleRowsValue.Count
			vr = Me.visibleRowsValue(visibleIndex)
			currentRow = vr.Row

			If Not currentRow.HiddenResolved AndAlso Me.AreRowsSelectionCompatible(vr.Row, LastGridItem.GetRow()) Then
				rowTop = Me.Origin + vr.GetTopOfRow()
				rowBottom = rowTop + currentRow.TotalHeight

				If rowTop < visibleRect.Bottom AndAlso rowBottom >= visibleRect.Top Then
					If point.Y >= rowTop Then
						If point.Y <= rowBottom Then
							nearestVisibleRow = vr
							Exit While
						End If

						If Not pivotRow Is Nothing AndAlso Not searchDownwards AndAlso rowTop >= pivotRowBottom Then
							nearestVisibleRow = vr
							Exit While
						End If
					ElseIf Not pivotRow Is Nothing Then
						If searchDownwards AndAlso rowTop <= pivotRowTop Then
							nearestVisibleRow = vr
							Exit While
						End If
					End If
				End If
			End If

			visibleIndex += If(searchDownwards, 1, -1)
		End While

		' If nothing matched, the row of the last grid item is used, or Nothing.
		If nearestVisibleRow Is Nothing Then
			Return lastItemVisibleRow
		End If

		Return nearestVisibleRow
	End Function

	Friend Function DoesDragNeedScroll(ByVal mouseLoc As Point, ByRef timerInterval As Integer) As Boolean
		Dim regionRect As New Rectangle(0, 0, 0, 0)

		' just return false if the mouse is inside of the area
		Me.GetRegionRect(regionRect, Me.Layout.Grid.ActiveColScrollRegion)

		If mouseLoc.Y >= regionRect.Top AndAlso mouseLoc.Y <= regionRect.Bottom Then
			Return False
		End If

		' The further the mouse is from the region, the faster the scrolling.
		'
		Dim delta As Int32 = 0

		Dim mouse_y As Int32 = mouseLoc.Y

		If mouse_y < regionRect.Top Then
			delta = regionRect.Top - mouse_y
		ElseIf regionRect.Bottom < mouse_y Then
			delta = mouse_y - regionRect.Bottom
		End If

		' The farther outside, the shorter the interval. For example, 55 pixels gives 100 ms,
		' and 6 or fewer gives 500 ms.
		If delta > 100 Then
			timerInterval = 40
		ElseIf delta > 80 Then
			timerInterval = 65
		ElseIf delta > 60 Then
			timerInterval = 80
		ElseIf delta > 50 Then
			timerInterval = 100
		ElseIf delta > 40 Then
			timerInterval = 150
		ElseIf delta > 20 Then
			timerInterval = 200
		ElseIf delta > 10 Then
			timerInterval = 300
		ElseIf delta > 6 Then
			timerInterval = 400
		Else
			timerInterval = 500
		End If

		' No need to scroll when the last or first row is already visible.
		'
		If mouse_y > regionRect.Bottom AndAlso Me.IsLastRowVisible() Then
			Return False
		End If

		If mouse_y < regionRect.Top AndAlso Me.IsFirstRowVisible() Then
			Return False
		End If

		Return True
	End Function

	Friend Sub DoDragScroll(ByVal mouseLoc As Point, ByVal timerInterval As Integer)
		Dim regionRect As New Rectangle(0, 0, 0, 0)

		Me.GetRegionRect(regionRect, Me.Layout.Grid.ActiveColScrollRegion)

		Dim scrollType As ScrollEventType = ScrollEventType.SmallDecrement

		If mouseLoc.Y < regionRect.Top Then
			scrollType = ScrollEventType.SmallDecrement
		ElseIf mouseLoc.Y > regionRect.Bottom Then
			scrollType = ScrollEventType.SmallIncrement
		Else
			Return
		End If

		Dim scrolled As Boolean = Me.OnScroll(Me.ScrollBarInfo, scrollType)
		Me.LastScrollType = ScrollEventType.EndScroll

		' Keep track of how many rows were scrolled since the drag started.
		'
		If scrolled Then
			If scrollType = ScrollEventType.SmallDecrement Then
				Me.rowsScrolledDuringDrag -= 1
				Return
			End If

			If scrollType = ScrollEventType.SmallIncrement Then
				Me.rowsScrolledDuringDrag += 1
			End If
		End If
	End Sub

#Region "Nested type: RowScrollRegionTypeConverter"

	''' <summary>
	''' Provides conversion capability to instance descriptors for this class
	''' </summary>
	Public NotInheritable Class RowScrollRegionTypeConverter
		Inherits ExpandableObjectConverter

		Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean

			If destinationType Is GetType(InstanceDescriptor) Then
				Return True
			End If

			Return MyBase.CanConvertTo(context, destinationType)
		End Function

		Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object

			If destinationType Is Nothing Then
				Throw New ArgumentNullException("destinationType")
			End If

			If destinationType Is GetType(InstanceDescriptor) AndAlso TypeOf value Is RowScrollRegion Then
				Dim region As RowScrollRegion = DirectCast(value, RowScrollRegion)

				' Use the one public overload of the constructor
				Dim ctor As System.Reflection.ConstructorInfo = GetType(RowScrollRegion).GetConstructor(New Type() {GetType(Integer)})

				If Not (ctor Is Nothing) Then
					' Designer code recreates the region through the public Integer
					' constructor, passing only its extent.
					Return New InstanceDescriptor(ctor, New Object() {region.Extent}, False)
				End If
			End If

			Return MyBase.ConvertTo(context, culture, value, destinationType)
		End Function
	End Class

#End Region

	Friend Enum ScrollbarVisibility As Integer
		''' <summary>
		''' Check asks the column regions whether they show scrollbars; Visible and Hidden
		''' assume the answer.
		''' </summary>
		Check = 0
		Visible = 1
		Hidden = 2
	End Enum

End Class 'RowScrollRegion

#End Region ' RowScrollRegion Class
