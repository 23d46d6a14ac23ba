Imports Infragistics.Shared

#Region "ScrollRowsContext Struct"

' Encapsulates workspace variables we use in various 
' scrolling-related operations in this control.
'
Friend Structure ScrollRowsContext
    ' The translated sb scroll type
    '
    Friend scrollType As System.Windows.Forms.ScrollEventType

    ' The grid's current row scroll region
    '
    Friend rowScrollRegion As RowScrollRegion

    ' The current track position we're currently
    ' honoring from the scrolling
    '
    Friend scrollTrackPos As Integer

    ' The effective min scroll value to which we've specified
    ' the scrollbar scroll minimum
    Friend scrollMin As Integer

    ' The effective max scroll value to which we've specified
    ' the scrollbar scroll maximum
    Friend scrollMax As Integer

    ' The scroll rectangle
    '
    Friend scrollRect As System.Drawing.Rectangle

    ' The invalid rectangle to be redrawn
    '
    Friend invalidRect As System.Drawing.Rectangle

    ' The amount scrolled
    '
    Friend scrollDelta As Integer

    ' flag which if true will cause the grid to be 
    ' invalidated
    '
    Friend invalidate As Boolean

    ' flag which if true will cause the grid to always
    ' do the scroll
    '
    Friend forceScroll As Boolean

    ' Constructor
    '
    Friend Sub New(ByVal scrollType As System.Windows.Forms.ScrollEventType, _
                   ByVal rowScrollRegion As RowScrollRegion, _
                   ByVal scrollTrackPos As Integer, _
                   ByVal scrollMin As Integer, _
                   ByVal scrollMax As Integer, _
                   ByVal regionRect As System.Drawing.Rectangle)
        ' The scroll type, region, track position and limits are stored as given; no clamping
        ' is done here.
        Me.scrollType = scrollType
        Me.rowScrollRegion = rowScrollRegion
        Me.scrollTrackPos = scrollTrackPos
        Me.scrollMin = scrollMin
        Me.scrollMax = scrollMax

        ' Both rectangles start as the whole region, so unless a scrolling step narrows them,
        ' the full region is scrolled and repainted.
        Me.scrollRect = regionRect
        Me.invalidRect = regionRect
        ' A new context scrolls nothing and forces neither a repaint nor a scroll until a
        ' later step sets these fields.
        Me.scrollDelta = 0
        Me.invalidate = False
        Me.forceScroll = False
    End Sub

End Structure

#End Region ' ScrollRowsContext Struct

#Region "VisibleRowFetchRowContext Struct"

' The VisibleRowFetchRowContext is used while fetching the
' visible rows of a row scroll region. It encapsulates the
' variables used to calculate if and where more rows 
' fit in the row scroll region in the vertical and 
' horizontal viewstyles.
'
Friend Structure VisibleRowFetchRowContext
    ' The RowScrollRegion which contains the VisibleRowsCollection
    ' for which we're currently fetching rows
    '
    Friend rowScrollRegion As RowScrollRegion

    ' flag indicating whether we're fetching rows backwards or
    ' not. By default we set this to false.
    '
    Friend fetchBackward As Boolean

    ' The regionHeight variable stores the extent of the
    ' RowScrollRegion passed into the constructor. We store it in here
    ' so that we can be consistent and cut down on the number of
    ' virtual calls required to obtain this value. Repeatedly getting
    ' the scrollregion's extent gets expensive in cases where scrolling
    ' is very smooth as it causes a recalc each time it's asked for 
    ' its extent even though it hasn't necessarily changed.
    '
    Friend regionHeight As Integer

    ' The lastTierAdded variable keeps track of the last tier
    ' added to the collection.
    '
    Friend lastTierAdded As Integer

    ' The tiersAdded variable keeps track of how many tiers were
    ' added during the last family of fetch calls.
    '
    Friend tiersAdded As Integer

    ' The maxTiersToAdd variable holds the algorithmically determined
    ' max number of tiers to add to the collection.
    '
    Friend maxTiersToAdd As Integer

    ' The lastRowInserted variable keeps track of what the last row
    ' inserted into the collection was. Initially this will be Nothing.
    '
    Friend lastRowInserted As VisibleRow

    ' The insertBefore variable determines whether the rows we're
    ' about to add are to be inserted before the first visible row of the
    ' VisibleRowsCollection and the insertAfter row determines if we're going
    ' to be adding them after the last row currently in the collection.
    Friend insertBefore As VisibleRow
    Friend insertAfter As VisibleRow

    ' The beginAtRow variable tells where to start the work of orienting
    ' the rows. In backward iteration it specifies the last visible row
    ' in the collection; in forward iteration it specifies the visible
    ' row after which we will begin our work and insert our newly added
    ' visible rows.
    Friend beginAtRow As UltraGridRow

    ' The visible row counterpart of beginAtRow, off of which the newly
    ' added visible rows are anchored.
    Friend beginAtVisibleRow As VisibleRow

    ' The headerBands array provides the context so the methods which will be
    ' called do not need to traverse the visible rows collection to find their
    ' parents. It holds the bands whose headers need to be recreated.
    Friend headerBands As UltraGridBand()

    ' The constructor for this struct takes a RowScrollRegion instance
    '
    Friend Sub New(ByVal rowScrollRegion As RowScrollRegion)
        Me.rowScrollRegion = rowScrollRegion
        ' Extent is read once here, so every placement in one fetch uses the same height.
        ' Later steps should read regionHeight rather than ask for Extent again.
        Me.regionHeight = rowScrollRegion.Extent

        Me.fetchBackward = False
        Me.maxTiersToAdd = 0

        ' -1 means no tier has been added yet, because 0 is a valid tier.
        Me.lastTierAdded = -1
        Me.tiersAdded = 0
        ' Nothing here tells the orient methods that the next row is the first of the fetch
        ' and must be anchored to the region itself.
        Me.lastRowInserted = Nothing

        Me.insertBefore = Nothing
        Me.insertAfter = Nothing

        Me.beginAtRow = Nothing
        Me.beginAtVisibleRow = Nothing

        ' There is one slot per hierarchical level, so a band's HierarchicalLevel indexes the
        ' array directly; with a depth of 3 the slots are 0 to 2. When there is no layout,
        ' MAX_BAND_DEPTH sets the size.
        Dim bandDepth As Integer = If(rowScrollRegion.Layout IsNot Nothing, rowScrollRegion.Layout.MaxBandDepthEnforced, UltraGridBand.MAX_BAND_DEPTH)
        Me.headerBands = New UltraGridBand(bandDepth - 1) {}
    End Sub

    ''' <summary>
    ''' This is the same setup as the one-argument constructor except for fetchBackward. Keep
    ''' the two in step when either changes.
    ''' </summary>
    Friend Sub New(ByVal rowScrollRegion As RowScrollRegion, ByVal fetchBackward As Boolean)
        Me.rowScrollRegion = rowScrollRegion
        Me.regionHeight = rowScrollRegion.Extent
        Me.fetchBackward = fetchBackward

        Me.maxTiersToAdd = 0
        Me.lastTierAdded = -1
        Me.tiersAdded = 0
        Me.lastRowInserted = Nothing

        Me.insertBefore = Nothing
        Me.insertAfter = Nothing

        Me.beginAtRow = Nothing
        Me.beginAtVisibleRow = Nothing
        Dim bandDepth As Integer = If(rowScrollRegion.Layout IsNot Nothing, rowScrollRegion.Layout.MaxBandDepthEnforced, UltraGridBand.MAX_BAND_DEPTH)
        Me.headerBands = New UltraGridBand(bandDepth - 1) {}
    End Sub

End Structure

#End Region ' VisibleRowFetchRowContext Struct
