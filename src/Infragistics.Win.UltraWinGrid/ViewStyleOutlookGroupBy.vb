' Lays out grid rows in the vertical Outlook group-by style, where each band's rows are shifted
' right by a group-by indent and group-by rows never carry a band header. The base vertical view
' style does the row fetching and calls the two Orient overrides for each new visible row. Each
' one places that row relative to context.lastRowInserted, going down from the scroll offset or up
' from the region's bottom, and sets its tier, header, spacing and top. Band origins and the first
' header's origin add CalculateGroupByIndent to the parent band's row-area start. Row flags drop
' the special separator and ask for long parent connectors.
Option Strict On

Friend Class ViewStyleOutlookGroupBy
    Inherits ViewStyleVertical


#Region "Constructor"

    Friend Sub New(ByVal layout As UltraGridLayout)
        MyBase.New(layout)
    End Sub

#End Region ' Constructor

#Region "Currently Overridden Methods"

Friend Overrides ReadOnly Property IsOutlookGroupBy() As Boolean
Get
Return True
End Get
End Property ' IsOutlookGroupBy

''' <summary>
''' The incoming origin and priorBand are ignored. A child band starts past its parent band's
''' pre-row area, then shifts by the group-by indent only if it has group-by sort columns. For
''' example, a parent origin of 10, a PreRowAreaExtent of 20 and an indent of 15 give 45.
''' </summary>
Friend Overrides Sub AdjustBandOrigin(ByVal band As UltraGridBand, ByVal priorBand As UltraGridBand, ByRef origin As Integer)
If band.ParentBand IsNot Nothing Then
origin = band.ParentBand.GetOrigin() + band.ParentBand.PreRowAreaExtent
Else
origin = 0
End If
Dim groupByIndent As Integer = 0
If band.HasGroupBySortColumns Then
groupByIndent = Me.CalculateGroupByIndent(band)
End If
origin = origin + groupByIndent
End Sub 'AdjustBandOrigin

    Friend Overrides Sub AdjustExclusiveMetrics( _
        ByVal csr As ColScrollRegion, _
        ByVal header As HeaderBase, _
        ByVal priorHeader As HeaderBase)

        Dim origin As Integer = 0
        ' The first header always gets the indent, whether or not the band has group-by sort
        ' columns. A child band's header also adds half of the parent pre-row area plus its own
        ' row selector width, using integer division: 20 and 15 give 17. Later headers follow
        ' straight after the prior header. With no prior header they stay at 0.
        If header.FirstItem Then
            origin = Me.CalculateGroupByIndent(header.Band)
            If header.Band.ParentBand IsNot Nothing Then
                origin += _
                    header.Band.ParentBand.GetOrigin + _
                    (header.Band.ParentBand.PreRowAreaExtent + _
                    header.Band.RowSelectorWidthResolved) \ 2
            End If
        Else
            If priorHeader IsNot Nothing Then
                origin += priorHeader.Extent + priorHeader.Origin
            End If
        End If

        SetExclusiveMetrics(header, origin)
    End Sub ' AdjustExclusiveMetrics

#End Region ' Currently Overridden Methods

#Region "OrientVisibleRowForward"

    Protected Overrides Sub OrientVisibleRowForward(ByRef context As VisibleRowFetchRowContext, ByVal visibleRow As VisibleRow)
        Debug.Assert(context.lastRowInserted Is Nothing OrElse visibleRow.Row Is context.lastRowInserted.Row.GetSibling(SiblingRowEnum.NextVisible))

        ' The first row fetched going down sits at the scroll offset with tier 0 and shows a
        ' header unless it is a group-by row.
        If context.lastRowInserted Is Nothing Then
            visibleRow.Tier = 0
            visibleRow.SetTop(context.rowScrollRegion.ScrollOffset)
            visibleRow.HasHeader = Not (TypeOf visibleRow.Row Is UltraGridGroupByRow)
            visibleRow.PostRowSpacing = 0
            visibleRow.SpecialFlags = CalculateRowSpecialFlags(visibleRow, context.lastRowInserted)
        Else
            visibleRow.Tier = context.lastRowInserted.Tier + 1

            Dim isSameBand As Boolean = visibleRow.Band Is context.lastRowInserted.Band

            ' A data row repeats the header when the band changes or its parent row differs from
            ' the previous row's parent.
            Dim hasHeader As Boolean = Not TypeOf visibleRow.Row Is UltraGridGroupByRow AndAlso _
                                   ((Not isSameBand) OrElse _
                                    visibleRow.Row.ParentRow IsNot context.lastRowInserted.Row.ParentRow)
            visibleRow.HasHeader = hasHeader

            Dim interBandSpacing As Integer

            If hasHeader Then
                ' No gap between a group-by row and its own first child.
                If TypeOf context.lastRowInserted.Row Is UltraGridGroupByRow AndAlso context.lastRowInserted.Row Is visibleRow.Row.ParentRow Then
                    interBandSpacing = 0
                Else
                    interBandSpacing = Layout.InterBandSpacing
                End If
            Else
                If (Not TypeOf context.lastRowInserted.Row Is UltraGridGroupByRow) AndAlso _
                    visibleRow.Row.ParentRow Is context.lastRowInserted.Row Then

                    interBandSpacing = Layout.InterBandSpacing
                Else
                    interBandSpacing = 0
                End If
            End If

            ' The gap is stored on the previous row so the next statement can use it. A prior top
            ' of 40, a height of 20 and a spacing of 5 put this row at 65.
            context.lastRowInserted.PostRowSpacing = interBandSpacing

            visibleRow.SetTop(context.lastRowInserted.GetTop() + _
                                context.lastRowInserted.GetTotalHeight() + _
                                context.lastRowInserted.PostRowSpacing)

            SetNextCrossBandSibling(context, visibleRow)
            visibleRow.SpecialFlags = CalculateRowSpecialFlags(visibleRow, context.lastRowInserted)
        End If
    End Sub ' OrientVisibleRowForward

#End Region ' OrientVisibleRowForward

#Region "OrientVisibleRowBackward"

    Protected Overrides Sub OrientVisibleRowBackward(ByRef context As VisibleRowFetchRowContext, ByVal visibleRow As VisibleRow)
        If context.lastRowInserted Is Nothing Then
            ' Tier starts high so that each row added above can take a smaller tier.
            visibleRow.Tier = 5000
            visibleRow.SetTop(context.rowScrollRegion.Extent - visibleRow.GetTotalHeight())
            ' If the band header would not fit above the bottom-anchored row, the row is pinned to
            ' the scroll offset instead.
            If visibleRow.Band.GetTotalHeaderHeight >= visibleRow.GetTop() + context.rowScrollRegion.ScrollOffset Then
                visibleRow.SetTop(context.rowScrollRegion.ScrollOffset)
            End If
            visibleRow.HasHeader = visibleRow.GetTop() <= 0
            visibleRow.PostRowSpacing = 0
        Else
            visibleRow.Tier = context.lastRowInserted.Tier - 1

            Dim isSameBand As Boolean = visibleRow.Band Is context.lastRowInserted.Band

            ' Headers sit above rows, so the header decision belongs to the row below
            ' (lastRowInserted), judged by its type and parentage.
            Dim hasHeader As Boolean = Not TypeOf context.lastRowInserted.Row Is UltraGridGroupByRow AndAlso _
                                                ((Not isSameBand) OrElse _
                                                 visibleRow.Row.ParentRow IsNot context.lastRowInserted.Row.ParentRow)
            context.lastRowInserted.HasHeader = hasHeader

            ' Moving that row's top up by the header height keeps its row area where it was
            ' already placed.
            If context.lastRowInserted.HasHeader Then
                context.lastRowInserted.SetTop(context.lastRowInserted.GetTop() - context.lastRowInserted.Band.GetTotalHeaderHeight())
            End If

            Dim interBandSpacing As Integer

            ' The same spacing cases as the forward pass, with the roles swapped; the gap is
            ' stored on the upper row, visibleRow.
            If hasHeader Then
                If TypeOf visibleRow.Row Is UltraGridGroupByRow AndAlso _
                    context.lastRowInserted.Row.ParentRow Is visibleRow.Row Then
                    interBandSpacing = 0
                Else
                    interBandSpacing = Layout.InterBandSpacing
                End If
            Else
                If TypeOf visibleRow.Row IsNot UltraGridGroupByRow AndAlso _
                    context.lastRowInserted.Row.ParentRow Is visibleRow.Row Then
                    interBandSpacing = Layout.InterBandSpacing
                Else
                    interBandSpacing = 0
                End If
            End If

            visibleRow.PostRowSpacing = interBandSpacing

            visibleRow.SetTop(context.lastRowInserted.GetTop() - _
                              (visibleRow.GetTotalHeight() + visibleRow.PostRowSpacing))

            ' A row that reaches the top of the region is pinned to the scroll offset and takes
            ' the header; any other row shows none.
            If (visibleRow.GetTop() + context.rowScrollRegion.ScrollOffset) <= 0 Then
                visibleRow.SetTop(context.rowScrollRegion.ScrollOffset)
                visibleRow.HasHeader = True
            Else
                visibleRow.HasHeader = False
            End If
        End If
    End Sub ' OrientVisibleRowBackward

#End Region ' OrientVisibleRowBackward

#Region "CalculateRowSpecialFlags"

    Protected Overrides Function CalculateRowSpecialFlags( _
        ByVal visibleRow As VisibleRow, _
        ByVal lastVisibleRow As VisibleRow) As ViewStyleSpecialFlags

        ' Keeps the base flags except SpecialRowSeparatorAdd, and always adds
        ' DrawLongParentConnector.
        Dim specialFlags As ViewStyleSpecialFlags = MyBase.CalculateRowSpecialFlags(visibleRow, lastVisibleRow)

        specialFlags = specialFlags And Not ViewStyleSpecialFlags.SpecialRowSeparatorAdd
        specialFlags = specialFlags Or ViewStyleSpecialFlags.DrawLongParentConnector

        Return specialFlags
    End Function

#End Region ' CalculateRowSpecialFlags

    Friend Overrides ReadOnly Property SupportsGroupByRows() As Boolean
        Get
            Return True
        End Get
    End Property

End Class 'ViewStyleOutlookGroupBy
