#Region "Imports"
Imports System.ComponentModel

Imports Infragistics.Shared
Imports Infragistics.Win
#End Region ' Imports


#Region " Class UltraGridLayout"

Partial Public Class UltraGridLayout
    Inherits Infragistics.Shared.KeyedSubObjectBase
#Region " Private Vars"

    Private _scrollbars As Scrollbars
    Private _interBandSpacing As Int32

    Private _maxColScrollRegions As Integer
    Private _maxRowScrollRegions As Integer


    Private _rowConnectorColor As Color
    Private _rowConnectorStyle As RowConnectorStyle


    Private _tabNavigation As TabNavigation

    Private grid As UltraGridBase

    Private _bandCardViewVersion As Integer

    Private rowScrollRegions As RowScrollRegionsCollection

    Private _autoFitColumns As Boolean

    ' Caches the ViewStyleBase from the point when that object is
    ' created to the time it gets a chance to dispose itself.
    ' 

#End Region ' Private Vars

#Region "BorderStyle"

    ''' <summary>
    ''' Specifies the border style for the entire UltraGrid.
    ''' </summary>
    <LocalizedDescription("LD_UltraGridLayout_P_BorderStyle"), _
    LocalizedCategory("LC_Display")> _
    Public Property BorderStyle() As UIElementBorderStyle
        Get
            Return Me._borderStyle
        End Get
        Set(ByVal Value As UIElementBorderStyle)

            ' Validation only runs for a changed value. An undefined enum value throws
            ' ArgumentException before the field is changed.
            If Value <> Me._borderStyle Then
                If Not System.Enum.IsDefined(GetType(UIElementBorderStyle), CType(Value, System.Enum)) Then
                    Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_163"))
                End If

                Me._borderStyle = Value
                MyBase.NotifyPropChange(PropertyIds.BorderStyle, Nothing)
            End If
        End Set
    End Property

    Protected Function ShouldSerializeBorderStyle() As Boolean
        Return Not (Me._borderStyle = UIElementBorderStyle.Default)
    End Function

    Public Sub ResetBorderStyle()
        Me.BorderStyle = UIElementBorderStyle.Default
    End Sub

#End Region 'BorderStyle

#Region "InterBandSpacing"

    ''' <summary>
    ''' Layout-level property that controls the pixel spacing between bands.
    ''' </summary>
    ''' <remarks>
    ''' <para class="body">When nested bands are expanded, the InterBandSpacing property controls the space between parent and child rows. The child rows are indented by the amount specified in the InterBandSpacing property. The sum of the InterBandSpacing for all ancestor levels is therefore cumulative. For example, if the Layout's InterBandSpacing is set to 5 (the default), and a band has 2 levels of nesting, the band's child rows are offset 10 pixels (5+5) to the right of the parent level.</para>
    ''' </remarks>
    <LocalizedCategory("LC_Display"), _
    LocalizedDescription("LD_UltraGridLayout_P_InterBandSpacing")> _
    Public Property InterBandSpacing() As Int32
        Get
            Return Me._interBandSpacing
        End Get
        Set(ByVal Value As Int32)
            ' The range check is only reached when the value changes. A negative value throws.
            ' With a spacing of 8, a row nested three levels deep is indented 24 pixels.
            If Value <> Me._interBandSpacing Then

                If Value < 0 Then
                    Throw New ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_163"), SR.GetString("LE_ArgumentOutOfRangeException_332"))
                End If

                Me._interBandSpacing = Value
                MyBase.NotifyPropChange(PropertyIds.InterBandSpacing, Nothing)
            End If
        End Set
    End Property

    ''' <summary>
    ''' 5 is the default spacing. Reset and serialization must agree on it, so change both
    ''' together.
    ''' </summary>
    Protected Function ShouldSerializeInterBandSpacing() As Boolean
        Return Not (Me._interBandSpacing = 5)
    End Function
    Public Sub ResetInterBandSpacing()
        Me.InterBandSpacing = 5
    End Sub
#End Region 'InterBandSpacing

#Region " MaxColScrollRegions "


    ''' <summary>
    ''' Determines the maximum number of vertical scroll regions that the grid will support.
    ''' </summary>
    ''' <remarks>
    ''' <para class="body">A single UltraGridLayout can have more than one row or column scroll region. 
    ''' The MaxColScrollRegions property allows you to specify the maximum number of column scroll regions allowed within a single layout.
    ''' </para>  
    ''' </remarks>
    ''' <value>An integer indicating the maximum number of vertical scroll regions.</value>
    <LocalizedDescription("LD_UltraGridLayout_P_MaxColScrollRegions"), _
    LocalizedCategory("LC_Behavior")> _
    Public Property MaxColScrollRegions() As Integer
        Get
            ' When auto-fit columns is set to true disallow any splitting.
            ' 
            If Me._autoFitColumns Then
                Return 1
            End If

            Return Me._maxColScrollRegions
        End Get
        Set(ByVal Value As Integer)
            ' The range check comes before the equality test, so zero or a negative value
            ' always throws, even if it matches the stored value.
            If Value <= 0 Then
                Throw New System.ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_165"), SR.GetString("LE_ArgumentOutOfRangeException_333"))
            End If

            If Value <> Me._maxColScrollRegions Then
                Me._maxColScrollRegions = Value
                MyBase.NotifyPropChange(PropertyIds.MaxColScrollRegions, Nothing)
            End If
        End Set
    End Property

    ''' <summary>
    ''' 10 is the default limit, shared with ResetMaxColScrollRegions.
    ''' </summary>
    Protected Function ShouldSerializeMaxColScrollRegions() As Boolean
        Return Not (Me._maxColScrollRegions = 10)
    End Function

    Public Sub ResetMaxColScrollRegions()
        Me.MaxColScrollRegions = 10
    End Sub

#End Region ' MaxColScrollRegions

#Region " MaxRowScrollRegions "

    ''' <summary>
    ''' Determines the maximum number of horizontal scroll regions that the grid will support.
    ''' </summary>
    ''' <value>An integer indicating the maximum number of horizontal scroll regions.</value>
    <LocalizedDescription("LD_UltraGridLayout_P_MaxRowScrollRegions"), _
        LocalizedCategory("LC_Behavior")> _
    Public Property MaxRowScrollRegions() As Integer
        Get
            Return Me._maxRowScrollRegions
        End Get
        Set(ByVal Value As Integer)

            ' As with MaxColScrollRegions, values of zero or less always throw. There must be
            ' room for at least one region.
            If Value <= 0 Then
                Throw New System.ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_167"), SR.GetString("LE_ArgumentOutOfRangeException_333"))
            End If

            If Value <> Me._maxRowScrollRegions Then
                Me._maxRowScrollRegions = Value
                MyBase.NotifyPropChange(PropertyIds.MaxRowScrollRegions, Nothing)

            End If
        End Set
    End Property

    ''' <summary>
    ''' 10 is the default limit, shared with ResetMaxRowScrollRegions.
    ''' </summary>
    Protected Function ShouldSerializeMaxRowScrollRegions() As Boolean
        Return Not (Me._maxRowScrollRegions = 10)
    End Function

    Public Sub ResetMaxRowScrollRegions()
        Me.MaxRowScrollRegions = 10
    End Sub

#End Region ' MaxRowScrollRegions

#Region "RowConnectorColor"

    ''' <summary>
    ''' Determines the color of any row connector lines.
    ''' </summary>
    <LocalizedDescription("LD_UltraGridLayout_P_RowConnectorColor"), _
    LocalizedCategory("LC_Appearance")> _
    Public Property RowConnectorColor() As Color
        Get
            Return Me._rowConnectorColor
        End Get
        Set(ByVal Value As Color)
            If Value <> Me._rowConnectorColor Then
                Me._rowConnectorColor = Value
                MyBase.NotifyPropChange(PropertyIds.RowConnectorColor, Nothing)
            End If
        End Set
    End Property

    Protected Function ShouldSerializeRowConnectorColor() As Boolean
        ' The default colour is the system ControlDark colour. A user's colour equal to
        ' ControlDark is therefore not serialized and follows system colour changes.
        Return Me._rowConnectorColor <> SystemColors.ControlDark
    End Function

    Public Sub ResetRowConnectorColor()
        Me.RowConnectorColor = SystemColors.ControlDark
    End Sub

#End Region 'RowConnectorColor

#Region "RowConnectorStyle"

    ''' <summary>
    ''' Determines the appearance of the connector lines that join parent rows with child rows and sibling rows.
    ''' </summary>
    <LocalizedDescription("LD_UltraGridLayout_P_RowConnectorStyle"), _
    LocalizedCategory("LC_Appearance")> _
    Public Property RowConnectorStyle() As RowConnectorStyle
        Get
            Return Me._rowConnectorStyle
        End Get
        Set(ByVal Value As RowConnectorStyle)
            If Value <> Me._rowConnectorStyle Then
                If Not System.Enum.IsDefined(GetType(RowConnectorStyle), CType(Value, System.Enum)) Then
                    Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_168"))
                End If

                Me._rowConnectorStyle = Value
                MyBase.NotifyPropChange(PropertyIds.RowConnectorStyle, Nothing)
            End If
        End Set
    End Property

    Protected Function ShouldSerializeRowConnectorStyle() As Boolean
        Return Not (Me._rowConnectorStyle = Infragistics.Win.UltraWinGrid.RowConnectorStyle.Default)
    End Function

    Public Sub ResetRowConnectorStyle()
        Me.RowConnectorStyle = Infragistics.Win.UltraWinGrid.RowConnectorStyle.Default
    End Sub

#End Region 'RowConnectorStyle

#Region " AutoFitColumns "

    <LocalizedDescription("LD_UltraGridLayout_P_AutoFitColumns"), _
    LocalizedCategory("LC_Behavior")> _
    Public Property AutoFitColumns() As Boolean
        Get
            Return Me._autoFitColumns
        End Get
        Set(ByVal value As Boolean)
            If Me._autoFitColumns <> value Then
                Me._autoFitColumns = value

                ' MaxColScrollRegions' reported value also changes with this flag, but only
                ' AutoFitColumns is notified.
                MyBase.NotifyPropChange(PropertyIds.AutoFitColumns)
            End If
        End Set
    End Property

    Public Sub ResetAutoFitColumns()
        Me.AutoFitColumns = False
    End Sub

#End Region ' AutoFitColumns

#Region " RowConnectorBorderStyle "

    Friend ReadOnly Property RowConnectorBorderStyle() As UIElementBorderStyle
        Get
            ' Relies on RowConnectorStyle values having the same numbers as
            ' UIElementBorderStyle. Inset and Raised map to their soft variants, and Default
            ' becomes Dotted. Every other style passes through unchanged.
            Dim resolvedStyle As UIElementBorderStyle = CType(Me._rowConnectorStyle, UIElementBorderStyle)

            Select Case resolvedStyle
                Case UIElementBorderStyle.Inset
                    resolvedStyle = UIElementBorderStyle.InsetSoft
                Case UIElementBorderStyle.Raised
                    resolvedStyle = UIElementBorderStyle.RaisedSoft
                Case UIElementBorderStyle.Default
                    resolvedStyle = UIElementBorderStyle.Dotted
            End Select

            Return resolvedStyle
        End Get
    End Property

#End Region ' RowConnectorBorderStyle

#Region "TabNavigation"

    ''' <summary>
    ''' Determines how pressing the TAB key can be used to navigate through an UltraGrid. The TabNavigation property at the layout level affects all bands managed by the layout.
    ''' </summary>
    <LocalizedDescription("LD_UltraGridLayout_P_TabNavigation"), _
    LocalizedCategory("LC_Behavior")> _
    Public Property TabNavigation() As TabNavigation
        Get
            Return Me._tabNavigation
        End Get
        Set(ByVal Value As TabNavigation)
            If Value <> Me._tabNavigation Then

                If Not System.Enum.IsDefined(GetType(TabNavigation), CType(Value, System.Enum)) Then
                    Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_169"))
                End If

                Me._tabNavigation = Value

                MyBase.NotifyPropChange(PropertyIds.TabNavigation, Nothing)
            End If
        End Set
    End Property

    Protected Function ShouldSerializeTabNavigation() As Boolean
        ' NextCell is the default, shared with ResetTabNavigation.
        Return Not (Me._tabNavigation = Infragistics.Win.UltraWinGrid.TabNavigation.NextCell)
    End Function

    Public Sub ResetTabNavigation()
        Me.TabNavigation = Infragistics.Win.UltraWinGrid.TabNavigation.NextCell
    End Sub


#End Region 'TabNavigation

#Region "BorderStyleCaption"

    ''' <summary>
    ''' Controls the style of border for caption area.
    ''' </summary>
    <LocalizedCategory("LC_Display"), _
    LocalizedDescription("LD_UltraGridLayout_P_BorderStyleCaption")> _
    Public Property BorderStyleCaption() As UIElementBorderStyle
        Get
            Return Me._borderStyleCaption
        End Get
        Set(ByVal Value As UIElementBorderStyle)
            If Value <> Me._borderStyleCaption Then

                If Not System.Enum.IsDefined(GetType(UIElementBorderStyle), CType(Value, System.Enum)) Then
                    Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_170"))
                End If


                Me._borderStyleCaption = Value

                MyBase.NotifyPropChange(PropertyIds.BorderStyleCaption, Nothing)
            End If
        End Set
    End Property

    Friend ReadOnly Property BorderStyleCaptionResolved() As UIElementBorderStyle
        Get
            ' An explicitly set caption border wins. Otherwise the caption uses the header
            ' border default: the override's BorderStyleHeader, else RaisedSoft.
            If Me.ShouldSerializeBorderStyleCaption() Then
                Return Me.BorderStyleCaption
            End If

            Return Me.BorderStyleHeaderDefault
        End Get
    End Property

    Protected Function ShouldSerializeBorderStyleCaption() As Boolean
        Return Not (Me._borderStyleCaption = UIElementBorderStyle.Default)
    End Function

    Public Sub ResetBorderStyleCaption()
        Me.BorderStyleCaption = UIElementBorderStyle.Default
    End Sub

#End Region 'BorderStyleCaption

#Region " ScrollbarsResolved "

    Friend ReadOnly Property ScrollbarsResolved() As Scrollbars
        Get
            ' Only the run-time Automatic setting is resolved. At design time, with no grid,
            ' or with any explicit setting, the stored value is returned as is.
            If Not Me.grid Is Nothing AndAlso _
               Not Me.grid.DesignMode AndAlso _
               Me._scrollbars = Scrollbars.Automatic Then
                Dim dropDown As UltraDropDownBase = TryCast(Me.grid, UltraDropDownBase)
                ' A drop-down decides for itself which bars it needs. For example, horizontal
                ' only gives Horizontal, and neither gives None. Other grid types fall through
                ' to Automatic.
                If Not dropDown Is Nothing Then
                    Dim hScrollBar As Boolean = dropDown.IncludeHorizontalScrollbar
                    Dim vScrollBar As Boolean = dropDown.IncludeVerticalScrollbar

                    If hScrollBar Then
                        If vScrollBar Then
                            Return Scrollbars.Both
                        Else
                            Return Scrollbars.Horizontal
                        End If
                    Else
                        If vScrollBar Then
                            Return Scrollbars.Vertical
                        Else
                            Return Scrollbars.None
                        End If
                    End If
                End If
            End If

            Return Me._scrollbars
        End Get
    End Property

#End Region ' ScrollbarsResolved

#Region "ScrollStyle"

    ''' <summary>
    ''' Controls how the UltraGrid responds with respect to the display of records during keyboard scrolling and scrolling with the scrollbar thumb.
    ''' </summary>
    ''' <remarks>
    ''' <para class="body">The <b>ScrollStyle</b> property is used to determine how the UltraGrid responds during keyboard scrolling and scrolling using the scrollbar thumb. </para>
    ''' </remarks>
    <LocalizedCategory("LC_Behavior"), _
    LocalizedDescription("LD_UltraGridLayout_P_ScrollStyle")> _
    Public Property ScrollStyle() As ScrollStyle
        Get
            Return Me._scrollStyle
        End Get
        Set(ByVal Value As ScrollStyle)
            ' This setter has no enum check and no equality check, so every assignment raises
            ' a notification, even one that repeats the current value.
            Me._scrollStyle = Value
            MyBase.NotifyPropChange(PropertyIds.ScrollStyle)
        End Set
    End Property

    Protected Function ShouldSerializeScrollStyle() As Boolean
        ' Deferred is the default, shared with ResetScrollStyle.
        Return (ScrollStyle.Deferred <> Me._scrollStyle)
    End Function

    Public Sub ResetScrollStyle()
        Me.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Deferred
    End Sub

#End Region ' ScrollStyle Property

#Region " ScrollBounds Property "

    <LocalizedDescription("LDR_UltraGridLayout_P_ScrollBounds"), _
    LocalizedCategory("LC_Behavior")> _
    Public Property ScrollBounds() As ScrollBounds
        Get
            Return Me._scrollBounds
        End Get
        Set(ByVal value As ScrollBounds)
            ' Enum validation only runs when the value changes. An undefined value throws
            ' InvalidEnumArgumentException, which carries the offending integer.
            If Me._scrollBounds <> value Then
                If Not System.Enum.IsDefined(GetType(ScrollBounds), value) Then
                    Throw New System.ComponentModel.InvalidEnumArgumentException("ScrollBounds", CInt(value), GetType(ScrollBounds))
                End If

                Me._scrollBounds = value

                ' The grand verify version is bumped before the element is dirtied, so the
                ' redraw re-verifies with the new bounds. The grid element is not touched once
                ' the layout is disposed.
                Me.BumpGrandVerifyVersion()
                If Not MyBase.Disposed Then
                    Me.DirtyGridElement(True)
                End If

                MyBase.NotifyPropChange(PropertyIds.ScrollBounds)
            End If
        End Set
    End Property

    Protected Function ShouldSerializeScrollBounds() As Boolean
        ' ScrollToLastItem is the default, shared with ResetScrollBounds.
        Return (ScrollBounds.ScrollToLastItem <> Me._scrollBounds)
    End Function

    Public Sub ResetScrollBounds()
        Me.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem
    End Sub

#End Region ' ScrollBounds Property

    Friend Sub EnsureScrollRegionsFilled()
        ' Does nothing until the row scroll regions collection exists. Otherwise each region
        ' is asked to fill itself in index order.
        If Not Me.rowScrollRegions Is Nothing Then
            For i As Integer = 0 To Me.rowScrollRegions.Count - 1
                Me.rowScrollRegions(i).EnsureScrollRegionFilled()
            Next
        End If
    End Sub

#Region "SplitterBar Appearances"
    ''' <summary>
    ''' Determines the appearance settings the multiband row splitter bar when the user hovers the mouse over the row area
    ''' </summary>
    ''' <remarks>
    ''' <para class="body">See AppearanceBase for more properties</para>
    ''' </remarks>
    <LocalizedCategory("LC_Appearance"), _
    LocalizedDescription("LDR_UltraGridLayout_P_SplitterBarHorizontalAppearance"), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property SplitterBarHorizontalAppearance() As AppearanceBase
        Get
            Return Me.GetAppearance(LayoutAppearanceIndex.SplitterBarHorizontalAppearance)
        End Get
        Set(ByVal Value As AppearanceBase)
            Me.SetAppearance(LayoutAppearanceIndex.SplitterBarHorizontalAppearance, Value)
        End Set
    End Property

    Protected Function ShouldSerializeSplitterBarHorizontalAppearance() As Boolean
        Return Me.ShouldSerializeAppearance(LayoutAppearanceIndex.SplitterBarHorizontalAppearance)
    End Function


    Public Sub ResetSplitterBarHorizontalAppearance()
        Me.ResetAppearance(LayoutAppearanceIndex.SplitterBarHorizontalAppearance)
    End Sub

    ''' <summary>
    ''' Determines the appearance settings the multiband column splitter bar  when the user hovers the mouse over the column area
    ''' </summary>
    ''' <remarks>
    ''' <para class="body">See AppearanceBase for more properties</para>
    ''' </remarks>
    <LocalizedCategory("LC_Appearance"), _
    LocalizedDescription("LDR_UltraGridLayout_P_SplitterBarVerticalAppearance"), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property SplitterBarVerticalAppearance() As AppearanceBase
        Get
            Return Me.GetAppearance(LayoutAppearanceIndex.SplitterBarVerticalAppearance)
        End Get
        Set(ByVal Value As AppearanceBase)
            Me.SetAppearance(LayoutAppearanceIndex.SplitterBarVerticalAppearance, Value)
        End Set
    End Property

    Protected Function ShouldSerializeSplitterBarVerticalAppearance() As Boolean
        Return Me.ShouldSerializeAppearance(LayoutAppearanceIndex.SplitterBarVerticalAppearance)
    End Function

    Public Sub ResetSplitterBarVerticalAppearance()
        Me.ResetAppearance(LayoutAppearanceIndex.SplitterBarVerticalAppearance)
    End Sub

#End Region ' SplitterBar Appearances

#Region "Scrollbars"

    ''' <summary>
    ''' Determines whether and where scrollbars can be shown in the UltraGrid.
    ''' </summary>
    ''' <remarks>
    ''' <para class="body">The <b>Scrollbars</b> property is used to determine whether the vertical and horizontal scrollbars are displayed.  These scrollbars, when present, are visible only when needed.</para>
    ''' </remarks>
    <LocalizedDescription("LD_UltraGridLayout_P_Scrollbars"), _
    LocalizedCategory("LC_Behavior")> _
    Public Property Scrollbars() As Scrollbars
        Get
            Return Me._scrollbars
        End Get
        Set(ByVal Value As Scrollbars)

            If Value <> Me._scrollbars Then
                If Not System.Enum.IsDefined(GetType(Scrollbars), CType(Value, System.Enum)) Then
                    Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_171"))
                End If

                Me._scrollbars = Value

                MyBase.NotifyPropChange(PropertyIds.Scrollbars, Nothing)
            End If
        End Set
    End Property

    Protected Function ShouldSerializeScrollbars() As Boolean
        ' Automatic is the default. Only Automatic is resolved further by ScrollbarsResolved.
        Return Not (Me._scrollbars = Scrollbars.Automatic)
    End Function

    Public Sub ResetScrollbars()
        Me.Scrollbars = Scrollbars.Automatic
    End Sub

#End Region 'Scrollbars

#Region "ViewStyle"
    ''' <summary>
    ''' Drops the cached view style implementation so it is rebuilt from the current ViewStyle
    ''' and ViewStyleBand. It also bumps every band's group-by hierarchy version and the grand
    ''' verify version, then raises a ViewStyle notification. Both view-style setters depend on
    ''' this.
    ''' </summary>
    Protected Sub ClearViewStyle()
        Dim i As Integer


        Me._viewStyleImpl = Nothing


        ' Bump group by hierarchy version so any cached groups
        ' collection is invalidated.
        '
        If Not Me._bands Is Nothing Then
            For i = 0 To Me._bands.Count - 1
                Me._bands(i).BumpGroupByHierarchyVersion()
            Next
        End If

        Me.BumpGrandVerifyVersion()
        MyBase.NotifyPropChange(PropertyIds.ViewStyle)
    End Sub


    ''' <summary>
    ''' Determines how the UltraGrid will display the data from the underlying data source.
    ''' </summary>
    <LocalizedDescription("LD_UltraGridLayout_P_ViewStyle"), _
    LocalizedCategory("LC_Display")> _
    Public Property ViewStyle() As ViewStyle
        Get
            Return Me._viewStyle
        End Get
        Set(ByVal Value As ViewStyle)

            If Value <> Me._viewStyle Then
                If Not System.Enum.IsDefined(GetType(ViewStyle), CType(Value, System.Enum)) Then
                    Throw New ArgumentException(SR.GetString("LE_ArgumentException_172"))
                End If

                Me.BumpGrandVerifyVersion()

                Dim grid As UltraGrid = TryCast(Me.grid, UltraGrid)

                ' With no UltraGrid attached (no grid, or a drop-down) the value is only
                ' stored. ClearViewStyle is not called, so no cached view style is dropped and
                ' no change notification is raised here.
                If grid Is Nothing Then
                    Me._viewStyle = Value
                Else
                    ' Changing the view style while InitializeRow is being raised throws,
                    ' because the rows being initialized belong to the current view style.
                    If grid.EventManager.InProgress(GridEventIds.InitializeRow) Then
                        ' The view style can't be set in the initialize row event.
                        Throw New NotSupportedException(SR.GetString("LE_NotSupportedException_173"))
                    End If

                    ' Switching to SingleBand while a child row is active first moves
                    ' activation to that row's band-0 ancestor, because only band 0 is shown
                    ' in that style. If the grid then reports an active row that is neither
                    ' that ancestor nor Nothing, the activation did not take, and the setter
                    ' returns leaving the view style unchanged.
                    If Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand = Value Then
                        Dim row As UltraGridRow = Me.ActiveRow

                        If Not row Is Nothing AndAlso Not row.ParentRow Is Nothing Then
                            Dim row2 As UltraGridRow = Me.ActiveRow.GetBand_0_Row()

                            ' Get the active row from the grid instead of this layout object.
                            ' 
                            Me.grid.ActiveRow = row2

                            If row2 IsNot Me.grid.ActiveRow AndAlso Not Me.grid.ActiveRow Is Nothing Then
                                ' The verify version was already bumped above, so an aborted
                                ' change still forces a re-verify.
                                Return
                            End If

                        End If
                    End If

                    ' The value must be stored before ClearViewStyle, so that any view style
                    ' built after the cache is cleared sees the new value.
                    Me._viewStyle = Value

                    Me.ClearViewStyle()

                End If
            End If
        End Set
    End Property

    Protected Function ShouldSerializeViewStyle() As Boolean
        ' MultiBand is the default, so ResetViewStyle and this check must agree on it.
        Return Not (Me._viewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.MultiBand)
    End Function

    Public Sub ResetViewStyle()
        ' Goes through the ViewStyle setter, so the cached view style is cleared and a
        ' change notification is raised as for any other assignment.
        Me.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.MultiBand
    End Sub
#End Region 'ViewStyle

#Region "ViewStyleBand"

    ''' <summary>
    ''' Returns or sets a value that determines if the bands display records horizontally.
    ''' </summary>
    ''' <remarks>
    ''' <b>ViewStyleBand</b> is a UltraGridLayout level property.
    ''' </remarks>
    <LocalizedCategory("LC_Display"), _
    LocalizedDescription("LD_UltraGridLayout_P_ViewStyleBand")> _
    Public Property ViewStyleBand() As ViewStyleBand
        Get
            Return Me._viewStyleBand
        End Get
        Set(ByVal Value As ViewStyleBand)

            If Value <> Me._viewStyleBand Then
                If Not System.Enum.IsDefined(GetType(ViewStyleBand), CType(Value, System.Enum)) Then
                    Throw New ArgumentException(SR.GetString("LE_NotSupportedException_175"))
                End If

                Dim grid As UltraGrid = TryCast(Me.grid, UltraGrid)

                If Not grid Is Nothing Then
                    ' The view style can't be set in the initialize row event.
                    If grid.EventManager.InProgress(GridEventIds.InitializeRow) Then
                        Throw New NotSupportedException(SR.GetString("LE_NotSupportedException_173"))
                    End If
                End If

                Me._viewStyleBand = Value

                ' ClearViewStyle already raises a ViewStyle notification, so listeners receive
                ' ViewStyle and then ViewStyleBand for one change.
                Me.ClearViewStyle()

                MyBase.NotifyPropChange(PropertyIds.ViewStyleBand)


            End If
        End Set
    End Property

    Friend ReadOnly Property BandCardViewVersion() As Integer
        Get
            Return Me._bandCardViewVersion
        End Get
    End Property

    ''' <summary>
    ''' Each call increments the counter. The getter only reports the current count.
    ''' </summary>
    Friend Sub BumpBandCardViewVersion()
        Me._bandCardViewVersion += 1
    End Sub

    Protected Function ShouldSerializeViewStyleBand() As Boolean
        ' Vertical is the default, shared with ResetViewStyleBand.
        Return Not (Me._viewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.Vertical)
    End Function

    Public Sub ResetViewStyleBand()
        Me.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.Vertical
    End Sub


#End Region 'ViewStyleBand

#Region "AllowAddNewDefault"
    ''' <summary>
    ''' This is used to resolve the default property determined 
    ''' in this order:
    '''     Grid Override
    '''     Defaults
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    Browsable(False)> _
    Friend ReadOnly Property AllowAddNewDefault() As AllowAddNew
        Get
            ' Each *Default property follows the same rule. The override's value is used only
            ' when its ShouldSerialize reports an explicit non-default setting. Otherwise the
            ' layout's built-in default applies, here Yes.
            If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeAllowAddNew Then
                Return CType(Me.overrideObj.AllowAddNew, Infragistics.Win.UltraWinGrid.AllowAddNew)
            End If

            Return Infragistics.Win.UltraWinGrid.AllowAddNew.Yes
        End Get
    End Property

#End Region 'AllowAddNewDefault

#Region "AllowColMovingDefault"
    ''' <summary>
    ''' This is used to resolve the default property determined 
    ''' in this order:
    '''     Layout Override
    '''     Defaults
    ''' </summary>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Friend ReadOnly Property AllowColMovingDefault() As AllowColMoving
        Get

            If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeAllowColMoving Then

                Return CType(overrideObj.AllowColMoving, AllowColMoving)
            End If

            Return Infragistics.Win.UltraWinGrid.AllowColMoving.WithinBand
        End Get
    End Property
#End Region 'AllowColMovingDefault 

#Region "AllowColSizingDefault"
    ''' <summary>
    ''' This is used to resolve the default property determined 
    ''' in this order:
    '''     Layout Override
    '''     Defaults
    ''' </summary>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
     Friend ReadOnly Property AllowColSizingDefault() As AllowColSizing
        Get
            If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeAllowColSizing Then

                Return CType(overrideObj.AllowColSizing, AllowColSizing)
            End If

            Return Infragistics.Win.UltraWinGrid.AllowColSizing.Synchronized
        End Get
    End Property

#End Region 'AllowColSizingDefault

#Region "ColumnAutoSizeModeDefault "

    Friend ReadOnly Property ColumnAutoSizeModeDefault() As ColumnAutoSizeMode
        Get
            If Me.HasOverride AndAlso Me.Override.ShouldSerializeColumnAutoSizeMode Then
                Return Me.Override.ColumnAutoSizeMode
            End If

            Return ColumnAutoSizeMode.VisibleRows
        End Get
    End Property

#End Region ' ColumnAutoSizeModeDefault

#Region "AllowColSwappingDefault"
    ''' <summary>
    ''' This is used to resolve the default property determined 
    ''' in this order:
    '''     Layout Override
    '''     Defaults
    ''' </summary>
    <Browsable(False), _
    DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Friend ReadOnly Property AllowColSwappingDefault() As AllowColSwapping
        Get
            If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeAllowColSwapping Then

                Return CType(overrideObj.AllowColSwapping, AllowColSwapping)
            End If

            Return Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        End Get
    End Property

#End Region 'AllowColSwappingDefault

#Region "AllowDeleteDefault"
    ''' <summary>
    ''' This is used to resolve the default property determined 
    ''' in this order:
    '''     Layout Override
    '''     Defaults
    ''' </summary>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Friend ReadOnly Property AllowDeleteDefault() As DefaultableBoolean
        Get
            If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeAllowDelete Then
                Return CType(overrideObj.AllowDelete, DefaultableBoolean)
            End If

            Return DefaultableBoolean.True

        End Get
    End Property

#End Region 'AllowDeleteDefault

#Region "AllowGroupMovingDefault"
    ''' <summary>
    ''' This is used to resolve the default property determined 
    ''' in this order:
    '''     Layout Override
    '''     Defaults
    ''' </summary>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Friend ReadOnly Property AllowGroupMovingDefault() As AllowGroupMoving
        Get
            If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeAllowGroupMoving Then

                Return CType(overrideObj.AllowGroupMoving, AllowGroupMoving)
            End If

            Return Infragistics.Win.UltraWinGrid.AllowGroupMoving.WithinBand

        End Get
    End Property

#End Region 'AllowGroupMovingDefault

#Region "AllowGroupSwappingDefault"
    ''' <summary>
    ''' This is used to resolve the default property determined 
    ''' in this order:
    '''     Layout Override
    '''     Defaults
    ''' </summary>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Friend ReadOnly Property AllowGroupSwappingDefault() As AllowGroupSwapping

        Get
            If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeAllowGroupSwapping Then

                Return CType(overrideObj.AllowGroupSwapping, AllowGroupSwapping)
            End If

            Return Infragistics.Win.UltraWinGrid.AllowGroupSwapping.NotAllowed

        End Get
    End Property

#End Region 'AllowGroupSwappingDefault

#Region "AllowGroupByDefault"
    ''' <summary>
    ''' This is used to resolve the default property determined 
    ''' in this order:
    '''     Layout Override
    '''     Defaults
    ''' </summary>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Friend ReadOnly Property AllowGroupByDefault() As DefaultableBoolean
        Get
            If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeAllowGroupBy Then

                Return CType(overrideObj.AllowGroupBy, DefaultableBoolean)
            End If

            Return DefaultableBoolean.True
        End Get
    End Property

#End Region ' AllowGroupByDefault

#Region "RowFilterModeDefault"
    ''' <summary>
    ''' Determines the filtering scope for filtering related operations on 
    ''' custom row filter, row filter action and allow row filtering.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    Browsable(False)> _
   Friend ReadOnly Property RowFilterModeDefault() As RowFilterMode
        Get

            ' When the FixedHeaders is set to true, force the row filter mode
            ' always to be RowFilterMode.AllRowsInBand because the filter row
            ' utilizes the row selctor area and the filters need to cover all
            ' the rows in the band.
            ' 
            If Not Me.ViewStyleImpl Is Nothing AndAlso Me.ViewStyleImpl.HasFixedHeaders Then
                Return RowFilterMode.AllRowsInBand
            End If

            If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeRowFilterMode Then

                Return overrideObj.RowFilterMode
            End If

            Return RowFilterMode.SiblingRowsOnly

        End Get
    End Property

#End Region 'RowFilterModeDefault

#Region "AllowRowFilteringDefault"
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Friend ReadOnly Property AllowRowFilteringDefault() As DefaultableBoolean
        Get


            If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeAllowRowFiltering Then

                Return overrideObj.AllowRowFiltering
            End If

            Return DefaultableBoolean.False

        End Get
    End Property

#End Region 'AllowRowFilteringDefault

#Region " RowFilterActionDefault "

    Friend ReadOnly Property RowFilterActionDefault() As RowFilterAction
        Get
            If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeRowFilterAction Then
                Return Me.overrideObj.RowFilterAction
            End If

            Return RowFilterAction.HideFilteredOutRows
        End Get
    End Property

#End Region ' RowFilterActionDefault

#Region "AllowRowSummariesDefault"

    Friend ReadOnly Property AllowRowSummariesDefault() As AllowRowSummaries
        Get
            If Me.HasOverride AndAlso Me.Override.ShouldSerializeAllowRowSummaries Then
                Return Me.Override.AllowRowSummaries
            End If

            Return AllowRowSummaries.False
        End Get
    End Property

#End Region 'AllowRowSummariesDefault

#Region "SummaryFooterCaptionVisibleDefault"

    Friend ReadOnly Property SummaryFooterCaptionVisibleDefault() As Boolean
        Get

            ' Captions are hidden only when the override explicitly sets False. Unset, Default
            ' and True all resolve to visible.
            If Not Me.HasOverride OrElse _
                Not Me.Override.ShouldSerializeSummaryFooterCaptionVisible OrElse _
                DefaultableBoolean.False <> Me.Override.SummaryFooterCaptionVisible Then
                Return True
            End If

            Return False
        End Get
    End Property

#End Region 'SummaryFooterCaptionVisibleDefault

#Region " GroupByColumnsHiddenDefault "

    ''' <summary>
    ''' band is dereferenced whenever the override does not set GroupByColumnsHidden, so it must
    ''' not be Nothing in that case. Row-layout bands keep group-by columns visible, and other
    ''' bands hide them.
    ''' </summary>
    Friend Function GetGroupByColumnsHiddenDefault(ByVal band As UltraGridBand) As DefaultableBoolean
        If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeGroupByColumnsHidden Then
            Return overrideObj.GroupByColumnsHidden
        ElseIf band.UseRowLayoutResolved Then
            Return DefaultableBoolean.False
        Else
            Return DefaultableBoolean.True
        End If

    End Function

#End Region ' GroupByColumnsHiddenDefault

#Region " GroupByRowPaddingDefault "

    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Friend ReadOnly Property GroupByRowPaddingDefault() As Integer
        Get
            If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeGroupByRowPadding Then
                Return Me.overrideObj.GroupByRowPadding
            End If

            ' One pixel of padding unless the override sets it.
            Return 1
        End Get
    End Property

#End Region ' GroupByRowPaddingDefault

#Region " ClearGroupByColumns "


    ''' <summary>
    ''' Clears all the group by columns.
    ''' </summary>
    Public Sub ClearGroupByColumns()
        ' Returns quietly when there are no bands. Otherwise group-by columns are cleared band
        ' by band.
        If Nothing Is Me.Bands Then Return
        For i As Integer = 0 To Me.Bands.Count - 1
            Me.Bands(i).ClearGroupByColumns()
        Next
    End Sub

#End Region ' ClearGroupByColumns

#Region " GroupByRowDescriptionMaskDefault "

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    Browsable(False)> _
    Friend ReadOnly Property GroupByRowDescriptionMaskDefault() As String
        Get
            If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeGroupByRowDescriptionMask Then
                Return Me.overrideObj.GroupByRowDescriptionMask
            End If

            ' With no override mask, the default mask comes from the localized resources, so
            ' its text depends on the current culture.
            Return SR.GetString("LDR_Layout_mask")
        End Get
    End Property

#End Region ' GroupByRowDescriptionMaskDefault

#Region "AllowUpdateDefault"
    ''' <summary>
    ''' This is used to resolve the default property determined 
    ''' in this order:
    '''     Layout Override
    '''     Defaults
    ''' </summary>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Friend ReadOnly Property AllowUpdateDefault() As DefaultableBoolean
        Get
            If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeAllowUpdate Then

                Return CType(overrideObj.AllowUpdate, DefaultableBoolean)
            End If
            Return DefaultableBoolean.True
        End Get
    End Property
#End Region 'AllowUpdateDefault 

#Region "BorderStyleRowDefault"
    ''' <summary>
    ''' This is used to resolve the default property determined 
    ''' in this order:
    '''     Layout Override
    '''     Defaults
    ''' </summary>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Friend ReadOnly Property BorderStyleRowDefault() As UIElementBorderStyle
        Get
            If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeBorderStyleRow Then

                Return CType(overrideObj.BorderStyleRow, UIElementBorderStyle)
            End If
            Return UIElementBorderStyle.Solid
        End Get
    End Property
#End Region 'BorderStyleRowDefault 

#Region "BorderStyleSummaryFooterDefault"
    ''' <summary>
    ''' This is used to resolve the default property determined 
    ''' in this order:
    '''     Layout Override
    '''     Defaults
    ''' </summary>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Friend ReadOnly Property BorderStyleSummaryFooterDefault() As UIElementBorderStyle
        Get
            If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeBorderStyleSummaryFooter Then

                Return CType(overrideObj.BorderStyleSummaryFooter, UIElementBorderStyle)
            End If
            Return UIElementBorderStyle.Solid
        End Get
    End Property
#End Region 'BorderStyleSummaryFooterDefault 

#Region "BorderStyleSummaryValueDefault"
    ''' <summary>
    ''' This is used to resolve the default property determined 
    ''' in this order:
    '''     Layout Override
    '''     Defaults
    ''' </summary>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Friend ReadOnly Property BorderStyleSummaryValueDefault() As UIElementBorderStyle
        Get
            If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeBorderStyleSummaryValue Then

                Return CType(overrideObj.BorderStyleSummaryValue, UIElementBorderStyle)
            End If
            Return UIElementBorderStyle.Solid
        End Get
    End Property
#End Region 'BorderStyleSummaryValueDefault 

#Region "BorderStyleSummaryFooterCaptionDefault"
    ''' <summary>
    ''' This is used to resolve the default property determined 
    ''' in this order:
    '''     Layout Override
    '''     Defaults
    ''' </summary>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Friend ReadOnly Property BorderStyleSummaryFooterCaptionDefault() As UIElementBorderStyle
        Get
            If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeBorderStyleSummaryFooterCaption Then

                Return CType(overrideObj.BorderStyleSummaryFooterCaption, UIElementBorderStyle)
            End If
            ' With no override, this follows the summary value border style, not a fixed
            ' default, so changing that style changes caption borders too.
            Return Me.BorderStyleSummaryValueDefault
        End Get
    End Property
#End Region 'BorderStyleSummaryFooterCaptionDefault 

#Region "BorderStyleCellDefault"
    ''' <summary>
    ''' This is used to resolve the default property determined 
    ''' in this order:
    '''     Layout Override
    '''     Defaults
    ''' </summary>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Friend Function GetBorderStyleCellDefault(ByVal band As UltraGridBand) As UIElementBorderStyle

        ' An explicit override wins even for card-view bands. Without one, cards get no cell
        ' borders. band may be Nothing, which gives Solid.
        If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeBorderStyleCell Then

            Return CType(Me.overrideObj.BorderStyleCell, UIElementBorderStyle)
        End If

        If Not band Is Nothing AndAlso band.CardView Then
            Return UIElementBorderStyle.None
        End If

        Return UIElementBorderStyle.Solid
    End Function
#End Region 'BorderStyleCellDefault 

#Region "BorderStyleCardAreaDefault"
    ''' <summary>
    ''' This is used to resolve the default property determined 
    ''' in this order:
    '''     Layout Override
    '''     Defaults
    ''' </summary>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Friend ReadOnly Property BorderStyleCardAreaDefault() As UIElementBorderStyle
        Get
            If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeBorderStyleCardArea Then

                Return CType(overrideObj.BorderStyleCardArea, UIElementBorderStyle)
            End If
            Return UIElementBorderStyle.None
        End Get
    End Property
#End Region 'BorderStyleCardAreaDefault 

#Region "BorderStyleHeaderDefault"
    ''' <summary>
    ''' This is used to resolve the default property determined 
    ''' in this order:
    '''     Layout Override
    '''     Defaults
    ''' </summary>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Friend ReadOnly Property BorderStyleHeaderDefault() As UIElementBorderStyle
        Get
            If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeBorderStyleHeader Then

                Return CType(overrideObj.BorderStyleHeader, UIElementBorderStyle)
            End If
            Return UIElementBorderStyle.RaisedSoft
        End Get
    End Property

#End Region 'BorderStyleHeaderDefault

#Region "CellClickActionDefault"
    ''' <summary>
    ''' This is used to resolve the default property determined 
    ''' in this order:
    '''     Layout Override
    '''     Defaults
    ''' </summary>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Friend ReadOnly Property CellClickActionDefault() As CellClickAction
        Get
            If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeCellClickAction Then

                Return CType(overrideObj.CellClickAction, CellClickAction)
            End If
            Return CellClickAction.Edit
        End Get
    End Property

#End Region 'CellClickActionDefault

#Region "CellMultiLineDefault"
    ''' <summary>
    ''' This is used to resolve the default property determined 
    ''' in this order:
    '''     Layout Override
    '''     Defaults
    ''' </summary>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Friend ReadOnly Property CellMultiLineDefault() As DefaultableBoolean
        Get
            If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeCellMultiLine Then

                Return CType(overrideObj.CellMultiLine, DefaultableBoolean)
            End If
            Return DefaultableBoolean.False

        End Get
    End Property
#End Region 'CellMultiLineDefault

End Class 'UltraGridLayout
#End Region ' Class UltraGridLayout
