#Region "Imports"

Imports System.Resources
Imports System.IO
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.Serialization
Imports System.Drawing.Design
Imports System.Security.Permissions

Imports Infragistics.Win.UltraWinTabs
Imports Infragistics.Shared
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinMaskedEdit
Imports Infragistics.Win.UltraWinScrollBar
#End Region

Partial Public Class UltraGridLayout
    Inherits Infragistics.Shared.KeyedSubObjectBase

#Region "InitializeFrom"

    ''' <summary>
    ''' Copies settings from source into this layout, with categories selecting which groups are
    ''' copied. Plain settings are copied always. Collections and sub-objects are copied only
    ''' when their flag is set. When the source never created a collection, this layout's
    ''' collection is cleared rather than created, so the copy allocates nothing the source
    ''' lacked. Every path ends by invalidating caches and the grid.
    ''' </summary>
    Friend Sub InitializeFrom(ByVal source As UltraGridLayout, ByVal categories As PropertyCategories)

        ' 1/18/03 UWG1879
        ' 
        Me.InterBandSpacing = source._interBandSpacing
        Me.MaxColScrollRegions = source._maxColScrollRegions
        Me.MaxRowScrollRegions = source._maxRowScrollRegions
        Me.BorderStyle = source._borderStyle
        Me.RowConnectorStyle = source._rowConnectorStyle
        Me.RowConnectorColor = source._rowConnectorColor
        Me.Scrollbars = source._scrollbars
        Me.TabNavigation = source._tabNavigation
        Me.ViewStyle = source._viewStyle
        Me.ViewStyleBand = source._viewStyleBand
        ' From here on, fields are assigned directly, so the setter logic of those properties
        ' does not run for them.
        Me._autoFitColumns = source._autoFitColumns
        ' This bypasses the 1 to MAX_BAND_DEPTH range check done by the MaxBandDepth setter.
        Me._maxBandDepth = source._maxBandDepth
        ' The field is set directly, so the new value is not pushed to the scroll regions
        ' here, as the PriorityScrolling setter would do.
        Me._priorityScrolling = source._priorityScrolling
        Me._scrollStyle = source._scrollStyle

        ' 7/13/03 - Fixed headers
        '
        If 0 <> (256 And CInt(categories)) Then
            ' The caption border style is copied only when bit 256 of categories is set, not
            ' by any of the named category checks below.
            Me._borderStyleCaption = source._borderStyleCaption
        End If

        Me._sigmaImage = source._sigmaImage

        ' 5/17/04
        ' Added FilterDropDownButtonImage and FilterDropDownButtonImageActive properties.
        ' 
        Me._filterDropDownButtonImage = source._filterDropDownButtonImage
        ' These are Image references, not clones, so both layouts share the same image
        ' objects. A Nothing field stays Nothing, and the getters then fall back to the
        ' resource images.
        Me._filterDropDownButtonImageActive = source._filterDropDownButtonImageActive

        Me._useFixedHeaders = source._useFixedHeaders
        Me._fixedHeaderOnImage = source._fixedHeaderOnImage
        Me._fixedHeaderOffImage = source._fixedHeaderOffImage

        Me._columnScrollbarSmallChange = source._columnScrollbarSmallChange

        Me._scrollBounds = source._scrollBounds

        ' copy over the Appearance collection if the AppearanceCollection
        ' property category is set
        If (categories And PropertyCategories.AppearanceCollection) <> 0 Then

            ' 8/12/02 UWG1569
            ' Rather than comparing appearance collections 
            ' check to see if the appearanceCollection was ever
            ' referenced.
            ' 3/10/05 - Optimizations.
            ' Instead of using the Appearances property, use the appearances member variable
            ' so we don't create any appearance objects.
            '
            If Not (Me._appearances Is Nothing) Then
                ' The existing appearances are removed before the source's are appended, so
                ' repeated InitializeFrom calls do not accumulate entries.
                Me._appearances.Clear()
            End If

            If (Not source._appearances Is Nothing) Then
                ' This layout's Appearances property is touched only when the source actually
                ' has appearances.
                Me.Appearances.CloneAndAppendContents(source._appearances)
            End If
        End If

        ' If the ColScrollRegions flag is set,
        ' synchronize the column scroll regions collection.

        ' 1/22/04 UWG2582
        ' If the source's col scroll regions is not created, then clear this
        ' layout's col scroll regions.
        If (categories And PropertyCategories.ColScrollRegions) <> 0 Then
            ' 3/10/05 - Optimizations.
            ' Instead of using the ColScrollRegions property, use the colScrollRegions member variable
            ' so we don't create any scroll region object.
            '
            If Not (source._colScrollRegions Is Nothing) Then
                Me.ColScrollRegions.InitializeFrom(source._colScrollRegions, categories)
                ' 10/7/03 UWG2163 UWG2164
                ' Whether we sync up from constructor or from InitializeFrom, we need to
                ' dirty the metrics so the grid element gets recreated.
                '
                Me._colScrollRegions.DirtyMetrics()
            Else

                ' 3/10/05 - Optimizations.
                ' Instead of using the ColScrollRegions property, use the colScrollRegions member variable
                ' so we don't create any scroll region object.
                '
                If Not (Me._colScrollRegions Is Nothing) Then
                    ' The source never created column regions, so this layout's are emptied to
                    ' match instead of being copied.
                    Me._colScrollRegions.Clear()
                End If
            End If
        End If

        ' If the RowScrollRegions flag is set,
        ' synchronize the row scroll regions collection.

        ' 1/22/04 UWG2582
        ' If the source's row scroll regions is not created, then clear this
        ' layout's row scroll regions.
        If (categories And PropertyCategories.RowScrollRegions) <> 0 Then
            ' 3/10/05 - Optimizations.
            ' Instead of using the RowScrollRegions property, use the rowScrollRegions member variable
            ' so we don't create any scroll region object.
            '
            If Not (source._rowScrollRegions Is Nothing) Then
                Me.RowScrollRegions.InitializeFrom(source._rowScrollRegions, categories)
            Else
                ' 3/10/05 - Optimizations.
                ' Instead of using the RowScrollRegions property, use the rowScrollRegions member variable
                ' so we don't create any scroll region object.
                '
                If Not (Me._rowScrollRegions Is Nothing) Then
                    Me._rowScrollRegions.Clear()
                End If
            End If
        End If

        ' If the ValueLists flag is set, synchronize the value list
        ' collection
        If (categories And PropertyCategories.ValueLists) <> 0 Then
            If Not source._valuelists Is Nothing Then
                Me.ValueLists.InitializeFrom(source._valuelists)
            ElseIf Not Me._valuelists Is Nothing Then
                ' This follows the same rule as the scroll regions: a source without value
                ' lists clears this layout's value lists.
                Me._valuelists.Clear()
            End If
        End If

        ' If the Bands flag is set, synchronize the band collection
        If (categories And PropertyCategories.Bands) <> 0 Then
            ' 3/10/05 - Optimizations.
            ' Instead of using the Bands property, use the bands member variable
            ' so we don't create any bands.
            '
            If Not (source._bands Is Nothing) Then
                ' Bands have no else branch. When the source never created bands, this
                ' layout's bands are left unchanged.
                Me.Bands.InitializeFrom(source._bands, categories)

                ' 7/26/05
                ' This is being done to get Col scroll regions to EnsureScrollableAreaFilled (because the default behavior
                ' is to fill to the right with the last column)
                If ((IsDisplayLayout) OrElse (Me.IsPrintLayout) OrElse (Me.IsExportLayout)) Then
                    Me.ColScrollRegions.DirtyMetrics()
                End If
            End If
        End If

        ' If the general flag is set, synchronize all the individual
        ' properties
        If (categories And PropertyCategories.General) <> 0 Then
            If Not source.overrideObj Is Nothing Then
                Me.Override.InitializeFrom(source.overrideObj, categories)
            Else
                ' A source without an override resets this layout's override to defaults
                ' rather than keeping old values.
                Me.Override.Reset()
            End If
        End If

        ' This block must follow the Appearances copy above. Each cloned holder is pointed at
        ' this layout's Appearances, which by then hold the copied entries.
        If (categories And PropertyCategories.General) <> 0 Then
            ' 2/11/02
            ' Check for nulls before clonning
            '
            If Not source._appearanceHolders Is Nothing Then
                Dim i As Int32
                For i = 0 To source._appearanceHolders.Length - 1
                    If Not source._appearanceHolders(i) Is Nothing Then
                        Me.AppearanceHolders(i) = source._appearanceHolders(i).Clone()
                        ' Without this, the clone would keep referring to the source layout's
                        ' appearance collection.
                        Me.AppearanceHolders(i).Collection = Me.Appearances
                    Else
                        ' Empty slots stay Nothing, so slot positions keep matching the
                        ' source.
                        Me.AppearanceHolders(i) = Nothing
                    End If
                Next
            Else
                ' The source has no holders, so this layout drops all of its own.
                Me._appearanceHolders = Nothing
            End If
        End If

        ' The key is copied whatever categories holds.
        Me.Key = source.Key

        ' 1/9/03 UWG1900
        ' Copy the tag only if the source's tag should be serialized.
        '
        If ((categories And PropertyCategories.General) <> 0) AndAlso source.ShouldSerializeTag() Then
            ' The tag is copied only with the General flag, and only when the source would
            ' serialize it.
            Me.tagValue = source.Tag
        End If


        If (categories And PropertyCategories.General) <> 0 Then
            If Not source._addNewBox Is Nothing Then
                Me.AddNewBox.InitializeFrom(source._addNewBox, categories)
            Else
                ' A source that never created an add-new box resets this layout's box to
                ' defaults.
                Me.AddNewBox.Reset()
            End If
        End If

        If (categories And PropertyCategories.General) <> 0 Then
            If Not source._groupByBox Is Nothing Then
                Me.GroupByBox.InitializeFrom(source._groupByBox, categories)
            Else
                ' A source that never created a group-by box resets this layout's box to
                ' defaults.
                Me.GroupByBox.Reset()
            End If
        End If

        ' 4/26/04 - Optimizations
        ' Clone the scroll bar look after the appearances were cloned.
        ' 
        Me.ScrollBarLook = source.ScrollBarLook.Clone()

        ' 2/11/02
        ' Invalidate the cached caption height value
        Me.ClearCachedCaptionHeight()

        ' reset the cached height for the grid font and base font
        Me.cachedBaseFontHeight = 0
        Me.cachedFontHeight = 0

        Me.ClearBandRowHeightMetrics(Nothing)

        Me.DirtyGridElement(True)

        ' clear the cache UI elements stored in the childElementsCache on
        ' the row element
        Me.BumpCellChildElementsCacheVersion()

        ' 7/30/03 - Fixed headers
        ' Whenever a layout gets initialized from another layout, certain properties change
        ' such as scrollbar visibility etc, which can cause headers containing grid row elements
        ' to add/remove scroll bar columns. So we need to verify position of scroll bar
        ' windows.
        '
        Me.BumpFixedHeadersVerifyVersion()

        ' 12/22/03 UWG2798
        ' Bump the row layout version so all the cached row layout information in the
        ' RowLayoutProvider object are invalidated.
        ' 
        Me.BumpRowLayoutVersion()

        ' invalidate on the grid
        ' 
        If Not Me._grid Is Nothing Then ' 10/3/03 UWG2636
            ' A layout with no grid only has its caches reset, and nothing is repainted.
            Me._grid.Invalidate()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' This returns Nothing until the layout has a grid. The element is created once and
    ''' cached, and the grid and IsDisplayLayout value it was built with are not refreshed by
    ''' this getter.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property UIElement() As UltraGridUIElement
        Get
            ' Lazily create the element to help performance.

            If Me.element Is Nothing AndAlso
                    Not Me._grid Is Nothing Then
                Me.element = New UltraGridUIElement(Me._grid,
                    Me,
                    Me.IsDisplayLayout)
            End If

            Return Me.element
        End Get
    End Property


#Region "DeselectAllBands"
    Friend Sub DeselectAllBands()
        If Not Me._bands Is Nothing Then
            Dim numberOfBands As Integer = Me._bands.Count

        End If
    End Sub
#End Region

    ' 10/31/02
    ' Added LocalizedDescription and LocalizedCategory attributes.
    ' 

    ' 9/30/02 UWG1722
    ' Added ScrollBarLook property.
    '
    ' UWG642 10/16/01
    <LocalizedCategoryAttribute("LC_Appearance")>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    <LocalizedDescriptionAttribute("LD_ListIndexComparer_P_ScrollBarLook")>
    Public Property ScrollBarLook() As Infragistics.Win.UltraWinScrollBar.ScrollBarLook
        Get
            ' The look is rebuilt when it is missing or disposed, so this getter always
            ' returns a live object. Reading it can therefore allocate a look and hook a
            ' handler, which is why the ShouldSerialize and Reset methods check the field
            ' first.
            If Me._scrollbarLook Is Nothing OrElse Me._scrollbarLook.Disposed Then
                Me._scrollbarLook = New Infragistics.Win.UltraWinScrollBar.ScrollBarLook(Me.Appearances)   ' 10/28/04
                AddHandler Me._scrollbarLook.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
                Me._scrollbarLook.InitializeAppearances(Me.Appearances)
                ' A freshly created look is pushed onto every scroll region that already
                ' exists.
                Me.ReInitializeScrollBarLook()
            End If
            Return Me._scrollbarLook
        End Get
        Set(ByVal value As Infragistics.Win.UltraWinScrollBar.ScrollBarLook)
            ' Assigning the same instance skips rehooking and raises no change notification.
            If Me._scrollbarLook Is value Then
                Return
            End If

            If Not Me._scrollbarLook Is Nothing Then
                ' The old look is unhooked first, so its later changes no longer reach this
                ' layout's change notifications.
                RemoveHandler Me._scrollbarLook.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
            End If

            Me._scrollbarLook = value

            ' The new value is pushed to the regions even when it is Nothing. In that case the
            ' getter builds a fresh look on the next read.
            Me.ReInitializeScrollBarLook()

            If Not Me._scrollbarLook Is Nothing Then
                AddHandler Me._scrollbarLook.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
                Me._scrollbarLook.InitializeAppearances(Me.Appearances)
            End If

            MyBase.NotifyPropChange(PropertyIds.ScrollBarLook, Nothing)
        End Set
    End Property

    ' 4/11/02 UWG1101
    '
    Private Sub ReInitializeScrollBarLook()
        ' 1/7/03 UWG1827
        ' Touching the scroll regions collections causes them to be
        ' allocated. Set the scrollbar look of the scroll regions only if they have been allocated
        ' so we don't unecessarily allocate them.
        '
        If Not Me._colScrollRegions Is Nothing Then
            Dim colRegion As ColScrollRegion = Nothing
            Dim en As ColScrollRegionsCollection.ColScrollRegionEnumerator = Me.ColScrollRegions.GetEnumerator()
            While en.MoveNext()
                colRegion = en.Current
                colRegion.ScrollBarInfo.ScrollBarLook = Me._scrollbarLook
            End While
        End If

        If Not Me._rowScrollRegions Is Nothing Then
            Dim rowRegion As RowScrollRegion = Nothing
            Dim en As RowScrollRegionsCollection.RowScrollRegionEnumerator = Me.RowScrollRegions.GetEnumerator()
            While en.MoveNext()
                rowRegion = en.Current
                rowRegion.ScrollBarInfo.ScrollBarLook = Me._scrollbarLook
            End While
        End If
    End Sub

    Protected Function ShouldSerializeScrollBarLook() As Boolean
        ' This reads the field, so asking whether to serialize never creates a look.
        Return Me._scrollbarLook IsNot Nothing AndAlso Me._scrollbarLook.ShouldSerialize()
    End Function

    ' UWG642 10/16/01
    '
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Sub ResetScrollBarLook()
        If Me._scrollbarLook IsNot Nothing Then
            ' If the stored look is disposed, the getter replaces it first and the fresh look
            ' is the one reset.
            Me.ScrollBarLook.Reset()
        End If
    End Sub

    ' 4/4/02
    ' Added an internal property that may be used to check whether any events
    ' triggered by data change such as InitializeRow, BeforeRowsDeleted etc. can be fired.
    '
    Friend Property DontFireCellChangeEvent() As Boolean
        Get
            Return Me._dontFireCellChangeEvent
        End Get
        Set(ByVal value As Boolean)
            Me._dontFireCellChangeEvent = value
        End Set
    End Property

#Region "Column AutoSize"

    ''' <summary>
    ''' This holds the args of the last BeforeAutoSizeEdit that was not cancelled. It is set to
    ''' Nothing before each firing and again in OnEditorAfterExitEditMode.
    ''' </summary>
    Friend Property LastAutoSizeEditEventArgs() As CancelableAutoSizeEditEventArgs
        Get
            Return Me._lastAutoSizeEditEventArgs
        End Get

        Set(ByVal value As CancelableAutoSizeEditEventArgs)
            Me._lastAutoSizeEditEventArgs = value
        End Set
    End Property

#End Region

#Region "EmbeddableElementBeingEdited"
    ' If the embeddable element is being edited (meaning its editor is hooked in to the
    ' layout in which the embeddable element exists), this property will return it.
    ' 
    Friend Property EmbeddableElementBeingEdited() As EmbeddableUIElementBase
        Get
            Return Me._embeddableElementBeingEdited
        End Get
        Set(ByVal value As EmbeddableUIElementBase)
            ' Only Nothing clears the two scroll region properties. A non-null element leaves
            ' them as they were, so callers set them separately.
            Me._embeddableElementBeingEdited = value

            ' If set to null, then unset the scroll region associated with the element being
            ' edited.
            '
            If Me._embeddableElementBeingEdited Is Nothing Then
                Me.EmbeddableElementBeingEdited_ColScrollRegion = Nothing
                Me.EmbeddableElementBeingEdited_RowScrollRegion = Nothing
            End If
        End Set
    End Property

    ' 5/9/03
    ' The UI elements no longer store a reference to their scroll region, and elements
    ' are no longer created for all rows and columns, so retrieving the scroll region of
    ' an element may return null. We still need to know the scroll region of the element
    ' being edited for the purposes of exiting edit mode. We can achieve this using these
    ' properties EmbeddableElementBeingEdited_RowScrollRegion and
    ' EmbeddableElementBeingEdited_ColScrollRegion.
    '
    Friend Property EmbeddableElementBeingEdited_RowScrollRegion() As RowScrollRegion
        Get
            Return Me._embeddableElementBeingEdited_RowScrollRegion
        End Get
        Set(ByVal value As RowScrollRegion)
            Me._embeddableElementBeingEdited_RowScrollRegion = value
        End Set
    End Property

    Friend Property EmbeddableElementBeingEdited_ColScrollRegion() As ColScrollRegion
        Get
            Return Me._embeddableElementBeingEdited_ColScrollRegion
        End Get
        Set(ByVal value As ColScrollRegion)
            Me._embeddableElementBeingEdited_ColScrollRegion = value
        End Set
    End Property

#End Region

#Region "CancellingEditOperationFlag"

    ' This flag indicates whether we are canceling edit operation or 
    ' committing changes. In other words on exit edit mode, if this flag
    ' is set then ignore anything and go straight to exiting edit mode.
    '
    Friend Property CancellingEditOperationFlag() As Boolean
        Get
            Return Me._cancellingEditOperationFlag
        End Get
        Set(ByVal value As Boolean)
            Me._cancellingEditOperationFlag = value
        End Set
    End Property

#End Region

#Region "ForceExitEditOperationFlag"

    ' This flag indicates whether we are forcibly canceling edit operation i.e. user 
    ' explicitly exitted the cell in edit mode. In that case, the grid shouldn't prevent the cell
    ' from exiting the edit mode or entering edit mode.
    '
    Friend Property ForceExitEditOperationFlag() As Boolean
        Get
            Return Me._forceExitEditOperationFlag
        End Get
        Set(ByVal value As Boolean)
            Me._forceExitEditOperationFlag = value
        End Set
    End Property

#End Region

    ' 10/11/04 BR00390
    ' Added CellInEditMode and EditorInEditMode properties.
    '
#Region "CellInEditMode"

    ''' <summary>
    ''' Only the active cell is considered. A cell in edit mode that is not active is not
    ''' returned.
    ''' </summary>
    Friend ReadOnly Property CellInEditMode() As UltraGridCell
        Get
            Dim currentCell As UltraGridCell = Me.ActiveCell
            If currentCell IsNot Nothing AndAlso currentCell.IsInEditMode Then
                Return currentCell
            End If

            Return Nothing
        End Get
    End Property

#End Region

#Region "EditorInEditMode"

    ''' <summary>
    ''' Both the active cell and its resolved editor must be in edit mode.
    ''' </summary>
    Friend ReadOnly Property EditorInEditMode() As EmbeddableEditorBase
        Get
            Dim cell As UltraGridCell = Me.CellInEditMode
            If cell IsNot Nothing Then
                Dim editor As EmbeddableEditorBase = cell.EditorResolved
                If editor IsNot Nothing AndAlso editor.IsInEditMode Then
                    Return editor
                End If
            End If

            Return Nothing
        End Get
    End Property

#End Region

#Region "HookIntoEditor"

    ''' <summary>
    ''' At most one editor is hooked at a time. Hooking the same editor again is a no-op, so its
    ''' handlers are never added twice.
    ''' </summary>
    Friend Sub HookIntoEditor(ByVal editor As EmbeddableEditorBase)
        If Me.lastHookedEditor Is editor Then
            Return
        End If

        ' The previous editor is unhooked before the new one is hooked, so events from both
        ' never reach the grid together.
        Me.UnHookFromEditor()

        Me.lastHookedEditor = editor

        AddHandler Me.lastHookedEditor.BeforeEnterEditMode, Me.EmbeddableEditor_BeforeEnterEditModeEventHandler
        AddHandler Me.lastHookedEditor.AfterEnterEditMode, Me.EmbeddableEditor_AfterEnterEditModeEventHandler
        AddHandler Me.lastHookedEditor.BeforeExitEditMode, Me.EmbeddableEditor_BeforeExitEditModeEventHandler
        AddHandler Me.lastHookedEditor.AfterExitEditMode, Me.EmbeddableEditor_AfterExitEditModeEventHandler

        ' UnHookFromEditor checks SupportsDropDown again. Its value must be the same at unhook
        ' time for these handlers to be removed.
        If Me.lastHookedEditor.SupportsDropDown Then
            AddHandler Me.lastHookedEditor.BeforeDropDown, Me.EmbeddableEditor_BeforeDropDownEventHandler
            AddHandler Me.lastHookedEditor.AfterCloseUp, Me.EmbeddableEditor_AfterCloseupEventHandler
            AddHandler Me.lastHookedEditor.SelectionChanged, Me.EmbeddableEditor_SelectionChangedEventHandler
        End If

        AddHandler Me.lastHookedEditor.KeyDown, Me.EmbeddableEditor_KeyDownEventHandler
        AddHandler Me.lastHookedEditor.KeyUp, Me.EmbeddableEditor_KeyUpEventHandler
        AddHandler Me.lastHookedEditor.KeyPress, Me.EmbeddableEditor_KeyPressEventHandler
    End Sub

#End Region

#Region "UnHookFromEditor"

    Friend Sub UnHookFromEditor()
        If Me.lastHookedEditor IsNot Nothing Then
            RemoveHandler Me.lastHookedEditor.BeforeEnterEditMode, Me.EmbeddableEditor_BeforeEnterEditModeEventHandler
            RemoveHandler Me.lastHookedEditor.AfterEnterEditMode, Me.EmbeddableEditor_AfterEnterEditModeEventHandler
            RemoveHandler Me.lastHookedEditor.BeforeExitEditMode, Me.EmbeddableEditor_BeforeExitEditModeEventHandler
            RemoveHandler Me.lastHookedEditor.AfterExitEditMode, Me.EmbeddableEditor_AfterExitEditModeEventHandler

            If Me.lastHookedEditor.SupportsDropDown Then
                RemoveHandler Me.lastHookedEditor.BeforeDropDown, Me.EmbeddableEditor_BeforeDropDownEventHandler
                RemoveHandler Me.lastHookedEditor.AfterCloseUp, Me.EmbeddableEditor_AfterCloseupEventHandler
                RemoveHandler Me.lastHookedEditor.SelectionChanged, Me.EmbeddableEditor_SelectionChangedEventHandler
            End If

            RemoveHandler Me.lastHookedEditor.KeyDown, Me.EmbeddableEditor_KeyDownEventHandler
            RemoveHandler Me.lastHookedEditor.KeyUp, Me.EmbeddableEditor_KeyUpEventHandler
            RemoveHandler Me.lastHookedEditor.KeyPress, Me.EmbeddableEditor_KeyPressEventHandler

            ' Clearing the field lets the next HookIntoEditor call hook any editor, including
            ' the same one.
            Me.lastHookedEditor = Nothing
        End If
    End Sub

#End Region

#Region "EmbeddableEditor_KeyDownEventHandler"

    ''' <summary>
    ''' Each handler delegate is created on first use and reused, so RemoveHandler receives the
    ''' same delegate that AddHandler was given.
    ''' </summary>
    Friend ReadOnly Property EmbeddableEditor_KeyDownEventHandler() As KeyEventHandler
        Get
            If Me._embeddableEditor_KeyDownEventHandler Is Nothing Then
                Me._embeddableEditor_KeyDownEventHandler = New KeyEventHandler(AddressOf Me.OnEditorKeyDown)
            End If
            Return Me._embeddableEditor_KeyDownEventHandler
        End Get
    End Property

#End Region

#Region "EmbeddableEditor_KeyUpEventHandler"

    Friend ReadOnly Property EmbeddableEditor_KeyUpEventHandler() As KeyEventHandler
        Get
            If Me._embeddableEditor_KeyUpEventHandler Is Nothing Then
                Me._embeddableEditor_KeyUpEventHandler = New KeyEventHandler(AddressOf Me.OnEditorKeyUp)
            End If
            Return Me._embeddableEditor_KeyUpEventHandler
        End Get
    End Property

#End Region

#Region "EmbeddableEditor_KeyPressEventHandler"

    Friend ReadOnly Property EmbeddableEditor_KeyPressEventHandler() As KeyPressEventHandler
        Get
            If Me._embeddableEditor_KeyPressEventHandler Is Nothing Then
                Me._embeddableEditor_KeyPressEventHandler = New KeyPressEventHandler(AddressOf Me.OnEditorKeyPress)
            End If
            Return Me._embeddableEditor_KeyPressEventHandler
        End Get
    End Property

#End Region

#Region "EmbeddableEditor_AfterExitEditModeEventHandler"

    Friend ReadOnly Property EmbeddableEditor_AfterExitEditModeEventHandler() As EventHandler
        Get
            If Me._embeddableEditor_AfterExitEditModeEventHandler Is Nothing Then
                Me._embeddableEditor_AfterExitEditModeEventHandler = New System.EventHandler(AddressOf Me.OnEditorAfterExitEditMode)
            End If
            Return Me._embeddableEditor_AfterExitEditModeEventHandler
        End Get
    End Property

#End Region

#Region "EmbeddableEditor_BeforeExitEditModeEventHandler"

    Friend ReadOnly Property EmbeddableEditor_BeforeExitEditModeEventHandler() As Infragistics.Win.BeforeExitEditModeEventHandler
        Get
            If Me._embeddableEditor_BeforeExitEditModeEventHandler Is Nothing Then
                Me._embeddableEditor_BeforeExitEditModeEventHandler = New Infragistics.Win.BeforeExitEditModeEventHandler(AddressOf Me.OnEditorBeforeExitEditMode)
            End If
            Return Me._embeddableEditor_BeforeExitEditModeEventHandler
        End Get
    End Property

#End Region

#Region "EmbeddableEditor_AfterEnterEditModeEventHandler"

    Friend ReadOnly Property EmbeddableEditor_AfterEnterEditModeEventHandler() As EventHandler
        Get
            If Me._embeddableEditor_AfterEnterEditModeEventHandler Is Nothing Then
                Me._embeddableEditor_AfterEnterEditModeEventHandler = New System.EventHandler(AddressOf Me.OnEditorAfterEnterEditMode)
            End If
            Return Me._embeddableEditor_AfterEnterEditModeEventHandler
        End Get
    End Property

#End Region

#Region "EmbeddableEditor_BeforeEnterEditModeEventHandler"

    Friend ReadOnly Property EmbeddableEditor_BeforeEnterEditModeEventHandler() As CancelEventHandler
        Get
            If Me._embeddableEditor_BeforeEnterEditModeEventHandler Is Nothing Then
                Me._embeddableEditor_BeforeEnterEditModeEventHandler = New CancelEventHandler(AddressOf Me.OnEditorBeforeEnterEditMode)
            End If
            Return Me._embeddableEditor_BeforeEnterEditModeEventHandler
        End Get
    End Property

#End Region

#Region "EmbeddableEditor_BeforeDropDownEventHandler"

    Friend ReadOnly Property EmbeddableEditor_BeforeDropDownEventHandler() As CancelEventHandler
        Get
            If Me._embeddableEditor_BeforeDropDownEventHandler Is Nothing Then
                Me._embeddableEditor_BeforeDropDownEventHandler = New CancelEventHandler(AddressOf Me.OnEditorBeforeDropDown)
            End If
            Return Me._embeddableEditor_BeforeDropDownEventHandler
        End Get
    End Property

#End Region

#Region "EmbeddableEditor_AfterCloseupEventHandler"

    Friend ReadOnly Property EmbeddableEditor_AfterCloseupEventHandler() As EventHandler
        Get
            If Me._embeddableEditor_AfterCloseupEventHandler Is Nothing Then
                Me._embeddableEditor_AfterCloseupEventHandler = New EventHandler(AddressOf Me.OnEditorAfterCloseup)
            End If
            Return Me._embeddableEditor_AfterCloseupEventHandler
        End Get
    End Property

#End Region

#Region "EmbeddableEditor_SelectionChangedEventHandler"

    Friend ReadOnly Property EmbeddableEditor_SelectionChangedEventHandler() As EventHandler
        Get
            If Me._embeddableEditor_SelectionChangedEventHandler Is Nothing Then
                Me._embeddableEditor_SelectionChangedEventHandler = New EventHandler(AddressOf Me.OnEditorSelectionChanged)
            End If
            Return Me._embeddableEditor_SelectionChangedEventHandler
        End Get
    End Property

#End Region

#Region "OnEditorBeforeDropDown"

    ''' <summary>
    ''' Drop-down events are relayed only while the active cell is in edit mode. The grid's
    ''' Cancel is copied back, so a BeforeCellListDropDown handler can stop the list from
    ''' opening.
    ''' </summary>
    Friend Sub OnEditorBeforeDropDown(ByVal sender As Object, ByVal e As CancelEventArgs)
        Dim gridControl As UltraGrid = TryCast(Me.Grid, UltraGrid)
        Dim cell As UltraGridCell = Me.ActiveCell

        If cell Is Nothing OrElse Not cell.IsInEditMode Then
            Return
        End If

        If gridControl IsNot Nothing Then
            Dim args As New CancelableCellEventArgs(cell)
            gridControl.FireEvent(GridEventIds.BeforeCellListDropDown, args)
            e.Cancel = args.Cancel
        End If
    End Sub

#End Region

#Region "OnEditorSelectionChanged"

    ''' <summary>
    ''' Editor list selections are relayed as CellListSelect only while the active cell is in
    ''' edit mode.
    ''' </summary>
    Friend Sub OnEditorSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim gridControl As UltraGrid = TryCast(Me.Grid, UltraGrid)
        Dim cell As UltraGridCell = Me.ActiveCell

        If cell Is Nothing OrElse Not cell.IsInEditMode Then
            Return
        End If

        If gridControl IsNot Nothing Then
            Dim args As New CellEventArgs(cell)
            gridControl.FireEvent(GridEventIds.CellListSelect, args)
        End If
    End Sub

#End Region

#Region "OnEditorAfterCloseup"

    ''' <summary>
    ''' Close-ups are relayed as AfterCellListCloseUp only while the active cell is in edit
    ''' mode.
    ''' </summary>
    Friend Sub OnEditorAfterCloseup(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim gridControl As UltraGrid = TryCast(Me.Grid, UltraGrid)
        Dim cell As UltraGridCell = Me.ActiveCell

        If cell Is Nothing OrElse Not cell.IsInEditMode Then
            Return
        End If

        If gridControl IsNot Nothing Then
            Dim args As New CellEventArgs(cell)
            gridControl.FireEvent(GridEventIds.AfterCellListCloseUp, args)
        End If
    End Sub

#End Region

#Region "OnEditorKeyDown"

    ''' <summary>
    ''' Keys pressed in the hooked editor are passed to the grid's forwarded-key handlers.
    ''' </summary>
    Friend Sub OnEditorKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim gridControl As UltraGrid = TryCast(Me.Grid, UltraGrid)

        gridControl.OnKeyDownForwarded(e)
    End Sub

#End Region

#Region "OnEditorKeyUp"

    Friend Sub OnEditorKeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim gridControl As UltraGrid = TryCast(Me.Grid, UltraGrid)

        gridControl.OnKeyUpForwarded(e)
    End Sub

#End Region

#Region "OnEditorKeyPress"

    Friend Sub OnEditorKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim gridControl As UltraGrid = TryCast(Me.Grid, UltraGrid)

        gridControl.OnKeyPressForwarded(e)
    End Sub

#End Region

#Region "OnEditorBeforeEnterEditMode"

    Friend Sub OnEditorBeforeEnterEditMode(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' Both flags are cleared at the start of every edit session, so values from a previous
        ' session cannot affect this one.
        Me._forceExitEditOperationFlag = False
        Me._cancellingEditOperationFlag = False

        Dim gridControl As UltraGrid = TryCast(Me.Grid, UltraGrid)

        If gridControl IsNot Nothing Then
            ' The editor's own args are passed through, so a grid handler that cancels also
            ' stops the editor from entering edit mode.
            gridControl.FireEvent(GridEventIds.BeforeEnterEditMode, e)
        End If

        ' Fire BeforeAutoSizeEdit if the cell has some editing info.
        '
        Dim cell As UltraGridCell = Me.ActiveCell

        ' The auto-size event fires only when entry was not cancelled and the column's
        ' AutoSizeEdit is exactly True.
        If Not e.Cancel AndAlso gridControl IsNot Nothing AndAlso cell IsNot Nothing _
            AndAlso DefaultableBoolean.True = cell.Column.AutoSizeEdit Then
            Me.LastAutoSizeEditEventArgs = Nothing

            Dim args As New CancelableAutoSizeEditEventArgs(cell.Column.AutoSizeEdit)
            gridControl.FireEvent(GridEventIds.BeforeAutoSizeEdit, args)
            If Not args.Cancel Then
                Me.LastAutoSizeEditEventArgs = args
            End If
        End If
    End Sub

#End Region

#Region "OnEditorAfterEnterEditMode"

    Friend Sub OnEditorAfterEnterEditMode(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim gridControl As UltraGrid = TryCast(Me.Grid, UltraGrid)
        Dim cell As UltraGridCell = Me.ActiveCell

        If cell Is Nothing Then
            Return
        End If

        ' The cell is updated before AfterEnterEditMode fires, so handlers see the cell
        ' already in edit mode. With no active cell, the event is not fired.
        cell.OnAfterCellEnterEditMode()

        If gridControl IsNot Nothing Then
            gridControl.FireEvent(GridEventIds.AfterEnterEditMode, e)
        End If

    End Sub

#End Region

#Region "OnEditorBeforeExitEditMode"

    ''' <summary>
    ''' Exit is decided in three steps. First the grid's BeforeExitEditMode runs, then the edit
    ''' value is committed, then the editor's Cancel is set. With neither flag set, a handler
    ''' that cancels stops the exit before any commit. With ForceExitEditOperationFlag set, the
    ''' handler's Cancel and a failed commit can never cancel the exit. With
    ''' CancellingEditOperationFlag set, the commit step is skipped, so the edited value is not
    ''' committed.
    ''' </summary>
    Friend Sub OnEditorBeforeExitEditMode(ByVal sender As Object, ByVal e As Infragistics.Win.BeforeExitEditModeEventArgs)
        Dim gridControl As UltraGrid = TryCast(Me.Grid, UltraGrid)

        If gridControl IsNot Nothing AndAlso Me.CellInEditMode IsNot Nothing Then
            ' Both flags are passed to the grid's args so handlers can tell a forced or
            ' cancelling exit from an ordinary one.
            Dim args As New BeforeExitEditModeEventArgs(Me.ForceExitEditOperationFlag,
                Me.CancellingEditOperationFlag)
            gridControl.FireEvent(GridEventIds.BeforeExitEditMode, args)

            ' If ForceExitEditOperationFlag is set, the cancel flag of the
            ' event args is ignored.
            If Not Me.ForceExitEditOperationFlag Then
                e.Cancel = args.Cancel
            End If

            If e.Cancel AndAlso Not Me.ForceExitEditOperationFlag Then
                Return
            End If
        End If

        If Not Me.CancellingEditOperationFlag Then
            Dim editCell As UltraGridCell = Me.CellInEditMode

            If editCell IsNot Nothing Then
                Dim cancel As Boolean = False

                ' A failed commit cancels the exit only when CommitEditValue also reports
                ' cancel and the exit is not forced. A failure with cancel left False returns
                ' without touching e.Cancel, so the editor still leaves edit mode.
                If Not editCell.CommitEditValue(cancel, True) Then
                    If cancel AndAlso Not Me.ForceExitEditOperationFlag Then
                        e.Cancel = True
                    End If

                    Return
                End If
            End If
        End If
    End Sub

#End Region

#Region "OnEditorAfterExitEditMode"

    Friend Sub OnEditorAfterExitEditMode(ByVal sender As Object, ByVal e As System.EventArgs)
        ' 4/24/06
        ' Use ActiveCell instead of CellInEditMode. If the active cell is null,
        ' don't do anything.
        Dim cell As UltraGridCell = Me.ActiveCell

        If cell IsNot Nothing Then
            cell.OnAfterCellExitEditMode()
        End If

        ' Through the property setter, this also clears both scroll region references of the
        ' edited element.
        Me.EmbeddableElementBeingEdited = Nothing
        Me._forceExitEditOperationFlag = False
        Me._cancellingEditOperationFlag = False
        Me._lastAutoSizeEditEventArgs = Nothing

        ' Fire this event after the cell is already out of edit mode and we
        ' have reset everything here. That's because the application might
        ' programatically affect something that should not happen in an
        ' unestablished state.
        '
        Dim gridControl As UltraGrid = TryCast(Me.Grid, UltraGrid)

        If gridControl IsNot Nothing Then
            gridControl.FireEvent(GridEventIds.AfterExitEditMode, e)
        End If
    End Sub

#End Region

#Region "RemoveTabKeyActions"

    Friend Sub RemoveTabKeyActions(ByVal mappings As Infragistics.Win.UltraWinMaskedEdit.KeyActionMappings)
        If mappings IsNot Nothing Then
            ' The loop runs backwards because Remove(i) shifts later entries down. With Tab
            ' mappings at indexes 2 and 3, a forward loop would remove 2, move the other
            ' mapping into 2, and then skip it at 3.
            For i As Integer = mappings.Count - 1 To 0 Step -1
                ' Remove only the KeyActionMapping for Tab since
                ' we will want it to navigate out of the multi-element
                ' cell (the date time cell for example), instead of letting
                ' the masked edit handle it.
                '
                If Keys.Tab = mappings(i).KeyCode Then
                    mappings.Remove(i)
                End If
            Next
        End If
    End Sub

#End Region

#Region "EditorWithMask"

    ''' <summary>
    ''' The mask editor is created once per layout and shared. It is set up at creation to
    ''' report invalid characters through the grid's Error event, never to beep on invalid
    ''' operations, and to leave Tab to the grid.
    ''' </summary>
    Friend ReadOnly Property EditorWithMask() As EditorWithMask
        Get
            If Me._editorWithMask Is Nothing Then
                Me._editorWithMask = New EditorWithMask()

                AddHandler Me._editorWithMask.InvalidChar, AddressOf OnMaskEditControlInvalidChar
                AddHandler Me._editorWithMask.InvalidOperation, AddressOf OnMaskEditControlInvalidOperation

                Me.RemoveTabKeyActions(Me._editorWithMask.KeyActionMappings)
            End If

            Return Me._editorWithMask
        End Get
    End Property


    Private Sub OnMaskEditControlInvalidChar(
        ByVal sender As Object,
        ByVal e As Infragistics.Win.UltraWinMaskedEdit.InvalidCharEventArgs)
        Dim gridControl As UltraGrid = TryCast(Me.Grid, UltraGrid)

        If gridControl Is Nothing Then
            Return
        End If

        Dim maskEditor As EditorWithMask = TryCast(Me.EditorInEditMode, EditorWithMask)

        If maskEditor IsNot Nothing AndAlso maskEditor.IsInEditMode Then
            ' The position is the index of e.DisplayChar in the editor's DisplayChars, or 0
            ' when DisplayChars is Nothing.
            Dim errorInfo As New MaskErrorInfo("" & e.Char,
                 If(Me.EditorWithMask.DisplayChars IsNot Nothing, Me.EditorWithMask.DisplayChars.IndexOf(e.DisplayChar), 0))

            ' 12/30/02
            ' Fire the Error event with the mask error info when the user types
            ' a character that is not valid at the current display character.
            '
            Dim errorArgs As New ErrorEventArgs(errorInfo, "Invalid character typed.")

            gridControl.FireEvent(GridEventIds.Error, errorArgs)

            ' If the event handler cancels the beep via CancelBeep, then
            ' do not beep.
            '
            e.Beep = Not errorArgs.MaskErrorInfo.CancelBeep
        End If
    End Sub

    Private Sub OnMaskEditControlInvalidOperation(
        ByVal sender As Object,
        ByVal e As Infragistics.Win.UltraWinMaskedEdit.InvalidOperationEventArgs)
        ' Invalid operations never beep and raise no grid event.
        e.Beep = False
    End Sub

#End Region

#Region "EditorWithText"

    Friend ReadOnly Property EditorWithText() As EditorWithText
        Get
            If Me._editorWithText Is Nothing Then
                Me._editorWithText = New EditorWithText()
            End If
            Return Me._editorWithText
        End Get
    End Property

#End Region

#Region "ColorPickerEditor"

    Friend ReadOnly Property ColorPickerEditor() As ColorPickerEditor
        Get
            If Me._colorPickerEditor Is Nothing Then
                Me._colorPickerEditor = New ColorPickerEditor()
            End If
            Return Me._colorPickerEditor
        End Get
    End Property

#End Region

#Region "CheckEditorTriState"

    ''' <summary>
    ''' This is a separate instance from CheckEditor because ThreeState is set on the instance
    ''' itself. Both are shared by all cells that use them.
    ''' </summary>
    Friend ReadOnly Property CheckEditorTriState() As CheckEditor
        Get
            If Me._checkEditorTriState Is Nothing Then
                Me._checkEditorTriState = New CheckEditor()
                Me._checkEditorTriState.ThreeState = True
                Me._checkEditorTriState.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter ' 1/10/06 BR08387

            End If

            Return Me._checkEditorTriState
        End Get
    End Property
#End Region

#Region "ImageRenderer"

    Friend ReadOnly Property ImageRenderer() As EmbeddableImageRenderer
        Get
            If Me._imageRenderer Is Nothing Then
                Me._imageRenderer = New EmbeddableImageRenderer()
                Me._imageRenderer.DrawBorderShadow = False
            End If
            Return Me._imageRenderer
        End Get
    End Property

#End Region

#Region "CheckEditor"

    Friend ReadOnly Property CheckEditor() As CheckEditor
        Get
            If Me._checkEditor Is Nothing Then
                Me._checkEditor = New CheckEditor()
                Me._checkEditor.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter ' 1/10/06 BR08387
            End If
            Return Me._checkEditor
        End Get
    End Property

#End Region

#Region "DateTimeEditor"

    Friend ReadOnly Property DateTimeEditor() As DateTimeEditor
        Get
            If Me._dateTimeEditor Is Nothing Then
                Me._dateTimeEditor = New DateTimeEditor()
                ' As with the mask editor, Tab mappings are removed once, at creation.
                Me.RemoveTabKeyActions(Me._dateTimeEditor.KeyActionMappings)
            End If

            Return Me._dateTimeEditor
        End Get
    End Property

#End Region

#Region "MaxBandDepth"

    <LocalizedCategoryAttribute("LC_Behavior")>
    <LocalizedDescriptionAttribute("LD_UltraGridLayout_P_MaxBandDepth")>
    Public Property MaxBandDepth() As Integer
        Get
            Return Me._maxBandDepth
        End Get
        Set(ByVal value As Integer)
            ' The valid range is 1 to MAX_BAND_DEPTH inclusive. An out-of-range value throws
            ' and leaves the field unchanged. This setter raises no change notification.
            If value < 1 OrElse
                value > UltraGridBand.MAX_BAND_DEPTH Then
                Throw New ArgumentOutOfRangeException(Infragistics.Shared.SR.GetString("LE_ArgumentNullException_184"),
                    Infragistics.Shared.SR.GetString("LE_ArgumentNullException_335"))
            End If

            Me._maxBandDepth = value
        End Set
    End Property

    Protected Function ShouldSerializeMaxBandDepth() As Boolean
        ' MAX_BAND_DEPTH is the reset value, so only a smaller depth is serialized.
        Return UltraGridBand.MAX_BAND_DEPTH <> Me.MaxBandDepth
    End Function

    Public Sub ResetMaxBandDepth()
        Me.MaxBandDepth = UltraGridBand.MAX_BAND_DEPTH
    End Sub

    ''' <summary>
    ''' This reads maxBandDepthCurrentlyEnforced, not MaxBandDepth.
    ''' </summary>
    Friend ReadOnly Property MaxBandDepthEnforced() As Integer
        Get
            Return Me.maxBandDepthCurrentlyEnforced
        End Get
    End Property

#End Region

#Region "PriorityScrolling"

    <LocalizedCategoryAttribute("LC_Behavior")>
    <LocalizedDescriptionAttribute("LD_DisplayLayoutTypeConverter_P_PriorityScrolling")>
    Public Property PriorityScrolling() As Boolean
        Get
            Return Me._priorityScrolling
        End Get
        Set(ByVal value As Boolean)
            ' An unchanged value skips both the region sync and the notification.
            If value = Me._priorityScrolling Then
                Return
            End If

            Me._priorityScrolling = value

            ' 4/23/02
            ' Set the new PriorityScrolling value on the scroll region's
            ' scroll bar info.
            '
            Me.SyncronizePriorityScrollingToScrollRegions()

            MyBase.NotifyPropChange(PropertyIds.PriorityScrolling)
        End Set
    End Property

    ''' <summary>
    ''' Only regions that exist and have scroll bar info receive the value. Nothing here sets it
    ''' on regions created later.
    ''' </summary>
    Private Sub SyncronizePriorityScrollingToScrollRegions()
        ' 4/23/02
        ' Set the new priorityScrolling value on the scroll region's
        ' scroll bar info.
        '
        If Me._rowScrollRegions IsNot Nothing Then
            For i As Integer = 0 To Me._rowScrollRegions.Count - 1
                Dim tmpSR As ScrollRegionBase = Me._rowScrollRegions(i)

                If tmpSR IsNot Nothing AndAlso tmpSR.HasScrollBarInfo Then
                    tmpSR.ScrollBarInfo.PriorityScrolling = Me.PriorityScrolling
                End If
            Next
        End If

        ' set the value on the grid Column scroll regions collection
        If Me._colScrollRegions IsNot Nothing Then
            For i As Integer = 0 To Me._colScrollRegions.Count - 1
                Dim tmpSR As ScrollRegionBase = Me._colScrollRegions(i)

                If tmpSR IsNot Nothing AndAlso tmpSR.HasScrollBarInfo Then
                    tmpSR.ScrollBarInfo.PriorityScrolling = Me.PriorityScrolling
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' False is the default, so only True is serialized.
    ''' </summary>
    Protected Function ShouldSerializePriorityScrolling() As Boolean
        Return Me._priorityScrolling
    End Function

    Public Sub ResetPriorityScrolling()
        Me.PriorityScrolling = False
    End Sub

#End Region

    ' 5/17/04
    ' Added FilterDropDownButtonImage and FilterDropDownButtonImageActive properties.
    '
#Region "FilterDropDownButtonImage"

    <LocalizedCategoryAttribute("LC_Appearance")>
    <LocalizedDescriptionAttribute("LDR_FilterDropDownButtonImage")>
    Public Property FilterDropDownButtonImage() As Image
        Get
            ' A stored image wins. Otherwise the resource image is returned, whether or not a
            ' grid is attached.
            If Me._filterDropDownButtonImage IsNot Nothing Then
                Return Me._filterDropDownButtonImage
            End If

            ' 8/13/04 UWG3505
            ' Don't set the filterDropDownButtonImage to the resource image set by the 
            ' UltraGrid, but rather set them when we serialize it. This way they are set
            ' to the 'official' values every time we set the layout to grid.
            ' 
            If Me.Grid Is Nothing Then
                Return Me.FilterDropDownButtonImageFromResource
            End If

            Return Me.FilterDropDownButtonImageFromResource
        End Get
        Set(ByVal value As Image)
            If value Is Me._filterDropDownButtonImage Then
                Return
            End If

            Dim gridControl As UltraGrid = TryCast(Me.Grid, UltraGrid)

            ' Assigning the resource image itself stores Nothing, but only while the layout
            ' belongs to an UltraGrid. The value then counts as unset and the getter keeps
            ' falling back to the resource image.
            If gridControl IsNot Nothing AndAlso Me.FilterDropDownButtonImageFromResource Is value Then
                Me._filterDropDownButtonImage = Nothing
            Else
                Me._filterDropDownButtonImage = value
            End If

            Me.DirtyGridElement(False, True)

            MyBase.NotifyPropChange(PropertyIds.FilterDropDownButtonImage)
        End Set
    End Property

    Friend ReadOnly Property FilterDropDownButtonImageFromResource() As Image
        Get
            ' The resource image is loaded once per layout and cached, including for the
            ' active image derived from it.
            If Me._filterDropDownButtonImageFromResource Is Nothing Then
                ' Gets an image from the resource
                '
                Me._filterDropDownButtonImageFromResource = GetImageFromResourse("filter.bmp")
            End If
            Return Me._filterDropDownButtonImageFromResource
        End Get
    End Property

#End Region

#Region "FilterDropDownButtonImageActive"

    <LocalizedCategoryAttribute("LC_Appearance")>
    <LocalizedDescriptionAttribute("LDR_FilterDropDownButtonImageActive")>
    Public Property FilterDropDownButtonImageActive() As Image
        Get
            If Me._filterDropDownButtonImageActive IsNot Nothing Then
                Return Me._filterDropDownButtonImageActive
            End If

            Return Me.FilterDropDownButtonImageFromResourceActive
        End Get
        Set(ByVal value As Image)
            If value Is Me._filterDropDownButtonImageActive Then
                Return
            End If

            ' Unlike FilterDropDownButtonImage, this check does not depend on the grid.
            ' Assigning the derived image always stores Nothing.
            If Me.FilterDropDownButtonImageFromResourceActive Is value Then
                Me._filterDropDownButtonImageActive = Nothing
            Else
                Me._filterDropDownButtonImageActive = value
            End If

            Me.DirtyGridElement(False, True)

            MyBase.NotifyPropChange(PropertyIds.FilterDropDownButtonImageActive)
        End Set
    End Property

    ''' <summary>
    ''' The active image is built once from the resource image. It is a copy in which every
    ''' pixel whose R, G and B are all 120, all 220 or all 240 becomes opaque (0, 0, 240); every
    ''' other pixel is copied unchanged. For example, (220, 220, 220) becomes (0, 0, 240) while
    ''' (200, 200, 200) stays as it is. If the resource image is not a Bitmap, the result is
    ''' Nothing, nothing is cached, and the work is retried on the next read.
    ''' </summary>
    Friend ReadOnly Property FilterDropDownButtonImageFromResourceActive() As Image
        Get
            If Me.defaultActiveFilterDropDownButtonImage Is Nothing Then
                Dim bitmapDarkBlue As Bitmap = TryCast(Me.FilterDropDownButtonImageFromResource, Bitmap)

                If bitmapDarkBlue IsNot Nothing Then
                    Dim bitmapRoyalBlue As New Bitmap(bitmapDarkBlue)

                    ' x walks the rows and y the columns, which matches the GetPixel(column,
                    ' row) and SetPixel(column, row) argument order.
                    For x As Integer = 0 To bitmapDarkBlue.Height - 1
                        For y As Integer = 0 To bitmapDarkBlue.Width - 1
                            Dim dc As Color = bitmapDarkBlue.GetPixel(y, x)

                            If (dc.R = 120 AndAlso dc.G = 120 AndAlso dc.B = 120) OrElse
                                (dc.R = 220 AndAlso dc.G = 220 AndAlso dc.B = 220) OrElse
                                (dc.R = 240 AndAlso dc.G = 240 AndAlso dc.B = 240) Then
                                dc = Color.FromArgb(0, 0, 240)
                            End If

                            bitmapRoyalBlue.SetPixel(y, x, dc)
                        Next
                    Next

                    Me.defaultActiveFilterDropDownButtonImage = bitmapRoyalBlue
                End If
            End If

            Return Me.defaultActiveFilterDropDownButtonImage
        End Get
    End Property


#End Region


End Class
