Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Runtime.Serialization
Imports System.Security.Permissions
Imports Infragistics.Shared
Imports Infragistics.Shared.Serialization
Imports Infragistics.Win
Imports Infragistics.Win.Layout

''' <summary>
''' Base class from which both column headers and group headers derive.
''' </summary>
<TypeConverter(GetType(ExpandableObjectConverter))> _
Public MustInherit Class HeaderBase
    Inherits GridItemBase
    Implements IValueListOwner
    Implements ILayoutItem
    Implements IGridBagConstraint

    Private fixedHeaderIndicatorValue As FixedHeaderIndicator

#Region "Abstract Members"

    Friend MustOverride ReadOnly Property Hidden() As Boolean

    Friend MustOverride Function IsValidDropArea(ByVal dropLocationInfo As DropLocationInfo, ByVal point As Point) As Boolean

    Friend MustOverride ReadOnly Property DefaultHeaderCaption() As String

    Friend MustOverride ReadOnly Property Extent() As Integer

    ''' <summary>
    ''' Returns the height of the header.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public MustOverride ReadOnly Property Height() As Integer

    Friend MustOverride Function GetActualWidth(ByVal ignoreDraggingWidth As Boolean) As Integer

    ''' <summary>
    ''' Returns the resolved size of the header.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public MustOverride ReadOnly Property SizeResolved() As Size

#End Region 'Abstract Members

    Private originValue As Integer = 0
    Private firstItemValue As Boolean = False
    Private lastItemValue As Boolean = False
    Private captionValue As String = Nothing
    Private appearanceHolder As AppearanceHolder = Nothing
    Private enabledValue As Boolean = True
    Private exclusiveColScrollRegionValue As ColScrollRegion = Nothing
    Private inBeforePosChanged As Boolean = False
    Protected visiblePos As Integer = 0
    Friend proportionalResizeOverride As DefaultableBoolean = DefaultableBoolean.Default
    Private isHeaderFixed As Boolean = False

    Friend Sub New()
    End Sub

    ''' <summary>
    ''' Headers are not tab stops.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Overrides ReadOnly Property IsTabStop() As Boolean
        Get
            Return False
        End Get
    End Property

#Region "ShouldSerialize"

    ''' <summary>
    ''' Indicates if any properties need to be serialized.
    ''' </summary>
    ''' <returns>True if any properties need to be serialized.</returns>
    Protected Friend Function ShouldSerialize() As Boolean
        ' Reset leaves VisiblePosition and Tag unchanged, although both count here.
        Return Me.ShouldSerializeAppearance() OrElse _
            Me.ShouldSerializeTag() OrElse _
            Me.ShouldSerializeCaption() OrElse _
            Me.ShouldSerializeEnabled() OrElse _
            Me.ShouldSerializeVisiblePosition() OrElse _
            Me.ShouldSerializeExclusiveColScrollRegion() OrElse _
            Me.ShouldSerializeFixed() OrElse _
            Me.ShouldSerializeFixedHeaderIndicator()
    End Function

#End Region 'ShouldSerialize

#Region "Reset"

    ''' <summary>
    ''' Resets the properties of the object to their default values.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">Call <b>Reset</b> to reset properties of the object to their default values.</p>
    ''' </remarks>
    Public Sub Reset()
        Me.ResetAppearance()
        Me.ResetCaption()
        Me.ResetEnabled()
        Me.ResetExclusiveColScrollRegion()
        Me.ResetFixed()
        Me.ResetFixedHeaderIndicator()
    End Sub

#End Region 'Reset

    Friend Overridable Property FirstItem() As Boolean
        Get
            Return Me.firstItemValue
        End Get
        Set(ByVal value As Boolean)
            Me.firstItemValue = value
        End Set
    End Property

    Friend Sub InitializeFrom(ByVal source As HeaderBase, ByVal propertyCategories As PropertyCategories)
        Dim copyProps As Boolean = (propertyCategories And PropertyCategories.Bands) <> 0
        If copyProps AndAlso Me.IsGroup Then
            ' For a group header the Bands bit alone is not enough to copy: every bit of the
            ' mask 12 must also be present in propertyCategories, or nothing is copied at all.
            copyProps = (12 = (CInt(propertyCategories) And 12))
        End If

        If Not copyProps Then
            Return
        End If

        Me.enabledValue = source.enabledValue

        If source.appearanceHolder IsNot Nothing Then
            Me.appearanceHolder = source.appearanceHolder.Clone()
            AddHandler Me.appearanceHolder.SubObjectPropChanged, Me.SubObjectPropChangeHandler
        Else
            Me.ResetAppearance()
        End If

        ' Assigning through Caption raises the caption change notification. A source that
        ' never set a caption copies Nothing, so this header keeps following its own default
        ' caption.
        Me.Caption = source.captionValue

        ' The scroll region is matched by index in this band's own layout, because the source
        ' region may belong to another layout. An index outside this layout's range leaves the
        ' current value in place rather than clearing it.
        If source.exclusiveColScrollRegionValue IsNot Nothing AndAlso Me.Band.Layout.ColScrollRegions IsNot Nothing Then
            Dim index As Integer = source.exclusiveColScrollRegionValue.Index
            If 0 <= index AndAlso index < Me.Band.Layout.ColScrollRegions.Count Then
                Me.exclusiveColScrollRegionValue = Me.Band.Layout.ColScrollRegions(index)
            End If
        End If

        ' The raw field is copied, so an unset position of -1 on the source stays unset here
        ' instead of being turned into a default.
        Me.visiblePos = source.visiblePos

        If source.ShouldSerializeTag() Then
            tagValue = source.Tag
        End If

        ' The fixed state and indicator are written straight to the fields, so the band's
        ' fixed-header version is not bumped and no change notification is raised for them.
        Me.isHeaderFixed = source.isHeaderFixed
        Me.fixedHeaderIndicatorValue = source.fixedHeaderIndicatorValue

    End Sub

    Friend Overridable Property LastItem() As Boolean
        Get
            Return Me.lastItemValue
        End Get
        Set(ByVal value As Boolean)
            Me.lastItemValue = value
        End Set
    End Property

    ''' <summary>
    ''' <p class="body">Returns the <b>UltraGridColumn</b> object associated with this header.</p>
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Column() As UltraGridColumn
        Get
            Return Me.GetColumn()
        End Get
    End Property

    ''' <summary>
    ''' <p class="body">The <b>Group</b> property returns a valid object reference for UltraGridGroup objects.</p>
    ''' </summary>
    ''' <seealso cref="UltraGridGroup">UltraGridGroup</seealso>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Overridable ReadOnly Property Group() As UltraGridGroup
        Get
            Return Nothing
        End Get
    End Property

    Friend Overridable Sub InitSynchronization()
    End Sub

#Region "Caption Property"

    ''' <summary>
    ''' Returns or sets the text displayed in the header.
    ''' </summary>
    ''' <value>
    ''' <p class="body">The <b>Caption</b> property returns or sets the text to be displayed in the header associated with the column or group represented by this
    ''' <b>HeaderBase</b> subclass. When no caption has been set, the default header caption is returned.</p>
    ''' </value>
    <LocalizableAttribute(True)> _
    <EditorAttribute(GetType(Infragistics.Win.Design.MultiLineTextEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <LocalizedDescription("LD_HeaderBase_P_Caption")> _
    <LocalizedCategory("LC_Appearance")> _
    Public Property Caption() As String
        Get
            ' A null caption means the default caption is used, which the subclass supplies
            ' through DefaultHeaderCaption.
            If Me.captionValue Is Nothing Then
                Return Me.DefaultHeaderCaption
            End If
            Return Me.captionValue
        End Get

        Set(ByVal Value As String)
            Me.captionValue = Value
            Me.NotifyPropChange(PropertyIds.Caption, Nothing)
        End Set
    End Property

    ''' <summary>
    ''' Returns a boolean value indicating if the property should be serialized or not.
    ''' </summary>
    ''' <returns>A boolean value indicating if the property should be serialized or not.</returns>
    Protected Overridable Function ShouldSerializeCaption() As Boolean
        If Me.captionValue Is Nothing Then
            Return False
        End If
        ' An explicit caption equal to the default is not serialized.
        Return (Me.captionValue <> Me.DefaultHeaderCaption)
    End Function

    ''' <summary>
    ''' Resets the Caption to the default.
    ''' </summary>
    Public Sub ResetCaption()
        ' Setting Nothing goes back to the default caption and still raises the caption
        ' notification.
        Me.Caption = Nothing
    End Sub

#End Region 'Caption Property

#Region "Origin Property"

    ''' <summary>
    ''' Keeps track of the header's place in the display ordered list
    ''' </summary>
    Friend ReadOnly Property Origin() As Integer
        Get
            Return Me.originValue
        End Get
    End Property

    Friend Sub SetInBeforePosChanged(ByVal newValue As Boolean)
        Me.inBeforePosChanged = newValue
    End Sub

    ''' <summary>
    ''' Sets the origin of the header objects.
    ''' </summary>
    ''' <param name="origin"></param>
    Friend Overridable Sub SetOrigin(ByVal origin As Integer)
        Me.originValue = origin
    End Sub

#End Region 'Origin Property

#Region "CanSelectHeader Property"

    Friend ReadOnly Property CanSelectHeader() As Boolean
        Get
            ' A header cannot be selected when there is no strategy or a none strategy, when
            ' it belongs to a drop-down, or when it is disabled.
            Dim strategy As ISelectionStrategy = Me.SelectionStrategyDefault

            If strategy Is Nothing OrElse TypeOf strategy Is SelectionStrategyNone Then
                Return False
            End If

            If TypeOf Me.Band.Layout.Grid Is UltraDropDownBase Then
                Return False
            End If

            If Me.IsDisabled Then
                Return False
            End If

            Return True
        End Get
    End Property

#End Region 'CanSelectHeader Property

#Region "Selected Property"

    ''' <summary>
    ''' Returns or sets whether the object is selected.
    ''' </summary>
    ''' <value>
    ''' <p class="body">Use the <b>Selected</b> property to determine whether the specified object is selected or to select it programmatically.</p>
    ''' </value>
    ''' <seealso cref="UltraGridBase.Selected">Control.Selected Property</seealso>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property Selected() As Boolean
        Get
            Return Me.selectedValue
        End Get
        Set(ByVal value As Boolean)
            ' Leaving early when the value is unchanged keeps the grid from re-running
            ' selection for an item already in that state.
            If Me.selectedValue = value Then
                Return
            End If

            ' When the owner is an UltraGrid, the grid's selection logic sets the flag and
            ' notifies, so this setter returns without touching selectedValue. Only grids of
            ' other types fall through to the direct assignment below.
            Dim grid As UltraGrid = TryCast(Me.Band.Layout.Grid, UltraGrid)
            If grid IsNot Nothing Then
                Dim singleItemSelect As Boolean = True

                ' Column headers use the band's column selection strategy to decide single or
                ' multiple selection. Group headers, and column headers with no strategy,
                ' always use single-item selection.
                If TypeOf Me Is ColumnHeader Then
                    Dim strategy As SelectionStrategyBase = DirectCast(Me.Band, ISelectionStrategyProvider).SelectionStrategyColumn
                    If strategy IsNot Nothing Then
                        singleItemSelect = strategy.IsSingleSelect
                    End If
                End If
                grid.InternalSelectItem(Me, singleItemSelect, value)
                Return
            End If

            Me.selectedValue = value
            Me.NotifyPropChange(PropertyIds.Selected, Nothing)
        End Set
    End Property

    ''' <summary>
    ''' used by Band and Grid 'Initialize' methods
    ''' </summary>
    Friend Sub SetSelectedFlag(ByVal selected As Boolean)
        ' Unlike the Selected setter, this writes the flag with no notification and without
        ' going through the grid's selection logic.
        Me.selectedValue = selected
    End Sub

#End Region 'Selected Property

    Friend Sub InitAppearanceHolder()
        ' This only re-points an existing holder's collection and never creates one.
        If Me.Band IsNot Nothing AndAlso Me.appearanceHolder IsNot Nothing Then
            Me.appearanceHolder.Collection = Me.Band.Layout.Appearances
        End If
    End Sub

#Region "Appearance Property"

    ''' <summary>
    ''' Determines the appearance of the header.
    ''' </summary>
    ''' <value>
    ''' <p class="body">The <b>Appearance</b> property is used to obtain a reference to an <see cref="Appearance">Appearance</see> object which has the property setting values of the header.</p>
    ''' <p class="body">Use <see cref="Appearance">Appearance</see> objects to specify foreground and background colors, font setting, text alignment and images to be used when rendering an object.</p>
    ''' </value>
    <LocalizedDescription("LD_HeaderBase_P_Appearance")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <LocalizedCategory("LC_Appearance")> _
    Public Property Appearance() As AppearanceBase
        Get
            ' Reading Appearance creates the holder on first use and re-points its collection.
            ' Use HasAppearance to test for an appearance without creating one.
            If Me.appearanceHolder Is Nothing Then
                Me.appearanceHolder = New AppearanceHolder
                AddHandler Me.appearanceHolder.SubObjectPropChanged, Me.SubObjectPropChangeHandler
            End If

            ' update the ApperanceHolder's collection since it could 
            ' have changed if the object has been added to the collection
            ' (or even more likely for overrides) by the owner without
            ' the ApperanceHolder object knowing about it. This will cause
            ' the ApperanceHolders dirtyFlag to be set.
            If Not Me.Band Is Nothing AndAlso _
                Not Me.Band.Layout Is Nothing Then

                Me.appearanceHolder.Collection = _
                    Me.Band.Layout.Appearances

            End If

            Return Me.appearanceHolder.Appearance
        End Get

        Set(ByVal Value As AppearanceBase)
            ' Assignment is skipped only when a holder exists, already has an appearance, and
            ' that appearance is the same instance being assigned.
            If (Me.appearanceHolder Is Nothing) OrElse _
                Not Me.appearanceHolder.HasAppearance OrElse _
                Not (Me.appearanceHolder.Appearance Is Value) Then

                If Me.appearanceHolder Is Nothing Then
                    Me.appearanceHolder = New AppearanceHolder
                    AddHandler Me.appearanceHolder.SubObjectPropChanged, Me.SubObjectPropChangeHandler
                End If

                ' update the ApperanceHolder's collection since it could 
                ' have changed if the object has been added to the collection
                ' (or even more likely for overrides) by the owner without
                ' the ApperanceHolder object knowing about it. This will cause
                ' the ApperanceHolders dirtyFlag to be set.
                If Not Me.Band Is Nothing AndAlso _
                    Not Me.Band.Layout Is Nothing Then

                    Me.appearanceHolder.Collection = _
                        Me.Band.Layout.Appearances

                End If

                Me.appearanceHolder.Appearance = Value

                Me.NotifyPropChange(PropertyIds.Appearance, Nothing)
            End If
        End Set
    End Property

    '''<summary>
    '''Returns whether an <see cref="Appearance">Appearance</see> object has been assigned to the <see cref="HeaderBase.Appearance">Appearance</see> property.
    '''</summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public ReadOnly Property HasAppearance() As Boolean
        Get
            Return ((Not Me.appearanceHolder Is Nothing) AndAlso Me.appearanceHolder.HasAppearance)
        End Get
    End Property

    ''' <summary>
    ''' Indicates if any properties need to be serialized.
    ''' </summary>
    ''' <returns>True if any properties need to be serialized.</returns>
    Protected Function ShouldSerializeAppearance() As Boolean
        Return (Me.HasAppearance AndAlso Me.appearanceHolder.ShouldSerialize())
    End Function

    ''' <summary>
    ''' Resets the Appearance to the default.
    ''' </summary>
    Public Sub ResetAppearance()
        ' Nothing is reset and no notification is raised when no appearance is assigned. The
        ' holder itself is kept after a reset.
        If Me.HasAppearance Then
            Me.appearanceHolder.Reset()
            Me.NotifyPropChange(PropertyIds.Appearance)
        End If
    End Sub

#End Region 'Appearance Property

#Region "Disabled and Enabled"

    ' see if the object has been explicitly disabled
    Friend Overrides ReadOnly Property IsDisabled() As Boolean
        Get
            Return Not Me.enabledValue
        End Get
    End Property

    ''' <summary>
    ''' Gets/sets whether the item can be modified.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">Use 
    ''' <b>Enabled</b> to determine or change whether the column or group represented by this 
    ''' <b>HeaderBase</b> subclass can be modified at run-time.</p>
    ''' </remarks>
    <LocalizedCategory("LC_Behavior")> _
    <LocalizedDescription("LD_HeaderBase_P_Enabled")> _
    Public Property Enabled() As Boolean
        Get
            Return Me.enabledValue
        End Get

        Set(ByVal Value As Boolean)
            ' The notification is raised only on an actual change.
            If Me.enabledValue <> Value Then
                Me.enabledValue = Value
                Me.NotifyPropChange(PropertyIds.Enabled, Nothing)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns a boolean value indicating if the property should be serialized or not.
    ''' </summary>
    ''' <returns>A boolean value indicating if the property should be serialized or not.</returns>
    Protected Function ShouldSerializeEnabled() As Boolean
        Return (Me.enabledValue <> True)
    End Function

    ''' <summary>
    ''' Resets the Enabled to the default.
    ''' </summary>
    Public Sub ResetEnabled()
        Me.Enabled = True
    End Sub

#End Region ' Disabled and Enabled

    Friend Overridable Function GetFirstVisibleCol(ByVal includeNonActivateable As Boolean) As UltraGridColumn
        Return Nothing
    End Function

    Friend Overridable Function GetNextVisibleCol(ByVal column As UltraGridColumn, ByVal includeNonActivateable As Boolean) As UltraGridColumn
        Return Nothing
    End Function

    Friend Overridable Function GetPrevVisibleCol(ByVal column As UltraGridColumn, ByVal includeNonActivateable As Boolean) As UltraGridColumn
        Return Nothing
    End Function

    Friend Overridable Function GetLastVisibleCol(ByVal includeNonActivateable As Boolean) As UltraGridColumn
        Return Nothing
    End Function

    Friend Overridable Function GetVisibleColAbove(ByVal column As UltraGridColumn, ByVal topMost As Boolean, ByVal includeNonActivateable As Boolean) As UltraGridColumn
        Return Nothing
    End Function

    Friend Overridable Function GetVisibleColBelow(ByVal column As UltraGridColumn, ByVal bottomMost As Boolean, ByVal includeNonActivateable As Boolean) As UltraGridColumn
        Return Nothing
    End Function

    ' used to determine if this instance represents 
    ' a group
    Friend Overridable ReadOnly Property IsGroup() As Boolean
        Get
            Return False
        End Get
    End Property

    Friend Overridable Sub AdjustForCellLevel(ByRef rect As Rectangle, _
                                              ByVal row As UltraGridRow)
    End Sub

    Friend Overridable Function AdjustForCellPicture(ByRef rect As Rectangle, ByRef rcPicture As Rectangle, ByRef resolvedCellAppearance As AppearanceData) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Returns the resolved <see cref="ColScrollRegion"/> that a header is fixed to. 
    '''  A column header that belongs to a group uses the region of the group header.
    ''' </summary>
    Friend ReadOnly Property ExclusiveColScrollRegionResolved() As ColScrollRegion
        Get
            ' A column header inside a group always takes the group header's region, even when
            ' the column header has a region of its own.
            Dim csr As ColScrollRegion = Me.ExclusiveColScrollRegion

            ' If the column header belongs to a group then the exclusive
            ' ColScrollRegion of the group header is returned.
            Dim colHeader As ColumnHeader = TryCast(Me, ColumnHeader)
            If colHeader IsNot Nothing AndAlso colHeader.Column.Group IsNot Nothing Then
                csr = colHeader.Column.Group.Header.ExclusiveColScrollRegion
            End If
            Return csr
        End Get
    End Property

#Region "ExclusiveColScrollRegion Property"

    ''' <summary>
    ''' Returns a reference to the <see cref="ColScrollRegion">ColScrollRegion</see> to which the column or group has been fixed.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">Use the <b>ExclusiveColScrollRegion</b> property to identify which col scroll region the column or group should be fixed.</p>
    ''' </remarks>
    ''' <value>
    ''' <p class="body">When the <b>ExclusiveColScrollRegion</b> property is set, the item is fixed into the column scrollregion specified and cannot be moved outside of it.</p>
    ''' <p class="body">If the <b>ExclusiveColScrollRegion</b> property is set to a <see cref="ColScrollRegion">ColScrollRegion</see> object associated with a different layout than the current <see cref="UltraGridLayout">UltraGridLayout </see>, an error is raised.</p>
    ''' </value>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ExclusiveColScrollRegion() As ColScrollRegion
        Get
            ' In card view, auto-fit or row layout this always reads as Nothing. The stored
            ' field is kept, so ShouldSerializeExclusiveColScrollRegion can still report true.
            If (Me.Band.CardView OrElse Band.Layout.AutoFitColumns OrElse Band.UseRowLayoutResolved) Then
                Return Nothing
            End If

            ' If the collection that the scroll region the header was attached to becomes disposed,
            ' drop the reference to the disposed scroll region.
            '
            If Me.exclusiveColScrollRegionValue IsNot Nothing AndAlso _
                Me.exclusiveColScrollRegionValue.Disposed Then
                Me.exclusiveColScrollRegionValue = Nothing
                ' Bump the fixed header version since the fixed header offsets need
                ' to be recalculated.
                '
                If Me.Band IsNot Nothing Then
                    Me.Band.BumpFixedHeadersVerifyVersion(True)
                End If
            End If
            Return Me.exclusiveColScrollRegionValue
        End Get

        Set(ByVal Value As ColScrollRegion)
            If Me.exclusiveColScrollRegionValue IsNot Value Then
                ' A region from another layout is rejected. The check is skipped when the
                ' header has no band.
                If Value IsNot Nothing AndAlso Me.Band IsNot Nothing AndAlso _
                   Value.Layout IsNot Me.Band.Layout Then

                    Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_160"))
                End If

                Me.exclusiveColScrollRegionValue = Value

                ' Bump the fixed header version since the fixed header offsets need
                ' to be recalculated.
                '
                If Me.Band IsNot Nothing Then Me.Band.BumpFixedHeadersVerifyVersion(True)

                Me.NotifyPropChange(PropertyIds.ExclusiveColScrollRegion, Nothing)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns a boolean value indicating if the property should be serialized or not.
    ''' </summary>
    ''' <returns>A boolean value indicating if the property should be serialized or not.</returns>
    Protected Function ShouldSerializeExclusiveColScrollRegion() As Boolean
        Return (Me.exclusiveColScrollRegionValue IsNot Nothing)
    End Function

    ''' <summary>
    ''' Resets the ExclusiveColScrollRegion to the default.
    ''' </summary>
    Public Sub ResetExclusiveColScrollRegion()
        Me.ExclusiveColScrollRegion = Nothing
    End Sub

#End Region 'ExclusiveColScrollRegion Property

    Friend Function GetActualWidth() As Integer
        Return Me.GetActualWidth(False)
    End Function

#Region "VisiblePos Property"

    Friend ReadOnly Property SerializedVisiblePosition() As Integer
        Get
            ' A negative (unset) position is replaced by the default the first time it is read
            ' here, and the default is stored back. Reading this property can therefore change
            ' visiblePos.
            If Me.visiblePos < 0 Then
                Me.visiblePos = Me.DefaultVisiblePosition
            End If

            Return Me.visiblePos
        End Get
    End Property

    ''' <summary>
    ''' Returns the default visible position.
    ''' </summary>
    Friend Overridable ReadOnly Property DefaultVisiblePosition() As Integer
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Returns or sets the position of the column or group in relation to other columns or groups.
    ''' </summary>
    ''' <value>
    ''' <p class="body">Use the <b>VisiblePosition</b> property to determine or change the column or group represented by this 
    ''' <b>HeaderBase</b> subclass position in relation to other columns or groups.  Setting this property to a higher number will move the item(s) to the right.  
    ''' Setting the property to a lower number will move items to the left.</p>
    ''' </value>
    <LocalizedDescription("LD_HeaderBase_P_VisiblePosition")> _
    <MergableProperty(False)> _
    <LocalizedCategory("LC_Appearance")> _
    Public Overridable Property VisiblePosition() As Integer
        Get
            Return Me.visiblePos
        End Get
        Set(ByVal value As Integer)
            ' There is no range check. Any integer is stored, and a notification is raised
            ' only when the value changes.
            If Me.visiblePos <> value Then
                Me.visiblePos = value

                Me.NotifyPropChange(PropertyIds.VisiblePosition, Nothing)
            End If
        End Set
    End Property

    Protected Overridable Function ShouldSerializeVisiblePosition() As Boolean
        Dim defaultVisiblePos As Integer = Me.DefaultVisiblePosition

        ' When the default is itself negative, any non-negative position is serialized. An
        ' unset one resolves to that negative default and is not serialized.
        If defaultVisiblePos < 0 Then
            Return (Me.SerializedVisiblePosition >= 0)
        End If

        Return (Me.VisiblePosition <> defaultVisiblePos)
    End Function

    ''' <summary>
    ''' Marks the visible position as not set.
    ''' </summary>
    Friend Sub InternalResetVisiblePos()
        ' -1 is the "not set" marker that SerializedVisiblePosition later resolves to
        ' DefaultVisiblePosition.
        Me.visiblePos = -1
    End Sub

#End Region 'VisiblePos Property

    ''' <summary>
    ''' Returns an empty string.
    ''' </summary>
    ''' <returns>An empty string.</returns>
    Public Overrides Function ToString() As String
        Return String.Empty
    End Function

#Region "OnSubObjectPropChanged, OnDispose, ResolveAppearance"

    Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As PropChangeInfo)
        ' Only changes from the root appearance are forwarded. A font change also clears the
        ' band's cached header font heights so header height is measured again.
        If (Me.HasAppearance AndAlso propChange.Source Is Me.appearanceHolder.RootAppearance) Then
            If (propChange.FindPropId(AppearancePropIds.FontData) IsNot Nothing OrElse propChange.FindPropId(AppearancePropIds.FontName) IsNot Nothing) Then
                Me.Band.ClearCachedHeaderFontHeights()
            End If

            Me.NotifyPropChange(PropertyIds.Appearance, propChange)
            Return
        End If
    End Sub

    Protected Overrides Sub OnDispose()
        If Not Me.appearanceHolder Is Nothing Then
            ' The handler is detached before Reset, so whatever Reset reports no longer
            ' reaches this header as it is disposed.
            RemoveHandler Me.appearanceHolder.SubObjectPropChanged, Me.SubObjectPropChangeHandler
            Me.appearanceHolder.Reset()
            Me.appearanceHolder = Nothing
        End If

        MyBase.OnDispose()
    End Sub

    Public Sub ResolveAppearance(ByRef appData As AppearanceData)
        ' shortcut - call the overload with all props 
        Me.ResolveAppearance(appData, AppearancePropFlags.AllRenderingProps)
    End Sub

    Public Sub ResolveAppearance(ByRef appData As AppearanceData, ByVal requestedProps As AppearancePropFlags)
        ' The card flag is skipped only when the runtime type is exactly BandHeader.
        Dim context As ResolveAppearanceContext = New ResolveAppearanceContext(GetType(HeaderBase), requestedProps)

        If Me.GetType() IsNot GetType(BandHeader) Then
            If Me.Band IsNot Nothing AndAlso Me.Band.CardView Then
                context.IsCard = True
            End If
        End If

        ' set the resolve order to the appearance property on the element itself
        If Me.HasAppearance Then
            Me.appearanceHolder.Appearance.MergeData(appData, context.UnresolvedProps)
        End If

        Dim ownerBand As UltraGridBand = Me.Band

        If ownerBand IsNot Nothing Then
            'if this is a fixed header, check for fixed header appearances
            If Me.FixedResolved Then
                context.IsFixedHeader = True
                ownerBand.ResolveAppearance(appData, context)
                ' The flag is cleared right after the fixed pass, so later passes on the same
                ' context do not resolve as fixed-header appearance.
                context.IsFixedHeader = False
                If AppearancePropFlags.None = context.UnresolvedProps Then
                    Return
                End If
            End If

            'if this is a groupbycolumn, check for group-by column header appearances
            If Me.Column IsNot Nothing AndAlso _
                Me.Column.IsGroupByColumn AndAlso _
                ViewStyleBand.OutlookGroupBy = ownerBand.Layout.ViewStyleBand Then
                context.IsGroupByColumnHeader = True
                ownerBand.ResolveAppearance(appData, context)
                context.IsGroupByColumnHeader = False
                If AppearancePropFlags.None = context.UnresolvedProps Then
                    Return
                End If
            End If

            Me.Band.ResolveAppearance(appData, context)
        End If
    End Sub

#End Region 'OnSubObjectPropChanged, OnDispose, ResolveAppearance

#Region "GetUIElement"

    ''' <summary>
    ''' Returns the <see cref="HeaderUIElement">HeaderUIElement</see> in which this object is displayed.
    ''' </summary>
    ''' <param name="rsr">The RowScrollRegion</param>
    ''' <param name="csr">The ColscrollRegion</param>
    ''' <param name="verifyElements">If true, then confirm that the required elements exist for this object</param>
    Public Overrides Function GetUIElement(ByVal rsr As RowScrollRegion, ByVal csr As ColScrollRegion, ByVal verifyElements As Boolean) As UIElement
        Dim layoutElement As UIElement = Me.Band.Layout.GetUIElement(verifyElements)

        Dim result As UIElement = Nothing

        If Not layoutElement Is Nothing Then
            ' New Object(2) has three slots, so the search matches on header, row region and
            ' column region together.
            Dim criteria As Object() = New Object(2) {Me, rsr, csr}

            result = layoutElement.GetDescendant(GetType(HeaderUIElement), criteria)

            ' When no header element matches, the card label element is searched for next,
            ' because card view shows the header as a card label.
            If result Is Nothing Then
                result = layoutElement.GetDescendant(GetType(CardLabelUIElement), criteria)
            End If
        End If

        Return result
    End Function

#End Region 'GetUIElement

#Region "GetRelatedVisibleCol"

    Friend Overridable Function GetRelatedVisibleCol(ByVal column As UltraGridColumn, ByVal navType As NavigateType, ByVal includeNonActivateable As Boolean) As UltraGridColumn
        Dim returnCol As UltraGridColumn = Nothing
        Select Case navType

            ' Above and Below pass False to their column getters, and Topmost and Bottommost
            ' pass True. An unlisted value returns Nothing.
            Case NavigateType.First
                returnCol = Me.GetFirstVisibleCol(includeNonActivateable)
                Exit Select

            Case NavigateType.Last
                returnCol = Me.GetLastVisibleCol(includeNonActivateable)
                Exit Select

            Case NavigateType.Next
                returnCol = Me.GetNextVisibleCol(column, includeNonActivateable)
                Exit Select

            Case NavigateType.Prev
                returnCol = Me.GetPrevVisibleCol(column, includeNonActivateable)
                Exit Select

            Case NavigateType.Above
                returnCol = Me.GetVisibleColAbove(column, False, includeNonActivateable)
                Exit Select

            Case NavigateType.Below
                returnCol = Me.GetVisibleColBelow(column, False, includeNonActivateable)
                Exit Select

            Case NavigateType.Topmost
                returnCol = Me.GetVisibleColAbove(column, True, includeNonActivateable)
                Exit Select

            Case NavigateType.Bottommost
                returnCol = Me.GetVisibleColBelow(column, True, includeNonActivateable)
                Exit Select
        End Select
        Return returnCol
    End Function

#End Region 'GetRelatedVisibleCol

#Region "GetDimensions"

    Private Sub AdjustDimensions(ByVal enumDimFrom As PositionDimensions, ByVal enumDimto As PositionDimensions, ByRef rect As Rectangle, ByVal row As UltraGridRow, ByRef resolvedCellAppearance As AppearanceData, ByRef pictureRect As Rectangle)
        ' Each step runs only when the target dimension is at or past that step and the
        ' starting dimension is before it, so adjustments already applied are never applied
        ' twice.
        If enumDimto >= PositionDimensions.PreRowSelectorArea Then
            If enumDimFrom < PositionDimensions.PreRowSelectorArea Then
                Me.AdjustForPreRowSelectorArea(rect)
            End If
            If enumDimto >= PositionDimensions.RowSelector Then
                If enumDimFrom < PositionDimensions.RowSelector Then
                    Me.AdjustForRowSelector(rect)
                End If
                If enumDimto >= PositionDimensions.RowBorder Then
                    If enumDimFrom < PositionDimensions.RowBorder Then
                        Me.AdjustForRowBorders(rect)
                    End If
                    ' Group headers stop after row borders, so cell spacing, cell borders,
                    ' padding and picture are never applied to a group.
                    If enumDimto >= PositionDimensions.CellSpacing AndAlso Not Me.IsGroup Then
                        If enumDimFrom < PositionDimensions.CellSpacing AndAlso _
                            enumDimto >= PositionDimensions.CellSpacing Then
                            Me.AdjustForCellSpacing(rect)
                        End If
                        If enumDimto >= PositionDimensions.CellBorder Then
                            If enumDimFrom < PositionDimensions.CellBorder Then
                                Me.AdjustForCellBorders(rect)
                            End If
                            If enumDimto >= PositionDimensions.CellPadding Then
                                If enumDimFrom < PositionDimensions.CellPadding Then
                                    Me.AdjustForCellPadding(rect)
                                End If
                                ' The picture adjustment runs only when a non-empty picture
                                ' rect was supplied. The three-argument overload always passes
                                ' an empty one.
                                If enumDimto >= PositionDimensions.CellPicture AndAlso enumDimFrom < PositionDimensions.CellPicture AndAlso Not pictureRect.IsEmpty Then
                                    Me.AdjustForCellPicture(rect, pictureRect, resolvedCellAppearance)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Friend Sub GetDimensions(ByVal enumDimensions As PositionDimensions, ByVal enumOriginBase As DimOriginBase, ByRef origin As Integer, ByRef extent As Integer)
        Me.GetDimensions(enumDimensions, enumOriginBase, origin, extent, Nothing)
    End Sub

    Friend Sub GetDimensions(ByVal enumDimensions As PositionDimensions, ByVal enumOriginBase As DimOriginBase, ByRef origin As Integer, ByRef extent As Integer, ByVal colScrollRegion As ColScrollRegion)
        origin = 0
        extent = 0

        ' A header with no extent reports origin 0 and extent 0 without checking the origin
        ' base.
        If Me.Extent < 1 Then
            Return
        End If

        Dim rect As New Rectangle(0, 0, 0, 0)

        Select Case enumOriginBase
            Case DimOriginBase.Normalized
                rect.X = 0
                Exit Select

            Case DimOriginBase.OnScreen
                If Not colScrollRegion Is Nothing Then
                    rect.X = Me.GetOnScreenOrigin(colScrollRegion, True)
                End If
                Exit Select

            Case DimOriginBase.Absolute
                rect.X = Me.OverallOrigin
                Exit Select

            Case DimOriginBase.Relative
                If Not colScrollRegion Is Nothing Then
                    ' In relative mode the region's scroll position is subtracted from the
                    ' overall origin. A header fixed in that region is shifted back by the
                    ' fixed-headers delta so it stays in place while the region scrolls.
                    rect.X = Me.OverallOrigin - colScrollRegion.Position
                    ' add to the ordinate those fixed headers that overhang
                    If Band.IsHeaderFixed(colScrollRegion, Me) Then
                        rect.X += Band.GetFixedHeaders_OriginDelta(colScrollRegion)
                    End If
                End If
                Exit Select
        End Select

        rect.Width = Me.Extent

        rect.Y = 0
        ' Only Left and Width are returned here. The tall dummy height just keeps the vertical
        ' clamps in the border and spacing adjustments from affecting anything.
        rect.Height = 1000 - rect.Y

        Me.AdjustDimensions(PositionDimensions.Outside, enumDimensions, rect)

        origin = rect.Left
        extent = rect.Width
    End Sub

    Friend Sub GetDimensions(ByVal visibleRow As VisibleRow, ByVal dimensions As PositionDimensions, ByVal originBase As DimOriginBase, ByRef rect As Rectangle, ByVal colScrollRegion As ColScrollRegion, ByRef resolvedCellAppearance As AppearanceData, ByRef pictureRect As Rectangle)
        rect = Rectangle.Empty
        ' The rect comes back empty when the header has no overall extent. Otherwise
        ' visibleRow is required in every mode, because the height is always taken from its
        ' row.
        If Me.OverallExtent < 1 Then
            Return
        End If

        Select Case originBase
            Case DimOriginBase.Normalized
                rect.X = 0
                rect.Y = 0
                Exit Select

            Case DimOriginBase.OnScreen
                If Not colScrollRegion Is Nothing Then
                    rect.X = Me.GetOnScreenOrigin(colScrollRegion, True)
                End If
                rect.Y = visibleRow.GetTopOfRowInClient()
                Exit Select

            Case DimOriginBase.Absolute
                rect.X = Me.OverallOrigin
                rect.Y = visibleRow.GetTopOfRow()
                Exit Select

            Case DimOriginBase.Relative
                If Not colScrollRegion Is Nothing Then
                    rect.X = Me.OverallOrigin - colScrollRegion.Position
                    ' add to the ordinate those fixed headers that overhang
                    If Band.IsHeaderFixed(colScrollRegion, Me) Then
                        rect.X += Band.GetFixedHeaders_OriginDelta(colScrollRegion)
                    End If
                End If
                rect.Y = visibleRow.GetTopOfRow()
                Exit Select
        End Select

        rect.Width = Me.OverallExtent
        rect.Height = visibleRow.Row.BaseHeight

        Me.AdjustDimensions(PositionDimensions.Outside, dimensions, rect, visibleRow.Row, resolvedCellAppearance, pictureRect)

    End Sub

#Region "GetOnScreenOrigin"

    Friend Function GetOnScreenOrigin(ByVal csr As ColScrollRegion, ByVal includeRowSelectors As Boolean) As Integer
        ' if the header is hidden there is nothing to draw.
        '
        If Me.Hidden Then
            Return 0
        End If

        Dim fixedHeaderColScrollRegion As ColScrollRegion = Me.ExclusiveColScrollRegionResolved

        If fixedHeaderColScrollRegion IsNot Nothing Then
            If (fixedHeaderColScrollRegion IsNot csr) Then
                ' A header fixed to a different region, or a non-band header shown in an
                ' exclusive region it is not fixed to, gets this same large negative value
                ' instead of a computed position.
                Return -100000
            End If
        ElseIf csr.IsExclusive AndAlso TypeOf Me IsNot BandHeader Then
            Return -100000
        End If

        Dim ols As Integer

        Dim isFixedHeader As Boolean = Me.Band.IsHeaderFixed(csr, Me)
        ' The on-screen origin builds up from the region's horizontal adjustment. The
        ' fixed-header delta is added only when the header is fixed in this region.
        ols = csr.HorizontalAdjustment

        If (isFixedHeader) Then
            ols = ols + Band.GetFixedHeaders_OriginDelta(csr)
        End If

        ' calculate the OnScreen origin of the header.
        '
        If TypeOf Me Is BandHeader Then

            ' A band header is positioned from the band origin only inside an exclusive
            ' region. Other headers always start from their own stored origin.
            If csr.IsExclusive Then
                ols += csr.GetBandOrigin(Me.Band) + Me.Band.PreRowAreaExtent
            End If
        Else
            ols += Me.originValue
        End If

        ' if this is not an exclusive ColScrollRegion, then
        '  add the row selector origin
        If False = csr.IsExclusive Then
            ols += Me.Band.GetOrigin(BandOrigin.RowSelector)
        End If

        ' Passing False moves the origin past the row selector. This only has an effect for
        ' the first item, because RowSelectorExtent is 0 for every other header.
        If Not includeRowSelectors Then
            ols += Me.RowSelectorExtent
        End If

        Return ols
    End Function

#End Region 'GetOnScreenOrigin

    Friend Overridable ReadOnly Property RowSelectorExtent() As Integer
        Get
            ' Only the first item carries the row selector width.
            If Me.FirstItem = False Then
                Return 0
            End If

            Return Me.Band.RowSelectorExtent
        End Get
    End Property

    Friend Sub AdjustDimensions(ByVal enumDimFrom As PositionDimensions, _
                                ByVal enumDimto As PositionDimensions, _
                                ByRef rect As Rectangle)

        Dim resolvedCellAppearance As AppearanceData = New AppearanceData
        Dim pictureRect As New Rectangle(0, 0, 0, 0)

        Me.AdjustDimensions(enumDimFrom, enumDimto, rect, Nothing, resolvedCellAppearance, pictureRect)

    End Sub

    Friend Overridable Sub AdjustForPreRowSelectorArea(ByRef rect As Rectangle)
        ' Only the first item in the row owns the pre-row area. Every other header rect is
        ' unchanged here.
        If Me.FirstItem Then
            Dim preRowSelectorExtent As Integer = Me.Band.PreRowAreaExtent

            rect.X += preRowSelectorExtent
            rect.Width -= preRowSelectorExtent
        End If
    End Sub

    Friend Overridable Sub AdjustForRowSelector(ByRef rect As Rectangle)
        If Me.FirstItem Then
            Dim rowSelectorExtent As Integer = Me.Band.RowSelectorExtent

            ' adjust the rectangle to account for the row selector
            rect.X += rowSelectorExtent
            rect.Width -= rowSelectorExtent
        End If
    End Sub

    Friend Overridable Sub AdjustForRowBorders(ByRef rect As Rectangle)
        Dim borderThickness As Integer = Me.Band.Layout.GetBorderThickness(Me.Band.BorderStyleRowResolved)

        If borderThickness < 1 Then
            Return
        End If

        ' The border is clamped so a narrow rect is never inverted. For example, width 10 and
        ' border 3 give halfWidth = 5 - 4 = 1, so only 1 is taken from each side instead of 3.
        Dim halfWidth As Integer = ((rect.Width \ 2) - (1 + borderThickness))
        Dim halfHeight As Integer = ((rect.Height \ 2) - (1 + borderThickness))
        Dim adjustForBorderY As Integer = System.Math.Max(0, System.Math.Min(borderThickness, halfHeight))
        Dim adjustForBorderX As Integer = System.Math.Max(0, System.Math.Min(borderThickness, halfWidth))

        rect.Y = CInt(rect.Y + adjustForBorderY)
        rect.Height = CInt(rect.Height - (adjustForBorderY + adjustForBorderY))

        ' The first item gives up its left border unless the border style can merge and a row
        ' selector is present. In that case the border is shared with the selector and is left
        ' in place.
        If Me.FirstItem AndAlso Not (Me.Band.Layout.CanMergeAdjacentBorders(Me.Band.BorderStyleRowResolved) AndAlso Me.Band.RowSelectorExtent > 0) Then
            rect.X += adjustForBorderX
            rect.Width -= adjustForBorderX
        End If

        ' Only the last item loses a right border, so headers in the middle are trimmed only
        ' vertically.
        If Me.LastItem Then
            rect.Width -= adjustForBorderX
        End If
    End Sub

    Friend Overridable Sub AdjustForCellSpacing(ByRef rect As Rectangle)
        Dim cellSpacing As Integer = Me.Band.CellSpacingResolved

        If cellSpacing < 1 Then
            Return
        End If

        Dim borderThickness As Integer = Me.Band.Layout.GetBorderThickness(Me.Band.BorderStyleCellResolved)

        ' The clamp uses the cell border thickness, not the spacing. For example, height 20,
        ' cell border 1 and spacing 15 give 10 - 2 = 8, so 8 is taken from the top and 8 from
        ' the bottom.
        Dim halfWidth As Integer = (rect.Width \ 2) - (1 + borderThickness)
        Dim halfHeight As Integer = (rect.Height \ 2) - (1 + borderThickness)
        Dim heightAdjustSpacing As Integer = System.Math.Max(0, System.Math.Min(cellSpacing, halfHeight))
        Dim widthAdjustSpacing As Integer = System.Math.Max(0, System.Math.Min(cellSpacing, halfWidth))

        rect.Inflate(-widthAdjustSpacing, -heightAdjustSpacing)
    End Sub

    Friend Overridable Sub AdjustForCellBorders(ByRef rect As Rectangle)
        Dim borderThickness As Integer = Me.Band.Layout.GetBorderThickness(Me.Band.BorderStyleCellResolved)

        If borderThickness < 1 Then
            Return
        End If

        rect.Inflate(-borderThickness, -borderThickness)
    End Sub

    Friend Overridable Sub AdjustForCellPadding(ByRef rect As Rectangle)
        Dim cellPadding As Integer = Me.Band.CellPaddingResolved

        If cellPadding < 1 Then
            Return
        End If

        rect.Inflate(-cellPadding, -cellPadding)
    End Sub

#End Region 'GetDimensions

#Region "OverallOrigin Property"

    Friend Overridable ReadOnly Property OverallOrigin() As Integer
        Get
            If Me.Hidden Then
                Return 0
            End If

            Dim returnValue As Integer = Me.originValue

            ' This reads the ExclusiveColScrollRegion getter, which is Nothing in card view,
            ' auto-fit and row layout. In those modes the row selector origin is always added.
            If Me.ExclusiveColScrollRegion Is Nothing Then
                returnValue += Me.Band.GetOrigin(BandOrigin.RowSelector)
            End If
            Return returnValue
        End Get
    End Property

#End Region 'OverallOrigin Property

    Friend Overridable ReadOnly Property AllowSizing() As Boolean
        Get
            Return False
        End Get
    End Property

#Region "Summary Rows"

    Friend Overridable ReadOnly Property AllowRowSummaries() As Boolean
        Get
            Return False
        End Get
    End Property

    Friend Overridable Sub OnClickSummaryRowsButton(ByVal headerElement As HeaderUIElement)
        ' should be overridden.
    End Sub

#End Region 'Summary Rows

#Region "RowFiltering"

    Friend Overridable ReadOnly Property AllowRowFiltering() As Boolean
        Get
            Return False
        End Get
    End Property

    Friend Overridable Sub OnClickFilterDropDown(ByVal headerElem As HeaderUIElement, ByVal shiftKeyDown As Boolean)
        ' should be overridden for columns to display the filter dropdown
    End Sub

#End Region 'RowFiltering

    Friend Overridable Sub GetResizeRange(ByRef minWidth As Integer, ByRef maxWidth As Integer)
        ' should be overridden to determine the min and max possible extent
        '  that the associated column or group can be sized to.
    End Sub

    Friend Overridable Sub Synchronize()
        ' should be overridden by ColumnHeader object.
    End Sub

    Friend Overridable Function GetRelativeColSyncPosition(ByVal column As UltraGridColumn) As Integer
        Return -1
    End Function

    Friend Overridable Function GetTotalColSyncPositions(ByVal exclusiveRegion As ColScrollRegion) As Integer
        Return 0
    End Function

    Friend Overridable Sub InternalSetWidth(ByVal newWidth As Integer, ByVal autofit As Boolean)
        ' should be overridden in the BandHeader and ColumnHeader objects
    End Sub

#Region "OverallExtent"

    Friend ReadOnly Property OverallExtent() As Integer
        Get
            ' In row-layout the header rect is calculated as part of applying grid bag
            ' constraints to the band's grid bag. Therefore get the header rect from that.
            ' 
            If Me.Column IsNot Nothing AndAlso Me.Column.Band IsNot Nothing AndAlso Me.Column.Band.UseRowLayoutResolved Then
                Return Me.Column.RowLayoutColumnInfo.CachedHeaderRect.Width
            End If

            ' Only the first item includes the pre-row area. For example, Extent 80 with a
            ' pre-row area of 20 gives 100.
            If Me.FirstItem Then
                Return Me.Extent + Me.Band.PreRowAreaExtent
            End If
            Return Me.Extent
        End Get
    End Property

#End Region 'OverallExtent

#Region "Swapping"

    Friend Overridable ReadOnly Property AllowSwapping() As Boolean
        Get
            Return False
        End Get
    End Property

    Friend Sub SetupSwapDropDown(ByVal swapDropDown As ValueList)
        ' The list is activated with this header as owner before its items are cleared, so the
        ' IValueListOwner callbacks below come back to this header.
        DirectCast(swapDropDown, IValueList).Activate(Me)
        swapDropDown.ValueListItems.Clear()
    End Sub

    Friend Sub ResetSwapButton()
        Dim element As UIElement = Me.GetUIElement()
        If element IsNot Nothing Then
            Dim swapButtonElement As UIElement = element.GetDescendant(GetType(SwapButtonUIElement))
            If swapButtonElement IsNot Nothing Then
                swapButtonElement.Invalidate()
            End If
        End If
    End Sub

    Friend Sub OnClickSwapButton(ByVal itemBounds As Rectangle)
        Dim grid As UltraGrid = TryCast(Me.Band.Layout.Grid, UltraGrid)
        If grid Is Nothing Then
            Return
        End If

        ' check for null swapDropDown
        '
        If grid.SwapDropDown Is Nothing Then
            Return
        End If

        ' End edit mode before dropping down the swap window
        If (Me.Band.Layout.ActiveCell IsNot Nothing) Then
            If (Me.Band.Layout.ActiveCell.IsInEditMode) Then
                Me.Band.Layout.ActiveCell.ExitEditMode()
            End If
        End If

        ' drop down (or close up if already down) the swap list
        '
        If DirectCast(grid.SwapDropDown, IValueList).IsDroppedDown Then
            DirectCast(grid.SwapDropDown, IValueList).CloseUp()
            Return
        End If

        ' ensure dropdown width in IsGroup case
        Dim itemRect As Rectangle = itemBounds
        ' For a group the anchor collapses to a zero-width rect at the item's right edge.
        If (Me.IsGroup) Then
            itemRect.X = itemRect.Right
            itemRect.Width = 0
        End If

        ' populate the swapDropDown object with the items that
        '  can be swapped with this header.  The CreateSwapList
        '  is overridden by ColumnHeader and GroupHeader
        '
        Me.SetupSwapDropDown(grid.SwapDropDown)

        grid.SwapDropDown.BumpContentsVersion()

        Me.CreateSwapList(grid.SwapDropDown)

        ' The anchor is moved up one pixel and converted to screen coordinates, because the
        ' drop-down is placed in screen space.
        itemRect.Offset(0, -1)
        itemRect = grid.RectangleToScreen(itemRect)

        DirectCast(grid.SwapDropDown, IValueList).DropDown(itemRect, 0, Nothing)
    End Sub

    Friend Overridable Sub CreateSwapList(ByVal swapDropDown As ValueList)
    End Sub

    Friend Overridable Sub Swap(ByVal swapItem As HeaderBase)
    End Sub

#End Region 'Swapping

#Region "SynchedBands"

    Friend Overridable Sub AddColsToSyncColsList(ByVal pSynchedBandAbove As SynchedBandAbove)
    End Sub

    Friend Overridable Function GetColAtRelativeSyncPosition(ByVal nRelativeSyncPosition As Integer, ByVal nLevel As Integer, ByVal nTotalSyncPositions As Integer, ByVal exclusiveRegion As ColScrollRegion) As UltraGridColumn
        Return Nothing
    End Function

#End Region 'SynchedBands

#Region "SortIndicator"

    Friend Overridable ReadOnly Property SortIndicator() As SortIndicator
        Get
            Return Infragistics.Win.UltraWinGrid.SortIndicator.Disabled
        End Get
    End Property

#End Region 'SortIndicator

#Region "SetDragBitmap - for Drag/Drop operations"

    Friend Function SetDragBitmap(ByVal dragEffect As DragEffect, ByVal multipleItems As Boolean) As Boolean
        Dim grid As UltraGrid = TryCast(Me.Band.Layout.Grid, UltraGrid)
        If grid Is Nothing Then
            Return False
        End If

        Dim element As UIElement = Nothing

        ' Better support for GroupByButtons
        If Not dragEffect.DragStrategy Is Nothing AndAlso TypeOf dragEffect.DragStrategy Is DragStrategyColumn AndAlso DirectCast(dragEffect.DragStrategy, DragStrategyColumn).IsDraggingGroupByButton AndAlso Me.Column.Layout.HasGroupByBox Then
            element = Me.Column.Layout.GetUIElement(False)
            element = element.GetDescendant(GetType(GroupByBoxUIElement), Me.Column.Layout.GroupByBox)
            If Not element Is Nothing Then
                element = element.GetDescendant(GetType(GroupByButtonUIElement), Me)
            End If
        End If

        If element Is Nothing Then
            element = Me.GetUIElement()
        End If

        Dim width As Integer = Me.GetActualWidth()
        Dim height As Integer = Me.Height
        ' With no element for this header and several items being dragged, the first selected
        ' column header that has an element is drawn instead. If none has one, no bitmap is
        ' set and False is returned.
        If element Is Nothing Then
            If multipleItems AndAlso Not (grid Is Nothing) _
                AndAlso Not (grid.Selected Is Nothing) AndAlso _
                Not (grid.Selected.Columns Is Nothing) AndAlso _
                grid.Selected.Columns.Count > 0 Then
                Dim selectedCols As SelectedColsCollection = grid.Selected.Columns
                Dim c As UltraGridColumn = Nothing
                Dim h As ColumnHeader = Nothing
                Dim selHeader As ColumnHeader
                Dim i As Integer = 0
                While i < selectedCols.Count AndAlso element Is Nothing
                    c = Nothing
                    selHeader = TryCast(selectedCols.GetItem(i), ColumnHeader)
                    If Not (selHeader Is Nothing) Then
                        c = selHeader.Column
                    End If
                    If Not (c Is Nothing) Then
                        h = Nothing
                        h = c.Header
                        If Not (h Is Nothing) Then
                            element = h.GetUIElement()
                        End If
                    End If
                    i += 1
                End While
            End If
        End If

        If element Is Nothing Then
            Return False
        End If

        ' The bitmap size comes from the element's rect, replacing the width and height read
        ' from the header.
        width = element.Rect.Width
        height = element.Rect.Height

        Dim r As Rectangle = New Rectangle(0, 0, width, height)
        ' We need the ui element's visible rectangle in case the ui element goes beyond the scrollable area.
        Dim r2 As Rectangle = element.Rect
        r2.Width = width
        r2.Height = height
        Dim dragBitmap As Bitmap = Nothing
        Dim dragRegion As Region = Nothing
        ' The grid's Graphics is used as the format reference for both bitmaps, so it is
        ' disposed only after the stacked bitmap is built.
        Dim g As Graphics = Me.Band.Layout.Grid.CreateGraphics()
        dragBitmap = New Bitmap(width, height, g)
        Dim gr As Graphics = Graphics.FromImage(dragBitmap)

        Dim m As Matrix = Nothing

        ' The transform moves the element's rect to the bitmap origin, so the element draws at
        ' 0,0 whatever its position in the grid.
        m = New Matrix(1.0F, 0, 0, 1.0F, -r2.X, -r2.Y)
        gr.Transform = m

        ' We don't want to draw the column header with "pressed" styling.
        ' 
        Dim hue As HeaderUIElement = TryCast(element, HeaderUIElement)
        Dim originalPressedHeaderRect As Rectangle = Rectangle.Empty
        If hue IsNot Nothing Then
            ' The clip region is cleared so the header is not drawn pressed. The Finally block
            ' restores it even if Draw throws.
            originalPressedHeaderRect = hue.InternalGetClipSelfRegion()
            hue.InternalSetClipSelfRegion(Rectangle.Empty)
        End If
        Try
            element.Draw(gr, r2, False, AlphaBlendMode.Optimized)
        Finally
            If hue IsNot Nothing Then
                hue.InternalSetClipSelfRegion(originalPressedHeaderRect)
            End If
        End Try

        If Not gr Is Nothing Then
            gr.Dispose()
        End If
        gr = Nothing

        If Not m Is Nothing Then
            m.Dispose()
        End If
        m = Nothing

        'If multiple items are selected then create a bitmap with shadow effect to indicate multiple items.
        If multipleItems AndAlso Not dragBitmap Is Nothing Then
            ' A multi-item image grows by 4 in each direction and draws three copies at
            ' offsets 0, 2 and 4. For example, 100x20 becomes 104x24. The drag region is the
            ' union of the three rects.
            width += 4
            height += 4
            Dim mutLI As Bitmap = New Bitmap(width, height, g)
            Dim grmLI As Graphics = Graphics.FromImage(mutLI)
            grmLI.DrawImageUnscaled(dragBitmap, r)
            dragRegion = New Region(r)
            r.Offset(2, 2)
            grmLI.DrawImageUnscaled(dragBitmap, r)
            dragRegion.Union(r)
            r.Offset(2, 2)
            grmLI.DrawImageUnscaled(dragBitmap, r)
            dragRegion.Union(r)

            grmLI.Dispose()
            grmLI = Nothing

            ' The single-item bitmap is disposed once the stacked copy replaces it. Only the
            ' bitmap passed to SetBitmap is left alive.
            dragBitmap.Dispose()
            dragBitmap = mutLI
        End If

        If Not g Is Nothing Then
            g.Dispose()
        End If
        g = Nothing

        dragEffect.SetBitmap(dragBitmap, width, height, dragRegion)

        Return True
    End Function

#End Region 'SetDragBitmap - for Drag/Drop operations

#Region "Serialization"

    Protected Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Appearance
        If Me.ShouldSerializeAppearance() Then
            Utils.SerializeProperty(info, "AppearanceHolder", Me.appearanceHolder)
        End If

        ' Caption
        If Me.ShouldSerializeCaption() Then
            Utils.SerializeProperty(info, "Caption", Me.Caption)
        End If

        ' Enabled
        If Me.ShouldSerializeEnabled() Then
            Utils.SerializeProperty(info, "Enabled", Me.Enabled)
        End If

        ' ExclusiveColScrollRegion
        If Me.ShouldSerializeExclusiveColScrollRegion() Then
            ' The region is written through the getter, not from the field that
            ' ShouldSerializeExclusiveColScrollRegion tests.
            Utils.SerializeProperty(info, "ExclusiveColScrollRegion", Me.ExclusiveColScrollRegion)
        End If

        ' Tag
        Me.SerializeTag(info)

        ' VisiblePosition
        If Me.ShouldSerializeVisiblePosition() Then
            Utils.SerializeProperty(info, "VisiblePosition", Me.VisiblePosition)
        End If

        ' Fixed
        If Me.ShouldSerializeFixed() Then
            ' Fixed and the indicator are written from their fields, so the raw stored values
            ' are saved.
            Utils.SerializeProperty(info, "Fixed", Me.isHeaderFixed)
        End If

        ' FixedHeaderIndicator
        If Me.ShouldSerializeFixedHeaderIndicator() Then
            Utils.SerializeProperty(info, "FixedHeaderIndicator", Me.fixedHeaderIndicatorValue)
        End If

    End Sub

    Protected Sub DeserializeHelper(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Dim enumerator As SerializationInfoEnumerator = info.GetEnumerator()
        Dim entry As SerializationEntry
        While enumerator.MoveNext()
            entry = enumerator.Current
            ' Entry names not listed here are ignored.
            Select Case entry.Name

                ' Appearance
                Case "AppearanceHolder"
                    ' Caption, Enabled and ExclusiveColScrollRegion below are assigned through
                    ' their setters, which raise notifications and check the layout.
                    ' VisiblePosition, Fixed and the indicator are written to fields with no
                    ' notification, version bump or enum check.
                    Me.appearanceHolder = Utils.DeserializeProperty(entry, GetType(AppearanceHolder), Nothing)
                    If Not Me.appearanceHolder Is Nothing Then AddHandler Me.appearanceHolder.SubObjectPropChanged, Me.SubObjectPropChangeHandler
                    Exit Select

                    ' Caption
                Case "Caption"
                    Me.Caption = Utils.DeserializeProperty(entry, GetType(System.String), Me.captionValue)
                    Exit Select

                    ' Enabled
                Case "Enabled"
                    Me.Enabled = Utils.DeserializeProperty(entry, GetType(Boolean), Me.Enabled)
                    Exit Select

                    ' ExclusiveColScrollRegion
                Case "ExclusiveColScrollRegion"
                    Me.ExclusiveColScrollRegion = Utils.DeserializeProperty(entry, GetType(ColScrollRegion), Nothing)
                    Exit Select

                    ' Tag
                Case "Tag"
                    MyBase.DeserializeTag(entry)
                    Exit Select

                    ' VisiblePosition
                Case "VisiblePosition"
                    Me.visiblePos = Utils.DeserializeProperty(entry, GetType(Integer), Me.visiblePos)
                    Exit Select

                    ' FixedHeaderIndicator
                Case "FixedHeaderIndicator"
                    Me.fixedHeaderIndicatorValue = Utils.DeserializeProperty(entry, GetType(Infragistics.Win.UltraWinGrid.FixedHeaderIndicator), Me.fixedHeaderIndicatorValue)
                    Exit Select

                    ' Fixed
                Case "Fixed"
                    Me.isHeaderFixed = Utils.DeserializeProperty(entry, GetType(System.Boolean), Me.isHeaderFixed)
                    Exit Select
            End Select
        End While
    End Sub

#End Region 'Serialization

#Region "GetHeadersForSelection"

    Friend Function GetHeadersForSelection(ByVal [select] As Boolean, ByVal pivotHeader As HeaderBase) As HeadersCollection
        Dim headers As New HeadersCollection(10)

        ' A missing pivot gives an empty collection, and so does a deselect request.
        If pivotHeader Is Nothing Then Return headers

        Dim thisHeaderVisPos As Integer
        Dim startHeaderVisPos As Integer

        If TypeOf pivotHeader Is ColumnHeader Then

            ' Make sure that both are of the same type
            If Not TypeOf Me Is ColumnHeader Then Return headers

            thisHeaderVisPos = DirectCast(Me, ColumnHeader).VisiblePositionWithinBand
            startHeaderVisPos = DirectCast(pivotHeader, ColumnHeader).VisiblePositionWithinBand

        Else

            thisHeaderVisPos = Me.VisiblePosition
            startHeaderVisPos = pivotHeader.VisiblePosition

        End If

        If [select] Then

            If (thisHeaderVisPos <> startHeaderVisPos) Then
                ' Multiple selection is being done, add the headers

                ' make sure to search in correct direction
                Dim minHeader As Integer = Math.Min(startHeaderVisPos, thisHeaderVisPos)
                Dim maxHeader As Integer = Math.Max(startHeaderVisPos, thisHeaderVisPos)

                Dim header As HeaderBase = Nothing
                For i As Integer = minHeader To maxHeader
                    If pivotHeader.GetType() Is GetType(ColumnHeader) Then
                        Dim col As UltraGridColumn = Me.Band.GetColumnAtOverallPosition(i)
                        If Not col Is Nothing Then
                            header = col.Header
                        End If
                    Else
                        header = Me.Band.OrderedGroupHeaders(i)
                    End If

                    ' Headers that are hidden, disabled or fixed to a different exclusive
                    ' region than this header are left out of the range.
                    If Not header Is Nothing AndAlso Not header.Hidden AndAlso Not header.IsDisabled AndAlso header.ExclusiveColScrollRegion Is Me.ExclusiveColScrollRegion Then
                        headers.InternalAdd(header)
                    End If
                Next i
            Else
                'Special case where last item is being reselected
                headers.InternalAdd(pivotHeader)
            End If

        End If

        Return headers
    End Function

#End Region 'GetHeadersForSelection

#Region "IValueListOwner methods/properties"

    Private ReadOnly Property IValueListOwner_Control() As System.Windows.Forms.Control Implements IValueListOwner.Control
        Get
            Return Me.Band.Layout.Grid
        End Get
    End Property

    Private ReadOnly Property IValueListOwner_EditControl() As System.Windows.Forms.Control Implements IValueListOwner.EditControl
        Get
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property IValueListOwner_ImageList() As System.Windows.Forms.ImageList Implements IValueListOwner.ImageList
        Get
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property IValueListOwner_ValueLists() As ValueListsCollection Implements IValueListOwner.ValueLists
        Get
            Return Nothing
        End Get
    End Property

    Private Sub IValueListOwner_OnListGotFocus() Implements IValueListOwner.OnListGotFocus
    End Sub

    Private Sub IValueListOwner_ResolveValueListAppearance(ByRef appData As AppearanceData, ByVal requestedProps As AppearancePropFlags) Implements IValueListOwner.ResolveValueListAppearance
        ' The flags in mask 4352 are removed from the request before the layout resolves the
        ' list's appearance.
        requestedProps = requestedProps And Not CType(4352, AppearancePropFlags)

        Dim context As ResolveAppearanceContext = New ResolveAppearanceContext(GetType(UltraGridLayout), requestedProps)
        ' Window system colors are resolved before the layout appearance, so the drop-down
        ' looks like a standard list.
        Me.Band.Layout.ResolveColors(appData, context, SystemColors.Window, SystemColors.WindowFrame, SystemColors.WindowText, False)
        Me.Band.Layout.ResolveAppearance(appData, context)
    End Sub

    Private ReadOnly Property IValueListOwner_SizeOfImages() As System.Drawing.Size Implements IValueListOwner.SizeOfImages
        Get
            Return New Size(0, 0)
        End Get
    End Property

    Private ReadOnly Property IValueListOwner_IsDropDownList() As Boolean Implements IValueListOwner.IsDropDownList
        Get
            ' always true so that the edit portion isn't changeable
            Return True
        End Get
    End Property

    Private Sub IValueListOwner_OnCloseUp() Implements IValueListOwner.OnCloseUp
        Dim grid As UltraGrid = TryCast(DirectCast(Me, IValueListOwner).Control, UltraGrid)
        If grid IsNot Nothing Then

            Try
                ' The UI permission is asserted only for a grid type whose public key matches
                ' this library's. Any failure to take focus is swallowed, so closing the list
                ' never throws.
                If DisposableObject.HasSamePublicKey(grid.GetType()) Then
                    Dim uiPerm As UIPermission = New UIPermission(UIPermissionWindow.AllWindows)
                    uiPerm.Assert()
                End If

                grid.Focus()
            Catch
            End Try
        End If

        ' The item is invalidated whether or not focus returned, so the swap button repaints
        ' in its closed state.
        Me.InvalidateItem()
    End Sub

    Private Sub IValueListOwner_OnSelectedItemChanged() Implements IValueListOwner.OnSelectedItemChanged
    End Sub

    Private Sub IValueListOwner_OnSelectionChangeCommitted() Implements IValueListOwner.OnSelectionChangeCommitted
        Dim grid As UltraGrid = TryCast(DirectCast(Me, IValueListOwner).Control, UltraGrid)
        If grid Is Nothing Then
            Return
        End If

        Dim index As Integer = DirectCast(grid.SwapDropDown, IValueList).SelectedItemIndex
        Dim swapItem As Object = DirectCast(grid.SwapDropDown, IValueList).GetValue(index)

        If Not (swapItem Is Nothing) Then
            ' if the selected item is a fix header specifier then
            '  assign the fixed value
            '
            If UltraGridBand.SWAP_DROPDOWN_ITEM_FIX_HEADER Is swapItem Then
                ' Fixing and unfixing return here, so DeActivate at the end runs only for
                ' unfix-all and for swaps.
                Me.Fixed = True
                Return
            ElseIf UltraGridBand.SWAP_DROPDOWN_ITEM_UNFIX_HEADER Is swapItem Then
                Me.Fixed = False

                ' Ensure the unfixed header is scrolled into view
                If grid IsNot Nothing AndAlso grid.ActiveColScrollRegion IsNot Nothing Then
                    ' The unfixed header may now be under the fixed area, so it is scrolled
                    ' into view in the active region.
                    grid.ActiveColScrollRegion.ScrollHeaderIntoView(Me, False)
                End If

                Return
            ElseIf UltraGridBand.SWAP_DROPDOWN_ITEM_UNFIX_ALL_HEADERS Is swapItem Then
                If Me.Band IsNot Nothing Then
                    Me.Band.UnfixAllHeaders()
                End If
            End If

            If Me.IsGroup Then
                Dim swapGroup As UltraGridGroup = TryCast(swapItem, UltraGridGroup)
                If swapGroup IsNot Nothing Then
                    Me.Swap(swapGroup.Header)
                End If
            Else
                Dim swapColumn As UltraGridColumn = TryCast(swapItem, UltraGridColumn)
                If swapColumn IsNot Nothing Then
                    Me.Swap(swapColumn.Header)
                End If
            End If
        End If

        DirectCast(grid.SwapDropDown, IValueList).DeActivate(Me)
    End Sub

#End Region 'IValueListOwner methods/properties

#Region "ILayoutItem"

    Friend ReadOnly Property MinimumSize() As Size
        Get
            ' The ILayoutItem and IGridBagConstraint members read Me.Column without a null
            ' check, so they apply only to headers that have a column.
            Dim sz As Size = Me.Column.RowLayoutColumnInfo.MinimumLabelSize
            Dim cardLabelSizeResults As Size
            Dim padd As Integer

            ' With headers in their own layout area, card view falls back to the column's
            ' minimum width and row view falls back to the header height. Each is also kept at
            ' least the column's matching minimum.
            If Me.Column.Band.AreColumnHeadersInSeparateLayoutArea Then
                If Me.Band.CardView Then
                    If sz.Width <= 0 Then
                        ' CardView is always row-oriented. Therefore get the width from the column.
                        sz.Width = Me.Column.MinWidth
                    End If
                    sz.Height = Math.Max(sz.Height, Me.Column.MinimumSize.Height)
                Else
                    sz.Width = Math.Max(sz.Width, Me.Column.MinimumSize.Width)

                    If sz.Height <= 0 Then
                        sz.Height = Me.Height
                    End If
                End If
            Else
                ' With labels alongside cells, an unset side falls back to twice the cell
                ' spacing plus a base size. For example, spacing 2 and a label height of 18
                ' give 22.
                cardLabelSizeResults = Me.Column.CardLabelSize
                padd = Me.Band.CellSpacingResolved

                If Me.Band.CardView Then
                    If sz.Height <= 0 Then
                        sz.Height = (2 * padd) + cardLabelSizeResults.Height
                    End If

                    If sz.Width <= 0 Then
                        sz.Width = (2 * padd) + Me.Column.MinimumSize.Width
                    End If

                Else
                    If sz.Height <= 0 Then
                        sz.Height = (2 * padd) + cardLabelSizeResults.Height
                    End If
                    If sz.Width <= 0 Then
                        sz.Width = (2 * padd) + Me.Column.MinimumSize.Width
                    End If
                End If
            End If

            Return sz
        End Get
    End Property

    Friend ReadOnly Property PreferredSize() As Size
        Get
            Dim sz As Size = Me.Column.RowLayoutColumnInfo.PreferredLabelSize
            Dim cardLabelSizeResults As Size
            Dim padd As Integer

            If Me.Column.Band.AreColumnHeadersInSeparateLayoutArea Then
                If Me.Band.CardView Then
                    If sz.Width <= 0 Then
                        ' CardView is always row-oriented. Therefore get the width from the column.
                        sz.Width = Me.Column.CardLabelSize.Width
                    End If
                    sz.Height = Math.Max(sz.Height, Me.Column.PreferredSize.Height)
                Else
                    sz.Width = Math.Max(sz.Width, Me.Column.PreferredSize.Width)

                    If sz.Height <= 0 Then
                        sz.Height = Me.Height
                    End If
                End If
            Else
                cardLabelSizeResults = Me.Column.CardLabelSize
                padd = Me.Band.CellSpacingResolved

                If Me.Band.CardView Then
                    If sz.Width <= 0 Then
                        sz.Width = (2 * padd) + cardLabelSizeResults.Width
                    End If
                    If sz.Height <= 0 Then
                        sz.Height = (2 * padd) + cardLabelSizeResults.Height
                    End If
                Else
                    If sz.Width <= 0 Then
                        sz.Width = (2 * padd) + cardLabelSizeResults.Width
                    End If
                    If sz.Height <= 0 Then
                        sz.Height = (2 * padd) + Me.Height
                    End If
                End If
            End If

            ' The preferred size is never smaller than the minimum label size in either
            ' direction.
            Dim sz2 As Size = Me.Column.RowLayoutColumnInfo.MinimumLabelSize
            sz.Width = Math.Max(sz.Width, sz2.Width)
            sz.Height = Math.Max(sz.Height, sz2.Height)
            Return sz
        End Get
    End Property

    Private ReadOnly Property ILayoutItem_MinimumSize() As Size Implements ILayoutItem.MinimumSize
        Get
            Return Me.MinimumSize
        End Get
    End Property

    Private ReadOnly Property ILayoutItem_PreferredSize() As Size Implements ILayoutItem.PreferredSize
        Get
            Return Me.PreferredSize
        End Get
    End Property

    Private ReadOnly Property IsVisible() As Boolean Implements ILayoutItem.IsVisible
        Get
            Return Me.Column.IsVisibleInLayout
        End Get
    End Property

#End Region 'ILayoutItem

#Region "IGridBagConstraint"

    Private ReadOnly Property AnchorInternal() As AnchorType Implements IGridBagConstraint.Anchor
        Get
            Return AnchorType.Center
        End Get
    End Property

    Private ReadOnly Property FillInternal() As FillType Implements IGridBagConstraint.Fill
        Get
            Return FillType.Both
        End Get
    End Property

    Private ReadOnly Property InsetsInternal() As Insets Implements IGridBagConstraint.Insets
        Get
            Dim sci As RowLayoutColumnInfo = Me.Column.RowLayoutColumnInfo
            Return sci.LabelInsets
        End Get
    End Property

    Private ReadOnly Property OriginXInternal() As Integer Implements IGridBagConstraint.OriginX
        Get
            Dim sci As RowLayoutColumnInfo = Me.Column.RowLayoutColumnInfo
            ' When column headers are in the same area as cells, a label to the right
            ' of the cell is offset by the label span.
            If (Not Me.Band.AreColumnHeadersInSeparateLayoutArea AndAlso LabelPosition.Right = sci.LabelPositionResolved) Then
                Return sci.OriginXResolved + sci.SpanXResolved - sci.LabelSpan
            End If
            Return sci.OriginXResolved
        End Get
    End Property

    Private ReadOnly Property OriginYInternal() As Integer Implements IGridBagConstraint.OriginY
        Get
            Dim sci As RowLayoutColumnInfo = Me.Column.RowLayoutColumnInfo
            ' When column headers are in the same area as cells, a label below
            ' the cell is offset by the label span.
            If (Not Me.Band.AreColumnHeadersInSeparateLayoutArea AndAlso LabelPosition.Bottom = sci.LabelPositionResolved) Then
                Return sci.OriginYResolved + sci.SpanYResolved - sci.LabelSpan
            End If
            Return sci.OriginYResolved
        End Get
    End Property

    Private ReadOnly Property SpanXInternal() As Integer Implements IGridBagConstraint.SpanX
        Get
            Dim sci As RowLayoutColumnInfo = Me.Column.RowLayoutColumnInfo

            ' Labels to the left or right take up only LabelSpan columns. Otherwise the header
            ' spans the whole resolved width.
            If (Not Me.Band.AreColumnHeadersInSeparateLayoutArea AndAlso _
                     (LabelPosition.Left = sci.LabelPositionResolved OrElse _
                     LabelPosition.Right = sci.LabelPositionResolved)) Then
                Return sci.LabelSpan
            End If

            Return sci.SpanXResolved
        End Get
    End Property

    Private ReadOnly Property SpanYInternal() As Integer Implements IGridBagConstraint.SpanY
        Get
            Dim sci As RowLayoutColumnInfo = Me.Column.RowLayoutColumnInfo

            If (Not Me.Band.AreColumnHeadersInSeparateLayoutArea AndAlso _
                     (LabelPosition.Top = sci.LabelPositionResolved OrElse _
                     LabelPosition.Bottom = sci.LabelPositionResolved)) Then

                Return sci.LabelSpan

            End If

            Return sci.SpanYResolved
        End Get
    End Property

    Private ReadOnly Property WeightXInternal() As Single Implements IGridBagConstraint.WeightX
        Get
            ' Only headers in their own layout area outside card view share the column's
            ' weight. Everywhere else the weight is 0.
            If Me.Band.AreColumnHeadersInSeparateLayoutArea AndAlso _
                Not Me.Band.CardView Then
                Return CType(Me.Column, IGridBagConstraint).WeightX
            End If

            Return 0
        End Get
    End Property

    Private ReadOnly Property WeightYInternal() As Single Implements IGridBagConstraint.WeightY
        Get
            If Me.Band.AreColumnHeadersInSeparateLayoutArea AndAlso _
                Not Me.Band.CardView Then
                Return CType(Me.Column, IGridBagConstraint).WeightY
            End If

            Return 0
        End Get
    End Property

#End Region 'IGridBagConstraint

#Region "SetFocusAndActivate"

    Friend Overrides Function SetFocusAndActivate(ByVal byMouse As Boolean, ByVal enterEditMode As Boolean, ByVal byTabKey As Boolean) As Boolean
        Dim success As Boolean = MyBase.SetFocusAndActivate(byMouse, enterEditMode, byTabKey)

        ' If we didn't succeed then ensure the header we are trying to set active
        ' is visible
        If Not success Then
            Dim gridLayout As UltraGridLayout = If(Me.Band Is Nothing, Nothing, Me.Band.Layout)
            If Not gridLayout Is Nothing AndAlso Not gridLayout.ActiveColScrollRegion Is Nothing Then
                Dim activeCSR As ColScrollRegion = gridLayout.ActiveColScrollRegion
                If Not Me.Band.IsHeaderFixed(activeCSR, Me) _
                    AndAlso Me.Band.IsHeaderScrolledUnderFixedHeaders(activeCSR, Me) Then
                    activeCSR.ScrollHeaderIntoView(Me, False)
                End If
            End If
        End If

        Return success

    End Function

#End Region 'SetFocusAndActivate

#Region "Fixed"

    ''' <summary>
    ''' Gets/sets whether the header is fixed.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">Use 
    ''' <b>Fixed</b> to determine or change whether the column or group represented by this 
    ''' <b>HeaderBase</b> subclass is fixed. Band headers do not support this property.</p>
    ''' </remarks>
    Public Property Fixed() As Boolean
        Get
            Return Me.isHeaderFixed
        End Get

        Set(ByVal Value As Boolean)
            If Value <> Me.isHeaderFixed Then

                ' If this is a band header, throw an exception
                If TypeOf Me Is BandHeader Then
                    ' Band headers reject Fixed only on an actual change. Setting False on a
                    ' band header is a silent no-op.
                    Throw New NotSupportedException("Fixed property is not supported on BandHeaders.")
                End If

                Me.isHeaderFixed = Value

                If Me.Band IsNot Nothing Then
                    ' The version is bumped before the notification, so anything handling the
                    ' change sees offsets marked for recalculation.
                    Me.Band.BumpFixedHeadersVerifyVersion(True)
                End If

                Me.NotifyPropChange(PropertyIds.Fixed)

            End If
        End Set
    End Property

    Friend Sub NotifyFixedChanged()
        Me.NotifyPropChange(PropertyIds.Fixed)
    End Sub

    Friend Sub InternalSetFixed(ByVal val As Boolean)
        ' Unlike the Fixed setter, this neither bumps the fixed-header version nor notifies.
        ' Call NotifyFixedChanged separately when listeners need to know.
        Me.isHeaderFixed = val
    End Sub

    ''' <summary>
    ''' Returns a boolean value indicating if the property should be serialized or not.
    ''' </summary>
    ''' <returns>A boolean value indicating if the property should be serialized or not.</returns>
    Protected Function ShouldSerializeFixed() As Boolean
        Return Me.isHeaderFixed
    End Function

    ''' <summary>
    ''' Resets the Fixed property to the default.
    ''' </summary>
    Public Sub ResetFixed()
        Me.Fixed = False
    End Sub

#End Region 'Fixed

#Region "FixedHeaderIndicator"

    ''' <summary>
    ''' Returns or sets the Fixed header indicator. Fixed
    '''  header indicator determines whether a header is fixed using fix
    '''  header indicators.
    ''' </summary>
    Public Property FixedHeaderIndicator() As FixedHeaderIndicator
        Get
            Return Me.fixedHeaderIndicatorValue
        End Get
        Set(ByVal value As FixedHeaderIndicator)
            If value <> Me.fixedHeaderIndicatorValue Then
                ' The enum is validated only when the value changes, so assigning the current
                ' value never throws.
                If Not [Enum].IsDefined(GetType(FixedHeaderIndicator), value) Then
                    Throw New InvalidEnumArgumentException("FixedHeaderIndicator", CInt(value), GetType(FixedHeaderIndicator))
                End If

                Me.fixedHeaderIndicatorValue = value

                Me.NotifyPropChange(PropertyIds.FixedHeaderIndicator)
            End If
        End Set
    End Property

    Friend Sub InternalSetVisiblePosValue(ByVal val As Integer)
        Me.visiblePos = val
    End Sub

    ''' <summary>
    ''' Returns a boolean value indicating if the property should be serialized or not.
    ''' </summary>
    ''' <returns>A boolean value indicating if the property should be serialized or not.</returns>
    Protected Function ShouldSerializeFixedHeaderIndicator() As Boolean
        Return Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Default <> Me.fixedHeaderIndicatorValue
    End Function

    ''' <summary>
    ''' Resets the FixedHeaderIndicator to the default.
    ''' </summary>
    Public Sub ResetFixedHeaderIndicator()
        Me.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Default
    End Sub

#End Region 'FixedHeaderIndicator

#Region "FixedResolved and FixedHeaderIndicatorResolved"

    Friend ReadOnly Property FixedHeaderIndicatorResolved() As FixedHeaderIndicator
        Get
            ' Band headers, column headers inside a group, row-layout bands and headers fixed
            ' to a scroll region never show an indicator.
            If TypeOf Me Is BandHeader Then
                Return Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.None
            End If

            If TypeOf Me Is ColumnHeader AndAlso Me.Column.Group IsNot Nothing Then
                Return Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.None
            End If

            If Me.Band.UseRowLayoutResolved Then
                Return Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.None
            End If

            If Me.ExclusiveColScrollRegionResolved IsNot Nothing Then
                ' If this header is exclusively fixed to a col scroll region then
                ' don't allow it to be fixed to the fixed header area
                Return Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.None
            End If

            ' The first non-default setting wins in this order: the header, the band override,
            ' the layout override. If none is set, Button is used.
            If (Me.FixedHeaderIndicator <> Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Default) Then
                Return Me.FixedHeaderIndicator
            End If

            Dim ovrd As UltraGridOverride = If(Me.Band.HasOverride = True, Me.Band.[Override], Nothing)

            If (Not ovrd Is Nothing AndAlso ovrd.ShouldSerializeFixedHeaderIndicator()) Then
                Return ovrd.FixedHeaderIndicator
            End If

            ovrd = If(Me.Band.Layout.HasOverride = True, Me.Band.Layout.[Override], Nothing)

            If (Not ovrd Is Nothing AndAlso ovrd.ShouldSerializeFixedHeaderIndicator()) Then
                Return ovrd.FixedHeaderIndicator
            End If

            Return Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Button
        End Get
    End Property

    Friend ReadOnly Property FixedResolved() As Boolean
        Get
            ' A column header inside a group follows the group header's fixed state, ignoring
            ' its own Fixed value.
            If TypeOf Me Is ColumnHeader AndAlso Me.Column.Group IsNot Nothing Then
                Return Me.Column.Group.Header.FixedResolved
            End If

            ' A header is treated as fixed only if Fixed is set, it is not a band header, the
            ' band uses fixed headers, row layout is off, and no exclusive region is resolved.
            If Not Me.Fixed OrElse TypeOf Me Is BandHeader OrElse Me.Band Is Nothing OrElse Not Me.Band.UseFixedHeaders OrElse Me.Band.UseRowLayoutResolved OrElse Not Me.ExclusiveColScrollRegionResolved Is Nothing Then
                Return False
            End If

            Return True
        End Get
    End Property

#End Region 'FixedResolved and FixedHeaderIndicatorResolved

#Region "Fix Header indicator"

    Friend Sub OnFixedHeaderIndicatorClicked(ByVal csr As ColScrollRegion)
        Dim grid As UltraGridBase
        ' Base column clone is used
        ' to simulate actual drag drop
        ' and make sure event handlers can cancel
        ' the action.
        Dim baseHeader As HeaderBase
        Dim lo As HeaderBase

        If csr Is Nothing Then
            Return
        End If
        ' Only column and group headers can be fixed this way. A null region also does
        ' nothing.
        If Not (TypeOf Me Is ColumnHeader) AndAlso Not (TypeOf Me Is GroupHeader) Then
            Return
        End If

        grid = Me.Band.Layout.Grid
        ' The last fixed header is captured before any change. Both new positions are worked
        ' out from it.
        lo = Me.Band.GetLastFixedHeader(csr)

        Me.Band.GetFirstNonFixedHeader(csr)

        If TypeOf Me Is ColumnHeader Then

            ' A clone of the column or group is passed in the event arguments. Handlers see
            ' the intended fixed state and can cancel before the real header changes.
            Dim col As UltraGridColumn = Me.Column.Clone(PosChanged.Moved)

            If Not (col Is Nothing) Then
                baseHeader = col.Header
            Else
                baseHeader = Nothing
            End If
        ElseIf TypeOf Me Is GroupHeader Then
            ' for a group set reference to header of the cloned group 
            Dim grp As UltraGridGroup = Me.Group.Clone(PosChanged.Moved, False)

            If Not (grp Is Nothing) Then
                baseHeader = grp.Header
            Else
                baseHeader = Nothing
            End If
        Else
            Return
        End If

        If baseHeader Is Nothing Then
            Return
        End If

        ' toggle the fixed state on the clone
        baseHeader.isHeaderFixed = Not Me.Fixed

        If TypeOf Me Is ColumnHeader Then
            Dim bcpca As BeforeColPosChangedEventArgs = New BeforeColPosChangedEventArgs(PosChanged.Moved, _
                  New ColumnHeader() {DirectCast(baseHeader, ColumnHeader)})

            grid.FireBeforeColPosChanged(bcpca)

            ' see if the user has cancelled the event.
            '
            If bcpca.Cancel Then
                Return
            End If

        ElseIf TypeOf Me Is GroupHeader Then
            Dim bgpca As BeforeGroupPosChangedEventArgs = New BeforeGroupPosChangedEventArgs(PosChanged.Moved, _
                New GroupHeader() {DirectCast(baseHeader, GroupHeader)})

            grid.FireBeforeGroupPosChanged(bgpca)

            ' see if the user has cancelled the event.
            '
            If bgpca.Cancel Then
                Return
            End If
        Else
            Return
        End If

        Dim nVisPos As Integer

        If (baseHeader.isHeaderFixed) Then
            ' place the header right after the last fixed header
            nVisPos = If(lo Is Nothing, 0, 1 + lo.VisiblePosition)

            ' set the fixed header reference
            Me.Fixed = True
            Me.VisiblePosition = nVisPos
        Else
            ' an unfixed header takes the position of the last fixed header
            nVisPos = If(lo Is Nothing, 0, lo.VisiblePosition)

            ' unfix the item and set the new VisiblePosition
            Me.Fixed = False
            Me.VisiblePosition = nVisPos
        End If

        ' Ensure the header is scrolled into view
        csr.ScrollHeaderIntoView(Me, False)

        If TypeOf Me Is ColumnHeader Then
            Dim cpca As AfterColPosChangedEventArgs = New AfterColPosChangedEventArgs(PosChanged.Moved, _
                New ColumnHeader() {DirectCast(baseHeader, ColumnHeader)})

            grid.FireAfterColPosChanged(cpca)
            Return

        ElseIf TypeOf Me Is GroupHeader Then
            Dim cpga As AfterGroupPosChangedEventArgs = New AfterGroupPosChangedEventArgs(PosChanged.Moved, _
                New GroupHeader() {DirectCast(baseHeader, GroupHeader)})

            grid.FireAfterGroupPosChanged(cpga)
            Return
        End If
    End Sub

#End Region 'Fix Header indicator

#Region "HeaderAccessibleObjectBase class"

    ''' <summary>
    ''' Base class for column header and group header accessible objects.
    ''' </summary>
    Public Class HeaderAccessibleObjectBase
        Inherits AccessibleObjectWrapper

        Private headerValue As HeaderBase
        Private parentValue As HeadersCollection.HeadersAccessibleObject

        Public Sub New(ByVal header As HeaderBase, ByVal parent As HeadersCollection.HeadersAccessibleObject)
            ' Both arguments are required. The exception names the first one that is missing.
            If header Is Nothing OrElse parent Is Nothing Then
                Throw New ArgumentNullException(If(header Is Nothing, "header", "parent"))
            End If

            Me.headerValue = header
            Me.parentValue = parent
        End Sub

#Region "HeaderUIElement related accessible object methods"

        Public Overrides ReadOnly Property Bounds() As System.Drawing.Rectangle
            Get
                Dim element As UIElement = Me.parentValue.UIElement

                If element Is Nothing Then
                    Return Rectangle.Empty
                End If

                ' Bounds are the header element's clipped rect in screen coordinates. A
                ' missing parent element, header element or control gives an empty rect.
                element = element.GetDescendant(GetType(HeaderUIElement), Me.headerValue)

                If element Is Nothing Then
                    Return Rectangle.Empty
                End If

                Dim c As Control = element.Control

                If c Is Nothing Then
                    Return Rectangle.Empty
                End If

                Return c.RectangleToScreen(element.ClipRect)
            End Get
        End Property

        Public Overrides Function GetChild(ByVal index As Integer) As System.Windows.Forms.AccessibleObject
            Return Nothing
        End Function

        Public Overrides Function GetChildCount() As Integer
            Return 0
        End Function

        Public Overrides Function GetFocused() As System.Windows.Forms.AccessibleObject
            Return Nothing
        End Function

        Protected Overrides Function GetMarshallingControl() As System.Windows.Forms.Control
            Return Me.headerValue.Band.Layout.Grid
        End Function

        Public Overrides Function GetSelected() As System.Windows.Forms.AccessibleObject
            Return Nothing
        End Function

        Public Overrides ReadOnly Property Help() As String
            Get
                Return Nothing
            End Get
        End Property

        Public Overrides Function HitTest(ByVal x As Integer, ByVal y As Integer) As System.Windows.Forms.AccessibleObject
            Return MyBase.HitTest(x, y)
        End Function

        Public Overrides Property Name() As String
            Get
                Dim baseName As String = MyBase.Name

                ' An explicitly set name takes precedence. Otherwise the accessible name is
                ' the header caption.
                If baseName IsNot Nothing AndAlso baseName.Length > 0 Then
                    Return baseName
                End If

                ' By default the name is the header caption.
                Return Me.headerValue.Caption
            End Get
            Set(ByVal value As String)
                MyBase.Name = value
            End Set
        End Property

        Public Overrides ReadOnly Property Parent() As System.Windows.Forms.AccessibleObject
            Get
                Return Me.parentValue.AccessibleObject
            End Get
        End Property

        Public Overrides ReadOnly Property State() As System.Windows.Forms.AccessibleStates
            Get

                ' Hidden takes precedence over disabled. A selectable header reports
                ' Selectable in place of ReadOnly, not as well as ReadOnly.
                If Me.HiddenResolved Then
                    Return AccessibleStates.Invisible
                End If

                If Me.headerValue.IsDisabled Then
                    Return AccessibleStates.Unavailable
                End If

                Dim ret As AccessibleStates = AccessibleStates.[ReadOnly]

                If Me.headerValue.CanSelectHeader Then
                    ret = AccessibleStates.Selectable

                    If Me.headerValue.Selected Then
                        ret = ret Or AccessibleStates.Selected
                    End If
                End If

                Return ret
            End Get
        End Property

        Public Overrides Property Value() As String
            Get
                Return Nothing
            End Get
            Set(ByVal value As String)
                ' Do nothing
            End Set
        End Property

        Public Overrides Sub [Select](ByVal flags As System.Windows.Forms.AccessibleSelection)
            If Not (TypeOf Me.Header Is ColumnHeader) AndAlso Not (TypeOf Me.Header Is GroupHeader) Then
                Return
            End If

            Dim targetHeader As HeaderBase = Me.Header
            Dim grid As UltraGridBase = Me.Header.Band.Layout.Grid
            Dim grid2 As ISelectionManager = TryCast(grid, ISelectionManager)

            Dim strategy As ISelectionStrategy = If(grid2 IsNot Nothing, grid2.GetSelectionStrategy(targetHeader), Nothing)

            If grid2 Is Nothing OrElse strategy Is Nothing Then
                Return
            End If

            ' Adding to the selection keeps it to a single item under an extended strategy
            ' that does not allow gaps.
            Dim selectSingleItem As Boolean = (TypeOf strategy Is SelectionStrategyExtended) AndAlso Not DirectCast(strategy, SelectionStrategyExtended).IsDiscontiguousAllowed

            If TypeOf grid Is UltraGrid Then
                Dim gridControl As UltraGrid = DirectCast(grid, UltraGrid)

                If AccessibleSelection.ExtendSelection = (AccessibleSelection.ExtendSelection And flags) OrElse AccessibleSelection.AddSelection = (AccessibleSelection.AddSelection And flags) Then
                    If targetHeader.CanSelectHeader Then
                        ' With a single-select strategy, extending or adding replaces the
                        ' selection. Otherwise the item must be selectable alongside the
                        ' current selection and within the maximum.
                        If strategy.IsSingleSelect Then
                            gridControl.InternalSelectItem(targetHeader, True, True)
                        ElseIf grid2.IsItemSelectableWithCurrentSelection(targetHeader) AndAlso Not grid2.IsMaxSelectedItemsExceeded(targetHeader) Then
                            If AccessibleSelection.ExtendSelection = (AccessibleSelection.ExtendSelection And flags) Then
                                gridControl.InternalSelectRange(targetHeader, False, True)
                            Else
                                gridControl.InternalSelectItem(targetHeader, selectSingleItem, True)
                            End If
                        End If
                    End If
                End If

                If AccessibleSelection.TakeFocus = (AccessibleSelection.TakeFocus And flags) Then
                    grid2.SetPivotItem(targetHeader, False)
                End If

                ' RemoveSelection is handled before TakeSelection. When both flags are given,
                ' the header ends up as the only selected item.
                If AccessibleSelection.RemoveSelection = (AccessibleSelection.RemoveSelection And flags) Then
                    gridControl.InternalSelectItem(targetHeader, selectSingleItem, False)
                End If

                If AccessibleSelection.TakeSelection = (AccessibleSelection.TakeSelection And flags) AndAlso targetHeader.CanSelectHeader Then
                    gridControl.InternalSelectItem(targetHeader, True, True)
                    Return
                End If

            ElseIf TypeOf grid Is UltraDropDownBase Then
                ' UltraDropDownBase does not support selection.
                Return
            End If
        End Sub

        Friend ReadOnly Property HiddenResolved() As Boolean
            Get
                ' If the band is hidden then the header is hidden as well.
                If Me.headerValue.Band.HiddenResolved Then
                    Return True
                End If

                ' Column can be hidden as well.
                If Me.headerValue.Hidden Then
                    Return True
                End If

                Return False
            End Get
        End Property

        Friend ReadOnly Property Header() As HeaderBase
            Get
                Return Me.headerValue
            End Get
        End Property

        Friend ReadOnly Property ParentInternal() As HeadersCollection.HeadersAccessibleObject
            Get
                Return Me.parentValue
            End Get
        End Property

#End Region ' HeaderUIElement related accessible object methods

    End Class

#End Region ' HeaderAccessibleObjectBase class

End Class
