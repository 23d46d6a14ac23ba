#Region "Imports"

Imports System.Security.Permissions
Imports Infragistics.Shared
Imports Infragistics.Win
Imports System.Diagnostics
Imports System.Data
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Infragistics.Win.Layout

#End Region

Public Class CardCaptionUIElement
    Inherits UIElement

    Sub New(ByVal parent As UIElement)
        MyBase.New(parent)
    End Sub

    Friend ReadOnly Property Row() As UltraGridRow
        Get
            Dim rowElem As RowUIElement = TryCast(Me.GetAncestor(GetType(RowUIElement)), RowUIElement)
            If Nothing IsNot rowElem Then
                Return rowElem.Row
            End If

            Return Nothing
        End Get
    End Property

#Region "InitAppearance"

    Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        ' NOTE: don't call the base implemenation which looks at the override 
        ' appearance and since the override appearance is not resolved in design mode

        If 0 <> (requestedProps And AppearancePropFlags.ForeColor) AndAlso Me.Row IsNot Nothing AndAlso _
            Me.Row.IsCardStyleCompressed AndAlso Me.Row.Layout.ThemesBeingUsed Then

            Dim isMouseOverRect As Boolean = False
            ' MousePosition is in screen coordinates and Rect is in grid client coordinates,
            ' so the point must be converted first. With no grid the pointer counts as outside
            ' the caption.
            Dim mousePoint = System.Windows.Forms.Control.MousePosition
            Dim grid As UltraGridBase = Me.Row.Layout.Grid

            If Nothing IsNot grid Then
                mousePoint = grid.PointToClient(mousePoint)
                If Me.Rect.Contains(mousePoint) Then
                    isMouseOverRect = True
                End If
            End If

            If Not Me.Row.Selected Then
                If Not isMouseOverRect Then
                    appearance.ForeColor = XPThemes.Explorer.GroupHeaderColor
                Else
                    appearance.ForeColor = XPThemes.Explorer.ActiveGroupHeaderColor
                End If
            Else
                If Not isMouseOverRect Then
                    appearance.ForeColor = XPThemes.Explorer.SpecialGroupHeaderColor
                Else
                    appearance.ForeColor = XPThemes.Explorer.ActiveSpecialGroupHeaderColor
                End If
            End If

            ' Clear the flag so we don't waste time.
            '
            requestedProps = requestedProps And (Not AppearancePropFlags.ForeColor)
        End If

        ' In the themed compressed case ForeColor has already been removed from
        ' requestedProps, so this context does not request it. The hot-tracked color set above
        ' therefore survives the band resolution.
        Dim context As New ResolveAppearanceContext(Me.GetType(), requestedProps)

        context.IsCard = True

        ' The active-row pass runs before the selected pass, and the plain pass runs last.
        ' Each state flag is reset straight after its pass, so the final call resolves the
        ' card caption without either state flag.
        If Me.Row.IsActiveRow Then
            context.IsActiveRow = True
            Me.Row.Band.ResolveAppearance(appearance, context)
            context.IsActiveRow = False
        End If

        If Me.Row.Selected Then
            context.IsSelected = True
            Me.Row.Band.ResolveAppearance(appearance, context)
            context.IsSelected = False
        End If

        Me.Row.Band.ResolveAppearance(appearance, context)

    End Sub 'InitAppearance

#End Region 'InitAppearance

#Region "Event Handling Methods"

    ' Double clicking the caption of a compressed card toggles its compressed state.
    '
    Protected Overrides Sub OnDoubleClick(ByVal adjustableArea As Boolean)
        If Not adjustableArea AndAlso Me.Row IsNot Nothing AndAlso Me.Row.IsCardStyleCompressed Then
            Me.Row.ToggleCardCompressedState(True)
            Return
        End If

        MyBase.OnDoubleClick(adjustableArea)
    End Sub

    ' The caption of a compressed card is hot tracked in themed scenarios.
    '
    Protected Overrides Sub OnMouseEnter()
        ' Dirtying the child elements forces the caption to re-resolve its appearance. The
        ' hot-tracked ForeColor depends on the pointer position at resolve time, so without
        ' this the color would not change on hover.
        If Me.Row.IsCardStyleCompressed AndAlso Me.Row.Layout.ThemesBeingUsed Then
            MyBase.DirtyChildElements()
        End If
    End Sub

    Protected Overrides Sub OnMouseLeave()
        If Me.Row.IsCardStyleCompressed AndAlso Me.Row.Layout.ThemesBeingUsed Then
            MyBase.DirtyChildElements()
        End If
    End Sub

#End Region 'Event Handling Methods

#Region "DrawTheme"
    Protected Overloads Overrides Function DrawTheme(ByRef drawParams As UIElementDrawParams) As Boolean
        ' XPTHEMES: Draw the 'Special Grouped' or the normal GroupBy Theme
        '
        If Me.Row.IsCardStyleCompressed Then
            Dim isCompress As Boolean = Me.Row.IsCardCompressed

            ' Selected rows get the special group header background. Returning False when the
            ' card is not compressed style leaves drawing to the non-themed path.
            Dim backType As XPThemes.ThemedExplorer.BackgroundType = If(Me.Row IsNot Nothing AndAlso Me.Row.Selected, XPThemes.ThemedExplorer.BackgroundType.SpecialGroupHeader, XPThemes.ThemedExplorer.BackgroundType.GroupHeader)

            Dim success As Boolean = XPThemes.Explorer.DrawBackground(backType, drawParams, Me.Rect, Me.ClipRect)

            Return success
        End If

        Return False
    End Function
#End Region ' DrawTheme

#Region "PositionChildElements"
    ''' <summary>
    ''' The expansion button takes its width from the right edge first, an image then takes its
    ''' share, and the caption gets whatever width remains. Existing child elements are reused
    ''' through ExtractExistingElement. Any that are not extracted are not added to the new
    ''' collection.
    ''' </summary>
    Protected Overrides Sub PositionChildElements()
        Debug.Assert(Not Me.childElementsCollection Is Nothing)

        ' get the card area rect to deduct the label width from it;
        ' call the InsideBorders because if there are borders/insets
        ' around the areas (caption, labels, etc) then those areas
        ' should still be drawn
        ' 
        Dim elementRect As Rectangle = Me.RectInsideBorders

        ' get the child elements collection and set the shared childElements
        ' reference to null so we wouldn't inadvertently work with it
        ' 

        Dim oldChildElements As UIElementsCollection = Me.ChildElements
        Me.childElementsCollection = Nothing


#Region "Surround Card Expansion UIElement"

        ' add the card expansion image element
        ' 
        If Me.Row.IsCardStyleCompressed Then
            Dim cardExpansionElement As CardExpansionUIElement
            cardExpansionElement = CType(UIElement.ExtractExistingElement(oldChildElements, GetType(CardExpansionUIElement), True), CardExpansionUIElement)

            If cardExpansionElement Is Nothing Then
                cardExpansionElement = New CardExpansionUIElement(Me)
            End If


            Dim cardExpansionRect As Rectangle = elementRect

            Dim buttonSize As Size = Me.Row.Band.GetIdealCompressedCardViewButtonSize()
            cardExpansionRect.Width = buttonSize.Width
            ' For example, with elementRect X=0, Width=200, Height=30 and a 16x16 button, the
            ' button gets X=184, Width=16, Y+7, Height=16, and the caption keeps Width=184.
            ' Integer division rounds an odd remainder toward the top.
            cardExpansionRect.X = elementRect.Right - cardExpansionRect.Width

            elementRect.Width -= cardExpansionRect.Width

            ' When the caption is not taller than the button, the button keeps the full
            ' caption height and is not centered.
            If cardExpansionRect.Height > buttonSize.Height Then
                cardExpansionRect.Y += (cardExpansionRect.Height - buttonSize.Height) \ 2
                cardExpansionRect.Height = buttonSize.Height
            End If

            cardExpansionElement.Rect = cardExpansionRect

            Me.ChildElements.Add(cardExpansionElement)
        End If

#End Region 'Surround Card Expansion UIElement

        ' Only image properties are requested here, so the themed ForeColor branch in
        ' InitAppearance is skipped during layout.
        Dim appData As AppearanceData = New AppearanceData
        Dim requestedAppearanceProps As AppearancePropFlags = AppearancePropFlags.Image Or AppearancePropFlags.ImageVAlign _
                                                            Or AppearancePropFlags.ImageHAlign

        Me.InitAppearance(appData, requestedAppearanceProps)

#Region "Add Image UIElement"

        If Not appData.Image Is Nothing Then
            Dim rowImage As Image = appData.GetImage(Me.Row.Layout.Grid.ImageList)

            If Not rowImage Is Nothing Then
                Dim imageElement As ImageUIElement
                imageElement = CType(UIElement.ExtractExistingElement(oldChildElements, GetType(ImageUIElement), True), ImageUIElement)

                If imageElement Is Nothing Then
                    imageElement = New ImageUIElement(Me, rowImage)
                Else
                    imageElement.Image = rowImage
                End If

                imageElement.Scaled = True

                ' get the size of the image element
                Dim imageSize As Size = rowImage.Size

                ' The image is scaled down to leave one pixel above and below, with the width
                ' scaled by the same ratio. For example, a 32x32 image in an inside height of
                ' 20 becomes 18x18. Fix truncates the width. Inside heights of 2 or less leave
                ' the image size unchanged.
                If Me.RectInsideBorders.Height > 2 Then
                    If imageSize.Height > Me.RectInsideBorders.Height - 2 Then
                        imageSize.Width = CInt(Fix(imageSize.Width * (CType(Me.RectInsideBorders.Height - 2, Double) / CType(imageSize.Height, Double))))
                        imageSize.Height = Me.RectInsideBorders.Height - 2
                    End If
                End If

                ' The width is clamped separately to leave one pixel on each side. This clamp
                ' does not rescale the height.
                If Me.RectInsideBorders.Width > 2 Then
                    If imageSize.Width > Me.RectInsideBorders.Width - 2 Then
                        imageSize.Width = Me.RectInsideBorders.Width - 2
                    End If
                End If

                Dim imageRect As Rectangle = Me.RectInsideBorders

                ' set the image element size
                imageRect.Width = imageSize.Width
                imageRect.Height = imageSize.Height

                DrawUtility.AdjustHAlign(appData.ImageHAlign, imageRect, Me.RectInsideBorders)
                DrawUtility.AdjustVAlign(appData.ImageVAlign, imageRect, Me.RectInsideBorders)

                ' An image aligned flush with the top or bottom edge is nudged one pixel
                ' inward.
                If imageRect.Top = Me.RectInsideBorders.Top Then
                    imageRect.Y += 1
                ElseIf imageRect.Bottom = Me.RectInsideBorders.Bottom Then
                    imageRect.Y -= 1
                End If

                imageElement.Rect = imageRect

                Me.ChildElements.Add(imageElement)

                ' Left and Default alignment take the image width plus one pixel from the left
                ' of the caption area. Right alignment takes it from the right. Other
                ' alignments leave the caption area unchanged.
                Select Case appData.ImageHAlign
                    Case Infragistics.Win.HAlign.Left, Infragistics.Win.HAlign.Default
                        imageRect.X += 1
                        elementRect.Width -= imageRect.Width + 1

                        ' adjust the remaining area for the next drawing area
                        elementRect.X += imageRect.Width + 1

                    Case Infragistics.Win.HAlign.Right
                        imageRect.X -= 1
                        elementRect.Width -= imageRect.Width + 1
                    Case Else
                        Infragistics.Win.Utilities.DebugFail("HAlign not supported!")
                End Select
            End If   ' if image exists
        End If   ' if we have image appearance

#End Region ' Add Image UIElement

#Region "Add Caption"

        Dim captionElement As TextUIElement

        captionElement = CType(UIElement.ExtractExistingElement(oldChildElements, GetType(TextUIElement), True), TextUIElement)
        If captionElement Is Nothing Then
            captionElement = New TextUIElement(Me, Me.Row.CardCaption)
        Else
            ' A reused caption element gets its alignments reset to Default along with the new
            ' text.
            captionElement.TextHAlign = Infragistics.Win.HAlign.Default
            captionElement.TextVAlign = Infragistics.Win.VAlign.Default
            captionElement.Text = Me.Row.CardCaption
        End If

        ' AndAlso keeps CardSettings from being read when HasCardSettings is False. Multiline
        ' text is used only when more than one caption line is set.
        captionElement.MultiLine = Me.Row.Band.HasCardSettings AndAlso Me.Row.Band.CardSettings.CaptionLines > 1

        captionElement.Rect = elementRect

        Me.ChildElements.Add(captionElement)

#End Region 'Add Caption

    End Sub

#End Region 'PositionChildElements

End Class

''' <summary>
''' This is the expand/collapse button in the caption of a compressed-style card. A left press
''' that is not in the adjustable area is recorded, and the next mouse up toggles the card.
''' </summary>
Public Class CardExpansionUIElement
    Inherits ImageUIElementBase

#Region "CardExpansionUIElement"

#Region "Private Fields"
    ''' <summary>
    ''' Zero means no left press is pending.
    ''' </summary>
    Private lastMouseDownButton As System.Windows.Forms.MouseButtons = CType(0, MouseButtons)

#End Region 'Private Fields

#Region "Constructor"
    Sub New(ByVal parent As UIElement)
        MyBase.New(parent)

        Me.CenterImage = True
    End Sub

#End Region 'Constructor

#Region "Properties"

#Region "Public Properties"
    Friend ReadOnly Property Row() As UltraGridRow
        Get
            Return CType(Me.GetContext(GetType(UltraGridRow), True), UltraGridRow)
        End Get
    End Property

#End Region 'Public Properties

#Region "Private Properties"
    ''' <summary>
    ''' This reads the current pointer position rather than an event argument, so it can be used
    ''' while painting. It is False when the element has no control.
    ''' </summary>
    Private ReadOnly Property IsMouseOver() As Boolean
        Get
            Dim mousePosition As Point = System.Windows.Forms.Control.MousePosition
            Dim ctrl As System.Windows.Forms.Control = Me.Control
            If Not ctrl Is Nothing Then
                mousePosition = ctrl.PointToClient(mousePosition)
                Return Me.Rect.Contains(mousePosition)
            End If

            Return False
        End Get

    End Property

#End Region 'Private Properties

#End Region ' Properties

#Region "Methods"

#Region "Initialization Methods"
    ''' <summary>
    ''' The hand cursor is used only when themes are in use and the pointer is over the button.
    ''' Otherwise the cursor request is left to the base.
    ''' </summary>
    Protected Overrides Sub InitAppearance(ByRef appData As AppearanceData, ByRef requestedProps As AppearancePropFlags)

        ' If cursor property is requested and no cursor property is set on the override appearance
        '
        If 0 <> (requestedProps And AppearancePropFlags.Cursor) Then
            Dim isThemed As Boolean = Me.Row IsNot Nothing AndAlso Me.Row.Layout.ThemesBeingUsed
            If isThemed AndAlso Me.IsMouseOver Then
                ' Return HAnd Cursor
                '
                appData.Cursor = Cursors.Hand
                ' clear the property so we don't waste time
                '
                requestedProps = requestedProps And Not AppearancePropFlags.Cursor
            End If
        End If

        MyBase.InitAppearance(appData, requestedProps)
    End Sub

#End Region 'Initialization Methods

#Region "Drawing Methods"

    Protected Overrides Function GetImageAttributes(ByRef drawParams As UIElementDrawParams) As System.Drawing.Imaging.ImageAttributes
        Dim attributes As ImageAttributes = New ImageAttributes
        attributes.ClearColorKey()

        ' Black becomes transparent and light gray takes the fore color,
        ' so the images also look right when themes are not used.
        '
        Dim backColor As New ColorMap()
        backColor.OldColor = Color.FromArgb(&H0, &H0, &H0)
        backColor.NewColor = Color.Transparent

        Dim textColor As New ColorMap()
        textColor.OldColor = Color.FromArgb(&HC0, &HC0, &HC0)
        ' Light gray pixels take the resolved ForeColor, so the glyph follows the appearance
        ' color.
        textColor.NewColor = drawParams.AppearanceData.ForeColor            ' just set the textColor to the ForeColor

        Dim remapTable() As ColorMap = {backColor, textColor}
        attributes.SetRemapTable(remapTable)

        Return attributes


    End Function

#End Region 'Drawing Methods

#Region "Event Handling Methods"

    ''' <summary>
    ''' A left press outside the adjustable area is consumed here and not passed to the base.
    ''' All other presses go to the base.
    ''' </summary>
    Protected Overrides Function OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs, ByVal adjustableArea As Boolean, ByRef captureMouseForElement As UIElement) As Boolean

        ' remember what the button state was the last time OnMouseDown()
        ' was called, this is helpful for the click logic (toggle button
        ' logic). A click in the adjustable area is left to the base.
        '
        If MouseButtons.Left = e.Button And Not adjustableArea Then
            Me.lastMouseDownButton = e.Button

            Return True
        End If

        Return MyBase.OnMouseDown(e, adjustableArea, captureMouseForElement)
    End Function

    ''' <summary>
    ''' The pending press is cleared before toggling, so a further mouse up without a new left
    ''' press falls through to the base.
    ''' </summary>
    Protected Overrides Function OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        ' expand/collapse the row if the mouse was released on the
        ' expansion image
        '
        If MouseButtons.Left = Me.lastMouseDownButton Then

            Me.lastMouseDownButton = CType(0, MouseButtons)

            Dim currentRow As UltraGridRow = Me.Row
            If Not currentRow Is Nothing Then
                currentRow.ToggleCardCompressedState(False)

                ' refresh the element, so the isMouseDown is redrawn correctly
                '
                Return True
            End If
        End If

        Return MyBase.OnMouseUp(e)
    End Function

    ' Double clicks on the expansion button are ignored.
    '
    Protected Overrides Sub OnDoubleClick(ByVal adjustableArea As Boolean)
    End Sub


#End Region 'Event Handling Methods

#Region "DrawTheme"
    ' XPTHEMES: Draw the image themed element
    ' If the mouse is moved over the image, then draw the hot button.
    '
    Protected Overrides Function DrawTheme(ByRef drawParams As UIElementDrawParams) As Boolean
        ' A compressed card shows ExpandDown and an expanded card shows ExpandUp. Selected
        ' rows use the Special variants, matching the caption's special group header
        ' background.
        Dim buttonState As XPThemes.ThemedExplorer.ExplorerButtonState

        Dim isCardCompressed As Boolean = Me.Row.IsCardCompressed

        Dim isSelected As Boolean = Me.Row.Selected

        Dim buttonType As XPThemes.ThemedExplorer.ExplorerButtonType
        If Not isSelected Then
            ' Here the normal button is being drawn.
            buttonType = If(isCardCompressed, XPThemes.ThemedExplorer.ExplorerButtonType.ExpandDown, XPThemes.ThemedExplorer.ExplorerButtonType.ExpandUp)
        Else
            ' When the card is selected use the special button.
            ' 
            buttonType = If(isCardCompressed, XPThemes.ThemedExplorer.ExplorerButtonType.SpecialExpandDown, XPThemes.ThemedExplorer.ExplorerButtonType.SpecialExpandUp)
        End If

        ' The Hot state depends on the live pointer position. The dirtying in OnMouseEnter and
        ' OnMouseLeave makes this redraw as the pointer moves.
        buttonState = If(IsMouseOver, XPThemes.ThemedExplorer.ExplorerButtonState.Hot, XPThemes.ThemedExplorer.ExplorerButtonState.Normal)


        Dim success As Boolean = _
            XPThemes.Explorer.DrawButton( _
            buttonType, _
            buttonState, _
            drawParams, Me.Rect, _
            Me.ClipRect)

        Return success
    End Function

#End Region ' DrawTheme

#Region "Hot Tracking Methods"

    ' Called when the mouse enters this element.
    ' The ExpandCollapse image is hot tracked in themed scenarios.
    '
    Protected Overrides Sub OnMouseEnter()
        MyBase.DirtyChildElements()
    End Sub

    ' Called when the mouse leaves this element.
    ' The ExpandCollapse image is hot tracked in themed scenarios.
    '
    Protected Overrides Sub OnMouseLeave()
        MyBase.DirtyChildElements()
    End Sub

#End Region 'Hot Tracking Methods

#End Region 'Methods

#End Region 'CardExpansionUIElement

#Region "Properties"

#Region "Public Properties"

#Region "Image Property"
    ''' <summary>
    ''' The image is derived only from the row's compressed state, so assigning it is rejected.
    ''' </summary>
    Public Overrides Property Image() As System.Drawing.Image
        Get
            Dim currentRow As UltraGridRow = Me.Row
            If currentRow.IsCardCompressed Then
                Return currentRow.Layout.CardExpansionImage
            Else
                Return currentRow.Layout.CardExpansionImageInverse
            End If
        End Get
        Set(ByVal Value As Image)
            Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LE_V2_NotSupportedException_305"))
        End Set
    End Property

#End Region 'Image Property

#Region "BorderStyle Property"

    ''' <summary>
    ''' The raised border appears only while hovered and is refreshed by the dirtying on enter
    ''' and leave.
    ''' </summary>
    Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle
        Get
            Return If(Me.IsMouseOver, UIElementBorderStyle.RaisedSoft, UIElementBorderStyle.None)
        End Get
    End Property

#End Region 'BorderStyle Property

#End Region 'Public Properties

#End Region 'Properties

End Class


''' <summary>
''' This area holds the field labels of a card, stacked vertically and aligned with the card's
''' cells. Its width can be dragged from the right border when label sizing is allowed.
''' </summary>
Public Class CardLabelAreaUIElement
    Inherits AdjustableUIElement

#Region "CardLabelAreaUIElement"

#Region "Methods"
    Sub New(ByVal parent As UIElement)
        MyBase.New(parent, True, False)
    End Sub

#Region "ApplyAdjustment"
    ''' <summary>
    ''' Applies the adjustment. Derived classes should override this method to do finishing touch
    ''' for the left/right or top/bottom adjustment.
    ''' </summary>
    ''' <param name="delta">The total delta in the mouse position.</param>
    ''' <remarks>
    ''' </remarks>
    Public Overrides Sub ApplyAdjustment(ByVal delta As Point)
        ' The new label width is the current width plus the horizontal drag. For example, a
        ' width of 100 dragged by +25 gives 125, and a negative delta shrinks it. No limit is
        ' applied here.
        Me.Band.CardSettings.LabelWidth = Me.Rect.Width + delta.X

        ' The whole control is relaid out, since the label width is a band setting shared by
        ' every card.
        Me.ControlElement.DirtyChildElements()
    End Sub

#End Region 'ApplyAdjustment

#End Region 'Methods

#Region "Layout Management"
    Protected Overrides ReadOnly Property ClipChildren() As Boolean
        Get
            Return True
        End Get
    End Property

#End Region ' Layout Management

#Region "Initialization Methods"
    Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        ' Labels resolve as header appearance of the band. Nothing is resolved when no card
        ' area ancestor exists.
        Dim context As New ResolveAppearanceContext(GetType(HeaderBase), requestedProps)
        If Not Band Is Nothing Then
            Band.ResolveAppearance(appearance, context)
        End If
    End Sub

#End Region

#Region "Event Handling Methods"

#Region "NotificationMethods"
    ' When an adjustment is started, take the active cell out of edit mode.
    '
    Protected Overrides Sub OnElementAdjustmentStart(ByVal isUpDownAdjustment As Boolean, ByVal initialUpDownAdjustmentPointInBottomBorder As Boolean, ByVal isLeftRightAdjustment As Boolean, ByVal initialLeftRightAdjustmentPointInRightBorder As Boolean)
        ' Any active cell leaves edit mode before the resize starts.
        If Not Me.CardAreaElement.Band.Layout.ActiveCell Is Nothing Then
            Me.CardAreaElement.Band.Layout.ActiveCell.ExitEditMode()
        End If
    End Sub
#End Region ' NotificationMethods

#End Region ' Event Handling Methods


#Region "Properties"

#Region "Public Properties"
    ''' <summary>
    ''' Label sizing is offered only outside row layout mode and only when AllowLabelSizing is
    ''' set.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportsLeftRightAdjustmentsFromRightBorder() As Boolean
        Get
            Dim currentBand As UltraGridBand = Me.Band

            If currentBand.UseRowLayoutResolved Then
                Return False
            Else
                If currentBand.CardSettings.AllowLabelSizing Then
                    Return True
                Else
                    Return False
                End If
            End If
        End Get

    End Property


#End Region ' Public Properties

#End Region ' Properties

#Region "Internal Properties"
    Friend ReadOnly Property CardAreaElement() As CardAreaUIElement
        Get
            Return TryCast(Me.GetAncestor(GetType(CardAreaUIElement)), CardAreaUIElement)
        End Get
    End Property

    Friend ReadOnly Property Band() As UltraGridBand
        Get
            Dim cae As CardAreaUIElement = Me.CardAreaElement
            If Not cae Is Nothing Then
                Return cae.Band
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' The owner sets this, and the border-overlap logic uses it to tell the first row of
    ''' labels in the card area from later ones.
    ''' </summary>
    Friend Property InFirstCardAreaRow() As Boolean
        Get
            Return Me.m_inFirstCardAreaRow
        End Get
        Set(ByVal Value As Boolean)
            Me.m_inFirstCardAreaRow = Value
        End Set
    End Property

    Private m_inFirstCardAreaRow As Boolean = False

    Friend ReadOnly Property RowElement() As RowUIElement
        Get
            Return TryCast(Me.GetAncestor(GetType(RowUIElement)), RowUIElement)
        End Get
    End Property

#End Region ' Internal Properties

#Region "Methods"

#Region "Public Methods"
    ''' <summary>
    ''' In row layout mode the labels are placed by the band's cached layout container.
    ''' Otherwise they are stacked top to bottom in header display order, with a group expanding
    ''' into its visible columns.
    ''' </summary>
    Protected Overrides Sub PositionChildElements()
        Dim layoutContainerLabelArea As UltraWinGrid.LayoutContainerCardLabelArea

        If Me.Band.UseRowLayoutResolved Then
            Dim currentBand As UltraGridBand = Me.Band
            Dim oldChildElements As UIElementsCollection = Me.childElementsCollection
            Me.childElementsCollection = Nothing

            layoutContainerLabelArea = currentBand.GetCachedLayoutContainerCardLabelArea()
            layoutContainerLabelArea.Initialize(currentBand, Me.Rect, Me, oldChildElements)

            currentBand.HeaderLayoutManager.LayoutContainer(layoutContainerLabelArea, Nothing)
        Else
            Dim header As HeaderBase
            Dim rectElement As Rectangle
            Dim oldElements As UIElementsCollection

            Dim scrollRegion As ColScrollRegion = CType( _
                Me.GetAncestor(GetType(RowColRegionIntersectionUIElement)), RowColRegionIntersectionUIElement).ColScrollRegion

            oldElements = Me.ChildElements   ' get the old elements collection
            Me.childElementsCollection = Nothing                            ' set it to null so the add doesn't clear it

            'obtain these properties only once since they are the same for all of the elements
            Dim overlapTopLabelBorder As Boolean = Me.Band.Layout.CanMergeAdjacentBorders(Me.Band.BorderStyleHeaderResolved)
            ' With a row element, the last label is the band's last displayable label for that
            ' row. Without one, the LastItem flags decide it.
            Dim lastCardLabel As HeaderBase = If(Me.RowElement Is Nothing, Nothing, Me.Band.GetLastDisplayableCardLabel(Me.RowElement.Row))

            Dim firstItem As Boolean = True

            ' Now position the labels.
            Dim cumulativeVerticalHeight As Integer = 0


            Dim orderedHeader As HeaderBase = Nothing
            Dim column As UltraGridColumn = Nothing

            For k As Integer = 0 To Me.Band.OrderedHeaders.Count - 1


                orderedHeader = Me.Band.OrderedHeaders(k)

                If Not orderedHeader Is Nothing AndAlso Not orderedHeader.Hidden Then

                    If orderedHeader.IsGroup Then
                        Dim groupColumns As GroupColumnsCollection = orderedHeader.Group.Columns

                        If Not groupColumns Is Nothing Then

                            For j As Integer = 0 To groupColumns.Count - 1

                                column = groupColumns(j)
                                header = column.Header

                                If Not column.Header.Hidden Then
                                    ' In variable height mode, a label whose cell is not shown
                                    ' in this card is skipped and takes no height, so the
                                    ' following labels move up. For example, with heights 20,
                                    ' 20 and 30 and the second one skipped, the labels start
                                    ' at 0 and 20.
                                    If Me.RowElement Is Nothing OrElse _
                                        Not Me.CardAreaElement.VariableHeight OrElse _
                                        column.ShouldCellValueBeDisplayedInCard(Me.RowElement.Row) Then

                                        rectElement = Me.RectInsideBorders
                                        ' Y is measured from Rect.Top while X and Width come
                                        ' from inside the borders. The overlap adjustment
                                        ' later moves the top edge by a pixel as needed.
                                        rectElement.Y = Me.Rect.Top + cumulativeVerticalHeight
                                        rectElement.Height = column.CardCellHeight

                                        ' increment the cumulactive vertical height of the card. in variable mode, each cell cat vary
                                        ' 
                                        cumulativeVerticalHeight += rectElement.Height

                                        ' A column inside a group is last only when it is the
                                        ' group's last column and the group is the last
                                        ' header.
                                        Me.AddLabelElementHelper(oldElements, rectElement, header, overlapTopLabelBorder, firstItem, If(lastCardLabel Is Nothing, column.LastItem AndAlso orderedHeader.LastItem, header.Equals(lastCardLabel)), False)

                                        firstItem = False
                                    End If
                                End If
                            Next j
                        End If

                    Else
                        ' the header represents a column
                        header = orderedHeader

                        If Me.RowElement Is Nothing OrElse _
                            Not Me.CardAreaElement.VariableHeight OrElse _
                            orderedHeader.Column.ShouldCellValueBeDisplayedInCard(Me.RowElement.Row) Then

                            rectElement = Me.RectInsideBorders
                            ' increment the vertical coordinate by the cumalivtive vertical height of the card; in variable
                            ' mode this height can vary
                            ' 
                            rectElement.Y = Me.Rect.Top + cumulativeVerticalHeight
                            ' set the height of the rect to the header's column's card cell height
                            rectElement.Height = orderedHeader.Column.CardCellHeight
                            cumulativeVerticalHeight += rectElement.Height

                            Me.AddLabelElementHelper(oldElements, rectElement, header, overlapTopLabelBorder, firstItem, If(lastCardLabel Is Nothing, orderedHeader.LastItem, orderedHeader.Equals(lastCardLabel)), False)
                            firstItem = False

                        End If
                    End If

                End If
            Next k ' iterate all the headers
        End If

    End Sub ' PositionChildElements

#End Region ' Public Methods

#Region "Internal Methods"
    ''' <summary>
    ''' In row layout mode the rect is used as given and the border-overlap adjustment is
    ''' skipped.
    ''' </summary>
    Friend Sub AddLabelElementHelper(ByVal oldElements As UIElementsCollection, ByVal rcElement As Rectangle, ByVal header As HeaderBase, ByVal overlapTopLabelBorder As Boolean, ByVal isFirstItem As Boolean, ByVal isLastItem As Boolean, ByVal rowLayoutMode As Boolean)
        Dim labelElement As CardLabelUIElement

        labelElement = CType(UIElement.ExtractExistingElement(oldElements, GetType(CardLabelUIElement), True), CardLabelUIElement)
        If labelElement Is Nothing Then
            labelElement = New CardLabelUIElement(Me)
        End If

        If Not rowLayoutMode Then
            Me.AdjustElementRectForBorderOverlap(rcElement, overlapTopLabelBorder, isFirstItem, isLastItem)
        End If

        labelElement.Rect = rcElement


        ' initialize the header on the card label element
        labelElement.InitializeHeader(header)


        Me.ChildElements.Add(labelElement)

    End Sub


#End Region ' Internal Methods

#End Region ' Methods

#Region "Private Methods"

    ''' <summary>
    ''' Grows the label rect by single pixels so that its border is drawn over a neighbouring
    ''' border (caption, previous label, card area or row) instead of beside it. Which growth
    ''' applies depends on the caption, the card style, which border styles can merge and the
    ''' card spacing. Each direction is adjusted at most once per call.
    ''' </summary>
    Private Sub AdjustElementRectForBorderOverlap(ByRef rcElement As Rectangle, ByVal overlapTopLabelBorder As Boolean, ByVal isFirstItem As Boolean, ByVal isLastItem As Boolean)
        Dim lastItem As Boolean = isLastItem

        Dim mergingBorders As Boolean = Me.Band.Layout.CanMergeAdjacentBorders(Me.Band.BorderStyleRowResolved)
        Dim cardAreaMergingBorders As Boolean = Me.Band.Layout.CanMergeAdjacentBorders(Me.Band.BorderStyleCardAreaResolved)
        Dim labelMergingBorders As Boolean = Me.Band.Layout.CanMergeAdjacentBorders(Me.Band.BorderStyleHeaderResolved)

        Dim showCardCaption As Boolean = Me.Band.CardSettings.ShowCaption
        Dim mergedLabelsStyle As Boolean = Me.Band.CardSettings.StyleResolved = CardStyle.MergedLabels
        Dim firstRowOfLabels As Boolean = Me.InFirstCardAreaRow
        Dim firstFixedLabel As Boolean = False
        Dim cardSpacingVertical As Integer = Me.Band.CardSpacingVertical
        Dim cardSpacingHorizontal As Integer = Me.Band.CardSpacingHorizontal

        ' The vertical top-edge adjustments apply only when header borders can merge. The
        ' last-item and left-edge adjustments below run regardless of this flag.
        If overlapTopLabelBorder Then
            ' the labels are laid out in single row and the row overlaps the card caption else where 
            ' (card caption could be embedded in the border of the first row of labels or above the labels if the card caption is disabled)
            '
            If mergedLabelsStyle AndAlso Not showCardCaption AndAlso Not cardAreaMergingBorders AndAlso mergingBorders Then

                ' merged labels overlap the bottom border with the row's border
                '
                rcElement.Height += 1

            ElseIf mergedLabelsStyle AndAlso Not showCardCaption AndAlso cardAreaMergingBorders AndAlso mergingBorders AndAlso cardSpacingVertical <> 0 Then

                rcElement.Height += 1

            ElseIf Not mergedLabelsStyle AndAlso Not showCardCaption AndAlso mergingBorders Then

                ' row overlaps some other element
                ' 
                rcElement.Y -= 1
                rcElement.Height += 1

            ElseIf isFirstItem AndAlso firstRowOfLabels AndAlso Not showCardCaption AndAlso cardAreaMergingBorders AndAlso Not mergingBorders AndAlso cardSpacingVertical <> 0 Then

                ' do nothing as there are no overlaps
                '

            ElseIf isFirstItem AndAlso Not firstRowOfLabels AndAlso Not showCardCaption AndAlso cardAreaMergingBorders AndAlso mergedLabelsStyle AndAlso cardSpacingVertical = 0 Then

                ' row overlaps some other element
                ' 
                rcElement.Y -= 1
                rcElement.Height += 1
            Else

                ' When the card area merges borders, the label overlaps the card area border
                ' unless it is the first label below the top of the card area.
                '
                If Not showCardCaption AndAlso cardAreaMergingBorders AndAlso (Not isFirstItem OrElse firstRowOfLabels) Then

                    ' row overlaps some other element
                    ' 
                    rcElement.Y -= 1
                    ' Y -= 1 with Height += 1 keeps the bottom edge fixed and extends the rect
                    ' one pixel upward onto the border above. For example, Y=40 and Height=20
                    ' become Y=39 and Height=21, and the bottom stays at 60.
                    rcElement.Height += 1

                    ' Only adjust for a double border when all the necessary conditions are True  
                ElseIf Not isFirstItem AndAlso Not firstRowOfLabels AndAlso Not showCardCaption AndAlso labelMergingBorders Then

                    ' row overlaps some other element
                    ' 
                    rcElement.Y -= 1
                    rcElement.Height += 1

                ElseIf Not firstRowOfLabels AndAlso mergedLabelsStyle AndAlso Not showCardCaption AndAlso Not cardAreaMergingBorders AndAlso cardSpacingVertical = 0 Then
                    rcElement.Y -= 1
                    rcElement.Height += 1

                ElseIf Not firstRowOfLabels AndAlso Not mergedLabelsStyle AndAlso Not showCardCaption AndAlso Not mergingBorders AndAlso cardSpacingVertical = 0 Then
                    rcElement.Y -= 1
                    rcElement.Height += 1

                ElseIf Not isFirstItem Then
                    rcElement.Y -= 1
                    rcElement.Height += 1

                    ' When the card caption is disabled, the first label also needs an overlap when 
                    ' multiple-CardAreas per card is used to display the cards. This overlap is done 
                    ' above when the first caption is in the border of the card area.
                    '
                ElseIf isFirstItem AndAlso Not showCardCaption AndAlso labelMergingBorders AndAlso Not mergingBorders AndAlso Not cardAreaMergingBorders AndAlso firstRowOfLabels AndAlso cardSpacingVertical = 0 AndAlso Me.Band.HeaderVisible Then
                    rcElement.Y -= 1
                    rcElement.Height += 1

                Else

                    ' since the header is going to be drawn using the padding border color of the band which
                    ' is not overlapping a previous card label border, there is no need to adjust
                    ' the drawing rect
                    '
                End If
            End If
        End If

        ' The last label grows one pixel downward so its bottom border coincides with the
        ' bottom border of the label area or card area. This applies only when row borders
        ' merge.
        If lastItem Then
            ' overlap the bottom border of the last card label with the label area bottom border
            ' 
            If Not mergedLabelsStyle AndAlso labelMergingBorders AndAlso mergingBorders Then
                rcElement.Height += 1

            ElseIf mergedLabelsStyle AndAlso mergingBorders Then

                ' overlap the bottom border of CardLabelUIElement with the bottom border of CardAreaUIElement
                ' 

                rcElement.Height += 1

            End If
        End If


        ' X -= 1 with Width += 1 moves the left edge one pixel left and keeps the right edge
        ' fixed. The two branches are exclusive, so the left edge shifts by at most one pixel.
        If Not mergedLabelsStyle AndAlso labelMergingBorders AndAlso mergingBorders Then
            ' since labels merge borders with the column header element, adjust 
            ' this element accordingly
            ' 
            rcElement.X -= 1
            rcElement.Width += 1

        ElseIf Not mergedLabelsStyle AndAlso labelMergingBorders AndAlso cardAreaMergingBorders AndAlso cardSpacingHorizontal = 0 Then
            rcElement.X -= 1
            rcElement.Width += 1
        End If

    End Sub

#End Region ' Private Methods

#End Region ' CardLabelAreaUIElement

End Class
