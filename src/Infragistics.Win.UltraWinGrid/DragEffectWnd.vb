Imports System.Drawing
Imports System.Windows.Forms

#Region " DragEffectWnd Class "

''' <summary>
''' Child control on the grid's form, or its topmost parent, that shows the drag bitmap with the
''' cursor at its bottom centre. It stays hidden until Show.
''' </summary>
Friend class DragEffectWnd

Inherits System.Windows.Forms.Control


#Region " Private Variables "

Private grid As UltraGrid = Nothing
private m_bitmap As System.Drawing.Bitmap = Nothing

#End Region 

#Region " Constructor "

Friend Sub New( ByVal grid As UltraGrid )
Me.grid = grid

Me.m_bitmap = Nothing

' Create the drag window that we'll use to display our
' custom drag effect. It will be hidden initially.
'
Me.CreateDragWindow()
End Sub

#End Region ' Constructor

#Region " Methods "


''' <summary>
''' The window owns the bitmaps passed to it, so Reset disposes the current one and shrinks
''' the window to zero size.
''' </summary>
Friend Function Reset() As Boolean
If Not Me.m_bitmap Is Nothing Then
Me.m_bitmap.Dispose()
End If

Me.m_bitmap = Nothing
Me.Width = 0
Me.Height = 0

Return True
End Function

Friend Overloads Function Show( ByVal point As Point ) As Boolean
Dim adjustedPoint As Point = Me.AdjustDisplayPoint( point )

' Now update the effect window location
'
Me.SetBounds( adjustedPoint.X, adjustedPoint.Y, Me.Width, Me.Height )

' Bring it to the top so that it occludes all other windows
'
Me.BringToFront()

' Set its visibility flag
'
Me.Visible = True

return true
End Function

''' <summary>
''' point is in screen coordinates.
''' </summary>
Friend Shadows Function Move( ByVal point As Point ) As Boolean
Return Move( point, True )
End Function

Friend Shadows Function Move( ByVal point As Point, ByVal repaint As Boolean ) As Boolean
If Not Me.Parent Is Nothing Then
point = Me.Parent.PointToClient( point )
End If

Dim adjustedPoint As Point = Me.AdjustDisplayPoint( point )

' Now update the effect window location
'
Me.Location = adjustedPoint

If repaint Then
Me.Invalidate()
Me.Update()
End If

return true
End Function

''' <summary>
''' Takes ownership of newBitmap, so callers must not dispose it. The next SetBitmap or
''' Reset disposes it. width and height set the window size, not the bitmap size.
''' </summary>
Friend Sub SetBitmap( ByVal newBitmap As Bitmap, ByVal width As Integer, ByVal height As Integer, ByVal windowRegion As Region )
        If Not Me.m_bitmap Is Nothing Then
            Me.m_bitmap.Dispose()
        End If

Me.m_bitmap = newBitmap

Me.Width = width
Me.Height = height
Me.Region = windowRegion

Me.Invalidate()
End Sub

''' <summary>
''' Skipping the background paint keeps BackColor from flashing under the bitmap.
''' </summary>
Protected Overrides Sub OnPaintBackground( ByVal e As PaintEventArgs )
' We don't want to do anything here (DO NOT CALL BASE CLASS VERSION)
End Sub

Protected Overrides Sub OnPaint( ByVal pe As PaintEventArgs )
If Not Me.m_bitmap Is Nothing Then
pe.Graphics.DrawImageUnscaled( Me.m_bitmap, 0, 0 )
Else
' If we don't have a bitmap then draw something
'
ControlPaint.DrawBorder3D( pe.Graphics, Me.ClientRectangle, Border3DStyle.Sunken, Border3DSide.All )
End If
End Sub

Protected Function CreateDragWindow() As Boolean
If Me.Created Then
Return True
End If

' prevents activation changes in the title bar.
'
Me.SetStyle( ControlStyles.DoubleBuffer, True )
Me.SetStyle( ControlStyles.Selectable, False )
Me.SetStyle( ControlStyles.StandardClick, False )

' Set the background color to the color of the border of a window
'
Me.BackColor = SystemColors.WindowFrame

Dim parentControl As Control = Nothing

Try
' A failure here is ignored, and the fallback below climbs to the topmost parent
' instead.
parentControl = Me.grid.FindForm()
Catch
End Try

' If we can't find a parent, search all the way up the ladder for a form
'
If parentControl Is Nothing Then
parentControl = Me.grid
Try
	While Not parentControl.Parent Is Nothing
		parentControl = parentControl.Parent
	End While
Catch
End Try
End If

' Add the created control as a child of the grid's form.
' If you don't do this then you may not receive all the
' appropriate WM_PARENTNOTIFY messages.
'
parentControl.Controls.Add( Me )

' We must have a valid client handle initially -- the CreateWindow
' processing adjusts for window borders, etc.. and we end up with
' a nonzero height and width if we try to specify a 0 width, 0 height window
'
Me.SetBounds( 0, 0, 0, 0 )
Me.CreateControl()

' Ensure that the effect window is at the top of the Z-order
'
Me.BringToFront()

' Hide it initially until the MOVE actually shows the dragging
' effect -- in theory, instead of calling SHOW first then MOVE,
' we should just call MOVE which will automatically show us.
'
Me.Visible = False

Return True
End Function

Protected Function GetBitmap() As Bitmap
Return Me.m_bitmap
End Function

''' <summary>
''' With Width 80 and Height 20, the point (300, 200) becomes (260, 180), putting the cursor
''' at the bottom centre of the image.
''' </summary>
Protected Function AdjustDisplayPoint( ByVal point As Point ) As Point
Dim retPoint As Point = point

' Center the drag effect horizontally on the point and
' place it just above the point.
'
retPoint.X -= ( Me.Width \ 2 )
retPoint.Y -= Me.Height

Return retPoint
End Function

#End Region ' Methods

End Class 'DragEffectWnd

#End Region ' DragEffectWnd Class
