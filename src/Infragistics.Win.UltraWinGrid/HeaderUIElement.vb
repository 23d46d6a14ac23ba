Public Class HeaderUIElement
    Inherits HeaderUIElementBase


    ''' <summary>
    ''' While set, mouse-up counts as a sort click, and OnMouseUp then calls ClickSortIndicator on
    ''' the column. Starting or ending a drag clears it, so a drag never also sorts.
    ''' </summary>
    Private sortClickPending As Boolean = False
    ''' <summary>
    ''' Reference point for the drag threshold in OnMouseMove; the straight-line distance from here
    ''' to the current mouse position must exceed 4 pixels before a drag starts.
    ''' </summary>
    Private lastClickedPoint As Point = Point.Empty
    ''' <summary>
    ''' Set once a header drag has been started successfully, and cleared by mouse-up or lost
    ''' capture. While set, every mouse move updates the grid's drag effect and may scroll
    ''' horizontally.
    ''' </summary>
    Private dragging As Boolean = False
    ''' <summary>
    ''' Armed state before a drag: while set and not yet dragging, OnMouseMove measures movement
    ''' from lastClickedPoint to decide whether to begin. It is cleared on mouse-up, on lost capture
    ''' and when the drag actually begins.
    ''' </summary>
    Private startDragging As Boolean = False

    ''' <summary>
    ''' Created by OnMouseMove the first time a drag needs horizontal scrolling, so scrolling
    ''' continues while the mouse is held still. OnMouseUp and OnCaptureAborted stop, dispose and
    ''' clear it, and its own tick does the same once the drag is over.
    ''' </summary>
    Private dragScrollTimer As System.Windows.Forms.Timer = Nothing

    ''' <summary>
    ''' Empty means no self clipping. Otherwise it limits the painted region, the invalidated area
    ''' and hit testing through ClipSelf, Region, IntersectInvalidRect and Contains.
    ''' </summary>
    Private clipSelfRect As Rectangle = Rectangle.Empty

    ''' <summary>
    ''' Recomputed on every PositionChildElements call and returned as is by BorderStyle, so it
    ''' holds None until the element has been laid out once.
    ''' </summary>
    Friend resolvedBorderStyle As UIElementBorderStyle = UIElementBorderStyle.None


    ''' <summary>
    ''' Creates the element with no header; Header stays Nothing until InitializeHeader assigns one,
    ''' and most members below expect it to be set.
    ''' </summary>
    Public Sub New(ByVal parent As Infragistics.Win.UIElement)
        MyBase.New(parent, True, True)
    End Sub

    Public Sub New(ByVal parent As Infragistics.Win.UIElement, ByVal header As HeaderBase)
        ' Chains to the parent-only constructor, then attaches the header.
        Me.New(parent)
        Me.InitializeHeader(header)
    End Sub

    Friend Sub InitializeHeader(ByVal header As HeaderBase)
        ' The header lives only in PrimaryContext; Header, GetContext and everything built on them
        ' read it from there, so assigning a new header retargets the whole element.
        Me.PrimaryContext = header
    End Sub

#Region "GetContext"

    ' Added override of GetContext to avoid querying parent elements for the Header.
    Public Overrides Function GetContext(ByVal type As System.Type, _
                                         ByVal checkParentElementContexts As Boolean) As Object
        ' Answers requests for HeaderBase or any subclass from the stored header when that header
        ' is of the requested type or derives from it. Example: asking for ColumnHeader while a
        ' column header is stored returns it directly, but asking for GroupHeader in that case
        ' falls through to the base lookup.
        If Not type Is Nothing AndAlso _
            (type Is GetType(HeaderBase) OrElse _
            type.IsSubclassOf(GetType(HeaderBase))) AndAlso _
            Not Me.PrimaryContext Is Nothing AndAlso _
            (Me.PrimaryContext.GetType() Is type OrElse _
            Me.PrimaryContext.GetType().IsSubclassOf(type)) Then

            Return Me.PrimaryContext

        End If

        ' All other types, and header types that do not match, use the base lookup with the
        ' caller's flag passed through unchanged.
        Return MyBase.GetContext(type, checkParentElementContexts)
    End Function

    Public ReadOnly Property Header() As HeaderBase
        Get
            ' TryCast yields Nothing when no header has been assigned or the context is not a
            ' HeaderBase.
            Return TryCast(Me.PrimaryContext, HeaderBase)
        End Get
    End Property

#End Region ' GetContext

#Region "DrawBorders"

    ' Override drawing of borders to handle the scrolling scenario when
    ' using fixed headers: if the item is scrolled past the left edge of
    ' the parent, ensure that the borders are not drawn beyond it.
    '
    Protected Overrides Sub DrawBorders(ByRef drawParams As UIElementDrawParams)

        ' Needs a header that has a band; the trimming below happens only when that band uses
        ' fixed headers.
        Dim band As UltraGridBand = Me.Header.Band

        If band.UseFixedHeaders Then

            Dim borderRect As Rectangle = Me.Rect
            Dim scrollAreaLeft As Integer = Me.Parent.Rect.X

            If borderRect.X < scrollAreaLeft Then
                ' Example: element X = 40, width 100, parent X = 60. The width becomes 100 + (40 -
                ' 60) = 80 and X becomes 60, so the border spans 60 to 140 and keeps the original
                ' right edge.
                borderRect.Width += borderRect.X - scrollAreaLeft
                borderRect.X = scrollAreaLeft
                ' Draws the trimmed border and returns, so the base does not also draw the full
                ' rectangle.
                drawParams.DrawBorders(Me.BorderStyle, Me.BorderSides, borderRect)
                Return
            End If
        End If

        ' Headers not scrolled past the parent's left edge, and bands without fixed headers, get
        ' the normal border drawing.
        MyBase.DrawBorders(drawParams)
    End Sub

#End Region ' DrawBorders

#Region "Support ClipChildRegion"

    ' The element performs its own clipping when a self clip rect
    ' has been set. This prevents fixed headers from being painted
    ' outside their bounds.
    '
    Protected Overrides ReadOnly Property ClipSelf() As Boolean
        Get
            ' Self clipping is on exactly when a clip rectangle has been set.
            Return Not Me.clipSelfRect.IsEmpty
        End Get
    End Property

    Public Overrides ReadOnly Property Region() As System.Drawing.Region
        Get
            If Me.clipSelfRect.IsEmpty Then
                Return MyBase.Region
            Else
                ' A new Region is built on every call from the clip rectangle alone, in place of
                ' the base region.
                Return New System.Drawing.Region(Me.clipSelfRect)
            End If
        End Get
    End Property

    ' We need to account for the self clip in IntersectInvalidRect
    '
    Protected Overrides Function IntersectInvalidRect(ByVal invalidRect As System.Drawing.Rectangle) As System.Drawing.Rectangle

        If Me.clipSelfRect.IsEmpty Then
            Return MyBase.IntersectInvalidRect(invalidRect)
        Else
            ' Narrows the base result further to the clip rectangle; an empty intersection means
            ' nothing of this element needs repainting.
            Return Rectangle.Intersect(MyBase.IntersectInvalidRect(invalidRect), Me.clipSelfRect)
        End If
    End Function

    ' We need to account for the self clip in Contains
    '
    Public Overrides Function Contains(ByVal [point] As System.Drawing.Point, ByVal ignoreClipping As Boolean) As Boolean
        ' Points outside a set clip rectangle are rejected even when ignoreClipping is True, so
        ' the clipped-off part of the header does not take hits.
        If Not Me.clipSelfRect.IsEmpty AndAlso Not Me.clipSelfRect.Contains([point]) Then
            Return False
        End If

        Return MyBase.Contains([point], ignoreClipping)
    End Function

    ' This is used to set the special self clip rect that
    ' will be used to automatically clip this ui element.
    '
    Friend Sub InternalSetClipSelfRegion(ByVal clipSelfRect As Rectangle)
        ' Stored as given. It takes effect on the next paint or hit test, and
        ' PositionChildElements empties it again when fixed headers are not in use or the band
        ' uses row layout.
        Me.clipSelfRect = clipSelfRect
    End Sub

    ' This is used to get the special self clip rect that
    ' will be used to automatically clip this ui element.
    '
    Friend Function InternalGetClipSelfRegion() As Rectangle
        Return Me.clipSelfRect
    End Function

#End Region


#Region "PositionChildElements"

    ''' <summary>
    ''' Rebuilds the children on each layout pass, carving the area inside the borders from right to
    ''' left: fixed-header indicator, swap button, filter button, row summaries button, sort
    ''' indicator and then an optional image. The caption text gets whatever remains. Existing
    ''' children are looked up by type and reused, and the collection is cleared so only children
    ''' added in this pass remain.
    ''' </summary>
    Protected Overrides Sub PositionChildElements()
        Dim currentHeader As HeaderBase = Me.Header

        ' Update the border style since it can be set on both the
        ' band headers element or the band object itself
        '
        Dim bandHeadersElement As BandHeadersUIElement = TryCast(Me.parentElement, BandHeadersUIElement)

        If Not bandHeadersElement Is Nothing Then
            ' The band headers element's border style wins; a header placed under any other parent
            ' falls back to the band's resolved header border style.
            Me.resolvedBorderStyle = bandHeadersElement.headerBorderStyle
        Else
            Me.resolvedBorderStyle = currentHeader.Band.BorderStyleHeaderResolved
        End If

        ' clear the clip region if there is nothing fixed
        '
        If bandHeadersElement Is Nothing OrElse Not bandHeadersElement.usingFixedHeaders OrElse currentHeader.Band.UseRowLayoutResolved Then
            ' Row layout bands also lose the clip here, even when fixed headers are in use.
            Me.clipSelfRect = Rectangle.Empty
        End If

        ' Cache off existing elements so they can be reused
        '
        Dim textElement As TextUIElement = Nothing
        Dim sortIndicatorElement As SortIndicatorUIElement = Nothing
        Dim swapElement As SwapButtonUIElement = Nothing
        Dim imageElement As ImageUIElement = Nothing
        Dim filterElement As FilterDropDownButtonUIElement = Nothing
        Dim rowSummariesButtonElement As RowSummariesButtonUIElement = Nothing
        Dim fixedIndicatorElement As FixedHeaderIndicatorUIElement = Nothing

        If Not Me.childElementsCollection Is Nothing Then
            ' Each lookup fetches an existing child of one element type for reuse; types not found
            ' stay Nothing and are created below only if needed.
            textElement = DirectCast(Infragistics.Win.UIElement.ExtractExistingElement(Me.childElementsCollection, GetType(TextUIElement), True), TextUIElement)
            sortIndicatorElement = DirectCast(Infragistics.Win.UIElement.ExtractExistingElement(Me.childElementsCollection, GetType(SortIndicatorUIElement), True), SortIndicatorUIElement)
            swapElement = DirectCast(Infragistics.Win.UIElement.ExtractExistingElement(Me.childElementsCollection, GetType(SwapButtonUIElement), True), SwapButtonUIElement)
            imageElement = DirectCast(Infragistics.Win.UIElement.ExtractExistingElement(Me.childElementsCollection, GetType(ImageUIElement), True), ImageUIElement)
            filterElement = DirectCast(Infragistics.Win.UIElement.ExtractExistingElement(Me.childElementsCollection, GetType(FilterDropDownButtonUIElement), True), FilterDropDownButtonUIElement)
            fixedIndicatorElement = DirectCast(Infragistics.Win.UIElement.ExtractExistingElement(Me.childElementsCollection, GetType(FixedHeaderIndicatorUIElement), True), FixedHeaderIndicatorUIElement)
            Me.childElementsCollection.Clear()
        End If

        ' Resolve the header appearance, including the image and
        ' the alignments.
        '
        Dim appearance As Infragistics.Win.AppearanceData = New Infragistics.Win.AppearanceData()

        If Not currentHeader Is Nothing Then
            ' Resolves into a fresh AppearanceData; only the image, the image alignments and the
            ' text vertical alignment are read from it below.
            currentHeader.ResolveAppearance(appearance, CType(17179869183L, AppearancePropFlags))
        End If

        If textElement Is Nothing Then

            ' A new caption element is multi-line without wrapping; a reused one keeps the
            ' settings it already has.
            textElement = New TextUIElement(Me, String.Empty)
            textElement.MultiLine = True
            textElement.WrapText = False

        End If

        ' workRect shrinks from the right as each part claims space. swapButtonRect starts as the
        ' full inner area, so it still has a defined position when swapping is off.
        Dim workRect As Rectangle = Me.RectInsideBorders
        Dim swapButtonRect As Rectangle = workRect
        Dim addHeaderIndicatorButton As Boolean = False

        ' Place the fixed header indicator button at the right edge.
        If bandHeadersElement IsNot Nothing AndAlso _
            bandHeadersElement.usingFixedHeaders AndAlso _
            FixedHeaderIndicator.Button = currentHeader.FixedHeaderIndicatorResolved Then

            If fixedIndicatorElement Is Nothing Then
                fixedIndicatorElement = New FixedHeaderIndicatorUIElement(Me)
            End If

            Dim fixedHeaderIndicatorRect As Rectangle = workRect
            ' Example: inner area X = 0 and width 120, with the fixed button width W. workRect
            ' narrows to 120 - W and the indicator is placed at X = 120 - W, flush with the right
            ' edge.
            fixedHeaderIndicatorRect.Width = FixedHeaderIndicatorUIElement.FIXED_HEADER_INDICATOR_BUTTON_WIDTH

            workRect.Width -= fixedHeaderIndicatorRect.Width
            fixedHeaderIndicatorRect.X = workRect.Right

            fixedIndicatorElement.Rect = fixedHeaderIndicatorRect

            Me.ChildElements.Add(fixedIndicatorElement)
        End If

        ' Reserve the space for the swap button.
        '
        If currentHeader.AllowSwapping Then
            ' The swap button takes the slot just left of anything already reserved. Only its
            ' rectangle is set here; its vertical placement is fixed after the text alignment, and
            ' the element is added later.
            swapButtonRect.X = workRect.Right - SwapButtonUIElement.SWAP_DROPDOWN_BUTTON_WIDTH
            swapButtonRect.Width = SwapButtonUIElement.SWAP_DROPDOWN_BUTTON_WIDTH

            ' Ends workRect exactly where the swap button begins.
            workRect.Width = swapButtonRect.Left - workRect.Left
        End If

        ' Filter button for column headers
        Dim filterRect As Rectangle
        If currentHeader.AllowRowFiltering Then

            If filterElement Is Nothing Then
                filterElement = New FilterDropDownButtonUIElement(Me)
            End If

            filterRect = workRect
            ' Sits at workRect's current right edge, which is left of the fixed indicator and the
            ' swap slot when those are present.
            filterRect.X = workRect.Right - FilterDropDownButtonUIElement.FILTER_DROPDOWN_BUTTON_WIDTH
            filterRect.Width = FilterDropDownButtonUIElement.FILTER_DROPDOWN_BUTTON_WIDTH

            workRect.Width -= FilterDropDownButtonUIElement.FILTER_DROPDOWN_BUTTON_WIDTH

            filterElement.Rect = filterRect
            Me.ChildElements.Add(filterElement)

        End If


        ' Row summaries button
        '
        Dim rowSummariesButtonRect As Rectangle
        If currentHeader.AllowRowSummaries Then

            If rowSummariesButtonElement Is Nothing Then
                rowSummariesButtonElement = New RowSummariesButtonUIElement(Me)
            End If

            rowSummariesButtonRect = workRect
            ' Takes the next slot to the left, after the filter button has already narrowed
            ' workRect.
            rowSummariesButtonRect.X = workRect.Right - RowSummariesButtonUIElement.ROW_SUMMARIES_BUTTON_WIDTH
            rowSummariesButtonRect.Width = RowSummariesButtonUIElement.ROW_SUMMARIES_BUTTON_WIDTH

            workRect.Width -= RowSummariesButtonUIElement.ROW_SUMMARIES_BUTTON_WIDTH

            rowSummariesButtonElement.Rect = rowSummariesButtonRect
            Me.ChildElements.Add(rowSummariesButtonElement)

        End If

        ' Sort indicator
        '
        Dim sortIndicatorEndRect As Rectangle = workRect

        ' the rect must be more than 40 pixels wide before we give
        ' 9 pixels of space to the sort indicator
        '
        If workRect.Width > 40 Then
            ' Example: workRect X = 0 and width 100 give an indicator at X = 90 with width 9,
            ' leaving 1 pixel free on its right, and workRect narrows to 90. At a width of 40 or
            ' less, or with no sort, no space is reserved.
            Select Case currentHeader.SortIndicator
                Case SortIndicator.Ascending, SortIndicator.Descending
                    ' Records that the indicator must be added once its vertical position is
                    ' known.
                    addHeaderIndicatorButton = True
                    sortIndicatorEndRect = workRect
                    sortIndicatorEndRect.X = workRect.Right - 10
                    sortIndicatorEndRect.Width = 9

                    workRect.Width = sortIndicatorEndRect.Left - workRect.Left
            End Select
        End If

        ' create the image ui element if needed
        '
        If Not appearance.Image Is Nothing Then

            Dim imageList As System.Windows.Forms.ImageList = Nothing

            ' Needs the header's band, layout and grid. The grid's image list is passed so
            ' GetImage can resolve the appearance image against it, and a Nothing result skips the
            ' image.
            imageList = Me.Header.Band.Layout.Grid.ImageList

            Dim headerImage As Image = appearance.GetImage(imageList)

            If Not headerImage Is Nothing Then
                If imageElement Is Nothing Then
                    imageElement = New ImageUIElement(Me, headerImage)
                Else
                    imageElement.Image = headerImage
                End If

                ' Most images will require that we scale them, so just
                ' set it every time
                imageElement.Scaled = True

                Dim imageSize As Size = headerImage.Size
                Dim imageRect As Rectangle

                ' make sure the image doesn't extend past
                ' the bounds of the header (leaving a 1 pixel area
                ' on each side)
                '
                If workRect.Height > 2 AndAlso imageSize.Height > workRect.Height - 2 Then
                    ' Scales the width by the same factor as the height to keep the aspect ratio.
                    ' Example: a 32x16 image in a 12-pixel-high area uses a factor of 10/16,
                    ' giving width Fix(20) = 20 and height 10.
                    imageSize.Width = CInt(Fix(imageSize.Width * ((workRect.Height - 2) / imageSize.Height)))
                    imageSize.Height = workRect.Height - 2
                End If

                If workRect.Width > 2 AndAlso imageSize.Width > workRect.Width - 2 Then
                    ' The width is only clipped here, not rescaled, so a very wide image loses its
                    ' aspect ratio.
                    imageSize.Width = workRect.Width - 2
                End If

                imageRect = workRect
                imageRect.Width = imageSize.Width
                imageRect.Height = imageSize.Height

                ' Now give the alignments a chance to adjust the image
                ' area
                DrawUtility.AdjustHAlign(appearance.ImageHAlign, imageRect, workRect)
                ' Together with the horizontal call just above, moves imageRect inside workRect
                ' according to the resolved image alignments.
                DrawUtility.AdjustVAlign(appearance.ImageVAlign, imageRect, workRect)

                ' Make sure the image rect is totally inside the borders
                If imageRect.Top = workRect.Top Then
                    ' An image flush with the top or bottom of the area is moved 1 pixel inward so
                    ' it does not touch that edge.
                    imageRect.Y += 1
                ElseIf imageRect.Bottom = workRect.Bottom Then
                    imageRect.Y -= 1
                End If

                ' Give the image some space from the text
                Select Case appearance.ImageHAlign

                    Case HAlign.Right
                        ' If the image is right aligned give it some space and
                        ' reduce the remaining area
                        imageRect.X -= 1
                        ' Example: with an image width of 16, the caption area narrows by 17 while
                        ' its left edge stays put.
                        workRect.Width -= imageRect.Width + 1

                    Case HAlign.Center
                        ' A centered image leaves the remaining area as it is

                    Case Else
                        ' Otherwise the image is to the left, give it some space and pass
                        ' the remaining area to the caption
                        imageRect.X += 1
                        ' Example: workRect X = 0, width 80 and image width 16 leave the caption
                        ' area at X = 17 with width 63.
                        workRect.Width -= imageRect.Width + 1
                        workRect.X += imageRect.Width + 1

                End Select

                imageElement.Rect = imageRect
                Me.ChildElements.Add(imageElement)
            End If

        End If

        Dim headerLineCount As Integer

        ' Non-group headers read the band's column header line count; group headers read its group
        ' header line count.
        If Not currentHeader.IsGroup Then
            headerLineCount = currentHeader.Band.ColHeaderLines
        Else
            headerLineCount = currentHeader.Band.GroupHeaderLines
        End If

        ' textRect starts equal to workRect and fontHeight is read from it, so the text height
        ' used below is the current height of workRect.
        Dim textRect As Rectangle = workRect

        If Not currentHeader Is Nothing Then
            If Not currentHeader.Band Is Nothing AndAlso currentHeader.Band.ColHeaderLines > 0 Then
                headerLineCount = currentHeader.Band.ColHeaderLines
            End If

            textRect.Intersect(workRect)
        End If

        Dim originalHeight As Integer = workRect.Height
        Dim fontHeight As Integer = textRect.Height

        ' Places the text band vertically inside workRect. The default (centered) branch adds half
        ' the height difference to Y and then sets the height back to fontHeight.
        Select Case appearance.TextVAlign
            Case VAlign.Bottom
                workRect.Height = fontHeight
                workRect.Y = workRect.Bottom - fontHeight

            Case VAlign.Top
                workRect.Height = fontHeight

            Case Else
                workRect.Y = workRect.Y + ((originalHeight - fontHeight) \ 2)
                workRect.Height = workRect.Top + fontHeight - workRect.Y
        End Select

        ' The swap button and sort indicator take the text band's top and height, so they line up
        ' with the caption.
        swapButtonRect.Y = workRect.Top
        sortIndicatorEndRect.Y = swapButtonRect.Y
        swapButtonRect.Height = workRect.Height
        sortIndicatorEndRect.Height = swapButtonRect.Height

        If addHeaderIndicatorButton Then

            ' The sort indicator is drawn 1 pixel shorter than the text band.
            sortIndicatorEndRect.Height -= 1

            If sortIndicatorElement Is Nothing Then
                ' A reused indicator is re-initialized, not recreated, so its direction follows
                ' the header's current ascending or descending sort.
                sortIndicatorElement = New SortIndicatorUIElement(Me, currentHeader.SortIndicator = SortIndicator.Ascending)
            Else
                sortIndicatorElement.InitAscending(currentHeader.SortIndicator = SortIndicator.Ascending)
            End If

            sortIndicatorElement.Rect = sortIndicatorEndRect

            Me.ChildElements.Add(sortIndicatorElement)
        End If


        If currentHeader.AllowSwapping Then
            If swapElement Is Nothing Then
                swapElement = New SwapButtonUIElement(Me)
            End If

            ' Added after the sort indicator and before the caption; the caption element is always
            ' the last child added.
            swapElement.Rect = swapButtonRect
            Me.ChildElements.Add(swapElement)
        End If

        ' The caption gets the width left after the buttons, the sort indicator and any image that
        ' is not centered have taken their slots.
        textElement.Rect = workRect

        textElement.Text = currentHeader.Caption

        Me.ChildElements.Add(textElement)

    End Sub
#End Region

#Region "Overriden Properties"

    ' The headers should be considered disabled based on the
    ' enabled state of the header.
    '
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            ' if the header isn't enabled then
            ' treat it as a disabled element
            If Not Me.Header.Enabled Then
                Return False
            End If

            ' otherwise let the base decide
            Return MyBase.Enabled
        End Get
    End Property

#End Region ' Overriden Properties

#Region "InitAppearance"

    ''' <summary>
    ''' No base resolution is done; whatever the header resolves for requestedProps is what this
    ''' element draws with.
    ''' </summary>
    Protected Overrides Sub InitAppearance(ByRef appearance As Infragistics.Win.AppearanceData, ByRef requestedProps As Infragistics.Win.AppearancePropFlags)

        ' this element will only resolve the header appearance
        ' since all appearance settings are based on the header
        '
        Me.Header.ResolveAppearance(appearance, requestedProps)
    End Sub
#End Region

#Region "BorderStyle"

    Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle
        Get
            Return Me.resolvedBorderStyle
        End Get
    End Property

    Public Overrides ReadOnly Property BorderSides() As System.Windows.Forms.Border3DSide
        Get
            ' All four sides are always reported; DrawBorders still uses them when it draws its
            ' trimmed rectangle.
            Return Border3DSide.All
        End Get
    End Property

#End Region

#Region "GetAdjustSizeCursor"

    Public Overrides Function GetAdjustableCursor(ByVal point As System.Drawing.Point) As System.Windows.Forms.Cursor
        ' Spots that resize only horizontally show the layout's autosize cursor when autosizing is
        ' possible and the layout supplies one, otherwise the west-east sizing cursor. Spots that
        ' also allow vertical sizing defer to the base.
        If Me.SupportsLeftRightAdjustmentsFromPoint(point) AndAlso _
            Not Me.SupportsUpDownAdjustmentsFromPoint(point) Then
            ' if an autosize operation can be performed then
            ' let it specify the cursor
            If Me.SupportsAutoSizing Then
                Dim layout As UltraGridLayout = Me.Header.Band.Layout

                Dim autoSizeCursor As Cursor = layout.AutoSizeCursor

                If autoSizeCursor IsNot Nothing Then
                    Return autoSizeCursor
                End If
            End If

            Return Cursors.SizeWE

        Else
            Return MyBase.GetAdjustableCursor(point)
        End If
    End Function

#End Region

#Region "Adjustable"

    Public Overrides ReadOnly Property Adjustable() As Boolean
        Get
            ' Row layout columns are adjustable exactly when their label sizing is not None, and
            ' card view columns never are. Every other header, including those without a column,
            ' follows AllowSizing.
            If (Not Me.Header Is Nothing AndAlso Not Me.Header.Column Is Nothing) Then
                If Me.Header.Column.Band.UseRowLayoutResolved Then
                    Return (RowLayoutSizing.None <> Me.Header.Column.RowLayoutColumnInfo.AllowLabelSizingResolved)
                ElseIf Me.Header.Column.Band.CardView Then
                    Return False
                End If
            End If

            Return (Not Me.Header Is Nothing AndAlso Me.Header.AllowSizing)
        End Get
    End Property
#End Region

#Region "ApplyAdjustment"

    ''' <summary>
    ''' Commits a finished size-bar drag. delta.X changes the width, and delta.Y matters only for
    ''' row layout labels. Any cell in edit mode leaves edit mode first.
    ''' </summary>
    Public Overrides Sub ApplyAdjustment(ByVal delta As System.Drawing.Point)
        If Me.Header Is Nothing Then
            Return
        End If

        Dim resizeHeader As HeaderBase = Me.Header
        Dim column As UltraGridColumn


        If Not resizeHeader.IsGroup Then
            column = Me.Header.Column

            ' the last column in a group level resizes the group
            If Not column.Group Is Nothing AndAlso column.LastItemInLevel Then
                ' Example: dragging the edge of the last column in a group level changes the
                ' group's width rather than that column's.
                resizeHeader = column.Group.Header
            End If
        End If

        Dim layout As Infragistics.Win.UltraWinGrid.UltraGridLayout = Me.Header.Band.Layout

        ' in edit mode, cancel it if the user resizes columns or groups
        '
        If Not layout.ActiveCell Is Nothing AndAlso layout.ActiveCell.IsInEditMode Then
            layout.ActiveCell.ExitEditMode()
        End If

        Dim newExtent As Integer = resizeHeader.Extent
        ' Example: an extent of 100 with delta.X = -25 requests a width of 75; this value is used
        ' only on the non-row-layout path.
        newExtent += delta.X

        If TypeOf resizeHeader Is ColumnHeader AndAlso resizeHeader.Column.Band.UseRowLayoutResolved Then
            Dim band As UltraGridBand = resizeHeader.Column.Band
            Dim containerSize As Size = Me.GetLayoutContainerSize()

            ' When headers have their own layout area, one call resizes the column's cell item and
            ' the other resizes the header item. The cell call outside card view uses a container
            ' with zero height and only the horizontal part of the delta.
            If band.AreColumnHeadersInSeparateLayoutArea Then
                Dim positionSum As Point = New Point(delta.X, 0)
                Dim positionHeader As Point = New Point(0, delta.Y)

                If Not band.CardView Then
                    band.ResizeLayoutItem(resizeHeader.Column, New Size(containerSize.Width, 0), positionSum)
                    band.ResizeLayoutItem(resizeHeader, containerSize, positionHeader)
                Else
                    ' the header and cells positions get swapped in cardview
                    '
                    band.ResizeLayoutItem(resizeHeader, containerSize, positionSum)
                    band.ResizeLayoutItem(resizeHeader.Column, New Size(0, containerSize.Height), positionHeader)
                End If
            Else
                ' When headers and cells share one layout area, the header is resized as a single
                ' item by the full delta.
                band.ResizeLayoutItem(Me.Header, containerSize, delta)
            End If
        Else
            ' Temporarily override proportional resizing while the width is set.
            '
            resizeHeader.proportionalResizeOverride = DefaultableBoolean.False
            ' The Finally block returns the proportional-resize override to Default and dirties
            ' the scroll metrics even if setting the width throws.
            Try
                resizeHeader.InternalSetWidth(newExtent, False)

                ' When we resize a column, the grid may need to reposition any brother
                ' bands.
                '
                If Not resizeHeader.Band Is Nothing Then
                    resizeHeader.Band.Layout.ColScrollRegions.InitializeMetrics()
                End If
            Finally
                ' When we are done, reset the override back to default.
                '
                resizeHeader.proportionalResizeOverride = DefaultableBoolean.Default

                ' Dirty the metrics after the resize operation because any
                ' scrollbar info the scroll region is caching may become inaccurate.
                '
                If Not resizeHeader.Band Is Nothing Then
                    resizeHeader.Band.Layout.ColScrollRegions.DirtyMetrics()
                End If
            End Try
        End If
    End Sub
#End Region


#Region "GetAdjustRange"

    ''' <summary>
    ''' Starts from the base range and then overwrites the limits for whichever directions this
    ''' point can resize. In the row layout branch, maxDeltaLeft and maxDeltaUp are at most zero,
    ''' and maxDeltaRight and maxDeltaDown are at least zero.
    ''' </summary>
    Public Overrides Sub GetAdjustmentRange(ByVal point As System.Drawing.Point, ByRef range As Infragistics.Win.UIElementAdjustmentRangeParams)
        MyBase.GetAdjustmentRange(point, range)

        Dim delta As Integer = 0
        Dim maxWidth As Integer = 0

        ' Support for sizing row layout labels
        '
        If TypeOf Me.Header Is ColumnHeader AndAlso Not Me.Header.Column Is Nothing AndAlso Me.Header.Column.Band.UseRowLayoutResolved Then
            Dim band As UltraGridBand = Me.Header.Column.Band

            Dim labelRect As Rectangle = Me.Rect
            ' With headers in a separate area outside card view, the label is measured from the
            ' cell item's left edge rather than its own.
            Me.AdjustForFirstItem(labelRect)

            Me.GetAncestor(GetType(Infragistics.Win.UltraWinGrid.RowColRegionIntersectionUIElement))
            Dim dataAreaElement As DataAreaUIElement = DirectCast(Me.GetAncestor(GetType(DataAreaUIElement)), DataAreaUIElement)
            Dim controlElementRect As Rectangle = Me.ControlElement.Rect
            ' The size bar spans the data area clipped to the control, or the whole control when
            ' there is no data area ancestor.
            Dim boundingDataAreaRect As Rectangle = Rectangle.Intersect(controlElementRect, If(dataAreaElement Is Nothing, controlElementRect, dataAreaElement.RectInsideBorders))
            ' Looks up the desktop work area for a 1x1 point on the label's right edge at
            ' mid-height; growth to the right or downward is then capped at that area's edge.
            Dim absoluteDeskTopRect As Rectangle = GetDeskTopWorkArea(New Rectangle(labelRect.Right - 1, _
                labelRect.Top + (labelRect.Height \ 2), 1, 1))


            Dim bottomOrRightDelta As Integer = 0
            Dim bottomOrRightMaxWidth As Integer = 0
            Dim topOrLeftDelta As Integer = 0
            Dim topOrLeftMaxWidth As Integer = 0

            Dim layoutContainerSize As Size = Me.GetLayoutContainerSize()

            If Me.SupportsLeftRightAdjustmentsFromPoint(point) Then
                If band.AreColumnHeadersInSeparateLayoutArea AndAlso _
                    Not band.CardView Then

                    ' The first pair of outputs receives the horizontal minimum and maximum. The
                    ' second pair goes into variables that the vertical block fills again for
                    ' itself.
                    band.GetLayoutItemResizeRange(Me.Header.Column, New Size(layoutContainerSize.Width, 0), delta, maxWidth, topOrLeftDelta, topOrLeftMaxWidth)
                Else
                    band.GetLayoutItemResizeRange(Me.Header, layoutContainerSize, delta, maxWidth, topOrLeftDelta, topOrLeftMaxWidth)
                End If

                ' Set the maxDeltaLeft to the edge of the label
                range.maxDeltaLeft = Math.Min(0, labelRect.Left + delta - labelRect.Right)

                ' Example: a label 60 wide with a minimum of 20 gives maxDeltaLeft = Min(0, 20 -
                ' 60) = -40. With maxWidth 150 and 500 pixels to the desktop edge, maxDeltaRight =
                ' Min(90, 500) = 90.
                If maxWidth > 0 Then
                    ' The right limit is the smaller of the room up to maxWidth and the room up
                    ' to the desktop edge, and never negative.
                    range.maxDeltaRight = Math.Max(0, Math.Min(maxWidth - labelRect.Width, absoluteDeskTopRect.Right - labelRect.Right))
                Else
                    ' A maxWidth of zero means no maximum here, so only the desktop edge limits
                    ' growth.
                    range.maxDeltaRight = Math.Max(0, absoluteDeskTopRect.Right - labelRect.Right)
                End If

                range.leftRightAdjustmentBar.Y = boundingDataAreaRect.Top
                range.leftRightAdjustmentBar.Height = boundingDataAreaRect.Bottom - boundingDataAreaRect.Top
            End If

            If Me.SupportsUpDownAdjustmentsFromPoint(point) Then
                If band.AreColumnHeadersInSeparateLayoutArea AndAlso _
                    band.CardView Then

                    ' In card view with a separate header area, vertical sizing targets the
                    ' column's item in a zero-width container, matching the swapped calls in
                    ' ApplyAdjustment.
                    band.GetLayoutItemResizeRange(Me.Header.Column, New Size(0, layoutContainerSize.Height), topOrLeftDelta, topOrLeftMaxWidth, bottomOrRightDelta, bottomOrRightMaxWidth)
                Else
                    band.GetLayoutItemResizeRange(Me.Header, layoutContainerSize, topOrLeftDelta, topOrLeftMaxWidth, bottomOrRightDelta, bottomOrRightMaxWidth)
                End If

                ' Set the maxDeltaUp to the edge of the label
                range.maxDeltaUp = Math.Min(0, labelRect.Top + bottomOrRightDelta - labelRect.Bottom)

                ' Same scheme as the horizontal case, using heights. Example: a label 20 high with
                ' a minimum of 12 gives maxDeltaUp = -8.
                If bottomOrRightMaxWidth > 0 Then
                    range.maxDeltaDown = Math.Max(0, Math.Min(bottomOrRightMaxWidth - labelRect.Height, absoluteDeskTopRect.Bottom - labelRect.Bottom))
                Else
                    range.maxDeltaDown = Math.Max(0, absoluteDeskTopRect.Bottom - labelRect.Bottom)
                End If

                range.upDownAdjustmentBar.X = boundingDataAreaRect.Left
                range.upDownAdjustmentBar.Width = boundingDataAreaRect.Right - boundingDataAreaRect.Left
            End If

            ' Row layout labels never reach the column and group logic below.
            Return
        End If


        If Me.SupportsLeftRightAdjustmentsFromPoint(point) Then

            ' Needs DataAreaUIElement and RowColRegionIntersectionUIElement ancestors; the
            ' column-region intersection bounds both shrinking and growth.
            Dim dataAreaRect As Rectangle = Me.GetAncestor(GetType(DataAreaUIElement)).Rect
            Dim colRegionIntersectRect As Rectangle = Me.GetAncestor(GetType(RowColRegionIntersectionUIElement)).Rect

            ' delta receives the width the header may shrink to and maxWidth the upper bound,
            ' where zero is treated below as no maximum.
            Me.Header.GetResizeRange(delta, maxWidth)

            If Me.Rect.Width > delta Then
                ' Example: width 80, minimum 30 and a right edge 40 pixels inside the region's
                ' left give -Min(40, 50) = -40, stopping at the region edge. With the right edge
                ' 200 pixels in, the result is -50, stopping at the minimum width.
                range.maxDeltaLeft = -Math.Min(Me.Rect.Right - colRegionIntersectRect.Left, Me.Rect.Width - delta)
            Else
                range.maxDeltaLeft = 0
            End If

            ' the right shift is limited by the free area and the max width
            If maxWidth > 0 Then
                If colRegionIntersectRect.Right > Me.Rect.Right Then
                    Dim startVisiblePos As Integer = -1
                    Dim originX As Integer = 0

                    ' For the header at visible position 0 in a band with row selectors, the row
                    ' selector extent is left out of the width that is compared with maxWidth.
                    startVisiblePos = Header.VisiblePosition

                    If startVisiblePos = 0 AndAlso Header.Band.HasRowSelectors Then
                        originX = Header.Band.RowSelectorExtent
                    End If

                    ' the right shift is Math.Min( total free area in the row region, width up to the maxWidth ).
                    range.maxDeltaRight = colRegionIntersectRect.Right - Me.Rect.Right
                    If maxWidth > 0 Then
                        ' Example: region right 500, header right 300, width 120 including a
                        ' 20-pixel selector extent and maxWidth 150 give Min(200, 150 - 100) = 50.
                        range.maxDeltaRight = Math.Min(colRegionIntersectRect.Right - Me.Rect.Right, maxWidth - (Me.Rect.Width - originX))
                    End If
                Else
                    ' A header that already reaches the region's right edge cannot be widened.
                    range.maxDeltaRight = 0
                End If
            Else
                ' With no maximum, growth is bounded only by the work area of the screen at the
                ' header's top-right corner.
                Dim fullDeskTopRect As New Rectangle(Me.Rect.Right - 1, Me.Rect.Top - 1, 0, 1)
                Dim absoluteDeskTopRect As Rectangle = GetDeskTopWorkArea(fullDeskTopRect)

                range.maxDeltaRight = absoluteDeskTopRect.Right - Me.Rect.Right
            End If
            ' The size bar covers the full height of the data area.
            range.leftRightAdjustmentBar.Y = dataAreaRect.Top
            range.leftRightAdjustmentBar.Height = dataAreaRect.Height
        End If
    End Sub

#End Region ' GetAdjustRange

#Region "SupportsLeftRightAdjustmentsFromPoint"

    ''' <summary>
    ''' Checks in order: base support, Adjustable, whether the point lies in the right-edge strip,
    ''' and then whether the resize range leaves any room.
    ''' </summary>
    Public Overrides Function SupportsLeftRightAdjustmentsFromPoint(ByVal point As System.Drawing.Point) As Boolean
        If False = MyBase.SupportsLeftRightAdjustmentsFromPoint(point) Then
            Return False
        End If

        ' Check the Adjustable property first before doing anything else.
        '
        If False = Me.Adjustable Then
            Return False
        End If

        Dim adjustRect As Rectangle = Me.Rect

        ' Only the area around the right edge starts a resize.
        '
        adjustRect.X = adjustRect.Right - 2
        ' Example: a rect spanning X 0 to 100 gives a strip that starts at X = 98.
        adjustRect.Width += 1

        If Not adjustRect.Contains(point) Then
            Return False
        End If

        Dim deltaMin As Integer = 0
        Dim deltaMax As Integer = 0

        ' check if this is a column header here because that needs to be applied
        ' differently if it resides in row layout area
        '
        If Not (Me.Header Is Nothing) AndAlso TypeOf Me.Header Is ColumnHeader AndAlso _
                Not Me.Header.Column Is Nothing AndAlso Me.Header.Column.Band.UseRowLayoutResolved Then

            ' Holding Ctrl alone over an element inside the row layout designer turns off this
            ' resize spot.
            If Me.RowLayoutDesignerElement AndAlso Keys.Control = System.Windows.Forms.Control.ModifierKeys Then
                Return False
            End If

            Dim band As UltraGridBand = Me.Header.Column.Band
            ' Only Horizontal or Both label sizing permits width changes.
            If RowLayoutSizing.Horizontal <> Me.Header.Column.RowLayoutColumnInfo.AllowLabelSizingResolved AndAlso RowLayoutSizing.Both <> Me.Header.Column.RowLayoutColumnInfo.AllowLabelSizingResolved Then
                Return False
            End If

            Dim zeroOrMaxWidth As Integer = 0
            Dim zeroOrMaxWidth2 As Integer = 0
            Dim containerValue As Size = Me.GetLayoutContainerSize()

            If band.AreColumnHeadersInSeparateLayoutArea AndAlso _
                Not band.CardView Then

                band.GetLayoutItemResizeRange(Me.Header.Column, New Size(containerValue.Width, 0), deltaMin, deltaMax, zeroOrMaxWidth, zeroOrMaxWidth2)
            Else
                band.GetLayoutItemResizeRange(Me.Header, containerValue, deltaMin, deltaMax, zeroOrMaxWidth, zeroOrMaxWidth2)
            End If

            ' An equal nonzero minimum and maximum mean the size is fixed; a zero maximum does not
            ' block resizing.
            If deltaMax <> 0 AndAlso deltaMax = deltaMin Then
                Return False
            End If
            Return True
        Else

            Me.Header.GetResizeRange(deltaMin, deltaMax)

            ' if it doesn't resize and this element is already
            ' at or below the minimum width, don't start the resize
            If deltaMin = deltaMax Then
                If Me.Rect.Width <= deltaMin Then
                    Return False
                End If
            End If

        End If

        Return True
    End Function

#End Region ' SupportsLeftRightAdjustmentsFromPoint

#Region "SupportsUpDownAdjustmentsFromPoint"

    Public Overrides Function SupportsUpDownAdjustmentsFromPoint(ByVal point As System.Drawing.Point) As Boolean
        ' Vertical sizing exists only for row layout column labels. The checks mirror the
        ' horizontal case but use a strip around the bottom edge and the Vertical or Both sizing
        ' setting.
        If (False = (TypeOf Me.Header Is ColumnHeader)) OrElse (Me.Header.Column Is Nothing) OrElse (False = Me.Header.Column.Band.UseRowLayoutResolved) Then
            Return False
        End If
        If False = MyBase.SupportsUpDownAdjustmentsFromPoint(point) Then
            Return False
        End If
        If False = Me.Adjustable Then
            Return False
        End If

        Dim adjustRect As Rectangle = Me.Rect

        ' The rect is shifted and its height set so that the area
        ' around the bottom edge starts a resize.
        adjustRect.Y = adjustRect.Bottom - 2
        ' Example: Rect Y = 10 and height 30 give a 4-pixel strip from Y = 38, straddling the
        ' bottom edge at 40.
        adjustRect.Height = 4
        If Not adjustRect.Contains(point) Then
            Return False
        End If

        Dim deltaMin As Integer = 0
        Dim deltaMax As Integer = 0

        Dim band As UltraGridBand = Me.Header.Column.Band
        If RowLayoutSizing.Vertical <> Me.Header.Column.RowLayoutColumnInfo.AllowLabelSizingResolved AndAlso _
             RowLayoutSizing.Both <> Me.Header.Column.RowLayoutColumnInfo.AllowLabelSizingResolved Then

            Return False

        End If

        If Me.RowLayoutDesignerElement AndAlso Keys.Control = System.Windows.Forms.Control.ModifierKeys Then
            Return False
        End If

        Dim zeroOrMaxWidth As Integer = 0
        Dim zeroOrMaxWidth2 As Integer = 0
        Dim containerSize As Size = Me.GetLayoutContainerSize()

        If band.AreColumnHeadersInSeparateLayoutArea AndAlso _
             band.CardView Then

            ' Here the second pair of outputs fills deltaMin and deltaMax; the first pair is
            ' discarded.
            band.GetLayoutItemResizeRange(Me.Header.Column, New Size(0, containerSize.Height), zeroOrMaxWidth, zeroOrMaxWidth2, deltaMin, deltaMax)
        Else
            band.GetLayoutItemResizeRange(Me.Header, containerSize, zeroOrMaxWidth, zeroOrMaxWidth2, deltaMin, deltaMax)
        End If

        If deltaMax <> 0 AndAlso deltaMin = deltaMax Then
            Return False
        End If

        Return True
    End Function

    Private ReadOnly Property RowLayoutDesignerElement() As Boolean
        Get
            Dim areaElement As DataAreaUIElement = CType(Me.GetAncestor(GetType(DataAreaUIElement)), DataAreaUIElement)
            ' False when there is no data area ancestor, otherwise whatever that ancestor reports.
            Return Not areaElement Is Nothing AndAlso areaElement.RowLayoutDesignerElement
        End Get
    End Property


#End Region ' SupportsUpDownAdjustmentsFromPoint

#Region "SupportsAutoSizing"

    ' Check to see if the autosize operation can be performed.
    '
    Private ReadOnly Property SupportsAutoSizing() As Boolean
        Get
            ' Double-click autosizing and the autosize cursor both need a column header that is
            ' adjustable, outside card view and design mode, with an autosize mode other than
            ' None.
            Return (Not Me.Header Is Nothing _
                AndAlso TypeOf Me.Header Is ColumnHeader _
                AndAlso Me.Adjustable _
                AndAlso Not Me.Header.Band.CardView _
                AndAlso Not Me.Header.Band.Layout.Grid.DesignMode _
                AndAlso ColumnAutoSizeMode.None <> Me.Header.Column.AutoSizeModeResolved)
        End Get
    End Property

#End Region

#Region "OnDoubleClick"

    Protected Overrides Sub OnDoubleClick(ByVal adjustableArea As Boolean)
        MyBase.OnDoubleClick(adjustableArea)

        ' Autosize the column when the column header is double clicked.
        '
        If adjustableArea Then
            ' Autosizes only when the double-click lands in the adjustable area and the current
            ' mouse position, in control coordinates, is still on the right-edge resize spot.
            If Me.SupportsAutoSizing _
                AndAlso Not Me.Control Is Nothing _
                AndAlso Me.SupportsLeftRightAdjustmentsFromPoint(Me.Control.PointToClient(System.Windows.Forms.Control.MousePosition)) Then

                Dim autoSizeMode As Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode = Me.Header.Column.AutoSizeModeResolved

                Dim isRowLayout As Boolean = Not Me.Header Is Nothing AndAlso Not Me.Header.Band Is Nothing AndAlso Me.Header.Band.UseRowLayoutResolved

                If isRowLayout Then
                    Dim rows As RowsCollection = CType(Me.GetContext(GetType(RowsCollection)), RowsCollection)
                    Dim band As UltraGridBand = Me.Header.Band
                    ' Row layout bands resize the layout item against the rows collection taken
                    ' from this element's context.
                    band.AutoResizeLayoutItem(Me.Header, rows)
                ElseIf Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.SiblingRowsOnly = autoSizeMode AndAlso Not Me.GetContext(GetType(RowsCollection)) Is Nothing Then
                    Me.Header.Column.PerformAutoResizeHelper(CType(Me.GetContext(GetType(Infragistics.Win.UltraWinGrid.RowsCollection), True), Infragistics.Win.UltraWinGrid.RowsCollection), 0)
                ElseIf Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand = autoSizeMode Then
                    Me.Header.Column.PerformAutoResizeHelper(Nothing, 0)
                ElseIf Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.None <> autoSizeMode Then
                    Me.Header.Column.PerformAutoResize()
                End If
            End If
        End If
    End Sub

#End Region

#Region "OnTimerTick"

    Private Sub OnTimerTick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Stops and disposes its own timer once the drag is over or the chain from header to grid
        ' is broken, so the timer does not outlive the drag.
        If Not Me.dragging OrElse Me.Header Is Nothing OrElse _
            Me.Header.Band Is Nothing OrElse Me.Header.Band.Layout Is Nothing OrElse _
            Me.Header.Band.Layout.Grid Is Nothing Then

            If Not Me.dragScrollTimer Is Nothing Then
                Me.dragScrollTimer.Enabled = False
                Me.dragScrollTimer.Dispose()
                Me.dragScrollTimer = Nothing
            End If

            Return
        End If

        Dim dragHandler As ISelectionManager = TryCast(Me.Header.Band.Layout.Grid, ISelectionManager)

        If Not dragHandler Is Nothing Then
            ' The interval starts at 200, and the value it holds after the check is used both for
            ' the scroll call and as the next tick rate.
            Dim [interval] As Integer = 200

            ' Converts the mouse position to grid client coordinates, since a tick carries no
            ' mouse event.
            If dragHandler.DoesDragNeedScrollHorizontal(Me.Header.Band.Layout.Grid.PointToClient(System.Windows.Forms.Control.MousePosition), [interval]) Then
                dragHandler.DoDragScrollHorizontal([interval])
                Me.dragScrollTimer.Interval = [interval]
            End If
        End If
    End Sub

#End Region

#Region "OnMouseMove"

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Uses e's coordinates as given, in the same space as lastClickedPoint and the drag
        ' effect.
        Dim p As Point = New Point(e.X, e.Y)
        Dim grid As UltraGrid = Nothing

        If Not Me.Header Is Nothing AndAlso Not Me.Header.Band.Layout Is Nothing Then
            grid = TryCast(Me.Header.Band.Layout.Grid, UltraGrid)
        End If

        If Not grid Is Nothing AndAlso Me.dragging Then
            Dim selectionManager As ISelectionManager = grid

            If Not selectionManager Is Nothing Then
                ' only scroll if the timer isn't already doing it
                ' and there is a place to scroll to
                If Me.dragScrollTimer Is Nothing OrElse Not Me.dragScrollTimer.Enabled Then
                    ' Scrolls once at once. A newly created timer waits at least 500 ms before
                    ' repeating (Max(500, 200) = 500 when the interval stays 200), and a reused
                    ' one takes the checked interval.
                    Dim [interval] As Integer = 200

                    If selectionManager.DoesDragNeedScrollHorizontal(p, [interval]) Then
                        selectionManager.DoDragScrollHorizontal([interval])

                        If dragScrollTimer Is Nothing Then
                            dragScrollTimer = Utilities.CreateTimer()
                            AddHandler Me.dragScrollTimer.Tick, AddressOf Me.OnTimerTick
                            dragScrollTimer.Interval = Math.Max(500, [interval])
                            dragScrollTimer.Enabled = True
                        Else
                            Me.dragScrollTimer.Interval = [interval]
                        End If
                    End If
                End If
            End If

            ' During a drag, every move updates the drag effect and returns without calling the
            ' base handler.
            grid.DragEffect.OnDragMove(p)
            Return
        ElseIf Me.startDragging Then
            Dim deltaX As Integer = p.X - Me.lastClickedPoint.X
            Dim deltaY As Integer = p.Y - Me.lastClickedPoint.Y

            ' Example: moving 3 right and 3 down gives sqrt(18) ≈ 4.24, which exceeds 4 and starts
            ' the drag; moving 2 and 3 gives sqrt(13) ≈ 3.61, which does not.
            Dim mouseDelta As Double = Math.Sqrt(CDbl(deltaX * deltaX + deltaY * deltaY))

            If mouseDelta > 4 Then
                ' A drag starts here only for draggable headers whose band click action is
                ' SortSingle or SortMulti; other actions leave the move to the base handler.
                Dim action As HeaderClickAction = Me.Header.Band.HeaderClickActionResolved

                If Not grid Is Nothing AndAlso Me.Header.Draggable Then
                    If action = HeaderClickAction.SortMulti OrElse action = HeaderClickAction.SortSingle Then
                        ' Clears the pending sort before the drag begins, so releasing the mouse
                        ' afterwards does not also sort.
                        Me.sortClickPending = False

                        Dim startDragRetVal As Boolean = False

                        If TypeOf Me.Header Is ColumnHeader Then
                            Dim colHeader As ColumnHeader = CType(Me.Header, ColumnHeader)
                            startDragRetVal = colHeader.StartDragNoSelection()
                        ElseIf TypeOf Me.Header Is GroupHeader Then
                            Dim grpHeader As GroupHeader = CType(Me.Header, GroupHeader)
                            startDragRetVal = grpHeader.StartDragNoSelection()
                        End If


                        ' Only a successful start records this header as the pivot item, shows
                        ' drag feedback and moves from the armed state to dragging. On failure
                        ' startDragging stays set, so later moves try again.
                        If startDragRetVal Then
                            grid.ActiveColScrollRegion.InternalSetLastPivotItem(Me.Header)
                            grid.DragEffect.OnDragMove(p)
                            Me.startDragging = False
                            Me.dragging = True

                            ' Invalidate is skipped while the element is being drawn.
                            If Not Me.IsDrawing Then

                                Me.Invalidate()
                            End If

                            Return
                        End If
                    End If
                End If
            End If
        End If

        ' Reached when no drag is in progress and none started on this move.
        MyBase.OnMouseMove(e)
    End Sub

#End Region

#Region "OnCaptureAborted"

    ''' <summary>
    ''' Tears down the same state as OnMouseUp but ends the drag with True and never performs a
    ''' pending sort click. The base handler runs only when no drag was in progress.
    ''' </summary>
    Protected Overrides Sub OnCaptureAborted()
        If Not Me.dragScrollTimer Is Nothing Then
            Me.dragScrollTimer.Stop()
            Me.dragScrollTimer.Dispose()
            Me.dragScrollTimer = Nothing
        End If

        Dim grid As UltraGrid = Nothing

        If Not Me.Header Is Nothing AndAlso Not Me.Header.Band.Layout Is Nothing Then
            grid = TryCast(Me.Header.Band.Layout.Grid, UltraGrid)
        End If

        If Not grid Is Nothing AndAlso Not grid.ActiveColScrollRegion Is Nothing Then
            ' Clears the pivot item that was recorded when the drag started.
            grid.ActiveColScrollRegion.InternalSetLastPivotItem(Nothing)
        End If

        Me.startDragging = False

        If Me.dragging AndAlso Not grid Is Nothing Then
            Me.dragging = False
            Me.sortClickPending = False
            DirectCast(grid, ISelectionManager).OnDragEnd(True)

            If Not Me.IsDrawing Then

                Me.Invalidate()
            End If
        Else
            MyBase.OnCaptureAborted()
        End If
    End Sub


#End Region

#Region "OnMouseUp"

    Protected Overrides Function OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        If Not Me.dragScrollTimer Is Nothing Then
            Me.dragScrollTimer.Stop()
            Me.dragScrollTimer.Dispose()
            Me.dragScrollTimer = Nothing
        End If

        Dim grid As UltraGrid = Nothing

        If Not Me.Header Is Nothing AndAlso Not Me.Header.Band.Layout Is Nothing Then
            grid = TryCast(Me.Header.Band.Layout.Grid, UltraGrid)
        End If

        If Not grid Is Nothing AndAlso Not grid.ActiveColScrollRegion Is Nothing Then
            grid.ActiveColScrollRegion.InternalSetLastPivotItem(Nothing)
        End If

        Me.startDragging = False

        If Me.dragging AndAlso Not grid Is Nothing Then
            Me.dragging = False
            Me.sortClickPending = False

            ' Ends the drag with False, where OnCaptureAborted passes True.
            DirectCast(grid, ISelectionManager).OnDragEnd(False)

            If Not Me.IsDrawing Then

                Me.Invalidate()
            End If

            ' A finished drag returns True without running the base handler.
            Return True
        ElseIf Me.sortClickPending Then
            ' The sort click fires only when no drag took place; a pending click on a header that
            ' is not a column header is dropped, and the base handler runs either way.
            Me.sortClickPending = False
            Dim clickedHeader As ColumnHeader = TryCast(Me.Header, ColumnHeader)

            If Not clickedHeader Is Nothing Then
                clickedHeader.Column.ClickSortIndicator()

                Me.Invalidate()
            End If
        End If

        Return MyBase.OnMouseUp(e)
    End Function

#End Region

#Region "RequiresSeparator"

    Protected Overrides ReadOnly Property RequiresSeparator() As Boolean
        Get
            ' Band headers get no separator; every other header kind gets one.
            Return Not TypeOf Me.Header Is BandHeader
        End Get
    End Property

#End Region ' RequiresSeparator

#Region "ActiveThemeMouseTracking"

    Protected Overrides ReadOnly Property ActiveThemeMouseTracking() As Boolean
        Get
            ' Theme mouse tracking is turned off for band headers only.
            Return Not TypeOf Me.Header Is BandHeader
        End Get
    End Property
#End Region

#Region "HeaderState"

    Protected Overrides ReadOnly Property HeaderState() As Infragistics.Win.UIElementButtonState

        Get
            If TypeOf Me.Header Is BandHeader Then
                ' Band headers always report the normal state, whatever their selection or
                ' capture.
                Return Infragistics.Win.UIElementButtonState.Normal
            End If

            ' Selected or captured headers report state value 3 instead of the base state.
            If Me.Header.Selected OrElse Me.HasCapture Then
                Return CType(3, Infragistics.Win.UIElementButtonState)
            End If

            Return MyBase.HeaderState
        End Get
    End Property

#End Region

    ' If the column headers are not in a separate layout area then
    ' the cell (or row) is the selectable item. This allows the cell
    ' to remain selected when selecting the column header.
    '
#Region "SelectableItem"

    Public Overrides ReadOnly Property SelectableItem() As Infragistics.Shared.ISelectableItem
        Get

            Dim band As UltraGridBand = Nothing

            If Not Me.Header Is Nothing AndAlso Not Me.Header.Column Is Nothing Then
                band = Me.Header.Column.Band
            End If

            ' Applies only when headers share the layout area with cells: with RowSelect the row
            ' from context is returned, otherwise that row's cell for this column.
            If Not band Is Nothing AndAlso Not band.AreColumnHeadersInSeparateLayoutArea Then
                Dim row As UltraGridRow = DirectCast(Me.GetContext(GetType(UltraGridRow), True), UltraGridRow)

                If Not row Is Nothing Then

                    ' for row select we always return the row
                    If band.CellClickActionResolved = CellClickAction.RowSelect Then
                        Return row
                    Else
                        Return row.Cells(Me.Header.Column)
                    End If

                End If

            End If

            ' Headers without a column, headers in a separate layout area, and headers with no row
            ' in context fall back to the base item.
            Return MyBase.SelectableItem
        End Get
    End Property
#End Region

#Region "Helper functions for row layout Header/Cell sizing"

    ' Support for sizing row layout labels
    '
    Private Sub AdjustForFirstItem(ByRef rect As Rectangle)
        Dim column As UltraGridColumn = If(TypeOf Me.Header Is ColumnHeader, Me.Header.Column, Nothing)

        If Not column Is Nothing AndAlso _
            column.Band.AreColumnHeadersInSeparateLayoutArea AndAlso _
            Not column.Band.CardView Then

            ' Example: a cached cell left of 10 and a header left of 4 move the rectangle right by
            ' 6 and cut 6 from its width, so the right edge stays put.
            Dim leftDelta As Integer = column.RowLayoutColumnInfo.CachedItemRectCell.Left - _
                            column.RowLayoutColumnInfo.CachedItemRectHeader.Left


            rect.X += leftDelta
            rect.Width -= leftDelta
        End If
    End Sub

    ' Support for sizing row layout labels
    '
    Private Function GetLayoutContainerSize() As Size

        ' determine the amount of space available within the header
        Dim bandHeaders As BandHeadersUIElement = _
            DirectCast(Me.GetAncestor(GetType(BandHeadersUIElement)), BandHeadersUIElement)

        ' Inside a band headers element, the container is that element's rectangle minus the band
        ' header height (except in the designer) and minus the row selector extent, then widened
        ' by any fixed-header origin offset.
        If Not bandHeaders Is Nothing Then
            Dim headersRect As Rectangle = bandHeaders.Rect

            Dim rowSelectorsExtent As Integer = bandHeaders.Band.RowSelectorExtent
            Dim headerHeight As Integer = If(bandHeaders.Band Is Nothing, 0, bandHeaders.Band.Header.GetBandHeaderHeight())

            ' The band header is not counted in the row layout designer.
            '
            If Me.RowLayoutDesignerElement Then
                headerHeight = 0
            End If

            headersRect.Y += headerHeight
            ' Example: a 400x60 headers rect with a 20-pixel band header and 15 pixels of row
            ' selectors yields 385x40 before any fixed-header offset.
            headersRect.Height -= headerHeight

            ' subtract the row selectors extent from the band headers size
            headersRect.X += rowSelectorsExtent
            headersRect.Width -= rowSelectorsExtent

            ' Also take into account the fixed offset.
            '
            If bandHeaders.usingFixedHeaders Then
                Dim scrollRegion As ColScrollRegion = DirectCast(Me.GetContext(GetType(ColScrollRegion), True), ColScrollRegion)
                Dim originDelta As Integer = If(scrollRegion IsNot Nothing AndAlso bandHeaders IsNot Nothing AndAlso bandHeaders.Band IsNot Nothing, bandHeaders.Band.GetFixedHeaders_OriginDelta(scrollRegion), 0)
                ' Extends the container to the left by the band's fixed-header origin delta for
                ' this scroll region while keeping its right edge.
                headersRect.X -= originDelta
                headersRect.Width += originDelta
            End If

            Return headersRect.Size
        End If

        Dim rowCelArea As RowCellAreaUIElement = DirectCast(Me.GetAncestor(GetType(RowCellAreaUIElement)), RowCellAreaUIElement)

        If Not rowCelArea Is Nothing Then
            ' A header placed inside a row's cell area uses that area's container size instead.
            Return rowCelArea.GetLayoutContainerSize()
        End If

        ' Size.Empty is returned when there is neither a band headers nor a row cell area ancestor.
        Return System.Drawing.Size.Empty

    End Function

#End Region ' Helper functions for row layout Header/Cell sizing

End Class
