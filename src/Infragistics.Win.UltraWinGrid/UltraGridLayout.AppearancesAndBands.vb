Imports System.ComponentModel
Imports System.Drawing
Imports System.Runtime.Serialization
Imports System.Windows.Forms
Imports Infragistics.Shared

Partial Public Class UltraGridLayout
    Inherits Infragistics.Shared.KeyedSubObjectBase
    Implements IScrollableRowCountManagerOwner, ICloneable, ISelectionStrategyProvider, ISerializable, IImageListProvider

#Region "Private variables"

    Private _viewStyle As ViewStyle
    Private _viewStyleBand As ViewStyleBand
    Private synchronizedColListsDirty As Boolean
    Private _rows As RowsCollection
    Private _valuelists As ValueListsCollection
    Private initializingAllSubItems As Boolean
    Private _loadedBandsApplied As Boolean
    Private _scrollableRowCountManager As ScrollableRowCountManager

    ' This array is used to lookup propids based on layout appearance index.
    '

#End Region ' Private variables

#Region "AppearanceHolder stuff"

    ''' <summary>
    ''' This only reads the state and never allocates a holder, so it is safe to use from
    ''' serialization checks.
    ''' </summary>
    Friend Function GetHasAppearance(ByVal index As LayoutAppearanceIndex) As Boolean
        Return (Me._appearanceHolders IsNot Nothing AndAlso Me._appearanceHolders(CInt(index)) IsNot Nothing AndAlso
            Me._appearanceHolders(CInt(index)).HasAppearance)
    End Function

    Private Function ShouldSerializeAppearance(ByVal index As LayoutAppearanceIndex) As Boolean
        Return (Me.GetHasAppearance(index) AndAlso
            Me.GetAppearance(index).ShouldSerialize())
    End Function

    Private Sub ResetAppearance(ByVal index As LayoutAppearanceIndex)
        If HasLayoutAppearance(index) Then
            If Me._appearanceHolders(CInt(index)) IsNot Nothing Then
                Me._appearanceHolders(CInt(index)).Reset()
                ' The default appearance carries the layout's font, so resetting it has to
                ' raise a base font change as well.
                If index = LayoutAppearanceIndex.Default Then
                    Me.OnBaseFontChanged()
                End If
                NotifyPropChange(PropertyIds.Appearance)
            End If
        End If
    End Sub

    ' Use an internal method rather than a public property
    ' This further reduces code size
    '
    Private Function HasLayoutAppearance(ByVal index As LayoutAppearanceIndex) As Boolean
        If Me._appearanceHolders IsNot Nothing AndAlso Me._appearanceHolders(CInt(index)) IsNot Nothing AndAlso
                Me._appearanceHolders(CInt(index)).HasAppearance Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Unlike GetHasAppearance, this allocates a holder on demand and subscribes to its
    ''' changes. Serialization checks call GetHasAppearance first, so they do not create empty
    ''' holders.
    ''' </summary>
    Friend Function GetAppearance(ByVal index As LayoutAppearanceIndex) As AppearanceBase
        ' The AppearanceHolders property is read before the _appearanceHolders field is
        ' indexed. Writing to the field relies on that read having allocated the array.
        If Me.AppearanceHolders(CInt(index)) Is Nothing Then
            Me._appearanceHolders(CInt(index)) = New AppearanceHolder()
            AddHandler _appearanceHolders(CInt(index)).SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
        End If

        ' The holder is re-pointed at the layout's Appearances on every call, so an appearance
        ' chosen by key resolves against this layout's collection.
        Me.AppearanceHolders(CInt(index)).Collection = Me.Appearances

        Return Me.AppearanceHolders(CInt(index)).Appearance
    End Function

    ''' <summary>
    ''' A change notification goes out only when a different appearance object is assigned. The
    ''' property id sent comes from AppearancePropIds at the same index.
    ''' </summary>
    Private Sub SetAppearance(ByVal index As LayoutAppearanceIndex, ByVal appearance As AppearanceBase)
        If Me.AppearanceHolders(CInt(index)) Is Nothing Then
            Me._appearanceHolders(CInt(index)) = New AppearanceHolder()
            AddHandler _appearanceHolders(CInt(index)).SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
        End If

        If appearance IsNot Me.AppearanceHolders(CInt(index)).Appearance Then
            Me.AppearanceHolders(CInt(index)).Collection = Me.Appearances
            Me.AppearanceHolders(CInt(index)).Appearance = appearance

            NotifyPropChange(AppearancePropIds(CInt(index)), Nothing)
        End If
    End Sub
#End Region ' AppearanceHolder stuff

#Region "IsDisplayLayout, IsPrintLayout"

    ''' <summary>
    ''' Returns true if this layout is the control's DisplayLayout, false if not
    ''' </summary>
    <Browsable(False),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property IsDisplayLayout() As Boolean
        Get
            ' This is a reference comparison, so a copy of the display layout is not treated
            ' as the display layout.
            Return (Me._grid IsNot Nothing AndAlso Me Is Me._grid.DisplayLayout)
        End Get
    End Property

    ''' <summary>
    ''' Returns true if this layout is the control's PrintLayout, false if not
    ''' </summary>
    <Browsable(False),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property IsPrintLayout() As Boolean
        Get
            Return (Me._grid IsNot Nothing AndAlso Me Is Me._grid.PrintLayout)
        End Get
    End Property

#End Region ' IsDisplayLayout, IsPrintLayout

#Region "DataArea"

    Friend ReadOnly Property DataArea() As Rectangle
        Get
            Dim element As Infragistics.Win.UIElement = Me.GetUIElement(False)
            ' When there is no data area element, the result is an empty rectangle instead of
            ' an exception.
            If element IsNot Nothing Then
                element = element.GetDescendant(GetType(DataAreaUIElement))
            End If

            If element IsNot Nothing Then
                Return element.RectInsideBorders
            End If

            Return Rectangle.Empty
        End Get
    End Property

#End Region ' DataArea

#Region "SplitterBarWidth"
    Friend ReadOnly Property BorderStyleSplitter() As UIElementBorderStyle
        Get
            Return UIElementBorderStyle.Raised
        End Get
    End Property

    ''' <summary>
    ''' Gets the width of the splitter bar that separates the scrolling regions.
    ''' </summary>
    <Browsable(False),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property SplitterBarWidth() As Integer
        Get
            ' The width is a 3-pixel interior plus the splitter's border on both sides. For
            ' example, a 1-pixel border gives 3 + 2 × 1 = 5.
            Dim thickness As Integer = Me.GetBorderThickness(Me.BorderStyleSplitter)
            Dim inside As Integer = 3
            Return inside + (2 * thickness)
        End Get
    End Property
#End Region ' SplitterBarWidth

#Region "ShouldSerialize"

    ''' <summary>
    ''' Returns true if the collection's settings are different from the default settings.
    ''' </summary>
    Protected Friend Function ShouldSerialize() As Boolean
        Return ((Me.ShouldSerializeAddNewBox()) _
            OrElse (Me.ShouldSerializeGroupByBox()) _
            OrElse (Me.ShouldSerializeAppearance()) _
            OrElse (Me.ShouldSerializeAppearances()) _
            OrElse (Me.ShouldSerializeBands()) _
            OrElse (Me.ShouldSerializeBorderStyleCaption()) _
            OrElse (Me.ShouldSerializeCaptionAppearance()) _
            OrElse (Me.ShouldSerializeColScrollRegions()) _
            OrElse (Me.ShouldSerializeBorderStyle()) _
            OrElse (Me.ShouldSerializeInterBandSpacing()) _
            OrElse (Me.ShouldSerializeKey()) _
            OrElse (Me.ShouldSerializeMaxColScrollRegions()) _
            OrElse (Me.ShouldSerializeMaxRowScrollRegions()) _
            OrElse (Me.ShouldSerializeOverride()) _
            OrElse (Me.ShouldSerializeRowConnectorColor()) _
            OrElse (Me.ShouldSerializeRowConnectorStyle()) _
            OrElse (Me.ShouldSerializeRowScrollRegions()) _
            OrElse (Me.ShouldSerializeScrollbars()) _
            OrElse (Me.ShouldSerializeTabNavigation()) _
            OrElse (MyBase.ShouldSerializeTag()) _
            OrElse (Me.ShouldSerializeValueLists()) _
            OrElse (Me.ShouldSerializeViewStyle()) _
            OrElse (Me.ShouldSerializeViewStyleBand()) _
            OrElse (Me.ShouldSerializeAutoFitColumns()) _
            OrElse (Me.ShouldSerializeAppearanceHolders()) _
            OrElse (Me.ShouldSerializeScrollBarLook()) _
            OrElse (Me.ShouldSerializeScrollStyle()) _
            OrElse (Me.ShouldSerializeMaxBandDepth()) _
            OrElse (Me.ShouldSerializePriorityScrolling()) _
            OrElse (Me.ShouldSerializeFilterDropDownButtonImage()) _
            OrElse (Me.ShouldSerializeFilterDropDownButtonImageActive()) _
            OrElse (Me.ShouldSerializeSummaryButtonImage()) _
            OrElse (Me.ShouldSerializeUseFixedHeaders()) _
            OrElse (Me.ShouldSerializeFixedHeaderOnImage()) _
            OrElse (Me.ShouldSerializeFixedHeaderOffImage()) _
            OrElse (Me.ShouldSerializeColumnScrollbarSmallChange()) _
            OrElse (Me.ShouldSerializeScrollBounds()))
    End Function

#End Region ' ShouldSerialize

#Region "Reset"

    ''' <summary>
    ''' Resets the layout to its default state.
    ''' </summary>
    Public Sub Reset()
        ' This flag marks a bulk reset while the individual Reset methods below run one after
        ' another.
        Me.initializingAllSubItems = True
        Me.ResetGroupByBox()
        Me.ResetAddNewBox()

        Me.ResetAppearance()
        Me.ResetAppearanceHolders()
        Me.ResetAutoFitColumns()

        Me.ResetBands()
        Me.ResetInterBandSpacing()
        Me.ResetBorderStyle()
        Me.ResetBorderStyleCaption()
        Me.ResetCaptionAppearance()

        Me.ResetColScrollRegions()
        Me.ResetMaxColScrollRegions()
        Me.ResetMaxRowScrollRegions()

        Me.ResetOverride()
        Me.ResetRowConnectorColor()
        Me.ResetRowConnectorStyle()

        Me.ResetRowScrollRegions()
        Me.ResetScrollbars()
        Me.ResetTabNavigation()

        Me.ResetValueLists()
        Me.ResetViewStyle()
        Me.ResetViewStyleBand()
        Me.ResetScrollBarLook()
        Me.ResetScrollStyle()
        Me.ResetMaxBandDepth()

        Me.ResetPriorityScrolling()
        Me.ResetFilterDropDownButtonImage()
        Me.ResetFilterDropDownButtonImageActive()
        Me.ResetSummaryButtonImage()
        Me.ResetUseFixedHeaders()
        Me.ResetFixedHeaderOnImage()
        Me.ResetFixedHeaderOffImage()
        Me.ResetColumnScrollbarSmallChange()
        Me.ResetScrollBounds()
        Me.initializingAllSubItems = False
    End Sub

#End Region ' Reset

#Region "SynchScrollRegion & ColScrollRegions"

    ''' <summary>
    ''' Collection of column divisions within the grid
    ''' </summary>
    <Browsable(False),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property ColScrollRegions() As ColScrollRegionsCollection
        Get
            If Me._colScrollRegions Is Nothing Then
                Me._colScrollRegions = New ColScrollRegionsCollection(Me)
                AddHandler Me._colScrollRegions.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
            End If

            ' Outside grid initialization, at least one column region always exists. During
            ' initialization, and before InitializeLayout, the collection is left empty so
            ' deserialized regions are not joined by a default one. Without a grid it can stay
            ' empty.
            If Me._colScrollRegions.Count < 1 AndAlso Me._grid IsNot Nothing Then
                ' only add regions to the layout if we're not serializing and
                ' we aren't in the middle of initializing.
                '
                If _grid.InInitializeLayout OrElse Not _grid.Initializing Then
                    ' there's always one default view present
                    '
                    Me._colScrollRegions.InitFirstRegion()
                End If
            End If
            Return Me._colScrollRegions
        End Get
    End Property

    Friend ReadOnly Property ColScrollRegionsAllocated() As Boolean
        Get
            Return (Me._colScrollRegions IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Returns whether the <see cref="ColScrollRegions"/> collection needs to be serialized.
    ''' </summary>
    ''' <returns>A boolean flag indicating whether the <see cref="ColScrollRegions"/> collection has set any properties.</returns>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Protected Function ShouldSerializeColScrollRegions() As Boolean
        If Me._colScrollRegions IsNot Nothing AndAlso
            Me._colScrollRegions.ShouldSerialize() Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Resets the <see cref="ColScrollRegions"/> collection to its default state.
    ''' </summary>
    Public Sub ResetColScrollRegions()
        If Me._colScrollRegions IsNot Nothing Then
            Me._colScrollRegions.Reset()
        End If
    End Sub

    ''' <summary>
    ''' Collection of row divisions within the grid
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
     Browsable(False)>
    Public ReadOnly Property RowScrollRegions() As RowScrollRegionsCollection
        Get
            If Me._rowScrollRegions Is Nothing Then
                Me._rowScrollRegions = New RowScrollRegionsCollection(Me)
                AddHandler Me._rowScrollRegions.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
            End If

            ' The same rule applies as for column regions. With a grid and outside
            ' initialization, there is always one default row region.
            If Me._rowScrollRegions.Count < 1 AndAlso Me._grid IsNot Nothing Then
                ' only add regions to the layout if we're not serializing and
                ' we aren't in the middle of initializing.
                '
                If _grid.InInitializeLayout OrElse Not _grid.Initializing Then
                    ' there's always one default view present
                    '
                    Me._rowScrollRegions.InitFirstRegion()
                End If
            End If
            Return Me._rowScrollRegions
        End Get
    End Property

    ''' <summary>
    ''' Returns whether the <see cref="RowScrollRegions"/> collection needs to be serialized.
    ''' </summary>
    ''' <returns>A boolean flag indicating whether the <see cref="RowScrollRegions"/> collection has set any properties.</returns>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Protected Function ShouldSerializeRowScrollRegions() As Boolean
        If Me._rowScrollRegions IsNot Nothing AndAlso
            Me._rowScrollRegions.ShouldSerialize() Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Resets the <see cref="RowScrollRegions"/> collection to its default state.
    ''' </summary>
    Public Sub ResetRowScrollRegions()
        If Me._rowScrollRegions IsNot Nothing Then
            Me._rowScrollRegions.Reset()
        End If
    End Sub
#End Region ' SynchScrollRegion & ColScrollRegions

#Region "ToString"

    ''' <summary>
    ''' Returns the key
    ''' </summary>
    Public Overrides Function ToString() As String
        ' With no key, the result falls back to the position in the owning collection, and
        ' then to the type name.
        If Me.Key Is Nothing OrElse Me.Key.Length = 0 Then
            If Me.PrimaryCollection IsNot Nothing Then
                Return Me.PrimaryCollection.IndexOf(CType(Me, IKeyedSubObject)).ToString()
            Else
                Return Me.GetType().Name
            End If
        Else
            Return Me.Key
        End If
    End Function

#End Region ' ToString

#Region "Appearance"

    ''' <summary>
    ''' The appearance properties to be applied to the layout.
    ''' </summary>
    ''' <seealso cref="LayoutAppearanceIndex"/>
    ''' <seealso cref="Appearances"/>
    ''' <seealso cref="Infragistics.Win.Appearance"/>
    <LocalizedCategory("LC_Appearance"),
     LocalizedDescription("LD_UltraGridLayout_P_Appearance"),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property Appearance() As AppearanceBase
        Get
            Return Me.GetAppearance(LayoutAppearanceIndex.Default)
        End Get

        Set(ByVal value As AppearanceBase)
            Me.SetAppearance(LayoutAppearanceIndex.Default, value)
        End Set
    End Property

    ''' <summary>
    ''' Returns true if the collection needs to be serialized.
    ''' </summary>
    <Browsable(False),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property HasAppearance() As Boolean
        Get
            Return Me.GetHasAppearance(LayoutAppearanceIndex.Default)
        End Get
    End Property

    ''' <summary>
    ''' Returns whether the <see cref="Appearance"/> property needs to be serialized.
    ''' </summary>
    ''' <returns>Returns true if the <see cref="Appearance"/> collection has set any properties.</returns>
    Protected Function ShouldSerializeAppearance() As Boolean
        Return Me.ShouldSerializeAppearance(LayoutAppearanceIndex.Default)
    End Function

    ''' <summary>
    ''' Resets the <b>Appearance</b> property to its default state.
    ''' </summary>
    Public Sub ResetAppearance()
        Me.ResetAppearance(LayoutAppearanceIndex.Default)
    End Sub
#End Region ' Appearance

#Region "Appearances"

    ''' <summary>
    ''' The collection used to create the layout's appearance.
    ''' </summary>
    ''' <seealso cref="Appearance"/>
    ''' <seealso cref="Infragistics.Win.Appearance"/>
    <LocalizedCategory("LC_Appearance"),
     LocalizedDescription("LD_UltraGridLayout_P_Appearances"),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property Appearances() As AppearancesCollection
        Get
            If Me._appearances Is Nothing Then
                Me._appearances = New AppearancesCollection(CType(Me, IImageListProvider))
                AddHandler Me._appearances.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
            End If

            Return Me._appearances
        End Get
    End Property

    ''' <summary>
    ''' Returns whether the <see cref="Appearances"/> collection needs to be serialized.
    ''' </summary>
    ''' <returns>Returns true if the <see cref="Appearances"/> collection has set any properties.</returns>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Protected Function ShouldSerializeAppearances() As Boolean
        ' Any appearance in the collection triggers serialization, even one nothing refers to.
        If Me._appearances IsNot Nothing AndAlso
             Me._appearances.Count > 0 Then
            Return True
        End If

        Return False
    End Function

    Private Function ShouldSerializeAppearanceHolders() As Boolean
        If Me._appearanceHolders IsNot Nothing Then
            For i As Integer = 0 To Me._appearanceHolders.Length - 1
                If Me._appearanceHolders(i) IsNot Nothing AndAlso Me._appearanceHolders(i).ShouldSerialize() Then
                    Return True
                End If
            Next
        End If

        Return False
    End Function

    ''' <summary>
    ''' Resets this collection to its unitialized state.
    ''' </summary>
    Public Sub ResetAppearances()
        If Me._appearances IsNot Nothing Then
            Me._appearances.Clear()
            Me.NotifyPropChange(PropertyIds.Appearances)
        End If
    End Sub

#End Region ' Appearances

#Region "Captions"

#Region "CaptionAppearance"

    ''' <summary>
    '''   Sets the appearance for the layout's caption area, which is between the container and the layout's bands.<br/>
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">The appearance of the caption area is only visible if the value of the layout's <b>BorderStyleCaption</b> is not set to <b>None</b>.</p>
    ''' </remarks>
    ''' <seealso cref="HasCaptionAppearance"/>
    ''' <seealso cref="BorderStyleCaption"/>
    ''' <seealso cref="Appearance"/>
    <LocalizedCategory("LC_Appearance"),
     LocalizedDescription("LD_UltraGridLayout_P_CaptionAppearance"),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property CaptionAppearance() As AppearanceBase
        Get
            Return Me.GetAppearance(LayoutAppearanceIndex.Caption)
        End Get

        Set(ByVal value As AppearanceBase)
            Me.SetAppearance(LayoutAppearanceIndex.Caption, value)
        End Set
    End Property

    ''' <summary>
    ''' Returns true if the collection needs to be serialized.
    ''' </summary>
    <Browsable(False),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property HasCaptionAppearance() As Boolean
        Get
            Return Me.GetHasAppearance(LayoutAppearanceIndex.Caption)
        End Get
    End Property

    ''' <summary>
    ''' Returns whether the <see cref="CaptionAppearance"/> property needs to be serialized.
    ''' </summary>
    ''' <returns>Returns true if the <see cref="Appearance"/> collection has set any properties.</returns>
    Protected Function ShouldSerializeCaptionAppearance() As Boolean
        Return Me.ShouldSerializeAppearance(LayoutAppearanceIndex.Caption)
    End Function

    ''' <summary>
    ''' Resets the <see cref="CaptionAppearance"/> property to its default state.
    ''' </summary>
    Public Sub ResetCaptionAppearance()
        Me.ResetAppearance(LayoutAppearanceIndex.Caption)
    End Sub

#End Region ' CaptionAppearance

#End Region ' Captions

#Region "Bands"

    ''' <summary>
    ''' Collection of column headings in a layout.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
     LocalizedDescription("LD_UltraGridLayout_P_Bands"),
     LocalizedCategory("LC_Data")>
    Public ReadOnly Property Bands() As BandsCollection
        Get
            ' A new collection always starts with one band whose members are not serialized.
            ' Bands(0) can therefore be read straight after creation.
            If Me._bands Is Nothing Then
                Me._bands = New BandsCollection(Me)
                AddHandler Me._bands.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler

                ' Add the first band to subsequent layouts without
                ' serializing any of its members.
                '
                Me._bands.InternalAdd(Nothing, Nothing, Nothing)
            End If

            ' Every access may attach the grid's data source, so reading Bands can bind the
            ' grid.
            Me.EnsureDataSourceAttached()
            Return Me._bands
        End Get
    End Property

    ''' <summary>
    ''' Each Bands access lands here, so this must stay cheap after the first successful attach.
    ''' The flag checks stop the method from running again once an attach has been made, and
    ''' they also stop a re-entry through Me.Bands below from recursing.
    ''' </summary>
    Private Sub EnsureDataSourceAttached()
        If Me.dataSourceAttachedAtLeastOnce OrElse Me.in_EnsureDataSourceAttached Then
            Return
        End If

        ' During deserialization, we don't want to eagerly load bound grids unless some
        ' other explicit action is requesting the rows (like setting the grid's ActiveRow).
        '
        If Me._rows Is Nothing OrElse Me._rows.Band Is Nothing Then
            Return
        End If

        ' The flag is cleared in the Finally block, so an exception from
        ' VerifyDataSourceAttached cannot leave later calls returning early forever.
        Me.in_EnsureDataSourceAttached = True
        Try
            ' Consider the layout as initialized only if the first band has its
            ' BindingManager which got set when DataSource was set on the grid.
            '
            Me.dataSourceAttachedAtLeastOnce = Me._bands IsNot Nothing AndAlso Me._bands.Count > 0 _
                AndAlso Me._bands(0).BindingManager IsNot Nothing

            ' An attach is only attempted for a live, non-initializing grid with both a
            ' DataSource and a BindingContext. It also needs exactly one band that is still
            ' unbound. Me.Bands here re-enters EnsureDataSourceAttached, but the guard flag
            ' makes that call return at once.
            If Not Me.dataSourceAttachedAtLeastOnce _
                AndAlso Me._grid IsNot Nothing AndAlso Not Me._grid.Initializing _
                AndAlso Not Me.Disposed _
                AndAlso Me._grid.DataSource IsNot Nothing _
                AndAlso Me._grid.BindingContext IsNot Nothing _
                AndAlso 1 = Me.Bands.Count _
                AndAlso Me.Bands(0).BindingManager Is Nothing Then

                Me._grid.VerifyDataSourceAttached()
                ' This is marked true even if VerifyDataSourceAttached leaves band 0 unbound,
                ' so the eager attach is tried at most once.
                Me.dataSourceAttachedAtLeastOnce = True
            End If
        Finally
            Me.in_EnsureDataSourceAttached = False
        End Try
    End Sub

    Private ReadOnly Property LoadedBandsApplied() As Boolean
        Get
            Return Me._loadedBandsApplied
        End Get
    End Property

    ''' <summary>
    ''' This merges deserialized band settings into the live bands, then brings dependent state
    ''' up to date: InitializeLayout, root rows, band origins, and scroll region metrics. It
    ''' does nothing without a grid and BindingContext, or when a runtime grid has no
    ''' DataSource.
    ''' </summary>
    Friend Sub ApplyLoadedBands()
        If Me.Grid Is Nothing OrElse
            Me.Grid.BindingContext Is Nothing Then
            Return
        End If

        ' in case our DS is a DS with no tables, don't bother trying to
        ' apply the loaded bands because we don't know what the layout will
        ' be when there is no data source.
        '
        If Me.Grid.DataSource Is Nothing AndAlso Not Me.Grid.DesignMode Then
            Return
        End If

        ' Note that if we're in the process of printing, don't update any of the layout information because
        ' the rows are overwritten with the print rows.
        '
        Dim printGrid As UltraGrid = TryCast(Me.Grid, UltraGrid)
        ' While printing, the rows are replaced by print rows, so reapplying the layout here
        ' would disturb the print pass.
        If printGrid IsNot Nothing AndAlso printGrid.Printing_DontInitializeRows Then
            Return
        End If

        ' With no bands there is nothing to apply, and LoadedBandsApplied stays False.
        ' ListManagerUpdated then skips firing InitializeLayout.
        If Me.Bands.Count > 0 Then
            ' This is set before the bands are initialized, so code running during
            ' InitializeFrom already sees the loaded bands as applied.
            Me._loadedBandsApplied = True

            If Me.loadedBands IsNot Nothing Then
                ' If the first band is the same, then assume that the
                ' serializer was attempting to serialize a layout in
                ' place. If that's the case, then don't reinitialize the
                ' bands from the serializer, because we would lose the
                ' list manager reference.
                If loadedBands.Count <= 0 OrElse Not Object.ReferenceEquals(Me.loadedBands(0), Me.Bands(0)) Then
                    Me.Bands.InitializeFrom(Me.loadedBands, PropertyCategories.All)
                End If
            End If

            Me.Bands.InitAppearanceHolders()

            ' force a reset
            '
            Me.loadedBands = Nothing

            ' this needs to happen after loadedBands have been applied, otherwise we'll have
            ' an empty root rowscollection.
            '
            If Me.Bands(0).Columns.Count > 0 Then
                If Not Me._grid.InitializeLayoutFired Then
                    Me._grid.FireInitializeLayout(New InitializeLayoutEventArgs(Me))
                End If

                If Me._rows IsNot Nothing Then
                    _rows.InitRows()
                End If
            End If

            ' Dirty the cached bands orign lookups.
            '
            Me.Bands.DirtyOrigins()

            ' backed by a dirty flag, so only gets updated when needed
            '
            Me.RowScrollRegions.DirtyAllVisibleRows()
            Me.ColScrollRegions.DirtyMetrics(False)
            Me.ColScrollRegions.InitializeMetrics()
            Me.DirtyGridElement(True)
        End If
    End Sub

    ''' <summary>
    ''' Returns whether the <see cref="Bands"/> collection needs to be serialized.
    ''' </summary>
    ''' <returns>A boolean flag indicating whether the <see cref="Bands"/> collection has set any properties.</returns>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Protected Function ShouldSerializeBands() As Boolean
        If Me._bands IsNot Nothing Then
            Dim enumerator As BandEnumerator = Me._bands.GetEnumerator()
            Dim band As UltraGridBand = Nothing

            While enumerator.MoveNext()
                band = enumerator.Current

                ' One band with settings to keep is enough to serialize the whole collection.
                If band.ShouldSerialize() Then
                    Return True
                End If
            End While
        End If

        Return False
    End Function

    ''' <summary>
    ''' Internal property used to serialize and deserialize the bands within the layout
    ''' </summary>
    ''' <remarks>
    ''' <p class="note">
    ''' <b>Note:</b> This property is for internal use and should be used with discretion. Altering the properties of the BandsSerializer within the UltraGridLayout may have unwanted side effects.
    ''' </p>
    ''' <p class="body">Several different properties maintain collections of information regarding the layout. For the most part, these collections function in a way that the programmer would expect, for example the <b>Columns</b> collection has columns added to it. However, the <b>BandsSerializer</b> property is very different in that this property is used for serialization and deserialization, it does not have a collection of values per se. Therefore, this property should be used very carefully.</p>
    ''' <p class="body">It is very easy to reinitialize the grid as the <b>BandsSerializer</b> is the initialization seed property for the grid. That is, the grid is loaded based on whatever is contained in the <b>BandsSerializer</b> property. However, you cannot, for example, call the Add method on the <b>BandsSerializer</b> to add a band to the grid. The result of that action would be that the grid would not display the added band, band in the <b>Bands</b> collection is properly added, but not in the <b>BandsSerializer</b> collection. Therefore, the next time the <b>BandsSerializer</b> collection is used to initialize the grid, the band added by the Add method would be lost.</p>
    ''' </remarks>
    ''' <seealso cref="Bands"/>
    ''' <seealso cref="BandsCollection"/>
    <EditorBrowsable(EditorBrowsableState.Advanced),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
     Browsable(False)>
    Public ReadOnly Property BandsSerializer() As BandsSerializer
        Get
            ' Reading this property can replace the serializer's contents with the live bands.
            ' It is not a passive getter.
            If Me.loadedBands Is Nothing Then
                Me.loadedBands = New BandsSerializer(Me)
            End If

            ' The serializer is rebuilt from the live bands in two cases. The first is when
            ' this is exactly UltraGridLayout (not a subclass), its bands exist, and the
            ' serializer is empty. The second is a design-time serialization outside
            ' initialization and outside a list manager set, where the grid is bound or the
            ' serializer is empty.
            If (GetType(UltraGridLayout) Is Me.GetType() AndAlso
                   Me._bands IsNot Nothing AndAlso
                   0 >= Me.loadedBands.Count) _
                 OrElse
                 (Me._grid IsNot Nothing AndAlso
                   Not Me._grid.Initializing AndAlso
                   Me._grid.DesignMode AndAlso
                    (Me.Grid.BindingManager IsNot Nothing OrElse
                      0 >= Me.loadedBands.Count) AndAlso
                    (Not Me._grid.InternalInSet_ListManager AndAlso
                    Me._grid.IsSerializing)) Then

                ' The BandsSerializer's collection has to be rebuilt during initialization
                ' when setting the layout's Bands property at design-time,
                ' otherwise it will be empty and useless.
                '
                Me.loadedBands.Clear()

                Dim band As UltraGridBand = Nothing

                ' Me.Bands may trigger EnsureDataSourceAttached, so enumerating here can bind
                ' the grid first.
                Dim enumerator As BandEnumerator = Me.Bands.GetEnumerator()

                While enumerator.MoveNext()
                    band = enumerator.Current
                    Me.loadedBands.Add(band)
                    If band IsNot Nothing Then
                        ' Each band copied in is flagged as added through the serializer.
                        band.addedInBandsSerializer = True
                    End If
                End While
            End If

            Return Me.loadedBands
        End Get
    End Property

    Friend Sub InternalClearLoadedBands()
        If Me.loadedBands IsNot Nothing Then
            Me.loadedBands.Clear()
        End If
    End Sub

    Friend ReadOnly Property LoadedBandsInternal() As BandsSerializer
        Get
            Return Me.loadedBands
        End Get
    End Property

    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Protected Function ShouldSerializeBandsSerializer() As Boolean
        Return Me.ShouldSerializeBands()
    End Function

    ''' <summary>
    ''' Resets the <see cref="Bands"/> collection to its unitialized state.
    ''' </summary>
    Public Sub ResetBands()
        ' The UltraGridBands are reset rather than the Bands collection, which
        ' would clear out the bands.
        '
        If Me._bands IsNot Nothing Then
            Dim enumerator As BandEnumerator = Me._bands.GetEnumerator()

            While enumerator.MoveNext()
                enumerator.Current.Reset()
            End While
        End If
    End Sub

    ''' <summary>
    ''' Used by the grid to inform the layout that the list manager has been
    ''' updated.
    ''' </summary>
    Friend Sub ListManagerUpdated()
        If Me._grid Is Nothing Then
            Return
        End If

        ' Cache the currently applying depth so that we don't run this logic
        ' unnecessarily.
        '
        Me.maxBandDepthCurrentlyEnforced = Me.MaxBandDepth

        Dim listMgr As System.Windows.Forms.BindingManagerBase = Me._grid.BindingManager

        If listMgr Is Nothing Then
            If Me._grid IsNot Nothing Then
                Me._grid.ClearActiveRow()
            End If

            ' The rows are cleared and unbound before the field is dropped. The row count
            ' manager goes with them because its counts described those rows.
            If Me._rows IsNot Nothing Then
                Me._rows.InternalClearHelper()
                Me._rows.UnBind()
                Me._rows = Nothing
                ' Clear out the ScrollableRowCountManager as well.
                '
                Me._scrollableRowCountManager = Nothing
            End If

            ' Dropping the collection means the next Bands access creates a new one, seeded
            ' with a single empty band.
            If Me._bands IsNot Nothing Then
                Me._bands.Clear()
                Me._bands = Nothing
            End If

            If Me._colScrollRegions IsNot Nothing Then
                ' reset appropriate dirty flags
                Me.synchronizedColListsDirty = True

                Me.ColScrollRegions.DirtyMetrics(True)
            End If

            ' Whenever the list manager is disassociated from the grid, dirty the
            ' RowScrollRegions as well as the ColScrollRegions.
            '
            If Me._rowScrollRegions IsNot Nothing Then
                Me.RowScrollRegions.DirtyAllVisibleRows(True)
            End If

            Me.DirtyGridElement(True)
        Else
            Dim rootBandsClearedOutCurrently As UltraGridBand() = Nothing

            ' Band 0 must exist before InitListManager is called below. Bands above 0 are
            ' removed here, and the removed bands are handed to InitListManager through
            ' rootBandsClearedOutCurrently.
            If Me.Bands.Count < 1 Then
                ' There will always be at least one band in the bands collection.
                Me.Bands.InternalAdd(Nothing, Nothing, Nothing)
            Else
                If Me.Bands.Count > 1 Then
                    rootBandsClearedOutCurrently = Me.Bands.ClearAllButBandZero()
                End If
            End If

            Dim dataMember As String = Me._grid.DataMember

            If listMgr IsNot Nothing Then
                ' Check to see if the DataMember needs to point to a required
                ' nested dataset.
                '
                Dim props As PropertyDescriptorCollection = listMgr.GetItemProperties()
                Dim foundAtLeastOneNonGridCollection As Boolean = False
                Dim memberProp As String = Nothing
                For Each prop As PropertyDescriptor In props
                    ' Arrays are not considered collection properties here.
                    If GetType(System.Collections.IList).IsAssignableFrom(prop.PropertyType) AndAlso
                        Not GetType(System.Array).IsAssignableFrom(prop.PropertyType) Then
                        If memberProp Is Nothing Then
                            memberProp = prop.Name
                        End If
                    Else
                        foundAtLeastOneNonGridCollection = True
                        Exit For
                    End If
                Next

                ' If all of the properties are collection properties, then use the
                ' member name of the first collection returned.
                '
                If foundAtLeastOneNonGridCollection = False AndAlso
                    memberProp IsNot Nothing Then
                    If dataMember IsNot Nothing AndAlso dataMember.Length > 0 Then
                        dataMember &= "." & memberProp
                    Else
                        dataMember = memberProp
                    End If

                    ' The list manager is fetched again for the extended member, so band 0
                    ' binds to the nested list rather than the wrapper.
                    listMgr = Me.Grid.BindingContext(Me.Grid.DataSource, dataMember)
                End If
            End If

            ' InitListManager has to run before ApplyLoadedBands, because that call builds
            ' child bands and rows on top of band 0's binding.
            Me._bands(0).InitListManager(listMgr, dataMember, rootBandsClearedOutCurrently)

            ' this will initialize the proper number of bands
            ' based on the loaded bands or any previous bands collection if they exist
            Me.ApplyLoadedBands()

            ' this will activate the rows
            If Me.LoadedBandsApplied Then
                If Not _grid.InitializeLayoutFired Then
                    _grid.FireInitializeLayout(New InitializeLayoutEventArgs(Me))
                End If

                Dim combo As UltraCombo = TryCast(Me._grid, UltraCombo)
                If combo IsNot Nothing Then
                    combo.InternalDataSourceInitialized()
                End If
            End If
        End If
    End Sub

#Region "ISelectionStrategyProvider interface"

    ''' <summary>
    ''' A layout hosted by anything other than an UltraGrid has no selection strategies.
    ''' Otherwise the Override's strategy wins, and only when it gives Nothing is a per-layout
    ''' SelectionStrategyExtended created once and then reused.
    ''' </summary>
    Private ReadOnly Property ISelectionStrategyProvider_SelectionStrategyCell() As SelectionStrategyBase Implements ISelectionStrategyProvider.SelectionStrategyCell
        Get
            Dim ultra As UltraGrid = TryCast(Me._grid, UltraGrid)
            If ultra Is Nothing Then
                Return Nothing
            End If

            Dim ret As SelectionStrategyBase = Nothing

            ' first see if the override has a strategy
            '
            If Me.HasOverride Then
                ret = CType(Me.overrideObj, ISelectionStrategyProvider).SelectionStrategyCell
            End If

            ' next create a default implementation of the strategy
            '
            If ret Is Nothing Then
                If Me.selectionStrategyCell Is Nothing Then
                    Me.selectionStrategyCell = New SelectionStrategyExtended(ultra)
                End If

                ret = Me.selectionStrategyCell
            End If

            Return ret
        End Get
    End Property

    ''' <summary>
    ''' The rows follow the same lookup order as cells: the Override's strategy first, then a
    ''' cached default kept just for rows.
    ''' </summary>
    Private ReadOnly Property ISelectionStrategyProvider_SelectionStrategyRow() As SelectionStrategyBase Implements ISelectionStrategyProvider.SelectionStrategyRow
        Get
            Dim ultra As UltraGrid = TryCast(Me._grid, UltraGrid)
            If ultra Is Nothing Then
                Return Nothing
            End If

            Dim ret As SelectionStrategyBase = Nothing

            ' first see if the override has a strategy
            '
            If Me.HasOverride Then
                ret = CType(Me.overrideObj, ISelectionStrategyProvider).SelectionStrategyRow
            End If

            ' next create a default implementation of the strategy
            '
            If ret Is Nothing Then
                If Me.selectionStrategyRow Is Nothing Then
                    Me.selectionStrategyRow = New SelectionStrategyExtended(ultra)
                End If

                ret = Me.selectionStrategyRow
            End If

            Return ret
        End Get
    End Property

    ''' <summary>
    ''' Group-by rows use the Override's strategy when it has one. Otherwise they use their own
    ''' cached default, separate from the one for data rows.
    ''' </summary>
    Private ReadOnly Property ISelectionStrategyProvider_SelectionStrategyGroupByRow() As SelectionStrategyBase Implements ISelectionStrategyProvider.SelectionStrategyGroupByRow
        Get
            Dim ultra As UltraGrid = TryCast(Me._grid, UltraGrid)
            If ultra Is Nothing Then
                Return Nothing
            End If

            Dim ret As SelectionStrategyBase = Nothing

            ' first see if the override has a strategy
            '
            If Me.HasOverride Then
                ret = CType(Me.overrideObj, ISelectionStrategyProvider).SelectionStrategyGroupByRow
            End If

            ' next create a default implementation of the strategy
            '
            If ret Is Nothing Then
                If Me.selectionStrategyGroupByRow Is Nothing Then
                    Me.selectionStrategyGroupByRow = New SelectionStrategyExtended(ultra)
                End If

                ret = Me.selectionStrategyGroupByRow
            End If

            Return ret
        End Get
    End Property

    ''' <summary>
    ''' Columns use the Override's strategy first, then their own cached default.
    ''' </summary>
    Private ReadOnly Property ISelectionStrategyProvider_SelectionStrategyColumn() As SelectionStrategyBase Implements ISelectionStrategyProvider.SelectionStrategyColumn
        Get
            Dim ultra As UltraGrid = TryCast(Me._grid, UltraGrid)
            If ultra Is Nothing Then
                Return Nothing
            End If

            Dim ret As SelectionStrategyBase = Nothing

            ' first see if the override has a strategy
            '
            If Me.HasOverride Then
                ret = CType(Me.overrideObj, ISelectionStrategyProvider).SelectionStrategyColumn
            End If

            ' next create a default implementation of the strategy
            '
            If ret Is Nothing Then
                If Me.selectionStrategyColumn Is Nothing Then
                    Me.selectionStrategyColumn = New SelectionStrategyExtended(ultra)
                End If

                ret = Me.selectionStrategyColumn
            End If

            Return ret
        End Get
    End Property

#End Region ' ISelectionStrategyProvider interface

#End Region ' Bands

#Region "Rows"

    ''' <summary>
    ''' Rows collection contains rows for the root band
    ''' </summary>
    <Browsable(False),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Friend ReadOnly Property Rows() As RowsCollection
        Get
            If Me._rows Is Nothing Then
                ' The field is assigned before Initialize, because Initialize reads Bands(0),
                ' which can re-enter this getter. The re-entry then sees the existing
                ' collection instead of allocating another.
                Me._rows = RowsCollection.CreateEmptyRowsCollection()
                ' Initialize the rows collection with the root band and no parent row
                ' or parent column.
                '
                Me._rows.Initialize(Me.Bands(0), Nothing, Nothing)

                ' Clear out the row count manager when the Rows collection is reset
                ' because we don't know what the row count is anymore.
                '
                Me._scrollableRowCountManager = Nothing

                Me._rows.DirtyRows()
            End If

            Return Me._rows
        End Get
    End Property

    Friend ReadOnly Property IsRowsCollectionAllocated() As Boolean
        Get
            Return Not (Me._rows Is Nothing)
        End Get
    End Property

#End Region ' Rows

#Region "ViewStyleImpl"

    ''' <summary>
    ''' returns the implementation of ViewStyle enum that is appropriate based
    ''' on the viewstyle and viewstyleband settings of this layout.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
     Browsable(False)>
    Friend ReadOnly Property ViewStyleImpl() As ViewStyleBase
        Get
            ' The implementation is built on first use and reused for as long as the field
            ' holds it. Any grid other than UltraGrid always gets the single-band style.
            ' MultiBand picks Horizontal, Vertical or OutlookGroupBy from ViewStyleBand.
            If _viewStyleImpl Is Nothing Then
                If TypeOf Me._grid Is UltraGrid Then
                    If Infragistics.Win.UltraWinGrid.ViewStyle.MultiBand = Me._viewStyle Then
                        If Me._viewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.Horizontal Then
                            Me._viewStyleImpl = New ViewStyleHorizontal(Me)
                        ElseIf Me._viewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.Vertical Then
                            Me._viewStyleImpl = New ViewStyleVertical(Me)
                        Else
                            Me._viewStyleImpl = New ViewStyleOutlookGroupBy(Me)
                        End If
                    Else
                        ' Need to preserve the currently selected
                        ' view style when switching bands in VSbE.
                        '
                        If Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy = Me.ViewStyleBand Then
                            Me._viewStyleImpl = New ViewStyleOutlookGroupBySingle(Me)
                        Else
                            Me._viewStyleImpl = New ViewStyleSingle(Me)
                        End If
                    End If
                Else
                    Me._viewStyleImpl = New ViewStyleSingle(Me)
                End If
            End If
            Return _viewStyleImpl
        End Get
    End Property
#End Region ' ViewStyleImpl

#Region "Override"

    ''' <summary>
    ''' The overrides used to create the layouts display.
    ''' </summary>
    ''' <remarks>
    ''' <note type="note">See <see cref="UltraGridOverride"/> for other special color related notes and information about the overrideable settings which changing methods of selection on the control.</note>
    ''' </remarks>
    <LocalizedCategory("LC_Behavior"),
     LocalizedDescription("LD_UltraGridLayout_P_Override"),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public Property Override() As UltraGridOverride
        Get
            If Me.overrideObj Is Nothing Then
                Me.overrideObj = New UltraGridOverride(Me)
                AddHandler Me.overrideObj.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
            End If

            Return Me.overrideObj
        End Get
        Set(ByVal value As UltraGridOverride)
            ' A change notification is sent only when a different object is assigned. The new
            ' object is not hooked to SubObjectPropChangeHandler here.
            If value IsNot Me.overrideObj Then
                Me.overrideObj = value
                Me.NotifyPropChange(PropertyIds.Override, Nothing)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns true if the collection needs to be serialized.
    ''' </summary>
    <Browsable(False),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property HasOverride() As Boolean
        Get
            Return Not (Me.overrideObj Is Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Returns whether the this collection needs to be serialized.
    ''' </summary>
    ''' <returns>Returns true if the collection has set any properties.</returns>
    Protected Function ShouldSerializeOverride() As Boolean
        Return Me.HasOverride AndAlso
              Me.overrideObj.ShouldSerialize()
    End Function

    ''' <summary>
    ''' Resets the layout's Override property to its uninitialized state.
    ''' </summary>
    Public Sub ResetOverride()
        If Me.HasOverride Then
            Me.overrideObj.Reset()
        End If
    End Sub
#End Region ' Override

#Region "ValueLists"
    ''' <summary>
    ''' The collection of value lists available to columns in the grid.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">If a column from the <see cref="UltraGridBase"/> and its layout is bound to a value list, the values in the list can be displayed and selected for the cell values. Value lists are defined in the <b>ValueLists</b> collection and assigned to a column in the <see cref="UltraGridColumn.ValueList"/> property.</p>
    ''' </remarks>
    <LocalizedCategory("LC_Data"),
     LocalizedDescription("LD_UltraGridLayout_P_ValueLists"),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property ValueLists() As ValueListsCollection
        Get
            If Me._valuelists Is Nothing Then
                ' Value lists share the layout's Appearances collection, so their appearances
                ' resolve against the same set.
                Me._valuelists = New ValueListsCollection(Me.Appearances)
                AddHandler Me._valuelists.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
            End If
            Return Me._valuelists
        End Get
    End Property

    ''' <summary>
    ''' Returns whether the <see cref="ValueLists"/> collection needs to be serialized.
    ''' </summary>
    ''' <returns>Returns true if <see cref="ValueLists"/> collection has set any properties.</returns>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Protected Function ShouldSerializeValueLists() As Boolean
        ' An allocated collection that is empty is not serialized.
        Return (Me.HasValueLists AndAlso Me._valuelists.Count > 0)
    End Function

    ''' <summary>
    ''' Resets the <see cref="ValueLists"/> collection to its unitialized state.
    ''' </summary>
    Public Sub ResetValueLists()
        If Me._valuelists IsNot Nothing Then
            Me._valuelists.Clear()
        End If
    End Sub

#Region "HasValueLists"

    ''' <summary>
    ''' Returns true if the collection needs to be serialized
    ''' </summary>
    <Browsable(False),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property HasValueLists() As Boolean
        Get
            Return Not (Me._valuelists Is Nothing)
        End Get
    End Property

#End Region ' HasValueLists
#End Region ' ValueLists

#Region "GroupByBox"

    ''' <summary>
    ''' Represents the area above and below the layout captions
    ''' that enables the user to group the rows in the grid.
    ''' </summary>
    ''' <seealso cref="HasGroupByBox"/>
    <LocalizedCategory("LC_Display"),
     LocalizedDescription("LD_UltraGridLayout_P_GroupByBox"),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property GroupByBox() As GroupByBox
        Get
            If Me._groupByBox Is Nothing Then
                Me._groupByBox = New GroupByBox(Me)
                AddHandler Me._groupByBox.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
            End If

            Return Me._groupByBox
        End Get
    End Property

    ''' <summary>
    ''' Returns whether the <see cref="GroupByBox"/> needs to be serialized.
    ''' </summary>
    ''' <returns>Returns true if the <see cref="GroupByBox"/> collection has set any properties.</returns>
    Protected Function ShouldSerializeGroupByBox() As Boolean
        Return Me.HasGroupByBox AndAlso
                   Me.GroupByBox.ShouldSerialize()
    End Function

    ''' <summary>
    ''' Resets the <see cref="GroupByBox"/> collection to its uninitialized state.
    ''' </summary>
    Public Sub ResetGroupByBox()
        If Me.HasGroupByBox Then
            Me.GroupByBox.Reset()
        End If
    End Sub

    ''' <summary>
    ''' Returns true if the collection needs to be serialized
    ''' </summary>
    Friend ReadOnly Property HasGroupByBox() As Boolean
        Get
            Return Not (Me._groupByBox Is Nothing)
        End Get
    End Property
#End Region ' GroupByBox

#Region "AddNewBox"

    ''' <summary>
    ''' Top-level band properties used to configure the AddNewBox.
    ''' </summary>
    ''' <seealso cref="HasAddNewBox"/>
    <LocalizedCategory("LC_Display"),
     LocalizedDescription("LD_UltraGridLayout_P_AddNewBox"),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property AddNewBox() As AddNewBox
        Get
            If Me._addNewBox Is Nothing Then
                Me._addNewBox = New AddNewBox(Me)
                AddHandler Me._addNewBox.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
            End If
            Return Me._addNewBox
        End Get
    End Property

    ''' <summary>
    ''' Determines whether the <see cref="AddNewBox"/> has been allocated and thus needs serialization.
    ''' </summary>
    <Browsable(False),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property HasAddNewBox() As Boolean
        Get
            Return Not (Me._addNewBox Is Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Returns whether the <see cref="AddNewBox"/> needs to be serialized.
    ''' </summary>
    ''' <returns>Returns true if the <see cref="AddNewBox"/> collection has set any properties.</returns>
    Protected Function ShouldSerializeAddNewBox() As Boolean
        Return Me.HasAddNewBox AndAlso
            Me._addNewBox.ShouldSerialize()
    End Function

    ''' <summary>
    ''' Resets the <see cref="AddNewBox"/> collection to its uninitialized state.
    ''' </summary>
    Public Sub ResetAddNewBox()
        If Me.HasAddNewBox Then
            Me._addNewBox.Reset()
        End If
    End Sub
#End Region ' AddNewBox

#Region "Grid"

    ''' <summary>
    ''' Returns a reference to the grid control.
    ''' </summary>
    <Browsable(False),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Grid() As UltraGridBase
        Get
            Return Me._grid
        End Get
    End Property

#End Region ' Grid

#Region "BorderStyleResolved"

    Friend ReadOnly Property BorderStyleResolved() As UIElementBorderStyle
        Get
            ' Default resolves to Solid for the print layout and to InsetSoft otherwise.
            If Me._borderStyle = UIElementBorderStyle.Default Then
                If Me.IsPrintLayout Then
                    Return UIElementBorderStyle.Solid
                Else
                    Return UIElementBorderStyle.InsetSoft
                End If
            End If

            Return Me._borderStyle
        End Get
    End Property

#End Region ' BorderStyleResolved

End Class
