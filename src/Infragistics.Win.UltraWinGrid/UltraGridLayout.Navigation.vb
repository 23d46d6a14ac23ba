Imports System.ComponentModel
Imports Infragistics.Shared

Partial Public Class UltraGridLayout
    Inherits Infragistics.Shared.KeyedSubObjectBase

#Region "Member Variables"

    Private m_grid As UltraGridBase
    Private m_colScrollRegions As ColScrollRegionsCollection
    Private m_rowScrollRegions As RowScrollRegionsCollection

    Private m_viewStyleImpl As ViewStyleBase

    ' flag used when snaking thru cells in column chooser area so that
    ' we will navigate up and down thru col chooser cells instead of thru
    ' physical columns of cells in a band
    '

    ' flag to prevent enter edit mode infinite loop when trying to find
    ' a valid cell for the row's last active cell
    '
    Private m_gettingFirstCell As Boolean

    Private m_togglingByKybd As Boolean

#End Region ' Member Variables

#Region "GetNextCell"

    ''' <summary>
    ''' Returns the next or previous navigable cell from currentCell. It moves to other rows
    ''' only when spanRows is set, passes over disabled or non-navigable cells recursively, and
    ''' may turn the add row or template row into a record when tabbing forward past the end.
    ''' Returns Nothing when there is nowhere to go.
    ''' </summary>
    Friend Function GetNextCell(ByVal [next] As Boolean,
        ByVal currentRow As UltraGridRow,
        ByVal currentCell As UltraGridCell,
        ByVal shiftKeyDown As Boolean,
        ByVal ctlKeyDown As Boolean,
        ByVal spanBands As Boolean,
        ByVal spanRows As Boolean,
        ByVal spanParents As Boolean,
        ByVal [select] As Boolean,
        ByVal byTabKey As Boolean) As UltraGridCell

        Dim nextRow As UltraGridRow = Nothing
        Dim nextCol As UltraGridColumn = Nothing
        Dim nextCell As UltraGridCell = Nothing

        Dim nav As NavigateType

        If [next] Then
            nav = NavigateType.Next
        Else
            nav = NavigateType.Prev
        End If

        ' if next row is a card, then snaking thru cells should move thru the
        ' column chooser cells
        '
        If currentRow IsNot Nothing AndAlso currentRow.IsCard Then
            snaking = True
        ElseIf Not ctlKeyDown OrElse Not shiftKeyDown Then
            snaking = False
        End If

        ' get the next col to set the next active cell to be in
        ' 
        nextCol = currentRow.Band.GetRelatedVisibleCol(currentCell.Column, nav, False)

        ' if there's no next column then check to see if there's a 
        ' next row. If there's a next row then the next active cell
        ' will be in the next row
        '
        If nextCol Is Nothing Then
            If spanRows Then
                Dim tabRepeatTemplateAddRowHandled As Boolean = False
                ' The add-row conversion applies only to forward Tab navigation from the
                ' active cell.
                If [next] AndAlso byTabKey AndAlso currentCell IsNot Nothing AndAlso currentCell Is Me.ActiveCell Then
                    ' The code below handles creating a new row when tabbing out of the last
                    ' column of the last row in Tab+Repeat style or TemplateOnTopWithTabRepeat.
                    ' 
                    Dim canAddRow As Boolean = True
                    ' canAddRow stays True only for a TabRepeat band whose current row is the
                    ' add row. Otherwise a new row is made only from a modified template row
                    ' placed on top in a TemplateOnTopWithTabRepeat band.
                    If currentCell.Band.AllowAddNewResolved <> AllowAddNew.TabRepeat OrElse Not currentCell.Row.IsAddRow Then
                        tabRepeatTemplateAddRowHandled = currentCell.Row.IsModifiedAddRowFromTemplate AndAlso
                            TemplateAddRowLocation.Top = currentCell.Row.ParentCollection.TemplateRowLocationResolved AndAlso
                            AllowAddNew.TemplateOnTopWithTabRepeat = currentCell.Row.Band.AllowAddNewResolved

                        canAddRow = tabRepeatTemplateAddRowHandled
                    End If

                    If canAddRow Then
                        ' In Tab+Repeat style and TemplateOnTopWithTabRepeat, allow the user to head to 
                        ' the next row. This will cause the template row to be converted to a live row
                        ' which will subsequently cause a new template row to be created.
                        ' 
                        currentCell.ExitEditMode()
                        ' If edit mode could not be left, navigation stops and returns Nothing
                        ' before the row is committed or a new row added.
                        If currentCell.IsInEditMode Then
                            Return Nothing
                        End If
                        ' The row has to commit before a new one is started. A failed update
                        ' returns Nothing, and no add-row conversion happens.
                        If Not currentCell.Row.Update() Then
                            Return Nothing
                        End If

                        ' A template row is pushed into the data list, which makes a fresh
                        ' template. Otherwise the band adds a new row.
                        If tabRepeatTemplateAddRowHandled Then
                            currentCell.Row.ParentCollection.AddTemplateAddRowToDataList(True)
                        Else
                            ' Add row will set the active cell in the new row.
                            ' 
                            currentCell.Band.InternalAddNew()
                        End If

                        ' Adding a row moves the active cell into it, so the active cell is
                        ' read again and not reused from currentCell.
                        Return Me.ActiveCell
                    End If
                End If

                Do
                    nextRow = GetRelatedVisibleRow(currentRow, nav, spanBands, spanParents, False)

                    ' Continue Do jumps to the Loop While test. The loop goes on because
                    ' nextCol is still Nothing and nextRow is set, so group-by rows are passed
                    ' over and the search restarts from them.
                    If TypeOf nextRow Is UltraGridGroupByRow Then
                        currentRow = nextRow
                        Continue Do
                    End If

                    If nextRow Is Nothing Then
                        Exit Do
                    End If

                    ' if next row is a card, then snaking thru cells should move thru the
                    ' column chooser cells
                    '
                    If nextRow.IsCard Then
                        snaking = True
                    ElseIf m_grid.ActiveRowScrollRegion.GetPivotItem() Is Nothing OrElse
                        nextRow Is m_grid.ActiveRowScrollRegion.GetPivotItem().GetRow() Then
                        snaking = False
                    ElseIf currentRow Is m_grid.ActiveRowScrollRegion.GetPivotItem().GetRow() Then
                        snaking = True
                    End If

                    currentRow = nextRow

                    ' in the new row, start from its first (or last) visible column
                    '
                    Dim navParam As NavigateType = If([next], NavigateType.First, NavigateType.Last)

                    ' get the next col to set the next active cell to be in
                    ' 
                    nextCol = currentRow.Band.GetRelatedVisibleCol(currentCell.Column, navParam, False)

                Loop While nextCol Is Nothing AndAlso spanRows AndAlso nextRow IsNot Nothing
            End If
        End If

        ' now we have a valid column and row, the last thing is to see if the 
        ' cell is disabled. If not then this is the one to return. If disabled
        ' then call this method recursively starting with the 'nextCol'
        ' 
        If nextCol IsNot Nothing AndAlso currentRow IsNot Nothing AndAlso Not TypeOf currentRow Is UltraGridGroupByRow Then
            nextCell = currentRow.Cells(nextCol)

            ' Only cells that can be navigated to are considered.
            '
            If nextCell.IsDisabled OrElse
                Not DirectCast(m_grid, ISelectionManager).GetSelectionStrategy(nextCell).CanItemBeNavigatedTo(nextCell, shiftKeyDown, ctlKeyDown) Then

                ' The rejected cell becomes the new starting point, so the search moves on
                ' past it in the same direction.
                nextCell = GetNextCell([next],
                    currentRow,
                    nextCell,
                    shiftKeyDown,
                    ctlKeyDown,
                    spanBands,
                    spanRows,
                    spanParents)

                Dim templateAddRowHandled As Boolean = False

                ' nextCell will be null only if there's no next cell to navigate to.
                ' 
                If nextCell Is Nothing Then
                    ' This second conversion runs only when tabbing forward from the active
                    ' cell while it is in edit mode and no navigable cell is left after the
                    ' recursion. Unlike the first block, a TabRepeat add row goes ahead
                    ' without the template test.
                    If [next] AndAlso byTabKey AndAlso currentCell IsNot Nothing AndAlso currentCell Is Me.ActiveCell AndAlso currentCell.IsInEditMode Then
                        ' Convert the add-row into a new record only when Tab Repeat style
                        ' editing is enabled on the add-row or when the template add-row
                        ' on top is set up for tab repeat.
                        ' 
                        If currentCell.Band.AllowAddNewResolved <> AllowAddNew.TabRepeat OrElse Not currentCell.Row.IsAddRow Then
                            templateAddRowHandled = currentCell.Row.IsModifiedAddRowFromTemplate AndAlso
                                TemplateAddRowLocation.Top = currentCell.Row.ParentCollection.TemplateRowLocationResolved AndAlso
                                AllowAddNew.TemplateOnTopWithTabRepeat = currentCell.Row.Band.AllowAddNewResolved

                            ' Neither tab-repeat case applies, so the Nothing from the
                            ' recursion is returned as it is.
                            If Not templateAddRowHandled Then
                                Return nextCell
                            End If
                        End If

                        currentCell.ExitEditMode()
                        If currentCell.IsInEditMode Then
                            Return Nothing
                        End If
                        If Not currentCell.Row.Update() Then
                            Return Nothing
                        End If

                        If templateAddRowHandled Then
                            currentCell.Row.ParentCollection.AddTemplateAddRowToDataList(True)
                        Else
                            currentCell.Band.InternalAddNew()
                        End If

                        Return Me.ActiveCell
                    End If
                End If
            End If
        End If

        Return nextCell
    End Function

#End Region ' GetNextCell

#Region "GetAboveBelowCell"

    ''' <summary>
    ''' Returns the cell above or below currentCell, or Nothing. Row-layout bands walk columns
    ''' by their vertical layout order. Cards step through their own cells, and other rows keep
    ''' the same column.
    ''' </summary>
    Friend Function GetAboveBelowCell(
        ByVal down As Boolean,
        ByVal currentRow As UltraGridRow,
        ByVal currentCell As UltraGridCell,
        ByVal shiftKeyDown As Boolean,
        ByVal ctlKeyDown As Boolean,
        ByVal spanBands As Boolean,
        ByVal spanRows As Boolean,
        ByVal spanParents As Boolean,
        ByVal [select] As Boolean) As UltraGridCell

        Dim belowCell As UltraGridCell = Nothing
        Dim nextRow As UltraGridRow = Nothing
        Dim nav As NavigateType

        If down Then
            nav = NavigateType.Below
        Else
            nav = NavigateType.Above
        End If

        ' if next row is a card, then snaking thru cells should move thru the
        ' column chooser cells
        '
        If currentRow IsNot Nothing AndAlso currentRow.IsCard Then
            snaking = True
        ElseIf Not ctlKeyDown OrElse Not shiftKeyDown Then
            snaking = False
        End If

        If currentCell.Band.UseRowLayoutResolved Then
            If currentCell Is Nothing Then
                Return Nothing
            End If

            Dim nextRowInternal As UltraGridRow = If(currentRow, currentCell.Row)
            While nextRowInternal IsNot Nothing

                Dim colHeaders As HeadersCollection = currentCell.Band.LayoutOrderedVisibleColumnHeadersVertical

                If colHeaders Is Nothing Then
                    Return Nothing
                End If

                Dim foundCurrentCell As Boolean = False
                Dim reversed As Boolean = (down = False)

                ' Walks the headers forward for down and backward for up. Example: with 4
                ' headers, up visits 3, 2, 1, 0.
                For i As Integer = If(reversed, colHeaders.Count - 1, 0) To If(reversed, 0, colHeaders.Count - 1) Step If(reversed, -1, 1)
                    Dim col As UltraGridColumn = colHeaders(i).GetFirstVisibleCol(False)

                    If col Is Nothing Then
                        Continue For
                    End If

                    ' In the starting row, only columns after the current cell's column, in
                    ' walking order, are candidates. In any later row every column is a
                    ' candidate from the start.
                    If foundCurrentCell OrElse nextRowInternal IsNot currentCell.Row Then
                        If col IsNot Nothing Then
                            ' When extending the selection, only consider the columns
                            ' that lie beyond the current cell's column.
                            ' 
                            If [select] Then
                                ' With Shift held in the same row, only columns strictly below
                                ' (down) or above (up) the current one by OriginY are kept. In
                                ' other rows, columns to the left (down) or right (up) of the
                                ' current OriginX are skipped.
                                If shiftKeyDown AndAlso nextRowInternal Is currentCell.Row Then
                                    If reversed Then
                                        If col.RowLayoutColumnInfo.OriginYResolved >= currentCell.Column.RowLayoutColumnInfo.OriginYResolved Then
                                            Continue For
                                        End If
                                    Else
                                        If col.RowLayoutColumnInfo.OriginYResolved <= currentCell.Column.RowLayoutColumnInfo.OriginYResolved Then
                                            Continue For
                                        End If
                                    End If
                                ElseIf shiftKeyDown Then
                                    If reversed Then
                                        If col.RowLayoutColumnInfo.OriginXResolved > currentCell.Column.RowLayoutColumnInfo.OriginXResolved Then
                                            Continue For
                                        End If
                                    Else
                                        If col.RowLayoutColumnInfo.OriginXResolved < currentCell.Column.RowLayoutColumnInfo.OriginXResolved Then
                                            Continue For
                                        End If
                                    End If
                                End If
                            End If

                            belowCell = nextRowInternal.Cells(col)

                            ' The strategy is looked up for the current cell and asked about
                            ' the candidate. Without a grid, any candidate is accepted.
                            Dim selectionStrategy As ISelectionStrategy = If(Me.m_grid IsNot Nothing,
                                DirectCast(Me.m_grid, ISelectionManager).GetSelectionStrategy(currentCell),
                                Nothing)

                            If selectionStrategy Is Nothing OrElse
                                selectionStrategy.CanItemBeNavigatedTo(belowCell, shiftKeyDown, ctlKeyDown) Then
                                Return belowCell
                            End If
                        End If
                    ElseIf col Is currentCell.Column Then
                        foundCurrentCell = True
                    End If
                Next

                ' After a row's columns run out, the walk continues in the next or previous
                ' row. When no row is left, the search ends with Nothing.
                nextRowInternal = Me.GetRelatedVisibleRow(nextRowInternal, nav, spanBands, spanParents, False)

            End While

            Return Nothing
        End If

        ' In card view, up and down step through the cells of one card in order. Span and tab
        ' flags are passed as False so GetNextCell neither leaves the card nor converts an add
        ' row.
        If currentRow IsNot Nothing AndAlso currentRow.IsCard Then
            ' get the next cell, pivot to a new row as required
            ' 
            Do
                ' get the next cell using the simple version of GetNextCell
                ' without the span parameters, so that rows are not pivoted here
                '
                belowCell = Me.GetNextCell(down, currentRow, currentCell,
                    shiftKeyDown, ctlKeyDown,
                    False, False, False,
                    [select], False)

                ' if there is a next cell, then set it as the active cell
                ' 
                If belowCell IsNot Nothing Then
                    Return belowCell
                End If

                ' if we are at the boundary of the last/first card in a band, then
                ' pivot to the next card
                ' 
                nextRow = GetRelatedVisibleRow(currentRow, nav, spanBands, spanParents, False)

                If nextRow IsNot Nothing Then
                    currentRow = nextRow

                    ' get the col
                    ' 
                    Dim newCol As UltraGridColumn

                    ' Entering a new card downward starts at its first visible column in the
                    ' active column region. Entering upward starts at its last.
                    If down Then
                        newCol = currentRow.Band.GetFirstVisibleCol(Me.ActiveColScrollRegion, False)
                    Else
                        newCol = currentRow.Band.GetLastVisibleCol(Me.ActiveColScrollRegion, False)
                    End If

                    If newCol IsNot Nothing Then
                        belowCell = currentRow.Cells(newCol)
                    Else
                        ' When the band has no visible column, the first cell of the row is
                        ' used.
                        belowCell = currentRow.Cells(0)
                    End If

                    currentCell = belowCell

                    ' if the cell is not disabled and can be navigated to then we are done
                    ' 
                    If belowCell IsNot Nothing AndAlso Not belowCell.IsDisabled AndAlso
                        DirectCast(m_grid, ISelectionManager).GetSelectionStrategy(belowCell).CanItemBeNavigatedTo(belowCell, shiftKeyDown, ctlKeyDown) Then
                        Exit Do
                    End If
                Else
                    ' if there is no next row then we are done
                    ' 
                    belowCell = Nothing
                    Exit Do
                End If
            Loop While belowCell IsNot Nothing
        Else
            ' get the next cell, pivot to a new row as required
            ' 
            Do
                ' get the next row
                ' 
                nextRow = GetRelatedVisibleRow(currentRow, nav, spanBands, spanParents, False)

                ' if there is a next row, then set up stuff
                ' 
                If nextRow IsNot Nothing Then
                    If m_grid.ActiveRowScrollRegion.GetPivotItem() Is Nothing OrElse
                        nextRow Is m_grid.ActiveRowScrollRegion.GetPivotItem().GetRow() Then
                        snaking = False
                    End If

                    currentRow = nextRow
                    belowCell = currentRow.Cells(currentCell.Column)

                    ' if the cell is not disabled and can be navigated to then we are done
                    ' 
                    If belowCell IsNot Nothing AndAlso Not belowCell.IsDisabled AndAlso
                        DirectCast(m_grid, ISelectionManager).GetSelectionStrategy(belowCell).CanItemBeNavigatedTo(belowCell, shiftKeyDown, ctlKeyDown) Then
                        Exit Do
                    End If
                Else
                    ' if there is no next row then we are done
                    ' 
                    belowCell = Nothing
                    Exit Do
                End If
            Loop While belowCell IsNot Nothing
        End If

        Return belowCell
    End Function

#End Region ' GetAboveBelowCell

#Region "GetNextRow"

    ''' <summary>
    ''' Returns the next row in navType's direction, passing over disabled rows and rows the
    ''' selection strategy won't navigate to, or Nothing when none is left.
    ''' </summary>
    Friend Function GetNextRow(ByVal navType As NavigateType,
        ByVal currentRow As UltraGridRow,
        ByVal shiftKeyDown As Boolean,
        ByVal ctlKeyDown As Boolean,
        ByVal spanBands As Boolean,
        ByVal spanParents As Boolean,
        ByVal [select] As Boolean) As UltraGridRow

#Region "Look for Next Row"

        ' look for next row. If not found then we are done
        '
        Dim nextRow As UltraGridRow = Nothing
        Do
            nextRow = GetRelatedVisibleRow(currentRow, navType, spanBands, spanParents, False)

            If nextRow IsNot Nothing Then
                If currentRow IsNot Nothing AndAlso currentRow.IsCard Then
                    snaking = True
                ElseIf m_grid.ActiveRowScrollRegion.GetPivotItem() Is Nothing OrElse
                    nextRow Is m_grid.ActiveRowScrollRegion.GetPivotItem().GetRow() Then
                    snaking = False
                ElseIf currentRow Is m_grid.ActiveRowScrollRegion.GetPivotItem().GetRow() Then
                    snaking = True
                End If

                currentRow = nextRow
            End If
        Loop While nextRow IsNot Nothing AndAlso (currentRow.IsDisabled OrElse
            Not DirectCast(m_grid, ISelectionManager).GetSelectionStrategy(nextRow).CanItemBeNavigatedTo(currentRow,
            shiftKeyDown,
            ctlKeyDown))

#End Region ' Look for Next Row

        Return nextRow
    End Function

#End Region ' GetNextRow

#Region "GetFirstCellInRow"

    ''' <summary>
    ''' Returns the first or last navigable cell of activeRow, scanning forward from the first
    ''' column or backward from the last. Returns Nothing when the band has no visible column.
    ''' </summary>
    Friend Function GetFirstCellInRow(ByVal first As Boolean,
        ByVal activeRow As UltraGridRow,
        ByVal activeCell As UltraGridCell,
        ByVal shiftKeyDown As Boolean,
        ByVal ctlKeyDown As Boolean) As UltraGridCell

#Region "Look For First/Last Cell In Active Row"
        Dim newCell As UltraGridCell = Nothing

        ' determine navigate parameter
        ' 
        Dim navType As NavigateType

        ' boolean flag used to loop when finding the next cell
        '
        Dim checkNext As Boolean

        If first Then
            navType = NavigateType.First
            checkNext = True
        Else
            navType = NavigateType.Last
            checkNext = False
        End If

        ' look for first col in the active row. This is the first
        ' cell that will be valid to set as the active cell.
        '
        Dim firstCol As UltraGridColumn = Nothing
        firstCol = activeRow.Band.GetRelatedVisibleCol(activeCell.Column, navType, False)

        If firstCol Is Nothing Then
            Return newCell
        End If

        ' if there's a col then we begin looking for a new cell. This
        ' should always be valid since the col method checks for 
        ' hidden cols
        '
        newCell = activeRow.Cells(firstCol)

        ' until we find a valid newCell or until we roll back to the 
        ' original CurrentCell, keep on looking
        ' 
        ' Sometimes an infinite loop occurs here if the row is disabled
        ' and if all cells are disabled or unwriteable,
        ' hence if we roll over to the originating active cell
        ' then don't look for another next cell
        '
        While newCell IsNot Nothing AndAlso
            (newCell.IsDisabled OrElse
            Not DirectCast(m_grid, ISelectionManager).GetSelectionStrategy(newCell).CanItemBeNavigatedTo(newCell,
            shiftKeyDown,
            ctlKeyDown)) AndAlso
            newCell IsNot activeCell  ' but not the same cell

            newCell = Me.GetNextCell(checkNext,
                activeRow,
                newCell,
                shiftKeyDown,
                ctlKeyDown,
                False,
                False,
                False)
        End While
#End Region ' Look For First/Last Cell In Active Row

        Return newCell
    End Function

#End Region ' GetFirstCellInRow

#Region "GetFirstCellInBand"

    ''' <summary>
    ''' Returns a cell in the current column of the first or last sibling row, template add row
    ''' included. When that cell can't be taken, it scans on in the direction given by first.
    ''' </summary>
    Friend Function GetFirstCellInBand(ByVal first As Boolean,
        ByVal activeRow As UltraGridRow,
        ByVal activeCell As UltraGridCell,
        ByVal shiftKeyDown As Boolean,
        ByVal ctlKeyDown As Boolean) As UltraGridCell

#Region "Look For First/Last Cell In Active Band"
        Dim newCell As UltraGridCell = Nothing
        Dim newRow As UltraGridRow = Nothing

        Dim hasSiblings As Boolean = False

        If first Then
            hasSiblings = activeRow.HasPrevSibling(False, IncludeRowTypes.TemplateAddRow)
            If hasSiblings Then
                newRow = activeRow.GetSibling(SiblingRow.First, False, False, IncludeRowTypes.TemplateAddRow)
            Else
                newRow = activeRow
            End If
        Else
            hasSiblings = activeRow.HasNextSibling(False, IncludeRowTypes.TemplateAddRow)
            If hasSiblings Then
                newRow = activeRow.GetSibling(SiblingRow.Last, False, False, IncludeRowTypes.TemplateAddRow)
            Else
                newRow = activeRow
            End If
        End If

        newCell = newRow.Cells(activeCell.Column)
        ' until we find a valid newCell or until we roll back to the 
        ' original CurrentCell, keep on looking
        ' 
        ' Sometimes an infinite loop occurs here if the row is disabled
        ' and if all cells are disabled or unwriteable,
        ' hence if we roll over to the originating active cell
        ' then don't look for another next cell
        '
        While newCell IsNot Nothing AndAlso
            (newCell.IsDisabled OrElse
            Not DirectCast(m_grid, ISelectionManager).GetSelectionStrategy(newCell).CanItemBeNavigatedTo(newCell,
            shiftKeyDown,
            ctlKeyDown)) AndAlso
            newCell IsNot activeCell  ' but not the same cell

            newCell = Me.GetNextCell(first,
                newRow,
                newCell,
                shiftKeyDown,
                ctlKeyDown,
                False,
                False,
                False)
        End While
#End Region ' Look For First/Last Cell In Active Band

        Return newCell
    End Function

#End Region ' GetFirstCellInBand

#Region "GetFirstCellInGrid"

    ''' <summary>
    ''' Returns the first or last navigable cell in the whole grid, checked with no modifier
    ''' keys. The last row comes from the view style, so without one the result is Nothing.
    ''' </summary>
    Friend Function GetFirstCellInGrid(ByVal first As Boolean, ByVal activeCell As UltraGridCell) As UltraGridCell
        Dim newCell As UltraGridCell = Nothing
        Dim row As UltraGridRow = Nothing
        Dim col As UltraGridColumn = Nothing

        If first Then
            row = m_grid.GetRow(ChildRow.First)
            ' The column is chosen from the starting row before group-by rows are passed over,
            ' and is then used on whichever data row is reached.
            col = row.Band.GetFirstVisibleCol(Nothing, False)
        Else
            Dim ls As ViewStyleBase = Me.m_viewStyleImpl

            If ls Is Nothing Then
                Return Nothing
            End If

            row = ls.LastRow

            col = row.Band.GetLastVisibleCol(Nothing, False)
        End If

        ' find the first/last visible row in the grid
        '
        While TypeOf row Is UltraGridGroupByRow
            If first Then
                row = row.GetNextVisibleRow()
            Else
                row = row.GetPrevVisibleRow()
            End If
        End While

        If row Is Nothing Then
            Return Nothing
        End If

        newCell = row.Cells(col)

        ' until we find a valid newCell or until we roll back to the 
        ' original CurrentCell, keep on looking
        ' 
        ' Sometimes an infinite loop occurs here if the row is disabled
        ' and if all cells are disabled or unwriteable,
        ' hence if we roll over to the originating active cell
        ' then don't look for another next cell
        '
        While newCell IsNot Nothing AndAlso
            (newCell.IsDisabled OrElse
            Not DirectCast(m_grid, ISelectionManager).GetSelectionStrategy(newCell).CanItemBeNavigatedTo(newCell, False, False)) AndAlso
            newCell IsNot activeCell  ' but not the same cell
            newCell = GetNextCell(first, row, newCell, False, False, False, False, False)
        End While

        Return newCell
    End Function

#End Region ' GetFirstCellInGrid

#Region "GetFirstRowInBand"
    ''' <summary>
    ''' Returns the first or last navigable row among activeRow's siblings. From the first
    ''' sibling it scans forward, from the last backward, and it stops if it reaches activeRow
    ''' again.
    ''' </summary>
    Friend Function GetFirstRowInBand(ByVal first As Boolean,
        ByVal activeRow As UltraGridRow,
        ByVal shiftKeyDown As Boolean,
        ByVal ctlKeyDown As Boolean) As UltraGridRow

#Region "Look For First/Last Cell In Active Band"
        Dim newRow As UltraGridRow = Nothing
        Dim hasSiblings As Boolean = False
        Dim navParam As NavigateType

        If first Then
            navParam = NavigateType.Next
            hasSiblings = activeRow.HasPrevSibling(False, IncludeRowTypes.TemplateAddRow)
            If hasSiblings Then
                newRow = activeRow.GetSibling(SiblingRow.First, False, False, IncludeRowTypes.TemplateAddRow)
            Else
                newRow = activeRow
            End If
        Else
            navParam = NavigateType.Prev
            hasSiblings = activeRow.HasNextSibling(False, IncludeRowTypes.TemplateAddRow)
            If hasSiblings Then
                newRow = activeRow.GetSibling(SiblingRow.Last, False, False, IncludeRowTypes.TemplateAddRow)
            Else
                newRow = activeRow
            End If
        End If

        ' until we find a valid newRow or until we roll back to the 
        ' original CurrentRow, keep on looking
        ' 
        ' Sometimes an infinite loop occurs here if the row is disabled
        ' and if all cells are disabled or unwriteable,
        ' hence if we roll over to the originating active row
        ' then don't look for another next row
        '
        While newRow IsNot Nothing AndAlso
            (newRow.IsDisabled OrElse
            Not DirectCast(m_grid, ISelectionManager).GetSelectionStrategy(newRow).CanItemBeNavigatedTo(newRow,
            shiftKeyDown,
            ctlKeyDown)) AndAlso
            newRow IsNot activeRow  ' but not the same row

            ' Use the simple GetNextRow method instead of the recursive GetNextCell method.
            '
            newRow = Me.GetNextRow(navParam,
                newRow,
                shiftKeyDown,
                ctlKeyDown,
                False,
                False,
                False)
        End While
#End Region ' Look For First/Last Cell In Active Band

        Return newRow
    End Function

#End Region ' GetFirstRowInBand

#Region "GetFirstOrLastRowInGrid"

    ''' <summary>
    ''' The first row is the first visible row of the root collection. The last row comes from
    ''' the view style and is Nothing without one.
    ''' </summary>
    Friend Function GetFirstOrLastRowInGrid(ByVal first As Boolean) As UltraGridRow
        Dim newRow As UltraGridRow = Nothing
        If first Then
            newRow = m_grid.Rows.GetFirstVisibleRow()
        Else
            Dim ls As ViewStyleBase = Me.m_viewStyleImpl

            If ls Is Nothing Then
                Return Nothing
            End If
            newRow = ls.LastRow
        End If

        Return newRow
    End Function

#End Region ' GetFirstOrLastRowInGrid

#Region "GetRelatedVisibleRow"

    ''' <summary>
    ''' Returns the row reached from row in navType's direction, skipping hidden rows. spanBands
    ''' lets the walk enter child rows and climb to parent rows. spanParents lets it cross into
    ''' sibling collections under other parents. Returns Nothing when there is no such row or no
    ''' view style.
    ''' </summary>
    Friend Function GetRelatedVisibleRow(ByVal row As UltraGridRow,
        ByVal navType As NavigateType,
        ByVal spanBands As Boolean,
        ByVal spanParents As Boolean,
        ByVal includeNonActivateable As Boolean) As UltraGridRow

        Dim relatedRow As UltraGridRow = Nothing

        ' if in card-view mode, start with the rows collection objects
        '
        If row.IsCard Then
            relatedRow = row.ParentCollection.GetRelatedVisibleCard(row, navType,
                includeNonActivateable)

            ' if no related visible card, and we are not spanning bands or parents,
            ' then we are done
            ' 
            If relatedRow IsNot Nothing Then
                Return relatedRow
            ElseIf Not spanParents AndAlso Not spanBands Then
                Return Nothing
            End If
        End If

        Dim ls As ViewStyleBase = Me.m_viewStyleImpl

        If ls Is Nothing Then
            Return Nothing
        End If

        ' take care of navType = NavigateType.Above or Below when the
        ' ViewStyle does not support multiple row tiers.
        ' Turn the navType into NavigateType.Prev or NavigateType.Next depending on the situation.
        '
        If navType = NavigateType.Above OrElse navType = NavigateType.Below Then
            If False = ls.HasMultiRowTiers Then
                If navType = NavigateType.Above Then
                    navType = NavigateType.Prev
                Else
                    navType = NavigateType.Next
                End If
            End If
        End If

        Do
            Select Case navType
                Case NavigateType.Above
                    Dim hasSibling As Boolean = False
                    hasSibling = row.HasPrevSibling(spanBands, False, IncludeRowTypes.TemplateAddRow)
                    If hasSibling Then
                        relatedRow = row.GetSibling(SiblingRow.Previous, spanBands, False, IncludeRowTypes.TemplateAddRow)
                    ElseIf spanParents Then
                        Dim result As UltraGridRow = Nothing
                        result = row.GetCrossParentSibling(True, spanBands)
                        If result IsNot Nothing Then
                            relatedRow = result
                        End If
                    End If

                Case NavigateType.Below
                    Dim hasNextSibling As Boolean = False
                    hasNextSibling = row.HasNextSibling(spanBands, False, IncludeRowTypes.TemplateAddRow)
                    If hasNextSibling Then
                        relatedRow = row.GetSibling(SiblingRow.Next, spanBands, False, IncludeRowTypes.TemplateAddRow)
                    ElseIf spanParents Then
                        Dim result As UltraGridRow = Nothing
                        result = row.GetCrossParentSibling(False, spanBands)
                        If result IsNot Nothing Then
                            relatedRow = result
                        End If
                    End If

                Case NavigateType.Next
                    If spanBands Then
                        ' look for first child if row is expanded
                        ' 
                        If row.IsExpanded Then
                            relatedRow = row.GetChild(ChildRow.First, Nothing, IncludeRowTypes.TemplateAddRow)
                        End If
                    End If
                    If relatedRow Is Nothing Then
                        Dim hasNextSiblilng As Boolean = False
                        hasNextSiblilng = row.HasNextSibling(spanBands, False, IncludeRowTypes.TemplateAddRow)
                        If hasNextSiblilng Then
                            relatedRow = row.GetSibling(SiblingRow.Next, spanBands, False, IncludeRowTypes.TemplateAddRow)
                        ElseIf spanParents Then
                            ' look for next sibling of parent
                            '
                            If spanBands Then
                                ' walk up the parents until one has a next sibling
                                ' 
                                Dim parentRelatedRow As UltraGridRow = row.ParentRow
                                While parentRelatedRow IsNot Nothing
                                    relatedRow = parentRelatedRow.GetSibling(SiblingRow.Next, spanBands, False, IncludeRowTypes.TemplateAddRow)
                                    If relatedRow IsNot Nothing Then
                                        Exit While
                                    End If
                                    parentRelatedRow = parentRelatedRow.ParentRow
                                End While
                            Else ' for spanRows 
                                Dim result As UltraGridRow = Nothing
                                result = row.GetCrossParentSibling(False, spanBands)
                                If result IsNot Nothing Then
                                    relatedRow = result
                                End If
                            End If
                        End If
                    End If

                Case NavigateType.Prev
                    Dim hasPrevSibling As Boolean = False
                    hasPrevSibling = row.HasPrevSibling(spanBands, False, IncludeRowTypes.TemplateAddRow)
                    If hasPrevSibling Then
                        ' look for prev sibling
                        ' 
                        Dim prevSiblingRow As UltraGridRow = Nothing
                        prevSiblingRow = row.GetSibling(SiblingRow.Previous, spanBands, False, IncludeRowTypes.TemplateAddRow)

                        If spanBands Then
                            If prevSiblingRow IsNot Nothing Then
                                ' Going back onto an expanded sibling lands on its last
                                ' descendant, so backward order mirrors forward order through
                                ' child rows.
                                If prevSiblingRow.IsExpanded Then
                                    relatedRow = ls.GetLastDescendantRow(prevSiblingRow)
                                End If

                                If relatedRow Is Nothing Then
                                    relatedRow = prevSiblingRow
                                End If
                            End If
                        Else
                            relatedRow = prevSiblingRow
                        End If
                    ElseIf Not spanBands Then
                        ' look for parent's prev sibling
                        '
                        If spanParents Then
                            Dim result As UltraGridRow = Nothing
                            result = row.GetCrossParentSibling(True, spanBands)
                            If result IsNot Nothing Then
                                relatedRow = result
                            End If
                        End If
                    End If

                    ' if spanning bands, and there's no prev sibling row,
                    ' look for direct parent
                    '
                    If spanBands AndAlso relatedRow Is Nothing Then
                        relatedRow = row.ParentRow
                    End If

                Case NavigateType.First
                    relatedRow = m_grid.GetRow(ChildRow.First)

                ' The last row of the grid is the deepest last descendant of the last
                ' top-level row, or that row itself when it has none.
                Case NavigateType.Last
                    ' the final row is the last descendant of the last row
                    ' 
                    Dim lastRow As UltraGridRow = Nothing
                    lastRow = m_grid.GetRow(ChildRow.Last)
                    If lastRow IsNot Nothing Then
                        relatedRow = ls.GetLastDescendantRow(lastRow)
                        ' if the last descendant row is null then that means the
                        ' last row is directly the last visible row.
                        '
                        If relatedRow Is Nothing Then
                            relatedRow = lastRow
                        End If
                    End If
            End Select

            ' If the row is hidden, then find the next/prev row from it and newly
            ' assigned relatedRow and set it to row and iterate none the less.
            '
            If relatedRow IsNot Nothing AndAlso relatedRow.HiddenResolved Then
                row = relatedRow
                relatedRow = Nothing

                ' A hidden row becomes the new starting point, and First and Last turn into
                ' Next and Prev. Otherwise the next pass would ask the grid for the same first
                ' or last row again and loop forever on the same hidden row.
                If NavigateType.First = navType Then
                    navType = NavigateType.Next
                ElseIf NavigateType.Last = navType Then
                    navType = NavigateType.Prev
                End If
            Else
                Exit Do
            End If
        Loop

        Return relatedRow
    End Function

#End Region ' GetRelatedVisibleRow

#Region "DeleteSelectedRows"

    ' overload for backward compatability
    Friend Sub DeleteSelectedRows(ByVal checkAllowDeleteProp As Boolean)
        Me.DeleteSelectedRows(checkAllowDeleteProp, True)
    End Sub

    ' overload that allows clients to specify the prompt.
    '
    Friend Sub DeleteSelectedRows(ByVal checkAllowDeleteProp As Boolean, ByVal displayPrompt As Boolean)
        Dim gridControl As UltraGrid = TryCast(Me.Grid, UltraGrid)

        If gridControl Is Nothing Then
            Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LE_NotSupportedException_180"))
        End If

        ' get the selected object
        '
        Dim gridSelected As Selected = gridControl.Selected

        If gridSelected Is Nothing Then
            Return
        End If

        ' get the selected rows collection
        '
        Dim selectedRows As SelectedRowsCollection = gridSelected.Rows

        If selectedRows Is Nothing OrElse selectedRows.Count < 1 Then
            Return
        End If

        Dim row As UltraGridRow = selectedRows(0)

        ' group by rows don't have a band
        '
        If TypeOf row Is UltraGridGroupByRow Then
            Return
        End If

        ' if necessary, check the allow delete property of the row's band
        '
        If checkAllowDeleteProp Then
            If selectedRows(0) Is Nothing OrElse Not selectedRows(0).Band.AllowDelete Then
                Return
            End If
        End If

        Me.InternalDeleteRowsHelper(selectedRows, displayPrompt)
    End Sub

    ''' <summary>
    ''' Fires BeforeRowsDeleted, which can cancel. It then optionally confirms, deletes each
    ''' row, clears the selection, fires AfterRowsDeleted and marks the display dirty.
    ''' </summary>
    Friend Sub InternalDeleteRowsHelper(ByVal Rows As SelectedRowsCollection, ByVal displayPrompt As Boolean)
        If Rows.Count < 1 Then
            Return
        End If

        Dim gridControl As UltraGrid = TryCast(Me.Grid, UltraGrid)

        If gridControl Is Nothing Then
            Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LE_NotSupportedException_180"))
        End If

        ' create a rows array
        Dim rowArray As UltraGridRow() = New UltraGridRow(Rows.Count - 1) {}
        Dim i As Integer = 0

        For i = 0 To Rows.Count - 1
            rowArray(i) = Rows(i)
        Next

        ' fire BeforeRowsDeleted event
        '
        Dim beforeDeleteArgs As New BeforeRowsDeletedEventArgs(rowArray, displayPrompt)
        gridControl.FireEvent(GridEventIds.BeforeRowsDeleted, beforeDeleteArgs)

        If beforeDeleteArgs.Cancel Then
            Return
        End If

        ' display a prompt
        '
        If beforeDeleteArgs.DisplayPromptMsg Then
            Dim result As System.Windows.Forms.DialogResult

            Dim promptMsg As String

            ' The message counts the selected collection, not the filtered array, so Nothing
            ' entries are still counted in the prompt.
            If Rows.Count > 1 Then
                promptMsg = Infragistics.Shared.SR.GetString("DeleteMultipleRowsPrompt", Rows.Count)
            Else
                promptMsg = Infragistics.Shared.SR.GetString("DeleteSingleRowPrompt")
            End If

            result = MessageBox.Show(promptMsg, Infragistics.Shared.SR.GetString("DeleteRowsMessageTitle"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)

            If result <> System.Windows.Forms.DialogResult.Yes Then
                Return
            End If
        End If

        Dim sortedRows As New ArrayList(rowArray.Length)

        ' Nothing entries are dropped before sorting, so the comparer only ever sees rows.
        For i = 0 To rowArray.Length - 1
            If rowArray(i) IsNot Nothing Then
                sortedRows.Add(rowArray(i))
            End If
        Next

        ' The rows are sorted by list index so the reverse loop below can delete from the
        ' highest index down. Example: with indexes 2, 5 and 7, deleting 7 first leaves 2 and
        ' 5 where they were.
        sortedRows.Sort(New UltraGridLayout.ListIndexComparer())

        ' start with the last row so that deleting rows doesn't shift the
        ' ones not yet deleted
        '
        For i = sortedRows.Count - 1 To 0 Step -1
            Dim rowToDelete As UltraGridRow = CType(sortedRows(i), UltraGridRow)

            ' A row that fails to delete is reported as a data error, and the loop goes on
            ' with the remaining rows. AfterRowsDeleted and the selection clear still happen
            ' after partial failures.
            Try
                rowToDelete.DeleteHelper()
            Catch exc As Exception
                Dim row As UltraGridRow = CType(sortedRows(i), UltraGridRow)
                Dim dataError As New DataErrorInfo(
                    exc, Nothing, row, Nothing, DataErrorSource.RowDelete,
                    Infragistics.Shared.SR.GetString("DataErrorDeleteRowUnableToDelete", exc.Message))
                Dim errorGrid As UltraGrid = TryCast(Me.Grid, UltraGrid)
                If errorGrid IsNot Nothing Then
                    errorGrid.InternalHandleDataError(dataError)
                End If
            End Try
        Next

        ' The selection is cleared only after every row has been tried, because the rows were
        ' read from it.
        gridControl.ClearAllSelected()

        gridControl.FireEvent(GridEventIds.AfterRowsDeleted, Nothing)

        ' refresh visible rows
        '
        Me.RowScrollRegions.DirtyAllVisibleRows(False)
        Me.DirtyGridElement()
    End Sub

#End Region ' DeleteSelectedRows

#Region "GetFormRect"

    ''' <summary>
    ''' Returns the containing form's area relative to the grid. Without a form, the parent
    ''' container's area is used instead.
    ''' </summary>
    Friend Function GetFormRect() As System.Drawing.Rectangle
        ' get the form
        '
        ' Accessing the FindForm method can throw in some hosting scenarios,
        ' so wrap the FindForm call in a try-catch.
        '
        Dim parentForm As System.Windows.Forms.Form = Nothing
        Try
            parentForm = Me.Grid.FindForm()
        Catch ex As Exception
            ' Ignore the exception.
        End Try

        If parentForm Is Nothing Then
            Return Me.ContainerRect
        End If

        Return Me.GetExternalWindowRect(parentForm)
    End Function

#End Region ' GetFormRect

#Region "Form"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Friend ReadOnly Property Form() As System.Windows.Forms.Form
        Get
            If Me.m_grid Is Nothing Then
                Return Nothing
            End If

            ' Accessing the FindForm method can throw in some hosting scenarios,
            ' so wrap the FindForm call in a try-catch.
            '
            Try
                Return Me.Grid.FindForm()
            Catch ex As Exception
                ' Ignore the exception.
            End Try

            Return Nothing
        End Get
    End Property

#End Region ' Form

#Region "GetExternalWindowRect"

    ''' <summary>
    ''' Returns the external control's client area in coordinates relative to the grid's client
    ''' origin on screen. Example: grid at screen (100, 50), form client at (80, 30) gives X =
    ''' -20, Y = -20. With no control, the grid's own screen rectangle is returned unchanged.
    ''' </summary>
    Friend Function GetExternalWindowRect(ByVal externalControl As System.Windows.Forms.Control) As System.Drawing.Rectangle
        Dim translatedClientRect As System.Drawing.Rectangle = Rectangle.Empty
        Dim clientRect As Rectangle = Rectangle.Empty

        translatedClientRect = Me.m_grid.RectangleToScreen(Me.m_grid.ClientRectangle)

        If externalControl Is Nothing Then
            Return translatedClientRect
        End If

        clientRect = externalControl.RectangleToScreen(externalControl.ClientRectangle)

        clientRect.X -= translatedClientRect.X
        clientRect.Y -= translatedClientRect.Y

        Return clientRect
    End Function

#End Region ' GetExternalWindowRect

#Region "ContainerRect"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Friend ReadOnly Property ContainerRect() As Rectangle
        Get
            Try
                ' If reading the parent's rectangle throws, the grid's own client rectangle
                ' stands in for it.
                Return Me.GetExternalWindowRect(Me.Grid.Parent)
            Catch
                Return Me.ClientRect
            End Try
        End Get
    End Property

#End Region ' ContainerRect

#Region "ActivateNextRegion, ActivatePreviousRegion"

    Friend Sub ActivateNextRegion()
        Dim activeColRgn As ColScrollRegion = m_grid.ActiveColScrollRegion
        Dim activeRowRgn As RowScrollRegion = m_grid.ActiveRowScrollRegion

        If activeColRgn Is Nothing OrElse activeRowRgn Is Nothing OrElse
            Me.m_grid Is Nothing Then
            Return
        End If

        ' Column regions are tried first. Going past the last one moves to the next row
        ' region, and the column search starts over from Nothing.
        Dim nextColRgn As ColScrollRegion = Me.m_colScrollRegions.GetNextVisibleRegion(activeColRgn, False)

        ' if nothing next in the col scroll regions, see if there's 
        ' a next row scroll region
        '
        If nextColRgn Is Nothing Then
            Dim newRowRgn As RowScrollRegion = m_rowScrollRegions.GetNextVisibleRegion(activeRowRgn, True)
            If newRowRgn IsNot Nothing AndAlso newRowRgn IsNot activeRowRgn Then
                m_grid.ActiveRowScrollRegion = newRowRgn
            End If
            nextColRgn = m_colScrollRegions.GetNextVisibleRegion(Nothing, False)
        End If

        ' make sure the region passed back is not the same one as was 
        ' passed in to the collections GetNext/PreviousVisibleRegion method
        ' 
        If nextColRgn IsNot Nothing AndAlso nextColRgn IsNot activeColRgn Then
            m_grid.ActiveColScrollRegion = nextColRgn
        End If
    End Sub

    Friend Sub ActivatePreviousRegion()
        Dim activeColRgn As ColScrollRegion = m_grid.ActiveColScrollRegion
        Dim activeRowRgn As RowScrollRegion = m_grid.ActiveRowScrollRegion

        If activeColRgn Is Nothing OrElse activeRowRgn Is Nothing OrElse
            Me.m_grid Is Nothing Then
            Return
        End If

        ' Mirror of ActivateNextRegion. Going before the first column region moves to the
        ' previous row region, and the column search starts over from Nothing.
        Dim nextColRgn As ColScrollRegion = Me.m_colScrollRegions.GetPreviousVisibleRegion(activeColRgn, False)

        ' if nothing previous in the col scroll regions, see if there's 
        ' a previous row scroll region
        '
        If nextColRgn Is Nothing Then
            Dim newRowRgn As RowScrollRegion = m_rowScrollRegions.GetPreviousVisibleRegion(activeRowRgn, True)
            If newRowRgn IsNot Nothing AndAlso newRowRgn IsNot activeRowRgn Then
                m_grid.ActiveRowScrollRegion = newRowRgn
            End If
            nextColRgn = m_colScrollRegions.GetPreviousVisibleRegion(Nothing, False)
        End If

        ' make sure the region passed back is not the same one as was 
        ' passed in to the collections GetNext/PreviousVisibleRegion method
        ' 
        If nextColRgn IsNot Nothing AndAlso nextColRgn IsNot activeColRgn Then
            m_grid.ActiveColScrollRegion = nextColRgn
        End If
    End Sub

#End Region ' ActivateNextRegion, ActivatePreviousRegion

#Region "GettingFirstCell"

    Friend ReadOnly Property GettingFirstCell() As Boolean
        Get
            Return Me.m_gettingFirstCell
        End Get
    End Property

#End Region ' GettingFirstCell

#Region "TogglingByKybd"

    Friend ReadOnly Property TogglingByKybd() As Boolean
        Get
            Return Me.m_togglingByKybd
        End Get
    End Property

#End Region ' TogglingByKybd

End Class
