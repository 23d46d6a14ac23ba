Imports Infragistics.Win

#Region "SortIndicatorUIElement class"

''' <summary>
''' A UIElement derived class used to display sort indicators.
''' </summary>
Public Class SortIndicatorUIElement
    Inherits UIElement

    ''' <summary>
    ''' True draws the upward arrow and False the downward one.
    ''' </summary>
    Private ascending As Boolean


#Region "Constructors"

    ''' <summary>
    ''' Creates an instance of SortIndicatorUIElement.
    ''' </summary>
    ''' <param name="parent">Typically the header UIElement or the border element for the header. 
    ''' This element's parent must be a ColumnHeaderUIElement.</param>
    ''' <param name="ascending">True if the sort indicator points up and false if it points down.</param>
    Public Sub New(ByVal parent As UIElement, ByVal ascending As Boolean)
        MyBase.New(parent)
        Me.ascending = ascending
    End Sub

    ''' <summary>
    ''' Lets an existing element change direction. Nothing is invalidated here, so the new
    ''' direction appears at the next paint.
    ''' </summary>
    Friend Sub InitAscending(ByVal ascending As Boolean)
        Me.ascending = ascending
    End Sub


#End Region

#Region "Overrides"

#Region "DrawBorders"

    ''' <summary>
    ''' Draws the borders of the element.
    ''' </summary>
    ''' <param name="drawParams">Contains the information needed to paint the element.</param>
    Protected Overrides Sub DrawBorders(ByRef drawParams As UIElementDrawParams)
        '*** Do nothing ***
    End Sub

#End Region

#Region "DrawFocus"


    ''' <summary>
    ''' Draws the elements focus rectangle.
    ''' </summary>
    ''' <param name="drawParams">Contains the information needed to paint the element.</param>
    Protected Overrides Sub DrawFocus(ByRef drawParams As UIElementDrawParams)
        '*** Do nothing ***
    End Sub

#End Region

#Region "DrawBackColor"

    ''' <summary>
    ''' Draws the backcolor of the element.
    ''' </summary>
    ''' <param name="drawParams">Contains the information needed to paint the element.</param>
    ''' <remarks>
    ''' This element draws no background.
    ''' </remarks>
    Protected Overrides Sub DrawBackColor(ByRef drawParams As UIElementDrawParams)
        '*** Do nothing ***
    End Sub

#End Region

#Region "DrawImageBackground"

    ''' <summary>
    ''' Draws the backcolor, appearance image or picture of the element.
    ''' </summary>
    ''' <param name="drawParams">Contains the information needed to paint the element.</param>
    ''' <remarks>
    ''' <p class="body">This element draws no background image.</p>
    ''' </remarks>
    Protected Overrides Sub DrawImageBackground(ByRef drawParams As UIElementDrawParams)
        '*** Do nothing ***
    End Sub

#End Region


#Region "DrawForeground"

    ''' <summary>
    ''' Draws the element
    ''' </summary>
    ''' <param name="drawParams">Contains the information needed to draw the element.</param>
    ''' <remarks>
    ''' <p class="body">
    ''' This method is invoked on all elements deriving from UIElement to get elements 
    ''' to draw themselves on the screen. As a performance consideration, this method
    ''' should mainly be invoked only on elements that intersect the clipping region.
    ''' </p>
    ''' </remarks>
    Protected Overrides Sub DrawForeground(ByRef drawParams As UIElementDrawParams)
        ' Centers the 8x8 indicator box in the element. Example: rect (100,50) sized 20x16
        ' gives top = 50 + (16-8)\2 = 54 and left = 100 + (20-8)\2 = 106. A rect smaller than
        ' 8 gives a negative margin, and the arrow overhangs the element.
        Dim rect As Rectangle = Me.rectValue

        Dim top As Integer = rect.Top + (rect.Height - SortIndicatorUIElement.SORTIND_HEIGHT) \ 2
        Dim left As Integer = rect.Left + (rect.Width - SortIndicatorUIElement.SORTIND_WIDTH) \ 2

        Dim points As Point() = Nothing
        Dim altPoints As Point() = Nothing

        ' These arrays are built anew on every call because the loops below shift them in
        ' place. Sharing them between calls would pile up offsets on every paint.
        Dim desUpPoints As Point() = New Point() { _
            New Point(0, 5), _
            New Point(1, 5), _
            New Point(1, 3), _
            New Point(2, 3), _
            New Point(2, 1), _
            New Point(3, 1), _
            New Point(3, 0), _
            New Point(3, 1) _
        }

        Dim desDownPoints As Point() = New Point() { _
            New Point(7, 0), _
            New Point(0, 0), _
            New Point(0, 1), _
            New Point(1, 1), _
            New Point(1, 3), _
            New Point(2, 3), _
            New Point(2, 5), _
            New Point(3, 5), _
            New Point(3, 6), _
            New Point(3, 5) _
        }

        ' The arrow is drawn in two tones. The dark tables trace the left side (x 0 to 3) and
        ' the light tables the right side (x 4 to 7), all inside the 0..7 box used for
        ' centering.
        Dim desAltUpPoints As Point() = New Point() { _
            New Point(0, 6), _
            New Point(7, 6), _
            New Point(7, 5), _
            New Point(6, 5), _
            New Point(6, 3), _
            New Point(5, 3), _
            New Point(5, 1), _
            New Point(4, 1), _
            New Point(4, 0), _
            New Point(4, 1) _
        }

        Dim desAltDownPoints As Point() = New Point() { _
            New Point(4, 6), _
            New Point(4, 5), _
            New Point(5, 5), _
            New Point(5, 3), _
            New Point(6, 3), _
            New Point(6, 1), _
            New Point(7, 1), _
            New Point(6, 1) _
        }


        If ascending Then
            points = desUpPoints
            altPoints = desAltUpPoints
        Else
            points = desDownPoints
            altPoints = desAltDownPoints
        End If

        For i As Integer = 0 To points.Length - 1
            points(i).X += left
            points(i).Y += top
        Next

        For i As Integer = 0 To altPoints.Length - 1
            altPoints(i).X += left
            altPoints(i).Y += top
        Next

        ' Pens come from the draw cache and are not disposed here. The light outline is drawn
        ' second, so it sits on top wherever the two overlap.
        Dim drawPen As Pen = drawParams.GetPen(DrawCache.PenType.Solid, SystemColors.ControlDark)
        drawParams.Graphics.DrawLines(drawPen, points)

        drawPen = drawParams.GetPen(DrawCache.PenType.Solid, SystemColors.ControlLightLight)
        drawParams.Graphics.DrawLines(drawPen, altPoints)
    End Sub

#End Region


#End Region

    ''' <summary>
    ''' The centering math uses these sizes, but the point tables are fixed to an 8x8 box.
    ''' Changing one without the other puts the arrow off center.
    ''' </summary>
    Friend Shared SORTIND_HEIGHT As Integer = 8
    Friend Shared SORTIND_WIDTH As Integer = 8

End Class

#End Region
