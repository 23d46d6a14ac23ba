#Region "Imports"
Imports System
Imports System.Text
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Security.Permissions
Imports System.Drawing
Imports Infragistics.Shared
Imports Infragistics.Shared.Serialization

#End Region



#Region "UltraGridGroup Class"

<Serializable(), TypeConverter(GetType(UltraGridGroup.UltraGridGroupTypeConverter))> _
Partial Public Class UltraGridGroup
    Inherits KeyedSubObjectBase
    Implements ISerializable

    ''' <summary>
    ''' This padding is added to the caption width when no width is assigned, and it is the
    ''' whole width, apart from the swap allowance, when the caption is empty.
    ''' </summary>
    Private Const MIN_GROUP_WIDTH As Integer = 14
    Private indexValue As Integer = 0
    Private widthValue As Integer = 0
    Private cellAppearanceHolder As AppearanceHolder = Nothing
    Private headerValue As GroupHeader = Nothing
    Private bandValue As UltraGridBand = Nothing

#Region "Infragistics Internal Use Only"
    Private hiddenValue As Boolean = False
#End Region

    Private groupsCollection As GroupsCollection = Nothing
    Private groupColumnsCollection As GroupColumnsCollection = Nothing

    ' The width of the group while a column is being dragged.
    ' GetActualWidth returns it instead of the width while it is set.
    ' It is reset to zero when the dragging ends.
    Private widthDuringDrag As Integer = 0

    ''' <summary>
    ''' This is the band ColumnsVersion seen at the last sync of the column list. A mismatch
    ''' triggers pruning in Columns.
    ''' </summary>
    Private orderedColumnsVersion As Integer = 0

    '
    ' GroupPos changed related members used for detection, event firing, undo
    '
    Private cloneData As GroupCloneData = Nothing
    ''' <summary>
    ''' True only while BeforeGroupPosChanged runs for this group.
    ''' </summary>
    Private hasBeforePosChangedValue As Boolean = False


#Region "Infragistics Internal Use Only"



    Private firstItemValue As Boolean = False
    Private lastItemValue As Boolean = False
    ''' <summary>
    ''' A value of 0 means no id is assigned. Restored columns find their group through this id.
    ''' </summary>
    Private internalIDValue As Integer = 0
#End Region

#Region "Constructors"

    ''' <summary>
    ''' The public constructors are used by designer-written code. The group has no band until
    ''' InitBand runs.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub New()
        ' Init fields
        Reset()
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub New(ByVal id As Integer)
        ' Init fields
        Reset()
        Me.internalIDValue = id
    End Sub

    ''' <summary>
    ''' The type converter chooses this overload when the group has a nonempty key, and the
    ''' id-only overload otherwise.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub New(ByVal key As String, ByVal id As Integer)
        MyBase.New(key)

        ' Init fields
        Reset()
        Me.internalIDValue = id
    End Sub

    ''' <summary>
    ''' band must not be Nothing, because its Groups collection is read first.
    ''' </summary>
    Friend Sub New(ByVal band As UltraGridBand)
        Me.bandValue = band
        Me.groupsCollection = Me.bandValue.Groups
        ' Init fields
        Reset()
        ' get a unique id from the band's groups collection
        ' if no id has been assigned yet
        ' 
        If (Not Me.bandValue Is Nothing) Then
            ' An id of 0 means none is assigned, so the band's groups collection hands out a
            ' unique one.
            If (Me.internalIDValue = 0) Then
                Me.internalIDValue = Me.bandValue.Groups.GetUniqueID()
            End If
        End If

    End Sub

    Friend Sub New(ByVal band As UltraGridBand, ByVal key As String)
        MyBase.New(key)
        Me.bandValue = band
        Me.groupsCollection = Me.bandValue.Groups
        ' Init Your UltraGridGroup fields
        Reset()

        ' get a unique id from the band's groups collection
        ' if no id has been assigned yet
        ' 
        If (Not Me.bandValue Is Nothing) Then
            If (Me.internalIDValue = 0) Then
                Me.internalIDValue = Me.bandValue.Groups.GetUniqueID()
            End If
        End If

    End Sub


#End Region

#Region "Infragistics Internal Use Only"
    ''' <summary>
    ''' This builds a clone for position change handlers. It has the same band and key, a copy
    ''' of the header rebound to the clone, and a copy of the column collection. Its cloneData
    ''' holds the source group, its width, its visible position and its width range. Reset is
    ''' not run and no internal id is assigned.
    ''' </summary>
    Friend Sub New(ByVal group As UltraGridGroup, ByVal byMouse As Boolean)
        MyBase.New()
        bandValue = group.Band
        groupsCollection = bandValue.Groups
        'initialize cloneData and fill in data
        Me.cloneData = New GroupCloneData
        Me.Key = group.Key

        If Not (group.headerValue Is Nothing) Then
            headerValue = group.headerValue.Clone
            headerValue.InitGroup(Me)
        End If

        If Not (Me.cloneData Is Nothing) Then
            Me.cloneData.clonedFromGroup = group

            Me.cloneData.width = group.Width
            Me.cloneData.visiblePosition = group.Header.VisiblePosition
            ' With no columns the range stays 0 to 0.
            group.GetGroupWidthRange(byMouse, True, Me.cloneData.minWidth, Me.cloneData.maxWidth)

        End If

        'do the same for the columns
        If Not (group.groupColumnsCollection Is Nothing) Then
            groupColumnsCollection = group.groupColumnsCollection.Clone
        Else
            groupColumnsCollection = Nothing
        End If


    End Sub
#End Region 'Infragistics Internal Use Only
#Region "Infragistics Internal Use Only"
    <EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> _
    Friend ReadOnly Property InternalID() As Integer
        Get
            Return Me.internalIDValue
        End Get
    End Property
#End Region ' Infragistics Internal Use Only

#Region "ShouldSerialize"
    ''' <summary>
    ''' The header and the columns are not considered here.
    ''' </summary>
    Protected Friend Overloads Function ShouldSerialize() As Boolean
        Return Me.ShouldSerializeCellAppearance() OrElse _
                Me.ShouldSerializeHidden() OrElse _
                Me.ShouldSerializeKey() OrElse _
                MyBase.ShouldSerializeTag() OrElse _
                Me.ShouldSerializeWidth()
    End Function

    ''' <summary>
    ''' Clears Hidden, the cell appearance and the column list. Width, key, header and internal
    ''' id are kept.
    ''' </summary>
    Public Overloads Sub Reset()

        Me.ResetHidden()
        Me.ResetCellAppearance()

        If Not Me.groupColumnsCollection Is Nothing Then
            Me.groupColumnsCollection.Clear()
        End If
    End Sub
#End Region 'ShouldSerialize

#Region "Dispose"

    ' dispose
    '
    Protected Overrides Sub OnDispose()
        ' Handlers are removed before disposing, so the group no longer hears changes from
        ' objects it let go. The appearance holder is reset rather than disposed.
        If Not (Me.headerValue Is Nothing) Then
            RemoveHandler Me.headerValue.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
            Me.headerValue.Dispose()
            Me.headerValue = Nothing
        End If

        If Not (Me.cellAppearanceHolder Is Nothing) Then
            RemoveHandler Me.cellAppearanceHolder.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
            Me.cellAppearanceHolder.Reset()
            Me.cellAppearanceHolder = Nothing
        End If

        ' call base class implementation
        '
        MyBase.OnDispose()
    End Sub

#End Region 'Dispose

#Region "Band Property (Infragistics Internal Use Only)"

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public ReadOnly Property Band() As UltraGridBand
        Get
            Return Me.bandValue
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Uses the key when set, otherwise Group#index, or Group when there is no band. For
    ''' example, an unkeyed third group whose header is hidden shows Group#2 [hidden].
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As StringBuilder = New StringBuilder

        If Not Me.Key Is Nothing AndAlso Me.Key.Length <> 0 Then
            sb.Append(Me.Key)
        Else
            If Me.bandValue Is Nothing Then
                sb.Append("Group")
            Else
                sb.Append("Group#")
                sb.Append(Me.Index)
            End If
        End If

        ' This reads the header's Hidden, not the group's, and creates the header if it was
        ' never asked for.
        If Me.Header.Hidden Then
            sb.Append(" [hidden]")
        End If

        Return sb.ToString
    End Function

    ' return hidden
    '
    Public Property Hidden() As Boolean
        Get
            Return Me.hiddenValue
        End Get
        Set(ByVal Value As Boolean)
            ' Setting the same value does nothing, so there is no notification and no fixed
            ' header version bump.
            If Me.hiddenValue <> Value Then
                ' set the member variable
                '
                Me.hiddenValue = Value

                ' the fixed headers need to be verified again
                '
                If Not Me.Band Is Nothing Then
                    Me.Band.BumpFixedHeadersVerifyVersion()
                End If


                Me.NotifyPropChange(PropertyIds.Hidden, Nothing)
            End If
        End Set
    End Property

    Public Sub ResetHidden()
        Me.Hidden = False
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False), MergableProperty(False)> _
    Public ReadOnly Property Index() As Integer
        Get
            ' Try to get the index from the cached index
            Try
                ' The cached index is tried first. When it is stale after groups were added or
                ' removed, the lookup may be out of range, and that exception is swallowed. A
                ' band is required, because without one the fallback below throws.
                If Me Is Me.bandValue.Groups(Me.indexValue) Then Return Me.indexValue
            Catch
            End Try

            ' if that failed then get it the hard way
            Me.indexValue = Me.bandValue.Groups.IndexOf(Me)

            Return Me.indexValue
        End Get
    End Property

    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property Header() As GroupHeader
        Get
            ' the header is created the first time it is asked for
            If Me.headerValue Is Nothing Then
                Me.headerValue = New GroupHeader(Me)
                AddHandler Me.headerValue.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
            End If

            Return Me.headerValue
        End Get
    End Property

    Protected Function ShouldSerializeHeader() As Boolean
        Return Not Me.headerValue Is Nothing AndAlso Me.headerValue.ShouldSerialize
    End Function

    Public Sub ResetHeader()
        If Not Me.headerValue Is Nothing Then
            Me.headerValue.Reset()
        End If
    End Sub

    ' return appearance
    '
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property CellAppearance() As AppearanceBase
        Get
            ' Each read re-points the holder at the layout's appearances collection. An
            ' appearance read before the group had a band is therefore linked once it has one.
            Dim origWasNull As Boolean = Me.cellAppearanceHolder Is Nothing

            If origWasNull Then
                Me.cellAppearanceHolder = New AppearanceHolder

                ' add the prop change notification hook
                '
                AddHandler Me.cellAppearanceHolder.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
            End If

            If Not Me.Band Is Nothing AndAlso Not Me.Band.Layout Is Nothing Then

                Me.cellAppearanceHolder.Collection = Me.Band.Layout.Appearances
            End If

            Return Me.cellAppearanceHolder.Appearance
        End Get

        Set(ByVal Value As AppearanceBase)
            ' Assigning the appearance already held is ignored, so no notification is raised.
            If Me.cellAppearanceHolder Is Nothing OrElse Not Me.cellAppearanceHolder.HasAppearance OrElse Value IsNot Me.cellAppearanceHolder.Appearance Then
                If Me.cellAppearanceHolder Is Nothing Then
                    Me.cellAppearanceHolder = New AppearanceHolder
                    AddHandler Me.cellAppearanceHolder.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler

                End If

                If Not Me.Band Is Nothing AndAlso Not Me.Band.Layout Is Nothing Then
                    Me.cellAppearanceHolder.Collection = Me.Band.Layout.Appearances
                End If

                Me.cellAppearanceHolder.Appearance = Value
                Me.NotifyPropChange(PropertyIds.CellAppearance)

            End If
        End Set
    End Property


    Protected Function ShouldSerializeCellAppearance() As Boolean
        Return Me.HasCellAppearance AndAlso Me.cellAppearanceHolder.ShouldSerialize
    End Function

    Public Sub ResetCellAppearance()
        If Me.HasCellAppearance Then
            Me.cellAppearanceHolder.Reset()
            Me.NotifyPropChange(PropertyIds.Appearance)
        End If
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public ReadOnly Property HasCellAppearance() As Boolean
        Get
            Return Not Me.cellAppearanceHolder Is Nothing AndAlso Me.cellAppearanceHolder.HasAppearance
        End Get
    End Property

    ' return/set the group width.
    ' 
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Property Width() As Integer
        Get
            Return Me.GetWidth
        End Get


        Set(ByVal Value As Integer)
            ' The test is against the stored width, which is 0 while the width is derived from
            ' the caption. SetWidth clamps the value to the columns' range and may fire
            ' BeforeGroupPosChanged, so the stored width can end up different from Value.
            If Me.widthValue <> Value Then

                Me.SetWidth(Value, False, True, True, True)

                Me.NotifyPropChange(PropertyIds.Width, Nothing)

            End If
        End Set

    End Property

    ''' <summary>
    ''' Only an assigned width is saved. A width of 0 is rebuilt from the caption when read.
    ''' </summary>
    Protected Function ShouldSerializeWidth() As Boolean
        Return Me.widthValue > 0
    End Function

    ' used to get the extent of the group
    '
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public ReadOnly Property Extent() As Integer
        Get
            Return Me.Width
        End Get
    End Property

    ' get the related visible group
    '
    Public Function GetRelatedVisibleGroup(ByVal relation As VisibleRelation) As UltraGridGroup
        ' Returns Nothing when there is no band or no ordered headers, when this header is not
        ' among them, or at either end for Next and Previous. First and Last ignore this
        ' group's place.
        If Me.bandValue Is Nothing Then

            Return Nothing
        End If


        ' get ordered group headers collection
        '
        Dim groupHeaders As HeadersCollection = Me.bandValue.OrderedGroupHeaders

        ' if we have any then look for the related group
        '
        If Not groupHeaders Is Nothing AndAlso groupHeaders.Count > 0 Then
            Dim indexOfThis As Integer
            Dim indexOfPrevious As Integer


            Select Case relation
                Case VisibleRelation.First

                    Return groupHeaders(0).Group

                Case VisibleRelation.Last

                    Return groupHeaders(groupHeaders.Count - 1).Group

                Case VisibleRelation.Next

                    If groupHeaders.Contains(Me.Header) Then
                        indexOfThis = groupHeaders.IndexOf(Me.Header)
                        If indexOfThis >= 0 AndAlso _
                            indexOfThis < groupHeaders.Count - 1 Then

                            Return groupHeaders(indexOfThis + 1).Group
                        End If


                    End If

                Case VisibleRelation.Previous

                    If groupHeaders.Contains(Me.Header) Then
                        indexOfPrevious = groupHeaders.IndexOf(Me.Header)
                        If indexOfPrevious > 0 Then

                            Return groupHeaders(indexOfPrevious - 1).Group
                        End If
                    End If
            End Select
        End If

        Return Nothing

    End Function

    ' Set the firstItem flag
    '
    Friend Property FirstItem() As Boolean
        Get
            Return Me.firstItemValue
        End Get

        Set(ByVal Value As Boolean)
            Me.SetFirstItem(Value)
        End Set
    End Property

    ' Set the lastItem flag
    '
    Friend Property LastItem() As Boolean
        Get
            Return Me.lastItemValue
        End Get

        Set(ByVal Value As Boolean)
            Me.SetLastItem(Value)
        End Set
    End Property

    Friend Property HasBeforePosChanged() As Boolean
        Get
            Return Me.hasBeforePosChangedValue

        End Get
        Set(ByVal Value As Boolean)
            Me.hasBeforePosChangedValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Changes are routed by their source: the header, this group's column collection, or the
    ''' root of the cell appearance. Changes from any other source are not forwarded.
    ''' </summary>
    Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As PropChangeInfo)
        If propChange.Source Is Me.Header Then
            If propChange.FindPropId(PropertyIds.CellAppearance) Is Nothing Then
            Else
                ' if the font changed clear the cached font heights
                '
                Me.Band.ClearCachedHeaderFontHeights()
            End If

            Me.NotifyPropChange(PropertyIds.Header, propChange)
        ElseIf propChange.Source Is Me.groupColumnsCollection Then

            ' propogate the notification
            Me.NotifyPropChange(PropertyIds.Columns, propChange)


            ' A Hidden, IsGroupByColumn or Width change on a column alters the space the group
            ' needs, so the group width is readjusted. Level and VisiblePosition changes only
            ' invalidate the column lists and scroll metrics.
            If propChange.FindPropId(PropertyIds.Hidden) Is Nothing Then
                If Not propChange.FindPropId(PropertyIds.IsGroupByColumn) Is Nothing Then
                    ' adjust the group width
                    Me.groupColumnsCollection.AdjustGroupWidth(False, False, False)
                    Me.OnColumnsChanged()
                ElseIf Not propChange.FindPropId(PropertyIds.Level) Is Nothing Then
                    ' invalidate the cache and the display layout recalc
                    '
                    Me.OnColumnsChanged()

                ElseIf Not propChange.FindPropId(PropertyIds.VisiblePosition) Is Nothing Then
                    ' invalidate the cache and the display layout recalc
                    '
                    Me.OnColumnsChanged()
                ElseIf Not propChange.FindPropId(PropertyIds.Width) Is Nothing Then
                    ' adjust the group width
                    Me.groupColumnsCollection.AdjustGroupWidth(False, False, False)
                    Me.OnColumnsChanged()
                End If
            Else
                ' adjust the group width
                Me.groupColumnsCollection.AdjustGroupWidth(False, False, False)

                ' invalidate the cache and the display layout recalc
                '
                Me.OnColumnsChanged()
            End If
        ElseIf Me.HasCellAppearance AndAlso propChange.Source Is Me.cellAppearanceHolder.RootAppearance Then

            ' if the font changed clear the cached font heights
            '
            Me.Band.ClearCachedHeaderFontHeights()

            ' Reset the font cache in each of the columns
            '
            If Not Me.groupColumnsCollection Is Nothing Then
                Dim i As Integer

                ' Each column's font cache is cleared, since a font set on the group's cell
                ' appearance can change the columns' resolved fonts.
                Dim count As Integer = Me.groupColumnsCollection.Count
                For i = 0 To count - 1
                    Me.groupColumnsCollection(i).ClearFontCache()
                Next
            End If

            Me.NotifyPropChange(PropertyIds.CellAppearance, propChange)
        End If
    End Sub

    ' Centralizes the changes in the layout's
    ' synchronized column lists dirtyness
    '
    Friend Sub OnColumnsChanged()
        ' Called after any change to this group's columns. It dirties the column scroll
        ' regions' metrics so positions are recalculated.
        Me.bandValue.Layout.SynchronizedColListsDirty = False
        Me.bandValue.Layout.GetColScrollRegions(False).DirtyMetrics()
    End Sub


#Region "Infragistics Internal Use Only"
    ''' <summary>
    ''' Header objects take the header appearance; everything else takes the group's cell
    ''' appearance. Whatever stays unresolved falls back to the band and, for headers, to layout
    ''' colors defaulting to the system Control, WindowFrame and WindowText colors. A cell falls
    ''' back to the band only when the context is cell only.
    ''' </summary>
    Friend Sub ResolveAppearance(ByRef appData As AppearanceData, ByRef context As ResolveAppearanceContext)

        ' Check for a header object
        '
        If context.ObjectType Is GetType(HeaderBase) Then

            ' merge in the header appearance
            '
            If Not Me.Header Is Nothing AndAlso Not Me.Header.Appearance Is Nothing Then
                Me.Header.Appearance.MergeData(appData, context.UnresolvedProps)

            End If

        Else
            ' Apply the overall group cell appearance
            '
            If Me.HasCellAppearance Then
                Me.cellAppearanceHolder.Appearance.MergeData(appData, context.UnresolvedProps)
            End If

        End If

        ' Nothing is left to resolve, so the band and layout defaults are skipped.
        If context.UnresolvedProps = 0 Then
            Return
        End If

        ' Also handle the case where the ObjectType is a cell
        '
        If context.ObjectType Is GetType(HeaderBase) Then

            Me.Band.ResolveAppearance(appData, context)

            Me.Band.Layout.ResolveColors(appData, context, SystemColors.Control, SystemColors.WindowFrame, SystemColors.WindowText, False)

        ElseIf (context.ObjectType Is GetType(UltraGridCell) AndAlso Not context.UnresolvedProps = 0 AndAlso context.IsCellOnly) Then

            Me.Band.ResolveAppearance(appData, context)

        End If

    End Sub
#End Region

    ' Get the index
    '
    Public Function GetIndex() As Integer
        If Me.groupsCollection Is Nothing Then
            Return -1
        End If

        'Pass 'Me' to IndexOf instead of the key to handle
        'the case where the key is null.
        Return Me.groupsCollection.IndexOf(Me)
    End Function


#Region "Infragistics Internal Use Only"
    Friend Function CanInitializeFrom(ByVal source As UltraGridGroup) As Boolean
        ' Keys are matched ignoring case, so Name and NAME count as the same group.
        If String.Compare(MyBase.Key(), source.Key(), True) = 0 Then
            Return True
        End If
        Return False
    End Function
#End Region 'Infragistics Internal Use Only

#Region "Infragistics Internal Use Only"
    ' return resolved activation
    '
    Friend ReadOnly Property ActivationResolved() As Activation
        Get
            ' Groups only ever resolve to Disabled or ActivateOnly.
            If Me.Header Is Nothing OrElse Not Me.Header.Enabled Then
                Return Activation.Disabled
            End If

            Return Activation.ActivateOnly
        End Get
    End Property
#End Region

    ' get a column
    '
    Public Function GetColumn(ByVal position As Short) As UltraGridColumn

        If Me.groupColumnsCollection Is Nothing Then
            Return Nothing
        End If

        Return Me.groupColumnsCollection(CInt(position))
    End Function

#Region "Infragistics Internal Use Only"
    ' moves a column of this group to a new position
    '
    Friend Sub SetColumnPosition(ByVal column As UltraGridColumn, ByVal position As Short)
        ' The column must be in this band and already in this group. It is removed first, so
        ' position counts within the list without it. RemoveColumn also readjusts the group
        ' width, but the insert does not.
        If column.Band IsNot Me.bandValue Then
            Throw New ArgumentException(SR.GetString("LE_System.ArgumentException_134"))
        End If

        Dim originalGroup As UltraGridGroup = column.Group

        If Me IsNot originalGroup Then
            Throw New ArgumentException(SR.GetString("LE_System.ArgumentException_135"))
        End If

        ' delete the column from the columns collection of the group
        ' regardless of its position
        '
        originalGroup.RemoveColumn(column)
        Me.groupColumnsCollection.InternalInsert(position, column)
    End Sub
#End Region 'Infragistics Internal Use Only

    ' get the index of a column
    '
    Public Function GetIndex(ByVal column As UltraGridColumn) As Integer
        Dim columnIndex As Integer = -1
        If Not Me.groupColumnsCollection Is Nothing Then
            columnIndex = CShort(Me.groupColumnsCollection.IndexOf(column))
        End If

        Return columnIndex
    End Function

    ''' <summary>
    ''' A column in no group is ignored. A column of another band or another group throws.
    ''' </summary>
    Public Sub RemoveColumn(ByVal column As UltraGridColumn)

        ' sanity check
        '
        If Not column.Band Is Me.bandValue Then
            Throw New ArgumentException(SR.GetString("LE_System.ArgumentException_136"))
        End If

        Dim origGroup As UltraGridGroup = column.Group

        If origGroup Is Nothing Then
            Return
        End If


        ' sanity check
        '
        If Not Me Is origGroup Then
            Throw New ArgumentException(SR.GetString("LE_System.ArgumentException_137"))
        End If


        Me.groupColumnsCollection.Remove(column)


        ' adjust the width of the group
        Me.groupColumnsCollection.AdjustGroupWidth(False, False, False)

    End Sub

    ''' <summary>
    ''' The handler routes column changes to OnSubObjectPropChanged, which keeps the group width
    ''' and column lists current.
    ''' </summary>
    Friend Sub AllocateGroupColumnsCollection()
        If Me.groupColumnsCollection Is Nothing Then
            Me.groupColumnsCollection = New GroupColumnsCollection(Me)
            ' add the prop change notification hook
            '
            If Not Me.groupColumnsCollection Is Nothing Then
                AddHandler Me.groupColumnsCollection.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler

            End If
        End If
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public ReadOnly Property Columns() As GroupColumnsCollection
        Get
            ' allocate columns collection if necessary
            '
            If Me.groupColumnsCollection Is Nothing Then
                ' The first access only creates the collection and does not record the band's
                ' ColumnsVersion. The sync below therefore runs on a later access whenever the
                ' band's version differs from 0.
                Me.AllocateGroupColumnsCollection()
            ElseIf Not Me.Band Is Nothing _
            AndAlso Me.Band.ColumnsVersion <> Me.orderedColumnsVersion Then
                ' The band's columns collection has been rebuilt and the group's
                ' columns collection may contain stale references to column objects,
                ' so make sure that the 2 collections are in sync
                '
                Dim i As Integer = 0
                Do While i < Me.groupColumnsCollection.Count
                    ' if the column is no longer in the band's columns collection then remove it
                    If Not Me.Band.Columns.Exists(Me.groupColumnsCollection(i).Key) _
                    Then
                        ' Membership is tested by key, so a rebuilt column with the same key
                        ' stays in the group.
                        Me.groupColumnsCollection.RemoveAt(i)
                        ' RemoveAt shifts the next column into slot i, so i is stepped back to
                        ' test that slot again.
                        i -= 1
                    End If
                    i += 1
                Loop

                ' sync the version so that we only run this code if the column collection
                ' changes
                Me.orderedColumnsVersion = Me.Band.ColumnsVersion
            End If

            Return Me.groupColumnsCollection
        End Get
    End Property

    ' if the group width can change then return true
    '
    <Browsable(False)> _
    Friend ReadOnly Property AllowSizing() As Boolean
        Get
            Dim minWidth As Integer = 0
            Dim maxWidth As Integer = 0

            ' Check for turned off sizing
            '
            If Not Me.Header.Enabled Then
                Return False
            End If

            ' check for any columns
            '
            If Me.groupColumnsCollection Is Nothing OrElse Me.groupColumnsCollection.Count < 1 Then
                Return False
            End If

            ' Check if the width can change
            '
            Me.GetResizeRange(minWidth, maxWidth)
            ' Sizing is off when the range is fixed. With no range information both ends stay
            ' 0.
            Return (Not minWidth = maxWidth)
        End Get
    End Property


    Public Sub GetResizeRange(ByRef minWidth As Integer, ByRef maxWidth As Integer)
        minWidth = 0
        maxWidth = 0
        ' The range is computed as for a mouse group resize.
        Me.GetGroupWidthRange(True, True, minWidth, maxWidth)
    End Sub

    '
    ' get the minimum and maximum extents of a column
    ' from the group's columns collection
    '
    Friend Sub GetColumnWidthRange(ByVal byMouse As Boolean, _
                            ByVal adjustGroupWidthAlso As Boolean, _
                            ByVal column As UltraGridColumn, _
                            ByRef minWidth As Integer, _
                            ByRef maxWidth As Integer)

        ' check for any columns
        '
        If Not Me.groupColumnsCollection Is Nothing Then
            Me.groupColumnsCollection.GetColumnWidthRange(byMouse, adjustGroupWidthAlso, column, minWidth, maxWidth)
        End If



    End Sub

    ' get the group's width range
    '
    Private Sub GetGroupWidthRange(ByVal byMouse As Boolean, _
                                   ByVal groupResize As Boolean, _
                                   ByRef minWidth As Integer, _
                                   ByRef maxWidth As Integer)

        ' check for any columns
        '
        If Not Me.groupColumnsCollection Is Nothing Then
            Dim potentialWidth As Integer = 0

            Me.groupColumnsCollection.GetGroupWidthRange(byMouse, groupResize, _
                                minWidth, maxWidth, potentialWidth)
        End If
    End Sub

    ' adjust the group width based on the column sizes
    '
    Private Sub AdjustGroupWidth(ByVal byMouse As Boolean, ByVal groupResize As Boolean, ByVal duringDrag As Boolean)
        ' check for any columns
        '
        If Not Me.groupColumnsCollection Is Nothing Then
            Me.groupColumnsCollection.AdjustGroupWidth(byMouse, groupResize, duringDrag)
        End If
    End Sub


    ' return the value of the group's ProportionalResize property
    ' which considers autoFitColumn value
    '
    Friend ReadOnly Property ProportionalResizeResolved() As Boolean
        Get
            ' first check if the value was overridden
            '
            If Not Me.headerValue Is Nothing AndAlso Not Me.headerValue.proportionalResizeOverride = DefaultableBoolean.Default Then
                ' An explicit True or False on the header wins over everything below.
                Return DefaultableBoolean.True = Me.headerValue.proportionalResizeOverride
            End If

            ' check the columns if we are autofitting
            '
            If Me.Band.Layout.AutoFitColumns Then
                ' With AutoFitColumns, the result is True if a visible column here is
                ' proportional. Otherwise it is False if a visible column of another visible
                ' group is proportional, and True if none is. Without AutoFitColumns the
                ' result is False.
                Dim i As Integer

                For i = 0 To Me.Columns.Count - 1
                    Dim column As UltraGridColumn = Me.Columns(i)

                    If Not column.Hidden AndAlso column.ProportionalResize Then
                        Return True
                    End If
                Next i

                If Not Band Is Nothing Then
                    Dim j As Integer
                    Dim column As UltraGridColumn

                    For j = 0 To Band.Columns.Count - 1
                        column = Band.Columns(j)
                        If Not column.Hidden AndAlso Not Me Is column.Group AndAlso Not column.Group Is Nothing AndAlso Not column.Group.Hidden AndAlso column.ProportionalResize Then
                            ' if a visible column of another visible group
                            ' has a ProportionalResize of True, then return False
                            Return False
                        End If
                    Next
                End If
                ' if we are autofitting columns and the value was not overridden
                ' then default to True
                '
                Return True
            End If

            ' by default set to false
            '
            Return False
        End Get
    End Property

    ' ajust the width of the all the columns
    '
    Friend Sub AdjustAllColumnWidths(ByVal byMouse As Boolean, _
                                      ByVal groupResize As Boolean, _
                                      ByVal duringDrag As Boolean, _
                                      ByVal fireGroupResizeEvent As Boolean, _
                                      ByVal columnAdded As Boolean, _
                                      ByVal column As UltraGridColumn)
        ' check for any columns
        '
        If Not Me.groupColumnsCollection Is Nothing Then
            Me.groupColumnsCollection.AdjustAllColumnWidths(byMouse, groupResize, duringDrag, fireGroupResizeEvent, columnAdded, column)
        End If
    End Sub


    ' get a column at a specified area
    '
    Friend Function GetColumnAtOffset(ByVal row As UltraGridRow, _
                                        ByVal offsetX As Integer, _
                                        ByVal offsetY As Integer, _
                                        ByVal daggingRight As Boolean, _
                                        ByVal daggingDown As Boolean) As UltraGridColumn

        ' if we don't have a columns collection return early
        '
        If Me.groupColumnsCollection Is Nothing OrElse Me.groupColumnsCollection.Count < 1 Then
            Return Nothing
        End If

        ' initialize level to 0
        '
        Dim level As Short = 0

        ' Band.LevelCount must be at least 1, because the row height is split by it with
        ' integer division.
        Dim levelCount As Short = CShort(Me.bandValue.LevelCount)


        ' get the row's base height
        '
        Dim rowBaseHeight As Integer = If(row Is Nothing, Me.bandValue.RowHeightResolved, row.BaseHeight)

        ' get the levelHeight
        '
        Dim rowLevelHeight As Integer = rowBaseHeight \ levelCount

        ' constrain offsetX
        '
        offsetX = Math.Max(offsetX, 0)
        ' An offset outside the group is pulled to its edges. A point left of the group tests
        ' as 0, and one beyond tests as the group's actual width, which includes a width set
        ' during a drag.
        offsetX = Math.Min(offsetX, Me.GetActualWidth(False))

        ' constrain offsetY
        '
        offsetY = Math.Max(offsetY, 1)
        offsetY = Math.Min(offsetY, rowBaseHeight)

        ' get the level
        '
        If levelCount > 0 AndAlso offsetY > rowLevelHeight Then
            ' offsetY is kept between 1 and the row height. The level is offsetY divided by
            ' the level height, capped at the last level. For example, a 60 pixel row with 3
            ' levels has 20 pixel levels, so offsetY 45 gives level 2, 20 gives level 0, and
            ' 60 gives 3, which is capped to 2.
            level = CShort(Math.Min(levelCount - 1, offsetY \ rowLevelHeight))
        End If

        Dim i As Integer
        Dim col As UltraGridColumn
        Dim lastVisibleCol As UltraGridColumn = Nothing
        Dim firstVisibleCol As UltraGridColumn = Nothing

        For i = 0 To Me.groupColumnsCollection.Count - 1
            col = Me.groupColumnsCollection(i)

            ' only consider visible columns
            If Not col.Hidden Then
                ' save the first visible one we encounter
                If firstVisibleCol Is Nothing Then
                    firstVisibleCol = col
                End If

                ' save the last visible one we encounter
                lastVisibleCol = col

                ' return this column if it is the one we are looking for
                If col.Level = level Then
                    ' Both edges are inclusive, so on the shared edge of two adjacent columns
                    ' the earlier one in the collection wins.
                    If col.RelativeOrigin <= offsetX AndAlso _
                        col.RelativeOrigin + col.OverallWidth >= offsetX Then

                        Return col
                    End If
                End If

            End If

        Next

        ' If we are dagging right then return the last match
        '
        If daggingRight Then
            ' When dragging right and nothing matched, the last visible column is returned
            ' whatever its level.
            Return lastVisibleCol
        Else
            ' otherwise return nothing
            '
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' A positive drag width wins unless ignoreDraggingWidth is set. A value of 0 means no drag
    ''' is in progress.
    ''' </summary>
    Friend Function GetActualWidth(ByVal ignoreDraggingWidth As Boolean) As Integer
        ' Return the width set during dragging, if any,
        ' unless it is to be ignored
        If Me.widthDuringDrag > 0 AndAlso Not ignoreDraggingWidth Then
            Return Me.widthDuringDrag
        End If
        Return Me.widthValue
    End Function

    Private Sub SetWidthEx(ByVal newWidth As Integer)
        ' Treated as a mouse change, with events, column sync and notification.
        Me.SetWidth(newWidth, True, True, True, True)
    End Sub

    '	Move the body of the property here 
    '	to be used by GroupPositions collection too.
    Private Function GetWidth() As Integer
        ' A stored width of 0 means none was assigned. The width is then the caption's text
        ' width, plus 10 when swapping is allowed, plus MIN_GROUP_WIDTH. For example, a
        ' caption measuring 60 gives 84 with swapping and 74 without. This value is never
        ' stored, so ShouldSerializeWidth stays False.
        If Me.widthValue = 0 AndAlso Not Me.bandValue Is Nothing Then
            ' No width has been assigned to the group yet,
            ' so size it to fit its header caption.
            Dim oTextSize As New Size(0, 0)
            If Not Me.Header Is Nothing Then
                Dim sText As String = Me.Header.Caption
                Dim nChars As Integer = sText.Length
                If nChars > 0 Then

                    Dim appData As AppearanceData
                    appData = New AppearanceData
                    Me.Header.ResolveAppearance(appData, AppearancePropFlags.FontData)

                    oTextSize = Band.Layout.CalculateFontSize(appData, sText)

                End If
            End If

            'If the group is swappable, then need to add swapping indicator width
            If Me.AllowSwapping Then
                oTextSize.Width += 10
            End If

            Return oTextSize.Width + MIN_GROUP_WIDTH
        Else
            Return Me.widthValue
        End If

    End Function

#Region "Infragistics Internal Use Only"
    ' sets the width, firing the before and after group position changed events if asked to
    Friend Sub SetWidth(ByVal newWidth As Integer, _
                        ByVal byMouse As Boolean, _
                        ByVal fireEvents As Boolean, _
                        ByVal fAdjustAllColsInGroup As Boolean, _
                        ByVal fNotify As Boolean)

        ' Do not allow the group width to be less than a minimum
        '
        Dim minWidth As Integer = 0
        Dim maxWidth As Integer = 0
        ' The range comes from the columns. A new width below the minimum is raised to it, and
        ' the maximum applies only when it exceeds the minimum. For example, with a range of
        ' 40 to 200, 300 becomes 200 and 10 becomes 40. With 40 to 40, or 0 to 0 when there
        ' are no columns, only the lower bound applies and 300 stays 300.
        Me.GetGroupWidthRange(byMouse, True, minWidth, maxWidth)
        newWidth = Math.Max(newWidth, minWidth)
        If maxWidth > minWidth Then
            newWidth = Math.Min(newWidth, maxWidth)
        End If

        ' The drag width is cleared before the early return, so finishing a drag ends it even
        ' when the stored width did not change.
        Me.widthDuringDrag = 0
        '
        ' if there is no change get out early
        '
        If newWidth = Me.widthValue Then
            Return
        End If


        Dim layout As UltraGridBase = Me.bandValue.Layout.Grid
        ' Without a grid, or when fireEvents is False, the width is stored directly with no
        ' Before or After event.
        If fireEvents AndAlso Not layout Is Nothing Then


            ' The Before event gets a separate collection holding only a clone whose cloneData
            ' carries the proposed width. This group keeps its old width while handlers run.
            Dim groupColl As GroupsCollection = New GroupsCollection(Me.bandValue)
            Dim groupClone As UltraGridGroup = Nothing

            ' create the clone as well as the cloneData for the clone
            '
            groupClone = Me.Clone(PosChanged.Sized, byMouse)
            groupClone.cloneData.width = newWidth

            groupColl.AddClonedGroup(groupClone.Key)
            ' This is set only around the Before event, and HasBeforePosChanged reports it.
            Me.hasBeforePosChangedValue = True

            ' fire BeforeGroupPosChanged event
            '   
            Dim e As BeforeGroupPosChangedEventArgs = New BeforeGroupPosChangedEventArgs(PosChanged.Sized, DragStrategy.ToGroupHeaderArray(DirectCast(groupColl.All, Object())))
            layout.FireBeforeGroupPosChanged(e)


            ' reset the HasBeforePosChanged flag so that column clone
            ' dosen't fail if called from the AfterPosChanged event
            '
            Me.hasBeforePosChangedValue = False

            ' if action cancelled then get out
            '
            If e.Cancel Then
                ' On cancel the stored width and the columns are untouched; only the drag
                ' width has been cleared.
                groupClone.OnDispose()
                Return
            End If

            ' set the width
            '
            Me.widthValue = groupClone.cloneData.width


            ' sync the widths of all the columns in the group
            '
            If fAdjustAllColsInGroup Then
                Me.AdjustAllColumnWidths(True, True, False, False, False, Nothing)
            End If


            ' notify of prop change
            If fNotify Then
                Me.NotifyPropChange(PropertyIds.Width, Nothing)
            End If


            ' clear the cloned groups
            '
            groupColl.ClearClonedGroups()

            ' The After event lists this group itself, which by now has its new width.
            groupColl.AddClonedGroup(Me.Key)
            ' fire AfterGroupPosChanged event
            '
            Dim e1 As AfterGroupPosChangedEventArgs = New AfterGroupPosChangedEventArgs(PosChanged.Sized, DragStrategy.ToGroupHeaderArray(DirectCast(groupColl.All, Object())))
            layout.FireAfterGroupPosChanged(e1)

            ' The clone lives only for the event pair and is disposed once the After event
            ' returns.
            groupClone.OnDispose()

            groupColl.ClearClonedGroups()
            Return
        End If

        ' set the width
        '
        Me.widthValue = newWidth

        ' sync the widths of all the columns in the group
        If fAdjustAllColsInGroup Then
            Me.AdjustAllColumnWidths(True, True, False, False, False, Nothing)
        End If


        ' notify of prop change
        If fNotify Then
            Me.NotifyPropChange(PropertyIds.Width, Nothing)
        End If
    End Sub

    ' this is used by the band during UI dragging
    '
    Friend Sub SetWidthDuringDrag(ByVal newWidth As Integer)
        ' A nonzero width only records the drag. A value of 0 ends it and also clears the drag
        ' width on every column.
        Me.widthDuringDrag = newWidth

        If Me.widthDuringDrag <> 0 OrElse Me.groupColumnsCollection Is Nothing Then
            Return
        End If

        ' reset the drag width value on the columns in the group
        '
        Dim i As Integer
        Dim count As Integer = Me.groupColumnsCollection.Count

        For i = 0 To count - 1
            Dim column As UltraGridColumn = Me.groupColumnsCollection(i)

            column.SetWidthDuringDrag(0)
        Next i
    End Sub

#End Region ' Infragistics Internal Use Only

    ' Infragistics Internal Use Only
    ' return target object that is a clone of the current group object (used in dragging and sizing)
    '
    Friend Function Clone(ByVal posChanged As PosChanged, ByVal byMouse As Boolean) As UltraGridGroup
        ' Returns Nothing when the clone has no cloneData or its columns failed to clone, so
        ' callers must check before using it.
        Dim cloneGroup As UltraGridGroup = New UltraGridGroup(Me, byMouse)

        If cloneGroup Is Nothing Then Return Nothing

        If cloneGroup.cloneData Is Nothing OrElse (Not Me.groupColumnsCollection Is Nothing AndAlso cloneGroup.groupColumnsCollection Is Nothing) Then
            cloneGroup = Nothing
            Return Nothing
        End If


        ' apply position changed info
        '
        cloneGroup.cloneData.posChanged = posChanged

        Return cloneGroup

    End Function

    ' are you a clone of another
    '
    Friend Function GetClonedFromGroup() As UltraGridGroup

        If Me.cloneData Is Nothing Then
            Return Nothing
        End If

        Return Me.cloneData.clonedFromGroup
    End Function


    ' get default caption
    '
    Private Function GetDefaultCaption() As String
        Return MyBase.Key()
    End Function


    ' get the caption
    '
    Private Function GetCaption() As String
        If Me.Header Is Nothing Then
            Return Me.Key
        End If

        Return Me.Header.Caption
    End Function

    Private Sub Click()
    End Sub

    Private Sub [Select](ByVal bSelect As Boolean)

        ' The notification fires only when the state changes, but the column headers are set
        ' every time. An empty group is never selected.
        If bSelect <> Me.IsSelected Then

            ' If were selecting a group then check for an empty group
            '
            If bSelect AndAlso Me.IsEmptyGroup Then
                Return
            End If

            Me.NotifyPropChange(PropertyIds.Selected, Nothing)
        End If

        ' select column
        If Not (Me.groupColumnsCollection Is Nothing) Then
            Dim i As Integer

            For i = 0 To Me.groupColumnsCollection.Count - 1
                If Not Me.groupColumnsCollection(i).Hidden AndAlso Not Me.groupColumnsCollection(i).Header.IsDisabled Then
                    Me.groupColumnsCollection(i).Header.Selected = bSelect
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Selected means not hidden, not empty, and every visible enabled column header selected.
    ''' Hidden or disabled columns do not count.
    ''' </summary>
    Private Function IsSelected() As Boolean

        ' not selected if were hidden
        '
        If Me.Hidden OrElse Me.IsEmptyGroup Then
            Return False
        End If

        ' selected only if all visible columns are selected
        If Not (Me.groupColumnsCollection Is Nothing) Then
            Dim i As Integer

            For i = 0 To Me.groupColumnsCollection.Count - 1
                If Not Me.groupColumnsCollection(i).Hidden AndAlso Not Me.groupColumnsCollection(i).Header.IsDisabled AndAlso Not Me.groupColumnsCollection(i).Header.Selected Then
                    Return False
                End If
            Next
        End If

        Return True

    End Function

    ''' <summary>
    ''' Empty means no column that is both visible and enabled, so a group with only hidden
    ''' columns counts as empty.
    ''' </summary>
    Private Function IsEmptyGroup() As Boolean
        If Not Me.groupColumnsCollection Is Nothing AndAlso Me.groupColumnsCollection.Count > 0 Then

            Dim i As Integer

            For i = 0 To Me.groupColumnsCollection.Count - 1
                If Not Me.groupColumnsCollection(i).Hidden AndAlso Not Me.groupColumnsCollection(i).Header.IsDisabled Then
                    Return False
                End If
            Next
        End If

        Return True
    End Function

    ' get the grid
    '
    Friend ReadOnly Property Grid() As UltraGridBase
        Get
            Return Me.bandValue.Layout.Grid
        End Get
    End Property

    Private Function IsDragAuto() As Boolean

        ' dragging is automatic unless group moving is not allowed
        '
        Return Not (Me.bandValue.AllowGroupMovingResolved = AllowGroupMoving.NotAllowed)

    End Function

    ''' <summary>
    ''' Groups never take activation.
    ''' </summary>
    Friend Function Activate() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Within each level, the first column with a positive overall width gets FirstItemInLevel,
    ''' and when val is True it also gets FirstItem. Zero-width columns are passed over, so the
    ''' mark moves to the next column with width. Hidden columns only have FirstItem cleared;
    ''' FirstItemInLevel is left as it was.
    ''' </summary>
    Private Sub SetFirstItem(ByVal val As Boolean)

        Dim firstInLevel As Boolean = True
        Dim firstVisibleInBand As Boolean = True
        Dim level As Short = -1
        Dim itemWidth As Integer

        Me.firstItemValue = val

        ' set the firstitem flag for all columns in this group
        '
        If Not Me.groupColumnsCollection Is Nothing Then

            Dim i As Integer
            For i = 0 To Me.groupColumnsCollection.Count - 1
                If Me.groupColumnsCollection(i).Hidden Then
                    Me.groupColumnsCollection(i).FirstItem = False
                Else

                    Dim thisLevel As Short = CShort(Me.groupColumnsCollection(i).Level)
                    If thisLevel <> level Then

                        ' Tracking restarts whenever the level differs from the previous
                        ' column's. The columns are therefore expected grouped by level:
                        ' levels 0, 1, 0 would mark two firsts on level 0. Each level's first
                        ' column also gets FirstItem when val is True.
                        firstVisibleInBand = True
                        firstInLevel = True

                        level = thisLevel
                    End If
                    If firstInLevel Then

                        itemWidth = Me.groupColumnsCollection(i).OverallWidth

                        If itemWidth > 0 Then
                            Me.groupColumnsCollection(i).FirstItemInLevel = True
                            firstInLevel = False
                        Else

                            Me.groupColumnsCollection(i).FirstItemInLevel = False
                        End If
                    Else

                        Me.groupColumnsCollection(i).FirstItemInLevel = False
                    End If

                    If val AndAlso firstVisibleInBand <> False Then
                        itemWidth = Me.groupColumnsCollection(i).OverallWidth

                        If itemWidth > 0 Then
                            Me.groupColumnsCollection(i).FirstItem = True
                            firstVisibleInBand = False
                        Else
                            Me.groupColumnsCollection(i).FirstItem = False
                        End If
                    Else

                        Me.groupColumnsCollection(i).FirstItem = False
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' This mirrors SetFirstItem but walks the columns from last to first. The last column with
    ''' a positive width in each level gets LastItemInLevel, and LastItem when val is True.
    ''' </summary>
    Private Sub SetLastItem(ByVal val As Boolean)

        Dim lastInLevel As Boolean = True
        Dim lastVisibleInBand As Boolean = True
        Dim level As Short = -1
        Dim itemWidth As Integer = 0

        Me.lastItemValue = val

        ' set the lastItemflag for all the columns in this group
        '
        If Not Me.groupColumnsCollection Is Nothing Then
            Dim i As Integer
            Dim thisLevel As Short

            For i = Me.groupColumnsCollection.Count - 1 To 0 Step -1
                thisLevel = CShort(Me.groupColumnsCollection(i).Level)

                If thisLevel <> level Then
                    lastVisibleInBand = True
                    lastInLevel = True
                    level = thisLevel
                End If

                If lastInLevel Then

                    itemWidth = Me.groupColumnsCollection(i).OverallWidth

                    If itemWidth > 0 Then
                        Me.groupColumnsCollection(i).LastItemInLevel = True
                        lastInLevel = False
                    Else
                        Me.groupColumnsCollection(i).LastItemInLevel = False
                    End If
                Else
                    Me.groupColumnsCollection(i).LastItemInLevel = False
                End If

                If val AndAlso lastVisibleInBand Then
                    If itemWidth > 0 Then
                        Me.groupColumnsCollection(i).LastItem = True
                        lastVisibleInBand = False
                    Else
                        Me.groupColumnsCollection(i).LastItem = False
                    End If
                Else
                    Me.groupColumnsCollection(i).LastItem = False
                End If
            Next
        End If
    End Sub

#Region "Infragistics Internal Use Only"

    ' recalculate each of the column origins
    '
    Friend Sub ReCalculateColumnOrigins()

        Dim i As Integer
        Dim level As Short = -1
        Dim origin As Integer = 0
        If Me.groupColumnsCollection Is Nothing Then Return

        For i = 0 To Me.groupColumnsCollection.Count - 1
            If (Not Me.groupColumnsCollection(i) Is Nothing) Then

                Dim thisLevel As Short = CShort(Me.groupColumnsCollection(i).Level)
                If thisLevel <> level Then
                    origin = 0
                    level = thisLevel
                End If

                Me.groupColumnsCollection(i).Header.SetOrigin(origin)

                origin += Me.groupColumnsCollection(i).GetActualWidth(False)

                If Me.groupColumnsCollection(i).FirstItem Then
                    ' offset for the row selector 
                    origin += Me.groupColumnsCollection(i).Band.RowSelectorExtent
                End If
            End If
        Next
    End Sub

#End Region 'Infragistics Internal Use Only

#Region "Group Swap Property"
    ' whether the group can be swapped
    '
    <Browsable(False)> _
    Friend ReadOnly Property AllowSwapping() As Boolean
        Get
            ' Any setting other than NotAllowed allows swapping, and it adds 10 to the width
            ' derived from the caption.
            Dim iret As AllowGroupSwapping = Me.Band.AllowGroupSwappingResolved

            Return (Not iret = AllowGroupSwapping.NotAllowed)
        End Get

    End Property 'AllowSwapping
#End Region 'Group Swap Property


#Region "Infragistics Internal Use Only"
    Friend Sub CalculateHeaderRect(ByRef headerRect As Rectangle, ByRef fixedHeaderRect As Rectangle)

        headerRect.Location = New Point(0, 0)
        ' The rect starts at 0,0, and its width includes the row selector when this is the
        ' first item.
        headerRect.Width = Me.OverallWidth
        headerRect.Height = Me.bandValue.GroupHeaderHeight

        Me.AlignHeaderInFixedHeaderArea(headerRect, fixedHeaderRect)
    End Sub
#End Region '  Infragistics Internal Use Only

#Region "Infragistics Internal Use Only"

    ''' <summary>
    ''' This rebuilds the column order from the drop information. A snapshot of the current
    ''' columns tells which dropped headers were already in this group; those are reinserted at
    ''' their new place. Headers dragged in from another group are detached from it and
    ''' appended. Columns of this group that are missing from the header list are left out.
    ''' </summary>
    Friend Function SetOrderedCols(ByVal orderedDropCols As OrderedDropColumns) As Boolean

        If Me.groupColumnsCollection Is Nothing _
                            OrElse orderedDropCols Is Nothing Then
            Return False
        End If

        'Make a copy of the group column collection.  This collection will be used
        'to find the column index based on the column header in the visible col list.
        'Then the original collection is cleared and refilled in the order of the
        'visible column headers.
        'If the header has been dragged from one group to another, the column must be
        'removed from the first group, and put in the second one.
        Dim cloneColumns As GroupColumnsCollection = Me.groupColumnsCollection.Clone
        If cloneColumns Is Nothing Then Return True

        Me.groupColumnsCollection.Clear()
        Dim orderedIndex As Integer = 0
        Dim origIndex As Integer
        Dim i As Integer

        'Get the column headers in their new visible order
        Dim orderedHeaders As System.Collections.ArrayList = orderedDropCols.GetHeaderList()

        If orderedHeaders Is Nothing Then Return False
        For i = 0 To orderedHeaders.Count - 1
            Dim cHeader As HeaderBase = TryCast(orderedHeaders(i), HeaderBase)
            Dim col As ColumnHeader = CType(cHeader, ColumnHeader)

            If Not col Is Nothing Then

                Dim info As PositionInfo = New PositionInfo

                info = orderedDropCols.GetPositionInfo(col)

                ' For a header from another group, the column is detached, given its drop
                ' level and appended. orderedIndex still advances, so later insert positions
                ' count it.
                If Not col.Group Is Me Then
                    'The column been moved into this group, remove from origially group
                    col.Column.Group = Nothing
                    col.Column.InternalSetLevel(info.Level, False)
                    'Add the column to this group at the end since it was not a part of the original
                    Me.groupColumnsCollection.InternalAdd(col.Column)
                    col.Column.InternalSetGroup(Me)
                    orderedIndex += 1

                Else
                    'Find the column's position in the collection of columns
                    For origIndex = 0 To cloneColumns.Count - 1
                        ' Columns are matched by reference against the snapshot. The level
                        ' from the drop info is applied before the column is reinserted.
                        If col.Column Is cloneColumns(origIndex) Then
                            'Found the column, set it back into the main collection
                            col.Column.InternalSetLevel(info.Level, False)
                            Me.groupColumnsCollection.InternalInsert(orderedIndex, col.Column)
                            orderedIndex += 1
                            Exit For
                        End If
                    Next origIndex
                End If
            End If
        Next i

        'Clean up tracking collections
        If Not orderedHeaders Is Nothing Then
            orderedHeaders.Clear()
            orderedHeaders = Nothing
        End If
        '
        ' If we removed a column there is a hole in the column list.  Adjust the size.
        Me.groupColumnsCollection.AdjustGroupWidth(False, False, False)

        ' Every column is told its visible position changed, so listeners re-read the new
        ' order.
        For i = 0 To Me.groupColumnsCollection.Count - 1
            Me.groupColumnsCollection(i).NotifyPropChange(PropertyIds.VisiblePosition)
        Next i

        Return True
    End Function

#End Region ' Infragistics Internal Use Only


#Region "Infragistics Internal Use Only"
    ' Swaps the position of this group with swapGroup,
    ' firing the before and after group position changed events.
    '
    Friend Sub Swap(ByVal swapGroup As UltraGridGroup)

        Dim layout As UltraGrid = TryCast(Me.Band.Layout.Grid, UltraGrid)
        If layout Is Nothing Then
            Throw New NotSupportedException(SR.GetString("LE_NotSupportedException_138"))
        End If

        If Me.bandValue IsNot swapGroup.bandValue Then
            ' Groups can be swapped only in the same band
            '
            Throw New ArgumentException(SR.GetString("LE_ArgumentException_139"))
        End If

        If Not swapGroup Is Nothing Then

            Dim groupsToBeSwapped(1) As UltraGridGroup

            ' create the clones
            ' 
            Dim currentGroup As UltraGridGroup = Me.Clone(PosChanged.Swapped, False)
            Dim swapGroupClone As UltraGridGroup = swapGroup.Clone(PosChanged.Swapped, False)

            If (currentGroup Is Nothing OrElse swapGroupClone Is Nothing) Then
                Return

            End If

            If (currentGroup.cloneData Is Nothing OrElse swapGroupClone.cloneData Is Nothing) Then
                Return
            End If

            ' Set the cloned groups visible position to the other
            ' group's position.
            ' 
            Dim visiblePos As Integer = Me.Header.VisiblePosition
            ' The clones carry the proposed positions. When fixed headers are allowed in the
            ' active column scroll region and the two states differ, they also carry the
            ' proposed fixed states, so Before handlers see the result before the real groups
            ' change.
            Dim swapVisiblePos As Integer = swapGroup.Header.VisiblePosition
            Dim bFixedNotify As Boolean = False

            ' get the current scrollregion
            '
            Dim currentScrollRegion As ColScrollRegion = If(Me.Band Is Nothing OrElse Me.Band.Layout Is Nothing, Nothing, Me.Band.Layout.ActiveColScrollRegion)
            Dim bCurrentFixed As Boolean = False
            Dim bSwapFixed As Boolean = False

            ' check for the presence of an active region and whether the band is allowing
            ' fixed headers. If it does then the groups have to swap their fixed states too.
            '
            If Not currentScrollRegion Is Nothing AndAlso Me.Band.AreFixedHeadersAllowed(currentScrollRegion) Then

                ' save the previous values for both header
                '
                bCurrentFixed = Me.Header.FixedResolved
                bSwapFixed = swapGroup.Header.FixedResolved

                ' set them to be the other's value
                '
                If Not (bCurrentFixed = bSwapFixed) Then

                    currentGroup.Header.InternalSetFixed(bSwapFixed)
                    swapGroupClone.Header.InternalSetFixed(bCurrentFixed)

                    bFixedNotify = True
                End If

            End If

            ' set the cloned groups visiblePoss
            '
            currentGroup.cloneData.visiblePosition = swapVisiblePos
            swapGroupClone.cloneData.visiblePosition = visiblePos


            ' Add the cloned groups to the array
            '

            groupsToBeSwapped(0) = currentGroup
            groupsToBeSwapped(1) = swapGroupClone
            ' Both groups report HasBeforePosChanged only while the Before event runs.
            Me.hasBeforePosChangedValue = True
            swapGroup.HasBeforePosChanged = True

            'Fire the before pos changed event
            '
            Dim beforeSwapArgs As New BeforeGroupPosChangedEventArgs(PosChanged.Swapped, DragStrategy.ToGroupHeaderArray(groupsToBeSwapped))
            layout.FireBeforeGroupPosChanged(beforeSwapArgs)
            Me.hasBeforePosChangedValue = False
            swapGroup.HasBeforePosChanged = False
            If beforeSwapArgs.Cancel = True Then
                ' On cancel, nothing on either real group has changed yet.
                Return
            End If

            ' If we've switched fixed status then we'll update the
            ' fixed headers element,
            ' otherwise, we'll just swap "this" and swapGroup.Header in 
            ' the GroupHeaderList
            '
            If bFixedNotify Then
                ' When the fixed states change, the positions are written to the headers and
                ' the fixed header verification is bumped. Otherwise only the two entries in
                ' the ordered header list trade places.
                Me.Header.InternalSetFixed(bSwapFixed)
                swapGroup.Header.InternalSetFixed(bCurrentFixed)

                Me.Header.InternalSetVisiblePosValue(swapVisiblePos)
                swapGroup.Header.InternalSetVisiblePosValue(visiblePos)

                Me.Band.BumpFixedHeadersVerifyVersion(True)

                swapGroup.Header.NotifyFixedChanged()
                Me.Header.NotifyFixedChanged()
            Else
                ' swap the header handles
                '
                Me.Band.OrderedGroupHeaders.Swap(Me.Header, swapGroup.Header)
            End If

            ' make sure the row engine is dirty
            ' 
            Me.Band.Layout.SynchronizedColListsDirty = True
            Me.Band.Layout.DirtyGridElement(False)

            ' Dirty the scroll window.  It may need to change scrolling since the order has changed.
            ' The dirty actually causes the reposition to happen.
            '    
            If Not Me.Band.Layout.GetColScrollRegions(False) Is Nothing Then
                Me.Band.Layout.GetColScrollRegions(False).DirtyMetrics()
            End If

            ' The AfterGroupPosChanged needs to be fired here
            '
            groupsToBeSwapped(0) = Me
            ' The After event lists the real groups, not the clones.
            groupsToBeSwapped(1) = swapGroup
            Dim afterSwapArgs As New AfterGroupPosChangedEventArgs(PosChanged.Swapped, DragStrategy.ToGroupHeaderArray(groupsToBeSwapped))
            layout.FireAfterGroupPosChanged(afterSwapArgs)
        End If

    End Sub

#End Region 'Group Swapping

#Region "Infragistics Internal Use Only"

    ''' <summary>
    ''' This builds the swap drop-down. It adds the fix or unfix item for this header first,
    ''' then every other group that is not hidden and can be swapped with it. With fixed headers
    ''' active, a group qualifies only when it has the same fixed state, or when both headers
    ''' show a fixed header indicator. Each item holds the group as data and its caption as
    ''' text.
    ''' </summary>
    Friend Sub CreateSwapList(ByVal swapDropDown As ValueList)

        'Iterate thru all the groups in the band and add anything not hidden.
        'Check for fixed headers in scroll regions

        Dim groups As GroupsCollection = Me.Band.Groups
        If groups Is Nothing Then
            Return
        End If

        'Get the active scroll col region
        Dim scrollRegion As ColScrollRegion = If(Me.Band Is Nothing OrElse Me.Band.Layout Is Nothing, Nothing, Me.Band.Layout.ActiveColScrollRegion)

        'Get the current fixed status, adding the fix/unfix command if fixing is allowed
        Me.Band.AddSwapDropdownFixUnfixItem(swapDropDown, Me.Header)

        'Now, add all non hidden headers
        Dim i As Integer
        For i = 0 To groups.Count - 1

            Dim g As UltraGridGroup = groups(i)
            'Don't put current or hidden groups in the list
            If Not Me Is g AndAlso Not g.Hidden Then
                'Add the group if there is no scrolling region, fixed headers are
                'not allowed, both headers have the same fixed status, or both
                'headers show a fixed header indicator.
                If scrollRegion Is Nothing OrElse Not Me.Band.AreFixedHeadersAllowed(scrollRegion) OrElse Me.Band.IsHeaderFixed(scrollRegion, Me.Header) = Me.Band.IsHeaderFixed(scrollRegion, g.Header) _
                OrElse (FixedHeaderIndicator.None <> Me.Header.FixedHeaderIndicatorResolved _
                AndAlso FixedHeaderIndicator.None <> g.Header.FixedHeaderIndicatorResolved) _
                Then
                    swapDropDown.ValueListItems.Add(g, g.Header.Caption)
                End If
            End If
        Next i

    End Sub

#End Region 'Infragistics Internal Use Only


#Region "Infragistics Internal Use Only"
    ' whether this group is a clone of another
    '
    Friend ReadOnly Property IsClone() As Boolean

        Get
            Return Not (Nothing Is Me.cloneData)
        End Get
    End Property

    ''' <summary>
    ''' A clone reports its proposed position. A real group reports its index among the band's
    ''' ordered group headers, or -1 when there are none.
    ''' </summary>
    Friend Function InternalGetVisiblePosition() As Integer
        If Me.IsClone Then
            Return Me.cloneData.visiblePosition
        Else

            If Me.Band.OrderedGroupHeaders.Count > 0 Then
                Return Me.Band.OrderedGroupHeaders.IndexOf(Me.Header)
            Else
                Return -1
            End If
        End If

    End Function

    ''' <summary>
    ''' Only clones accept position info. A real group returns False and stays put.
    ''' </summary>
    Friend Function SetPositionInfo(ByVal PosInfo As PositionInfo) As Boolean

        ' work with "clones" for changes 
        '
        If Me.cloneData Is Nothing Then
            Return False

        End If


        Me.cloneData.visiblePosition = PosInfo.VisiblePos

        Return True
    End Function

    ' helper method called from GroupPositions collection
    '
    Private Function BeforeGroupPosMovedHelper(ByVal MovedGroups As GroupsCollection, _
                                                ByVal newVisPos As Short) As Boolean
        Dim layoutUG As UltraGrid = TryCast(Me.Band.Layout.Grid, UltraGrid)
        If layoutUG Is Nothing Then
            Throw New System.NotSupportedException(SR.GetString("LE_NotSupportedException_140"))
        End If

        If MovedGroups Is Nothing Then
            Throw New System.ArgumentException(SR.GetString("LE_System.ArgumentException_141"))
        End If

        ' Without an event manager no event is raised and True is returned, which callers read
        ' as cancelled.
        Dim columEventManager As GridEventManager = layoutUG.EventManager


        If Not columEventManager Is Nothing Then
            ' reinitialize the moved group collection
            '	
            MovedGroups = New GroupsCollection(Me.bandValue)
            ' create the clone
            '
            Dim groupClone As UltraGridGroup = Me.Clone(PosChanged.Moved, False)

            If groupClone Is Nothing OrElse groupClone.cloneData Is Nothing Then
                MovedGroups = Nothing
                Throw New Exception(SR.GetString("LE_System.Exception_142"))
            End If

            ' set moved to position
            '
            Dim PosInfo As PositionInfo = New PositionInfo
            PosInfo.VisiblePos = newVisPos
            groupClone.SetPositionInfo(PosInfo)

            ' add the group to the moved groups collection
            ' 
            MovedGroups.Add(groupClone.Key)

            ' set the HasBeforePosChanged flag so that column clone
            ' dosen't fail if called from the AfterPosChanged event
            '
            Me.hasBeforePosChangedValue = True

            ' fire before pos changed event
            '
            Dim e As New BeforeGroupPosChangedEventArgs(PosChanged.Moved, Infragistics.Win.UltraWinGrid.DragStrategy.ToGroupHeaderArray(DirectCast(MovedGroups.All, Object())))
            Me.bandValue.Layout.Grid.FireBeforeGroupPosChanged(e)
            ' HasBeforePosChanged is True only for the Before event.
            Me.hasBeforePosChangedValue = False

            ' set the cancel flag in the event args if necessary
            '
            If (e.Cancel) Then

                ' set the moved group colection to nothing
                '
                MovedGroups = Nothing

            End If
            Return e.Cancel
        Else
            Return True
        End If

    End Function

    ' helper method called from GroupPositions collection
    '
    Private Sub AfterGroupPosMovedHelper(ByVal MovedGroups As GroupsCollection)
        ' MovedGroups must not be Nothing, because its All is read to build the event args.
        If Not Me.bandValue.Layout.Grid Is Nothing Then
            Dim e As New AfterGroupPosChangedEventArgs(PosChanged.Moved, Infragistics.Win.UltraWinGrid.DragStrategy.ToGroupHeaderArray(DirectCast(MovedGroups.All, Object())))
            Me.bandValue.Layout.Grid.FireAfterGroupPosChanged(e)
        End If
    End Sub
#End Region 'Infragistics Internal Use Only

    ' Validate columns added on a grouping
    '
    Private Function ValidateColumnLevels() As Boolean
        If Me.groupColumnsCollection Is Nothing Then
            Return False
        End If

        Dim adjustRequired As Boolean = False
        ' Any column on a level at or past LevelCount is moved to the last level. For example,
        ' with LevelCount 2, a column on level 3 moves to level 1. When any column moved, the
        ' first and last flags and the group width are recomputed. The function returns False
        ' when there is no column collection or nothing moved.
        Dim levelCount As Short = CShort(Me.bandValue.LevelCount)
        Dim i As Integer

        For i = 0 To Me.groupColumnsCollection.Count - 1

            If Me.groupColumnsCollection(i).Level >= levelCount Then
                Me.groupColumnsCollection(i).InternalAdjustLevel(CShort(levelCount - 1))
                adjustRequired = True
            End If

        Next

        If adjustRequired Then

            ' for now use SetFirstItem
            '
            Me.SetFirstItem(Me.FirstItem)
            Me.SetLastItem(Me.LastItem)

            ' adjust the group width
            '
            Me.AdjustGroupWidth(False, False, False)
        End If

        Return adjustRequired
    End Function

    ''' <summary>
    ''' When the fixed header area is taller than the band's total header height, the rect moves
    ''' down by the fixed area height less the band header height, and its height is kept. For
    ''' example, a 60 pixel fixed area, 40 pixels in total and a 20 pixel band header move it
    ''' down 40.
    ''' </summary>
    Private Sub AlignHeaderInFixedHeaderArea(ByRef headerRect As Rectangle, ByRef fixedHeaders As Rectangle)
        'When the group height gets calculated, it is asusmed that it applies
        'equally to all of the levels in the group.  When mergin cells, this
        'may not be the case.  Adjust the height for this.  The group header
        'will be found above the fixed header. In the code here, the fixedheader's
        'height/bottom is the group bottom.
        Dim fixedTopHeight As Integer = Me.Band.GetTotalHeaderHeight()
        If fixedHeaders.Height > fixedTopHeight Then
            'Offset the origin by the difference
            headerRect.Offset(0, fixedHeaders.Height - Me.Band.Header.Height)
            'But not the height
        End If
    End Sub


#Region "Infragistics Internal Use Only"
    Friend ReadOnly Property OverallWidth() As Integer

        Get
            ' get the visible width
            Dim totalWidth As Integer = Me.GetActualWidth(False)

            ' Offset by the Rowselector width if this is a first
            ' visible group.
            '
            If Me.FirstItem Then

                ' For example, an actual width of 120 on the first visible group with a 15
                ' pixel row selector gives 135. The actual width includes any width set during
                ' a drag.
                totalWidth += Me.bandValue.RowSelectorExtent
            End If

            ' return the overall width
            '
            Return totalWidth
        End Get
    End Property

#End Region 'Infragistics Internal Use Only

#Region "Serialization"

    ''' <summary>
    ''' Stores the object's state for serialization.
    ''' </summary>
    ''' <param name="info">The SerializationInfo to fill.</param>
    ''' <param name="context">The StreamingContext associated with the object.</param>
    Private Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

        ' A PropertyCategories in the streaming context limits what is saved, and any other
        ' context saves everything. Without the Groups category nothing is written.
        Dim propCat As PropertyCategories = (If(TypeOf context.Context Is PropertyCategories, DirectCast(context.Context, PropertyCategories), PropertyCategories.All))

        If Not (propCat And PropertyCategories.Groups) <> PropertyCategories.None Then
            Return
        End If

        If Me.ShouldSerializeCellAppearance() Then
            Utils.SerializeProperty(info, "CellAppearanceHolder", Me.cellAppearanceHolder)
        End If

        If Me.ShouldSerializeWidth() Then
            Utils.SerializeProperty(info, "Width", Me.widthValue)
        End If

        If Me.ShouldSerializeHidden() Then
            Utils.SerializeProperty(info, "Hidden", Me.hiddenValue)
        End If

        If Me.ShouldSerializeKey() Then
            Utils.SerializeProperty(info, "Key", Me.Key)
        End If

        ' Serialize tag property
        '
        MyBase.SerializeTag(info)

        ' Columns are written every time. The header is written only when it has something to
        ' save, though reading Header creates one.
        Utils.SerializeProperty(info, "Columns", Me.Columns)

        If Me.Header.ShouldSerialize() Then
            Utils.SerializeProperty(info, "Header", Me.Header)
        End If

    End Sub

    ''' <summary>
    '''	Initializes a object from its serialized state.
    ''' </summary>
    ''' <param name="info">The SerializationInfo used to initialize the object.</param>
    ''' <param name="context">The StreamingContext associated with the object.</param>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

        ' This applies the same category filter as saving. When Groups is excluded, the object
        ' keeps only its field defaults and Reset does not run.
        Dim propCat As PropertyCategories = (If(TypeOf context.Context Is PropertyCategories, DirectCast(context.Context, PropertyCategories), PropertyCategories.All))

        If Not (propCat And PropertyCategories.Groups) <> PropertyCategories.None Then
            Return
        End If

        ' since our ancester classes are not serializable
        ' call their default constructor as they act as 
        ' initializers
        Me.Reset()

        ' null out the band until after the appearances 
        ' have been deserialized
        Me.bandValue = Nothing

        Dim entry As SerializationEntry

        ' The internal id is not among the saved entries, so it stays 0 here and a fresh one
        ' is taken when InitBand runs without calledFromEndInit.
        For Each entry In info

            Select Case entry.Name

                Case "CellAppearanceHolder"
                    Me.cellAppearanceHolder = CType(Utils.DeserializeProperty(entry, GetType(AppearanceHolder), Nothing), AppearanceHolder)
                    If Not Me.cellAppearanceHolder Is Nothing Then
                        AddHandler Me.cellAppearanceHolder.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
                    End If
                Case "Width"
                    Me.widthValue = CInt(Utils.DeserializeProperty(entry, GetType(Integer), Me.widthValue))
                Case "Hidden"
                    Me.hiddenValue = CBool(Utils.DeserializeProperty(entry, GetType(Boolean), Me.hiddenValue))
                Case "Key"
                    Me.Key = CStr(Utils.DeserializeProperty(entry, GetType(String), Me.Key))
                Case "Tag"
                    ' Deserialize tag property
                    '
                    MyBase.DeserializeTag(entry)
                Case "Columns"
                    Me.groupColumnsCollection = CType(Utils.DeserializeProperty(entry, GetType(GroupColumnsCollection), Nothing), GroupColumnsCollection)
                Case "Header"
                    Me.headerValue = CType(Utils.DeserializeProperty(entry, GetType(GroupHeader), Nothing), GroupHeader)
            End Select
        Next entry

    End Sub
    ' If only the columns were deserialized, they were not added to the
    ' columns collection of the group, so add them back now if we can.
    ' This part of the deserialization takes place when we initialize the band
    '
    Private Sub InitGroupColumnsOnDeserialization()
        ' if we are not attached to a band, get out
        If Me.bandValue Is Nothing Then
            Return
        End If

        Dim columnCount As Integer = 0, highestGroupIndex As Integer = 0

        ' get the total number of columns in this group (based on the groupId)
        ' and also the highest index of the column in the group
        Dim column As UltraGridColumn
        If Me.bandValue.Columns IsNot Nothing Then
            Dim enumerator As ColumnEnumerator = Me.bandValue.Columns.GetEnumerator()

            Do While enumerator.MoveNext()
                column = enumerator.Current
                ' A column belongs to this group when its GroupId equals this group's internal
                ' id, so a group whose id differs from the one its columns carry restores none
                ' of them.
                If column.GroupId = Me.internalIDValue Then
                    columnCount += 1
                    highestGroupIndex = Math.Max(highestGroupIndex, column.IndexInGroup)
                End If
            Loop
        End If

        ' if we have columns which should be in a group but
        ' which cannot be added due to gaps then abort
        '
        If columnCount < 1 Then
            Return
        End If

        ' Columns are restored only when their IndexInGroup values run from 0 to count minus
        ' 1. For example, three columns with indexes 0, 1 and 2 pass. Two columns with indexes
        ' 0 and 2 give a highest index of 2 against an expected 1, so nothing is restored.
        If highestGroupIndex <> columnCount - 1 Then
            Return
        End If

        ' create a column array to hold the columns in order
        '
        Dim colArray(columnCount - 1) As UltraGridColumn

        ' populate the column array
        '
        If Me.bandValue.Columns IsNot Nothing Then

            ' populate the array and abort if we have any gaps
            '
            Dim enumerator As ColumnEnumerator = Me.bandValue.Columns.GetEnumerator()
            Do While enumerator.MoveNext()
                column = enumerator.Current
                If column.GroupId = Me.internalIDValue Then

                    ' if we already have a column in this position
                    ' then abort 
                    '
                    If Not colArray(column.IndexInGroup) Is Nothing Then
                        Return
                    End If

                    colArray(column.IndexInGroup) = column
                End If
            Loop
        End If

        ' make sure that we have a groupColums collection
        '
        If Me.groupColumnsCollection Is Nothing Then
            Me.groupColumnsCollection = New GroupColumnsCollection(Me)
        End If

        ' call the group collections init method
        '
        Me.groupColumnsCollection.InitDuringDeserialization(colArray)
    End Sub


    ''' <summary>
    ''' Initializes the object from a parent
    ''' </summary>
    ''' <param name="band">The parent UltraGridBand</param>
    Friend Sub InitBand(ByVal band As UltraGridBand, ByVal calledFromEndInit As Boolean)


        Me.bandValue = band

        ' The EndInit call only restores the columns and returns. Hooking the header, the
        ' appearance collection, the id and the column collection happens only in the call
        ' with calledFromEndInit False.
        If calledFromEndInit Then

            ' After we make sure the band is set, check to see if 
            ' we need to set the column.group property based
            ' on the columns deserialized
            Me.InitGroupColumnsOnDeserialization()
            Return
        End If

        If Not Me.headerValue Is Nothing Then
            Me.headerValue.InitGroup(Me)
        End If

        ' hook the appearance up to the layout's appearances collection
        '
        If Not Me.bandValue Is Nothing AndAlso Not Me.cellAppearanceHolder Is Nothing Then
            Me.cellAppearanceHolder.Collection = Me.bandValue.Layout.Appearances
        End If


        ' get a unique id if none has been assigned yet
        If (Me.bandValue IsNot Nothing) AndAlso (Me.internalIDValue = 0) Then
            Me.internalIDValue = Me.bandValue.Groups.GetUniqueID()
        End If


        ' initialize the group columns collection
        '
        If Not Me.groupColumnsCollection Is Nothing Then

            Me.groupColumnsCollection.InitBand(band, Me)
        End If
    End Sub
    ''' <summary>
    ''' Key, width and hidden are copied straight into the fields, so no notification or fixed
    ''' header version bump follows. The internal id is taken only when this group has none, and
    ''' the cell appearance only when the AppearanceCollection category is included.
    ''' </summary>
    Friend Sub InitializeFrom(ByVal source As UltraGridGroup, ByVal propCat As PropertyCategories)


        If Not (propCat And PropertyCategories.Groups) <> PropertyCategories.None Then
            Return
        End If


        Me.Key = source.Key
        Me.widthValue = source.widthValue
        Me.hiddenValue = source.hiddenValue

        If source.ShouldSerializeTag Then
            Me.tagValue = source.Tag
        End If
        If Me.internalIDValue = 0 Then
            Me.internalIDValue = source.InternalID
        End If

        If Not (propCat And PropertyCategories.AppearanceCollection) <> PropertyCategories.None Then
        Else
            If source.HasCellAppearance Then

                If Not Me.HasCellAppearance Then
                    If Not Me.cellAppearanceHolder Is Nothing Then
                        RemoveHandler Me.cellAppearanceHolder.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
                    End If
                    Me.cellAppearanceHolder = New AppearanceHolder
                    AddHandler Me.cellAppearanceHolder.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
                End If

                Me.cellAppearanceHolder.InitializeFrom(source.cellAppearanceHolder)
            End If
        End If

        Me.Header.InitializeFrom(source.Header, propCat)

        If Not source.Columns Is Nothing Then
            If Me.groupColumnsCollection Is Nothing Then
                Me.AllocateGroupColumnsCollection()
            End If

            Me.groupColumnsCollection.InitializeFrom(source.Columns, propCat)
        Else
            If Not groupColumnsCollection Is Nothing Then
                groupColumnsCollection.Clear()
            End If
        End If
    End Sub


#End Region ' Serialization

#Region "UltraGridGroupTypeConverter Nested Class"
    ''' <summary>
    ''' Type converter for UltraGridGroup.
    ''' </summary>
    Public NotInheritable Class UltraGridGroupTypeConverter
        Inherits ExpandableObjectConverter

        ''' <summary>
        ''' Lets the designer write the group as a constructor call.
        ''' </summary>
        Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
            If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then Return True
            Return MyBase.CanConvertTo(context, destinationType)
        End Function

        Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            If destinationType Is Nothing Then Throw New ArgumentNullException(SR.GetString("LE_ArgumentNullException_20"))
            If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) AndAlso TypeOf value Is UltraGridGroup Then
                Dim group As UltraGridGroup = DirectCast(value, UltraGridGroup)
                Dim ctor As Reflection.ConstructorInfo
                Dim key As String = group.Key

                ' A nonempty key selects the key and id constructor; otherwise only the id is
                ' passed. The descriptor is marked incomplete, so the designer also writes the
                ' remaining properties.
                Dim isKeySpecified As Boolean = (key IsNot Nothing AndAlso key.Length > 0)
                If isKeySpecified Then
                    ctor = GetType(UltraGridGroup).GetConstructor(New Type() {GetType(String), GetType(Integer)})
                Else
                    ctor = GetType(UltraGridGroup).GetConstructor(New Type() {GetType(Integer)})
                End If

                If ctor IsNot Nothing Then
                    If isKeySpecified Then
                        Return New System.ComponentModel.Design.Serialization.InstanceDescriptor(ctor, New Object() {key, group.InternalID}, False)
                    Else
                        Return New System.ComponentModel.Design.Serialization.InstanceDescriptor(ctor, New Object() {group.InternalID}, False)
                    End If
                End If
            End If
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function
    End Class
#End Region ' UltraGridGroupTypeConverter Nested Class

End Class
#End Region
