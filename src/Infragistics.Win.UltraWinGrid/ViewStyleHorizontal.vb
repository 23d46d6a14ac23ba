Imports System.Drawing
Imports System.Windows.Forms
Imports Infragistics.Shared

#Region "ViewStyleMultiBase Class"

' base class for the multi-band tiling view styles 
'  -- vertical and horizontal
'
Friend MustInherit Class ViewStyleMultiBase
    Inherits ViewStyleBase

#Region "Constructor"
    Friend Sub New(ByVal layout As UltraGridLayout)
        MyBase.New(layout)
    End Sub
#End Region ' Constructor

#Region "IsMultiBandDisplay"

    ''' <summary>
    ''' Both tiling view styles always show several bands at once.
    ''' </summary>
    Friend Overrides ReadOnly Property IsMultiBandDisplay() As Boolean
        Get
            Return True
        End Get
    End Property

#End Region ' IsMultiBandDisplay

#Region "IsLastRow"

    Friend Overrides Function IsLastRow(ByVal row As UltraGridRow) As Boolean
        ' A row is not last if more rows follow it: a next sibling, a child shown under it
        ' when expanded, or a sibling in a later sibling band. Template add rows count as rows
        ' here.
        If row.HasNextSibling(False, True, IncludeRowTypes.TemplateAddRow) _
            OrElse row.Expanded AndAlso row.HasChild(True, IncludeRowTypes.TemplateAddRow) _
            OrElse row.HasSiblingInNextSiblingBand(True) Then
            Return False
        End If

        ' Ancestors are checked only for later siblings. Their children lead down to this row,
        ' which has already been checked.
        row = row.ParentRow

        While row IsNot Nothing
            If row.HasNextSibling(False, True, IncludeRowTypes.TemplateAddRow) _
                OrElse row.HasSiblingInNextSiblingBand(True) Then
                Return False
            End If

            row = row.ParentRow
        End While

        ' True when neither the row nor any ancestor has anything after it.
        Return True
    End Function

#End Region ' IsLastRow

#Region "LastRow"

    Friend Overrides ReadOnly Property LastRow() As UltraGridRow
        Get
            Dim ugr As UltraGridRow = Nothing

            ' Walk to the last visible row.
            '
            Dim row As UltraGridRow = MyBase.LastRow
            ' Walks forward from the base class's last row to the final visible row. If the
            ' base returns Nothing, the result is Nothing.
            While row IsNot Nothing
                ugr = row
                row = row.GetNextVisibleRow()
            End While

            Return ugr
        End Get
    End Property

#End Region ' LastRow

End Class

#End Region ' ViewStyleMultiBase Class

#Region "ViewStyleHorizontal Class"

Friend Class ViewStyleHorizontal
    Inherits ViewStyleMultiBase

#Region "Constructor"
    Friend Sub New(ByVal layout As UltraGridLayout)
        MyBase.New(layout)
    End Sub
#End Region ' Constructor

#Region "HasMultiRowTiers"

    ''' <summary>
    ''' In this view a parent and its child sit side by side in one tier, so a tier can hold
    ''' several rows.
    ''' </summary>
    Friend Overrides ReadOnly Property HasMultiRowTiers() As Boolean
        Get
            Return True
        End Get
    End Property

#End Region ' HasMultiRowTiers

#Region "FitColumnsToWidth"
    Friend Overrides Sub FitColumnsToWidth()
        ' Do not do column sizing unless AutoFitColumns is set accordingly
        '
        If False = Me.Layout.AutoFitColumns OrElse _
            Me.Layout.Grid Is Nothing OrElse _
            False = Me.Layout.Grid.Created Then
            Return
        End If

        Dim rect As Rectangle

        ' Get the client rect of the grid
        '
        rect = Me.Layout.Grid.ClientRectangle

        ' An empty client area, for example a minimized grid, leaves the columns unchanged.
        If rect.IsEmpty Then
            Return
        End If

        ' Determine the extent of the available grid
        '
        Dim width As Integer = rect.Right - _
            SystemInformation.VerticalScrollBarWidth - _
            Me.Layout.GetBorderThickness(Me.Layout.BorderStyleResolved)

        If width <= 0 Then
            Return
        End If

        ' Use these local variables to track the deepest 
        ' band level allowed and the ending origin for the col area
        Dim nonCardMaxHierarchicalLevel As Integer = -1

        Dim maxHierarcicalLevel As Integer = -1

        Dim nonCardEndingOrigin As Integer = 0

        ' Indexed by hierarchical level, not by band index. Each slot keeps the widest
        ' non-card band at that level. This relies on no level reaching the band count.
        Dim bandExtent As Integer() = New Integer(Me.Layout.Bands.Count - 1) {}

        Dim bandCount As Integer

        Dim i As Integer

        ' make a pass through the bands to add up their cumulative extent 
        ' and to determine the lowest leaf node in our base view.
        ' Card view bands are not considered when calculating the extents.
        For bandCount = 0 To Me.Layout.Bands.Count - 1
            Dim band As UltraGridBand = Me.Layout.Bands(bandCount)

            If band.HiddenResolved Then
                Continue For
            End If

            Dim bandHierarchicalLevel As Integer = band.HierarchicalLevel

            maxHierarcicalLevel = Math.Max(bandHierarchicalLevel, maxHierarcicalLevel)

            If Not band.CardView Then
                nonCardMaxHierarchicalLevel = Math.Max(bandHierarchicalLevel, nonCardMaxHierarchicalLevel)

                ' This tracks the rightmost pre-row-area edge among the visible non-card
                ' bands.
                nonCardEndingOrigin = Math.Max(nonCardEndingOrigin, _
                                               band.GetOrigin(BandOrigin.PreRowArea) + _
                                               band.GetExtent(BandOrigin.PreRowArea))

                bandExtent(bandHierarchicalLevel) = Math.Max(bandExtent(bandHierarchicalLevel), band.GetExtent(BandOrigin.PreRowArea))
            End If
        Next

        ' if no visible bands just return
        '
        If nonCardMaxHierarchicalLevel < 0 Then
            Return
        End If

        ' Card bands at levels deeper than any non-card band still need room. Each such level
        ' is given the average non-card level width. For example, with levels 0 and 1 at 200
        ' and 300, the average is 250, and one extra card level adds 250.
        If nonCardMaxHierarchicalLevel < maxHierarcicalLevel Then
            Dim total As Integer = 0

            For i = 0 To nonCardMaxHierarchicalLevel
                total += bandExtent(i)
            Next

            ' Integer division, so any remainder is dropped.
            Dim average As Integer = total \ (nonCardMaxHierarchicalLevel + 1)

            ' Take into account the maxHierarchicalLevel minus the nonCardMaxHierarchicalLevel's 
            ' band extents.
            ' 
            nonCardEndingOrigin += average * (maxHierarcicalLevel - nonCardMaxHierarchicalLevel)
        End If

        ' if the ending origin already equals the available grid width then just return
        '
        If nonCardEndingOrigin = width Then
            Return
        End If

        ' Scale factor for every band's share. For example, 781 / 600 is about 1.30.
        Dim ratio As Double = CDbl(width) / CDbl(nonCardEndingOrigin)

        For i = 0 To Me.Layout.Bands.Count - 1
            Dim band As UltraGridBand = Me.Layout.Bands(i)

            If Not band.HiddenResolved AndAlso _
                Not band.CardView Then
                Dim level As Integer = band.HierarchicalLevel

                Dim part As Integer

                ' The deepest level gets the full width, so its right edge lands exactly on
                ' the grid edge whatever rounding happened above it.
                If level = maxHierarcicalLevel Then
                    part = width
                Else
                    Dim total As Integer = 0

                    For j As Integer = 0 To level
                        total += bandExtent(j)
                    Next

                    ' Other levels get their cumulative width up to and including their own
                    ' level, scaled and truncated. For example, with levels at 200 and 300 and
                    ' a ratio of 1.3, level 0 gets 260 and level 1 gets 650.
                    part = CInt(Math.Truncate(ratio * total))
                End If

                band.FitColumnsToWidth(part)
                ' Origins are rebuilt after the new widths are set. Doing this before
                ' FitColumnsToWidth would keep the old positions.
                band.ResetBandOrigins(True)
            End If
        Next
    End Sub
#End Region ' FitColumnsToWidth

#Region "RecreateHeaderList"

    Friend Overrides Function RecreateHeaderList(ByVal csr As ColScrollRegion) As Boolean
        ' for multi-band views do a simple iteration of the bands
        ' in the band model and only add the headers of those in view.
        '
        csr.VisibleHeaders.InternalClear()

        If csr.Layout.Bands.Count < 1 Then
            Return False
        End If

        Dim hasColumnsToScroll As Boolean = False
        Dim endingOrigin As Integer = csr.Extent
        Dim startingOrigin As Integer = csr.Position

        ' When using fixed headers and the region has no exclusive items,
        ' add the headers of all the visible bands.
        '
        If csr.Layout.UseFixedHeaders AndAlso Not csr.HasExclusiveItems Then
            Dim bandOrigin As Integer
            Dim extent As Integer

            For i As Integer = 0 To csr.Layout.Bands.Count - 1
                Dim band As UltraGridBand = csr.Layout.Bands(i)

                If band.HiddenResolved Then
                    Continue For
                End If

                ' Get the band origin and extent that is applicable for this col scroll region.
                '
                Dim tempOrigin As Integer = csr.Position
                UltraGridBand.GetBandOriginExtent_HorizontalViewStyle( _
                    band, csr, tempOrigin, bandOrigin, extent)

                ' Add the band's headers.
                '
                If Me.AddBandHeaders(csr, band) Then
                    hasColumnsToScroll = True
                End If
            Next
        Else
            Dim bandOrigin As Integer
            Dim extent As Integer

            For i As Integer = 0 To csr.Layout.Bands.Count - 1
                ' Get the origin and extent for the band area visible in this
                ' region.
                Dim band As UltraGridBand = csr.Layout.Bands(i)
                bandOrigin = csr.GetBandOrigin(band)
                extent = csr.GetBandExtent(band)

                ' A band is skipped only if it is hidden or its right edge lies left of the
                ' scroll position.
                If Not band.HiddenResolved AndAlso _
                    bandOrigin + extent >= startingOrigin Then
                    ' Add the band's headers. AddBandHeaders returns true if the
                    ' headers could use scrolling.
                    If Me.AddBandHeaders(csr, band) Then
                        hasColumnsToScroll = True
                    End If
                End If
            Next
        End If

        ' True if any added band's headers are wider than the region and so can scroll.
        Return hasColumnsToScroll
    End Function

#End Region ' RecreateHeaderList

#Region "SetContextHeaderArray"

    ' Stores the visible row's band and the bands of its ancestors
    ' in the context's header bands where they are not yet set.
    '
    Protected Sub SetContextHeaderArray(ByRef context As VisibleRowFetchRowContext, ByVal visibleRow As VisibleRow)
        Dim level As Integer = visibleRow.Band.HierarchicalLevel

        If context.headerBands(level) Is Nothing Then
            context.headerBands(level) = visibleRow.Band

            ' The fill goes upward through parent bands and stops at the first level already
            ' set, so entries made earlier in the fetch are kept. For example, a level-2 band
            ' with slots 0 and 1 empty fills slot 2 with the band, slot 1 with its parent, and
            ' slot 0 with the grandparent.
            While level > 0 AndAlso context.headerBands(level - 1) Is Nothing
                context.headerBands(level - 1) = context.headerBands(level).ParentBand
                level -= 1
            End While
        End If
    End Sub

#End Region ' SetContextHeaderArray

#Region "OrientVisibleRowForward"
    Protected Overrides Sub OrientVisibleRowForward(ByRef context As VisibleRowFetchRowContext, ByVal visibleRow As VisibleRow)
        ' These are cleared first. The steps below set them only when their conditions hold.
        visibleRow.HasHeader = False
        visibleRow.PostRowSpacing = 0

        If context.lastRowInserted Is Nothing Then
            ' The first row starts below the fixed headers. Move its
            ' parent visible rows by the same amount.
            '
            Dim oldTop As Integer = visibleRow.GetTop()
            visibleRow.Tier = 0
            ' The first row starts just below the fixed headers, offset by the region's scroll
            ' offset.
            visibleRow.SetTop(Me.GetFixedHeaderHeight(True) + context.rowScrollRegion.ScrollOffset)
            visibleRow.SpecialFlags = Me.CalculateRowSpecialFlags(visibleRow, context.lastRowInserted)

            ' Parent rows were placed beside this row, so they move by the same delta to stay
            ' level with it. A zero delta ends the walk.
            Dim delta As Integer = visibleRow.GetTop() - oldTop
            Dim ancestorVisibleRow As VisibleRow = visibleRow.ParentVisibleRow
            While ancestorVisibleRow IsNot Nothing AndAlso delta <> 0
                ancestorVisibleRow.SetTop(ancestorVisibleRow.GetTop() + delta)
                ancestorVisibleRow = ancestorVisibleRow.ParentVisibleRow
            End While

            Me.SetContextHeaderArray(context, visibleRow)
            Return
        End If

        Dim tier As Integer = context.lastRowInserted.Tier
        Dim nextTier As Boolean = False
        Dim useSpacing As Boolean = False
        Dim hasSiblingBands As Boolean = False
        Dim row As UltraGridRow = visibleRow.Row
        Dim lastRow As UltraGridRow = context.lastRowInserted.Row

        If row.Band Is lastRow.Band Then
            ' Rows of the same band go below one another in a new tier.
            '
            nextTier = True
            ' A row of the same band starts in the next tier, directly below the previous
            ' row's original top plus its full height.
            visibleRow.SetTop(context.lastRowInserted.OrigTop + context.lastRowInserted.GetTotalHeight(True))
        Else
            hasSiblingBands = row.Band.HasSiblingBands

            ' A band also counts as having siblings when another visible band shares its
            ' hierarchical level.
            If Not hasSiblingBands Then
                For i As Integer = 0 To Me.Layout.Bands.Count - 1
                    Dim band As UltraGridBand = Me.Layout.Bands(i)

                    If Not band.HiddenResolved AndAlso band IsNot row.Band AndAlso band.HierarchicalLevel = row.Band.HierarchicalLevel Then
                        hasSiblingBands = True
                        Exit For
                    End If
                Next
            End If

            ' A child that directly follows its parent sits in the parent's tier at the
            ' parent's original top.
            If visibleRow.ParentVisibleRow Is context.lastRowInserted Then
                ' A child row goes beside its parent.
                '
                visibleRow.SetTop(visibleRow.ParentVisibleRow.OrigTop)
            Else
                nextTier = True
                useSpacing = True

                ' Place the row below the last inserted row and all of its
                ' parents up to the common parent.
                '
                Dim commonParent As UltraGridRow = row.GetCommonParent(lastRow)
                Dim bottom As Integer = context.lastRowInserted.GetTop() + context.lastRowInserted.GetTotalHeight(True)
                Dim parentVisibleRow As VisibleRow = context.lastRowInserted.ParentVisibleRow

                ' No spacing is added when the previous row shares a tier with its own parent
                ' and the new row is at a deeper level than the previous row.
                If parentVisibleRow IsNot Nothing AndAlso parentVisibleRow.Tier = context.lastRowInserted.Tier AndAlso context.lastRowInserted.Band.HierarchicalLevel < visibleRow.Band.HierarchicalLevel Then
                    useSpacing = False
                End If

                ' The new row must clear the previous row and every ancestor of it below the
                ' common parent, so the tallest of those sets the bottom.
                While parentVisibleRow IsNot Nothing
                    If commonParent Is parentVisibleRow.Row Then
                        Exit While
                    End If

                    bottom = Math.Max(bottom, parentVisibleRow.GetTop() + parentVisibleRow.GetTotalHeight(False))
                    parentVisibleRow = parentVisibleRow.ParentVisibleRow
                End While

                visibleRow.SetTop(bottom + If(useSpacing, Me.Layout.InterBandSpacing, 0))
                useSpacing = True
            End If
        End If

        If nextTier Then
            tier += 1
        End If

        visibleRow.Tier = tier
        context.lastRowInserted.PostRowSpacing = If(useSpacing, Me.Layout.InterBandSpacing, 0)

        Dim hasHeader As Boolean = False

        ' Sibling-band rows get a header only when they start below the fixed header area. The
        ' +1 allows one pixel of tolerance.
        If hasSiblingBands AndAlso visibleRow.OrigTop > Me.GetFixedHeaderHeight(False) + 1 Then
            Dim level As Integer = visibleRow.Band.HierarchicalLevel

            If context.headerBands(level) Is Nothing Then
                ' Find the band whose headers are shown at this level.
                '
                For i As Integer = 0 To Me.Layout.Bands.Count - 1
                    Dim band As UltraGridBand = Me.Layout.Bands(i)

                    If Not band.HiddenResolved AndAlso band.HierarchicalLevel = level Then
                        If level > 0 Then
                            Dim parentBand As UltraGridBand = Nothing

                            For parentLevel As Integer = level To 0 Step -1
                                For j As Integer = 0 To context.rowScrollRegion.VisibleRows.Count - 1
                                    Dim vr As VisibleRow = context.rowScrollRegion.VisibleRows(j)

                                    If vr Is visibleRow Then
                                        Exit For
                                    End If

                                    If Not row.IsDescendantOf(vr.Row) AndAlso vr.Row.Band.HierarchicalLevel = parentLevel - 1 Then
                                        parentBand = vr.Row.Band
                                        Exit For
                                    End If
                                Next

                                If parentBand IsNot Nothing Then
                                    Exit For
                                End If
                            Next

                            If parentBand IsNot Nothing AndAlso Not band.IsDescendantOfBand(parentBand) Then
                                Continue For
                            End If
                        End If

                        context.headerBands(level) = band
                        Exit For
                    End If
                Next
            End If

            ' A header is drawn where the band shown at this level changes. The new band is
            ' recorded so later rows of it do not repeat the header.
            If context.headerBands(level) IsNot visibleRow.Band Then
                context.headerBands(level) = visibleRow.Band
                hasHeader = True
            End If
        ElseIf tier = 0 Then
            Me.SetContextHeaderArray(context, visibleRow)
        End If

        ' The row held in lastVisibleRowHadHeaders keeps its header whatever was decided
        ' above.
        If visibleRow Is Me.lastVisibleRowHadHeaders Then
            hasHeader = True
        End If

        visibleRow.HasHeader = hasHeader
        visibleRow.SpecialFlags = Me.CalculateRowSpecialFlags(visibleRow, context.lastRowInserted)

        If context.lastRowInserted IsNot Nothing Then
            ' Tops are aligned only after the tier is set, because the alignment compares
            ' tiers.
            Me.AlignTopsOfSameTierRows(visibleRow)
        End If

        ' This runs last, once tier and top are final.
        Me.SetNextCrossBandSibling(context, visibleRow)
    End Sub
#End Region ' OrientVisibleRowForward

#Region "AlignTopsOfSameTierRows"

    ' Aligns the tops of the visible row and its parent visible rows
    ' that are in the same tier.
    '
    Protected Sub AlignTopsOfSameTierRows(ByVal visibleRow As VisibleRow)
        ' Only the first row of a sibling group is aligned. Rows after it take their positions
        ' from it.
        If Not visibleRow.HasPrevSibling AndAlso Not visibleRow.Row.HasSiblingInPrevSiblingBand(True) Then
            Dim tier As Integer = visibleRow.Tier
            Dim top As Integer = visibleRow.GetTopOfRow(False)
            Dim hasSameTierParent As Boolean = False

            Dim parentVisibleRow As VisibleRow = visibleRow.ParentVisibleRow
            ' The highest top among this row and its same-tier ancestors wins. The walk
            ' includes, and then stops at, the first ancestor that has a previous sibling.
            While parentVisibleRow IsNot Nothing AndAlso parentVisibleRow.Tier = tier
                hasSameTierParent = True
                top = Math.Max(top, parentVisibleRow.GetTopOfRow(False))

                If parentVisibleRow.Row.HasPrevSibling(True, IncludeRowTypes.TemplateAddRow) OrElse parentVisibleRow.Row.HasSiblingInPrevSiblingBand(True) Then
                    Exit While
                End If

                parentVisibleRow = parentVisibleRow.ParentVisibleRow
            End While

            ' For example, if the child's top is 40 and its parent's is 52, both end at 52.
            visibleRow.SetTopOfRow(top, False)

            parentVisibleRow = visibleRow.ParentVisibleRow
            While parentVisibleRow IsNot Nothing AndAlso parentVisibleRow.Tier = tier
                parentVisibleRow.SetTopOfRow(top, False)

                If parentVisibleRow.Row.HasPrevSibling(False, True, IncludeRowTypes.TemplateAddRow) OrElse parentVisibleRow.Row.HasSiblingInPrevSiblingBand(True) Then
                    Exit While
                End If

                parentVisibleRow = parentVisibleRow.ParentVisibleRow
            End While

            If hasSameTierParent Then
                ' When the row is aligned with a parent, its height goes back to its base
                ' height.
                visibleRow.Row.SetHeight(visibleRow.Row.BaseHeight, False)
            End If
        End If
    End Sub

#End Region ' AlignTopsOfSameTierRows

#Region "OrientVisibleRowBackward"
    Protected Overrides Sub OrientVisibleRowBackward(ByRef context As VisibleRowFetchRowContext, ByVal visibleRow As VisibleRow)
        visibleRow.HasHeader = False
        visibleRow.PostRowSpacing = 0

        If context.lastRowInserted Is Nothing Then
            ' The first row fetched backward goes at the bottom of the region
            ' in the deepest tier.
            '
            visibleRow.Tier = 5000
            ' The first row fetched backward is bottom-aligned to the region height.
            visibleRow.SetTop(context.regionHeight - visibleRow.GetTotalHeight())

            ' The row is never allowed to start under the fixed headers.
            If Me.GetFixedHeaderHeight(False) >= visibleRow.OrigTop + context.rowScrollRegion.ScrollOffset Then
                visibleRow.SetTop(Me.GetFixedHeaderHeight() + context.rowScrollRegion.ScrollOffset)
            End If

            Return
        End If

        Dim tier As Integer = context.lastRowInserted.Tier
        Dim prevTier As Boolean = False
        Dim useSpacing As Boolean = False
        Dim hasSiblingBands As Boolean = False
        Dim row As UltraGridRow = visibleRow.Row
        Dim lastRow As UltraGridRow = context.lastRowInserted.Row

        If row.Band Is lastRow.Band Then
            prevTier = True
            ' A same-band row goes in the previous tier, directly above the last row.
            visibleRow.SetTop(context.lastRowInserted.GetTop() - visibleRow.GetTotalHeight())

            If Me.GetFixedHeaderHeight(False) >= visibleRow.GetTop() + context.rowScrollRegion.ScrollOffset Then
                visibleRow.SetTop(Me.GetFixedHeaderHeight() + context.rowScrollRegion.ScrollOffset)
            End If
        Else
            hasSiblingBands = lastRow.Band.HasSiblingBands

            If context.lastRowInserted.ParentVisibleRow Is visibleRow Then
                ' A parent row goes beside its child.
                '
                visibleRow.SetTop(context.lastRowInserted.GetTop())
            Else
                prevTier = True
                useSpacing = True
                visibleRow.SetTop(context.lastRowInserted.GetTop() - visibleRow.GetTotalHeight())

                If Me.GetFixedHeaderHeight(False) >= visibleRow.GetTop() + context.rowScrollRegion.ScrollOffset Then
                    visibleRow.SetTop(Me.GetFixedHeaderHeight() + context.rowScrollRegion.ScrollOffset)
                End If

                ' Move the last inserted row below this row and all of its
                ' parents up to the common parent.
                '
                Dim commonParent As UltraGridRow = lastRow.GetCommonParent(row)
                Dim bottom As Integer = visibleRow.GetTop() + visibleRow.GetTotalHeight()
                Dim parentVisibleRow As VisibleRow = visibleRow.ParentVisibleRow

                While parentVisibleRow IsNot Nothing
                    If commonParent Is parentVisibleRow.Row Then
                        Exit While
                    End If

                    bottom = Math.Max(bottom, parentVisibleRow.GetTop() + parentVisibleRow.GetTotalHeight())
                    parentVisibleRow = parentVisibleRow.ParentVisibleRow
                End While

                context.lastRowInserted.SetTop(bottom + Me.Layout.InterBandSpacing)
            End If
        End If

        If prevTier Then
            tier -= 1
        End If

        visibleRow.Tier = tier
        visibleRow.PostRowSpacing = If(useSpacing, Me.Layout.InterBandSpacing, 0)
        ' The header for the previously placed row is decided only now, because its top can
        ' move in the step above.
        context.lastRowInserted.HasHeader = hasSiblingBands AndAlso context.lastRowInserted.GetTop() > Me.GetFixedHeaderHeight(False) + 1

        If context.lastRowInserted IsNot Nothing Then
            Me.AlignTopsOfSameTierRows(context.lastRowInserted)
        End If
    End Sub
#End Region ' OrientVisibleRowBackward

#Region "AdjustDescendantBandOrigins"

    ' Adjusts the origins of the visible descendant bands that come
    ' after the passed in band.
    '
    Friend Overrides Sub AdjustDescendantBandOrigins(ByVal band As UltraGridBand, ByVal adjustment As Integer)
        Dim parentBand As UltraGridBand
        Dim bandFound As Boolean = False

        ' Only bands after the given band in collection order are shifted, and only those
        ' descended from it at any depth. If the band is not found, nothing moves.
        For i As Integer = 0 To Me.Layout.Bands.Count - 1
            If Not Me.Layout.Bands(i).HiddenResolved Then
                If Me.Layout.Bands(i) Is band Then
                    bandFound = True
                ElseIf bandFound Then
                    parentBand = Me.Layout.Bands(i).ParentBand

                    While parentBand IsNot Nothing
                        If band Is parentBand Then
                            Me.Layout.Bands(i).AdjustOrigin(adjustment)
                            Exit While
                        End If

                        parentBand = parentBand.ParentBand
                    End While
                End If
            End If
        Next
    End Sub

#End Region ' AdjustDescendantBandOrigins

#Region "AdjustBandOrigin"

    Friend Overrides Sub AdjustBandOrigin(ByVal band As UltraGridBand, ByVal priorBand As UltraGridBand, ByRef origin As Integer)
        ' Origin is 0 unless the band's parent is the prior band or one of its ancestors.
        origin = 0

        ' iterate through the parents of the priorband looking for
        ' the band's parent. When located offset by it's parent's
        ' origin which presumably has already been adjusted.
        '
        While priorBand IsNot Nothing
            If priorBand Is band.ParentBand Then
                ' A child band starts at its parent's right edge. For example, a parent at 0
                ' with an extent of 300 gives 300.
                origin = band.ParentBand.GetOrigin() + _
                    band.ParentBand.GetExtent()

                Return
            End If

            priorBand = priorBand.ParentBand
        End While
    End Sub
#End Region ' AdjustBandOrigin

#Region "AdjustExclusiveMetrics"

    Friend Overrides Sub AdjustExclusiveMetrics(ByVal csr As ColScrollRegion, ByVal header As HeaderBase, ByVal priorHeader As HeaderBase)
        ' For the multi-band tiling viewstyle a header that starts a new
        ' band is placed after its parent band; otherwise it follows the
        ' prior header.
        '
        Dim origin As Integer

        If priorHeader IsNot Nothing Then
            ' A header that starts a new band which is not a child of the prior header's band
            ' goes after that band's parent band in this region.
            If header.Band IsNot priorHeader.Band AndAlso _
                header.Band.ParentBand IsNot priorHeader.Band Then
                origin = csr.GetBandOrigin(header.Band.ParentBand) + csr.GetBandExtent(header.Band.ParentBand)
            Else
                origin = priorHeader.Origin + priorHeader.Extent
            End If
        Else
            origin = 0
        End If

        Me.SetExclusiveMetrics(header, origin)
    End Sub

#End Region ' AdjustExclusiveMetrics

#Region "GetFixedHeaderBands"

    Friend Overrides Sub GetFixedHeaderBands( _
        ByVal visibleRows As VisibleRowsCollection, _
        ByVal headerBands As UltraGridBand(), _
        ByRef headerBandCount As Integer)
        ' headerBands is filled by level. Slots this method does not set are expected to be
        ' Nothing on entry, because the last pass tests for Nothing.
        headerBandCount = 0

        If Me.Layout.Bands.Count < 1 Then
            Return
        End If

        ' look at the first visible row. We locate it's
        ' lowest parent band and all of its parent bands
        ' and then make a pass through the band model to find
        ' any other top level bands in view and sibling bands
        ' of ones in view.
        ' NOTE: this method assumes nothing of the row scroll
        ' region extents, only add bands whose headers need
        ' to be displayed in fixed headers.
        '
        Dim i As Integer
        Dim bandIndex As Integer = 0

        Dim focusVR As VisibleRow = If(visibleRows.Count > 0, visibleRows(0), Nothing)

        ' Get to the last row of the first tier.
        ' 
        If focusVR IsNot Nothing Then
            Dim tier As Integer = focusVR.Tier

            ' The focus moves to the last row of the first tier, stopping at a card area or a
            ' tier change.
            For i = 0 To visibleRows.Count - 1
                If visibleRows(i).IsCardArea OrElse _
                    visibleRows(i).Tier <> tier Then
                    Exit For
                End If

                focusVR = visibleRows(i)
            Next
        End If

        ' If there is no start band, then we will return the 
        ' top level band that's visible. 
        ' 
        Dim startBand As UltraGridBand = Nothing

        If focusVR IsNot Nothing Then
            Dim row As UltraGridRow = focusVR.Row

            startBand = row.Band

            ' Get the bottom most parent band and all of its ancestor
            ' bands.
            '
            bandIndex = row.Band.HierarchicalLevel
            ' The count covers levels 0 through the row's level. The loop fills them from the
            ' row's band up through its parent rows' bands.
            headerBandCount = bandIndex + 1

            While row IsNot Nothing
                headerBands(bandIndex) = row.Band
                row = row.ParentRow
                bandIndex -= 1
            End While
        End If

        ' If there are no visible rows, then we need to return the top
        ' level band.
        ' 
        If headerBandCount < 1 Then
            headerBandCount = 1
            bandIndex = 0
            ' With no visible rows, the first band in the collection heads the list.
            headerBands(bandIndex) = Me.Layout.Bands(0)
        Else
            bandIndex = headerBandCount - 1
        End If

        Dim lowestBandInArray As Integer = bandIndex

        Dim newBandIndex As Integer

        ' Do a loop through all the bands. For each child band found
        ' add it to the headerbands list.
        '
        If lowestBandInArray + 1 < Me.Layout.Bands.Count Then
            For i = 0 To Me.Layout.Bands.Count - 1
                Dim band As UltraGridBand = Me.Layout.Bands(i)

                ' Process only visible non-card bands.
                '
                If Not band.HiddenResolved AndAlso Not band.CardView Then
                    If band.ParentBand Is headerBands(bandIndex) Then
                        bandIndex += 1
                        headerBands(bandIndex) = band
                        headerBandCount += 1
                        newBandIndex = bandIndex
                    Else
                        newBandIndex = band.HierarchicalLevel
                    End If

                    lowestBandInArray = Math.Max(lowestBandInArray, newBandIndex)
                End If
            Next
        End If

        ' If a visible band lies deeper than the chain, empty levels are filled with
        ' descendants of the start band, or with any band when there is none. The first band
        ' found at a level wins.
        If lowestBandInArray >= headerBandCount Then
            ' Make a pass down through the bands and continue to add bands
            ' in lower band levels until there is no longer anything to add.
            '
            For i = 0 To Me.Layout.Bands.Count - 1
                Dim band As UltraGridBand = Me.Layout.Bands(i)

                If False = band.HiddenResolved AndAlso _
                    (startBand Is Nothing OrElse band.IsDescendantOfBand(startBand)) Then
                    newBandIndex = band.HierarchicalLevel

                    If headerBands(newBandIndex) Is Nothing Then
                        headerBands(newBandIndex) = band
                        headerBandCount += 1
                    End If
                End If
            Next
        End If
    End Sub

#End Region ' GetFixedHeaderBands

End Class

#End Region ' ViewStyleHorizontal Class

#Region "ViewStyleVertical Class"

Friend Class ViewStyleVertical
    Inherits ViewStyleMultiBase

#Region "Constructor"
    Friend Sub New(ByVal layout As UltraGridLayout)
        MyBase.New(layout)
    End Sub
#End Region ' Constructor

#Region "HasFixedHeader"
    Friend Overrides ReadOnly Property HasFixedHeaders() As Boolean
        Get
            ' This view has no fixed headers. Headers are drawn with the rows that have
            ' HasHeader set.
            Return False
        End Get
    End Property
#End Region ' HasFixedHeader

#Region "RecreateHeaderList"

    Friend Overrides Function RecreateHeaderList(ByVal csr As ColScrollRegion) As Boolean
        csr.VisibleHeaders.InternalClear()

        If csr.Layout.Bands.Count < 1 Then
            Return False
        End If

        Dim hasColumnsToScroll As Boolean = False
        Dim endingOrigin As Integer = csr.Extent
        Dim startingOrigin As Integer = csr.Position

        ' Only get the headers of the bands that will actually
        ' be displayed.
        '
        Dim bandOrigin As Integer
        Dim extent As Integer

        For i As Integer = 0 To csr.Layout.Bands.Count - 1
            Dim band As UltraGridBand = csr.Layout.Bands(i)

            bandOrigin = csr.GetBandOrigin(band)
            extent = csr.GetBandExtent(band)

            ' Bands with fixed headers are always kept. Other bands must overlap the scrolled
            ' area.
            If band.UseFixedHeaders Then
                If band.HiddenResolved Then
                    Continue For
                End If
            Else
                If band.HiddenResolved OrElse _
                    bandOrigin + extent < startingOrigin Then
                    Continue For
                End If

                ' The loop ends at the first band that starts past the region's right edge
                ' (Position + Extent).
                If bandOrigin > startingOrigin + endingOrigin Then
                    Exit For
                End If
            End If

            ' Add the band's headers
            '
            If Me.AddBandHeaders(csr, band) Then
                hasColumnsToScroll = True
            End If
        Next

        Return hasColumnsToScroll
    End Function

#End Region ' RecreateHeaderList

#Region "AdjustBandOrigin"

    Friend Overrides Sub AdjustBandOrigin(ByVal band As UltraGridBand, ByVal priorBand As UltraGridBand, ByRef origin As Integer)
        If band.ParentBand IsNot Nothing Then
            ' A child band is indented past its parent's pre-row area. For example, a parent
            ' at 0 with a pre-row area of 20 gives 20.
            origin = band.ParentBand.GetOrigin() + band.ParentBand.PreRowAreaExtent
            Return
        End If

        origin = 0
    End Sub

#End Region ' AdjustBandOrigin

#Region "AdjustExclusiveMetrics"

    Friend Overrides Sub AdjustExclusiveMetrics(ByVal csr As ColScrollRegion, ByVal header As HeaderBase, ByVal priorHeader As HeaderBase)
        Dim origin As Integer = 0

        If header.FirstItem Then
            ' If the first item in the band is also the first thing
            ' in the session for that band, then we
            ' don't want to offset by the headeritems width, it should
            ' be a SPAN of it's parent header.
            '
            If header.Band.ParentBand IsNot Nothing Then
                ' The first header of a child band starts halfway across the parent's pre-row
                ' area plus the row selector. For example, 0 + (20 + 10) \ 2 = 15.
                origin = header.Band.ParentBand.GetOrigin() + _
                    (header.Band.ParentBand.PreRowAreaExtent + header.Band.RowSelectorWidthResolved) \ 2
            Else
                origin = 0
            End If
        ElseIf priorHeader IsNot Nothing Then
            origin = priorHeader.Extent + priorHeader.Origin
        Else
            origin = 0
        End If

        Me.SetExclusiveMetrics(header, origin)
    End Sub

#End Region ' AdjustExclusiveMetrics

#Region "OrientVisibleRowForward"
    Protected Overrides Sub OrientVisibleRowForward(ByRef context As VisibleRowFetchRowContext, ByVal visibleRow As VisibleRow)
        If context.lastRowInserted Is Nothing Then
            ' In forward iteration start the rows at the begining of the row scroll region.
            '
            visibleRow.Tier = 0
            visibleRow.SetTop(context.rowScrollRegion.ScrollOffset)
            visibleRow.HasHeader = True
            visibleRow.PostRowSpacing = 0
            visibleRow.SpecialFlags = Me.CalculateRowSpecialFlags(visibleRow, context.lastRowInserted)
            Return
        End If

        ' In this view every row is its own tier.
        visibleRow.Tier = context.lastRowInserted.Tier + 1

        Dim sameBand As Boolean = visibleRow.Band Is context.lastRowInserted.Band

        visibleRow.HasHeader = Not sameBand

        ' Only space the previous row from this one when moving to a
        ' different band.
        '
        If sameBand Then
            context.lastRowInserted.PostRowSpacing = 0
        Else
            context.lastRowInserted.PostRowSpacing = Me.Layout.InterBandSpacing
        End If

        ' For example, a previous top of 100, a height of 20 and spacing of 5 give 125.
        visibleRow.SetTop(context.lastRowInserted.GetTop() + _
            context.lastRowInserted.GetTotalHeight() + _
            context.lastRowInserted.PostRowSpacing)

        Me.SetNextCrossBandSibling(context, visibleRow)

        visibleRow.SpecialFlags = Me.CalculateRowSpecialFlags(visibleRow, context.lastRowInserted)
    End Sub
#End Region ' OrientVisibleRowForward

#Region "OrientVisibleRowBackward"
    Protected Overrides Sub OrientVisibleRowBackward(ByRef context As VisibleRowFetchRowContext, ByVal visibleRow As VisibleRow)
        If context.lastRowInserted Is Nothing Then
            ' If there was no row added yet, then instead of setting tier to 0,
            ' set it to a large number so the ordering works out.
            '
            visibleRow.Tier = 5000
            ' The first row fetched backward is bottom-aligned to the region, then pinned to
            ' the top if its band header would not fit above it.
            visibleRow.SetTop(context.rowScrollRegion.Extent - visibleRow.GetTotalHeight())

            If visibleRow.Band.GetTotalHeaderHeight() >= visibleRow.GetTop() + context.rowScrollRegion.ScrollOffset Then
                visibleRow.SetTop(context.rowScrollRegion.ScrollOffset)
            End If

            ' A row at or above the region's top shows its header.
            visibleRow.HasHeader = 0 >= visibleRow.GetTop()
            visibleRow.PostRowSpacing = 0
            Return
        End If

        visibleRow.Tier = context.lastRowInserted.Tier - 1

        Dim sameBand As Boolean = visibleRow.Band Is context.lastRowInserted.Band

        context.lastRowInserted.HasHeader = Not sameBand

        If context.lastRowInserted.HasHeader Then
            ' The previously placed row moves up by its band's header height to make room for
            ' the header it now shows.
            context.lastRowInserted.SetTop(context.lastRowInserted.GetTop() - context.lastRowInserted.Band.GetTotalHeaderHeight())
        End If

        ' Only space this row from the previous one when moving to a
        ' different band.
        '
        visibleRow.PostRowSpacing = If(sameBand, 0, Me.Layout.InterBandSpacing)

        visibleRow.SetTop(context.lastRowInserted.GetTop() - (visibleRow.GetTotalHeight() + _
            visibleRow.PostRowSpacing))

        ' Once the row would reach the region's top, it is pinned there with a header.
        If 0 >= (visibleRow.GetTop() + _
            context.rowScrollRegion.ScrollOffset) Then
            visibleRow.SetTop(context.rowScrollRegion.ScrollOffset)
            visibleRow.HasHeader = True
            Return
        End If

        visibleRow.HasHeader = False
    End Sub
#End Region ' OrientVisibleRowBackward

#Region "CalculateRowSpecialFlags"
    Protected Overrides Function CalculateRowSpecialFlags(ByVal visibleRow As VisibleRow, ByVal lastVisibleRow As VisibleRow) As ViewStyleSpecialFlags
        Dim flags As ViewStyleSpecialFlags = MyBase.CalculateRowSpecialFlags(visibleRow, lastVisibleRow)
        ' Rows in this view always get the long parent connector and never the short one.
        flags = flags And Not ViewStyleSpecialFlags.DrawShortParentConnector
        flags = flags Or ViewStyleSpecialFlags.DrawLongParentConnector
        Return flags
    End Function
#End Region ' CalculateRowSpecialFlags

End Class

#End Region ' ViewStyleVertical Class
