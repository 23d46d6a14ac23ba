Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports Infragistics.Win.UltraWinGrid.ClipboardUtils
Imports Infragistics.Shared.Serialization
Imports Infragistics.Shared
Imports Infragistics.Win
Imports System.Runtime.Serialization

Partial Public Class UltraGridBand
    Inherits Infragistics.Shared.KeyedSubObjectBase
    Implements ISelectionStrategyProvider, System.Runtime.Serialization.ISerializable

#Region "Public Properties"
    ''' <summary>
    ''' Returns or sets a value indicating if group headers are visible for the band.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">Setting the <b>GroupHeadersVisible</b> property to a True value causes the group headers to be displayed when the band is set to display a header. Setting the property to a False value suppresses the display of the group headers. </p>
    ''' </remarks>
    <LocalizedCategory("LC_Display"), LocalizedDescription("LD_UltraGridBand_P_GroupHeadersVisible")> _
    Public Property GroupHeadersVisible() As Boolean
        Get
            Return Me._groupHeadersVisible
        End Get
        Set(ByVal Value As Boolean)
            If Me._groupHeadersVisible <> Value Then
                Me._groupHeadersVisible = Value
                Me.NotifyPropChange(PropertyIds.GroupHeadersVisible)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The default is True, so only a False value is written out.
    ''' </summary>
    Protected Function ShouldSerializeGroupHeadersVisible() As Boolean
        Return Not Me._groupHeadersVisible
    End Function

    ''' <summary>
    ''' Resets the GroupHeadersVisible to its default value.
    ''' </summary>
    Public Sub ResetGroupHeadersVisible()
        Me.GroupHeadersVisible = True
    End Sub

    ''' <summary>
    ''' Returns or sets a value indicating if column headers are visible for the band.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">Setting the <b>HeaderVisible</b> property to False will cause the column headers to be hidden for the current band. Setting the <b>HeaderVisible</b> property to True will cause the column headers to be displayed for the current band.</p>
    ''' </remarks>
    <LocalizedCategory("LC_Display"), LocalizedDescription("LD_UltraGridBand_P_HeaderVisible")> _
    Public Property HeaderVisible() As Boolean
        Get
            Return Me._headerVisible
        End Get
        Set(ByVal Value As Boolean)
            If Me._headerVisible <> Value Then
                Me._headerVisible = Value
                Me.NotifyPropChange(PropertyIds.HeaderVisible)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The default is False, so only a True value is written out.
    ''' </summary>
    Protected Function ShouldSerializeHeaderVisible() As Boolean
        Return Me._headerVisible
    End Function

    ''' <summary>
    ''' Resets the <b>HeaderVisible</b> property to its default state. (<b>False</b>)
    ''' </summary>
    Public Sub ResetHeaderVisible()
        Me.HeaderVisible = False
    End Sub

    ''' <summary>
    ''' Returns or sets a value indicating if the band is visible.
    ''' </summary>
    ''' <remarks>Setting the <B>Hidden</B> property to True will cause the current band not to have any rows/cells associated with it visible in the UltraGrid. </remarks>
    <LocalizedDescription("LD_UltraGridBand_P_Hidden"), LocalizedCategory("LC_Display")> _
    Public Property Hidden() As Boolean
        Get
            Return Me._hidden
        End Get
        Set(ByVal Value As Boolean)
            If Me._hidden <> Value Then
                Me._hidden = Value

                Me.NotifyPropChange(PropertyIds.Hidden, Nothing)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Resets the <b>Hidden</b> property to its default state. (<b>False</b>)
    ''' </summary>
    Public Sub ResetHidden()
        Me.Hidden = False
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public ReadOnly Property HiddenResolved() As Boolean
        Get
            ' In a single-band view style, Bands(0) is the only band shown, whatever its
            ' Hidden value.
            If Not Me.Layout.ViewStyleImpl.IsMultiBandDisplay Then
                ' In single band display, hide all the bands except 0th band.
                '
                Return Me.Layout.Bands(0) IsNot Me
            End If

            If Me.Hidden Then
                Return True
            End If

            ' A band under a card-view parent is always hidden. Otherwise a hidden ancestor
            ' hides this band too.
            If Not Nothing Is Me._parentBand Then
                If Me._parentBand.CardView Then
                    Return True
                End If

                Return Me._parentBand.HiddenResolved
            End If

            Return False
        End Get
    End Property

    ''' <summary>
    ''' Returns the numeric index of the UltraGridBand in the UltraGridLayout.Bands collection from which it was obtained. (Read Only)
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), MergablePropertyAttribute(False), LocalizedDescription("LD_UltraGridBand_P_Index")> _
    Public ReadOnly Property Index() As Integer
        Get
            Return Me._layout.Bands.IndexOf(Me)
        End Get
    End Property

    ''' <summary>
    ''' Returns or sets the number of levels the UltraGrid displays at one time when GroupByBox is present and a group-by operation occurs.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">Setting the value of this property equal to or greater than 2 will result in the UltraGrid splitting the RowScrollRegion into two or more regions. This allows multiple displays of the ColScrollRegions <B>Column</B> objects for any selected band when a group-by operation is performed. Only those columns that belong to the same band will be displayed in a RowScrollRegion other than the original.</p>
    ''' </remarks>
    <LocalizedCategory("LC_Display"), LocalizedDescription("LD_UltraGridBand_P_LevelCount")> _
    Public Property LevelCount() As Integer
        Get
            Return Me._levelCount
        End Get
        Set(ByVal Value As Integer)

            If Me._levelCount <> Value Then
                ' The 1 to 50 range is checked only when the value actually changes. Assigning
                ' the current value never throws.
                If Value <= 0 OrElse Value > 50 Then
                    Throw New ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_13"))
                End If

                Me._levelCount = Value
                Me.NotifyPropChange(PropertyIds.LevelCount)
            End If
        End Set
    End Property

    Protected Function ShouldSerializeLevelCount() As Boolean
        ' The default is 1, so only other counts are written out.
        Return 1 <> Me._levelCount
    End Function

    ''' <summary>
    ''' Resets the LevelCount property to its default value.
    ''' </summary>
    Public Sub ResetLevelCount()
        Me.LevelCount = 1
    End Sub

    ''' <summary>
    ''' Fields where the value is displayed as a scroll tip.
    ''' </summary>
    <LocalizedCategory("LC_Behavior"), LocalizedDescription("LD_UltraGridBand_P_ScrollTipField")> _
    Public Property ScrollTipField() As String
        Get
            Return Me._scrollTipField
        End Get

        Set(ByVal Value As String)

            ' String.Equals treats Nothing and "" as different. Changing between them still
            ' raises a notification, yet neither value is serialized.
            If Not String.Equals(Me._scrollTipField, Value) Then
                Me._scrollTipField = Value

                Me.NotifyPropChange(PropertyIds.ScrollTipField)
            End If
        End Set
    End Property

    Protected Function ShouldSerializeScrollTipField() As Boolean
        Return Not Me._scrollTipField Is Nothing AndAlso _
            Me._scrollTipField.Length > 0
    End Function

    ''' <summary>
    ''' Resets the <b>ScrollTipField</b> property to its default state. (<b>Nothing</b>)
    ''' </summary>
    Public Sub ResetScrollTipField()
        Me.ScrollTipField = Nothing
    End Sub

#End Region 'Public Properties

#Region "Private Methods"

    ' Merges in the appearance at the specified index of the band's override.
    '
    Friend Sub MergeOverrideAppearances( _
        ByRef appData As AppearanceData, ByRef context As ResolveAppearanceContext, _
        ByVal index As UltraGridOverride.OverrideAppearanceIndex _
    )
        ' No merge takes place when the band has no override or the override has no appearance
        ' at this index. The layout still resolves the property afterwards.
        If Me.HasOverride AndAlso Me.overrideObj.HasAppearance(index) Then
            Dim app As AppearanceBase = _
                Me.overrideObj.GetAppearance(index)

            If Nothing IsNot app Then
                app.MergeData(appData, context.UnresolvedProps)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Branch order sets priority. A row selector, row preview, in-edit cell, active cell,
    ''' active row and selected state are each checked before any type-based appearance. An
    ''' object matching an earlier branch never receives a later branch's appearance.
    ''' </summary>
    Friend Sub ResolveAppearance(ByRef appData As AppearanceData, ByRef context As ResolveAppearanceContext)

        ' Check for known object types first
        '
        If context.IsRowSelector Then

            Me.MergeOverrideAppearances(appData, context, UltraGridOverride.OverrideAppearanceIndex.RowSelector)

        ElseIf context.IsRowPreview Then

            Me.MergeOverrideAppearances(appData, context, UltraGridOverride.OverrideAppearanceIndex.RowPreview)

        ElseIf context.IsInEdit Then
            ' Appearance for the in-edit cell.
            '
            Me.MergeOverrideAppearances(appData, context, UltraGridOverride.OverrideAppearanceIndex.EditCell)
        ElseIf context.IsActiveCell Then
            Me.MergeOverrideAppearances(appData, context, UltraGridOverride.OverrideAppearanceIndex.ActiveCell)
            If context.IsActiveRow Then
                Me.MergeOverrideAppearances(appData, context, UltraGridOverride.OverrideAppearanceIndex.ActiveRow)
            End If
        ElseIf context.IsActiveRow Then
            ' An active card caption takes ActiveCardCaption instead of ActiveRow; the two are
            ' never merged together.
            If GetType(CardCaptionUIElement) Is context.ObjectType Then
                Me.MergeOverrideAppearances(appData, context, UltraGridOverride.OverrideAppearanceIndex.ActiveCardCaption)
            Else
                Me.MergeOverrideAppearances(appData, context, UltraGridOverride.OverrideAppearanceIndex.ActiveRow)
            End If

        ElseIf context.IsSelected Then ' selected appearance

            If GetType(CardCaptionUIElement) Is context.ObjectType Then
                Me.MergeOverrideAppearances(appData, context, UltraGridOverride.OverrideAppearanceIndex.SelectedCardCaption)
            Else
                ' A selected cell gets SelectedCell first and then SelectedRow. Other selected
                ' objects get only SelectedRow.
                If GetType(UltraGridCell) Is context.ObjectType Then
                    Me.MergeOverrideAppearances(appData, context, UltraGridOverride.OverrideAppearanceIndex.SelectedCell)
                End If

                Me.MergeOverrideAppearances(appData, context, UltraGridOverride.OverrideAppearanceIndex.SelectedRow)
            End If
        ElseIf context.IsGroupByColumn Then

            ' Appearance for group-by columns.
            '
            Me.MergeOverrideAppearances(appData, context, UltraGridOverride.OverrideAppearanceIndex.GroupByColumn)

        Else
            If context.IsGroupByColumnHeader Then

                Me.MergeOverrideAppearances(appData, context, UltraGridOverride.OverrideAppearanceIndex.GroupByColumnHeader)

            Else
                ' Resolve from the header, cell, row, card, and summary appearances.
                '
                If context.IsFixedHeader Then

                    Me.MergeOverrideAppearances(appData, context, UltraGridOverride.OverrideAppearanceIndex.FixedHeaderAppearance)

                ElseIf context.IsFixedColumn Then

                    Me.MergeOverrideAppearances(appData, context, UltraGridOverride.OverrideAppearanceIndex.FixedCellAppearance)

                ElseIf GetType(HeaderBase) Is context.ObjectType Then

                    Me.MergeOverrideAppearances(appData, context, UltraGridOverride.OverrideAppearanceIndex.Header)

                ElseIf GetType(UltraGridCell) Is context.ObjectType Then

                    Me.MergeOverrideAppearances(appData, context, UltraGridOverride.OverrideAppearanceIndex.Cell)

                    ' IsCellOnly stops the row appearance from being layered under the cell
                    ' appearance.
                    If Not context.IsCellOnly Then

                        If context.IsAlternate Then
                            Me.MergeOverrideAppearances(appData, context, UltraGridOverride.OverrideAppearanceIndex.RowAlternate)

                        Else
                            Me.MergeOverrideAppearances(appData, context, UltraGridOverride.OverrideAppearanceIndex.Row)
                        End If

                    End If
                ElseIf GetType(UltraGridRow) Is context.ObjectType Then

                    If context.IsAlternate Then
                        Me.MergeOverrideAppearances(appData, context, UltraGridOverride.OverrideAppearanceIndex.RowAlternate)
                    Else
                        Me.MergeOverrideAppearances(appData, context, UltraGridOverride.OverrideAppearanceIndex.Row)
                    End If

                ElseIf GetType(CardAreaUIElement) Is context.ObjectType Then

                    Me.MergeOverrideAppearances(appData, context, UltraGridOverride.OverrideAppearanceIndex.CardArea)

                ElseIf GetType(CardCaptionUIElement) Is context.ObjectType Then

                    Me.MergeOverrideAppearances(appData, context, UltraGridOverride.OverrideAppearanceIndex.CardCaption)

                ElseIf context.ObjectType Is GetType(SummaryFooterUIElement) Then

                    Me.MergeOverrideAppearances(appData, context, UltraGridOverride.OverrideAppearanceIndex.SummaryFooterAppearance)

                ElseIf context.ObjectType Is GetType(SummaryFooterCaptionUIElement) Then

                    Me.MergeOverrideAppearances(appData, context, UltraGridOverride.OverrideAppearanceIndex.SummaryFooterCaptionAppearance)

                ElseIf context.ObjectType Is GetType(SummaryValueUIElement) Then

                    Me.MergeOverrideAppearances(appData, context, UltraGridOverride.OverrideAppearanceIndex.SummaryValueAppearance)

                End If
            End If

        End If

        ' Only call the layout's ResolveAppearance if there are any properties
        ' that we still need to resolve. No sense in calling it otherwise!
        '
        If context.UnresolvedProps <> 0 Then
            Me._layout.ResolveAppearance(appData, context)
        End If
    End Sub

    '
    ' <summary>
    '    Invoked when any sub-object property has been changed. Allows the 
    '    derived class to take whatever action is required.
    ' </summary>
    ' <param name="propChange">Property change information. The Source property contains the object that actually fired 
    ' the notification. The Trigger property contains the object that cause 
    ' the Source object to fire the notification (if any).</param>
    ' 
    Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As Infragistics.Shared.PropChangeInfo)

        ' During construction or teardown there is no layout; the change is then dropped
        ' without notifying listeners.
        If Nothing Is Me._layout Then
            Return
        End If
        ' Every sub-object change bumps the grand verify version first, whatever its source.
        ' Each branch below exits, so only one source is handled per notification.
        Me._layout.BumpGrandVerifyVersion()

        Dim propId As PropertyIds

        ' Handle prop change notifications coming from sub objects
        '
        If propChange.Source Is Me.overrideObj Then

            If TypeOf propChange.PropId Is PropertyIds Then
                propId = DirectCast(propChange.PropId, PropertyIds)

                Select Case propId
                    ' Cell spacing and padding feed the minimum row height, so that cache must
                    ' be rebuilt.
                    Case PropertyIds.CellSpacing, _
                         PropertyIds.CellPadding
                        ' Clear the cached min row height if cell spacing 
                        ' or cell padding has changed.
                        '
                        Me.isMinRowHeightCached = False

                    ' The header appearance feeds the column, group and card label font caches
                    ' alike. All three are invalidated together.
                    Case PropertyIds.HeaderAppearance, _
                         PropertyIds.GroupByColumnHeaderAppearance

                        ' Clear the various font height caches.
                        '
                        Me.isColHdrFontHeightCached = False
                        Me.isGroupHdrFontHeightCached = False
                        Me.isCardLabelFontHeightCached = False

                        Me.isColumnCardFontCacheDirty = True

                    Case PropertyIds.CardCaptionAppearance, _
                         PropertyIds.ActiveCardCaptionAppearance, _
                         PropertyIds.SelectedCardCaptionAppearance

                        Me.isCardCaptionFontHeightCached = False

                End Select

            End If

            ' Call the OnOverrideChanged which will cause the grid elements to be re-verified.
            ' 
            _layout.OnOverrideChanged(propChange, Me)

            Me.NotifyPropChange(PropertyIds.Override, propChange)
            Exit Sub
        End If

        If propChange.Source Is Me.columns Then
            If TypeOf propChange.PropId Is PropertyIds Then
                propId = CType(propChange.PropId, PropertyIds)

                Select Case propId
                    Case PropertyIds.Add, PropertyIds.ClearUnbound, PropertyIds.Remove
                        ' Skip calling OnColumnsChanged while the layout is initializing
                        ' all its sub items.
                        '
                        If Not Me._layout.InitializingAllSubItems Then Me.OnColumnsChanged()

                        Me._layout.SynchronizedColListsDirty = True

                        If Not Me._layout.InitializingAllSubItems Then
                            Me._layout.DirtyGridElement(False)
                            If Not Me._layout.GetColScrollRegions(False) Is Nothing Then
                                Me._layout.GetColScrollRegions(False).DirtyMetrics()
                            End If
                        End If

                        ' Bump the CellChildElementsCacheVersion because it counts the columns as well.
                        ' 
                        If Not Me._layout Is Nothing Then
                            Me._layout.BumpCellChildElementsCacheVersion()
                        End If

                        Me.DirtyRowLayoutCachedInfo()

                        Me.BumpFixedHeadersVerifyVersion()

                    Case Else
                        Dim assignSynchronizedPropsVersion As Boolean = False

                        If Not propChange.Trigger Is Nothing AndAlso TypeOf propChange.Trigger.PropId Is PropertyIds Then
                            propId = CType(propChange.Trigger.PropId, PropertyIds)

                            ' These column properties change the column positions or widths.
                            ' Scroll regions, cached heights, every row height and the fixed
                            ' headers must be recomputed.
                            If propId = PropertyIds.Width OrElse _
                              propId = PropertyIds.Hidden OrElse _
                              propId = PropertyIds.Fixed OrElse _
                              propId = PropertyIds.HiddenWhenGroupBy OrElse _
                              propId = PropertyIds.VisiblePosition OrElse _
                              propId = PropertyIds.ColSpan OrElse _
                              propId = PropertyIds.Level OrElse _
                              propId = PropertyIds.Columns OrElse _
                              propId = PropertyIds.Group OrElse _
                              propId = PropertyIds.IsGroupByColumn Then

                                ' ColScrollRegions' SynchronizedColLists
                                If Me._layout IsNot Nothing Then

                                    Me._layout.SynchronizedColListsDirty = True

                                    ' When a change happens to one band then we need to dirty
                                    ' the col scroll region
                                    Me._layout.GetColScrollRegions(False).DirtyMetrics()
                                End If

                                ' Dont forget to dirty the cached height values.
                                '
                                Me.ClearCachedHeightValues()

                                ' These changes require the heights of all rows (not just the
                                ' visible ones) to be recomputed, so that the scroll thumb
                                ' reflects the correct position.
                                '
                                Me.BumpMajorRowHeightVersion()

                                ' Bump the CellChildElementsCacheVersion because it counts the columns as well.
                                ' 
                                If Not Me._layout Is Nothing Then
                                    Me._layout.BumpCellChildElementsCacheVersion()
                                End If

                                Me.DirtyRowLayoutCachedInfo()

                                ' Bump fixed headers verify version when any of the
                                ' col scroll region property change happens on columns.
                                ' 
                                Me.BumpFixedHeadersVerifyVersion(PropertyIds.Fixed = DirectCast(propChange.Trigger.PropId, PropertyIds))

                            ElseIf propId = PropertyIds.ButtonDisplayStyle _
                              OrElse propId = PropertyIds.Style _
                              OrElse propId = PropertyIds.ValueList Then

                                ' dirty the cell child elements since the editor change might affect them
                                Me.Layout.BumpCellChildElementsCacheVersion()

                                ' Editor-related changes pass True to the final
                                ' DirtyGridElement call below. Other changes pass False.
                                assignSynchronizedPropsVersion = True

                                Me.ClearCachedHeightValues()
                            ElseIf propId = PropertyIds.CellDisplayStyle Then

                                ' dirty the cell child elements since the element config can change
                                If Not Me.Layout Is Nothing Then
                                    Me.Layout.BumpCellChildElementsCacheVersion()

                                    ' There are other colors besides transparent that could
                                    ' change due to TransparentHeader style so always dirty the
                                    ' element when this occurs
                                    '
                                    Me.Layout.DirtyGridElement(False, True)
                                End If
                            ElseIf propId = PropertyIds.CellMultiLine _
                              OrElse propId = PropertyIds.[Case] _
                              OrElse propId = PropertyIds.UseEditorMaskSettings _
                              OrElse propId = PropertyIds.ShowInkButton Then

                                If Not Me.Layout Is Nothing Then
                                    Me.Layout.BumpCellChildElementsCacheVersion()
                                    Me.Layout.DirtyGridElement()
                                End If
                            End If
                        End If

                        ' Dirty the grid element if any column's property
                        ' has changed.
                        '
                        Me._layout.DirtyGridElement(assignSynchronizedPropsVersion)
                End Select
            Else
                ' A change id that is not a PropertyIds value only dirties the grid element.
                Me._layout.DirtyGridElement(False)
            End If

            MyBase.NotifyPropChange(PropertyIds.Columns, propChange)
            Exit Sub
        End If

        If propChange.Source Is Me._groups Then
            ' Clear any cached height related values if the groups change
            '
            Me.ClearCachedHeightValues()

            Me._layout.SynchronizedColListsDirty = True

            Me._layout.DirtyGridElement(False)

            If Not Me._layout.GetColScrollRegions(False) Is Nothing Then
                Me._layout.GetColScrollRegions(False).DirtyMetrics()
            End If

            ' Bump fixed headers verify version when any of the
            ' col scroll region property change happens on groups.
            ' 
            Me.BumpFixedHeadersVerifyVersion()

            MyBase.NotifyPropChange(PropertyIds.Groups, propChange)
            Exit Sub
        End If

        If propChange.Source Is Me._header Then
            Me._layout.DirtyGridElement(False)

            MyBase.NotifyPropChange(PropertyIds.Header, propChange)
            Exit Sub
        End If

        If propChange.Source Is Me.cardSettings Then
            Me._layout.DirtyGridElement(False)

            If Not Me._layout.GetColScrollRegions(False) Is Nothing Then
                Me._layout.GetColScrollRegions(False).DirtyMetrics()
            End If

            ' Only if the band displays cards do we need to dirty the row layout info.
            ' 
            If Me.CardView Then
                Me.DirtyRowLayoutCachedInfo()
            End If

            MyBase.NotifyPropChange(PropertyIds.CardSettings, propChange)
            Return
        End If

        ' Make any changes that need to be performed when the filters change.
        If (Not Me.columnFilters Is Nothing) AndAlso propChange.Source Is Me.columnFilters Then
            Me.BumpRowFiltersVersion()

            ' The scrollable row counts and positions change only when filtering applies to
            ' all rows in the band. In the other filter mode, only the filter version is
            ' bumped.
            If Infragistics.Win.UltraWinGrid.RowFilterMode.AllRowsInBand = Me.RowFilterModeResolved Then
                Me.Layout.BumpScrollableRowCountVersion()
                Me.Layout.BumpScrollRowPositionVersion()

                ' Dirty the row counts as well.
                '
                CType(Me.Layout, IScrollableRowCountManagerOwner).ScrollableRowCountManager.DirtyRowCount()

                Me.Layout.RowScrollRegions.DirtyAllVisibleRows()
                Me.Layout.DirtyGridElement()
            End If

            MyBase.NotifyPropChange(PropertyIds.ColumnFilters)
            Exit Sub
        End If

        If Me.summaries IsNot Nothing AndAlso propChange.Source Is Me.summaries Then

            Me.Layout.RowScrollRegions.DirtyAllVisibleRows()
            Me.Layout.DirtyGridElement()

            ' The BandHeaderHeight is determined in part from the presence and number 
            ' of summaries.
            '
            Me.DirtyRowLayoutCachedInfo()

            MyBase.NotifyPropChange(PropertyIds.Summaries)
            Exit Sub
        End If
    End Sub

    Private Sub OnColumnsChanged()
        ' Only display, print and export layouts keep their rows in step with the columns.
        ' Other layouts return at once.
        If Not Me.Layout.IsDisplayLayout AndAlso Not Me.Layout.IsPrintLayout AndAlso Not Me.Layout.IsExportLayout Then
            Return
        End If

        ' Column changes made during InitializeLayout are not pushed to the rows here.
        If Me.Layout.Grid.InInitializeLayout Then Return

        ' Update the SortedColumns object.
        ' 
        If Not Me.sortedColumns Is Nothing Then
            Me.sortedColumns.VerifyColumns()
        End If

        ' Call OnColumnsChanged method on all the existing rows.
        For i As Integer = 0 To Me.Layout.Rows.Count - 1
            Me._layout.Rows(i).OnColumnsChanged()
        Next
    End Sub
#End Region 'Private Methods

#Region "Friend Properties"

#Region "Header Layout Related"

    Friend ReadOnly Property ActualColDisplayLevels() As Integer
        Get
            ' Levels apply only when groups are displayed; without groups there is always a
            ' single level.
            If Not Me.GroupsDisplayed Then
                Return 1
            Else
                Return Me._levelCount
            End If
        End Get
    End Property

    Friend Function GetTotalHeaderHeight() As Integer
        Return Me.GetTotalHeaderHeight(True)
    End Function

    ''' <summary>
    ''' The total is column headers plus group headers plus the band header. Each part returns 0
    ''' when it is not shown.
    ''' </summary>
    Friend Function GetTotalHeaderHeight(ByVal includeOverlappedBorders As Boolean) As Integer
        Return Me.GetColumnHeaderHeight(includeOverlappedBorders) + _
            Me.GroupHeaderHeight + _
            Me.Header.GetBandHeaderHeight()
    End Function

#End Region 'Header Layout Related

    Friend ReadOnly Property GroupHeaderHeight() As Integer
        Get
            Return Me.GetGroupHeaderHeight(False)
        End Get
    End Property

    ''' <summary>
    ''' The result is 0 in card view, with no group collection, or with an empty one. It is also
    ''' 0 when group headers are hidden, unless ignoreHidden is True.
    ''' </summary>
    Friend Function GetGroupHeaderHeight(ByVal ignoreHidden As Boolean) As Integer
        If Me.CardView Then
            Return 0
        End If

        Dim bandGroups As GroupsCollection = If(Me.HasGroups, Me.Groups, Nothing)

        If Nothing Is bandGroups Then
            Return 0
        End If

        ' This reads as (Not ignoreHidden AndAlso Not _groupHeadersVisible) OrElse Count = 0.
        ' An empty group collection therefore returns 0 even when ignoreHidden is True.
        If Not ignoreHidden AndAlso Not Me._groupHeadersVisible OrElse 0 = bandGroups.Count Then
            Return 0
        End If

        ' The font height is the larger of the band's header font and the tallest group header
        ' font. It stays cached until a header appearance changes.
        If Not Me.isGroupHdrFontHeightCached Then
            Dim groupsMaxHeaderFontHeight As Integer = 0
            If Not (Me._groups Is Nothing) Then
                groupsMaxHeaderFontHeight = Me._groups.MaxHeaderFontHeight
            End If

            Dim bandHdrFontHeight As Integer = Me.DefaultHeaderFontHeight

            Me.cachedGroupHdrFontHeight = Math.Max(bandHdrFontHeight, groupsMaxHeaderFontHeight)
            Me.isGroupHdrFontHeightCached = True
        End If

        ' Worked number: font height 13, one header line and a border of 1 give 13 + 2 + 4 =
        ' 19. A taller group picture replaces the 13 before the borders and padding are added.
        Dim headerHeight As Integer = (Me.cachedGroupHdrFontHeight * Me.GroupHeaderLines)

        If Not Me._groups Is Nothing Then
            headerHeight = Math.Max(headerHeight, _
                Me._groups.MaxHeaderPictureHeight)
        End If

        ' Borders are added on both the top and the bottom, plus 4 pixels of padding.
        headerHeight = headerHeight + (2 * Me.Layout.GetBorderThickness(Me.BorderStyleHeaderResolved))
        ' We need to add small padding below and above.
        ' 
        headerHeight += 4

        Return headerHeight
    End Function

    ' Gets the UltraGridOverride at the lowest level of the band hierarchy.
    '
    Friend ReadOnly Property LowestLevelOverride() As UltraGridOverride
        Get
            ' The band's own override wins over the layout's override. Nothing is returned
            ' when neither exists.
            If Not Nothing Is Me.overrideObj Then
                Return Me.overrideObj
            End If

            If Me._layout.HasOverride Then
                Return Me._layout.Override
            End If

            Return Nothing
        End Get
    End Property

    Friend ReadOnly Property DefaultHeaderFontHeight() As Integer
        Get

            Dim headerAppFontHeight As Integer = _
                If((Not Nothing Is Me.LowestLevelOverride), _
                 Me.LowestLevelOverride.GetAppearenceFontHeight(UltraGridOverride.OverrideAppearanceIndex.Header), _
                 0)

            ' A font height of 0 means the override sets no header font, so the layout default
            ' applies.
            If headerAppFontHeight > 0 Then
                Return headerAppFontHeight
            Else
                Return Me._layout.DefaultFontHeight
            End If
        End Get
    End Property

    Friend Function GetColumnHeaderHeight() As Integer
        Return Me.GetColumnHeaderHeight(True)
    End Function

    ' Gets the column header height without checking whether the headers are visible.
    Friend Function GetColumnHeaderHeightIgnoreHidden() As Integer
        Return Me.GetColumnHeaderHeight(True, False, True)
    End Function


    Friend ReadOnly Property CardLabelHeightDefault() As Integer
        Get
            ' Card labels exist only in card view, so other bands report 0 without filling the
            ' cache.
            If Not Me.CardView Then
                Return 0
            End If

            If Not Me.isCardLabelFontHeightCached Then
                Dim cardLabelAppFontHeight As Integer = 0

                If Not Nothing Is Me.LowestLevelOverride Then
                    cardLabelAppFontHeight = Me.LowestLevelOverride.GetAppearenceFontHeight((UltraGridOverride.OverrideAppearanceIndex.Header))
                End If

                If cardLabelAppFontHeight = 0 Then
                    cardLabelAppFontHeight = Me._layout.DefaultFontHeight
                End If

                Me.cachedCardLabelFontHeight = cardLabelAppFontHeight
                Me.isCardLabelFontHeightCached = True
            End If

            Return Me.cachedCardLabelFontHeight
        End Get
    End Property

    Friend Function GetColumnHeaderHeight(ByVal includeOverlappedBorders As Boolean) As Integer
        Return Me.GetColumnHeaderHeight(includeOverlappedBorders, False, False)
    End Function

    ''' <summary>
    ''' singleHeaderHeight skips the visibility check and returns the height of one header
    ''' level. That height is taken before the row-layout, multi-level and shared-border
    ''' adjustments.
    ''' </summary>
    Friend Function GetColumnHeaderHeight(ByVal includeOverlappedBorders As Boolean, ByVal singleHeaderHeight As Boolean, ByVal ignoreHidden As Boolean) As Integer
        If Not ignoreHidden AndAlso Not singleHeaderHeight AndAlso Not Me.ColHeadersVisibleResolved Then
            Return 0
        End If

        ' Cache the font height since getting the cell
        ' font is an expensive operation
        If Not Me.isColHdrFontHeightCached Then

            Dim cellsMaxHeaderFontHeight As Integer = 0
            If Not Me.columns Is Nothing Then
                cellsMaxHeaderFontHeight = Me.columns.MaxHeaderFontHeight
            End If

            Dim headerFontHeight As Integer = Me.DefaultHeaderFontHeight

            Me.cachedColHdrFontHeight = Math.Max(headerFontHeight, cellsMaxHeaderFontHeight)
            Me.isColHdrFontHeightCached = True
        End If

        Dim colHeaderHeight As Integer
        colHeaderHeight = (Me.cachedColHdrFontHeight * Me.colHeaderLines)

        If Not Me.columns Is Nothing Then
            colHeaderHeight = Math.Max(colHeaderHeight, Me.columns.MaxHeaderPictureHeight)
        End If

        colHeaderHeight = colHeaderHeight + (2 * Me.Layout.GetBorderThickness(Me.BorderStyleHeaderResolved))
        ' We need to add small padding below and above.
        ' 
        colHeaderHeight += 4

        If singleHeaderHeight Then
            Return colHeaderHeight
        End If

        ' Under row layout, the header layout's preferred size wins, and the font and picture
        ' computation above is not used.
        If Me.UseRowLayoutResolved Then
            Return Me.PreferredHeaderLayoutSize.Height
        End If

        If Me.GroupsDisplayed Then
            ' Worked number: font 13, two header lines and a border of 1 give 26 + 2 + 4 = 32.
            ' With LevelCount 3 this becomes 96, and 95 when overlapped borders are excluded
            ' and row borders are shared.
            colHeaderHeight = colHeaderHeight * Me._levelCount
        End If

        ' When adjacent row borders merge, the header and the first row share one pixel. That
        ' pixel is dropped only if the caller excludes overlapped borders.
        If Not includeOverlappedBorders AndAlso Me.ShareRowBorders Then
            colHeaderHeight = colHeaderHeight - 1
        End If

        Return colHeaderHeight
    End Function
    ''' <summary>
    ''' True when ancestorBand is the parent or any band further up. Passing Nothing returns
    ''' True for every band, because each chain ends at a band whose parent is Nothing.
    ''' </summary>
    Friend Function IsDescendantOfBand(ByVal ancestorBand As UltraGridBand) As Boolean
        If Object.ReferenceEquals(ancestorBand, Me._parentBand) Then
            Return True
        End If

        If Nothing Is Me._parentBand Then
            Return False
        End If

        Return Me._parentBand.IsDescendantOfBand(ancestorBand)
    End Function


    Friend Sub AdjustOrigin(ByVal adjustment As Integer)
        Me.origin = Me.origin + adjustment
    End Sub

    Friend ReadOnly Property ShareRowBorders() As Boolean
        Get
            Return Me.Layout.CanMergeAdjacentBorders(Me.BorderStyleRowResolved)
        End Get
    End Property

    Friend ReadOnly Property GroupsDisplayed() As Boolean
        Get
            Return Not Me._groups Is Nothing AndAlso 0 < Me._groups.Count
        End Get
    End Property

    Friend ReadOnly Property HasSiblingBands() As Boolean
        Get
            ' A band with no parent, or any band in a single-band view style, has no siblings.
            If Not Me._layout.ViewStyleImpl.IsMultiBandDisplay OrElse Nothing Is Me._parentBand Then
                Return False
            End If

            ' The loop starts at 1, so Bands(0) is never counted as a sibling. Hidden bands
            ' with the same parent do not count either.
            For i As Integer = 1 To Me._layout.Bands.Count - 1
                Dim band As UltraGridBand = Me._layout.Bands(i)
                If Not band Is Me AndAlso Not band.HiddenResolved AndAlso band.ParentBand Is Me._parentBand Then
                    Return True
                End If
            Next

            Return False
        End Get
    End Property

    Friend ReadOnly Property MinHeightRequiredByColumns() As Integer
        Get
            ' With no columns, the columns add no minimum height.
            If Not Me.columns Is Nothing Then
                Return Me.columns.MinHeightRequiredByColumns
            End If

            Return 0
        End Get
    End Property


    ' ------------------------------------------------------------------------------------------
    Friend Sub ResizeRow(ByVal row As UltraGridRow, ByVal newHeight As Integer, ByVal fireEvents As Boolean)
        Dim grid As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)
        ' Without an UltraGrid, no event can be raised and the row height is left unchanged.
        If Nothing Is grid Then
            Return
        End If

        Dim eventManager As GridEventManager = grid.EventManager

        If fireEvents Then
            Dim e As New BeforeRowResizeEventArgs(row, newHeight)

            grid.FireEvent(GridEventIds.BeforeRowResize, e)

            ' A cancelled BeforeRowResize leaves every row as it was, and AfterRowResize is
            ' not raised.
            If e.Cancel Then
                Return
            End If
        End If

        ' The flag guards against re-entry. SetHeight and SynchSameTierParentRows run while it
        ' is set, and a nested ResizeRow in that window takes the plain SetHeight path instead
        ' of re-synchronizing every band.
        If Not Me.isSynchronizingRowHeights AndAlso Me.RowSizingResolved = Infragistics.Win.UltraWinGrid.RowSizing.Sychronized Then
            ' In synchronized mode, the passed row gets the new height only if it is one of
            ' this band's visible rows. Every visible row of this band in every row scroll
            ' region is set to newHeight.
            Me.synchronizedRowHeight = newHeight

            ' The version is bumped both before and after the rows are updated. Readers can
            ' tell that the rows are being changed and again that the update is done.
            Me.synchronizedRowHeightVersion += 1

            Me.isSynchronizingRowHeights = True
            Try
                If Not (Nothing Is Me.Layout.RowScrollRegions) Then

                    Dim vr As RowScrollRegion
                    Dim vis As VisibleRow

                    Dim i As Integer = 0
                    While i < Me.Layout.RowScrollRegions.Count
                        vr = Me.Layout.RowScrollRegions(i)

                        If Not vr Is Nothing Then
                            Dim first As Boolean = True

                            Dim j As Integer = 0
                            While j < vr.VisibleRows.Count
                                vis = vr.VisibleRows(j)

                                If Nothing IsNot vis AndAlso Nothing IsNot vis.Row AndAlso Me Is vis.Band Then

                                    vis.Row.SetHeight(newHeight)

                                    ' The ancestor walk runs once for each region that holds a
                                    ' row of this band, because first is reset per region. It
                                    ' starts from the resized row's parent, not from the
                                    ' visible row.
                                    If first Then
                                        Dim ancestor As UltraGridRow = row
                                        While Not ancestor Is Nothing
                                            ancestor = ancestor.ParentRow
                                            If Not ancestor Is Nothing Then
                                                ancestor.SynchSameTierParentRows(newHeight)
                                            End If
                                        End While

                                        ' We need to go through each row in the tier.
                                        '
                                        first = False
                                    End If
                                End If
                                j += 1
                            End While
                        End If
                        i += 1
                    End While

                    Me.synchronizedRowHeightVersion += 1

                    ' Use the GrandVerifyVersion instead of invalidating the grid element entirely.
                    ' 
                    Me.Layout.BumpGrandVerifyVersion()

                    ' Dirty the visible rows without dirtying the metrics.
                    ' 
                    Me.Layout.RowScrollRegions.DirtyAllVisibleRows(False)

                    Me.Layout.DirtyGridElement(False)
                End If
            Catch ex As Exception
            End Try

            Me.isSynchronizingRowHeights = False

        Else
            row.SetHeight(newHeight)
        End If

        ' AfterRowResize is raised for both the synchronized and the single-row paths. It is
        ' not raised when BeforeRowResize was cancelled or when the grid is not an UltraGrid.
        If fireEvents Then
            grid.FireEvent(GridEventIds.AfterRowResize, New RowEventArgs(row))
        End If
    End Sub
    ' ------------------------------------------------------------------------------------------

#Region "UIElement related"

    Friend ReadOnly Property OverrideMinRowHeight() As Integer
        Get
            ' An override counts only when its MinRowHeight was explicitly set. The result is
            ' -1 when neither the band nor the layout sets one.
            If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeMinRowHeight() Then
                Return Me.overrideObj.MinRowHeight
            ElseIf Me._layout.HasOverride AndAlso _
                Me._layout.Override.ShouldSerializeMinRowHeight() Then
                Return Me._layout.Override.MinRowHeight
            End If

            Return -1
        End Get
    End Property

    Friend Function GetMinRowHeight() As Integer
        Return Me.GetMinRowHeightHelper(True)
    End Function

    Private Function CalcMinRowHeight() As Integer
        Dim activeRowAppFontHeight As Integer = 0
        Dim selectedRowAppFontHeight As Integer = 0
        Dim selectedCellAppFontHeight As Integer = 0
        Dim editCellAppFontHeight As Integer = 0
        Dim rowAppFontHeight As Integer = 0
        Dim rowAltAppFontHeight As Integer = 0
        Dim activeCellAppFontHeight As Integer = 0
        Dim cellAppFontHeight As Integer = 0

        Dim minHeightBasedOnCellLayout As Integer = Me.MinHeightRequiredByColumns

        ' Try to get the override appearances from the lowest level override
        '
        Dim lowestOverride As UltraGridOverride = Me.LowestLevelOverride

        If Not lowestOverride Is Nothing Then
            activeRowAppFontHeight = lowestOverride.GetAppearenceFontHeight((UltraGridOverride.OverrideAppearanceIndex.SelectedRow))
            selectedCellAppFontHeight = lowestOverride.GetAppearenceFontHeight((UltraGridOverride.OverrideAppearanceIndex.SelectedCell))
            editCellAppFontHeight = lowestOverride.GetAppearenceFontHeight((UltraGridOverride.OverrideAppearanceIndex.EditCell))
            selectedRowAppFontHeight = lowestOverride.GetAppearenceFontHeight((UltraGridOverride.OverrideAppearanceIndex.ActiveRow))
            activeCellAppFontHeight = lowestOverride.GetAppearenceFontHeight((UltraGridOverride.OverrideAppearanceIndex.ActiveCell))
            cellAppFontHeight = lowestOverride.GetAppearenceFontHeight((UltraGridOverride.OverrideAppearanceIndex.Cell))
            rowAppFontHeight = lowestOverride.GetAppearenceFontHeight((UltraGridOverride.OverrideAppearanceIndex.Row))
            rowAltAppFontHeight = lowestOverride.GetAppearenceFontHeight((UltraGridOverride.OverrideAppearanceIndex.RowAlternate))
        End If

        ' If we don't have a row font app height then get it from
        ' the layout's default (which picks up the grid's font)
        '
        If rowAppFontHeight = 0 Then
            rowAppFontHeight = Me._layout.DefaultFontHeight
        End If

        Dim minRowHeightFontBased As Integer = 0

        minRowHeightFontBased = Math.Max(minRowHeightFontBased, activeRowAppFontHeight)
        minRowHeightFontBased = Math.Max(minRowHeightFontBased, selectedCellAppFontHeight)
        minRowHeightFontBased = Math.Max(minRowHeightFontBased, editCellAppFontHeight)
        minRowHeightFontBased = Math.Max(minRowHeightFontBased, selectedRowAppFontHeight)
        minRowHeightFontBased = Math.Max(minRowHeightFontBased, activeCellAppFontHeight)
        minRowHeightFontBased = Math.Max(minRowHeightFontBased, cellAppFontHeight)
        minRowHeightFontBased = Math.Max(minRowHeightFontBased, rowAppFontHeight)
        minRowHeightFontBased = Math.Max(minRowHeightFontBased, rowAltAppFontHeight)

        ' The column layout can require more than any font does, so its minimum is folded into
        ' the same maximum.
        minRowHeightFontBased = Math.Max(minRowHeightFontBased, minHeightBasedOnCellLayout)
        Return minRowHeightFontBased
    End Function

    ''' <summary>
    ''' This is the same font maximum as CalcMinRowHeight, but without the cell appearances or
    ''' the column layout minimum.
    ''' </summary>
    Friend Function CalcMinGroupByRowHeight() As Integer
        Dim activeRowAppFontHeight As Integer = 0
        Dim selectedRowAppFontHeight As Integer = 0
        Dim rowAppFontHeight As Integer = 0
        Dim rowAltAppFontHeight As Integer = 0

        Dim lowestOverride As UltraGridOverride = Me.LowestLevelOverride

        If Not lowestOverride Is Nothing Then
            activeRowAppFontHeight = lowestOverride.GetAppearenceFontHeight((UltraGridOverride.OverrideAppearanceIndex.SelectedRow))
            selectedRowAppFontHeight = lowestOverride.GetAppearenceFontHeight((UltraGridOverride.OverrideAppearanceIndex.ActiveRow))
            rowAppFontHeight = lowestOverride.GetAppearenceFontHeight((UltraGridOverride.OverrideAppearanceIndex.Row))
            rowAltAppFontHeight = lowestOverride.GetAppearenceFontHeight((UltraGridOverride.OverrideAppearanceIndex.RowAlternate))
        End If

        If rowAppFontHeight = 0 Then
            rowAppFontHeight = Me._layout.DefaultFontHeight
        End If

        Dim minRowHeightFontBased As Integer = 0

        minRowHeightFontBased = Math.Max(minRowHeightFontBased, activeRowAppFontHeight)
        minRowHeightFontBased = Math.Max(minRowHeightFontBased, selectedRowAppFontHeight)
        minRowHeightFontBased = Math.Max(minRowHeightFontBased, rowAppFontHeight)
        minRowHeightFontBased = Math.Max(minRowHeightFontBased, rowAltAppFontHeight)

        Return minRowHeightFontBased
    End Function

    ' The finished minimum row height, valid while isMinRowHeightCached is True.
    Private cachedMinRowHeightValue As Integer

    ' The synchronized parameter specifies whether to take the row heights of
    ' the other bands into account.
    '
    Private Function GetMinRowHeightHelper(ByVal synchronized As Boolean) As Integer
        ' --------------------------------------------------------------------------------
        If synchronized Then Me.isRowHeightDirty = True
        ' --------------------------------------------------------------------------------

        If Not Me.isRowFontHeightCached Then
            Me.cachedRowFontHeight = Me.CalcMinRowHeight()
            Me.isRowFontHeightCached = True
        End If

        ' The minimum row height is cached since it's called many times per scroll.
        '
        If Not Me.isMinRowHeightCached Then
            Dim minRowHeightCellSpacingBased As Integer = 0

            ' Use the GetLayoutRowHeight method to get the layout based row height 
            ' if the UseRowLayout property is set to true.
            '
            If Me.UseRowLayoutResolved Then
                minRowHeightCellSpacingBased = Me.GetLayoutRowHeight()
            Else
                Dim minHeightBasedOnCellLayout As Integer = 0

                Dim intercellSpacing As Integer = Me.CellSpacingResolved
                Dim borderThickness As Integer = Me.Layout.GetBorderThickness(Me.BorderStyleCellResolved)

                Dim top As Integer = 0
                Dim bottom As Integer = 0

                ' Figure out what we need to accomodate cell borders and row borders
                ' in order to avoid site rounding problems.
                '
                If intercellSpacing > 0 OrElse Not Me.Layout.CanMergeAdjacentBorders(Me.BorderStyleCellResolved) Then
                    top = 2 * borderThickness
                    bottom = 2 * borderThickness
                Else
                    top = borderThickness
                    ' Cell borders merge with each other here, so each cell adds one border at
                    ' the top. The bottom border is added only when the row border style
                    ' cannot merge with the cell's border either.
                    If Not Me.Layout.CanMergeAdjacentBorders(Me.BorderStyleRowResolved) Then
                        bottom = 2 * borderThickness
                    End If
                End If

                ' Worked number: font 13, padding 2, spacing 0 gives 2 + 13 + 4 + 0 = 19. With
                ' groups and LevelCount 2 and a top of 1, that becomes 19 * 2 + 1 = 39. A
                ' bottom of 0 and a row border of 1 then give 39 + 0 + 2 = 41.
                minHeightBasedOnCellLayout = 2 + Me.cachedRowFontHeight + Me.CellPaddingResolved * 2 + intercellSpacing * 2

                ' Take into account the multiple levels.
                ' 
                If Me.GroupsDisplayed AndAlso Me._levelCount > 1 Then
                    minHeightBasedOnCellLayout *= Me._levelCount
                    ' Levels are stacked, so only the joins between them get an extra top
                    ' border: LevelCount - 1 of them.
                    minHeightBasedOnCellLayout += top * (Me._levelCount - 1)
                End If

                minRowHeightCellSpacingBased = minHeightBasedOnCellLayout + bottom + 2 * Me.Layout.GetBorderThickness(Me.BorderStyleRowResolved)
            End If

            If synchronized Then
                Dim viewStyle As ViewStyleBase = Me.Layout.ViewStyleImpl

                If viewStyle.HasMultiRowTiers Then
                    Dim i As Integer = 0
                    While i < Me._layout.Bands.Count
                        Dim band As UltraGridBand = Me._layout.Bands(i)

                        If band IsNot Me AndAlso Not band.HiddenResolved Then
                            ' All the bands are verified rather than just the sibling bands.
                            ' Pass False to avoid synchronization of the row heights.
                            '
                            minRowHeightCellSpacingBased = Math.Max(minRowHeightCellSpacingBased, band.GetMinRowHeightHelper(False))
                        End If

                        i += 1
                    End While
                End If
            End If

            ' A separate field holds the finished minimum row height. The return below uses
            ' this value while isMinRowHeightCached stays True.
            Me.cachedMinRowHeightValue = minRowHeightCellSpacingBased
            Me.isMinRowHeightCached = True

            Return minRowHeightCellSpacingBased
        End If

        Return Me.cachedMinRowHeightValue
    End Function

#End Region 'UIElement related


    Friend ReadOnly Property ScrollTipsEnabled() As Boolean
        Get
            ' Scroll tips are on if this band, or any ancestor band, resolves to a tip style
            ' other than Hide.
            If TipStyle.Hide <> Me.TipStyleScrollResolved Then
                Return True
            End If

            If Not Nothing Is Me._parentBand Then
                Return Me._parentBand.ScrollTipsEnabled
            End If

            Return False
        End Get
    End Property

    ''' <summary>
    ''' A band with no parent is level 0, its children are level 1, and so on.
    ''' </summary>
    Friend ReadOnly Property HierarchicalLevel() As Integer
        Get
            Dim band As Infragistics.Win.UltraWinGrid.UltraGridBand = Me._parentBand
            Dim lvl As Integer = 0

            While Not band Is Nothing
                lvl = lvl + 1
                band = band.ParentBand
            End While

            Return lvl
        End Get
    End Property

#End Region 'Friend Properties

End Class
