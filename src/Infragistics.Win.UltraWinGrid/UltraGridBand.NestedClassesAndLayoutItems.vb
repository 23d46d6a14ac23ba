#Region "Imports statements"
Imports System
Imports System.Drawing
Imports Infragistics.Shared
Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Diagnostics
Imports System.Data
Imports System.Collections
Imports System.Globalization
Imports System.Reflection
Imports Infragistics.Win
Imports Infragistics.Win.Layout
Imports System.Windows.Forms

#End Region ' Imports statements

Partial Public Class UltraGridBand
    Inherits KeyedSubObjectBase

    Private layoutObj As UltraGridLayout
    Private colHeadersAccessibilityObj As System.Windows.Forms.AccessibleObject

    Friend Shared ReadOnly EXPANSION_INDICATOR_WIDTH As Integer = 9
    Friend Shared ReadOnly ROW_SELECTOR_WIDTH As Integer = 19
    Friend Shared ReadOnly PRE_ROW_SELECTOR_WIDTH As Integer = 19
    Friend Shared ReadOnly MAX_BAND_DEPTH As Integer = 100
    Friend Shared binding_debug As Boolean = False
    ''' <summary>
    ''' Distinct object instances used as markers; only reference identity is meaningful.
    ''' </summary>
    Friend Shared ReadOnly SWAP_DROPDOWN_ITEM_FIX_HEADER As Object = New Object()
    Friend Shared ReadOnly SWAP_DROPDOWN_ITEM_UNFIX_HEADER As Object = New Object()
    Friend Shared ReadOnly SWAP_DROPDOWN_ITEM_UNFIX_ALL_HEADERS As Object = New Object()

    '#region TraverseRowsCallback
    Friend Class TraverseRowsCallback
        Implements RowsCollection.IRowCallback

        ' 11/23/04 UWG2268
        ' Added includeFilteredOutRows param.
        '
        Friend Sub New(ByVal band As UltraGridBand, ByVal column As UltraGridColumn, ByVal hashTable As Hashtable, ByVal includeFilteredOutRows As Boolean)
            ' hashTable is shared with the caller, which reads the collected values after
            ' traversal.
            Me.band = band
            Me.column = column
            Me.hashTable = hashTable
            Me.includeFilteredOutRows = includeFilteredOutRows
        End Sub

        Private band As UltraGridBand = Nothing
        Private column As UltraGridColumn = Nothing
        Private hashTable As Hashtable = Nothing

        ' 11/23/04 UWG2268
        '
        Private includeFilteredOutRows As Boolean = False

        ''' <summary>
        ''' Every path returns True. The Hashtable passed to the constructor is the only output
        ''' and collects distinct values across all rows visited.
        ''' </summary>
        Private Function ProcessRow(ByVal row As UltraGridRow) As Boolean Implements RowsCollection.IRowCallback.ProcessRow
            ' Group-by rows don't take part in filter drop-down.
            '
            If TypeOf row Is UltraGridGroupByRow Then
                Return True
            End If

            ' Do not add hidden rows.
            '
            If row.Hidden Then
                Return True
            End If

            ' 11/23/04 UWG2268
            ' Filtered out rows drop-down unique values without an option to 
            ' include them in the selection. Selecting such a value runs the filter
            ' and generates empty result set which user must now go and change the 
            ' filter to undo/redo the value so the selected value can be included
            ' in the filter.
            ' Modified the code below to take the includeFilteredOutRows param into 
            ' account when collecting filtered out rows.
            '
            If Not includeFilteredOutRows AndAlso row.IsFilteredOut Then
                ' Starts as True, so under any RowFilterMode other than the two handled below,
                ' a filtered-out row stays excluded.
                Dim isRowFilteredOut As Boolean = True

                If RowFilterMode.SiblingRowsOnly = band.RowFilterModeResolved Then
                    If (Not row.ParentCollection Is Nothing) AndAlso row.ParentCollection.HasColumnFilters Then
                        ' Here we are using the column's comparer which will look at 
                        ' the formatted values (like the textbox compares formatted 
                        ' values by contents but not cell values)
                        isRowFilteredOut = Not row.ParentCollection.ColumnFilters.DoesRowPassFilters(row, column)
                    Else
                        ' The row is flagged as filtered out, yet no column filters exist on
                        ' its collection, so it is kept.
                        isRowFilteredOut = False
                    End If
                ElseIf RowFilterMode.AllRowsInBand = band.RowFilterModeResolved Then
                    If band.HasColumnFilters Then
                        ' Here we are using the column's comparer which will look at 
                        ' the formatted values (like the textbox compares formatted 
                        ' values by contents but not cell values)
                        isRowFilteredOut = Not band.ColumnFilters.DoesRowPassFilters(row, column)
                    Else
                        isRowFilteredOut = False
                    End If
                End If

                ' If the row is filtered out then skip it.
                '
                If isRowFilteredOut Then Return True

            End If

            ' Null, DBNull and empty-string values never become drop-down entries.
            Dim obj As Object = GetValueForFilterComparision(row, column)

            ' Exclude empty values and null values.
            '
            If obj Is Nothing OrElse obj Is DBNull.Value OrElse (TypeOf obj Is String) AndAlso 0 = CType(obj, String).Length Then
                Return True
            End If


            Dim str As String = Nothing
            Dim editor As EmbeddableEditorBase = Nothing
            If column IsNot Nothing Then
                editor = column.GetEditor(row)
            End If

            If editor IsNot Nothing AndAlso Not editor.ComparesByValue(column.EditorOwnerInfo, row) Then
                ' The display text is built from GetCellValue rather than from obj. Rows with
                ' the same displayed text then collapse into one entry even when their
                ' underlying values differ.
                str = editor.DataValueToText(row.GetCellValue(column), column.EditorOwnerInfo, row)
            End If

            ' If we weren't able to format the value then use the value's text.
            '
            If str Is Nothing Then
                str = obj.ToString()
            End If

            ' Check for 0 length again.
            '
            If str Is Nothing OrElse str.Length <= 0 Then
                Return True
            End If

            ' Keys are display strings. On a duplicate, the first value seen is kept and later
            ' ones are ignored. hashTable must not be Nothing.
            If Not hashTable.ContainsKey(str) Then hashTable.Add(str, obj)
            Return True
        End Function

    End Class
    '#endregion // TraverseRowsCallback

    ' 8/20/08
    ' Added UltraGridBandTypeConverter.
    ' 
    '#Region "UltraGridBandTypeConverter"
    '
    Public NotInheritable Class UltraGridBandTypeConverter
        Inherits ExpandableObjectConverter

        Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean
            If destinationType Is GetType(InstanceDescriptor) Then
                Return True
            End If

            Return MyBase.CanConvertTo(context, destinationType)
        End Function

        Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            If destinationType Is Nothing Then
                Throw New ArgumentNullException(SR.GetString("LE_ArgumentNullException_20"))
            End If

            If destinationType Is GetType(InstanceDescriptor) AndAlso TypeOf value Is UltraGridBand Then
                Dim band As UltraGridBand = CType(value, UltraGridBand)
                ' If no (String, Integer) constructor is found, conversion falls through to
                ' the base converter.
                Dim ctor As ConstructorInfo = GetType(UltraGridBand).GetConstructor(New Type() {GetType(String), GetType(Integer)})

                If ctor IsNot Nothing Then
                    ' isComplete is False, so the designer serializer still writes the
                    ' remaining property assignments after the constructor call with Key and
                    ' ParentIndex.
                    Return New InstanceDescriptor(ctor, New Object() {band.Key, band.ParentIndex}, False)
                End If
            End If

            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function

        Public Overrides Function GetProperties(ByVal context As ITypeDescriptorContext, ByVal value As Object, ByVal attributes() As Attribute) As PropertyDescriptorCollection
            Dim col As PropertyDescriptorCollection = MyBase.GetProperties(context, value, attributes)
            Dim band As UltraGridBand = TryCast(value, UltraGridBand)

            If Not col Is Nothing AndAlso Not band Is Nothing AndAlso Not band.Layout Is Nothing AndAlso TypeOf band.Layout.Grid Is UltraDropDownBase Then
                ' Remove all the unnecessary properties so when an object of this type
                ' is added to band collection in the drop down, the proerty browser 
                ' does not show it for no reason. 'Expandale' property is already
                ' smartly hidden by UltraGridDesigner. We don't want to duplicate
                ' that here.
                '
                Dim newColLen As Integer = 0
                Dim i As Integer
                For i = 0 To col.Count - 1
                    ' The first pass counts the kept descriptors and the second pass copies
                    ' them. FilterOutProperty must return the same answer on both passes, or
                    ' the array size will not match.
                    If Not Me.FilterOutProperty(col(i)) Then
                        newColLen += 1
                    End If
                Next i

                ' When every property is filtered out, newColLen - 1 is -1 and the array has
                ' zero length.
                Dim arr As PropertyDescriptor() = New PropertyDescriptor(newColLen - 1) {}
                Dim j As Integer = 0
                For i = 0 To col.Count - 1
                    If Not Me.FilterOutProperty(col(i)) Then
                        arr(j) = col(i)
                        j += 1
                    End If
                Next i

                Return New PropertyDescriptorCollection(arr)
            End If

            Return col
        End Function

        Private Function FilterOutProperty(ByVal pd As PropertyDescriptor) As Boolean
            ' Matching is on DisplayName, not Name, so a property whose display name differs
            ' from the names listed here is not hidden.
            Select Case pd.DisplayName
                Case "AddButtonCaption", "AddButtonToolTipText", "CardSettings", "CardView", "Expandable"
                    Return True
            End Select

            Return False
        End Function
    End Class
    '#endregion // UltraGridBandTypeConverter

#Region "HeaderComparer Class"

    Private Class HeaderComparer
        Implements System.Collections.IComparer

        ' 1/29/04
        ' Changed this method to make it more efficient. Changed to compare the
        ' headers based on column/group index rather than their header indeces.
        '
        ' -------------------------------------------------------------------------
        Private Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim header1 As HeaderBase = TryCast(x, HeaderBase)
            Dim header2 As HeaderBase = TryCast(y, HeaderBase)

            ' A Nothing argument also fails the TryCast and throws here.
            If header1 Is Nothing Then
                Throw New ArgumentException(SR.GetString("LE_ArgumentException_18"))
            End If

            If header2 Is Nothing Then
                Throw New ArgumentException(SR.GetString("LE_ArgumentException_19"))
            End If

            ' if same object, return 0
            '
            If header1 Is header2 Then Return 0

            Dim pos1 As Integer = header1.SerializedVisiblePosition
            Dim pos2 As Integer = header2.SerializedVisiblePosition

            Dim fixid1 As Boolean = header1.FixedResolved
            Dim fixid2 As Boolean = header2.FixedResolved

            ' Fixed headers sort before non-fixed headers, whatever their visible positions.
            If fixid1 <> fixid2 Then
                If Not fixid2 Then
                    Return -1
                Else
                    Return 1
                End If
            End If

            Dim oldResult As Integer = pos1.CompareTo(pos2)

            ' 1/29/04
            ' If the visible positions of both head headers is the same then return
            ' look at the column or group index.
            '
            If oldResult = 0 AndAlso Not header1.Band Is Nothing AndAlso Not header2.Band Is Nothing Then
                Dim index1 As Integer = If(Not header1.Column Is Nothing, header1.Column.Index, If(Not header1.Group Is Nothing, header1.Group.Index, -1))
                Dim index2 As Integer = If(Not header2.Column Is Nothing, header2.Column.Index, If(Not header2.Group Is Nothing, header2.Group.Index, -1))

                Return index1.CompareTo(index2)
            End If

            Return oldResult
        End Function
        ' -------------------------------------------------------------------------

    End Class

#End Region

#Region "ColumnVisiblePositionComparer Class"

    Public Class ColumnVisiblePositionComparer
        Implements System.Collections.IComparer

        Private Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            ' Nothing sorts before any column. Non-null arguments must be UltraGridColumn or
            ' the CType throws.
            If x Is y Then
                Return 0
            End If

            If x Is Nothing Then
                Return -1
            End If

            If y Is Nothing Then
                Return 1
            End If
            Dim col1 As UltraGridColumn = CType(x, UltraGridColumn)
            Dim col2 As UltraGridColumn = CType(y, UltraGridColumn)
            Dim originX1 As Integer = col1.Header.VisiblePosition
            Dim originX2 As Integer = col2.Header.VisiblePosition

            ' Ties on visible position fall back to Index, so equal positions still get a
            ' fixed order even when the sort itself is unstable.
            If originX1 = originX2 Then
                Return col1.Index.CompareTo(col2.Index)
            Else
                Return col1.Header.VisiblePosition.CompareTo(col2.Header.VisiblePosition)
            End If
        End Function

    End Class

#End Region

    '#region LayoutColumnPositionComparer
    Private Class LayoutColumnPositionComparer
        Implements System.Collections.IComparer

        Friend Sub New()
            Me.New(True)
        End Sub

        Friend Sub New(ByVal yWise As Boolean)
            Me.yWise = yWise
        End Sub

        ' 11/05/02 UWG1516
        ' Added to compare columns based on only their y position. 'yWise' member
        ' variable determines if only y should be compared.
        '
        Private yWise As Boolean = True

        ' comparator
        Public Function Compare(ByVal o1 As Object, ByVal o2 As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim c1 As UltraGridColumn = CType(o1, UltraGridColumn)
            Dim c2 As UltraGridColumn = CType(o2, UltraGridColumn)

            Dim yComp As Integer

            ' True orders row-major (Y, then X); False orders column-major (X, then Y).
            ' Columns at the same origin compare equal, and there is no further tie-breaker.
            If Me.yWise Then
                yComp = c1.RowLayoutColumnInfo.OriginYResolved.CompareTo(c2.RowLayoutColumnInfo.OriginYResolved)
                If 0 <> yComp Then
                    Return yComp
                End If

                yComp = c1.RowLayoutColumnInfo.OriginXResolved.CompareTo(c2.RowLayoutColumnInfo.OriginXResolved)
                Return yComp
            Else
                Dim xComp As Integer = c1.RowLayoutColumnInfo.OriginXResolved.CompareTo(c2.RowLayoutColumnInfo.OriginXResolved)
                If 0 <> xComp Then
                    Return xComp
                End If

                yComp = c1.RowLayoutColumnInfo.OriginYResolved.CompareTo(c2.RowLayoutColumnInfo.OriginYResolved)
                Return yComp
            End If

        End Function
    End Class
    '#endregion //LayoutColumnPositionComparer

#Region "Layout dimensions in layout coordinates extentions"

    Friend Sub GetLayoutItemResizeRange(ByVal resizeItem As ILayoutItem, ByVal containerSize As Size, ByRef minWidth As Integer, ByRef maxWidth As Integer, ByRef minHeight As Integer, ByRef maxHeight As Integer)
        ' 10/7/04 UWG3521 - Row Layout Functionality
        '
        minWidth = resizeItem.MinimumSize.Width
        ' No path in this method assigns a maximum other than 0.
        maxWidth = 0
        minHeight = resizeItem.MinimumSize.Height
        maxHeight = 0

        ' Get the layout manager, layout item dimensions and grouped layout item dimensions
        ' collection.
        '
        Dim groupedLayoutItemDims As GridBagLayoutItemDimensionsCollection = Nothing
        Dim layoutItemDims As GridBagLayoutItemDimensionsCollection = Nothing
        Dim layoutManager As GridBagLayoutManager = Nothing
        Dim layoutItemDimsReferenceExtent As Size = Size.Empty

        Me.GetLayoutResizeItems(resizeItem, containerSize, layoutManager, layoutItemDimsReferenceExtent, groupedLayoutItemDims, layoutItemDims)

        ' Check to see if the layout item is contained in the dimensions collection.
        ' If not then exit.
        '
        If layoutManager Is Nothing OrElse groupedLayoutItemDims Is Nothing OrElse layoutItemDims Is Nothing OrElse Not layoutItemDims.Exists(resizeItem) Then
            ' On this early return the minimums stay at the item's own MinimumSize and both
            ' maximums stay 0.
            Return
        End If

        ' Get the resize item dimensions of the layout item to the dimensions collection.
        '
        Dim extent As GridBagLayoutItemDimensionsCollection = layoutItemDims
        Dim resizeItemDimensions As GridBagLayoutItemDimensions = extent(resizeItem)
        Dim left As Integer = resizeItemDimensions.OriginX
        Dim spanX As Integer = resizeItemDimensions.SpanX
        Dim top As Integer = resizeItemDimensions.OriginY
        Dim spanY As Integer = resizeItemDimensions.SpanY

        ' The running right and bottom edges start at the item's own minimum extent. A sibling
        ' can raise them but never lower them.
        Dim right As Integer = resizeItemDimensions.Bounds.Left + resizeItem.MinimumSize.Width
        Dim bottom As Integer = resizeItemDimensions.Bounds.Top + resizeItem.MinimumSize.Height

        ' Loop through all the layout items to determine the resized right, bottom 
        ' Dimensions.
        '
        Dim i As Integer = 0
        For i = 0 To layoutManager.LayoutItems.Count - 1
            Dim item As ILayoutItem = layoutManager.LayoutItems(i)
            Dim itemDimensions As GridBagLayoutItemDimensions = If(extent.Exists(item), extent(item), Nothing)

            If itemDimensions IsNot Nothing Then
                Dim itemLeft As Integer = itemDimensions.OriginX
                Dim itemSpanX As Integer = itemDimensions.SpanX
                Dim itemTop As Integer = itemDimensions.OriginY
                Dim itemSpanY As Integer = itemDimensions.SpanY

                ' Get the insets.
                '
                Dim insets As Infragistics.Win.Layout.Insets = RowLayoutColumnInfo.GetItemInsetsHelper(item)

                ' X dimension
                '
                If itemLeft + itemSpanX = left + spanX Then
                    ' cell is in the last column of the resized item.
                    '
                    right = Math.Max(right, itemDimensions.Bounds.Left + item.MinimumSize.Width + insets.Right)
                ElseIf itemLeft + itemSpanX < left + spanX AndAlso itemLeft + itemSpanX > left Then
                    ' cell is in between the first and last columns of the resized item.
                    '
                    right = Math.Max(right, itemDimensions.Bounds.Right + insets.Right)
                End If

                ' Y Dimension
                '
                If itemTop + itemSpanY = top + spanY Then
                    ' cell is in the last row of the resized item.
                    '
                    bottom = Math.Max(bottom, itemDimensions.Bounds.Top + item.MinimumSize.Height + insets.Bottom)
                ElseIf itemTop + itemSpanY < top + spanY AndAlso itemTop + itemSpanY > top Then
                    ' cell is in between the first and last rows of the resized item.
                    '
                    bottom = Math.Max(bottom, itemDimensions.Bounds.Bottom + insets.Bottom)
                End If
            End If
        Next i

        Dim itemInsets As Infragistics.Win.Layout.Insets = RowLayoutColumnInfo.GetItemInsetsHelper(resizeItem)

        ' Adjust the width and height of the resize rectangle by taking the insets 
        ' and inter item spacing into account.
        '
        minWidth = Math.Max(0, right - resizeItemDimensions.Bounds.Left - itemInsets.Right)
        minHeight = Math.Max(0, bottom - resizeItemDimensions.Bounds.Top - itemInsets.Bottom)
    End Sub

    Friend Function GetLayoutItemPreferredSize(ByVal item As ILayoutItem) As Size
        Return item.PreferredSize
    End Function

    Friend Sub SetLayoutItemPreferredSize(ByVal item As ILayoutItem, ByVal size As Size, ByVal modifyWidth As Boolean, ByVal modifyHeight As Boolean)
        ' 7/23/07 BR24851
        ' In card-view, limit the width of the header to the cardview cell width 
        ' when updating the column header width.
        '
        Dim col As UltraGridColumn = Nothing

        ' Only a ColumnHeader or an UltraGridColumn is handled. Any other ILayoutItem reaches
        ' the CType in the Else branch and fails with InvalidCastException.
        If TypeOf item Is ColumnHeader Then
            col = CType(item, ColumnHeader).Column

            If Not modifyWidth Then
                size.Width = col.RowLayoutColumnInfo.PreferredLabelSize.Width
            End If

            If Not modifyHeight Then
                size.Height = col.RowLayoutColumnInfo.PreferredLabelSize.Height
            End If

            col.RowLayoutColumnInfo.PreferredLabelSize = size

            ' When headers sit in their own layout area, the label and cell preferred sizes
            ' are linked. The cell side is only ever capped down to the new label size, never
            ' grown. Card view links heights; other views link widths.
            If Me.AreColumnHeadersInSeparateLayoutArea Then
                Dim cellSize As Size = col.RowLayoutColumnInfo.PreferredCellSize
                ' 9/7/07 BR26365
                ' In cardview, header area is width so we want to change the height instead. 
                ' For this i.e. item, the header area is the label area.
                '
                If Me.CardView Then
                    If modifyHeight AndAlso cellSize.Height > size.Height Then
                        cellSize.Height = size.Height
                    End If
                Else
                    If modifyWidth AndAlso cellSize.Width > size.Width Then
                        cellSize.Width = size.Width
                    End If
                End If
                ' End of 9/7/07 BR26365
                col.RowLayoutColumnInfo.PreferredCellSize = cellSize
            End If
        Else
            col = CType(item, UltraGridColumn)

            If Not modifyWidth Then
                size.Width = col.RowLayoutColumnInfo.PreferredCellSize.Width
            End If

            If Not modifyHeight Then
                size.Height = col.RowLayoutColumnInfo.PreferredCellSize.Height
            End If

            col.RowLayoutColumnInfo.PreferredCellSize = size

            ' Mirror of the header branch: the label size is capped down to the new cell size
            ' in the linked dimension and is never enlarged.
            If Me.AreColumnHeadersInSeparateLayoutArea Then
                ' If the column headers are not in the same row as the cells then we have
                ' to also set the preferred label size since the cell and the label
                ' preferred sizes need to match.
                '
                Dim labelSize As Size = col.RowLayoutColumnInfo.PreferredLabelSize

                ' 9/7/07 BR26365
                ' In cardview, header area is width so we want to change the height instead. 
                ' For this i.e. item, the cell area is the width area.
                '
                If Me.CardView Then
                    If modifyHeight AndAlso labelSize.Height > size.Height Then
                        labelSize.Height = size.Height
                    End If
                Else
                    If modifyWidth AndAlso labelSize.Width > size.Width Then
                        labelSize.Width = size.Width
                    End If
                End If
                ' End of 9/7/07 BR26365

                col.RowLayoutColumnInfo.PreferredLabelSize = labelSize
            End If
        End If
    End Sub
#End Region ' Layout dimensions in layout coordinates extentions

#Region "ResizeLayoutItem"

    ''' <summary>
    ''' Resizes the specified item. The containerSize parameter specifies the viewport arrangable
    ''' size and delta specifies how much the pending resizing item was resized by and will then be 
    ''' resized by automatically if it is spanning across other items.
    ''' </summary>
    ''' <param name="resizeItem"></param>
    ''' <param name="containerSize"></param>
    ''' <param name="delta"></param>
    Friend Sub ResizeLayoutItem(ByVal resizeItem As ILayoutItem, ByVal containerSize As Size, ByVal delta As Point)
        ' If both are 0 then don't do anything.
        '
        If 0 = delta.X AndAlso 0 = delta.Y Then
            Return
        End If

        Dim deltaX As Integer = delta.X
        Dim deltaY As Integer = delta.Y

        ' Get the layout manager, layout item dimensions and grouped layout item dimensions
        ' collection.
        '
        Dim groupedLayoutItemDims As GridBagLayoutItemDimensionsCollection = Nothing
        Dim layoutItemDims As GridBagLayoutItemDimensionsCollection = Nothing
        Dim layoutManager As GridBagLayoutManager = Nothing
        Dim layoutItemDimsReferenceExtent As Size = Size.Empty

        ' 12/13/06 BR18435
        ' Use the GetLayoutResizeItems method to get the layout items as that method may have
        ' specialized functionality to get the items participating in resizing.
        '
        Me.GetLayoutResizeItems(resizeItem, containerSize, layoutManager, layoutItemDimsReferenceExtent, groupedLayoutItemDims, layoutItemDims)
        If layoutManager Is Nothing OrElse groupedLayoutItemDims Is Nothing OrElse layoutItemDims Is Nothing OrElse Not layoutItemDims.Exists(resizeItem) Then
            ' Check to see if the layout item is contained in the dimensions collection.
            ' If not then exit.

            Return
        End If

        ' Get the resize item dimensions of the layout item to the dimensions collection.
        '
        ' 12/13/06 BR18435
        '
        Dim extent As GridBagLayoutItemDimensionsCollection = layoutItemDims
        Dim resizeItemDimensions As GridBagLayoutItemDimensions = extent(resizeItem)
        Dim left As Integer = resizeItemDimensions.OriginX
        Dim spanX As Integer = resizeItemDimensions.SpanX
        Dim top As Integer = resizeItemDimensions.OriginY
        Dim spanY As Integer = resizeItemDimensions.SpanY

        ' 7/14/06 BR14004
        ' Fire BeforeRowLayoutItemResized. This way the user can adjust the deltaX and 
        ' deltaY. Provided the item being resized is column or a column header.
        '
        ' ------------------------------------------------------------------------------
        Dim grid As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)

        If Not grid Is Nothing Then
            Dim oldSize As Size = Size.Empty

            ' 12/11/09
            ' Added GroupHeader in addition to ColumnHeader.
            '
            If TypeOf resizeItem Is UltraGridColumn Then
                oldSize = CType(resizeItem, UltraGridColumn).CellSizeResolved
            ElseIf TypeOf resizeItem Is HeaderBase Then
                oldSize = CType(resizeItem, HeaderBase).SizeResolved
            End If

            ' The event receives the size the item would have after the drag. Example: old
            ' size 100x20 with a delta of (15, 0) proposes 115x20; if a handler changes
            ' NewSize to 110x20, the deltas become (10, 0). A column or header supplies its
            ' resolved size; any other item starts from Size.Empty, so the proposed size
            ' equals the raw delta.
            Dim newSize As New Size(oldSize.Width + deltaX, oldSize.Height + deltaY)

            Dim e As New BeforeRowLayoutItemResizedEventArgs(resizeItem, oldSize, newSize)
            grid.FireEvent(GridEventIds.BeforeRowLayoutItemResized, e)

            If e.Cancel Then
                Return
            End If

            ' The deltas are recomputed only when a handler changed NewSize. If the handler
            ' sets it back to the old size, both deltas become 0: the loop then changes
            ' nothing, but AfterRowLayoutItemResized still fires.
            If e.NewSize <> newSize Then
                deltaX = e.NewSize.Width - oldSize.Width
                deltaY = e.NewSize.Height - oldSize.Height
            End If
        End If
        Dim gridBase As UltraGridBase = Me.Layout.Grid
        ' The previous notification state is captured so the Finally block can restore it,
        ' rather than forcing it back to False, when this runs inside another operation that
        ' already disabled notifications.
        Dim oldDesignerChangeNotificationsDisabled As Boolean = Not gridBase Is Nothing AndAlso gridBase.DesignerChangeNotificationsDisabled
        If Not gridBase Is Nothing Then gridBase.DesignerChangeNotificationsDisabled = True
        ' Keeps the row layout cache from being verified while preferred sizes are written
        ' item by item. The Finally block always resets this to False, not to its earlier
        ' value.
        Me.dontVerifyRowLayoutCache = True
        Try
            Dim i As Integer = 0
            For i = 0 To layoutManager.LayoutItems.Count - 1
                Dim item As ILayoutItem = layoutManager.LayoutItems(i)
                Dim itemDimensions As GridBagLayoutItemDimensions = If(extent.Exists(item), extent(item), Nothing)

                If itemDimensions IsNot Nothing Then
                    Dim itemLeft As Integer = itemDimensions.OriginX
                    Dim itemSpanX As Integer = itemDimensions.SpanX
                    Dim itemTop As Integer = itemDimensions.OriginY
                    Dim itemSpanY As Integer = itemDimensions.SpanY

                    Dim scaleX As Single = 1.0F
                    Dim scaleY As Single = 1.0F

                    ' Old sizes come from the grouped dimensions and new sizes from the item
                    ' dimensions. Every item found in the item dimensions is assumed to be
                    ' present in the grouped collection too; it is indexed without an Exists
                    ' check.
                    Dim oldWidth As Integer = groupedLayoutItemDims(item).Bounds.Width
                    Dim oldHeight As Integer = groupedLayoutItemDims(item).Bounds.Height

                    Dim newWidth As Integer = itemDimensions.Bounds.Width
                    Dim newHeight As Integer = itemDimensions.Bounds.Height

                    If oldWidth <> newWidth Then
                        ' Because of min width, all the items can't grow, in that case we need
                        ' to scale them.
                        '
                        scaleX = CSng(oldWidth) / CSng(newWidth)
                    End If

                    If oldHeight <> newHeight Then
                        ' Because of min width, all the items can't grow, in that case we need
                        ' to scale them.
                        '
                        scaleY = CSng(oldHeight) / CSng(newHeight)
                    End If

                    ' Modify the GridBad constraints based on the resized dimensions.
                    '
                    ' Horizontal resizings should affect all of the cells in the column.
                    ' Make sure to set the pref size for each cell in the column
                    ' 10/28/02
                    ' Also take the deltaY into account. UWG1725
                    '
                    ' 6/22/04 UWG3009
                    ' Enclose the middle column in the band in two column which span both rows
                    ' of the band. Resizing that pair of columns results in a unhandled 
                    ' indexOutOfRange exception. The setPrefSize code in the methods below
                    ' was resizing only the items that spanned vertical edge thats being resized,
                    ' thereby resulting in skipping every other column in the loop below.
                    ' Fixed by chagning the code in the setPrefSize methods to resize all
                    ' the items in a layout row horizontally and resizing items in a layoutcolumn
                    ' vertically. Changed the if condition to the following.
                    '
                    If (0 <> deltaX AndAlso left + spanX = itemLeft + itemSpanX) OrElse (0 <> deltaY AndAlso top + spanY = itemTop + itemSpanY) Then
                        ' first pet the item's pref size to its width. some clients don't
                        ' unknown reasons may set their width to its min size.
                        ' 

                        Dim prefSize As Size = Me.GetLayoutItemPreferredSize(item)

                        Dim minSize As Size = item.MinimumSize


                        ' if we grow a column's width, we need to increase all the items in
                        ' that column accordingly. same as above for height if we grow column's
                        ' height.
                        '
                        ' ------------------------------------------------------------------
                        Dim setWidth As Boolean = False
                        Dim setHeight As Boolean = False

                        If 0 <> deltaX AndAlso left + spanX = itemLeft + itemSpanX Then
                            If deltaX < 0 Then
                                ' we've shrunken the width, so this items width should become what it is
                                ' shrunken to unless it's less then snapshot width in which case we use
                                ' the snapshot width.
                                '
                                prefSize.Width = Math.Min(prefSize.Width, CInt(Fix(oldWidth + deltaX * scaleX)))
                            Else
                                ' we've grown the width, so this items width should become what it is
                                ' grown to unless it's less then snapshot width in which case we use
                                ' the snapshot width.
                                '
                                prefSize.Width = Math.Max(prefSize.Width, CInt(Fix(oldWidth + deltaX * scaleX)))
                            End If

                            ' we must always be atleast as big as the min size.
                            '
                            prefSize.Width = Math.Max(prefSize.Width, minSize.Width)
                            setWidth = True
                        End If

                        If 0 <> deltaY AndAlso top + spanY = itemTop + itemSpanY Then
                            If deltaY < 0 Then
                                ' we've shrunken the width, so this items width should become what it is
                                ' shrunken to unless it's less then snapshot width in which case we use
                                ' the snapshot width.
                                '
                                prefSize.Height = Math.Min(prefSize.Height, CInt(Fix(oldHeight + deltaY * scaleY)))
                            Else
                                ' we've grown the width, so this items width should become what it is
                                ' grown to unless it's less then snapshot width in which case we use
                                ' the snapshot width.
                                '
                                prefSize.Height = Math.Max(prefSize.Height, CInt(Fix(oldHeight + deltaY * scaleY)))
                            End If

                            ' we must always be atleast as big as the min size.
                            '
                            prefSize.Height = Math.Max(prefSize.Height, minSize.Height)
                            setHeight = True
                        End If

                        ' ------------------------------------------------------------------

                        ' 7/23/07 BR24851
                        ' When setting the sizes of the cells, we need to take into account
                        ' the layout that we are using.
                        '
                        Me.SetLayoutItemPreferredSize(item, prefSize, setWidth, setHeight)
                    End If
                End If
            Next i
        Finally
            Me.dontVerifyRowLayoutCache = False
            If Not gridBase Is Nothing Then gridBase.DesignerChangeNotificationsDisabled = oldDesignerChangeNotificationsDisabled
        End Try

        ' 7/14/06 BR14004
        ' Fire AfterRowLayoutItemResized.
        '
        ' ------------------------------------------------------------------------------
        If Not grid Is Nothing Then
            grid.FireEvent(GridEventIds.AfterRowLayoutItemResized, New AfterRowLayoutItemResizedEventArgs(resizeItem))
        End If
        ' ------------------------------------------------------------------------------
    End Sub
#End Region ' ResizeLayoutItem

#Region "AutoResizeLayoutItem"

    Friend Sub AutoResizeLayoutItem(ByVal autoResizeItem As ILayoutItem, ByVal rowsContext As RowsCollection)
        If autoResizeItem Is Nothing OrElse Not autoResizeItem.IsVisible Then
            Return
        End If

        Dim resizeColumn As UltraGridColumn = Nothing
        ' Group headers and any other item types resolve to no column, so auto-sizing ignores
        ' them.
        If TypeOf autoResizeItem Is UltraGridColumn Then
            resizeColumn = CType(autoResizeItem, UltraGridColumn)
        ElseIf TypeOf autoResizeItem Is ColumnHeader Then
            resizeColumn = CType(autoResizeItem, ColumnHeader).Column
        End If

        If resizeColumn Is Nothing Then
            Return
        End If

        ' 10/7/04 UWG3521 - Row Layout Functionality
        ' Since we haven't optimized anything in the layout engine yet we will need to
        ' do a one time cache verification. This is going to help speed things up.
        '
        Me.VerifyRowLayoutCache()

        ' 12/26/05 BR08609
        ' Set DesignerChangeNotificationsDisabled to true so the screen won't flicker
        ' during the auto-sizing process.
        '
        Dim grid As UltraGridBase = Me.Layout.Grid
        Dim oldDesignerChangeNotificationsDisabled As Boolean = Not grid Is Nothing AndAlso grid.DesignerChangeNotificationsDisabled
        If Not grid Is Nothing Then
            grid.DesignerChangeNotificationsDisabled = True
        End If

        Me.dontVerifyRowLayoutCache = True
        Try

            Dim useHeaderLayout As Boolean = False
            Dim i As Integer
            ' Pass 0 sizes the cell layout and pass 1 sizes the header layout. Pass 1 is
            ' skipped unless headers have their own layout area.
            For i = 0 To 1
                useHeaderLayout = 1 = i

                If useHeaderLayout AndAlso Not Me.AreColumnHeadersInSeparateLayoutArea Then
                    Continue For
                End If

                Dim layoutManager As LayoutManagerBase = If(Not useHeaderLayout, Me.RowLayoutManager, Me.HeaderLayoutManager)
                Dim layoutItemDims As GridBagLayoutItemDimensionsCollection = If(Not useHeaderLayout, Me.LayoutItemDimensionsCellArea, Me.LayoutItemDimensionsHeaderArea)

                If layoutItemDims IsNot Nothing Then
                    ' With separate areas, each pass resizes the matching half of the column
                    ' (its header or its cells). Otherwise the caller's item is used in both
                    ' the cell and header roles.
                    Dim autoResizeItem1 As ILayoutItem = If(Me.AreColumnHeadersInSeparateLayoutArea, If(useHeaderLayout, resizeColumn.Header, DirectCast(resizeColumn, ILayoutItem)), autoResizeItem)

                    ' Check to see if the item to be resized is contained in the layout
                    ' dimension collection.
                    '					
                    If layoutItemDims.Exists(autoResizeItem1) Then
                        Dim j As Integer = 0
                        For j = 0 To layoutManager.LayoutItems.Count - 1
                            Dim item As ILayoutItem = layoutManager.LayoutItems(j)

                            ' Only get the siblings of the resize item i.e. if the resize item 
                            ' item and the sibling item are on the same Y offset.
                            '
                            ' 12/23/05 BR08314
                            ' Also check for the right edge being equal so we'd include the
                            ' head pair with origins (17, 0) and (17, 1) siblings of heads 
                            ' with origins (16, 0), (16, 1), (17, 0) and (17, 1).
                            '
                            If item IsNot Nothing AndAlso layoutItemDims.Exists(item) AndAlso item.IsVisible AndAlso _
                                layoutItemDims(autoResizeItem1).OriginX + layoutItemDims(autoResizeItem1).SpanX = _
                                layoutItemDims(item).OriginX + layoutItemDims(item).SpanX Then
                                Dim column As UltraGridColumn = If(TypeOf item Is UltraGridColumn, DirectCast(item, UltraGridColumn), If(TypeOf item Is ColumnHeader, CType(item, ColumnHeader).Column, Nothing))

                                If column IsNot Nothing Then
                                    Dim isColumn As Boolean = TypeOf item Is UltraGridColumn
                                    Dim isColumnHeader As Boolean = TypeOf item Is ColumnHeader

                                    Dim newWidth As Integer = -1
                                    ' The mode comes from the column being resized, not from
                                    ' each sibling's own column.
                                    Dim autoSizeMode As ColumnAutoSizeMode = resizeColumn.AutoSizeModeResolved
                                    ' SiblingRowsOnly with no rowsContext matches neither of
                                    ' the first two branches and falls to the last one, so it
                                    ' measures only the visible rows.
                                    If ColumnAutoSizeMode.SiblingRowsOnly = autoSizeMode AndAlso Not rowsContext Is Nothing Then
                                        newWidth = column.PerformAutoResizeHelper(rowsContext, 0, False, isColumnHeader, isColumn)

                                    ElseIf ColumnAutoSizeMode.AllRowsInBand = autoSizeMode Then
                                        newWidth = column.PerformAutoResizeHelper(CType(Nothing, RowsCollection), 0, False, isColumnHeader, isColumn)
                                    ElseIf ColumnAutoSizeMode.None <> autoSizeMode Then
                                        ' Passing -1 for the start row index will cause the 
                                        ' PerformAutoResize method to check only the visible rows.
                                        '
                                        newWidth = column.PerformAutoResizeHelper(CType(Nothing, RowsCollection), -1, False, isColumnHeader, isColumn)
                                    End If

                                    ' Only the width changes, and only when the helper returns
                                    ' a positive width; a result of 0 or -1 leaves the stored
                                    ' size untouched. Unlike SetLayoutItemPreferredSize, the
                                    ' linked label or cell size is not capped here.
                                    If newWidth > 0 Then
                                        If TypeOf item Is ColumnHeader Then
                                            column.RowLayoutColumnInfo.PreferredLabelSize = New Size(newWidth, column.RowLayoutColumnInfo.PreferredLabelSize.Height)
                                        ElseIf TypeOf item Is UltraGridColumn Then
                                            column.RowLayoutColumnInfo.PreferredCellSize = New Size(newWidth, column.RowLayoutColumnInfo.PreferredCellSize.Height)
                                        End If
                                    End If
                                End If
                            End If
                        Next j
                    End If
                End If
            Next i
        Finally
            Me.dontVerifyRowLayoutCache = False
            If Not grid Is Nothing Then
                grid.DesignerChangeNotificationsDisabled = oldDesignerChangeNotificationsDisabled
            End If
        End Try
    End Sub

#End Region ' AutoResizeLayoutItem

#Region "CreateGridBagLayoutManager"

    Private Function CreateGridBagLayoutManager() As GridBagLayoutManager
        Dim layoutManager As New GridBagLayoutManager()

        ' 7/19/07 - Optimizations
        ' Resizing grid bag layout manager when the grid is auto resized to fit
        ' is a performance hit. Setting the grid bag layout manager to resize
        ' only on the required side to avoid that.
        ' 
        ' ------------------------------------------------------------------------------
        layoutManager.ExpandToFitWidth = True
        layoutManager.ExpandToFitHeight = True
        layoutManager.LayoutMode = GridBagLayoutManager.GridBagLayoutMode.LeftMost

        ' ------------------------------------------------------------------------------
        Return layoutManager
    End Function

#End Region ' CreateGridBagLayoutManager


#Region "GetCachedLayoutContainerCellArea"

    Friend Function GetCachedLayoutContainerCellArea() As LayoutContainerCellArea
        ' Created lazily once and reused, so every caller shares and mutates the same
        ' container instance.
        If Me.layoutContainerCellArea Is Nothing Then
            Me.layoutContainerCellArea = LayoutContainerCellArea.CreateEmpty()
        End If

        Return Me.layoutContainerCellArea
    End Function

#End Region ' GetCachedLayoutContainerCellArea

#Region "GetCachedLayoutContainerHeaderArea"

    Friend Function GetCachedLayoutContainerHeaderArea() As LayoutContainerHeaderArea
        If Me.layoutContainerHeaderArea Is Nothing Then
            Me.layoutContainerHeaderArea = LayoutContainerHeaderArea.CreateEmpty()
        End If

        Return Me.layoutContainerHeaderArea
    End Function

#End Region ' GetCachedLayoutContainerHeaderArea

#Region "GetCachedLayoutContainerCardCellArea"

    Friend Function GetCachedLayoutContainerCardCellArea() As LayoutContainerCardCellArea
        If Me.layoutContainerCardCellArea Is Nothing Then
            Me.layoutContainerCardCellArea = LayoutContainerCardCellArea.CreateEmpty()
        End If

        Return Me.layoutContainerCardCellArea
    End Function

#End Region ' GetCachedLayoutContainerCardCellArea

#Region "GetCachedLayoutContainerCardLabelArea"

    Friend Function GetCachedLayoutContainerCardLabelArea() As LayoutContainerCardLabelArea
        If Me.layoutContainerCardLabelArea Is Nothing Then
            Me.layoutContainerCardLabelArea = LayoutContainerCardLabelArea.CreateEmpty()
        End If

        Return Me.layoutContainerCardLabelArea
    End Function

#End Region ' GetCachedLayoutContainerCardLabelArea

#Region "GetCachedLayoutContainerSummaryArea"

    Friend Function GetCachedLayoutContainerSummaryArea() As LayoutContainerSummaryArea
        If Me.layoutContainerSummaryArea Is Nothing Then
            Me.layoutContainerSummaryArea = LayoutContainerSummaryArea.CreateEmpty()
        End If

        Return Me.layoutContainerSummaryArea
    End Function

#End Region ' GetCachedLayoutContainerSummaryArea

#Region "GetCachedLayoutContainerCalcSize"

    Friend Function GetCachedLayoutContainerCalcSize() As LayoutContainerCalcSize
        If Me.layoutContainerCalcSize Is Nothing Then
            ' Unlike the other cached containers, this one is built with New rather than
            ' CreateEmpty.
            Me.layoutContainerCalcSize = New LayoutContainerCalcSize()
        End If

        Return Me.layoutContainerCalcSize
    End Function

#End Region ' GetCachedLayoutContainerCalcSize

#Region "ResolvedBase Properties"

#Region "BorderStyleTemplateAddRowResolved"

    ' 11/11/02
    Friend ReadOnly Property BorderStyleTemplateAddRowResolved() As UIElementBorderStyle
        Get
            ' Resolution order: band override, then layout override, then the regular row
            ' value. A ShouldSerialize result of True is treated as the property having been
            ' explicitly set. layoutObj must not be Nothing here.
            If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeBorderStyleTemplateAddRow() Then
                Return Me.overrideObj.BorderStyleTemplateAddRow
            End If

            If Me.layoutObj.HasOverride AndAlso Me.layoutObj.Override.ShouldSerializeBorderStyleTemplateAddRow() Then
                Return Me.layoutObj.Override.BorderStyleTemplateAddRow
            End If

            Return Me.BorderStyleRowResolved
        End Get
    End Property

#End Region ' BorderStyleTemplateAddRowResolved

#Region "TemplateAddRowSpacingAfterDefault"

    ' 8/19/02 - UWG1327
    Friend ReadOnly Property TemplateAddRowSpacingAfterDefault() As Integer
        Get
            ' Same resolution order as above; falls back to the ordinary row spacing when
            ' neither override sets it.
            If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeTemplateAddRowSpacingAfter() Then
                Return Me.overrideObj.TemplateAddRowSpacingAfter
            End If

            If Me.layoutObj.HasOverride AndAlso Me.layoutObj.Override.ShouldSerializeTemplateAddRowSpacingAfter() Then
                Return Me.layoutObj.Override.TemplateAddRowSpacingAfter
            End If

            Return Me.RowSpacingAfterDefault
        End Get
    End Property

#End Region ' TemplateAddRowSpacingAfterDefault

#Region "TemplateAddRowSpacingBeforeDefault"

    Friend ReadOnly Property TemplateAddRowSpacingBeforeDefault() As Integer
        Get
            If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeTemplateAddRowSpacingBefore() Then
                Return Me.overrideObj.TemplateAddRowSpacingBefore
            End If

            If Me.layoutObj.HasOverride AndAlso Me.layoutObj.Override.ShouldSerializeTemplateAddRowSpacingBefore() Then
                Return Me.layoutObj.Override.TemplateAddRowSpacingBefore
            End If

            Return Me.RowSpacingBeforeDefault
        End Get
    End Property

#End Region ' TemplateAddRowSpacingBeforeDefault

#End Region ' ResolvedBase Properties

#Region "ColHeadersAccessibilityObject"
    Friend ReadOnly Property ColHeadersAccessibilityObject As System.Windows.Forms.AccessibleObject
        Get


            If Me.HiddenResolved Then
                Return Nothing
            End If

            ' 5/10/04
            ' Only do this is the headers are fixed otherwise the scrolling area is taking care of it.
            '
            If Me.CardView Then
                ' In card view, only band 0 with the standard card style exposes header
                ' accessibility.
                If 0 <> Me.Index OrElse CardStyle.Standard <> Me.CardSettings.StyleResolved Then
                    Return Nothing
                End If
            Else
                If Not Me.ColHeadersVisible Then
                    Return Nothing
                End If

                ' 5/10/04 - Accessibility - Accessibility API
                ' Added HeaderUIElementsCollection class which exposes IAccessible interface
                ' with the headers as its children.
                '
                If Not Me.Layout.ViewStyleImpl.HasFixedHeaders Then
                    Return Nothing
                End If
            End If

            ' 5/10/04 - Accessibility - Accessibility API
            '
            If Me.colHeadersAccessibilityObj Is Nothing Then
                Me.colHeadersAccessibilityObj = Me.Layout.Grid.CreateAccessibilityInstance(New HeadersCollection.HeadersAccessibleObject(Me))
            End If

            Return Me.colHeadersAccessibilityObj
        End Get
    End Property
#End Region ' ColHeadersAccessibilityObject

    '#region CardScrollbarAccessibilityObject

    Friend ReadOnly Property CardScrollbarAccessibilityObject() As System.Windows.Forms.AccessibleObject
        Get
            If Me.HiddenResolved Then
                Return Nothing
            End If

            If Not Me.CardView OrElse 0 <> Me.Index Then
                Return Nothing
            End If

            ' Not cached: each call searches the active region intersection for the card area
            ' belonging to this band and returns the first match, or Nothing.
            Dim activeRowColRegion As RowColRegionIntersectionUIElement = TryCast(Me.Layout.UIElement.GetDescendant(GetType(RowColRegionIntersectionUIElement), New Object() {Me.Layout.ActiveRowScrollRegion, Me.Layout.ActiveColScrollRegion}), RowColRegionIntersectionUIElement)

            If Not activeRowColRegion Is Nothing Then
                Dim enumer As UIElementsCollection.UIElementEnumerator = activeRowColRegion.ChildElements.GetEnumerator()

                While enumer.MoveNext()
                    Dim element As UIElement = enumer.Current
                    Dim ue As CardAreaUIElement = TryCast(element, CardAreaUIElement)

                    If Not ue Is Nothing AndAlso ue.Band Is Me Then
                        Return ue.ScrollbarAccessibilityObject
                    End If
                End While
            End If

            Return Nothing
        End Get
    End Property
    '#endregion //CardScrollbarAccessibilityObject

End Class
