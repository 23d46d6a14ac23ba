' Shows a small borderless, non-selectable control that marks where a dragged item will land. The
' constructor creates it hidden inside the grid's form, or the grid's topmost parent if no form is
' found. Display offsets the given screen point by the arrow size, passes the bounds and
' orientation to Setup, then shows or moves the window. Move converts the point to the parent's
' client coordinates before placing it. Painting fills the clip area in red, and the background
' paint is skipped.
#Region "class DropGuideWnd"

Partial Friend Class DropGuideWnd
    Inherits System.Windows.Forms.Control

#Region "Constants"
    Private Const ARROW_HEIGHT As Int32 = 9
    Private Const ARROW_WIDTH As Int32 = 9
    Private Const TAIL_HEIGHT As Int32 = 3

    Private Const TAIL_OFFSET As Int32 = TAIL_HEIGHT

    ''' <summary>
    ''' 9 + 3 = 12 pixels; Display shifts the guide back by this amount along the axis of the
    ''' orientation.
    ''' </summary>
    Private Const TOTAL_ARROW_HEIGHT As Int32 = ARROW_HEIGHT + TAIL_HEIGHT
#End Region ' Constants

#Region "Private_Vars"

    Private grid As UltraGrid = Nothing
    Private guideBitmap As System.Drawing.Bitmap = Nothing
    Private regionSet As Boolean = False
    Private wasLastSetupHorizontalOrientation As Boolean = False

#End Region ' Private_Vars

#Region "Constructor"

    Friend Sub New(ByVal grid As UltraGrid)
        Me.grid = grid
        Me.guideBitmap = Nothing
        Me.regionSet = False

        Me.CreateDragWindow()

        Me.Width = 30
        Me.Height = 50
    End Sub

#End Region ' Constructor

#Region "Functions"

    Protected Function CreateDragWindow() As Boolean
        ' Returning early when the handle already exists keeps the control from being added to a
        ' parent a second time.
        If Me.Created Then
            Return True
        End If

        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.Selectable, False)
        Me.SetStyle(ControlStyles.StandardClick, False)

        Me.BackColor = SystemColors.WindowFrame

        Dim wnd As System.Windows.Forms.Control = Nothing
        Try
            ' Use FindForm instead of going on all parents.
            wnd = grid.FindForm()
        Catch
        End Try

        ' With no form found, walk up the parent chain so the guide is hosted by the outermost
        ' reachable container.
        If wnd Is Nothing Then
            wnd = grid
            Try
                While Not wnd.Parent Is Nothing
                    wnd = wnd.Parent
                End While
            Catch
            End Try
        End If

        wnd.Controls.Add(Me)
        ' Zero bounds and Visible = False keep the new window from appearing until Display
        ' positions it.
        Me.SetBounds(0, 0, 0, 0)
        Me.CreateControl()
        Me.BringToFront()

        Me.Visible = False

        Return True
    End Function

    Friend Function Reset() As Boolean
        Me.guideBitmap = Nothing

        Me.regionSet = False

        Return True
    End Function ' Reset

    Private Overloads Function Show(ByVal point As Point) As Boolean
        Me.Move(point, True)

        Me.Visible = True
        Me.Update()

        Return True
    End Function

    Private Shadows Function Move(ByVal point As Point) As Boolean
        Return Me.Move(point, True)
    End Function

    Private Shadows Function Move(ByVal point As Point, ByVal repaint As Boolean) As Boolean
        ' Convert the point from screen co-ordinates to client co-ordinates.
        '
        If Not Me.Parent Is Nothing Then
            ' Display works in screen coordinates while Location is parent-relative, so the point
            ' is converted first; with no parent it is used as given.
            point = Me.Parent.PointToClient(point)
        End If

        Me.Location = point

        If repaint Then
            Me.Invalidate()
            Me.Update()
        End If

        Return True
    End Function

    Friend Function Display(ByVal point As Point, ByVal itemBounds As Rectangle, ByVal orientationHorizontal As Boolean) As Boolean
        ' Example: point (100, 50) gives (88, 46) when horizontal and (96, 38) when vertical.
        Dim guideLocation As New Point(point.X, point.Y)

        If orientationHorizontal Then
            guideLocation.Y += -4
            guideLocation.X += -TOTAL_ARROW_HEIGHT
        Else
            guideLocation.Y += -TOTAL_ARROW_HEIGHT
            guideLocation.X += -4
        End If

        Me.Setup(itemBounds, orientationHorizontal)

        ' A guide that is already visible only needs moving; Show also sets Visible and forces an
        ' immediate paint.
        If Me.Visible Then
            Me.Move(guideLocation)
        Else
            Me.Show(guideLocation)
        End If

        Return True
    End Function

    Friend Sub SetBitmap(ByVal newBitmap As Bitmap, ByVal width As Int32, ByVal height As Int32)
        Me.guideBitmap = newBitmap
    End Sub

#End Region ' Functions

    ' Overrode OnPaintBackground and do nothing to prevent back ground from being painted.
    '
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        ' Do nothing
    End Sub

    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        ' Brushes.Red is a shared system brush, so it is not disposed here.
        Dim fillBrush As Brush = Brushes.Red
        If Not fillBrush Is Nothing Then pe.Graphics.FillRectangle(fillBrush, pe.ClipRectangle)
    End Sub

    Friend Function GetBitmap() As Bitmap
        Return Me.guideBitmap
    End Function ' GetBitmap

End Class

#End Region ' class DropGuideWnd
