' Coordinates what the user sees while a grid header is dragged: a floating window showing the
' dragged item's image, a drop-guide window marking where it will land, and the mouse cursor.
' Setup is called first with a DragStrategy, Display then shows the window, OnDragMove is fed each
' mouse position, and OnLeftButtonUp or OnCancelMode ends the drag through TerminateMove. Hit
' testing, the before/after decision and the drop itself are delegated to the strategy. This class
' chooses the cursor, places the guides and moves the window. activeItemRect and
' lastColScrollRegionPosition carry state between moves so the full hit test can be skipped while
' the mouse stays over the half of a target already resolved.
#Region " Imports "

Imports System.Drawing
Imports System.Windows.Forms

#End Region ' Imports

Friend Class DragEffect

#Region " Private Variables "

    ''' <summary>
    ''' Holds the cursor kind last applied; the CurrentCursor setter compares against it and only
    ''' reapplies the cursor when the kind changes.
    ''' </summary>
    Private m_currentCursor As CurrentCursor

    Private m_dragStrategy As DragStrategy = Nothing
    Private dragWnd As DragEffectWnd = Nothing
    Private grid As UltraGrid = Nothing
    Private dropGuideWnd As DropGuideWnd = Nothing
    ''' <summary>
    ''' Defaults to Bitmap; it is only stored by Setup and returned by DragType here.
    ''' </summary>
    Private m_dragType As DragType = DragType.Bitmap
    ' this rect keeps track of the active item rect
    ' this helps reduce flicker and fix a flicker issue with tooltips
    '
    Private activeItemRect As Rectangle = Rectangle.Empty

    ''' <summary>
    ''' Optional custom cursors; when left Nothing, SetCursorToCurrent falls back to Cursors.Arrow
    ''' for a valid spot and Cursors.No for an invalid one.
    ''' </summary>
    Private m_validCursor As Cursor = Nothing
    Private m_invalidCursor As Cursor = Nothing

    ''' <summary>
    ''' -1 means no position has been recorded yet, so the first move of a drag never counts as a
    ''' scroll.
    ''' </summary>
    Private lastColScrollRegionPosition As Integer = -1

#End Region ' Private Variables

#Region " Constructor "

    ''' <summary>
    ''' Both windows are created up front; the DragEffectWnd constructor adds itself to the grid's
    ''' form and hides itself until Display is called.
    ''' </summary>
    Friend Sub New(ByVal grid As UltraGrid)
        Me.grid = grid

        Me.m_dragStrategy = Nothing
        Me.dragWnd = Nothing
        Me.m_dragType = DragType.Bitmap
        Me.m_currentCursor = CurrentCursor.None
        Me.m_validCursor = Nothing
        Me.m_invalidCursor = Nothing
        Me.dropGuideWnd = Nothing

        Me.dragWnd = New DragEffectWnd(Me.grid)
        Me.dropGuideWnd = New DropGuideWnd(Me.grid)

        Me.activeItemRect = Rectangle.Empty
    End Sub

#End Region ' Constructor	

#Region " Properties "

    ''' <summary>
    ''' Resetting dragWnd first disposes any bitmap left from an earlier drag and zeroes its size.
    ''' This instance is then passed to the strategy's first dragged header, together with whether
    ''' more than one item is dragged, so the header can supply the drag image. The result is always
    ''' True.
    ''' </summary>
    Friend Function Setup(ByVal strategy As DragStrategy, ByVal dragType As DragType) As Boolean
        Me.m_dragStrategy = strategy
        Me.m_dragType = dragType

        If Not Me.dragWnd Is Nothing Then
            Me.dragWnd.Reset()
        End If

        If Not Me.m_dragStrategy Is Nothing Then
            Dim header As HeaderBase = Me.m_dragStrategy.GetDragBitmapItem()

            If Not header Is Nothing Then
                header.SetDragBitmap(Me, Me.m_dragStrategy.IsMultiItemDrag())
            End If
        End If

        Return True
    End Function

    Friend ReadOnly Property DragType() As DragType
        Get
            Return Me.m_dragType
        End Get
    End Property

    Friend ReadOnly Property DragStrategy() As DragStrategy
        Get
            Return Me.m_dragStrategy
        End Get
    End Property

    Friend ReadOnly Property DragWindow() As Control
        Get
            Return Me.dragWnd
        End Get
    End Property

#End Region ' Properties

#Region " Methods "

    Friend Sub SetBitmap(ByVal newBitmap As Bitmap, ByVal width As Integer, ByVal height As Integer, ByVal windowRegion As Region)
        If Not Me.dragWnd Is Nothing Then
            Me.dragWnd.SetBitmap(newBitmap, width, height, windowRegion)
        End If
    End Sub

    ''' <summary>
    ''' Cursor.Current is only assigned when a cursor was chosen; the None and unknown cases both
    ''' fall back to Cursors.Default.
    ''' </summary>
    Friend Sub SetCursorToCurrent()
        Dim newCursor As Cursor = Nothing

        Select Case Me.CurrentCursor
            Case CurrentCursor.Valid

                If Nothing <> Me.m_validCursor Then
                    newCursor = Me.m_validCursor
                Else
                    newCursor = Cursors.Arrow
                End If

            Case CurrentCursor.Invalid

                If Nothing <> Me.m_invalidCursor Then
                    newCursor = Me.m_invalidCursor
                Else
                    newCursor = Cursors.No
                End If

            Case CurrentCursor.None
                newCursor = Cursors.Default

            Case Else
                newCursor = Cursors.Default
        End Select

        If Nothing <> newCursor Then
            Cursor.Current = newCursor
        End If
    End Sub

    Friend Property CurrentCursor() As CurrentCursor
        Get
            Return Me.m_currentCursor
        End Get
        Set(ByVal Value As CurrentCursor)
            ' Assigning the value already held does nothing, so callers that need the cursor
            ' reapplied regardless must call SetCursorToCurrent themselves.
            If Me.m_currentCursor <> Value Then
                Me.m_currentCursor = Value
                Me.SetCursorToCurrent()
            End If
        End Set
    End Property

    Friend Property ValidCursor() As Cursor
        Get
            Return Me.m_validCursor
        End Get
        Set(ByVal Value As Cursor)
            Me.m_validCursor = Value
        End Set
    End Property

    Friend Property InvalidCursor() As Cursor
        Get
            Return Me.m_invalidCursor
        End Get
        Set(ByVal Value As Cursor)
            Me.m_invalidCursor = Value
        End Set
    End Property

    ''' <summary>
    ''' DragEffectWnd.Show centres the window horizontally on the point and raises it by its own
    ''' height. A 60x20 window shown at Point.Empty therefore starts at (-30, -20), largely off
    ''' screen, until the first move places it.
    ''' </summary>
    Friend Sub Display()
        If Not Me.dragWnd Is Nothing Then
            ' It will be moved to the right place on the first mouse move
            '
            Dim location As Point = Point.Empty
            Me.dragWnd.Show(location)
        End If

        ' The setter skips the update when the state is already Valid, so the explicit call
        ' ensures the cursor is applied at the start of every drag.
        Me.CurrentCursor = CurrentCursor.Valid
        Me.SetCursorToCurrent()
    End Sub

    ''' <summary>
    ''' The mouse location is in grid client coordinates. The window is moved to the unadjusted
    ''' mouse point, converted to screen coordinates, whatever the hit test decides.
    ''' </summary>
    Friend Sub OnDragMove(ByVal mouseLoc As Point)
        Dim processMove As Boolean = True

        If Not Me.grid Is Nothing AndAlso Not Me.grid.ActiveColScrollRegion Is Nothing Then
            Dim currentPos As Integer = Me.grid.ActiveColScrollRegion.Position

            ' activeItemRect is in client coordinates. After the column region scrolls, the items
            ' under it have moved, so a full hit test is forced for this move.
            If Me.lastColScrollRegionPosition <> currentPos Then
                processMove = False
            End If

            Me.lastColScrollRegionPosition = currentPos
        End If

        ' Fast path: while the mouse stays inside the cached half of the current target, only the
        ' drag window moves, and the cursor and guides keep their state. ShowDropGuides fills the
        ' cache and HideDropGuides clears it.
        If processMove AndAlso Not Me.activeItemRect.IsEmpty AndAlso Me.activeItemRect.Contains(mouseLoc) Then
            If Not Me.grid Is Nothing Then
                ' DragEffectWnd.Move expects screen coordinates and converts them back to its
                ' parent's client space itself.
                mouseLoc = Me.grid.PointToScreen(mouseLoc)
            End If

            If Not Me.dragWnd Is Nothing Then
                Me.dragWnd.Move(mouseLoc)
            End If

            If Not Me.grid Is Nothing Then
                Me.grid.Update()
            End If

            Return
        End If

        Dim foundNewLoc As Boolean = False
        Dim newLocationInfo As New DropLocationInfo
        Dim itemBounds As Rectangle = Rectangle.Empty

        If Me.m_dragStrategy Is Nothing Then
            Return
        End If

        ' hold onto passed in mouselocation so we can move drag bitmap to the
        ' correct place with it isn't allowed to be dropped into the new csr
        '
        Dim passedInMouseLoc As New Point(mouseLoc.X, mouseLoc.Y)

        ' mouseLoc is passed ByRef and may come back raised by half the drag window's height when
        ' only that raised point is valid; the copy kept above is what the window follows.
        foundNewLoc = Me.IsLocationValid(mouseLoc, newLocationInfo, itemBounds)

        If Not foundNewLoc Then
            Me.CurrentCursor = CurrentCursor.Invalid
            Me.HideDropGuides()
        Else
            Me.CurrentCursor = CurrentCursor.Valid

            ' Is this a valid drop location?
            '
            If Me.m_dragStrategy.IsDropValid(mouseLoc, newLocationInfo, itemBounds) Then
                ' Stored so IsDropTargetCardLabel can test whether the target overlaps the
                ' group-by box.
                newLocationInfo.SetDropTargetItemBounds(itemBounds)

                ' Should the drop guide be displayed?
                Dim displayDropGuide As Boolean = True

                ' Determine drop location (before or after) and calculate X,Y
                ' position at which we will display the drop guides.
                '
                Me.m_dragStrategy.GetDropLocation(newLocationInfo, mouseLoc, itemBounds)
                ' A header with bounds X=100, Width=80 and an After location gives a guide point
                ' of (180, Top); Before gives (100, Top).
                Dim displayPoint As Point = Me.CalcDropGuideDisplayPoint(itemBounds, newLocationInfo)

                ' If no column scroll region lies at or next to the display point,
                ' the drop guide is not displayed.
                '
                If Not Me.grid.DisplayLayout Is Nothing AndAlso _
                    Me.grid.DisplayLayout.GetColScrollRegions(False) IsNot Nothing AndAlso _
                    Nothing Is Me.grid.DisplayLayout.GetColScrollRegions(False).GetRegionFromOrigin(displayPoint.X) AndAlso _
                    Nothing Is Me.grid.DisplayLayout.GetColScrollRegions(False).GetRegionFromOrigin(displayPoint.X - 2) AndAlso _
                    Nothing Is Me.grid.DisplayLayout.GetColScrollRegions(False).GetRegionFromOrigin(displayPoint.X + 2) Then
                    ' Testing X-2 and X+2 as well keeps a guide that sits exactly on a region's
                    ' edge from being hidden.
                    displayDropGuide = False
                End If

                ' if you are over a column, calculating real position is easy
                '
                If Not newLocationInfo.GridItem Is Nothing Then

                    ' Look at the element from point. If it is a child element, like a sort indicator
                    ' or an icon, then use the bounds of the header element or if it is a groupbylabel
                    ' then use the groupby button element.
                    '
                    Dim layoutUIElement As UIElement = Me.grid.DisplayLayout.GetUIElement(False)
                    Dim element As UIElement = Nothing

                    If Not layoutUIElement Is Nothing Then
                        ' The hit element is widened to its HeaderUIElement. Failing that, it is
                        ' widened to the group-by button or band label inside the GroupByBox, so
                        ' clipping is judged on the whole item rather than on a sort indicator or
                        ' icon.
                        element = layoutUIElement.ElementFromPoint(mouseLoc)

                        Dim parentElement As UIElement = Nothing

                        If TypeOf element Is HeaderUIElement Then
                            parentElement = element
                        Else
                            parentElement = element.GetAncestor(GetType(HeaderUIElement))
                        End If

                        If parentElement Is Nothing Then
                            parentElement = element.GetAncestor(GetType(GroupByBoxUIElement))

                            If Not parentElement Is Nothing Then
                                Dim child As UIElement = Nothing

                                If Not newLocationInfo.GridItem Is Nothing Then
                                    child = parentElement.GetDescendant(GetType(GroupByButtonUIElement), CType(newLocationInfo.GridItem, Object))

                                ElseIf Not newLocationInfo.GroupByBand Is Nothing Then
                                    child = parentElement.GetDescendant(GetType(GroupByBandLabelUIElement), CType(newLocationInfo.GroupByBand, Object))
                                End If

                                If Not child Is Nothing Then
                                    parentElement = child
                                End If
                            End If
                        End If

                        element = parentElement
                    End If

                    If Not element Is Nothing Then

                        ' A clipped target can still get guides if its visible part reaches the
                        ' guide point, the pixel left of it, or the 9x9 square around it.
                        If element.IsFullyVisible AndAlso displayDropGuide <> False Then
                            Me.ShowDropGuides(newLocationInfo, mouseLoc, itemBounds)
                        Else
                            ' See if some part of the column header is visible that intersects
                            ' with the drop guides.
                            '
                            Dim clipRect As Rectangle = element.ClipRect
                            Dim dropGuideRect As Rectangle = New Rectangle(displayPoint, New Size(1, 1))
                            ' Inflating the 1x1 rectangle by 4 on each side yields a 9x9 square
                            ' centred on the guide point.
                            dropGuideRect.Inflate(4, 4)

                            If clipRect.Contains(displayPoint) OrElse clipRect.Contains(New Point(displayPoint.X - 1, displayPoint.Y)) OrElse _
                                Not Rectangle.Intersect(clipRect, dropGuideRect).IsEmpty Then

                                If displayDropGuide Then
                                    Me.ShowDropGuides(newLocationInfo, mouseLoc, itemBounds)
                                Else
                                    Me.HideDropGuides()
                                End If

                            Else
                                Me.HideDropGuides()
                            End If
                        End If
                    End If

                    ' Show the drop guides
                    '
                ElseIf displayDropGuide Then
                    ' A target with no grid item, such as a location accepted by the strategy's
                    ' extended check, only gets guides when the strategy returned bounds for it.
                    If Not itemBounds.IsEmpty Then
                        Me.ShowDropGuides(newLocationInfo, mouseLoc, itemBounds)
                    Else
                        Me.HideDropGuides()
                    End If

                ElseIf itemBounds.IsEmpty Then
                    Me.HideDropGuides()
                End If

                ' If not a valid drop location...
                '
            Else
                Me.HideDropGuides()
            End If
        End If

        ' move the effect to the passed in mouse location
        '
        If Not Me.grid Is Nothing Then
            ' The original point is used here, not the possibly raised one, so the window stays
            ' centred above the real cursor.
            passedInMouseLoc = Me.grid.PointToScreen(passedInMouseLoc)
        End If

        If Not Me.dragWnd Is Nothing Then
            Me.dragWnd.Move(passedInMouseLoc)
        End If

        If Not Me.grid Is Nothing Then
            ' Processes pending invalidations right away so the grid repaints under the moved
            ' window before the next mouse move.
            Me.grid.Update()
        End If
    End Sub

    ''' <summary>
    ''' A drop is attempted only if the last move left the cursor Valid; the location is then
    ''' re-validated at the release point, since the release can differ from the last move.
    ''' </summary>
    Friend Sub OnLeftButtonUp(ByVal mouseLoc As Point)
        If Not Me.m_dragStrategy Is Nothing AndAlso CurrentCursor.Valid = Me.CurrentCursor Then
            Dim newLocationInfo As New DropLocationInfo
            Dim itemBounds As Rectangle = Rectangle.Empty

            If Me.IsLocationValid(mouseLoc, newLocationInfo, itemBounds) Then
                Dim csr As ColScrollRegion = If(Me.grid IsNot Nothing, Me.grid.ActiveColScrollRegion, Nothing)

                Dim firstDropTargetHeader As HeaderBase = Nothing
                If newLocationInfo IsNot Nothing Then
                    firstDropTargetHeader = If(newLocationInfo.IsDropTargetColumn, _
                        DirectCast(newLocationInfo.ColumnHeader, HeaderBase), _
                        DirectCast(newLocationInfo.GroupHeader, HeaderBase))
                End If

                ' Captured before Drop because the drop can change header positions and so whether
                ' the target is still fixed.
                Dim firstDropTargetHeaderWasFixed As Boolean = firstDropTargetHeader IsNot Nothing AndAlso csr IsNot Nothing AndAlso _
                        firstDropTargetHeader.Band.IsHeaderFixed(csr, firstDropTargetHeader)

                ' Stays True only when none of the dragged headers is fixed in the active column
                ' region; one fixed dragged header turns the later scroll off.
                Dim shouldVerifyFixedOnDrag As Boolean = True

                If csr IsNot Nothing AndAlso Me.m_dragStrategy IsNot Nothing AndAlso _
                        newLocationInfo IsNot Nothing AndAlso Me.m_dragStrategy.DragItems IsNot Nothing AndAlso Me.m_dragStrategy.DragItems.Count > 0 Then

                    For i As Integer = 0 To Me.m_dragStrategy.DragItems.Count - 1
                        If shouldVerifyFixedOnDrag Then
                            Dim header As HeaderBase = TryCast(Me.m_dragStrategy.DragItems(i), HeaderBase)

                            If header IsNot Nothing AndAlso header.Band.IsHeaderFixed(csr, header) Then
                                shouldVerifyFixedOnDrag = False
                            End If
                        End If
                    Next
                End If

                Me.m_dragStrategy.Drop(mouseLoc, newLocationInfo, itemBounds)

                If csr IsNot Nothing AndAlso Me.m_dragStrategy IsNot Nothing AndAlso _
                        newLocationInfo IsNot Nothing AndAlso Me.m_dragStrategy.DragItems IsNot Nothing AndAlso Me.m_dragStrategy.DragItems.Count > 0 AndAlso _
                        firstDropTargetHeader IsNot Nothing Then

                    If firstDropTargetHeaderWasFixed AndAlso shouldVerifyFixedOnDrag Then
                        ' When a non-fixed header was dropped onto a fixed target, the first
                        ' non-fixed header is scrolled into view so the scrolling area starts at
                        ' its beginning.
                        Dim firstNonFixedHeader As HeaderBase = firstDropTargetHeader.Band.GetFirstNonFixedHeader(csr)

                        If firstNonFixedHeader IsNot Nothing Then
                            csr.ScrollHeaderIntoView(firstNonFixedHeader, False)
                        End If
                    End If
                End If
            End If

        End If

        ' Runs whether or not a drop happened, so windows are hidden and the cursor is reset on
        ' every release.
        Me.TerminateMove()
    End Sub

    Friend Sub OnCancelMode()
        Me.TerminateMove()
    End Sub

    Friend Function TerminateMove() As Boolean
        ' activeItemRect and the scroll position are cleared here so the next drag starts
        ' with a full hit test.
        Me.activeItemRect = Rectangle.Empty
        ' Clearing both here means the next drag starts with a full hit test.
        Me.lastColScrollRegionPosition = -1

        If Not Me.dragWnd Is Nothing Then
            Me.dragWnd.Hide()
        End If

        If Not Me.dropGuideWnd Is Nothing Then
            Me.dropGuideWnd.Hide()
        End If

        Cursor.Current = Cursors.Default

        Return True
    End Function

    Friend Function ShowDropGuides(ByVal dropLocationInfo As DropLocationInfo, ByVal point As Point, ByVal itemBounds As Rectangle) As Boolean
        ' Empty bounds mean there is nothing to mark, so False is returned and activeItemRect
        ' stays as it was.
        If itemBounds.IsEmpty Then Return False

        If Me.dropGuideWnd Is Nothing OrElse Me.m_dragStrategy Is Nothing Then Return False

        ' The drop location is recomputed here, so this method gives correct guides even when
        ' called without a prior GetDropLocation.
        Me.m_dragStrategy.GetDropLocation(dropLocationInfo, point, itemBounds)

        Dim displayPoint As Point = Me.CalcDropGuideDisplayPoint(itemBounds, dropLocationInfo)

        ' cache the active item rect so tooltips do not flicker
        '
        If dropLocationInfo.IsDropTargetCardLabel Then
            ' we have to manually calculate there coordinates because if you are
            ' scolling as you are dragging, the displaypoint might be beyond the
            ' scrollable region, it's easier to just handle the card case
            '
            Me.activeItemRect.X = itemBounds.Left
            ' Card labels are stacked vertically, so the cached rectangle spans the label's width
            ' and the top or bottom half of its height.
            Me.activeItemRect.Width = itemBounds.Width

            If DropLocation.Before = dropLocationInfo.DropLocation Then
                Me.activeItemRect.Y = displayPoint.Y
                ' A label at Y=200 with Height=30 and a Before location caches Y=200 with height
                ' (200+15)-200=15, the upper half.
                Me.activeItemRect.Height = (itemBounds.Y + (itemBounds.Height \ 2)) - Me.activeItemRect.Y

            ElseIf DropLocation.After = dropLocationInfo.DropLocation Then
                Me.activeItemRect.Y = itemBounds.Bottom - (itemBounds.Height \ 2)
                Me.activeItemRect.Height = itemBounds.Bottom - Me.activeItemRect.Y
            End If

        Else
            ' we need to calculate the coordinates regardless
            ' to account for scrolltabs
            '
            Me.activeItemRect.Y = itemBounds.Top
            ' For headers the cached rectangle spans the full height and the left or right half of
            ' the width.
            Me.activeItemRect.Height = itemBounds.Height

            If DropLocation.Before = dropLocationInfo.DropLocation Then
                Me.activeItemRect.X = displayPoint.X
                ' Bounds X=100, Width=80 with Before give X=100, Width=40; After gives
                ' X=180-40=140, Width=40. Crossing the midpoint at 140 therefore leaves the cache
                ' and forces a new hit test.
                Me.activeItemRect.Width = (itemBounds.Left + (itemBounds.Width \ 2)) - Me.activeItemRect.Left

            ElseIf DropLocation.After = dropLocationInfo.DropLocation Then
                Me.activeItemRect.X = itemBounds.Right - (itemBounds.Width \ 2)
                Me.activeItemRect.Width = itemBounds.Right - Me.activeItemRect.X
            End If
        End If

        If Not Me.grid Is Nothing Then
            displayPoint = Me.grid.PointToScreen(displayPoint)
        End If

        ' The guide window is positioned in screen coordinates, while itemBounds is still passed
        ' in client coordinates.
        Me.dropGuideWnd.Display(displayPoint, itemBounds, dropLocationInfo.IsDropTargetCardLabel)

        Return True
    End Function

    ''' <summary>
    ''' Clearing the cache here ensures a hidden guide is never kept by the fast path. The result is
    ''' False only when no guide window exists.
    ''' </summary>
    Friend Function HideDropGuides() As Boolean
        Dim result As Boolean = False

        If Me.dropGuideWnd IsNot Nothing Then
            Me.dropGuideWnd.Hide()
            result = True
        End If

        Me.activeItemRect = Rectangle.Empty

        Return result
    End Function

    ''' <summary>
    ''' Two points are tried. The first is the real mouse point. The second is the point raised by
    ''' half the drag window's height, because the window sits above the cursor and can cover the
    ''' item the user aims at. Whichever succeeds is written back to point.
    ''' </summary>
    Friend Function IsLocationValid(ByRef point As Point, ByVal dropLocationInfo As DropLocationInfo, _
        ByRef itemBounds As Rectangle) As Boolean

        Dim valid As Boolean = False

        If Me.m_dragStrategy Is Nothing Then Return valid

        ' this is used to skip 1/2 of the drop window - used when dragging the
        ' header into the groupby area
        '
        Dim windowHeight As Integer = 0
        If Me.dragWnd IsNot Nothing Then
            windowHeight = Me.dragWnd.Height
        End If

        Dim adjustedPoint As Point = point

        ' we need to determine if the actual mouse location is okay to drop that
        ' is calc using the real x and the y most of the way down in the window
        '
        ' the problem is you can be hovering over a group but the window may cover 50%
        ' the header from the point e.g. the window may be sitting on the column header
        ' but the drop location is based off the mouse point
        '
        adjustedPoint = point
        ' The strategy fills dropLocationInfo and itemBounds as a side effect of the check.
        valid = Me.m_dragStrategy.IsLocationValid(adjustedPoint, dropLocationInfo, itemBounds)

        If valid Then
            point = adjustedPoint
            Return True
        End If

        ' For column drags, a mouse point inside the group-by box fails outright, without the
        ' raised second try.
        If TypeOf Me.m_dragStrategy Is DragStrategyColumn Then
            Dim element As UIElement = Me.grid.DisplayLayout.GetUIElement(False)
            element = element.GetDescendant(GetType(GroupByBoxUIElement))

            If Not element Is Nothing AndAlso element.Rect.Contains(point) Then
                Return False
            End If
        End If

        ' With a 20-pixel window and the mouse at Y=50, the second try uses Y=40.
        adjustedPoint.Y = adjustedPoint.Y - (windowHeight \ 2)
        valid = Me.m_dragStrategy.IsLocationValid(adjustedPoint, dropLocationInfo, itemBounds)

        If valid Then
            point = adjustedPoint
            Return True
        End If

        Return valid
    End Function

    ''' <summary>
    ''' For a card label the guide sits on the label's left edge, at its top for Before and its
    ''' bottom otherwise. For a header it sits on the top edge, at the left for Before and the right
    ''' for After. Any other location leaves X at 0.
    ''' </summary>
    Friend Function CalcDropGuideDisplayPoint(ByVal itemBounds As Rectangle, ByVal dropLocationInfo As DropLocationInfo) As Point
        Dim location As DropLocation = dropLocationInfo.DropLocation
        Dim displayPoint As Point = Point.Empty

        ' If the drop target is a card-label
        '
        If dropLocationInfo.IsDropTargetCardLabel Then
            displayPoint.X = itemBounds.X

            If DropLocation.Before = location Then
                displayPoint.Y = itemBounds.Top
            Else
                displayPoint.Y = itemBounds.Bottom
            End If

            ' Otherwise the drop target is a header or a group-by-button
        Else
            displayPoint.Y = itemBounds.Top

            If DropLocation.Before = location Then
                displayPoint.X = itemBounds.Left
            ElseIf DropLocation.After = location Then
                displayPoint.X = itemBounds.Right
            End If
        End If

        Return displayPoint
    End Function

#End Region ' Methods

End Class 'DragEffect 
