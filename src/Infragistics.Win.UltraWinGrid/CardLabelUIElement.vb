''' <summary>
''' Label for one field inside a card. It reuses the header element's behaviour but lays out its
''' own image, buttons, sort arrow and caption.
''' </summary>
Public Class CardLabelUIElement
	Inherits HeaderUIElement

	Public Sub New(ByVal parent As UIElement)
		MyBase.New(parent)
	End Sub

	''' <summary>
	''' Returning False means the label never uses themed drawing, so it always takes the normal
	''' drawing path.
	''' </summary>
	Protected Overrides Function DrawTheme(ByRef drawParams As UIElementDrawParams) As Boolean
		Return False
	End Function

	Public Overrides Function GetContext(ByVal type As System.Type, ByVal checkParentElementContexts As Boolean) As Object
		' see if the specified type is assignable from our primary
		' context
		If Not (type Is Nothing) Then
			' Only header types are answered from the primary context here. Every other type,
			' or a header type the context does not match, falls through to the base lookup.
			If (type Is GetType(HeaderBase)) OrElse type.IsSubclassOf(GetType(HeaderBase)) Then
				If Not (Me.PrimaryContext Is Nothing) Then
					If (Me.PrimaryContext.GetType() Is type) OrElse Me.PrimaryContext.GetType.IsSubclassOf(type) Then
						Return Me.PrimaryContext
					End If
				End If
			End If
		End If

		Return MyBase.GetContext(type, checkParentElementContexts)
	End Function

	Public Overrides ReadOnly Property SelectableItem() As Infragistics.Shared.ISelectableItem
		Get
			Dim ownerBand As UltraGridBand = If(Me.Header Is Nothing OrElse Me.Header.Column Is Nothing, Nothing, Me.Header.Column.Band)

			If Not ownerBand Is Nothing Then
				' When headers share the layout area with the cells, selecting the label
				' selects that column's cell in the card's row. Without a row it falls back to
				' the base item.
				If Not ownerBand.AreColumnHeadersInSeparateLayoutArea Then
					Dim row As UltraGridRow = DirectCast(Me.GetContext(GetType(UltraGridRow), True), UltraGridRow)
					If Not row Is Nothing Then
						Return row.Cells(Me.Header.Column)
					End If
				End If
			End If

			Return MyBase.SelectableItem
		End Get
	End Property

	Protected Overrides Sub PositionChildElements()

		' Get our rectangle
		Dim rect As Rectangle = Me.RectInsideBorders

		' Get the list of our child elements
		Dim oldElements As UIElementsCollection = Me.ChildElements

		' Initialize our element list
		Me.childElementsCollection = Nothing

		' Position child elements, picture (in column order), dropdown,
		' sort arrows, text (word wrapped if possible)

		' get the appearance data
		'
		Dim data As New AppearanceData
		Dim requestedProps As AppearancePropFlags = AppearancePropFlags.Image Or AppearancePropFlags.ImageHAlign Or AppearancePropFlags.ImageVAlign
		Me.InitAppearance(data, requestedProps)

		' add image if present
		'
		If Not data.Image Is Nothing Then
			' get the actual image from the image list
			'
			Dim image As System.Drawing.Image = data.GetImage(Me.Header.Band.Layout.Grid.ImageList)

			If Not image Is Nothing Then
				' If we need an image get it or make a new one
				'
				Dim ie As ImageUIElement = CType(UIElement.ExtractExistingElement(oldElements, GetType(ImageUIElement), True), ImageUIElement)

				If ie Is Nothing Then
					ie = New ImageUIElement(Me, image)
				Else
					ie.Image = image
				End If

				' Image always scaled
				'
				ie.Scaled = True

				' size the image so it fits
				'
				Dim imageSize As Size = image.Size

				' Leaves a 1-pixel margin on each side and keeps the aspect ratio. For
				' example, a 32x16 image in a 10-pixel-high space becomes 16x8, because Fix
				' truncates 32*(8/16).
				If Me.RectInsideBorders.Height > 2 Then
					If imageSize.Height > Me.RectInsideBorders.Height - 2 Then
						' First size to width to maintain aspect ratio 
						'
						imageSize.Width = CInt(Fix(imageSize.Width * ((Me.RectInsideBorders.Height - 2) / imageSize.Height)))
						imageSize.Height = Me.RectInsideBorders.Height - 2
					End If
				End If

				' This width clamp runs after the height scaling and does not keep the aspect
				' ratio.
				If Me.RectInsideBorders.Width > 2 Then
					If imageSize.Width > Me.RectInsideBorders.Width - 2 Then
						imageSize.Width = Me.RectInsideBorders.Width - 2
					End If
				End If

				Dim r As Rectangle = Me.RectInsideBorders
				r.Width = imageSize.Width
				r.Height = imageSize.Height

				DrawUtility.AdjustHAlign(data.ImageHAlign, r, Me.RectInsideBorders)
				DrawUtility.AdjustVAlign(data.ImageVAlign, r, Me.RectInsideBorders)

				' adjust down and to the right slightly
				'
				If r.Top = Me.RectInsideBorders.Top Then
					r.Y += 1
				ElseIf r.Bottom = Me.RectInsideBorders.Bottom Then
					r.Y -= 1
				End If

				ie.Rect = r

				Me.ChildElements.Add(ie)

				' Reserves the image's space in the text rectangle. A centred image reserves
				' none, so the text overlaps it. For a left or default alignment with a
				' 16-pixel image, the text starts 17 pixels further right and is 17 pixels
				' narrower.
				Select Case data.ImageHAlign

					Case HAlign.Center

						' the main rect stays as it is

					Case HAlign.Right

						' shrink the main rect
						'
						r.X -= 1
						rect.Width -= (r.Width + 1)

					Case Else

						' shrink the main rect
						'
						r.X += 1
						rect.Width -= (r.Width + 1)
						rect.X += (r.Width + 1)

				End Select
			End If
		End If

		' Order matters here. The swap button, then the filter drop-down, then the sort arrow
		' are each cut from the right end of what remains, so the swap button ends up
		' rightmost.
		If Me.Header.AllowSwapping Then

			Dim rectButton As Rectangle = rect

			rectButton.X = rect.Right - 10
			rectButton.Width = SwapButtonUIElement.SWAP_DROPDOWN_BUTTON_WIDTH

			' The text area ends where the button starts.
			rect.Width = rectButton.Left - rect.Left

			Dim swaper As SwapButtonUIElement = CType(UIElement.ExtractExistingElement(oldElements, GetType(SwapButtonUIElement), True), SwapButtonUIElement)

			If swaper Is Nothing Then
				swaper = New SwapButtonUIElement(Me)
			End If

			swaper.Rect = rectButton
			Me.ChildElements.Add(swaper)

		End If ' If Me.Header.AllowSwapping

		' add a filter dropdown 
		' 
		If Me.Header.AllowRowFiltering Then

			Dim dropdownDropDown As FilterDropDownButtonUIElement = Nothing
			dropdownDropDown = CType(UIElement.ExtractExistingElement(oldElements, GetType(FilterDropDownButtonUIElement), True), FilterDropDownButtonUIElement)

			If dropdownDropDown Is Nothing Then
				dropdownDropDown = New FilterDropDownButtonUIElement(Me)
			End If

			' The dropdown goes in the current space
			'
			Dim r As Rectangle = rect
			' Placed flush right in the space left after the swap button.
			r.X = rect.Right - FilterDropDownButtonUIElement.FILTER_DROPDOWN_BUTTON_WIDTH
			r.Width = FilterDropDownButtonUIElement.FILTER_DROPDOWN_BUTTON_WIDTH

			' Shrink the main rect
			'
			rect.Width -= FilterDropDownButtonUIElement.FILTER_DROPDOWN_BUTTON_WIDTH

			dropdownDropDown.Rect = r
			Me.ChildElements.Add(dropdownDropDown)

		End If ' Me.Header.AllowRowFiltering

		' add a sort indicator, if sorted
		'
		Select Case Me.Header.SortIndicator

			' Other indicator values add no arrow and leave the text area unchanged. The arrow
			' is 9 pixels wide in a 10-pixel slot.
			Case SortIndicator.Ascending, SortIndicator.Descending

				Dim rectIndicator As Rectangle = rect

				rectIndicator.X = rect.Right - 10
				rectIndicator.Width = 9

				rect.Width = rectIndicator.Left - rect.Left


				Dim si As SortIndicatorUIElement = CType(UIElement.ExtractExistingElement(oldElements, GetType(SortIndicatorUIElement), True), SortIndicatorUIElement)

				If si Is Nothing Then
					si = New SortIndicatorUIElement(Me, Me.Header.SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending)
				Else
					' A reused arrow is re-initialised because the sort direction can change
					' between layouts.
					si.InitAscending(Me.Header.SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending)
				End If

				si.Rect = rectIndicator
				Me.ChildElements.Add(si)

		End Select

		' Use a TextUIElement to draw the text
		'
		Dim e As TextUIElement = CType(UIElement.ExtractExistingElement(oldElements, GetType(TextUIElement), True), TextUIElement)

		If e Is Nothing Then
			e = New TextUIElement(Me, DirectCast(Me.PrimaryContext, HeaderBase).Caption)
		Else
			' A reused text element has its alignment reset to Default so earlier settings do
			' not carry over, and its caption is trimmed.
			e.TextHAlign = HAlign.Default
			e.TextVAlign = VAlign.Default
			e.Text = DirectCast(Me.PrimaryContext, HeaderBase).Caption.Trim
		End If

		' The text gets whatever width remains after the image and buttons.
		e.Rect = rect

		Me.ChildElements.Add(e)

	End Sub

	Friend ReadOnly Property Band As UltraGridBand
		Get
			' Found through the nearest card area ancestor. Returns Nothing when the label is
			' not inside one.
			Dim parent As CardAreaUIElement = TryCast(Me.GetAncestor(GetType(CardAreaUIElement)), CardAreaUIElement)

			If Not parent Is Nothing Then
				Return parent.Band
			End If

			Return Nothing
		End Get
	End Property

End Class
