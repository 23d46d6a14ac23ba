Imports System.ComponentModel
Imports System.Drawing
Imports Infragistics.Win


''' <summary>
''' Summary of RowColSplitterIntersectionUIElement
''' </summary>
Public Class RowColSplitterIntersectionUIElement
    Inherits SplitterIntersectionUIElement

    ' Appearance Propagation
    '
    Private leftRightAdjustmentSplitter As SplitterUIElement


    ''' <summary>
    ''' Both splitters go to the base element, but only the left-right splitter is also kept in
    ''' a field on this class.
    ''' </summary>
    Public Sub New(ByVal parent As UIElement, _
                   ByVal leftRightAdjustmentSplitter As SplitterUIElement, _
                   ByVal upDownAdjustmentSplitter As SplitterUIElement)

        MyBase.New(parent, leftRightAdjustmentSplitter, upDownAdjustmentSplitter)

        ' Appearance Propagation
        '
        Me.leftRightAdjustmentSplitter = leftRightAdjustmentSplitter
    End Sub


    ' BR01140
    ' If the SplitterBarHorizontalAppearance is set, use it for the
    ' intersection element as well.
    ' 
    Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        ' Layout is Nothing when no UltraGridLayout context can be found, and then only the
        ' base appearance applies.
        Dim gridLayout As UltraGridLayout = Me.Layout

        ' A horizontal splitter bar appearance set on the layout replaces the base
        ' initialization entirely. The early Return means the base defaults never merge in.
        If Not gridLayout Is Nothing AndAlso _
            gridLayout.GetHasAppearance(UltraGridLayout.LayoutAppearanceIndex.SplitterBarHorizontalAppearance) Then
            gridLayout.SplitterBarHorizontalAppearance.MergeData(appearance, requestedProps)
            Return
        End If

        MyBase.InitAppearance(appearance, requestedProps)
    End Sub


    ' Appearance Propagation
    '
    Private ReadOnly Property Layout() As UltraGridLayout
        Get
            Return CType(MyBase.GetContext(GetType(UltraGridLayout), True), UltraGridLayout)
        End Get
    End Property


    ''' <summary>
    ''' Returns whether the back color should be drawn, which is only
    ''' when the vertical splitter bar appearance matches the passed in
    ''' horizontal splitter bar appearance.
    ''' </summary>
    ' Appearance Propagation
    '
    Private Function ShouldDrawBackColor(ByRef horizSplitterBarAppearance As AppearanceData) As Boolean
        ' With no layout the function returns True, so the back color and borders are drawn as
        ' usual.
        Dim gridLayout As UltraGridLayout = Me.Layout

        If Not gridLayout Is Nothing Then
            Dim verticalSplitterAppearance As AppearanceData = New AppearanceData
            If gridLayout.GetHasAppearance(UltraGridLayout.LayoutAppearanceIndex.SplitterBarVerticalAppearance) Then
                gridLayout.SplitterBarVerticalAppearance.MergeData(verticalSplitterAppearance, AppearancePropFlags.All)
            End If

            ' An unset vertical back color is compared as SystemColors.Control, so an unset
            ' value does not count as a mismatch against a Control-colored horizontal bar.
            If Not verticalSplitterAppearance.HasPropertyBeenSet(AppearancePropFlags.BackColor) Then
                verticalSplitterAppearance.BackColor = SystemColors.Control
            End If

            If verticalSplitterAppearance.BackColor <> horizSplitterBarAppearance.BackColor Then
                Return False
            End If

            ' A gradient on either bar suppresses drawing, even when both bars use the same
            ' second color.
            If Color.Empty <> verticalSplitterAppearance.BackColor2 OrElse _
                Color.Empty <> horizSplitterBarAppearance.BackColor2 Then
                Return False
            End If

            If verticalSplitterAppearance.BackColorAlpha <> horizSplitterBarAppearance.BackColorAlpha Then
                Return False
            End If
        End If

        Return True
    End Function


    ''' <summary>
    ''' Draws the back color only when the vertical splitter bar appearance
    ''' off the layout matches the horizontal splitter bar appearance.
    ''' </summary>
    ''' <param name="drawParams"></param>
    Protected Overrides Sub DrawBackColor(ByRef drawParams As UIElementDrawParams)
        ' Appearance Propagation
        '
        If Me.ShouldDrawBackColor(drawParams.AppearanceData) Then
            ' The same test also guards DrawBorders, so borders never appear without the back
            ' color.
            MyBase.DrawBackColor(drawParams)
        End If
    End Sub


    ''' <summary>
    ''' Overriden. Makes sure that the borders get drawn only if the backcolor gets drawn.
    ''' </summary>
    ''' <param name="drawParams"></param>
    Protected Overrides Sub DrawBorders(ByRef drawParams As UIElementDrawParams)
        ' Appearance Propagation
        '
        If Me.ShouldDrawBackColor(drawParams.AppearanceData) Then
            MyBase.DrawBorders(drawParams)
        End If
    End Sub

End Class
