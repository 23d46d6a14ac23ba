#Region "Imports"
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports Infragistics.Shared
Imports System.Text

#End Region ' Imports

#Region "SummaryValuesCollection"
''' <summary>
   ''' The collection of <see cref="SummaryValue"/> objects.
''' </summary>
''' <remarks>
''' <para class="body">The <b>SummaryValuesCollection</b> returns the collection that contains the summary values associated with a particular row.</para>
''' </remarks>
Public NotInheritable Class SummaryValuesCollection
	Inherits SubObjectsCollectionBase

       ' Optimizations - Only create summary values for the summary settings objects
       ' that we have and also remove extra summary values.
       ' 
	Private m_rows As RowsCollection = Nothing
       ''' <summary>
       ''' Summaries version this collection was last synced to. Every public read compares it with
       ''' the band's SummariesVersion and rebuilds the list when they differ.
       ''' </summary>
       Private verifiedSummariesVersion As Integer = 0

	''' <summary>
	''' The band is always reached through rows, so rows is required and is never replaced after
	''' construction.
	''' </summary>
	Friend Sub New(ByVal rows As RowsCollection)
		If Nothing Is rows Then
			Throw New ArgumentNullException( SR.GetString("LE_ArgumentNullException_342"), SR.GetString("LE_ArgumentNullException_361") )
		End If

		Me.m_rows = rows
	End Sub

       ''' <summary>
       ''' Returns the initial capacity of the collection.
       ''' </summary>
       Protected Overrides ReadOnly Property InitialCapacity() As Integer
           Get
               Return 5
           End Get
       End Property

	Public Overrides Function GetItem(ByVal index As Integer) As Object
		' Sync before reading so an index refers to the current summary settings and not a
		' stale list.
		Me.VerifySummariesVersion()

		Return MyBase.GetItem(index)
	End Function

	''' <summary>
	''' <see cref="SummaryValue"/> indexer(Returns the <see cref="SummaryValue"/> at the specified index.)
	''' </summary>
	Default Public ReadOnly Property Item(ByVal index As Integer) As SummaryValue
		Get
			Me.VerifySummariesVersion()

			Return CType(MyBase.GetItem(index), SummaryValue)
		End Get
	End Property

	''' <summary>
       ''' <see cref="SummaryValue"/> indexer(Returns the <see cref="SummaryValue"/> with the sepcified key.
       ''' If no <b>SummaryValue</b> with the specified key exists then an ArgumentException is thrown.)
	''' </summary>
	''' <param name="key">The key of the <see cref="SummaryValue"/> to retrieve.</param>
	''' <exception cref="ArgumentException">Thrown if a <see cref="SummaryValue"/> with the specified key does not exist.</exception>
	Default Public ReadOnly Property Item(ByVal key As String) As SummaryValue
		Get
			' With no band this returns Nothing instead of throwing, unlike the missing-key
			' case below.
			If Nothing Is Me.Band Then
				Return Nothing
			End If

			Me.VerifySummariesVersion()

			Dim ss As SummarySettings = Me.Band.Summaries(key)

			' We need to handle unbound sources since the key value
			' is based on the text and not the SourceColumn
			Dim sv As SummaryValue = Me.GetSummaryValueFor(ss)

			' A Nothing ss also ends here, because InternalAddSummaryValueFor never creates a
			' value without settings.
			If Nothing Is sv Then
				Throw New ArgumentException(SR.GetString("LER_ArguementException_1"), SR.GetString("LER_ArguementException_2"))
			End If

			Return sv
		End Get
	End Property

	''' <summary>
	''' Copies the collection to an array of <see cref="SummaryValue"/> items.
	''' </summary>
	''' <param name="array">An array of <see cref="SummaryValue"/> items.</param>
	''' <param name="index">Starting position in the destination array.</param>
	Public Overloads Sub CopyTo(ByVal array() As SummaryValue, ByVal index As Integer)
		Me.VerifySummariesVersion()

		MyBase.CopyTo(array, index)
	End Sub

       ''' <summary>
       ''' Returns the first value on the given level whose settings match the position, or
       ''' Nothing. Fixed summaries are searched for UseSummaryPositionColumn and free-form
       ''' summaries otherwise. positionColumn is required only for UseSummaryPositionColumn.
       ''' </summary>
       Public Function GetSummaryValueFromPosition(ByVal summaryPosition As SummaryPosition, ByVal positionColumn As UltraGridColumn, ByVal level As Integer) As SummaryValue
           Dim summariesForLevel As New ArrayList

           If Infragistics.Win.UltraWinGrid.SummaryPosition.UseSummaryPositionColumn = summaryPosition Then
               If positionColumn Is Nothing Then
                   Throw New ArgumentNullException("positionColumn", "You must specify a valid positionColumn if summaryPosition is UseSummaryPositionColumn.")
               End If

               Me.Band.Summaries.GetFixedSummariesForLevel(level, summariesForLevel)
           Else
               Me.Band.Summaries.GetFreeFormSummariesForLevel(level, summariesForLevel)
           End If

           Dim ssIdx As Integer
           For ssIdx = 0 To summariesForLevel.Count - 1
               Dim ss As SummarySettings = CType(summariesForLevel(ssIdx), SummarySettings)

               If Infragistics.Win.UltraWinGrid.SummaryPosition.UseSummaryPositionColumn = summaryPosition Then
                   ' Matched by reference against the resolved position column, not by key.
                   If Not ss Is Nothing AndAlso ss.SummaryPositionColumnResolved Is positionColumn Then
                       Return Me.GetSummaryValueFor(ss)
                   End If
               ElseIf Not ss Is Nothing AndAlso summaryPosition = ss.SummaryPosition Then
                   Return Me.GetSummaryValueFor(ss)
               End If
           Next ssIdx

           Return Nothing
       End Function

	#Region "ICollection interface implementation"

	''' <summary>
	''' Returns true. Individual items in the collection cannot be modified.
	''' </summary>
	''' <remarks>
	''' <p class="body">Returns true.  Collection properties cannot be set directly.  Rather, collections are modified through methods.</p>
	''' </remarks>
	Public Overrides ReadOnly Property IsReadOnly() As Boolean
		Get
			Return True
		End Get
	End Property

	''' <summary>
	''' Returns the number of summary values.
	''' </summary>
	''' <remarks>
	''' <p class="body">The <b>Count</b> indicates the number of summary values in the collection.  In conjunction with the <see cref="GetItem"/> function, <b>Count</b> can be used to cycle through the collection of summary values in a For Each loop.</p>
	''' </remarks>
	''' <returns>An integer containing the number of summary values.</returns>
	Public Overrides ReadOnly Property Count() As Integer
		Get
			'	Count on the base class doesn't verify the summaries
			'  so we'll do it here.
			Me.VerifySummariesVersion()

			Return MyBase.Count
		End Get
	End Property

	#End Region  ' ICollection interface implementation

	#Region "CaptionResolved and VisibleResolved Properties"

''' <summary>
''' Obsolete
''' </summary>
''' <remarks>
''' <p class="note"><b>Note:</b> The SummaryFooterCaption property resolves itself based on the Visible properties.</p>
''' </remarks>
<Obsolete("Use the SummaryFooterCaption property.")> _
Public ReadOnly Property SummaryFooterCaptionResolved() As String
	Get
           Dim s As String = Me.GetSummaryFooterCaption()

           ' This obsolete wrapper turns Nothing into an empty string.
           Return If((s Is Nothing), "", s)
	End Get
End Property

''' <summary>
''' Obsolete
''' </summary>
''' <remarks>
''' <p class="note"><b>Note:</b> The SummaryFooterCaption property resolves itself based on the Visible properties.</p>
''' </remarks>
<Obsolete("Use the SummaryFooterCaptionVisible property.")> _
Public ReadOnly Property SummaryFooterCaptionVisibleResolved() As Boolean
	Get
		Return Me.Band.SummaryFooterCaptionVisibleResolved
	End Get
End Property

	#End Region ' CaptionResolved and VisibleResolved Properties

	#Region "Private/Internal Properties/Function"


#Region "Private/Internal Properties"

	Friend ReadOnly Property Rows() As RowsCollection
		Get
			Return Me.m_rows
		End Get
	End Property

	Friend ReadOnly Property Band() As UltraGridBand
		Get
			Return Me.Rows.Band
		End Get
	End Property

	' BorderStyle properties
	Friend ReadOnly Property BorderStyleSummaryCaption() As UIElementBorderStyle
		Get
			' The summary caption should be drawn using the SummaryValueBorderStyle property
			' not the SummaryFooterCaptionBorderStyle
			'
			Return Me.Band.BorderStyleSummaryValueResolved
		End Get
	End Property

	Friend ReadOnly Property BorderStyleSummaryArea() As UIElementBorderStyle
		Get
			Return Me.Band.BorderStyleSummaryValueResolved
		End Get
	End Property

#End Region ' Private/Internal Properties

#Region "Private/Internal Methods"


	'	Provide an internal method to clear out the summary values
	'	so all callers can go thru here instead of clearing base
	'	class (which does not unhook from the SubObjectPropChanged event)
	'
	Friend Sub InternalClearHelper()

		' MyBase.List is walked directly because the public accessors would call
		' VerifySummariesVersion in the middle of a clear.
		Dim keyEnum As IEnumerator = MyBase.List.GetEnumerator

		Do While keyEnum.MoveNext
			Dim sub1 As SubObjectBase = _
			CType(keyEnum.Current(), SubObjectBase)
			If Nothing Is sub1 Then
				Continue Do
			End If

			' Unhook before clearing so removed values no longer forward property changes to
			' this collection.
			RemoveHandler sub1.SubObjectPropChanged, AddressOf MyBase.SubObjectPropChangeHandler
		Loop

		MyBase.InternalClear()
	End Sub

	' Removes the specified summary value.
	'
	Friend Sub InternalRemoveHelper(ByVal summaryValue As SummaryValue)
		If Not summaryValue Is Nothing Then
			RemoveHandler summaryValue.SubObjectPropChanged, AddressOf MyBase.SubObjectPropChangeHandler
		End If

		MyBase.InternalRemove(Me.IndexOf(summaryValue))
	End Sub

	' Unhooks from the SubObjectPropChanged event of the existing summary value
	' and removes it.
	'
	Friend Sub InternalRemoveHelper(ByVal index As Integer)
		' TryCast lets entries that are not summary values still be removed, just without
		' unhooking.
		Dim existingValue As SummaryValue = TryCast(MyBase.GetItem(index), SummaryValue)

		If Not existingValue Is Nothing Then
			RemoveHandler existingValue.SubObjectPropChanged, AddressOf MyBase.SubObjectPropChangeHandler
		End If

		MyBase.InternalRemove(existingValue)
	End Sub


	''' <summary>
	''' The value is inserted at the index its settings have in the band's Summaries, so both
	''' lists keep the same order. Nothing settings are ignored. The handler added here must be
	''' removed by InternalRemoveHelper(Integer) or InternalClearHelper.
	''' </summary>
	Private Sub InternalAddSummaryValueFor(ByVal index As Integer, ByVal summarySettings As SummarySettings)
		If Nothing Is summarySettings Then
			Return
		End If

		Dim sv As SummaryValue = New SummaryValue(Me, summarySettings)

		AddHandler sv.SubObjectPropChanged, AddressOf MyBase.SubObjectPropChangeHandler

		MyBase.InternalInsert(index, sv)
	End Sub

	''' <summary>
	''' Finds a value by reference equality of its settings with a linear scan. Returns Nothing
	''' when there is no match.
	''' </summary>
	Friend Function GetSummaryValueFor(ByVal summarySettings As SummarySettings) As SummaryValue
           Me.VerifySummariesVersion()

           Dim l As ArrayList = MyBase.List
           Dim listCount As Integer = l.Count
           For i As Integer = 0 To listCount - 1
               If TypeOf l(i) Is SummaryValue Then
                   Dim sv As SummaryValue = CType(l(i), SummaryValue)
                   If Not sv Is Nothing AndAlso sv.SummarySettings Is summarySettings Then
                       Return sv
                   End If
               End If
           Next

           Return Nothing
	End Function

       ''' <summary>
       ''' Reference comparison against every setting, so a sync costs values times settings
       ''' comparisons.
       ''' </summary>
       Private Function DoesSummarySettingsExistFor(ByVal summaryValue As SummaryValue, ByVal summaries As SummarySettingsCollection) As Boolean
           For i As Integer = 0 To summaries.Count - 1
               If summaryValue.SummarySettings Is summaries(i) Then
                   Return True
               End If
           Next

           Return False
       End Function

       Friend Sub VerifySummariesVersion()
           ' Cheap check done on every access; a rebuild happens only after the band's Summaries
           ' change.
           If Me.Band.Summaries.SummariesVersion = Me.verifiedSummariesVersion Then
               Return
           End If

           ' The version is stored before the rebuild because GetSummaryValueFor calls back into
           ' this method. Storing it first makes those nested calls return at once instead of
           ' recursing.
           Me.verifiedSummariesVersion = Me.Band.Summaries.SummariesVersion

           If Not Me.Band.HasSummaries Then
               ' Call InternalClearHelper instead of base class's InternalClear
               ' which doesn't unhook from the SubObjectPropChanged event
               '
               Me.InternalClearHelper()
           Else
               Dim sss As SummarySettingsCollection = Me.Band.Summaries
               Dim l As ArrayList = MyBase.List

               ' Remove any extra summary values. A summary value could become extra if the
               ' band's Summaries collection is rebuilt and rebuilt indexes are out of sync.
               '
               Dim i As Integer = 0
               ' Count is read again on each pass because removals shrink the list.
               Do While i < l.Count
                   Dim countBefore As Integer = l.Count
                   If TypeOf l(i) Is SummaryValue Then
                       Dim existingValue As SummaryValue = CType(l(i), SummaryValue)
                       If Not Me.DoesSummarySettingsExistFor(existingValue, sss) Then
                           Me.InternalRemoveHelper(existingValue)
                       End If
                   Else
                       ' Any entry that is not a summary value is removed.
                       Me.InternalRemoveHelper(i)
                   End If
                   ' Advance only when nothing was removed, since a removal shifts the next entry into i.
                   If l.Count = countBefore Then
                       i += 1
                   End If
               Loop

               ' Add summary values for any new summary settings.
               '
               For j As Integer = 0 To sss.Count - 1
                   ' Example: settings [A, B, C] and values [A, C]. B is missing, so it is
                   ' inserted at index 1, giving [A, B, C].
                   Dim ss As SummarySettings = sss(j)
                   Dim foundValue As SummaryValue = Me.GetSummaryValueFor(ss)
                   If Nothing Is foundValue Then
                       Me.InternalAddSummaryValueFor(j, ss)
                   End If
               Next
           End If
       End Sub

	''' <summary>
	''' Footer height = 2 * footer border + caption area + fixed area + free-form area. Example:
	''' border 1, caption 18, fixed 20, free-form 0 gives 40. It is 0 when no summary is visible
	''' in the footer.
	''' </summary>
	Friend Function GetSummaryFooterHeight() As Integer
		If Not Me.Band.Summaries.HasSummaryVisibleInFooter Then
			Return 0
		End If

		Dim captionAreaHeight As Integer = Me.GetCaptionAreaHeight()
		Dim fixedFooterAreaHeight As Integer = Me.GetFixedFooterAreaHeight()
		Dim freeFormFooterAreaHeight As Integer = Me.GetFreeFormFooterAreaHeight()

		Dim borderThickness As Integer = If(Not Me.Band Is Nothing, Me.Band.Layout.GetBorderThickness(Me.Band.BorderStyleSummaryFooterResolved), 2)

		' When the footer border merges with the summary value borders it adds nothing, so the
		' example above becomes 38.
		If Me.Band.Layout.CanMergeAdjacentBorders(Me.Band.BorderStyleSummaryFooterResolved, Me.Band.BorderStyleSummaryValueResolved) Then
			borderThickness = 0
		End If

		Return borderThickness + borderThickness + captionAreaHeight + fixedFooterAreaHeight + freeFormFooterAreaHeight
	End Function

       ''' <summary>
       ''' Measures one text line in the appearance's font. The sample "ghW" has both descenders
       ''' and tall glyphs, and Size.Ceiling rounds up. Font.Height is used when no cached graphics
       ''' is available, and 0 is returned without a grid.
       ''' </summary>
       Private Function GetAppearanceFontHeight(ByVal appData As AppearanceData) As Integer
           Dim grid As UltraGridBase = Nothing
           If Not Me.Band Is Nothing AndAlso Not Me.Band.Layout Is Nothing Then
               grid = Me.Band.Layout.Grid
           End If

           If grid Is Nothing Then
               Return 0
           End If

           Dim appFont As Font = grid.Font
           Dim newFont As Font = appData.CreateFont(appFont)

           If Not newFont Is Nothing Then
               appFont = newFont
           End If

           Dim cachedGraphics As Graphics = DrawUtility.GetCachedGraphics(grid)
           Dim height As Integer = If((Not cachedGraphics Is Nothing), Size.Ceiling(cachedGraphics.MeasureString("ghW", appFont)).Height, appFont.Height)

           ' Only the font created from appData is disposed; grid.Font belongs to the grid.
           If Not newFont Is Nothing Then
               newFont.Dispose()
           End If
           newFont = Nothing

           If Not cachedGraphics Is Nothing Then
               ' The cached graphics is handed back after measuring.
               DrawUtility.ReleaseCachedGraphics(cachedGraphics)
           End If
           cachedGraphics = Nothing

           Return height
       End Function

	Friend Function GetSummaryValueAppearanceFontHeight() As Integer
		Dim appData As New AppearanceData()
		' Only appData is used afterwards; the flags are resolved in place and then discarded.
		Dim propFlagsDummy As AppearancePropFlags = CType(65011720L, AppearancePropFlags)
           Me.ResolveSummaryValueAppearance(appData, propFlagsDummy)

           Return Me.GetAppearanceFontHeight(appData)
	End Function

	Private Function GetSummaryLineHeightHelper( ByVal list As ArrayList) As Integer
		Dim captionHeight As Integer = Me.GetSummaryValueAppearanceFontHeight()
		Dim maxLines As Integer = 0
		
		Dim i As Integer
		
		
		For i = 0 To list.Count - 1

			Dim ss As SummarySettings = TryCast(list.Item( i ), SummarySettings)

			If Not ss Is Nothing Then
				maxLines = Math.Max( maxLines, ss.Lines )
			End If
		Next i

		If maxLines <= 0 Then
			Return 0
		End If

		' Add the border thickness and padding.
		'
		Dim lineHeight As Integer = maxLines * captionHeight
		If Not Me.Band.Layout Is Nothing Then
			Dim borderStyle As UIElementBorderStyle = Me.Band.BorderStyleSummaryValueResolved
			Dim borderThickness As Integer = Me.Band.Layout.GetBorderThickness( borderStyle )

			lineHeight += 2 * borderThickness
			lineHeight += 2 * Me.Band.CellPaddingResolved 
		End If

		Return lineHeight
	End Function

	Friend Function GetFixedSummaryLineHeight(ByVal level As Integer) As Integer
		If Not Me.Band.HasSummaries Then
			Return 0
		End If

		' With the row layout, the whole summary area is laid out on a single level.
		'
		If Me.Band.UseRowLayoutResolved Then
			' Returning 0 for levels above 0 ends the loop in GetFixedFooterAreaHeight after
			' one level.
			If 0 <> level Then
				Return 0
			End If

			Return Me.Band.PreferredSummaryLayoutSize.Height
		End If

		Dim summaries As SummarySettingsCollection = Me.Band.Summaries

		If Not summaries.HasFixedSummaries Then
			Return 0
		End If

		Dim list As New ArrayList

		summaries.GetFixedSummariesForLevel(level, list)

		If list.Count <= 0 Then
			Return 0
		End If

		' Use GetSummaryLineHeightHelper function so we consolidate
		' processing in one place
		'
		Dim lineHeight As Integer = Me.GetSummaryLineHeightHelper(list)


		' Summary lines after the first one absorb a border when adjacent borders
		' can be merged so there is no extra space between them.
		'
		If lineHeight > 0 AndAlso level > 0 AndAlso Me.Band.Layout.CanMergeAdjacentBorders(Me.Band.BorderStyleSummaryValueResolved) Then

			' Example: a 36-pixel line on level 1 or higher becomes 35 with a 1-pixel border.
			Return lineHeight - Me.Band.Layout.GetBorderThickness(Me.Band.BorderStyleSummaryValueResolved)
		End If

		Return lineHeight

	End Function

	Friend Function GetFreeFormSummaryLineHeight(ByVal level As Integer) As Integer

		If Not Me.Band.HasSummaries Then
			Return 0
		End If

		Dim summaries As SummarySettingsCollection = Me.Band.Summaries

		If Not summaries.HasFreeFormSummaries Then
			Return 0
		End If
		
		Dim list As New ArrayList

		summaries.GetFreeFormSummariesForLevel(level, list)

		If list.Count <= 0 Then
			Return 0
		End If

		' Use GetSummaryLineHeightHelper function so we consolidate
		' processing in one place
		'
		Dim lineHeight As Integer = Me.GetSummaryLineHeightHelper(list)


		' Summary lines after the first one absorb a border when adjacent borders
		' can be merged so there is no extra space between them.
		'
		If lineHeight > 0 AndAlso level > 0 AndAlso Me.Band.Layout.CanMergeAdjacentBorders(Me.Band.BorderStyleSummaryValueResolved) Then

			Return lineHeight - Me.Band.Layout.GetBorderThickness(Me.Band.BorderStyleSummaryValueResolved)
		End If

		Return lineHeight
	End Function

	Friend Function GetFreeFormFooterAreaHeight() As Integer

		If Not Me.Band.HasSummaries Then
			Return 0
		End If

		Dim summaries As SummarySettingsCollection = Me.Band.Summaries

		If Not summaries.HasFreeFormSummaries Then
			Return 0
		End If


		Dim totalHeight As Integer = 0
		Dim level As Integer = 0
		Dim lineHeight As Integer

		' Levels are summed from 0 until one yields 0. A level with no summaries, or with no
		' Lines, therefore stops the sum even if higher levels have summaries.
		Do
			lineHeight = Me.GetFreeFormSummaryLineHeight(level)
			If lineHeight <= 0 Then
				Exit Do
			End If

			totalHeight += lineHeight
			level += 1
		Loop

		Return totalHeight

	End Function

	Friend Function GetFixedFooterAreaHeight() As Integer

		If Not Me.Band.HasSummaries Then
			Return 0
		End If

		Dim summaries As SummarySettingsCollection = Me.Band.Summaries

		If Not summaries.HasFixedSummaries Then
			Return 0
		End If

		Dim totalHeight As Integer = 0
		Dim level As Integer = 0
		Dim lineHeight As Integer

		' Same level walk as the free-form area: the first level with no height ends the sum.
		Do
			lineHeight = Me.GetFixedSummaryLineHeight(level)
			If lineHeight <= 0 Then
				Exit Do
			End If

			totalHeight += lineHeight
			level += 1
		Loop

		Return totalHeight

	End Function

	''' <summary>
	''' Caption area = 2 * caption border + font height. Example: border 1, font 15 gives 17. It
	''' is 0 without a band or when the caption is hidden.
	''' </summary>
	Friend Function GetCaptionAreaHeight() As Integer
		If Nothing Is Me.Band OrElse Not Me.Band.SummaryFooterCaptionVisibleResolved Then
			Return 0
		End If


		Dim captionAreaBorderThickness As Integer = Me.Band.Layout.GetBorderThickness(Me.Band.BorderStyleSummaryFooterCaptionResolved)


		Dim captionHeight As Integer
		Dim appData As AppearanceData = New AppearanceData()
		Dim propFlagsDummy As AppearancePropFlags = CType(65011720L, AppearancePropFlags)
           Me.ResolveSummaryFooterCaptionAppearance(appData, propFlagsDummy)
           captionHeight = Me.GetAppearanceFontHeight(appData)


		Return captionAreaBorderThickness + captionAreaBorderThickness + captionHeight
	End Function
	
       ' For values in the cells to change when the filter row changes, we need to 
       ' dirty the summary values.
       '
       ' Returns true or false based whether summary values were dirtied or not.
       '
       Friend Function DirtySummaryValues(ByVal band As UltraGridBand) As Boolean
           ' Dirties the values whose source column lies in the given band or one of its
           ' descendants. Values with no source column are never dirtied. Returns True if at
           ' least one value was dirtied.
           Dim dirtied As Boolean = False

           Dim i As Integer
           For i = 0 To MyBase.List.Count - 1
               Dim sv As SummaryValue = TryCast(MyBase.List.Item(i), SummaryValue)
               Dim svBand As UltraGridBand
               If Not sv Is Nothing AndAlso Not sv.SummarySettings Is Nothing AndAlso Not sv.SummarySettings.SourceColumn Is Nothing Then
                   svBand = sv.SummarySettings.SourceColumn.Band
               Else
                   svBand = Nothing
               End If

               If Not svBand Is Nothing AndAlso (svBand Is band OrElse svBand.IsDescendantOfBand(band)) Then
                   sv.DirtySummaryValue()
                   dirtied = True
               End If
           Next
           Return dirtied
       End Function

       ''' <summary>
       ''' Each source fills only the properties that are still unresolved, so earlier sources win.
       ''' The order is band override, layout override, cell appearance for the bits in
       ''' propFlagsBackColors, then the summary value element and finally the summary footer
       ''' element. Each step returns early once nothing is left.
       ''' </summary>
       Friend Shared Sub ResolveSummaryValueAppearanceHelper(ByVal band As UltraGridBand, ByRef appData As AppearanceData, ByRef propFlags As AppearancePropFlags)
           If Nothing Is band Then
               Return
           End If

           Dim context1 As ResolveAppearanceContext
           context1 = New ResolveAppearanceContext(GetType(SummaryValueUIElement), propFlags)

           band.MergeOverrideAppearances(appData, context1, UltraGridOverride.OverrideAppearanceIndex.SummaryValueAppearance)

           propFlags = context1.UnresolvedProps

           If CType(0, AppearancePropFlags) = propFlags Then
               Return
           End If

           band.Layout.MergeOverrideAppearances(appData, context1, UltraGridOverride.OverrideAppearanceIndex.SummaryValueAppearance)

           propFlags = context1.UnresolvedProps

           If CType(0, AppearancePropFlags) = propFlags Then
               Return
           End If

           ' Only the bits of mask 7 that are still unresolved go through the cell appearance.
           Dim propFlagsBackColors As AppearancePropFlags = propFlags And CType(7L, AppearancePropFlags)

           If CType(0, AppearancePropFlags) <> propFlagsBackColors Then
               Dim orig As AppearancePropFlags = propFlagsBackColors
               ' Darkening applies only when bit 1 was unresolved at this point, so a color set
               ' by either override is never darkened.
               Dim alternate As Boolean = (1L = (CLng(propFlagsBackColors) And 1L))

               Dim context2 As ResolveAppearanceContext
               context2 = New ResolveAppearanceContext(GetType(UltraGridCell), propFlagsBackColors)
               band.ResolveAppearance(appData, context2)
               propFlagsBackColors = context2.UnresolvedProps

               ' If back-color is to be used from cell and if it has not already been resolved,
               ' then for summary value area, we want to darken it so we know
               ' there are summary values.
               '
               If alternate Then
                   ' Darkens by 20 whatever color the cell resolve left in appData.
                   appData.BackColor = UltraGridLayout.DarkenColor(appData.BackColor, 20)
               End If

               ' orig Xor remaining gives the bits the cell resolved, and Xor clears them.
               ' Example: orig 7 with 4 left gives 3, and propFlags 15 becomes 12.
               propFlags = propFlags Xor (orig Xor propFlagsBackColors)
           End If

           If CType(0, AppearancePropFlags) = propFlags Then
               Return
           End If

           ' context1 is reused; it is still typed as SummaryValueUIElement.
           context1.UnresolvedProps = propFlags
           band.ResolveAppearance(appData, context1)
           propFlags = context1.UnresolvedProps

           If CType(0, AppearancePropFlags) = propFlags Then
               Return
           End If

           ' The summary footer appearance is the last fallback.
           context1 = New ResolveAppearanceContext(GetType(SummaryFooterUIElement), propFlags)
           band.ResolveAppearance(appData, context1)
           propFlags = context1.UnresolvedProps
       End Sub


	''' <summary>
	''' Used to get a AppearanceData struct with the associated resolved property values.
	''' </summary>
	''' <param name="appData">An AppearanceData structure that will receive the resolved values.</param>
	''' <param name="propFlags">An AppearancePropFlags enumeration value or values that specify which properties you want to retrieve.</param>
	''' <remarks>
	''' <p class="body">Since the RowItem could have various types (i.e. normal Row, GroupHeaderItem or SummaryItem), the AppearanceData returned will represent a composite of all of the appearance objects that were associated with the object.</p>
	''' <p class="body">The passed in AppearancePropFlags enumeration value will specify which properties need to be resolved. When the call has completed, that value will specify which properties were actually resolved.</p>
       ''' <p>The values returned will be based on this order of priority, from lowest to highest:</p>
       ''' <ul>
       ''' <li>Band.Override.SummaryValueAppearance</li>
       ''' <li>Layout.Override.SummaryValueAppearance</li>
       ''' <li>Band.SummaryFooter.Appearance</li>
       ''' </ul>
	''' </remarks>
	''' <seealso cref="UltraGridLayout.Override"/>
	Public Sub ResolveSummaryValueAppearance(ByRef appData As AppearanceData, ByRef propFlags As AppearancePropFlags)
		' Without rows or a band, appData and propFlags are left unchanged.
		If Not Nothing Is Me.Rows Then
			If Not Nothing Is Me.Rows.Band Then
				' The logic is in SummaryValuesCollection.ResolveSummaryValueAppearanceHelper
				' so the appearance data is merged in correct order.
				'
				Infragistics.Win.UltraWinGrid.SummaryValuesCollection.ResolveSummaryValueAppearanceHelper( _
					Me.Rows.Band, appData, propFlags )
			End If
		End If
	End Sub

	Public Sub ResolveSummaryFooterAppearance(ByRef appData As AppearanceData, ByRef propFlags As AppearancePropFlags)
		If Not Nothing Is Me.Band Then
			Dim context As ResolveAppearanceContext
			context = New ResolveAppearanceContext(GetType(SummaryFooterUIElement), propFlags)
			Me.Band.ResolveAppearance(appData, context)
           End If
	End Sub

	Public Sub ResolveSummaryFooterCaptionAppearance(ByRef appData As AppearanceData, ByRef propFlags As AppearancePropFlags)
		If Not Nothing Is Me.Band Then
			Dim context As ResolveAppearanceContext
			context = New ResolveAppearanceContext(GetType(SummaryFooterCaptionUIElement), propFlags)
			Me.Band.ResolveAppearance(appData, context)
		End If
	End Sub

	''' <summary>
	''' BANDHEADER gives the header caption, else the band key, else "". SCROLLTIPFIELD gives
	''' the parent band's scroll tip column; any other token must name a column of the parent
	''' band. The cell text comes from the parent row of the top-level rows, with
	''' NullTextResolved used for Nothing. Unknown tokens come back as written, without
	''' brackets. The token names are compared case-sensitively.
	''' </summary>
	Friend Function ReplaceSummaryFooterCaptionToken(ByVal token As String) As String
		Dim ownerBand As UltraGridBand = Me.Band
		Dim text As String

		If token.Equals("BANDHEADER") Then
               text = If((ownerBand.Header.Caption Is Nothing), ownerBand.Key, ownerBand.Header.Caption)
               Return If(text Is Nothing, "", text)
		End If

		Dim parentBand As UltraGridBand = ownerBand.ParentBand
		Dim column As UltraGridColumn = Nothing

		If token.Equals("SCROLLTIPFIELD") Then
			column = If(parentBand IsNot Nothing, parentBand.ScrollTipCol, Nothing)
		ElseIf (Not parentBand Is Nothing) AndAlso Not parentBand.Columns Is Nothing AndAlso parentBand.Columns.Exists(token) Then
			column = parentBand.Columns(token)
		End If

		If (Not column Is Nothing) AndAlso (Not Me.Rows Is Nothing) Then
               text = Me.Rows.TopLevelRowsCollection.ParentRow.GetCellText(column)
               Return If(text Is Nothing, column.NullTextResolved, text)
		End If

		Return token
	End Function

	''' <summary>
	''' Replaces each [token] in the band's caption. Example: "Total for [BANDHEADER]" with
	''' header caption "Orders" gives "Total for Orders". An unknown token only loses its
	''' brackets, so "[X]" becomes "X".
	''' </summary>
	Friend Function GetSummaryFooterCaption() As String
		Dim caption As String = Me.Band.SummaryFooterCaption
		Dim i As Integer = 0
		Dim sb As StringBuilder = New StringBuilder(10 + caption.Length)

		Do While i < caption.Length
			Dim tokenValue As String = Nothing
			Dim begBracketIdx As Integer = caption.IndexOf("["c, i)
			Dim endBracketIdx As Integer = -1

			If begBracketIdx >= 0 Then
				' The search starts after "[", so "[]" gives an empty token. "[a[b]" gives the
				' token "a[b".
				endBracketIdx = caption.IndexOf("]"c, 1 + begBracketIdx)

				If endBracketIdx > 0 Then
					tokenValue = Me.ReplaceSummaryFooterCaptionToken(caption.Substring(1 + begBracketIdx, endBracketIdx - begBracketIdx - 1))
				End If
			End If

			If tokenValue Is Nothing Then
				' An unclosed "[" or no further "[" stops the replacement; the rest is copied
				' literally below.
				Exit Do
			End If

			If sb Is Nothing Then
				sb = New StringBuilder(caption.Length + tokenValue.Length)
			End If

			sb.Append(caption, i, begBracketIdx - i)
			sb.Append(tokenValue)
			' Continue after the closing bracket.
			i = 1 + endBracketIdx
		Loop

		If Not sb Is Nothing Then
			If i < caption.Length Then
				' Copy the text after the last token.
				sb.Append(caption, i, caption.Length - i)
			End If

			Return sb.ToString
		End If

		Return caption
	End Function

	#End Region ' Private/Internal Methods

	#End Region  ' Private/Internal Properties/Function

   End Class

#End Region ' SummaryValuesCollection
