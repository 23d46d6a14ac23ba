' Builds and lays out the elements that draw a grid's group-by box: a container, a prompt shown
' when nothing is grouped, and one button or band label per grouping definition, each with an
' accessible object. GroupByBoxUIElement.PositionChildElements asks its GroupByBox for button
' definitions. With none, it places a single prompt element. Otherwise it lines the buttons up
' left to right, with connector elements between neighbours. On each pass, child elements are
' taken from the previous child collection and reused where possible. Buttons find the box through
' their parent's GetContext and take band and header context from their button definition. Mouse
' handling on a button moves through startDraggig and dragging flags and hands drag scrolling and
' drag end to the grid's selection manager.
Imports Infragistics.Win
Imports Infragistics.Shared

#Region "GroupByBoxUIElement"
''' <summary>
''' UIElement which contains the GroupByBox's children
''' </summary>
''' <seealso cref="Infragistics.Win.UIElement"/>
Public Class GroupByBoxUIElement
    Inherits Infragistics.Win.UIElement

    ''' <summary>
    ''' Leaves PrimaryContext unset, so InitializeGroupByBox must run before GroupByBox,
    ''' BorderStyle, InitAppearance or PositionChildElements are used, because they all read the box
    ''' from PrimaryContext.
    ''' </summary>
    Friend Sub New(ByVal parent As UIElement)
        MyBase.New(parent)
    End Sub

    ''' <summary>
    ''' Chains to the parent-only constructor and then stores the box as the primary context, so the
    ''' element is usable as soon as it is built.
    ''' </summary>
    Public Sub New(ByVal parent As UIElement, ByVal groupByBox As GroupByBox)
        Me.New(parent)
        Me.InitializeGroupByBox(groupByBox)
    End Sub

    ''' <summary>
    ''' Determines if a descendant element of a given type is located beneath this element.
    ''' </summary>
    ''' <param name="type">The type of element to look for.</param>
    ''' <param name="contexts">An array of context objects.</param>
    ''' <returns>True if there is a type match, false otherwise.</returns>
    ''' <remarks>
    '''	<p class="body">
    '''	This method will iterate through this UIElement hierarchy in search of an element that 
    '''	matches the specified criteria. The <paramref name="contexts"/> array values will be 
    '''	compared against each element's PrimaryContext and applicable relatedContext.</p>
    '''	<p class="body">
    ''' If the optional contexts parameter isn't specified, any descendant element of the given 
    ''' type will cause this method to return true. If the param is specified, then the search 
    ''' will continue until an element of the given type that ALSO has one of the given contexts 
    ''' is found.</p>
    '''	<p class="body">
    ''' NOTE: Only the elements currently in the UIElement hierarchy are searched. Since some of 
    ''' the descendant elements are created on an as-needed basis, they may not yet exist. 
    ''' As elements need to be displayed they are created and cached for future reuse.</p>
    ''' </remarks>
    Protected Overrides Function ContinueDescendantSearch(ByVal type As System.Type, ByVal contexts() As Object) As Boolean
        ' A request for DataAreaUIElement or AddNewBoxUIElement stops the descent here, since
        ' returning False prunes this subtree from the base class search.
        If GetType(DataAreaUIElement) Is type OrElse GetType(AddNewBoxUIElement) Is type Then
            Return False
        End If

        ' When getting the DataAreaUIElement limit the search to rows and cells so it doesn't go past
        ' the GroupByBox in the heirarchy.
        If Not contexts Is Nothing Then
            Dim i As Integer
            ' Any non-null context that belongs to the rows area (row, cell, row or column scroll
            ' region) or to the add-new box prunes this subtree too, so such lookups skip the
            ' group-by buttons. Null entries are ignored.
            For i = 0 To contexts.Length - 1
                Dim context As Object = contexts(i)
                If Not context Is Nothing Then
                    If TypeOf context Is UltraGridRow OrElse _
                        TypeOf context Is UltraGridCell OrElse _
                        TypeOf context Is RowScrollRegion OrElse _
                        TypeOf context Is ColScrollRegion OrElse _
                        TypeOf context Is AddNewBox Then
                        Return False
                    End If
                End If
            Next
        End If

        ' Every other type and context combination lets the search go on into the prompt, buttons
        ' and connectors.
        Return True
    End Function

    ''' <summary>
    ''' Created on first use and then kept, so the prompt element is handed the same provider on
    ''' every layout pass.
    ''' </summary>
    Private cachedPromptProvider As GroupByBoxPromptProvider = Nothing
    Private ReadOnly Property PromptProvider() As TextProviderBase
        Get
            If cachedPromptProvider Is Nothing Then
                cachedPromptProvider = New GroupByBoxPromptProvider(Me)
            End If
            Return cachedPromptProvider
        End Get
    End Property

    Public ReadOnly Property GroupByBox() As GroupByBox
        Get
            ' Returns Nothing until InitializeGroupByBox has run. CType throws if PrimaryContext
            ' holds an object of another type.
            Return CType(Me.PrimaryContext, GroupByBox)
        End Get
    End Property

    ''' <summary>
    ''' Sets the object that the GroupByBox property and GetContext return for this element and its
    ''' children.
    ''' </summary>
    Friend Sub InitializeGroupByBox(ByVal groupByBox As GroupByBox)
        Me.PrimaryContext = groupByBox
    End Sub

    Public Overrides Function GetContext(ByVal type As System.Type, ByVal checkParentElements As Boolean) As Object
        ' A request for either GroupByBox or its base SpecialBoxBase is answered here, which lets
        ' the prompt and buttons find the box through Parent.GetContext.
        If GetType(GroupByBox) Is type OrElse GetType(SpecialBoxBase) Is type Then
            Return Me.PrimaryContext
        End If

        Return MyBase.GetContext(type, checkParentElements)
    End Function

    Public Overrides ReadOnly Property BorderStyle() As Infragistics.Win.UIElementBorderStyle
        Get
            ' Without a box, or when the box's style is Default, no border is drawn. Any explicit
            ' style on the box is passed through unchanged.
            If Nothing Is Me.GroupByBox OrElse _
                UIElementBorderStyle.Default = Me.GroupByBox.BorderStyle Then
                Return UIElementBorderStyle.None
            End If
            Return Me.GroupByBox.BorderStyle
        End Get
    End Property

    Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        ' All appearance values come from the box; this element adds no defaults of its own.
        Me.GroupByBox.ResolveAppearance(appearance, requestedProps)
    End Sub

    Protected Overrides Sub PositionChildElements()
        ' The old children are detached so ChildElements is rebuilt from scratch. Elements are
        ' taken from the old collection for reuse, and whatever is left over is cleared at the
        ' end.
        Dim oldChildElementsColl As UIElementsCollection = Me.childElementsCollection
        Me.childElementsCollection = Nothing

        Dim box As GroupByBox = Me.GroupByBox

        Dim promptSize As Size = box.PromptSize

        Dim allButtonDefs() As GroupByBox.ButtonDefinition = box.GetButtons()

        Dim promptRect As Rectangle = Rectangle.Empty

        ' No definitions means nothing is grouped, so only the prompt is shown. With the
        ' inside-border rect at Left L and height H, the prompt starts at L +
        ' BTN_BAND_HEIGHT_OFFSET, is as wide as the prompt size, and is shrunk by the offset at
        ' top and bottom, giving H minus twice the offset.
        If allButtonDefs.Length <= 0 Then
            Dim promptElem As GroupByBoxPromptUIElement = CType(UIElement.ExtractExistingElement(oldChildElementsColl, GetType(GroupByBoxPromptUIElement), True), GroupByBoxPromptUIElement)

            If promptElem Is Nothing Then promptElem = New GroupByBoxPromptUIElement(Me, Me.PromptProvider)
            ' Called for both reused and new prompt elements, so the prompt always reads its text
            ' from this element's provider.
            promptElem.InitProvider(Me.PromptProvider)

            Dim rect As Rectangle = RectInsideBorders
            promptRect = New Rectangle(rect.Left + GroupByBox.BTN_BAND_HEIGHT_OFFSET, _
                rect.Top, promptSize.Width, rect.Height)
            promptRect.Inflate(0, -GroupByBox.BTN_BAND_HEIGHT_OFFSET)

            promptElem.Rect = promptRect

            Me.ChildElements.Add(promptElem)
        Else
            ' When buttons exist, no prompt is shown. promptRect becomes a zero-width strip at
            ' this element's top whose Bottom (Top + offset - 2) only anchors the first button
            ' vertically.
            promptRect = Me.Rect
            promptRect.Width = 0
            promptRect.Height = GroupByBox.BTN_BAND_HEIGHT_OFFSET - 2
        End If

        ' Seed for the placement loop: offset in from the left, 2 pixels below promptRect, and
        ' sized from the prompt size plus 2. Its width is then zeroed, so the first button starts
        ' at Left + offset + BTN_MIN_SPACING_HORZ.
        Dim prevButtonRect As Rectangle = New Rectangle(Me.Rect.Left + GroupByBox.BTN_BAND_HEIGHT_OFFSET, promptRect.Bottom + 2, 2 + promptSize.Width, 2 + promptSize.Height)

        ' Make sure the previous rect is zero width so the render related semantics hold that
        ' if the next element's bounding rect is less than the previous one's then they should
        ' be rendered connected (i.e. not have spacing between them).
        prevButtonRect.Width = 0
        If box.Style = GroupByBoxStyle.Full Then
            prevButtonRect.Y -= prevButtonRect.Height \ 2
        End If

        ' Cache the elements that we used in the previous iterations of this method and reuse
        ' those that no longer apply.
        '
        Dim buttonElemsColl As UIElementsCollection = New UIElementsCollection(allButtonDefs.Length)
        Dim i As Integer

        ' A definition whose Caption is Nothing is skipped entirely: it gets no element and no
        ' connector, and the placement anchor does not advance.
        If Not allButtonDefs Is Nothing AndAlso allButtonDefs.Length > 0 Then
            For i = 0 To allButtonDefs.Length - 1
                Dim buttonDef As GroupByBox.ButtonDefinition = allButtonDefs(i)
                If Not buttonDef.Caption Is Nothing Then
                    Dim buttonElem As UIElement = Nothing

                    ' A definition with a column becomes a draggable group-by button. One without
                    ' a column becomes a band label.
                    If Not buttonDef.column Is Nothing Then
                        ' First see if there is an old ui element that we used before and reuse it before
                        ' creating a new one.
                        '
                        buttonElem = CType(UIElement.ExtractExistingElement(oldChildElementsColl, GetType(GroupByButtonUIElement), True), GroupByButtonUIElement)
                        If buttonElem Is Nothing Then buttonElem = New GroupByButtonUIElement(Me, buttonDef)
                        ' Initialize runs on reused and new elements alike, so a recycled button
                        ' takes on the current definition and header.
                        CType(buttonElem, GroupByButtonUIElement).Initialize(buttonDef)
                    Else
                        ' First see if there is an old ui element that we used before and reuse it before
                        ' creating a new one.
                        '
                        buttonElem = CType(UIElement.ExtractExistingElement(oldChildElementsColl, GetType(GroupByBandLabelUIElement), True), GroupByBandLabelUIElement)
                        If buttonElem Is Nothing Then buttonElem = New GroupByBandLabelUIElement(Me, buttonDef)
                        ' Band labels are reinitialized the same way, so a reused label shows the
                        ' current definition.
                        CType(buttonElem, GroupByBandLabelUIElement).init(buttonDef)
                    End If

                    ' Each button sits BTN_MIN_SPACING_HORZ right of the previous one. In Full
                    ' style its Top is the previous Top plus half the previous height; for
                    ' example, a previous button at Top 10 with height 20 puts the next at Top 20.
                    Dim size As Size = box.GetButtonSize(buttonDef)
                    Dim buttonRect As New Rectangle(prevButtonRect.Right + GroupByBox.BTN_MIN_SPACING_HORZ, prevButtonRect.Top + If(box.Style = GroupByBoxStyle.Full, prevButtonRect.Height \ 2, 0), size.Width, size.Height)

                    ' Count only includes buttons already placed, so the first visible button gets
                    ' no connector and each later one gets exactly one, linking it to its left
                    ' neighbour.
                    If buttonElemsColl.Count > 0 Then
                        Dim brRect As New Rectangle

                        ' Full style connector: starts BTN_CONNECTOR_LEFT_INDENT left of the
                        ' previous button's right edge at its bottom, and spans across to the new
                        ' button's left edge and down to its bottom less
                        ' BTN_CONNECTOR_BOTTOM_INDENT.
                        If box.Style = GroupByBoxStyle.Full Then
                            brRect.Y = prevButtonRect.Bottom
                            brRect.X = prevButtonRect.Right - GroupByBox.BTN_CONNECTOR_LEFT_INDENT
                            ' Subtract the BTN_CONNECTOR_BOTTOM_INDENT from the height. The height of the connector is
                            ' accounting for the BTN_CONNECTOR_BOTTOM_INDENT but not subtracting it.
                            '
                            brRect.Width = buttonRect.Left - brRect.Left
                            brRect.Height = buttonRect.Bottom - GroupByBox.BTN_CONNECTOR_BOTTOM_INDENT - brRect.Top
                        Else
                            ' Flat style connector: a horizontal bar at the previous button's
                            ' vertical middle, spanning the gap to the new button.
                            brRect.Y = (prevButtonRect.Top + prevButtonRect.Bottom) \ 2
                            brRect.X = prevButtonRect.Right
                            brRect.Width = buttonRect.Left - brRect.Left

                            Dim style As UIElementBorderStyle = box.ButtonConnectorStyle
                            If UIElementBorderStyle.Default = style Then
                                style = UIElementBorderStyle.Solid
                            End If

                            ' The bar's height is the layout's border thickness for the connector
                            ' style, with Default treated as Solid. Without a layout the height
                            ' falls back to 2.
                            If Not Nothing Is box.Layout Then
                                brRect.Height = box.Layout.GetBorderThickness(style)
                            Else
                                brRect.Height = 2
                            End If
                        End If

                        ' Connectors are created fresh on each pass and added right away, so in
                        ' ChildElements they come before every button, which is added only after
                        ' the loop.
                        Dim brElem As New ButtonConnectorUIElement(Me)
                        brElem.Rect = brRect

                        Me.ChildElements.Add(brElem)
                    End If

                    buttonElem.Rect = buttonRect
                    buttonElemsColl.Add(buttonElem)

                    ' Only placed buttons move the anchor, so the spacing and staircase offset
                    ' always measure from the last visible button.
                    prevButtonRect = buttonRect
                End If
            Next i
        End If

        ' Add the new ui elements to the child-element collection.
        '
        For i = 0 To buttonElemsColl.Count - 1
            Me.ChildElements.Add(buttonElemsColl(i))
        Next i

        ' Clear the old child elements list and set to null.
        '
        If Not Nothing Is oldChildElementsColl Then
            ' Removes the old elements that were not reused in this pass.
            oldChildElementsColl.Clear()
        End If
        oldChildElementsColl = Nothing
    End Sub

    Protected Overrides ReadOnly Property ClipChildren() As Boolean
        Get
            ' Children are clipped to this element's bounds, so buttons laid out past the box's
            ' edge are cut off.
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property IsAccessibleElement() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property AccessibilityInstance() As System.Windows.Forms.AccessibleObject
        Get
            ' The accessible object is built once through the owning grid and cached in the field
            ' below for later calls.
            If Me.accessibleObject Is Nothing Then
                Me.accessibleObject = Me.GroupByBox.Layout.Grid.CreateAccessibilityInstance(Me)
            End If

            Return Me.accessibleObject
        End Get
    End Property
    Private accessibleObject As System.Windows.Forms.AccessibleObject
End Class
#End Region

#Region "GroupByBoxPromptUIElement"
''' <summary>
''' UIElement which contains the GroupByBox's prompt
''' </summary>
Public Class GroupByBoxPromptUIElement
    Inherits Infragistics.Win.UIElement

    ''' <summary>
    ''' The provider passed here is the one the text child will be built with in
    ''' PositionChildElements.
    ''' </summary>
    Friend Sub New(ByVal parent As GroupByBoxUIElement, ByVal promptProvider As IUIElementTextProvider)
        MyBase.New(parent)
        Me.promptProvider = promptProvider
    End Sub

    ''' <summary>
    ''' Also re-points an existing text child, so a reused prompt shows text from the new provider
    ''' even before its next layout pass.
    ''' </summary>
    Friend Sub InitProvider(ByVal promptProvider As IUIElementTextProvider)
        Me.promptProvider = promptProvider

        ' Maintain a reference of the prompt text provider object.
        ' 
        If Not Me.childElementsCollection Is Nothing AndAlso Me.childElementsCollection.Count > 0 AndAlso _
            TypeOf Me.childElementsCollection(0) Is DependentTextUIElement Then
            CType(Me.childElementsCollection(0), DependentTextUIElement).InitProvider(promptProvider)
        End If
    End Sub

    Public ReadOnly Property GroupByBox() As GroupByBox
        Get
            ' Finds the box through the parent, which GroupByBoxUIElement answers from its primary
            ' context.
            Return CType(Me.Parent.GetContext(GetType(GroupByBox), True), GroupByBox)
        End Get
    End Property

    Public Overrides ReadOnly Property BorderStyle() As Infragistics.Win.UIElementBorderStyle
        Get
            Return UIElementBorderStyle.None
        End Get
    End Property

    Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        ' The box resolves the prompt's own appearance, which is separate from the box appearance.
        Me.GroupByBox.ResolvePromptAppearance(appearance, requestedProps)
    End Sub

    Protected Overrides Sub PositionChildElements()
        Dim oldChildElementsColl As UIElementsCollection = Me.childElementsCollection
        Me.childElementsCollection = Nothing

        ' One DependentTextUIElement is reused across passes when one exists. It fills the whole
        ' inside-border area, and its provider is reset on every pass.
        Dim dtextElem As DependentTextUIElement = CType(UIElement.ExtractExistingElement(oldChildElementsColl, GetType(DependentTextUIElement), True), DependentTextUIElement)

        If dtextElem Is Nothing Then dtextElem = New DependentTextUIElement(Me, Me.promptProvider)
        dtextElem.InitProvider(Me.promptProvider)

        Dim rect As Rectangle = RectInsideBorders
        dtextElem.Rect = rect

        Me.ChildElements.Add(dtextElem)
    End Sub

    Public Overrides ReadOnly Property IsAccessibleElement() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property AccessibilityInstance() As System.Windows.Forms.AccessibleObject
        Get
            If Me.accessibleObject Is Nothing Then
                Me.accessibleObject = Me.GroupByBox.Layout.Grid.CreateAccessibilityInstance(Me)
            End If

            Return Me.accessibleObject
        End Get
    End Property
    Private accessibleObject As System.Windows.Forms.AccessibleObject

    Public Class GroupByPromptAccessibleObject
        Inherits UIElementAccessibleObject

        Public Sub New(ByVal element As GroupByBoxPromptUIElement)
            ' Exposed to accessibility clients as static text.
            MyBase.New(element, AccessibleRole.StaticText)
        End Sub

        Public Overrides Property Name() As String
            Get
                ' A name set through the base class wins. Otherwise the box's Prompt is returned
                ' with its mnemonic markers stripped.
                Dim tmp As String = MyBase.Name
                If Not Nothing Is tmp Then
                    Return tmp
                End If

                Return Utilities.StripMnemonics(DirectCast(Me.UIElement, GroupByBoxPromptUIElement).GroupByBox.Prompt)
            End Get
            Set(ByVal value As String)
                MyBase.Name = value
            End Set
        End Property
    End Class

    Private promptProvider As IUIElementTextProvider = Nothing
End Class
#End Region

#Region "GroupByButtonUIElement"
''' <summary>
''' UIElement for a GroupBy Button
''' </summary>
Public Class GroupByButtonUIElement
    Inherits UIElement

    ''' <summary>
    ''' Runs Initialize, so the definition must carry a column; definitions without one are given to
    ''' GroupByBandLabelUIElement instead.
    ''' </summary>
    Friend Sub New(ByVal parent As UIElement, ByVal buttonDef As GroupByBox.ButtonDefinition)
        MyBase.New(parent)
        Me.Initialize(buttonDef)
    End Sub

    ''' <summary>
    ''' May be called again on a reused element. It replaces the definition and makes the column's
    ''' header the primary context, which ContinueDescendantSearch compares against.
    ''' </summary>
    Friend Sub Initialize(ByVal buttonDef As GroupByBox.ButtonDefinition)
        Me.buttonDef = buttonDef

        Me.PrimaryContext = buttonDef.column.Header
    End Sub

    Public Overrides ReadOnly Property BorderStyle() As Infragistics.Win.UIElementBorderStyle
        Get
            ' Every button uses the border style resolved by the box.
            Return Me.GroupByBox.ButtonBorderStyleResolved
        End Get
    End Property

    Friend ReadOnly Property GroupByBox() As GroupByBox
        Get
            Return CType(Me.Parent.GetContext(GetType(GroupByBox), True), GroupByBox)
        End Get
    End Property

    Public Overrides Function GetContext(ByVal type As System.Type, ByVal recursive As Boolean) As Object
        ' A band request is answered from the column's band, or else from the definition's band.
        ' If both are Nothing it falls through to the base lookup.
        If GetType(UltraGridBand) Is type Then
            If Not Me.buttonDef.column Is Nothing Then
                Return Me.buttonDef.column.Band
            ElseIf Not Me.buttonDef.band Is Nothing Then
                Return Me.buttonDef.band
            End If
        End If

        ' Both HeaderBase and ColumnHeader requests return the column's header when there is a
        ' column.
        If GetType(HeaderBase) Is type AndAlso Not Me.buttonDef.column Is Nothing Then
            Return Me.buttonDef.column.Header
        End If

        If GetType(ColumnHeader) Is type AndAlso Not Me.buttonDef.column Is Nothing Then
            Return Me.buttonDef.column.Header
        End If

        Return MyBase.GetContext(type, recursive)
    End Function

    ''' <summary>
    ''' Prunes the descent when a context has the same type as this button's header but is a
    ''' different object, or is a band other than this button's band. A search for one header's
    ''' element therefore skips every other button.
    ''' </summary>
    Protected Overrides Function ContinueDescendantSearch(ByVal type As System.Type, ByVal contexts() As Object) As Boolean
        If Not contexts Is Nothing Then

            Dim pc As Object = Me.PrimaryContext
            Dim pcType As System.Type = If(pc Is Nothing, Nothing, pc.GetType())

            ' The band comes from the column when there is one, and otherwise from the definition
            ' itself.
            Dim band As UltraGridBand = If(Nothing Is Me.buttonDef.column, Me.buttonDef.band, Me.buttonDef.column.Band)

            Dim contextObj As Object
            For Each contextObj In contexts
                If Not contextObj Is Nothing Then
                    Dim contextObjType As System.Type = contextObj.GetType()

                    If pcType Is contextObjType AndAlso Not contextObj Is pc Then
                        Return False
                    End If

                    If Not band Is Nothing AndAlso TypeOf contextObj Is UltraGridBand AndAlso Not contextObj Is band Then
                        Return False
                    End If
                End If
            Next
        End If

        Return True
    End Function

    Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        ' The box resolves the button appearance for this definition; requestedProps is then
        ' narrowed before the base class sees it.
        Me.GroupByBox.ResolveGroupByButtonAppearance(appearance, requestedProps, Me.buttonDef)

        ' Reset the back color border props so that the border on the
        ' button by default does not get painted in the backcolor.
        ' 
        requestedProps = requestedProps And Not CType(&H3E00008L, AppearancePropFlags)
    End Sub

    Friend ReadOnly Property Header() As HeaderBase
        Get
            If Not Nothing Is Me.buttonDef.column Then
                Return buttonDef.column.Header
            End If

            Return Nothing
        End Get
    End Property

    Protected Overrides Sub PositionChildElements()
        ' Reuses the text, sort indicator and image children, then lays them out. The sort
        ' indicator is reserved at the right, the image goes inside the remaining text area, and
        ' the text is aligned vertically in what is left.
        Dim textElem As TextUIElement = Nothing
        ' Add a sort indicator child element.
        '
        Dim sortIndElem As SortIndicatorUIElement = Nothing
        Dim imageElem As ImageUIElement = Nothing
        If Not Nothing Is childElementsCollection Then
            textElem = CType(UIElement.ExtractExistingElement(childElementsCollection, GetType(TextUIElement), True), TextUIElement)

            ' Add a sort indicator child element.
            '
            sortIndElem = CType(UIElement.ExtractExistingElement(childElementsCollection, GetType(SortIndicatorUIElement), True), SortIndicatorUIElement)
            imageElem = CType(UIElement.ExtractExistingElement(childElementsCollection, GetType(ImageUIElement), True), ImageUIElement)
            childElementsCollection.Clear()
        End If

        Dim appearance As New AppearanceData
        ' A full appearance is resolved here so the image and its alignments can be read during
        ' layout. This is separate from what InitAppearance supplies for painting.
        Me.GroupByBox.ResolveGroupByButtonAppearance(appearance, CType(&H3FFFFFFFFL, AppearancePropFlags), buttonDef)

        If Nothing Is textElem Then
            textElem = New TextUIElement(Me, String.Empty)
        End If

        Dim rectInsideBorders As Rectangle = Me.RectInsideBorders

        ' Reserve some space for the sort indicator.
        '
        Dim textRectInsideBorders As Rectangle = rectInsideBorders
        Dim sortIndRect As Rectangle = rectInsideBorders
        Dim hasSortIndicator As Boolean = False
        ' A sort indicator is shown only when the inside width exceeds 40 and the header is
        ' sorted. For an inside rect at X 0 and width 100, the indicator sits at X 90 with width
        ' 9, and the text area shrinks to width 90.
        If rectInsideBorders.Width > 40 Then
            Select Case Me.Header.SortIndicator
                Case SortIndicator.Ascending, SortIndicator.Descending
                    hasSortIndicator = True
                    sortIndRect = rectInsideBorders
                    sortIndRect.X = rectInsideBorders.Right - 10
                    sortIndRect.Width = 9
                    textRectInsideBorders.Width = sortIndRect.Left - textRectInsideBorders.Left
            End Select
        End If

        ' Trims one pixel from each side, so a text area at X 0 and width 90 becomes X 1 and width
        ' 88.
        textRectInsideBorders.Inflate(-1, 0)

        Dim image As Image = Nothing
        Dim imageSize As Size = Size.Empty
        ' Returns the image and its displayed size through the ByRef arguments, using the text
        ' area height. When the image comes back Nothing, no image element is added.
        Me.GroupByBox.CalcDisplayedImageSize(appearance, textRectInsideBorders.Height, image, imageSize)

        If Not image Is Nothing Then
            If imageElem Is Nothing Then
                imageElem = New ImageUIElement(Me, image)
            Else
                imageElem.Image = image
            End If
            imageElem.Scaled = True

            ' Caps the image width at the text width minus 2. For example, a 30-pixel image in a
            ' 20-pixel area becomes 18 wide.
            If textRectInsideBorders.Width > 2 AndAlso imageSize.Width > textRectInsideBorders.Width - 2 Then
                imageSize.Width = textRectInsideBorders.Width - 2
            End If

            Dim rect As Rectangle = textRectInsideBorders
            rect.Width = imageSize.Width
            rect.Height = imageSize.Height

            DrawUtility.AdjustHAlign(appearance.ImageHAlign, rect, textRectInsideBorders)
            DrawUtility.AdjustVAlign(appearance.ImageVAlign, rect, textRectInsideBorders)

            ' An image flush with the top edge is nudged down one pixel, and one flush with the
            ' bottom edge is nudged up one pixel.
            If rect.Top = textRectInsideBorders.Top Then
                rect.Y += 1
            ElseIf rect.Bottom = textRectInsideBorders.Bottom Then
                rect.Y -= 1
            End If
            ' Right alignment moves the image 1 pixel left and narrows the text by image width +
            ' 1. Centered leaves the text area unchanged, so image and text overlap. Any other
            ' alignment moves the text past the image: text at X 1 and width 88 with a 16-pixel
            ' image becomes X 18 and width 71, and the image sits at X 2.
            Select Case appearance.ImageHAlign
                Case HAlign.Right
                    rect.X -= 1
                    textRectInsideBorders.Width -= rect.Width + 1
                Case HAlign.Center
                Case Else
                    rect.X += 1
                    textRectInsideBorders.Width -= rect.Width + 1
                    textRectInsideBorders.X += rect.Width + 1
            End Select

            imageElem.Rect = rect

            Me.ChildElements.Add(imageElem)
        End If

        Dim linesToCheck As Integer
        If Not Me.Header.IsGroup Then
            linesToCheck = Me.Header.Band.ColHeaderLines
        Else
            linesToCheck = Me.Header.Band.GroupHeaderLines
        End If

        ' Handle multi-line headers 
        Dim rectForOneLine As Rectangle = textRectInsideBorders
        If Not Me.Header Is Nothing Then
            If Not Me.Header.Band Is Nothing AndAlso Me.Header.Band.ColHeaderLines > 0 Then
                linesToCheck = Me.Header.Band.ColHeaderLines
            End If
            rectForOneLine.Intersect(textRectInsideBorders)
        End If

        ' The vertical placement uses rectForOneLine's height as the line height and the full text
        ' area as the space to align in.
        Dim cellAreaHeight As Integer = textRectInsideBorders.Height
        Dim oneLineHeight As Integer = rectForOneLine.Height

        Select Case appearance.TextVAlign
            Case VAlign.Bottom
                textRectInsideBorders.Height = oneLineHeight
                textRectInsideBorders.Y = textRectInsideBorders.Bottom - oneLineHeight
            Case VAlign.Top
                textRectInsideBorders.Height = oneLineHeight
            Case Else ' Default the same as Middle, don't need separate case-label for it.
                ' Middle and Default centre the line. A 20-pixel area with a 14-pixel line moves Y
                ' down 3; Top then equals the new Y, so the height becomes exactly the line
                ' height.
                textRectInsideBorders.Y += (cellAreaHeight - oneLineHeight) \ 2
                textRectInsideBorders.Height = textRectInsideBorders.Top + oneLineHeight - textRectInsideBorders.Y
        End Select

        ' The sort indicator takes the text's final vertical band, made one pixel shorter when
        ' shown.
        sortIndRect.Y = textRectInsideBorders.Top
        sortIndRect.Height = textRectInsideBorders.Height
        If hasSortIndicator Then
            sortIndRect.Height -= 1
            If sortIndElem Is Nothing Then
                ' Both the new and the reused indicator get the current direction from the
                ' header's SortIndicator.
                sortIndElem = New SortIndicatorUIElement(Me, Me.Header.SortIndicator = SortIndicator.Ascending)
            Else
                sortIndElem.InitAscending(Me.Header.SortIndicator = SortIndicator.Ascending)
            End If
            sortIndElem.Rect = sortIndRect
            Me.ChildElements.Add(sortIndElem)
        End If

        textElem.Rect = textRectInsideBorders
        ' The caption comes from the button definition, not from the header.
        textElem.Text = Me.buttonDef.Caption
        Me.ChildElements.Add(textElem)
    End Sub

    ''' <summary>
    ''' Losing capture cancels any pending drag start. An active drag is ended through the selection
    ''' manager with True here, while a normal mouse-up passes False.
    ''' </summary>
    Protected Overrides Sub OnCaptureAborted()
        Dim grid As UltraGrid = Nothing
        startDraggig = False
        If Not Me.Header Is Nothing AndAlso Not Me.Header.Band.Layout Is Nothing Then
            grid = TryCast(Me.Header.Band.Layout.Grid, UltraGrid)
        End If
        If Me.dragging AndAlso Not grid Is Nothing Then
            Me.dragging = False
            CType(grid, ISelectionManager).OnDragEnd(True)
        Else
            MyBase.OnCaptureAborted()
        End If
    End Sub

    Protected Overrides ReadOnly Property WantsMouseHoverNotification() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Shows the localized group-by tooltip through the grid's tooltip tool, but only when the grid
    ''' is an UltraGrid and this button has a caption.
    ''' </summary>
    Protected Overrides Sub OnMouseHover()

        Dim grid As UltraGrid = TryCast(Me.GroupByBox.Layout.Grid, UltraGrid)

        If grid Is Nothing Then Return

        Dim buttonCaption As String = Me.buttonDef.Caption

        If buttonCaption IsNot Nothing Then
            Dim tooltip As ToolTip = grid.TooltipTool

            If Not tooltip Is Nothing Then
                tooltip.SetMargin(1, 1, 1, 1)
                tooltip.ToolTipText = Infragistics.Shared.SR.GetString("GroupByButtonToolTip")
                tooltip.Show()
            End If
        End If
    End Sub

    ''' <summary>
    ''' startDraggig marks a press that may turn into a drag, and lastClickedPoint is the origin of
    ''' the distance test. dragging stays True from a successful drag start until mouse-up or
    ''' capture loss.
    ''' </summary>
    Private startDraggig As Boolean = False
    Private lastClickedPoint As Point = Point.Empty
    Private dragging As Boolean = False

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim point As New Point(e.X, e.Y)

        Dim grid As UltraGrid = Nothing
        If Not Me.Header Is Nothing AndAlso Not Me.Header.Band.Layout Is Nothing Then
            grid = TryCast(Me.Header.Band.Layout.Grid, UltraGrid)
        End If

        ' While dragging, each move lets the selection manager scroll horizontally if it reports
        ' it needs to, then updates the drag effect.
        If Not grid Is Nothing AndAlso Me.dragging Then

            Dim selectionManager As ISelectionManager = CType(grid, ISelectionManager)

            If selectionManager IsNot Nothing Then
                Dim dragAmount As Integer = 200

                If selectionManager.DoesDragNeedScrollHorizontal(point, dragAmount) Then
                    selectionManager.DoDragScrollHorizontal(dragAmount)
                End If
            End If

            CType(grid, UltraGrid).DragEffect.OnDragMove(point)
        ElseIf Me.startDraggig Then
            Dim xDiff As Integer = point.X - Me.lastClickedPoint.X
            Dim yDiff As Integer = point.Y - Me.lastClickedPoint.Y

            Dim minDiff As Integer = 4

            ' A drag begins only after the pointer is more than 4 pixels (straight-line distance)
            ' from lastClickedPoint. A move of 3 right and 3 down (about 4.24) qualifies; 2 and 3
            ' (about 3.61) does not.
            If Math.Sqrt(xDiff * xDiff + yDiff * yDiff) > minDiff Then
                Dim clickAction As HeaderClickAction = Me.Header.Band.HeaderClickActionResolved

                If Not grid Is Nothing Then
                    Dim started As Boolean = False

                    ' Only a column header can start the drag. If it doesn't start, the move falls
                    ' through to the base handler and the pending flag stays set.
                    If TypeOf Me.Header Is ColumnHeader Then
                        Dim columnHeader As ColumnHeader = CType(Me.Header, ColumnHeader)
                        started = columnHeader.StartDragNoSelection(True)
                    End If

                    If started Then
                        grid.DragEffect.OnDragMove(point)
                        Me.startDraggig = False
                        Me.dragging = True
                        ' Skips the base handler for the move that started the drag.
                        Return
                    End If
                End If
            End If
        End If

        MyBase.OnMouseMove(e)
    End Sub

    Protected Overrides Function OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean

        Dim grid As UltraGrid = Nothing
        Me.startDraggig = False
        If Not Me.Header Is Nothing AndAlso Not Me.Header.Band.Layout Is Nothing Then
            grid = TryCast(Me.Header.Band.Layout.Grid, UltraGrid)
        End If

        ' Finishing a drag consumes the mouse-up by returning True, so a drag released with the
        ' right button never triggers the column action.
        If Me.dragging AndAlso Not grid Is Nothing Then
            Me.dragging = False
            CType(grid, ISelectionManager).OnDragEnd(False)
            Return True
        End If

        ' Handle a right-click event on the group by button 
        If (Not Me.buttonDef.column Is Nothing) AndAlso (MouseButtons.Right = e.Button) Then

            Dim column As UltraGridColumn = Me.buttonDef.column
            ' Call the ClickGroupByButton method on the parent column
            column.ClickGroupByButton()
        End If

        Return MyBase.OnMouseUp(e)
    End Function

    Protected Overrides Sub OnMouseLeave()
        MyBase.OnMouseLeave()

        ' The tooltip is hidden only when the grid reports a tooltip tool, which is checked before
        ' TooltipTool is read.
        Dim grid As UltraGrid = TryCast(Me.GroupByBox.Layout.Grid, UltraGrid)

        If grid Is Nothing Then Return

        If grid.HasTooltipTool Then
            Dim tooltip As ToolTip = grid.TooltipTool
            ' Hides the tooltip when the mouse point is no longer over the button 
            If tooltip IsNot Nothing Then
                tooltip.Hide()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Set by Initialize. Supplies the caption, the column or band used for contexts, appearance
    ''' resolution and the default action.
    ''' </summary>
    Private buttonDef As GroupByBox.ButtonDefinition

    Public Overrides ReadOnly Property IsAccessibleElement() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property AccessibilityInstance() As System.Windows.Forms.AccessibleObject
        Get
            If Me.accessibleObject Is Nothing Then
                ' Built once through the header's band layout grid and cached in the field below.
                Me.accessibleObject = Me.Header.Band.Layout.Grid.CreateAccessibilityInstance(Me)
            End If

            Return Me.accessibleObject
        End Get
    End Property
    Private accessibleObject As System.Windows.Forms.AccessibleObject

    Public Class GroupByButtonAccessibleObject
        Inherits UIElementAccessibleObject

        Public Sub New(ByVal element As GroupByButtonUIElement)
            ' Exposed to accessibility clients as a push button.
            MyBase.New(element, AccessibleRole.PushButton)
        End Sub

        Private ReadOnly Property Button() As GroupByButtonUIElement
            Get
                Return TryCast(Me.UIElement, GroupByButtonUIElement)
            End Get
        End Property

        Private ReadOnly Property Band() As UltraGridBand
            Get
                Return Me.Button.Header.Band
            End Get
        End Property

        Private ReadOnly Property Header() As HeaderBase
            Get
                Return Me.Button.Header
            End Get
        End Property

        Public Overrides Property Name() As String
            Get
                Dim tmp As String = MyBase.Name
                If Not Nothing Is tmp Then
                    Return tmp
                End If

                ' Falls back to the header's caption with mnemonic markers stripped when no name
                ' has been set.
                Return Utilities.StripMnemonics(Me.Header.Caption)
            End Get
            Set(ByVal value As String)
                MyBase.Name = value
            End Set
        End Property

        Public Overrides ReadOnly Property DefaultAction() As String
            Get
                ' A disabled button reports no default action.
                If Not Me.UIElement.Enabled Then
                    Return Nothing
                End If

                Return Infragistics.Shared.SR.GetString("AccessibleActionPush")
            End Get
        End Property

        ''' <summary>
        ''' Performs the same column action as a right-click, only while the element is enabled and
        ''' the definition has a column.
        ''' </summary>
        Public Overrides Sub DoDefaultAction()
            If Me.UIElement.Enabled Then
                Dim column As UltraGridColumn = Me.Button.buttonDef.column
                If Not column Is Nothing Then
                    column.ClickGroupByButton()
                End If
            End If
        End Sub
    End Class
End Class
#End Region
