#Region "using statements"

Imports System.ComponentModel
Imports System.Drawing
Imports Infragistics.Shared
Imports Infragistics.Win

#End Region

#Region "UltraGridBand Class"

' 6/12/01 
' Made it public
'
Partial Public Class UltraGridBand
       Inherits KeyedSubObjectBase
       Implements ISelectionStrategyProvider, System.Runtime.Serialization.ISerializable

	' 6/25/01
       ' Because UltraGridBand is no longer sited, it can no longer get the grid from 
       ' it's site. It must store its own reference back to the UltraGridLayout.
       '

       ' 6/28/01
       ' Dirty flag for isRowFontHeightCached
       '

	#Region "Row Layout Related"

	#Region "Member variables"

	''' <summary>
	''' Compared with RowLayoutCacheVersion. A mismatch means the layout managers and cached
	''' sizes must be rebuilt.
	''' </summary>
	Private _rowLayoutCacheVersion As Integer
	Private _layoutItemDimensions As Layout.GridBagLayoutItemDimensionsCollection		' general layout item dimensions with columns occupying columns and rows
	Private _layoutItemDimensionsHeaderArea As Layout.GridBagLayoutItemDimensionsCollection	' header layout item dimensions with column headers occupying columns and rows
	Private _layoutItemDimensionsCellArea As Layout.GridBagLayoutItemDimensionsCollection	' cell area layout item dimensions with cells occupying columns and rows
	Private _preferredRowLayoutSize As Size		' general size of the layout area that includes groups and columns
	Private _preferredHeaderLayoutSize As Size	' size of the header layout area that includes groups and column headers
	Private _preferredSummaryLayoutSize As Size	' size of the summary layout area that includes groups and summaries
	Private _layoutOrderedVisibleColumnHeaders As HeadersCollection	' array of visible layout column headers sorted by layout order
	Private _layoutOrderedVisibleColumnHeadersVertical As HeadersCollection	' array of visible layout column headers sorted by vertical layout order
	'

	#End Region	' Member variables

       #Region "Fixed Headers"

       ''' <summary>
       ''' Computes this band's horizontal origin and extent in the column scroll region. The
       ''' parent chain is resolved first only so that ancestors consume their share of
       ''' scrollDelta; their origin and extent are discarded. scrollDelta is ByRef and comes back
       ''' reduced by what this band absorbed.
       ''' </summary>
       Friend Shared Sub GetBandOriginExtent_HorizontalViewStyle(ByVal band As UltraGridBand, ByVal csr As ColScrollRegion, ByRef scrollDelta As Integer, ByRef origin As Integer, ByRef extent As Integer)
           origin = 0
           extent = 0

           If Not band.ParentBand Is Nothing Then
               Dim parentOrigin As Integer = 0
               Dim parentExtent As Integer = 0
               GetBandOriginExtent_HorizontalViewStyle(band.ParentBand, csr, scrollDelta, parentOrigin, parentExtent)
           End If

           ' GetFixedHeadersExtent excludes row selector space, so the row selector is added
           ' separately here and is not counted twice.
           Dim minExtent As Integer = band.PreRowAreaExtent + band.RowSelectorExtent + band.GetFixedHeadersExtent(csr)
           Dim bandExtent As Integer = csr.GetBandExtent(band)
           origin = csr.GetBandOrigin(band)
           ' The extent never shrinks below the pre-row area, row selector and fixed headers. For
           ' example, bandExtent 500, minExtent 150, scrollDelta 100 gives 400. With scrollDelta
           ' 400 it gives 150.
           extent = System.Math.Max(minExtent, bandExtent - scrollDelta)
           ' The portion of scrolling still carried in scrollDelta is taken out of the origin
           ' shift, because it has already been applied by shrinking the extent.
           origin = origin - (csr.Position - scrollDelta)
           ' Only the part actually scrolled off this band is taken from scrollDelta. 500 and 400
           ' leave 0. 500 and 150 with a delta of 400 leave 50 for the caller's band.
           scrollDelta = scrollDelta - (bandExtent - extent)
       End Sub

       ''' <summary>
       ''' Returns Nothing when fixed headers are not allowed in this region. Otherwise returns the
       ''' cached array after bringing it up to date.
       ''' </summary>
       Friend Function GetFixedHeaders(ByVal csr As ColScrollRegion) As HeaderBase()
           If Not Me.AreFixedHeadersAllowed(csr) Then
               Return Nothing
           End If

           Me.VerifyFixedHeadersVersion()
           Return Me.fixedHeadersCached
       End Function

       ''' <summary>
       ''' Returns the first visible header in order that is not fixed. Returns Nothing when fixed
       ''' headers are not used or every visible header is fixed.
       ''' </summary>
       Friend Function GetFirstNonFixedHeader(ByVal csr As ColScrollRegion) As HeaderBase
           If Not Me.UseFixedHeadersResolved(csr) Then
               Return Nothing
           End If

           Me.VerifyFixedHeadersVersion()

           Dim headers As HeadersCollection = Me.OrderedHeaders
           For i As Integer = 0 To headers.Count - 1
               Dim currentHeader As HeaderBase = headers(i)
               If Not currentHeader.Hidden AndAlso Not currentHeader.FixedResolved Then
                   Return currentHeader
               End If
           Next

           Return Nothing
       End Function

       Friend Function GetLastFixedHeader(ByVal csr As ColScrollRegion) As HeaderBase
           Dim fixedHeaders As HeaderBase() = Me.GetFixedHeaders(csr)
           If fixedHeaders Is Nothing OrElse fixedHeaders.Length <= 0 Then
               Return Nothing
           End If

           Return fixedHeaders(fixedHeaders.Length - 1)
       End Function

       Friend Function GetFixedHeadersExtent(ByVal csr As ColScrollRegion) As Integer
           Dim fixedHeaders As HeaderBase() = Me.GetFixedHeaders(csr)
           ' When fixed headers are not allowed the extent is 0. An empty array also sums to 0.
           If fixedHeaders Is Nothing Then
               Return 0
           End If

           Dim totalExtent As Integer = 0
           For i As Integer = 0 To fixedHeaders.Length - 1
               Dim fixedHeader As HeaderBase = fixedHeaders(i)
               ' Each fixed header's row selector share is subtracted, so callers add
               ' RowSelectorExtent once themselves.
               totalExtent += fixedHeader.Extent - fixedHeader.RowSelectorExtent
           Next

           Return totalExtent
       End Function

       Friend Function IsHeaderFixed(ByVal csr As ColScrollRegion, ByVal testHeader As HeaderBase) As Boolean
           Dim fixedHeaders As HeaderBase() = Me.GetFixedHeaders(csr)
           If Not fixedHeaders Is Nothing Then
               For i As Integer = 0 To fixedHeaders.Length - 1
                   Dim fixedHeader As HeaderBase = fixedHeaders(i)
                   If fixedHeader Is testHeader Then
                       Return True
                   End If

                   ' A column header counts as fixed when the header of its group is in the fixed
                   ' list. Matching is by reference.
                   If TypeOf fixedHeader Is GroupHeader AndAlso TypeOf testHeader Is ColumnHeader AndAlso fixedHeader.Group Is testHeader.Column.Group Then
                       Return True
                   End If
               Next
           End If

           Return False
       End Function

       Friend Function IsHeaderLastFixedHeader(ByVal csr As ColScrollRegion, ByVal testHeader As HeaderBase) As Boolean
           If Me.IsHeaderFixed(csr, testHeader) Then
               Dim lastFixedHeader As HeaderBase = Me.GetLastFixedHeader(csr)
               If Not lastFixedHeader Is Nothing Then
                   If lastFixedHeader Is testHeader Then
                       Return True
                   End If

                   ' When the last fixed header is a group, the last column of that group also
                   ' counts as the last fixed header.
                   If lastFixedHeader.IsGroup AndAlso TypeOf testHeader Is ColumnHeader Then
                       Dim groupColumns As GroupColumnsCollection = lastFixedHeader.Group.Columns
                       If Not groupColumns Is Nothing AndAlso groupColumns.Count > 0 AndAlso groupColumns(groupColumns.Count - 1).Header Is testHeader Then
                           Return True
                       End If
                   End If
               End If
           End If

           Return False
       End Function

       Friend Function GetFixedHeadersAreaRight(ByVal csr As ColScrollRegion) As Integer
           ' The fixed area's right edge is shifted by the scroll position and the origin delta,
           ' so it can be compared with relative header origins.
           Dim areaRight As Integer = Me.GetOrigin(BandOrigin.RowCellArea) + Me.GetFixedHeadersExtent(csr) - csr.Position + Me.GetFixedHeaders_OriginDelta(csr)
           Return areaRight
       End Function

       Friend Function IsHeaderScrolledUnderFixedHeaders(ByVal csr As ColScrollRegion, ByVal headerToTest As HeaderBase) As Boolean
           ' Fixed headers never count as scrolled under the fixed area.
           If Me.IsHeaderFixed(csr, headerToTest) Then
               Return False
           End If

           Dim fixedAreaRight As Integer = Me.GetFixedHeadersAreaRight(csr)
           Dim headerOrigin As Integer = 0
           Dim headerExtent As Integer = 0
           headerToTest.GetDimensions(PositionDimensions.InsideRowSelectors, DimOriginBase.Relative, headerOrigin, headerExtent, csr)

           If headerOrigin < fixedAreaRight Then
               Return True
           End If

           Return False
       End Function

       Friend Function AreNonFixedHeadersScrolledUnderneathFixedHeaders(ByVal csr As ColScrollRegion) As Boolean
           If Me.UseFixedHeadersResolved(csr) Then
               Dim extentDelta As Integer = Me.GetFixedHeaders_ExtentDelta(csr)
               ' Any nonzero extent delta, whatever its sign, means non-fixed headers sit under
               ' the fixed ones.
               If extentDelta <> 0 Then
                   Return True
               End If
           End If

           Return False
       End Function

       #End Region	' Fixed Headers

       #Region "FixedCellSeparatorColorResolved Property"

       ' 3/9/06 - App Styling
       ' Added FixedCellSeparatorColorResolved.
       ' 
       Friend ReadOnly Property FixedCellSeparatorColorResolved() As Color
           Get
               ' The band override wins only when its color is explicitly set. Otherwise the
               ' layout default is used.
               If HasOverride AndAlso overrideObj.ShouldSerializeFixedCellSeparatorColor() Then
                   Return overrideObj.FixedCellSeparatorColor
               End If

               Return Me.Layout.FixedCellSeparatorColorDefault
           End Get
       End Property 'FixedCellSeparatorColorResolved

       #End Region	' FixedCellSeparatorColorResolved Property 

	#Region "TotalHeaderHeight"

	' 12/5/05 - BR07973
	<Browsable(False), EditorBrowsable(EditorBrowsableState.Advanced), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property TotalHeaderHeight() As Integer
		Get
			Return Me.GetTotalHeaderHeight()
		End Get
	End Property

	#End Region	' TotalHeaderHeight

	#Region "UseRowLayout"

	<LocalizedDescription("LDR_UltraGridBand_P_UseRowLayout")> _
	Public Property UseRowLayout() As Boolean
		Get
			Return Me._useRowLayout
		End Get
		Set(ByVal value As Boolean)
			' Setting the current value returns early, with no dirtying and no notification.
			If Me._useRowLayout = value Then
				Return
			End If

			Me._useRowLayout = value

			' The cache is dirtied only when row layout is turned on. The change notification
			' is raised in both directions.
			If Me._useRowLayout Then
				Me.DirtyRowLayoutCachedInfo()
			End If

			Me.NotifyPropChange(PropertyIds.UseRowLayout)
		End Set
	End Property

	Public Sub ResetUseRowLayout()
		Me.UseRowLayout = False
	End Sub

	Protected Function ShouldSerializeUseRowLayout() As Boolean
		Return Me._useRowLayout
	End Function

	#End Region	' UseRowLayout

	#Region "RowLayouts"

	<LocalizedDescription("LDR_UltraGridBand_P_RowLayouts"), _
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
	Public ReadOnly Property RowLayouts() As RowLayoutsCollection
		Get
			' Created on first access. ShouldSerializeRowLayouts checks the field directly, so
			' reading this property alone does not make an empty collection serialize.
			If Me._rowLayouts Is Nothing Then
				Me._rowLayouts = New RowLayoutsCollection(Me)
			End If

			Return Me._rowLayouts
		End Get
	End Property

	Protected Function ShouldSerializeRowLayouts() As Boolean
		Return Not Me._rowLayouts Is Nothing AndAlso Me._rowLayouts.Count > 0
	End Function

       Public Sub ResetRowLayouts()
           ' Clears the collection but keeps the instance.
           If Not Me._rowLayouts Is Nothing Then
               Me._rowLayouts.Clear()
           End If
       End Sub

	#End Region	' RowLayouts

       #Region "RowLayoutLabelStyle"

	Public Property RowLayoutLabelStyle() As RowLayoutLabelStyle
		Get
               Return Me._rowLayoutLabelStyle
		End Get
		Set(ByVal Value As RowLayoutLabelStyle)
			If Me._rowLayoutLabelStyle <> Value Then
				' Validation runs before the field is assigned, so an undefined value throws
				' and leaves the style unchanged.
				If Not System.Enum.IsDefined(GetType(RowLayoutLabelStyle), Value) Then
					Throw New System.ComponentModel.InvalidEnumArgumentException("RowLayoutLabelStyle", Value, GetType(RowLayoutLabelStyle))
				End If

                   Me._rowLayoutLabelStyle = Value
				Me.DirtyRowLayoutCachedInfo()

				Me.NotifyPropChange(PropertyIds.RowLayoutLabelStyle)
			End If
		End Set
	End Property

       ''' <summary>
       ''' The reset value matches what ShouldSerializeRowLayoutLabelStyle treats as default, so a
       ''' reset style is not serialized.
       ''' </summary>
       Public Sub ResetRowLayoutLabelStyle()
           Me.RowLayoutLabelStyle = RowLayoutLabelStyle.Separate
       End Sub

	#End Region	' RowLayoutLabelStyle

	#Region "RowLayoutLabelPosition"

	<LocalizedDescription("LDR_UltraGridBand_P_RowLayoutLabelPosition")> _
	Public Property RowLayoutLabelPosition() As LabelPosition
		Get
			Return Me._rowLayoutLabelPosition
		End Get
		Set(ByVal Value As LabelPosition)
			If Me._rowLayoutLabelPosition <> Value Then
				If Not System.Enum.IsDefined(GetType(LabelPosition), Value) Then
					Throw New System.ComponentModel.InvalidEnumArgumentException("RowLayoutLabelPosition", Value, GetType(LabelPosition))
				End If

				Me._rowLayoutLabelPosition = Value
				Me.DirtyRowLayoutCachedInfo()

				Me.NotifyPropChange(PropertyIds.LabelPosition)
			End If
		End Set
	End Property

       Public Sub ResetRowLayoutLabelPosition()
           Me.RowLayoutLabelPosition = LabelPosition.Default
       End Sub

	Protected Function ShouldSerializeRowLayoutLabelPosition() As Boolean
           Return LabelPosition.Default <> Me._rowLayoutLabelPosition
	End Function

	Protected Function ShouldSerializeRowLayoutLabelStyle() As Boolean
           Return RowLayoutLabelStyle.Separate <> Me._rowLayoutLabelStyle
	End Function

	#End Region	' RowLayoutLabelPosition

	#Region "UseRowLayoutResolved"

	' 3/25/05 - NAS 5.2 Extension of GroupBy rows feature
	' For now don't allow grouping those bands that are in row layout mode.
	'
	Friend ReadOnly Property UseRowLayoutResolved() As Boolean
		Get
			' Bands with groups never use row layout, even when UseRowLayout is True.
			Return Me._useRowLayout AndAlso Not Me.HasGroups
		End Get
	End Property

	#End Region	' UseRowLayoutResolved

	#Region "RowLayoutLabelPositionResolved & AllowRowLayoutCellSizingResolved & AllowRowLayoutLabelSizingResolved Properties"

	Friend ReadOnly Property RowLayoutLabelPositionResolved() As LabelPosition
		Get
			' Default resolves to Top in normal view and Left in card view.
			If LabelPosition.Default <> Me.RowLayoutLabelPosition Then
				Return Me.RowLayoutLabelPosition
			End If

			If Not Me.CardView Then
				Return LabelPosition.Top
			Else
				Return LabelPosition.Left
			End If
		End Get
	End Property

	Friend ReadOnly Property AllowRowLayoutCellSizingResolved() As RowLayoutSizing
		Get
			' Resolution order: band override, then layout override, then column sizing.
			' Column sizing None gives None, and anything else gives Both.
			If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeAllowRowLayoutCellSizing() Then
				Return Me.overrideObj.AllowRowLayoutCellSizing
			End If

			If Me.Layout.HasOverride AndAlso Me.Layout.Override.ShouldSerializeAllowRowLayoutCellSizing() Then
				Return Me.Layout.Override.AllowRowLayoutCellSizing
			End If

			Return If(AllowColSizing.None = Me.AllowColSizingResolved, RowLayoutSizing.None, RowLayoutSizing.Both)
		End Get
	End Property

	Friend ReadOnly Property AllowRowLayoutLabelSizingResolved() As RowLayoutSizing
		Get
			If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeAllowRowLayoutLabelSizing() Then
				Return Me.overrideObj.AllowRowLayoutLabelSizing
			End If

			If Me.Layout.HasOverride AndAlso Me.Layout.Override.ShouldSerializeAllowRowLayoutLabelSizing() Then
				Return Me.Layout.Override.AllowRowLayoutLabelSizing
			End If

			Return If(AllowColSizing.None = Me.AllowColSizingResolved, RowLayoutSizing.None, RowLayoutSizing.Both)
		End Get
	End Property

	#End Region	' RowLayoutLabelPositionResolved & AllowRowLayoutCellSizingResolved & AllowRowLayoutLabelSizingResolved Properties

	#Region "RowLayoutManager, HeaderLayoutManager, PreferredRowLayoutSize, PreferredHeaderLayoutSize, PreferredSummaryLayoutSize Properties"

	#Region "RowLayoutManager"

	Friend ReadOnly Property RowLayoutManager() As Layout.LayoutManagerBase
		Get
			Me.VerifyRowLayoutCache()

			Return Me.gridBagRowLayoutManager
		End Get
	End Property

	#End Region	' RowLayoutManager

	#Region "HeaderLayoutManager"

	Friend ReadOnly Property HeaderLayoutManager() As Layout.LayoutManagerBase
		Get
			Me.VerifyRowLayoutCache()
			Return Me.gridBagHeaderLayoutManager
		End Get
	End Property

	#End Region	' HeaderLayoutManager

	#Region "PreferredRowLayoutSize, PreferredHeaderLayoutSize, PreferredSummaryLayoutSize Properties"

	Friend ReadOnly Property PreferredRowLayoutSize() As Size
		Get
			Me.VerifyRowLayoutCache()
			Return Me._preferredRowLayoutSize
		End Get
	End Property

	Friend ReadOnly Property PreferredHeaderLayoutSize() As Size
		Get
			Me.VerifyRowLayoutCache()
			Return Me._preferredHeaderLayoutSize
		End Get
	End Property

	Friend ReadOnly Property PreferredSummaryLayoutSize() As Size
		Get
			Me.VerifyRowLayoutCache()
			Return Me._preferredSummaryLayoutSize
		End Get
	End Property

	#End Region	' PreferredRowLayoutSize, PreferredHeaderLayoutSize, PreferredSummaryLayoutSize Properties

	#End Region	' RowLayoutManager, HeaderLayoutManager, PreferredRowLayoutSize, PreferredHeaderLayoutSize, PreferredSummaryLayoutSize Properties

	#Region "AreColumnHeadersInSeparateLayoutArea Property"

	Friend ReadOnly Property AreColumnHeadersInSeparateLayoutArea() As Boolean
		Get
			' In card view only the MergedLabels card style gives labels their own area, and
			' RowLayoutLabelStyle is ignored. In normal view only the Separate label style
			' does.
			If Me.CardView Then
				' 2/19/07 - 7.1 Performance
				If CardSettings.StyleResolved = CardStyle.MergedLabels Then

					Return True
				End If
			Else
				If Me.RowLayoutLabelStyle = RowLayoutLabelStyle.Separate Then
					Return True
				End If
			End If

			Return False
		End Get
	End Property

	#End Region	' AreColumnHeadersInSeparateLayoutArea Property

	#Region "Layout Grid Bag Layout Item Dimensions Properties"

	#Region "LayoutItemDimensions"

	Friend ReadOnly Property LayoutItemDimensions() As Layout.GridBagLayoutItemDimensionsCollection
		Get
			Me.VerifyRowLayoutCache()
			Return Me._layoutItemDimensions
		End Get
	End Property

	#End Region	' LayoutItemDimensions

	#Region "LayoutItemDimensionsHeaderArea"

	Friend ReadOnly Property LayoutItemDimensionsHeaderArea() As Layout.GridBagLayoutItemDimensionsCollection
		Get
			Me.VerifyRowLayoutCache()
			Return Me._layoutItemDimensionsHeaderArea
		End Get
	End Property

	#End Region	' LayoutItemDimensionsHeaderArea

	#Region "LayoutItemDimensionsCellArea"

	Friend ReadOnly Property LayoutItemDimensionsCellArea() As Layout.GridBagLayoutItemDimensionsCollection
		Get
			Me.VerifyRowLayoutCache()
			Return Me._layoutItemDimensionsCellArea
		End Get
	End Property

	#End Region	' LayoutItemDimensionsCellArea

	#End Region	' Layout Grid Bag Layout Item Dimensions Properties

	#Region "RowLayoutCacheVersion Method"

	Friend ReadOnly Property RowLayoutCacheVersion() As Integer
		Get
               ' 5/30/06 - Optimizations
               '
               Return Me._rowLayoutCacheVersion + If(Nothing IsNot Me._layout, Me._layout.RowLayoutVersion, 0)

           End Get
	End Property

	#End Region	' RowLayoutCacheVersion Method

	#Region "SummaryLayoutManager Property"

	Friend ReadOnly Property SummaryLayoutManager() As Layout.LayoutManagerBase
		Get
			' Returns Nothing without verifying when there are no summaries. In card view the
			' rebuild leaves the manager as Nothing.
			If Not Me.HasSummaries Then
				Return Nothing
			End If

			Me.VerifyRowLayoutCache()

			Return Me.gridBagSummaryLayoutManager
		End Get
	End Property

	#End Region	' SummaryLayoutManager Property

	#Region "DirtyRowLayoutCachedInfo Method"

	Friend Sub DirtyRowLayoutCachedInfo()
		' Without a layout only the version is bumped. The increment sits outside the If so
		' the cache is still invalidated.
		If Not Me._layout Is Nothing Then
               ' 1/06/06 - BR08743
               ' Reset the grand verify version so we are guaranteed
               ' to force a verify of all row scrolling and sychronized
               ' scrolling row collections
               Me._layout.BumpGrandVerifyVersion()

			Me.isMinRowHeightCached = False
			Me.isRowFontHeightCached = False
			Me.isRowHeightDirty = True

			Me.ClearCachedHeightValues()

               ' 6/27/06 - Optimizations
               ' Dirty the cells collection's layout item cache in LayoutItemRectCache as well.
               '
               Me._layout.BumpCellChildElementsCacheVersion()

			Me._layout.DirtyGridElement( True, True )

			' 4/22/05 - NAS 5.2 Synchronized Scrolling of Row Scrolling Regions
			'
			Me._layout.SynchronizedColListsDirty = True

			Me._layout.GetColScrollRegions( False ).DirtyMetrics( )
		End If

		Me._rowLayoutCacheVersion += 1
	End Sub

	#End Region	' DirtyRowLayoutCachedInfo Method

	#Region "VerifyRowLayoutCache Method"

	''' <summary>
	''' Returns a new array on each call, so sorting it in place leaves other callers
	''' unaffected. Nothing entries and columns not visible in the layout are skipped.
	''' </summary>
	Private Function GetLayoutVisibleColumns() As UltraGridColumn()
		Dim visibleColumnList As New ArrayList( Me.Columns.Count )

		For i As Integer = 0 To Me.Columns.Count - 1
			Dim column As UltraGridColumn = Me.Columns( i )

			If Not column Is Nothing AndAlso column.IsVisibleInLayout Then
				visibleColumnList.Add( column )
			End If
		Next

		Return DirectCast( visibleColumnList.ToArray( GetType( UltraGridColumn ) ), UltraGridColumn() )
	End Function

	Friend Sub VerifyRowLayoutCache()
		If Me.verifiedRowLayoutCacheVersion = Me.RowLayoutCacheVersion Then
			Return
		End If

		' Re-entrancy guard. It covers a nested call that arrives while the recorded version
		' no longer matches the current one.
		If Me.inVerifyRowLayoutCache Then
			Return
		End If

		If Me.dontVerifyRowLayoutCache Then
			Return
		End If

		Me.inVerifyRowLayoutCache = True

		' The version is recorded before the rebuild, not after. Getters called during the
		' rebuild, such as HeaderLayoutManager and RowLayoutManager from CalcLayoutHelper,
		' then return at the first check instead of starting a nested rebuild. A rebuild that
		' throws is not retried until the version changes again.
		Me.verifiedRowLayoutCacheVersion = Me.RowLayoutCacheVersion

		Dim cachedLayoutContainer As LayoutContainerCalcSize = Me.GetCachedLayoutContainerCalcSize( )
		cachedLayoutContainer.Initialize( )
		Try

			Dim labelStyleWithDataCells As Boolean = Me.AreColumnHeadersInSeparateLayoutArea
			Dim visibleColumns() As UltraGridColumn = Me.GetLayoutVisibleColumns( )

			' Sort the columns by layout order before processing
			Infragistics.Win.Utilities.SortMerge( visibleColumns, New ColumnVisiblePositionComparer( ) )

			Dim i As Integer

			If Nothing Is Me.gridBagLayoutManagerHelper Then
				Me.gridBagLayoutManagerHelper = Me.CreateGridBagLayoutManager( )
			End If
			' Managers are created once and then cleared and refilled on each rebuild.
			Me.gridBagLayoutManagerHelper.LayoutItems.Clear( )
			i = 0
			Do While i < visibleColumns.Length
				Dim column As UltraGridColumn = visibleColumns( i )

				Me.gridBagLayoutManagerHelper.LayoutItems.Add( column.RowLayoutColumnInfo, column.RowLayoutColumnInfo )
				i += 1
			Loop
			Me._layoutItemDimensions = Me.gridBagLayoutManagerHelper.GetLayoutItemDimensions( cachedLayoutContainer, Nothing )


			If Nothing Is Me.gridBagRowLayoutManager Then
				Me.gridBagRowLayoutManager = Me.CreateGridBagLayoutManager( )
			End If
			Me.gridBagRowLayoutManager.LayoutItems.Clear( )


			If Nothing Is Me.gridBagHeaderLayoutManager Then
				Me.gridBagHeaderLayoutManager = Me.CreateGridBagLayoutManager( )
			End If
			Me.gridBagHeaderLayoutManager.LayoutItems.Clear( )


			' The summary manager is set to Nothing in card view or without summaries, so
			' later code tests for Nothing instead of rechecking both conditions.
			If Me.HasSummaries AndAlso Not Me.CardView Then
				If Nothing Is Me.gridBagSummaryLayoutManager Then
					Me.gridBagSummaryLayoutManager = Me.CreateGridBagLayoutManager( )
				End If
				Me.gridBagSummaryLayoutManager.LayoutItems.Clear( )
			Else
				' 3/15/06 - Fixed Headers
				' Clear the summaries layout manager if summaries are not allowed in card-view.
				' 
				If Not Me.gridBagSummaryLayoutManager Is Nothing Then
					Me.gridBagSummaryLayoutManager.LayoutItems.Clear( )
				End If
				Me.gridBagSummaryLayoutManager = Nothing
			End If

			' Add column headers and cells as separate "column" items to the row and header layout managers
			'
			If labelStyleWithDataCells Then
				i = 0
				Do While i < visibleColumns.Length
					Dim column As UltraGridColumn = visibleColumns( i )

					' Add column to the row layout manager 
					' 
					Me.gridBagRowLayoutManager.LayoutItems.Add( column, column )

					' Add the column header to the header layout manager as a separate layout item
					' 
					Me.gridBagHeaderLayoutManager.LayoutItems.Add( column.Header, column.Header )

					' 2/25/06 - Fixed Headers
					'
					If Not Me.gridBagSummaryLayoutManager Is Nothing Then
						Me.gridBagSummaryLayoutManager.LayoutItems.Add( New SummaryLayoutItem( column ), column )
					End If
					i += 1
				Loop

				' Now lets make sure the column and label positions match exactly by comparing
				' the column and the corresponding header's positions/extents across the row
				' layout manager and header layout manager.
				'
				' In card view get the heights from the cell area and the header area,
				' otherwise get the widths from the cell area and the header area.
				' 
				Dim rowLayoutColumnWidths() As Integer = Me.gridBagRowLayoutManager.ColumnWidths
				Dim headerLayoutColumnWidths() As Integer = Me.gridBagHeaderLayoutManager.ColumnWidths
				Dim cellLayoutRowHeights() As Integer = Me.gridBagRowLayoutManager.RowHeights
				Dim headerLayoutRowHeights() As Integer = Me.gridBagHeaderLayoutManager.RowHeights

				' If either manager reports no widths or no heights, no alignment is done.
				If Not rowLayoutColumnWidths Is Nothing AndAlso Not cellLayoutRowHeights Is Nothing AndAlso Not headerLayoutColumnWidths Is Nothing AndAlso Not headerLayoutRowHeights Is Nothing Then

					Dim dcWidths() As Integer = Nothing
					Dim dcHeights() As Integer = Nothing

					' Normal view lines up column widths between the cell and header areas.
					' Card view lines up row heights instead.
					If Me.CardView Then
						dcWidths = cellLayoutRowHeights
						dcHeights = headerLayoutRowHeights
					Else
						dcWidths = rowLayoutColumnWidths
						dcHeights = headerLayoutColumnWidths
					End If

					' Only indexes present in both arrays are aligned. Extra trailing entries
					' keep their own sizes.
					Dim numItemsToEnforce As Integer = System.Math.Min( dcWidths.Length, dcHeights.Length )
					i = 0
					Do While i < numItemsToEnforce
						' Each slot takes the larger of the cell and label sizes, written into
						' both arrays. Cell 80 and label 100 become 100 and 100. In card view,
						' row heights are paired because labels sit beside the cells.
						dcHeights(i) = System.Math.Max( dcWidths(i), dcHeights(i) )
						dcWidths(i) = dcHeights(i)
						i += 1
					Loop
				End If
			Else
				i = 0
				Do While i < visibleColumns.Length
					Dim column As UltraGridColumn = visibleColumns( i )

                       ' 3/23/07 - Combine Names and Cells
                       Dim labelPositionResolved As LabelPosition = column.RowLayoutColumnInfo.LabelPositionResolved

                       ' Add label layout item for columns positioned on top or left
                       ' 
                       If LabelPosition.Left = labelPositionResolved OrElse LabelPosition.Top = labelPositionResolved Then

                           Me.gridBagRowLayoutManager.LayoutItems.Add(column.Header, column.Header)

                           ' 2/25/06 - Fixed Headers
                           '
                           If Not Me.gridBagSummaryLayoutManager Is Nothing Then
                               Me.gridBagSummaryLayoutManager.LayoutItems.Add( column.Header, column.Header )
                           End If
                       End If

                       ' Add column layout item and the summary layout item to the layout managers
                       Me.gridBagRowLayoutManager.LayoutItems.Add( column, column )
                       If Not Me.gridBagSummaryLayoutManager Is Nothing Then
                           Me.gridBagSummaryLayoutManager.LayoutItems.Add( New SummaryLayoutItem( column ), column )
                       End If

                       ' Add label layout item for columns positioned on the bottom or right
                       '
                       If LabelPosition.Right = labelPositionResolved OrElse LabelPosition.Bottom = labelPositionResolved Then
                           Me.gridBagRowLayoutManager.LayoutItems.Add( column.Header, column.Header )

                           ' 2/25/06 - Fixed Headers
                           '
                           If Not Me.gridBagSummaryLayoutManager Is Nothing Then
                               Me.gridBagSummaryLayoutManager.LayoutItems.Add( column.Header, column.Header )
                           End If
                       End If
                       i += 1
                   Loop

               End If

               ' Calculate the preferred sizes and cache it
               Me._preferredRowLayoutSize = Me.gridBagRowLayoutManager.CalculatePreferredSize(cachedLayoutContainer, Nothing)
               ' Without a separate label area the header size is Empty.
               Me._preferredHeaderLayoutSize = If( labelStyleWithDataCells, Me.gridBagHeaderLayoutManager.CalculatePreferredSize( cachedLayoutContainer, Nothing ), Size.Empty )

               ' Calculate the summary layout size area by one setting the same columns as the cell layout
               ' area columns (because these columns are allowed to be resized, make sure to get their
               ' current dimensions from the row layout manager before calculating the preferred size.
               '
               ' 6/8/06 BR13179
               ' Always do this even if there are no multiple scrolling regions. Since summaries
               ' are always synchronized between vertically arranged row scrolling regions, we
               ' need to always do the other stuff.
               ' 
               If Not Me.gridBagSummaryLayoutManager Is Nothing Then

                   Dim rowLayoutColumnWidths() As Integer = Me.gridBagRowLayoutManager.ColumnWidths
                   Dim rowLayoutRowHeights() As Integer = Me.gridBagRowLayoutManager.RowHeights
                   Dim summaryLayoutColumnWidths() As Integer = Me.gridBagSummaryLayoutManager.ColumnWidths
                   Dim summaryLayoutRowHeights() As Integer = Me.gridBagSummaryLayoutManager.RowHeights

                   ' Copies the cell area's current column widths into the summary grid so
                   ' summaries line up with resized cells. Only indexes present in both are
                   ' copied.
                   For i = System.Math.Min(rowLayoutColumnWidths.Length, summaryLayoutColumnWidths.Length) - 1 To 0 Step -1
                       summaryLayoutColumnWidths(i) = rowLayoutColumnWidths(i)
                   Next

                   Me._preferredSummaryLayoutSize = Me.gridBagSummaryLayoutManager.CalculatePreferredSize(cachedLayoutContainer, Nothing)
               Else
                   Me._preferredSummaryLayoutSize = Size.Empty
               End If

               ' Runs while the in-progress flag is still set, after all preferred sizes are
               ' cached.
               Me.CalcLayoutHelper()

           Finally
               Me.inVerifyRowLayoutCache = False
           End Try
       End Sub

       #End Region ' VerifyRowLayoutCache()

       ' 2/25/06 - Fixed Headers
       ' Added GetExtentLayout method.
       '
       Friend Function GetExtentLayout() As Integer
           ' Worked example: preferred width 300, selector 20, mergeable row and cell borders, no
           ' spacing gives 300 - 1 + 20 = 319. Unmergeable row borders of thickness 1 give 300 +
           ' 2 + 20 = 322.
           Dim extent As Integer = Me.PreferredRowLayoutSize.Width


           ' 1/21/09 - Groups in RowLayout
           ' RowSelectorExtent needs band origin and extent to be resolved for header group layout
           Dim selectorExtent As Integer = Me.RowSelectorExtent

           ' 2/12/08 - BR30248
           ' Determine if the borders can be merged now, so we do not have to do it later.
           Dim canMergeRowBorders As Boolean = Me.Layout.CanMergeAdjacentBorders(Me.BorderStyleRowResolved)
           Dim canMergeCellBorders As Boolean = Me.Layout.CanMergeAdjacentBorders(Me.BorderStyleCellResolved)

           ' If there are row selectors and the row borders can be merged, the adjacent
           ' borders share a pixel, so remove one pixel from the extent.
           '
           If selectorExtent > 0 Then
               If canMergeRowBorders Then
                   extent -= 1
               End If
           End If

           ' 2/25/06 - Fixed Headers
           ' Instead of adding borderThickness from left and right on separate 
           ' lines, we can add them together.
           '
           If Not canMergeRowBorders OrElse Not canMergeCellBorders OrElse Me.CellSpacingResolved > 0 Then
               ' Both side borders are added together whenever borders cannot be merged or cells
               ' are spaced. This can follow the one-pixel reduction above when only cell borders
               ' fail to merge.
               extent += 2 * Me.Layout.GetBorderThickness(Me.BorderStyleRowResolved)
           End If

           ' 1/21/09 - Groups in RowLayout
           ' RowSelectorExtent needs band origin and extent to be resolved for header group layout
           extent += selectorExtent

           Return extent
       End Function

       #Region "CalcLayoutHelper()"

       Private Sub CalcLayoutHelper()
           ' 3/14/06 - 6.1.2 Performance
           ' Clear the cached layout item dimensions before recalculating them for this layout pass.
           Me._layoutItemDimensionsCellArea = Nothing
           Me._layoutItemDimensionsHeaderArea = Nothing

           ' Calculate layout item dimensions while in the context of no scrollbar
           ' In case of card view do this on the card layout area and on the card label area
           ' 
           If Not Me.CardView Then

               ' Calculate the row layout and header layout item dimensions
               ' 
               Dim rowCellLayoutExtent As Integer = Me.GetExtentLayout()
               If Me.AreColumnHeadersInSeparateLayoutArea Then
                   Dim headerRect As New Rectangle(0, 0, rowCellLayoutExtent, Me.PreferredHeaderLayoutSize.Height)
                   Dim cachedLayoutContainer As LayoutContainerHeaderArea = Me.GetCachedLayoutContainerHeaderArea( )
                   cachedLayoutContainer.Initialize( Me, headerRect )
                   Me.HeaderLayoutManager.LayoutContainer( cachedLayoutContainer, Nothing )
                   Me._layoutItemDimensionsHeaderArea = Me.gridBagHeaderLayoutManager.GetLayoutItemDimensions( cachedLayoutContainer, Nothing )
               End If
               Dim rowRect As New Rectangle(0, 0, rowCellLayoutExtent, Me.PreferredRowLayoutSize.Height)
               Dim lc As LayoutContainerCellArea = Me.GetCachedLayoutContainerCellArea( )
               lc.Initialize( Me, rowRect )
               Me.RowLayoutManager.LayoutContainer( lc, Nothing )
               ' Get the original layout items without having the layout engine change them
               Me._layoutItemDimensionsCellArea = Me.gridBagRowLayoutManager.GetLayoutItemDimensions(lc, Nothing)
           Else
               If Me.AreColumnHeadersInSeparateLayoutArea Then
                   Dim headerRect As New Rectangle(0, 0, Me.CardLabelWidthResolved, Me.PreferredHeaderLayoutSize.Height)
                   Dim cachedLayoutContainer As LayoutContainerCardLabelArea = Me.GetCachedLayoutContainerCardLabelArea( )
                   cachedLayoutContainer.Initialize( Me, headerRect )
                   Me.HeaderLayoutManager.LayoutContainer( cachedLayoutContainer, Nothing )
                   Me._layoutItemDimensionsHeaderArea = Me.gridBagHeaderLayoutManager.GetLayoutItemDimensions( cachedLayoutContainer, Nothing )
               End If
               Dim cardRect As New Rectangle(0, 0, Me.CardWidthResolved, Me.PreferredRowLayoutSize.Height)
               Dim lcCardCellArea As LayoutContainerCardCellArea = Me.GetCachedLayoutContainerCardCellArea( )
               lcCardCellArea.Initialize( Me, cardRect )
               Me.RowLayoutManager.LayoutContainer( lcCardCellArea, Nothing )
               ' Get the original layout items without having the layout engine change them
               Me._layoutItemDimensionsCellArea = Me.gridBagRowLayoutManager.GetLayoutItemDimensions(lcCardCellArea, Nothing)
           End If


           ' Arrange the header order for sorted order
           ' 
           Dim visibleColumns() As UltraGridColumn = Me.GetLayoutVisibleColumns( )
           ' Created once, sized to the first column count, then cleared and refilled.
           If Nothing Is Me._layoutOrderedVisibleColumnHeaders Then
               Me._layoutOrderedVisibleColumnHeaders = New HeadersCollection( visibleColumns.Length )
           End If
           If Nothing Is Me._layoutOrderedVisibleColumnHeadersVertical Then
               Me._layoutOrderedVisibleColumnHeadersVertical = New HeadersCollection( visibleColumns.Length )
           End If
           Me._layoutOrderedVisibleColumnHeaders.InternalClear( )
           Me._layoutOrderedVisibleColumnHeadersVertical.InternalClear( )

           ' Sort the columns horizontally left to right to keep track of headers sorted left to right (default column order)
           ' 
           Infragistics.Win.Utilities.SortMerge( visibleColumns, New LayoutColumnPositionComparer( True ) )
           Dim k As Integer = 0
           Do While k < visibleColumns.Length
               Me._layoutOrderedVisibleColumnHeaders.InternalAdd( visibleColumns(k).Header )
               k += 1
           Loop

           ' Sort the columns vertically top to bottom to keep track of headers sorted top to bottom 
           ' 
           Infragistics.Win.Utilities.SortMerge( visibleColumns, New LayoutColumnPositionComparer( False ) )
           k = 0
           Do While k < visibleColumns.Length
               Me._layoutOrderedVisibleColumnHeadersVertical.InternalAdd( visibleColumns(k).Header )
               k += 1
           Loop
       End Sub

       #End Region	' CalcLayoutHelper()

       #Region "LayoutOrderedVisibleColumnHeaders & LayoutOrderedVisibleColumnHeadersVertical Methods"

       Friend ReadOnly Property LayoutOrderedVisibleColumnHeaders() As HeadersCollection
           Get
               Me.VerifyRowLayoutCache( )
               Return Me._layoutOrderedVisibleColumnHeaders
           End Get
       End Property

       Friend ReadOnly Property LayoutOrderedVisibleColumnHeadersVertical() As HeadersCollection
           Get
               Me.VerifyRowLayoutCache( )
               Return Me._layoutOrderedVisibleColumnHeadersVertical
           End Get
       End Property

       #End Region	' LayoutOrderedVisibleColumnHeaders & LayoutOrderedVisibleColumnHeadersVertical Methods

       #End Region	' Row Layout Related

       Friend Function GetLayoutRowHeight() As Integer
		' Ensure the cached layout item dimensions are up to date
		Me.VerifyRowLayoutCache()

		' 2/25/06 - Fixed Headers
		' Instead of adding borderThickness from top and bottom separately, we can
		' add them together.
		' Also if we can merge adjacent borders then there is no need to add up the borders.
		'
		Dim extent As Integer = Me.PreferredRowLayoutSize.Height
		' Worked example: preferred height 40 with row border thickness 1 and unmergeable
		' borders gives 42. Mergeable borders and no spacing leave 40.
		If Me.CellSpacingResolved > 0 OrElse Not Me.Layout.CanMergeAdjacentBorders(Me.BorderStyleRowResolved, Me.BorderStyleCellResolved) Then
			extent += 2 * Me.Layout.GetBorderThickness(Me.BorderStyleRowResolved)
		End If

		Return extent
	End Function

	' 8/4/06 - NA 2006 Vol 3
	' Utility method to add up double arrays.
       Friend Shared Function ArrSum(ByVal arr() As Double, ByVal startIndex As Integer, ByVal len As Integer) As Double
           Dim sum As Double = 0
           Dim i As Integer = startIndex
           ' Stops at the end of the array or after len items, whichever comes first. A Nothing
           ' array gives 0. For {1,2,3,4}, start 1 and len 2 give 5, while start 2 and len 10
           ' give 7.
           Do While Not (arr Is Nothing OrElse i >= arr.Length OrElse i >= startIndex + len)
               sum += arr(i)
               i += 1
           Loop
           Return sum
       End Function

	' 8/4/06 - NA 2006 Vol 3
	' Utility method to add up integer arrays.
	Friend Shared Function ArrSum( ByVal arr() As Integer ) As Integer
		' arr must not be Nothing here, because arr.Length is read before the null check in
		' the other overload.
		Return ArrSum( arr, 0, arr.Length )
	End Function

	Friend Shared Function ArrSum( ByVal arr() As Integer, ByVal startIndex As Integer, ByVal len As Integer ) As Integer
		Dim sum As Integer = 0

		Dim i As Integer = startIndex
		' startIndex must not be negative. The loop has no lower bound check and would index
		' below zero.
		Do While Not (arr Is Nothing OrElse i >= arr.Length OrElse i >= startIndex + len)
			sum += arr(i)
			i += 1
		Loop

		Return sum
	End Function

       ' 3/1/06 - App Styling
       ' Related to row layout resizing. Added GetLayoutResizeItems method.
       '
       Friend Sub GetLayoutResizeItems(ByVal resizeItem As Infragistics.Win.Layout.ILayoutItem, ByVal containerSize As Size, ByRef gridBagLM As Layout.GridBagLayoutManager, ByRef preferredLayoutSize As Size, ByRef preferredItemDims As Layout.GridBagLayoutItemDimensionsCollection, ByRef actualItemDims As Layout.GridBagLayoutItemDimensionsCollection)
           ' Outputs are reset first, so for any item that is neither a ColumnHeader nor an
           ' UltraGridColumn the caller gets Nothing and Size.Empty.
           preferredLayoutSize = Size.Empty
           gridBagLM = Nothing
           preferredItemDims = Nothing
           actualItemDims = Nothing

           If Not TypeOf resizeItem Is ColumnHeader AndAlso Not TypeOf resizeItem Is UltraGridColumn Then
               Return
           End If

           ' A column header uses the header manager only when labels have their own area.
           ' Otherwise headers and cells share the row manager.
           If TypeOf resizeItem Is ColumnHeader AndAlso Me.AreColumnHeadersInSeparateLayoutArea Then
               gridBagLM = Me.gridBagHeaderLayoutManager
               preferredItemDims = Me.LayoutItemDimensionsHeaderArea
               actualItemDims = preferredItemDims
               preferredLayoutSize = Me.PreferredHeaderLayoutSize
           Else
               gridBagLM = Me.gridBagRowLayoutManager
               preferredItemDims = Me.LayoutItemDimensionsCellArea
               actualItemDims = preferredItemDims
               preferredLayoutSize = Me.PreferredRowLayoutSize
           End If

           ' 4/8/06 BR11004
           ' Make sure the container size is valid.
           ' 
           If containerSize.Width = 0 Then
               containerSize.Width = preferredLayoutSize.Width
           End If
           If containerSize.Height = 0 Then
               containerSize.Height = preferredLayoutSize.Height
           End If

           ' Item dimensions are recomputed only when the container differs from the preferred
           ' size by more than 10 pixels in either direction. With a preferred size of 300x40, a
           ' 305x40 container reuses the preferred dimensions and a 320x40 one recomputes.
           ' Otherwise actualItemDims is the same instance as preferredItemDims.
           If System.Math.Abs( containerSize.Width - preferredLayoutSize.Width ) > 10 OrElse System.Math.Abs( containerSize.Height - preferredLayoutSize.Height ) > 10 Then
               Dim dummyContainer As New LayoutContainerCalcSize( containerSize )
               actualItemDims = gridBagLM.GetLayoutItemDimensions( dummyContainer, Nothing )
           End If
       End Sub

End Class

#End Region	' UltraGridBand Class
