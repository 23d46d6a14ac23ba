#Region "Using directives"
Imports System.Drawing
Imports System.Windows.Forms
Imports Infragistics.Win

#End Region

#Region "ViewStyleBase class"
'
Friend MustInherit Class ViewStyleBase

#Region "Private Variables"

	''' <summary>
	''' Set once in the constructor; every member reaches the grid, bands and row scroll regions
	''' through it.
	''' </summary>
	Private _layout As UltraGridLayout

#End Region

	''' <summary>
	''' Derived view styles rebuild the column scroll region's visible header list; the result
	''' tells whether any header was added.
	''' </summary>
	Friend MustOverride Function RecreateHeaderList(ByVal csr As ColScrollRegion) As Boolean

	''' <summary>
	''' Non-null only while AdjustListToFillRegion refills the list; its Finally block always
	''' sets it back to Nothing.
	''' </summary>
	Friend lastVisibleRowHadHeaders As VisibleRow = Nothing

#Region "Constructor"

	' The layout is passed in in the constructor and can be accessed through the
	' Layout property.
	'
	Friend Sub New(ByVal layout As UltraGridLayout)
		Me._layout = layout
	End Sub

#End Region

	Friend ReadOnly Property Layout() As UltraGridLayout
		Get
			Return Me._layout
		End Get
	End Property

	' Fits the amount of columns in a band to the available width
	'
	Friend Overridable Sub FitColumnsToWidth()
		' Only fit the columns once the grid's handle has been created.
		'
		If _layout.AutoFitColumns AndAlso Not _layout.Grid Is Nothing AndAlso _layout.Grid.Created Then
			' Starts from the client rectangle; a drop down with a positive DropDownWidth
			' replaces the width below.
			Dim availableWidth As Rectangle = _layout.Grid.ClientRectangle

			' We have to take into account whether the vertical scrollbar will
			' ultimately be shown since it will take up some space.
			'
			Dim scrollbarShown As Boolean = False
			' One row scroll region that will show its scrollbar is enough to reserve the
			' scrollbar width for every band.
			For i As Integer = 0 To _layout.RowScrollRegions.Count - 1
				Dim rsr As RowScrollRegion = _layout.RowScrollRegions(i)
				If Not rsr Is Nothing AndAlso rsr.WillScrollbarBeShown(False) Then
					scrollbarShown = True
				End If
			Next

			' If this is a drop down with a DropDownWidth, the columns have to fill
			' the width of the drop down.
			'
			If TypeOf _layout.Grid Is UltraDropDownBase Then
				Dim dropDown As UltraDropDownBase = CType(_layout.Grid, UltraDropDownBase)
				' The drop-down width is widened by the scrollbar and border so that, after
				' the same amounts come off below, the columns fill exactly DropDownWidth.
				' E.g. 200 with a 17-pixel scrollbar and a 2-pixel border gives cx = 219 and w
				' = 200.
				Dim cx As Integer = dropDown.DropDownWidth
				If cx > 0 Then
					cx += If(scrollbarShown, SystemInformation.VerticalScrollBarWidth, 0) + _
						_layout.GetBorderThickness(_layout.BorderStyleResolved)
					availableWidth.Width = cx
				End If
			End If

			' A zero-size rectangle leaves the column widths as they are.
			If Not availableWidth.IsEmpty Then
				' Take any possible scrollbar's size and the borders into account.
				'
				Dim extentAdjustment As Integer = _
						If(scrollbarShown, SystemInformation.VerticalScrollBarWidth, 0) + _
						_layout.GetBorderThickness(_layout.BorderStyleResolved)

				' A width of zero or less skips fitting, so bands are never handed a
				' non-positive width.
				Dim w As Integer = availableWidth.Right - extentAdjustment
				If w > 0 Then
					For i As Integer = 0 To _layout.Bands.Count - 1
						Dim band As UltraGridBand = _layout.Bands(i)
						' Hidden bands and card-view bands keep their own column widths.
						If Not band.HiddenResolved AndAlso Not band.CardView Then
							band.FitColumnsToWidth(w)
						End If
					Next
				End If
			End If
		End If
	End Sub

	' These properties are overriden in the derived view styles.
	'
	Friend Overridable ReadOnly Property HasFixedHeaders() As Boolean
		Get
			' We are not showing the headers in the CardView, so behave as if we don't have fixed headers.
			Return Me._layout.Bands.Count >= 1 AndAlso Not Me._layout.Bands(0).CardView
		End Get
	End Property


	Friend Overridable ReadOnly Property IsMultiBandDisplay() As Boolean
		Get
			Return False
		End Get
	End Property


	Friend Overridable ReadOnly Property IsOutlookGroupBy() As Boolean
		Get
			Return False
		End Get
	End Property


	Friend Overridable ReadOnly Property HasMultiRowTiers() As Boolean
		Get
			Return False
		End Get
	End Property

	''' <summary>
	''' Includes overlapped borders.
	''' </summary>
	Friend Overridable Function GetFixedHeaderHeight() As Integer
		Return Me.GetFixedHeaderHeight(True)
	End Function

	''' <summary>
	''' headerBands must hold at least one element; the base class fills only index 0 and leaves
	''' the count at 0 without fixed headers.
	''' </summary>
	Friend Overridable Sub GetFixedHeaderBands(ByVal visibleRows As VisibleRowsCollection, ByVal headerBands() As UltraGridBand, ByRef headerBandCount As Integer)
		' Override in the horizontal view style.
		headerBandCount = 0

		' Only show the headers when there are bands.
		If (Me.HasFixedHeaders AndAlso Me._layout.Bands.Count > 0) Then
			headerBandCount = 1
			headerBands(0) = Me._layout.Bands(0)
		End If
	End Sub

	''' <summary>
	''' Tallest header among the bands, or 0 without fixed headers. Outside a multi-band display
	''' only band 0 is looked at, so a hidden band 0 gives 0. E.g. headers of 20 and 34 pixels
	''' in a multi-band display give 34.
	''' </summary>
	Friend Overridable Function GetFixedHeaderHeight(ByVal includeOverlappedBorders As Boolean) As Integer
		Dim fixedHeaderHieght As Integer = 0
		If Me.HasFixedHeaders Then
			Dim bands As BandsCollection = Me._layout.Bands
			If Not bands Is Nothing Then
				For i As Integer = 0 To bands.Count - 1
					Dim band As UltraGridBand = bands(i)

					' We don't need to calculate the total header height if the band is hidden
					If Not band.Hidden Then
						fixedHeaderHieght = Math.Max(fixedHeaderHieght, band.GetTotalHeaderHeight(includeOverlappedBorders))
					End If
					If Not Me.IsMultiBandDisplay Then
						Exit For
					End If
				Next
			End If
		End If
		Return fixedHeaderHieght
	End Function

	''' <summary>
	''' Recurses through expanded rows; returns Nothing for a null or collapsed row or when no
	''' child band yields a row.
	''' </summary>
	Friend Function GetLastDescendantRow(ByVal parentRow As UltraGridRow) As UltraGridRow
		' Return null if the there are no descendant rows
		Dim result As UltraGridRow = Nothing

		If Not parentRow Is Nothing AndAlso parentRow.IsExpanded Then
			' Get the last child, then get the very next visible row previous to it
			' and check for descendants of that row.
			For i As Integer = 0 To Me.Layout.Bands.Count - 1
				Dim childBand As UltraGridBand = Me.Layout.Bands(i)

				If Not childBand.Hidden Then
					' A group-by row's children are in its own band; any other row's children
					' are in bands whose parent band is the row's band.
					If (TypeOf parentRow Is UltraGridGroupByRow) AndAlso (parentRow.Band Is childBand) OrElse _
						(Not TypeOf parentRow Is UltraGridGroupByRow) AndAlso (parentRow.Band Is childBand.ParentBand) Then
						Dim firstBandChild As UltraGridRow = Nothing

						' get the last child row
						firstBandChild = parentRow.GetChild(ChildRow.Last, childBand, IncludeRowTypes.TemplateAddRow)

						If Not firstBandChild Is Nothing Then

							Dim rowPrev As UltraGridRow = Nothing

							' get the previous row
							rowPrev = firstBandChild.GetPrevVisibleRelative(False, False, True)

							If Not rowPrev Is Nothing Then
								' When several child bands match, the last band in the
								' collection that yields a row decides the result.
								result = Me.GetLastDescendantRow(rowPrev)

								If result Is Nothing Then
									result = rowPrev
								End If
							End If
						End If
					End If
				End If
			Next
		End If

		Return result
	End Function

	'////////////////////////////////////////////////////////////////////////////////////////////////
	' The ViewStyle classes implement the logic for manipulating the VisibleRows
	' collection because they are the only classes that know how the
	' different view styles 'expect' the rows to be retrieved and represented.
	' The VisibleHeaders/VisibleCells/VisibleRows are recycled to minimize
	' memory churn as much as possible.
	'////////////////////////////////////////////////////////////////////////////////////////////////


	Friend Overridable Sub RecreateRowList(ByVal rsr As RowScrollRegion)
		' empty the list of rows
		rsr.VisibleRows.InternalClear()

		' Reset the first row to the first row with no expanded parent(s).
		'
		Dim topRow As UltraGridRow = rsr.FirstRow

		' Walks up from the region's first row to the row the list starts at. Outside a
		' multi-band display this always climbs to a root row unless a group-by parent stops
		' it first.
		Do While Not topRow Is Nothing

			If topRow.ParentRow Is Nothing Then
				' This row has no parent, it is the root row so don't go any higher.
				Exit Do
			End If

			Dim rowIsHidden As Boolean = topRow.HiddenResolved

			' Even if the row's hidden property is resolved to True, we may
			' still show it if we are showing the filtered out rows.
			Dim ignoreHidden As Boolean
			' The row still counts as shown when the filter code keeps the filtered-out row in
			' the list.
			If rowIsHidden AndAlso Me.ShouldApplySpecialRowFiltersCode() AndAlso _
				False = Me.VerifyShouldRemoveHiddenRow(rsr, topRow, ignoreHidden) Then
				rowIsHidden = False
			End If

			' If we are a multiBand display then stop at the first visible row
			' that should start a tier. A row whose parent is a group-by row
			' always stops the search.
			'
			If Me.IsMultiBandDisplay AndAlso Not rowIsHidden AndAlso topRow.AllAncestorsExpanded AndAlso _
				(Not Me.HasMultiRowTiers OrElse Nothing Is topRow.ParentRow OrElse _
				topRow.HasPrevSibling(False, True, IncludeRowTypes.TemplateAddRow) OrElse _
				topRow.HasSiblingInPrevSiblingBand(True)) OrElse TypeOf topRow.ParentRow Is UltraGridGroupByRow Then
				' In multi-row-tier styles the row must also start a tier: no parent, a
				' previous sibling, or a sibling in a previous sibling band.
				Exit Do
			End If

			topRow = topRow.ParentRow

		Loop

		' add all siblings and first child rows of these siblings
		' until we've filled the RowScrollRegion.
		'
		If Not topRow Is Nothing Then
			' Only set a visible row as the first row of the row scroll region.
			'
			If Not topRow.HiddenResolved Then
				' A hidden top row leaves the region's first row unchanged.
				rsr.SetFirstRow(topRow)
			End If

			' The list was cleared above, so the forward fetch places the first row right
			' under the fixed headers.
			Dim context As New VisibleRowFetchRowContext(rsr)

			' set the top row so we don't add any rows prior to it.
			'
			context.beginAtRow = topRow

			' call to add all siblings to the end of the list as long
			' as we do not pass the end of the row scroll region
			Me.AddSiblingRows(context, Nothing, Nothing)

		End If
	End Sub

	''' <summary>
	''' Drops rows that were hidden or collapsed, re-stacks the rest from the top, then trims or
	''' extends the list to the region height.
	''' </summary>
	Friend Overridable Sub VerifyRowList(ByVal rsr As RowScrollRegion)
		Dim context As New VisibleRowFetchRowContext(rsr)

		' If the the first row of the list was hidden, everything gets recreated. If this occurs, we
		' need to do nothing else here.
		If Not Me.VerifyExistingRows(rsr, context) Then
			' VerifyExistingRows has already rebuilt the list with RecreateRowList.
			Return
		End If

		Me.AdjustListToFillRegion(rsr, context)
	End Sub


	Friend Function CalculateGroupByIndent(ByVal band As UltraGridBand) As Integer
		Dim width As Integer = 0

		' Adjust the indent if there are GroupBy columns
		'
		If band.HasGroupBySortColumns Then

			' E.g. LastGroupByColIndex 1 gives (1 + 1) * 15 = 30 pixels before the adjustments
			' below.
			width += ((1 + band.SortedColumns.LastGroupByColIndex) * 15)

			' Take the pre-row area of the band into account since the expansion
			' indicator is centered in it.
			'
			If band.PreRowAreaExtent > 0 Then

				' Determine whether the expansion indicator gets drawn based on the band's 
				' ExpansionIndicator setting.
				'
				Dim resolved As ShowExpansionIndicator = band.ExpansionIndicatorResolved

				Dim showIndicator As Boolean = True
				Select Case resolved
					Case ShowExpansionIndicator.Never
						showIndicator = False
					' Default shows the indicator only in a multi-band display; any setting
					' other than Never and Default shows it.
					Case ShowExpansionIndicator.Default
						' The indent of the child band is based on the parent band's pre-row area extent.
						showIndicator = Me.IsMultiBandDisplay
				End Select

				If showIndicator Then
					' Integer division on each half: takes off half the pre-row selector width
					' and gives back half the indicator width. For widths of 21 and 9 the
					' indent shrinks by 10 - 4 = 6.
					width -= UltraGridBand.PRE_ROW_SELECTOR_WIDTH \ 2 - UltraGridBand.EXPANSION_INDICATOR_WIDTH \ 2
				End If
			End If

			' If the parent band has a pre-row area extent then add that to the indentation.
			' Otherwise the child band's rows will not line up with the parent band's rows.
			'
			If Not band.ParentBand Is Nothing Then
				width += band.ParentBand.PreRowAreaExtent
			End If

		End If

		Return width
	End Function

#Region "AddBandHeaders Method"

	''' <summary>
	''' Adds the band's headers that overlap the visible span from Position to Position +
	''' extent; returns True when at least one header was added.
	''' </summary>
	Protected Function AddBandHeaders(ByVal csr As ColScrollRegion, ByVal band As UltraGridBand) As Boolean
		'if the band is hidden - skip it
		'
		If band.HiddenResolved Then
			Return False
		End If

		'invalidation flag
		'
		Dim added As Boolean = False

		Dim visibleOrigin As Integer = csr.Position
		Dim headerOrigin As Integer
		Dim extent As Integer = csr.Extent
		Dim firstHeader As VisibleHeader = Nothing

		' First determine whether the scroll bars are being displayed
		If csr.IsLastVisibleRegion Then
			' The scrollbar width comes off only when every row scroll region will show its
			' scrollbar; an empty collection takes nothing off.
			Dim scrollBarShown As Boolean = False

			Dim rowScrollRegions As RowScrollRegionsCollection

			rowScrollRegions = If(Not Me.Layout Is Nothing, Me.Layout.RowScrollRegions, Nothing)

			If Not rowScrollRegions Is Nothing AndAlso rowScrollRegions.Count > 0 Then
				scrollBarShown = True

				Dim i As Integer
				i = 0
				' Stops at the first region without a scrollbar.
				While scrollBarShown AndAlso i < rowScrollRegions.Count
					scrollBarShown = rowScrollRegions(i).WillScrollbarBeShown()
					i += 1
				End While
			End If

			If scrollBarShown Then
				extent -= SystemInformation.VerticalScrollBarWidth
			End If
		End If

		' Return false if this band is hidden.
		'
		If band.HiddenResolved Then
			Return False
		End If

		' since these conditions are view style dependent always determine
		' the resultant value by accessing the band's UseFixedHeadersResolved method
		'
		Dim useFixedHeaders As Boolean = band.UseFixedHeadersResolved(csr)

		' if not using fixed headers then simply return the sorted
		' collection of headers
		'
		If Not useFixedHeaders Then

			'if this band is the exclusive band in a exclusive col scrollregion
			'then use the col scroll region's origin as the starting point
			'otherwise use the row selector extent which applies to all bands
			'in the 'free area'
			'
			If Not csr.IsExclusive Then
				' Non-exclusive regions share the row selector origin; an exclusive region
				' lays out its band from its own origin.
				headerOrigin = band.GetOrigin(BandOrigin.RowSelector)
			Else
				headerOrigin = csr.GetBandOrigin(band)
			End If

			Dim headerEnumerator As HeadersCollection.HeaderEnumerator = band.OrderedHeaders.GetEnumerator()
			Do While headerEnumerator.MoveNext()
				Dim header As HeaderBase = headerEnumerator.Current

				If Not header.Hidden Then
					'if this is an exclusive col scrollRegion then skip over
					'all headers that are not part of this col scroll region
					'
					If csr.IsExclusive AndAlso header.ExclusiveColScrollRegion IsNot csr.ExclusiveColScrollRegion Then
						Continue Do
					ElseIf Not csr.IsExclusive AndAlso Not header.ExclusiveColScrollRegion Is Nothing Then
						Continue Do
					End If

					' Headers come in display order, so the first one starting past the right
					' edge ends the loop.
					If headerOrigin > visibleOrigin + extent Then
						Exit Do
					End If

					' A header partly scrolled off the left is still added. E.g. Position 100
					' and a header at 60 with extent 50 ends at 110 and is added.
					If headerOrigin + header.Extent >= visibleOrigin Then
						Dim newVisibleHeader As VisibleHeader = csr.VisibleHeaders.GetVisibleHeaderFromCache()
						newVisibleHeader.Initialize(header, headerOrigin)
						csr.VisibleHeaders.InternalAdd(newVisibleHeader)
						added = True
					End If

					' Skipped headers never get here, so hidden headers and those of other
					' regions take no space.
					headerOrigin += header.Extent
				End If
			Loop

			' return now if not fixed
			'
			Return added
		End If

		'If using fixed headers then we will check to see if
		'HasMultiRowTiers is true (i.e. horizontal scrolling) and then
		'check if there are fixed column headers.
		'
		' The fixed headers have to line up with any headers that scroll horizontally,
		' so we traverse the list even during fixed headers and set the threshold
		' variables. Then they are used to determine if a fixed header is drawn at
		' the expanded width or the minimum width.

		Dim multiRowTiers As Boolean = Me.HasMultiRowTiers

		' The horizontal view style places the headers by its own band origin.
		If multiRowTiers Then
			' In the horizontal view style, we always have at least one tier.
			'
			Dim bandOrigin As Integer = visibleOrigin
			Dim bandExtent As Integer
			UltraGridBand.GetBandOriginExtent_HorizontalViewStyle(band, csr, bandOrigin, headerOrigin, _
				bandExtent)
		Else
			headerOrigin = band.GetOrigin(BandOrigin.RowSelector)
		End If

		' Origin of the scrollable headers; it follows the fixed headers until the first
		' scrollable one.
		Dim anotherOrigin As Integer = headerOrigin

		'use this boolean to figure out when we no longer have
		'to use the fixed headers and are supposed
		'to start using the scrollable headers
		'
		Dim usingScrolledCollection As Boolean = False

		' Headers are taken as fixed only until the first non-fixed one; after that every
		' header goes through the scrollable branch.
		Dim temphdr As HeaderBase
		Dim enumerator As HeadersCollection.HeaderEnumerator = band.OrderedHeaders.GetEnumerator()
		Do While enumerator.MoveNext()
			temphdr = enumerator.Current

			If Not temphdr.Hidden Then
				'this method when using fixed headers also adds the non-fixed
				'headers, i.e. the scrollable headers.
				'
				If Not usingScrolledCollection AndAlso band.IsHeaderFixed(csr, temphdr) Then
					'if the origin is greater than the position+extent then
					'that means we cannot fit it into the available space
					'
					If (headerOrigin - visibleOrigin + band.GetFixedHeaders_OriginDelta(csr) > extent) Then
						Exit Do
					End If

					' Fixed headers keep their unscrolled origin.
					firstHeader = csr.VisibleHeaders.GetVisibleHeaderFromCache()
					firstHeader.Initialize(temphdr, headerOrigin)
					csr.VisibleHeaders.InternalAdd(firstHeader)

					added = True

					' this header is part of
					'the fixed list, advance the origin by the column's extent.
					'
					headerOrigin += temphdr.Extent

					anotherOrigin = headerOrigin
				Else
					'from now on the rest of the headers are scrollable
					usingScrolledCollection = True

					'if the origin is greater than the position+extent then
					'that means we cannot fit it into the available space
					'
					If (anotherOrigin - visibleOrigin > extent) Then
						Exit Do
					End If

					'get the extent of this header
					'
					Dim hdrExtent As Integer = temphdr.Extent

					' A scrollable header is added only if its right edge passes the end of
					' the fixed block plus the band's fixed-header delta; headers wholly
					' behind the fixed block are left out. E.g. with the fixed block ending
					' 150 past Position, a header spanning 100 to 140 is left out and one
					' spanning 130 to 180 is added.
					If anotherOrigin - visibleOrigin + hdrExtent > headerOrigin - visibleOrigin + band.GetFixedHeaders_OriginDelta(csr) Then
						Dim newVisibleHeader As VisibleHeader = csr.VisibleHeaders.GetVisibleHeaderFromCache()
						newVisibleHeader.Initialize(temphdr, anotherOrigin)
						csr.VisibleHeaders.InternalAdd(newVisibleHeader)

						added = True
					End If

					' Advances even for headers left out, so later headers keep their
					' positions.
					anotherOrigin += hdrExtent
				End If
			End If
		Loop

		Return added
	End Function

#End Region

	' Added the ability to have the origin of the band start from the
	' origin of the parent band.

	Friend Overridable Sub AdjustBandOrigin(ByVal band As UltraGridBand, ByVal priorBand As UltraGridBand, ByRef origin As Integer)
		' The base style starts every band at 0.
		origin = 0
	End Sub

	Friend Overridable Sub AdjustDescendantBandOrigins(ByVal band As UltraGridBand, ByVal adjustment As Integer)

	End Sub


	Friend Overridable Sub AdjustExclusiveMetrics(ByVal csr As ColScrollRegion, ByVal header As HeaderBase, ByVal priorHeader As HeaderBase)
		Dim origin As Integer = 0

		If Not priorHeader Is Nothing Then
			' Headers are laid end to end. E.g. a prior header at 40 with extent 60 puts this
			' one at 100.
			origin = priorHeader.Extent + priorHeader.Origin
		End If

		Me.SetExclusiveMetrics(header, origin)
	End Sub

	Friend Overridable Sub SetExclusiveMetrics(ByVal header As HeaderBase, ByVal origin As Integer)
		' The first header of an exclusive region is shifted past the band's pre-row area.
		If Not header.ExclusiveColScrollRegion Is Nothing AndAlso header.FirstItem Then
			origin += header.Band.PreRowAreaExtent
		End If

		header.SetOrigin(origin)
	End Sub

	''' <summary>
	''' True only for a root row with no previous sibling, template add-rows counted.
	''' </summary>
	Friend Overridable Function IsFirstRow(ByVal visibleRow As VisibleRow) As Boolean
		Return Nothing Is visibleRow.Row.ParentRow AndAlso _
			 Not visibleRow.Row.HasPrevSibling(False, IncludeRowTypes.TemplateAddRow)
	End Function

	Private Sub OnScrollTop(ByRef scrollContext As ScrollRowsContext)
		Dim visibleRows As VisibleRowsCollection = scrollContext.rowScrollRegion.VisibleRows

		' Already at the top: nothing is rebuilt and the scroll fields are left as they are.
		If visibleRows.Count > 0 AndAlso Me.IsFirstRow(visibleRows(0)) Then
			Return
		End If

		' get the top most row
		'
		Dim topRow As UltraGridRow = Nothing

		If Not Me.Layout Is Nothing Then
			topRow = Me.Layout.Grid.GetFirstLastRowHelper(True)
		End If

		scrollContext.rowScrollRegion.SetFirstRow(topRow)
		' The list is rebuilt rather than scrolled, so the region is invalidated with a
		' scrollDelta of 0.
		Me.RecreateRowList(scrollContext.rowScrollRegion)
		scrollContext.invalidate = True
		scrollContext.scrollDelta = 0
	End Sub

	Protected Function CanScrollDownMore(ByRef scrollContext As ScrollRowsContext, ByVal oldTopHeaderBand As UltraGridBand) As Boolean
		Dim tmp As Integer = 0
		Return Me.CanScrollDownMore(scrollContext, oldTopHeaderBand, tmp)
	End Function


	''' <summary>
	''' False for an empty list, and under ScrollToLastItem once the top row has reached the
	''' region's max scroll position; otherwise True.
	''' </summary>
	Protected Function CanScrollDownMore(ByRef scrollContext As ScrollRowsContext, ByVal oldTopHeaderBand As UltraGridBand, ByRef newTopRowCutoff As Integer) As Boolean
		Dim visibleRows As VisibleRowsCollection = scrollContext.rowScrollRegion.VisibleRows

		If visibleRows.Count < 1 Then
			Return False
		End If

		' When the scroll bounds stop at the last item, don't scroll any further
		' once the top-most row has reached the max scroll position of the
		' row scroll region.
		If Not Me.Layout Is Nothing AndAlso Me.Layout.ScrollBounds = ScrollBounds.ScrollToLastItem Then
			Dim topRow As UltraGridRow = visibleRows(0).Row

			If Not topRow Is Nothing AndAlso Not scrollContext.rowScrollRegion Is Nothing AndAlso _
				topRow.ScrollPosition >= scrollContext.rowScrollRegion.GetMaxScrollPosition() Then
				Return False
			End If
		End If

		Return True
	End Function

	''' <summary>
	''' The visible row before the grid's last row, or Nothing when the grid has no last row.
	''' Throws when the layout has no grid.
	''' </summary>
	Friend Overridable ReadOnly Property LastRow() As UltraGridRow
		Get
			Dim topRow As UltraGridRow = Nothing

			Dim grid As UltraGridBase = Me.Layout.Grid

			If grid Is Nothing Then
				Throw New InvalidOperationException(Infragistics.Shared.SR.GetString("LE_InvalidOperationException_302"))
			End If

			' Use GetRow in order to take row templates and summaries into account.
			'
			Dim temp As UltraGridRow = grid.GetRow(ChildRow.Last)

			If Not temp Is Nothing Then
				topRow = temp.GetPrevVisibleRelative()
			End If

			Return topRow
		End Get
	End Property


	Friend Overridable ReadOnly Property SupportsGroupByRows() As Boolean
		Get
			Return False
		End Get
	End Property

#Region "AddChildRows and AddSiblingRows Methods"

	''' <summary>
	''' False only in a single-band display whose band 0 filters with AllRowsInBand; otherwise
	''' filtered-out rows are checked with ShouldAddFilteredOutRow.
	''' </summary>
	Friend Function ShouldApplySpecialRowFiltersCode() As Boolean
		Return Not (Not Me.IsMultiBandDisplay AndAlso Not Nothing Is Me.Layout AndAlso _
			Not Nothing Is Me.Layout.Bands AndAlso Not Nothing Is Me.Layout.Bands(0) AndAlso _
			RowFilterMode.AllRowsInBand = Me.Layout.Bands(0).RowFilterModeResolved)
	End Function

	' Protected so it's accessible from the derived classes.
	'
	Protected Function EndOfRegion(ByRef context As VisibleRowFetchRowContext) As Boolean
		' With fewer than two rows the region never counts as full, so a fetch always adds at
		' least two rows when it can.
		If context.lastRowInserted Is Nothing OrElse context.rowScrollRegion.VisibleRows.Count < 2 Then
			Return False
		End If

		If Me.ShouldApplySpecialRowFiltersCode() AndAlso 1 = context.rowScrollRegion.VisibleRows.Count AndAlso context.rowScrollRegion.VisibleRows(0).Row.HiddenInternal Then
			Return False
		End If

		' A tier is counted each time the last inserted row's tier changes. E.g. with
		' maxTiersToAdd 1 the first change can end the fetch.
		If context.maxTiersToAdd > 0 Then
			If context.lastTierAdded <> context.lastRowInserted.Tier Then
				context.lastTierAdded = context.lastRowInserted.Tier
				context.tiersAdded = context.tiersAdded + 1
			End If
			If context.tiersAdded >= context.maxTiersToAdd Then
				' In multi-row-tier styles the fetch stops only at a row that starts a tier,
				' so a tier is never cut in half.
				Return Not Me.HasMultiRowTiers OrElse Nothing Is context.lastRowInserted.ParentVisibleRow OrElse _
					context.lastRowInserted.Row.HasPrevSibling(False, IncludeRowTypes.TemplateAddRow) OrElse _
					context.lastRowInserted.Row.HasSiblingInPrevSiblingBand(True)
			End If
		End If

		If context.fetchBackward Then

			Dim topOfWindowReached As Boolean

			' Take the scroll offset of the row scroll region into consideration as well.
			'
			If Me.HasFixedHeaders Then
				' Backward fetch ends once a row reaches the top below the fixed headers,
				' shifted by the pixel scroll offset.
				topOfWindowReached = context.lastRowInserted.OrigTop <= GetFixedHeaderHeight() + context.rowScrollRegion.ScrollOffset
			Else
				topOfWindowReached = context.lastRowInserted.OrigTop <= context.rowScrollRegion.ScrollOffset
			End If

			If Not topOfWindowReached Then
				Return False

			ElseIf Not Me.HasMultiRowTiers OrElse Nothing Is context.lastRowInserted.ParentVisibleRow OrElse _
				context.lastRowInserted.Row.HasPrevSibling(False, IncludeRowTypes.TemplateAddRow) OrElse _
				context.lastRowInserted.Row.HasSiblingInPrevSiblingBand(True) Then

				Return True

			Else
				Return False

			End If
		Else
			' Forward fetch ends only after a row starting past the region bottom has been
			' inserted; AdjustListToFillRegion trims the surplus.
			Return context.lastRowInserted.OrigTop > context.regionHeight

		End If

	End Function

	' Hidden rows are not inserted unless they are filtered out rows
	' that should still be shown.
	'
	Protected Function InsertRow(ByRef context As VisibleRowFetchRowContext, ByVal visibleRow As VisibleRow, ByVal insertDescendantRows As Boolean) As Boolean
		Dim addedNewRow As Boolean = False

		' see if we have an anchor row indicating we should fetch from a specific row
		' instead of from the top or bottom
		'
		Dim beginningOfTheList As Boolean = (context.beginAtRow Is Nothing)

		' A filtered out row may still be treated as a visible one.
		'
		Dim rowIsVisible As Boolean = Not visibleRow.Row.HiddenResolved
		If (Not rowIsVisible) AndAlso Me.ShouldApplySpecialRowFiltersCode() Then
			rowIsVisible = visibleRow.Band.ShouldAddFilteredOutRow(Me, context.rowScrollRegion, visibleRow.Row)
		End If

		If Me.EndOfRegion(context) OrElse Not rowIsVisible Then
			Return False
		End If

		' While an anchor is pending the row is not inserted; only its descendants are walked
		' to reach the anchor.
		If Not context.fetchBackward AndAlso beginningOfTheList Then
			context.rowScrollRegion.VisibleRows.InternalInsert(visibleRow, context.insertBefore)
			addedNewRow = True
		End If

		' When fetching forward, orient the row right after inserting it.
		'
		If Not context.fetchBackward AndAlso beginningOfTheList Then
			' Forward: insert, orient against the previous row, then descend, so children land
			' below their parent.
			Me.OrientVisibleRowForward(context, visibleRow)
			context.lastRowInserted = visibleRow
		End If


		' add all of this row's children
		'
		If insertDescendantRows AndAlso visibleRow.Row.Expanded Then

			' Only add the descendant rows if the parent row is visible.
			'
			If Not visibleRow.Row.HiddenResolved OrElse visibleRow.Row.Band.ShouldAddFilteredOutRow(Me, context.rowScrollRegion, visibleRow.Row) Then

				If Not Me.EndOfRegion(context) Then
					addedNewRow = Me.AddAllDescendants(context, visibleRow) OrElse addedNewRow
				End If
			End If
		End If

		' Backward: descendants go in first, then the parent is placed before them, so the
		' list still reads top to bottom.
		If context.fetchBackward Then
			If beginningOfTheList AndAlso Not Me.EndOfRegion(context) Then
				Me.OrientVisibleRowBackward(context, visibleRow)

				context.lastRowInserted = visibleRow
				context.rowScrollRegion.VisibleRows.InternalInsert(visibleRow, context.insertBefore)
				addedNewRow = True

				' The next row fetched backward goes above this one.
				context.insertBefore = visibleRow
			End If

		End If

		Return addedNewRow
	End Function

	Protected Function AddAllDescendants(ByRef context As VisibleRowFetchRowContext, ByVal parentVisibleRow As VisibleRow) As Boolean
		' Cards add no descendant rows.
		If Not parentVisibleRow.Row.Expanded OrElse parentVisibleRow.Row.IsCard Then
			Return False
		End If

		' Descendants of a group-by row are the contained rows.
		'
		If TypeOf parentVisibleRow.Row Is UltraGridGroupByRow Then
			' Group-by rows are expanded even outside a multi-band display.
			Return Me.AddChildRows(context, parentVisibleRow, Nothing)
		End If

		' OK if not in multiband display then exit.
		'
		If Not Me.IsMultiBandDisplay Then
			Return False
		End If

		Dim result As Boolean = False

		' Get the loop terminating conditions based on the direction of the fetch.
		'
		Dim begin As Integer
		Dim [end] As Integer
		Dim incr As Integer

		' Backward fetch walks the bands from last to first so band order survives inserting
		' above.
		If context.fetchBackward Then
			begin = Me._layout.Bands.Count - 1
			[end] = 0
			incr = -1
		Else
			begin = 0
			[end] = Me._layout.Bands.Count - 1
			incr = 1
		End If

		Dim bandIndex As Integer = begin
		Do While (incr < 0) AndAlso bandIndex >= [end] OrElse _
			(incr > 0) AndAlso bandIndex <= [end]

			Dim childBand As UltraGridBand = Me._layout.Bands(bandIndex)

			If Not childBand.HiddenResolved AndAlso childBand.ParentBand Is parentVisibleRow.Band Then
				Dim addChildRow As Boolean = False

				' While an anchor is pending, only the child band on the anchor's band path is
				' walked.
				If Not context.beginAtRow Is Nothing Then
					Dim temp As UltraGridBand = context.beginAtRow.Band
					addChildRow = False
					Do While Not temp Is Nothing

						If temp Is childBand Then
							addChildRow = True
							Exit Do
						End If

						temp = temp.ParentBand
					Loop
				Else
					addChildRow = True
				End If

				If addChildRow Then
					result = Me.AddChildRows(context, parentVisibleRow, childBand) OrElse result
				End If
			End If
			bandIndex += incr
		Loop

		Return result
	End Function

	' Protected so that it's accessible from the derived classes.
	'
	Protected Overridable Function AddChildRows( _
		ByRef context As VisibleRowFetchRowContext, _
		ByVal parentVisibleRow As VisibleRow, _
		ByVal childBand As UltraGridBand) As Boolean

		' Get the first or last child row, depending on
		' whether we fetch forward or backward.
		'
		Dim firstChildRow As UltraGridRow = parentVisibleRow.Row.GetChild( _
			If(context.fetchBackward, ChildRow.Last, ChildRow.First), childBand, IncludeRowTypes.TemplateAddRow)

		' If the row is hidden then skip it.
		'
		Do While Not firstChildRow Is Nothing AndAlso firstChildRow.HiddenResolved
			' Get next / prev child row - depending on fetch forward / backward.
			'
			firstChildRow = firstChildRow.GetSibling( _
				If(context.fetchBackward, SiblingRow.Previous, SiblingRow.Next), _
				False, False, IncludeRowTypes.TemplateAddRow)
		Loop

		' Special row filter code for the child rows as well.
		'
		If Nothing Is firstChildRow AndAlso Me.ShouldApplySpecialRowFiltersCode() Then
			' Every child is hidden: the first child is used only if the filter code still
			' wants it shown.
			firstChildRow = parentVisibleRow.Row.GetChild(ChildRow.First, childBand, IncludeRowTypes.TemplateAddRow)
			If Not Nothing Is firstChildRow AndAlso Not firstChildRow.Band.ShouldAddFilteredOutRow(Me, context.rowScrollRegion, firstChildRow) Then
				firstChildRow = Nothing
			End If
		End If

		Dim addedRow As Boolean = False

		' If we have a first child row then fetch all siblings in
		' the proper direction (depends on fetch direction).
		'
		If Not firstChildRow Is Nothing Then
			addedRow = Me.AddSiblingRows(context, parentVisibleRow, firstChildRow)
		End If

		Return addedRow
	End Function

	''' <summary>
	''' Inserts firstSibling, or the anchor, and its siblings in fetch direction until the
	''' region is full; with firstSibling Nothing the layout's root rows are used.
	''' </summary>
	Protected Function AddSiblingRows(ByRef context As VisibleRowFetchRowContext, ByVal parentVisibleRow As VisibleRow, ByVal firstSibling As UltraGridRow) As Boolean
		' lastRowInserted will be the 'current parent'
		'
		Dim currentParentVisibleRow As VisibleRow = Nothing

		' if firstSibling is null then we use the rows collection owned by the Layout
		'
		Dim rowCollection As RowsCollection = If(Not firstSibling Is Nothing, firstSibling.ParentCollection, Me._layout.Rows)

		Dim addedRow As Boolean = False
		Dim addPrevSiblingRow As Boolean = False

		Dim insertDescendants As Boolean = True

		' return if we hit the end of the region
		'
		If Me.EndOfRegion(context) Then
			Return False
		End If

		If Not context.beginAtRow Is Nothing Then

			' if the Parent collection of the 'beginAtRow' is the same
			' collection that we are going to fetch from then set
			' the firstsibling argument to it so that we start 
			' fetching rows from that point forward
			'
			If context.beginAtRow.ParentCollection Is rowCollection Then
				' The anchor is used up here, so rows from it on get inserted.
				firstSibling = context.beginAtRow
				context.beginAtRow = Nothing

				currentParentVisibleRow = context.beginAtVisibleRow
				' The reused visible row is initialized again so it picks up the current
				' scroll offset.
				If Not currentParentVisibleRow Is Nothing Then
					' The scroll offset is taken care of in the initialize method.
					'
					currentParentVisibleRow.Initialize(currentParentVisibleRow.ParentVisibleRow, currentParentVisibleRow.Row)
				End If

				' Backward from the anchor itself, its descendants are not fetched again.
				If context.fetchBackward Then
					insertDescendants = False
				End If

			Else

				' see if the parent of 'beginAtRow' should 
				' be used as an anchor point to start fetching from.
				'
				Dim parentOfBeginAtRow As UltraGridRow = context.beginAtRow.ParentRow

				If Not context.beginAtVisibleRow Is Nothing Then
					currentParentVisibleRow = context.beginAtVisibleRow.ParentVisibleRow
				End If

				' Move up the ancestors until we find a row whose parent collection
				' is the same collection that we will be inserting rows into.
				'
				While Not parentOfBeginAtRow Is Nothing
					' Climbs to the ancestor in this collection; the anchor stays set, so the
					' descent through that ancestor reaches it.
					If parentOfBeginAtRow.ParentCollection Is rowCollection Then

						firstSibling = parentOfBeginAtRow

						' if we are fetching backwards then also insert the
						' 'parentOfBeginAtRow' itself
						'
						If context.fetchBackward Then
							' Backward, the ancestor is inserted a second time once the
							' descent has used up the anchor, so it lands above its
							' descendants.
							addPrevSiblingRow = True
						End If

						' exit the loop since we have found the anchor point
						'
						Exit While
					End If

					parentOfBeginAtRow = parentOfBeginAtRow.ParentRow

					' see if we have a parent vis row to use
					'
					If Not currentParentVisibleRow Is Nothing Then
						currentParentVisibleRow = currentParentVisibleRow.ParentVisibleRow
					End If
				End While

			End If
		End If

		If firstSibling Is Nothing Then
			Return False
		End If

		If currentParentVisibleRow Is Nothing Then
			currentParentVisibleRow = context.rowScrollRegion.VisibleRows.VisibleRowFromCache
			currentParentVisibleRow.Initialize(parentVisibleRow, firstSibling)
		End If

		If Not Me.InsertRow(context, currentParentVisibleRow, insertDescendants) Then
			Return False
		End If

		' return if we hit the end of the region
		'
		If Me.EndOfRegion(context) Then
			Return True
		End If

		addedRow = True

		If addPrevSiblingRow AndAlso Not Me.InsertRow(context, currentParentVisibleRow, False) Then

			Return addedRow
		End If

		' A card is the only row that gets added from its collection.
		'
		If firstSibling.IsCard Then
			Return True
		End If

		Dim currentRow As UltraGridRow = firstSibling

		' Insert all siblings in the proper order
		'
		Do While Not Me.EndOfRegion(context)
			' Hidden siblings are returned too, so filtered-out rows can still be shown.
			currentRow = currentRow.GetSibling(If(context.fetchBackward, _
				SiblingRow.Previous, SiblingRow.Next), False, False, IncludeRowTypes.TemplateAddRow)

			' OK if no more rows then cancel the loop, otherwise see if we can use this
			' row in our list
			'
			If currentRow Is Nothing Then
				Exit Do
			End If

			' Even if the row is hidden, we should add it to the list if it's a
			' filtered out row that should be shown.
			'
			Dim visibleRowIsVisible As Boolean = Not currentRow.HiddenResolved
			If Not visibleRowIsVisible AndAlso Me.ShouldApplySpecialRowFiltersCode() Then
				visibleRowIsVisible = currentRow.Band.ShouldAddFilteredOutRow(Me, context.rowScrollRegion, currentRow)
			End If

			If visibleRowIsVisible Then

				currentParentVisibleRow = context.rowScrollRegion.VisibleRows.VisibleRowFromCache
				currentParentVisibleRow.Initialize(parentVisibleRow, currentRow)

				If Not Me.InsertRow(context, currentParentVisibleRow, True) Then

					Return False
				End If
			End If
		Loop

		Return addedRow
	End Function

#End Region

	Private Sub OnScrollBottom(ByRef scrollContext As ScrollRowsContext)
		' Get the visible rows
		Dim visibleRows As VisibleRowsCollection = scrollContext.rowScrollRegion.VisibleRows

		' ScrollForce is for the special case where we need to scroll
		' the row even though it appears as if we can't scroll down any more.
		'
		Dim vr As VisibleRow = visibleRows(0)
		Dim band As UltraGridBand = If((Not vr Is Nothing AndAlso vr.HasHeader), vr.Band, Nothing)
		If Not scrollContext.forceScroll AndAlso Not Me.CanScrollDownMore(scrollContext, band) Then
			Return
		End If

		Dim newTopRow As UltraGridRow = Me.LastRow

		If newTopRow Is Nothing Then
			Return
		End If

		' Rebuilt backward from the last row so the list ends at the region bottom.
		scrollContext.rowScrollRegion.ClearVisibleRows()

		' Now we need to fetch the new rows that need to go at the top of the scrollable region.
		'
		Dim context As New VisibleRowFetchRowContext(scrollContext.rowScrollRegion, True)

		context.beginAtRow = newTopRow

		Me.AddSiblingRows(context, Nothing, Nothing)

		If visibleRows.Count >= 1 Then

			' Now that we have the last row visible at the bottom of the grid
			' we must adjust the list of rows.
			'
			Me.VerifyRowList(scrollContext.rowScrollRegion)
			Dim savedInvalidRect As Rectangle = scrollContext.invalidRect
			' EndScroll as the last type keeps OnScrollDown from pixel scrolling; an up then
			' down scroll settles tiers and offsets.
			scrollContext.rowScrollRegion.lastScrollType = ScrollEventType.EndScroll
			Me.OnScrollUp(scrollContext)
			Me.OnScrollDown(scrollContext)

			' Now do a series of downward scrolls leaving only the last row visible
			'
			Dim prevTopRow As VisibleRow = visibleRows(visibleRows.Count - 1)

			' Stops when a scroll leaves the same last row at the same top, e.g. at the
			' ScrollToLastItem bound.
			While visibleRows.Count > 1
				Dim prevTopRowTop As Integer = prevTopRow.GetTop()

				scrollContext.rowScrollRegion.lastScrollType = ScrollEventType.EndScroll

				Me.OnScrollDown(scrollContext)

				If (prevTopRow Is visibleRows(visibleRows.Count - 1) OrElse ( _
					Not prevTopRow Is Nothing AndAlso Not visibleRows(visibleRows.Count - 1) Is Nothing AndAlso _
					prevTopRow.Row Is visibleRows(visibleRows.Count - 1).Row _
					)) AndAlso _
					prevTopRow.GetTop() = prevTopRowTop Then

					' Since we got the same row as before, we can not scroll down any more,
					' thus break out of this loop.
					Exit While
				End If

				prevTopRow = visibleRows(visibleRows.Count - 1)

			End While

			scrollContext.rowScrollRegion.lastScrollType = ScrollEventType.EndScroll
			' The intermediate scrolls changed invalidRect; the saved one is restored since
			' the region is invalidated anyway.
			scrollContext.invalidRect = savedInvalidRect

			scrollContext.rowScrollRegion.SetFirstRow(visibleRows(0).Row)
		End If

		scrollContext.invalidate = True
		scrollContext.scrollDelta = 0
	End Sub

#Region "Scroll Up"

	' we only should be calculating the scroll amount
	' if we are actually scrolling the rows and not invalidating
	' the entire screen.
	'
	Private Sub CalcScrollUpAmount(ByRef scrollContext As ScrollRowsContext, ByVal oldTopRow As VisibleRow, ByVal origTopOfRow As Integer, ByVal origBottom As Integer)
		CalcScrollUpAmount(scrollContext, oldTopRow, origTopOfRow, origBottom, False)
	End Sub

	Private Sub CalcScrollUpAmount(ByRef scrollContext As ScrollRowsContext, ByVal oldTopVisibleRow As VisibleRow, ByVal origTopOfRow As Integer, ByVal origBottom As Integer, ByVal pixelScroll As Boolean)
		' The scroll amount should check the bottom of the row not the origin.
		'
		scrollContext.scrollDelta = oldTopVisibleRow.Bottom - origBottom

		If Me.HasFixedHeaders Then
			' If the Grid has multi-tiered rows then the scroll amount will depend upon
			' the location of the previous and current starting point. Otherwise,
			' it is just a factor of the fixed header height.
			'
			If Me.HasMultiRowTiers Then
				' Multi-tier: the blit starts below the lower of the old top row's top and the
				' fixed headers; the part above is repainted.
				scrollContext.scrollRect.Y += Math.Max(origTopOfRow, Me.GetFixedHeaderHeight()) + 1
				scrollContext.invalidRect.Height = oldTopVisibleRow.GetTopOfRow(False)
				scrollContext.invalidate = True
			Else
				' The fixed header strip is kept out of the blit so the headers stay put.
				scrollContext.scrollRect.Y += Me.GetFixedHeaderHeight()
				scrollContext.scrollRect.Height -= Me.GetFixedHeaderHeight()
			End If
		Else
			' Without fixed headers, an old top row without headers scrolls from below its top
			' and the strip above is repainted.
			If Not oldTopVisibleRow.HasHeader Then
				scrollContext.scrollRect.Y += origTopOfRow + 1
				scrollContext.invalidRect.Height = scrollContext.scrollRect.Top - scrollContext.invalidRect.Top
				scrollContext.invalidate = True
			End If
		End If

		' Reduce the height of the scroll rect by adding the delta.
		' This only works if the delta is negative (which it is in this case)
		'
		scrollContext.scrollRect.Height -= scrollContext.scrollDelta
	End Sub

	Private Sub OnScrollUp(ByRef scrollContext As ScrollRowsContext)
		Dim visibleRows As VisibleRowsCollection = scrollContext.rowScrollRegion.VisibleRows

		Dim oldTopRow As VisibleRow = visibleRows(0)
		Dim currentRow As VisibleRow = Nothing

		' if we are scrolling up and the first visible row is the first
		' row in the entire grid then simply return.
		'
		If Me.IsFirstRow(oldTopRow) Then
			Return
		End If

		' Store off the original top and bottom of the old top row.
		' This will be needed later to determine what has changed
		' so the grid can be accurately invalidated.
		'
		Dim origTopOfRow As Integer = oldTopRow.GetTopOfRow()
		Dim origTier As Integer = oldTopRow.Tier
		Dim origBottom As Integer = oldTopRow.Bottom

		Dim currentTier As Integer = origTier

		' adjust the tiers so that the existing portion of the list
		' gets inserted between the added rows
		'
		Dim rowIndex As Integer
		' Existing rows are pushed down one region extent and one tier, so rows fetched above
		' get lower tiers and tops.
		For rowIndex = 0 To visibleRows.Count - 1
			' get the currentRow based on the new vertical index
			currentRow = visibleRows(rowIndex)

			' move the row down
			currentRow.SetTop(currentRow.GetTop() + scrollContext.rowScrollRegion.Extent)

			currentRow.Tier = currentRow.Tier + 1
		Next rowIndex

		' The old top row is popped and used as the backward anchor, so the fetch re-inserts
		' it along with the rows above it.
		scrollContext.rowScrollRegion.PopFrontVisibleRow()

		' Now we need to fetch the new rows that need to go at the top of the scrollable region.
		'
		Dim context As New VisibleRowFetchRowContext(scrollContext.rowScrollRegion, True)

		context.beginAtRow = oldTopRow.Row
		context.beginAtVisibleRow = oldTopRow
		context.insertBefore = If(visibleRows.Count > 0, visibleRows(0), Nothing)

		' Setting these to facilitate the 'lastRowInserted' checks later
		'
		context.lastRowInserted = context.insertBefore

		context.lastTierAdded = If(Not context.lastRowInserted Is Nothing, context.lastRowInserted.Tier, currentTier)

		' Multi-tier rows fetch one tier when the neighbour is in the old top row's tier;
		' otherwise two tiers.
		context.maxTiersToAdd = If(Me.HasMultiRowTiers AndAlso origTier = context.lastTierAdded AndAlso _
			Not context.lastRowInserted Is Nothing, 1, 2)

		' If we are inserting the last row then there is no need to insert any more rows.
		'
		If Nothing Is context.lastRowInserted AndAlso Not context.beginAtVisibleRow Is Nothing AndAlso Me.IsLastRow(context.beginAtVisibleRow.Row) Then
			' An empty list anchored on a last row needs only one tier.
			context.maxTiersToAdd = 1
		End If

		Me.AddSiblingRows(context, Nothing, Nothing)

		' Verify the list to remove the extra rows that are no longer
		' required to be in the list and to fill the region.
		'
		Me.VerifyRowList(scrollContext.rowScrollRegion)

		Me.VerifyRowList(scrollContext.rowScrollRegion)

		' Now calculate the scroll amount
		'
		If Not oldTopRow Is Nothing Then
			Me.CalcScrollUpAmount(scrollContext, oldTopRow, origTopOfRow, origBottom, False)
		End If

		' The region's first row follows the new list head.
		scrollContext.rowScrollRegion.SetFirstRow(visibleRows(0).Row)
	End Sub

#End Region

#Region "Orienting VisibleRows Methods"

	Friend Overridable Function IsLastRow(ByVal row As UltraGridRow) As Boolean
		' Only siblings are checked: the last row of a child collection also counts.
		Return Not row.HasNextSibling(False, IncludeRowTypes.TemplateAddRow)
	End Function

	' ------------------------------------------------------------------
	' To implement the Row border style.
	' ------------------------------------------------------------------
	Protected Overridable Function CalculateRowSpecialFlags(ByVal visibleRow As VisibleRow, ByVal lastVisibleRow As VisibleRow) As ViewStyleSpecialFlags
		Dim flags As ViewStyleSpecialFlags = 0

		' Don't skip any border when the border style is a 3D style or None.
		' ------------------------------------------------------------------
		Dim resolvedBS As UIElementBorderStyle = visibleRow.Band.BorderStyleRowResolved
		' Only flat border styles share a border with the neighbour; 3D styles and None draw
		' every border.
		If resolvedBS <> UIElementBorderStyle.Inset AndAlso resolvedBS <> UIElementBorderStyle.Raised AndAlso _
			resolvedBS <> UIElementBorderStyle.InsetSoft AndAlso resolvedBS <> UIElementBorderStyle.RaisedSoft AndAlso _
			resolvedBS <> UIElementBorderStyle.None Then

			' The top border merges with the headers' bottom border when the row has headers
			' or sits under the fixed headers.
			If visibleRow.HasHeader OrElse (visibleRow.GetTop() <= GetFixedHeaderHeight() AndAlso visibleRow.Band.GetTotalHeaderHeight() > 0) Then

				flags = flags Or ViewStyleSpecialFlags.SkipTopBorder

				' If the previous row is a sibling with no spacing between them,
				' the borders overlap.
				'
			ElseIf Not lastVisibleRow Is Nothing AndAlso _
				lastVisibleRow.Row.ParentCollection Is visibleRow.Row.ParentCollection AndAlso _
				0 = lastVisibleRow.PostRowSpacing AndAlso _
				0 = lastVisibleRow.Row.RowSpacingAfterResolved AndAlso 0 = visibleRow.Row.RowSpacingBeforeResolved Then

				flags = flags Or ViewStyleSpecialFlags.SkipTopBorder
			End If
		End If

		visibleRow.SpecialFlags = flags

		Return flags
	End Function

	' Implementing indentation for child band.
	' 
	Protected Sub SetNextCrossBandSibling(ByRef context As VisibleRowFetchRowContext, ByVal visibleRow As VisibleRow)
		If Nothing Is context.lastRowInserted Then
			Return
		End If

		Dim band As UltraGridBand = visibleRow.Band
		Dim bandLevel As Integer = band.HierarchicalLevel, visibleRowBandLevel As Integer
		Dim vr As VisibleRow = context.lastRowInserted

		' Walks up from the last inserted row; a row on this band level with the same parent
		' row is linked both ways. The walk stops at the first row at or above this band's
		' level.
		Do While Not Nothing Is vr
			visibleRowBandLevel = vr.Band.HierarchicalLevel

			If bandLevel = visibleRowBandLevel AndAlso visibleRow.Row.ParentRow Is vr.Row.ParentRow Then
				vr.SetNextCrossBandSibling(visibleRow)
				visibleRow.SetPrevCrossBandSibling(vr)
			End If

			If visibleRowBandLevel <= bandLevel Then
				Return

			End If
			vr = vr.ParentVisibleRow
		Loop
	End Sub

	Protected Overridable Sub OrientVisibleRowForward(ByRef context As VisibleRowFetchRowContext, ByVal visibleRow As VisibleRow)
		visibleRow.PostRowSpacing = 0

		' The first row sits under the fixed headers, shifted by the pixel scroll offset;
		' later rows stack under the previous one. E.g. headers 24 and offset -10 give a top
		' of 14; a next row after 20 pixels starts at 34.
		If context.lastRowInserted Is Nothing Then
			' This is the first row in the list.
			visibleRow.Tier = 0
			visibleRow.SetTop(Me.GetFixedHeaderHeight() + context.rowScrollRegion.scrollOffset)
			visibleRow.HasHeader = Not Me.HasFixedHeaders
		Else
			visibleRow.Tier = context.lastRowInserted.Tier + 1
			visibleRow.SetTop(context.lastRowInserted.GetTop() + context.lastRowInserted.GetTotalHeight())
			' Without fixed headers a row carries headers only when it starts its sibling set.
			visibleRow.HasHeader = Not Me.HasFixedHeaders AndAlso Not visibleRow.Row.HasPrevSibling(False, IncludeRowTypes.TemplateAddRow)
		End If

		visibleRow.SpecialFlags = Me.CalculateRowSpecialFlags(visibleRow, context.lastRowInserted)
		Me.SetNextCrossBandSibling(context, visibleRow)

	End Sub

	Protected Overridable Sub OrientVisibleRowBackward(ByRef context As VisibleRowFetchRowContext, ByVal visibleRow As VisibleRow)
		visibleRow.PostRowSpacing = 0

		' Rows added above count down from 5000, keeping tiers increasing down the list.
		If context.lastRowInserted Is Nothing Then

			' Set the tier to a much higher number.
			visibleRow.Tier = 5000

			' if there are no rows inserted into the list yet then base
			' the first row on the bottom of the scrollable region
			'
			visibleRow.SetTop(context.regionHeight - visibleRow.GetTotalHeight())

			' Don't let the row overlap the headers.
			' 
			If visibleRow.Band.GetTotalHeaderHeight() >= visibleRow.GetTop() + context.rowScrollRegion.ScrollOffset _
				OrElse Me.GetFixedHeaderHeight() >= visibleRow.GetTop() + context.rowScrollRegion.ScrollOffset Then
				' Clamped so the row never rises into the header area.
				visibleRow.SetTop(Me.GetFixedHeaderHeight() + context.rowScrollRegion.ScrollOffset)
			End If

			visibleRow.HasHeader = Not Me.HasFixedHeaders
		Else
			' Use the tier of the row - 1.
			visibleRow.Tier = (context.lastRowInserted.Tier - 1)

			' Placed right above the previous row, using this row's height. E.g. a previous row
			' at 200 and this row's total height 30 put this row at 170.
			visibleRow.SetTop((context.lastRowInserted.GetTop() - visibleRow.GetTotalHeight()))

			' Don't let the row overlap the headers.
			'
			If visibleRow.Band.GetTotalHeaderHeight() >= visibleRow.GetTop() + context.rowScrollRegion.ScrollOffset OrElse Me.GetFixedHeaderHeight() >= visibleRow.GetTop() + context.rowScrollRegion.ScrollOffset Then
				visibleRow.SetTop(Me.GetFixedHeaderHeight() + context.rowScrollRegion.ScrollOffset)
			End If

			visibleRow.HasHeader = Not Me.HasFixedHeaders AndAlso Not visibleRow.Row.HasPrevSibling(False, IncludeRowTypes.TemplateAddRow)
		End If

	End Sub

#End Region

#Region "VerifyShouldRemoveHiddenRow Method"

	''' <summary>
	''' True when the row should leave the list: Nothing, no longer valid, or hidden and not
	''' kept by the filter code. recreateRowList is set only when a filtered-out row is dropped.
	''' </summary>
	Friend Function VerifyShouldRemoveHiddenRow(ByVal rowScrollRegion As RowScrollRegion, ByVal row As UltraGridRow, ByRef recreateRowList As Boolean) As Boolean
		recreateRowList = False
		If row Is Nothing OrElse Not row.IsStillValid Then
			Return True
		End If

		Dim isHidden As Boolean = row.HiddenResolved

		' Filtered out rows may still have to be shown.
		'
		If isHidden AndAlso Me.ShouldApplySpecialRowFiltersCode() Then

			If row.Band.ShouldAddFilteredOutRow(Me, rowScrollRegion, row) Then
				Return False
			End If
			' The row list has to be rebuilt because it would be wasteful
			' to remove hidden rows one by one.
			'
			recreateRowList = True
			Return True
		End If

		' Rows need to be removed from the collection if they are hidden.
		'
		Return isHidden
	End Function

#End Region

#Region "VerifyExistingRows Method"

	' Since the Hidden property can be set to true at anytime
	' we need to make sure that we remove any hidden rows from
	' the collection...
	'
	Private Function VerifyExistingRows(ByVal rowScrollRegion As RowScrollRegion, ByRef forwardContext As VisibleRowFetchRowContext) As Boolean
		Dim visibleRows As VisibleRowsCollection = rowScrollRegion.VisibleRows

		Dim removedHiddenRow As Boolean = False

		Dim recreateList As Boolean = False
		Dim restart As Boolean

		' Repeats until a whole pass removes nothing.
		Do
			restart = False

			' Remove all the leading rows that had become hidden...
			Do While visibleRows.Count > 0 AndAlso visibleRows(0).Row.HiddenResolved
				' Leading hidden rows are popped one by one; the region's first row is reset
				' afterwards.
				Dim beginRemove As Boolean = Me.VerifyShouldRemoveHiddenRow(rowScrollRegion, visibleRows(0).Row, recreateList)

				If recreateList Then
					visibleRows.InternalClear()
					Exit Do
				End If

				' if we found a row that should stay then exit the loop
				If Not beginRemove Then
					Exit Do
				End If

				rowScrollRegion.PopFrontVisibleRow()
				removedHiddenRow = True
			Loop

			' An emptied list is rebuilt; False tells callers not to adjust it further.
			If visibleRows.Count <= 0 Then
				Me.RecreateRowList(rowScrollRegion)
				Return False
			End If

			Dim firstVisibleRow As VisibleRow = visibleRows(0)

			' cleanup references
			'
			Dim i As Integer
			' Cross-band links are cleared here and rebuilt by OrientVisibleRowForward below.
			For i = 0 To visibleRows.Count - 1
				Dim vr As VisibleRow = visibleRows(i)

				vr.SetNextCrossBandSibling(Nothing)
				vr.SetPrevCrossBandSibling(Nothing)
			Next i

			' The window still has rows.  
			' Loop will verify position and updates with changes
			' as neccessary...
			i = 0
			Do While i < visibleRows.Count
				firstVisibleRow = visibleRows(i)
				Dim deleteItem As Boolean = False
				Dim row As UltraGridRow = firstVisibleRow.Row

				Dim parentRow As UltraGridRow = row.ParentRow

				' Verify that the row is still visible.
				'
				If row.HiddenResolved Then
					Dim removeRow As Boolean = Me.VerifyShouldRemoveHiddenRow(rowScrollRegion, row, recreateList)
					If recreateList Then
						visibleRows.InternalClear()
						Exit Do
					End If
					' If we intend to remove this row then delete this visible row.
					'
					If removeRow Then
						deleteItem = True
					End If
				End If

				' Remove the row if its parent is collapsed or hidden.
				'
				If Not deleteItem Then
					If parentRow IsNot Nothing Then
						' A child whose parent is collapsed, or hidden and not kept by the
						' filter code, leaves the list.
						If Not parentRow.Expanded Then
							deleteItem = True
						ElseIf parentRow.HiddenResolved AndAlso Not parentRow.Band.ShouldAddFilteredOutRow(Me, rowScrollRegion, parentRow) Then
							deleteItem = True
						End If
					End If
				End If

				' OK if we should remove this row from collection then do so
				' and verify the list again from the start.
				'
				If deleteItem Then
					rowScrollRegion.RemoveVisibleRow(firstVisibleRow)
					forwardContext.lastRowInserted = Nothing
					forwardContext.insertAfter = Nothing
					restart = True
					Exit Do
				End If

				' Survivors are re-stacked from the top, so the forward context ends on the
				' last row and can keep filling from there.
				OrientVisibleRowForward(forwardContext, firstVisibleRow)
				forwardContext.lastRowInserted = firstVisibleRow
				forwardContext.insertAfter = firstVisibleRow

				i = i + 1
			Loop
		Loop While restart

		If recreateList Then
			Me.RecreateRowList(rowScrollRegion)
			Return False
		Else
			If removedHiddenRow Then
				' The first row changes only when leading rows were popped.
				Me.ResetStartRow(rowScrollRegion)
			End If
			Return True
		End If
	End Function

#End Region

#Region "ResetStartRow Method"

	Private Sub ResetStartRow(ByVal rowScrollRegion As RowScrollRegion)
		Dim visibleRows As VisibleRowsCollection = rowScrollRegion.VisibleRows
		If visibleRows.Count > 0 Then
			rowScrollRegion.SetFirstRow(visibleRows(0).Row)
		End If
	End Sub

#End Region

#Region "AdjustListToFillRegion Method"

	''' <summary>
	''' Expects the forward context left by VerifyExistingRows, with lastRowInserted on the last
	''' row.
	''' </summary>
	Private Sub AdjustListToFillRegion(ByVal rowScrollRegion As RowScrollRegion, ByRef forwardContext As VisibleRowFetchRowContext)
		Dim visibleRows As VisibleRowsCollection = rowScrollRegion.VisibleRows

		' Remove the extra rows that don't fit into the region
		'
		If forwardContext.lastRowInserted.OrigTop >= forwardContext.regionHeight Then

			' Keeps at least one row and any row starting less than its own height past the
			' bottom. E.g. region 300 and a last row of 20: a top of 320 or more is popped.
			Do While visibleRows.Count > 1 AndAlso visibleRows.LastRow.OrigTop >= forwardContext.regionHeight + visibleRows.LastRow.GetTotalHeight()
				rowScrollRegion.PopBackVisibleRow()
			Loop

		Else

			' Otherwise the list of visible rows 
			' doesn't fully fill the region so we need to add a few more rows.

			Dim anchorVisibleRow As VisibleRow = forwardContext.lastRowInserted
			' The last row is popped and used as the anchor, so the fetch re-inserts it and
			' continues below it.
			rowScrollRegion.PopBackVisibleRow()

			' start fetching using the anchor
			'
			forwardContext.beginAtRow = anchorVisibleRow.Row
			forwardContext.beginAtVisibleRow = anchorVisibleRow

			' reset the insert and last row inserted
			' otherwise the internal insert method won't work correctly.
			'
			forwardContext.insertAfter = If(visibleRows.Count > 0, visibleRows.LastRow, Nothing)

			forwardContext.lastRowInserted = forwardContext.insertAfter

			If Not Nothing Is anchorVisibleRow AndAlso anchorVisibleRow.HasHeader Then
				Me.lastVisibleRowHadHeaders = anchorVisibleRow
			End If
			Try
				Me.AddSiblingRows(forwardContext, Nothing, Nothing)
			Finally
				Me.lastVisibleRowHadHeaders = Nothing
			End Try
		End If
	End Sub

#End Region

#Region "Scroll Down"

	Private Sub CalcScrollDownAmount(ByRef scrollContext As ScrollRowsContext, ByVal newTopRow As VisibleRow, ByVal origBottom As Integer)
		CalcScrollDownAmount(scrollContext, newTopRow, origBottom, False)
	End Sub

	' We need to know the delta of row height change
	' so that we can invalidate the correct area of the
	' Grid control
	'
	Private Sub CalcScrollDownAmount(ByRef scrollContext As ScrollRowsContext, ByVal newTopRow As VisibleRow, ByVal origBottom As Integer, ByVal pixelScroll As Boolean)
		scrollContext.scrollDelta = newTopRow.Bottom - origBottom

		If Me.HasFixedHeaders Then
			' move the scroll rect down an additional delta
			' to account for the new top row
			'
			scrollContext.scrollRect.Y += Me.GetFixedHeaderHeight() - scrollContext.scrollDelta
			scrollContext.invalidate = True

			If Me.HasMultiRowTiers Then
				' Added 2 to invalidRect.Height so the row separator lines in the fixed 
				' headers get drawn.
				'
				scrollContext.invalidRect.Height = 2 + Math.Max(Me.GetFixedHeaderHeight(), newTopRow.GetTopOfRow())

			Else
				If pixelScroll Then
					' A pixel scroll repaints the header strip plus two pixels; a row scroll
					' repaints only two pixels under the headers.
					scrollContext.invalidRect.Height = Me.GetFixedHeaderHeight() + 2
				Else
					scrollContext.invalidRect.Y += Me.GetFixedHeaderHeight()
					scrollContext.invalidRect.Height = 2
				End If
			End If
		Else
			' Without fixed headers the strip above the new top row is repainted when that row
			' starts below 0.
			If newTopRow.GetTopOfRow() > 0 Then
				scrollContext.invalidRect.Height = newTopRow.GetTopOfRow(False) + 2
				scrollContext.invalidate = True
			End If

			scrollContext.scrollRect.Y += newTopRow.GetTopOfRow() - scrollContext.scrollDelta
		End If
	End Sub

	Protected Sub OnScrollDown(ByRef scrollContext As ScrollRowsContext)
		Dim visibleRows As VisibleRowsCollection = scrollContext.rowScrollRegion.VisibleRows

		Dim currentRow As VisibleRow = visibleRows(0)
		Dim oldTopRow As VisibleRow = currentRow
		Dim newTopRow As VisibleRow = Nothing

		' Store off the original metrics of the old top row.
		'
		Dim origTop As Integer = currentRow.GetTop()
		Dim origTopOfRow As Integer = currentRow.GetTopOfRow()
		Dim origBottom As Integer = currentRow.Bottom
		Dim origTier As Integer = currentRow.Tier
		Dim currentTier As Integer = 0
		Dim minTop As Integer = origTop
		Dim maxBottom As Integer = 0
		Dim oldTopHeaderBand As UltraGridBand = If(currentRow.HasHeader, currentRow.Band, Nothing)
		Dim reloadedRows As Boolean = False
		Dim pixelScroll As Boolean = False

		' Repeated scrolling with fixed headers scrolls by pixels.
		'
		If Me.HasFixedHeaders AndAlso scrollContext.rowScrollRegion.lastScrollType = scrollContext.scrollType Then
			If scrollContext.rowScrollRegion.lastScrollDelta = 0 Then
				scrollContext.rowScrollRegion.lastScrollDelta = -Me.Layout.MinRowHeight * 19 \ 20
			End If

			If scrollContext.rowScrollRegion.Extent \ 2 > -scrollContext.rowScrollRegion.lastScrollDelta Then
				pixelScroll = True
			End If
		Else
			' Any other scroll resets the pixel offset and moves whole tiers.
			scrollContext.rowScrollRegion.scrollOffset = 0
			scrollContext.rowScrollRegion.lastScrollDelta = 0
			pixelScroll = False
		End If

		Dim scrolledPastRow As Boolean

		' If the last row is in view, make sure that we can scroll any further.
		'
		Dim lastVisibleRow As VisibleRow = visibleRows(visibleRows.Count - 1)
		' With the last row in view, pixel scrolling stops and the next tier must pass
		' CanScrollDownMore.
		If Not lastVisibleRow Is Nothing AndAlso Me.IsLastRow(lastVisibleRow.Row) Then
			If Not Me.CanScrollDownMore(scrollContext, oldTopHeaderBand) Then
				Return
			End If

			scrollContext.rowScrollRegion.scrollOffset = 0
			scrollContext.rowScrollRegion.lastScrollDelta = 0
			pixelScroll = False
		End If

		Do
			' Find the first row of the next tier; it becomes the new top row.
			'
			For i As Integer = 0 To visibleRows.Count - 1
				' Rows of the top tier are measured; the first row of a higher tier becomes
				' the new top.
				currentRow = visibleRows(i)
				currentTier = currentRow.Tier

				If currentTier > origTier Then
					newTopRow = currentRow
					origBottom = currentRow.Bottom
					Exit For
				End If

				minTop = Math.Min(minTop, currentRow.GetTop())
				maxBottom = Math.Max(maxBottom, currentRow.GetTop() + currentRow.GetTotalHeight() + currentRow.PostRowSpacing)
				scrollContext.scrollDelta = -currentRow.GetTotalHeight()
			Next

			If pixelScroll Then
				' Pixel steps build up in scrollOffset until the top tier's bottom passes the
				' fixed headers.
				scrollContext.scrollDelta = scrollContext.rowScrollRegion.lastScrollDelta
				scrollContext.rowScrollRegion.scrollOffset += scrollContext.rowScrollRegion.lastScrollDelta

				' Check whether the top tier has been scrolled out of view entirely.
				'
				scrolledPastRow = maxBottom + scrollContext.rowScrollRegion.lastScrollDelta < Me.GetFixedHeaderHeight()

				If scrolledPastRow Then
					' The overshoot carries over. E.g. maxBottom 40, headers 24 and step -19:
					' 40 - 19 = 21 < 24, so the offset is 40 - 24 - 19 = -3, plus the new top
					' row's header height if it has one.
					scrollContext.rowScrollRegion.scrollOffset = maxBottom - Me.GetFixedHeaderHeight() + scrollContext.rowScrollRegion.lastScrollDelta

					If Me.HasFixedHeaders Then
						If Not newTopRow Is Nothing AndAlso newTopRow.HasHeader Then
							scrollContext.rowScrollRegion.scrollOffset += newTopRow.Band.GetTotalHeaderHeight()
						End If
					Else
						scrollContext.rowScrollRegion.scrollOffset -= oldTopRow.Band.GetTotalHeaderHeight()

						If Not newTopRow Is Nothing AndAlso newTopRow.HasHeader Then
							scrollContext.rowScrollRegion.scrollOffset += newTopRow.Band.GetTotalHeaderHeight()
						End If
					End If
				End If
			Else
				scrolledPastRow = True
			End If

			If Not scrolledPastRow Then
				' The old top row stays at the top, it's only scrolled by pixels.
				'
				newTopRow = oldTopRow
				origBottom = oldTopRow.Bottom
				Exit Do
			End If

			If Not newTopRow Is Nothing Then
				' Remove all rows prior to the new top row.
				'
				Do While newTopRow IsNot visibleRows(0)
					' Rows of the scrolled-off tier are popped from the front.
					scrollContext.rowScrollRegion.PopFrontVisibleRow()
				Loop
				Exit Do
			End If

			' The next tier isn't in the list yet. Reload the list once with a
			' bigger region, otherwise rebuild the list.
			'
			If reloadedRows OrElse oldTopRow Is Nothing Then
				' A second miss rebuilds the list and repaints the region.
				Me.RecreateRowList(scrollContext.rowScrollRegion)
				scrollContext.invalidate = True
				scrollContext.scrollDelta = 0
				Return
			End If

			reloadedRows = True

			Dim reloadContext As New VisibleRowFetchRowContext(scrollContext.rowScrollRegion)

			' Enlarged by the region height times the old top row's total height. E.g. 300
			' with TotalHeight 20 gives 300 + 6000 = 6300.
			reloadContext.regionHeight = reloadContext.regionHeight + reloadContext.regionHeight * oldTopRow.Row.TotalHeight

			If Not Me.VerifyExistingRows(scrollContext.rowScrollRegion, reloadContext) Then
				scrollContext.invalidate = True
				scrollContext.scrollDelta = 0
				Return
			End If

			Me.AdjustListToFillRegion(scrollContext.rowScrollRegion, reloadContext)
		Loop

		Me.VerifyRowList(scrollContext.rowScrollRegion)

		' Now calculate the scroll amount
		'
		If Not newTopRow Is Nothing Then
			Me.CalcScrollDownAmount(scrollContext, newTopRow, origBottom, pixelScroll)
		End If

		If scrolledPastRow Then
			' A pixel-only scroll keeps the region's first row.
			scrollContext.rowScrollRegion.SetFirstRow(newTopRow.Row)
		End If
	End Sub

#End Region

	Private Sub OnScrollPageUp(ByRef scrollContext As ScrollRowsContext)
		Dim visibleRows As VisibleRowsCollection = scrollContext.rowScrollRegion.VisibleRows
		Dim oldTopRow As VisibleRow = visibleRows(0)
		Dim currentRow As VisibleRow = Nothing

		' if we are scrolling up and the first visible row is the first
		' row in the entire grid then simply return.
		'
		If Me.IsFirstRow(oldTopRow) Then
			Return
		End If

		' Store off the original top and bottom of the old top row.
		' This will be needed later to determine what has changed
		' so the grid can be accurately invalidated.
		'
		Dim origTop As Integer = oldTopRow.GetTop()
		Dim origTopOfRow As Integer = oldTopRow.GetTopOfRow()
		Dim origTier As Integer = oldTopRow.Tier
		Dim origBottom As Integer = oldTopRow.Bottom

		' now determine how far the new top row should be
		' from the top of the rowscrollregion
		'
		Dim delta As Integer = Math.Max(oldTopRow.Row.TotalHeight, scrollContext.rowScrollRegion.Extent - (origTop + oldTopRow.GetTotalHeight()))

		' adjust the tiers so that the existing portion of the list
		' gets inserted between the added rows
		'
		Dim rowIndex As Integer

		' increment the RowLayoutIndexInSetOfSiblings for each
		' new tier...
		'
		Dim rowLayoutIndexInSetOfSiblings As Integer = 0
		Dim currentTier As Integer = -1

		For rowIndex = 0 To visibleRows.Count - 1
			' get the currentRow based on the new vertical index
			currentRow = visibleRows(rowIndex)

			' increment the RowLayoutIndexInSetOfSiblings for each
			' new tier...
			'
			If currentRow.Tier <> currentTier Then
				rowLayoutIndexInSetOfSiblings += 1
				currentTier = currentRow.Tier
			End If

			' move the row down
			currentRow.SetTop((currentRow.GetTop() + delta))

			' Tiers rise by 500 so rows fetched above, counting down from the anchor, sort
			' before them.
			currentRow.Tier = currentRow.Tier + (500)
		Next rowIndex

		' The old top row becomes the backward anchor and is re-inserted by the fetch.
		scrollContext.rowScrollRegion.PopFrontVisibleRow()

		' Now we need to fetch the new rows that need to go at the top of the scrollable region.
		'
		Dim context As New VisibleRowFetchRowContext(scrollContext.rowScrollRegion, True)

		context.beginAtRow = oldTopRow.Row
		context.beginAtVisibleRow = oldTopRow
		context.insertBefore = If(visibleRows.Count > 0, visibleRows(0), Nothing)

		context.lastRowInserted = context.insertBefore
		context.lastTierAdded = If(Not context.lastRowInserted Is Nothing, context.lastRowInserted.Tier, origTier)

		Me.AddSiblingRows(context, Nothing, Nothing)

		Me.VerifyRowList(scrollContext.rowScrollRegion)

		' Now calculate the scroll amount
		'
		If Not oldTopRow Is Nothing Then
			Me.CalcScrollUpAmount(scrollContext, oldTopRow, origTopOfRow, origBottom)
		End If

		scrollContext.rowScrollRegion.SetFirstRow(visibleRows(0).Row)
	End Sub

	Private Sub OnScrollPageDown(ByRef scrollContext As ScrollRowsContext)

		Dim visibleRows As VisibleRowsCollection = scrollContext.rowScrollRegion.VisibleRows

		' we need to reload the entire list of rows
		'
		Dim context As New VisibleRowFetchRowContext(scrollContext.rowScrollRegion)

		' Loads twice the region height so a page of rows below is in the list before the top
		' rows go.
		context.regionHeight = context.regionHeight * 2

		If Not Me.VerifyExistingRows(scrollContext.rowScrollRegion, context) Then
			scrollContext.invalidate = True
			scrollContext.scrollDelta = 0
			Return
		End If

		Me.AdjustListToFillRegion(scrollContext.rowScrollRegion, context)

		Dim vr As VisibleRow = visibleRows(0)
		Dim band As UltraGridBand = If((Not vr Is Nothing AndAlso vr.HasHeader), vr.Band, Nothing)

		' Determine whether the horizontal scrollbar takes up space at
		' the bottom of the region.
		'
		Dim scrollToBottom As Boolean = True

		' Only the last visible row region loses the horizontal scrollbar's height, and not
		' when the last column region won't show that scrollbar.
		If False = scrollContext.rowScrollRegion.IsLastVisibleRegion OrElse Not Nothing Is scrollContext.rowScrollRegion.Layout.ColScrollRegions AndAlso _
			Not Nothing Is scrollContext.rowScrollRegion.Layout.ColScrollRegions.LastVisibleRegion AndAlso _
			False = scrollContext.rowScrollRegion.Layout.ColScrollRegions.LastVisibleRegion.WillScrollbarBeShown(True) Then

			scrollToBottom = False
		End If

		' E.g. extent 300 with a 17-pixel scrollbar gives 283; never below 1.
		Dim threshold As Integer = Math.Max(1, scrollContext.rowScrollRegion.Extent - _
			If(scrollToBottom, SystemInformation.HorizontalScrollBarHeight, 0))

		If Not Me.CanScrollDownMore(scrollContext, band, threshold) Then
			Return
		End If

		' Remove all rows that fit above the threshold.
		'
		While visibleRows.Count > 1
			' Remove the first visible row from list
			If visibleRows(0).OrigTop + visibleRows(0).GetTotalHeight() <= threshold Then
				' Each dropped row re-checks the ScrollToLastItem bound.
				If Not Me.CanScrollDownMore(scrollContext, band) Then
					Exit While
				End If
				scrollContext.rowScrollRegion.PopFrontVisibleRow()
			Else
				Exit While
			End If

		End While

		Dim firstVisibleRow As VisibleRow = visibleRows(0)

		scrollContext.rowScrollRegion.SetFirstRow(firstVisibleRow.Row)
		' Read before VerifyRowList re-stacks the rows; the change gives the scroll amount.
		Dim oldBottom As Integer = firstVisibleRow.Bottom

		' Make sure that last scrollable row is fully visible.
		'
		Me.VerifyRowList(scrollContext.rowScrollRegion)

		If Not firstVisibleRow Is Nothing Then
			Me.CalcScrollDownAmount(scrollContext, firstVisibleRow, oldBottom)
		End If

	End Sub

	Private Sub OnEndScroll(ByRef scrollContext As ScrollRowsContext)

		' Ends a pixel scroll on whole rows: up re-fetches rows above; down pops rows hidden
		' behind the fixed headers and scrolls once more.
		If scrollContext.rowScrollRegion.scrollOffset <> 0 Then

			Dim savedInvalidRect As Rectangle = scrollContext.invalidRect

			Select Case scrollContext.rowScrollRegion.lastScrollType

				Case ScrollEventType.SmallDecrement
					OnScrollUp(scrollContext)

				Case ScrollEventType.SmallIncrement
					Dim visibleRows As VisibleRowsCollection = scrollContext.rowScrollRegion.VisibleRows

					Dim vr As VisibleRow = visibleRows(0)
					While Not vr Is Nothing AndAlso vr.GetTop() + vr.GetTotalHeight() + vr.PostRowSpacing < Me.GetFixedHeaderHeight()
						scrollContext.rowScrollRegion.PopFrontVisibleRow()
						Me.VerifyRowList(scrollContext.rowScrollRegion)
						vr = If(visibleRows.Count > 0, visibleRows(0), Nothing)
						scrollContext.rowScrollRegion.scrollOffset = 0
						scrollContext.rowScrollRegion.lastScrollDelta = 0
						scrollContext.scrollDelta = 0
					End While
					OnScrollDown(scrollContext)

					scrollContext.invalidate = True
					scrollContext.invalidRect = savedInvalidRect
			End Select

		End If
		' The offset is always zero after an end scroll.
		scrollContext.rowScrollRegion.scrollOffset = 0
		scrollContext.rowScrollRegion.lastScrollDelta = 0

	End Sub

	Friend Overridable Sub ScrollRows(ByRef scrollContext As ScrollRowsContext)
		' Verified first so every handler below can read the first visible row.
		VerifyRowList(scrollContext.rowScrollRegion)

		Dim visibleRows As VisibleRowsCollection = scrollContext.rowScrollRegion.VisibleRows

		If visibleRows.Count = 0 Then
			RecreateRowList(scrollContext.rowScrollRegion)
			scrollContext.invalidate = True
			scrollContext.scrollDelta = 0
			Return
		End If

		Select Case scrollContext.scrollType
			Case ScrollEventType.First
				Me.OnScrollTop(scrollContext)
			Case ScrollEventType.Last
				Me.OnScrollBottom(scrollContext)
			Case ScrollEventType.SmallDecrement
				Me.OnScrollUp(scrollContext)
			Case ScrollEventType.SmallIncrement
				Me.OnScrollDown(scrollContext)
			Case ScrollEventType.LargeDecrement
				Me.OnScrollPageUp(scrollContext)
			Case ScrollEventType.LargeIncrement
				Me.OnScrollPageDown(scrollContext)
			Case ScrollEventType.EndScroll
				Me.OnEndScroll(scrollContext)
		End Select
		' Recorded after handling, so the next call can detect a repeated scroll and pixel
		' scroll.
		scrollContext.rowScrollRegion.LastScrollType = scrollContext.scrollType
	End Sub

	Friend Overridable Sub ScrollRowsCancelled(ByRef scrollContext As ScrollRowsContext)
		If scrollContext.rowScrollRegion.ScrollOffset <> 0 Then
			' Only a pixel scroll in progress needs undoing.
			scrollContext.rowScrollRegion.ScrollOffset = 0

			' Instead of invalidating, verify the row list which will
			' deal with this problem.
			'
			VerifyRowList(scrollContext.rowScrollRegion)
		End If
	End Sub

End Class

#End Region
