' Works out the effective value of each band-level grid setting and holds the band's own
' designer-visible properties. Most Resolved properties follow one pattern: use the band's
' override value only when that particular setting was explicitly set (its ShouldSerialize check
' returns True), else fall back to the matching layout default. Some add hard rules first: a grid
' that is not an UltraGrid, row layout mode, card view, or a missing binding manager can force a
' fixed answer. The override and card-settings sub-objects are created on first read and hooked to
' SubObjectPropChangeHandler. Public setters compare with the stored value, then raise
' NotifyPropChange, each paired with ShouldSerialize and Reset members.
Imports System.ComponentModel
Imports Infragistics.Win
Imports Infragistics.Shared

Partial Public Class UltraGridBand
	Inherits KeyedSubObjectBase

#Region "Private Vars"

#Region "Property Storage Variables"

''' <summary>
''' Raw flag read by GroupHeadersVisibleResolved, which hides group headers in card view no matter
''' what this holds.
''' </summary>
Private groupHeadersVisible As Boolean
''' <summary>
''' When Nothing, AllowAddNewResolved reports No regardless of override or layout default, and that
''' in turn disables the add-new box.
''' </summary>
Private bindingManager As BindingManagerBase
#End Region ' Property Storage Variables

#End Region ' Private Vars

#Region "Public Properties"

       ''' <summary>
       ''' Reading this getter creates an override on demand, so internal code checks HasOverride or
       ''' reads overrideObj directly to avoid creating an empty override just to look at it.
       ''' </summary>
       <LocalizedDescription("LD_UltraGridBand_P_Override"), LocalizedCategory("LC_Behavior"), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
       Public Property Override() As UltraGridOverride
           Get
               ' The new override is built against the band's layout and hooked at once, so that
               ' changes made through it reach this band from its first use.
               If Me.overrideObj Is Nothing Then
                   Me.overrideObj = New UltraGridOverride(Me._layout)
                   ' Let the base class know that we are going to be listening to prop changes
                   ' (i.e. classes derived from IUserInterfaceDefault)
                   '
                   AddHandler Me.overrideObj.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
               End If

               Return Me.overrideObj
           End Get

           Set(ByVal Value As Infragistics.Win.UltraWinGrid.UltraGridOverride)
               ' Assigning the same instance returns early, which avoids unhooking and rehooking
               ' the same handler and raising a needless change notification.
               If Value Is Me.overrideObj Then
                   Return
               End If

               ' The old override is unhooked before being replaced so its later changes no longer
               ' reach this band; Nothing is accepted and simply leaves the band without an
               ' override.
               If Not Me.overrideObj Is Nothing Then
                   ' Let the base class know that we are no longer going to be
                   ' listening to prop changes
                   '
                   RemoveHandler Me.overrideObj.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
               End If

               Me.overrideObj = Value

               If Not Me.overrideObj Is Nothing Then
                   ' Let the base class know that we are going to be listening to prop changes
                   ' (i.e. classes derived from IUserInterfaceDefault)
                   '
                   AddHandler Me.overrideObj.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
               End If

               ' Notify listeners of the change
               '
               Me.NotifyPropChange(PropertyIds.Override, Nothing)
           End Set
       End Property

       <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
       Public ReadOnly Property HasOverride() As Boolean
           Get
               ' Tests the field rather than the Override property, so asking never creates an
               ' override.
               Return Not Nothing Is overrideObj
           End Get
       End Property


	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property HasCardSettings() As Boolean
		Get
			' Like HasOverride, tests the backing field so the check does not create card settings
			' through the CardSettings getter.
			Return Not Nothing Is _cardSettings
		End Get
	End Property

	''' <summary>
	''' Short-circuits on HasOverride, so serialization checks never create an override; an override
	''' with nothing set is not written out.
	''' </summary>
	Protected Function ShouldSerializeOverride() As Boolean
		Return Me.HasOverride AndAlso Me.overrideObj.ShouldSerialize()
	End Function

	''' <summary>
	''' Resets the existing override's values in place rather than discarding it, so its event
	''' hookup stays intact; does nothing when there is none.
	''' </summary>
	Public Sub ResetOverride()
		If Me.HasOverride Then
			Me.overrideObj.Reset()
		End If
	End Sub

	''' <summary>
	''' Read-only and created on first access with this band as owner; its changes flow into the
	''' same SubObjectPropChangeHandler as the override's.
	''' </summary>
	<LocalizedDescription("LD_UltraGridBand_P_CardSettings"), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), LocalizedCategory("LC_Behavior")> _
	Public ReadOnly Property CardSettings() As UltraGridCardSettings
		Get
			If Me._cardSettings Is Nothing Then
				Me._cardSettings = New UltraGridCardSettings(Me)
				AddHandler Me._cardSettings.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
			End If

			Return Me._cardSettings
		End Get
	End Property

	''' <summary>
	''' Horizontal is the answer when no card settings exist, so callers get a value without forcing
	''' card settings to be created.
	''' </summary>
	Friend ReadOnly Property CardScrollbarsResolved() As CardScrollbars
		Get
			If Me._cardSettings Is Nothing Then
				Return CardScrollbars.Horizontal
			End If

			Return Me._cardSettings.CardScrollbars
		End Get
	End Property

	''' <summary>
	''' Reserves the system horizontal scrollbar height only for the Horizontal setting; every other
	''' scrollbar setting gives 0. With no card settings this resolves to Horizontal and so to the
	''' system height.
	''' </summary>
	Friend ReadOnly Property CardAreaHorizontalScrollbarHeightResolved() As Integer
		Get
			If CardScrollbars.Horizontal <> Me.CardScrollbarsResolved Then
				Return 0
			End If

			Return SystemInformation.HorizontalScrollBarHeight
		End Get
	End Property

	Protected Function ShouldSerializeCardSettings() As Boolean
		Return Me.HasCardSettings AndAlso Me._cardSettings.ShouldSerialize()
	End Function

	''' <summary>
	''' Resets in place and leaves the object and its handler attached; does nothing if card
	''' settings were never created.
	''' </summary>
	Public Sub ResetCardSettings()
		If Me.HasCardSettings Then
			Me._cardSettings.Reset()
		End If
	End Sub
	
	''' <summary>
	''' Tried in order: the AddButtonCaption property, the band Key, then the caption of the first
	''' visible header, then String.Empty. Since AddButtonCaption already returns Key when its field
	''' is Nothing, the Key step is reached mainly when the caption was set to an empty string.
	''' </summary>
	Friend ReadOnly Property AddButtonCaptionResolved() As String
		Get
			Dim tmp As String = Me.AddButtonCaption

			If Not tmp Is Nothing AndAlso tmp.Length > 0 Then
				Return tmp
			End If

			' If Key is empty, then use the caption of the first visible column.
			'
			If Not Me.Key Is Nothing AndAlso Me.Key.Length > 0 Then
				Return Me.Key
			End If

			' Reached only with both the caption and Key empty; with no visible header the result
			' is String.Empty rather than Nothing.
			Dim columnHeader As HeaderBase = Me.OrderedHeaders.FirstVisibleHeader
			If Not columnHeader Is Nothing Then
				Return columnHeader.Caption
			End If

			Return String.Empty
		End Get
	End Property

       Friend ReadOnly Property AllowAddNewResolved() As AllowAddNew
           Get
               ' Without a binding manager the band cannot add rows, so No wins over any override
               ' or layout setting.
               If Me.bindingManager Is Nothing Then
                   Return AllowAddNew.No
               End If

               ' Band override wins only when its AllowAddNew was explicitly set; an unset
               ' override falls through to the layout default.
               If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeAllowAddNew() Then
                   Return Me.overrideObj.AllowAddNew
               End If

               Return Me._layout.AllowAddNewDefault
           End Get
       End Property

       ''' <summary>
       ''' Rules are applied in order. AllowAddNew of No disables the box, and so does grouping on
       ''' a child band. Beyond that, the active row decides, unless there is no runtime grid.
       ''' </summary>
       Friend ReadOnly Property AddNewBoxButtonEnabledResolved() As Boolean
           Get
               ' Order matters: the AllowAddNew and grouped-child checks come before the
               ' design-time check, so even in the designer a band with AllowAddNew of No shows a
               ' disabled box.
               If AllowAddNew.No = Me.AllowAddNewResolved Then
                   Return False
               End If

               If Me.HasGroupBySortColumns AndAlso Not Me.ParentBand Is Nothing Then
                   Return False
               End If

               ' With no layout, no grid, or a grid in design mode there is no meaningful active
               ' row, so the box is enabled.
               If Me.Layout Is Nothing OrElse Me.Layout.Grid Is Nothing OrElse Me.Layout.Grid.DesignMode Then
                   Return True
               End If

               ' If the band is the first level band then we need to make sure that we look for the last
               ' group-by column and only show the add-new box in the bottom-most group.
               '
               If Me.ParentBand Is Nothing Then

                   ' For the root band with group-by columns, an active row is required; a null
                   ' active row disables the box.
                   If Me.HasGroupBySortColumns Then
                       Dim row As UltraGridRow = Me.Layout.ActiveRow

                       If Nothing Is row Then
                           Return False
                       End If

                       ' Only a group-by row of this band at the deepest group-by level enables
                       ' the box. For example, with group-by columns at sorted indexes 0 and 1, an
                       ' active group-by row on index 0 disables it and one on index 1 keeps it
                       ' enabled. Active rows that are not this band's group-by rows pass through
                       ' to True.
                       If Me Is row.Band AndAlso TypeOf row Is UltraGridGroupByRow Then
                           Dim groupByRow As UltraGridGroupByRow = DirectCast(row, UltraGridGroupByRow)

                           If Me.SortedColumns.LastGroupByColIndex <> Me.SortedColumns.IndexOf(groupByRow.Column.Key) Then
                               Return False
                           End If
                       End If
                   End If
               Else

                   ' Child band: the box follows the active row, and no active row means disabled.
                   Dim row As UltraGridRow = Me.Layout.ActiveRow

                   If Nothing Is row Then
                       Return False
                   End If

                   ' The active row must be related to this band: in a descendant band, in the
                   ' parent band, in this band itself, or in a sibling band sharing the same
                   ' parent. Any other band disables the box.
                   If Not row.Band.IsDescendantOfBand(Me) AndAlso _
                    Not Me.ParentBand Is row.Band AndAlso _
                    Not Me Is row.Band AndAlso _
                    Not Me.ParentBand Is row.Band.ParentBand Then
                       Return False
                   End If

                   If Me.ParentBand Is row.Band AndAlso Me.ParentBand.HasGroupBySortColumns Then
                       ' In most of the cases we wouldn't get here if the parent band is grouped-by 
                       ' since the active-row would be a group-by row and so we would return from above 
                       ' or in one of the checks right after this.
                       If TypeOf row Is UltraGridGroupByRow Then
                           Return False
                       End If

                   End If

                   ' Same deepest-level rule as the root band, applied when this child band is
                   ' sorted and the active row is a group-by row.
                   If Me.HasSortedColumns AndAlso TypeOf row Is UltraGridGroupByRow Then
                       Dim groupByRow As UltraGridGroupByRow = DirectCast(row, UltraGridGroupByRow)

                       If Me.SortedColumns.LastGroupByColIndex <> Me.SortedColumns.IndexOf(groupByRow.Column.Key) Then
                           Return False
                       End If
                   End If

               End If

               Return True
           End Get
       End Property

	Friend ReadOnly Property AllowColMovingResolved() As AllowColMoving
		Get
			' Row layout mode forbids column moving outright, before any override or layout
			' default is consulted.
			If Me.UseRowLayoutResolved Then
				Return AllowColMoving.NotAllowed
			End If

			If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeAllowColMoving() Then
				Return Me.overrideObj.AllowColMoving
			End If

			Return Me._layout.AllowColMovingDefault
		End Get
	End Property

       ''' <summary>
       ''' Besides the non-UltraGrid rule, the chosen value is adjusted afterwards, so the override
       ''' is not always returned unchanged.
       ''' </summary>
       Friend ReadOnly Property AllowColSizingResolved() As AllowColSizing
           Get
               ' If we are not data-bound to an UltraGrid, then resizing columns
               ' is not allowed.
               '
               If Not TypeOf Me.Layout.Grid Is UltraGrid Then
                   Return AllowColSizing.None
               End If

               ' Holds the override value if set, else the layout default; the next check may
               ' still replace it.
               Dim ret As AllowColSizing
               If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeAllowColSizing() Then
                   ret = Me.overrideObj.AllowColSizing
               Else
                   ret = Me._layout.AllowColSizingDefault
               End If

               ' Card widths and heights can not be synchronized. They have to be
               ' free.
               '
               If ret = AllowColSizing.Synchronized OrElse 0 = ret Then
                   ' Synchronized sizing (or the enum's zero value) becomes Free in card view,
                   ' when the layout auto-fits columns, or in row layout mode. For example, an
                   ' override of Synchronized on a card-view band resolves to Free.
                   If Me._cardView OrElse Me._layout.AutoFitColumns OrElse Me.UseRowLayoutResolved Then
                       ret = AllowColSizing.Free
                   End If
               End If

               Return ret
           End Get
       End Property

	Friend ReadOnly Property AllowColSwappingResolved() As AllowColSwapping
		Get
			' As with column moving, row layout mode forbids swapping regardless of overrides.
			If Me.UseRowLayoutResolved Then
				Return AllowColSwapping.NotAllowed
			End If

			If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeAllowColSwapping() Then
				Return Me.overrideObj.AllowColSwapping
			End If

			Return Me._layout.AllowColSwappingDefault
		End Get
	End Property

	Friend ReadOnly Property AllowDeleteResolved() As DefaultableBoolean
		Get
			If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeAllowDelete() Then
				Return Me.overrideObj.AllowDelete
			End If

			Return Me._layout.AllowDeleteDefault
		End Get
	End Property

	Friend ReadOnly Property AllowGroupMovingResolved() As AllowGroupMoving
		Get
			If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeAllowGroupMoving() Then
				Return Me.overrideObj.AllowGroupMoving
			End If

			Return Me._layout.AllowGroupMovingDefault
		End Get
	End Property

	Friend ReadOnly Property AllowGroupSwappingResolved() As AllowGroupSwapping
		Get
			If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeAllowGroupSwapping() Then
				Return Me.overrideObj.AllowGroupSwapping
			End If

			Return Me._layout.AllowGroupSwappingDefault
		End Get
	End Property

       Friend ReadOnly Property AllowGroupByResolved() As DefaultableBoolean
           Get
               If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeAllowGroupBy() Then
                   Return Me.overrideObj.AllowGroupBy
               End If

               Return Me._layout.AllowGroupByDefault
           End Get
       End Property

       Friend ReadOnly Property GroupByColumnsHiddenResolved() As DefaultableBoolean
           Get
               If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeGroupByColumnsHidden() Then
                   Return Me.overrideObj.GroupByColumnsHidden
               End If

               ' The layout default is computed per band here, so it may differ between bands of
               ' the same layout.
               Return Me._layout.GetGroupByColumnsHiddenDefault(Me)
           End Get
       End Property

	Friend ReadOnly Property GroupByRowPaddingResolved() As Integer
		Get
			If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeGroupByRowPadding() Then
				Return Me.overrideObj.GroupByRowPadding
			End If

			Return Me._layout.GroupByRowPaddingDefault
		End Get
	End Property

	''' <summary>
	''' Delegates to the sorted-columns collection only when it already exists, so a band with no
	''' sorted columns is left untouched.
	''' </summary>
	Public Sub ClearGroupByColumns()
		If Me.HasSortedColumns Then
			Me.SortedColumns.ClearGroupByColumns()
		End If
	End Sub

	Friend ReadOnly Property GroupByRowBorderStyleResolved() As UIElementBorderStyle
		Get
			' Fixed value: no override or layout setting is consulted for group-by row borders.
			Return UIElementBorderStyle.Raised
           End Get
       End Property

	Friend ReadOnly Property GroupByRowDescriptionMaskResolved() As String
		Get
			' Goes through the Override property, but only after HasOverride is True, so no
			' override is created by this check.
			If Me.HasOverride AndAlso Me.Override.ShouldSerializeGroupByRowDescriptionMask() Then
				Return Me.Override.GroupByRowDescriptionMask
			End If

			Return Me.Layout.GroupByRowDescriptionMaskDefault
		End Get
	End Property

	Friend ReadOnly Property AllowUpdateResolved() As DefaultableBoolean
		Get
			If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeAllowUpdate() Then
				Return Me.overrideObj.AllowUpdate
			End If

			Return Me._layout.AllowUpdateDefault
		End Get
	End Property

	Friend ReadOnly Property BorderStyleRowResolved() As UIElementBorderStyle
		Get
			If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeBorderStyleRow() Then
				Return Me.overrideObj.BorderStyleRow
			End If

			Return Me._layout.BorderStyleRowDefault
		End Get
	End Property

	Friend ReadOnly Property BorderStyleSummaryFooterResolved() As UIElementBorderStyle
		Get
			If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeBorderStyleSummaryFooter() Then
				Return Me.overrideObj.BorderStyleSummaryFooter
			End If

			Return Me._layout.BorderStyleSummaryFooterDefault
		End Get
	End Property
		
	Friend ReadOnly Property BorderStyleSummaryValueResolved() As UIElementBorderStyle
		Get
			If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeBorderStyleSummaryValue() Then
				Return Me.overrideObj.BorderStyleSummaryValue
			End If

			Return Me._layout.BorderStyleSummaryValueDefault
		End Get
	End Property

	Friend ReadOnly Property BorderStyleSummaryFooterCaptionResolved() As UIElementBorderStyle
		Get
			If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeBorderStyleSummaryFooterCaption() Then
				Return Me.overrideObj.BorderStyleSummaryFooterCaption
			End If

			Return Me._layout.BorderStyleSummaryFooterCaptionDefault
		End Get
	End Property

	Friend ReadOnly Property BorderStyleCellResolved() As UIElementBorderStyle
		Get
			If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeBorderStyleCell() Then
				Return Me.overrideObj.BorderStyleCell
			End If

			' The cell border default is asked for per band, so the layout can vary it by band.
			Return Me._layout.GetBorderStyleCellDefault(Me)
		End Get
	End Property

	Friend ReadOnly Property BorderStyleCardAreaResolved() As UIElementBorderStyle
		Get
			If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeBorderStyleCardArea() Then
				Return Me.overrideObj.BorderStyleCardArea
			End If

			Return Me._layout.BorderStyleCardAreaDefault
		End Get
	End Property

	''' <summary>
	''' Checked in order: the band override, then the layout's own override, then row layout with
	''' headers inside the cell area (Solid), then card view (None), then the layout default.
	''' </summary>
	Friend ReadOnly Property BorderStyleHeaderResolved() As UIElementBorderStyle
		Get
			If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeBorderStyleHeader() Then
				Return Me.overrideObj.BorderStyleHeader
			ElseIf Me.Layout.HasOverride AndAlso Me.Layout.Override.ShouldSerializeBorderStyleHeader() Then
                   Return Me.Layout.Override.BorderStyleHeader
               ElseIf Me.UseRowLayoutResolved AndAlso Not Me.AreColumnHeadersInSeparateLayoutArea Then
                   Return UIElementBorderStyle.Solid
               ElseIf Me.CardView Then
                   Return UIElementBorderStyle.None
			Else
				Return Me.Layout.BorderStyleHeaderDefault
			End If
		End Get
	End Property

	''' <summary>
	''' Falls back in order: band row-selector override, layout row-selector override, band header
	''' override, then the layout header default. Row selectors therefore follow header styling when
	''' they are not set directly.
	''' </summary>
	Friend ReadOnly Property BorderStyleRowSelectorResolved() As UIElementBorderStyle
		Get
			If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeBorderStyleRowSelector() Then
				Return Me.overrideObj.BorderStyleRowSelector
			ElseIf Me.Layout.HasOverride AndAlso Me.Layout.Override.ShouldSerializeBorderStyleRowSelector() Then
				Return Me.Layout.Override.BorderStyleRowSelector
			ElseIf Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeBorderStyleHeader() Then
				' The default of the BorderStyleRowSelector should be the same as BorderStyleHeader.
				' 
				Return Me.overrideObj.BorderStyleHeader
			Else
                   Return Me.Layout.BorderStyleHeaderDefault
			End If
		End Get
	End Property

       Friend ReadOnly Property CellClickActionResolved() As CellClickAction
           Get
               ' If we are not data bound to an UltraGrid, then there are no cells so
               ' set the CellClickAction to RowSelect
               '
               If Not TypeOf Me.Layout.Grid Is UltraGrid Then
                   Return CellClickAction.RowSelect
               End If

               If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeCellClickAction() Then
                   Return Me.overrideObj.CellClickAction
               End If

               Return Me._layout.CellClickActionDefault
           End Get
       End Property

	Friend ReadOnly Property CellMultiLineResolved() As DefaultableBoolean
		Get
			If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeCellMultiLine() Then
				Return Me.overrideObj.CellMultiLine
			End If

			Return Me._layout.CellMultiLineDefault
		End Get
	End Property

	Friend ReadOnly Property CellPaddingResolved() As Integer
		Get
			If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeCellPadding() Then
				Return Me.overrideObj.CellPadding
			End If

			Return Me._layout.CellPaddingDefault
		End Get
	End Property

	Friend ReadOnly Property CellSpacingResolved() As Integer
		Get
			If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeCellSpacing() Then
				Return Me.overrideObj.CellSpacing
			End If

			' As with cell borders, the layout computes the spacing default per band.
			Return Me._layout.GetCellSpacingDefault(Me)
		End Get
	End Property

	Friend ReadOnly Property CardSpacingResolved() As Integer
		Get
			If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeCardSpacing() Then
				Return Me.overrideObj.CardSpacing
			End If

			Return Me._layout.CardSpacingDefault
		End Get
	End Property

	Friend ReadOnly Property CardAreaMarginsResolved() As Integer
		Get
			' Card area margins have no setting of their own; they always equal the resolved card
			' spacing.
			Return Me.CardSpacingResolved
		End Get
	End Property

	''' <summary>
	''' Returns a non-positive pixel offset for a group-by row, and 0 for Nothing. A row owned by
	''' another band is handed to that band's own calculation, or gets 0 if it has no band.
	''' </summary>
	Friend Function CalcGroupByRowIndent( ByVal groupByRow As UltraGridGroupByRow ) As Integer
		If Nothing Is groupByRow Then
			Return 0
		End If

		' the group by row doesn't belong to this band 
		' so get the value from that band
		if not( Me Is groupByRow.Band ) Then
               if not groupByRow.Band Is Nothing Then
                   return groupByRow.Band.CalcGroupByRowIndent(groupByRow)
               else
                   return 0
			end if
		end if

		Dim retValue As Integer = 0

		' get the index of this columns in the sortedCol array
		Dim nNextCol As Integer = 1 + Me.SortedColumns.LastGroupByColIndex

		' the indent is equivilent to the depth of the array
		retValue = 15 * (nNextCol - groupByRow.GroupByRowLevel)

           ' In the Outlook group-by view with a pre-row area, the indent is reduced by half the
           ' width difference between the pre-row selector and the expansion indicator. The
           ' difference is floored at 0 by Math.Max and halved with integer division.
           If Me.Layout.ViewStyleImpl.IsOutlookGroupBy AndAlso Me.PreRowAreaExtent > 0 Then
               retValue -= Math.Max(0, (PRE_ROW_SELECTOR_WIDTH - EXPANSION_INDICATOR_WIDTH) \ 2)
           End If

		' The sign is flipped, so a larger depth gives a more negative result.
		Return -retValue
	End Function

    Friend ReadOnly Property ColWidthResolved() As Integer
	    Get
		    If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeDefaultColWidth() Then
			    Return Me.overrideObj.DefaultColWidth
		    End If

		    Return Me._layout.ColWidthDefault
	    End Get
    End Property

       ''' <summary>
       ''' A synchronized height that has been measured (non-zero) takes priority over every
       ''' configured height.
       ''' </summary>
       Friend ReadOnly Property RowHeightResolved() As Integer
           Get
               If Me.RowSizingResolved = RowSizing.Sychronized AndAlso _
                   Me.synchronizedRowHeight <> 0 Then
                   Return Me.synchronizedRowHeight
               End If

               ' Unlike most settings here, DefaultRowHeight is read directly rather than gated by
               ' ShouldSerialize. A negative value counts as unset, and -1 stands in when there is
               ' no override.
               Dim bandOverride As UltraGridOverride = Me.overrideObj
               Dim tmp As Integer = -1

               If Not bandOverride Is Nothing Then
                   tmp = bandOverride.DefaultRowHeight
               End If

               ' The layout default is consulted only when the band gave a negative value; a band
               ' value of 0 is kept and then handled by the next check.
               If tmp < 0 Then
                   tmp = Me.Layout.RowHeightDefault
               End If

               ' Only a positive configured height is used. For example, an override of -1 and a
               ' layout default of 0 leave tmp at 0, so GetMinRowHeight decides.
               If tmp > 0 Then
                   Return tmp
               End If

               Return Me.GetMinRowHeight()
           End Get
       End Property

       Friend ReadOnly Property ExpansionIndicatorResolved() As ShowExpansionIndicator
           Get
               ' If we are not data bound to an UltraGrid then there are no cells.
               '
               If Not TypeOf Me.Layout.Grid Is UltraGrid Then
                   Return ShowExpansionIndicator.Never
               End If

               If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeExpansionIndicator() Then
                   Return Me.overrideObj.ExpansionIndicator
               End If

               Return Me._layout.ExpansionIndicatorDefault
           End Get
       End Property

       Friend ReadOnly Property HeaderClickActionResolved() As HeaderClickAction
           Get
               ' Checked in order: the band override, then a layout override (which yields the
               ' layout default), then a band without sorted columns (also the layout default).
               ' Only a band that has sorted columns and no override setting at either level
               ' resolves to SortMulti.
               If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeHeaderClickAction() Then
                   Return Me.overrideObj.HeaderClickAction
               ElseIf Me.Layout.HasOverride AndAlso Me.Layout.Override.ShouldSerializeHeaderClickAction() Then
                   Return Me._layout.HeaderClickActionDefault
               ElseIf Not Me.HasSortedColumns Then
                   Return Me._layout.HeaderClickActionDefault
               End If

               Return Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
           End Get
       End Property

       Friend ReadOnly Property MaxSelectedCellsResolved() As Integer
           Get
               If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeMaxSelectedCells() Then
                   Return Me.overrideObj.MaxSelectedCells
               End If

               Return Me._layout.MaxSelectedCellsDefault
           End Get
       End Property

       Friend ReadOnly Property MaxSelectedRowsResolved() As Integer
           Get
               If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeMaxSelectedRows() Then
                   Return Me.overrideObj.MaxSelectedRows
               End If

               Return Me._layout.MaxSelectedRowsDefault
           End Get
       End Property

       Friend ReadOnly Property RowSelectorsResolved() As DefaultableBoolean
           Get
               If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeRowSelectors() Then
                   Return Me.overrideObj.RowSelectors
               End If

               Return Me._layout.RowSelectorsDefault
           End Get
       End Property

       ''' <summary>
       ''' RowHeightResolved depends on this result, so the row layout adjustment below also decides
       ''' whether synchronized heights apply.
       ''' </summary>
       Friend ReadOnly Property RowSizingResolved() As RowSizing
           Get
               Dim ret As RowSizing

               If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeRowSizing() Then
                   ret = Me.overrideObj.RowSizing
               Else
                   ret = Me._layout.RowSizingDefault
               End If

               ' Since the row-heights are adjusted according to the content, the vertical
               ' sizing must be synchronized.
               '
               If Me.UseRowLayoutResolved Then
                   ' Row layout maps AutoFree and Free to Synchronized and AutoFixed to Fixed;
                   ' Fixed and Synchronized pass through. For example, a layout default of
                   ' AutoFixed on a row-layout band resolves to Fixed.
                   If RowSizing.AutoFree = ret OrElse RowSizing.Free = ret Then
                       ret = RowSizing.Sychronized
                   ElseIf RowSizing.AutoFixed = ret Then
                       ret = RowSizing.Fixed
                   End If
               End If

               Return ret
           End Get
       End Property

       Friend ReadOnly Property RowSizingAreaResolved() As RowSizingArea
           Get
               If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeRowSizingArea() Then
                   Return Me.overrideObj.RowSizingArea
               End If

               Return Me._layout.RowSizingAreaDefault
           End Get
       End Property

       Friend ReadOnly Property RowSizingAutoMaxLinesResolved() As Integer
           Get
               If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeRowSizingAutoMaxLines() Then
                   Return Me.overrideObj.RowSizingAutoMaxLines
               End If

               Return Me._layout.RowSizingAutoMaxLinesDefault
           End Get
       End Property

       ' Band specific row spacing before and after.
       ' For resolved versions see the ones in the layout class.
       '
       Friend ReadOnly Property RowSpacingBeforeDefault() As Integer
           Get
               ' Only the band override or the layout default is picked here; the layout's
               ' resolved spacing builds on this per-band value.
               Dim retValue As Integer

               If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeRowSpacingBefore() Then
                   retValue = Me.overrideObj.RowSpacingBefore
               Else
                   retValue = Me._layout.RowSpacingBeforeDefault
               End If

               Return retValue
           End Get
       End Property

       Friend ReadOnly Property RowSpacingAfterDefault() As Integer
           Get
               Dim retValue As Integer

               If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeRowSpacingAfter() Then
                   retValue = Me.overrideObj.RowSpacingAfter
               Else
                   retValue = Me._layout.RowSpacingAfterDefault
               End If

               Return retValue
           End Get
       End Property

       Friend ReadOnly Property SelectTypeCellResolved() As SelectType
           Get
               If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeSelectTypeCell() Then
                   Return Me.overrideObj.SelectTypeCell
               End If

               Return Me._layout.SelectTypeCellDefault
           End Get
       End Property

       Friend ReadOnly Property SelectTypeColResolved() As SelectType
           Get
               If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeSelectTypeCol() Then
                   Return Me.overrideObj.SelectTypeCol
               End If

               Return Me._layout.SelectTypeColDefault
           End Get
       End Property

       Friend ReadOnly Property SelectTypeRowResolved() As SelectType
           Get
               ' If we are not data bound to an UltraGrid, only single selection applies.
               '
               If Not TypeOf Me.Layout.Grid Is UltraGrid Then
                   Return Infragistics.Win.UltraWinGrid.SelectType.Single
               End If

               If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeSelectTypeRow() Then
                   Return Me.overrideObj.SelectTypeRow
               End If

               Return Me._layout.SelectTypeRowDefault
           End Get
       End Property

       Friend ReadOnly Property SelectTypeGroupByRowResolved() As SelectType
           Get
               ' If we are not data bound to an UltraGrid, only single selection applies.
               '
               If Not TypeOf Me.Layout.Grid Is UltraGrid Then
                   Return Infragistics.Win.UltraWinGrid.SelectType.Single
               End If

               If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeSelectTypeGroupByRow() Then
                   Return Me.overrideObj.SelectTypeGroupByRow
               End If

               Return Me._layout.SelectTypeGroupByRowDefault
           End Get
       End Property

       Friend ReadOnly Property TipStyleCellResolved() As TipStyle
           Get
               If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeTipStyleCell() Then
                   Return Me.overrideObj.TipStyleCell
               End If

               Return Me._layout.TipStyleCellDefault
           End Get
       End Property

       Friend ReadOnly Property TipStyleRowConnectorResolved() As TipStyle
           Get
               If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeTipStyleRowConnector() Then
                   Return Me.overrideObj.TipStyleRowConnector
               End If

               Return Me._layout.TipStyleRowConnectorDefault
           End Get
       End Property

       Friend ReadOnly Property TipStyleScrollResolved() As TipStyle
           Get
               If Me.HasOverride AndAlso Me.overrideObj.ShouldSerializeTipStyleScroll() Then
                   Return Me.overrideObj.TipStyleScroll
               End If

               Return Me._layout.TipStyleScrollDefault
           End Get
       End Property

	''' <summary>
	''' The getter can report False while the stored flag is True, so designer state and effective
	''' state can differ; the setter compares against the stored flag, not the getter.
	''' </summary>
	<LocalizedDescription("LD_UltraGridBand_P_CardView"), LocalizedCategory("LC_Appearance")> _
	Public Property CardView() As Boolean
		Get
			If Not Me._cardView Then
				Return false
			End If

               ' Automatically disable the card view in print
               ' layout and export layout.
               '
               If Me.Layout.IsPrintLayout OrElse Me.Layout.IsExportLayout Then
                   Return False
               End If

               ' Automatically disable card view if we are not bound to an
               ' UltraGrid. 
               '
               If Not Me._layout.Grid Is Nothing AndAlso Not TypeOf Me._layout.Grid Is UltraGrid Then
                   Return False
               End If

               Return Me._cardView
		End Get
		Set( ByVal Value As Boolean )
			If Me._cardView <> Value Then
				' After the flag changes, the cached row layout data is marked dirty and the
				' layout's card-view version is bumped, so cached metrics are recomputed. The bump
				' is skipped when the band has no layout yet.
				Me._cardView = Value

                   Me.DirtyRowLayoutCachedInfo()

				if Me._layout IsNot Nothing then
					Me._layout.BumpBandCardViewVersion()
				end if

				Me.NotifyPropChange( PropertyIds.CardView )
			End If
		End Set
	End Property

	Public Sub ResetCardView()
		Me.CardView = false
	End Sub

	''' <summary>
	''' The getter substitutes Key only for a Nothing field, so an empty string set by the caller is
	''' returned as empty. AddButtonCaptionResolved then falls back further.
	''' </summary>
	<LocalizedCategory("LC_Display"), Localizable(True), LocalizedDescription("LD_UltraGridBand_P_AddButtonCaption")> _
	Public Property AddButtonCaption() As String
		Get
			' AddButtonCaption returns band Key if null string
			if Nothing Is Me._addButtonCaption then
				Return Me.Key
			end if

			Return Me._addButtonCaption
		End Get
		Set(ByVal Value As String)
			if Me._addButtonCaption <> Value then
				Me._addButtonCaption = Value
				Me.NotifyPropChange( PropertyIds.AddButtonCaption )
			end if
		End Set
	End Property

	Protected Function ShouldSerializeAddButtonCaption() As Boolean
           ' Empty or Nothing captions, and captions equal to Key, are not serialized because
           ' reading the property would give the same result without them.
           If Me._addButtonCaption Is Nothing OrElse Me._addButtonCaption.Length < 1 Then
               Return False
           End If

           Return Me._addButtonCaption <> Me.Key
	End Function

	Public Sub ResetAddButtonCaption()
           ' Resetting stores Nothing, so the getter goes back to returning Key.
           Me.AddButtonCaption = Nothing
	End Sub

       <Localizable(True), LocalizedCategory("LC_Behavior"), LocalizedDescription("LD_UltraGridBand_P_AddButtonToolTipText")> _
       Public Property AddButtonToolTipText() As String
           Get
               Return Me._addButtonToolTipText
           End Get
           Set(ByVal Value As String)
               ' String comparison with <> treats Nothing and an empty string as equal in Visual
               ' Basic, so switching between them raises no notification.
               If Me._addButtonToolTipText <> Value Then
                   Me._addButtonToolTipText = Value
                   Me.NotifyPropChange(PropertyIds.AddButtonToolTipText)
               End If
           End Set
       End Property

       Protected Function ShouldSerializeAddButtonToolTipText() As Boolean
           Return (Not Me._addButtonToolTipText Is Nothing) AndAlso Me._addButtonToolTipText.Length > 0
       End Function

       Public Sub ResetAddButtonToolTipText()
           Me.AddButtonToolTipText = Nothing
       End Sub

	<LocalizedCategory("LC_Behavior"), LocalizedDescription("LD_UltraGridBand_P_AutoPreviewField")> _
	Public Property AutoPreviewField() As String
		Get
			Return Me._autoPreviewField
		End Get
		Set(ByVal Value As String)
               ' Before the band has a layout, any value is stored without checking columns and
               ' without a change notification.
               If Me._autoPreviewField <> Value Then
                   If Me._layout Is Nothing Then
                       Me._autoPreviewField = Value
                   Else
                       ' A value must be empty, Nothing, or an existing column key. Any exception
                       ' raised during the check, including the one thrown for an unknown key,
                       ' leaves the stored value unchanged and surfaces as an ArgumentException
                       ' with the same message.
                       Try
                           If Value Is Nothing OrElse Value.Length < 1 OrElse Me.Columns.Exists(Value) Then

                               Me._autoPreviewField = Value
                               Me.NotifyPropChange(PropertyIds.AutoPreviewField)
                           Else
                               Throw New ArgumentException(SR.GetString("LER_Exception_315", Value))
                           End If
                       Catch
                           Throw New ArgumentException(SR.GetString("LER_Exception_315", Value))
                       End Try
                   End If
               End If
           End Set
       End Property

	Protected Function ShouldSerializeAutoPreviewField() As Boolean
		' Empty and Nothing both mean no preview field and are not serialized.
		Return Me._autoPreviewField IsNot Nothing AndAlso Me._autoPreviewField.Length > 0
	End Function

	Public Sub ResetAutoPreviewField()
		AutoPreviewField = Nothing
	End Sub

	<LocalizedCategory("LC_Behavior"), LocalizedDescription("LD_UltraGridBand_P_AutoPreviewEnabled")> _
	Public Property AutoPreviewEnabled() As Boolean
		Get
			Return Me._autoPreviewEnabled
		End Get
		Set(ByVal Value As Boolean)
			If Me._autoPreviewEnabled <> Value Then
                   Me._autoPreviewEnabled = Value
                   Me.NotifyPropChange(PropertyIds.AutoPreviewEnabled)
			End If
		End Set
	End Property

       Protected Function ShouldSerializeAutoPreviewEnabled() As Boolean
           ' The default is False, so only True is serialized.
           Return (Me._autoPreviewEnabled)
       End Function

	Public Sub ResetAutoPreviewEnabled()
		AutoPreviewEnabled = False
	End Sub

	<LocalizedCategory("LC_Behavior"), LocalizedDescription("LD_UltraGridBand_P_AutoPreviewIndentation")> _
	Public Property AutoPreviewIndentation() As Integer
		Get
			Return Me._autoPreviewIndentation
		End Get
		Set(ByVal Value As Integer)
			If Me._autoPreviewIndentation <> Value Then
				Me._autoPreviewIndentation = Value
                   Me.NotifyPropChange(PropertyIds.AutoPreviewIndentation)
			End If
		End Set
	End Property

	Protected Function ShouldSerializeAutoPreviewIndentation() As Boolean
		' 0 is the default indentation; any other value, including a negative one, is serialized.
		Return Not Me._autoPreviewIndentation = 0
	End Function

	Public Sub ResetAutoPreviewIndentation()
		AutoPreviewIndentation = 0
	End Sub


	<LocalizedCategory("LC_Behavior"), LocalizedDescription("LD_UltraGridBand_P_AutoPreviewMaxLines")> _
	Public Property AutoPreviewMaxLines() As Integer
		Get
			Return Me._autoPreviewMaxLines
		End Get
		Set(ByVal Value As Integer)
               ' The range check runs only when the value actually changes, so assigning the
               ' current value never throws. Values of 0 or less are rejected with
               ' ArgumentOutOfRangeException.
               If Me._autoPreviewMaxLines <> Value Then
                   If Value <= 0 Then
                       Throw New System.ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_9"), SR.GetString("LE_ArgumentOutOfRangeException_303"))
                   End If

                   Me._autoPreviewMaxLines = Value
                   Me.NotifyPropChange(PropertyIds.AutoPreviewMaxLines)
               End If
		End Set
	End Property

	Protected Function ShouldSerializeAutoPreviewMaxLines() As Boolean
		' 3 is the default line count, matching ResetAutoPreviewMaxLines.
		Return Not Me._autoPreviewMaxLines = 3
	End Function

	Public Sub ResetAutoPreviewMaxLines()
		AutoPreviewMaxLines = 3
	End Sub


	' Valid range is 1 to 10.
	<LocalizedCategory("LC_Display"), LocalizedDescription("LD_UltraGridBand_P_ColHeaderLines")> _
	Public Property ColHeaderLines() As Integer
		Get
			Return Me._colHeaderLines
		End Get
		Set(ByVal value As Integer)
			' The range 1 to 10 is checked before the equality test, so an out-of-range value
			' throws even if it happens to equal the stored one.
			If (value < 1) OrElse (value > 10) Then
                   Throw New System.ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_11"))
			End If

			If Me._colHeaderLines <> value Then
				Me._colHeaderLines = value

                   ' Header line count affects row layout metrics, so cached row layout data is
                   ' marked dirty before listeners are notified.
                   Me.DirtyRowLayoutCachedInfo()

				Me.NotifyPropChange(PropertyIds.ColHeaderLines)
			End If
		End Set
	End Property

	Protected Function ShouldSerializeColHeaderLines() As Boolean
		Return Not Me._colHeaderLines = 1
	End Function

	Public Sub ResetColHeaderLines()
		ColHeaderLines = 1
	End Sub

	''' <summary>
	''' Hidden in card view, and in row layout mode with the WithCellData label style where labels
	''' sit with the cells. Otherwise the stored ColHeadersVisible value applies.
	''' </summary>
	Friend ReadOnly Property ColHeadersVisibleResolved() As Boolean
		Get
			If Me.CardView Then
				Return False
			End If

			' If WithCellData row layout label style is used, then don't show the column
			' headers. They should be combined in cells and not show up in the header
			' area.
			'
			If Me.UseRowLayoutResolved AndAlso Infragistics.Win.UltraWinGrid.RowLayoutLabelStyle.WithCellData = Me.RowLayoutLabelStyle Then
				Return False
			End If

			Return Me._colHeadersVisible
		End Get
	End Property

	<LocalizedCategory("LC_Display"), LocalizedDescription("LD_UltraGridBand_P_ColHeadersVisible")> _
	Public Property ColHeadersVisible() As Boolean
		Get
			Return Me._colHeadersVisible
		End Get
		Set(ByVal Value As Boolean)
			If Me._colHeadersVisible <> Value Then
				Me._colHeadersVisible = Value

                   ' Header visibility changes row layout metrics, hence the cache invalidation
                   ' before notifying.
                   Me.DirtyRowLayoutCachedInfo()

				Me.NotifyPropChange(PropertyIds.ColHeadersVisible)
			End If
		End Set
	End Property

	Protected Function ShouldSerializeColHeadersVisible() As Boolean
		' The default is True, so only a hidden setting is serialized.
		Return Not Me._colHeadersVisible
	End Function

	Public Sub ResetColHeadersVisible()
		ColHeadersVisible = True
       End Sub

	<LocalizedDescription("LD_UltraGridBand_P_Expandable"), LocalizedCategory("LC_Behavior")> _
	Public Property Expandable() As Boolean
		Get
			Return Me._expandable
		End Get
		Set(ByVal value As Boolean)
			If Me._expandable <> value Then
				Me._expandable = value
				Me.NotifyPropChange( PropertyIds.Expandable )
			End If
		End Set
	End Property

	Protected Function ShouldSerializeExpandable() As Boolean
		' The default is True, so only False is serialized.
		Return Not Me._expandable
	End Function

	Public Sub ResetExpandable()
		Expandable = True
	End Sub

	<LocalizedDescription("LD_UltraGridBand_P_Indentation"), LocalizedCategory("LC_Display")> _
	Public Property Indentation() As Integer			
		Get
			Return Me._indentation
		End Get
		Set(ByVal value As Integer)
			If Me._indentation <> value Then
				Me._indentation = value					
				Me.NotifyPropChange( PropertyIds.Indentation )
			End If
		End Set
	End Property

	Protected Function ShouldSerializeIndentation() As Boolean
		' Negative values mean not set, with -1 used by Reset; 0 and above are explicit and
		' serialized.
		Return Me._indentation >= 0
	End Function

	Public Sub ResetIndentation()
		Indentation = -1
	End Sub

	' Valid range is 1 to 10.
	<LocalizedCategory("LC_Display"), LocalizedDescription("LD_UltraGridBand_P_GroupHeaderLines")> _
	Public Property GroupHeaderLines() As Integer
		Get
			Return Me._groupHeaderLines
		End Get
		Set(ByVal value As Integer)
			' Unlike ColHeaderLines, the 1 to 10 check happens only after the value is found to
			' differ, so assigning the current value never throws.
			If Me._groupHeaderLines <> value Then
				If (value < 1) OrElse (value > 10) Then
                       Throw New System.ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_12"))
				End If

				Me._groupHeaderLines = value
				Me.NotifyPropChange( PropertyIds.GroupHeaderLines )
			End If
		End Set
	End Property

	Protected Function ShouldSerializeGroupHeaderLines() As Boolean
		Return Not Me._groupHeaderLines = 1
	End Function

	Public Sub ResetGroupHeaderLines()
		GroupHeaderLines = 1
	End Sub

       ' Group headers are not shown in card-view.
       '
       Friend ReadOnly Property GroupHeadersVisibleResolved() As Boolean
		Get
			If Me.CardView Then
				Return False
			End If

			' Returns the private field; no override or layout default is consulted for group
			' header visibility.
			Return Me.groupHeadersVisible

		End Get
	End Property

#End Region ' Public Properties

   End Class
