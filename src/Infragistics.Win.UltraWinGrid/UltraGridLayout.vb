' Holds a grid's layout settings and the derived metrics built from them, all bound to the grid
' given to InitGrid. Cursors, caption height and the appearance-holder array are created on first
' use and cached in fields; OnDispose releases the cached cursors, images, editors and
' sub-collections. Height and width calculations combine resolved appearances, band settings and
' border or button thicknesses. OnDeserializationComplete reattaches the layout to its loaded
' collections and marks the synchronized column lists dirty, so the next
' ValidateSynchronizedColLists call rebuilds them from band 0. DirtyGridElement and
' UpdateUIElementRect push layout changes to the grid's UI element and to the scroll regions.
#Region "Imports"
Imports System
Imports System.ComponentModel
Imports Infragistics.Shared
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Diagnostics
Imports System.Runtime.Serialization
#End Region

#Region "UltraGridLayout Class"
''' <summary>
'''  Summary of UltraGridLayout.
''' </summary>
''' <remarks>
''' </remarks>
<Serializable(), _
TypeConverter(GetType(UltraGridLayout.LayoutTypeConverter))> _
Partial Public Class UltraGridLayout
    Inherits KeyedSubObjectBase

    Implements IScrollableRowCountManagerOwner, _
        ICloneable, _
        ISelectionStrategyProvider, _
        ISerializable, _
        IImageListProvider


#Region "MemberVariables"

    Friend Const SUMMARY_FOOTER_SHADE_AMOUNT As Integer = 20
    ''' <summary>
    ''' Used as the upper bound when AppearanceHolders creates its array; VB array bounds are
    ''' inclusive, so a value of 3 gives four slots, indexed 0 to 3.
    ''' </summary>
    Private Const LastLayoutAppearanceIndex As Integer = 3

    Private scrollbars As Scrollbars
    Private viewStyle As ViewStyle
    Private viewStyleBand As ViewStyleBand
    Private _borderStyle As UIElementBorderStyle
    Private interBandSpacing As Integer
    Private maxColScrollRegions As Integer
    Private maxRowScrollRegions As Integer
    Private rowConnectorColor As Color
    Private rowConnectorStyle As RowConnectorStyle
    Private tabNavigation As TabNavigation
    Private _borderStyleCaption As UIElementBorderStyle
    Private _bandsOverallExtent As Integer
    ''' <summary>
    ''' Starts True so the first ValidateSynchronizedColLists call builds the lists. That method
    ''' clears it, and OnDeserializationComplete sets it again.
    ''' </summary>
    Private _synchronizedColListsDirty As Boolean = True
    ''' <summary>
    ''' Zero means not yet computed, so CachedCaptionHeight fills it on first read. A caption that
    ''' really measures zero is measured again on every read.
    ''' </summary>
    Private _cachedCaptionHeight As Integer

    ''' <summary>
    ''' Created on first use by the AppearanceHolders property; OnDispose resets each holder and
    ''' sets its slot to Nothing.
    ''' </summary>
    Private _appearanceHolders As AppearanceHolder() = Nothing
    ''' <summary>
    ''' Set only through InitGrid. Most members here return Nothing or skip their work while it is
    ''' Nothing, but CachedCaptionHeight reads the grid's text without such a check.
    ''' </summary>
    Private _grid As UltraGridBase = Nothing

    Private _bands As BandsCollection = Nothing
    ''' <summary>
    ''' OnDeserializationComplete calls InitLayout on this before it calls InitLayout on _bands.
    ''' </summary>
    Private loadedBands As BandsSerializer = Nothing
    Private rows As RowsCollection = Nothing
    ''' <summary> used to keep track of when a given band is versioned in or out
    ''' of cardview mode.
    ''' </summary>
    Private bandCardViewVersion As Integer = 0

    Private _rowScrollRegions As RowScrollRegionsCollection = Nothing
    Private valuelists As ValueListsCollection = Nothing
    Private _appearances As AppearancesCollection = Nothing


    Private selectionStrategyCell As SelectionStrategyBase = Nothing
    Private selectionStrategyRow As SelectionStrategyBase = Nothing
    Private selectionStrategyGroupByRow As SelectionStrategyBase = Nothing
    Private selectionStrategyColumn As SelectionStrategyBase = Nothing

    Private element As UltraGridUIElement = Nothing

    Private autoFitColumns As Boolean = False
    Private _viewStyleImpl As ViewStyleBase = Nothing

    ''' <summary>
    ''' Every call increments the draw sequence, whether drawing starts or ends, so DrawSequence
    ''' changes once per call. Only the end of drawing (False) clears the bands' draw caches.
    ''' </summary>
    Friend Sub InitializeDrawingFlag(ByVal newState As Boolean)
        Me._drawSequence += 1
        Me.drawing = newState
        If Not newState Then
            Me.Bands.ClearDrawCache()
        End If
    End Sub

    Private snaking As Boolean = False
    Private cachedFontHeight As Integer = 0
    Private cachedBaseFontHeight As Integer = 0
    Private _initializingAllSubItems As Boolean = False
    Private _scrollingColumns As Boolean = False
    Private scrollColIntoViewPending As Boolean = False
    Private loadedBandsApplied As Boolean = False
    Private _addNewBox As AddNewBox = Nothing
    Private _groupByBox As GroupByBox = Nothing
    Private scrollableRowCountManager As ScrollableRowCountManager = Nothing
    Private textControlPositionDirty As Boolean = False
    Private gettingFirstCell As Boolean = False
    Private togglingByKybd As Boolean = False
    Private _ignoreDataSourePositionChange As Boolean = False
    Private scrollRowPositionVersion As Integer = 0
    Private scrollableRowCountVersion As Integer = 0
    Private _scrollbarLook As Infragistics.Win.UltraWinScrollBar.ScrollBarLook = Nothing

    Private _autoSizeCursor As Cursor = Nothing
    Private _rowAutoSizeCursor As Cursor = Nothing
    Private _lineUpCursor As Cursor = Nothing
    Private _lineDownCursor As Cursor = Nothing

    Private cellChildElementsCacheVersion As Integer = 0

    Private _scrollStyle As ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Deferred
    Private dontFireCellChangeEvent As Boolean = False
    Private maxBandDepth As Integer = UltraGridBand.MAX_BAND_DEPTH
    Private maxBandDepthCurrentlyEnforced As Integer = UltraGridBand.MAX_BAND_DEPTH

    Private _editorWithMask As EditorWithMask = Nothing
    Private _editorWithText As EditorWithText = Nothing
    Private _colorPickerEditor As ColorPickerEditor = Nothing
    Private _checkEditor As CheckEditor = Nothing
    Private checkEditorTriState As CheckEditor = Nothing
    Private _dateTimeEditor As DateTimeEditor = Nothing
    Private imageRenderer As EmbeddableImageRenderer = Nothing

    Private embeddableElementBeingEdited As EmbeddableUIElementBase = Nothing
    Private embeddableElementBeingEdited_RowScrollRegion As RowScrollRegion = Nothing
    Private embeddableElementBeingEdited_ColScrollRegion As ColScrollRegion = Nothing
    Private cancellingEditOperationFlag As Boolean = False
    Private forceExitEditOperationFlag As Boolean = False
    Private lastHookedEditor As EmbeddableEditorBase = Nothing
    Private embeddableEditor_BeforeEnterEditModeEventHandler As CancelEventHandler = Nothing
    Private embeddableEditor_AfterEnterEditModeEventHandler As EventHandler = Nothing
    Private embeddableEditor_BeforeExitEditModeEventHandler As Infragistics.Win.BeforeExitEditModeEventHandler = Nothing
    Private embeddableEditor_AfterExitEditModeEventHandler As EventHandler = Nothing
    Private embeddableEditor_BeforeDropDownEventHandler As CancelEventHandler = Nothing
    Private embeddableEditor_AfterCloseupEventHandler As EventHandler = Nothing
    Private embeddableEditor_KeyDownEventHandler As KeyEventHandler = Nothing
    Private embeddableEditor_KeyUpEventHandler As KeyEventHandler = Nothing
    Private embeddableEditor_KeyPressEventHandler As KeyPressEventHandler = Nothing
    Private embeddableEditor_SelectionChangedEventHandler As EventHandler = Nothing

    Private priorityScrolling As Boolean = False
    Private filterDropDownButtonImage As Image = Nothing
    Private filterDropDownButtonImageActive As Image = Nothing
    Private defaultActiveFilterDropDownButtonImage As Image = Nothing
    Private filterDropDownButtonImageFromResource As Image = Nothing
    Private cardExpansionImage As Image = Nothing
    Private cardExpansionImageInverse As Image = Nothing
    Private rowFiltersVersionNumber As Integer = 0
    Private dontUpdateWhenSelecting As Boolean = False
    Private lastAutoSizeEditEventArgs As CancelableAutoSizeEditEventArgs = Nothing
    Private in_EnsureDataSourceAttached As Boolean = False
    Private dataSourceAttachedAtLeastOnce As Boolean = False
    Private retainRowPropertyCategories As RowPropertyCategories = RowPropertyCategories.None
    Private rowLayoutVersion As Integer = 0
    Private isExportLayout As Boolean = False
    Private cellGoingIntoEditMode As UltraGridCell = Nothing
    Friend goingIntoEditModeByMouse As Boolean = False
    Private useFixedHeaders As Boolean = False
    Private fixedHeaderOnImage As Image = Nothing
    Private fixedHeaderOffImage As Image = Nothing
    Private columnScrollbarSmallChange As Integer = ColScrollRegion.HORIZONTAL_SCROLLBAR_SMALL_CHANGE
    Private _scrollBounds As ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem
    Private grandVerifyVersion As Integer = 0
    ''' <summary>
    ''' Starts at 1 and is incremented only in InitializeDrawingFlag.
    ''' </summary>
    Private _drawSequence As Integer = 1
    ''' <summary>
    ''' Holds the last state passed to InitializeDrawingFlag and is exposed as IsDrawing.
    ''' </summary>
    Private drawing As Boolean = False
    Private lastScrollPositionRow As UltraGridRow = Nothing

#End Region 'MemberVariables

#Region "Constructor/Destructor"

    ''' <summary>
    '''  Summary of UltraGridLayout constructor.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub New()
        Me.Reset()
    End Sub


    ''' <summary>
    ''' Both constructors finish with Reset, so a keyed layout and an unkeyed layout begin from the
    ''' same property state.
    ''' </summary>
    Public Sub New(ByVal key As String)
        MyBase.New(key)
        Me.Reset()
    End Sub


#End Region 'Constructor/Destructor

#Region "Methods"

#Region "Drawing State"

    ''' <summary>
    ''' True between an InitializeDrawingFlag(True) call and the next InitializeDrawingFlag(False)
    ''' call.
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property IsDrawing() As Boolean
        Get
            Return Me.drawing
        End Get
    End Property

    ''' <summary>
    ''' Counts calls to InitializeDrawingFlag, starting from 1. For example, after one start and one
    ''' end of drawing it is 3.
    ''' </summary>
    Friend ReadOnly Property DrawSequence() As Integer
        Get
            Return Me._drawSequence
        End Get
    End Property

#End Region 'Drawing State

#Region "Cursors"

    ''' <summary>
    ''' Loaded on first access from the "AutoSize.cur" manifest resource, located relative to
    ''' UltraGridLayout's namespace. The stream is closed once the Cursor is built, and the cursor
    ''' is kept until OnDispose disposes it.
    ''' </summary>
    Friend ReadOnly Property AutoSizeCursor() As Cursor
        Get
            If Me._autoSizeCursor Is Nothing Then
                Dim stream As System.IO.Stream = GetType(UltraGridLayout).Module.Assembly.GetManifestResourceStream(GetType(UltraGridLayout), "AutoSize.cur")
                Me._autoSizeCursor = New Cursor(stream)
                stream.Close()
            End If
            Return Me._autoSizeCursor
        End Get
    End Property

    ''' <summary>
    ''' Same lazy pattern as AutoSizeCursor, using the "RowAutoSize.cur" resource; OnDispose
    ''' disposes it.
    ''' </summary>
    Friend ReadOnly Property RowAutoSizeCursor() As Cursor
        Get
            If Me._rowAutoSizeCursor Is Nothing Then
                Dim stream As System.IO.Stream = GetType(UltraGridLayout).Module.Assembly.GetManifestResourceStream(GetType(UltraGridLayout), "RowAutoSize.cur")
                Me._rowAutoSizeCursor = New Cursor(stream)
                stream.Close()
            End If
            Return Me._rowAutoSizeCursor
        End Get
    End Property

    ''' <summary>
    ''' Same lazy pattern as AutoSizeCursor, using the "LineDown.cur" resource; OnDispose disposes
    ''' it.
    ''' </summary>
    Friend ReadOnly Property LineDownCursor() As Cursor
        Get
            If Me._lineDownCursor Is Nothing Then
                Dim stream As System.IO.Stream = GetType(UltraGridLayout).Module.Assembly.GetManifestResourceStream(GetType(UltraGridLayout), "LineDown.cur")
                Me._lineDownCursor = New Cursor(stream)
                stream.Close()
            End If
            Return Me._lineDownCursor
        End Get
    End Property

    ''' <summary>
    ''' Same lazy pattern as AutoSizeCursor, using the "LineUp.cur" resource; OnDispose disposes it.
    ''' </summary>
    Friend ReadOnly Property LineUpCursor() As Cursor
        Get
            If Me._lineUpCursor Is Nothing Then
                Dim stream As System.IO.Stream = GetType(UltraGridLayout).Module.Assembly.GetManifestResourceStream(GetType(UltraGridLayout), "LineUp.cur")
                Me._lineUpCursor = New Cursor(stream)
                stream.Close()
            End If
            Return Me._lineUpCursor
        End Get
    End Property

#End Region 'Cursors

#Region "IImageListProvider"

    ''' <summary>
    ''' Passes through the grid's image list and returns Nothing while no grid is bound.
    ''' </summary>
    Private ReadOnly Property IImageListProvider_ImageList() As System.Windows.Forms.ImageList Implements IImageListProvider.ImageList
        Get
            If Me._grid Is Nothing Then
                Return Nothing
            End If

            Return Me._grid.ImageList
        End Get
    End Property

#End Region 'IImageListProvider

    ''' <summary>
    ''' A Nothing array, an empty array and Nothing entries are all skipped. The other entries are
    ''' disposed in index order, and the array itself is not changed.
    ''' </summary>
    Friend Shared Sub DisposeObjects(ByVal objectsToDispose As IDisposable())
        If objectsToDispose Is Nothing Then
            Return
        End If

        If objectsToDispose.Length = 0 Then
            Return
        End If

        Dim i As Integer
        For i = 0 To objectsToDispose.Length - 1
            If Not objectsToDispose(i) Is Nothing Then
                objectsToDispose(i).Dispose()
            End If
        Next i
    End Sub

#Region "ScrollingColumns Property"

    ''' <summary>
    ''' <para>Indicates if the layout is in the process of scrolling columns</para>
    ''' </summary>
    Friend Property ScrollingColumns() As Boolean
        Get
            Return Me._scrollingColumns
        End Get

        Set(ByVal Value As Boolean)
            ' Assigns only on a change; no other side effects occur either way.
            If Me._scrollingColumns <> Value Then
                Me._scrollingColumns = Value
            End If
        End Set
    End Property

#End Region 'ScrollingColumns Property

#Region "InitializingAllSubItems Property"

    ''' <summary>
    ''' <para>Returns true if the layout is in the midst of initializing all its subitems.</para>
    ''' </summary>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property InitializingAllSubItems() As Boolean
        Get
            Return Me._initializingAllSubItems
        End Get
    End Property

#End Region 'InitializingAllSubItems Property

#Region "Layout IgnorePositionChange Property"

    ''' <summary>
    ''' <para>Used internally to ignore events that are meaningless when set.</para>
    ''' </summary>		
    Friend Property IgnoreDataSourePositionChange() As Boolean
        Get
            Return Me._ignoreDataSourePositionChange
        End Get

        Set(ByVal Value As Boolean)
            If Me._ignoreDataSourePositionChange <> Value Then
                Me._ignoreDataSourePositionChange = Value
            End If
        End Set
    End Property

#End Region 'Layout IgnorePositionChange Property

#Region "HasBackgroundImage Property"

    ''' <summary>
    ''' True only when the layout has an appearance whose background image exists and has both a
    ''' positive width and a positive height. An image of zero size counts as no image.
    ''' </summary>
    Friend ReadOnly Property HasBackgroundImage() As Boolean
        Get
            If Me.HasAppearance Then
                Dim img As Image = Me.Appearance.Data.ImageBackground
                If Not img Is Nothing AndAlso img.Height > 0 AndAlso img.Width > 0 Then
                    Return True
                End If
            End If

            Return False
        End Get
    End Property

#End Region 'HasBackgroundImage Property

#Region "IsBackgroundScrollable"

    ''' <summary>
    ''' Decides in a fixed order. The UseScrollWindow direction must allow scrolling; then a layout
    ''' without an appearance scrolls; a background image prevents it; a plain or default gradient
    ''' scrolls; any other gradient scrolls only when BackColor2 is empty.
    ''' </summary>
    Friend Function IsBackgroundScrollable(ByVal vertical As Boolean) As Boolean
        ' Take into account the UseScrollWindow property and check if we are allowed
        ' to scroll in the corresponding direction.
        '
        If vertical Then
            ' Vertical scrolling needs Both or VerticalOnly. For example, with HorizontalOnly set,
            ' a vertical check returns False here before the appearance is looked at.
            If Infragistics.Win.UltraWinGrid.UseScrollWindow.Both <> Me.UseScrollWindow AndAlso _
                Infragistics.Win.UltraWinGrid.UseScrollWindow.VerticalOnly <> Me.UseScrollWindow Then
                Return False
            End If
        Else
            If Infragistics.Win.UltraWinGrid.UseScrollWindow.Both <> Me.UseScrollWindow AndAlso _
                Infragistics.Win.UltraWinGrid.UseScrollWindow.HorizontalOnly <> Me.UseScrollWindow Then
                Return False
            End If
        End If

        ' Check to see if the layout has an appearance. If it doesn't then scroll the
        ' background image.
        '
        If Not Me.HasAppearance Then
            ' With no layout appearance there is neither an image nor a gradient to consider.
            Return True
        End If

        ' Check to see if the image/gradient is scrollable. If it is then scroll the
        ' background image.
        '
        If Me.HasBackgroundImage Then
            ' Checked before the gradient style, so a background image returns False even when no
            ' gradient is set.
            Return False
        End If
        ' For a real gradient style, an unset secondary color (Color.Empty) returns True, and any
        ' set BackColor2 returns False.
        Select Case Me.Appearance.BackGradientStyle
            Case GradientStyle.Default, GradientStyle.None
                Return True
            Case Else    '  Check to see if the secondary color has been specified
                Return (Me.Appearance.BackColor2 = Color.Empty)
        End Select

    End Function 'IsBackgroundScrollable

#End Region 'IsBackgroundScrollable


#Region "UseScrollWindow"
    ''' <summary>
    ''' Specifies the direction(s) in which the areas in the grid should scroll in.
    ''' </summary>
    ''' <remarks>
    ''' <para class="body">
    ''' <b>UseScrollWindow</b> is used to specify totally whether
    ''' or not the scroll window process is used or not. The text in the screen is
    ''' moved when possible rather than invalidating and redrawing the entire client
    ''' area. The drastically improves scrolling performance but can result in screen
    ''' paints not indicative of the actual contents of the control. This especially
    ''' proves to be the case if you have code in row filtering, etiquette, value
    ''' lists or the like.
    ''' </para>
    ''' </remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
     EditorBrowsable(EditorBrowsableState.Advanced)> _
    Public Property UseScrollWindow() As Infragistics.Win.UltraWinGrid.UseScrollWindow
        Get
            Return Me._useScrollWindow
        End Get

        Set(ByVal Value As Infragistics.Win.UltraWinGrid.UseScrollWindow)
            ' Setting the current value returns before validation, so it never throws.
            If Value = Me._useScrollWindow Then
                Return
            End If

            ' Values not defined in UseScrollWindow, including combinations not declared as
            ' members, are rejected with InvalidEnumArgumentException.
            If Not [Enum].IsDefined(GetType(Infragistics.Win.UltraWinGrid.UseScrollWindow), Value) Then
                Throw New InvalidEnumArgumentException("UseScrollWindow", CInt(Value), GetType(Infragistics.Win.UltraWinGrid.UseScrollWindow))
            End If

            Me._useScrollWindow = Value
        End Set
    End Property

    ''' <summary>
    ''' Matches the field default and ResetUseScrollWindow, so only a value other than Both is
    ''' serialized.
    ''' </summary>
    Friend Function ShouldSerializeUseScrollWindow() As Boolean
        Return Infragistics.Win.UltraWinGrid.UseScrollWindow.Both <> Me._useScrollWindow
    End Function

    Friend Sub ResetUseScrollWindow()
        Me.UseScrollWindow = Infragistics.Win.UltraWinGrid.UseScrollWindow.Both
    End Sub

    ''' <summary>
    ''' Default is Both, which lets IsBackgroundScrollable pass the direction check for either axis.
    ''' </summary>
    Private _useScrollWindow As Infragistics.Win.UltraWinGrid.UseScrollWindow = Infragistics.Win.UltraWinGrid.UseScrollWindow.Both
#End Region 'UseScrollWindow

#Region "CachedCaptionHeight"

    ''' <summary>
    ''' Measures the caption once from the resolved caption appearance and the grid text, caches
    ''' that inner height, and adds the caption border on both sides on every read.
    ''' </summary>
    Friend ReadOnly Property CachedCaptionHeight() As Integer
        Get
            ' If the cached value has not been determined yet then determine it.
            '
            If Me._cachedCaptionHeight = 0 Then
                ' The context is marked as a caption context so that ResolveAppearance resolves
                ' the caption's appearance into data.
                Dim context As New ResolveAppearanceContext(GetType(UltraGridLayout), CType(65028552L, AppearancePropFlags))
                context.IsCaption = True
                Dim imageSize As Size = New Size(0, 0)
                ' Reads the bound grid directly, so InitGrid must have been called before the
                ' first read of this property.
                Dim captionText As String = Me._grid.Text
                Dim data As New AppearanceData()
                Me.ResolveAppearance(data, context)

                ' Use the appearance data to calculate the height
                '
                If Not data.Image Is Nothing Then
                    ' The image is looked up through the grid's image list. Its height gets one
                    ' extra pixel, so a 16-pixel image counts as 17.
                    Dim img As Image = data.GetImage(Me.Grid.ImageList)
                    If Not img Is Nothing Then
                        imageSize = img.Size
                        imageSize.Height += 1
                    End If
                End If

                ' An image placed above or below and centred horizontally does not share a row
                ' with the text. In this branch, when there is text, the padded text height
                ' is added to the image height.
                If (data.ImageVAlign = VAlign.Top OrElse data.ImageVAlign = VAlign.Bottom) AndAlso _
                 data.ImageHAlign = Win.HAlign.Center Then
                    Me._cachedCaptionHeight = imageSize.Height
                    If Not captionText Is Nothing Then
                        Dim textHeight As Integer = Me.CalculateFontSize(data, captionText).Height
                        If textHeight <> 0 Then
                            ' Four pixels of padding are added to a non-zero text height. For
                            ' example, text 13 high adds 17.
                            Me._cachedCaptionHeight += textHeight + 4
                        End If
                    End If
                Else
                    If Not captionText Is Nothing Then
                        ' Text and image share a row in this branch. The height is the larger of
                        ' the padded text height and the image height; for example, text 13 high
                        ' gives 17, and a 20-pixel image (21 with the extra pixel) raises it to
                        ' 21.
                        Me._cachedCaptionHeight = Me.CalculateFontSize(data, captionText).Height
                        If Me._cachedCaptionHeight <> 0 Then
                            Me._cachedCaptionHeight += 4
                        End If
                    End If
                    ' With no caption text, the image alone sets the height.
                    If imageSize.Height > Me._cachedCaptionHeight Then
                        Me._cachedCaptionHeight = imageSize.Height
                    End If
                End If
            End If

            ' A zero height stays zero with no border added. For example, 17 with a border
            ' thickness of 1 returns 19.
            If Me._cachedCaptionHeight <> 0 Then
                Return Me._cachedCaptionHeight + 2 * Me.GetBorderThickness(Me.BorderStyleCaption)
            Else
                Return 0
            End If
        End Get
    End Property

#End Region 'CachedCaptionHeight

#Region "ActiveRow"

    ''' <summary>
    ''' <para>Returns the <b>UltraGridRow</b> object that is 'active' (if any).</para>
    ''' </summary>
    ''' <seealso cref="UltraGrid.ActiveRow"/>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public ReadOnly Property ActiveRow() As UltraGridRow
        Get
            ' Passes through the bound grid's active row and returns Nothing when no grid is
            ' bound.
            If Me._grid Is Nothing Then
                Return Nothing
            End If

            Return Me._grid.ActiveRow
        End Get
    End Property

#End Region 'ActiveRow

#Region "ActiveCell"

    ''' <summary>
    ''' <para>Returns the <b>UltraGridCell</b> object that is 'active' (if any).</para>
    ''' </summary>
    ''' <seealso cref="UltraGrid.ActiveCell"/>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Friend ReadOnly Property ActiveCell() As UltraGridCell
        Get
            ' Only an UltraGrid has an active cell here; any other UltraGridBase, or no grid at
            ' all, gives Nothing.
            Dim ultraGrid As UltraGrid = TryCast(Me._grid, UltraGrid)

            If ultraGrid Is Nothing Then
                Return Nothing
            End If

            Return ultraGrid.ActiveCell
        End Get
    End Property

#End Region 'ActiveCell

#Region "AddNewBoxMaxHeight"

    Friend ReadOnly Property AddNewBoxMaxHeight() As Integer
        Get
            ' Return zero if the add-new box has been hidden.
            '
            If Me.AddNewBox.Hidden = True Then
                ' A hidden add-new box takes no vertical space.
                Return 0
            End If

            ' The prompt height is raised to at least the button height. The button height is
            ' ButtonHeight plus 3 plus the resolved button-style thickness on both sides.
            Dim addNewBoxPromptHeight As Integer = Me.AddNewBox.PromptSize.Height
            Dim addNewBoxBandButtonHeight As Integer = 0

            ' Since we now allow the add-new
            ' button to be displayed in the
            ' scroll region per band we need
            ' to play a little loose with the
            ' height since different bands can
            ' have different heights

            ' Calculate the button height
            '
            Dim addNewBoxButtonHeight As Integer = Me._addNewBox.ButtonHeight + 3 + 2 * Me.GetButtonThickness(Me._addNewBox.ButtonStyleResolved)

            ' For example, with a prompt 15 high and a button 20 high, both heights are 20 from
            ' here on.
            If addNewBoxButtonHeight > addNewBoxPromptHeight Then
                addNewBoxPromptHeight = addNewBoxButtonHeight
            End If

            ' When Bands is Nothing, the result is just the prompt height plus the borders.
            If Not Me.Bands Is Nothing Then
                Dim prevBand As UltraGridBand = Nothing

                ' The traditional style stacks one button per visible band. It starts from the
                ' larger of the band offset and the space the prompt has beyond the button, plus
                ' one offset.
                If Me._addNewBox.Style = UltraWinGrid.AddNewBoxStyle.Traditional Then
                    addNewBoxBandButtonHeight = Math.Max(Infragistics.Win.UltraWinGrid.AddNewBox.ADDNEWBTN_BAND_HEIGHT_OFFSET, addNewBoxPromptHeight - addNewBoxButtonHeight) + Infragistics.Win.UltraWinGrid.AddNewBox.ADDNEWBTN_BAND_HEIGHT_OFFSET
                Else
                    ' The compact style returns from this branch and never reaches the band loop.
                    ' Its height is the larger of the prompt and starting heights, plus the
                    ' borders, plus twice the compact offset.
                    addNewBoxBandButtonHeight = Math.Max(Infragistics.Win.UltraWinGrid.AddNewBox.ADDNEWBTN_BAND_HEIGHT_OFFSET_COMPACT, addNewBoxPromptHeight - addNewBoxButtonHeight) + Infragistics.Win.UltraWinGrid.AddNewBox.ADDNEWBTN_BAND_HEIGHT_OFFSET_COMPACT
                    Return Math.Max(addNewBoxPromptHeight, addNewBoxBandButtonHeight) + 2 * Me.GetBorderThickness(Me._addNewBox.BorderStyle) + Infragistics.Win.UltraWinGrid.AddNewBox.ADDNEWBTN_BAND_HEIGHT_OFFSET_COMPACT * 2
                End If

                Dim level As Integer
                Dim i As Integer
                ' Hidden bands are skipped and do not become prevBand.
                For i = 0 To Me.Bands.Count - 1
                    If Not Me._bands(i).Hidden Then
                        level = Me._bands(i).HierarchicalLevel

                        ' Only the first visible band adds a full button height without extra
                        ' spacing.
                        If prevBand Is Nothing Then
                            addNewBoxBandButtonHeight += addNewBoxButtonHeight
                        ElseIf level <= prevBand.HierarchicalLevel Then
                            ' A band at the same or a shallower hierarchical level than the
                            ' previous visible band starts a new row of buttons, so it adds a
                            ' button height plus the minimum vertical spacing.
                            addNewBoxBandButtonHeight += addNewBoxButtonHeight + Infragistics.Win.UltraWinGrid.AddNewBox.ADDNEWBTN_MIN_SPACING_VERT
                        Else
                            ' A deeper band adds only the band offset. For example, with prompt
                            ' and button both 20, visible bands at levels 0, 1 and 0 give 2·offset
                            ' + 20 + offset + 20 + spacing.
                            addNewBoxBandButtonHeight += Infragistics.Win.UltraWinGrid.AddNewBox.ADDNEWBTN_BAND_HEIGHT_OFFSET
                        End If

                        prevBand = Me._bands(i)
                    End If
                Next i
            End If
            ' The larger of the prompt height and the stacked band height is used, with the box's
            ' border counted on both sides.
            Return Math.Max(addNewBoxPromptHeight, addNewBoxBandButtonHeight) + 2 * Me.GetBorderThickness(Me._addNewBox.BorderStyle)
        End Get
    End Property

#End Region 'AddNewBoxMaxHeight

#Region "DarkenColor & LightenColor"

    ''' <summary>
    ''' Subtracts the amount from each RGB channel, clamps each channel to 0–255, and keeps alpha.
    ''' For example, (100, 250, 5) darkened by 20 gives (80, 230, 0); a negative amount lightens.
    ''' </summary>
    Friend Shared Function DarkenColor(ByVal color As Color, ByVal byAmount As Integer) As Color
        Return Color.FromArgb(color.A, _
                            Math.Min(255, Math.Max(0, CInt(color.R) - byAmount)), _
                            Math.Min(255, Math.Max(0, CInt(color.G) - byAmount)), _
                            Math.Min(255, Math.Max(0, CInt(color.B) - byAmount)))
    End Function

    ''' <summary>
    ''' Darkens when adding the amount would push any channel above 255, and lightens otherwise. For
    ''' example, with 20, (240, 100, 100) becomes (220, 80, 80), and (100, 100, 100) becomes (120,
    ''' 120, 120).
    ''' </summary>
    Friend Shared Function GetColorShade(ByVal color As Color, ByVal byAmount As Integer) As Color
        Return If((byAmount + CInt(color.R)) > 255 OrElse (byAmount + CInt(color.B)) > 255 OrElse (byAmount + CInt(color.G)) > 255, DarkenColor(color, byAmount), LightenColor(color, byAmount))
    End Function

    ''' <summary>
    ''' Reuses DarkenColor with the amount negated, so each channel is clamped at 255.
    ''' </summary>
    Friend Shared Function LightenColor(ByVal color As Color, ByVal byAmount As Integer) As Color
        Return DarkenColor(color, -byAmount)
    End Function

#End Region 'DarkenColor & LightenColor

#Region "ResolveColors"

    ''' <summary>
    ''' Fills back, fore and border colors that are still unresolved in the context and not yet set
    ''' on appData. Fore and border colors first try the layout's default appearance, on
    ''' non-selected passes only. Whatever is still unresolved then takes the preference colors, and
    ''' the matching flags are cleared from the context.
    ''' </summary>
    Friend Sub ResolveColors(ByRef appData As AppearanceData, ByRef context As ResolveAppearanceContext, _
                            ByVal preferenceBack As Color, ByVal preferenceBorder As Color, ByVal preferenceFore As Color, ByVal selectedPass As Boolean)
        Dim resolveBackColor As Boolean = ((context.UnresolvedProps And AppearancePropFlags.BackColor) <> 0) AndAlso (Not appData.HasPropertyBeenSet(AppearancePropFlags.BackColor))
        Dim resolveBorderColor As Boolean = ((context.UnresolvedProps And AppearancePropFlags.BorderColor) <> 0) AndAlso (Not appData.HasPropertyBeenSet(AppearancePropFlags.BorderColor))
        Dim resolveForeColor As Boolean = ((context.UnresolvedProps And AppearancePropFlags.ForeColor) <> 0) AndAlso (Not appData.HasPropertyBeenSet(AppearancePropFlags.ForeColor))
        ' The merge context is narrowed to ForeColor so the default appearance supplies nothing
        ' else. The check is then repeated, because the default appearance may not set a fore
        ' color.
        If resolveForeColor AndAlso Not selectedPass Then
            Dim context_fore As ResolveAppearanceContext = context
            context_fore.UnresolvedProps = AppearancePropFlags.ForeColor
            MergeLayoutAppearances(appData, context_fore, LayoutAppearanceIndex.Default)
            resolveForeColor = (Not appData.HasPropertyBeenSet(AppearancePropFlags.ForeColor))
        End If

        ' Same narrowed merge as for the fore color, but for BorderColor.
        If resolveBorderColor AndAlso Not selectedPass Then
            Dim context_border As ResolveAppearanceContext = context
            context_border.UnresolvedProps = AppearancePropFlags.BorderColor
            MergeLayoutAppearances(appData, context_border, LayoutAppearanceIndex.Default)
            resolveBorderColor = (Not appData.HasPropertyBeenSet(AppearancePropFlags.BorderColor))
        End If

        ' The back color never comes from the default appearance here; it takes the preference
        ' color directly.
        If resolveBackColor Then
            appData.BackColor = preferenceBack
            ' Xor clears the bit only because resolveBackColor was computed with the bit set on
            ' entry; the same holds for ForeColor below.
            context.UnresolvedProps = context.UnresolvedProps Xor AppearancePropFlags.BackColor
        End If

        If resolveForeColor Then
            appData.ForeColor = preferenceFore
            context.UnresolvedProps = context.UnresolvedProps Xor AppearancePropFlags.ForeColor
        End If

        ' A selected pass, or a border color already resolved, ends here, so the border preference
        ' is applied only on non-selected passes.
        If selectedPass OrElse (Not resolveBorderColor) Then
            Return
        End If

        If resolveBorderColor Then
            appData.BorderColor = preferenceBorder
            context.UnresolvedProps = context.UnresolvedProps Xor AppearancePropFlags.BorderColor
        End If

        ' These repeat the back and fore assignments above. And Not leaves a bit that is already
        ' cleared still cleared.
        If resolveBackColor Then
            appData.BackColor = preferenceBack
            context.UnresolvedProps = context.UnresolvedProps And Not AppearancePropFlags.BackColor
        ElseIf resolveForeColor Then
            appData.ForeColor = preferenceFore
            context.UnresolvedProps = context.UnresolvedProps And Not AppearancePropFlags.ForeColor
        End If
    End Sub

#End Region 'ResolveColors

#Region "MergeOverrideAppearances"

    ''' <summary>
    ''' Merges the layout override's appearance at the given index into appData, limited by the
    ''' context's unresolved flags. Nothing happens when there is no override or the override has no
    ''' appearance at that index.
    ''' </summary>
    Friend Sub MergeOverrideAppearances(ByRef appData As AppearanceData, ByRef context As ResolveAppearanceContext, ByVal index As UltraGridOverride.OverrideAppearanceIndex)
        Dim appObj As AppearanceBase

        If Me.HasOverride AndAlso Me.overrideObj.HasAppearance(index) Then
            appObj = Me.overrideObj.GetAppearance(index)

            If Not appObj Is Nothing Then
                appObj.MergeData(appData, context.UnresolvedProps)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Same as MergeOverrideAppearances, but reads the layout's own appearance at the given index.
    ''' </summary>
    Friend Sub MergeLayoutAppearances(ByRef appData As AppearanceData, ByRef context As ResolveAppearanceContext, ByVal index As UltraGridLayout.LayoutAppearanceIndex)
        If Me.GetHasAppearance(index) Then
            Dim appObj As AppearanceBase = Me.GetAppearance(index)

            If Not appObj Is Nothing Then
                appObj.MergeData(appData, context.UnresolvedProps)
            End If
        End If
    End Sub

#End Region 'MergeOverrideAppearances

#Region "OnDeserializationComplete"

    ''' <summary>
    ''' Treats the call as coming from EndInit.
    ''' </summary>
    Friend Sub OnDeserializationComplete()
        Me.OnDeserializationComplete(True)
    End Sub

    ''' <summary>
    ''' Marks the synchronized column lists dirty and builds the appearance holders before the value
    ''' lists get the appearances. It then reattaches the column and row scroll regions, the loaded
    ''' bands and the bands, and the scrollbar look's appearances last. Each step is skipped when
    ''' its object is Nothing.
    ''' </summary>
    Friend Sub OnDeserializationComplete(ByVal calledFromEndInit As Boolean)
        Me.SynchronizedColListsDirty = True

        ' Comes before the value lists so that the holders exist before the value lists receive
        ' the appearances collection.
        Me.InitAppearanceHolders()

        If Not Me.valuelists Is Nothing Then
            Me.valuelists.InitAppearances(Me._appearances)
        End If

        If Not Me._colScrollRegions Is Nothing Then
            Me._colScrollRegions.InitLayout(Me)
        End If

        If Not Me._rowScrollRegions Is Nothing Then
            Me._rowScrollRegions.InitLayout(Me)
        End If

        ' The calledFromEndInit flag is passed on unchanged to both band collections.
        If Not Me.loadedBands Is Nothing Then
            Me.loadedBands.InitLayout(Me, calledFromEndInit)
        End If

        If Not Me._bands Is Nothing Then
            Me._bands.InitLayout(Me, calledFromEndInit)
        End If

        ' The null-conditional call skips this step when no scrollbar look exists.
        Me._scrollbarLook?.InitializeAppearances(Me.Appearances)

    End Sub

#End Region 'OnDeserializationComplete

#Region "OnDispose"

    ''' <summary>
    ''' For each owned sub-object, removes the property-change handler first, then disposes the
    ''' object and clears its field, so no change notice from it reaches the layout once the handler
    ''' is removed. The base class's OnDispose runs last.
    ''' </summary>
    Protected Overrides Sub OnDispose()
        ' Sub-objects are released in a fixed order: the override, bands, column regions, row
        ' regions and appearance holders. Cursors, resource images, editors, appearances and rows
        ' follow.
        If Not Me.overrideObj Is Nothing Then
            RemoveHandler Me.overrideObj.SubObjectPropChanged, AddressOf MyBase.SubObjectPropChangeHandler
            Me.overrideObj.Dispose()
            Me.overrideObj = Nothing
        End If

        If Not Me._bands Is Nothing Then
            RemoveHandler Me._bands.SubObjectPropChanged, AddressOf MyBase.SubObjectPropChangeHandler
            Me._bands.Dispose()
            Me._bands = Nothing
        End If

        If Not Me._colScrollRegions Is Nothing Then
            RemoveHandler Me._colScrollRegions.SubObjectPropChanged, AddressOf MyBase.SubObjectPropChangeHandler
            Me._colScrollRegions.Dispose()
            Me._colScrollRegions = Nothing
        End If

        If Not Me._rowScrollRegions Is Nothing Then
            RemoveHandler Me._rowScrollRegions.SubObjectPropChanged, AddressOf MyBase.SubObjectPropChangeHandler
            Me._rowScrollRegions.Dispose()
            Me._rowScrollRegions = Nothing
        End If

        If Not Me._appearanceHolders Is Nothing Then
            Dim i As LayoutAppearanceIndex
            ' Walks the holder array by enum value from Default up to Length − 1, relying on the
            ' enum values matching the array's indices. Holders are reset rather than disposed.
            For i = LayoutAppearanceIndex.Default To CType((Me._appearanceHolders.Length), LayoutAppearanceIndex) - 1
                If Not Me._appearanceHolders(i) Is Nothing Then
                    RemoveHandler Me._appearanceHolders(i).SubObjectPropChanged, AddressOf MyBase.SubObjectPropChangeHandler
                    Me._appearanceHolders(i).Reset()
                    Me._appearanceHolders(i) = Nothing
                End If
            Next
        End If

        If Not Me._scrollbarLook Is Nothing Then
            Me._scrollbarLook.Dispose()
        End If

        If Not Me.element Is Nothing Then
            Me.element.Dispose()
            Me.element = Nothing
        End If

        ' Each lazily loaded cursor is disposed only if it was ever created, and its field is
        ' cleared so the property would load it again.
        If Not Me._autoSizeCursor Is Nothing Then
            Me._autoSizeCursor.Dispose()
            Me._autoSizeCursor = Nothing
        End If

        If Not Me._rowAutoSizeCursor Is Nothing Then
            Me._rowAutoSizeCursor.Dispose()
            Me._rowAutoSizeCursor = Nothing
        End If

        If Not Me._lineUpCursor Is Nothing Then
            Me._lineUpCursor.Dispose()
            Me._lineUpCursor = Nothing
        End If

        If Not Me._lineDownCursor Is Nothing Then
            Me._lineDownCursor.Dispose()
            Me._lineDownCursor = Nothing
        End If

        ' Dispose of items from settings
        If Not Me.sigmaImageFromResource Is Nothing Then
            ' Images loaded from resources are disposed here. Images that only hold a reference,
            ' such as filterDropDownButtonImage, are left alone.
            Me.sigmaImageFromResource.Dispose()
            Me.sigmaImageFromResource = Nothing
        End If

        If Not Me.filterDropDownButtonImageFromResource Is Nothing Then
            Me.filterDropDownButtonImageFromResource.Dispose()
            Me.filterDropDownButtonImageFromResource = Nothing
        End If

        If Not Me.defaultActiveFilterDropDownButtonImage Is Nothing Then
            Me.defaultActiveFilterDropDownButtonImage.Dispose()
            Me.defaultActiveFilterDropDownButtonImage = Nothing
        End If

        If Not Me.fixedHeaderOnImageFromResource Is Nothing Then
            Me.fixedHeaderOnImageFromResource.Dispose()
        End If
        Me.fixedHeaderOnImageFromResource = Nothing

        If Not Me.fixedHeaderOffImageFromResource Is Nothing Then
            Me.fixedHeaderOffImageFromResource.Dispose()
        End If
        Me.fixedHeaderOffImageFromResource = Nothing


        ' Dispose of the editors.
        If Not Me._editorWithMask Is Nothing Then
            ' Each editor is disposed and its field cleared. Editors never created are skipped.
            Me._editorWithMask.Dispose()
            Me._editorWithMask = Nothing
        End If

        If Not Me._editorWithText Is Nothing Then
            Me._editorWithText.Dispose()
            Me._editorWithText = Nothing
        End If

        If Not Me._colorPickerEditor Is Nothing Then
            Me._colorPickerEditor.Dispose()
            Me._colorPickerEditor = Nothing
        End If

        If Not Me._checkEditor Is Nothing Then
            Me._checkEditor.Dispose()
            Me._checkEditor = Nothing
        End If

        If Not Me.checkEditorTriState Is Nothing Then
            Me.checkEditorTriState.Dispose()
            Me.checkEditorTriState = Nothing
        End If

        If Not Me._dateTimeEditor Is Nothing Then
            Me._dateTimeEditor.Dispose()
            Me._dateTimeEditor = Nothing
        End If

        If Not Me.imageRenderer Is Nothing Then
            Me.imageRenderer.Dispose()
            Me.imageRenderer = Nothing
        End If

        If Not Me._appearances Is Nothing Then
            Me._appearances.Dispose()
            Me._appearances = Nothing
        End If

        If Not Me.rows Is Nothing Then
            Me.rows.Dispose()
        End If

        Me.rows = Nothing

        ' Runs after every sub-object has been released.
        MyBase.OnDispose()
    End Sub 'OnDispose

#End Region 'OnDispose

#Region "InitGrid"

    ''' <summary>
    ''' Binds the layout to its grid. Members that read _grid, such as CachedCaptionHeight and
    ''' UpdateUIElementRect, need this to have been called.
    ''' </summary>
    Friend Sub InitGrid(ByVal grid As UltraGridBase)
        Me._grid = grid
    End Sub

#End Region 'InitGrid

#Region "UpdateUIElementRect"

    ''' <summary>
    ''' Does nothing while no grid is bound.
    ''' </summary>
    Friend Sub UpdateUIElementRect()

        If Not Me._grid Is Nothing Then
            ' The element's rectangle is set to the grid's client area before the regions check
            ' their sizes.
            Me.UIElement.Rect = Me._grid.ClientRectangle
            ' Also verify the sizes of the regions. They cache client rects.
            ' 
            Me.RowScrollRegions.CheckIfSizeChanged()
            Me.ColScrollRegions.CheckIfSizeChanged()

        End If
    End Sub

#End Region 'UpdateUIElementRect

#Region "DirtyGridElement"

    ''' <summary>
    ''' Dirties the visible rows' metrics and invalidates.
    ''' </summary>
    Friend Sub DirtyGridElement()
        Me.DirtyGridElement(True, True)
    End Sub

    Friend Sub DirtyGridElement(ByVal primaryMetricsDirty As Boolean)
        Me.DirtyGridElement(primaryMetricsDirty, True)
    End Sub

    ''' <summary>
    ''' The first flag controls dirtying all visible rows' metrics, and the second is passed on to
    ''' DirtyChildElements.
    ''' </summary>
    Friend Sub DirtyGridElement(ByVal primaryMetricsDirty As Boolean, ByVal fInvalidate As Boolean)

        ' Rows are dirtied even before the first draw or with no grid bound; only the element step
        ' below depends on the grid.
        If primaryMetricsDirty Then
            Me.RowScrollRegions.DirtyAllVisibleRows()
        End If

        ' If the grid has never been displayed then there is no need to dirty it
        ' as it's already dirtied. This is to prevent multiple layout passes from
        ' happening everytime all the dirty metrics are calculated.
        If Not Me._grid Is Nothing AndAlso Not Me._grid.FirstDraw Then
            Me.UIElement.DirtyChildElements(fInvalidate)
        End If
    End Sub

#End Region 'DirtyGridElement

#Region "BandsOverallExtent"

    ''' <summary>
    ''' Reading this value brings the column scroll regions' metrics up to date first; the setter
    ''' stores the value without side effects.
    ''' </summary>
    Friend Property BandsOverallExtent() As Integer

        Get
            ' The InitializingMetrics check keeps a read made while the metrics are being
            ' initialized from starting initialization again.
            If Not Me.ColScrollRegions.InitializingMetrics Then
                Me.ColScrollRegions.InitializeMetrics()
            End If

            Return Me._bandsOverallExtent
        End Get

        Set(ByVal Value As Integer)
            Me._bandsOverallExtent = Value
        End Set

    End Property 'BandsOverallExtent

    ''' <summary>
    ''' Starts from the bands' overall extent. For a region with a positive extent, it raises the
    ''' result to fit each visible card-view band's card area, measured from the band's PreRowArea
    ''' origin. A zero or negative region extent returns the bands' extent unchanged.
    ''' </summary>
    Friend Function GetOverallExtent(ByVal csr As ColScrollRegion) As Integer
        Dim totalRequiredBandColWidth As Integer = Me.BandsOverallExtent

        '''''''''''''''''''
        ' Take care of the fact that we could have column that need to be auto-resized
        '''''''''''''''''''
        If csr.Extent > 0 Then
            ' Only visible card-view bands can raise the result; other bands are already counted
            ' in BandsOverallExtent.
            Dim band As UltraGridBand
            Dim i As Integer
            For i = 0 To Me.Bands.Count - 1
                band = Me.Bands(i)

                If band.CardView AndAlso Not band.HiddenResolved Then
                    ' Starting with the number of cells across limit from the band,
                    ' reduce the count until the required space fits in the available
                    ' space. With autofit on, the required space is clamped to the
                    ' available space instead.
                    Dim cellsAcross As Integer
                    ' Without a positive MaxCardAreaCols, the count starts at 3 cells across.
                    If band.CardSettings.MaxCardAreaCols > 0 Then
                        cellsAcross = band.CardSettings.MaxCardAreaCols
                    Else
                        cellsAcross = 3
                    End If

                    ' For example, with an extent of 500, a width of 600 for 3 cells and 420 for
                    ' 2: without autofit the loop settles on 2 cells and 420. With autofit the
                    ' width is min(600, 500) = 500.
                    Dim spaceRequired As Integer = band.CalculateRequiredCardAreaWidth(cellsAcross)

                    If band.CardSettings.AutoFit Then
                        spaceRequired = Math.Min(spaceRequired, csr.Extent)
                    Else
                        ' Stops at one cell across even when that still exceeds the extent, so the
                        ' extent can be exceeded.
                        While spaceRequired > csr.Extent AndAlso cellsAcross > 1
                            cellsAcross -= 1
                            spaceRequired = band.CalculateRequiredCardAreaWidth(cellsAcross)
                        End While
                    End If

                    ' Continuing the example with a PreRowArea origin of 10, this band needs 430,
                    ' and the result is the larger of that and the running total.
                    totalRequiredBandColWidth = Math.Max(totalRequiredBandColWidth, _
                        spaceRequired + band.GetOrigin(BandOrigin.PreRowArea))
                End If
            Next i
        End If

        Return totalRequiredBandColWidth
    End Function

#End Region 'BandsOverallExtent


    ''' <summary>
    ''' False when no grid is bound, so the callers' early returns then depend on the dirty flag
    ''' alone.
    ''' </summary>
    Private Function InProgress(ByVal eventId As [Enum]) As Boolean
        Return Not Me._grid Is Nothing AndAlso Me._grid.IsEventInProgress(eventId)
    End Function

#Region "ValidateSynchronizedColLists"

    ''' <summary>
    ''' Rebuilds the synchronized column lists only when they are dirty and no InitializeLayout
    ''' event is running. The event id checked depends on whether the grid is an UltraGrid. A
    ''' skipped call leaves the flag set, so a later call rebuilds.
    ''' </summary>
    Friend Sub ValidateSynchronizedColLists()
        If TypeOf Me._grid Is UltraGrid Then
            If Not Me._synchronizedColListsDirty OrElse Me.InProgress(GridEventIds.InitializeLayout) Then
                Return
            End If
        Else
            If Not Me._synchronizedColListsDirty OrElse Me.InProgress(DropDownEventIds.InitializeLayout) Then
                Return
            End If
        End If

        ' Use the resolved property.
        '
        Dim viewStyle As ViewStyleBase = Me.ViewStyleImpl

        ' Cleared before any rebuilding, and also when there are no bands.
        Me._synchronizedColListsDirty = False

        If Not Me._bands Is Nothing Then
            ' Get the count of visible bands so if there is more than one visible band,
            ' we know to check them for synchronized col lists in multi-band display.
            '
            Dim numVisibleBands As Integer = 0
            ' Counts visible bands whose column sizing is not Free and clears the existing
            ' synchronized lists of the visible bands it visits.
            Dim i As Integer
            For i = 0 To Me._bands.Count - 1
                Dim currentBand As UltraGridBand = Me._bands(i)
                If Not currentBand.HiddenResolved Then
                    ' Bands with Free column sizing still have their lists cleared but do not
                    ' count toward starting a rebuild.
                    If currentBand.AllowColSizingResolved <> AllowColSizing.Free Then
                        numVisibleBands += 1
                    End If

                    ' Clear the synchronized col lists before rebuilding them.
                    '
                    If Not currentBand.Columns Is Nothing Then
                        Dim j As Integer
                        For j = 0 To currentBand.Columns.Count - 1
                            ' Every column of a visited visible band is removed from its list
                            ' before the lists are built again.
                            currentBand.Columns(j).RemoveFromSynchronizedColList()
                        Next j
                    End If

                    ' In multi-band display check sync only for first band.
                    If Not viewStyle.IsMultiBandDisplay Then
                        ' Exits after the first visible band when the view is not multi-band; in a
                        ' multi-band view every band is visited.
                        Exit For
                    End If
                End If
            Next i


            ' Only call this method if there are visible bands to synchronize.
            '
            If numVisibleBands > 0 AndAlso Me._bands.Count > 0 AndAlso Not Me._bands(0) Is Nothing Then
                ' The build always starts from band 0. When every counted band has Free sizing,
                ' the lists stay cleared and are not rebuilt.
                Me._bands(0).BuildSynchronizedColLists(Nothing)
            End If
        End If
    End Sub

#End Region 'ValidateSynchronizedColLists


#Region "ResetAppearanceHolders"

    ''' <summary>
    ''' Calls ResetAppearance for each holder slot that is filled. When the array has never been
    ''' created this does nothing, and it does not create the array.
    ''' </summary>
    Public Sub ResetAppearanceHolders()

        ' call ResetAppearance for each appearance holder
        If Not Me._appearanceHolders Is Nothing Then

            Dim layoutAnchor As UltraGridLayout.LayoutAppearanceIndex
            For layoutAnchor = LayoutAppearanceIndex.Default To CType((Me._appearanceHolders.Length), LayoutAppearanceIndex) - 1
                If Not Me._appearanceHolders(layoutAnchor) Is Nothing Then
                    Me.ResetAppearance(layoutAnchor)
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Creates the holder array on first access, with LastLayoutAppearanceIndex + 1 slots that
    ''' start as Nothing.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Private ReadOnly Property AppearanceHolders() As AppearanceHolder()
        Get
            If Me._appearanceHolders Is Nothing Then
                ' The upper bound is inclusive, so this array has four slots.
                Me._appearanceHolders = New AppearanceHolder(LastLayoutAppearanceIndex) {}
            End If
            Return Me._appearanceHolders
        End Get
    End Property

#End Region 'AppearanceHolders

#End Region 'Methods

End Class 'UltraGridLayout
#End Region 'UltraGridLayout Class
