#Region "Using directives"
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports Infragistics.Shared
Imports Infragistics.Win
#End Region

''' <summary>
''' FilterDropDownButtonUIElement class
''' </summary>
''' <remarks>
''' <p class="body">This ui element's parent is the <see cref="HeaderUIElement"/>.</p>
''' </remarks>
Public Class FilterDropDownButtonUIElement
    Inherits UIElement

    ' JJD 1/07/02
    Friend Shared FILTER_DROPDOWN_BUTTON_WIDTH As Integer = 13

    ''' <summary>
    ''' FilterDropDownButtonUIElement constructor
    ''' </summary>
    ''' <param name="parent">The parent UIElement</param>
    Public Sub New(ByVal parent As UIElement)
        MyBase.New(parent)
    End Sub

    ' SSP 2/16/06 BR09647
    ' Added Header propety. It returns the HeaderBase object by walking up the chain to 
    ' locate the HeaderUIElement.
    '
    Private ReadOnly Property Header() As HeaderBase
        Get
            ' Walks up the element chain. Returns Nothing when the element is not below a
            ' header.
            Return DirectCast(Me.GetContext(GetType(HeaderBase), True), HeaderBase)
        End Get
    End Property

    ''' <summary>
    ''' Overrides the base DefaultBorderStyle
    ''' </summary>
    Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle
        Get
            ' None in the designer or without a grid. InsetSoft while the filter drop-down is
            ' open for this header. RaisedSoft while the mouse is over the button.
            Dim _header As HeaderBase = Me.Header

            Dim grid As UltraGrid = Nothing

            If _header IsNot Nothing Then
                grid = TryCast(_header.Band.Layout.Grid, UltraGrid)
            End If

            ' SSP 8/24/01
            ' No need to show the pressed state of this element at design time
            ' inside the designer.
            '
            If grid Is Nothing OrElse grid.DesignMode Then
                Return UIElementBorderStyle.None
            End If

            Dim active As Boolean = False
            Dim pressed As Boolean = False
            Dim owner As ColumnHeader.RowFilterDropDownOwner

            If grid.HasFilterDropDown Then
                owner = TryCast(grid.FilterDropDown.Owner, ColumnHeader.RowFilterDropDownOwner)
                ' Pressed only when the open drop-down belongs to this header, so the buttons
                ' of other columns stay flat.
                pressed = owner IsNot Nothing AndAlso DirectCast(grid.FilterDropDown, IValueList).IsDroppedDown AndAlso owner.ColumnHeader Is _header
            End If

            Dim resultStyle As UIElementBorderStyle = UIElementBorderStyle.None

            ' SSP 2/16/06 BR09647
            ' Moved this here.
            '
            Dim ptMouseP As System.Drawing.Point = Me.Control.PointToClient(System.Windows.Forms.Control.MousePosition)

            If Me.PointInElement(ptMouseP) Then
                active = True
            End If

            If pressed Then
                resultStyle = UIElementBorderStyle.InsetSoft
            ElseIf active Then
                resultStyle = UIElementBorderStyle.RaisedSoft
            End If

            Return resultStyle
        End Get
    End Property

    ''' <summary>
    ''' Draws the foreground ui element
    ''' </summary>
    ''' <param name="drawParams">Draw parameters</param>
    Protected Overrides Sub DrawForeground(ByRef drawParams As UIElementDrawParams)
        Dim currentHeader As HeaderBase = Me.Header

        If currentHeader Is Nothing Then
            Return
        End If

        Dim layout As UltraGridLayout = currentHeader.Band.Layout

        If layout Is Nothing Then
            Return
        End If

        Dim r As Rectangle = Me.Rect

        ' The rect is shrunk by the raised-soft border thickness on each side, so the image
        ' stays inside the border.
        Dim scrollbarThickness As Integer = layout.GetBorderThickness(UIElementBorderStyle.RaisedSoft)

        ' adjust the rect using the border thickness
        '
        r.Inflate(-scrollbarThickness, -scrollbarThickness)

        Dim active As Boolean = False

        Dim colHeader As ColumnHeader = TryCast(currentHeader, ColumnHeader)

        If colHeader IsNot Nothing Then
            Dim headerRowsCollection As RowsCollection = DirectCast(GetContext(GetType(RowsCollection), True), RowsCollection)

            ' The active image marks a header whose filters are active for this rows
            ' collection.
            If colHeader.AreFiltersActive(headerRowsCollection) Then
                active = True
            End If
        End If

        Dim buttonImage As Image = If(active, layout.FilterDropDownButtonImageActive, layout.FilterDropDownButtonImage)

        If buttonImage Is Nothing Then
            Return
        End If

        ' center the icon in the button
        '
        Dim imageWidth As Integer = buttonImage.Width
        Dim imageHeight As Integer = buttonImage.Height

        ' Images are only scaled down, keeping the aspect ratio. E.g. 16x16 into a 9x11 rect:
        ' scale min(9/16, 11/16) = 0.5625, giving 9x9, centred with offsets 0 and 1.
        If imageWidth > r.Width OrElse imageHeight > r.Height Then
            Dim scale As Double = Math.Min(CDbl(r.Width) / CDbl(imageWidth), CDbl(r.Height) / CDbl(imageHeight))

            imageWidth = CInt(Fix(scale * imageWidth))
            imageHeight = CInt(Fix(scale * imageHeight))
        End If

        Dim bitmapRect As Rectangle

        bitmapRect = New Rectangle(r.X + (r.Width - imageWidth) \ 2, r.Y + (r.Height - imageHeight) \ 2, imageWidth, imageHeight)

        ' Only the built-in resource images are recoloured to the header colours. Any other
        ' image is drawn as it is.
        If buttonImage Is layout.FilterDropDownButtonImageFromResource OrElse
            layout.FilterDropDownButtonImageFromResourceActive Is buttonImage Then
            Dim tmpAppearance As AppearanceData = New AppearanceData()
            Dim flags As AppearancePropFlags = AppearancePropFlags.BackColor Or
                                        AppearancePropFlags.ForeColor Or
                                        AppearancePropFlags.BackColorDisabled Or
                                        AppearancePropFlags.ForeColorDisabled

            ' If forecolor has not been set, resolve to control forecolor
            '
            colHeader.ResolveAppearance(tmpAppearance, flags)

            ' Unset colours fall back to system control and window-text colours so every
            ' mapping below has a value.
            If Not tmpAppearance.HasPropertyBeenSet(AppearancePropFlags.BackColor) Then
                tmpAppearance.BackColor = SystemColors.Control
            End If

            If Not tmpAppearance.HasPropertyBeenSet(AppearancePropFlags.ForeColor) Then
                tmpAppearance.ForeColor = SystemColors.WindowText
            End If

            If Not tmpAppearance.HasPropertyBeenSet(AppearancePropFlags.BackColorDisabled) Then
                tmpAppearance.BackColorDisabled = SystemColors.Control
            End If

            If Not tmpAppearance.HasPropertyBeenSet(AppearancePropFlags.ForeColorDisabled) Then
                tmpAppearance.ForeColorDisabled = SystemColors.WindowText
            End If

            Dim fc As Color = tmpAppearance.ForeColor

            ' Pure white is the transparent colour key set further down. A white foreground is
            ' nudged to FE,FF,FF so the glyph does not vanish.
            If &HFF = fc.R AndAlso
                &HFF = fc.G AndAlso
                &HFF = fc.B Then
                tmpAppearance.ForeColor = Color.FromArgb(fc.A, &HFE, &HFF, &HFF)
            End If

            Dim cmap As ColorMap
            ' The active image maps only black, so the array holds 1 entry. The inactive image
            ' also maps three greys, giving 4 entries, which matches the number of assignments
            ' below.
            Dim colorMaps(If(active, 1, 4) - 1) As ColorMap
            Dim fg As Color = tmpAppearance.ForeColor

            Dim index As Integer = 0

            cmap = New ColorMap()
            cmap.OldColor = Color.FromArgb(&H0, &H0, &H0) ' black
            cmap.NewColor = fg
            colorMaps(index) = cmap
            index += 1

            If Not active Then
                cmap = New ColorMap()
                cmap.OldColor = Color.FromArgb(&H78, &H78, &H78) ' medium gray
                ' The greys become lighter shades of the foreground, and the lightest grey
                ' becomes a darker shade of the back colour.
                cmap.NewColor = UltraGridLayout.LightenColor(fg, 120)
                colorMaps(index) = cmap
                index += 1

                cmap = New ColorMap()
                cmap.OldColor = Color.FromArgb(&HDC, &HDC, &HDC) ' very light gray
                cmap.NewColor = UltraGridLayout.LightenColor(fg, &HDC)
                colorMaps(index) = cmap
                index += 1

                cmap = New ColorMap()
                cmap.OldColor = Color.FromArgb(&HF0, &HF0, &HF0) ' super light gray
                cmap.NewColor = UltraGridLayout.DarkenColor(tmpAppearance.BackColor, 20)
                colorMaps(index) = cmap
                index += 1
            End If

            Dim attr As ImageAttributes = New ImageAttributes()

            ' White pixels of the image are drawn transparent.
            attr.SetColorKey(Color.FromArgb(&HFF, &HFF, &HFF), Color.FromArgb(&HFF, &HFF, &HFF)) ' white

            attr.SetRemapTable(colorMaps)

            drawParams.DrawImage(buttonImage,
                bitmapRect,
                New Rectangle(Point.Empty, buttonImage.Size),
                attr)

            ' Disposed right after the single DrawImage call that uses it.
            If attr IsNot Nothing Then
                attr.Dispose()
            End If

            attr = Nothing
            Return
        Else
            drawParams.DrawImage(
                buttonImage,
                bitmapRect,
                New Rectangle(Point.Empty, buttonImage.Size),
                Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Draws the back color of the element.
    ''' </summary>
    ''' <param name="drawParams">A <b>UIElementDrawParams</b> object that contains default values for graphics drawing calls.</param>
    Protected Overrides Sub DrawBackColor(ByRef drawParams As UIElementDrawParams)
    End Sub

    ''' <summary>
    ''' Draws the image backgound
    ''' </summary>
    ''' <param name="drawParams">Draw parameters</param>
    Protected Overrides Sub DrawImageBackground(ByRef drawParams As UIElementDrawParams)
        ' we don't want to draw the button's background since it is
        ' already highlighted by the parent
    End Sub

    ''' <summary>
    ''' Draws the focus indication in the element
    ''' </summary>
    ''' <param name="drawParams">Draw parameters</param>
    Protected Overrides Sub DrawFocus(ByRef drawParams As UIElementDrawParams)
        ' We don't want to draw a focus rect
    End Sub

    ''' <summary>
    ''' Overridable method that is called when the mouse enters the element.
    ''' This method uses <see cref="NeedsMouseLeaveRef"/> method to determine
    ''' if the <see cref="OnMouseLeave"/> method needs to be called. If so, then it sets
    ''' the mouseIsInElement flag to true and invalidates the element.
    ''' </summary>
    Protected Overrides Sub OnMouseEnter()
        ' Repaints so BorderStyle picks up the new hover state.
        MyBase.OnMouseEnter()

        ' SSP 2/16/06 BR09647
        ' Now this.Invalidate calls can return false if the element that's being invalidated
        ' is not visible in the viewport. We don't need the Header property call side effects
        ' anymore since it doesn't change the appearance of the element.
        ' 
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Overridable method that is called when the mouse leaves the element.
    ''' This method sets the mouseIsInElement flag to false and invalidates the rect.
    ''' </summary>
    Protected Overrides Sub OnMouseLeave()
        MyBase.OnMouseLeave()

        ' SSP 2/16/06 BR09647
        ' Now this.Invalidate calls can return false if the element that's being invalidated
        ' is not visible in the viewport. We don't need the Header property call side effects
        ' anymore since it doesn't change the appearance of the element.
        ' 
        Me.Invalidate()
    End Sub

    ''' <summary>
    '''  Called when the mouse down event occurs. The method returns true 
    '''	if the event was handled/processed.
    ''' </summary>
    ''' <param name="e">MouseEventArgs parameter</param>
    ''' <param name="adjustableArea"></param>
    ''' <param name="captureMouseForElement">The UIElement whose ProcessMouseUp will be called when the mouse up event is fired</param>
    ''' <returns>true to indicate that the mouse down notification was handled/processed; otherwise false.</returns>
    Protected Overrides Function OnMouseDown(ByVal e As MouseEventArgs, ByVal adjustableArea As Boolean, ByRef captureMouseForElement As UIElement) As Boolean
        ' SSP 10/19/05 BR06938
        ' Exit the cell if the dropdown button is clicked while in cell edit mode.
        ' 
        If Me.Header IsNot Nothing AndAlso Me.Header.Band.Layout.ActiveCell IsNot Nothing AndAlso
            Me.Header.Band.Layout.ActiveCell.IsInEditMode Then
            ' When ExitEditMode returns True the click ends here and the drop-down is not
            ' opened.
            If Me.Header.Band.Layout.ActiveCell.ExitEditMode() Then
                Return True
            End If
        End If

        If Me.Enabled Then
            Dim _header As HeaderBase = Me.Header

            If _header Is Nothing Then
                ' Reported as handled even when there is no header.
                Return True
            End If

            Dim headerElement As HeaderUIElement = DirectCast(Me.GetAncestor(GetType(HeaderUIElement)), HeaderUIElement)

            If headerElement IsNot Nothing Then
                ' JJD 1/09/02
                Dim r As Rectangle = headerElement.Rect

                ' The Shift state is passed on to the header's drop-down handling.
                Dim shiftKeyDown As Boolean = (Keys.Shift = (System.Windows.Forms.Control.ModifierKeys And Keys.Shift))

                _header.OnClickFilterDropDown(headerElement, shiftKeyDown)
            End If
        End If

        ' SSP 8/6/02
        ' Set the mouse capture for element to null so we don't get the
        ' mouse up and can erase the pressed state.
        '
        captureMouseForElement = Nothing

        ' Repaint ourselves
        '
        Me.Invalidate()

        Return True
    End Function

End Class
