#Region "Namespace Imports"

Imports System
Imports System.Collections
Imports System.ComponentModel
Imports Infragistics.Shared
Imports System.Drawing
Imports Infragistics.Win.Layout
Imports Infragistics.Win

#End Region

Partial Public Class UltraGridColumn
    Inherits KeyedSubObjectBase

#Region "Private Vars"

    Private _tempSortIndicator As SortIndicator

    Private _tempIsGroupByColumn As Boolean
    Private _allowGroupBy As DefaultableBoolean

#End Region '    Private Vars

#Region "Extender properties"

#Region "AllowGroupBy"

    <LocalizedDescription("LD_AppearanceCache_P_AllowGroupBy"), _
    LocalizedCategoryAttribute("LC_Behavior")> _
    Public Property AllowGroupBy() As DefaultableBoolean
        Get
            ' If allowGroupBy not set return the Band.AllowGroupBy setting
            '
            If _allowGroupBy = DefaultableBoolean.Default Then
                Return Me.Band.AllowGroupByResolved
            End If

            Return _allowGroupBy
        End Get
        Set(ByVal Value As DefaultableBoolean)
            ' Setting the current value skips validation and sends no notification.
            If Value <> Me._allowGroupBy Then
                If Not System.Enum.IsDefined(GetType(DefaultableBoolean), Value) Then
                    Throw New ArgumentException(SR.GetString("LE_ArgumentException_98"))
                End If

                Me._allowGroupBy = Value
                MyBase.NotifyPropChange(PropertyIds.AllowGroupBy, Nothing)
            End If
        End Set
    End Property

#End Region 'AllowGroupBy

#Region "IsGroupByColumn"

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    Browsable(False)> _
    Public ReadOnly Property IsGroupByColumn() As Boolean
        Get
            Return Me._isGroupByColumn
        End Get
    End Property

    ''' <summary>
    ''' Does nothing, and sends no notification, when the status already matches. Grouping keeps
    ''' the current direction unless it is None or Disabled, in which case it uses Ascending.
    ''' Ungrouping only removes the column from the sorted columns.
    ''' </summary>
    Friend Sub SetGroupByColumnStatus(ByVal groupedBy As Boolean)
        If groupedBy <> Me._isGroupByColumn Then
            Dim sortDirection As SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending

            If Infragistics.Win.UltraWinGrid.SortIndicator.None <> Me.SortIndicator AndAlso _
                Infragistics.Win.UltraWinGrid.SortIndicator.Disabled <> Me.SortIndicator Then
                sortDirection = Me.SortIndicator
            End If

            ' A Disabled indicator is cleared to None before the column is handed to the band
            ' as a sorted column.
            If Infragistics.Win.UltraWinGrid.SortIndicator.Disabled = Me._sortIndicator Then
                Me._sortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.None
            End If

            If groupedBy Then
                Me.Band.SetSortedColumn(Me, sortDirection, True, False)
            ElseIf Me.Band.HasSortedColumns AndAlso Me.Band.SortedColumns.Count > 0 Then
                ' Any failure while removing the column from the sorted columns is swallowed,
                ' so the notification below still fires.
                Try
                    Dim sortedIndex As Integer = Me.Band.SortedColumns.GetColumnIndex(Me)
                    If sortedIndex >= 0 Then
                        Me.Band.SortedColumns.Remove(sortedIndex)
                    End If
                Catch
                End Try
            End If

            MyBase.NotifyPropChange(PropertyIds.IsGroupByColumn, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Toggles this column's sort direction. BeforeSortChange can cancel it, and
    ''' AfterSortChange fires only after the sorted columns and grid element are refreshed. When
    ''' the grid is not an UltraGrid, no events fire and the toggle always happens.
    ''' </summary>
    Friend Sub ClickGroupByButton()
        Dim grid As UltraGrid = TryCast(Me.Band.Layout.Grid, UltraGrid)

        If grid IsNot Nothing Then
            ' Temporarily flip the sort indicator so the event handlers see the new direction.
            Dim oldSortIndicator As SortIndicator = Me._sortIndicator

            ' Only Ascending toggles to Descending. Descending, None and any other value all
            ' become Ascending, both in this preview and in the real toggle below.
            If Infragistics.Win.UltraWinGrid.SortIndicator.Ascending = Me.SortIndicator Then
                Me._sortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Descending
            Else
                Me._sortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending
            End If

            Dim e As New BeforeSortChangeEventArgs(Me.Band, Me.Band.SortedColumns)
            grid.FireEvent(GridEventIds.BeforeSortChange, e)

            ' The real value must be restored before the Cancel check, not only on cancel. The
            ' toggle below reads Me.SortIndicator again, so if the flipped value were left in
            ' place it would be flipped straight back to the old direction.
            Me._sortIndicator = oldSortIndicator

            If e.Cancel Then
                Exit Sub
            End If
        End If

        If Infragistics.Win.UltraWinGrid.SortIndicator.Ascending = Me.SortIndicator Then
            Me.InternalSetSortIndicator(Infragistics.Win.UltraWinGrid.SortIndicator.Descending)
        Else
            Me.InternalSetSortIndicator(Infragistics.Win.UltraWinGrid.SortIndicator.Ascending)
        End If

        ' The sorted columns must learn of the change and the grid element must be dirtied
        ' before AfterSortChange, so handlers see the new order.
        Me.Band.SortedColumns.OnSortChanged()
        Me._band.Layout.DirtyGridElement()

        If grid IsNot Nothing Then
            Dim args As New BandEventArgs(Me.Band)
            grid.FireEvent(GridEventIds.AfterSortChange, args)
        End If
    End Sub

    Friend Property TempIsGroupByColumn() As Boolean
        Get
            Return Me._tempIsGroupByColumn
        End Get
        Set(ByVal value As Boolean)
            Me._tempIsGroupByColumn = value
        End Set
    End Property

    ' This is not a serialized property. We have to end up
    ' with code that causes the sorted indicator to be deserialized
    ' in the proper state.
    '
    Protected Function ShouldSerializeIsGroupByColumn() As Boolean
        ' Serialized only while grouped.
        Return Me.IsGroupByColumn
    End Function

    <EditorBrowsable(EditorBrowsableState.Advanced)> _
    Public Sub ResetIsGroupByColumn()
        Me.SetGroupByColumnStatus(False)
    End Sub

    Friend Sub InternalSetIsGroupByColumn(ByVal val As Boolean)
        ' The fixed-header verify version is bumped only on a real change, and only when the
        ' column has a band.
        If Me._isGroupByColumn <> val Then
            Me._isGroupByColumn = val

            If Me.Band IsNot Nothing Then
                Me.Band.BumpFixedHeadersVerifyVersion()
            End If
        End If
    End Sub
#End Region 'IsGroupByColumn

    Protected Function ShouldSerializeAllowGroupBy() As Boolean
        ' Serialized only when set explicitly.
        Return Not (Me._allowGroupBy = DefaultableBoolean.Default)
    End Function

    <EditorBrowsable(EditorBrowsableState.Advanced)> _
    Public Sub ResetAllowGroupBy()
        ' Goes through the setter, so resetting from a non-default value sends a change
        ' notification.
        Me.AllowGroupBy = DefaultableBoolean.Default
    End Sub

#End Region 'Extender properties


    Friend ReadOnly Property IsSwappingAllowed() As Boolean
        Get
            Dim allowSwapping As AllowColSwapping = Me.Band.AllowColSwappingResolved

            ' Every value except NotAllowed, WithinGroup included, counts as allowed.
            If AllowColSwapping.NotAllowed <> allowSwapping Then
                Return True
            End If

            Return False
        End Get
    End Property

    Friend Sub CreateSwapList(ByVal swapDropDown As ValueList)
        Dim columns As ColumnsCollection = Me.Band.Columns

        If Nothing IsNot columns Then
            Dim colScrollRegion As ColScrollRegion = Nothing

            If Nothing IsNot Me.Band AndAlso Nothing IsNot Me.Band.Layout Then
                colScrollRegion = Me.Band.Layout.ActiveColScrollRegion
            End If

            ' Instead of manually adding swap fix/unfix drop items,
            ' call AddSwapDropdownFixUnfixItem method. This will take care of
            ' caching the SwapDropDownItem.
            '
            Me.Band.AddSwapDropdownFixUnfixItem(swapDropDown, Me.Header)

            Dim i As Integer
            For i = 0 To columns.Count - 1
                Dim col As UltraGridColumn = columns(i)
                ' This column, chaptered columns and hidden columns are never offered.
                If col IsNot Me AndAlso Not col.IsChaptered AndAlso Not col.Hidden Then

                    Dim currentAllowSwapping As AllowColSwapping = Me.Band.AllowColSwappingResolved

                    ' Fixed-header rules apply only when there is an active col scroll region
                    ' and the band allows fixed headers there.
                    If Nothing IsNot colScrollRegion AndAlso Me.Band.AreFixedHeadersAllowed(colScrollRegion) Then
                        If Nothing IsNot Me.Group OrElse Nothing IsNot col.Group Then
                            ' A column in a group can only be swapped with a column in another group.
                            If Nothing Is Me.Group OrElse Nothing Is col.Group Then
                                Continue For
                            End If

                            ' Columns on opposite sides of the fixed boundary are offered only
                            ' when both groups show a fixed header indicator. Columns on the
                            ' same side need both groups to agree on whether they show one.
                            If Me.Band.IsHeaderFixed(colScrollRegion, Me.Header) <> Me.Band.IsHeaderFixed(colScrollRegion, col.Header) Then
                                If FixedHeaderIndicator.None = Me.Group.Header.FixedHeaderIndicatorResolved OrElse FixedHeaderIndicator.None = col.Group.Header.FixedHeaderIndicatorResolved Then
                                    Continue For
                                End If
                            ElseIf (FixedHeaderIndicator.None = Me.Group.Header.FixedHeaderIndicatorResolved) <> (FixedHeaderIndicator.None = col.Group.Header.FixedHeaderIndicatorResolved) Then
                                Continue For
                            End If
                        ElseIf Me.Band.IsHeaderFixed(colScrollRegion, Me.Header) <> Me.Band.IsHeaderFixed(colScrollRegion, col.Header) AndAlso _
                            (FixedHeaderIndicator.None = Me.Header.FixedHeaderIndicatorResolved OrElse FixedHeaderIndicator.None = col.Header.FixedHeaderIndicatorResolved) Then
                            Continue For
                        End If
                    End If

                    If AllowColSwapping.WithinGroup = currentAllowSwapping Then
                        ' Can only swap with cols that belong to the same
                        ' group as this one
                        '
                        If Me.Group Is col.Group Then
                            ' Items are keyed by the column object, with the caption as
                            ' display text.
                            swapDropDown.ValueListItems.Add(col, col.Header.Caption)
                        End If
                    Else
                        ' Can swap with all other columns!
                        '
                        swapDropDown.ValueListItems.Add(col, col.Header.Caption)
                    End If
                End If
            Next
        End If
    End Sub

    Friend Sub AdjustForRowBorders(ByRef rect As Rectangle)
        Dim borderStyle As UIElementBorderStyle = Me.Band.BorderStyleRowResolved
        Dim borderThickness As Integer = Me.Layout.GetBorderThickness(borderStyle)

        If borderThickness < 1 Then
            Exit Sub
        End If

        ' Get maximum horizontal (vert. and horizontal) and vertical thickness allowed 
        Dim horizontalThickness As Integer = ((rect.Width \ 2) - (1 + borderThickness))
        Dim verticalThickness As Integer = ((rect.Height \ 2) - (1 + borderThickness))

        ' apply restraint to borderThickness
        Dim newVertThickness As Integer = System.Math.Max(0, System.Math.Min(borderThickness, verticalThickness))
        Dim newHorizThickness As Integer = System.Math.Max(0, System.Math.Min(borderThickness, horizontalThickness))

        ' adjust rect for any row border
        rect.Offset(0, newVertThickness)
        rect.Height = rect.Height - newVertThickness

        ' if only a veritcal line or constrained to nothing then return
        If newHorizThickness < 1 Then
            Exit Sub
        End If

        ' adjust rect for any col border
        If Me.FirstItem Then
            ' if the selector column don't adjust for the left border
            If (Not Me.Layout.CanMergeAdjacentBorders(Me._band.BorderStyleRowResolved)) OrElse (Me._band.RowSelectorExtent < 1) Then
                rect.X += newHorizThickness
                rect.Width -= newHorizThickness
            End If
        End If

        If Me.LastItem Then
            rect.Width -= newHorizThickness
        End If

    End Sub

    Friend Sub AdjustForCellLevel(ByRef rect As Rectangle, ByVal row As UltraGridRow)
        Dim rectBottom As Integer = rect.Bottom

        Dim iDisplayLevel As Integer = Me.GetDisplayLevel()

        rect.Offset(0, row.GetLevelOffset(iDisplayLevel, True))
        ' The original bottom is an upper bound, so the level height never pushes the cell
        ' past the rectangle.
        rect.Height = Math.Min(rectBottom - rect.Top, row.GetLevelHeight(iDisplayLevel))
    End Sub

    Friend Sub AdjustForCellSpacing(ByRef rect As Rectangle)
        Dim cellSpacing As Integer = _band.CellSpacingResolved

        If cellSpacing < 1 Then
            Exit Sub
        End If

        Dim borderThickness As Integer = Me.Layout.GetBorderThickness(_band.Layout.BorderStyle)

        ' Get maximum horizontal (vert. and horizontal) and vertical thickness allowed 
        Dim horizontalThickness As Integer = ((rect.Width \ 2) - (1 + borderThickness))
        Dim verticalThickness As Integer = ((rect.Height \ 2) - (1 + borderThickness))

        ' apply restraint to cellSpacing
        Dim newVertThickness As Integer = Math.Max(0, Math.Min(cellSpacing, verticalThickness))
        Dim newHorizThickness As Integer = Math.Max(0, Math.Min(cellSpacing, horizontalThickness))

        ' Inflate with negative amounts shrinks every side, so width drops by twice
        ' newHorizThickness.
        rect.Inflate(-newHorizThickness, -newVertThickness)
    End Sub ' AdjustForCellSpacing


    Protected Function GetMinWidth() As Integer
        If Me.minWidth > 0 Then
            Return Me.minWidth
        End If

        Dim defaultWidth As Integer = 0

        Select Case GetStyleResolved(Nothing)
            Case ColumnStyle.EditButton, _
                 ColumnStyle.CheckBox, _
                 ColumnStyle.TriStateCheckBox, _
                 ColumnStyle.DropDown, _
                 ColumnStyle.DropDownList, _
                 ColumnStyle.DropDownValidate, _
                 ColumnStyle.DropDownCalendar
                ' Styles that show a button or check box get at least a scroll-bar width, so
                ' the control fits.
                defaultWidth = System.Windows.Forms.SystemInformation.VerticalScrollBarWidth
                Exit Select
            Case Else
                defaultWidth = 8
                Exit Select
        End Select

        ' minWidth is not positive here, so this returns defaultWidth.
        Return Math.Max(Me.minWidth, defaultWidth)
    End Function

    Public Sub PerformAutoResize(ByVal nRows As Integer)
        ' Public callers must pass a positive count, so they cannot reach the 0 and -1
        ' meanings used internally.
        If nRows <= 0 Then
            Throw New ArgumentOutOfRangeException("nRows", nRows, SR.GetString("LER_ArgumentException_3"))
        End If

        Me.PerformAutoResizeHelper(Nothing, nRows)
    End Sub

    ' Added an overload that takes in the rows parameter which specifies the rows whose cells
    ' to consider when performing autoresizing. This is useful sometimes when performing
    ' multi-cell operations. For example, performing autosizing on only the cells in the
    ' selected rows, etc...
    '
    Friend Sub PerformAutoResize(ByVal rows As RowsCollection, ByVal nRows As Integer)
        If nRows <= 0 Then
            Throw New ArgumentOutOfRangeException("nRows", nRows, SR.GetString("LER_ArgumentException_3"))
        End If

        Me.PerformAutoResizeHelper(rows, nRows)
    End Sub

    ' Added an overload that takes in the autoSizeType parameter which specifies which
    ' rows to consider when performing autosizing.
    '
    Public Sub PerformAutoResize(ByVal autoSizeType As PerformAutoSizeType)
        ' AllRowsInBand is passed as count 0. Every other type is passed as -1, which measures
        ' visible rows only.
        Me.PerformAutoResizeHelper(Nothing, If(PerformAutoSizeType.AllRowsInBand = autoSizeType, 0, -1))
    End Sub


    Public Sub PerformAutoResize()
        Me.PerformAutoResize(PerformAutoSizeType.VisibleRows)
    End Sub

    ' CalculateAutoResizeWidth methods let the user obtain the auto resized
    ' width without actually applying it to the column width.
    ' 

#Region "CalculateAutoResizeWidth"

    Public Function CalculateAutoResizeWidth(ByVal autoSizeType As PerformAutoSizeType, ByVal includeHeader As Boolean) As Integer

        ' None with a header measures the header alone. None without a header returns the
        ' current Width without measuring.
        If PerformAutoSizeType.None = autoSizeType Then
            If includeHeader Then
                Return Me.PerformAutoResizeHelper(Nothing, 0, False, True, False)
            Else
                Return Me.Width
            End If
        End If

        Return Me.PerformAutoResizeHelper(Nothing, If(PerformAutoSizeType.AllRowsInBand = autoSizeType, 0, -1), False, includeHeader, True)
    End Function

    Public Function CalculateAutoResizeWidth(ByVal nRows As Integer, ByVal includeHeader As Boolean) As Integer
        If nRows <= 0 Then
            Throw New ArgumentOutOfRangeException("nRows", nRows, SR.GetString("LER_ArgumentException_3"))
        End If

        Return Me.PerformAutoResizeHelper(Nothing, nRows, False, includeHeader, False)
    End Function

#End Region ' CalculateAutoResizeWidth

#Region "PerformAutoResizeHelper"

    Friend Sub PerformAutoResizeHelper(ByVal rows As RowsCollection, ByVal nRows As Integer)
        Me.PerformAutoResizeHelper(rows, nRows, True, True, True)
    End Sub

    Friend Function PerformAutoResizeHelper(ByVal rows As RowsCollection, ByVal nRows As Integer, _
        ByVal applyWidth As Boolean, ByVal includeHeader As Boolean, ByVal includeCells As Boolean) As Integer

        ' If nothing to do then return.
        ' 
        If Me.Disposed OrElse Nothing Is Me._band OrElse Nothing Is Me.Layout OrElse _
            Me.Layout.Disposed OrElse Nothing Is Me.Layout.Grid Then
            Return 0
        End If

        ' Initialize the variables and get the text width.
        '
        ' We should be performing auto-resize based on the column width of the
        ' active col scroll region. Also in a group, wouldn't make sense to consider
        ' every column in the group so we just can use the active col scroll region
        ' width to calculate col width against.
        '
        Dim colWidth As Integer = Math.Max(10000, Me.Layout.ActiveColScrollRegion.ClippedExtent)

        ' Only call the CalculateHeaderTextWidth if includeHeader is true.
        ' 
        Dim headerTextWidth As Integer = If(includeHeader, Me.CalculateHeaderTextWidth(colWidth), 0)

        Dim widestWidth As Integer = If(includeCells, Me.CalculateMaxCellTextWidth(colWidth, rows, nRows), 0)

        ' If the column has a button then we need to allow space for it.
        '
        If ColumnStyle.EditButton = Me.Style Then
            widestWidth += System.Windows.Forms.SystemInformation.VerticalScrollBarWidth
        End If

        widestWidth = System.Math.Max(headerTextWidth, widestWidth)

        ' With applyWidth False, Width and the row-layout sizes are left untouched.
        If Not applyWidth Then
            Return widestWidth
        End If

        Me.Width = widestWidth

        ' Update the PreferredLabelSize of the rowlayout info to make sure it reflects
        ' the col and cell visual sizes.
        ' 
        If Me.Band.UseRowLayoutResolved Then
            ' Read back from Width after the assignment, so the preferred sizes follow the
            ' value the property now holds.
            Dim oldWidth As Integer = Me.Width

            Dim rowLayoutInfo As RowLayoutColumnInfo = Me.RowLayoutColumnInfo

            If includeCells Then
                ' Preferred sizes are only ever raised, never shrunk, by auto-sizing.
                If rowLayoutInfo.PreferredCellSize.Width < oldWidth Then
                    rowLayoutInfo.PreferredCellSize = New Size(oldWidth, rowLayoutInfo.PreferredCellSize.Height)
                End If
            End If

            If includeHeader Then
                If rowLayoutInfo.PreferredLabelSize.Width < oldWidth Then
                    rowLayoutInfo.PreferredLabelSize = New Size(oldWidth, rowLayoutInfo.PreferredLabelSize.Height)
                End If
            End If
        End If

        Return widestWidth
    End Function

#End Region ' PerformAutoResizeHelper

#Region "CalculateHeaderTextWidth"

    Friend Function CalculateHeaderTextWidth(ByVal maxColWidth As Integer) As Integer
        Dim graphics As Graphics = DrawUtility.GetCachedGraphics(Me.Layout.Grid)

        ' Apply the header's appearance to the stack var since the control's
        ' resolve methods apply the stack var to the default params.
        Dim headerAppearance As New AppearanceData()
        Me.Header.ResolveAppearance(headerAppearance)
        Dim font As Font = Me.Layout.Grid.Font
        Dim newFont As Font = Nothing
        If headerAppearance.HasFontData Then
            newFont = headerAppearance.CreateFont(font)

            If Not newFont Is Nothing Then
                font = newFont
            End If
        End If

        ' Take into account the border thickness as it may be needed based on the appearance
        ' settings.
        ' 
        Dim headerBorderStyle As UIElementBorderStyle = Me._band.BorderStyleHeaderResolved
        Dim borderThickness As Integer = Me.Layout.GetBorderThickness(headerBorderStyle)

        Dim headerTextWidth As Integer = System.Drawing.Size.Ceiling(graphics.MeasureString(Header.Caption, font, maxColWidth)).Width
        ' Worked example: a caption 60 wide with border 1 gives 62, before indicator and
        ' button widths are added.
        headerTextWidth += 2 * borderThickness

        ' If the column is sorted then make room for the sort indicator while performing sizing
        '
        If _band.HasSortedColumns AndAlso _band.SortedColumns.Exists(Key) Then
            ' SortIndicatorSize is the size of the triangle plus a margin.
            headerTextWidth += SortIndicatorUIElement.SORTIND_WIDTH + 2
        End If

        ' Make room for the swapping button
        '
        If Not Header Is Nothing Then
            If Header.AllowSwapping Then
                headerTextWidth += SwapButtonUIElement.SWAP_DROPDOWN_BUTTON_WIDTH
            End If

            If Not Header Is Nothing AndAlso Header.AllowRowFiltering Then
                headerTextWidth += FilterDropDownButtonUIElement.FILTER_DROPDOWN_BUTTON_WIDTH
            End If

            ' Support for header summaries
            '
            If Header.AllowRowSummaries Then
                headerTextWidth += RowSummariesButtonUIElement.ROW_SUMMARIES_BUTTON_WIDTH
            End If

            ' Add width for fixed header indicator
            '
            If Band.UseFixedHeaders AndAlso (FixedHeaderIndicator.None <> Header.FixedHeaderIndicatorResolved) Then
                headerTextWidth += FixedHeaderIndicatorUIElement.FIXED_HEADER_INDICATOR_BUTTON_WIDTH
            End If
        End If

        ' Only the font created from the appearance is disposed. The grid's own font is shared
        ' and must stay alive.
        If newFont IsNot Nothing Then
            newFont.Dispose()
        End If

        DrawUtility.ReleaseCachedGraphics(graphics)

        Return headerTextWidth
    End Function

#End Region ' CalculateHeaderTextWidth

#Region "CalculateCellTextWidth"

    Private Function CalculateCellTextWidth(ByVal row As UltraGridRow, ByVal gr As Graphics, ByVal stringFormat As StringFormat, ByVal maxColWidth As Integer) As Integer
        ' Group-by rows and rows of other bands add no width.
        If TypeOf row Is UltraGridGroupByRow Then
            Return 0
        End If

        If row.Band IsNot Me.Band Then
            Return 0
        End If

        ' Initialize the variables
        '
        Dim cellTextWidth As Integer = 0

        ' Get the editor.
        Dim editor As EmbeddableEditorBase = GetEditor(row)

        If Nothing Is editor Then
            ' Get the cell's value to be displayed.
            Dim cellPadding As Integer = _band.CellPaddingResolved
            Dim font As Font = Me.Layout.Grid.Font
            Dim newFont As Font = Nothing

            Dim cellText As String = GetCellText(row)

            Dim resolvedAppearance As New AppearanceData()

            row.ResolveCellAppearance(Me, resolvedAppearance)

            If resolvedAppearance.HasFontData Then
                newFont = resolvedAppearance.CreateFont(font)
                If Not newFont Is Nothing Then
                    font = newFont
                End If
            End If

            ' Get the cell text width.
            '
            ' Add the cell's padding since it will give us a better idea of the text's width. Without
            ' this, column widths aren't auto sized to be enough to display the whole cell text. 
            ' 
            cellTextWidth = 2 * cellPadding + System.Drawing.Size.Ceiling(gr.MeasureString(cellText, font, maxColWidth, stringFormat)).Width

            ' If the cell has an appearance with an image then we need to reserve space for it.
            '
            If Not resolvedAppearance.Image Is Nothing AndAlso resolvedAppearance.ImageHAlign <> HAlign.Center Then
                ' Get the image rect
                '
                Dim iconRect As New Rectangle()
                row.GetCellRect(Me, iconRect, resolvedAppearance)

                ' Since the images are drawn as squares add the image width which is the
                ' same as height.
                '
                cellTextWidth += iconRect.Height
            End If

            If newFont IsNot Nothing Then
                newFont.Dispose()
            End If
            newFont = Nothing
        Else
            ' Get the preferred size from the editor.
            cellTextWidth = editor.GetSize(Me.EditorOwnerInfo, row, False, True, False).Width
        End If

        Return cellTextWidth
    End Function

#End Region ' CalculateCellTextWidth

#Region "CalculateMaxCellTextWidth"

    Friend Function CalculateMaxCellTextWidth(ByVal maxColWidth As Integer, ByVal rows As RowsCollection, ByVal nRows As Integer) As Integer
        ' Enable cached graphics which will speed up drawing.
        '
        DrawUtility.BeginGraphicsCaching()

        Dim gr As Graphics = Nothing
        Dim widestWidth As Integer = 0

        Try
            gr = DrawUtility.GetCachedGraphics(Me.Layout.Grid)

            Dim font As Font = Me.Layout.Grid.Font

            ' We need to check if the formattedText will need to be splitted due to
            ' carriage returns or newline characters in the text, so we can't use the
            ' NoWordWrap flag here.
            Dim flags As StringFormatFlags = CType(0, StringFormatFlags)

            ' If the column is marked as a multiline we don't want to set the
            ' NoWrap in the stringFormat for if we do, the calculations will be
            ' wrong and the columns will be too big
            '
            ' Use the column's IsCellMultiline property which takes into consideration
            ' all the factors including use of button or edit button.
            If Not IsCellMultiLine Then
                flags = StringFormatFlags.NoWrap
            End If

            Dim stringFormat As New StringFormat(flags)

            ' Get  the cell text width.
            '
            Dim cellSpacing As Integer = _band.CellSpacingResolved
            Dim borderThickness As Integer = Me.Layout.GetBorderThickness(_band.BorderStyleCellResolved)
            ' Worked example: maxColWidth 10000, spacing 2, border 1 gives 10000 - 2 - 2 =
            ' 9996. The same spacing and border are added back after measuring, and the
            ' result is capped at maxColWidth.
            Dim maxWidth As Integer = maxColWidth - cellSpacing - 2 * borderThickness
            Dim i As Integer

            ' A negative count means only rows currently visible in the row scroll regions are
            ' measured. A count of zero or more is handed to the traversal callback instead.
            If nRows < 0 Then
                For i = 0 To Me.Layout.RowScrollRegions.Count - 1
                    Dim rowScrollRegion As RowScrollRegion = Me.Layout.RowScrollRegions(i)

                    Dim j As Integer
                    For j = 0 To rowScrollRegion.VisibleRows.Count - 1
                        widestWidth = Math.Max(widestWidth, CalculateCellTextWidth(rowScrollRegion.VisibleRows(j).Row, gr, stringFormat, maxWidth))

                        ' Exit For leaves only this region's loop. Later regions are still
                        ' measured, but they cannot lower the clamped value.
                        If widestWidth > maxWidth Then
                            widestWidth = maxWidth
                            Exit For

                        End If

                    Next j
                Next i

                ' We need to always impose the maxColWidth. Because the widestWidth is cell's text width,
                ' we need to add back the spacing and borderThickness before imposing the constraint.
                ' 
                widestWidth = Math.Min(maxColWidth, widestWidth + cellSpacing + 2 * borderThickness)
            Else
                Dim autoResize As New TraverseRowsCallback(Me, gr, stringFormat, nRows, maxWidth)
                If Not rows Is Nothing Then
                    rows.InternalTraverseRowsHelper(Me.Band, autoResize, True)
                Else
                    Me.Layout.Rows.InternalTraverseRowsHelper(Me.Band, autoResize, True)
                End If

                ' See above comments.
                '
                widestWidth = Math.Min(maxColWidth, autoResize.width + cellSpacing + 2 * borderThickness)
            End If

            If Not stringFormat Is Nothing Then
                stringFormat.Dispose()
            End If
            stringFormat = Nothing
        Finally
            If Not gr Is Nothing Then
                DrawUtility.ReleaseCachedGraphics(gr)
            End If
            gr = Nothing

            ' Reset the graphics cache to false so the graphics calls are
            ' not speed up again
            '
            DrawUtility.EndGraphicsCaching()
        End Try

        Return widestWidth
    End Function

#End Region ' CalculateMaxCellWidth

#Region "ShouldCellValueBeDisplayedInCard"
    Friend Function ShouldCellValueBeDisplayedInCard(ByVal row As UltraGridRow) As Boolean

        If Not row Is Nothing AndAlso row.IsCardStyleCompressed Then
            Return Not row.IsCardCompressed
        End If

        ' Compressed card rows show a cell only when the card is expanded. Every style except
        ' VariableHeight shows all cells.
        If CardStyle.VariableHeight <> Me.Band.CardSettings.StyleResolved Then
            Return True
        End If

        If row Is Nothing Then
            Return False
        End If

        ' In variable-height cards, Nothing, DBNull, whitespace-only strings, numeric zero and
        ' Char.MinValue are hidden.
        Dim cellValue As Object = row.GetCellValue(Me)

        If Nothing Is cellValue OrElse TypeOf cellValue Is DBNull Then
            Return False
        ElseIf TypeOf cellValue Is String Then
            Return CType(cellValue, String).Trim.Length > 0
        ElseIf TypeOf cellValue Is Integer Then
            Return CType(cellValue, Integer) <> 0
        ElseIf TypeOf cellValue Is UInteger Then
            Return CType(cellValue, UInteger) <> 0
        ElseIf TypeOf cellValue Is Int16 Then
            Return CType(cellValue, Int16) <> 0
        ElseIf TypeOf cellValue Is UInt16 Then
            Return CType(cellValue, UInt16) <> 0
        ElseIf TypeOf cellValue Is Int64 Then
            Return CType(cellValue, Int64) <> 0
        ElseIf TypeOf cellValue Is UInt64 Then
            Return CType(cellValue, UInt64) <> 0
        ElseIf TypeOf cellValue Is Decimal Then
            Return CType(cellValue, Decimal) <> Decimal.Zero
        ElseIf TypeOf cellValue Is Single Then
            Return CType(cellValue, Single) <> 0
        ElseIf TypeOf cellValue Is Double Then
            Return CType(cellValue, Double) <> 0
        ElseIf TypeOf cellValue Is Byte Then
            Return CType(cellValue, Byte) <> 0
        ElseIf TypeOf cellValue Is SByte Then
            Return CType(cellValue, SByte) <> 0
        ElseIf TypeOf cellValue Is Char Then
            Return CType(cellValue, Char) <> Char.MinValue
        Else
            Try
                Return cellValue.ToString.Trim.Length > 0
            Catch
                ' A value whose ToString throws is treated as empty and hidden.
                Return False
            End Try
        End If

    End Function
#End Region

#Region "GetFormattedCellValue"
    Friend Function GetCellText(ByVal row As UltraGridRow) As String

        ' A null row gives String.Empty.
        If row Is Nothing Then
            Return String.Empty
        End If

        Dim dataValue As Object = row.GetCellValue(Me)
        Dim cellDisplayText As String = Nothing

        Dim editor As EmbeddableEditorBase = GetEditor(row)

        If Not editor Is Nothing Then
            cellDisplayText = editor.DataValueToText(dataValue, Me.EditorOwnerInfo, row)
        End If

        ' An editor returning Nothing falls back to column formatting. An editor returning any
        ' string, even an empty one, keeps that text.
        If cellDisplayText Is Nothing Then
            cellDisplayText = If(dataValue Is Nothing, Nothing, FormatDisplayText(dataValue))
        End If

        ' A Nothing value shows NullTextResolved. A DBNull value is not Nothing, so it is
        ' formatted instead.
        Return If(cellDisplayText Is Nothing, Me.NullTextResolved, cellDisplayText)
    End Function

    Private ReadOnly Property IsDataFormattingStipulated() As Boolean
        Get
            If Not formatInfo Is Nothing Then
                Return True
            ElseIf format Is Nothing Then
                Return False
            Else
                Return 0 < format.Length
            End If
        End Get
    End Property

    Private Function FormatDisplayText(ByVal dataValue As Object) As String

        Try
            ' With no format string and no provider, ToString is used, except for DateTime,
            ' which always goes through the short date pattern below.
            If (format Is Nothing OrElse format.Length < 1) AndAlso formatInfo Is Nothing AndAlso Not Object.ReferenceEquals(dataValue.GetType(), GetType(System.DateTime)) Then
                Return dataValue.ToString()
            End If

            ' Types are matched exactly by reference. Derived types, and enums other than
            ' DayOfWeek, fall through to plain ToString.
            If Object.ReferenceEquals(dataValue.GetType(), GetType(System.String)) Then
                If formatInfo IsNot Nothing Then
                    Return CStr(dataValue).ToString(formatInfo)
                Else
                    Return TryCast(dataValue, String)
                End If
            ElseIf Object.ReferenceEquals(dataValue.GetType(), GetType(System.Int32)) Then
                Return CInt(dataValue).ToString(format, formatInfo)
            ElseIf Object.ReferenceEquals(dataValue.GetType(), GetType(System.DateTime)) Then
                If format Is Nothing OrElse format.Length < 1 Then
                    ' Without a CultureInfo provider, the current culture's short date pattern
                    ' is used, while formatInfo is still passed to ToString.
                    Dim ci As System.Globalization.CultureInfo = TryCast(formatInfo, System.Globalization.CultureInfo)
                    If ci Is Nothing Then
                        ci = System.Globalization.CultureInfo.CurrentCulture
                    End If
                    Return CDate(dataValue).ToString(ci.DateTimeFormat.ShortDatePattern, formatInfo)
                Else
                    Return CDate(dataValue).ToString(format, formatInfo)
                End If
            ElseIf Object.ReferenceEquals(dataValue.GetType(), GetType(System.DayOfWeek)) Then
                Return CType(dataValue, [Enum]).ToString(format, formatInfo)
            ElseIf Object.ReferenceEquals(dataValue.GetType(), GetType(System.UInt32)) Then
                Return CUInt(dataValue).ToString(format, formatInfo)
            ElseIf Object.ReferenceEquals(dataValue.GetType(), GetType(System.Int64)) Then
                Return CLng(dataValue).ToString(format, formatInfo)
            ElseIf Object.ReferenceEquals(dataValue.GetType(), GetType(System.UInt64)) Then
                Return CULng(dataValue).ToString(format, formatInfo)
            ElseIf Object.ReferenceEquals(dataValue.GetType(), GetType(System.Int16)) Then
                Return CShort(dataValue).ToString(format, formatInfo)
            ElseIf Object.ReferenceEquals(dataValue.GetType(), GetType(System.UInt16)) Then
                Return CUShort(dataValue).ToString(format, formatInfo)
            ElseIf Object.ReferenceEquals(dataValue.GetType(), GetType(System.Double)) Then
                Return CDbl(dataValue).ToString(format, formatInfo)
            ElseIf Object.ReferenceEquals(dataValue.GetType(), GetType(System.Single)) Then
                Return CSng(dataValue).ToString(format, formatInfo)
            ElseIf Object.ReferenceEquals(dataValue.GetType(), GetType(System.Decimal)) Then
                Return CDec(dataValue).ToString(format, formatInfo)
            ElseIf Object.ReferenceEquals(dataValue.GetType(), GetType(System.Byte)) Then
                Return CByte(dataValue).ToString(format, formatInfo)
            ElseIf Object.ReferenceEquals(dataValue.GetType(), GetType(System.SByte)) Then
                Return CSByte(dataValue).ToString(format, formatInfo)
            ElseIf Object.ReferenceEquals(dataValue.GetType(), GetType(System.Guid)) Then
                Return CType(dataValue, System.Guid).ToString(format, formatInfo)
            ElseIf GetType(System.Drawing.Color) Is dataValue.GetType() Then
                Return dataValue.ToString()
            ElseIf GetType(System.Boolean) Is dataValue.GetType() Then
                ' Boolean ignores the format string; Color ignores both format and provider.
                Return CBool(dataValue).ToString(formatInfo)
            End If
        Catch
        End Try
        ' Reached when no branch matched or formatting threw. dataValue is never Nothing here,
        ' because GetCellText checks it first.
        Return dataValue.ToString()
    End Function

#End Region 'Cell Formatting


    Friend Function GetDefaultHorizontalTextAlignment(ByVal row As UltraGridRow) As HAlign
        ' If there is a value list then use the text halign so the drawing produced
        ' by the designer and the run time drawing is the same.
        ' 
        Dim valueList As IValueList = Me.GetValueList(row)

        ' Numeric alignment applies only without a value list. Types not listed here align
        ' left.
        If valueList Is Nothing Then
            Select Case Me.DataType
                Case GetType(Decimal), GetType(Double), GetType(Short), _
                     GetType(Integer), GetType(Long), GetType(Single), _
                     GetType(Single), GetType(SByte)

                    Return HAlign.Right
            End Select
        End If

        Return HAlign.Left
    End Function

    Friend Function ShouldBtnElementSpaceBeReserved(ByVal row As UltraGridRow, ByRef appResolved As AppearanceData, ByVal rowScrollRegion As RowScrollRegion, ByVal colScrollRegion As ColScrollRegion) As Boolean

        If Not Me.IsColumnStyleEditButton(row) Then
            Return False
        End If

        ' A shown button always reserves space. A hidden one still reserves space for centred
        ' or right-aligned text, or for multiline cells.
        If Me.ShouldBtnElementBeCreated(row, rowScrollRegion, colScrollRegion) Then
            Return True
        End If

        ' Take into account the current halign.
        ' 
        Dim textHAlign As HAlign = appResolved.TextHAlign

        If HAlign.Default = textHAlign Then
            textHAlign = Me.GetDefaultHorizontalTextAlignment(row)
        End If

        Select Case textHAlign
            Case HAlign.Center, HAlign.Right
                Return True

            Case Else
                Return Me.IsCellMultiLine

        End Select

    End Function


    Friend Function IsCursorOverCell(ByVal row As UltraGridRow) As Boolean
        Return Me.IsCursorOverCell(row, Nothing, Nothing)
    End Function

    Friend Function IsCursorOverCell(ByVal row As UltraGridRow, ByVal rowScrollRegion As RowScrollRegion, ByVal colScrollRegion As ColScrollRegion) As Boolean

        Dim pt As Point = System.Windows.Forms.Cursor.Position
        pt = Me.Layout.Grid.PointToClient(pt)

        ' Null regions default to the active row and col scroll regions.
        If Nothing Is rowScrollRegion Then
            rowScrollRegion = Me.Layout.ActiveRowScrollRegion
        End If

        If Nothing Is colScrollRegion Then
            colScrollRegion = Me.Layout.ActiveColScrollRegion
        End If

        ' look for the cell element under pt
        '
        Dim gridBagLayoutUIElement As UIElement = Me.Layout.GetUIElement(False, False)

        ' check GridBagLayoutElement is visible
        '
        If Not (gridBagLayoutUIElement Is Nothing) Then
            Dim parentUIElement As UIElement = gridBagLayoutUIElement.ElementFromPoint(pt)

            If Not (parentUIElement Is Nothing) AndAlso Not (TypeOf (parentUIElement) Is CellUIElement) Then
                parentUIElement = parentUIElement.GetAncestor(GetType(CellUIElement))
            End If

            Dim cellUIElement As CellUIElement = TryCast(parentUIElement, CellUIElement)

            ' Check for this column being the cellUIElement's column as well, in order to
            ' support cell overlapping in card and row layout mode.
            ' 
            If Not cellUIElement Is Nothing AndAlso Me Is cellUIElement.Column AndAlso row Is cellUIElement.Row Then
                If cellUIElement.ClipRect.Contains(pt) Then
                    Dim regionIntersection As RowColRegionIntersectionUIElement = DirectCast(cellUIElement.GetAncestor(GetType(RowColRegionIntersectionUIElement)), RowColRegionIntersectionUIElement)

                    If Not regionIntersection Is Nothing AndAlso _
                        colScrollRegion Is regionIntersection.ColScrollRegion AndAlso _
                        rowScrollRegion Is regionIntersection.RowScrollRegion Then

                        Return True
                    End If
                End If
            End If
        End If

        Return False
    End Function


    Friend Function ShouldBtnElementBeCreated(ByVal row As UltraGridRow, ByVal rowScrollRegion As RowScrollRegion, ByVal colScrollRegion As ColScrollRegion) As Boolean
        If Not Me.IsColumnStyleButton(row) AndAlso Not Me.IsColumnStyleEditButton(row) Then
            Return False
        End If

        Dim isInVisibleScrollRegions As Boolean = rowScrollRegion Is Me.Layout.ActiveRowScrollRegion AndAlso _
            colScrollRegion Is Me.Layout.GetActiveColScrollRegion(False)

        Dim createBtnElem As Boolean

        ' The active cell in the visible regions always gets its button, whatever the display
        ' style or activation.
        If (isInVisibleScrollRegions AndAlso _
                row.Cells.HasCell(Me) AndAlso row.Cells(Me) Is Me.Layout.ActiveCell) Then
            createBtnElem = True
        Else
            createBtnElem = False

            Select Case Me.ButtonDisplayStyle
                Case ButtonDisplayStyle.OnMouseEnter
                    ' OnMouseEnter requires the cursor over this exact cell and the cell not
                    ' to be Disabled. Always ignores activation.
                    If Me.IsCursorOverCell(row, rowScrollRegion, colScrollRegion) AndAlso _
                         Activation.Disabled <> row.GetCellActivationResolved(Me) Then

                        createBtnElem = True
                    End If
                    Exit Select
                Case ButtonDisplayStyle.Always
                    createBtnElem = True
                    Exit Select
                Case ButtonDisplayStyle.OnRowActivate
                    ' Row.IsActive is expensive (loops thru all row/column scroll regions and checks
                    ' each one's ActiveRow and also checks if the active cell of that scroll region's
                    ' ActiveRow is in this column). So instead, just check to see this row is the active
                    ' row since if there is an active cell in the row then the row has to be active too
                    ' if there is an active cell in this column.
                    '
                    createBtnElem = isInVisibleScrollRegions AndAlso row Is Me.Layout.ActiveRow


                    createBtnElem = createBtnElem AndAlso Not (Activation.Disabled = row.GetCellActivationResolved(Me))
                    Exit Select
            End Select
        End If

        Return createBtnElem
    End Function

    ' Check the CanEditType method on the editor to see if it can view the row object
    ' and suppress edit mode if it cannot.
    ' 
    Friend Function CanCellEnterEditMode(ByVal row As UltraGridRow) As Boolean
        Dim editor As EmbeddableEditorBase = Me.GetEditor(row)
        Dim rowDataType As Type = Me.EditorOwnerInfo.GetDataType(row)
        ' An editor that cannot edit the row's data type blocks edit mode before activation is
        ' checked.
        If Nothing IsNot editor AndAlso Not editor.CanEditType(rowDataType) Then
            Return False
        End If

        Dim cell As UltraGridCell = If(row.HasCell(Me), row.Cells(Me), Nothing)
        ' An existing cell's resolved activation wins. Without one, the row resolves
        ' activation for this column.
        Dim cellActivation As Activation = If(cell IsNot Nothing, cell.ActivationResolved, row.GetResolvedCellActivation(Me))

        If Activation.Disabled = cellActivation OrElse Activation.NoEdit = cellActivation Then
            Return False
        End If

        Return True
    End Function

    ' CanBeModified is used as opposed to directly checking grid read-only properties
    ' and activation properties.
    '
    Friend Function CanBeModified(ByVal row As UltraGridRow) As Boolean
        ' An existing cell decides for itself. Otherwise only AllowEdit activation on a column
        ' that is not read-only allows changes.
        If row.HasCell(Me) Then
            Return row.Cells(Me).CanBeModified
        End If

        If Activation.AllowEdit <> row.GetResolvedCellActivation(Me) Then
            Return False
        Else
            Return Not IsReadOnly
        End If
    End Function

    Friend ReadOnly Property OverallOrigin() As Integer
        Get
            ' Hidden columns report origin 0.
            If Me.Hidden Then
                Return 0
            End If

            Dim origin As Integer = Me.relativeOrigin

            ' We don't want to add the band's origin when the column is scrolled independently.
            ' 
            If Nothing Is Me.Header.ExclusiveColScrollRegion Then
                origin += Me._band.GetOrigin()
            End If

            Return origin
        End Get
    End Property


    Public Overrides Function ToString() As String
        Dim ret As New System.Text.StringBuilder()

        ' An empty or missing key falls back to "Column#" plus the index.
        If Me.Key Is Nothing OrElse Me.Key.Length = 0 Then
            ret.Append("Column#")
            ret.Append(Me.Index)
        Else
            ret.Append(Me.Key)
        End If

        If Me.Header.Hidden Then
            ret.Append(" [hidden]")
        End If

        Return ret.ToString()
    End Function

    Friend Property TempSortIndicator() As SortIndicator
        Get
            Return Me._tempSortIndicator
        End Get
        Set(ByVal value As SortIndicator)
            _tempSortIndicator = value
        End Set
    End Property
End Class 'UltraGridColumn
