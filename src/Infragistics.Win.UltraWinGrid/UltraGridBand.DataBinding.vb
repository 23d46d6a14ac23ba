Imports Infragistics.Shared
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Globalization

Partial Public Class UltraGridBand
    Inherits KeyedSubObjectBase

#Region "Member Variables"

    ''' <summary>
    ''' The parent column we are attached to, if we are a virtual band.
    ''' </summary>
    Private parentColumn As UltraGridColumn

    ''' <summary>
    ''' The dataMember
    ''' </summary>
    Private _dataMember As String

    ''' <summary>
    ''' This variable will be incremented anytime the columns collection
    ''' for this band is changed. We use this to determine if a column
    ''' info object or the collection of them holds stale data.
    ''' </summary>
    Private _columnsVersion As Integer

    ''' <summary>
    ''' Keeps track of whether the band is hooked into its list.
    ''' </summary>
    Private hookIntoList As Boolean

#End Region

    Private Sub InitializeOrderedGroups()
        Me.orderedGroupsDirty = False

        ' initialize the group headers collection
        Dim capacity As Integer = Me.Groups.Count
        ' Capacity is at least 10, so 3 groups get capacity 10 and 25 groups get 25.
        If capacity < 10 Then
            capacity = 10
        End If

        If Me.orderedGroups Is Nothing Then
            Me.orderedGroups = New HeadersCollection(capacity)
        Else
            ' The existing collection object is cleared and refilled instead of being
            ' replaced.
            Me.orderedGroups.InternalClear()
            Me.orderedGroups.Capacity = capacity
        End If

        For i As Integer = 0 To Me.Groups.Count - 1
            Me.orderedGroups.InternalAdd(Me.Groups(i).Header)
        Next

        ' Sort if count is greater than 1.
        If Me.orderedGroups.Count > 1 Then
            Me.orderedGroups.Sort(New HeaderComparer())
        End If

        ' make only visible group headers have a visible position > -1
        Me.SetVisiblePositionsToActual(Me.orderedGroups)

        ' set read only
        Me.orderedGroups.SetReadOnly(True)
    End Sub

    Friend ReadOnly Property OrderedColumnHeaders() As HeadersCollection
        Get
            ' The collection is rebuilt when it is missing, marked dirty, or its count differs
            ' from Columns. The count check catches column adds and removes that did not set
            ' the dirty flag.
            If (Me.orderedColumns Is Nothing) OrElse
               (Me.orderedColumns.Count <> Me.Columns.Count) OrElse
               Me.orderedColumnsDirty Then
                Me.InitializeOrderedColumns()
            End If

            Return Me.orderedColumns
        End Get
    End Property

    Friend ReadOnly Property OrderedGroupHeaders() As HeadersCollection
        Get
            If (Me.orderedGroups Is Nothing) OrElse
               (Me.orderedGroups.Count <> Me.Groups.Count) OrElse
               Me.orderedGroupsDirty Then
                Me.InitializeOrderedGroups()
            End If

            Return Me.orderedGroups
        End Get
    End Property

    Friend ReadOnly Property HasOrderedGroups() As Boolean
        Get
            ' This checks only the already built collection and never triggers a rebuild. It
            ' can be false while groups exist, until OrderedGroupHeaders is read.
            Return Me.orderedGroups IsNot Nothing AndAlso Me.orderedGroups.Count > 0
        End Get
    End Property

    Friend ReadOnly Property HasGroups() As Boolean
        Get
            ' This reads the field directly, so the groups collection is never created just to
            ' answer.
            Return Me._groups IsNot Nothing AndAlso Me._groups.Count > 0
        End Get
    End Property

    Friend ReadOnly Property OrderedHeaders() As HeadersCollection
        Get
            If Me.GroupsDisplayed Then
                Return Me.OrderedGroupHeaders
            Else
                Return Me.OrderedColumnHeaders
            End If
        End Get
    End Property

    Friend Function GetOrderedGroupHeadersClone() As ArrayList
        ' The ArrayList is a snapshot, so changing it does not reorder the band's headers.
        Dim ret As New ArrayList(Me.OrderedGroupHeaders.Count)
        For i As Integer = 0 To Me.OrderedGroupHeaders.Count - 1
            ret.Add(Me.OrderedGroupHeaders(i))
        Next
        Return ret
    End Function

    ''' <summary>
    ''' returns a clone of the visually ordered columns list
    ''' </summary>
    Friend ReadOnly Property OrderedColsClone() As ArrayList
        Get
            Dim ret As New ArrayList(Me.OrderedColumnHeaders.Count)

            If ret IsNot Nothing Then
                For i As Integer = 0 To Me.OrderedColumnHeaders.Count - 1
                    ' Entries that are not column headers are skipped, so the clone holds only
                    ' ColumnHeader items.
                    Dim ch As ColumnHeader = TryCast(Me.OrderedColumnHeaders(i), ColumnHeader)

                    If ch IsNot Nothing Then
                        ret.Add(ch)
                    End If
                Next
            End If
            Return ret
        End Get
    End Property

    Friend Function GetChildBandCount() As Integer
        Return Me.GetChildBandCount(False)
    End Function

    Friend Function GetChildBandCount(ByVal excludeHidden As Boolean) As Integer
        If excludeHidden Then
            If Me._hidden Then
                Return 0
            End If

            ' A view style without multi-band display shows no child bands, so none are
            ' counted when hidden bands are excluded.
            If Not Me._layout.ViewStyleImpl.IsMultiBandDisplay Then
                Return 0
            End If
        End If

        Dim ret As Integer = 0
        Dim bands As BandsCollection = Me._layout.Bands
        Dim count As Integer = bands.Count

        ' If there is only one band, then there are no children
        If count <= 1 Then
            Return ret
        End If

        ' Band is not part of layout
        Dim bandIndex As Integer = Me.Index
        If bandIndex < 0 Then
            Return ret
        End If

        ' Return the count of child bands of this band
        For i As Integer = bandIndex + 1 To count - 1
            Dim b As UltraGridBand = bands(i)
            If b.ParentBand Is Me Then
                If Not excludeHidden OrElse Not b.HiddenResolved Then
                    ret += 1
                End If
            End If
        Next

        Return ret
    End Function

    Friend ReadOnly Property BindingList() As IBindingList
        Get
            ' Only a CurrencyManager exposes a list. Any other binding manager yields Nothing.
            If TypeOf Me._bindingManager Is CurrencyManager Then
                Return TryCast(DirectCast(Me._bindingManager, CurrencyManager).List, IBindingList)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Friend ReadOnly Property List() As IList
        Get
            If TypeOf Me._bindingManager Is CurrencyManager Then
                Return DirectCast(Me._bindingManager, CurrencyManager).List
            Else
                Return Nothing
            End If
        End Get
    End Property

    Friend Function GetCurrentParentRows(ByVal initializeIfNeeded As Boolean) As RowsCollection
        Return Me.GetCurrentParentRows(initializeIfNeeded, False)
    End Function

    Friend Function GetCurrentParentRows(ByVal initializeIfNeeded As Boolean, ByVal dontSyncRows As Boolean) As RowsCollection
        ' The top band has no parent row, so its rows are the layout's root rows.
        If Me._parentBand Is Nothing Then
            Return Me._layout.Rows
        End If

        Dim parentRow As UltraGridRow = Me._parentBand.GetCurrentRow(False, dontSyncRows)

        If (parentRow Is Nothing) OrElse
           (parentRow.ChildBands Is Nothing) Then
            Return Nothing
        End If

        ' Nothing is returned rather than creating child rows when initialization was not
        ' requested.
        If Not initializeIfNeeded AndAlso
           Not parentRow.ChildBands(Me).HaveRowsBeenInitialized Then
            Return Nothing
        End If

        Return parentRow.ChildBands(Me).TopLevelRows
    End Function

    ''' <summary>
    ''' Handles the change notifications of the bound list.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub OnListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs)
        If UltraGridBand.binding_debug Then
            Dim parent As UltraGridBand = Me.ParentBand
            Debug.WriteLine(String.Format("{0}_Handle_Notify:from band:{1},from BM:{2}",
                e.ListChangedType.ToString(),
                If(parent Is Nothing, "null", parent.Index.ToString()),
                If(parent Is Nothing OrElse parent.BindingManager Is Nothing, "null", parent.BindingManager.GetHashCode().ToString())))
        End If

        Select Case e.ListChangedType
            Case ListChangedType.ItemAdded, ListChangedType.ItemDeleted
                ' Only sync if the rows collection of the current row has been created.
                If Me.IsCurrentRowRowsCollectionCreated() Then
                    Dim rows As RowsCollection = Me.GetCurrentParentRows(False) ' DONT AUTO INIT

                    If rows IsNot Nothing Then
                        rows.OnListChangedHelper(e, True)
                    End If
                End If
        End Select

        Select Case e.ListChangedType
            ' Schema changes to the list's properties add, remove or rebind columns.
            Case ListChangedType.PropertyDescriptorAdded, ListChangedType.PropertyDescriptorDeleted, ListChangedType.PropertyDescriptorChanged
                Me.ColumnAddedRemovedChangedHandler(e)
        End Select
    End Sub

    Friend ReadOnly Property AllowAdd() As Boolean
        Get
            ' A resolved AllowAddNew of No wins over what the list allows. A plain list that
            ' is fixed size, such as an array, also refuses adds.
            If Me.AllowAddNewResolved = AllowAddNew.No Then
                Return False
            End If

            If Me.BindingList IsNot Nothing Then
                Return Me.BindingList.AllowNew
            ElseIf Me.List Is Nothing Then
                Return False
            Else
                Return Not Me.List.IsFixedSize
            End If
        End Get
    End Property

    Friend ReadOnly Property AllowDelete() As Boolean
        Get
            ' A resolved AllowDelete of False wins over what the list allows. Fixed-size plain
            ' lists refuse deletes.
            If Me.AllowDeleteResolved = DefaultableBoolean.[False] Then
                Return False
            End If

            If Me.BindingList IsNot Nothing Then
                Return Me.BindingList.AllowRemove
            ElseIf Me.List Is Nothing Then
                Return False
            Else
                Return Not Me.List.IsFixedSize
            End If
        End Get
    End Property

    ''' <summary>
    ''' Each ancestor group-by row writes its value into its own column, so the new row falls
    ''' into the same group at every level. The recursion stops at the first parent that is not
    ''' a group-by row.
    ''' </summary>
    Friend Sub SetGroupByValues(ByVal parentGroupByRow As UltraGridGroupByRow, ByVal row As UltraGridRow)
        Dim val As Object = parentGroupByRow.Value
        row.SetCellValue(parentGroupByRow.Column, val)

        Dim parent As UltraGridGroupByRow = TryCast(parentGroupByRow.ParentRow, UltraGridGroupByRow)

        If parent IsNot Nothing Then
            SetGroupByValues(parent, row)
        End If
    End Sub

    Private Function GetAddNewContext(ByRef groupByRow As UltraGridGroupByRow) As Boolean
        groupByRow = Nothing
        Dim activeRow As UltraGridRow = Me.Layout.ActiveRow

        ' Without an active row, adding to a band with group-by columns is not allowed.
        If activeRow Is Nothing AndAlso Me.HasGroupBySortColumns Then
            Return False
        End If

        ' Make sure there is an active row or that this is the top band.
        If activeRow Is Nothing AndAlso Me.ParentBand Is Nothing Then
            Return True
        ElseIf activeRow Is Nothing Then
            Return False
        End If

        ' If the active row is in this band, the parent band or a sibling band,
        ' then it is ok to use it to supply the parent row info.
        If Not Me.HasGroupBySortColumns AndAlso
           (activeRow.Band Is Me OrElse activeRow.Band Is Me.ParentBand OrElse
            activeRow.Band.ParentBand Is Me.ParentBand) Then
            ' Without group-by columns, an active row in this band, the parent band or a
            ' sibling band is enough. No group-by row is needed.
            Return True
        End If

        Dim parentRow As UltraGridRow = activeRow

        ' This walks up from the active row to its nearest ancestor, or itself, that belongs
        ' to this band. If no row on that path is in this band, the context is refused.
        While parentRow IsNot Nothing AndAlso parentRow.Band IsNot Me
            parentRow = parentRow.ParentRow
        End While

        If parentRow Is Nothing OrElse parentRow.Band IsNot Me Then
            Return False
        End If

        ' With group-by columns, the group-by row to add the new row to is the
        ' parent group-by row of the found row, or the found row itself if it is
        ' a group-by row of the last group-by column.
        If Me.HasGroupBySortColumns Then
            If Not (TypeOf parentRow Is UltraGridGroupByRow) Then
                groupByRow = TryCast(parentRow.ParentRow, UltraGridGroupByRow)
            Else
                Dim gbyRow As UltraGridGroupByRow = DirectCast(parentRow, UltraGridGroupByRow)

                ' The supplied group-by row should be for the last group-by column
                ' that a row gets grouped by.
                If Me.SortedColumns.IndexOf(gbyRow.Column.Key) <> Me.SortedColumns.LastGroupByColIndex Then
                    Return False
                End If

                groupByRow = gbyRow
            End If
        End If

        Return True
    End Function

    Friend Function InternalAddNew() As UltraGridRow
        Dim grid As UltraGrid = TryCast(Me._layout.Grid, UltraGrid)
        If grid Is Nothing Then
            Return Nothing
        End If

        ' If the current active row is an unmodified add-row from the template,
        ' put it in edit mode and return it instead of adding a new row.
        Dim activeRow As UltraGridRow = grid.ActiveRow

        ' An untouched template add-row in this band is reused rather than adding a second new
        ' row. Only edit mode is entered on it.
        If activeRow IsNot Nothing AndAlso
           activeRow.IsUnModifiedAddRowFromTemplate AndAlso
           Me Is activeRow.Band Then
            Dim activeCell As UltraGridCell = grid.ActiveCell
            ' An active cell that belongs to another row is ignored when choosing the cell to
            ' edit.
            If activeCell IsNot Nothing AndAlso activeCell.Row IsNot activeRow Then
                activeCell = Nothing
            End If

            If activeCell Is Nothing OrElse Not activeCell.IsInEditMode Then
                If activeCell IsNot Nothing AndAlso activeCell.CanEnterEditMode AndAlso activeCell.CanBeModified Then
                    activeCell.EnterEditMode(False)
                Else
                    activeRow.EnterFirstCellInEditMode()
                End If
            End If
            Return activeRow
        End If

        Try
            Dim ugCell As UltraGridCell = If(Me.Layout IsNot Nothing, Me.Layout.ActiveCell, Nothing)
            If ugCell IsNot Nothing AndAlso ugCell.IsInEditMode Then
                If ugCell.ExitEditMode() OrElse ugCell.IsInEditMode Then
                    Throw New InvalidOperationException(Infragistics.Shared.SR.GetString("LE_InvalidOperationException_4"))
                End If
            End If

            Dim ugRow As UltraGridRow = Me.Layout.ActiveRow

            ' If the active row fails to commit its pending changes, no row is added and
            ' Nothing is returned.
            If ugRow IsNot Nothing AndAlso Not ugRow.Update() Then
                Return Nothing
            End If

            Dim newRow As UltraGridRow = Me.AddNew()
            If newRow IsNot Nothing Then
                If grid.ActiveCell Is Nothing OrElse grid.ActiveCell.Row IsNot newRow Then
                    newRow.EnterFirstCellInEditMode()
                End If
            End If
            Return newRow
        Catch e As Exception
            ' log the data error and display it
            Dim ei As New DataErrorInfo(e, Nothing, Nothing, Nothing, DataErrorSource.RowAdd, Infragistics.Shared.SR.GetString("DataErrorRowAddMessage", e.Message))

            grid.InternalHandleDataError(ei)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Creates a new row in this band and adds it to the underlying list.
    ''' </summary>
    Public Function AddNew() As UltraGridRow
        Dim groupByRow As UltraGridGroupByRow = Nothing

        Dim allowed As Boolean = GetAddNewContext(groupByRow)
        If Not allowed Then
            Throw New InvalidOperationException(Infragistics.Shared.SR.GetString("LER_Exception_328"))
        End If

        ' A band with group-by columns needs a group-by row to take the group values from.
        If Me.HasGroupBySortColumns AndAlso groupByRow Is Nothing Then
            Throw New InvalidOperationException(Infragistics.Shared.SR.GetString("LER_Exception_329"))
        End If

        Dim rows As RowsCollection = Me.GetCurrentParentRows(True)
        Dim rowAdded As UltraGridRow = Nothing
        ' When a template add-row location is set, the add goes through the template add-row
        ' path instead of AddNewHelper.
        If rows IsNot Nothing AndAlso RowLocation.Unspecified <> rows.TemplateRowLocationDefault Then
            rows.AddTemplateAddRowToDataListHelper(True, rowAdded)
        Else
            rowAdded = Me.AddNewHelper(rows)
        End If

        Return rowAdded
    End Function

    ''' <summary>
    ''' Creates a new row in this band and adds it to the underlying list.
    ''' </summary>
    Friend Function AddNewHelper(ByVal rows As RowsCollection) As UltraGridRow
        Dim grid As UltraGrid = TryCast(Me._layout.Grid, UltraGrid)

        If grid Is Nothing Then
            Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LER_EXCEPTION_314"))
        End If

        ' A single place to check if a row can be added.
        If Not AllowAdd Then
            Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LE_NotSupportedException_6"))
        End If

        If rows IsNot Nothing AndAlso rows.IsGroupByRows Then
            Throw New NotSupportedException("Can't add a row to group-by rows collection.")
        End If

        If rows Is Nothing Then
            rows = Me.GetCurrentParentRows(True)

            ' Make sure we don't pick up the wrong rows collection
            Dim row As UltraGridRow = If(rows IsNot Nothing, rows.GetRowWithListIndex(Me.BindingManager.Position), Nothing)

            rows = If(row IsNot Nothing, row.ParentCollection, Nothing)
        End If

        Dim prevGroupByRow As UltraGridGroupByRow = Nothing

        Dim success As Boolean = False
        Dim listObject As IList = Nothing

        If rows IsNot Nothing Then
            prevGroupByRow = TryCast(rows.ParentRow, UltraGridGroupByRow)

            listObject = rows.ResolvedDataList
            success = listObject IsNot Nothing
        End If

        If Not success Then
            Throw New InvalidOperationException(Infragistics.Shared.SR.GetString("LER_Exception_328"))
        End If

        If Me.HasGroupBySortColumns AndAlso prevGroupByRow Is Nothing Then
            Throw New InvalidOperationException(Infragistics.Shared.SR.GetString("LER_Exception_329"))
        End If

        If rows.ParentRow IsNot Nothing Then
            ' Adding is abandoned and Nothing is returned if the ancestors or the parent row
            ' cannot be expanded, for example because expansion was cancelled.
            If Not rows.ParentRow.ExpandAncestors() Then
                Return Nothing
            End If

            rows.ParentRow.Expanded = True
            If Not rows.ParentRow.Expanded Then
                Return Nothing
            End If
        End If

        ' Give the app a chance to cancel
        Dim e As New BeforeRowInsertEventArgs(Me, rows.ParentRow)
        ' BeforeRowInsert fires before any edit is ended or the list is touched, so cancelling
        ' leaves the data unchanged.
        grid.FireEvent(GridEventIds.BeforeRowInsert, e)
        If e.Cancel Then
            Return Nothing
        End If

        Dim ret As UltraGridRow = Nothing

        Try
            Me.inAddNew = True
            Me.addedRow = Nothing
            Me.parentGroupByRowToAddTheRowTo = prevGroupByRow

            If TypeOf listObject Is IBindingList Then
                Try
                    ' End any edits that may be in progress on descendants
                    If rows.TopLevelRowsCollection IsNot Nothing AndAlso rows.TopLevelRowsCollection.ParentRow IsNot Nothing Then
                        rows.TopLevelRowsCollection.ParentRow.EndEdit()
                    End If

                    If Me.ParentBand IsNot Nothing Then
                        Me.ParentBand.BindingManager.EndCurrentEdit()
                    End If

                    If Me.ParentBand IsNot Nothing Then
                        Dim prevRow As UltraGridRow = rows.TopLevelRowsCollection.ParentRow
                        If prevRow IsNot Nothing AndAlso prevRow.InternalIsAddRow AndAlso
                           prevRow.AreAllAncestorsCurrentRows AndAlso prevRow.ParentCollection IsNot Nothing Then
                            ' If there are existing records in the band in the same
                            ' view area as the new one then change the position
                            ' of the parent manager and reset it
                            If prevRow.ParentCollection.Count > 1 Then
                                ' The parent binding manager is moved to a sibling row and
                                ' then put back, so it re-reads its current item. A row at
                                ' list index 0 moves to index 1, and a row at index 3 moves to
                                ' index 2. Count is above 1 here, so the sibling index always
                                ' exists.
                                Dim prevIndex As Integer = prevRow.ListIndex - 1
                                If prevIndex < 0 Then
                                    prevIndex = prevRow.ListIndex + 1
                                End If

                                ' Suppress the position change handling of the layout while
                                ' the position is moved and restored.
                                Dim currentPosition As Integer = Me.ParentBand.BindingManager.Position
                                ' Layout reaction to position changes is switched off for the
                                ' temporary move. The earlier value is saved rather than
                                ' assumed false, so nested suppression is kept.
                                Dim origIgnorePosChange As Boolean = Me.Layout.IgnoreDataSourePositionChange
                                Me.Layout.IgnoreDataSourePositionChange = True

                                Try
                                    Try
                                        Me.ParentBand.BindingManager.Position = prevIndex
                                    Catch
                                        ' The list may not support setting the Position on the parent
                                        ' CurrencyManager. Just ignore exceptions here.
                                    End Try
                                Finally
                                    ' The position is restored in a Finally even if moving to
                                    ' the sibling failed. The nested Finally below restores
                                    ' the ignore flag even if restoring the position throws.
                                    Try
                                        Me.ParentBand.BindingManager.Position = currentPosition
                                    Finally
                                        Me.Layout.IgnoreDataSourePositionChange = origIgnorePosChange
                                    End Try
                                End Try
                            Else
                                ' Otherwise just refresh the dataManager which resets the
                                ' Count and PositionChanged is never fired
                                Dim dataManager As CurrencyManager = TryCast(Me.ParentBand.BindingManager, CurrencyManager)
                                If dataManager IsNot Nothing Then
                                    dataManager.Refresh()
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ' Any failure while ending edits or moving the parent position surfaces as
                    ' an InvalidOperationException that carries the inner message.
                    Throw New InvalidOperationException(Infragistics.Shared.SR.GetString("LER_Exception_330", ex.Message))
                End Try

                Dim count As Integer = rows.Count

                ' If the parent rows are not all current, adding through the binding
                ' manager would add the item to the wrong list, so add to the list directly.
                If rows.ParentRow Is Nothing OrElse rows.ParentRow.AreAllAncestorsCurrentRows Then
                    Me.BindingManager.AddNew()
                Else
                    DirectCast(listObject, IBindingList).AddNew()
                End If
            Else
                ' Adding to a plain list is only supported if there's one bound
                ' value column of a known type.
                Dim success2 As Boolean = False
                If 1 = Me.Columns.BoundColumnsCount Then
                    ' Bound columns come first, so index 0 is the single bound column when
                    ' BoundColumnsCount is 1.
                    Dim column As UltraGridColumn = Me.Columns(0)
                    If TypeOf column.PropertyDescriptor Is ValuePropertyDescriptor AndAlso Me.IsKnownType(column.PropertyDescriptor.PropertyType) Then
                        Dim obj As Object = Me.CreateObjectOfKnownType(column.PropertyDescriptor.PropertyType)

                        Me.List.Add(obj)

                        ' Dirty the rows since the new item was added to the list directly.
                        rows.DirtyRows()

                        success2 = True

                        ' Move the binding manager to the added item.
                        Try
                            ' The binding manager is moved onto the appended item. A list that
                            ' refuses the position change is ignored, because the item is
                            ' already added.
                            If Me.BindingManager.Position <> Me.List.Count - 1 Then
                                Me.BindingManager.Position = Me.List.Count - 1
                            End If
                        Catch
                        End Try
                    End If
                End If

                If Not success2 Then
                    Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LE_NotSupportedException_7"))
                End If
            End If

            rows.SyncRows()
        Finally
            ' Assign addedRow before setting inAddNew to false
            ret = Me.addedRow

            ' These three fields are cleared in the Finally, so an exception from AddNew, a
            ' plain-list add or SyncRows still leaves the band out of add-new mode.
            Me.inAddNew = False
            Me.addedRow = Nothing
            Me.parentGroupByRowToAddTheRowTo = Nothing
        End Try

        ' If no row was recorded during the add, the new item is taken to be the last one.
        ' With 5 rows after the add, this is list index 4.
        If ret Is Nothing Then
            ret = rows.GetRowWithListIndex(rows.Count - 1)
        End If

        If ret IsNot Nothing Then
            ret.SetDataChanged(True)

            ' Make sure the new row is visible
            Dim rsr As RowScrollRegion = Me.Layout.ActiveRowScrollRegion
            If rsr Is Nothing AndAlso Me.Layout.RowScrollRegions.Count > 0 Then
                rsr = Me.Layout.RowScrollRegions(0)
            End If

            If rsr IsNot Nothing Then
                If grid IsNot Nothing Then
                    grid.EnsureTempActiveRowAssigned()
                End If

                ' Regenerate the visible rows before scrolling since the new row
                ' may have been filtered out.
                rsr.RegenerateVisibleRows()

                rsr.ScrollRowIntoView(ret)
            End If
        End If

        If ret IsNot Nothing Then
            Dim re As New RowEventArgs(ret)
            grid.FireEvent(GridEventIds.AfterRowInsert, re)
        End If

        Return ret
    End Function

    ''' <summary>
    ''' The binding manager of this band.
    ''' </summary>
    Friend ReadOnly Property BindingManager() As BindingManagerBase
        Get
            Return Me._bindingManager
        End Get
    End Property

    ''' <summary>
    ''' the datamember of this band - the
    ''' subcategory that is to be bound to
    ''' </summary>
    Friend ReadOnly Property DataMember() As String
        Get
            Return Me._dataMember
        End Get
    End Property

    Friend Sub InitListManager(ByVal newBindingManager As BindingManagerBase,
        ByVal newDataMember As String, ByVal oldBands As UltraGridBand())
        ' The old list is unhooked before the manager is replaced, so it stops sending
        ' notifications to this band.
        Me.UnWireDataSource()

        Me._dataMember = newDataMember

        Me._bindingManager = newBindingManager

        ' The key comes, in order of preference, from the parent column's property name, the
        ' ITypedList list name, the list's type name, and finally the data member.
        If Me.parentColumn IsNot Nothing Then
            MyBase.Key = Me.parentColumn.PropertyDescriptor.Name
        ElseIf TypeOf Me._bindingManager Is CurrencyManager Then
            Dim cm As CurrencyManager = DirectCast(Me._bindingManager, CurrencyManager)
            If TypeOf cm.List Is ITypedList Then
                MyBase.Key = DirectCast(cm.List, ITypedList).GetListName(Nothing)
            Else
                MyBase.Key = cm.List.GetType().Name
            End If
        Else
            MyBase.Key = newDataMember
        End If

        Me.InitColumns(oldBands)

        ' This is set again after the columns are rebuilt.
        Me.hookIntoList = True

        ' Only the first band rebinds the layout's root rows. Child bands get their rows
        ' through their parent rows.
        If Me Is Me.Layout.Bands(0) Then
            Me.Layout.Rows.BindToList()
        End If

        ' The band is wired after the columns are built, so incoming notifications find the
        ' columns in place.
        WireDataSource()
    End Sub

    Friend ReadOnly Property IsBoundToIBindingList() As Boolean
        Get
            Return (Me.BindingList IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' This must cover the same types as IsKnownType. Any other type returns Nothing. DateTime
    ''' and DayOfWeek take the current date rather than a zero value.
    ''' </summary>
    Friend Function CreateObjectOfKnownType(ByVal type As Type) As Object
        Dim obj As Object = Nothing

        If GetType(DateTime).Equals(type) Then
            obj = DateTime.Now
            Return obj
        End If

        If GetType(Char).Equals(type) Then
            Return ChrW(0)
        End If

        If GetType(Boolean).Equals(type) Then
            Return False
        End If

        If GetType(DayOfWeek).Equals(type) Then
            obj = DateTime.Now.DayOfWeek
            Return obj
        End If

        If GetType(Integer).Equals(type) Then
            obj = 0
            Return obj
        End If

        If GetType(UInteger).Equals(type) Then
            obj = 0UI
            Return obj
        End If

        If GetType(Short).Equals(type) Then
            obj = 0S
            Return obj
        End If

        If GetType(UShort).Equals(type) Then
            obj = 0US
            Return obj
        End If

        If GetType(Long).Equals(type) Then
            obj = 0L
            Return obj
        End If

        If GetType(ULong).Equals(type) Then
            obj = 0UL
            Return obj
        End If

        If GetType(Single).Equals(type) Then
            obj = 0.0F
            Return obj
        End If

        If GetType(Double).Equals(type) Then
            obj = 0.0R
            Return obj
        End If

        If GetType(Decimal).Equals(type) Then
            obj = 0D
            Return obj
        End If

        If GetType(Byte).Equals(type) Then
            obj = CByte(0)
            Return obj
        End If

        If GetType(SByte).Equals(type) Then
            obj = CSByte(0)
            Return obj
        End If

        If GetType(String).Equals(type) Then
            obj = String.Empty
            Return obj
        End If

        If GetType(System.Drawing.Color).Equals(type) Then
            obj = System.Drawing.Color.Empty
            Return obj
        End If

        Return obj
    End Function

    ''' <summary>
    ''' This type list must stay in step with CreateObjectOfKnownType, which supplies the new
    ''' item for a value list.
    ''' </summary>
    Friend Function IsKnownType(ByVal type As Type) As Boolean
        Return GetType(DateTime).Equals(type) OrElse
               GetType(Char).Equals(type) OrElse
               GetType(Boolean).Equals(type) OrElse
               GetType(DayOfWeek).Equals(type) OrElse
               GetType(Integer).Equals(type) OrElse
               GetType(UInteger).Equals(type) OrElse
               GetType(Short).Equals(type) OrElse
               GetType(UShort).Equals(type) OrElse
               GetType(Long).Equals(type) OrElse
               GetType(ULong).Equals(type) OrElse
               GetType(Single).Equals(type) OrElse
               GetType(Double).Equals(type) OrElse
               GetType(Decimal).Equals(type) OrElse
               GetType(Byte).Equals(type) OrElse
               GetType(SByte).Equals(type) OrElse
               GetType(String).Equals(type) OrElse
               GetType(System.Drawing.Color).Equals(type)
    End Function

    Friend Function GetItemProperties(ByVal bm As BindingManagerBase) As PropertyDescriptorCollection
        Dim cm As CurrencyManager = TryCast(bm, CurrencyManager)

        If cm Is Nothing Then
            Return bm.GetItemProperties()
        End If

        Dim itemList As IList = cm.List
        ' An IBindingList supplies its own item properties, so no value column is built for
        ' it.
        If TypeOf itemList Is IBindingList Then
            Return bm.GetItemProperties()
        End If

        ' If the list is an array then get the array's element type and if the
        ' element type is a known type, then expose a single value property
        ' so that the rows represent value items
        Dim itemType As Type = Nothing
        Dim props As PropertyDescriptorCollection = cm.GetItemProperties()

        If props.Count > 0 Then
            itemType = props(0).ComponentType
        End If
        If itemType Is Nothing AndAlso TypeOf itemList Is Array Then
            itemType = itemList.GetType().GetElementType()
        End If

        ' As a last resort the type of the first non-null item is used. If every item is null,
        ' the original properties are returned.
        If itemType Is Nothing AndAlso itemList.Count > 0 Then
            For Each item As Object In itemList
                If item IsNot Nothing Then
                    itemType = item.GetType()
                    Exit For
                End If
            Next
        End If

        ' A list of simple values, such as a string array, is shown as one column named
        ' "Value".
        If itemType IsNot Nothing AndAlso Me.IsKnownType(itemType) Then
            ' Name the property "Value" so the property name is not empty.
            Return New PropertyDescriptorCollection(
                New PropertyDescriptor() {New ValuePropertyDescriptor(itemType, Me, "Value")})
        Else
            Return props
        End If
    End Function

    ''' <summary>
    ''' Initializes the columns from the properties of the bound list.
    ''' </summary>
    ''' <param name="oldBands"></param>
    Friend Function InitColumns(ByVal oldBands As UltraGridBand()) As Boolean
        Dim oldCols As Integer = 0

        If Me._columns IsNot Nothing Then
            oldCols = Me._columns.BoundColumnsCount
        End If

        Dim propList As PropertyDescriptorCollection =
            If(Me._bindingManager Is Nothing, Nothing, Me.GetItemProperties(Me._bindingManager))

        ' If there are no properties and no old bound columns, the columns are left as they
        ' are and False is returned.
        If (Me._bindingManager Is Nothing OrElse propList Is Nothing OrElse propList.Count <= 0) AndAlso
           oldCols = 0 Then
            Return False
        End If

        Dim tmpCols As ColumnsCollection = Me._columns
        If Me._columns IsNot Nothing Then
            ' The handler is detached from the old collection while it is out of use. It is
            ' attached again only if the collection is reused.
            RemoveHandler Me._columns.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
            Me._columns = Nothing
        End If

        Dim mustReload As Boolean = False

        ' Setting the DataSource to null keeps the bands and columns collections around.
        If Me._bindingManager Is Nothing Then
            mustReload = True
        Else
            ' If we have an existing collection of columns and the count
            ' of properties is different from the number of bound columns
            ' or any properties have changed then set the flag
            If tmpCols IsNot Nothing Then
                ' The columns are reused only when the property count and every property name
                ' match in order. The names are compared case-sensitively in the current
                ' culture. Any difference rebuilds the collection.
                mustReload = propList.Count <> oldCols
                If Not mustReload Then
                    For i As Integer = 0 To oldCols - 1
                        If String.Compare(tmpCols(i).PropertyDescriptor.Name, propList(i).Name, False, CultureInfo.CurrentCulture) <> 0 Then
                            mustReload = True
                            Exit For
                        End If
                    Next
                End If

                If Not mustReload Then
                    Me._columns = tmpCols
                    AddHandler Me._columns.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler

                    For i As Integer = 0 To oldCols - 1
                        Me._columns(i).InitPropertyDescriptor(propList(i), oldBands)
                    Next

                    If Me._layout.Grid IsNot Nothing Then
                        Me._layout.Grid.ClearActiveRow()
                    End If

                    Me._layout.RowScrollRegions.DirtyAllVisibleRows(True)
                    Me._layout.Rows.InternalClearHelper()

                    Me.hookIntoList = True

                    ' Rebind the top-level rows so they get synchronized with the data.
                    Me._layout.Rows.BindToList()

                    ' On the reuse path, False is returned even though the rows were cleared
                    ' and rebound.
                    Return False
                End If
            End If

            ' Old columns are matched by property name so their settings survive a reload.
            ' Properties with no match get a fresh column.
            For Each p As PropertyDescriptor In propList
                Dim tmpColumn As UltraGridColumn = Nothing

                If tmpCols IsNot Nothing Then
                    For j As Integer = 0 To oldCols - 1
                        If String.Compare(tmpCols(j).PropertyDescriptor.Name,
                            p.Name,
                            False,
                            CultureInfo.CurrentCulture) = 0 Then
                            tmpColumn = tmpCols(j)
                            Exit For
                        End If
                    Next
                End If
                If tmpColumn Is Nothing Then
                    tmpColumn = New UltraGridColumn(Me)
                End If

                ' Initialize the new PropertyDescriptor and add the column
                tmpColumn.InitPropertyDescriptor(p, oldBands)
                Me.Columns.InternalAdd(tmpColumn)
            Next
        End If

        ' Add back in any existing unbound columns that don't already exist
        If tmpCols IsNot Nothing Then
            ' Bound columns occupy indices 0 to oldCols - 1, so only the entries after them
            ' are unbound. An unbound column whose key is now taken by a bound column is
            ' dropped.
            For i As Integer = oldCols To tmpCols.Count - 1
                If Not Me.Columns.Exists(tmpCols(i).Key) Then
                    Me.Columns.InternalAdd(tmpCols(i))
                End If
            Next
        End If

        ' Dirty the metrics in the column scrolling regions
        Me.orderedColumnsDirty = True
        ' Bumping the version marks cached column info built against the old columns as stale.
        Me._columnsVersion += 1

        ' Print and export layouts keep the grid's active row.
        If Me._layout.Grid IsNot Nothing AndAlso Not Me._layout.IsPrintLayout AndAlso Not Me._layout.IsExportLayout Then
            Me._layout.Grid.ClearActiveRow()
        End If

        ' Sorted columns are checked only when the column objects may have been replaced.
        If mustReload AndAlso Me.HasSortedColumns Then
            Me.SortedColumns.VerifyColumns()
        End If

        Me._layout.RowScrollRegions.DirtyAllVisibleRows(True)
        If Me._layout.IsRowsCollectionAllocated Then
            Me._layout.Rows.InternalClearHelper()
        End If

        Me.hookIntoList = True

        If Me._layout.IsRowsCollectionAllocated Then
            Me._layout.Rows.DirtyRows()

            ' Re-bind the top-level rows collection.
            ' This will get it synched with the underlying data
            Me._layout.Rows.BindToList()
        End If

        Me._layout.ColScrollRegions.DirtyMetrics()
        Me.DirtyRowLayoutCachedInfo()

        Return True
    End Function

    Friend Sub ColumnAddedRemovedChangedHandler(ByVal e As ListChangedEventArgs)
        Dim props As PropertyDescriptorCollection = Me._bindingManager.GetItemProperties()

        ' Tells whether or not the property collection affected the columns in this band.
        Dim affectedColumns As Boolean = False

        ' Add columns for new properties and bind unbound columns of the same name.
        For i As Integer = 0 To props.Count - 1
            Dim p As PropertyDescriptor = props(i)

            If Not Me.Columns.Exists(p.Name) Then
                Dim c As New UltraGridColumn(Me)
                c.InitPropertyDescriptor(p, Nothing)
                ' New bound columns are inserted no later than the last bound column, so bound
                ' columns stay ahead of unbound ones. With 3 bound and 2 unbound columns, a
                ' property at index 5 is inserted at 3.
                Me.Columns.InternalInsert(Math.Min(i, Me._columns.BoundColumnsCount), c)

                affectedColumns = True
            Else
                Dim c As UltraGridColumn = Me.Columns(p.Name)
                ' An unbound column that has the same name as a new property becomes bound to
                ' that property.
                If Not c.IsBound Then
                    ' If the column is not bound, then initialize it with the property
                    ' descriptor.
                    c.InitPropertyDescriptor(p, Nothing)

                    affectedColumns = True
                End If
            End If
        Next

        Dim colIndex As Integer = 0
        While colIndex < Me.Columns.Count
            Dim c As UltraGridColumn = Me.Columns(colIndex)

            ' Only do this for bound columns because an unbound column may
            ' have the same name as a property of the binding manager.
            If c.IsBound Then
                ' Properties are matched to column keys ignoring case.
                Dim p As PropertyDescriptor = props.Find(c.Key, True)

                If p Is Nothing Then
                    Me.Columns.InternalRemoveColumn(c)

                    affectedColumns = True
                    Continue While
                End If
            End If

            colIndex += 1
        End While

        ' The ordered headers and version are invalidated even when no column changed.
        Me.orderedColumnsDirty = True
        Me._columnsVersion += 1

        ' Let the sorted columns collection fix up references to changed columns,
        ' but only if the columns were actually affected.
        If affectedColumns AndAlso Me.HasSortedColumns Then
            Me.SortedColumns.VerifyColumns()
        End If

        ' dirty SynchronizedColumnLists
        Me._layout.SynchronizedColListsDirty = True

        ' Dirty the metrics in the column scrolling regions
        Me._layout.RowScrollRegions.DirtyAllVisibleRows()
        Me._layout.ColScrollRegions.DirtyMetrics()

        Me.DirtyRowLayoutCachedInfo()
    End Sub

    Friend ReadOnly Property ColumnsVersion() As Integer
        Get
            Return Me._columnsVersion
        End Get
    End Property

    Friend Sub BumpColumnsVersion()
        Me._columnsVersion += 1
    End Sub

    ''' <summary>
    ''' Gets a reference to a ColumnsCollection object.
    ''' </summary>
    <LocalizedCategory("LC_Collection")>
    <LocalizedDescription("LD_UltraGridBand_P_Columns")>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    <Editor(GetType(ColumnUITypeEditor), GetType(UITypeEditor))>
    Public ReadOnly Property Columns() As ColumnsCollection
        Get
            ' Lazy create the columns collection
            If Me._columns Is Nothing Then
                ' The handler forwards property changes of the columns to this band.
                Me._columns = New ColumnsCollection(Me)
                AddHandler Me._columns.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
            End If

            Return Me._columns
        End Get
    End Property

    ''' <summary>
    ''' Used by the property grid to determine if the columns needs to be serialized.
    ''' </summary>
    ''' <returns>True if the property should be serialized, false otherwise.</returns>
    Protected Function ShouldSerializeColumns() As Boolean
        If Me._columns IsNot Nothing Then
            Dim en As ColumnEnumerator = Me._columns.GetEnumerator()
            While en.MoveNext()
                Dim c As UltraGridColumn = en.Current
                If c.ShouldSerialize() Then
                    Return True
                End If
            End While
        End If

        Return False
    End Function

    ''' <summary>
    ''' Removes the unbound columns and resets the remaining columns.
    ''' </summary>
    Public Sub ResetColumns()
        If Me._columns IsNot Nothing Then
            ' Unbound columns are removed first, so only bound columns are reset.
            Me._columns.ClearUnbound()

            Dim column As UltraGridColumn
            Dim e As ColumnEnumerator = Me._columns.GetEnumerator()

            While e.MoveNext()
                column = e.Current
                column.Reset()

                ' Only headers that already exist are reset, so none are created here.
                If column.IsHeaderAllocated Then
                    column.Header.InternalResetVisiblePos()
                    Me.orderedColumnsDirty = True
                End If
            End While
        End If
    End Sub

    ''' <summary>
    ''' Contains the groups defined for the layout or band.
    ''' </summary>
    <LocalizedCategory("LC_Collection")>
    <LocalizedDescription("LD_UltraGridBand_P_Groups")>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property Groups() As GroupsCollection
        Get
            ' Lazy create the groups collection
            If Me._groups Is Nothing Then
                Me._groups = New GroupsCollection(Me)
                AddHandler Me._groups.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
            End If

            Return Me._groups
        End Get
    End Property

    ''' <summary>
    ''' Used by the property grid to determine if the property should be serialized.
    ''' </summary>
    ''' <returns>True if the property should be serialized, false otherwise.</returns>
    Protected Function ShouldSerializeGroups() As Boolean
        Return Me._groups IsNot Nothing AndAlso Me._groups.Count > 0
    End Function

    ''' <summary>
    ''' Used by the property grid to determine if the SortedColumns property should be serialized.
    ''' </summary>
    ''' <returns>True if the property should be serialized, false otherwise.</returns>
    Protected Function ShouldSerializeSortedColumns() As Boolean
        ' Column IDs that were loaded but not yet resolved still count as something to
        ' serialize.
        Return (Me._sortedColumns IsNot Nothing AndAlso
                (Me._sortedColumns.Count > 0 OrElse Me._sortedColumns.HasSerializedColumnIDs))
    End Function

    ''' <summary>
    ''' Clears out the Groups collection.
    ''' </summary>
    Public Sub ResetGroups()
        If Me._groups IsNot Nothing Then
            Me._groups.Clear()
        End If
    End Sub

End Class
