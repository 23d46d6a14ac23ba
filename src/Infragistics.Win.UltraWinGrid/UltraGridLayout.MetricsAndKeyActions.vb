#Region "Imports"

Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Imports Infragistics.Win
Imports Infragistics.Shared
#End Region ' Imports

Partial Public Class UltraGridLayout
	Inherits KeyedSubObjectBase
	Implements IScrollableRowCountManagerOwner

#Region "Member Variables"

	' BorderStyleResolved should be used to access this variable
	Private borderStyle As UIElementBorderStyle

	' parent grid

	' Band collection
	'

	'This is set when we are resizing a column
	'
	Private _snaking As Boolean

	' Cached Font Height value.
	'

	'When set to true, informs the grid to calculate the new horizontal offset
	'in draw of the grid, prior to drawing.
	Private _scrollColIntoViewPending As Boolean

	' To keep from recalculating the selection on each keydown
	Private _textControlPositionDirty As Boolean

	''' <summary>
	''' Incremented on each count change. Readers compare it with a saved copy rather than
	''' re-checking every row.
	''' </summary>
	Private _scrollableRowCountVersion As Int32

	''' <summary>
	''' True only while PerformAction hands a keyboard item to the selection strategy.
	''' </summary>
	Private _dontUpdateWhenSelecting As Boolean

	' Last row returned for a scroll position.
	' 

#End Region ' Member Variables

	' Rather than having to check on every row within the scrollarea if
	' the scrollable row count is too high, just check if it needs to be
	' checked since a row has been added.
	'
	Friend ReadOnly Property ScrollableRowCountVersion() As Int32
		Get
			Return Me._scrollableRowCountVersion
		End Get
	End Property

	''' <summary>
	''' Count changes also invalidate scroll positions, so the position version is bumped as
	''' well.
	''' </summary>
	Friend Sub BumpScrollableRowCountVersion()
		Me._scrollableRowCountVersion += 1

		Me.BumpScrollRowPositionVersion()
	End Sub

	''' <summary>
	''' A dirtied count from the manager bumps both the count version and the position version.
	''' </summary>
	Private Sub IScrollableRowCountManagerOwner_OnRowCountDirtied() Implements IScrollableRowCountManagerOwner.OnRowCountDirtied
		Me.BumpScrollableRowCountVersion()
	End Sub

	Friend Function GetUIElement(ByVal verify As Boolean) As UIElement
		Return Me.GetUIElement(verify, False)
	End Function

	''' <summary>
	''' Does nothing without an element. Reinitializes only when the rect differs from the
	''' display control's size at the origin, e.g. 0,0,300,200 against a 320 x 200 control.
	''' </summary>
	Friend Sub EnsureUIElementRectInitialized()
		Dim element As UIElement = Me.UIElement
		If (element Is Nothing) = False AndAlso element.Rect <> New Rectangle(Point.Empty, Me._grid.ControlForGridDisplay.Size) Then
			Me.GetUIElement(True, True)
		End If
	End Sub

	''' <summary>
	''' forceInitializeRect is ignored unless a grid with a display control is attached.
	''' </summary>
	Friend Function GetUIElement(ByVal verify As Boolean, ByVal forceInitializeRect As Boolean) As UIElement
		Dim mainUIElement As UIElement = Me.UIElement

		If forceInitializeRect AndAlso Me._grid IsNot Nothing AndAlso Me._grid.ControlForGridDisplay IsNot Nothing Then
			DirectCast(mainUIElement, UltraGridUIElement).InternalInitializeRect(True)
		End If

		If verify Then
			mainUIElement.VerifyChildElements(True)
		End If

		Return mainUIElement
	End Function

	' This property is supposed to be read-only and must not throw
	' when the layout is not attached to a grid.
	'
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
	Friend ReadOnly Property ActiveColScrollRegion() As ColScrollRegion
		Get
			' When attached, the grid owns the active region. A detached layout falls back to
			' the default active region, or Nothing.
			If Not (Me._grid Is Nothing) Then
				Return Me._grid.ActiveColScrollRegion
			Else
				Dim scrollRegionsCollection As ColScrollRegionsCollection = Me.ColScrollRegions

				If scrollRegionsCollection Is Nothing Then
					Return Nothing
				End If

				' the collection can be empty before the default region is created
				If scrollRegionsCollection.Count < 1 Then
					Return Nothing
				End If

				Return scrollRegionsCollection.DefaultActiveRegion
			End If
		End Get
	End Property

	' This property is supposed to be read-only and must not throw
	' when the layout is not attached to a grid.
	'
	<Browsable(False), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Friend ReadOnly Property ActiveRowScrollRegion() As RowScrollRegion
		Get
			If Not (Me._grid Is Nothing) Then
				Return Me._grid.ActiveRowScrollRegion
			Else
				Dim rowRegionsCollection As RowScrollRegionsCollection = Me.RowScrollRegions

				If rowRegionsCollection Is Nothing Then
					Return Nothing
				End If

				If rowRegionsCollection.Count < 1 Then
					Return Nothing
				End If

				Return rowRegionsCollection.DefaultActiveRegion
			End If
		End Get
	End Property

	''' <summary>
	''' Returns the given region if it belongs to this layout, otherwise the active one. A
	''' foreign region, or no active region, throws InvalidOperationException.
	''' </summary>
	Friend Function ValidateColRegionParam(ByVal colRegionParam As ColScrollRegion) As ColScrollRegion
		Dim region As ColScrollRegion = Nothing

		If Not (colRegionParam Is Nothing) Then
			region = colRegionParam

			If region.Layout Is Me = False Then
				Throw New InvalidOperationException(Infragistics.Shared.SR.GetString("LE_InvalidOperationException_175"))
			End If

			' The result is discarded; the call is kept for its effect on the collection.
			Me.GetColScrollRegions(True)
		Else
			region = Me.GetActiveColScrollRegion(True)
		End If

		If region Is Nothing Then
			Throw New InvalidOperationException(Infragistics.Shared.SR.GetString("LE_InvalidOperationException_176"))
		End If

		Return region
	End Function

	''' <summary>
	''' Unlike the column version, a foreign region throws ArgumentException. A Nothing argument
	''' reads the grid's active region, so the layout must be attached then.
	''' </summary>
	Friend Function ValidateRowRegionParam(ByVal rowScrollRegionParam As RowScrollRegion) As RowScrollRegion
		Dim region As RowScrollRegion = Nothing

		If Not (rowScrollRegionParam Is Nothing) Then

			region = rowScrollRegionParam

			' Check to see if the region belongs to this layout
			'
			If region.Layout Is Me = False Then
				Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_177"))
			End If
		Else
			region = Me._grid.ActiveRowScrollRegion
		End If

		If region Is Nothing Then
			Throw New InvalidOperationException(Infragistics.Shared.SR.GetString("LE_InvalidOperationException_178"))
		End If

		Return region

	End Function

	''' <exclude/>
	Friend Property ScrollColIntoViewPending() As Boolean
		Get
			Return Me._scrollColIntoViewPending
		End Get

		Set(ByVal Value As Boolean)
			Me._scrollColIntoViewPending = Value
		End Set
	End Property

	''' <summary>
	''' Merging needs the first style to be mergeable, and the second to be the same style or
	''' mergeable itself. E.g. Solid with Dotted gives True, while Inset with Solid on a
	''' non-flat screen grid gives False.
	''' </summary>
	Friend Function CanMergeAdjacentBorders( _
		ByVal borderStyle1 As UIElementBorderStyle, _
		ByVal borderStyle2 As UIElementBorderStyle) As Boolean

		Return ( _
			CanMergeAdjacentBorders(borderStyle1) AndAlso _
			((borderStyle1 = borderStyle2) OrElse CanMergeAdjacentBorders(borderStyle2)))

	End Function

	''' <summary>
	''' Solid, Default, Dotted and Dashed always merge. The Inset and Raised styles merge only
	''' in a print layout or flat grid, and every other style never merges.
	''' </summary>
	Friend Function CanMergeAdjacentBorders( _
		ByVal borderStyle As UIElementBorderStyle) As Boolean

		Select Case borderStyle

			Case UIElementBorderStyle.Solid
				Return True

			Case UIElementBorderStyle.Inset, UIElementBorderStyle.Raised, _
				 UIElementBorderStyle.InsetSoft, UIElementBorderStyle.RaisedSoft
				' always return true if this is a print layout or a flat grid
				'
				If Me.IsPrintLayout _
					OrElse (Not Me._grid Is Nothing AndAlso Me._grid.FlatMode) Then
					Return True
				End If

			Case UIElementBorderStyle.Default, UIElementBorderStyle.Dotted, _
				 UIElementBorderStyle.Dashed
				Return True

		End Select

		Return False

	End Function

	''' <summary>
	''' Every button style yields 3.
	''' </summary>
	Friend Function GetButtonThickness( _
		ByVal buttonStyle As UIElementButtonStyle) As Integer

		Return 3
	End Function

	''' <summary>
	''' Default, Dotted, Dashed, Solid and the soft styles give 1. Inset, Raised and Rounded1
	''' give 2, or 1 in a print layout or flat grid. Any other style gives 0.
	''' </summary>
	Friend Function GetBorderThickness( _
		ByVal borderStyle As UIElementBorderStyle) As Integer

		Dim border As Integer = 0

		Select Case borderStyle
			Case UIElementBorderStyle.Default, _
					UIElementBorderStyle.Dotted, _
					UIElementBorderStyle.Dashed, _
					UIElementBorderStyle.Solid, _
					UIElementBorderStyle.InsetSoft, _
					UIElementBorderStyle.RaisedSoft
				border = 1

			Case UIElementBorderStyle.Inset, _
				UIElementBorderStyle.Raised, _
				UIElementBorderStyle.Rounded1

				' only 1 if this is a print layout or a flat grid
				'
				If Me.IsPrintLayout OrElse (Not Me._grid Is Nothing AndAlso Me._grid.FlatMode) Then
					border = 1
				Else
					border = 2
				End If
		End Select

		Return border
	End Function

	' This property is supposed to be read-only and must not throw
	' when the Grid property is Nothing.
	'
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
	Friend ReadOnly Property SizeOfImages() As Size
		Get
			If Not (Me._grid Is Nothing) Then
				Return Me._grid.GetSizeOfImages()
			Else
				Return New Size(0, 0)
			End If
		End Get
	End Property

	Friend ReadOnly Property RowScrollRange() As Integer
		Get
			Return CType(Me, IScrollableRowCountManagerOwner).ScrollableRowCountManager.ScrollableRowCount
		End Get
	End Property

	Friend ReadOnly Property BandZero() As UltraGridBand
		Get
			Dim bandList As BandsCollection = Me._bands

			If Not bandList Is Nothing AndAlso bandList.Count > 0 Then
				Return bandList(0)
			End If

			Return Nothing
		End Get
	End Property

	''' <summary>
	''' Same fallback as ActiveColScrollRegion, passing initializeMetrics through when a grid is
	''' attached.
	''' </summary>
	Friend Function GetActiveColScrollRegion(ByVal initializeMetrics As Boolean) As ColScrollRegion
		If Not (Me._grid Is Nothing) Then
			Return Me._grid.GetActiveColScrollRegion(initializeMetrics)
		Else
			Dim colRegions As ColScrollRegionsCollection = Me.GetColScrollRegions(True)

			If colRegions Is Nothing Then
				Return Nothing
			End If

			If colRegions.Count < 1 Then
				Return Nothing
			End If

			Return colRegions.DefaultActiveRegion
		End If
	End Function

	''' <summary>
	''' One-entry cache. It is reused only while the row is not disposed and its ScrollPosition
	''' still equals pos, so a row that moved is looked up again.
	''' </summary>
	Friend Function GetRowAtScrollPos( _
		ByVal pos As Integer) As UltraGridRow

		' Cache the last row at scroll position and return it if asked again.
		' 
		If Not Me.lastScrollPositionRow Is Nothing _
			AndAlso Not Me.lastScrollPositionRow.Disposed _
			AndAlso Me.lastScrollPositionRow.ScrollPosition = pos Then
			Return Me.lastScrollPositionRow
		End If

		Me.lastScrollPositionRow = CType(Me, IScrollableRowCountManagerOwner).ScrollableRowCountManager.GetRowAtScrollPosition(pos)
		Return Me.lastScrollPositionRow
	End Function

	''' <summary>
	''' Returns 10 only when there are no bands. Otherwise it starts from band 0's minimum and
	''' lowers it by any later band whose HiddenResolved is False. _bands must not be Nothing.
	''' </summary>
	Friend ReadOnly Property MinRowHeight() As Integer
		Get
			Dim minHeight As Integer = 10
			Dim bl As BandsCollection = Me._bands

			If bl.Count > 0 Then
				Dim i As Integer = 0

				' take initial band and initialize min row height
				'
				minHeight = bl(i).GetMinRowHeight()
				i += 1

				' loop thru the remaining bands updating the min row height
				' if necessary
				'
				Do While i < bl.Count

					If Not bl(i).HiddenResolved Then
						minHeight = System.Math.Min(minHeight, bl(i).GetMinRowHeight())
					End If

					i += 1
				Loop
			End If

			Return minHeight
		End Get
	End Property

	''' <summary>
	''' Nothing when detached, which makes the measuring methods return the 20-pixel fallback.
	''' </summary>
	Private ReadOnly Property FontDefault() As Font
		Get
			Dim font As Font = Nothing

			If Not Me._grid Is Nothing Then
				font = Me._grid.Font
			End If

			Return font
		End Get
	End Property

	''' <summary>
	''' Zeroing both caches forces the next request to measure with the new font.
	''' </summary>
	Friend Sub OnBaseFontChanged()
		Me.cachedFontHeight = 0
		Me.cachedBaseFontHeight = 0

		Me.Bands.OnBaseFontChanged()
	End Sub

	Friend ReadOnly Property DefaultFontHeight() As Integer
		Get
			' If we don't have a cached value, calculate it
			' and then cache it
			'
			If Me.cachedFontHeight < 1 Then

				If Me.HasAppearance Then
					Dim appData As AppearanceData = Me.Appearance.Data
					Me.cachedFontHeight = Me.CalculateFontHeight(appData)
				Else
					Me.cachedFontHeight = Me.CalculateFontHeight(DirectCast(Nothing, Font))
				End If
			End If

			Return Me.cachedFontHeight
		End Get
	End Property

	''' <summary>
	''' A font built from appearance data is temporary and disposed after measuring. fontNormal
	''' points at it only when it was created, so the grid's font is never disposed.
	''' </summary>
	Friend Function CalculateFontHeight(ByRef appData As AppearanceData) As Integer
		Dim fontNormal As Font = Me.FontDefault
		If fontNormal Is Nothing = True Then
			Return SUMMARY_FOOTER_SHADE_AMOUNT
		End If

		Dim tmpFont As Font = Nothing

		' if we have font data, create the font from it
		'
		If appData.HasFontData Then
			tmpFont = appData.CreateFont(fontNormal)

			If Not tmpFont Is Nothing Then
				fontNormal = tmpFont
			End If
		End If

		' Calculate the font height
		' 
		Dim height As Integer = Me.CalculateFontHeight(fontNormal)

		If Not tmpFont Is Nothing Then
			tmpFont.Dispose()
		End If

		Return height
	End Function

	''' <summary>
	''' Same font rules as CalculateFontHeight, but measures the given text. Returns 20 x 20
	''' when detached from a grid.
	''' </summary>
	Friend Function CalculateFontSize(ByRef appData As AppearanceData, ByVal text As String) As Size
		Dim fontNormal As Font = Me.FontDefault
		If fontNormal Is Nothing = True Then
			Return New Size(SUMMARY_FOOTER_SHADE_AMOUNT, SUMMARY_FOOTER_SHADE_AMOUNT)
		End If

		Dim tmpFont As Font = Nothing

		' if we have font data, create the font from it
		'
		If appData.HasFontData Then
			tmpFont = appData.CreateFont(fontNormal)

			If Not tmpFont Is Nothing Then
				fontNormal = tmpFont
			End If
		End If

		' Dispose the tmp font once we are done using it.
		'
		Dim fontSize As Size = Me.CalculateFontSize(fontNormal, text)

		If Not tmpFont Is Nothing Then
			tmpFont.Dispose()
		End If

		Return fontSize
	End Function

	Friend Function CalculateFontHeight(ByVal font As Font) As Integer
		Return Me.CalculateFontSize(font, Nothing).Height
	End Function

	''' <summary>
	''' Only the height for Nothing text with the default font is cached. The cached path
	''' returns width 0, so callers needing a width must pass text.
	''' </summary>
	Friend Function CalculateFontSize(ByVal font As Font, ByVal text As String) As Size
		' Only use the cache when the "text" is null. 
		' 
		Dim defaultFont As Font = Me.FontDefault
		' A font counts as default only by reference. An equal but separate Font instance is
		' measured each time.
		If Nothing Is text AndAlso Me.cachedBaseFontHeight > 0 Then

			If font Is defaultFont OrElse font Is Nothing Then
				Return New Size(0, Me.cachedBaseFontHeight)
			End If
		End If

		If font Is Nothing Then
			font = defaultFont
		End If

		' If the "default" font is null as well, return a dummy size
		' 
		If font Is Nothing Then
			Return New Size(SUMMARY_FOOTER_SHADE_AMOUNT, SUMMARY_FOOTER_SHADE_AMOUNT)
		End If

		' Paired with ReleaseCachedGraphics after the measurement.
		Dim gDumb As Graphics = DrawUtility.GetCachedGraphics(Me._grid)

		' Size.Ceiling rounds each dimension up, e.g. 13.2 x 15.6 becomes 14 x 16.
		Dim result As Size = Size.Ceiling(gDumb.MeasureString(If(text Is Nothing, "lWg", text), font))

		DrawUtility.ReleaseCachedGraphics(gDumb)

		If Nothing Is text AndAlso font Is defaultFont Then
			Me.cachedBaseFontHeight = result.Height
		End If

		Return result

	End Function

	''' <summary>
	''' Throws unless the grid is attached, created and visible.
	''' </summary>
	Friend ReadOnly Property ClientRect() As Rectangle
		Get
			If Me._grid Is Nothing OrElse Not Me._grid.Created OrElse Not Me._grid.Visible Then
				Throw New InvalidOperationException(Infragistics.Shared.SR.GetString("LE_InvalidOperationException_179"))
			Else
				Return Me._grid.ClientRectangle
			End If
		End Get
	End Property

	Friend Property Snaking() As Boolean
		Get
			Return Me._snaking
		End Get

		Set(ByVal Value As Boolean)
			' Assigning the current value is a no-op.
			If Me._snaking = Value Then
				Exit Property
			End If

			Me._snaking = Value
		End Set
	End Property

	Friend Property TextControlPositionDirty() As Boolean
		Get
			Return Me._textControlPositionDirty
		End Get
		Set(ByVal value As Boolean)
			Me._textControlPositionDirty = value
		End Set
	End Property

	Friend Property DontUpdateWhenSelecting() As Boolean
		Get
			Return Me._dontUpdateWhenSelecting
		End Get
		Set(ByVal value As Boolean)
			Me._dontUpdateWhenSelecting = value
		End Set
	End Property

	''' <summary>
	''' Returns True when the action was handled. Expand, edit, dropdown and ActivateCell report
	''' True even with no active row or cell. Undo actions fall through to False when there is
	''' nothing to cancel. DeactivateCell and ActivateCell return False when Grid is not an
	''' UltraGrid.
	''' </summary>
	Friend Overloads Function PerformAction(ByVal actionCode As UltraGridAction, _
		ByVal shiftKeyDown As Boolean, _
		ByVal ctlKeyDown As Boolean) As Boolean

		Dim ultraGrid As UltraGrid = TryCast(Me.Grid, UltraGrid)

		Select Case actionCode
			Case UltraGridAction.ExpandRow
				Dim row As UltraGridRow = Me.ActiveRow

				If Not row Is Nothing Then
					row.Expanded = True
				End If
				Return True

			Case UltraGridAction.CollapseRow
				Dim row As UltraGridRow = Me.ActiveRow

				If Not row Is Nothing Then
					row.Expanded = False
				End If
				Return True

			Case UltraGridAction.DeleteRows
				' Check for enter edit mode is performed before
				' calling this method from CheckKeyBindingTable
				'
				Me.DeleteSelectedRows(True)
				Return True

			Case UltraGridAction.UndoCell
				Dim cell As UltraGridCell = Me.ActiveCell

				If Not cell Is Nothing Then
					cell.CancelUpdate()
					Return True
				End If
				Exit Select

			Case UltraGridAction.UndoRow
				Dim row As UltraGridRow = Me.ActiveRow

				If Not row Is Nothing Then
					row.CancelUpdate()
					Return True
				End If
				Exit Select

			Case UltraGridAction.ToggleEditMode
				Dim cell As UltraGridCell = Me.ActiveCell

				If Not cell Is Nothing Then
					cell.ToggleEditMode()
				End If
				Return True

			Case UltraGridAction.EnterEditMode
				Dim cell As UltraGridCell = Me.ActiveCell

				If Not cell Is Nothing Then
					cell.EnterEditMode(False)
				End If
				Return True

			Case UltraGridAction.ExitEditMode
				Dim cell As UltraGridCell = Me.ActiveCell

				If Not cell Is Nothing Then
					cell.ExitEditMode()
				End If
				Return True

			Case UltraGridAction.EnterEditModeAndDropdown
				Dim cell As UltraGridCell = Me.ActiveCell

				If Not cell Is Nothing Then
					If Not cell.EnterEditMode(False, True) Then
						cell.ShowDropDown()
					End If
				End If
				Return True

			Case UltraGridAction.ToggleDropdown
				Dim cell As UltraGridCell = Me.ActiveCell

				If Not cell Is Nothing Then
					cell.ToggleDropDown()
				End If
				Return True

			Case UltraGridAction.CloseDropdown
				Dim cell As UltraGridCell = Me.ActiveCell

				If Not cell Is Nothing Then
					cell.HideDropDown()
				End If
				Return True

			Case UltraGridAction.NextRegion
				Me.ActivateNextRegion()
				Return True

			Case UltraGridAction.PrevRegion
				Me.ActivatePreviousRegion()
				Return True

			Case UltraGridAction.DeactivateCell

				If ultraGrid Is Nothing Then
					Return False
				End If

				ultraGrid.ActiveCell = Nothing
				Return True

			Case UltraGridAction.ActivateCell

				If ultraGrid Is Nothing Then
					Return False
				End If

				If Not Me.ActiveRow Is Nothing Then
					Dim firstCell As UltraGridCell = Nothing
					Dim firstCol As UltraGridColumn = Me.ActiveRow.Band.GetFirstVisibleCol(Me._grid.ActiveColScrollRegion, False)

					If Not firstCol Is Nothing Then
						firstCell = Me.ActiveRow.Cells(firstCol)

						' Get the next cell if this one is disabled
						'
						While Not firstCell Is Nothing AndAlso _
							firstCell.IsDisabled AndAlso Not firstCell Is Me.ActiveCell
							firstCell = Me.GetNextCell(True, Me.ActiveRow, firstCell, shiftKeyDown, ctlKeyDown, False, False, False)
						End While
					End If

					If Not firstCell Is Nothing Then
						ultraGrid.ActiveCell = firstCell

						' Update runs only when the assignment took effect. If activation was
						' refused, ActiveCell is not firstCell.
						If firstCell Is Me.ActiveCell Then
							Me._grid.Update()
						End If
					End If
				End If
				Return True

			Case UltraGridAction.ToggleCheckbox

				If Not Me.ActiveCell Is Nothing AndAlso Me.ActiveCell.CanBeModified Then
					Me.ActiveCell.ToggleCheckBox()
				End If
				Return True

			' This branch uses ultraGrid without a check, so Grid must be an UltraGrid for the
			' scroll and selection actions.
			Case Else

				' Scroll keys
				'
				Dim oldInBeginUpdate_flag As Boolean = False
				Dim scrolled As Boolean = False

				Try

					If Not ultraGrid.IsUpdating Then

						' Only the page actions suspend painting, since they can scroll and
						' then activate in two visible steps. EndUpdate runs only if this call
						' started the update, so an outer BeginUpdate is not ended here.
						If actionCode = UltraGridAction.PageUpRow OrElse _
							actionCode = UltraGridAction.PageDownRow OrElse _
							actionCode = UltraGridAction.PageUpCell OrElse _
							actionCode = UltraGridAction.PageDownCell Then

							oldInBeginUpdate_flag = True
							ultraGrid.BeginUpdate()

						End If
					End If

					' Captured before the item changes, because afterwards ActiveCell is the
					' new cell and the old edit state is lost.
					Dim inEditMode As Boolean = (Not Me.ActiveCell Is Nothing AndAlso Me.ActiveCell.IsInEditMode)
					Dim oldBand As UltraGridBand = If(Not Me.ActiveCell Is Nothing, Me.ActiveCell.Band, Nothing)

					' Set the active item to correspond to the scroll key
					'
					Dim item As GridItemBase = Me.GetSelectableItem(actionCode, shiftKeyDown, ctlKeyDown)

					If Not item Is Nothing Then

						' Get the selection strategy object for the appropriate selection type
						'
						Dim ss As ISelectionStrategy = DirectCast(Me.Grid, ISelectionManager).GetSelectionStrategy(DirectCast(item, ISelectableItem))

						If Not ss Is Nothing Then

							' Shift+SpaceBar thing doesn't apply to row/cell range selection stuff.
							'
							Dim shouldNotToggleSelection As Boolean = False

							' The toggle actions also skip the tab edit-mode step below.
							If actionCode = UltraGridAction.ToggleCellSel OrElse _
									actionCode = UltraGridAction.ToggleRowSel Then
								shouldNotToggleSelection = True
							End If

							' Set only while the strategy processes the item. The Finally
							' clears it even when ProcessKeyBoardItem throws.
							Me._dontUpdateWhenSelecting = True
							Dim processed As Boolean = True
							Try
								' Call the ProcessKeyBoardItem method to do the actual item
								' switch. This handles selection as well
								'
								processed = ss.ProcessKeyBoardItem(DirectCast(item, ISelectableItem), shiftKeyDown, ctlKeyDown, shouldNotToggleSelection)
							Finally
								Me._dontUpdateWhenSelecting = False
							End Try

							If processed Then
								scrolled = True
							End If

							If Not shouldNotToggleSelection Then

								' When tabbing, put the new cell into edit mode if the previous cell
								' of the same band was in edit mode or if the band's cell click
								' action is Edit.
								'
								If processed AndAlso TypeOf (item) Is UltraGridCell Then
									Dim ultCell As UltraGridCell = DirectCast(item, UltraGridCell)
									If actionCode = UltraGridAction.NextCellByTab _
										OrElse actionCode = UltraGridAction.PrevCellByTab _
										Then

										' AndAlso binds tighter than OrElse, so this reads as
										' (was editing AndAlso same band) OrElse the band's
										' click action is Edit.
										If inEditMode AndAlso oldBand Is ultCell.Band _
											OrElse ultCell.Band.CellClickActionResolved = CellClickAction.Edit _
											Then
											ultCell.SetFocusAndActivate(False, True, True)
										End If
									End If
								End If
							End If

							Return processed
						End If
					End If
				Finally
					If oldInBeginUpdate_flag Then
						ultraGrid.EndUpdate()
					End If

					' Repaints once after EndUpdate, and only when the strategy reported the
					' item as processed.
					If scrolled Then
						ultraGrid.Update()
					End If
				End Try

		End Select
		Return False
	End Function

	''' <summary>
	''' shiftKeyDown is ByRef and may be cleared here for the tab actions. Unlisted actions
	''' return Nothing. The page actions dereference ActiveRow and ActiveCell, so both must be
	''' set.
	''' </summary>
	Friend Function GetSelectableItem(ByVal actionCode As UltraGridAction, ByRef shiftKeyDown As Boolean, ByVal ctlKeyDown As Boolean) As GridItemBase
		Dim cell As UltraGridCell = Nothing
		Dim row As UltraGridRow = Nothing

		Select Case actionCode


			Case UltraGridAction.NextCellInBand, UltraGridAction.PrevCellInBand
				Dim _next As Boolean

				If actionCode = UltraGridAction.NextCellInBand Then
					_next = True
				Else
					_next = False
				End If

				' don't span rows if ctrl is down without shift
				'
				Dim spanRows As Boolean = True
				If ctlKeyDown AndAlso Not shiftKeyDown Then
					spanRows = False
				End If

				cell = Me.GetNextCell(_next, Me.ActiveRow, Me.ActiveCell, shiftKeyDown, ctlKeyDown, False, True, False, spanRows)

				Return cell

			Case UltraGridAction.NextCell, UltraGridAction.PrevCell
				Dim _next As Boolean

				If actionCode = UltraGridAction.NextCell Then
					_next = True
				Else
					_next = False
				End If

				Dim spanBands As Boolean = True
				Dim spanRows As Boolean = True

				' don't span bands when extending a multi-selection
				'
				If DirectCast(Me._grid, ISelectionManager).GetSelectionStrategy(DirectCast(Me.ActiveCell, ISelectableItem)).IsMultiSelect Then
					If shiftKeyDown OrElse ctlKeyDown Then
						spanBands = False
					End If
				End If

				' don't span rows if ctrl is down without shift
				'
				If ctlKeyDown AndAlso Not shiftKeyDown Then
					spanRows = False
				End If

				cell = Me.GetNextCell(_next, Me.ActiveRow, Me.ActiveCell, _
					shiftKeyDown, ctlKeyDown, spanBands, True, True, spanRows)

				Return cell


			Case UltraGridAction.NextCellByTab, UltraGridAction.PrevCellByTab

				Dim _next As Boolean = If(actionCode = UltraGridAction.NextCellByTab, True, False)

				' Span bands and span rows is true when tabbing in all the cases.
				Dim spanBands As Boolean = True
				Dim spanRows As Boolean = True

				' Shift+Tab arrives as PrevCellByTab with shift down. Clearing shift makes it
				' move backward instead of extending the selection. Because shiftKeyDown is
				' ByRef, the cleared value also reaches the caller's variable, so
				' ProcessKeyBoardItem in PerformAction sees it too.
				If Not _next Then
					shiftKeyDown = False
				End If

				cell = Me.GetNextCell(_next, Me.ActiveRow, Me.ActiveCell, shiftKeyDown, ctlKeyDown, spanBands, True, True, spanRows, True)

				Return cell


			Case UltraGridAction.AboveCell, UltraGridAction.BelowCell

				Dim _below As Boolean

				If actionCode = UltraGridAction.BelowCell Then
					_below = True
				Else
					_below = False
				End If

				Dim spanRows As Boolean = True

				' by default the down key should 
				' span rows with ctrl up 
				'
				If ctlKeyDown AndAlso Not shiftKeyDown Then
					spanRows = False
				End If

				cell = Me.GetAboveBelowCell(_below, Me.ActiveRow, Me.ActiveCell, shiftKeyDown, ctlKeyDown, False, True, True, spanRows)

				Return cell

			Case UltraGridAction.PageDownCell, UltraGridAction.PageUpCell

				If actionCode = UltraGridAction.PageDownCell Then

					Dim nextRow As UltraGridRow = Me._grid.ActiveRowScrollRegion.GetLastVisibleRow(Me.ActiveRow.Band)

					' If we are already on the last row, then scroll down one and grab that row
					'
					If Not nextRow Is Nothing AndAlso Me.ActiveRow Is nextRow AndAlso Me.ViewStyleImpl.IsLastRow(nextRow) Then
						cell = Me.ActiveCell
					Else
						If Me.ActiveRow Is nextRow OrElse nextRow Is Nothing Then
							Me._grid.ActiveRowScrollRegion.KybdScroll(ScrollEventType.LargeIncrement)
							nextRow = Me._grid.ActiveRowScrollRegion.GetLastVisibleRow(Me.ActiveRow.Band)
						End If

						If Not nextRow Is Nothing Then
							cell = nextRow.Cells(Me.ActiveCell.Column)
						End If
					End If

				Else
					Dim prevRow As UltraGridRow = Me._grid.ActiveRowScrollRegion.GetFirstVisibleRow(Me.ActiveRow.Band)

					If Me.ActiveRow Is prevRow OrElse prevRow Is Nothing Then
						Me._grid.ActiveRowScrollRegion.KybdScroll(ScrollEventType.LargeDecrement)
						prevRow = Me._grid.ActiveRowScrollRegion.GetFirstVisibleRow(Me.ActiveRow.Band)
					End If

					If Not prevRow Is Nothing Then
						cell = prevRow.Cells(Me.ActiveCell.Column)
					End If
				End If

				Return cell

				' Ctrl+Home and Ctrl+End keys navigate to the first/last
				' cell in the grid.
				'
			Case UltraGridAction.FirstCellInRow, UltraGridAction.LastCellInRow
				If Not Me.ActiveRow Is Nothing AndAlso Not Me.ActiveCell Is Nothing Then
					If actionCode = UltraGridAction.FirstCellInRow Then
						cell = Me.GetFirstCellInRow(True, Me.ActiveRow, Me.ActiveCell, shiftKeyDown, ctlKeyDown)

					Else
						cell = Me.GetFirstCellInRow(False, Me.ActiveRow, Me.ActiveCell, shiftKeyDown, ctlKeyDown)

					End If
				End If

				Return cell

			Case UltraGridAction.FirstCellInBand, UltraGridAction.LastCellInBand
				If Not Me.ActiveRow Is Nothing AndAlso Not Me.ActiveCell Is Nothing Then
					If actionCode = UltraGridAction.FirstCellInBand Then
						cell = Me.GetFirstCellInBand(True, Me.ActiveRow, Me.ActiveCell, shiftKeyDown, ctlKeyDown)

					Else
						cell = Me.GetFirstCellInBand(False, Me.ActiveRow, Me.ActiveCell, shiftKeyDown, ctlKeyDown)

					End If
				End If

				Return cell

			Case UltraGridAction.FirstCellInGrid, UltraGridAction.LastCellInGrid
				If Not Me.ActiveRow Is Nothing AndAlso Not Me.ActiveCell Is Nothing Then
					If actionCode = UltraGridAction.FirstCellInGrid Then
						cell = Me.GetFirstCellInGrid(True, Me.ActiveCell)

					Else
						cell = Me.GetFirstCellInGrid(False, Me.ActiveCell)

					End If
				End If

				Return cell


			Case UltraGridAction.FirstRowInBand, UltraGridAction.LastRowInBand
				If actionCode = UltraGridAction.FirstRowInBand Then
					row = Me.GetFirstRowInBand(True, Me.ActiveRow, shiftKeyDown, ctlKeyDown)

				Else
					row = Me.GetFirstRowInBand(False, Me.ActiveRow, shiftKeyDown, ctlKeyDown)

				End If

				Return row

			Case UltraGridAction.FirstRowInGrid, UltraGridAction.LastRowInGrid
				' Ctrl+Home and Ctrl+End keys
				'
				If actionCode = UltraGridAction.FirstRowInGrid Then
					row = Me.GetFirstOrLastRowInGrid(True)
				Else
					row = Me.GetFirstOrLastRowInGrid(False)
				End If

				Return row

			Case UltraGridAction.NextRow, UltraGridAction.PrevRow, _
				UltraGridAction.NextRowByTab, UltraGridAction.PrevRowByTab

				Dim _next As NavigateType

				If actionCode = UltraGridAction.NextRow OrElse _
					actionCode = UltraGridAction.NextRowByTab Then
					_next = NavigateType.Next
				Else
					_next = NavigateType.Prev
				End If

				' When tabbing we don't want to cross band boundary.
				'
				Dim spanBands As Boolean = True
				If actionCode = UltraGridAction.PrevRowByTab OrElse _
					actionCode = UltraGridAction.NextRowByTab Then
					spanBands = False
					' Both tab row moves clear shift, forward and backward, and they never
					' cross a band boundary.
					shiftKeyDown = False

				ElseIf ctlKeyDown AndAlso Not shiftKeyDown Then

					' Only span bands when the ctrl key is not down.
					' This is the default action for down and up key presses
					'
					spanBands = False
				End If

				row = Me.GetNextRow(_next, Me.ActiveRow, shiftKeyDown, ctlKeyDown, True, True, spanBands)

				Return row

			Case UltraGridAction.AboveRow, UltraGridAction.BelowRow

				Dim _next As NavigateType

				If actionCode = UltraGridAction.BelowRow Then
					_next = NavigateType.Below
				Else
					_next = NavigateType.Above
				End If

				Dim spanRows As Boolean = True

				If ctlKeyDown AndAlso Not shiftKeyDown Then
					spanRows = False
				End If

				row = Me.GetNextRow(_next, Me.ActiveRow, shiftKeyDown, ctlKeyDown, False, True, spanRows)

				Return row

			Case UltraGridAction.PageDownRow, UltraGridAction.PageUpRow
				If actionCode = UltraGridAction.PageDownRow Then

					Dim lastRow As UltraGridRow = Me._grid.ActiveRowScrollRegion.GetLastVisibleRow(Me.ActiveRow.Band)

					' If we are already on the last row, then scroll down one
					' and grab that row
					'
					If Not lastRow Is Nothing _
						AndAlso Me.ActiveRow Is lastRow _
						AndAlso Me.ViewStyleImpl.IsLastRow(lastRow) Then

						row = lastRow
					ElseIf Me.ActiveRow Is lastRow OrElse lastRow Is Nothing Then
						Me._grid.ActiveRowScrollRegion.KybdScroll(ScrollEventType.LargeIncrement)

						row = Me._grid.ActiveRowScrollRegion.GetLastVisibleRow(Me.ActiveRow.Band)
					Else
						row = lastRow
					End If
				Else
					Dim firstRow As UltraGridRow = Me._grid.ActiveRowScrollRegion.GetFirstVisibleRow(Me.ActiveRow.Band)

					' If we are already on the first row, then scroll up one
					' and grab that row
					'
					If Me.ActiveRow Is firstRow OrElse firstRow Is Nothing Then
						Me._grid.ActiveRowScrollRegion.KybdScroll(ScrollEventType.LargeDecrement)

						row = Me._grid.ActiveRowScrollRegion.GetFirstVisibleRow(Me.ActiveRow.Band)
					Else
						row = firstRow
					End If
				End If

				Return row

			Case UltraGridAction.ToggleCellSel
				Return Me.ActiveCell
			Case UltraGridAction.ToggleRowSel
				Return Me.ActiveRow
			Case Else
				Return Nothing
		End Select
	End Function

	''' <summary>
	''' The pivot is set with shiftKeyDown only if the assignment took effect, and only for an
	''' UltraGrid.
	''' </summary>
	Friend Sub GetActivateCell(ByVal newCell As UltraGridCell, ByVal shiftKeyDown As Boolean)
		Dim ultraGrid As UltraGrid = TryCast(Me.Grid, UltraGrid)

		If ultraGrid Is Nothing Then
			Return
		End If

		ultraGrid.ActiveCell = newCell

		If newCell Is Me.ActiveCell Then

			ultraGrid.SetPivotItem(newCell, shiftKeyDown)

			ultraGrid.Update()
		End If
	End Sub

	Friend Sub ActivateRow( _
		ByVal newRow As UltraGridRow, _
		ByVal shiftKeyDown As Boolean)

		' Event and focus management is done by the ActiveRow property of the grid.
		'
		Me._grid.ActiveRow = newRow

		' Only set the pivot item if the new row became the active row and
		' the grid is an UltraGrid.
		'
		If newRow Is Me.ActiveRow AndAlso TypeOf (Me._grid) Is UltraGrid Then

			DirectCast(Me._grid, UltraGrid).SetPivotItem(newRow, shiftKeyDown)

			DirectCast(Me._grid, UltraGrid).Update()
		End If
	End Sub

	''' <summary>
	''' Forwards select and the final flag as False.
	''' </summary>
	Friend Function GetNextCell(ByVal [next] As Boolean, _
								ByVal currentRow As UltraGridRow, _
								ByVal currentCell As UltraGridCell, _
								ByVal shiftKeyDown As Boolean, _
								ByVal ctlKeyDown As Boolean, _
								ByVal spanBands As Boolean, _
								ByVal spanRows As Boolean, _
								ByVal spanParents As Boolean _
								) As UltraGridCell

		Return Me.GetNextCell([next], currentRow, currentCell, shiftKeyDown, ctlKeyDown, spanBands, spanRows, spanParents, False, False)
	End Function

	' Overload of the GetNextCell that takes in select, which needs to be
	' taken into account when tabbing.
	'
	Friend Function GetNextCell(ByVal [next] As Boolean, _
								ByVal currentRow As UltraGridRow, _
								ByVal currentCell As UltraGridCell, _
								ByVal shiftKeyDown As Boolean, _
								ByVal ctlKeyDown As Boolean, _
								ByVal spanBands As Boolean, _
								ByVal spanRows As Boolean, _
								ByVal spanParents As Boolean, _
								ByVal [select] As Boolean) As UltraGridCell

		Return Me.GetNextCell([next], currentRow, currentCell, shiftKeyDown, ctlKeyDown, spanBands, spanRows, spanParents, [select], False)

	End Function

End Class
