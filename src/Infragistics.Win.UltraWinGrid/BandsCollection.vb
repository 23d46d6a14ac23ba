Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Runtime.Serialization
Imports System.Text
Imports Infragistics.Shared

''' <summary>
''' A collection of UltraGridBand objects. Each UltraGridBand describes the properties of a Band.
''' </summary>
<Serializable(), TypeConverter(GetType(BandsCollectionConverter)), Editor(GetType(BandsCollectionUITypeEditor), GetType(UITypeEditor))> _
Public Class BandsCollection
    Inherits KeyedSubObjectsCollectionBase
    Implements ISerializable

#Region "Member Variables"

    ''' <summary>
    ''' The layout is the link to the grid. After deserialization it is Nothing until InitLayout
    ''' supplies it.
    ''' </summary>
    Private layoutValue As UltraGridLayout
    Private originsDirtyValue As Boolean = True
    Private extentValue As Integer = 0
    ''' <summary>
    ''' Floor for InitialCapacity. Deserialization can raise it from the saved Count but never
    ''' lowers it below this value.
    ''' </summary>
    Private initialCapacityValue As Integer = 5

#End Region ' Member Variables

#Region "Constructor"

    Public Sub New(ByVal layout As UltraGridLayout)
        Me.layoutValue = layout
    End Sub

#End Region ' Constructor

#Region "Base Class Overrides"

    ''' <summary>
    ''' Called when the object is being disposed 
    ''' </summary>
    Protected Overrides Sub OnDispose()
        ' dispose of all the bands in the collection
        '
        Clear()
    End Sub

    Public Overrides Function ToString() As String
        Return String.Empty
    End Function

#End Region ' Base Class Overrides

#Region "Internal Methods"

#Region "HasGroupBySortColumns"

    ''' <summary>
    ''' True only in OutlookGroupBy view, and only when some band that is not hidden has
    ''' group-by sort columns. Hidden bands never count.
    ''' </summary>
    Friend ReadOnly Property HasGroupBySortColumns() As Boolean
        Get
            ' GroupBy can only be used if the ViewStyleBand is OutlookGroupBy
            '
            If Me.Layout.ViewStyleBand <> ViewStyleBand.OutlookGroupBy Then
                Return False
            End If

            For i As Integer = 0 To Me.Count - 1
                If Not Me(i).HiddenResolved AndAlso Me(i).HasGroupBySortColumns Then
                    Return True
                End If
            Next

            Return False
        End Get
    End Property

#End Region ' HasGroupBySortColumns

#Region "CalculateBandMetrics"

    ''' <summary>
    ''' The passes run in a fixed order: band metrics, column width synchronization, exclusive
    ''' region widths, auto-fit, then extents. Each pass reads what the earlier ones produced.
    ''' Returns the largest origin plus extent, or 0 when every band is hidden.
    ''' </summary>
    Friend Function CalculateBandMetrics() As Integer
        Dim maxOriginExtent As Integer = 0
        Dim parentBand As UltraGridBand = Nothing

        ' In design mode, hidden bands that use row layout are measured as well.
        Dim inDesigner As Boolean = Not Me.layoutValue Is Nothing AndAlso Not Me.layoutValue.Grid Is Nothing AndAlso Me.layoutValue.Grid.DesignMode

        For i As Integer = 0 To Me.Count - 1
            Dim band As UltraGridBand = Me(i)

            If Not band.HiddenResolved OrElse (inDesigner AndAlso band.UseRowLayoutResolved) Then
                ' parentBand is the previously measured band in collection order, not
                ' necessarily this band's parent in the hierarchy.
                band.CalculateBandMetrics(parentBand)
                parentBand = band
            End If
        Next i

        For i As Integer = 0 To Me.Count - 1
            Dim band As UltraGridBand = Me(i)

            If Not band.HiddenResolved AndAlso Not band.CardView Then
                band.SynchronizeColWidths()
            End If
        Next i

        For i As Integer = 0 To Me.Count - 1
            Dim band As UltraGridBand = Me(i)

            If Not band.HiddenResolved Then
                band.UpdateExclusizeColRegionWidths()
            End If
        Next i

        ' Auto-fit runs only after every band's column widths have been synchronized.
        If Me.layoutValue.AutoFitColumns Then
            Me.layoutValue.ViewStyleImpl.FitColumnsToWidth()
        End If

        For i As Integer = 0 To Me.Count - 1
            Dim band As UltraGridBand = Me(i)

            ' Don't bother calculating the band extents for hidden bands such as
            '  band zero when its data member is not set.
            '
            If Not band.HiddenResolved Then
                ' Example: origin 20 and extent 300 give 320. The largest such sum over
                ' visible bands is returned.
                Dim originExtent As Integer = band.GetOrigin() + band.GetExtent()
                If originExtent > maxOriginExtent Then
                    maxOriginExtent = originExtent
                End If

                ' Without multi-band display, only the first visible band contributes to the
                ' result.
                If Not Me.Layout.ViewStyleImpl.IsMultiBandDisplay Then
                    Exit For
                End If
            End If
        Next i

        Return maxOriginExtent
    End Function

#End Region ' CalculateBandMetrics

#Region "OnSubObjectPropChanged"

    ''' <summary>
    ''' Each band property change dirties what it affects and is then always forwarded as a Band
    ''' change that wraps the original.
    ''' </summary>
    Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As PropChangeInfo)

        ' Ids that are not PropertyIds only cause DirtyGridElement(False).
        If TypeOf propChange.PropId Is PropertyIds Then
            Dim propId As PropertyIds = CType(propChange.PropId, PropertyIds)

            Select Case propId
                Case PropertyIds.Indentation
                    layoutValue.DirtyGridElement(True)
                    ' affecting width may push columns out of the view, set MetricsDirty so columns will end up on scrollable ColScrollRegion 
                    ' with visible area.
                    If Not layoutValue.GetColScrollRegions(False) Is Nothing Then
                        layoutValue.GetColScrollRegions(False).DirtyMetrics()
                    End If
                Case PropertyIds.Hidden, PropertyIds.Groups, PropertyIds.CardView
                    layoutValue.SynchronizedColListsDirty = True
                    layoutValue.DirtyGridElement(True)
                    ' affecting width may push columns out of the view, set MetricsDirty so columns will end up on scrollable ColScrollRegion 
                    ' with visible area.
                    If Not layoutValue.GetColScrollRegions(False) Is Nothing Then
                        layoutValue.GetColScrollRegions(False).DirtyMetrics()
                    End If
                Case PropertyIds.LevelCount
                    ' A level count change alters row heights, so cached band row heights are
                    ' cleared before the column lists are marked for rebuild.
                    layoutValue.ClearBandRowHeightMetrics(Nothing)

                    layoutValue.SynchronizedColListsDirty = True
                    layoutValue.DirtyGridElement(True)
                    ' affecting width may push columns out of the view, set MetricsDirty so columns will end up on scrollable ColScrollRegion 
                    ' with visible area.
                    If Not layoutValue.GetColScrollRegions(False) Is Nothing Then
                        layoutValue.GetColScrollRegions(False).DirtyMetrics()
                    End If

                Case PropertyIds.SummaryFooterCaption, PropertyIds.GroupHeaderLines, _
                     PropertyIds.GroupHeadersVisible, PropertyIds.HeaderVisible, _
                     PropertyIds.ColHeaderLines, PropertyIds.ColHeadersVisible, _
                     PropertyIds.Expandable, PropertyIds.AutoPreviewEnabled, PropertyIds.AutoPreviewField, _
                     PropertyIds.AutoPreviewMaxLines
                    ' just dirty the elements that display the band's headers
                    '
                    ' We only need to dirty visible rows.
                    '
                    layoutValue.RowScrollRegions.DirtyAllVisibleRows()

                    layoutValue.DirtyGridElement(True)
                Case PropertyIds.UseRowLayout
                    ' Need to reposition the cells when the row layout flag changes.
                    '
                    If Not layoutValue Is Nothing Then
                        Me.layoutValue.BumpCellChildElementsCacheVersion()

                        layoutValue.ClearBandRowHeightMetrics(Nothing)
                        layoutValue.SynchronizedColListsDirty = True
                        layoutValue.DirtyGridElement(True)
                        If Not layoutValue.ColScrollRegions Is Nothing Then
                            layoutValue.ColScrollRegions.DirtyMetrics()
                        End If
                    End If

                Case PropertyIds.AddButtonCaption
                    layoutValue.DirtyGridElement(False)

                ' Column changes dirty nothing here, but the notification below is still sent.
                Case PropertyIds.Columns

                Case Else
                    layoutValue.DirtyGridElement(False)
            End Select
        Else
            layoutValue.DirtyGridElement(False)
        End If

        NotifyPropChange(PropertyIds.[Band], propChange)
    End Sub

#End Region ' OnSubObjectPropChanged

#End Region ' Internal Methods

#Region "Public Properties/Methods"

#Region "IsReadOnly"

    ''' <summary>
    ''' Collection is read only (always true)
    ''' </summary>
    Public Overrides ReadOnly Property IsReadOnly As Boolean
        Get
            ' Always reports read-only. Bands enter through InternalAdd and the copy and load
            ' paths below.
            Return True
        End Get
    End Property

#End Region ' IsReadOnly

#Region "Item"

    ''' <summary>
    ''' Returns the UltraGridBand at the specified index
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridBand
        Get
            Return DirectCast(Me.GetItem(index), UltraGridBand)
        End Get
    End Property

    ''' <summary>
    ''' Returns the UltraGridBand with the specified key (name).
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal key As String) As UltraGridBand
        Get
            Return DirectCast(Me.GetItem(key), UltraGridBand)
        End Get
    End Property

#End Region ' Item

#Region "OriginsDirty"

    ''' <summary>
    ''' Flag set to true if the column origins in one of the bands have changed.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property OriginsDirty() As Boolean
        Get
            Return Me.originsDirtyValue
        End Get
    End Property

    ''' <summary>
    ''' Called by a band when one of its column's origin has been changed.  
    ''' </summary>
    Public Sub DirtyOrigins()
        Me.originsDirtyValue = True
    End Sub

#End Region ' OriginsDirty

#Region "Extent"

    ''' <summary>
    ''' Gets the maximum of (band's origin + band's extent) of all the bands.
    ''' </summary>
    Public ReadOnly Property Extent() As Integer
        Get
            Return Me.extentValue
        End Get
    End Property

#End Region ' Extent

#Region "Layout"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Layout() As UltraGridLayout
        Get
            Return Me.layoutValue
        End Get
    End Property

#End Region ' Layout

#Region "InitialCapacity"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Protected Overrides ReadOnly Property InitialCapacity() As Integer
        Get
            Return Me.initialCapacityValue
        End Get
    End Property

#End Region ' InitialCapacity

#Region "All"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property All() As Object()
        Get
            Return MyBase.All
        End Get

        Set(ByVal Value As Object())
            ' Assigning All always throws. Reading it returns the base list.
            Throw New NotSupportedException()
        End Set
    End Property

#End Region ' All

#Region "AllowDuplicateKeys"

    Public Overrides ReadOnly Property AllowDuplicateKeys As Boolean
        Get
            ' Band keys need not be unique, so the string indexer cannot be relied on to tell
            ' same-named bands apart.
            Return True
        End Get
    End Property

#End Region ' AllowDuplicateKeys

#End Region ' Public Properties/Methods

#Region "Private Methods"

#Region "InternalAdd"

    ''' <summary>
    ''' Reuses a band from oldBands whose ParentColumn is the same column object, so existing
    ''' band settings survive. Otherwise a new band is created.
    ''' </summary>
    Friend Overloads Function InternalAdd(ByVal parentBand As UltraGridBand, ByVal parentColumn As UltraGridColumn, ByVal oldBands As UltraGridBand()) As UltraGridBand
        Dim newBand As UltraGridBand = Nothing

        ' --------------------------------------------------------------------------------------------------------
        If Not oldBands Is Nothing Then
            Dim i As Integer
            For i = 0 To oldBands.Length - 1
                If Not oldBands(i) Is Nothing AndAlso oldBands(i).ParentColumn Is parentColumn Then
                    newBand = oldBands(i)
                    ' Clearing the slot stops the same old band from being reused for a second
                    ' column.
                    oldBands(i) = Nothing
                    Exit For
                End If
            Next i
        End If

        If newBand Is Nothing Then
            newBand = New UltraGridBand(Me.layoutValue, parentBand, parentColumn)
        End If
        ' --------------------------------------------------------------------------------------------------------

        'listen for notifications
        AddHandler newBand.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler

        ' The handler is attached to both reused and new bands. ClearAllButBandZero detached
        ' it from the reused ones, so it is never attached twice.
        MyBase.InternalAdd(newBand)

        Return newBand
    End Function

#End Region 'InternalAdd

#Region "ClearAllButBandZero"

    ''' <summary>
    ''' Detaches and removes every band except band 0 and returns them for InternalAdd to reuse.
    ''' Returns Nothing when there is at most one band. Example: Count 4 gives an array of 3
    ''' holding bands 1 to 3.
    ''' </summary>
    Friend Function ClearAllButBandZero() As UltraGridBand()
        Dim oldBands As UltraGridBand() = Nothing

        If Me.Count > 1 Then
            oldBands = New UltraGridBand(Me.Count - 2) {}

            For i As Integer = 0 To oldBands.Length - 1
                oldBands(i) = Me(i + 1)

                ' The data source and handler are unwired before removal, so removed bands
                ' stop reporting changes into this collection.
                oldBands(i).UnWireDataSource()

                ' stop listening for notifications
                RemoveHandler oldBands(i).SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
            Next i

            ' This only takes the bands out of the list. The returned array still holds them
            ' for reuse.
            MyBase.List.RemoveRange(1, Me.Count - 1)
        End If

        Return oldBands
    End Function

#End Region ' ClearAllButBandZero

#Region "Internal Clear"

    ''' <summary>
    ''' Handlers and data sources are removed from every band before the base clear, so no band
    ''' reports a change during disposal.
    ''' </summary>
    Friend Sub Clear()
        For Each band As UltraGridBand In Me
            band.UnWireDataSource()

            ' stop listening for notifications
            RemoveHandler band.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
        Next

        'dispose of all the bands
        MyBase.InternalClear()
    End Sub

#End Region 'Internal Clear

#Region "OnBaseFontChanged"

    ''' <summary>
    ''' Cached heights are cleared even while initializing. Only the scroll metrics are
    ''' deferred.
    ''' </summary>
    Friend Sub OnBaseFontChanged()
        Dim i As Integer
        For i = 0 To Me.Count - 1
            Me(i).ClearCachedHeightValues()
        Next i

        ' only need mark things dirty if we're not in the process
        ' of initializing. The scrollbars will be set appropriately
        ' in BeginEndInit when it is finally called
        '
        If Not Me.layoutValue.InitializingAllSubItems Then
            layoutValue.GetColScrollRegions(False).DirtyMetrics()
        End If
    End Sub

#End Region ' OnBaseFontChanged

#Region "ClearDrawCache"

    ''<summary>
    ''This method clears all the cached drawing info. This is called
    ''as we start painting. This is important because otherwise getting
    ''all the appearance info on every draw operation could be costly.
    ''By catching this information once, at the beginning of paint, we 
    ''avoid extra overhead.
    ''</summary>
    Friend Sub ClearDrawCache()
        For i As Integer = 0 To Me.Count - 1
            Me(i).ClearDrawCache()
        Next i
    End Sub

#End Region ' ClearDrawCache

#End Region ' Private Methods

#Region "Friend Methods"

#Region "GetEnumerator"

    Public Function GetEnumerator() As BandEnumerator
        Return New BandEnumerator(Me)
    End Function

#End Region ' GetEnumerator

#Region "ISerializable.GetObjectData"

    Private Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        ' A context without PropertyCategories is treated as -1, with every category bit set,
        ' so the bands are written.
        Dim categories As PropertyCategories = If(TypeOf context.Context Is PropertyCategories, DirectCast(context.Context, PropertyCategories), CType(-1, PropertyCategories))

        ' When Bands is excluded nothing is written, not even Count.
        If (categories And PropertyCategories.Bands) = 0 Then
            Return
        End If

        ' Entries are "Count", then one per band named by its index ("0", "1", ...), then the
        ' tag.
        Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "Count", Me.Count)

        For i As Integer = 0 To Me.Count - 1
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, i.ToString(), Me(i))
        Next

        Me.SerializeTag(info)
    End Sub

#End Region ' ISerializable.GetObjectData

#Region "DeSerialization Constructor"

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Dim categories As PropertyCategories = If(TypeOf context.Context Is PropertyCategories, DirectCast(context.Context, PropertyCategories), CType(-1, PropertyCategories))

        ' Mirrors GetObjectData. Without the Bands category the collection stays empty.
        If (categories And PropertyCategories.Bands) = 0 Then
            Return
        End If

        ' The layout is supplied later through InitLayout, which also attaches the change
        ' handlers these bands lack.
        Me.layoutValue = Nothing

        For Each entry As SerializationEntry In info
            ' Bands are recognized by entry type, not by name, so their order is the order of
            ' the entries in info.
            If entry.ObjectType Is GetType(UltraGridBand) Then
                Dim obj As UltraGridBand = DirectCast(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(UltraGridBand), Nothing), UltraGridBand)
                If Not obj Is Nothing Then
                    MyBase.InternalAdd(obj)
                End If
            Else
                Select Case entry.Name
                    Case "Count"
                        ' Do not decrease the initial capacity below its initial value.
                        Me.initialCapacityValue = Math.Max(Me.initialCapacityValue, DirectCast(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(Integer), Me.initialCapacityValue), Integer))
                    Case "Tag"
                        Me.DeserializeTag(entry)
                End Select
            End If
        Next
    End Sub

#End Region ' DeSerialization Constructor

#Region "InitLayout"

    Friend Sub InitLayout(ByVal layout As UltraGridLayout)
        InitLayout(layout, False)
    End Sub

    ''' <summary>
    ''' With calledFromEndInit True, bands are re-initialized but no handlers are added. Each
    ''' False call attaches one handler per band.
    ''' </summary>
    Friend Sub InitLayout(ByVal layout As UltraGridLayout, ByVal calledFromEndInit As Boolean)
        ' we need to hold on to this reference so we can pass it to the
        ' child band collections when we create them
        ' 
        Me.layoutValue = layout

        For i As Integer = 0 To Me.Count - 1
            ' now, initialize our children (passing our Layout along)
            '
            Me(i).InitLayout(Me.layoutValue, calledFromEndInit)

            'listen for notifications
            If Not calledFromEndInit Then
                AddHandler Me(i).SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
            End If
        Next

    End Sub

#End Region ' InitLayout

#Region "InitAppearanceHolders"

    Friend Sub InitAppearanceHolders()
        For i As Integer = 0 To Me.Count - 1
            If Me(i).HasOverride Then
                Me(i).Override.InitAppearanceHolders()
            End If
        Next i
    End Sub

#End Region ' InitAppearanceHolders

#Region "InitializeFrom"

    ''' <summary>
    ''' This mutates source. Bands that have only a ParentIndex get their ParentBand set from it
    ''' before copying.
    ''' </summary>
    Friend Sub InitializeFrom(ByVal source As BandsCollection, ByVal categories As PropertyCategories)
        If source.ShouldSerializeTag() Then
            Me.tagValue = source.Tag
        End If

        ' First check to see if parent band is specified via index.
        '
        For i As Integer = 0 To source.Count - 1
            Dim parentIndex As Integer = source(i).ParentIndex

            ' -1 means no parent index. Example: ParentIndex 0 makes the band a child of
            ' source(0).
            If source(i).ParentBand Is Nothing AndAlso parentIndex <> -1 Then
                source(i).SetParentBand(source(parentIndex))
            End If
        Next

        ' Display, print and export layouts keep their band objects and only take settings.
        ' Other layouts are rebuilt, so the hierarchy is copied too.
        If Me.Layout.IsDisplayLayout OrElse Me.Layout.IsPrintLayout OrElse Me.Layout.IsExportLayout Then
            Dim targetFirstBand As UltraGridBand = If(Me.Count > 0, Me(0), Nothing)
            Dim sourceFirstBand As UltraGridBand = If(source.Count > 0, source(0), Nothing)

            ' Nothing is copied unless the first bands match. An empty collection on either
            ' side also copies nothing.
            If Not targetFirstBand Is Nothing AndAlso Not sourceFirstBand Is Nothing AndAlso _
                targetFirstBand.CanInitializeFrom(sourceFirstBand) Then
                InitBandWithChildren(source, sourceFirstBand, targetFirstBand, categories)
            End If
        Else
            ' In the design time settings copies we want to preserve the band hierarchy. Otherwise
            ' we'd end up losing band dependencies
            '
            Me.Clear()

            ' Only bands reachable from source(0) through ParentBand are copied. An empty
            ' source leaves this collection empty.
            If source.Count >= 1 Then
                CopyBandWithChildren(source, source(0), Nothing, categories)
            End If
        End If
    End Sub

#End Region ' InitializeFrom

#Region "Clone"

    ''' <summary>
    ''' The clone shares this collection's layout, so that layout decides which InitializeFrom
    ''' path runs.
    ''' </summary>
    Friend Function Clone() As Object
        Dim newBands As New BandsCollection(Me.layoutValue)
        newBands.InitializeFrom(Me, PropertyCategories.All)

        Return newBands
    End Function

#End Region ' Clone

#Region "CopyBandWithChildren"

    ''' <summary>
    ''' Depth-first copy. Each band is added before its children, so parents always precede
    ''' their children in this collection.
    ''' </summary>
    Friend Sub CopyBandWithChildren(ByVal sourceBands As BandsCollection, ByVal source As UltraGridBand, ByVal parentBand As UltraGridBand, ByVal categories As PropertyCategories)
        ' Get the corresponding parent column from the target band.
        '
        Dim parentColumn As UltraGridColumn = Nothing
        If Not parentBand Is Nothing AndAlso Not source.ParentColumn Is Nothing Then
            Dim parentColumnIndex As Integer = source.ParentColumn.Index

            If parentColumnIndex >= 0 Then
                parentColumn = parentBand.Columns(parentColumnIndex)
            End If
        End If

        Dim newBand As New UltraGridBand(Me.layoutValue, parentBand, parentColumn)
        ' The band is added before InitializeFrom, so it already belongs to the collection
        ' while its settings are copied.
        MyBase.InternalAdd(newBand)
        newBand.InitializeFrom(source, categories)

        For i As Integer = 0 To sourceBands.Count - 1
            If sourceBands(i).ParentBand Is source Then
                CopyBandWithChildren(sourceBands, sourceBands(i), newBand, categories)
            End If
        Next i
    End Sub

#End Region ' CopyBandWithChildren

#Region "InitBandWithChildren"

    ''' <summary>
    ''' Each child of target takes its settings from the first child of source that it
    ''' CanInitializeFrom. Unmatched children on either side are left unchanged.
    ''' </summary>
    Friend Sub InitBandWithChildren(ByVal sourceBands As BandsCollection, ByVal source As UltraGridBand, ByVal target As UltraGridBand, ByVal categories As PropertyCategories)
        target.InitializeFrom(source, categories)

        For i As Integer = 0 To Me.Count - 1
            If Me(i).ParentBand Is target Then
                For j As Integer = 0 To sourceBands.Count - 1
                    If sourceBands(j).ParentBand Is source AndAlso Me(i).CanInitializeFrom(sourceBands(j)) Then
                        InitBandWithChildren(sourceBands, sourceBands(j), Me(i), categories)
                        Exit For
                    End If
                Next j
            End If
        Next i
    End Sub

#End Region ' InitBandWithChildren

#Region "InternalCopyFromBandsSerializer"

    ''<summary>
    ''Effectively copies the bands from the BandsSerializer to BandsCollection. This is tied
    ''with the BandsSerializer and should not be used for any other purpose.
    ''</summary>
    Friend Sub InternalCopyFromBandsSerializer(ByVal source As BandsSerializer)
        If Not source Is Nothing Then
            Me.Clear()

            ' Only leading bands flagged addedInBandsSerializer are dropped. The loop stops at
            ' the first unflagged band.
            While source.Count > 0 AndAlso source(0).addedInBandsSerializer
                source.InternalRemoveAt(0)
            End While

            For i As Integer = 0 To source.Count - 1
                ' The same band objects move into this collection. InitLayout then gives each
                ' band the layout and attaches the change handler.
                MyBase.InternalAdd(source(i))
                source(i).InitLayout(layoutValue, False)
            Next i

            source.Clear()
        End If
    End Sub

#End Region ' InternalCopyFromBandsSerializer

#End Region ' Friend Methods

End Class ' BandsCollection

#Region "BandsSerializer"

<TypeConverter(GetType(BandsCollectionConverter)), Editor(GetType(BandsCollectionUITypeEditor), GetType(UITypeEditor))> _
Public Class BandsSerializer
    Inherits BandsCollection

#Region "Constructor"

    ' Hide this method. You can't effectively use the methods on this collection unless you are talking to a grid directly.
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub New(ByVal layout As UltraGridLayout)
        MyBase.New(layout)
    End Sub

#End Region ' Constructor

#Region "Add"

    ' Throw errors when an invalid object is passed in.

    ' Hide this method. You can't effectively use the methods on this collection unless you are talking to a grid directly.
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Function Add(ByVal obj As Object) As Integer
        ' Null and non-band arguments are rejected before anything is added.
        If obj Is Nothing Then
            Throw New ArgumentNullException(Infragistics.Shared.SR.GetString("LE_ArgumentNullException_22"))
        End If

        If TypeOf obj Is UltraGridBand = False Then
            Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_23"))
        End If

        Return MyBase.InternalAdd(TryCast(obj, UltraGridBand))
    End Function

#End Region ' Add

End Class ' BandsSerializer

#End Region ' BandsSerializer

#Region "BandEnumerator"

Public Class BandEnumerator
    Inherits DisposableObjectEnumeratorBase

#Region "Constructor"

    Public Sub New(ByVal bands As BandsCollection)
        MyBase.New(bands)
    End Sub

#End Region ' Constructor

#Region "Current"

    Public Shadows ReadOnly Property Current() As UltraGridBand
        Get
            Return DirectCast(DirectCast(Me, IEnumerator).Current, UltraGridBand)
        End Get
    End Property

#End Region ' Current

End Class ' BandEnumerator

#End Region ' BandEnumerator

#Region "BandsCollectionUITypeEditor"

Public NotInheritable Class BandsCollectionUITypeEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        ' None gives no editor button. Bands are edited through the expandable properties from
        ' BandsCollectionConverter.
        Return UITypeEditorEditStyle.None
    End Function

End Class ' BandsCollectionUITypeEditor

#End Region ' BandsCollectionUITypeEditor

#Region "BandsCollectionConverter"

Public Class BandsCollectionConverter
    Inherits TypeConverter

    Public Overrides Function GetPropertiesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Returns Nothing for a null or empty collection. Otherwise each band becomes one property
    ''' named by its index and key.
    ''' </summary>
    Public Overrides Function GetProperties(ByVal context As ITypeDescriptorContext, ByVal value As Object, ByVal attributes() As Attribute) As PropertyDescriptorCollection
        Dim result As PropertyDescriptorCollection = Nothing

        Dim bands As BandsCollection = TryCast(value, BandsCollection)

        If Not bands Is Nothing AndAlso bands.Count > 0 Then
            Dim bandCount As Integer = bands.Count

            ' Drop-down grids expose only band 0.
            If Not bands.Layout Is Nothing AndAlso TypeOf bands.Layout.Grid Is UltraDropDownBase Then
                bandCount = 1
            End If

            Dim propertyDescriptors(bandCount - 1) As PropertyDescriptor
            Dim index As Integer = 0

            For Each band As UltraGridBand In bands
                ' Example: band 2 with key "Child" is named "2 - Child". With no key it is
                ' just "2".
                Dim sb As New StringBuilder(3)
                sb.Append(index)

                Dim key As String = band.Key

                If Not key Is Nothing AndAlso key.Length > 0 Then
                    sb.Append(" - ")
                    sb.Append(key)
                End If

                propertyDescriptors(index) = New BandPropertyDescriptor(band, sb.ToString())

                If Not band.Layout Is Nothing AndAlso TypeOf band.Layout.Grid Is UltraDropDownBase Then
                    ' Stops after the first band, matching the one-element array.
                    Exit For
                End If

                index += 1
            Next band

            result = New PropertyDescriptorCollection(propertyDescriptors)
        End If

        Return result
    End Function

End Class ' BandsCollectionConverter

#End Region ' BandsCollectionConverter

#Region "BandPropertyDescriptor"

''' <summary>
''' Exposes one fixed band as a property. SetValue has no effect and ResetValue resets that
''' band.
''' </summary>
Public Class BandPropertyDescriptor
    Inherits PropertyDescriptor

#Region "Member Variables"

    Private band As UltraGridBand = Nothing
    Private descriptorName As String = Nothing

#End Region ' Member Variables

#Region "Constructor"

    Public Sub New(ByVal band As UltraGridBand, ByVal name As String)
        MyBase.New(name, Nothing)
        Me.band = band
        Me.descriptorName = name
    End Sub

#End Region ' Constructor

#Region "Overrides"

    Public Overrides ReadOnly Property Category() As String
        Get
            Return GetType(UltraGridBand).Name
        End Get
    End Property

    Public Property ResourceName() As String
        Get
            Return descriptorName
        End Get

        Set(ByVal value As String)
            descriptorName = value
        End Set
    End Property

    Public ReadOnly Property ResourceValue() As Object
        Get
            Return Me.band
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentType() As Type
        Get
            Return GetType(UltraGridBand)
        End Get
    End Property

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property PropertyType() As Type
        Get
            Return GetType(UltraGridBand)
        End Get
    End Property

    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        Return True
    End Function

    Public Overrides Function GetValue(ByVal component As Object) As Object
        Return Me.band
    End Function

    Public Overrides Sub ResetValue(ByVal component As Object)
        ' Resets the band this descriptor holds, regardless of component.
        Me.band.Reset()
    End Sub

    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        ' do nothing
    End Sub

    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        ' Returning False keeps designer code from being generated for each band.
        Return False
    End Function

#End Region ' Overrides

End Class ' BandPropertyDescriptor

#End Region ' BandPropertyDescriptor
