#Region "Imports"

Imports System
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Design


Imports System.Security.Permissions
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Soap

Imports System.Windows.Forms

Imports Infragistics.Win
Imports Infragistics.Win.Layout
Imports Infragistics.Shared
Imports Infragistics.Shared.Serialization

#End Region ' Imports

Partial Public Class UltraGridLayout
Inherits KeyedSubObjectBase
Implements IScrollableRowCountManagerOwner, ICloneable, ISelectionStrategyProvider, ISerializable, IImageListProvider


' 4/22/02 UWG1114
' Added CellPadding property to set the inter-cell padding.
'
<Browsable(False), [DesignerSerializationVisibility](DesignerSerializationVisibility.Hidden)> _
Friend ReadOnly Property CellPaddingDefault() As Integer
Get
' An override value is used only when its ShouldSerialize method reports it as
' set; otherwise the fixed default below applies. The other defaults in this file
' follow the same rule.
If Me.HasOverride Then
	If Me.overrideObj.ShouldSerializeCellPadding() Then Return Me.overrideObj.CellPadding
End If

Return 1
End Get
End Property

' 4/22/02 UWG1155
' In CardView have the default value of CellSpacing be 1 instead of 0 so vertical lines
' between cells are showed by default when the layout is set to card style view.
'
<Browsable(False), [DesignerSerializationVisibility](DesignerSerializationVisibility.Hidden)> _
Friend Function GetCellSpacingDefault( _
ByVal band As UltraGridBand) As Integer
If Me.HasOverride Then
If Me.overrideObj.ShouldSerializeCellSpacing() Then Return Me.overrideObj.CellSpacing
End If

' An explicit override wins even in card view. Without one, a card view band gets 1,
' and a Nothing band counts as non-card and gets 0.
If Not (band Is Nothing) AndAlso band.CardView Then Return 1

Return 0
End Function

<Browsable(False), [DesignerSerializationVisibility](DesignerSerializationVisibility.Hidden)> _
Friend ReadOnly Property CardSpacingDefault() As Integer
Get
If Me.HasOverride Then
	If Me.overrideObj.ShouldSerializeCardSpacing() Then Return Me.overrideObj.CardSpacing
End If

Return 3
End Get
End Property

Friend ReadOnly Property ColWidthDefault() As Integer
Get
If Me.HasOverride Then
	If Me.overrideObj.ShouldSerializeDefaultColWidth() Then Return Me.overrideObj.DefaultColWidth
End If

' -1 is returned when the override does not set a width, so callers must check for
' it before using the result as a width.
Return -1
End Get
End Property

' 1/23/02
' If the user hasn't set the RowHeight, return an uninitialized value (-1)
' to tell the Band to continue searching up the heirarchy
'
<Browsable(False), [DesignerSerializationVisibility](DesignerSerializationVisibility.Hidden)> _
Friend ReadOnly Property RowHeightDefault() As Integer
Get
If Me.HasOverride Then
	If Me.overrideObj.ShouldSerializeDefaultRowHeight() Then Return Me.overrideObj.DefaultRowHeight
End If

Return -1
End Get
End Property

<Browsable(False), [DesignerSerializationVisibility](DesignerSerializationVisibility.Hidden)> _
Friend ReadOnly Property ExpansionIndicatorDefault() As ShowExpansionIndicator
Get
If Me.HasOverride Then
	If Me.overrideObj.ShouldSerializeExpansionIndicator() Then Return Me.overrideObj.ExpansionIndicator
End If

Return ShowExpansionIndicator.Default
End Get
End Property

<Browsable(False), [DesignerSerializationVisibility](DesignerSerializationVisibility.Hidden)> _
Friend ReadOnly Property HeaderClickActionDefault() As HeaderClickAction
Get
If Me.HasOverride Then
	If Me.overrideObj.ShouldSerializeHeaderClickAction() Then Return Me.overrideObj.HeaderClickAction
End If

' Only the OutlookGroupBy view style defaults to multi-column sorting on header
' click; every other style selects.
If ViewStyleBand.OutlookGroupBy <> Me.ViewStyleBand Then
	Return HeaderClickAction.Select
Else
	Return HeaderClickAction.SortMulti
End If
End Get
End Property

<Browsable(False), [DesignerSerializationVisibility](DesignerSerializationVisibility.Hidden)> _
Friend ReadOnly Property MaxSelectedCellsDefault() As Integer
Get
If Me.HasOverride Then
	If Me.overrideObj.ShouldSerializeMaxSelectedCells() Then Return Me.overrideObj.MaxSelectedCells
End If

Return -1
End Get
End Property

<Browsable(False), [DesignerSerializationVisibility](DesignerSerializationVisibility.Hidden)> _
Friend ReadOnly Property MaxSelectedRowsDefault() As Integer
Get
If Me.HasOverride Then
	If Me.overrideObj.ShouldSerializeMaxSelectedRows() Then Return Me.overrideObj.MaxSelectedRows
End If

Return -1
End Get
End Property

<Browsable(False), [DesignerSerializationVisibility](DesignerSerializationVisibility.Hidden)> _
Friend ReadOnly Property RowSelectorsDefault() As DefaultableBoolean
Get
If Me.HasOverride Then
	If Me.overrideObj.ShouldSerializeRowSelectors Then Return Me.overrideObj.RowSelectors
End If

Return DefaultableBoolean.True
End Get
End Property

<Browsable(False), [DesignerSerializationVisibility](DesignerSerializationVisibility.Hidden)> _
Friend ReadOnly Property RowSizingDefault() As RowSizing
Get
If Me.HasOverride Then
	If Me.overrideObj.ShouldSerializeRowSizing() Then Return Me.overrideObj.RowSizing
End If

Return RowSizing.Sychronized
End Get
End Property

<Browsable(False), [DesignerSerializationVisibility](DesignerSerializationVisibility.Hidden)> _
Friend ReadOnly Property RowSizingAreaDefault() As RowSizingArea
Get
If Me.HasOverride Then
	If Me.overrideObj.ShouldSerializeRowSizingArea Then Return Me.overrideObj.RowSizingArea
End If

Return RowSizingArea.RowSelectorsOnly
End Get
End Property

<Browsable(False), [DesignerSerializationVisibility](DesignerSerializationVisibility.Hidden)> _
Friend ReadOnly Property RowSizingAutoMaxLinesDefault() As Integer
Get
If Me.HasOverride Then
	If Me.overrideObj.ShouldSerializeRowSizingAutoMaxLines Then Return Me.overrideObj.RowSizingAutoMaxLines
End If

Return 0
End Get
End Property

' 3/5/03 - Row Spacing Feature
'
<Browsable(False), [DesignerSerializationVisibility](DesignerSerializationVisibility.Hidden)> _
Friend ReadOnly Property RowSpacingBeforeDefault() As Integer
Get
If Me.HasOverride Then
	If Me.overrideObj.ShouldSerializeRowSpacingBefore() Then Return Me.overrideObj.RowSpacingBefore
End If

Return 0
End Get
End Property

' 3/5/03 - Row Spacing Feature
'
<Browsable(False), [DesignerSerializationVisibility](DesignerSerializationVisibility.Hidden)> _
Friend ReadOnly Property RowSpacingAfterDefault() As Integer
Get
If Me.HasOverride Then
	If Me.overrideObj.ShouldSerializeRowSpacingAfter() Then Return Me.overrideObj.RowSpacingAfter
End If

Return 0
End Get
End Property

<Browsable(False), [DesignerSerializationVisibility](DesignerSerializationVisibility.Hidden)> _
Friend ReadOnly Property SelectTypeCellDefault() As SelectType
Get
If Me.HasOverride Then
	If Me.overrideObj.ShouldSerializeSelectTypeCell Then Return Me.overrideObj.SelectTypeCell
End If

Return SelectType.Extended
End Get
End Property

<Browsable(False), [DesignerSerializationVisibility](DesignerSerializationVisibility.Hidden)> _
Friend ReadOnly Property SelectTypeColDefault() As SelectType
Get
If Me.HasOverride Then
	If Me.overrideObj.ShouldSerializeSelectTypeCol Then Return Me.overrideObj.SelectTypeCol
End If

Return SelectType.Extended
End Get
End Property

' 7/2/02 UWG1278 - Added Row Selection Modes
'
<Browsable(False), [DesignerSerializationVisibility](DesignerSerializationVisibility.Hidden)> _
Friend ReadOnly Property SelectTypeRowDefault() As SelectType
Get
If Me.HasOverride Then
	If Me.overrideObj.ShouldSerializeSelectTypeRow Then Return Me.overrideObj.SelectTypeRow
End If

Return SelectType.Extended
End Get
End Property

Friend ReadOnly Property RowSelectorWidthDefault() As Integer
Get
If Me.HasOverride Then
	If Me.overrideObj.ShouldSerializeRowSelectorWidth Then Return Me.overrideObj.RowSelectorWidth
End If

Return UltraGridBand.ROW_SELECTOR_WIDTH
End Get
End Property


' 7/2/02 UWG1278 - Added Row Selection Modes
'
<Browsable(False), [DesignerSerializationVisibility](DesignerSerializationVisibility.Hidden)> _
Friend ReadOnly Property SelectTypeGroupByRowDefault() As SelectType
Get
If Me.HasOverride Then
	If Me.overrideObj.ShouldSerializeSelectTypeGroupByRow Then Return Me.overrideObj.SelectTypeGroupByRow
End If

Return SelectType.Extended
End Get
End Property

<Browsable(False), [DesignerSerializationVisibility](DesignerSerializationVisibility.Hidden)> _
Friend ReadOnly Property TipStyleCellDefault() As TipStyle
Get
If Me.HasOverride Then
	If Me.overrideObj.ShouldSerializeTipStyleCell() Then Return Me.overrideObj.TipStyleCell
End If

Return TipStyle.Show
End Get
End Property

<Browsable(False), [DesignerSerializationVisibility](DesignerSerializationVisibility.Hidden)> _
Friend ReadOnly Property TipStyleRowConnectorDefault() As TipStyle
Get
If Me.HasOverride Then
	If Me.overrideObj.ShouldSerializeTipStyleRowConnector() Then Return Me.overrideObj.TipStyleRowConnector
End If

Return TipStyle.Show
End Get
End Property

<Browsable(False), [DesignerSerializationVisibility](DesignerSerializationVisibility.Hidden)> _
Friend ReadOnly Property TipStyleScrollDefault() As TipStyle
Get
If Me.HasOverride Then
	If Me.overrideObj.ShouldSerializeTipStyleScroll() Then Return Me.overrideObj.TipStyleScroll
End If

' With Immediate scrolling the scroll tip is hidden by default; any other scroll
' style shows it.
If ScrollStyle.Immediate = Me.ScrollStyle Then
	Return TipStyle.Hide
Else
	Return TipStyle.Show
End If
End Get
End Property

#Region "Cell Child Elements Cache Stuff"

' 11/20/01
' Added an internal version number that gets bumped whenever the child element cache
' for cells should be invalidated. 
'
Private m_cellChildElementsCacheVersion As Integer

Friend ReadOnly Property CellChildElementsCacheVersion() As Integer
Get
Return Me.m_cellChildElementsCacheVersion
End Get
End Property

Friend Sub BumpCellChildElementsCacheVersion()
Me.m_cellChildElementsCacheVersion += 1

End Sub

#End Region	' Cell Child Elements Cache Stuff

#Region "Row Filters Stuff"

Friend ReadOnly Property RowFiltersVersion() As Integer
Get
Return Me.rowFiltersVersionNumber
End Get
End Property

''' <summary>
''' Row filter changes also bump the cell child cache and grand verify versions, so callers
''' need not bump those separately.
''' </summary>
Friend Sub BumpRowFiltersVersion()
Me.rowFiltersVersionNumber += 1
Me.BumpCellChildElementsCacheVersion()
Me.BumpGrandVerifyVersion()
    End Sub

#End Region	' Row Filters Stuff

' 3/30/05 - Optimizations
' If a band specific setting of a property is different after the changes to the
' override has been made such that the band level setting does not change even
' though the override change should have changed it, then that would have undone
' the effect of the override change. So during a change of any of the override
' properties, all the cached state that may have changed because of the new state
' of the override is invalidated.
'
Friend Sub OnOverrideChanged(ByVal propChange As PropChangeInfo, ByVal band As UltraGridBand)
' Bump grand verify version number to force re-verify of all the sub objects
' on all the bands so properties affected by override that are at the band
' level can get bubbled up.
'
Me.BumpGrandVerifyVersion()

' The grand verify bump above runs for every change. A PropId that is not a
' PropertyIds value gets nothing more, and neither does a PropertyIds value with no
' Case below.
If TypeOf propChange.PropId Is PropertyIds Then
Dim propId As PropertyIds = DirectCast(propChange.PropId, PropertyIds)

Select Case propId
	Case PropertyIds.Appearance
		Me.DirtyGridElement(True)
		Me.BumpCellChildElementsCacheVersion()

	Case PropertyIds.GroupByColumnsHidden
		If Not Me.m_colScrollRegions Is Nothing Then
			Me.ColScrollRegions.DirtyMetrics()
		End If

		Me.SynchronizedColListsDirty = True
		Me.DirtyGridElement()
		Me.BumpRowLayoutVersion()
		Me.BumpFixedHeadersVerifyVersion()

	Case PropertyIds.HeaderAppearance, _
		PropertyIds.NullText, _
		PropertyIds.RowAppearance, _
		PropertyIds.RowAlternateAppearance, _
		PropertyIds.RowPreviewAppearance, _
		PropertyIds.GroupByColumnAppearance, _
		PropertyIds.GroupByColumnHeaderAppearance

		' A font change takes the base font path instead of only dirtying
		' elements. band is Nothing when the layout's own override changed, so
		' that case goes to the layout's OnBaseFontChanged even when bands exist.
		If Not propChange.FindPropId(Infragistics.Win.AppearancePropIds.FontData) Is Nothing Then
			If Not Me.bands Is Nothing AndAlso Not band Is Nothing Then
				Me.bands.OnBaseFontChanged()
			Else
				Me.OnBaseFontChanged()
			End If
		Else
			Me.DirtyGridElement()

			If propId = PropertyIds.RowPreviewAppearance OrElse _
				propId = PropertyIds.RowAppearance OrElse _
				propId = PropertyIds.RowAlternateAppearance Then
				Me.BumpCellChildElementsCacheVersion()
			End If
		End If

		Me.BumpRowLayoutVersion()

	Case PropertyIds.BorderStyleHeader
		Me.DirtyGridElement()

		If Not Me.m_colScrollRegions Is Nothing Then
			Me.GetColScrollRegions(False).DirtyMetrics()
		End If

		Me.BumpRowLayoutVersion()

	Case PropertyIds.AllowAddNew, PropertyIds.AllowUpdate
		' These ids do nothing while no grid is attached.
		If Not Me.m_grid Is Nothing Then
			Me.DirtyGridElement(True, True)
			Me.BumpScrollRowPositionVersion()

			' The manager is only created on first use through the interface, so
			' it may not exist yet. In that case there is no count to dirty.
			If Not Me.scrollableRowCountManager Is Nothing Then
				Me.scrollableRowCountManager.DirtyRowCount()
			End If
		End If

		' 8/27/03 UWG2626
		'
	Case PropertyIds.CellPadding, PropertyIds.CellSpacing
		' With band Nothing, the row height caches of every band are cleared, not
		' only one.
		Me.ClearBandRowHeightMetrics(band)
		Me.DirtyGridElement(True)
		If Not Me.m_colScrollRegions Is Nothing Then
			Me.m_colScrollRegions.DirtyMetrics()
		End If

		Me.m_synchronizedColListsDirty = True
		If Not Me.m_colScrollRegions Is Nothing Then
			Me.GetColScrollRegions(False).DirtyMetrics()
		End If

		Me.ClearBandRowHeightMetrics(band)

		' Need to dirty only the visible rows here because this change doesn't 
		' affect the metric of non-visible rows. Otherwise we have to scroll 
		' them back into view.
		If Not Me.rowScrollRegions Is Nothing Then
			Me.rowScrollRegions.DirtyAllVisibleRows()
		End If

		Me.DirtyGridElement(True)

		Me.BumpCellChildElementsCacheVersion()
		Me.BumpRowLayoutVersion()

	Case PropertyIds.RowSelectorWidth, PropertyIds.RowSelectors, _
		PropertyIds.BorderStyleRowSelector, _
		PropertyIds.BorderStyleTemplateAddRow, _
		PropertyIds.AllowColSizing, _
		PropertyIds.BorderStyleCell, _
		PropertyIds.BorderStyleRow, _
		PropertyIds.ExpansionIndicator, _
		PropertyIds.GroupByRowAppearance, _
		PropertyIds.GroupByRowPadding, _
		PropertyIds.GroupByRowDescriptionMask, _
		PropertyIds.BorderStyleCard, _
		PropertyIds.BorderStyleCardArea, _
		PropertyIds.CardSpacing
		' 5/18/01
		' In the SynchronizedColLists property we can have multiple band lists (each as
		' an array of Column objects) in which case the subsequent lists will need to 
		' be refreshed if they are shown again.
		'
		Me.m_synchronizedColListsDirty = True
		If Not Me.m_colScrollRegions Is Nothing Then
			Me.GetColScrollRegions(False).DirtyMetrics()
		End If

		Me.ClearBandRowHeightMetrics(band)

		' Need to dirty all the rows because the width of the row selectors might 
		' have changed.
		If Not Me.rowScrollRegions Is Nothing Then
			Me.rowScrollRegions.DirtyAllVisibleRows()
		End If

		Me.DirtyGridElement(True)

		Me.BumpCellChildElementsCacheVersion()
		Me.BumpRowLayoutVersion()

	Case PropertyIds.DefaultColWidth, PropertyIds.Clear
		' 12/4/01 UWG777
		' Need to dirty the col scroll regions metrics when the width
		' changes.
		'
		' 1/25/02 - UWG901 & UWG875
		' Mark the synchronizedColListsDirty flag.
		Me.m_synchronizedColListsDirty = True
		If Not Me.m_colScrollRegions Is Nothing Then
			Me.GetColScrollRegions(False).DirtyMetrics()
		End If

		Me.ClearBandRowHeightMetrics(band)

		' 1/25/02 - UWG901 & UWG875
		' Need to DirtyAllVisibleRows for the case when the col is no
		' longer visible (its width has been set to 0). 
		If Not Me.rowScrollRegions Is Nothing Then
			Me.rowScrollRegions.DirtyAllVisibleRows()
		End If

		' 4/26/02 UWG1157
		' Use non refresh layout version of DirtyGridElement (2 step tree view).
		'
		Me.DirtyGridElement(True)

		' 8/6/02 UWG1598
		'
		Me.BumpCellChildElementsCacheVersion()

		' 8/29/02 UWG1643
		Me.BumpRowLayoutVersion()

	' These ids clear height caches and dirty the visible rows. They bump neither
	' the cell child cache nor the row layout version.
	Case PropertyIds.DefaultRowHeight, _
		PropertyIds.RowSpacingBefore, _
		PropertyIds.RowSpacingAfter, _
		PropertyIds.TemplateAddRowSpacingBefore, _
		PropertyIds.TemplateAddRowSpacingAfter, _
		PropertyIds.MinRowHeight

		' 1/25/02 - UWG901 & UWG875
		' Need to DirtyAllVisibleRows for the case when the row is no
		' longer visible (its hight has been set to 2 or less). 
		' 2/18/03 UWG2015
		' In CardView mode if the row heights in the displayed band were lets say
		' set to 1, then the row height for the groupby rows in the upper level bands
		' was not getting updated. That's because the code was not clearing the metrics
		' of all the bands. Added ClearBandRowHeightMetrics method that clears the 
		' metrics of one or all bands.
		'
		Me.ClearBandRowHeightMetrics(band)

		If Not Me.rowScrollRegions Is Nothing Then
			Me.rowScrollRegions.DirtyAllVisibleRows()
		End If

		' 4/26/02 UWG1157
		' Use non refresh layout version of DirtyGridElement (2 step tree view).
		'
		Me.DirtyGridElement(True)

	' Only the cell in edit mode, if any, is invalidated; no metrics or version
	' numbers change.
	Case PropertyIds.EditCellAppearance
		If Not Me.CellInEditMode Is Nothing Then
			Me.CellInEditMode.InvalidateItem()
		End If

	Case PropertyIds.ActiveCellAppearance, PropertyIds.ActiveRowAppearance, _
		PropertyIds.CellAppearance, _
		PropertyIds.RowSelectorAppearance, _
		PropertyIds.SelectecCellAppearance, _
		PropertyIds.SelectedRowAppearance, _
		PropertyIds.CellButtonAppearance, _
		PropertyIds.CardCaptionAppearance, _
		PropertyIds.ActiveCardCaptionAppearance, _
		PropertyIds.SelectedCardCaptionAppearance, _
		PropertyIds.FixedCellSeparatorColor, _
		PropertyIds.FixedHeaderAppearance, _
		PropertyIds.FixedCellAppearance, _
		PropertyIds.FilteredOutRowAppearance, _
		PropertyIds.FilteredOutCellAppearance, _
		PropertyIds.FilteredInRowAppearance, _
		PropertyIds.FilteredInCellAppearance
		' Update any visible rows that need to be redrawn.
		Me.ClearBandRowHeightMetrics(band)
		Me.DirtyGridElement(True)

		If Not Me.m_colScrollRegions Is Nothing Then
			Me.GetColScrollRegions(False).DirtyMetrics()
		End If

		Me.BumpCellChildElementsCacheVersion()
		Me.BumpRowLayoutVersion()

	Case PropertyIds.FixedHeaderIndicator, _
		PropertyIds.AllowColSwapping, _
		PropertyIds.AllowGroupSwapping, _
		PropertyIds.CardAreaAppearance, _
		PropertyIds.AllowRowFiltering, _
		PropertyIds.AllowRowSummaries
		If Not Me.ColScrollRegions Is Nothing Then Me.ColScrollRegions.DirtyMetrics()

		Me.DirtyGridElement(False)

		' 3/11/04 - UWG3041 - Recalc rowlayout when the headericon is toggled on and off
		Me.BumpRowLayoutVersion()

		' 3/7/02 UWG1020
	Case PropertyIds.RowSizing
		Me.DirtyGridElement(True)

	Case PropertyIds.RowFilterMode, PropertyIds.RowFilterAction

		Me.BumpRowFiltersVersion()

		' Since we filter on non-visible rows, we need to bump the version
		' number so the rows collection can reverify its scrollable row 
		' count. Because a parent/child band may get hidden because it
		' doesn't match filter, we need to clear the entire count.
		'
		Me.BumpScrollableRowCountVersion()

		Me.BumpScrollRowPositionVersion()

		Me.DirtyGridElement(True)

	Case PropertyIds.SummaryFooterAppearance, _
		PropertyIds.SummaryValueAppearance, _
		PropertyIds.BorderStyleSummaryFooter, _
		PropertyIds.BorderStyleSummaryValue, _
		PropertyIds.SummaryFooterCaptionVisible, _
		PropertyIds.SummaryFooterCaptionAppearance, _
		PropertyIds.BorderStyleSummaryFooterCaption, _
		PropertyIds.AddRowAppearance, _
		PropertyIds.TemplateAddRowAppearance, _
		PropertyIds.AddRowCellAppearance, _
		PropertyIds.TemplateAddRowCellAppearance
		If Not Me.rowScrollRegions Is Nothing Then
			Me.rowScrollRegions.DirtyAllVisibleRows()
		End If
		Me.DirtyGridElement(True)

	Case PropertyIds.CellMultiLine
		' 7/31/03
		' If you don't invalidate everything, then the ultracombo
		' wasn't expanding when celllook was changed at run-time.
		'
		Me.DirtyGridElement()

		' BR05526
		' The CellMultiLine default value of the layout is entirely dependent upon the 
		' RowSizing of the layout, so if it has changed then any bands with Default value
		' need to be reinitialized.
		' 
		Me.BumpCellChildElementsCacheVersion()

	' These ids dirty the elements and the cell child cache but leave row heights
	' and col metrics alone.
	Case PropertyIds.CellDisplayStyle, PropertyIds.ShowInkButton
		Me.DirtyGridElement()

		Me.BumpCellChildElementsCacheVersion()

	Case PropertyIds.Fixed
		Me.DirtyGridElement(True)
		If Not Me.m_colScrollRegions Is Nothing Then
			Me.ColScrollRegions.DirtyMetrics()
		End If
		Me.BumpCellChildElementsCacheVersion()

End Select
End If
End Sub

' 4/22/02 UWG1155
'
Friend Sub ClearBandRowHeightMetrics( _
ByVal band As UltraGridBand)

' A band limits the clearing to that band and Nothing clears every band. With no bands
' collection this does nothing.
If Not band Is Nothing Then
band.ClearCachedHeightValues()
Else
If Not Me.bands Is Nothing Then
	Dim i As Integer
	For i = 0 To Me.bands.Count - 1
		Me.bands(i).ClearCachedHeightValues()
	Next
End If
End If
End Sub


Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As Infragistics.Shared.PropChangeInfo)

' Check to see if the sender is me.overrideObj.
'
If Object.ReferenceEquals(propChange.Source, Me.overrideObj) Then
' Since I have an Override object, call OnOverrideChanged
' when my own override changes too.
'
Me.OnOverrideChanged(propChange, Nothing)

' By calling the NotifyPropChange method, subscribers to me.PropChanged
' will automatically get notified of the event. This will also notify
' my parent control. The notification is always sent with a PropChangeInfo
' object that contains param information.
'
MyBase.NotifyPropChange(PropertyIds.Override, propChange)

' Always exit this event handler when the above condition is met
'
Return

End If

' Check to see if it's my new add new box object. 
If Object.ReferenceEquals(propChange.Source, Me.addNewBox) Then
' If a prop on the Addnewbox object changed, then
' DirtyGridElement( True ) @ me.Layout
'
Dim verifyAllElements As Boolean = False

' A change without a PropertyIds id dirties nothing here but is still re-raised
' below.
If Not (propChange.PropId Is Nothing) AndAlso _
	TypeOf propChange.PropId Is PropertyIds Then

	' These ids dirty the whole grid element. Any other id only dirties the
	' children of an existing AddNewBoxUIElement, and does nothing if none is
	' found.
	Select Case DirectCast(propChange.PropId, PropertyIds)
		Case PropertyIds.AddNewBoxStyle, PropertyIds.Appearance, PropertyIds.ButtonAppearance, PropertyIds.Hidden
			verifyAllElements = True
	End Select

	If verifyAllElements Then
		Me.DirtyGridElement(True)
	Else
		Dim element As UIElement = Me.GetUIElement(False)
		If Not element Is Nothing AndAlso _
			Not element.GetDescendant(GetType(AddNewBoxUIElement)) Is Nothing Then

			'if we aren't dirtying everything, then only dirty the addnewbox UIElements if they exist
			element.GetDescendant(GetType(AddNewBoxUIElement)).DirtyChildElements()

		End If

	End If

End If

MyBase.NotifyPropChange(PropertyIds.AddNewBox, propChange)

Return
End If

'Check for the groupByBox
If Object.ReferenceEquals(propChange.Source, Me.groupByBox) Then

Dim verifyAllElements As Boolean = False

If Not (propChange.PropId Is Nothing) AndAlso _
	TypeOf propChange.PropId Is PropertyIds Then

	' Same scheme as the add-new box, with the group-by box's own ids added to the
	' full-dirty list.
	Select Case DirectCast(propChange.PropId, PropertyIds)
		Case PropertyIds.AddNewBoxStyle, PropertyIds.Appearance, PropertyIds.ButtonAppearance, PropertyIds.Hidden, _
				PropertyIds.Prompt, PropertyIds.ShowBandLabels, _
				PropertyIds.BandLabelBorderStyle, PropertyIds.GroupByBoxStyle
			verifyAllElements = True
	End Select

	If verifyAllElements Then
		Me.DirtyGridElement(True)
	Else
		Dim element As UIElement = Me.GetUIElement(False)
		If Not element Is Nothing AndAlso _
			 Not element.GetDescendant(GetType(GroupByBoxUIElement)) Is Nothing Then

			'if we aren't dirtying everything, then only dirty the elements if they exist
			element.GetDescendant(GetType(GroupByBoxUIElement)).DirtyChildElements()

		End If

	End If

End If

MyBase.NotifyPropChange(PropertyIds.GroupByBox, propChange)

Return
End If

' Check to see if it's my bands object
'
If Object.ReferenceEquals(propChange.Source, Me.bands) Then
MyBase.NotifyPropChange(PropertyIds.Bands, propChange)

Return
End If

' Check to see if it's my ColScrollRegions object
'
If Object.ReferenceEquals(propChange.Source, Me.m_colScrollRegions) Then
MyBase.NotifyPropChange(PropertyIds.ColScrollRegions, propChange)

Return
End If

' Check to see if it's my rowScrollRegions object
'
If Object.ReferenceEquals(propChange.Source, Me.rowScrollRegions) Then
MyBase.NotifyPropChange(PropertyIds.RowScrollRegions, propChange)

Return
End If

' Check to see if it's my valuelists object
'
If Object.ReferenceEquals(propChange.Source, Me.valuelists) Then
MyBase.NotifyPropChange(PropertyIds.ValueLists, propChange)

Return
End If

' Check to see if it's my appearances object
'
If Object.ReferenceEquals(propChange.Source, Me.appearances) Then
MyBase.NotifyPropChange(Infragistics.Win.AppearancePropIds.Appearances, propChange)

Return
End If

' Check to see if it's my scrollbar look object
' 1/17/02 UWG978
'
If Object.ReferenceEquals(propChange.Source, Me.scrollbarLook) Then
MyBase.NotifyPropChange(PropertyIds.ScrollBarLook, propChange)

Return
End If

' Check to see if it's one of my appearances.
'
If Not Me.appearanceHolders Is Nothing Then
Dim i As Integer
For i = 0 To Me.appearanceHolders.Length - 1
	If Not Me.appearanceHolders(i) Is Nothing AndAlso _
		Me.appearanceHolders(i).HasAppearance AndAlso _
		Object.ReferenceEquals(propChange.Source, Me.appearanceHolders(i).RootAppearance) Then

		' Font change
		'
		Dim fontChange As Boolean = Not (propChange.FindPropId(Infragistics.Win.AppearancePropIds.FontData) Is Nothing)

		' Color changed.
		'
		Dim clrChange As Boolean = Not (propChange.FindPropId(Infragistics.Win.AppearancePropIds.BackColor) Is Nothing)

		' Alignment changed.
		'
		Dim alignChange As Boolean = Not (propChange.FindPropId(Infragistics.Win.AppearancePropIds.ImageHAlign) Is Nothing) _
			OrElse Not (propChange.FindPropId(Infragistics.Win.AppearancePropIds.ImageVAlign) Is Nothing)

		' Any change to holder 0 runs OnBaseFontChanged, not just a font change.
		' The fontChange test below decides only whether the grid element is
		' dirtied.
		If i = 0 Then
			Me.OnBaseFontChanged()
		End If

		If fontChange _
			OrElse clrChange _
			OrElse alignChange Then

			' Dirty UIElements, so they get recreated and then underlying data cache
			' doesn't get dirtied again causing another increase in the VerifyVersion.
			'
			Me.DirtyGridElement(True)
		End If

		' The cached caption height is reset after a change to any holder's
		' appearance, so the next read computes it again.
		Me.cachedCaptionHeight = 0

		' The holder index i also picks the property id that is re-raised, so
		' appearanceHolders and AppearancePropIds must stay in the same order. If
		' they get out of step, the change is reported under another property.
		MyBase.NotifyPropChange(AppearancePropIds(i), propChange)

		Return
	End If

Next
End If

End Sub

Friend Sub ClearCachedCaptionHeight()
Me.cachedCaptionHeight = 0
End Sub

#Region "Clone and CopyFrom"

Public Function Clone() As UltraGridLayout
Return Me.Clone(PropertyCategories.All)
End Function

Public Function Clone(ByVal propertyCategories As PropertyCategories) As UltraGridLayout
' Unlike CopyFrom, no key is restored and initializingAllSubItems is not set around
' InitializeFrom.
Dim result As New UltraGridLayout

result.InitializeFrom(Me, propertyCategories)

Return result
End Function

Public Sub CopyFrom(ByVal source As UltraGridLayout)
Me.CopyFrom(source, PropertyCategories.All)
End Sub

Public Sub CopyFrom(ByVal source As UltraGridLayout, ByVal propertyCategories As PropertyCategories)
' The key is saved first and put back after InitializeFrom, so copying keeps this
' layout's key. A Nothing source leaves the layout unchanged.
Dim originalKey As String = Me.Key

If Not source Is Nothing Then
' The flag is set only around InitializeFrom. An exception from InitializeFrom
' skips the reset below and the key restore.
Me.initializingAllSubItems = True
Me.InitializeFrom(source, propertyCategories)
Me.initializingAllSubItems = False

Me.Key = originalKey
End If
End Sub

#End Region	' Clone and CopyFrom

Friend Sub ClipToParent(ByRef rectToClip As Rectangle)
Me.ClipToParent(rectToClip, False)
End Sub

Friend Sub ClipToParent(ByRef rectToClip As Rectangle, ByVal clientCoords As Boolean)
' Bounds is in the parent's coordinates. With clientCoords the rectangle is shifted by
' -Location into the display control's own coordinates. For example, Location (10, 20)
' with size 100x50 gives (0, 0, 100, 50). Rectangle.Intersect yields Rectangle.Empty
' when there is no overlap.
Dim displayBounds As Rectangle = Me.Grid.ControlForGridDisplay.Bounds

If clientCoords Then
Dim displayLocation As Point = Me.Grid.ControlForGridDisplay.Location
displayBounds.Offset(-displayLocation.X, -displayLocation.Y)
End If

rectToClip = Rectangle.Intersect(displayBounds, rectToClip)
End Sub

Friend Property SynchronizedColListsDirty() As Boolean
Get
Return Me.m_synchronizedColListsDirty
End Get
Set(ByVal value As Boolean)
' During InitializeLayout the flag is set whatever value is passed.
If Not Me.m_grid Is Nothing AndAlso Me.m_grid.InInitializeLayout Then
	Me.m_synchronizedColListsDirty = True
	Return
End If

If Not value OrElse (Not Me.m_colScrollRegions Is Nothing AndAlso Not Me.m_colScrollRegions.InitializingMetrics) Then
	Me.m_synchronizedColListsDirty = True
End If
End Set
End Property

Friend Function GetColScrollRegions(ByVal initializeMetrics As Boolean) As ColScrollRegionsCollection
' Metrics are built only when the handle exists, the first draw is over and
' InitializeLayout is not running. Otherwise the collection is returned as it is.
If initializeMetrics AndAlso Not Me.m_grid Is Nothing AndAlso Me.m_grid.IsHandleCreated AndAlso _
Not Me.m_grid.FirstDraw AndAlso Not Me.m_grid.InInitializeLayout Then
Me.ColScrollRegions.InitializeMetrics()
End If

Return Me.ColScrollRegions
End Function

#Region "IScrollableRowCountManagerOwner Implementation"

Private ReadOnly Property IScrollableRowCountManagerOwner_CanScrollChildRows() As Boolean Implements IScrollableRowCountManagerOwner.CanScrollChildRows
Get
' False when there are no bands or band 0 is hidden. The bands collection must not
' be Nothing here.
Return Me.bands.Count > 0 AndAlso Not Me.bands(0).HiddenResolved
End Get
End Property

Private ReadOnly Property IScrollableRowCountManagerOwner_Layout() As UltraGridLayout Implements IScrollableRowCountManagerOwner.Layout
Get
Return Me
End Get
End Property

Private ReadOnly Property IScrollableRowCountManagerOwner_ScrollableRowCountManager() As ScrollableRowCountManager Implements IScrollableRowCountManagerOwner.ScrollableRowCountManager
Get
' Created on first access and linked to the child managers of Rows, so Rows is
' read at that point.
If Nothing Is Me.scrollableRowCountManager Then
	Me.scrollableRowCountManager = New ScrollableRowCountManager(Nothing, Me, True)
	Me.scrollableRowCountManager.SetChildScrollableRowCountManagers(Me.Rows)
End If
Return Me.scrollableRowCountManager
End Get
End Property

#End Region	' IScrollableRowCountManagerOwner Implementation

#Region "IScrollableRowCountManagerOwner Helpers"

Private m_scrollRowPositionVersion As Integer
''' <summary>
''' Also bumps the grand verify version.
''' </summary>
Friend Sub BumpScrollRowPositionVersion()
Me.m_scrollRowPositionVersion += 1
Me.BumpGrandVerifyVersion()

End Sub
Friend ReadOnly Property ScrollRowPositionVersion() As Integer
Get
Return Me.m_scrollRowPositionVersion
End Get
End Property

#End Region	' IScrollableRowCountManagerOwner Helpers

End Class
