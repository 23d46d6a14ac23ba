''' <summary>
''' Lays out and paints the header and footer bands of a printed grid page, and the area in front of
''' a grid row that holds its expansion indicator and row connector line. The header and footer
''' elements take the current logical page's header or footer string, replace "&lt;#&gt;" with the
''' page number being printed, split it on tab characters, and show up to three TextUIElements
''' aligned left, center and right, each spanning the whole inner rectangle. Both get their
''' appearance from the grid's print manager. Both draw their image through the shared
''' PageHeaderUIElement.DrawImageHelper, which shrinks an image to fit and aligns it. Their
''' background override positions the picture against the grid element's rectangle while clipping to
''' the band. PreRowAreaUIElement reuses or creates one ExpansionIndicatorUIElement child and draws
''' a one-pixel connector line whose start depends on the row's siblings, tiers and view style.
''' </summary>
Public Class PageFooterUIElement
    Inherits UIElement

    ''' <summary>
    ''' Created on first use by LeftTextElement and then kept, so each layout pass reuses the same
    ''' child after ChildElements is cleared.
    ''' </summary>
    Private _leftTextElement As TextUIElement = Nothing
    ''' <summary>
    ''' Created only once a footer with at least three tab-separated parts has been laid out.
    ''' </summary>
    Private _rightTextElement As TextUIElement = Nothing
    ''' <summary>
    ''' Created only once a footer with at least two tab-separated parts has been laid out.
    ''' </summary>
    Private _centerTextElement As TextUIElement = Nothing

    Public Sub New(ByVal parent As UIElement)
        MyBase.New(parent)
    End Sub

    Public Overrides ReadOnly Property BorderStyle() As Infragistics.Win.UIElementBorderStyle
        Get
            ' The style comes from the layout info of the logical page currently being printed, so
            ' it can differ from page to page; Control is cast straight to UltraGrid here.
            Return CType(Me.Control, UltraGrid).PrintManager.CurrentPrintingLogicalPageInfo.LogicalPageLayoutInfo.PageFooterBorderStyle
        End Get
    End Property

    Protected Overrides Sub InitAppearance(ByRef appearance As Infragistics.Win.AppearanceData, ByRef requestedProps As Infragistics.Win.AppearancePropFlags)
        ' Resolution is delegated to the print manager; without a grid or print manager the
        ' appearance and requested flags are left as they came in.
        If (Not Me.Grid Is Nothing) AndAlso (Not Me.Grid.PrintManager Is Nothing) Then
            Me.Grid.PrintManager.InternalResolveFooterAppearance(appearance, requestedProps)
        End If

    End Sub

    Friend ReadOnly Property Grid() As UltraGrid
        Get
            ' The parent must be an UltraGridUIElement or the CType throws; TryCast yields Nothing
            ' when that element's Grid is not an UltraGrid, which PositionChildElements checks
            ' for.
            Return TryCast(CType(Me.Parent, UltraGridUIElement).Grid, UltraGrid)
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the children from scratch on each pass, so an emptied footer string or a missing
    ''' grid leaves the band with no text at all.
    ''' </summary>
    Protected Overrides Sub PositionChildElements()

        'clear the child elements to begin with
        Me.ChildElements.Clear()

        If Me.Grid Is Nothing Then
            Return
        End If

        Dim pageFooter As String = Me.Grid.PrintManager.CurrentPrintingLogicalPageInfo.LogicalPageLayoutInfo.PageFooter
        ' The page number is turned into text once here and substituted for every "<#>" token in
        ' the footer.
        Dim sPageNumber As String = Me.Grid.PrintManager.CurrentPrintingPageNumber.ToString()

        'Create the text tokens and set them.
        'A tab character is the default token separating each
        'of the 3 columns.

        If pageFooter Is Nothing Then
            Return
        End If

        Dim rectT As Rectangle = Me.RectInsideBorders
        Dim s2 As String = pageFooter
        ' Example: "Page <#>" + Tab + "Report" on page 3 becomes "Page 3" + Tab + "Report", which
        ' splits into a left part and a center part.
        s2 = s2.Replace("<#>", sPageNumber)
        ' Split always yields at least one element, even for an empty string, so ss(0) below is
        ' always present; an empty footer gives a single empty left text.
        Dim ss As String() = s2.Split(New Char() {ControlChars.Tab})
        Dim l As Integer = ss.Length
        If Not ss Is Nothing Then

            ' All parts share the full inner rectangle and differ only in horizontal alignment, so
            ' long parts can overlap one another.
            Me.LeftTextElement.Text = ss(0)
            Me.LeftTextElement.Rect = rectT


            ' With one part the alignment is not set here, so the left text keeps its default
            ' alignment or whatever an earlier pass with more parts set.
            If l <> 1 Then
                Me._leftTextElement.TextHAlign = HAlign.Left

                Me.CenterTextElement.Text = ss(1)
                Me.CenterTextElement.Rect = rectT
                Me._centerTextElement.TextHAlign = HAlign.Center

                ' Any parts beyond the third are dropped: "a", "b", "c", "d" separated by tabs
                ' shows only a, b and c.
                If l >= 3 Then
                    Me.RightTextElement.Text = ss(2)
                    Me.RightTextElement.Rect = rectT
                    Me._rightTextElement.TextHAlign = HAlign.Right
                    'Add the right text element first, since the
                    'elements are drawn based on the z order.
                    Me.ChildElements.Add(Me._rightTextElement)

                End If
                ' Children end up ordered right, center, left, so the left text is always the last
                ' child added.
                Me.ChildElements.Add(Me._centerTextElement)

            End If

            ' The left element is added in every case, with the first part's text.
            Me.ChildElements.Add(Me._leftTextElement)

        End If

    End Sub

    ''' <summary>
    ''' MultiLine is set once at creation so a part holding line breaks can render on several lines.
    ''' </summary>
    Private ReadOnly Property LeftTextElement() As TextUIElement
        Get
            If Me._leftTextElement Is Nothing Then
                Me._leftTextElement = New TextUIElement(Me, String.Empty)
                Me._leftTextElement.MultiLine = True
            End If
            Return Me._leftTextElement
        End Get
    End Property

    Private ReadOnly Property RightTextElement() As TextUIElement
        Get
            If Me._rightTextElement Is Nothing Then
                Me._rightTextElement = New TextUIElement(Me, String.Empty)
                Me._rightTextElement.MultiLine = True
            End If
            Return Me._rightTextElement
        End Get
    End Property

    Private ReadOnly Property CenterTextElement() As TextUIElement
        Get
            If Me._centerTextElement Is Nothing Then
                Me._centerTextElement = New TextUIElement(Me, String.Empty)
                Me._centerTextElement.MultiLine = True
            End If
            Return Me._centerTextElement
        End Get
    End Property

    ''' <summary>
    ''' Requests only the image-related properties, resolves them through InitAppearance (and so
    ''' through the print manager), and lets the shared helper scale and align the image the same
    ''' way as the header does.
    ''' </summary>
    Protected Overrides Sub DrawImage(ByRef drawParams As UIElementDrawParams)
        ' Don't resolve the image like the grid is doing.
        ' The Grid paints the image if it's an Image Object from the ImageList. 
        ' If the image is a string, the grid doesn't interpret it.
        '
        Dim appData As New AppearanceData()
        Dim requestedProps As AppearancePropFlags = AppearancePropFlags.Image _
                                                   Or AppearancePropFlags.ImageAlpha _
                                                   Or AppearancePropFlags.ImageHAlign _
                                                   Or AppearancePropFlags.ImageVAlign

        Me.InitAppearance(appData, requestedProps)

        PageHeaderUIElement.DrawImageHelper(Me, drawParams, appData, Me.Grid)

    End Sub

    Protected Overrides Sub DrawImageBackground(ByRef drawParams As UIElementDrawParams)
        ' Only the three parent-relative origins are handled here; any other origin is drawn by
        ' the base class unchanged.
        If ImageBackgroundOrigin.ParentElement <> drawParams.AppearanceData.ImageBackgroundOrigin AndAlso _
            ImageBackgroundOrigin.ParentFormFill <> drawParams.AppearanceData.ImageBackgroundOrigin AndAlso _
            ImageBackgroundOrigin.ParentGridFill <> drawParams.AppearanceData.ImageBackgroundOrigin Then
            MyBase.DrawImageBackground(drawParams)
            Return
        End If

        If drawParams.AppearanceData.ImageBackground Is Nothing Then
            Return
        End If

        ' This rectangle serves both to cull against the invalid area and to clip all background
        ' drawing below.
        Dim rectT As Rectangle = Me.RectInsideBorders

        'don't draw if we don't intersect with the invalid rect
        If Not rectT.IntersectsWith(drawParams.InvalidRect) Then
            Return
        End If

        ' rectOrigin stays this element's own rectangle for clipping and culling, while
        ' rectGridTopLeft becomes the frame the picture is positioned in.
        Dim rectOrigin As Rectangle = rectT
        Dim rectGridTopLeft As New Rectangle(0, 0, 0, 0)

        ' Check for ParentBorderFill or ParentGridFill origin.
        ' If we are drawing such a Background, we will set the
        ' origin rectangle so the rectOrigin's TopLeft now
        ' is relative to the start of the of the whole control,
        ' and not just relative to this element.
        Dim elem As UIElement = Nothing

        Select Case drawParams.AppearanceData.ImageBackgroundOrigin
            ' The guard above means this case always matches; the frame is the grid element's
            ' inner rectangle, or this element's own rectangle when no UltraGridUIElement ancestor
            ' is found.
            Case ImageBackgroundOrigin.ParentElement, ImageBackgroundOrigin.ParentFormFill, ImageBackgroundOrigin.ParentGridFill
                rectGridTopLeft = rectT


                elem = MyBase.GetAncestor(GetType(UltraGridUIElement))

                If Not elem Is Nothing Then
                    rectGridTopLeft = elem.RectInsideBorders
                End If
        End Select

        ' The current clip is saved here and put back at the end, so the narrowed clip does not
        ' leak into later painting.
        Dim oldClip As Region = drawParams.Graphics.Clip
        ' Narrowing the clip to the band lets images positioned against the whole grid paint only
        ' inside this footer.
        Dim tempRegion As New Region(rectOrigin)
        drawParams.Graphics.IntersectClip(tempRegion)
        tempRegion.Dispose()

        Select Case drawParams.AppearanceData.ImageBackgroundStyle
            ' Tiles start at the grid's top-left so they line up with the rest of the grid; with a
            ' grid top of 0, tile height 40 and a band top of 500, rows at 0 to 440 are skipped
            ' and drawing starts at y = 480, stopping once y passes the band's bottom.
            Case ImageBackgroundStyle.Tiled
                Dim rectImage As New Rectangle(0, 0, drawParams.AppearanceData.ImageBackground.Width, drawParams.AppearanceData.ImageBackground.Height)
                Dim y As Integer = rectGridTopLeft.Top
                While (y < rectGridTopLeft.Bottom)
                    If y > rectOrigin.Bottom Then
                        Exit While
                    End If
                    If y + rectImage.Height >= rectOrigin.Top Then
                        Dim x As Integer = rectGridTopLeft.Left
                        While (x < rectGridTopLeft.Right)
                            If x > rectOrigin.Right Then
                                Exit While
                            End If
                            ' Columns of tiles that end left of the band are skipped, and the
                            ' inner loop stops once x passes the band's right edge.
                            If x + rectImage.Width >= rectOrigin.Left Then
                                drawParams.Graphics.DrawImage(drawParams.AppearanceData.ImageBackground, x, y, rectImage.Width, rectImage.Height)
                            End If
                            x += rectImage.Width
                        End While
                    End If
                    y += rectImage.Height
                End While
            ' Centering is done against the grid frame, not the band, so only the slice of the
            ' picture that falls inside this band shows.
            Case ImageBackgroundStyle.Centered
                Dim rectImage As New Rectangle(0, 0, drawParams.AppearanceData.ImageBackground.Width, drawParams.AppearanceData.ImageBackground.Height)

                DrawUtility.AdjustHAlign(HAlign.Center, rectImage, rectGridTopLeft)
                DrawUtility.AdjustVAlign(VAlign.Middle, rectImage, rectGridTopLeft)

                If rectImage.IntersectsWith(drawParams.InvalidRect) Then
                    drawParams.Graphics.DrawImage(drawParams.AppearanceData.ImageBackground, rectImage)
                End If
            ' Both stretched and any other style draw across the whole frame, and the clip keeps
            ' the result inside the band.
            Case ImageBackgroundStyle.Stretched
                ' Stretch the image background over the origin rectangle,
                ' clipped to this element.
                drawParams.Graphics.DrawImage(drawParams.AppearanceData.ImageBackground, rectGridTopLeft)
            Case Else
                drawParams.Graphics.DrawImage(drawParams.AppearanceData.ImageBackground, rectGridTopLeft)
        End Select

        ' The saved clip is restored only when one was obtained, and is disposed once it has been
        ' handed back to the Graphics.
        If Not oldClip Is Nothing Then
            drawParams.Graphics.Clip = oldClip
            oldClip.Dispose()
        End If


    End Sub

End Class

Public Class PageHeaderUIElement
    Inherits UIElement

    Private _leftTextElement As TextUIElement = Nothing
    Private _rightTextElement As TextUIElement = Nothing
    Private _centerTextElement As TextUIElement = Nothing

    Public Sub New(ByVal parent As UIElement)
        MyBase.New(parent)
    End Sub

    Public Overrides ReadOnly Property BorderStyle() As Infragistics.Win.UIElementBorderStyle
        Get
            ' Read from the current logical page's layout info, like the footer's style; here Grid
            ' is used directly without a null check.
            Return Me.Grid.PrintManager.CurrentPrintingLogicalPageInfo.LogicalPageLayoutInfo.PageHeaderBorderStyle
        End Get
    End Property

    Friend ReadOnly Property Grid() As UltraGrid
        Get
            Return TryCast(CType(Me.Parent, UltraGridUIElement).Grid, UltraGrid)
        End Get
    End Property

    Protected Overrides Sub InitAppearance(ByRef appearance As Infragistics.Win.AppearanceData, ByRef requestedProps As Infragistics.Win.AppearancePropFlags)
        ' Only the print manager is checked here; the grid itself is used as is.
        If Not Me.Grid.PrintManager Is Nothing Then
            Me.Grid.PrintManager.InternalResolveHeaderAppearance(appearance, requestedProps)
        End If
    End Sub

    ''' <summary>
    ''' Same layout as the footer: clear the children, substitute the page number, split on tabs,
    ''' and add up to three aligned texts.
    ''' </summary>
    Protected Overrides Sub PositionChildElements()

        'clear the child elements to begin with
        Me.ChildElements.Clear()

        If Me.Grid Is Nothing Then
            Return
        End If

        Dim pageHeader As String = Me.Grid.PrintManager.CurrentPrintingLogicalPageInfo.LogicalPageLayoutInfo.PageHeader
        Dim sPageNumber As String = Me.Grid.PrintManager.CurrentPrintingPageNumber.ToString()

        'Create the 3 text elements, if the header is not null
        If (pageHeader Is Nothing) Then
            Return
        End If

        Dim rectT As Rectangle = Me.RectInsideBorders
        Dim s2 As String = pageHeader
        ' Example: "<#> of report" printed as page 12 becomes "12 of report", shown left-aligned
        ' text with no tab present.
        s2 = s2.Replace("<#>", sPageNumber)
        Dim ss As String() = s2.Split(New Char() {ControlChars.Tab})
        Dim l As Integer = ss.Length
        If Not ss Is Nothing Then

            Me.LeftTextElement.Text = ss(0)
            Me.LeftTextElement.Rect = rectT


            ' A header without tabs leaves the left text's alignment untouched; two or more parts
            ' switch it to Left.
            If l <> 1 Then
                Me._leftTextElement.TextHAlign = HAlign.Left

                Me.CenterTextElement.Text = ss(1)
                Me.CenterTextElement.Rect = rectT
                Me._centerTextElement.TextHAlign = HAlign.Center

                ' A fourth or later tab-separated part is ignored.
                If l >= 3 Then
                    Me.RightTextElement.Text = ss(2)
                    Me.RightTextElement.Rect = rectT
                    Me._rightTextElement.TextHAlign = HAlign.Right
                    'Add the right text element first, since the
                    'elements are drawn based on the z order.
                    Me.ChildElements.Add(Me._rightTextElement)

                End If
                ' Added after the right element and before the left one, giving the order right,
                ' center, left.
                Me.ChildElements.Add(Me._centerTextElement)

            End If

            Me.ChildElements.Add(Me._leftTextElement)
        End If
    End Sub

    Private ReadOnly Property LeftTextElement() As TextUIElement
        Get
            If Me._leftTextElement Is Nothing Then
                Me._leftTextElement = New TextUIElement(Me, String.Empty)
                Me._leftTextElement.MultiLine = True
            End If
            Return Me._leftTextElement
        End Get
    End Property

    Private ReadOnly Property RightTextElement() As TextUIElement
        Get
            If Me._rightTextElement Is Nothing Then
                Me._rightTextElement = New TextUIElement(Me, String.Empty)
                Me._rightTextElement.MultiLine = True
            End If
            Return Me._rightTextElement
        End Get
    End Property

    Private ReadOnly Property CenterTextElement() As TextUIElement
        Get
            If Me._centerTextElement Is Nothing Then
                Me._centerTextElement = New TextUIElement(Me, String.Empty)
                Me._centerTextElement.MultiLine = True
            End If
            Return Me._centerTextElement
        End Get
    End Property

    ''' <summary>
    ''' Shared by header and footer: the image is resolved through the grid's ImageList when both
    ''' the appearance image and the ImageList exist; otherwise appData.Image is used only if it
    ''' already is an Image, so any other value draws nothing.
    ''' </summary>
    Friend Shared Sub DrawImageHelper(ByVal elem As UIElement, ByRef drawParams As UIElementDrawParams, ByRef appData As AppearanceData, ByVal grid As UltraGrid)

        ' Resolve the image in a common place
        Dim image As System.Drawing.Image = Nothing
        If appData.Image IsNot Nothing AndAlso grid IsNot Nothing AndAlso grid.ImageList IsNot Nothing Then
            image = appData.GetImage(grid.ImageList)
        Else
            image = TryCast(appData.Image, System.Drawing.Image)
        End If

        If image Is Nothing Then
            Return
        End If

        Dim imageSize As Size
        Dim rectImageDraw As Rectangle
        Dim zoom As Single

        ' This is the orignal size of the image specified
        ' in the given appdata object
        '
        If image.Size.Width <= 0 Then
            Return
        End If

        Dim width As Integer = image.Size.Width

        If image.Size.Height <= 0 Then
            Return
        End If

        Dim height As Integer = image.Size.Height

        imageSize = New Size(width, height)

        ' Modify the draw position of the image
        ' based on the alignment attribute of the
        ' appearancedata
        '
        rectImageDraw = elem.RectInsideBorders

        ' Zoom the image so it fits inside the header/footer.
        ' Calculate the appropriate zoom.
        zoom = Math.Min(CType(rectImageDraw.Width, Single) / CType(imageSize.Width, Single), CType(rectImageDraw.Height, Single) / CType(imageSize.Height, Single))

        ' Don't allow the values to exceed the imageSize
        rectImageDraw.Width = Math.Min(imageSize.Width, CInt(Fix(imageSize.Width * zoom)))
        rectImageDraw.Height = Math.Min(imageSize.Height, CInt(Fix(imageSize.Height * zoom)))

        ' The scaled rectangle is then moved within the inner rectangle by the appearance's image
        ' horizontal and vertical alignment.
        DrawUtility.AdjustHAlign(appData.ImageHAlign, rectImageDraw, elem.RectInsideBorders)
        DrawUtility.AdjustVAlign(appData.ImageVAlign, rectImageDraw, elem.RectInsideBorders)

        drawParams.DrawImage(image, rectImageDraw, True, Nothing)

    End Sub

    Protected Overrides Sub DrawImage(ByRef drawParams As UIElementDrawParams)
        ' Don't resolve the image like the grid is doing.
        ' The Grid paints the image if it's an Image Object from the ImageList. 
        ' If the image is a string, the grid doesn't interpret it.
        '
        Dim appData As New AppearanceData()
        Dim requestedProps As AppearancePropFlags = AppearancePropFlags.Image _
                                                   Or AppearancePropFlags.ImageAlpha _
                                                   Or AppearancePropFlags.ImageHAlign _
                                                   Or AppearancePropFlags.ImageVAlign

        Me.InitAppearance(appData, requestedProps)

        PageHeaderUIElement.DrawImageHelper(Me, drawParams, appData, Me.Grid)

    End Sub

    Protected Overrides Sub DrawImageBackground(ByRef drawParams As UIElementDrawParams)
        If ImageBackgroundOrigin.ParentElement <> drawParams.AppearanceData.ImageBackgroundOrigin AndAlso _
            ImageBackgroundOrigin.ParentFormFill <> drawParams.AppearanceData.ImageBackgroundOrigin AndAlso _
            ImageBackgroundOrigin.ParentGridFill <> drawParams.AppearanceData.ImageBackgroundOrigin Then
            MyBase.DrawImageBackground(drawParams)
            Return
        End If

        If drawParams.AppearanceData.ImageBackground Is Nothing Then
            Return
        End If

        Dim rectT As Rectangle = Me.RectInsideBorders

        'don't draw if we don't intersect with the invalid rect
        If Not rectT.IntersectsWith(drawParams.InvalidRect) Then
            Return
        End If

        Dim rectOrigin As Rectangle = rectT
        Dim rectGridTopLeft As New Rectangle(0, 0, 0, 0)

        ' Check for ParentBorderFill or ParentGridFill origin.
        ' If we are drawing such a Background, we will set the
        ' origin rectangle so the rectOrigin's TopLeft now
        ' is relative to the start of the of the whole control,
        ' and not just relative to this element.
        Dim elem As UIElement = Nothing

        Select Case drawParams.AppearanceData.ImageBackgroundOrigin
            Case ImageBackgroundOrigin.ParentElement, ImageBackgroundOrigin.ParentFormFill, ImageBackgroundOrigin.ParentGridFill
                rectGridTopLeft = rectT


                elem = MyBase.GetAncestor(GetType(UltraGridUIElement))

                If Not elem Is Nothing Then
                    rectGridTopLeft = elem.RectInsideBorders
                End If
        End Select

        Dim oldClip As Region = drawParams.Graphics.Clip
        Dim tempRegion As New Region(rectOrigin)
        drawParams.Graphics.IntersectClip(tempRegion)
        tempRegion.Dispose()

        Select Case drawParams.AppearanceData.ImageBackgroundStyle
            Case ImageBackgroundStyle.Tiled
                Dim rectImage As New Rectangle(0, 0, drawParams.AppearanceData.ImageBackground.Width, drawParams.AppearanceData.ImageBackground.Height)
                Dim y As Integer = rectGridTopLeft.Top
                While (y < rectGridTopLeft.Bottom)
                    If y > rectOrigin.Bottom Then
                        Exit While
                    End If
                    If y + rectImage.Height >= rectOrigin.Top Then
                        Dim x As Integer = rectGridTopLeft.Left
                        While (x < rectGridTopLeft.Right)
                            If x > rectOrigin.Right Then
                                Exit While
                            End If
                            If x + rectImage.Width >= rectOrigin.Left Then
                                drawParams.Graphics.DrawImage(drawParams.AppearanceData.ImageBackground, x, y, rectImage.Width, rectImage.Height)
                            End If
                            x += rectImage.Width
                        End While
                    End If
                    y += rectImage.Height
                End While
            Case ImageBackgroundStyle.Centered
                Dim rectImage As New Rectangle(0, 0, drawParams.AppearanceData.ImageBackground.Width, drawParams.AppearanceData.ImageBackground.Height)

                DrawUtility.AdjustHAlign(HAlign.Center, rectImage, rectGridTopLeft)
                DrawUtility.AdjustVAlign(VAlign.Middle, rectImage, rectGridTopLeft)

                If rectImage.IntersectsWith(drawParams.InvalidRect) Then
                    drawParams.Graphics.DrawImage(drawParams.AppearanceData.ImageBackground, rectImage)
                End If
            Case ImageBackgroundStyle.Stretched
                ' Stretch the image background over the origin rectangle,
                ' clipped to this element.
                drawParams.Graphics.DrawImage(drawParams.AppearanceData.ImageBackground, rectGridTopLeft)
            Case Else
                drawParams.Graphics.DrawImage(drawParams.AppearanceData.ImageBackground, rectGridTopLeft)
        End Select

        If Not oldClip Is Nothing Then
            drawParams.Graphics.Clip = oldClip
            oldClip.Dispose()
        End If


    End Sub

End Class

''' <summary>
''' Represents the area in the Header before the Row.
''' </summary>
Public Class PreRowAreaUIElement
    Inherits UIElement

    Public Sub New(ByVal parent As UIElement)
        MyBase.New(parent)
    End Sub

    Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        ' The layout's connector color becomes both the border color and the 3D base, and
        ' DrawForeground draws the connector with this resolved border color; other requested
        ' properties are not resolved here.
        appearance.BorderColor = Me.Row.Band.Layout.RowConnectorColor
        appearance.BorderColor3DBase = appearance.BorderColor
    End Sub

    Public ReadOnly Property Row() As UltraGridRow
        Get
            ' The row comes from the parent's context, so this element only works inside a row's
            ' element tree.
            Return CType(Me.Parent.GetContext(GetType(UltraGridRow)), UltraGridRow)
        End Get
    End Property

    Public Overrides ReadOnly Property SelectableItem() As Infragistics.Shared.ISelectableItem
        Get
            ' Returning Nothing means this area offers no selectable item of its own.
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Keeps at most one ExpansionIndicatorUIElement child: all children are cleared when the row
    ''' has no indicator, otherwise an existing one is reused from the current children before a new
    ''' one is made.
    ''' </summary>
    Protected Overrides Sub PositionChildElements()
        ' Expansion indicator.
        If Not Me.Row.HasExpansionIndicator Then

            If Not Me.childElementsCollection Is Nothing AndAlso Me.childElementsCollection.Count > 0 Then
                Me.childElementsCollection.Clear()
            End If

            Return
        End If

        Dim expansionIndicatorUIElement As ExpansionIndicatorUIElement = Nothing

        If Not Me.childElementsCollection Is Nothing AndAlso Me.childElementsCollection.Count > 0 Then
            ' Reusing the existing indicator avoids creating a new child element on every layout
            ' pass.
            expansionIndicatorUIElement = CType(UIElement.ExtractExistingElement(Me.childElementsCollection, GetType(ExpansionIndicatorUIElement), False), ExpansionIndicatorUIElement)
        End If

        If expansionIndicatorUIElement Is Nothing Then
            expansionIndicatorUIElement = New ExpansionIndicatorUIElement(Me)
            Me.ChildElements.Add(expansionIndicatorUIElement)
        End If

        ' Integer division centers the indicator on the middle of the pre-row selector width and
        ' vertically with a one-pixel downward shift; for a 20-pixel-high area and an indicator
        ' width of 9, its top is Top + 1 + 5.
        expansionIndicatorUIElement.Rect = New Rectangle(Me.Rect.Left + UltraGridBand.PRE_ROW_SELECTOR_WIDTH \ 2 - UltraGridBand.EXPANSION_INDICATOR_WIDTH \ 2, _
                                                         Me.Rect.Top + 1 + (Me.Rect.Height - UltraGridBand.EXPANSION_INDICATOR_WIDTH) \ 2, _
                                                         UltraGridBand.EXPANSION_INDICATOR_WIDTH, _
                                                         UltraGridBand.EXPANSION_INDICATOR_WIDTH)
    End Sub

    ''' <summary>
    ''' Back color and background image are suppressed, so only the connector line and the indicator
    ''' child paint here.
    ''' </summary>
    Protected Overrides Sub DrawBackColor(ByRef drawParams As UIElementDrawParams)
    End Sub

    Protected Overrides Sub DrawImageBackground(ByRef drawParams As UIElementDrawParams)
    End Sub

    ''' <summary>
    ''' Draws the horizontal row connector line as the top border of a one-pixel-high rectangle at
    ''' the area's vertical middle.
    ''' </summary>
    Protected Overrides Sub DrawForeground(ByRef drawParams As UIElementDrawParams)
        ' Draw connectors...
        Dim row As UltraGridRow = Me.Row

        ' Under a group-by row with no indicator, no line is drawn when indicators are never shown
        ' or when the row has neither a next nor a previous sibling.
        If TypeOf row.ParentRow Is UltraGridGroupByRow AndAlso Not row.HasExpansionIndicator Then
            If ShowExpansionIndicator.Never = row.Band.ExpansionIndicatorResolved OrElse (Not row.HasNextSibling(False, True, IncludeRowTypes.TemplateAddRow) AndAlso Not row.HasPrevSibling(False, True, IncludeRowTypes.TemplateAddRow)) Then
                Return
            End If
        End If

        If Not drawParams.InvalidRect.IntersectsWith(Me.rectValue) Then
            Return
        End If

        Dim rectT As Rectangle = Me.rectValue
        ' Midpoint rounded down: Top 10 and Bottom 30 give (10 + 30 + 1) \ 2 = 20.
        Dim verticalPos As Integer = (rectT.Top + rectT.Bottom + 1) \ 2

        Dim band As UltraGridBand = Me.Row.Band
        ' b decides whether connectors are drawn: on for multi-band displays or when indicators
        ' are always shown, off for a non-UltraGrid grid, and off for a root band without child
        ' bands unless its indicator setting is neither Never nor Default.
        Dim b As Boolean = band.Layout.ViewStyleImpl.IsMultiBandDisplay

        If Not b AndAlso band.ExpansionIndicatorResolved = ShowExpansionIndicator.Always Then
            b = True
        End If

        If Not TypeOf band.Layout.Grid Is UltraGrid Then b = False

        If b AndAlso band.ParentBand Is Nothing AndAlso Not band.HasChildBands() Then
            If ShowExpansionIndicator.Never = band.ExpansionIndicatorResolved OrElse ShowExpansionIndicator.Default = band.ExpansionIndicatorResolved Then
                b = False
            End If
        End If

        If Not b Then
            Return
        End If

        Dim left As Integer
        ' In multi-row tier views a child row with no previous sibling here or in a previous
        ' sibling band starts its line at the area's left edge; a lone root row with no siblings
        ' anywhere and no child draws nothing; other rows start one pixel right of the selector's
        ' middle.
        If row.Band.Layout.ViewStyleImpl.HasMultiRowTiers AndAlso Not row.ParentRow Is Nothing AndAlso Not row.HasPrevSibling(False, True, IncludeRowTypes.TemplateAddRow) AndAlso Not row.HasSiblingInPrevSiblingBand(True) Then
            left = rectT.Left
        ElseIf row.ParentRow Is Nothing AndAlso Not row.HasNextSibling(False, True, IncludeRowTypes.TemplateAddRow) AndAlso Not row.HasPrevSibling(False, True, IncludeRowTypes.TemplateAddRow) AndAlso Not row.HasSiblingInNextSiblingBand(True) AndAlso Not row.HasSiblingInPrevSiblingBand(True) AndAlso Not row.HasChild(True, IncludeRowTypes.TemplateAddRow) Then
            Return
        Else
            left = (rectT.Left + UltraGridBand.PRE_ROW_SELECTOR_WIDTH \ 2) + 1
        End If

        ' Expansion indicator.
        If row.HasExpansionIndicator Then
            ' In the vertical band view a row with an indicator starts its line a further half
            ' indicator width to the right.
            If ViewStyleBand.Vertical = row.Layout.ViewStyleBand Then
                rectT.X = left + UltraGridBand.EXPANSION_INDICATOR_WIDTH \ 2
            Else
                rectT.X = left
            End If
        Else
            rectT.X = left
        End If
        ' The width runs to the area's right edge inclusive, and the height of 1 at verticalPos
        ' makes the top border the whole line.
        rectT.Width = (1 + Me.Rect.Right) - rectT.Left
        rectT.Y = verticalPos
        rectT.Height = 1

        Dim borderSides As System.Windows.Forms.Border3DSide = Border3DSide.Top
        Dim borderStyle As UIElementBorderStyle = Me.Row.Band.Layout.RowConnectorBorderStyle

        Select Case borderStyle
            ' Solid and inset lines are shortened from the left by the absolute pen origin of the
            ' parent's ColScrollRegion, which must be present in the context.
            Case UIElementBorderStyle.Solid, UIElementBorderStyle.Inset
                ' Adjust for the pen origin.
                Dim diff As Integer = System.Math.Abs(CType(Me.Parent.GetContext(GetType(ColScrollRegion)), ColScrollRegion).PenOrigin)

                rectT.X = rectT.X + diff
                rectT.Width = rectT.Width - diff
            ' Dotted lines use a two-pixel rectangle with both top and bottom sides drawn.
            Case UIElementBorderStyle.Dotted
                rectT.Height = rectT.Height + 1
                borderSides = borderSides Or Border3DSide.Bottom
            ' Dashed lines move up one pixel and also draw top and bottom over two pixels.
            Case UIElementBorderStyle.Dashed
                rectT.Y = rectT.Y - 1
                rectT.Height = rectT.Height + 1
                borderSides = borderSides Or Border3DSide.Bottom
        End Select

        drawParams.DrawBorders(borderStyle, borderSides, drawParams.AppearanceData.BorderColor, rectT, drawParams.InvalidRect)
    End Sub

    ''' <summary>
    ''' The style of the border.
    ''' </summary>
    Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle
        Get
            ' None stops the base drawing from framing this area; the connector's own style is
            ' read from the layout in DrawForeground instead.
            Return UIElementBorderStyle.None
        End Get
    End Property

    ''' <summary>
    ''' The set of border sides to draw on the element.
    ''' </summary>
    Public Overrides ReadOnly Property BorderSides() As System.Windows.Forms.Border3DSide
        Get
            ' Zero selects no sides, matching the None border style above.
            Return CType(0, System.Windows.Forms.Border3DSide)
        End Get
    End Property

End Class
