#Region "DragStrategyGroup"

''' <summary>
''' Moves group headers within one band. BeforeGroupPosChanged can cancel the move, and
''' AfterGroupPosChanged follows a move that was applied.
''' </summary>
Friend Class DragStrategyGroup
    Inherits DragStrategy

    Friend Sub New(ByVal band As UltraGridBand, ByVal grid As UltraGrid, ByVal selected As Selected)
        MyBase.New(band, grid, selected)
    End Sub

#Region "BeginDrag"
    Friend Overrides Function BeginDrag(ByVal headerItem As HeaderBase) As Boolean
        Dim canDrag As Boolean = True

        Dim groupMoving As AllowGroupMoving = Me.band.AllowGroupMovingResolved
        ' At design time, groups can be dragged whatever AllowGroupMoving resolves to.
        If AllowGroupMoving.NotAllowed = groupMoving AndAlso Not Me.band.Layout.Grid.DesignMode Then
            canDrag = False
        End If

        If canDrag Then
            Me.CreateDragItemsList(headerItem)
        End If

        ' The column scroll region under the cursor is recorded even when canDrag is False.
        ' sameCSR starts True, and Drop refuses the drop once it is False.
        Dim cursorPoint As Point = DirectCast(Me.grid, System.Windows.Forms.Control).PointToClient(Cursor.Position)
        Dim csrs As ColScrollRegionsCollection = grid.DisplayLayout.GetColScrollRegions(False)
        Me.csr = csrs.GetRegionFromOrigin(cursorPoint.X)
        Me.sameCSR = True

        Return canDrag
    End Function
#End Region ' BeginDrag

#Region "CreateDragItemsList"
    ''' <summary>
    ''' Takes the selected group headers in band order. If none are selected, it takes the
    ''' header under the mouse, and returns False with an empty list when that is not a
    ''' GroupHeader.
    ''' </summary>
    Friend Overrides Function CreateDragItemsList(ByVal headerItem As HeaderBase) As Boolean
        Dim groupHeaders As HeadersCollection
        Dim i As Int32

        ' clear drag items list
        Me.dragItems.Clear()

        ' Collect all selected group headers
        groupHeaders = Me.band.OrderedHeaders
        If Not groupHeaders Is Nothing Then
            Dim header As GroupHeader
            For i = 0 To groupHeaders.Count - 1
                If groupHeaders(i).IsGroup Then
                    header = TryCast(groupHeaders(i), GroupHeader)

                    If Not header Is Nothing AndAlso header.Selected Then
                        Me.dragItems.Add(header)
                    End If
                End If
            Next
        End If

        ' If no group is selected then drag the current one
        If Me.dragItems.Count = 0 Then
            Dim header As GroupHeader = TryCast(headerItem, GroupHeader)
            If header Is Nothing Then
                Return False
            End If

            Me.dragItems.Add(header)
        End If

        Return True
    End Function
#End Region ' CreateDragItemsList

#Region "IsDropValid"
    Friend Overrides Function IsDropValid(ByVal mouseLoc As Point, ByVal dropLocationInfo As DropLocationInfo, ByVal itemBounds As Rectangle) As Boolean
        ' If more than one item is being dragged then the drop is always valid.
        '
        If Me.GetItemCount() > 1 Then
            Return True
        End If

        Dim dropGroupHeader As GroupHeader = Nothing

        ' Column and group targets both resolve to the target's group header.
        If dropLocationInfo.IsDropTargetColumn Then
            dropGroupHeader = dropLocationInfo.GroupHeader
        ElseIf dropLocationInfo.IsDropTargetGroup Then
            dropGroupHeader = dropLocationInfo.GroupHeader
        Else
            Return False
        End If

        If dropGroupHeader Is Nothing Then
            Return False
        End If

        ' Figure out the drop position which can be before or 
        ' after the drop column/group
        '
        Me.GetDropLocation(dropLocationInfo, mouseLoc, itemBounds)

        Dim newDropPos As Int32 = -1
        Dim newOrderedGroupHeadersClone As System.Collections.ArrayList = _
            Me.CreateNewOrderedGroupHeaders(dropLocationInfo.GroupHeader, _
                dropLocationInfo.DropLocation, newDropPos)

        If newOrderedGroupHeadersClone Is Nothing Then
            Return False
        End If

        ' If the new visible positions equal the current ones, the drop would change nothing.
        ' The clone is cleared before returning.
        Dim equalVisiblePosition As Boolean = Me.CompareVisiblePositions(newOrderedGroupHeadersClone, Me.dragItems)

        Me.CleanUp(newOrderedGroupHeadersClone, Nothing)

        ' If the new visible position will be same as the old visible position
        ' then don't show the guidelines
        '
        If equalVisiblePosition Then
            Return False
        End If

        Return True
    End Function
#End Region ' IsDropValid

#Region "Drop"
    Friend Overrides Function Drop(ByVal point As Point, ByVal dropLocationInfo As DropLocationInfo, ByVal itemBounds As Rectangle) As Boolean
        ' If the begin drag indicated that groups can't be moved into different column scroll
        ' regions then bail out.
        '
        If Not Me.sameCSR Then
            Return False
        End If

        Dim gridItem As GridItemBase = dropLocationInfo.GridItem

        ' If grid item is not valid then exit
        '
        If Nothing Is gridItem Then
            ' Returns True even though nothing was moved.
            Return True
        End If

        ' Only group items are dropped here
        '
        Select Case gridItem.SelectChangeType
            Case SelectChange.Group
                Dim dropGroupHeader As GroupHeader = TryCast(gridItem, GroupHeader)

                ' If grid item is not valid then exit
                '
                If dropGroupHeader Is Nothing Then
                    Return True
                End If

                ' Calculate the drop location
                '
                Me.GetDropLocation(dropLocationInfo, point, itemBounds)

                ' Get new ordered groups list
                '
                Dim newIndex As Int32 = -1
                Dim orderedGroupHeadersClone As System.Collections.ArrayList = _
                    Me.CreateNewOrderedGroupHeaders(dropLocationInfo.GroupHeader, _
                        dropLocationInfo.DropLocation, newIndex)

                ' Create a clone group with new position info
                '
                Dim movedGroups As GroupsCollection = _
                    Me.CreateMovedGroupsClone(orderedGroupHeadersClone, dropGroupHeader)

                ' newIndex stays -1 when the drop group is not in the clone, for example when
                ' it is one of the dragged groups.
                If orderedGroupHeadersClone Is Nothing _
                    OrElse movedGroups Is Nothing _
                    OrElse (-1) = newIndex Then
                    ' Clean up
                    '
                    Me.CleanUp(orderedGroupHeadersClone, movedGroups)

                    Return False
                End If

                ' Invoke BeforeGroupPosChanged event
                '
                Dim e As New BeforeGroupPosChangedEventArgs( _
                    PosChanged.Moved, DragStrategy.ToGroupHeaderArray(DirectCast(movedGroups.All, Object())))

                Me.grid.FireBeforeGroupPosChanged(e)
                ' CreateMovedGroupsClone set this flag to True. It is cleared right after the
                ' Before event, whether the move was cancelled or not.
                Me.SetInBeforePosChanged(False)

                If e.Cancel Then
                    ' Clean up
                    '
                    Me.CleanUp(orderedGroupHeadersClone, movedGroups)
                    Return False
                End If

                ' Apply the new order and positions clone
                '
                Me.band.SetOrderedGroups( _
                    orderedGroupHeadersClone, DragStrategy.ToHeaderArray(movedGroups) _
                )

                ' The groups in the event args must be in the order they appear in
                ' the new group pos, so pass in a new GroupsCollection with the
                ' groups cloned in that order.
                '
                Dim newMovedGroups As New GroupsCollection(Me.band)
                Dim j As Int32
                Try
                    For j = 0 To movedGroups.Count - 1
                        newMovedGroups.Add(movedGroups(j).GetClonedFromGroup)
                    Next
                Catch
                End Try

                ' Falls back to the moved groups when the array from the reordered collection
                ' is Nothing.
                Dim e2 As New AfterGroupPosChangedEventArgs( _
                    PosChanged.Moved, _
                    If(DragStrategy.ToGroupHeaderArray(DirectCast(newMovedGroups.All, Object())) IsNot Nothing, _
                        DragStrategy.ToGroupHeaderArray(DirectCast(newMovedGroups.All, Object())), _
                        DragStrategy.ToGroupHeaderArray(DirectCast(movedGroups.All, Object()))))

                ' Invoke AfterGroupPosChanged event
                '
                Me.grid.FireAfterGroupPosChanged(e2)

                ' Clean up
                '
                Me.CleanUp(orderedGroupHeadersClone, movedGroups)

                ' Clear the moved groups GroupsCollection so the objects that
                ' event args group headers indirectly hold are not leaked.
                '
                If Not newMovedGroups Is Nothing Then
                    newMovedGroups.ClearClonedGroups()
                End If
        End Select

        Return True
    End Function
#End Region ' Drop

#Region "IsGridItemValid"
    Protected Overrides Function IsGridItemValid(ByVal gridItem As GridItemBase) As Boolean
        Return Not Nothing Is gridItem AndAlso _
          SelectChange.Group = gridItem.SelectChangeType
    End Function
#End Region ' IsGridItemValid

#Region "CreateNewOrderedGroupHeaders"
    ''' <summary>
    ''' Worked example: order A B C D E, dragging B and D, dropped After C. Removal leaves A C
    ''' E, and C is at index 1. After makes the index 2, and insertion gives A C B D E with
    ''' newDropPos 2. Dragged items keep their dragItems order.
    ''' </summary>
    Friend Function CreateNewOrderedGroupHeaders(ByVal dropGroupHeader As GroupHeader, ByVal dropLocation As DropLocation, ByRef newDropPos As Int32) As System.Collections.ArrayList
        Dim orderedGroupHeadersClone As System.Collections.ArrayList = Me.band.GetOrderedGroupHeadersClone()

        If Not orderedGroupHeadersClone Is Nothing Then
            ' Now remove all the items being dragged
            '
            Dim k As Int32
            For k = 0 To Me.dragItems.Count - 1
                Try
                    ' Removing an item that is not in the list leaves the list unchanged.
                    orderedGroupHeadersClone.Remove(Me.dragItems(k))
                Catch
                End Try
            Next k

            ' Find the index where drop group is in the clone
            Dim newDropIndex As Int32 = -1
            Dim curIndex As Int32 = 0
            Dim i As Int32 = 0

            Do While i < orderedGroupHeadersClone.Count
                If orderedGroupHeadersClone(i) Is dropGroupHeader Then
                    newDropIndex = curIndex
                    Exit Do
                Else
                    i += 1
                    curIndex += 1
                End If
            Loop

            ' If the drop group is not found then return Nothing
            '
            If -1 = newDropIndex Then
                ' Add all the drag items back to the end of the list and exit
                '
                Dim j As Int32
                For j = 0 To Me.dragItems.Count - 1
                    orderedGroupHeadersClone.Add(Me.dragItems(j))
                Next j
                Me.CleanUp(orderedGroupHeadersClone, Nothing)
                Return Nothing
            End If

            ' Adjust for the drop location (whether the dragged groups should be
            ' positioned before or after the drop group).
            ' 
            If DropLocation.After = dropLocation Then
                newDropIndex += 1
            End If

            ' Now insert all the groups starting at the drop position
            '
            Dim insertPos As Int32 = newDropIndex
            Dim j2 As Int32
            For j2 = 0 To Me.dragItems.Count - 1
                orderedGroupHeadersClone.Insert(insertPos, Me.dragItems(j2))
                insertPos += 1
            Next j2

            newDropPos = newDropIndex
        End If

        Return orderedGroupHeadersClone
    End Function
#End Region ' CreateNewOrderedGroupHeaders

#Region "CreateMovedGroupsClone"
    ''' <summary>
    ''' Clones every dragged group with its new visible position and the drop group's fixed
    ''' state. With no drag items, the result is an empty collection.
    ''' </summary>
    Friend Function CreateMovedGroupsClone(ByVal orderedGroupHeadersClone As System.Collections.ArrayList, ByVal dropGroup As GroupHeader) As GroupsCollection
        If Nothing Is orderedGroupHeadersClone Then
            Return Nothing
        End If

        Dim clonedGroups As GroupsCollection = New GroupsCollection(Me.band)

        If Not clonedGroups Is Nothing Then
            Dim clonedGroup As UltraGridGroup = Nothing
            Me.SetInBeforePosChanged(True)

            Dim i As Int32 = 0
            Do While i < Me.dragItems.Count
                Dim info As PositionInfo = New PositionInfo()
                Dim header As GroupHeader = TryCast(Me.dragItems(i), GroupHeader)
                Dim group As UltraGridGroup

                If Not header Is Nothing Then
                    group = header.Group
                    clonedGroup = group.Clone(PosChanged.Moved, False)
                    ' The position is converted to Short, so a value above 32767 throws.
                    info.VisiblePos = CType(Me.GetNewVisiblePos(header, orderedGroupHeadersClone), Short)
                    clonedGroup.SetPositionInfo(info)

                    If Not clonedGroup Is Nothing Then
                        clonedGroups.Add(clonedGroup)

                        ' The moved group takes the fixed state of the drop group.
                        '
                        If Not dropGroup Is Nothing AndAlso Not clonedGroup.Header Is Nothing Then
                            If dropGroup.FixedResolved Then
                                clonedGroup.Header.InternalSetFixed(True)
                            Else
                                clonedGroup.Header.InternalSetFixed(False)
                            End If
                        End If
                    End If

                    clonedGroup = Nothing
                End If

                i += 1
            Loop
        End If

        Return clonedGroups

    End Function
#End Region ' CreateMovedGroupsClone

#Region "CleanUp"
    ''' <summary>
    ''' Either argument may be Nothing. Clearing is the only cleanup done here.
    ''' </summary>
    Friend Sub CleanUp(ByVal orderedGroupsClone As System.Collections.ArrayList, ByVal movedGroups As GroupsCollection)
        If Not orderedGroupsClone Is Nothing Then
            orderedGroupsClone.Clear()
        End If

        If Not movedGroups Is Nothing Then
            movedGroups.ClearClonedGroups()
        End If

    End Sub
#End Region ' CleanUp

End Class

#End Region ' DragStrategyGroup
