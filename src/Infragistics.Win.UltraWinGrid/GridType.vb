#Region " Imports "

Imports System.Reflection
Imports System.Drawing
Imports System.IO
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports Infragistics.Shared
Imports Infragistics.Win

#End Region ' Imports 

#Region " Class UltraGridLayout "

Partial Public Class UltraGridLayout
    Inherits KeyedSubObjectBase

#Region " Data "

    Private overrideObj As UltraGridOverride

    Private bands As BandsCollection
    Private _colScrollRegions As ColScrollRegionsCollection

    ' images for the filter dropdown button
    Private _filterDropDownButtonImage As Image
    Private _filterDropDownButtonImageActive As Image

    ' images for the summary button
    Private sigmaImage As Image
    Private sigmaImageFromResource As Image

    ' images for the card expansion button
    Private _cardExpansionImage As Image
    Private _cardExpansionImageInverse As Image

    ''' <summary>
    ''' Each value is a position in AppearancePropIds, so the two lists must keep the same
    ''' order.
    ''' </summary>
    Friend Enum LayoutAppearanceIndex
        [Default] = 0
        Caption = 1
        [SplitterBarHorizontalAppearance] = 2
        [SplitterBarVerticalAppearance] = 3
    End Enum

    ''' <summary>
    ''' Indexed by LayoutAppearanceIndex. Entry 2, for example, is the horizontal splitter bar
    ''' appearance.
    ''' </summary>
    Private Shared ReadOnly AppearancePropIds() As PropertyIds = {PropertyIds.Appearance, _
        PropertyIds.CaptionAppearance, PropertyIds.SplitterBarHorizontalAppearance, PropertyIds.SplitterBarVerticalAppearance}

    ' Cache of the last resolved cell appearance data, used to avoid
    ' resolving the same cell's appearance repeatedly.
    '
    Private lastResolvedCellRow As UltraGridRow
    Private lastResolvedCellColumn As UltraGridColumn
    Private lastResolvedCellAppData As AppearanceData
    Private lastResolvedCellFlags As AppearancePropFlags

    ' Added to allow resetting the RowPropertyCategories after
    ' it is serialized.
    '
    Private _retainRowPropertyCategories As RowPropertyCategories

    ' This is used in populating the layouts with rows and their cells from
    ' bands and their columns.
    '
    Private _rowLayoutVersion As Integer

    ' Track whether this layout was generated during an export or not.
    Private _isExportLayout As Boolean

    ' Keep a reference to the cell that is getting into edit mode
    '
    Private _cellGoingIntoEditMode As UltraGridCell

    ' Added support for UseFixedHeaders 
    '
    Private _useFixedHeaders As Boolean

    ' Added support for setting the fixed headers indicator images.
    '
    Private _fixedHeaderOnImage As Image
    Private _fixedHeaderOffImage As Image
    Private fixedHeaderOnImageFromResource As Image
    Private fixedHeaderOffImageFromResource As Image

    ' Scrolling Column Fixing
    '
    Private _columnScrollbarSmallChange As Integer

    ' grandVerifyVersion gets bumped every time something happens that causes
    ' something to change in the grid.
    '
    Private _grandVerifyVersion As Integer

#End Region ' Data

#Region " Structs "

#Region " Class ListIndexComparer "

    ''' <summary>
    ''' Orders rows by ancestor list indices first, then by their own ListIndex.
    ''' </summary>
    Friend Class ListIndexComparer
        Implements IComparer

        ''' <summary>
        ''' Ancestors are compared only while both rows have a parent row. For example, a child
        ''' of parent index 1 sorts before a child of parent index 3, whatever their own
        ''' indices.
        ''' </summary>
        Private Function AncestorRowIndexComparer(ByVal row1 As UltraGridRow, ByVal row2 As UltraGridRow) As Integer
            Dim compVal As Integer

            ' If both have parents that are not null then compare them and 
            ' return the result of the comparision.
            If Not row1.ParentRow Is Nothing AndAlso Not row2.ParentRow Is Nothing Then
                compVal = AncestorRowIndexComparer(row1.ParentRow, row2.ParentRow)

                If 0 <> compVal Then
                    Return compVal
                End If
            End If

            ' Compare the list indices.
            Dim thisListIndex As Integer = row1.ListIndex
            Dim thatListIndex As Integer = row2.ListIndex

            If thisListIndex < thatListIndex Then ' Is less than
                Return -1
            ElseIf thisListIndex > thatListIndex Then ' Is greater than
                Return 1
            End If

            Return 0
        End Function

        ''' <summary>
        ''' Any pair where either value is not an UltraGridRow compares as -1.
        ''' </summary>
        Public Function Compare(ByVal a As Object, ByVal b As Object) As Integer Implements IComparer.Compare
            Dim row1 As UltraGridRow = TryCast(a, UltraGridRow)
            Dim row2 As UltraGridRow = TryCast(b, UltraGridRow)

            If Not row1 Is Nothing AndAlso Not row2 Is Nothing Then
                Return AncestorRowIndexComparer(row1, row2)
            End If

            Return -1
        End Function
    End Class

#End Region ' Class ListIndexComparer

#End Region ' Structs

#Region " Properties "

    Protected Function ShouldSerializeFilterDropDownButtonImage() As Boolean
        Return Not Nothing Is Me._filterDropDownButtonImage
    End Function

    Public Sub ResetFilterDropDownButtonImage()
        Me.FilterDropDownButtonImage = Nothing
    End Sub

    Protected Function ShouldSerializeFilterDropDownButtonImageActive() As Boolean
        Return Not Nothing Is Me._filterDropDownButtonImageActive
    End Function

    Public Sub ResetFilterDropDownButtonImageActive()
        Me.FilterDropDownButtonImageActive = Nothing
    End Sub

    ''' <summary>
    ''' Loaded on first use and kept. It stays Nothing, and is retried on each read, if the
    ''' resource is missing.
    ''' </summary>
    Friend ReadOnly Property SummaryButtonImageFromResource() As Image
        Get
            If Me.sigmaImageFromResource Is Nothing Then
                ' first set if it hasn't been set so resources aren't 
                ' loaded until necessary
                '
                Me.sigmaImageFromResource = Me.GetImageFromResourse("sigma.bmp")
            End If
            ' return the image loaded from the resources file
            '
            Return Me.sigmaImageFromResource
        End Get
    End Property

    <LocalizedDescription("LDR_SummaryButtonImage"), LocalizedCategory("LC_Appearance")> _
    Public Property SummaryButtonImage() As Image
        Get
            ' see if the image was set by the user
            '
            If Not Me.sigmaImage Is Nothing Then
                Return Me.sigmaImage
            Else
                ' otherwise return the default one from resources
                '
                Return Me.SummaryButtonImageFromResource()
            End If

        End Get

        Set(ByVal Value As Image)

            ' Assigning the same instance again does nothing and raises no notification.
            If Value Is Me.sigmaImage Then
                Return
            End If

            ' Assigning the built-in image stores Nothing, so it is not serialized and the
            ' getter falls back to the resource image. This read loads the resource if it has
            ' not been loaded yet.
            If Me.SummaryButtonImageFromResource Is Value Then
                Me.sigmaImage = Nothing
            Else
                Me.sigmaImage = Value
            End If

            ' Runs before the notification so listeners see a dirtied grid element.
            Me.DirtyGridElement(False, True)

            ' notify that the property has changed
            '
            Me.NotifyPropChange(PropertyIds.SummaryButtonImage)
        End Set
    End Property

    Protected Function ShouldSerializeSummaryButtonImage() As Boolean
        Return Not Me.sigmaImage Is Nothing
    End Function

    Public Sub ResetSummaryButtonImage()
        Me.SummaryButtonImage = Nothing
    End Sub

    ''' <summary>
    ''' Loaded from resources on first use and cached.
    ''' </summary>
    Friend ReadOnly Property CardExpansionImage() As Image
        Get
            If Me._cardExpansionImage Is Nothing Then

                Me._cardExpansionImage = Me.GetImageFromResourse("cardcompress.bmp")
            End If

            Return Me._cardExpansionImage
        End Get
    End Property

    Friend ReadOnly Property CardExpansionImageInverse() As Image
        Get
            If Me._cardExpansionImageInverse Is Nothing Then

                Dim image As Image = Me.CardExpansionImage

                If Not image Is Nothing Then

                    Dim bitmap As Bitmap = New Bitmap(image)
                    ' Flipping on both axes gives the image turned 180 degrees.
                    bitmap.RotateFlip(RotateFlipType.RotateNoneFlipXY)
                    ' Only cached when the base image exists. Otherwise the getter returns
                    ' Nothing and tries again on the next read.
                    Me._cardExpansionImageInverse = bitmap
                End If
            End If

            Return Me._cardExpansionImageInverse
        End Get
    End Property

    ' Determines whether themes are being used.
    '
    Friend ReadOnly Property ThemesBeingUsed() As Boolean
        Get
            ' False when there is no grid. Every listed condition must hold for themes to be
            ' used.
            Return Not Me.Grid Is Nothing AndAlso _
                Me.Grid.SupportThemes AndAlso _
                XPThemes.ThemesSupported AndAlso _
                XPThemes.IsThemeActive AndAlso _
                XPThemes.AppControlsThemeThemed
        End Get
    End Property

    ''' <summary>
    ''' All three versions are bumped before the grid element is dirtied, so the next layout
    ''' pass sees filters, row counts and scroll positions as out of date together.
    ''' </summary>
    Public Sub RefreshFilters()
        ' Bump the version number to mark all filters as dirty.
        ' 
        Me.BumpRowFiltersVersion()

        ' Bump the scrollable row count version because rows visibility may have
        ' changed.
        '
        Me.BumpScrollableRowCountVersion()

        ' Bump the scroll row position version so the scroll bars and scroll hints
        ' get updated.
        ' 
        Me.BumpScrollRowPositionVersion()

        ' Dirty the grid.
        '
        Me.DirtyGridElement(True)
    End Sub

    ' Caches the last resolved cell appearance data so that autosizing,
    ' which resolves cell appearances repeatedly, does not have to resolve
    ' the same cell over and over. This caching is not synchronized so 
    ' this method must be used only in the main thread.
    '
    Friend Sub ResolvedCachedCellAppearance(ByVal row As UltraGridRow, ByVal column As UltraGridColumn, _
        ByRef appData As AppearanceData, ByRef flags As AppearancePropFlags)
        ' If the passed in flags contain any properties that the cache
        ' doesn't hold then resolve them the normal way. 
        '
        If (CType(&H3FFFFFFFFL, AppearancePropFlags) And flags) <> flags Then
            ' Falls back to a direct resolve and leaves the cache untouched.
            row.ResolveCellAppearance(column, appData, flags, False, False)
            Return
        End If

        ' The cache is keyed only on row and column identity. Appearance changes for the same
        ' cell are not seen until DirtyCachedCellAppearanceData is called.
        If Not Me.lastResolvedCellColumn Is column OrElse Not Me.lastResolvedCellRow Is row Then
            ' The cache always resolves the full mask, so any later subset can be served from
            ' it.
            Me.lastResolvedCellFlags = CType(&H3FFFFFFFFL, AppearancePropFlags)
            Me.lastResolvedCellAppData = New AppearanceData()

            row.ResolveCellAppearance(column, Me.lastResolvedCellAppData, _
                        Me.lastResolvedCellFlags, False, False)
            Me.lastResolvedCellColumn = column
            Me.lastResolvedCellRow = row
        End If

        ' A request for the full mask hands back the cached data itself. flags is narrowed to
        ' the bits still set in the cached flags.
        If CType(&H3FFFFFFFFL, AppearancePropFlags) = flags Then
            appData = Me.lastResolvedCellAppData
            flags = flags And Me.lastResolvedCellFlags

            Return
        End If

        ' Use caching mechanism in merging.
        ' 
        AppearanceData.Merge(appData, Me.lastResolvedCellAppData, flags)

    End Sub

    ''' <summary>
    ''' Clearing the row and column forces the next cached call to resolve again.
    ''' </summary>
    Friend Sub DirtyCachedCellAppearanceData()
        Me.lastResolvedCellRow = Nothing
        Me.lastResolvedCellColumn = Nothing
    End Sub

    ' Added to allow resetting the RowPropertyCategories after
    ' it is serialized.
    '
    Friend Property RetainRowPropertyCategories() As RowPropertyCategories
        Get
            Return Me._retainRowPropertyCategories
        End Get

        Set(ByVal Value As RowPropertyCategories)
            Me._retainRowPropertyCategories = Value
        End Set
    End Property

    ''' <summary>
    ''' Hidden designer-only flag. Assigned values are ignored; only the getter decides.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never), Browsable(False), DefaultValue(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ForceSerialization() As Boolean
        Get
            ' True only when the display layout of an inherited grid is in design mode and the
            ' layout would not otherwise serialize.
            If Not Me.Grid Is Nothing AndAlso Me.Grid.DesignMode _
                AndAlso Me.IsDisplayLayout Then
                Dim inheritance As InheritanceAttribute = Utilities.GetInheritanceAttribute(Me.Grid)
                If Not inheritance Is Nothing AndAlso InheritanceLevel.Inherited = inheritance.InheritanceLevel Then
                    Return Not Me.ShouldSerialize()
                End If
            End If

            Return False
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Friend ReadOnly Property RowLayoutVersion() As Integer
        Get
            Return Me._rowLayoutVersion
        End Get
    End Property

    ''' <summary>
    ''' Order matters: the grid element and column metrics are dirtied first, and only then is
    ''' the version bumped and propagated to GrandVerifyVersion.
    ''' </summary>
    Friend Sub BumpRowLayoutVersion()
        ' First dirty the grid to make sure all the layout positioning information
        ' is dirty so next time its repositioned, it gets repositioned.
        '
        Me.DirtyGridElement(True)

        ' also dirty the metrics of the column scroll regions
        If (Not Me._colScrollRegions Is Nothing) Then
            Me._colScrollRegions.DirtyMetrics()
        End If

        Me._rowLayoutVersion += 1

        Me.BumpGrandVerifyVersion()
    End Sub

    <Browsable(False)> _
    Public ReadOnly Property IsExportLayout() As Boolean
        Get
            Return Me._isExportLayout
        End Get
    End Property

    Friend Sub InternalSetIsExportLayout(ByVal isExportLayout As Boolean)
        Me._isExportLayout = isExportLayout
    End Sub

    Friend Property CellGoingIntoEditMode() As UltraGridCell
        Get
            Return Me._cellGoingIntoEditMode
        End Get
        Set(ByVal Value As UltraGridCell)
            Me._cellGoingIntoEditMode = Value
        End Set
    End Property

    <LocalizedCategory("LC_Behavior"), LocalizedDescription("LDR_UseFixedHeaders")> _
    Public Property UseFixedHeaders() As Boolean

        Get
            Return Me._useFixedHeaders
        End Get

        Set(ByVal Value As Boolean)
            ' Only a real change does any work, so assigning the current value raises no
            ' notification.
            If Value <> Me._useFixedHeaders Then

                Me._useFixedHeaders = Value

                Me.DirtyGridElement(True)

                ' Reading ColScrollRegions here assumes the property returns a collection.
                Me.ColScrollRegions.DirtyMetrics()

                ' This is required to invalidate any cached values held by column headers.
                '
                Me.SynchronizedColListsDirty = True

                ' Bump the cell child elements cache version.
                '
                Me.BumpCellChildElementsCacheVersion()

                ' Bump all the fixed header verify version.
                '
                Me.BumpFixedHeadersVerifyVersion()

                ' notify that the property has changed
                '
                Me.NotifyPropChange(PropertyIds.UseFixedHeaders)
            End If
        End Set
    End Property

    Protected Function ShouldSerializeUseFixedHeaders() As Boolean
        ' Ideally what we would do is inspect to see if any one of the bands
        ' reside in a fixed position and if so return true. However keep things
        ' really simple since checking a band to see if it resides in a fixed
        ' position is costly.
        '
        Return Me._useFixedHeaders

    End Function

    Public Sub ResetUseFixedHeaders()
        Me.UseFixedHeaders = False
    End Sub

    ''' <summary>
    ''' Resources are looked up relative to UltraGrid's namespace. Returns Nothing when the
    ''' named resource is not found.
    ''' </summary>
    Friend Function GetImageFromResourse(ByVal resourceName As String) As Image
        ' Get a ref to the assembly containing the resources
        '
        Dim ultraAssembly As [Assembly] = GetType(UltraGrid).Module.Assembly

        ' get a ref to a stream object for the resource file
        '
        Dim imageStream As Stream = ultraAssembly.GetManifestResourceStream(GetType(UltraGrid), resourceName)
        Dim img As Image = Nothing

        ' if the stream isn't null then we found and opened the resource successfully
        '
        If Not imageStream Is Nothing Then
            ' Create an image using the stream of data read from the resource file stream
            '
            img = Image.FromStream(imageStream)
        End If

        Return img
    End Function

    <LocalizedDescription("LDR_FixedHeaderOnImage"), LocalizedCategory("LC_Appearance")> _
    Public Property FixedHeaderOnImage() As Image

        Get
            If Not Me._fixedHeaderOnImage Is Nothing Then
                Return Me._fixedHeaderOnImage
            Else

                If Me.fixedHeaderOnImageFromResource Is Nothing Then
                    ' first set if it hasn't been set so resources aren't 
                    ' loaded until necessary
                    '
                    Me.fixedHeaderOnImageFromResource = Me.GetImageFromResourse("FixedHeaderOn.bmp")
                End If

                ' return the image loaded from the resources file
                '
                Return Me.fixedHeaderOnImageFromResource
            End If
        End Get

        Set(ByVal Value As Image)

            ' The same instance, including Nothing twice, returns early with no notification.
            If Value Is Me._fixedHeaderOnImage Then
                Return
            End If

            Dim grid As UltraGrid = TryCast(Me.Grid, UltraGrid)

            ' The built-in image is folded back to Nothing only when the layout belongs to an
            ' UltraGrid. Otherwise it is stored as a user value.
            If (Not grid Is Nothing) AndAlso Me.fixedHeaderOnImageFromResource Is Value Then
                Me._fixedHeaderOnImage = Nothing
            Else
                Me._fixedHeaderOnImage = Value
            End If

            Me.DirtyGridElement(False, True)

            ' notify that the property has changed
            '
            Me.NotifyPropChange(PropertyIds.FixedHeaderOnImage)
        End Set
    End Property

    Protected Friend Function ShouldSerializeFixedHeaderOnImage() As Boolean
        ' Neither Nothing nor the built-in resource image is serialized.
        Return Not Nothing Is Me._fixedHeaderOnImage AndAlso Not (Me._fixedHeaderOnImage Is Me.fixedHeaderOnImageFromResource)
    End Function

    Public Sub ResetFixedHeaderOnImage()
        Me.FixedHeaderOnImage = Nothing
    End Sub

    <LocalizedCategory("LC_Appearance"), LocalizedDescription("LDR_FixedHeaderOffImage")> _
    Public Property FixedHeaderOffImage() As Image

        Get
            If Not Me._fixedHeaderOffImage Is Nothing Then
                Return Me._fixedHeaderOffImage
            Else

                If Me.fixedHeaderOffImageFromResource Is Nothing Then
                    ' first set if it hasn't been set so resources aren't 
                    ' loaded until necessary
                    '
                    Me.fixedHeaderOffImageFromResource = Me.GetImageFromResourse("FixedHeaderOff.bmp")
                End If

                ' return the image loaded from the resources file
                '
                Return Me.fixedHeaderOffImageFromResource
            End If
        End Get

        Set(ByVal Value As Image)
            If Value Is Me._fixedHeaderOffImage Then
                Return
            End If

            Dim grid As UltraGrid = TryCast(Me.Grid, UltraGrid)

            ' Same rule as FixedHeaderOnImage: the built-in image is folded back to Nothing
            ' only when the layout belongs to an UltraGrid.
            If (Not grid Is Nothing) AndAlso Me.fixedHeaderOffImageFromResource Is Value Then
                Me._fixedHeaderOffImage = Nothing
            Else
                Me._fixedHeaderOffImage = Value
            End If

            Me.DirtyGridElement(False, True)

            ' notify that the property has changed
            '
            Me.NotifyPropChange(PropertyIds.FixedHeaderOffImage)
        End Set
    End Property

    Protected Friend Function ShouldSerializeFixedHeaderOffImage() As Boolean
        Return Not Nothing Is Me._fixedHeaderOffImage AndAlso Not (Me._fixedHeaderOffImage Is Me.fixedHeaderOffImageFromResource)
    End Function

    Public Sub ResetFixedHeaderOffImage()
        Me.FixedHeaderOffImage = Nothing
    End Sub

    Friend ReadOnly Property FixedCellSeparatorColorDefault() As Color
        Get
            ' An explicit override color wins. Without one the default is Gray.
            If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeFixedCellSeparatorColor() Then
                Return Me.overrideObj.FixedCellSeparatorColor
            End If

            Return Color.Gray
        End Get
    End Property

    ' Bumps the fixed headers verify version of every band.
    '
    Friend Sub BumpFixedHeadersVerifyVersion()

        ' With no bands there is nothing to bump.
        If Not Me.bands Is Nothing Then
            Dim i As Integer
            For i = 0 To Me.bands.Count - 1
                Me.bands(i).BumpFixedHeadersVerifyVersion(True)
            Next i
        End If
    End Sub

    ' Scrolling Column Fixing
    '
    Public Property ColumnScrollbarSmallChange() As Integer
        Get
            Return Me._columnScrollbarSmallChange
        End Get
        Set(ByVal Value As Integer)
            ' The range check runs only when the value changes. Any value of 0 or less then
            ' throws.
            If Me._columnScrollbarSmallChange <> Value Then
                If Value <= 0 Then
                    Throw New ArgumentOutOfRangeException("ColumnScrollbarSmallChange", Value, SR.GetString("LER_ArguementOutOfRangeException12"))
                End If

                Me._columnScrollbarSmallChange = Value

                ' Metrics depend on the small change, so they are dirtied before listeners are
                ' notified.
                Me.ColScrollRegions.DirtyMetrics()

                Me.NotifyPropChange(PropertyIds.ColumnScrollbarSmallChange)
            End If
        End Set
    End Property

    Protected Function ShouldSerializeColumnScrollbarSmallChange() As Boolean
        Return ColScrollRegion.HORIZONTAL_SCROLLBAR_SMALL_CHANGE <> Me._columnScrollbarSmallChange
    End Function

    Public Sub ResetColumnScrollbarSmallChange()
        ' Writes the field directly, so no metrics are dirtied and no change is notified.
        Me._columnScrollbarSmallChange = ColScrollRegion.HORIZONTAL_SCROLLBAR_SMALL_CHANGE
    End Sub

    ' Return true if exiting edit mode successful otherwise return false if the
    ' user is in edit mode and the cancel operation tried to keep the user in 
    ' edit mode.
    '
    Friend Function ExitEditModeHelper() As Boolean
        ' Exiting edit mode can be cancelled, so the outcome is decided by what ActiveCell
        ' reports afterwards.
        Dim activeCell As UltraGridCell = Me.ActiveCell

        ' Cancel the editing because we are losing it.
        '
        If Not activeCell Is Nothing Then
            activeCell.ExitEditMode()
        End If

        ' Check to see if the user is still in edit mode. If so then the edit operation
        ' must have been cancelled and the user kept in the edit mode.
        '
        activeCell = Me.ActiveCell
        ' Still in edit mode means a cancel kept the user there. A different or missing active
        ' cell counts as success.
        If Not activeCell Is Nothing AndAlso activeCell.IsInEditMode Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Every change that affects the grid bumps this, so one comparison tells a consumer
    ''' whether anything has changed since it last looked.
    ''' </summary>
    Friend Sub BumpGrandVerifyVersion()
        Me._grandVerifyVersion = Me._grandVerifyVersion + 1
    End Sub

    Friend ReadOnly Property GrandVerifyVersion() As Integer
        Get
            Return Me._grandVerifyVersion
        End Get
    End Property

#End Region ' Properties

#Region "Type Converter"

    ''' <summary>
    ''' Lets designer code recreate a layout through its constructor.
    ''' </summary>
    Public NotInheritable Class LayoutTypeConverter
        Inherits ExpandableObjectConverter

        Public Overloads Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean

            If destinationType Is GetType(InstanceDescriptor) Then
                Return True
            End If

            Return MyBase.CanConvertTo(context, destinationType)

        End Function

        Public Overloads Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object

            If destinationType Is Nothing Then
                Throw New ArgumentNullException(SR.GetString("LE_ArgumentNullException_20"))
            End If

            If destinationType Is GetType(InstanceDescriptor) AndAlso TypeOf (value) Is UltraGridLayout Then
                Dim layout As UltraGridLayout = CType(value, UltraGridLayout)

                Dim constructor As ConstructorInfo
                ' A Nothing or empty Key selects the parameterless constructor.
                Dim hasKey As Boolean = Not layout.Key Is Nothing AndAlso layout.Key.Length > 0
                If hasKey Then
                    constructor = GetType(UltraGridLayout).GetConstructor(New Type() {GetType(String)})
                Else
                    constructor = GetType(UltraGridLayout).GetConstructor(New Type() {})
                End If

                If Not constructor Is Nothing Then
                    If hasKey Then
                        ' False marks the descriptor as incomplete, so the designer still has
                        ' to write the remaining properties.
                        Return New InstanceDescriptor(constructor, New Object() {layout.Key}, False)
                    Else
                        Return New InstanceDescriptor(constructor, New Object() {}, False)
                    End If
                End If
            End If

            ' Also reached when the needed constructor is not found.
            Return MyBase.ConvertTo(context, culture, value, destinationType)

        End Function

    End Class 'LayoutTypeConverter

    ' Added to control which properties show up in a layout dropdown
    '
    Public NotInheritable Class DisplayLayoutTypeConverter
        Inherits ExpandableObjectConverter

        Public Overloads Overrides Function GetProperties( _
            ByVal context As ITypeDescriptorContext, _
            ByVal value As Object, _
            ByVal attributes() As Attribute _
            ) As PropertyDescriptorCollection

            Dim coll As PropertyDescriptorCollection = MyBase.GetProperties(context, value, attributes)

            Dim layout As UltraGridLayout = TryCast(value, UltraGridLayout)

            ' Filtering applies only to layouts of dropdown grids. Every other case returns
            ' the base collection unchanged.
            If Not coll Is Nothing AndAlso _
                Not layout Is Nothing AndAlso _
                TypeOf layout.grid Is UltraDropDownBase Then

                Dim count As Integer
                Dim i As Integer
                ' First pass sizes the array and second pass fills it, so both passes must
                ' apply the same filter.
                For i = 0 To coll.Count - 1 Step 1
                    If Not FilterOutProperty(coll(i)) Then
                        count += 1
                    End If
                Next

                Dim descriptors(count - 1) As PropertyDescriptor
                Dim idx As Integer
                For Each prop As PropertyDescriptor In coll
                    If Not FilterOutProperty(prop) Then
                        descriptors(idx) = prop
                        idx += 1
                    End If
                Next

                Return New PropertyDescriptorCollection(descriptors)
            End If

            Return coll
        End Function

        Private Function FilterOutProperty(ByVal pd As PropertyDescriptor) As Boolean

            ' Matching is on DisplayName, so a property whose display name differs from the
            ' listed text is kept.
            Select Case pd.DisplayName

                Case "AddNewBox", _
                     "GroupByBox", _
                     "InterBandSpacing", _
                     "Key", _
                     "MaxColScrollRegions", _
                     "MaxRowScrollRegions", _
                     "RowConnectorColor", _
                     "RowConnectorStyle", _
                     "TabNavigation", _
                     "ValueLists", _
                     "ViewStyle", _
                     "ViewStyleBand"

                    Return True

            End Select

            Return False
        End Function
    End Class

#End Region ' Type Converter

End Class 'UltraGridLayout
#End Region

' This was made its own class because the COM Wizard's Type Editor derived from the standard CollectionEditor
' which has problems because of the circular reference and thus could not be used to edit the new layout collection.
'
#Region " Class DisplayLayout "

''' <summary>
''' The display layout shows its properties through DisplayLayoutTypeConverter.
''' </summary>
<Serializable()> _
<TypeConverter(GetType(UltraGridLayout.DisplayLayoutTypeConverter))> _
Public Class UltraGridDisplayLayout
    Inherits UltraGridLayout


#Region " Constructors"

    Public Sub New()
        MyBase.New()
    End Sub

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub

#End Region ' Constructors

#Region " Implementation "

#Region " ToString "

    ''' <summary>
    ''' Always returns String.Empty.
    ''' </summary>
    Public Overrides Function ToString() As String
        ' return the empty string for the derived class
        '
        Return String.Empty
    End Function

#End Region ' ToString

#End Region ' Implementation

End Class 'UltraGridDisplayLayout
#End Region
