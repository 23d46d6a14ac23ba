' Implements the layout containers into which the row-layout engine positions grid items. One
' container only reports fixed bounds for size calculation, one handles band column headers, and
' one handles a row's cells and in-row headers; SummaryLayoutItem sizes a column's summaries. Each
' area container takes a band and an area rectangle, insets it for the row selector and borders
' through LayoutContainerHelper.GetContainerRectHelper, and reports the result from GetBounds.
' PositionItem first adjusts each rectangle for merged borders. With no container element it only
' caches the rectangle on the column's RowLayoutColumnInfo; otherwise it adds a UI element for
' items inside the clip rectangle, or for every item in the row layout designer. Initialize can be
' called again on an instance, so CreateEmpty plus Initialize gives a reusable container.
Imports Infragistics.Win
Imports Infragistics.Win.Layout
Imports System.Drawing

#Region "LayoutContainerCalcSize"

''' <summary>
''' Used when only sizes are wanted: PositionItem discards every position and GetBounds returns the
''' rectangle given to Initialize.
''' </summary>
Friend Class LayoutContainerCalcSize
	Implements ILayoutContainer

	Friend Sub New()
		Me.Initialize()
	End Sub

	Friend Sub New(ByVal size As Size)
		Me.Initialize(size)
	End Sub

	Friend Sub New(ByVal containerRect As Rectangle)
		Me.Initialize(containerRect)
	End Sub

	''' <summary>
	''' Rectangle.Empty gives zero-size bounds at the origin.
	''' </summary>
	Friend Sub Initialize()
		Me.Initialize(Rectangle.Empty)
	End Sub

	Friend Sub Initialize(ByVal size As Size)
		' A size is placed at the origin; for example, Size(200, 40) gives bounds (0, 0, 200, 40).
		Me.Initialize(New Rectangle(New Point(0, 0), size))
	End Sub

	Friend Sub Initialize(ByVal rect As Rectangle)
           Me.containerRect = rect
       End Sub

       Private Sub PositionItem( _
           ByVal item As ILayoutItem, _
           ByVal rect As Rectangle, _
           ByVal containerContext As Object _
       ) Implements ILayoutContainer.PositionItem
       End Sub 

       Private Function GetBounds(ByVal containerContext As Object) As Rectangle Implements ILayoutContainer.GetBounds
           Return Me.containerRect
       End Function 

       Private containerRect As Rectangle = Rectangle.Empty

   End Class 

#End Region ' LayoutContainerCalcSize

#Region "LayoutContainerHelper"

   ''' <summary>
   ''' Holds only shared helpers; the private constructor prevents instances.
   ''' </summary>
   Friend NotInheritable Class LayoutContainerHelper
       Private Sub New()
       End Sub

       ''' <summary>
       ''' Returns the first old element whose exact runtime type matches; subclasses don't count.
       ''' Its slot is set to Nothing so the same element cannot be handed out twice. The result is
       ''' Nothing when there is no match or oldElements is Nothing.
       ''' </summary>
       Friend Shared Function ExtractUIElement( _
           ByVal oldElements As UIElementsCollection, _
           ByVal elementType As Type _
       ) As UIElement

           If oldElements IsNot Nothing Then
               For i As Integer = 0 To oldElements.Count - 1
                   Dim elem As UIElement = oldElements(i)

                   If elem IsNot Nothing AndAlso elem.GetType() Is elementType Then
                       oldElements(i) = Nothing
                       Return elem
                   End If
               Next i
           End If

           Return Nothing
       End Function 'ExtractUIElement

       ''' <summary>
       ''' Computes the inner area items are laid out in. The row-selector strip is removed from the
       ''' left, side borders are taken off both sides, and the top and bottom are inset by the
       ''' container border when borders cannot merge or cells are spaced.
       ''' </summary>
       Friend Shared Function GetContainerRectHelper( _
		ByVal band As UltraGridBand, _
           ByVal rect As Rectangle, _
		ByVal containerBorderStyle As UIElementBorderStyle, _
		ByVal itemBorderStyle As UIElementBorderStyle _
       ) As Rectangle

		Dim containerRect As Rectangle = rect

		Dim cellsMergable As Boolean = band.Layout.CanMergeAdjacentBorders( band.BorderStyleRowResolved )
		Dim headersMergable As Boolean = band.Layout.CanMergeAdjacentBorders( band.BorderStyleCellResolved )

		Dim cellSpacing As Integer = band.CellSpacingResolved

		' Row selector
           Dim rowSelectorExtent As Integer = band.RowSelectorExtent

		If rowSelectorExtent > 0 Then
			' Mergeable cell borders let the selector and the first item share one border line, so
			' a selector extent of 20 moves the left edge by 19.
			If cellsMergable Then
				rowSelectorExtent -= 1
			End If

               containerRect.X += rowSelectorExtent
               containerRect.Width -= rowSelectorExtent
           End If

		' Side borders are subtracted when header or cell borders can't merge or spacing separates
		' items; either way the thickness comes from the row border style.
		If Not headersMergable OrElse Not cellsMergable OrElse cellSpacing > 0 Then
               Dim outerBorderWidth As Integer = band.Layout.GetBorderThickness( band.BorderStyleRowResolved )
               containerRect.Inflate( -outerBorderWidth, 0 )
           End If

		' Only the top and bottom edges are inset here, each by the thickness of the container
		' border style.
		If cellSpacing > 0 OrElse Not band.Layout.CanMergeAdjacentBorders( containerBorderStyle, itemBorderStyle ) Then
			containerRect.Inflate( 0, -band.Layout.GetBorderThickness( containerBorderStyle ) )
		End If

		Return containerRect
	End Function 'GetContainerRectHelper

	''' <summary>
	''' Only an allocated cell can be hidden; if row or column is Nothing, or no cell is allocated,
	''' the cell counts as visible.
	''' </summary>
	Friend Shared Function IsCellHidden( _
		ByVal row As UltraGridRow, _
		ByVal column As UltraGridColumn _
		) As Boolean

		Dim cell As UltraGridCell = If(row IsNot Nothing AndAlso column IsNot Nothing, row.GetCellIfAllocated(column), Nothing)
		Return cell IsNot Nothing AndAlso cell.Hidden
	End Function

	Friend Shared Function IsRowLayoutDesignerElement(ByVal elem As UIElement) As Boolean
		' An element with no DataAreaUIElement ancestor is never treated as part of the row layout
		' designer.
		Dim area As DataAreaUIElement = DirectCast(elem.GetAncestor( GetType( DataAreaUIElement ) ), DataAreaUIElement)
		Return area IsNot Nothing AndAlso area.RowLayoutDesignerElement
	End Function
   End Class 

#End Region ' LayoutContainerHelper

#Region "LayoutContainerHeaderArea"

Friend Class LayoutContainerHeaderArea
	Implements ILayoutContainer

#Region "Private Members"

       ''' <summary>
       ''' The area as passed in, before insets; AdjustForMergedBorders stretches edge headers back
       ''' out to it.
       ''' </summary>
       Private colHeaderAreaRect As Rectangle
       ''' <summary>
       ''' The inset area from GetContainerRectHelper; its left and right edges decide which headers
       ''' get stretched.
       ''' </summary>
       Private containerRect As Rectangle
       Private clipRect As Rectangle
	Private band As UltraGridBand = Nothing
	''' <summary>
	''' Nothing when the container is used for size calculation; PositionItem then caches rectangles
	''' instead of creating elements.
	''' </summary>
	Private containerElem As BandHeadersUIElement = Nothing
	Private oldElements As UIElementsCollection = Nothing
	Private headerBordersMergeable As Boolean = False
	Private isLayoutDesigner As Boolean = False

#End Region ' Private Members

#Region "Constructor"

	''' <summary>
	''' Used by CreateEmpty; every field keeps its default until Initialize is called.
	''' </summary>
	Private Sub New()
       End Sub

       Friend Sub New( _
		ByVal band As UltraGridBand, _
           ByVal colHeaderAreaRect As Rectangle _
       )
		Me.Initialize( band, colHeaderAreaRect )
       End Sub 

	Friend Sub New( _
		ByVal band As UltraGridBand, _
           ByVal colHeaderAreaRect As Rectangle, _
		ByVal containerElem As BandHeadersUIElement, _
		ByVal oldElements As UIElementsCollection _
       )
		Me.Initialize( band, colHeaderAreaRect, containerElem, oldElements )
       End Sub 

#End Region ' Constructor

Friend Sub Initialize( _
	ByVal band As UltraGridBand, _
	ByVal colHeaderAreaRect As Rectangle _
	)
	Me.Initialize( band, colHeaderAreaRect, Nothing, Nothing )
End Sub

Friend Sub Initialize( _
	ByVal band As UltraGridBand, _
	ByVal colHeaderAreaRect As Rectangle, _
	ByVal containerElem As BandHeadersUIElement, _
	ByVal oldElements As UIElementsCollection _
	)
	Me.band = band
	Me.colHeaderAreaRect = colHeaderAreaRect

	' None is passed as the container border style, so the vertical inset depends only on the
	' resolved header border style and cell spacing.
	Me.containerRect = LayoutContainerHelper.GetContainerRectHelper( Me.band, Me.colHeaderAreaRect, _
		UIElementBorderStyle.None, Me.band.BorderStyleHeaderResolved )

	Me.containerElem = containerElem
	Me.oldElements = oldElements

       ' With no container element the clip rectangle stays empty and the designer flag False;
       ' PositionItem returns before reading either on that path.
       Me.clipRect = If(Me.containerElem IsNot Nothing, containerElem.ClipRect, Rectangle.Empty)
	Me.headerBordersMergeable = band.Layout.CanMergeAdjacentBorders( band.BorderStyleHeaderResolved )

       Me.isLayoutDesigner = If(Me.containerElem IsNot Nothing, LayoutContainerHelper.IsRowLayoutDesignerElement(Me.containerElem), False)
End Sub

#Region "CreateEmpty"

Friend Shared Function CreateEmpty() As LayoutContainerHeaderArea
	Return New LayoutContainerHeaderArea()
End Function

#End Region ' CreateEmpty

#Region "AdjustForMergedBorders"

	Private Sub AdjustForMergedBorders( _
		ByRef rect As Rectangle, _
		ByVal item As ILayoutItem _
		)
		If headerBordersMergeable Then
			LayoutUtility.ItemMergeBorderHelper( rect, item, Me.containerRect )
		End If

           ' Extend column header's width for the col area rect's left,
           ' if the item is at the start of the container.. This will make sure that 
           ' the headers are not sized according to the origin of scroll region
           ' which will lead to columns being offset for cut off band scenarios.
           ' 
           If rect.Left = Me.containerRect.Left AndAlso Me.colHeaderAreaRect.Left < Me.containerRect.Left Then
               rect.X = Me.colHeaderAreaRect.Left
               rect.Width += Me.containerRect.Left - Me.colHeaderAreaRect.Left
           End If

           ' In the row layout function, call to position column headers in the 
           ' row layout is made only for the region coming out of visible rows rect.
           ' This means that the columns in the fixed column headers that are sticking 
           ' out to the right of the last visible column are never positioned. Therefore
           ' we need to handle that case here where we want to extend the width of the
           ' last column header (item at the end of the container) to fill up to the
           ' column header area rect right.
           ' Used the same technique that we used above for the left.
           '
           If rect.Right = Me.containerRect.Right Then
               rect.Width = Me.colHeaderAreaRect.Right - rect.X
           End If
       End Sub

#End Region ' AdjustForMergedBorders	

#Region "PositionItem"

	Private Sub PositionItem( _
		ByVal item As ILayoutItem, _
		ByVal rect As Rectangle, _
		ByVal containerContext As Object _
		) Implements ILayoutContainer.PositionItem

		' rect is this method's own copy, changed by reference before any use below.
		AdjustForMergedBorders( rect, item )

		' Only column headers are handled; any other item type is ignored.
		If TypeOf item Is ColumnHeader Then

			Dim colHeader As ColumnHeader = DirectCast( item, ColumnHeader )

			If Me.containerElem Is Nothing Then

				' Size-calculation path: the rectangle is cached for the column, and LastItem is
				' always cleared here.
				colHeader.Column.RowLayoutColumnInfo.CachedItemRectHeader = rect

				' A header that began at the container's left edge was stretched to
				' colHeaderAreaRect.X above, so it is the one marked first.
				If rect.X = Me.colHeaderAreaRect.X Then
					colHeader.FirstItem = True
				Else
					colHeader.FirstItem = False
				End If

				colHeader.LastItem = False

                   Return
               End If

               ' Headers outside the clip rectangle get no element, except in the row layout
               ' designer, where every header gets one.
               If Not Me.isLayoutDesigner AndAlso Not Me.clipRect.IntersectsWith(rect) Then
                   Return
               End If

               Me.containerElem.AddElementHelper(Me.oldElements, GetType(HeaderUIElement), rect, colHeader, False)

               Return
           End If


	End Sub 

#End Region ' PositionItem

#Region "GetBounds"

	Private Function GetBounds( _
		ByVal containerContext As Object _
       ) As Rectangle Implements ILayoutContainer.GetBounds

		Return Me.containerRect
	End Function 

#End Region ' GetBounds

   End Class 

#End Region ' LayoutContainerHeaderArea

#Region "LayoutContainerCellArea"

''' <summary>
''' Positions a row's cells and any headers laid out inside the row; with no container element it
''' only caches rectangles for size calculation.
''' </summary>
Friend Class LayoutContainerCellArea
	Implements ILayoutContainer

#Region "Private Members"

	Private rowCellAreaRect As System.Drawing.Rectangle
	Private containerRect As System.Drawing.Rectangle
	Private clipRect As System.Drawing.Rectangle
	Private band As UltraGridBand = Nothing
	Private containerElem As RowCellAreaUIElement = Nothing
	Private oldElements As UIElementsCollection = Nothing
	''' <summary>
	''' sameRow and dirtyCellElems are only handed on to AddElementHelper for each cell.
	''' </summary>
	Private sameRow As Boolean = False
	Private dirtyCellElems As Boolean = True
	Private cellSpacing As Integer = 0
	Private cellBordersMergable As Boolean = False
	Private isLayoutDesigner As Boolean = False

#End Region ' Private Members

#Region "Constructor"

	Private Sub New()
       End Sub 

	Friend Sub New( _
		ByVal band As UltraGridBand, _
		ByVal rowCellAreaRect As System.Drawing.Rectangle _
		)
		Me.Initialize( band, rowCellAreaRect )
	End Sub

	Friend Sub New( _
		ByVal band As UltraGridBand, _
		ByVal rowCellAreaRect As System.Drawing.Rectangle, _
		ByVal containerElem As RowCellAreaUIElement, _
		ByVal oldElements As UIElementsCollection, _
		ByVal sameRow As Boolean, _
		ByVal dirtyCellElems As Boolean _
		)
		Me.Initialize( band, rowCellAreaRect, containerElem, oldElements, sameRow, dirtyCellElems )
	End Sub

#End Region ' Constructor
Friend Sub Initialize( _
	ByVal band As UltraGridBand, _
	ByVal rowCellAreaRect As System.Drawing.Rectangle _
	)
	' Size-calculation form: there is no element, so the clip rectangle, designer flag and reuse
	' flags are never consulted.
	Me.Initialize( band, rowCellAreaRect, Nothing, Nothing, False, False )
End Sub

Friend Sub Initialize( _
	ByVal band As UltraGridBand, _
	ByVal rowCellAreaRect As System.Drawing.Rectangle, _
	ByVal containerElem As RowCellAreaUIElement, _
	ByVal oldElements As UIElementsCollection, _
	ByVal sameRow As Boolean, _
	ByVal dirtyCellElems As Boolean _
	)
	Me.band = band
	Me.rowCellAreaRect = rowCellAreaRect

	Dim rowBorderStyle As UIElementBorderStyle = Me.band.BorderStyleRowResolved
	Dim cellBorderStyle As UIElementBorderStyle = Me.band.BorderStyleCellResolved
	Me.cellSpacing = Me.band.CellSpacingResolved
	Me.cellBordersMergable = Me.band.Layout.CanMergeAdjacentBorders( cellBorderStyle )

	' Unlike the header area, the container border here is the row border, so the vertical inset
	' depends on whether row and cell borders can merge.
	Me.containerRect = LayoutContainerHelper.GetContainerRectHelper( Me.band, Me.rowCellAreaRect, rowBorderStyle, cellBorderStyle )

	Me.containerElem = containerElem
	Me.oldElements = oldElements
	Me.sameRow = sameRow
	Me.dirtyCellElems = dirtyCellElems

       Me.clipRect = CType(If(Me.containerElem IsNot Nothing, containerElem.ClipRect, Rectangle.Empty), Rectangle)
       Me.isLayoutDesigner = If(Me.containerElem IsNot Nothing, LayoutContainerHelper.IsRowLayoutDesignerElement(Me.containerElem), False)
End Sub

#Region "CreateEmpty"

Friend Shared Function CreateEmpty() As LayoutContainerCellArea
	Return New LayoutContainerCellArea()
End Function

#End Region ' CreateEmpty

#Region "AdjustForMergedBorders"

	Private Sub AdjustForMergedBorders( _
		ByRef rect As Rectangle, _
		ByVal item As ILayoutItem _
		)
		' Cell spacing takes precedence over border merging. Each cell shrinks by the spacing on
		' every side: spacing 2 turns (10, 0, 100, 20) into (12, 2, 96, 16). In size-calculation
		' mode the rectangle stays full size.
		If Me.cellSpacing > 0 Then
			If Not Me.containerElem Is Nothing Then
				rect.Inflate( -Me.cellSpacing, -Me.cellSpacing )
			End If

		ElseIf Me.cellBordersMergable Then
			' Borders are merged only when there is no cell spacing.
			LayoutUtility.ItemMergeBorderHelper( rect, item, Me.containerRect )
		End If
	End Sub

#End Region ' AdjustForMergedBorders	

#Region "PositionItem"

	Private Sub PositionItem( _
		ByVal item As ILayoutItem, _
		ByVal rect As Rectangle, _
		ByVal containerContext As Object _
           ) Implements ILayoutContainer.PositionItem

           AdjustForMergedBorders(rect, item)

           ' Columns become cell elements and column headers become header elements inside the
           ' row; other item types are ignored.
           If TypeOf item Is UltraGridColumn Then
               Dim column As UltraGridColumn = DirectCast(item, UltraGridColumn)

               ' Used for preferred size calculation (via the calc size container).
               ' 
               If Me.containerElem Is Nothing Then
                   column.RowLayoutColumnInfo.CachedItemRectCell = rect
                   Return
               End If

               If Not Me.isLayoutDesigner AndAlso Not Me.clipRect.IntersectsWith(rect) Then
                   Return
               End If

               Dim row As UltraGridRow = containerElem.Row

               ' A hidden allocated cell gets no element, and its space stays empty.
               If LayoutContainerHelper.IsCellHidden(row, column) Then
                   Return
               End If

               Me.containerElem.AddElementHelper(Me.oldElements, GetType(CellUIElement), rect, Me.clipRect, row, column, Me.sameRow, Me.dirtyCellElems, False, True)

           ElseIf TypeOf item Is ColumnHeader Then
               Dim header As ColumnHeader = DirectCast(item, ColumnHeader)

               ' Used for preferred size calculation (via the calc size container).
               ' 
               If Me.containerElem Is Nothing Then
                   header.Column.RowLayoutColumnInfo.CachedItemRectHeader = rect
                   Return
               End If

               If Not Me.isLayoutDesigner AndAlso Not Me.clipRect.IntersectsWith(rect) Then
                   Return
               End If

               Dim row As UltraGridRow = Me.containerElem.Row

               ' A header is skipped when its column's cell in this row is hidden.
               If LayoutContainerHelper.IsCellHidden(row, header.Column) Then
                   Return
               End If

               ' Reuses the first old HeaderUIElement, whose slot is cleared, or creates a new one
               ' parented to the row cell area.
               Dim headerElem As HeaderUIElement = DirectCast(LayoutContainerHelper.ExtractUIElement( _
                   Me.oldElements, _
                   GetType(HeaderUIElement)), HeaderUIElement)

               If headerElem Is Nothing Then
                   headerElem = New HeaderUIElement(Me.containerElem)
               End If

               headerElem.InitializeHeader(header)
               headerElem.Rect = rect
               Me.containerElem.ChildElements.Add(headerElem)

           End If
       End Sub 

#End Region ' PositionItem

#Region "GetBounds"

	Private Function GetBounds( _
		ByVal containerContext As Object _
       ) As Rectangle Implements ILayoutContainer.GetBounds

		Return Me.containerRect
	End Function 'GetBounds

#End Region ' GetBounds

   End Class 

#End Region ' LayoutContainerCellArea

#Region "SummaryLayoutItem"

   ''' <summary>
   ''' Layout item for a column's fixed summaries. Its preferred height is the taller of the
   ''' column's preferred height and the depth of its summaries. Its minimum size is the column's
   ''' own, and it always reports itself visible.
   ''' </summary>
   Friend Class SummaryLayoutItem
       Implements ILayoutItem

       Private column As UltraGridColumn = Nothing

       Private m_summaries() As SummarySettings = Nothing
       Private m_summaryHeights() As Integer = Nothing

       Friend Sub New(ByVal column As UltraGridColumn)
           If column Is Nothing Then
               Throw New ArgumentNullException("column")
           End If

           Me.column = column

           ' A Nothing result becomes an empty array, so the height array and depth also work with
           ' zero summaries.
           m_summaries = Me.column.Band.Summaries.GetFixedSummariesForDisplayColumn(column)
           If m_summaries Is Nothing Then
               m_summaries = New SummarySettings() {}
           End If

           Me.CalcSummaryHeights()
       End Sub

	Private Sub CalcSummaryHeights()
		' Take into account the border-style-summary width and cell-padding values.
		Dim summaryValueAppData As New AppearanceData
		' Only the appearance properties in this mask are resolved before the font height is
		' measured.
		Dim mask As AppearancePropFlags = CType(&H3E00008, AppearancePropFlags)
		SummaryValuesCollection.ResolveSummaryValueAppearanceHelper( column.Band, _
			summaryValueAppData, mask )

		Dim fontHeight As Integer = column.Band.Layout.CalculateFontHeight( summaryValueAppData )
		m_summaryHeights = New Integer( m_summaries.Length - 1 ) {}
		For i As Integer = 0 To m_summaries.Length - 1
			' Each summary is at least one line tall. Example: font height 13, 2 lines, border 1
			' and padding 2 give 13*2 + 2*1 + 2*2 = 32.
			Dim height As Integer = fontHeight * Math.Max( 1, m_summaries( i ).Lines )
			height += 2 * column.Band.Layout.GetBorderThickness( column.Band.BorderStyleSummaryValueResolved )
			height += 2 * column.Band.CellPaddingResolved

			m_summaryHeights( i ) = height
		Next
	End Sub

       Friend ReadOnly Property Summaries() As SummarySettings()
           Get
               Return Me.m_summaries
           End Get
       End Property

       Friend ReadOnly Property SummaryHeights() As Integer()
           Get
               Return Me.m_summaryHeights
           End Get
       End Property

       ' Return the column's preferred size.
       '
       Private ReadOnly Property PreferredSize() As System.Drawing.Size Implements ILayoutItem.PreferredSize
           Get
               ' Only the height can be raised to the summary depth; the width is always the
               ' column's preferred width.
               Dim depth As Integer = UltraGridBand.ArrSum(Me.m_summaryHeights)
               Dim size As Size = Me.column.PreferredSize

               If size.Height < depth Then
                   size.Height = depth
               End If

               Return size
           End Get
       End Property 

       ' Return the column's minimum size.
       '
       Private ReadOnly Property MinimumSize() As System.Drawing.Size Implements ILayoutItem.MinimumSize
           Get
               Return Me.column.MinimumSize
           End Get
       End Property

       Private ReadOnly Property IsVisible() As Boolean Implements ILayoutItem.IsVisible
           Get
               Return True
           End Get
       End Property 

   End Class 

#End Region ' SummaryLayoutItem
