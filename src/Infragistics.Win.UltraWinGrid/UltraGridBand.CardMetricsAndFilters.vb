' Computes a grid band's horizontal layout: the origin and extent of its pre-row area, row
' selector and cell area. It also sizes card-view cards and works out how many fit in a card area,
' and it manages the band's row filters, filter drop-down lists and summaries. Many card metrics
' are cached in fields where zero or a cleared flag means "recompute on next read".
' ClearDrawCache, ClearCachedHeightValues and ValidateColumnCardFontCache reset those caches. Most
' "Resolved" members return an override value only when the override has it set, and otherwise
' fall back to the layout default. Version counters bump the layout's grand verify version so the
' grid re-verifies after filter or group-by changes.
#Region "Imports statements..."

Imports System
Imports System.Drawing
Imports System.Collections
Imports System.Security.Permissions
Imports System.ComponentModel
Imports Infragistics.Win
Imports Infragistics.Shared

#End Region

#Region "UltraGridBand object"

#Region "UltraGridBand class"


Partial Public Class UltraGridBand
	Inherits Infragistics.Shared.KeyedSubObjectBase

#Region "Member Variables and Properties"

	' The extent and origin values are now maintained in the band object directly.
	' This is done in support of smart row objects.
	Friend Sub ResetBandOrigins(ByVal adjustChildBandsAlso As Boolean)
		Dim childBand As UltraGridBand
		Dim i As Integer

		' The view style decides this band's origin from its parent band; this runs before any
		' child is adjusted, so children are placed relative to an already updated parent.
		Me._layout.ViewStyleImpl.AdjustBandOrigin(Me, Me._parentBand, Me.origin)

		If adjustChildBandsAlso Then

			' Only bands after this one in the collection are scanned; each direct child recurses,
			' so grandchildren are adjusted through their own parent.
			For i = Me.Index + 1 To Me.Layout.Bands.Count - 1
				childBand = Me.Layout.Bands(i)

				If Me Is childBand.ParentBand Then
					childBand.ResetBandOrigins(adjustChildBandsAlso)
				End If
			Next
		End If

	End Sub

	' Renamed property to OverallWidth
	Friend ReadOnly Property OverallWidth() As Integer
		Get
			' The extent field is the full width including pre-row area and row selector, the same
			' value GetExtent(BandOrigin.PreRowArea) returns.
			Return Me.extent
		End Get
	End Property

	''' <summary>
	''' Headers synchronize first; any pending synchronizationAdjustment is then applied once to the
	''' extent and pushed onto descendant band origins.
	''' </summary>
	Friend Sub SynchronizeColWidths()

		' Tell the header objects to set their OrigColWidth to match their
		' actual width
		Dim headers As HeadersCollection = Me.OrderedHeaders

		Dim viewStyle As ViewStyleBase = Me.Layout.ViewStyleImpl

		Dim i As Integer

		For i = 0 To headers.Count - 1

			Dim header As HeaderBase = headers(i)

			header.Synchronize()
		Next

		If Me.synchronizationAdjustment <> 0 Then

			' Adjust the band extent
			Me.extent += Me.synchronizationAdjustment

			If viewStyle IsNot Nothing Then
				viewStyle.AdjustDescendantBandOrigins(Me, Me.synchronizationAdjustment)
			End If

			' Zeroing the adjustment keeps a later call from applying the same shift twice.
			Me.synchronizationAdjustment = 0
		End If
	End Sub

	Friend Sub UpdateExclusizeColRegionWidths()

		Dim headers As HeadersCollection
		Dim exclusiveRegion As ColScrollRegion
		Dim i As Integer

		' In card view every exclusive column scroll region is sized from the whole card band,
		' since cards do not map one header to one region.
		If Me.CardView Then

			For Each csr As ColScrollRegion In Me.Layout.ColScrollRegions
				If csr.IsExclusive Then
					csr.UpdateExclusiveWidthWithCardBand(Me)
				End If
			Next

		Else

			headers = Me.OrderedHeaders

			For i = 0 To headers.Count - 1

				Dim header As HeaderBase = headers(i)

				' Hidden headers are skipped, and headers without an exclusive region leave all
				' regions untouched.
				If Not header.Hidden Then
					exclusiveRegion = header.ExclusiveColScrollRegion

					If Not exclusiveRegion Is Nothing Then
						exclusiveRegion.UpdateExclusiveWidth(header)
					End If
				End If
			Next
		End If

	End Sub

	Friend Function HasChildBands() As Boolean
		' Defaults to counting only visible child bands.
		Return Me.HasChildBands(True)
	End Function


	Friend Function HasChildBands(ByVal visibleBandsOnly As Boolean) As Boolean
		' Without multi-band display no child band is shown, so the visible-only check returns
		' False without scanning.
		If visibleBandsOnly AndAlso Not Me._layout.ViewStyleImpl.IsMultiBandDisplay Then
			Return False
		End If

		Dim i As Integer

		For i = 0 To Me._layout.Bands.Count - 1
			' When visibleBandsOnly is False, hidden bands count too; the first band whose parent
			' is this one ends the scan.
			If Not visibleBandsOnly OrElse Not _layout.Bands(i).HiddenResolved Then
				If Me Is _layout.Bands(i).ParentBand Then
					Return True
				End If
			End If
		Next

		Return False
	End Function


	' Readonly extent that's used by the ScrollBar code
	Friend ReadOnly Property PreRowAreaExtent() As Integer
		Get
			' A top-level card band reserves nothing; a child card band reserves 8 for its
			' expansion button, widened to the largest pre-row extent of its non-card siblings so
			' they line up, e.g. a sibling needing 18 makes this 18.
			If Me.CardView Then

				Dim band As UltraGridBand
				Dim i As Integer
				Dim cardExtent As Integer = 0

				If Not Me._parentBand Is Nothing Then
					' add space for the expansion button
					cardExtent = 8

					For i = 1 To Me.Layout.Bands.Count - 1
						band = Me.Layout.Bands(i)

						' Non-card siblings take the non-card branch of this property, so the
						' lookup never recurses back into card-view bands.
						If band.ParentBand Is Me._parentBand AndAlso Not band.CardView Then
							cardExtent = Math.Max(cardExtent, band.PreRowAreaExtent)
						End If
					Next
				End If


				Return cardExtent
			End If


			' Hosts other than UltraGrid reserve no pre-row space.
			If Not TypeOf Me.Layout.Grid Is UltraGrid Then
				Return 0
			End If

			' Reserve space for the row selectors and/or
			' expansion indicators
			Dim extent = 0

			' Explicit expansion indicator settings always reserve PRE_ROW_SELECTOR_WIDTH; the
			' default case reserves it only in multi-band display.
			Select Case Me.ExpansionIndicatorResolved
				' Always reserve room for the expansion indicator
				Case Infragistics.Win.UltraWinGrid.ShowExpansionIndicator.CheckOnDisplay, Infragistics.Win.UltraWinGrid.ShowExpansionIndicator.CheckOnExpand, Infragistics.Win.UltraWinGrid.ShowExpansionIndicator.Always

					extent = PRE_ROW_SELECTOR_WIDTH

				Case Else

					' Expansion indicator will only show up if grid is
					' in multi band display mode or if we are grouping
					' by columns in this band
					If Me._layout.ViewStyleImpl.IsMultiBandDisplay Then

						' A child band without group-by columns, or a band with visible child
						' bands, may show an indicator, so both reserve the width.
						If Not Me.ParentBand Is Nothing AndAlso Not Me.HasGroupBySortColumns Then

							extent = PRE_ROW_SELECTOR_WIDTH

						ElseIf Me.GetChildBandCount(True) > 0 Then
							extent = PRE_ROW_SELECTOR_WIDTH
						End If

					End If
			End Select

			Dim indentation As Integer = Me.indentation

			' An indentation of -1 means unset; any other value, including 0, replaces the
			' computed extent entirely.
			If indentation = -1 Then
				Return extent
			Else
				Return indentation
			End If
		End Get
	End Property

	Friend ReadOnly Property RowSelectorExtent() As Integer
		Get
			Return Me.RowSelectorWidthResolved
		End Get
	End Property
	''' <summary>
	''' Gets the width available for the RowSelector UIElement for this Band.
	''' </summary>
	''' <remarks>
	''' <p class="note"><b>Note:</b> If the RowSelectors for this Band are disabled, this property will return 0.</p>
	''' </remarks>
	<Browsable(False), EditorBrowsable(EditorBrowsableState.Advanced), DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property RowSelectorWidthResolved() As Integer
		Get
			' The override width wins only when it was explicitly set; card-view bands and
			' non-UltraGrid hosts get 0.
			If Me.HasRowSelectors = True AndAlso TypeOf Me.Layout.Grid Is UltraGrid Then
				If Me.HasOverride Then
					If Me.overrideObj.ShouldSerializeRowSelectorWidth Then
						Return Me.overrideObj.RowSelectorWidth
					End If
				End If

				Return Me.Layout.RowSelectorWidthDefault
			Else
				Return 0
			End If
		End Get
	End Property


	''' <summary>
	''' Supplies the expand/collapse button size that CardCaptionHeight uses as its minimum height.
	''' </summary>
	Friend Function GetIdealCompressedCardViewButtonSize() As Size
		Dim usingThemes As Boolean = Me.Layout.ThemesBeingUsed

		If usingThemes Then

			Dim cachedGraphics As Graphics = DrawUtility.GetCachedGraphics(Me.Layout.Grid)

			If Not cachedGraphics Is Nothing Then
				' Taking the larger of the plus and minus sizes makes either glyph fit without the
				' caption resizing when the state toggles.
				Dim plusButtonSize As Size = XPThemes.Explorer.GetButtonSize(ThemedExplorer.ExplorerButtonType.PlusButton, ThemedExplorer.ExplorerButtonState.Normal, cachedGraphics)
				Dim minusButtonSize As Size = XPThemes.Explorer.GetButtonSize(ThemedExplorer.ExplorerButtonType.MinusButton, ThemedExplorer.ExplorerButtonState.Normal, cachedGraphics)
				' The cached graphics is released before returning, so it is only held while the
				' two sizes are measured.
				DrawUtility.ReleaseCachedGraphics(cachedGraphics)
				cachedGraphics = Nothing

				Return New Size(Math.Max(plusButtonSize.Width, minusButtonSize.Width), Math.Max(plusButtonSize.Height, minusButtonSize.Height))
			Else
				' Falls back to 18 by 18 when themed but no graphics is available, and 12 by 12
				' when themes are off.
				Return New Size(18, 18)
			End If
		Else
			Return New Size(12, 12)
		End If
	End Function


	Friend ReadOnly Property CardCaptionHeight() As Integer
		Get
			' Hidden captions take no height, and the font cache is then left untouched.
			If Not Me.CardSettings.ShowCaption Then
				Return 0
			End If

			If Not Me.isCardCaptionFontHeightCached Then
				Dim fontHeight As Integer = 0

				' The tallest of the normal, selected and active caption fonts is used so a card's
				' caption never changes height when selected or activated.
				Dim lowestOverride As UltraGridOverride = Me.LowestLevelOverride

				If Not lowestOverride Is Nothing Then
					fontHeight = lowestOverride.GetAppearenceFontHeight(UltraGridOverride.OverrideAppearanceIndex.CardCaption)
					Dim selectedHeight = lowestOverride.GetAppearenceFontHeight(UltraGridOverride.OverrideAppearanceIndex.SelectedCardCaption)
					fontHeight = Math.Max(selectedHeight, fontHeight)

					Dim activeHeight = lowestOverride.GetAppearenceFontHeight(UltraGridOverride.OverrideAppearanceIndex.ActiveCardCaption)
					fontHeight = Math.Max(activeHeight, fontHeight)
				End If

				' Zero means no caption appearance sets a font, so the layout's default font
				' height is used.
				If fontHeight = 0 Then
					fontHeight = Me._layout.DefaultFontHeight
				End If

				' The caption must fit the button plus 4 pixels; e.g. unthemed a 13-pixel font
				' becomes 16.
				fontHeight = Math.Max(fontHeight, 4 + Me.GetIdealCompressedCardViewButtonSize().Height)

				Me.cachedCardCaptionFontHeight = fontHeight

				Me.isCardCaptionFontHeightCached = True
			End If

			' Only the single-line height is cached; e.g. 16 with CaptionLines 2 gives 32.
			Return Me.cachedCardCaptionFontHeight * Me.CardSettings.CaptionLines
		End Get

	End Property

	Friend ReadOnly Property CardHeightCompressed() As Integer
		Get
			' A compressed card shows only its caption, framed by the row border top and bottom.
			Dim borderThickness As Integer = Me.Layout.GetBorderThickness(Me.BorderStyleRowResolved)

			Return Me.CardCaptionHeight + 2 * borderThickness
		End Get
	End Property

	Friend ReadOnly Property CardHeight() As Integer
		Get
			' With row layout the cache is overwritten from the preferred layout sizes on every
			' read; only a height below 1 falls through to the header sum.
			If Me.UseRowLayoutResolved Then
				If Me.AreColumnHeadersInSeparateLayoutArea Then
					Me.cachedCardHeight = Math.Max(Me.PreferredHeaderLayoutSize.Height, Me.PreferredRowLayoutSize.Height)
				Else
					Me.cachedCardHeight = Me.PreferredRowLayoutSize.Height
				End If
			End If

			' The sum is built from OrderedHeaders so it counts the same visible columns as the
			' card width calculations.
			If Me.cachedCardHeight < 1 Then
				Dim totalHeight As Integer = 0
				Dim i As Integer

				' This can get called while the band is being deserialized, when some
				' of the headers may reference columns that have not been deserialized
				' yet. Therefore don't use Me.Columns, instead use the OrderedHeaders
				' collection.
				'
				' Loop thru the ordered (visible positions) headers.
				For i = 0 To Me.OrderedHeaders.Count - 1

					' Only add the height of the visible columns, just like
					' CardLabelWidthResolved and CardCellAreaWidth which use
					' the OrderedHeaders to calculate the widths
					If Me.OrderedHeaders(i).Hidden = False Then
						If TypeOf Me.OrderedHeaders(i) Is GroupHeader Then

							Dim group As UltraGridGroup = DirectCast(Me.OrderedHeaders(i), GroupHeader).Group


							For j As Integer = 0 To group.Columns.Count - 1

								If group.Columns(j).Hidden = False Then
									' We need to add the cell height of the column and not the header which may be
									' in a group or something else.
									totalHeight += group.Columns(j).CardCellHeight
								End If

							Next

						ElseIf TypeOf Me.OrderedHeaders(i) Is ColumnHeader Then

							Dim column As UltraGridColumn = DirectCast(Me.OrderedHeaders(i), ColumnHeader).Column

							' We need to add the cell height of the column and not the header which may be
							' in a group or something else.
							totalHeight += column.CardCellHeight

						Else
							Debug.Assert(False, "Unexpected header type !")
						End If

					End If

				Next

				' Cached until ClearDrawCache or ValidateColumnCardFontCache sets it back to 0.
				Me.cachedCardHeight = totalHeight
			End If


			Dim borderWidth As Integer = Me.Layout.GetBorderThickness(Me.BorderStyleRowResolved)
			' e.g. three visible columns of 20, a caption of 16 and a 1-pixel border give 60 + 16
			' + 2 = 78.
			Return Me.cachedCardHeight + Me.CardCaptionHeight + 2 * borderWidth
		End Get
	End Property


	''' <summary>
	''' An explicit LabelWidth or the row-layout header width is returned as is; only the computed
	''' width gets the spacing added at the end.
	''' </summary>
	<Browsable(False), EditorBrowsable(EditorBrowsableState.Advanced), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property CardLabelWidthResolved() As Integer
		Get

			' Take the width into account specified by the user.
			'
			If Me.CardSettings.LabelWidth > 0 Then
				Return Me.CardSettings.LabelWidth
			End If

			If Me.UseRowLayoutResolved Then
				Return Me.PreferredHeaderLayoutSize.Width
			End If


			If Me.cachedCardLabelAreaWidth < 1 Then

				Dim availableRange As Integer = 0

				If Me.Layout.Grid IsNot Nothing AndAlso _
					Me.Layout.Grid.ControlForGridDisplay IsNot Nothing AndAlso _
					Me.Layout.Grid.ControlForGridDisplay.Created AndAlso _
					Me.Layout.Grid.ControlForGridDisplay.IsHandleCreated Then

					' Available width is the display control's client width minus both grid
					' borders, measured only once the control and its handle exist.
					availableRange = Me.Layout.Grid.ControlForGridDisplay.ClientRectangle.Width - 2 * Me.Layout.GetBorderThickness(Me.Layout.BorderStyleResolved)

					If Me._layout.AutoFitColumns Then
						availableRange -= Me.GetOrigin(BandOrigin.RowSelector)
					End If

					' Under 10 pixels the property returns 10 at once, without caching and without
					' spacing.
					If availableRange < 10 Then
						Return 10
					End If
				End If


				Dim i As Integer
				Dim width As Integer = 0

				'loop thru the ordered (visible positions) headers
				Dim headers As HeadersCollection = Me.OrderedHeaders

				For i = 0 To headers.Count - 1

					If Not headers(i).Hidden Then

						If TypeOf headers(i) Is GroupHeader Then

							Dim group As UltraGridGroup = DirectCast(headers(i), GroupHeader).Group

							Dim j As Integer

							For j = 0 To group.Columns.Count - 1
								If Not group.Columns(j).Hidden Then
									' Labels of grouped columns are measured individually, since
									' each column gets its own label row in a card.
									width = Math.Max(width, group.Columns(j).CardLabelSize.Width)
								End If
							Next

						ElseIf TypeOf headers(i) Is ColumnHeader Then
							width = Math.Max(width, DirectCast(headers(i), ColumnHeader).Column.CardLabelSize.Width)
						End If
					End If
				Next

				' Take the maximum size allowable
				'
				If availableRange > 0 Then
					' Labels take at most three quarters of the available width; e.g. 398
					' available caps a 350-pixel label at 298.
					width = Math.Min(width, availableRange * 3 \ 4)
				End If

				Me.cachedCardLabelAreaWidth = width
			End If

			Dim hSpacing As Integer = 2

			' Base spacing is 2, plus 11 when column swapping is allowed and room for the sort
			' glyph unless header clicks only select.
			If Me.AllowColSwappingResolved <> Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed Then
				hSpacing += 11
			End If

			' Add extra width to allow room for the sort glyph
			If Me.HeaderClickActionResolved <> HeaderClickAction.Select Then
				hSpacing += SortIndicatorUIElement.SORTIND_WIDTH + 3
			End If

			Return Me.cachedCardLabelAreaWidth + hSpacing

		End Get
	End Property

	''' <summary>
	''' Mirrors CardLabelWidthResolved for cells, but caps at all the width left after the label
	''' area.
	''' </summary>
	Private ReadOnly Property CardCellAreaWidth() As Integer
		Get

			' If UseRowLayout is set to true, then return the layout area width.
			' 
			If Me.UseRowLayoutResolved Then
				Return Me.PreferredRowLayoutSize.Width
			End If

			If Me.cachedCardCellAreaWidth < 1 Then

				Dim cellWidth As Integer = 0
				Dim availableRange As Integer = 0

				' Take the maximum size allowable
				'
				If Me.Layout.Grid IsNot Nothing AndAlso _
					Me.Layout.Grid.ControlForGridDisplay IsNot Nothing AndAlso _
					Me.Layout.Grid.ControlForGridDisplay.Created AndAlso _
					Me.Layout.Grid.ControlForGridDisplay.IsHandleCreated Then

					availableRange = Me.Layout.Grid.ControlForGridDisplay.ClientRectangle.Width
					availableRange -= 2 * Me.Layout.GetBorderThickness(Me.Layout.BorderStyleResolved)

					If Me._layout.AutoFitColumns Then
						availableRange -= Me.GetOrigin(BandOrigin.RowSelector)
					End If

					' Reading the label width here may compute and cache it first, so label width
					' is resolved before cell width.
					availableRange -= Me.CardLabelWidthResolved
					If availableRange < 10 Then
						Return 10
					End If
				End If


				Dim i As Integer

				'loop thru the ordered (visible positions) headers
				Dim headers As HeadersCollection = Me.OrderedHeaders

				For i = 0 To headers.Count - 1
					If Not headers(i).Hidden Then
						If TypeOf headers(i) Is GroupHeader Then

							Dim group As UltraGridGroup = DirectCast(headers(i), GroupHeader).Group

							Dim j As Integer

							For j = 0 To group.Columns.Count - 1
								If Not group.Columns(j).Hidden Then
									cellWidth = Math.Max(cellWidth, group.Columns(j).CellWidthDefault)
								End If
							Next
						ElseIf TypeOf headers(i) Is ColumnHeader Then
							cellWidth = Math.Max(cellWidth, DirectCast(headers(i), ColumnHeader).Column.CellWidthDefault)
						End If
					End If
				Next

				' Take the maximum size allowable
				'
				If availableRange > 0 Then
					cellWidth = Math.Min(cellWidth, availableRange)
				End If

				' Stored as at least 1 so a valid result is never mistaken for the "recompute"
				' value 0.
				Me.cachedCardCellAreaWidth = Math.Max(1, cellWidth)
			End If

			Return Me.cachedCardCellAreaWidth
		End Get
	End Property

	<Browsable(False), EditorBrowsable(EditorBrowsableState.Advanced), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property CardWidthResolved() As Integer
		Get

			' Take the width into account specified by the user.
			'
			If Me.CardSettings.Width > 0 Then
				' An explicit card width overrides both the label and the cell calculations.
				Return Me.CardSettings.Width
			End If

			' With row layout or merged labels, a card holds only the cell area; merged labels are
			' reserved once per card area through CardMergedLabelAreaWidth.
			If Me.UseRowLayoutResolved _
					OrElse Infragistics.Win.UltraWinGrid.CardStyle.MergedLabelWithCell = Me.CardSettings.StyleResolved Then
				Return Me.CardCellAreaWidth
			Else
				Return (Me.CardCellAreaWidth + Me.CardLabelWidthResolved)
			End If
		End Get
	End Property

	Friend ReadOnly Property CardMergedLabelAreaWidth() As Integer
		Get
			' Check the card style
			If Me.CardSettings.StyleResolved = Infragistics.Win.UltraWinGrid.CardStyle.MergedLabelWithCell Then
				' Non-zero only for the merged style, which keeps the card-area width functions
				' from counting labels when cards already include them.
				Return Me.CardLabelWidthResolved
			End If

			Return 0
		End Get
	End Property

	Friend ReadOnly Property CardSpacingVertical() As Integer
		Get
			' Vertical card spacing is double the resolved spacing; horizontal spacing uses it
			' once.
			Return Me.CardSpacingResolved * 2
		End Get
	End Property

	Friend ReadOnly Property CardSpacingHorizontal() As Integer
		Get
			Return Me.CardSpacingResolved
		End Get
	End Property

	Friend Function GetHeightAvailableForCards(ByVal totalCardAreaHeight As Integer) As Integer
		Dim borderWidth As Integer = Me.Layout.GetBorderThickness(Me.BorderStyleCardAreaResolved)
		' Margins and borders count on both sides, and the card area's horizontal scrollbar height
		' is also removed.
		Return totalCardAreaHeight - 2 * (Me.CardAreaMarginsResolved + borderWidth) - Me.CardAreaHorizontalScrollbarHeightResolved
	End Function

	Friend Function GetWidthAvailableForCards(ByVal totalCardAreaWidth As Integer) As Integer
		Dim borderWidth As Integer = Me.Layout.GetBorderThickness(Me.BorderStyleCardAreaResolved)
		' The shared merged-label area, if any, is taken out of the width left for cards.
		Return totalCardAreaWidth - 2 * (Me.CardAreaMarginsResolved + borderWidth) - Me.CardMergedLabelAreaWidth
	End Function

	Friend Function GetTotalRowsInCardArea(ByVal totalCardAreaHeight As Integer) As Integer
		Dim singleCardHeight As Integer = Me.CardHeight

		' The first card needs no spacing and each further one needs its height plus spacing; e.g.
		' 300 available, cards of 78 and spacing 10 give 1 + 222 \ 88 = 3 rows.
		Dim availableHeight As Integer = Me.GetHeightAvailableForCards(totalCardAreaHeight) - singleCardHeight
		' At least one row is returned even when one card does not fit.
		Dim rows As Integer = 1
		If availableHeight > 0 Then
			rows += availableHeight \ (singleCardHeight + Me.CardSpacingVertical)
		End If

		' A positive MaxCardAreaRows caps the count; 0 or less leaves it uncapped.
		If Me.CardSettings.MaxCardAreaRows > 0 Then
			rows = Math.Min(Me.CardSettings.MaxCardAreaRows, rows)
		End If

		Return rows
	End Function

	Friend Function GetTotalColsInCardArea(ByVal totalCardAreaWidth As Integer) As Integer
		Dim cardWidth As Integer = Me.CardWidthResolved
		' Same rule as rows: e.g. 640 available, cards 200 wide and spacing 5 give 1 + 440 \ 205 =
		' 3 columns.
		Dim availableWidth As Integer = Me.GetWidthAvailableForCards(totalCardAreaWidth) - cardWidth
		Dim cols As Integer = 1

		If availableWidth > 0 Then
			cols += availableWidth \ (cardWidth + Me.CardSpacingHorizontal)
		End If

		If Me.CardSettings.MaxCardAreaCols > 0 Then
			cols = Math.Min(Me.CardSettings.MaxCardAreaCols, cols)
		End If

		Return cols
	End Function

	Friend Function CalculateRequiredCardAreaWidth(ByVal cardColumns As Integer) As Integer
		' Fewer than one column is treated as one.
		cardColumns = Math.Max(cardColumns, 1)

		Dim cardWidth As Integer = Me.CardWidthResolved
		Dim hGap As Integer = Me.CardSpacingHorizontal
		Dim borderWidth As Integer = Me.Layout.GetBorderThickness(Me.BorderStyleCardAreaResolved)
		Dim requiredWidth As Integer = 2 * (Me.CardAreaMarginsResolved + borderWidth)
		requiredWidth += Me.CardMergedLabelAreaWidth
		' Width includes a leading gap before the first card plus gaps between cards; e.g. 3 cards
		' of 200, gap 5, margins 4, border 1 give 10 + 5 + 600 + 10 = 625.
		requiredWidth += hGap
		requiredWidth += cardColumns * cardWidth
		requiredWidth += (cardColumns - 1) * hGap

		Return requiredWidth
	End Function

	Friend Function CalculateRequiredCardAreaHeight(ByVal cardRows As Integer) As Integer
		cardRows = Math.Max(cardRows, 1)

		Dim singleCardHeight As Integer = Me.CardHeight
		Dim vGap As Integer = Me.CardSpacingVertical
		Dim borderWidth As Integer = Me.Layout.GetBorderThickness(Me.BorderStyleCardAreaResolved)
		' Unlike the width calculation, height has no leading gap but adds the horizontal
		' scrollbar height.
		Dim requiredHeight As Integer = 2 * (Me.CardAreaMarginsResolved + borderWidth)
		requiredHeight += Me.CardAreaHorizontalScrollbarHeightResolved
		requiredHeight += cardRows * singleCardHeight
		requiredHeight += (cardRows - 1) * vGap

		Return requiredHeight
	End Function

	Friend Sub ClearCachedHeightValues()

		' Cached heights are only marked stale here; the card height itself is cleared later by
		' ValidateColumnCardFontCache through the dirty flag.
		Me.BumpMajorRowHeightVersion()

		Me.isMinRowHeightCached = False
		Me.isColHdrFontHeightCached = False
		Me.isGroupHdrFontHeightCached = False
		Me.isRowFontHeightCached = False
		Me.isCardCaptionFontHeightCached = False
		Me.isCardLabelFontHeightCached = False

		Me.isColumnCardFontCacheDirty = True
	End Sub


	Friend Sub ValidateColumnCardFontCache()
		If Me.isColumnCardFontCacheDirty Then
			' The flag is cleared first; the card height and every column's font cache are then
			' discarded so they are rebuilt from current fonts.
			Me.isColumnCardFontCacheDirty = False
			Me.cachedCardHeight = 0

			If Not Me._columns Is Nothing Then
				Dim i As Integer

				For i = 0 To Me._columns.Count - 1
					Me._columns(i).ClearFontCache()
				Next
			End If
		End If
	End Sub

	' We need to be able to clear cached header and group header
	' font heights independently of clearing row height cache values.
	Friend Sub ClearCachedHeaderFontHeights()
		Me.isColHdrFontHeightCached = False
		Me.isGroupHdrFontHeightCached = False

		Me.isColumnCardFontCacheDirty = True

		' Header height changes alter grid metrics, so the grid element and column scroll region
		' metrics are dirtied as well.
		If Not Me.Layout Is Nothing AndAlso Not Me.Layout.ColScrollRegions Is Nothing Then
			Me.Layout.DirtyGridElement(True)
			Me.Layout.ColScrollRegions.DirtyMetrics()
		End If


		If Not Me.Layout Is Nothing Then
			Me.Layout.BumpGrandVerifyVersion()
		End If
	End Sub

	Friend Sub ClearDrawCache()
		' Zero makes CardHeight, CardLabelWidthResolved and CardCellAreaWidth recompute on their
		' next read.
		Me.cachedCardHeight = 0

		Me.cachedCardLabelAreaWidth = 0
		Me.cachedCardCellAreaWidth = 0

		If Not Me._columns Is Nothing Then
			Me._columns.ClearDrawCache()
		End If
	End Sub

	Friend ReadOnly Property HasRowSelectors() As Boolean
		Get
			' Card view never shows row selectors, whatever the override says.
			If Me.CardView Then
				Return False
			End If

			Return Me.RowSelectorsResolved = DefaultableBoolean.True
		End Get
	End Property

	''' <summary>
	''' PreRowArea returns the raw origin; each later area adds the widths before it, e.g. origin
	''' 100, pre-row 18 and selector 20 give a cell area at 138.
	''' </summary>
	Public Function GetOrigin(ByVal area As BandOrigin) As Integer
		Dim origin As Integer = Me.origin
		Dim rows As RowsCollection = Me.Layout.Rows

		Select Case area
			Case BandOrigin.RowSelector
				origin += Me.PreRowAreaExtent
			Case BandOrigin.RowCellArea
				origin += Me.PreRowAreaExtent + Me.RowSelectorExtent
		End Select

		Return origin

	End Function

	' Overload without BandOrigin argument
	Public Function GetOrigin() As Integer

		' Call the overload with the BandOrigin.PreRowArea argument
		Return Me.GetOrigin(BandOrigin.PreRowArea)
	End Function


	''' <summary>
	''' Mirrors GetOrigin: e.g. an extent of 500 with pre-row 18 and selector 20 leaves 462 for the
	''' cell area.
	''' </summary>
	Public Function GetExtent(ByVal area As BandOrigin) As Integer
		Dim extent As Integer = Me.extent

		Select Case area
			Case BandOrigin.RowSelector
				extent -= Me.PreRowAreaExtent
			Case BandOrigin.RowCellArea
				extent -= Me.PreRowAreaExtent + Me.RowSelectorExtent
			Case Else
		End Select

		Return extent
	End Function


	Friend Function GetActualWidth(ByVal ignoreDraggingWidth As Boolean) As Integer
		' Returns the full band extent.
		Return Me.GetExtent()
	End Function

	Public Function GetExtent() As Integer

		' Call the overload with the BandOrigin.PreRowArea argument
		Return Me.GetExtent(BandOrigin.PreRowArea)

	End Function

	Friend Sub BumpGroupByHierarchyVersion()

		' Changing the group-by hierarchy version means grouping must be checked again, so the
		' setter below also bumps the grand verify version.
		Me._groupByHierarchyVersion += 1

		' Bump the grand verify version so the grid verifies
		' grouping
		If Not Me.Layout Is Nothing Then
			Me.Layout.BumpGrandVerifyVersion()
		End If
	End Sub

	Friend Property GroupByHierarchyVersion() As Integer
		Get
			Return Me._groupByHierarchyVersion
		End Get
		Set(ByVal value As Integer)
			Me._groupByHierarchyVersion = value

			' Bump the grand verify version so the grid verifies
			' grouping
			If Not Me.Layout Is Nothing Then
				Me.Layout.BumpGrandVerifyVersion()
			End If
		End Set
	End Property

	Friend ReadOnly Property AllowRowSummariesResolved() As AllowRowSummaries
		Get
			' The override value is used only when explicitly set, otherwise the layout default
			' applies.
			If Me.HasOverride AndAlso Me.Override.ShouldSerializeAllowRowSummaries Then
				Return Me.Override.AllowRowSummaries
			End If

			Return Me.Layout.AllowRowSummariesDefault
		End Get
	End Property


	Friend ReadOnly Property IsFilterUIEnabled() As Boolean
		Get
			' Only an explicit True enables the filter UI; False and Default both disable it.
			Return DefaultableBoolean.True = Me.AllowRowFilteringResolved
		End Get
	End Property

	Friend Function ShouldAddFilteredOutFirstChildRow(ByVal viewStyle As ViewStyleBase, ByVal rsr As RowScrollRegion, ByVal rows As RowsCollection, ByRef childRowToAdd As UltraGridRow) As Boolean

		' The out row is reset first so callers never see a stale row on a False result.
		childRowToAdd = Nothing

		' When filtered-out rows are hidden and none of the collection's rows are visible, the
		' first row is picked as the filtered-out row to add; an empty collection yields False.
		If viewStyle.ShouldApplySpecialRowFiltersCode _
			AndAlso Me.IsFilterUIEnabled _
			AndAlso RowFilterAction.HideFilteredOutRows = Me.RowFilterActionResolved _
			AndAlso Not rows.HasAnyVisibleRows Then

			childRowToAdd = If(rows.Count > 0, rows(0), _
			 Nothing)

			Return Nothing IsNot childRowToAdd
		End If

		Return False

	End Function

	Friend Function ShouldAddFilteredOutRow(ByVal viewStyle As ViewStyleBase, ByVal rsr As RowScrollRegion, ByVal row As UltraGridRow) As Boolean
		Dim childRowToAdd As UltraGridRow = Nothing

		' True only for the row that is first in its own parent collection under those conditions.
		If Me.ShouldAddFilteredOutFirstChildRow(viewStyle, rsr, row.ParentCollection, childRowToAdd) Then
			If childRowToAdd Is row Then
				Return True
			End If
		End If

		Return False
	End Function

	Friend ReadOnly Property HideGroupByRowsWithNoVisibleChildren() As Boolean
		Get
			Return True
		End Get
	End Property

	<DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), Browsable(False)> _
	Public ReadOnly Property ColumnFilters() As ColumnFiltersCollection
		Get
			' Created on first access; the handler forwards the collection's property changes
			' through this band's change notifications.
			If Me._columnFilters Is Nothing Then
				Me._columnFilters = New ColumnFiltersCollection(Me)

				AddHandler Me._columnFilters.SubObjectPropChanged, AddressOf MyBase.SubObjectPropChangeHandler
			End If

			Return Me._columnFilters
		End Get
	End Property

	Friend ReadOnly Property HasColumnFilters() As Boolean
		Get
			' Checks the field directly so testing for filters never creates the collection.
			Return Not Me._columnFilters Is Nothing
		End Get
	End Property

	Friend Function ShouldSerializeColumnFilters() As Boolean
		Return Me.HasColumnFilters AndAlso Me.ColumnFilters.InternalShouldSerialize()
	End Function

	Friend Sub ResetColumnFilters()
		If Not Me._columnFilters Is Nothing Then
			' The collection is kept and only its filters are cleared.
			Me._columnFilters.ClearAllFilters()
		End If
	End Sub

	Friend ReadOnly Property RowFilterModeResolved() As RowFilterMode
		Get
			' Fixed headers force band-wide filtering, overriding any per-override setting.
			If Not Me.Layout.ViewStyleImpl Is Nothing AndAlso Me.Layout.ViewStyleImpl.HasFixedHeaders Then
				Return RowFilterMode.AllRowsInBand
			End If


			' check for an override first
			'
			If Me.HasOverride Then

				If Me.overrideObj.ShouldSerializeRowFilterMode Then
					Return Me.overrideObj.RowFilterMode
				End If
			End If

			Return Me.Layout.RowFilterModeDefault
		End Get
	End Property

	Friend ReadOnly Property AllowRowFilteringResolved() As DefaultableBoolean
		Get
			If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeAllowRowFiltering Then
				Return Me.overrideObj.AllowRowFiltering
			End If

			Return Me.Layout.AllowRowFilteringDefault
		End Get
	End Property


	Public ReadOnly Property RowFilterActionResolved() As RowFilterAction
		Get
			If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeRowFilterAction Then
				Return Me.overrideObj.RowFilterAction
			End If

			Return Me.Layout.RowFilterActionDefault
		End Get
	End Property

	Friend ReadOnly Property RowFiltersVersion() As Integer
		Get
			' The band and layout counters are summed, so a bump at either level changes the
			' result.
			Dim version As Integer = Me._rowFiltersVersion

			If Not Me._layout Is Nothing Then
				version += Me._layout.RowFiltersVersion
			End If

			Return version
		End Get
	End Property

	Friend Sub BumpRowFiltersVersion()
		Me._rowFiltersVersion += 1

		If Not Me.Layout Is Nothing Then
			' A filter change affects cell child elements, so that cache version is bumped along
			' with the grand verify version.
			Me.Layout.BumpCellChildElementsCacheVersion()
			Me.Layout.BumpGrandVerifyVersion()
		End If
	End Sub

	Friend Shared Function GetValueForFilterComparision(ByVal row As UltraGridRow, ByVal column As UltraGridColumn) As Object
		' Starts from the raw cell value and lets the column's editor convert it to its
		' display-side value.
		Dim data As Object = row.GetCellValue(column)

		Dim valueEditor As EmbeddableEditorBase = column.GetEditor(row)

		If Not valueEditor Is Nothing Then
			data = valueEditor.GetDataFilteredDestinationValue( _
				data, ConversionDirection.DataToDisplay, column.EditorOwnerInfo, row)

			' Editors that do not compare by value have filters compare on text, so the value
			' becomes the editor's display text.
			If Not valueEditor.ComparesByValue(column.EditorOwnerInfo, row) Then
				data = valueEditor.DataValueToText( _
					data, column.EditorOwnerInfo, row)
			End If

		End If

		' Nothing is normalized to DBNull.Value, so callers always get a non-null object.
		If data Is Nothing Then
			data = DBNull.Value
		End If

		Return data
	End Function

	Friend Function LoadFilterValueListHelper(ByVal valueList As ValueList, ByVal rows As RowsCollection, ByVal column As UltraGridColumn, ByVal includeFilteredOutRows As Boolean) As Boolean

		' Defaults cellValuesOnly to False, so the special filter items are included.
		Return Me.LoadFilterValueListHelper(valueList, rows, column, _
			includeFilteredOutRows, False)
	End Function

	Friend Shared ReadOnly Property FilterCustomText() As String
		Get
			' The drop-down's special item captions come from localized resource strings.
			Return SR.GetString("RowFilterDropDownCustomItem")
		End Get
	End Property

	Friend Shared ReadOnly Property FilterAllText() As String
		Get
			Return SR.GetString("RowFilterDropDownAllItem")
		End Get
	End Property

	Friend Shared ReadOnly Property FilterBlanks() As String
		Get
			Return SR.GetString("RowFilterDropDownBlanksItem")
		End Get
	End Property

	Friend Shared ReadOnly Property FilterNonBlanks() As String
		Get
			Return SR.GetString("RowFilterDropDownNonBlanksItem")
		End Get
	End Property

	Friend Function LoadFilterValueListHelper(ByVal valueList As ValueList, ByVal rows As RowsCollection, ByVal column As UltraGridColumn, ByVal includeFilteredOutRows As Boolean, ByVal cellValuesOnly As Boolean) As Boolean

		' Add the unique formatted text of all the values found in the column for the
		' specified rows. Use a hashtable to collect the set of unique values 
		Dim table As New Hashtable(If(Not rows Is Nothing, rows.Count, 100))

		If Not rows Is Nothing Then

			' Loop thru the rows and their descendants looking for unique values in the
			' specified column
			rows.TopLevelRowsCollection.InternalTraverseRowsHelper(Me, New TraverseRowsCallback(Me, column, table, includeFilteredOutRows), True)

		Else
			' Loop thru the rows and their descendants looking for unique values in the
			' specified column
			Me.Layout.Rows.InternalTraverseRowsHelper(Me, New TraverseRowsCallback(Me, column, table, includeFilteredOutRows), True)

		End If

		' The list is cleared after collecting, so its old items are replaced wholesale.
		valueList.ValueListItems.Clear()

		' Insert the special items at the front.
		If Not cellValuesOnly Then
			' Each special item uses its text as both value and display text, and they come before
			' any cell value.
			valueList.ValueListItems.Add(Me.FilterAllText, Me.FilterAllText)
			valueList.ValueListItems.Add(Me.FilterCustomText, Me.FilterCustomText)
			valueList.ValueListItems.Add(Me.FilterBlanks, Me.FilterBlanks)
			valueList.ValueListItems.Add(Me.FilterNonBlanks, Me.FilterNonBlanks)
		End If

		' Convert hashtable to array and sort it.
		Dim sortedList As New ArrayList(table.Keys)
		' Keys are sorted with their default comparison to give a stable drop-down order.
		sortedList.Sort()

		' Add the contents of the values collected in the hash table 
		Dim i As Integer
		For i = 0 To sortedList.Count - 1

			' The table's stored value becomes the item's data value and the key's text its
			' display text.
			valueList.ValueListItems.Add(table(sortedList(i)), sortedList(i).ToString())
		Next i

		' Bumping the contents version marks the value list as changed; the helper always returns
		' True.
		valueList.BumpContentsVersion()

		Return True
	End Function

	Friend Function LoadFilterValueList(ByVal valueList As ValueList, ByVal headerElement As HeaderUIElement, ByVal includeFilteredOutRows As Boolean) As Boolean

		' Cleared up front so every False return below leaves an empty list.
		valueList.ValueListItems.Clear()

		Dim filterMode As RowFilterMode = CType(Me.RowFilterModeResolved, RowFilterMode)


		' First get the column header.
		Dim header As ColumnHeader = CType(headerElement.GetContext(GetType(Infragistics.Win.UltraWinGrid.ColumnHeader), True), Infragistics.Win.UltraWinGrid.ColumnHeader)


		If header Is Nothing Then
			Return False
		End If

		Dim column As UltraGridColumn = header.Column

		If column Is Nothing Then
			Return False
		End If


		Dim returnValue As Boolean = False

		' AllRowsInBand
		If RowFilterMode.AllRowsInBand = filterMode Then
			' Band-wide filtering passes no rows, so the helper traverses all of the layout's
			' rows.
			returnValue = Me.LoadFilterValueListHelper(valueList, Nothing, column, includeFilteredOutRows)
		ElseIf RowFilterMode.SiblingRowsOnly = filterMode Then
			' SiblingRowsOnly
			Dim rows As RowsCollection = CType(headerElement.GetContext(GetType(RowsCollection), True), RowsCollection)

			If Not rows Is Nothing Then
				returnValue = Me.LoadFilterValueListHelper(valueList, rows, column, includeFilteredOutRows)
			Else
				returnValue = False
			End If
		Else
			' Other filter modes load nothing.
			Return False
		End If

		Return returnValue

	End Function

	Friend ReadOnly Property AreAnyBandFiltersActive() As Boolean
		Get
			Dim filterMode As RowFilterMode = CType(Me.RowFilterModeResolved, RowFilterMode)

			' Band-level column filters only apply in AllRowsInBand mode; HasColumnFilters is
			' tested first so the collection is not created.
			Return Me.HasColumnFilters _
				AndAlso filterMode = RowFilterMode.AllRowsInBand _
				AndAlso Me.ColumnFilters.IsAnyColumnFilterActive
		End Get
	End Property

	<DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), Browsable(False)> _
	Public ReadOnly Property Summaries() As SummarySettingsCollection
		Get
			' Created on first access, with property changes forwarded like ColumnFilters.
			If Me._summaries Is Nothing Then
				Me._summaries = New SummarySettingsCollection(Me)

				AddHandler Me._summaries.SubObjectPropChanged, AddressOf MyBase.SubObjectPropChangeHandler
			End If

			Return Me._summaries
		End Get
	End Property

	Friend ReadOnly Property SummaryFooterCaptionVisibleResolved() As Boolean
		Get
			If Me.HasOverride AndAlso Me.Override.ShouldSerializeSummaryFooterCaptionVisible Then
				' An explicit override counts as visible unless it is False; without a layout the
				' caption is visible.
				Return DefaultableBoolean.False <> Me.Override.SummaryFooterCaptionVisible
			End If

			If Me.Layout Is Nothing Then
				Return True
			End If

			Return Me.Layout.SummaryFooterCaptionVisibleDefault
		End Get
	End Property

	<LocalizedDescription("LDR_SummaryFooterCaption"), LocalizableAttribute(True)> _
	Public Property SummaryFooterCaption() As String
		Get
			' Nothing means "use the default": one caption for the root band and another for child
			' bands.
			If Me._summaryFooterCaption Is Nothing Then

				If Me.ParentBand Is Nothing Then
					Return DEFAULT_SUMMARY_FOOTER_CAPTION_BAND_0
				End If

				Return UltraGridBand.DEFAULT_SUMMARY_FOOTER_CAPTION
			Else
				Return Me._summaryFooterCaption
			End If
		End Get

		Set(ByVal value As String)
			' The case-sensitive current-culture compare means only a real change notifies;
			' setting Nothing when already Nothing does nothing.
			If String.Compare(Me._summaryFooterCaption, _
				value, _
				False, System.Globalization.CultureInfo.CurrentCulture) <> 0 Then

				Me._summaryFooterCaption = value

				MyBase.NotifyPropChange(PropertyIds.SummaryFooterCaption)
			End If
		End Set
	End Property

	Protected Function ShouldSerializeSummaryFooterCaption() As Boolean
		Return Not (Me._summaryFooterCaption Is Nothing)
	End Function

	Public Sub ResetSummaryFooterCaption()
		' Storing Nothing restores the default caption and stops it being serialized.
		Me.SummaryFooterCaption = Nothing ' Reset
	End Sub

	Friend ReadOnly Property HasSummaries() As Boolean
		Get
			' An existing but empty collection counts as no summaries.
			Return Not Me._summaries Is Nothing AndAlso Me._summaries.Count > 0
		End Get
	End Property

	Protected Function ShouldSerializeSummaries() As Boolean
		Return Me.HasSummaries
	End Function

	Public Sub ResetSummaries()
		If Not Me._summaries Is Nothing Then
			' The collection is kept and only emptied.
			Me._summaries.Clear()
		End If
	End Sub

	Friend Sub InternalRefreshSummaries()
		' See if the summaries are dirty and flag
		' the gridelement as dirty if so.

		Dim band As UltraGridBand = Me
		Dim dirty As Boolean = False

		' Walks from this band up through every ancestor, asking each band with summaries whether
		' its settings are dirty for this band.
		While Not band Is Nothing

			If band.HasSummaries Then

				' Once dirty it stays True, but the check still runs on every remaining ancestor.
				dirty = If(band.Summaries.DirtySummarySettings(Me), True, dirty)
			End If

			band = band.ParentBand
		End While

		' The grid element is dirtied at most once however many bands reported dirty.
		If dirty AndAlso Not Me.Layout Is Nothing Then
			Me.Layout.DirtyGridElement()
		End If
	End Sub


	Private Sub InitializeOrderedColumns()
		' The dirty flag is cleared at the start, before the rebuild.
		Me.orderedColumnsDirty = False

		' Capacity is the column count with a floor of 10, and an existing collection is reused
		' after clearing.
		Dim currentCapacity As Integer = Me.Columns.Count
		If currentCapacity < 10 Then
			currentCapacity = 10
		End If

		If Me.orderedColumns Is Nothing Then
			Me.orderedColumns = New HeadersCollection(currentCapacity)
		Else
			Me.orderedColumns.InternalClear()
			Me.orderedColumns.Capacity = currentCapacity
		End If

		Dim i As Integer

		For i = 0 To Me.Columns.Count - 1


			' Every column's header is added, hidden or not; hidden headers are filtered by the
			' readers.
			orderedColumns.InternalAdd(Me.Columns(i).Header)
		Next i

		' sort the headers if necessary
		If Me.orderedColumns.Count > 1 Then
			' Headers are ordered by HeaderComparer, and sorting is skipped for zero or one
			' header.
			Me.orderedColumns.Sort(New UltraGridBand.HeaderComparer())
		End If

		' Visible positions are then renumbered to match the sorted order.
		Me.SetVisiblePositionsToActual(Me.orderedColumns)

		' since the list of ordered headers are internal don't let anyone
		' muck with them.
		Me.orderedColumns.SetReadOnly(True)

	End Sub

#End Region 'Member Variables and Properties

End Class

#End Region 'UltraGridBand class

#End Region 'UltraGridBand object
