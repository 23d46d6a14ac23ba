''' <summary>
''' Represents the grid's caption area element.
''' </summary>
Public Class CaptionAreaUIElement
    Inherits HeaderUIElementBase

#Region "Constructor"
    Public Sub New(ByVal parent As UIElement)
        MyBase.New(parent, False, False)
    End Sub
#End Region 'Constructor

#Region "Base Overrides"

#Region "PositionChildElements"
    ''' <summary>
    ''' Reuses existing text and image elements instead of recreating them on each layout. The
    ''' text element is added last and fills the space the image leaves.
    ''' </summary>
    Protected Overrides Sub PositionChildElements()
        ' save a reference to the existing text element
        Dim textElement As TextUIElement = Nothing
        Dim imageElement As ImageUIElement = Nothing

        If Not Me.childElementsCollection Is Nothing Then
            textElement = DirectCast(UIElement.ExtractExistingElement(Me.childElementsCollection, GetType(TextUIElement), True), TextUIElement)
            imageElement = DirectCast(UIElement.ExtractExistingElement(Me.childElementsCollection, GetType(ImageUIElement), True), ImageUIElement)

            'Clear the child elements collection
            Me.childElementsCollection.Clear()
        End If

        ' If we don't have an existing text element then create one
        If textElement Is Nothing Then
            textElement = New TextUIElement(Me, Me.Control.Text)
        Else ' update the text of the existing text element
            textElement.Text = Me.Control.Text
        End If

        ' Get the rect inside the borders	
        Dim availRect As Rectangle = Me.RectInsideBorders

        ' inflate a tad
        availRect.Inflate(-1, 0)

        ' Initialize the header appearance to get the graphic image
        Dim appearance As New AppearanceData()
        Dim requestedProps As AppearancePropFlags = CType(496L, AppearancePropFlags)
        Me.InitAppearance(appearance, requestedProps)

        ' Handle a graphic image
        If Not appearance.Image Is Nothing Then
            ' Get the image
            Dim image As Image = appearance.GetImage(CType(Me.Control, UltraGridBase).ImageList)

            If Not image Is Nothing Then
                ' create an image element if one doesn't exist yet
                If imageElement Is Nothing Then
                    imageElement = New ImageUIElement(Me, image)
                Else
                    imageElement.Image = image
                End If

                ' turn on image scaling by default
                imageElement.Scaled = True

                Dim imageSize As Size = image.Size

                ' if scaled to fit, scale the image down to fit
                If availRect.Height > 2 AndAlso imageSize.Height > availRect.Height - 2 Then
                    ' The width is scaled by the same ratio, keeping the aspect. Example: a
                    ' 32x32 image with availRect height 18 becomes 16x16 (32 * 16 / 32).
                    imageSize.Width = CInt(Fix(imageSize.Width * (CType((availRect.Height - 2), Double) / CType(imageSize.Height, Double))))
                    imageSize.Height = availRect.Height - 2
                End If

                ' This clamp changes only the width, so a very wide image loses its aspect.
                If availRect.Width > 2 AndAlso imageSize.Width > availRect.Width - 2 Then
                    imageSize.Width = (availRect.Width - 2)
                End If

                ' determine the rect of the image
                Dim imageElementRect As Rectangle = availRect
                imageElementRect.Width = imageSize.Width
                imageElementRect.Height = imageSize.Height

                DrawUtility.AdjustHAlign(appearance.ImageHAlign, imageElementRect, availRect)
                DrawUtility.AdjustVAlign(appearance.ImageVAlign, imageElementRect, availRect)

                ' offset the image vertically so the image doesn't
                ' overlap the borders
                '
                If imageElementRect.Top = availRect.Top Then
                    imageElementRect.Y = imageElementRect.Y + 1
                ElseIf imageElementRect.Bottom = availRect.Bottom Then
                    imageElementRect.Y = imageElementRect.Y - 1
                End If

                ' adjust the availRect
                Select Case appearance.ImageHAlign
                    Case Infragistics.Win.HAlign.Right
                        ' inflate both ends of the image rect for
                        ' a margin 
                        imageElementRect.X = imageElementRect.X - 1

                        ' For a right-aligned image, the text keeps its left edge and loses
                        ' the image width plus a 1 pixel gap.
                        availRect.Width = availRect.Width - (imageElementRect.Width + 1)

                    ' For a centered image the text rect is not reduced, so text and image
                    ' share the area.
                    Case Infragistics.Win.HAlign.Center
                        'handled above in the AdjustHAlign call

                    Case Else
                        ' inflate both ends of the image rect for
                        ' a margin 
                        '
                        imageElementRect.X = imageElementRect.X + 1

                        ' Example: an image 16 wide with availRect.X 10 sits at 11, and the
                        ' text starts at 27 with 17 less width.
                        availRect.Width = availRect.Width - (imageElementRect.Width + 1)
                        availRect.X = availRect.X + imageElementRect.Width + 1
                End Select

                imageElement.Rect = imageElementRect

                ' add the element to the child elements collection
                Me.ChildElements.Add(imageElement)
            End If
        End If

        ' set the rect
        textElement.Rect = availRect

        ' add the element to the child elements collection
        Me.ChildElements.Add(textElement)

    End Sub
#End Region

#Region "InitAppearance"
    Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        Dim context As New ResolveAppearanceContext(GetType(UltraGridLayout), requestedProps)

        context.IsCaption = True

        CType(Me.Control, UltraGridBase).DisplayLayout.ResolveAppearance(appearance, context)
    End Sub
#End Region 'InitAppearance

#Region "BorderStyle"
    Public Overrides ReadOnly Property BorderStyle() As Infragistics.Win.UIElementBorderStyle
        Get
            Return CType(Me.Control, UltraGridBase).DisplayLayout.BorderStyleCaptionResolved
        End Get
    End Property
#End Region 'BorderStyle

#Region "BorderSides"
    Public Overrides ReadOnly Property BorderSides() As System.Windows.Forms.Border3DSide
        Get
            Return Border3DSide.Left Or Border3DSide.Top Or Border3DSide.Right Or Border3DSide.Bottom Or Border3DSide.Middle
        End Get
    End Property
#End Region 'BorderSides

#Region "IsAccessibleElement"
    Public Overrides ReadOnly Property IsAccessibleElement() As Boolean
        Get
            Return True
        End Get
    End Property
#End Region 'IsAccessibleElement

#Region "AccessibilityInstance"
    Private accessibilityObject As System.Windows.Forms.AccessibleObject

    ''' <summary>
    ''' Created once, on first request. While no grid ancestor is found it stays Nothing and the
    ''' lookup repeats on the next call.
    ''' </summary>
    Public Overrides ReadOnly Property AccessibilityInstance() As System.Windows.Forms.AccessibleObject
        Get
            If Me.accessibilityObject Is Nothing Then
                Dim gridElement As UltraGridUIElement = TryCast(GetAncestor(GetType(UltraGridUIElement)), UltraGridUIElement)

                If Not gridElement Is Nothing Then

                    Dim grid As UltraGridBase = gridElement.Grid

                    If Not grid Is Nothing Then
                        Me.accessibilityObject = grid.CreateAccessibilityInstance(Me)
                    End If
                End If
            End If
            Return Me.accessibilityObject
        End Get
    End Property
#End Region 'AccessibilityInstance

#Region "CaptionAreaAccessibleObject Subclass"
    Public Class CaptionAreaAccessibleObject
        Inherits UIElementAccessibleObject

        Public Sub New(ByVal captionElement As CaptionAreaUIElement)
            ' Reported to accessibility clients as a title bar.
            MyBase.New(captionElement, System.Windows.Forms.AccessibleRole.TitleBar, Infragistics.Shared.SR.GetString("AccessibleName_Caption"))
        End Sub

        Public Overrides ReadOnly Property State() As System.Windows.Forms.AccessibleStates
            Get
                Dim states As System.Windows.Forms.AccessibleStates = MyBase.State

                ' Always read-only to accessibility clients, and the Value setter ignores
                ' writes.
                states = states Or System.Windows.Forms.AccessibleStates.[ReadOnly]

                Return states
            End Get
        End Property

        Public Overrides Property Value() As String
            Get
                Return Me.Grid.Text
            End Get
            Set(ByVal Value As String)
                'We do not want the value to be set from Accessibility
            End Set
        End Property

        Public ReadOnly Property Grid() As UltraGridBase
            Get
                ' Returns Nothing when the element is not under a grid element.
                Dim gridElement As UltraGridUIElement = TryCast(Me.UIElement.GetAncestor(GetType(UltraGridUIElement)), UltraGridUIElement)

                If Not gridElement Is Nothing Then
                    Return gridElement.Grid
                End If
                Return Nothing
            End Get
        End Property

    End Class
#End Region 'CaptionAreaAccessibleObject Subclass

#End Region 'Base Overrides

End Class
