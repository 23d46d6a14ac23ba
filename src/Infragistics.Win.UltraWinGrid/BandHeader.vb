#Region "Imports"

Imports System
Imports System.Collections
Imports System.ComponentModel
Imports System.Drawing
Imports System.Diagnostics
Imports Infragistics.Shared
Imports Infragistics.Win
Imports System.Windows.Forms
Imports System.Runtime.Serialization

#End Region

''' <summary>
''' An object that represents the band header portion of the band.  It derives
''' from HeaderBase and contains many generic column header properties.
''' </summary>
<Serializable()> _
Public NotInheritable Class BandHeader
    Inherits HeaderBase
    Implements ISerializable

    ''' <summary>
    ''' Band, extent, height and caption all dereference this without a null check.
    ''' </summary>
    Private bandValue As UltraGridBand = Nothing

    ''' <summary>
    ''' constructor
    ''' </summary>
    ''' <param name="band">Associated band</param>
    Friend Sub New(ByVal band As UltraGridBand)
        Me.bandValue = band
    End Sub

    ''' <summary>
    ''' deserialization ctor
    ''' </summary>
    ''' <param name="info"></param>
    ''' <param name="context"></param>
    Private Sub New( _
        ByVal info As SerializationInfo, _
        ByVal context As StreamingContext _
    )
        ' We need to initialize the visiblePos to -1.
        ' 
        Me.visiblePos = -1

        ' bandValue stays Nothing after this constructor; InitBand must attach a band before
        ' Band, Extent, height or caption are used.
        Me.DeserializeHelper(info, context)
    End Sub

    ''' <summary>
    ''' Attaches a band to a header that has none, such as one built by the deserialization
    ''' constructor.
    ''' </summary>
    Friend Sub InitBand(ByVal band As UltraGridBand)
        Me.bandValue = band

        ' initialize the appearance 
        ' 
        Me.InitAppearanceHolder()
    End Sub

    Private Sub ISerializable_GetObjectData( _
        ByVal info As SerializationInfo, _
        ByVal context As StreamingContext _
    ) Implements ISerializable.GetObjectData
        ' Serialization goes through the base GetObjectData.
        Me.GetObjectData(info, context)
    End Sub

#Region "#R Hidden Property Overrides"

    ''' <summary>
    ''' Actual band header caption.
    ''' </summary>
    Friend Overrides ReadOnly Property DefaultHeaderCaption() As String
        Get
            ' Display the band's key so that the band header is not left blank.
            ' 
            Return Me.Band.Key
        End Get
    End Property

#End Region

#Region "Extent"

    Friend Overrides ReadOnly Property Extent() As Integer
        Get
            ' Measured from the row selector origin, so row selectors are included in the
            ' extent.
            Return Me.Band.GetExtent(BandOrigin.RowSelector)
        End Get
    End Property

    Friend Overloads Function GetExtent(ByVal csr As ColScrollRegion) As Integer
        ' When an exclusive col scroll region is present, the extent is limited
        ' to the band's extent in that region less the pre row area extent.
        '
        If Not csr Is Nothing AndAlso Not csr.ExclusiveColScrollRegion Is Nothing Then
            ' Example: band extent 500 in the region and a pre row area of 20 gives 480.
            Return csr.GetBandExtent(Me.Band) - Me.Band.PreRowAreaExtent
        End If

        ' A Nothing region, or one with no exclusive region, falls back to the full extent.
        Return Me.Extent
    End Function

#End Region

#Region "InternalSetWidth"

    Friend Overrides Sub InternalSetWidth(ByVal newWidth As Integer, ByVal autofit As Boolean)
        ' if this is the first item, adjust for the row selector extent
        '
        If Me.FirstItem Then
            ' The first item's width includes the row selector area. Example: 200 with an 18
            ' pixel selector passes 182 on.
            newWidth -= Me.RowSelectorExtent
        End If

        If Not Me.Column Is Nothing Then
            Me.Column.SetWidth(newWidth, True, True, True, True, True)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' The band to which the band header belongs.
    ''' </summary>
    <Browsable(False)> _
    Public Overrides ReadOnly Property Band() As UltraGridBand
        Get
            Return Me.bandValue
        End Get
    End Property

    ''' <summary>
    ''' Returns the width of the band header
    ''' </summary>
    Friend Overrides Function GetActualWidth(ByVal ignoreDraggingWidth As Boolean) As Integer
        Return Me.Band.GetActualWidth(ignoreDraggingWidth)
    End Function

#Region "Height"

    ''' <summary>
    ''' Returns the height of the band header.
    ''' </summary>        
    Public Overrides ReadOnly Property Height() As Integer
        Get
            ' Passes True, so Height is the visible height even when Band.HeaderVisible is
            ' False.
            Return Me.GetBandHeaderHeight(True)
        End Get
    End Property

    ''' <summary>
    ''' Returns the height of the band header. If the header is hidden returns
    ''' 0.
    ''' </summary>        
    Friend Overloads Function GetBandHeaderHeight() As Integer
        Return Me.GetBandHeaderHeight(False)
    End Function

    ''' <summary>
    ''' Returns the height of the band header.
    ''' </summary>
    ''' <param name="ignoreHidden">If true then ignores UltraGridBand.HeaderVisible
    ''' and returns the height as if the header is visible.</param>        
    Friend Overloads Function GetBandHeaderHeight( _
        ByVal ignoreHidden As Boolean _
    ) As Integer
        ' If the header is hidden then return 0. Otherwise we should
        ' still return the height of the headers even though they are
        ' not visible because CalculateMaxHeight function depends on
        ' the value returned by this function from call to call.
        '
        If Not ignoreHidden AndAlso Not Me.Band.HeaderVisible Then
            ' Only the overload without ignoreHidden reaches this; Height never returns 0 for
            ' a hidden header.
            Return 0
        End If

        Dim headerHeight As Integer = 0
        Dim fontHeight As Integer = 0

        ' Initialize the appdata with caption related properties
        ' 
        Dim data As New AppearanceData

        ' Resolution is limited to this flag set. The caption font and image read below come
        ' only from the properties it covers.
        Const flags As AppearancePropFlags = CType(65011976L, AppearancePropFlags)

        Me.ResolveAppearance(data, flags)

        ' Get the header caption text's font height.
        ' 
        fontHeight = Me.Band.Layout.CalculateFontHeight(data)

        ' Get image's height
        ' 
        Dim img As Image
        Dim imgSize As Size = Size.Empty
        If Not data.Image Is Nothing Then
            ' The image is looked up through the grid's ImageList; if nothing resolves, the
            ' height depends on the font alone.
            img = data.GetImage(Me.Band.Layout.Grid.ImageList)

            If Not img Is Nothing Then
                imgSize = img.Size
            End If
        End If

        ' Worked example: font height 13, image 16 gives 16. A border thickness of 1 adds 2
        ' for 18, and the padding below makes 22.
        headerHeight = Math.Max(fontHeight, imgSize.Height)

        ' Add the top and bottom borders.
        ' 
        headerHeight += 2 * Me.Band.Layout.GetBorderThickness(Me.Band.BorderStyleHeaderResolved)

        ' Add 4 to the computed header height for the visual effect.
        ' 
        headerHeight += 4

        Return headerHeight
    End Function

#End Region

#Region "VisiblePosition"

    <Browsable(False), _
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
        EditorBrowsable(EditorBrowsableState.Never)> _
    Public Overrides Property VisiblePosition() As Integer
        Get
            Return MyBase.VisiblePosition
        End Get
        Set(ByVal Value As Integer)
            ' The band header's visible position can't be set.
            ' 
            Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LE_NotSupportedException_21"))
        End Set
    End Property

    ''' <summary>
    ''' The setter always throws, so the designer must never write this property.
    ''' </summary>
    Protected Overrides Function ShouldSerializeVisiblePosition() As Boolean
        Return False
    End Function

#End Region '  End #region VisiblePosition

#Region "SelectChangeType"

    Friend Overrides ReadOnly Property SelectChangeType() As SelectChange
        Get
            Return SelectChange.Band
        End Get
    End Property

#End Region


#Region "Hidden"

    Friend Overrides ReadOnly Property Hidden() As Boolean
        Get
            Return Not Me.Band.HeaderVisible
        End Get
    End Property

#End Region

#Region "PivotOnRowScrollRegion"

    Friend Overrides ReadOnly Property PivotOnRowScrollRegion() As Boolean
        Get
            Return False
        End Get
    End Property

#End Region 'PivotOnRowScrollRegion

#Region "PivotOnColScrollRegion"

    Friend Overrides ReadOnly Property PivotOnColScrollRegion() As Boolean
        Get
            Return False
        End Get
    End Property

#End Region 'PivotOnColScrollRegion

    ''' <summary>
    ''' Vertical moves go to the column's own header, or to its group's header when it has one.
    ''' Other moves walk the band's ordered headers. Only headers that are not hidden and share
    ''' the column's exclusive col scroll region are considered. Unhandled navigation types, and
    ''' a band with no ordered headers, return Nothing.
    ''' </summary>
    Friend Overrides Function GetRelatedVisibleCol( _
        ByVal column As UltraGridColumn, _
        ByVal navType As NavigateType, _
        ByVal includeNonActivateable As Boolean _
    ) As UltraGridColumn
        Dim headers As HeadersCollection = Me.Band.OrderedHeaders

        If Nothing Is headers Then
            Return Nothing
        End If

        ' The column is dereferenced without a check, so it must not be Nothing.
        Dim columnGroup As UltraGridGroup = column.Group
        Dim newCol As UltraGridColumn = Nothing
        ' Candidates must share this exclusive region; when it is Nothing, only headers with
        ' no exclusive region match.
        Dim csr As ColScrollRegion = column.Header.ExclusiveColScrollRegion

        Dim foundCurrent As Boolean = False

        If NavigateType.Above = navType _
            OrElse NavigateType.Below = navType _
            OrElse NavigateType.Topmost = navType _
            OrElse NavigateType.Bottommost = navType _
            Then
            If Nothing Is columnGroup Then
                Return column.Header.GetRelatedVisibleCol(column, navType, includeNonActivateable)
            Else
                Return columnGroup.Header.GetRelatedVisibleCol(column, navType, includeNonActivateable)
            End If
        Else
            For Each header As HeaderBase In headers
                If Not header.Hidden AndAlso header.ExclusiveColScrollRegion Is csr Then
                    If NavigateType.First = navType Then
                        newCol = header.GetFirstVisibleCol(includeNonActivateable)

                        If Nothing Is newCol Then
                            ' Headers with no visible columns are skipped rather than ending
                            ' the search.
                            Continue For
                        End If

                        Exit For
                    ElseIf NavigateType.Next = navType Then
                        If foundCurrent Then
                            newCol = header.GetFirstVisibleCol(includeNonActivateable)

                            If Not Nothing Is newCol Then
                                Exit For
                            End If
                        End If
                    End If
                    ' NOTE that an else could have been used for spedification reasons, however,
                    '      if we were to add additional navigation key, with an else an exception
                    '      would result. Without the else, the NavType would be unhandled, but an
                    '      exception would not be thrown. At this time, no exception is the preferred
                    '      behavior, so no else is used.

                    If (Not Nothing Is columnGroup AndAlso columnGroup.Header Is header) _
                        OrElse column.Header Is header Then

                        foundCurrent = True

                        If NavigateType.Next = navType Then
                            newCol = header.GetNextVisibleCol(column, includeNonActivateable)

                            If Nothing Is newCol Then
                                ' No later column inside the current header, so keep walking;
                                ' foundCurrent makes the next header supply its first visible
                                ' column.
                                Continue For
                            End If

                            Exit For
                        ElseIf NavigateType.Prev = navType Then
                            Dim returnColumn As UltraGridColumn = header.GetPrevVisibleCol(column, includeNonActivateable)

                            If Nothing Is returnColumn Then
                                ' No earlier column inside the current header, so newCol keeps
                                ' the last visible column of the preceding header, or Nothing
                                ' if there was none.
                                Exit For
                            End If

                            newCol = returnColumn

                            Exit For
                        End If
                        ' NOTE that an else could have been used for spedification reasons, however,
                        '      if we were to add additional navigation key, with an else an exception
                        '      would result. Without the else, the NavType would be unhandled, but an
                        '      exception would not be thrown. At this time, no exception is the preferred
                        '      behavior, so no else is used.
                    End If

                    ' This is reached for every header before the current one, so for Prev
                    ' newCol holds the last visible column of the previous header. For Last,
                    ' every header overwrites newCol and the final one wins.
                    If NavigateType.Last = navType OrElse NavigateType.Prev = navType Then
                        Dim returnColumn As UltraGridColumn = header.GetLastVisibleCol(includeNonActivateable)

                        If Not returnColumn Is Nothing Then
                            newCol = returnColumn
                        End If
                    End If
                End If

            Next header

        End If

        Return newCol
    End Function

#Region "Clone"

    Friend Function Clone() As BandHeader
        ' MemberwiseClone is shallow, so the copy shares this band and every other reference
        ' field.
        Dim obj As Object = MyBase.MemberwiseClone()

        Debug.Assert(Not obj Is Nothing AndAlso TypeOf obj Is BandHeader)

        If Not obj Is Nothing AndAlso TypeOf obj Is BandHeader Then
            Return CType(obj, BandHeader)
        End If

        ' Reached only if the cast check fails, which the assert above reports in debug
        ' builds.
        Return Nothing
    End Function

#End Region

    Friend Overrides ReadOnly Property ActivationResolved() As Activation
        Get
            ' This reads the band's current Header rather than this instance. A band header is
            ' never more than ActivateOnly.
            Dim header As BandHeader = Me.Band.Header

            If Nothing Is header OrElse Not header.Enabled Then
                Return Activation.Disabled
            End If

            Return Activation.ActivateOnly
        End Get
    End Property


#Region "SelectionStrategyDefault"

    Friend Overrides ReadOnly Property SelectionStrategyDefault() As ISelectionStrategy
        Get
            Return Nothing
        End Get
    End Property

#End Region ' SelectionStrategyDefault

#Region "IsValidDropArea"

    Friend Overrides Function IsValidDropArea( _
        ByVal dropLocationInfo As DropLocationInfo, _
        ByVal point As Point _
    ) As Boolean
        Return False
    End Function

#End Region ' IsValidDropArea

#Region "CalcSelectionRange"

    Friend Overrides Sub CalcSelectionRange( _
        ByRef newSelection As Selected, _
        ByVal clearExistingSelection As Boolean, _
        ByVal [select] As Boolean, _
        ByVal initialSelection As Selected _
    )
        ' do not currently support range selection  for bands
    End Sub

#End Region ' CalcSelectionRange

#Region "SizeResolved"

    <Browsable(False), _
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides ReadOnly Property SizeResolved() As System.Drawing.Size
        Get
            Dim headerBand As UltraGridBand = Me.Band

            If Nothing Is headerBand Then
                Return Size.Empty
            End If

            ' The width includes row selectors; the height comes from Height, which ignores
            ' HeaderVisible.
            Return New Size(headerBand.GetExtent(BandOrigin.RowSelector), Me.Height)
        End Get
    End Property

#End Region '  End #region SizeResolved

#Region "BandHeaderAccessibleObject Class"

    Public Class BandHeaderAccessibleObject
        Inherits HeaderBase.HeaderAccessibleObjectBase

#Region "Constructors"

        Public Sub New(ByVal bandHeader As BandHeader, ByVal parent As HeadersCollection.HeadersAccessibleObject)

            MyBase.New(bandHeader, parent)
        End Sub

#End Region ' Constructors

#Region "Methods"

        ''' <summary>
        ''' The band header has no accessible children. Down and Next lead to the first visible
        ''' header, in layout order when row layout is used.
        ''' </summary>
        Public Overrides Function Navigate(ByVal navdir As AccessibleNavigation) As AccessibleObject

            Select Case navdir

                Case AccessibleNavigation.FirstChild
                    Return Nothing

                Case AccessibleNavigation.LastChild
                    Return Nothing

                Case AccessibleNavigation.Down, AccessibleNavigation.Next
                    If Me.Band.UseRowLayoutResolved Then
                        Return Me.ParentInternal.GetAccessibleObjectFor(Me.Band.LayoutOrderedVisibleColumnHeaders.FirstVisibleHeader)
                    Else
                        Return Me.ParentInternal.GetAccessibleObjectFor(Me.Band.OrderedHeaders.FirstVisibleHeader)
                    End If

                Case Else
                    Return Nothing

            End Select
        End Function

#End Region ' Methods

#Region "Properties"

        Public Overrides ReadOnly Property Role() As AccessibleRole
            Get
                Return AccessibleRole.StaticText
            End Get
        End Property

        ''' <summary>
        ''' Invisible replaces ReadOnly rather than being combined with it.
        ''' </summary>
        Public Overrides ReadOnly Property State() As AccessibleStates
            Get
                If Me.HiddenResolved Then
                    Return AccessibleStates.Invisible
                Else

                    Return AccessibleStates.[ReadOnly]
                End If
            End Get
        End Property

        Public ReadOnly Property Band() As UltraGridBand
            Get
                ' This cast requires the wrapped header to be a BandHeader.
                Return DirectCast(Me.Header, BandHeader).Band
            End Get
        End Property

#End Region ' Properties

    End Class

#End Region ' BandHeaderAccessibleObject Class

End Class
