' Hosts the combo's display layout so the layout's UI element does all the drawing. A resize marks
' the layout's cached element, column metrics and visible rows dirty, and the next paint redraws
' them. Background painting is suppressed. The cursor comes from the layout's appearance, and
' accessibility is built by the owning combo.
Imports System.ComponentModel

#Region "ComboDropDownControl"

<ToolboxItem(False)> _
Friend Class ComboDropDownControl
	Inherits System.Windows.Forms.Control
	Implements IUltraControlElement

	Private combo As UltraCombo

	Friend Sub New(ByVal combo As UltraCombo)
		Me.combo = combo

		' With AllPaintingInWmPaint and the empty OnPaintBackground, all drawing happens in
		' OnPaint. DoubleBuffer is False, so OnPaint passes True to Draw and the layout element
		' suppresses its initial background.
		Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
		Me.SetStyle(ControlStyles.ResizeRedraw, True)
		Me.SetStyle(ControlStyles.Selectable, False)
		Me.SetStyle(ControlStyles.DoubleBuffer, False)
		Me.SetStyle(ControlStyles.StandardClick, True)
		Me.SetStyle(ControlStyles.StandardDoubleClick, True)
	End Sub

		
	Protected Overrides Sub OnResize(ByVal eventArgs As EventArgs)

		' All three caches are marked dirty before the base call raises Resize, so handlers and
		' the next paint see metrics recomputed for the new size.
		Me.combo.DisplayLayout.DirtyGridElement()
		Me.combo.DisplayLayout.ColScrollRegions.DirtyMetrics()
		Me.combo.DisplayLayout.RowScrollRegions.DirtyAllVisibleRows()

		MyBase.OnResize( eventArgs )
	End Sub

	Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)

		' When the layout has no UI element yet, nothing is drawn.
		If Not Me.combo.DisplayLayout.UIElement Is Nothing Then
			' Only supress the intial background of the layout 
			' element if this control doesn't have the DoubleBuffer
			' style set
			'
			Me.combo.DisplayLayout.InitializeDrawingFlag( True )

			Try
				Me.combo.DisplayLayout.UIElement.Draw( pe.Graphics, pe.ClipRectangle, _
					Not Me.GetStyle(ControlStyles.DoubleBuffer), Me.combo.AlphaBlendMode )
			Finally		
				' The flag is reset in Finally so an exception from Draw does not leave it set.
				Me.combo.DisplayLayout.InitializeDrawingFlag( False )
			End Try
		End If
	End Sub

	''' <summary>
	''' Empty on purpose: the layout element covers the whole client area.
	''' </summary>
	Protected Overrides Sub OnPaintBackground(ByVal pe As System.Windows.Forms.PaintEventArgs)

	End Sub 'OnPaintBackground

	''' <summary>
	''' Returns the cursor defined by the layout's appearance, if any.
	''' </summary>
	Public Overrides Property Cursor() As System.Windows.Forms.Cursor
		Get
			If Not Me.combo Is Nothing AndAlso _
				Not Me.combo.DisplayLayout Is Nothing _
				AndAlso Not Me.combo.DisplayLayout.UIElement Is Nothing Then

				' see if a cursor has been defined in appearance
				'
				Dim appData As New AppearanceData()
				' Only the Cursor property is resolved, so no other appearance values are
				' computed.
				Dim requestedProps As New ResolveAppearanceContext(GetType(UltraGridLayout), AppearancePropFlags.Cursor)

				Me.combo.DisplayLayout.ResolveAppearance(appData, requestedProps)

				If Not appData.Cursor Is Nothing Then
					Return appData.Cursor
				End If
			End If

			' This is also the fallback when the combo, layout or element is missing. A value
			' given to the setter shows only when the appearance defines no cursor.
			Return MyBase.Cursor
		End Get
		Set(ByVal value As System.Windows.Forms.Cursor)
			MyBase.Cursor = value
		End Set
	End Property

#Region "IUltraControlElement Implementation"

	Private ReadOnly Property MainUIElement() As Infragistics.Win.ControlUIElementBase Implements IUltraControlElement.MainUIElement
		Get
			' Returns Nothing rather than throwing while the combo or its layout does not exist.
			If Me.combo Is Nothing OrElse Me.combo.DisplayLayout Is Nothing Then
				Return Nothing
			End If

			Return Me.combo.DisplayLayout.UIElement
		End Get

	End Property

#End Region 'IUltraControlElement Implementation

	Protected Overrides Function CreateAccessibilityInstance() As AccessibleObject
		Return Me.combo.CreateAccessibilityInstance(Me)
	End Function

End Class

#End Region ' ComboDropDownControl
