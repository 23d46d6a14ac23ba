' Gives each UltraGridGroup a header object and gives each band a keyed collection of its groups.
' GroupHeader forwards most sizing, swapping, activation and hidden-state questions to its group
' or to the band reached through it. When the group is first in its row, its header also spans the
' row selector area. GroupsCollection hooks each group's SubObjectPropChanged to its own handler
' and re-raises those changes as Group notifications. Some of its paths also keep the band's
' OrderedGroupHeaders in step with the collection. The enumerator, UI type editor and converter at
' the end serve typed iteration and the design-time property grid.
Option Explicit On

Imports System.Drawing
Imports Infragistics.Shared
Imports Infragistics.Shared.Serialization
Imports System.Windows.Forms
Imports System.Collections
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Runtime.Serialization


#Region "GroupHeader Class"

''' <summary>
''' A header bound to one UltraGridGroup through m_group; nearly every override reaches the group or
''' its band, so the header must be bound (by the Friend constructor or by InitGroup) before those
''' members are used.
''' </summary>
<Serializable()> _
Public NotInheritable Class GroupHeader
    Inherits HeaderBase
    Implements ISerializable

    ' Use the Group property instead.
    '
    Private m_group As UltraGridGroup


    ''' <summary>
    ''' Local copies of the first/last flags; the setters also push each value to the group, and
    ''' FirstItem decides whether the row selector width is added to or removed from the group's
    ''' width.
    ''' </summary>
    Private m_firstItem As Boolean = False
    Private m_lastItem As Boolean = False


    ''' <summary>
    ''' visiblePos starts at -1 so no position is cached until the VisiblePosition setter stores one
    ''' while the header is still unbound.
    ''' </summary>
    Friend Sub New(ByVal group As UltraGridGroup)
        Me.m_group = group

        Me.visiblePos = -1
    End Sub


    ''' <summary>
    ''' Deserialization leaves m_group unset; InitGroup must run afterwards before members that
    ''' dereference the group, such as Extent or the column navigation methods, are called.
    ''' </summary>
    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

        Me.visiblePos = -1

        Me.DeserializeHelper(info, context)

    End Sub

    ''' <summary>
    ''' Only the base class's data is written; no group-specific fields are added here.
    ''' </summary>
    Private Sub GetObjectData(ByVal info As SerializationInfo, _
        ByVal context As StreamingContext) Implements ISerializable.GetObjectData

        MyBase.GetObjectData(info, context)


    End Sub

    ''' <summary>
    ''' Rebinds the header to its group after deserialization or cloning, and then initializes the
    ''' appearance holder.
    ''' </summary>
    Friend Sub InitGroup(ByVal group As UltraGridGroup)
        Me.m_group = group
        Me.InitAppearanceHolder()


    End Sub

    ''' <summary>
    ''' MemberwiseClone is a shallow copy, so the clone points at the same UltraGridGroup and
    ''' carries the same first/last flags.
    ''' </summary>
    Friend Function Clone() As GroupHeader
        Dim retVal As GroupHeader = DirectCast(Me.MemberwiseClone(), GroupHeader)

        Return retVal
    End Function 'Clone

    Public Overrides ReadOnly Property Group() As UltraGridGroup
        Get
            Return Me.m_group
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing instead of throwing while the header is not yet bound to a group.
    ''' </summary>
    <Browsable(False)> _
    Public Overrides ReadOnly Property Band() As UltraGridBand
        Get



            If Me.m_group Is Nothing Then
                Return Nothing
            End If

            Return Me.m_group.Band

        End Get
    End Property

    ''' <summary>
    ''' Group headers pivot on column scroll regions only; CalcSelectionRange reads its pivot item
    ''' from the active ColScrollRegion for that reason.
    ''' </summary>
    Friend Overrides ReadOnly Property PivotOnRowScrollRegion() As Boolean

        Get
            Return False
        End Get

    End Property

    Friend Overrides ReadOnly Property PivotOnColScrollRegion() As Boolean

        Get
            Return True

        End Get

    End Property

    ''' <summary>
    ''' An uncaptioned group header shows its group's Key, or an empty string while unbound.
    ''' </summary>
    Friend Overrides ReadOnly Property DefaultHeaderCaption() As String

        Get
            If Me.Group Is Nothing Then
                Return String.Empty
            Else
                Return Me.Group.Key
            End If
        End Get

    End Property

    ''' <summary>
    ''' Width of the header in pixels; only the first group in the band also covers the row selector
    ''' column.
    ''' </summary>
    Friend Overrides ReadOnly Property Extent() As Integer

        Get

            ' if this is the first group
            ' then we want to add the size of the 
            ' row selector
            '
            Dim rowSelectorImageWidth As Integer = 0

            ' Example: a first group with Extent 200 and a RowSelectorExtent of 15 gives 215; any
            ' other group returns exactly the group's Extent.
            If Me.FirstItem AndAlso Me.Band IsNot Nothing Then
                rowSelectorImageWidth = Me.Band.RowSelectorExtent
                Return Me.Group.Extent + rowSelectorImageWidth
            Else
                Return Me.Group.Extent
            End If

        End Get

    End Property


    ''' <summary>
    ''' Scans the group's columns in collection order and returns the first that is not hidden and,
    ''' unless includeNonActivateable is True, whose header is not disabled; returns Nothing when no
    ''' column qualifies or the group has no column collection.
    ''' </summary>
    Friend Overrides Function GetFirstVisibleCol(ByVal includeNonActivateable As Boolean) As UltraGridColumn

        Dim cols As GroupColumnsCollection = Me.Group.Columns

        If cols Is Nothing Then
            Return Nothing
        End If

        Dim i As Integer
        For i = 0 To cols.Count - 1
            Dim col As UltraGridColumn = cols(i)

            If Not col.Hidden Then
                If includeNonActivateable OrElse Not col.Header.IsDisabled Then
                    Return col
                End If
            End If
        Next i


        Return Nothing
    End Function


    ''' <summary>
    ''' Walks the columns from last to first, remembering the most recent qualifying column; when
    ''' the walk reaches the given column, that remembered column is the nearest qualifying one
    ''' after it. Example: columns A,B,C,D with C hidden and column = B: D is remembered, C is
    ''' skipped, then B returns D. If the given column is not in the group, the result is Nothing.
    ''' </summary>
    Friend Overrides Function GetNextVisibleCol(ByVal column As UltraGridColumn, ByVal includeNonActivateable As Boolean) As UltraGridColumn

        Dim cols As GroupColumnsCollection = Me.Group.Columns

        If cols Is Nothing Then
            Return Nothing
        End If


        ' Only columns whose header shares this group header's exclusive column scroll region
        ' qualify as the next column.
        Dim activeNonExclusiveScrollRegion As ColScrollRegion = Me.ExclusiveColScrollRegion
        Dim returnCol As UltraGridColumn = Nothing


        Dim i As Integer, count As Integer = cols.Count - 1

        ' The candidate is set after the identity check, so the given column itself is never
        ' returned as its own successor.
        For i = count To 0 Step -1


            If column Is cols(i) Then
                Return returnCol

            End If


            Dim col As UltraGridColumn = cols(i)

            If Not col.Hidden Then
                If col.Header.ExclusiveColScrollRegion Is activeNonExclusiveScrollRegion Then
                    If includeNonActivateable OrElse Not col.Header.IsDisabled Then
                        returnCol = cols(i)

                    End If

                End If
            End If
        Next i

        Return Nothing
    End Function


    ''' <summary>
    ''' Mirror of GetNextVisibleCol: walks forward and returns the last qualifying column seen
    ''' before the given one. Example: A,B,C with B disabled, column = C and includeNonActivateable
    ''' False gives A.
    ''' </summary>
    Friend Overrides Function GetPrevVisibleCol(ByVal column As UltraGridColumn, ByVal includeNonActivateable As Boolean) As UltraGridColumn

        Dim cols As GroupColumnsCollection = Me.Group.Columns

        If cols Is Nothing Then
            Return Nothing
        End If

        Dim returnCol As UltraGridColumn = Nothing

        ' The region to match comes from the given column's header here, not from the group header
        ' as in GetNextVisibleCol.
        Dim activeNonExclusiveScrollRegion As ColScrollRegion = column.Header.ExclusiveColScrollRegion

        Dim i As Integer, count As Integer = cols.Count

        For i = 0 To count - 1

            Dim col As UltraGridColumn = cols(i)

            If column Is col Then
                Return returnCol

            End If


            If Not col.Hidden Then
                If col.Header.ExclusiveColScrollRegion Is activeNonExclusiveScrollRegion Then
                    If includeNonActivateable OrElse Not col.Header.IsDisabled Then
                        returnCol = col

                    End If

                End If

            End If
        Next i

        Return Nothing

    End Function


    ''' <summary>
    ''' Scans from the last column backwards; returnCol is overwritten on every step but is only
    ''' returned once a column passes the hidden and disabled checks, otherwise Nothing.
    ''' </summary>
    Friend Overrides Function GetLastVisibleCol(ByVal includeNonActivateable As Boolean) As UltraGridColumn

        Dim cols As GroupColumnsCollection = Me.Group.Columns

        If cols Is Nothing Then
            Return Nothing
        End If

        Dim returnCol As UltraGridColumn = Nothing

        Dim i As Integer, count As Integer = cols.Count

        For i = count - 1 To 0 Step -1
            Dim col As UltraGridColumn = cols(i)

            returnCol = col

            If Not col.Hidden Then

                If includeNonActivateable OrElse Not col.Header.IsDisabled Then
                    Return returnCol
                End If
            End If
        Next i

        Return Nothing
    End Function


    ''' <summary>
    ''' Group headers have a single level, so "above" can only mean the column itself. In VB AndAlso
    ''' binds tighter than OrElse, so Nothing is returned when topMost is False, or when the column
    ''' is disabled and disabled columns are excluded.
    ''' </summary>
    Friend Overrides Function GetVisibleColAbove(ByVal column As UltraGridColumn, ByVal topMost As Boolean, ByVal includeNonActivateable As Boolean) As UltraGridColumn

        If Not topMost OrElse _
            Not includeNonActivateable AndAlso column.Header.IsDisabled Then
            Return Nothing
        End If

        Return column

    End Function


    ''' <summary>
    ''' Same single-level rule as GetVisibleColAbove: the column itself is returned only for a
    ''' bottom-most request on a column that is not excluded as disabled.
    ''' </summary>
    Friend Overrides Function GetVisibleColBelow(ByVal column As UltraGridColumn, ByVal bottomMost As Boolean, ByVal includeNonActivateable As Boolean) As UltraGridColumn

        If Not bottomMost OrElse _
            Not includeNonActivateable AndAlso column.Header.IsDisabled Then
            Return Nothing
        End If

        Return column
    End Function


    Friend Overrides ReadOnly Property IsGroup() As Boolean
        Get
            Return True
        End Get
    End Property


    ''' <summary>
    ''' Hidden state belongs to the group; the header has none of its own.
    ''' </summary>
    Friend Overrides ReadOnly Property Hidden() As Boolean
        Get

            Return Me.m_group.Hidden

        End Get
    End Property


    ''' <summary>
    ''' The setter writes both the local flag and the group's flag so the two stay in step; Extent,
    ''' GetResizeRange and InternalSetWidth all read this value.
    ''' </summary>
    Friend Overrides Property FirstItem() As Boolean
        Get
            Return Me.m_firstItem
        End Get
        Set(ByVal Value As Boolean)


            Me.m_firstItem = Value

            Me.Group.FirstItem = Value

        End Set
    End Property

    ''' <summary>
    ''' As with FirstItem, the value is stored locally and copied to the group.
    ''' </summary>
    Friend Overrides Property LastItem() As Boolean
        Get
            Return Me.m_lastItem
        End Get
        Set(ByVal Value As Boolean)


            Me.m_lastItem = Value

            Me.m_group.LastItem = Value

        End Set
    End Property


    ''' <summary>
    ''' The group's column origins are recalculated each time the group header's origin moves, so
    ''' the column headers stay aligned under it.
    ''' </summary>
    Friend Overrides Sub SetOrigin(ByVal origin As Integer)

        MyBase.SetOrigin(origin)
        Me.Group.ReCalculateColumnOrigins()

    End Sub


    Friend Overrides ReadOnly Property SelectChangeType() As SelectChange
        Get
            Return SelectChange.Group
        End Get
    End Property

    ''' <summary>
    ''' Starts dragging this group without tying it to the grid's selection (Nothing is passed as
    ''' the selection). It returns True only when the strategy began the drag and the grid had a
    ''' drag effect to set up and display. A grid that is not an UltraGrid, or a disabled header,
    ''' gives False.
    ''' </summary>
    Friend Function StartDragNoSelection() As Boolean
        Dim band As UltraGridBand = Me.Band
        Dim grid As UltraGrid = TryCast(Me.Group.Grid, UltraGrid)

        If grid Is Nothing OrElse Me.IsDisabled Then
            Return False
        End If

        Dim dragStrategy As DragStrategyGroup = New DragStrategyGroup(band, grid, Nothing)

        If dragStrategy.BeginDrag(Me) Then
            Dim dragEffect As DragEffect = grid.DragEffect
            If dragEffect IsNot Nothing Then
                dragEffect.Setup(dragStrategy, DragType.Bitmap)

                dragEffect.Display()
                Return True
            End If
        End If

        Return False

    End Function

    ''' <summary>
    ''' Same as StartDragNoSelection, but the grid's Selected collection is handed to the drag
    ''' strategy, and a missing selection aborts the drag with False.
    ''' </summary>
    Friend Function StartDrag() As Boolean
        Dim band As UltraGridBand = Me.Band
        Dim grid As UltraGrid = TryCast(Me.Group.Grid, UltraGrid)
        If grid Is Nothing OrElse Me.IsDisabled Then
            Return False
        End If

        Dim selected As Selected = grid.Selected
        If selected Is Nothing Then
            Return False
        End If

        Dim dragStrategy As DragStrategyGroup = New DragStrategyGroup(band, grid, selected)
        If dragStrategy.BeginDrag(Me) Then
            Dim dragEffect As DragEffect = grid.DragEffect
            If dragEffect IsNot Nothing Then

                dragEffect.Setup(dragStrategy, DragType.Bitmap)

                dragEffect.Display()
                Return True
            End If
        End If

        Return False

    End Function


    ''' <summary>
    ''' The group supplies the range for its own width. When the header is wider than the group
    ''' (first item with row selector), the minimum is raised by the difference. Example: group
    ''' minimum 50, group Extent 200, header Extent 215 gives minimum 65; maxWidth is left as the
    ''' group set it.
    ''' </summary>
    Friend Overrides Sub GetResizeRange(ByRef minWidth As Integer, ByRef maxWidth As Integer)
        Me.Group.GetResizeRange(minWidth, maxWidth)

        If Me.Group.Extent <> Me.Extent Then
            minWidth = minWidth + (Me.Extent - Me.Group.Extent)
        End If

    End Sub


    ''' <summary>
    ''' The header has no width of its own; the group's actual width is used.
    ''' </summary>
    Friend Overrides Function GetActualWidth(ByVal ignoreDraggingWidth As Boolean) As Integer
        Return Me.Group.GetActualWidth(ignoreDraggingWidth)
    End Function


    ''' <summary>
    ''' The height is the band's group header height, so the header must be bound to a band.
    ''' </summary>
    Public Overrides ReadOnly Property Height() As Integer
        Get
            Return Me.Band.GetGroupHeaderHeight(True)
        End Get
    End Property


    ''' <summary>
    ''' The incoming width is the header width, which includes the row selector for the first group;
    ''' subtracting it gives the group width. Example: 215 with a RowSelectorExtent of 15 sets the
    ''' group to 200.
    ''' </summary>
    Friend Overrides Sub InternalSetWidth(ByVal newWidth As Integer, ByVal autofit As Boolean)

        If Me.FirstItem Then

            newWidth -= Me.Band.RowSelectorExtent
        End If

        Me.Group.SetWidth(newWidth, True, Not autofit, True, True)

        ' With autofit the column origins are rebuilt after the width change so the columns fit
        ' the new group width.
        If autofit Then
            Me.Group.ReCalculateColumnOrigins()
        End If

    End Sub


    ''' <summary>
    ''' A drop is allowed only when group moving resolves to WithinBand, or in design mode when it
    ''' resolves to NotAllowed; any other setting returns False. The target must be a group drop
    ''' target in this header's band. When the fixed header indicator resolves to None, the target
    ''' header must also exist and have the same FixedResolved value as this one.
    ''' </summary>
    Friend Overrides Function IsValidDropArea(ByVal dropLocationInfo As DropLocationInfo, ByVal point As Point) As Boolean
        Dim dropArea As Boolean = False

        ' AllowGroupMovingResolved takes into account whether 
        ' columns headers can be dragged among header groups.
        '
        Dim groupMoving As AllowGroupMoving = Me.Band.AllowGroupMovingResolved

        Dim inDesigner As Boolean = False

        If Me.Group.Grid IsNot Nothing Then
            inDesigner = Me.Group.Grid.DesignMode AndAlso groupMoving = AllowGroupMoving.NotAllowed
        End If

        If groupMoving = AllowGroupMoving.WithinBand OrElse inDesigner Then
            If dropLocationInfo.IsDropTargetGroup Then
                Dim gridColBand As UltraGridBand = dropLocationInfo.GridItem.Band
                Dim band As UltraGridBand = Me.Band

                If gridColBand IsNot band Then
                    dropArea = False

                Else

                    dropArea = True

                    Dim header As HeaderBase = dropLocationInfo.GroupHeader

                    If Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.None = Me.FixedHeaderIndicatorResolved Then
                        dropArea = header IsNot Nothing AndAlso Me.FixedResolved = header.FixedResolved
                    End If
                End If

            Else
                dropArea = False
            End If
        End If

        Return dropArea
    End Function

    Friend Overrides ReadOnly Property AllowSizing() As Boolean
        Get
            Return Me.Group.AllowSizing
        End Get
    End Property

    Friend Overrides ReadOnly Property AllowSwapping() As Boolean
        Get

            Return Me.Group.AllowSwapping

        End Get

    End Property

    ''' <summary>
    ''' Filling the swap drop-down and performing the swap are both done by the group; Swap passes
    ''' the other header's Group.
    ''' </summary>
    Friend Overrides Sub CreateSwapList(ByVal swapDropDown As ValueList)

        Me.Group.CreateSwapList(swapDropDown)

    End Sub

    Friend Overrides Sub Swap(ByVal swapItem As HeaderBase)

        Me.Group.Swap(swapItem.Group)

    End Sub


    Friend Overrides ReadOnly Property ActivationResolved() As Activation
        Get
            Return Me.Group.ActivationResolved
        End Get
    End Property


    ''' <summary>
    ''' Group headers reuse the band's column selection strategy; the DirectCast requires the band
    ''' to implement ISelectionStrategyProvider.
    ''' </summary>
    Friend Overrides ReadOnly Property SelectionStrategyDefault() As ISelectionStrategy
        Get
            Return DirectCast(Me.Band, ISelectionStrategyProvider).SelectionStrategyColumn
        End Get
    End Property


    ''' <summary>
    ''' The getter derives selection from the column headers. It returns True only when at least one
    ''' visible, enabled column header exists and every such header is selected. Example: three
    ''' columns, one hidden and the other two selected, gives True; all hidden gives False. The
    ''' setter just stores the value in the base.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property Selected() As Boolean

        Get

            Dim retVal As Boolean = True

            Dim hasSelectableColumn As Boolean = False

            Dim i, count As Integer

            count = Me.m_group.Columns.Count

            For i = 0 To count - 1
                Dim header As ColumnHeader = Me.m_group.Columns(i).Header

                If header.Hidden OrElse Not header.Enabled Then
                    Continue For
                End If

                If Not header.Selected Then
                    Return False
                End If

                hasSelectableColumn = True
            Next i

            If hasSelectableColumn Then
                Return retVal
            Else
                Return False
            End If
        End Get

        Set(ByVal Value As Boolean)
            MyBase.Selected = Value
        End Set

    End Property


    ''' <summary>
    ''' Selecting a group adds every one of its column headers, hidden or disabled included, to the
    ''' selection's column collection, then sets the group header's own selected flag.
    ''' </summary>
    Friend Overrides Sub AddToCollection(ByVal selected As Selected)

        If selected Is Nothing Then
            Throw New ArgumentNullException(SR.GetString("LE_ArgumentNullException_153"))
        End If

        Dim i, count As Integer

        count = Me.m_group.Columns.Count
        For i = 0 To count - 1
            selected.Columns.InternalAdd(Me.m_group.Columns(i).Header)
        Next i

        Me.SetSelectedFlag(True)

    End Sub


    ''' <summary>
    ''' Removes each of the group's column headers from the selection's column collection.
    ''' </summary>
    Friend Overrides Sub RemoveFromCollection(ByVal selected As Selected)

        Dim i, count As Integer

        count = Me.m_group.Columns.Count
        For i = 0 To count - 1
            selected.Columns.Remove(Me.m_group.Columns(i).Header)
        Next i


    End Sub


    ''' <summary>
    ''' Builds a range selection between the pivot group and this group: each header returned by
    ''' GetHeadersForSelection adds its columns to newSelection. When the existing selection is
    ''' kept, the columns of initialSelection that lie outside the range are copied over as well.
    ''' </summary>
    Friend Overrides Sub CalcSelectionRange(ByRef newSelection As Selected, ByVal clearExistingSelection As Boolean, ByVal select_ As Boolean, ByVal initialSelection As Selected)

        Dim pivotItem As GridItemBase = Me.Band.Layout.Grid.ActiveColScrollRegion.GetPivotItem()

        Dim foundGroup As GroupHeader = TryCast(pivotItem, GroupHeader)

        Dim headersInRange As HeadersCollection = Me.GetHeadersForSelection(select_, foundGroup)


        Dim headersInRangeCount As Integer = headersInRange.Count
        Dim i As Integer

        For i = 0 To headersInRangeCount - 1
            Dim header As HeaderBase = headersInRange(i)
            header.AddToCollection(newSelection)
        Next i

        headersInRange = Nothing

        If clearExistingSelection Then
            Return

        End If

        Dim index As Integer
        Dim vpos As Integer = Me.VisiblePosition
        ' The pivot item is taken to be a GroupHeader here; its visible position is one end of the
        ' range.
        Dim vposForPivotItem As Integer = foundGroup.VisiblePosition

        Dim columnHead As ColumnHeader
        Dim enum_ As ColumnHeaderEnumerator = initialSelection.Columns.GetEnumerator()

        While enum_.MoveNext()

            columnHead = enum_.Current

            index = columnHead.VisiblePosition

            ' Example: this group at position 4 and the pivot at 1 keep earlier columns whose
            ' VisiblePosition is below 1 or above 4. When this group comes first (vpos 1, pivot
            ' 4), the same test runs with the ends swapped.
            If vpos > vposForPivotItem Then
                If index < vposForPivotItem OrElse index > vpos Then
                    newSelection.Columns.InternalAdd(columnHead)
                End If
            ElseIf index < vpos OrElse index > vposForPivotItem Then
                newSelection.Columns.InternalAdd(columnHead)
            End If
        End While


    End Sub


    ''' <summary>
    ''' A bound group with no columns cannot be selected; an unbound header defers to the base rule.
    ''' </summary>
    Protected Overrides ReadOnly Property Selectable() As Boolean

        Get
            ' if the group is null, 
            ' return the base class's value
            '
            If Me.m_group Is Nothing Then
                Return MyBase.Selectable
            End If

            ' If the group doesn't have any columns in it,
            ' it's not selectable
            '
            Return 0 <> Me.m_group.Columns.Count

        End Get

    End Property

    ''' <summary>
    ''' Any AllowGroupMovingResolved other than NotAllowed makes the header draggable; with
    ''' NotAllowed, dragging is still possible in design mode so groups can be rearranged in the
    ''' designer.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property Draggable() As Boolean
        Get
            If Me.Band Is Nothing Then
                Return False
            End If

            If AllowGroupMoving.NotAllowed <> Me.Band.AllowGroupMovingResolved Then
                Return True
            End If

            If Me.Band.Layout IsNot Nothing AndAlso _
                Me.Band.Layout.Grid IsNot Nothing Then
                Return Me.Band.Layout.Grid.DesignMode
            End If

            Return False
        End Get
    End Property

    ''' <summary>
    ''' The default position is the group's index in its collection, or -1 while the group or its
    ''' band is missing.
    ''' </summary>
    Friend Overrides ReadOnly Property DefaultVisiblePosition() As Integer
        Get
            If Me.m_group Is Nothing OrElse Me.m_group.Band Is Nothing Then
                Return -1
            End If
            Return m_group.Index

        End Get
    End Property

    ''' <summary>
    ''' Position among the band's ordered group headers. The setter moves the header within that
    ''' list and validates the new position.
    ''' </summary>
    Public Overrides Property VisiblePosition() As Integer
        Get

            If Me.m_group IsNot Nothing AndAlso _
                 Me.m_group.Band IsNot Nothing Then

                Dim x As Integer = Me.SerializedVisiblePosition

                ' While bound, the group's own computed position wins whenever it is non-negative;
                ' otherwise the base value, possibly the cached visiblePos, is returned.
                Dim index As Integer = Me.Group.InternalGetVisiblePosition()

                If index >= 0 Then
                    Return index
                End If

            End If


            Return MyBase.VisiblePosition
        End Get
        Set(ByVal Value As Integer)

            ' If we are not bound yet (to our Group), 
            ' cache the value and exit. 
            '
            If Me.m_group Is Nothing OrElse Me.m_group.Band Is Nothing Then

                ' Before binding there is no ordered list to move within, so the value is only
                ' cached for later use.
                Me.visiblePos = Value

                Return
            End If

            If Me.Group.IsClone Then
                Throw New NotSupportedException(SR.GetString("LE_NotSupportedException_154"))
            End If

            ' Valid positions run from 0 to OrderedGroupHeaders.Count - 1; with three groups, 3
            ' throws.
            If Value < 0 OrElse Value >= Me.Band.OrderedGroupHeaders.Count Then
                Throw New ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_155"), Value, SR.GetString("LE_ArgumentOutOfRangeException_331"))
            End If

            Dim currentVisiblePosition As Integer = Me.Group.InternalGetVisiblePosition()

            If Value <> currentVisiblePosition Then

                ' Reordering is remove-then-insert, so the index refers to the list after removal.
                ' Example: moving from 0 to 2 in a three-item list leaves two items, and inserting
                ' at 2 places the header last.
                Dim head As HeadersCollection = Me.Band.OrderedGroupHeaders
                head.InternalRemove(Me)

                head.InternalInsert(Value, Me)


                MyBase.VisiblePosition = Value

            End If

        End Set
    End Property


    ''' <summary>
    ''' The size is Extent by Height, so the first group's width includes the row selector; it is
    ''' Size.Empty while no band is reachable.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides ReadOnly Property SizeResolved() As Size
        Get

            Dim band As UltraGridBand = Me.Band

            If band Is Nothing Then
                Return Size.Empty
            Else
                Return New Size(Me.Extent, Me.Height)
            End If
        End Get
    End Property

#Region "GroupHeaderAccessibleObject Class"

    ''' <summary>
    ''' Derived Accessibility object for the <see cref="GroupHeader"/> object.
    ''' </summary>
    Public Class GroupHeaderAccessibleObject
        Inherits HeaderBase.HeaderAccessibleObjectBase


        ''' <summary>
        ''' Initializes a new <see cref="AccessibleObject"/>.
        ''' </summary>
        ''' <param name="groupHeader"></param>
        ''' <param name="parent"></param>
        Public Sub New(ByVal groupHeader As GroupHeader, ByVal parent As HeadersCollection.HeadersAccessibleObject)
            MyBase.New(groupHeader, parent)
        End Sub

        ''' <summary>
        ''' Specifies the group header's Child AccessibleObject by index. 
        ''' </summary>
        ''' <param name="index">Child index</param>
        ''' <returns>AccessibleObject</returns>
        Public Overrides Function GetChild(ByVal index As Integer) As AccessibleObject
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the number of children belonging to the group header.
        ''' </summary>
        ''' <returns>Child count</returns>
        Public Overrides Function GetChildCount() As Integer
            Return 0
        End Function

        ''' <summary>
        ''' Returns the child object has keyboard focus.
        ''' </summary>
        ''' <returns>AccessibleObject  containing the focus; otherwise, a null reference.</returns>
        Public Overrides Function GetFocused() As AccessibleObject
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the selected child AccessibleObject.
        ''' </summary>
        ''' <returns>Selected AccessibleObject</returns>
        Public Overrides Function GetSelected() As AccessibleObject
            Return Nothing
        End Function

        ''' <summary>
        ''' Navigate to another UI AccessibleObject.
        ''' </summary>
        ''' <param name="navdir">AccessibleNavigation</param>
        ''' <returns>AccessibleObject</returns>
        Public Overrides Function Navigate(ByVal navdir As AccessibleNavigation) As AccessibleObject

            ' Group headers expose no accessible children, so first/last child navigation has
            ' nowhere to go.
            Select Case navdir
                Case AccessibleNavigation.FirstChild, _
                     AccessibleNavigation.LastChild
                    Return Nothing
            End Select

            Select Case navdir

                ' Down goes to the first visible column of the group
                '
                Case AccessibleNavigation.Down
                    ' Down includes non-activateable columns, so the first unhidden column is
                    ' reachable even when it is disabled.
                    Dim firstColumn As UltraGridColumn = Me.Header.GetFirstVisibleCol(True)
                    If firstColumn Is Nothing Then
                        Return Nothing
                    Else
                        Return Me.ParentInternal.GetAccessibleObjectFor(firstColumn.Header)
                    End If

                    ' Up goes to the band header
                    '
                Case AccessibleNavigation.Up
                    ' When the band header is hidden this case falls through to the final Return
                    ' Nothing.
                    If Not Me.Header.Band.Header.Hidden Then
                        Return Me.ParentInternal.GetAccessibleObjectFor( _
                                                            Me.Header.Band.Header)
                    End If

                Case AccessibleNavigation.Next
                    ' Next and Previous follow sibling order in the parent's Headers collection.
                    ' Right and Left below follow the group's visible order instead.
                    Dim index As Integer = Me.ParentInternal.Headers.IndexOf( _
                                                                Me.Header)
                    ' Example: with four headers and this one at index 3, 1 + index equals Count,
                    ' so there is no next sibling.
                    If index < 0 OrElse _
                        1 + index >= Me.ParentInternal.Headers.Count Then
                        Return Nothing
                    Else
                        Return Me.ParentInternal.GetAccessibleObjectFor( _
                            DirectCast(Me.ParentInternal.Headers(1 + index), HeaderBase))
                    End If

                Case AccessibleNavigation.Previous
                    Dim index As Integer = Me.ParentInternal.Headers.IndexOf( _
                                                                Me.Header)
                    If index <= 0 Then
                        Return Nothing
                    Else
                        Return Me.ParentInternal.GetAccessibleObjectFor( _
                            DirectCast(Me.ParentInternal.Headers(index - 1), HeaderBase))
                    End If

                    ' Right and Left go to the next and previous visible group
                    '
                Case AccessibleNavigation.Right
                    ' Right and Left ask the group for its next or previous visible group,
                    ' skipping hidden groups, and return that group's header object.
                    Dim nextGroup As UltraGridGroup = _
                          Me.Group.GetRelatedVisibleGroup(VisibleRelation.Next)
                    If nextGroup Is Nothing Then
                        Return Nothing
                    Else
                        Return Me.ParentInternal.GetAccessibleObjectFor( _
                            nextGroup.Header)
                    End If

                Case AccessibleNavigation.Left
                    Dim prevGroup As UltraGridGroup = _
                           Me.Group.GetRelatedVisibleGroup(VisibleRelation.Previous)
                    If prevGroup Is Nothing Then
                        Return Nothing
                    Else
                        Return Me.ParentInternal.GetAccessibleObjectFor( _
                            prevGroup.Header)
                    End If
            End Select

            Return Nothing

        End Function

        ''' <summary>
        ''' Accessible Role
        ''' </summary>
        Public Overrides ReadOnly Property Role() As AccessibleRole
            Get
                Return AccessibleRole.Grouping
            End Get
        End Property

        ''' <summary>
        ''' The group associated with the header.
        ''' </summary>
        Public ReadOnly Property Group() As UltraGridGroup
            Get
                Return DirectCast(Me.Header, GroupHeader).Group
            End Get
        End Property

    End Class
#End Region ' GroupHeaderAccessibleObject Class

End Class

#End Region 'GroupHeader Class

#Region "GroupsCollection Class"

''' <summary>
''' A collection of UltraGridGroup objects.
''' </summary>
<Serializable(), _
 Editor(GetType(GroupsCollectionUITypeEditor), GetType(UITypeEditor)), _
 TypeConverter(GetType(GroupsCollectionConverter)), _
 ListBindable(False)> _
Public Class GroupsCollection
    Inherits Infragistics.Shared.KeyedSubObjectsCollectionBase
    Implements ISerializable

    ''' <summary>
    ''' m_initialCapacity never drops below 10, and deserialization can raise it to the stored
    ''' Count. While initialzingFrom is True, AddGroup keeps new headers out of the band's
    ''' OrderedGroupHeaders.
    ''' </summary>
    Private m_band As UltraGridBand
    Private m_initialCapacity As Integer = 10
    Private initialzingFrom As Boolean = False


    Public Sub New(ByVal band As UltraGridBand)
        Me.m_band = band
    End Sub


    ''' <summary>
    ''' Each group is unhooked before it is disposed, so a disposing group cannot raise change
    ''' notifications back into this collection; the list is emptied last.
    ''' </summary>
    Protected Overrides Sub OnDispose()
        Dim group As UltraGridGroup

        Dim enumerator As GroupEnumerator = Me.GetEnumerator()
        While enumerator.MoveNext()
            group = enumerator.Current
            RemoveHandler group.SubObjectPropChanged, Me.SubObjectPropChangeHandler
            group.Dispose()
        End While

        MyBase.InternalClear()
    End Sub


    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return False
        End Get
    End Property


    Public ReadOnly Property Band() As UltraGridBand
        Get
            Return Me.m_band
        End Get
    End Property


    Public Shadows Default ReadOnly Property Item(ByVal index As Integer) As UltraGridGroup
        Get
            Return DirectCast(MyBase.GetItem(index), UltraGridGroup)
        End Get
    End Property


    Public Shadows Default ReadOnly Property Item(ByVal key As String) As UltraGridGroup
        Get
            Return DirectCast(MyBase.GetItem(key), UltraGridGroup)
        End Get
    End Property


    Protected Overrides ReadOnly Property InitialCapacity() As Integer
        Get
            Return Me.m_initialCapacity
        End Get
    End Property


    ''' <summary>
    ''' The list can be read as an array, but replacing it wholesale is not supported.
    ''' </summary>
    Public Overrides Property All() As Object()
        Get
            Return MyBase.All
        End Get
        Set(ByVal value As Object())
            Throw New NotSupportedException()
        End Set
    End Property


    ''' <summary>
    ''' Every change inside a group is re-raised as a Group property change of this collection.
    ''' </summary>
    Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As PropChangeInfo)

        MyBase.NotifyPropChange(PropertyIds.Group, propChange)

    End Sub


    ''' <summary>
    ''' Starts from Environment.TickCount and steps upward until no group uses the value as its
    ''' InternalID. 0 and Integer.MaxValue are reset to 1, the latter because incrementing it would
    ''' overflow. Example: a TickCount of 1000 with groups holding 1001 and 1002 yields 1003.
    ''' </summary>
    Friend Function GetUniqueID() As Integer

        Dim curValue As Integer = Environment.TickCount

        Do

            If 0 = curValue OrElse Integer.MaxValue = curValue Then
                curValue = 1
            Else
                curValue += 1
            End If


        Loop Until Nothing Is Me.GetGroupFromInternalID(curValue)

        Return curValue

    End Function


    ''' <summary>
    ''' Linear search over the collection; Nothing when no group has the given id.
    ''' </summary>
    Friend Function GetGroupFromInternalID(ByVal id As Integer) As UltraGridGroup
        Dim i As Integer
        For i = 0 To Me.Count - 1
            If id = Me.Item(i).InternalID Then
                Return Me.Item(i)
            End If
        Next i

        Return Nothing
    End Function


    ''' <summary>
    ''' The group is validated, bound to this band and hooked by VerifyAddGroupParameter before it
    ''' is stored; the return value is the position reported by InternalAdd.
    ''' </summary>
    Public Function Add(ByVal group As UltraGridGroup) As Integer
        Return Me.InternalAdd(VerifyAddGroupParameter(group))
    End Function


    Public Function Add() As UltraGridGroup
        Return Me.AddGroup(Nothing, False)
    End Function


    ''' <summary>
    ''' Throws ArgumentException when the key already exists, before any group is created.
    ''' </summary>
    Public Function Add(ByVal key As String) As UltraGridGroup

        MyBase.ValidateKeyDoesNotExist(key)

        Return Me.AddGroup(key, False)
    End Function


    Public Function Add(ByVal key As String, ByVal caption As String) As UltraGridGroup

        ' This will throw ArgumentException if Key already exists
        MyBase.ValidateKeyDoesNotExist(key)

        ' The new group is named band here; its header caption is set after the group is already
        ' in the collection.
        Dim band As UltraGridGroup = Me.AddGroup(key, False)
        band.Header.Caption = caption

        Return band
    End Function


    ''' <summary>
    ''' Creates a group for this band, hooks its change events and appends it. The header joins the
    ''' band's OrderedGroupHeaders only when the band already keeps an ordered list, InitializeFrom
    ''' is not running, and the group is not a clone. A single Add notification follows.
    ''' </summary>
    Protected Function AddGroup(ByVal key As String, ByVal cloned As Boolean) As UltraGridGroup

        Dim group As UltraGridGroup = Nothing

        If key Is Nothing Then
            group = New UltraGridGroup(Me.m_band)
        Else
            group = New UltraGridGroup(Me.m_band, key)
        End If

        AddHandler group.SubObjectPropChanged, Me.SubObjectPropChangeHandler


        If Not (Me.initialzingFrom) AndAlso Me.m_band.HasOrderedGroups AndAlso Not (cloned) Then
            Me.m_band.OrderedGroupHeaders.InternalAdd(group.Header)
        End If

        MyBase.InternalAdd(group)


        MyBase.NotifyPropChange(PropertyIds.Add)

        Return group
    End Function

    ''' <summary>
    ''' Cloned groups keep their header out of the band's ordered header list; a duplicate key still
    ''' throws.
    ''' </summary>
    Friend Function AddClonedGroup(ByVal key As String) As UltraGridGroup
        MyBase.ValidateKeyDoesNotExist(key)

        Return Me.AddGroup(key, True)

    End Function


    ''' <summary>
    ''' Index and key removals resolve the group and then take the Remove(UltraGridGroup) path.
    ''' </summary>
    Public Overloads Sub Remove(ByVal index As Integer)
        Me.Remove(Me(index))
    End Sub


    Public Overloads Sub Remove(ByVal key As String)
        Me.Remove(Me(key))
    End Sub


    ''' <summary>
    ''' Unhooks the group first, resets it and then removes it, so the reset raises no notifications
    ''' through this collection; one Remove notification follows.
    ''' </summary>
    Public Overloads Sub Remove(ByVal group As UltraGridGroup)
        RemoveHandler group.SubObjectPropChanged, Me.SubObjectPropChangeHandler

        group.Reset()

        MyBase.InternalRemove(group)

        MyBase.NotifyPropChange(PropertyIds.Remove)
    End Sub


    ''' <summary>
    ''' Resets every group, then empties the band's ordered header list and this collection. One
    ''' Clear notification is raised, and column scroll region metrics are dirtied once for the
    ''' whole layout.
    ''' </summary>
    Public Sub Clear()
        Dim group As UltraGridGroup

        Dim enumerator As GroupEnumerator = Me.GetEnumerator()
        While enumerator.MoveNext()
            group = enumerator.Current
            RemoveHandler group.SubObjectPropChanged, Me.SubObjectPropChangeHandler

            group.Reset()

        End While

        Me.m_band.OrderedGroupHeaders.InternalClear()


        MyBase.InternalClear()

        MyBase.NotifyPropChange(PropertyIds.Clear)

        ' Instead of calling DirtyMetrics on every column region just call it on the 
        ' col scroll region collection

        Me.m_band.Layout.ColScrollRegions.DirtyMetrics(True)

    End Sub


    ''' <summary>
    ''' Used for cloned groups: they are only unhooked and dropped, with no Reset, no notification
    ''' and no change to the band's ordered headers.
    ''' </summary>
    Friend Sub ClearClonedGroups()
        Dim group As UltraGridGroup

        Dim enumerator As GroupEnumerator = Me.GetEnumerator()
        While enumerator.MoveNext()
            group = enumerator.Current
            RemoveHandler group.SubObjectPropChanged, Me.SubObjectPropChangeHandler

        End While

        MyBase.InternalClear()

    End Sub


    ''' <summary>
    ''' Chosen when the argument is typed Object. It rejects null or non-group values, then unhooks
    ''' and removes without the Reset and notification done by the UltraGridGroup overload.
    ''' </summary>
    Public Overloads Sub Remove(ByVal value As Object)
        If value Is Nothing Then
            Throw New ArgumentException(SR.GetString("LE_ArgumentException_157"))
        End If

        Dim group As UltraGridGroup = TryCast(value, UltraGridGroup)

        If group Is Nothing Then
            Throw New ArgumentException(SR.GetString("LER_Exception_340", value.GetType().Name))
        End If

        RemoveHandler group.SubObjectPropChanged, Me.SubObjectPropChangeHandler

        MyBase.InternalRemove(group)
    End Sub


    ''' <summary>
    ''' Indexes outside 0 to Count - 1 throw. The group is read before removal so it can be unhooked
    ''' afterwards; no Reset or notification happens here.
    ''' </summary>
    Public Sub RemoveAt(ByVal index As Integer)
        If index >= Me.Count OrElse index < 0 Then
            Throw New ArgumentException(SR.GetString("LE_ArgumentException_116"))
        End If

        Dim group As UltraGridGroup = Me.Item(index)

        MyBase.InternalRemoveAt(index)

        If group IsNot Nothing Then
            RemoveHandler group.SubObjectPropChanged, Me.SubObjectPropChangeHandler
        End If
    End Sub


    Public Shadows Function GetEnumerator() As GroupEnumerator
        Return New GroupEnumerator(Me)
    End Function


    ''' <summary>
    ''' Resolves each group's font data with a header appearance context and keeps the tallest
    ''' calculated font height; 0 when the collection is empty.
    ''' </summary>
    Friend ReadOnly Property MaxHeaderFontHeight() As Integer
        Get

            Dim currentMax As Integer = 0

            Dim i As Integer

            For i = 0 To Me.Count - 1
                Dim height As Integer = 0

                Dim appearanceData As AppearanceData = New AppearanceData()

                ' For header's appearance context use the 
                ' ColumnHeaderAppearance
                '
                Dim context As ResolveAppearanceContext = New ResolveAppearanceContext( _
                                            GetType(HeaderBase), _
                                            AppearancePropFlags.FontData Or AppearancePropFlags.FontHeight Or AppearancePropFlags.FontSizeDelta)

                Me.Item(i).ResolveAppearance(appearanceData, context)

                height = Me.Band.Layout.CalculateFontHeight(appearanceData)

                currentMax = Math.Max(height, currentMax)
            Next i

            Return currentMax
        End Get
    End Property


    Friend ReadOnly Property MaxHeaderPictureHeight() As Integer
        Get

            ' Group headers contribute no picture height.
            Return 0
        End Get
    End Property


    ''' <summary>
    ''' Returns false indicating the collection does not have a fixed size.
    ''' </summary>
    Public ReadOnly Property IsFixedSize() As Boolean
        Get
            Return False
        End Get
    End Property


    ''' <summary>
    ''' Inserts a new group into the collection at the specified index.
    ''' </summary>
    ''' <param name="index">Specifies the index of the location where the new group is to be inserted</param>
    ''' <param name="key">The new group’s key</param>
    ''' <returns>The <see cref="UltraGridGroup"/> instance created.</returns>
    ''' <exception cref="ArgumentOutOfRangeException">Is thrown when the specified index is less than zero or greater than the number of items in the collection.</exception>
    ''' <remarks>
    ''' The specified index is inserted before the item in the collection.
    ''' </remarks>
    Public Function Insert(ByVal index As Integer, ByVal key As String) As UltraGridGroup

        MyBase.ValidateKeyDoesNotExist(key)

        Dim group As UltraGridGroup = Nothing

        If key Is Nothing Then
            group = New UltraGridGroup(Me.m_band)
        Else
            group = New UltraGridGroup(Me.m_band, key)
        End If

        ' The new group is hooked like AddGroup's, but its header is not added to the band's
        ' OrderedGroupHeaders here.
        AddHandler group.SubObjectPropChanged, Me.SubObjectPropChangeHandler

        MyBase.InternalInsert(index, group)

        ' An insert is reported as an Add notification.
        '
        MyBase.NotifyPropChange(PropertyIds.Add)

        Return group

    End Function


    ''' <summary>
    ''' Rejects null and non-group values. When the band and its layout exist, an unbound group is
    ''' bound to this band, a group from another band is rejected, and the handler is hooked; adding
    ''' the first group dirties column scroll region metrics. Without a band or layout, the group
    ''' passes through unhooked.
    ''' </summary>
    Private Function VerifyAddGroupParameter(ByVal value As Object) As UltraGridGroup
        If value Is Nothing Then
            Throw New ArgumentException(SR.GetString("LE_ArgumentException_158"))
        End If

        Dim group As UltraGridGroup = TryCast(value, UltraGridGroup)

        If group Is Nothing Then
            Throw New ArgumentException(SR.GetString("LER_Exception_341", value.GetType().Name))
        End If

        If Me.m_band IsNot Nothing AndAlso Me.m_band.Layout IsNot Nothing Then
            If group.Band Is Nothing Then
                group.InitBand(Me.Band, False)
            ElseIf group.Band IsNot Me.Band Then
                Throw New ArgumentException(SR.GetString("LE_ArgumentException_159"))
            End If

            AddHandler group.SubObjectPropChanged, Me.SubObjectPropChangeHandler

            If 0 = Me.Count Then
                ' Instead of calling DirtyMetrics on every column region just call it on the 
                ' col scroll region collection
                Me.m_band.Layout.ColScrollRegions.DirtyMetrics(True)
            End If
        End If

        Return group

    End Function


    ''' <summary>
    ''' Writes Count, then each group under its index as the entry name ("0", "1", ...), then the
    ''' tag.
    ''' </summary>
    Private Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        Utils.SerializeProperty(info, "Count", MyBase.Count)

        Dim i As Integer
        For i = 0 To MyBase.Count - 1
            Utils.SerializeProperty(info, i.ToString(), Me.Item(i))
        Next i

        MyBase.SerializeTag(info)
    End Sub


    ''' <summary>
    ''' The band stays Nothing until InitBand is called. Entries typed UltraGridGroup are added in
    ''' enumeration order regardless of their names. Count only raises the initial capacity: a
    ''' stored 25 gives 25, a stored 3 keeps 10.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Me.m_band = Nothing
        Dim oEnum As SerializationInfoEnumerator = info.GetEnumerator()
        While oEnum.MoveNext()
            Dim entry As SerializationEntry = oEnum.Current
            If entry.ObjectType Is GetType(UltraGridGroup) Then
                Dim group As UltraGridGroup = CType(Utils.DeserializeProperty(entry, GetType(UltraGridGroup), Nothing), UltraGridGroup)

                If group IsNot Nothing Then
                    MyBase.InternalAdd(group)
                End If
            Else

                Select Case entry.Name

                    Case "Count"
                        Me.m_initialCapacity = Math.Max(Me.m_initialCapacity, CInt(Utils.DeserializeProperty(entry, GetType(Integer), Me.m_initialCapacity)))
                        Exit Select
                    Case "Tag"
                        MyBase.DeserializeTag(entry)
                        Exit Select
                End Select
            End If
        End While
    End Sub


    ''' <summary>
    ''' Binds the collection and then every group to the band; calledFromEndInit is passed through
    ''' unchanged.
    ''' </summary>
    Friend Sub InitBand(ByVal band As UltraGridBand, _
        ByVal calledFromEndInit As Boolean)
        Me.m_band = band

        Dim i As Integer
        For i = 0 To Me.Count - 1
            Me.Item(i).InitBand(band, calledFromEndInit)
        Next i
    End Sub

    Public Overrides Function ToString() As String
        ' In design mode the property grid shows a hint string instead of the type name.
        If Me.m_band IsNot Nothing AndAlso Me.m_band.Layout IsNot Nothing AndAlso Me.m_band.Layout.Grid IsNot Nothing AndAlso Me.m_band.Layout.Grid.DesignMode Then
            Return SR.GetString("LDR_Groups_AddViaCustomProps")
        Else
            Return MyBase.ToString()
        End If
    End Function

    ' Need to override here as well given the strong typing.
    '
    Friend Sub InitializeFrom(ByVal source As GroupsCollection, _
                                    ByVal categories As PropertyCategories)

        ' The tag is copied only when the source would serialize it.
        If source.ShouldSerializeTag() Then
            Me.tagValue = source.Tag
        End If

        ' Clearing first resets and unhooks the existing groups and empties the band's ordered
        ' header list before the copies are added.
        Me.Clear()

        If source.Count < 1 Then
            Return
        End If

        ' Suppresses AddGroup's insertion into OrderedGroupHeaders while the copies are created;
        ' the flag is cleared after the loop.
        Me.initialzingFrom = True

        Dim i As Integer, key As String


        For i = 0 To source.Count - 1

            key = source(i).Key
            ' Each copy keeps its source's key and is created as a normal, not cloned, group
            ' before its settings are copied across.
            Dim clonedGroup As UltraGridGroup = Me.AddGroup(key, False)

            clonedGroup.InitializeFrom(DirectCast(source(i), UltraGridGroup), _
                                        categories)



        Next i


        Me.initialzingFrom = False

    End Sub

End Class

#Region "GroupEnumerator Class"

''' <summary>
''' Typed wrapper whose Current casts the base enumerator's item to UltraGridGroup.
''' </summary>
Public Class GroupEnumerator
    Inherits DisposableObjectEnumeratorBase


    Public Sub New(ByVal groups As GroupsCollection)
        MyBase.New(groups)
    End Sub

    Public Shadows ReadOnly Property Current() As UltraGridGroup
        Get
            Return DirectCast(DirectCast(Me, IEnumerator).Current, UltraGridGroup)
        End Get
    End Property
End Class

#End Region

#Region "GroupsCollectionUITypeEditor Class"

''' <summary>
''' Edit style None means the property grid offers no drop-down or dialog button for the collection;
''' groups are reached through the converter's expandable properties.
''' </summary>
Public NotInheritable Class GroupsCollectionUITypeEditor
    Inherits UITypeEditor


    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle

        Return UITypeEditorEditStyle.None

    End Function

    Public Sub New()
        MyBase.New()
    End Sub
End Class

#End Region

#Region "GroupsCollectionConverter Class"

Public Class GroupsCollectionConverter
    Inherits TypeConverter

    Public Overrides Function GetPropertiesSupported(ByVal context As ITypeDescriptorContext) As Boolean

        Return True

    End Function

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Exposes each group as an expandable property named by its index, followed by " - " and the
    ''' key when the key is non-empty, for example "2 - Totals". Returns Nothing for a null or empty
    ''' collection.
    ''' </summary>
    Public Overrides Function GetProperties(ByVal context As ITypeDescriptorContext, ByVal value As Object, ByVal attributes As Attribute()) As PropertyDescriptorCollection

        Dim props As PropertyDescriptorCollection = Nothing
        Dim groups As GroupsCollection = TryCast(value, GroupsCollection)

        If groups IsNot Nothing AndAlso 0 < groups.Count Then

            ' The array is sized from Count, so the enumerator must yield exactly Count groups to
            ' fill it.
            Dim propDescriptorList(groups.Count - 1) As PropertyDescriptor
            Dim index As Integer = 0

            Dim group As UltraGridGroup
            Dim propNameStr As System.Text.StringBuilder
            Dim groupKey As String
            Dim en As GroupEnumerator = groups.GetEnumerator()

            While en.MoveNext()

                group = en.Current

                propNameStr = New System.Text.StringBuilder(3)
                propNameStr.Append(index)

                groupKey = group.Key

                If groupKey IsNot Nothing AndAlso 0 < groupKey.Length Then
                    propNameStr.Append(" - ")
                    propNameStr.Append(groupKey)
                End If

                propDescriptorList(index) = New GroupPropertyDescriptor(group, propNameStr.ToString())
                index += 1
            End While

            props = New PropertyDescriptorCollection(propDescriptorList)
        End If

        Return props
    End Function
End Class

#End Region

#End Region ' GroupsCollection Class
