#Region "Namespaces"

Imports System.Runtime.Serialization
Imports System.Security.Permissions
Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Drawing.Drawing2D
Imports Infragistics.Win
Imports Infragistics.Shared
Imports Infragistics.Shared.Serialization
Imports System.Drawing.Design

#End Region ' Namespaces

''' <summary>
''' Collection of RowScrollRegion objects( indexable).
''' </summary>
<Serializable()> _
Public NotInheritable Class RowScrollRegionsCollection
    Inherits ScrollRegionsCollectionBase
    Implements ISerializable

    Private _metricsDirty As Boolean

    Private _initializingMetrics As Boolean

    Private _initialCapacity As Integer

    ''' <summary>
    ''' RowScrollRegionsCollection constructor.
    ''' </summary>
    ''' <param name="layout">The layout this collection belongs to</param>
    Public Sub New(ByVal layout As UltraGridLayout)
        MyBase.New(layout)
    End Sub

    ''' <summary>
    ''' Add method intended only for serialization.  Use the Add method on the layout or the split bar 
    ''' drop to add RowScrollRegions to the RowScrollRegionsCollection.
    ''' </summary>
    ''' <param name="obj"> The RowScrollRegion to add </param>
    ''' <returns> The index of the added region </returns>
    <EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> _
    Public Function Add(ByVal obj As Object) As Integer

        If obj Is Nothing Then
            Throw New ArgumentNullException()
        End If

        If Not TypeOf obj Is RowScrollRegion Then
            Throw New ArgumentException(SR.GetString("LE_ArgumentException_254"))
        End If

        ' A region can belong to only one collection, so one that already has a collection is
        ' refused.
        If Not DirectCast(obj, RowScrollRegion).Collection Is Nothing Then
            Throw New NotSupportedException()
        End If

        DirectCast(obj, RowScrollRegion).InitCollection(Me)
        Return AddScrollRegionHelper(DirectCast(obj, RowScrollRegion))
    End Function

    ''' <summary>
    ''' IsReadOnly property. Returns true.
    ''' </summary>
    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Indexer ( indexable by int ).
    ''' </summary>
    Public Default ReadOnly Property Item(ByVal index As Integer) As RowScrollRegion
        Get
            Return DirectCast(Me.List(index), RowScrollRegion)
        End Get
    End Property

    Private Sub ISerializable_GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        ' Each region is stored under its index as name. Count is stored beside them, and the
        ' deserializing constructor uses it as the initial capacity.
        Utils.SerializeProperty(info, "Count", Me.Count)

        Dim i As Integer
        For i = 0 To Me.Count - 1 Step 1
            Utils.SerializeProperty(info, i.ToString, Me(i))
        Next i

        MyBase.SerializeTag(info)
    End Sub

    ''' <summary>
    ''' Makes this collection match source. Surplus regions are disposed and removed from the
    ''' end, missing ones are added, and then each region copies the one at the same index. The
    ''' tag is copied only when source would serialize it.
    ''' </summary>
    Friend Sub InitializeFrom(ByVal source As RowScrollRegionsCollection, ByVal propertyCategories As PropertyCategories)
        Dim i As Integer

        If source.ShouldSerializeTag Then
            tagValue = source.Tag
        End If

        Dim changeCount As Integer = Me.Count - source.Count

        If changeCount > 0 Then

            ' Example: 5 regions here and 3 in source removes indexes 4 and then 3. Going from
            ' the end keeps the lower indexes in place.
            For i = Me.Count To (source.Count + 1) Step -1
                Me.Item(i - 1).Dispose()
                MyBase.InternalRemove(i - 1)
            Next i

        End If

        If changeCount < 0 Then

            ' Example: 2 regions here and 4 in source runs for i = 2 and 3, adding two
            ' regions.
            For i = Me.Count To (source.Count - 1) Step 1
                Dim rsr As New RowScrollRegion(Me)
                Me.AddScrollRegionHelper(rsr)
            Next i

        End If

        For i = 0 To Me.Count - 1
            Me(i).InitializeFrom(source(i))
        Next i
    End Sub

    Friend Function Clone() As RowScrollRegionsCollection
        Dim newRowColRegionColl As New RowScrollRegionsCollection(Me.Layout)

        Dim i As Integer
        For i = 0 To Me.Count - 1

            Dim newRowColRegion As New RowScrollRegion(newRowColRegionColl)
            newRowColRegion.InitializeFrom(Me.Item(i))
            newRowColRegionColl.AddScrollRegionHelper(newRowColRegion)
        Next i

        Return newRowColRegionColl
    End Function

    Private Function AddScrollRegionHelper(ByVal rsr As RowScrollRegion) As Integer
        AddHandler rsr.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
        Dim index As Integer = MyBase.InternalAdd(rsr)
        Return index
    End Function

    Friend Sub Clear()
        ' we must unwire the event handlers and dispose the regions 
        ' before calling InternalClear
        Dim rowScrollRegion As RowScrollRegion
        Dim enumerator As RowScrollRegionEnumerator = Me.GetEnumerator()

        While enumerator.MoveNext()
            rowScrollRegion = enumerator.Current
            RemoveHandler rowScrollRegion.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
            rowScrollRegion.Dispose()
        End While

        MyBase.InternalClear()

        Me._metricsDirty = True
    End Sub


    ''' <summary>
    ''' Regions are added in the order the entries are enumerated, without a collection or a
    ''' SubObjectPropChanged handler; InitLayout supplies both.
    ''' </summary>
    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Dim entry As SerializationEntry
        Dim enumerator As SerializationInfoEnumerator
        Dim row As RowScrollRegion
        enumerator = info.GetEnumerator()
        Do While enumerator.MoveNext()
            entry = enumerator.Current
            If entry.ObjectType Is GetType(RowScrollRegion) Then
                row = DirectCast(Utils.DeserializeProperty(entry, GetType(RowScrollRegion), Nothing), RowScrollRegion)
                If row IsNot Nothing Then
                    MyBase.InternalAdd(row)
                End If
            Else
                Select Case entry.Name
                    Case "Count"
                        ' Count only sets the initial capacity, never lowering a value already
                        ' read.
                        Me._initialCapacity = Math.Max(Me._initialCapacity, CInt(Utils.DeserializeProperty(entry, GetType(Integer), Me._initialCapacity)))
                    Case "Tag"
                        MyBase.DeserializeTag(entry)
                End Select
            End If
        Loop
    End Sub


    ''' <summary>
    ''' Gives each region this collection and wires its SubObjectPropChanged handler, which the
    ''' deserializing constructor does not do.
    ''' </summary>
    Friend Sub InitLayout(ByVal layout As UltraGridLayout)
        Me.Layout = layout
        Dim i As Integer
        For i = 0 To Me.Count - 1 Step 1
            Me(i).InitCollection(Me)
            AddHandler Me(i).SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
        Next i
    End Sub

    Protected Overrides ReadOnly Property InitialCapacity() As Integer
        Get
            Return Me._initialCapacity
        End Get
    End Property

    Friend ReadOnly Property AreCardsInView() As Boolean
        Get
            Dim cardsInView As Boolean = False

            Dim i As Integer
            For i = 0 To Me.Layout.Bands.Count - 1 Step 1
                If Not Me.Layout.Bands(i).HiddenResolved AndAlso Me.Layout.Bands(i).CardView Then
                    cardsInView = True
                    Exit For
                End If
            Next i

            ' Regions are asked only when some visible band uses card view; otherwise the
            ' answer is False without looping over the regions.
            If cardsInView Then
                Dim region As RowScrollRegion

                For i = 0 To Me.Count - 1
                    region = Me(i)
                    If region.AreCardsInView(False) Then
                        Return True
                    End If
                Next i
            End If

            Return False
        End Get
    End Property 'AreCardsInView

    Protected Overrides Sub OnDispose()
        Me.Clear()
    End Sub

    ''' <summary>
    ''' Returns true if the collection can accommodate another scroll region.
    ''' </summary>
    Public ReadOnly Property IsSplitBoxVisible() As Boolean
        Get
            ' False once the count reaches Layout.MaxRowScrollRegions.
            Return Me.Count < Me.Layout.MaxRowScrollRegions
        End Get
    End Property

    Friend Overrides Function AreScrollbarsVisible(ByVal fAssumeColScrollbarsVisible As Boolean) As Boolean
        Dim i As Integer
        For i = 0 To Me.Count - 1
            Dim tmp As RowScrollRegion = Me.Item(i)
            If Not tmp Is Nothing Then
                If tmp.WillScrollbarBeShown(fAssumeColScrollbarsVisible) Then
                    Return True
                End If
            End If
        Next i
        Return False
    End Function

    Friend Sub OnSplitBoxDrop(ByVal point As Point)
        ' figure out which row to split and depositing split box into that row
        Dim splitBarWidth As Integer = Me.Layout.SplitterBarWidth
        Dim currentRowScrollRegion As RowScrollRegion
        Dim rowScrollRegionEnumerator As RowScrollRegionEnumerator = Me.GetEnumerator()

        While rowScrollRegionEnumerator.MoveNext()
            currentRowScrollRegion = rowScrollRegionEnumerator.Current

            ' A split happens only inside a region, more than one splitter bar width from both
            ' of its edges. Example: origin 100, extent 200 and bar 4 accept Y from 105 to
            ' 295, which splits at Y - 100. Only the first matching region is tried.
            If point.Y > currentRowScrollRegion.Origin + splitBarWidth AndAlso point.Y < currentRowScrollRegion.Origin + currentRowScrollRegion.Extent - splitBarWidth Then
                Try
                    ' A failing Split is ignored and the drop has no further effect.
                    currentRowScrollRegion.Split(point.Y - currentRowScrollRegion.Origin)

                Catch
                End Try

                Exit While
            End If

        End While

    End Sub 'OnSplitBoxDrop

    ''' <summary>
    ''' Resizes rsr by deltaY. A region dragged below 2 pixels is removed and its space goes to
    ''' the next visible region. A drag that comes within one splitter bar width of the next
    ''' region's bottom removes one of the two regions instead of resizing both.
    ''' </summary>
    Friend Sub OnResize(ByVal rsr As RowScrollRegion, ByVal deltaY As Integer)

        Dim splitBarWidth As Integer = Me.Layout.SplitterBarWidth
        Dim extent As Integer = rsr.Extent + deltaY
        Dim y2 As Integer = rsr.Origin + extent
        Dim nextRowScrollRegion As RowScrollRegion = Me.GetNextVisibleRegion(rsr, False)
        Dim rsrToRemove As RowScrollRegion = Nothing
        Dim rsrToResize As RowScrollRegion = Nothing

        If extent < 2 Then
            rsrToRemove = rsr
            rsrToResize = nextRowScrollRegion

        ElseIf Not nextRowScrollRegion Is Nothing AndAlso y2 >= nextRowScrollRegion.Origin + nextRowScrollRegion.Extent - splitBarWidth Then

            ' A Fixed next region keeps its size, so the dragged region is removed and no
            ' region is enlarged.
            If SizingMode.Fixed = nextRowScrollRegion.SizingMode Then
                rsrToRemove = rsr

            Else
                rsrToRemove = nextRowScrollRegion
                rsrToResize = rsr
            End If

        Else
            rsrToResize = rsr

        End If

        If Not rsrToRemove Is Nothing Then
            ' The surviving region starts at the upper of the two origins, so it covers the
            ' space of both.
            Dim origin As Integer = rsrToRemove.Origin
            If Not rsrToResize Is Nothing AndAlso rsrToResize.Origin < origin Then
                origin = rsrToResize.Origin
            End If

            If Not rsrToResize Is Nothing Then
                ' The splitter bar between the two regions goes away with the removal, so its
                ' width is added back. Example: extents 100 and 80 with a 4 pixel bar give
                ' 184.
                extent = rsrToResize.Extent + rsrToRemove.Extent + splitBarWidth
            End If

            Me.Remove(rsrToRemove)

            ' Be sure that the RowScrollRegion was really removed.
            Dim i As Integer = Me.IndexOf(rsrToRemove)
            ' If the region is still listed, the removal did not take place and no size is
            ' changed.
            If i >= 0 Then Return

            If Not rsrToResize Is Nothing Then
                rsrToResize.SetOriginAndExtent(origin, extent)
            End If

            Me.Layout.UpdateUIElementRect()

        Else

            If Not rsrToResize Is Nothing Then
                ' Plain resize: the space is taken from the next visible region through
                ' SetExtent.
                Me.SetExtent(rsrToResize, extent)
            End If
        End If

    End Sub ' OnResize

    Friend ReadOnly Property MetricsDirty() As Boolean
        Get
            Return Me._metricsDirty
        End Get
    End Property

    Friend ReadOnly Property InitializingMetrics() As Boolean
        Get
            Return Me._initializingMetrics
        End Get
    End Property

    ' Initializes metrics for all the row scroll regions
    ' without actually rendering anything.
    '
    Friend Sub InitializeMetrics()
        If Not Me._metricsDirty Then
            Return
        End If
        ' Cleared before regenerating, so a call made while rows are being regenerated returns
        ' at once.
        Me._metricsDirty = False

        Me._initializingMetrics = True
        Try
            Dim i As Integer
            For i = 0 To Me.Count - 1
                Me.Item(i).RegenerateVisibleRows()
            Next i
        Finally
            ' Reset in Finally so a failing RegenerateVisibleRows does not leave
            ' InitializingMetrics True.
            Me._initializingMetrics = False
        End Try

        ' Row positions may have changed, so the edit text box is moved back onto its cell.
        ' Errors while moving it are ignored.
        If Not Me.Layout.ActiveCell Is Nothing AndAlso Me.Layout.ActiveCell.IsInEditMode Then
            Try
                If Not Me.Layout.ActiveCell Is Nothing Then
                    Me.Layout.ActiveCell.RepositionTextBoxCtl()
                End If
            Catch
            End Try
        End If
    End Sub

    Friend Overrides Sub CheckIfSizeChanged()
        Dim i As Integer
        For i = 0 To Me.Count - 1
            Me.Item(i).CheckIfSizeChanged()
        Next i
    End Sub

    Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As PropChangeInfo)


        ' Changes in a region are passed on as a RowScrollRegion change of this collection.
        MyBase.NotifyPropChange(PropertyIds.RowScrollRegion, propChange)

        If TypeOf propChange.PropId Is PropertyIds Then

            Select Case CType(propChange.PropId, PropertyIds)

                ' Hiding or removing a region, or changing its scrollbar, alters the grid's
                ' element layout, so the grid element is dirtied.
                Case PropertyIds.Hidden, PropertyIds.Remove, PropertyIds.Scrollbar

                    Me.Layout.DirtyGridElement()

            End Select

        End If
    End Sub

    Friend Overrides Sub InitFirstRegion()
        If Me.Count < 1 Then
            Dim rsr As New RowScrollRegion(Me)
            Me.List.Add(rsr)

            AddHandler rsr.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
        End If
    End Sub

    ''' <summary>
    ''' Walks from the last index down, so nextVisibleRegion always holds the nearest visible
    ''' region after the current index. At startRegion it returns that region, or Nothing when
    ''' there is none and wrap is False. With wrap it keeps going and ends on the visible region
    ''' with the lowest index, which can be startRegion itself. If startRegion is not in the
    ''' collection, the result is the lowest-index visible region.
    ''' </summary>
    Friend Function GetNextVisibleRegion(ByVal startRegion As RowScrollRegion, ByVal wrap As Boolean) As RowScrollRegion
        If Me.Count < 1 Then
            Return Nothing
        End If

        Dim nextVisibleRegion As RowScrollRegion = Nothing
        Dim i As Integer

        For i = Me.Count - 1 To 0 Step -1
            If Object.ReferenceEquals(startRegion, Me.Item(i)) Then
                ' The loop returns if the starting region is found AND
                ' NOT one of the following terminations occur:
                '   1) a visible region has not been found and wrap is false. ( i.e. don't wrap )
                '   2) a visible region has been found and wrap is true. ( i.e. don't check any more regions
                ' 
                If nextVisibleRegion IsNot Nothing OrElse Not wrap Then
                    Return nextVisibleRegion
                End If
            End If

            ' Checked after the match, so startRegion is not taken as its own successor before
            ' wrapping.
            If Not Me.Item(i).Hidden Then
                nextVisibleRegion = Me.Item(i)
            End If
        Next i

        Return nextVisibleRegion
    End Function 'GetNextVisibleRegion

    ''' <summary>
    ''' Mirror of GetNextVisibleRegion: walks forward and, with wrap, ends on the visible region
    ''' with the highest index.
    ''' </summary>
    Friend Function GetPreviousVisibleRegion(ByVal startRegion As RowScrollRegion, ByVal wrap As Boolean) As RowScrollRegion
        If Me.Count <= 0 Then
            Return Nothing
        End If

        Dim previousRegion As RowScrollRegion = Nothing
        Dim i As Integer
        For i = 0 To Me.Count - 1
            If Object.ReferenceEquals(startRegion, Me.Item(i)) Then
                ' The loop returns if the starting region is found AND
                ' NOT one of the following terminations occur:
                '   1) a visible region has not been found and wrap is false. ( i.e. don't wrap )
                '   2) a visible region has been found and wrap is true. ( i.e. don't check any more regions
                '
                If previousRegion IsNot Nothing OrElse Not wrap Then
                    Return previousRegion
                End If
            End If

            If Not Me.Item(i).Hidden Then
                previousRegion = Me.Item(i)
            End If
        Next i

        Return previousRegion
    End Function 'GetPreviousVisibleRegion

    ''' <summary>
    ''' Resizes  rsr and the one(s) after it to make rsr have newExtent.
    ''' </summary>
    Friend Sub SetExtent(ByVal rsr As RowScrollRegion, ByVal newExtent As Integer)
        Dim grid As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)

        ' Resizing from inside a BeforeRowRegionSize or BeforeRowRegionSplit handler is
        ' refused.
        If Not grid Is Nothing AndAlso (grid.EventManager.InProgress(GridEventIds.BeforeRowRegionSize) OrElse grid.EventManager.InProgress(GridEventIds.BeforeRowRegionSplit)) Then
            Throw New InvalidOperationException(SR.GetString("LE_InvalidOperationException_256"))
        End If

        ' Space comes from the next visible region, not the next by index; hidden regions in
        ' between are not touched.
        Dim nextRegion As RowScrollRegion = Me.GetNextVisibleRegion(rsr, False)

        If nextRegion Is Nothing Then
            ' This shouldn't happen, but we should check for it.
            Throw New InvalidOperationException(SR.GetString("LE_InvalidOperationException_61"))
        End If

        Dim thisOrigin As Integer = rsr.Origin
        Dim thisExtent As Integer = rsr.Extent
        Dim nextOrigin As Integer = nextRegion.Origin
        Dim nextExtent As Integer = nextRegion.Extent
        Dim deltaY As Integer

        ' Negative sizes are rejected before any capping.
        If newExtent < 0 Then
            Throw New ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_256"))
        End If

        ' Cap the scroll region extents to the size of the grid.
        ' Be sure this case is handled when the grid isn't big enough
        ' to fit both scroll regions.
        Dim maxSRExtent As Integer = thisExtent + nextExtent - SystemInformation.HorizontalScrollBarHeight

        ' The next region keeps at least the height of a horizontal scrollbar. Example:
        ' extents 200 and 150 with a 17 pixel scrollbar cap newExtent at 333. When the two
        ' regions together are no taller than a scrollbar, the cap is skipped.
        If newExtent > maxSRExtent AndAlso maxSRExtent > 0 Then
            newExtent = maxSRExtent
        End If

        If newExtent < 0 Then
            newExtent = 0
        End If

        ' The next region moves down and shrinks by the same amount, so the combined span of
        ' both stays the same. Example: extents 200 and 150 with newExtent 250 give deltaY 50,
        ' so the next region's origin grows by 50 and its extent drops to 100.
        deltaY = newExtent - thisExtent
        rsr.SetOriginAndExtent(thisOrigin, newExtent)
        nextRegion.SetOriginAndExtent(nextOrigin + deltaY, nextExtent - deltaY)

        If Not grid Is Nothing Then
            Dim args As New BeforeRowRegionSizeEventArgs(rsr, nextRegion)
            ' The event fires after the new sizes are applied, so handlers see them. On Cancel
            ' the saved origins and extents are put back.
            grid.FireEvent(GridEventIds.BeforeRowRegionSize, args)

            If args.Cancel Then
                rsr.SetOriginAndExtent(thisOrigin, thisExtent)
                nextRegion.SetOriginAndExtent(nextOrigin, nextExtent)
            End If
        End If

        Me.Layout.DirtyGridElement()

        rsr.PositionScrollbar(True)
        nextRegion.PositionScrollbar(True)

        ' Visible rows have to be regenerated for the new sizes on the next InitializeMetrics.
        Me._metricsDirty = True
    End Sub

    ''' <summary>
    ''' Removes extra scroll regions[1 onwards]. 
    ''' </summary>
    Public Overrides Sub Reset()
        MyBase.Reset()

        ' remove all RowScrollRegions except the first
        Dim i As Integer
        Dim rsr As RowScrollRegion
        ' Runs from the end down to index 1 so removals don't shift the indexes still to
        ' visit. The first region always stays.
        For i = Me.List.Count - 1 To 1 Step -1
            rsr = DirectCast(Me.List.Item(i), RowScrollRegion)

            ' unwire the event handlers and dispose the regions 
            '
            RemoveHandler rsr.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
            rsr.Dispose()

            MyBase.InternalRemove(rsr)
        Next i

        Me._metricsDirty = True

        MyBase.NotifyPropChange(PropertyIds.Remove)
    End Sub 'Reset

    Friend ReadOnly Property DefaultActiveRegion() As RowScrollRegion
        Get
            ' default active regions is the top most visible region
            ' 
            If Me.Count < 1 Then
                Return Nothing
            End If

            Dim rsr As RowScrollRegion
            Dim i As Integer
            ' Returns the visible region with the lowest index, or Nothing when all regions
            ' are hidden.
            For i = 0 To Me.Count - 1
                rsr = Me.Item(i)
                If rsr.Hidden = False Then
                    Return rsr
                End If
            Next i

            Return Nothing
        End Get
    End Property

    Friend Sub OnRowDeleted(ByVal deletedRow As UltraGridRow)
        Dim i As Integer
        For i = 0 To Me.Count - 1
            ' Only regions whose first row is the deleted row are rebuilt.
            If Me.Item(i).FirstRow Is deletedRow Then
                Me.Item(i).SetDestroyVisibleRows(True, True)
            End If
        Next i
    End Sub

    ' Resets the first row of each region whose first row belongs to the
    ' passed in rows collection or to a descendant of it.
    '
    Friend Sub ResetFirstRowIfDescendantOf(ByVal rows As RowsCollection)
        Dim i As Integer
        For i = 0 To Me.Count - 1
            Dim rsr As RowScrollRegion = Me.Item(i)
            Dim row As UltraGridRow = rsr.FirstRow

            ' Walks up through the parent rows. The first row whose parent collection is rows
            ' sets the region back to the first visible row of rows.
            While Not row Is Nothing
                If row.ParentCollection Is rows Then
                    rsr.SetFirstRow(rows.GetFirstVisibleRow())
                    Exit While
                End If

                row = row.ParentRow
            End While
        Next i
    End Sub

    Friend Sub DirtyAllVisibleRows()
        Me.DirtyAllVisibleRows(False)
    End Sub

    Friend Sub DirtyAllVisibleRows(ByVal setScrollToBeginning As Boolean)
        Dim i As Integer
        For i = 0 To Me.Count - 1
            Me.Item(i).SetDestroyVisibleRows(True, setScrollToBeginning)
        Next i
    End Sub

    Friend Sub VerifyAllScrollbarPositions()
        Dim i As Integer
        For i = 0 To Me.Count - 1
            Me.Item(i).PositionScrollbar(True)
        Next i
    End Sub

    ''' <summary>
    ''' Returns an enumerator that can iterate through a RowScrollRegionCollection.
    ''' </summary>
    Public Shadows Function GetEnumerator() As RowScrollRegionEnumerator
        Return New RowScrollRegionEnumerator(Me)
    End Function

    ''' <summary>
    ''' Copies the RowScrollRegionCollection to an array of RowScrollRegions ( implementation of the ICollection interface )
    ''' </summary>
    Public Overloads Sub CopyTo(ByVal array() As RowScrollRegion, ByVal index As Integer)
        MyBase.CopyTo(array, index)
    End Sub


    ''' <summary>
    ''' Type-specific enumeration class, used by RowScrollRegionsCollection.GetEnumerator.
    ''' </summary>
    Public Class RowScrollRegionEnumerator
        Inherits DisposableObjectEnumeratorBase

        Public Sub New(ByVal rowScrollRegions As RowScrollRegionsCollection)
            MyBase.New(rowScrollRegions)
        End Sub

        ''' <summary>
        ''' Gets the current element in the collection.
        ''' </summary>
        Public Shadows ReadOnly Property Current() As RowScrollRegion
            Get
                Return DirectCast(MyBase.Current, RowScrollRegion)
            End Get
        End Property

    End Class


End Class 'RowScrollRegionsCollection

#Region "RowColRegionUIElements"

''' <summary>
''' The RowSelectorUIElement bar in the grid. It is positioned adjacent to the left/right 
''' edges of rows and it allows selection of rows. It also serves as the tag line for 
''' editing cells within the row and it displays icons on the current row. In the presence 
''' of Summary Rows it displays icons that allows the user to toggle the visibility of 
''' summary rows.
''' </summary>
Public Class RowSelectorUIElement
    Inherits AdjustableUIElement

    Friend Sub New(ByVal parent As UIElement)
        MyBase.New(parent, False, True)
    End Sub

    Protected Overrides Sub PositionChildElements()
    End Sub

    Public ReadOnly Property Row() As UltraGridRow
        Get
            Return CType(Me.Parent.GetContext(GetType(UltraGridRow)), UltraGridRow)
        End Get
    End Property

    ''' <summary>
    ''' Method thats called when the element is clicked.
    ''' </summary>
    Protected Overrides Sub OnClick()
        Dim grid As UltraGrid = TryCast(Me.Row.Layout.Grid, UltraGrid)

        ' We want to not do any processing if the grid doesn't have input focus.
        ' 
        If Not grid Is Nothing AndAlso Not grid.HasFocus Then
            Return
        End If

        Me.Row.Band.Layout.Grid.ActiveRow = Me.Row
        Me.Row.SetFocusAndActivate()
    End Sub

    ''' <summary>
    ''' Initialize the appearance data.
    ''' </summary>
    ''' <param name="appearance">Appearance data struct</param>
    ''' <param name="requestedProps">Appearance properties that need to be resolved</param>
    Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        Me.Row.ResolveRowSelectorAppearance(appearance, requestedProps)
    End Sub

    Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle
        Get
            Return Me.Row.Band.BorderStyleRowSelectorResolved
        End Get
    End Property

    ''' <summary>
    ''' Returns which borders to draw.
    ''' </summary>
    Public Overrides ReadOnly Property BorderSides() As System.Windows.Forms.Border3DSide
        Get
            ' Always draw all 4 borders.
            '
            Return Border3DSide.Left Or Border3DSide.Top Or Border3DSide.Right Or Border3DSide.Bottom Or Border3DSide.Middle
        End Get
    End Property

    Public Overrides ReadOnly Property Adjustable() As Boolean
        Get
            ' Resizing from the selector is off for fixed-height rows and when sizing is
            ' limited to row borders.
            Return Not Me.Row.IsFixedHeight AndAlso Me.Row.Band.RowSizingAreaResolved <> Infragistics.Win.UltraWinGrid.RowSizingArea.RowBordersOnly
        End Get
    End Property

    ''' <summary>
    ''' Return the mouse cursor for the given point
    ''' </summary>
    Public Overrides Function GetAdjustableCursor(ByVal point As Point) As Cursor
        ' A sizing cursor is shown only where an up-down adjustment is allowed. The layout's
        ' auto-size cursor is used when auto-sizing is possible and one is set; otherwise
        ' SizeNS is used.
        If Me.SupportsUpDownAdjustmentsFromPoint(point) Then
            If Me.SupportsAutoSizing Then
                Dim autoCursor As Cursor = Me.Row.Band.Layout.RowAutoSizeCursor
                If Nothing <> autoCursor Then Return autoCursor
            End If
            Return Cursors.SizeNS
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns an adjustement range for the given cell in the RectAdjustmentRange struct. Returns true 
    ''' to tell the ui controller not to do the default processing i.e. to ignore default values it may 
    ''' return in the Rect. Returns false to lt the UI Controller fill in the Rect with its own default values.
    ''' </summary>
    Public Overrides Sub GetAdjustmentRange(ByVal point As Point, ByRef range As UIElementAdjustmentRangeParams)
        ' call the base class implementation first
        '
        MyBase.GetAdjustmentRange(point, range)

        If Not Me.SupportsUpDownAdjustmentsFromPoint(point) Then
            Return
        End If

        Dim row As UltraGridRow = Me.Row
        Dim band As UltraGridBand = Me.Row.Band

        If Not row Is Nothing AndAlso Not band Is Nothing Then
            ' Fixed row sizing keeps the base class range.
            If band.IsRowSizingFixed Then
                Return
            End If

            Dim dataAreaRect As Rectangle = MyBase.GetAncestor(GetType(DataAreaUIElement)).Rect
            Dim rowColRegionRect As Rectangle = MyBase.GetAncestor(GetType(RowColRegionIntersectionUIElement)).Rect

            Dim currentMinRowHeight As Integer = row.MinRowHeight

            If Me.Rect.Height > currentMinRowHeight Then
                ' maxDeltaUp is negative and keeps the row from going below MinRowHeight.
                ' Example: height 40 and MinRowHeight 20 give -20, unless the region's bottom
                ' is closer to the row's top.
                range.maxDeltaUp = -Math.Min(rowColRegionRect.Bottom - Me.Rect.Top, Me.Rect.Height - currentMinRowHeight)
            Else
                range.maxDeltaUp = 0
            End If

            ' The row may grow only until it is one pixel above the region's bottom, and never
            ' by a negative amount.
            range.maxDeltaDown = Math.Max(0, (rowColRegionRect.Bottom - Me.Rect.Bottom - 1))

            ' The drag bar spans the full width of the data area.
            range.upDownAdjustmentBar.X = dataAreaRect.Left
            range.upDownAdjustmentBar.Width = dataAreaRect.Width

        End If

    End Sub

    ''' <summary>
    ''' Performs the adjustemnt defined by the delta point passed in. 
    ''' </summary>
    Public Overrides Sub ApplyAdjustment(ByVal delta As Point)
        Dim row As UltraGridRow = Me.Row

        If delta.Y <> 0 Then
            Dim newBaseHeight As Integer = row.BaseHeight + delta.Y

            ' If a cell is in edit mode and ExitEditMode returns True, the resize is
            ' abandoned.
            If Not Me.Row.Layout.ActiveCell Is Nothing AndAlso Me.Row.Layout.ActiveCell.IsInEditMode AndAlso Me.Row.Layout.ActiveCell.ExitEditMode() Then
                Return
            End If

            ' Call ResizeRow() so RowSizing.Free and RowSizing.AutoFree
            ' can be handled differently
            row.Band.ResizeRow(row, newBaseHeight, True)

            ' if the row is outside the scrollable area, scroll to bring it into view
            Dim scrollableRegion As RowScrollRegion = DirectCast(MyBase.Parent.GetContext(GetType(RowScrollRegion), True), RowScrollRegion)

            If Not scrollableRegion Is Nothing Then
                scrollableRegion.ScrollRowIntoView(row)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Used to draw the image in the UI Element.
    ''' </summary>
    ''' <param name="drawParams"></param>
    Protected Overrides Sub DrawImage(ByRef drawParams As UIElementDrawParams)

        ' Check for the image and just return if there is an image.
        ' 
        Dim appearance As New AppearanceData
        Dim flags As AppearancePropFlags = AppearancePropFlags.Image Or AppearancePropFlags.ImageVAlign Or AppearancePropFlags.ImageHAlign
        Me.InitAppearance(appearance, flags)

        If appearance.HasPropertyBeenSet(AppearancePropFlags.Image) Then

            Dim img As Image = appearance.GetImage(Me.Row.Layout.Grid.ImageList)

            If Not img Is Nothing Then

                Dim rect As Rectangle = Me.RectInsideBorders
                Dim sz As Size = img.Size

                Dim adjustedRect As Rectangle = Rectangle.Empty

                ' An image smaller than the area in both directions is drawn at its own size.
                ' Otherwise it is scaled by one ratio on both sides, so it fits without
                ' distortion. Example: area 10x20 and image 16x16 give ratios 0.625 and 1.25,
                ' so the image is drawn at 10x10.
                If sz.Width < rect.Width AndAlso sz.Height < rect.Height Then
                    adjustedRect = New Rectangle(rect.Location, sz)
                Else

                    Dim widthRatio As Double = CDbl(rect.Width) / CDbl(sz.Width)
                    Dim heightRatio As Double = CDbl(rect.Height) / CDbl(sz.Height)
                    Dim ratio As Double = Math.Min(widthRatio, heightRatio)

                    adjustedRect = New Rectangle(rect.X, rect.Y, CInt(Fix(ratio * sz.Width)), CInt(Fix(ratio * sz.Height)))
                End If

                ' Left and Top keep the area's origin; any other alignment centers the image.
                Select Case appearance.ImageHAlign
                    Case HAlign.Right
                        adjustedRect.X = rect.Right - adjustedRect.Width
                    Case HAlign.Left
                    Case Else
                        adjustedRect.X += (rect.Width - adjustedRect.Width) \ 2
                End Select

                Select Case appearance.ImageVAlign
                    Case VAlign.Bottom
                        adjustedRect.Y = rect.Bottom - adjustedRect.Height
                    Case VAlign.Top
                    Case Else
                        adjustedRect.Y += (rect.Height - adjustedRect.Height) \ 2
                End Select

                drawParams.DrawImage(img, adjustedRect, New Rectangle(New Point(), sz), Nothing)
                ' An appearance image replaces the state icons.
                Return
            End If

        End If

        ' Nothing more to draw without a grid or in print and export layouts.
        ' 
        Dim band As UltraGridBand = Me.Row.Band
        Dim grid As UltraGrid = TryCast(band.Layout.Grid, UltraGrid)
        Dim layout As UltraGridLayout = band.Layout
        If grid Is Nothing OrElse layout.IsPrintLayout OrElse layout.IsExportLayout Then
            Return
        End If

        ' No icon or image should be drawn if the grid is disabled.
        If Not CType(grid, Control).Enabled Then
            Return
        End If

        Dim icon As Icon = Nothing

        ' Icon order: the template add row first, then changed rows (active or not, added or
        ' modified), then the unchanged active row. Other rows get no icon.
        If Me.Row.IsTemplateAddRow Then
            icon = grid.RowAddedIcon
        ElseIf Me.Row.DataChanged Then

            If Me.Row Is Me.Row.Band.Layout.Grid.ActiveRow Then

                If Me.Row.IsAddRow Then
                    icon = grid.ActiveRowAddedIcon
                Else
                    icon = grid.ActiveRowModifiedIcon
                End If

            ElseIf Me.Row.IsAddRow Then
                icon = grid.RowAddedIcon
            Else
                icon = grid.RowModifiedIcon
            End If

        ElseIf Me.Row Is grid.ActiveRow Then
            icon = grid.ActiveRowIcon
        End If

        ' Draw the icon with its red pixels replaced by the fore color 
        ' of the row selector element.
        '
        ' ------------------------------------------------------------------------------
        If icon IsNot Nothing Then
            Dim bmp As Bitmap = icon.ToBitmap()

            Dim foreColor As Color = drawParams.AppearanceData.ForeColor
            ' Pure red pixels are replaced by the fore color. When the fore color is itself
            ' pure red nothing would change, so the pixel loop is skipped. Alpha is not
            ' compared.
            If foreColor.R <> 255 OrElse foreColor.G <> 0 OrElse foreColor.B <> 0 Then

                Dim i, j As Integer
                For i = 0 To icon.Width - 1
                    For j = 0 To icon.Height - 1
                        Dim c As Color = bmp.GetPixel(i, j)
                        If c.R = 255 AndAlso c.G = 0 AndAlso c.B = 0 Then bmp.SetPixel(i, j, foreColor)
                    Next j
                Next i

            End If

            ' The icon is centered on the whole element rectangle, not on the area inside the
            ' borders.
            Dim rect As Rectangle = MyBase.rectValue
            Dim pt As New Point(rect.Left + (rect.Width - icon.Width) \ 2, rect.Top + (rect.Height - icon.Height) \ 2)

            drawParams.DrawImage(bmp, New Rectangle(pt, bmp.Size), New Rectangle(Point.Empty, bmp.Size), Nothing)
            ' ToBitmap creates a new bitmap on every paint, so it is disposed after drawing.
            bmp.Dispose()
        End If
        ' ------------------------------------------------------------------------------
    End Sub

    Private ReadOnly Property SupportsAutoSizing() As Boolean
        Get
            ' Auto-sizing needs an adjustable selector and RowSizing set to Free or AutoFree.
            If Me.Row Is Nothing OrElse _
                Not Me.Adjustable OrElse _
                (RowSizing.Free <> Me.Row.Band.RowSizingResolved _
                AndAlso RowSizing.AutoFree <> Me.Row.Band.RowSizingResolved) Then

                Return False
            End If

            Return True
        End Get
    End Property

    Protected Overrides Sub OnDoubleClick(ByVal adjustableArea As Boolean)
        ' A double-click on the sizing area auto-sizes the row; anywhere else the base
        ' handling applies.
        If adjustableArea AndAlso Me.SupportsAutoSizing Then
            Me.Row.PerformAutoSize()
        Else
            MyBase.OnDoubleClick(adjustableArea)
        End If
    End Sub

End Class

''' <summary>
''' The area associated with splitting a RowScrollRegion into 2 vertically
''' </summary>
Public Class RowSplitBoxUIElement
    Inherits SplitterUIElement

    Private rowScrollRegions As RowScrollRegionsCollection

    Friend Sub New(ByVal parent As UIElement, ByVal rowScrollRegions As RowScrollRegionsCollection)
        MyBase.New(parent, False)

        Me.rowScrollRegions = rowScrollRegions

    End Sub

    Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        Dim layout As UltraGridLayout = If(Me.rowScrollRegions IsNot Nothing, Me.rowScrollRegions.Layout, Nothing)


        If layout IsNot Nothing Then
            If layout.GetHasAppearance(UltraGridLayout.LayoutAppearanceIndex.SplitterBarHorizontalAppearance) Then
                layout.SplitterBarHorizontalAppearance.MergeData(appearance, requestedProps)
            End If
        End If
    End Sub

    Public Overrides ReadOnly Property BorderSides() As System.Windows.Forms.Border3DSide
        Get
            ' draw all lines
            Return Border3DSide.Left Or Border3DSide.Right Or Border3DSide.Top Or Border3DSide.Bottom Or Border3DSide.Middle
        End Get
    End Property

    ''' <summary>
    ''' Performs the adjustemnt defined by the delta point passed in. 
    ''' </summary>
    Public Overrides Sub ApplyAdjustment(ByVal delta As Point)
        ' Drags shorter than the split box's own height are ignored.
        If delta.Y > Me.Rect.Height Then

            ' Offset delta by RowScrollRegion origin (rect)
            delta.Offset(Me.Rect.Left, Me.Rect.Top)
            Me.rowScrollRegions.OnSplitBoxDrop(delta)
        End If
    End Sub


    Protected Overrides Function OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs, ByVal adjustableArea As Boolean, ByRef captureMouseForElement As UIElement) As Boolean
        Dim retValue As Boolean = MyBase.OnMouseDown(e, adjustableArea, captureMouseForElement)

        ' exit edit mode if there is a cell or row edit operation active
        '
        If Not Me.rowScrollRegions Is Nothing AndAlso _
        Not Me.rowScrollRegions.Layout.ActiveCell Is Nothing Then

            Me.rowScrollRegions.Layout.ActiveCell.ExitEditMode()
        End If

        Return retValue
    End Function
End Class 'RowSplitBoxUIElement


''' <summary>
''' The area separating two RowScrollRegions from one another.
''' </summary>
Public Class RowSplitterBarUIElement
    Inherits SplitterUIElement

    Private _rowScrollRegion As RowScrollRegion

    Public Sub New(ByVal parent As UIElement)
        MyBase.New(parent, False)
    End Sub

    Friend Sub initialize(ByVal rowScrollRegion As RowScrollRegion)
        Me._rowScrollRegion = rowScrollRegion

        Me.PrimaryContext = rowScrollRegion
    End Sub

    Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        Dim layout As UltraGridLayout = If(Me.RowScrollRegion IsNot Nothing, Me.RowScrollRegion.Layout, Nothing)


        If layout IsNot Nothing Then
            If layout.GetHasAppearance(UltraGridLayout.LayoutAppearanceIndex.SplitterBarHorizontalAppearance) Then
                layout.SplitterBarHorizontalAppearance.MergeData(appearance, requestedProps)
            End If
        End If
    End Sub

    Public ReadOnly Property RowScrollRegion() As RowScrollRegion
        Get
            Return Me._rowScrollRegion
        End Get
    End Property

    Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle
        Get
            Return Me._rowScrollRegion.Layout.BorderStyleSplitter
        End Get
    End Property

    ''' <summary>
    ''' Returns true if the element supports UpDown adjustment at the specified
    ''' point
    ''' </summary>
    Public Overrides Function SupportsUpDownAdjustmentsFromPoint(ByVal point As Point) As Boolean

        ' Up-down dragging is allowed only when a Free region lies after this bar and another
        ' Free region lies at or before it. The region at Index + 1 is read only when this
        ' region is Fixed.
        If Not Me.RowScrollRegion.SizingMode = SizingMode.Fixed OrElse Not Me.RowScrollRegion.Layout.RowScrollRegions(Me.RowScrollRegion.Index + 1).SizingMode = SizingMode.Fixed Then
            Dim count As Integer = Me.RowScrollRegion.Layout.RowScrollRegions.Count
            Dim index As Integer = Me.RowScrollRegion.Index
            Dim i As Integer

            For i = index + 1 To count - 1
                If Me.RowScrollRegion.Layout.RowScrollRegions(i).SizingMode = SizingMode.Free Then

                    Dim j As Integer
                    For j = index To 0 Step -1

                        If Me.RowScrollRegion.Layout.RowScrollRegions(j).SizingMode = SizingMode.Free Then
                            Return True
                        End If
                    Next j
                End If
            Next i

        End If

        Return False
    End Function

    ''' <summary>
    ''' Performs the adjustemnt defined by the delta point passed in. 
    ''' </summary>
    Public Overrides Sub ApplyAdjustment(ByVal delta As Point)
        If delta.Y <> 0 Then
            ' A Fixed region is not resized alone. The walk goes up through the preceding
            ' regions and stops after the nearest Free one.
            If _rowScrollRegion.SizingMode = SizingMode.Fixed Then
                Dim i As Integer
                For i = _rowScrollRegion.Index To 0 Step -1
                    If _rowScrollRegion.Layout.RowScrollRegions(i).SizingMode = SizingMode.Free Then
                        _rowScrollRegion.Layout.RowScrollRegions.OnResize(_rowScrollRegion.Layout.RowScrollRegions(i), delta.Y)
                        Exit For
                    Else
                        _rowScrollRegion.Layout.RowScrollRegions.OnResize(_rowScrollRegion.Layout.RowScrollRegions(i), delta.Y)
                    End If
                Next i
            Else
                _rowScrollRegion.Layout.RowScrollRegions.OnResize(_rowScrollRegion, delta.Y)
            End If

            ' Fixed regions directly after this one are passed to OnResize as well, up to the
            ' first Free region.
            Dim j As Integer = _rowScrollRegion.Index + 1
            Do While j < _rowScrollRegion.Layout.RowScrollRegions.Count

                If _rowScrollRegion.Layout.RowScrollRegions(j).SizingMode = SizingMode.Free Then
                    Exit Do
                End If

                _rowScrollRegion.Layout.RowScrollRegions.OnResize(_rowScrollRegion.Layout.RowScrollRegions(j), delta.Y)
                j += 1
            Loop
        End If

    End Sub

    Protected Overrides Function OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs, ByVal adjustableArea As Boolean, ByRef captureMouseForElement As UIElement) As Boolean
        Dim retValue As Boolean = MyBase.OnMouseDown(e, adjustableArea, captureMouseForElement)

        ' exit edit mode if there is a cell or row edit operation active
        '
        If Not Me.RowScrollRegion Is Nothing AndAlso Not Me.RowScrollRegion.Layout.ActiveCell Is Nothing Then

            Me.RowScrollRegion.Layout.ActiveCell.ExitEditMode()
        End If

        Return retValue
    End Function
End Class 'RowSplitterBarUIElement

#End Region ' RowColRegionUIElements
