#Region ".NET Namespace Imports"
Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Collections
Imports System.Text
Imports System.Runtime.Serialization
Imports System.Drawing
Imports System.Windows.Forms

#End Region

#Region "Infragistics Namespace Imports"
Imports Infragistics.Shared
Imports Infragistics.Shared.Serialization
#End Region

#Region "ScrollRegionsCollectionBase Base Class"


''' <summary>
''' This base class keeps the owning layout and finds first and last visible regions. Subclasses
''' must make sure at least one region exists through InitFirstRegion.
''' </summary>
Public MustInherit Class ScrollRegionsCollectionBase
	Inherits SubObjectsCollectionBase

	#Region "Member Variables"

	Private layoutValue As UltraGridLayout

	#End Region

	Friend MustOverride Sub CheckIfSizeChanged()

	Friend MustOverride Sub InitFirstRegion()

	Friend MustOverride Function AreScrollbarsVisible(ByVal fAssumeColScrollbarsVisible As Boolean) As Boolean

	#Region "Constructors"

	''' <summary>
	'''This constructor creates a new collection.
	'''</summary>
	Friend Sub New(ByVal layout As UltraGridLayout)
		Me.layoutValue = layout
	End Sub

	Friend Sub New()
	End Sub

	#End Region

	#Region "Layout Get/Set Methods"

	''' <summary>
	'''The <see cref="UltraGridLayout">UltraGridLayout</see> object associated with this object.
	'''</summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Property Layout() As UltraGridLayout
		Get
			Return Me.layoutValue
		End Get
		Set(ByVal Value As UltraGridLayout)
			Me.layoutValue = Value
		End Set
	End Property

	#End Region

	#Region "InitialCapacity Overrides"
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Protected Overrides ReadOnly Property InitialCapacity() As Integer
		Get
			Return 3
		End Get
	End Property

	#End Region

	#Region "FirstVisibleRegion"
	''' <summary>
	''' Returns the first visible Scroll Region in the collection. The
	''' first visible region is determined in the following order:
	''' <ol>
	''' <li>If the first region in the collection is visible then return it.</li>
	''' <li>Return the first visible region in the collection.</li>
	''' <li>If no regions are visible then return the first region in the collection.</li>
	''' </ol>
	''' </summary>
	Friend ReadOnly Property FirstVisibleRegion() As ScrollRegionBase
		Get
			' InitFirstRegion guarantees at least one region, so GetItem(0) below is in range.
			Me.InitFirstRegion()

			Dim i As Integer

			For i = 0 To Me.Count - 1
				If Not DirectCast(Me.GetItem(i), ScrollRegionBase).Hidden Then
					Return DirectCast(Me.GetItem(i), ScrollRegionBase)
				End If
			Next i

			' If we get here then there are no visible regions. If this
			' happens then return the first region in the collection
			' so we don't return a null reference
			'
			Return DirectCast(Me.GetItem(0), ScrollRegionBase)
		End Get
	End Property
	#End Region ' FirstVisibleRegion

	#Region "LastVisibleRegion"
	''' <summary>
	''' Returns the last visible Scroll Region in the collection. The
	''' last visible region is determined in the following order:
	''' <ol>
	''' <li>If the last region in the collection is visible then return it.</li>
	''' <li>Return the last visible region in the collection.</li>
	''' <li>If no regions are visible then return the first region in the collection.</li>
	''' </ol>
	''' </summary>
	Friend ReadOnly Property LastVisibleRegion() As ScrollRegionBase
		Get
			' With AutoFitColumns on, the column collection treats the first visible region as
			' the last one too.
			If TypeOf Me Is ColScrollRegionsCollection AndAlso Me.layoutValue.AutoFitColumns Then Return Me.FirstVisibleRegion
			Me.InitFirstRegion()

			Dim i As Integer
			For i = Me.Count - 1 To 0 Step -1
				If Not DirectCast(Me.GetItem(i), ScrollRegionBase).Hidden Then
					Return DirectCast(Me.GetItem(i), ScrollRegionBase)
				End If
			Next i

			' If we get here then there are no visible regions. If this
			' happens then return the first region in the collection
			' so we don't return a null reference
			'
			Return DirectCast(Me.GetItem(0), ScrollRegionBase)
		End Get
	End Property
	#End Region ' LastVisibleRegion

	#Region "Reset"

	Protected Friend Function ShouldSerialize() As Boolean
		' Several regions are always serialized. A single region is serialized only when it
		' holds non-default state.
		If Me.Count > 1 Then Return True
		For Each scrollRegion As ScrollRegionBase In Me
			If scrollRegion.ShouldSerialize() Then
				Return True
			End If
		Next scrollRegion

		Return False
	End Function

	Public Overridable Sub Reset()
		' reset all the regions
		'
		For Each scrollRegion As ScrollRegionBase In Me
			scrollRegion.Reset()
		Next
	End Sub

	#End Region

	#Region "GetEnumerator"

	Public Function GetEnumerator() As ScrollRegionBaseEnumerator
		Return New ScrollRegionBaseEnumerator(Me)
	End Function

	''' <summary>
	'''This class is used by the GetEnumerator() methods
	'''of the various ScrollRegion collections.
	'''</summary>
	Public Class ScrollRegionBaseEnumerator
		Inherits DisposableObjectEnumeratorBase


		Public Sub New(ByVal rowScrollRegions As ScrollRegionsCollectionBase)
			MyBase.New(rowScrollRegions)
		End Sub

		Public ReadOnly Property Current() As ScrollRegionBase
			Get
				Return CType(DirectCast(Me, IEnumerator).Current, ScrollRegionBase)
			End Get
		End Property

	End Class

	#End Region

End Class

#End Region

''' <summary>
''' A collection of ColScrollRegion objects.  ColScrollRegions define
''' the regions in the layout control.
''' </summary>
<Serializable(), TypeConverter(GetType(ExpandableObjectConverter))> _
Public NotInheritable Class ColScrollRegionsCollection
	Inherits ScrollRegionsCollectionBase
	Implements ISerializable

	#Region "Constructor"

	''' <summary>
	''' Creates an instance of ColScrollRegionsCollection
	''' </summary>
	Friend Sub New(ByVal layout As UltraGridLayout)
		MyBase.New(layout)
	End Sub

	#End Region 'Constructor

	#Region "Member Variables"

	''' <summary>
	''' The metrics dirty flag is set by every structural or property change and cleared only by
	''' InitializeMetrics.
	''' </summary>
	Private metricsDirtyValue As Boolean
	Private initializingMetricsValue As Boolean
	Private initialCapacityValue As Integer = 5

	#End Region ' Member Variables

	#Region " Base Class Overrides "

	''' <summary>
	''' Adds a ColScrollRegion
	''' </summary>
	<EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> _
	Public Function Add(ByVal obj As Object) As Integer
		If obj Is Nothing Then Throw New ArgumentNullException()

		If Not (TypeOf obj Is ColScrollRegion) Then Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_58"))

		' A region already owned by a collection is rejected, so no region ever belongs to two
		' collections.
		If CType(obj, ColScrollRegion).Collection IsNot Nothing Then Throw New NotSupportedException

		Dim ColSR As ColScrollRegion = CType(obj, ColScrollRegion)

		ColSR.InitCollection(Me)


		Return Me.AddScrollRegionHelper(ColSR)
	End Function

	''' <summary>
	''' Returns 'true' if the collection is read-only.
	''' </summary>
	Public Overrides ReadOnly Property IsReadOnly() As Boolean
		Get
			Return True
		End Get
	End Property

	''' <summary>
	''' Retrieves an item from the collection.
	''' </summary>
	Default Public ReadOnly Property Item(ByVal index As Integer) As ColScrollRegion
		Get
			Return CType(Me.List(index), ColScrollRegion)
		End Get
	End Property

	#End Region ' Base Class Overrides

	#Region " Clear "

	Friend Sub Clear()
		For Each colScrollRegion As ColScrollRegion In Me
			' The handler is unhooked before Dispose, so the region being disposed no longer
			' notifies this collection.
			RemoveHandler colScrollRegion.SubObjectPropChanged, Me.SubObjectPropChangeHandler
			colScrollRegion.Dispose()
		Next

		Me.InternalClear()

		' set the metricsDirty flag to true so that the grid will regenerate
		' all the visible header collections.
		'
		Me.metricsDirtyValue = True
	End Sub

	#End Region ' Clear

	#Region "Clone"


	Friend Function Clone() As ColScrollRegionsCollection
		Dim csrc As New ColScrollRegionsCollection(Me.Layout)

		For i As Integer = 0 To Me.Count - 1
			Dim csr As New ColScrollRegion(csrc)
			csr.InitializeFrom(Me.Item(i))
			csrc.AddScrollRegionHelper(csr)
		Next

		Return csrc
	End Function

	#End Region ' Clone

	#Region "AddScrollRegionHelper"
	''' <summary>
	''' Every region added through this helper gets the collection's change handler.
	''' </summary>
	Private Function AddScrollRegionHelper(ByVal csr As ColScrollRegion) As Integer
		' add prop change notifications for newly added colscrreg
		AddHandler csr.SubObjectPropChanged, Me.SubObjectPropChangeHandler

		Return Me.InternalAdd(csr)
	End Function
	#End Region 'AddScrollRegionHelper

	#Region "InitLayout"
	''' <summary>
	''' Each call adds another handler to every region, so call it once per set of regions to
	''' avoid duplicate notifications.
	''' </summary>
	Friend Sub InitLayout(ByVal layout As UltraGridLayout)
		Me.Layout = layout
		For i As Integer = 0 To Me.Count - 1
			Me.Item(i).InitCollection(Me)
			' add prop change notifications for existing colscrreg
			AddHandler Me.Item(i).SubObjectPropChanged, Me.SubObjectPropChangeHandler
		Next
	End Sub
	#End Region 'InitLayout

	#Region " Dispose "

	Protected Overrides Sub OnDispose()

		Me.Clear()

	End Sub

	#End Region ' Dispose

	#Region " IsSplitBoxVisible "

	Public ReadOnly Property IsSplitBoxVisible() As Boolean
		Get
			' The split box is offered only while another region can still be added.
			Return Me.Count < Me.Layout.MaxColScrollRegions
		End Get
	End Property

	#End Region ' IsSplitBoxVisible

	#Region "GetRegionFromOrigin"

	Friend Function GetRegionFromOrigin(ByVal origin As Integer) As ColScrollRegion
		Dim csrOut As ColScrollRegion = Nothing

		Dim i As Integer = 0
		While i < Me.Count AndAlso csrOut Is Nothing
			Dim tempCSR As ColScrollRegion = Me.Item(i)
			If tempCSR IsNot Nothing Then
				' Both ends are inclusive, so an origin on a shared edge maps to the earlier
				' region. Nothing is returned when no region covers the origin.
				If tempCSR.SafeOrigin <= origin AndAlso tempCSR.SafeOrigin + tempCSR.ClippedExtent >= origin Then
					csrOut = tempCSR
				End If
			End If
			i += 1
		End While

		Return csrOut
	End Function

	#End Region 'GetRegionFromOrigin

	#Region "AreScrollbarsVisible"
	Friend Overrides Function AreScrollbarsVisible(ByVal fAssumeColScrollbarsVisible As Boolean) As Boolean
		Dim csr As ColScrollRegion
		For i As Integer = 0 To Me.Count - 1
			csr = Me.Item(i)

			If csr IsNot Nothing Then
				If csr.WillScrollbarBeShown(fAssumeColScrollbarsVisible) Then Return True
			End If
		Next
		Return False
	End Function
	#End Region 'AreScrollbarsVisible

	#Region "OnSplitBoxDrop"

	Friend Sub OnSplitBoxDrop(ByVal point As Point)
		Dim splitterBarWidth As Integer = Me.Layout.SplitterBarWidth

		For Each csr As ColScrollRegion In Me
			' A drop must land more than one splitter bar width inside a region's edges.
			' Example: origin 100, extent 400, bar 4: drops at 105 through 495 split the
			' region, and a drop at 300 splits it at offset 200. Only the first matching
			' region is split.
			If point.X > csr.Origin + splitterBarWidth AndAlso point.X < csr.Origin + csr.Extent - splitterBarWidth Then

				' Avoid throwing an error when this method fails,
				' so call it in a try/catch block...
				'
				Try
					' Split this ColScrollRegion using the X coord 
					' of the drop rect as the split point
					'
					csr.Split(point.X - csr.Origin)
				Catch

				End Try

				Exit For
			End If
		Next
	End Sub


	#End Region ' OnSplitBoxDrop

	#Region "OnResize"

	Friend Sub OnResize(ByVal csr As ColScrollRegion, ByVal deltaX As Integer)
		Dim splitterBarWidth As Integer = Me.Layout.SplitterBarWidth
		Dim newExtent As Integer = csr.Extent + deltaX

		Dim newEnd As Integer = csr.Origin + newExtent
		Dim nextVisibleRegion As ColScrollRegion = Me.GetNextVisibleRegion(csr, False)

		Dim csrToRemove As ColScrollRegion = Nothing
		Dim csrToResize As ColScrollRegion = Nothing

		' Below 2 pixels the region is removed and its width goes to the next visible region.
		' When there is no next visible region, nothing is resized.
		If newExtent < 2 Then
			' the region being sized is smaller then 2 pixles so remove it
			csrToRemove = csr
			csrToResize = nextVisibleRegion
		ElseIf nextVisibleRegion IsNot Nothing AndAlso newEnd >= nextVisibleRegion.Origin + nextVisibleRegion.Extent - splitterBarWidth Then

			' A Fixed neighbour is never removed or resized by dragging into it. The region
			' being dragged is removed instead, and nothing takes its width.
			If SizingMode.Fixed = nextVisibleRegion.SizingMode Then
				' the region being sized overlaps a fixed sized region so remove it
				csrToRemove = csr
			Else
				' the region being sized overlaps a visible region so remove the 
				' region it overlaps and resize the region we are sizing 
				'
				csrToRemove = nextVisibleRegion

				csrToResize = csr
			End If

		Else
			' resize the region
			'
			csrToResize = csr
		End If

		If csrToRemove IsNot Nothing Then
			Dim newOrigin As Integer = csrToRemove.Origin

			If csrToResize IsNot Nothing AndAlso csrToResize.Origin < newOrigin Then
				newOrigin = csrToResize.Origin
			End If

			If csrToResize IsNot Nothing Then
				' The merged region covers both regions plus the splitter bar between them.
				' Example: csr at 0 with extent 200, the removed region at 204 with extent
				' 100, bar width 4: the merged region is at 0 with extent 304.
				newExtent = csrToResize.Extent + csrToRemove.Extent + splitterBarWidth
			End If

			Me.Remove(csrToRemove)

			' Determine if csrToRemove is still in the collection.
			' It will be if the user cancelled the remove
			'
			Dim nIndexOfcsrToRemove As Integer = Me.IndexOf(csrToRemove)

			' Remove returns nothing to report a cancel, so membership is checked afterwards.
			' A cancelled remove leaves every region's size unchanged.
			If nIndexOfcsrToRemove >= 0 Then
				Return
			End If

			' Dimension the region.
			'
			If csrToResize IsNot Nothing Then
				csrToResize.SetOriginAndExtent(newOrigin, newExtent)
			End If

			Me.Layout.UpdateUIElementRect()

			Return
		End If


		' SetExtent throws when csr has no visible region after it, so this path needs a
		' neighbour to take up the change.
		If csrToResize IsNot Nothing Then
			Me.SetExtent(csrToResize, newExtent)
		End If
	End Sub

	#End Region ' OnResize

	#Region " OnSubObjectPropChanged "

	Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As PropChangeInfo)

		' set the metricsDirty flag to true so that the grid will regenerate
		' all the visible header collections.
		'
		Me.metricsDirtyValue = True

		' Every change is forwarded and marks metrics dirty. Only the four property ids below
		' also force a re-sync of the grid element.
		Me.NotifyPropChange(PropertyIds.ColScrollRegions, propChange)

		If Not TypeOf propChange.PropId Is PropertyIds Then Return

		Select Case CType(propChange.PropId, PropertyIds)

			Case PropertyIds.Scrollbar, _
				  PropertyIds.Hidden, _
				  PropertyIds.Remove, _
				  PropertyIds.Position

				' Setting the layout dirty causes a re-sync of the grid element.
				'
				Me.Layout.DirtyGridElement()
		End Select


	End Sub


	#End Region ' OnSubObjectPropChanged

	#Region " CheckIfSizeChanged "

	Friend Overrides Sub CheckIfSizeChanged()
		For i As Integer = 0 To Me.Count - 1
			Me.Item(i).CheckIfSizeChanged()
		Next i
	End Sub

	#End Region ' CheckIfSizeChanged

	#Region "MetricsDirty"

	Friend ReadOnly Property MetricsDirty() As Boolean
		Get
			Return Me.metricsDirtyValue
		End Get
	End Property


	Friend Sub DirtyMetrics()
		Me.DirtyMetrics(False)
	End Sub


	' Added setScrollToBeginning parameter. Refer to the comments in DirtyMetrics in
	' RowScrollRegionsCollection class for more information.
	'
	Friend Sub DirtyMetrics(ByVal setScrollToBeginning As Boolean)
		Me.metricsDirtyValue = True

		For i As Integer = 0 To Me.Count - 1
			' Every region drops its visible headers, and the rows in all row scroll regions
			' are dirtied too, since row layout depends on column metrics.
			Me.Item(i).SetDestroyVisibleHeaders(True, setScrollToBeginning)
		Next i

		'  Dirty the band info so the rows regenerate
		'
		If Me.Layout IsNot Nothing Then
			Me.Layout.RowScrollRegions.DirtyAllVisibleRows(setScrollToBeginning)

			' Setting the layout dirty causes a re-sync of the grid element.
			'
			Me.Layout.DirtyGridElement(False)
		End If
	End Sub

	#End Region ' MetricsDirty

	#Region " InitializingMetrics "

	Friend ReadOnly Property InitializingMetrics() As Boolean
		Get
			Return Me.initializingMetricsValue
		End Get
	End Property

	#End Region ' InitializingMetrics

	#Region " InitializeMetrics "

	Friend Sub InitializeMetrics()
		' The initializing flag stops recursion when extents are set during the pass. A clean
		' collection is not recalculated.
		If Me.initializingMetricsValue OrElse Not Me.metricsDirtyValue Then Return


		' clear the flag
		'
		Me.metricsDirtyValue = False

		' set ths flag so the extent set method won't recurse
		'
		Me.initializingMetricsValue = True

		Try

			Dim i As Integer
			For i = 0 To Me.Count - 1

				' Reset the column width so that the AutoFitExtent is recalculated.
				'
				Me.Item(i).ResetExclusiveWidth()
			Next i


			' Then set the bandsOverallExtent so the metricsDirty flag gets set to true.
			'
			Me.Layout.BandsOverallExtent = Me.Layout.Bands.CalculateBandMetrics()

			' Finally, regenerate the visible headers array
			' now that the bandInfo arrays have been generated.
			'
			For i = 0 To Me.Count - 1
				' Headers are rebuilt last because they rely on the band metrics calculated
				' just above.
				Me.Item(i).RegenerateVisibleHeaders()
			Next i
		Finally
			' clear the flag
			'
			Me.initializingMetricsValue = False

			' This runs even when the pass throws, so the recursion guard is always released.
			' With AutoFitColumns on, any dirtying during the pass is discarded. Without it,
			' dirtying during the pass stays set and forces another pass.
			If Me.Layout.AutoFitColumns Then Me.metricsDirtyValue = False
		End Try


		' trap the grid so it will update the position of the inplace edit
		' and other controls
		'
		If Not Me.Layout.CellInEditMode Is Nothing Then
			Me.Layout.TextControlPositionDirty = True
		End If

	End Sub

	#End Region ' InitializeMetrics

	#Region " InitFirstRegion "

	Friend Overrides Sub InitFirstRegion()
		If Me.Count < 1 Then
			Dim csr As New ColScrollRegion(Me)
			' This adds straight to List and hooks the handler itself, which keeps at least
			' one region.
			Me.List.Add(csr)
			AddHandler csr.SubObjectPropChanged, Me.SubObjectPropChangeHandler
		End If
	End Sub

	#End Region ' InitFirstRegion

	#Region " InternalInsert "

	Friend Overloads Sub InternalInsert(ByVal csr As ColScrollRegion, ByVal insertAt As Integer)
		' The arguments are in the reverse order from the base call. Inserting marks metrics
		' dirty so headers are rebuilt.
		MyBase.InternalInsert(insertAt, csr)
		AddHandler csr.SubObjectPropChanged, Me.SubObjectPropChangeHandler

		Me.metricsDirtyValue = True
	End Sub

	#End Region ' InternalInsert

	#Region " GetNextVisibleRegion "

	Friend Function GetNextVisibleRegion(ByVal startRegion As ColScrollRegion, ByVal wrap As Boolean) As ColScrollRegion
		Dim i As Integer

		If Me.Count < 1 Then Return Nothing

		Dim tempRegion As ColScrollRegion = Nothing

		' The list is scanned from the end, and tempRegion holds the nearest visible region
		' after index i. When wrap is set and nothing visible follows startRegion, the scan
		' goes on and ends at the lowest-index visible region, which can be startRegion
		' itself. A startRegion not in the list also yields the lowest-index visible region.
		For i = Me.Count - 1 To 0 Step -1

			If startRegion Is Me.Item(i) Then
				If tempRegion IsNot Nothing OrElse Not wrap Then
					Return tempRegion
				End If
			End If

			If Not Me.Item(i).Hidden Then
				tempRegion = Me.Item(i)
			End If
		Next

		Return tempRegion
	End Function

	#End Region ' GetNextVisibleRegion

	#Region "GetPreviousVisibleRegion"

	Friend Function GetPreviousVisibleRegion(ByVal startRegion As ColScrollRegion, ByVal wrap As Boolean) As ColScrollRegion
		Dim i As Integer

		If Me.Count <= 0 Then Return Nothing
		Dim tempRegion As ColScrollRegion = Nothing

		' This mirrors GetNextVisibleRegion. With wrap and nothing visible before startRegion,
		' the result is the highest-index visible region.
		For i = 0 To Me.Count - 1
			If startRegion Is Me.Item(i) Then
				If tempRegion IsNot Nothing OrElse Not wrap Then
					Return tempRegion
				End If
			End If

			If Not Me.Item(i).Hidden Then
				tempRegion = Me.Item(i)
			End If
		Next

		Return tempRegion
	End Function

	#End Region ' GetPreviousVisibleRegion

	#Region "SetExtent"

	Friend Sub SetExtent(ByVal csr As ColScrollRegion, ByVal newExtent As Integer)
		' If the event is in progress then raise an exception. Otherwise we would end up
		' raising the event twice when the column region gets resized.
		'
		' Cast the grid to its concrete grid
		Dim ultra As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)

		If Not ultra Is Nothing Then
			If ultra.EventManager.InProgress(GridEventIds.BeforeColRegionSize) OrElse ultra.EventManager.InProgress(GridEventIds.BeforeColRegionSplit) Then
				' Throw an exception indicating not to use the property while the event is in progress.
				' 
				Throw New InvalidOperationException(Infragistics.Shared.SR.GetString("LE_InvalidOperationException_256"))
			End If
		End If

		' the region to the right of this region
		'
		Dim nextRegion As ColScrollRegion = Me.GetNextVisibleRegion(csr, False)

		' A region with no visible region after it cannot be sized here, because the space it
		' gains or loses must come from that neighbour.
		If nextRegion Is Nothing Then
			Throw New InvalidOperationException(Infragistics.Shared.SR.GetString("LE_InvalidOperationException_61"))
		End If

		' get the origin and extent of this region and the region to the right
		'
		Dim rightOrigin As Integer = csr.Origin
		Dim rightExtent As Integer = csr.Extent

		Dim leftOrigin As Integer = nextRegion.Origin
		Dim leftExtent As Integer = nextRegion.Extent

		If newExtent < 0 Then
			Throw New ArgumentOutOfRangeException(Infragistics.Shared.SR.GetString("LE_ArgumentOutOfRangeException_62"))
		End If

		' set the maximum visible width for this region
		'
		Dim maxVisibleWidth As Integer = rightExtent + leftExtent - SystemInformation.VerticalScrollBarWidth

		' The cap leaves the neighbour at least one vertical scrollbar width. It is skipped
		' when the two regions together are no wider than a scrollbar, since maxVisibleWidth
		' would then be zero or negative.
		If newExtent > maxVisibleWidth AndAlso maxVisibleWidth > 0 Then
			' cap the extent 
			'
			newExtent = maxVisibleWidth
		End If

		If newExtent < 0 Then
			newExtent = 0
		End If

		Dim remainderForLeft As Integer = newExtent - rightExtent

		csr.SetOriginAndExtent(rightOrigin, newExtent)

		' The shift moves only the boundary between the two regions, so their combined width
		' stays the same. Example: csr at 0 with extent 200, nextRegion at 205 with extent
		' 300, newExtent 250: remainderForLeft is 50, csr becomes (0, 250) and nextRegion
		' becomes (255, 250).
		nextRegion.SetOriginAndExtent(leftOrigin + remainderForLeft, leftExtent - remainderForLeft)

		If Not Me.Layout.Grid Is Nothing Then
			Dim cancelableEGA As New BeforeColRegionSizeEventArgs(csr, nextRegion)

			' The new extents are applied before BeforeColRegionSize fires, so handlers see
			' the proposed sizes. On cancel both regions get back their saved origin and
			' extent.
			ultra.FireEvent(GridEventIds.BeforeColRegionSize, cancelableEGA)

			If cancelableEGA.Cancel Then		' restore the original extents
				csr.SetOriginAndExtent(rightOrigin, rightExtent)
				nextRegion.SetOriginAndExtent(leftOrigin, leftExtent)
			End If
		End If

		' Set the layout dirty so we can recalc the col positions
		'
		Me.Layout.DirtyGridElement()

		' Dirty the scrollbar state and position
		'
		csr.PositionScrollbar(True)
		nextRegion.PositionScrollbar(True)

		' Set the metricsDirty flag to true so that the grid will regenerate
		' all the visible header collections.
		'
		Me.metricsDirtyValue = True
	End Sub

	#End Region ' SetExtent

	#Region " Remove "

	Public Sub Remove(ByVal csr As ColScrollRegion)
		Dim ultra As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)
		If ultra Is Nothing Then
			Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LE_NotSupportedException_63"))
		End If

		' Don't allow the user to remove the only region in the collection.
		'
		If Me.Count < 2 Then
			' throw an exception
			Throw New InvalidOperationException(Infragistics.Shared.SR.GetString("LE_InvalidOperationException_258"))
		End If

		' The count check comes first, so even removing a region that is not in the list
		' throws when only one region exists.
		Dim index As Integer = Me.IndexOf(csr)

		' First check if the csr is in the collection. If not we have created it
		' but have not used it, so we do not need to fire the
		' BeforeColRegionRemoved event or dispose it
		'
		If index >= 0 Then

			Dim e As New BeforeColRegionRemovedEventArgs(csr)

			If Not Me.Layout.Grid Is Nothing Then
				ultra.FireEvent(GridEventIds.BeforeColRegionRemoved, e)
			End If

			' A cancelled remove returns before the handler is unhooked or the region
			' disposed, so the region stays fully usable.
			If e.Cancel Then Return

			' remove subobject prop change notifications.
			RemoveHandler csr.SubObjectPropChanged, Me.SubObjectPropChangeHandler

			' dispose of the removed region
			csr.Dispose()
		End If

		' remove it from the list
		Me.InternalRemove(csr)

		' Dirty the metrics
		'
		Me.metricsDirtyValue = True

		' Make sure that the layout isn't null.  This can happen if
		' the layout is disposed by someone other then the layout.
		' For example, if a parentless UltraGrid has applied a layout
		' that has a column region other then the original one.
		'
		If Me.Layout IsNot Nothing Then
			' Dirty the grid element so that its children are recreated
			'
			Me.Layout.DirtyGridElement(True)

			' Remove any UI elements associated with the region we've removed.
			Me.Layout.UIElement.VerifyChildElements(True)

		End If

		Me.NotifyPropChange(PropertyIds.Remove)
	End Sub

	#End Region ' Remove

	#Region "Reset"
	Public Overrides Sub Reset()
		MyBase.Reset()

		' Going backwards keeps the remaining indices valid while removing. Index 0 is always
		' kept, so one reset region remains.
		For index As Integer = Me.List.Count - 1 To 1 Step -1
			Dim csr As ColScrollRegion = CType(Me.List(index), ColScrollRegion)
			RemoveHandler csr.SubObjectPropChanged, Me.SubObjectPropChangeHandler
			csr.Dispose()
			Me.InternalRemove(csr)
		Next
		Me.metricsDirtyValue = True
		Me.NotifyPropChange(PropertyIds.Remove)
	End Sub
	#End Region 'Reset

	#Region " GetEnumerator "

	Public Shadows Function GetEnumerator() As ColScrollRegionEnumerator
		Return New ColScrollRegionEnumerator(Me)
	End Function

	''' <summary>
	'''This class is used by the GetEnumerator() property
	'''of the ColScrollRegions collection.
	'''</summary>
	Public Class ColScrollRegionEnumerator
		Inherits DisposableObjectEnumeratorBase

		Public Sub New(ByVal colScrollRegions As ColScrollRegionsCollection)
			MyBase.New(colScrollRegions)
		End Sub

		Public ReadOnly Property Current() As ColScrollRegion
			Get
				Return CType(DirectCast(Me, IEnumerator).Current, ColScrollRegion)
			End Get
		End Property

	End Class

	#End Region ' GetEnumerator

	#Region "DefaultActiveRegion"

	Friend ReadOnly Property DefaultActiveRegion() As ColScrollRegion
		Get
			If Me.Count < 1 Then Return Nothing

			' return the first visible region if there is one.
			'
			Dim tmpBlockOut As ColScrollRegion = Nothing

			For i As Integer = 0 To Me.Count - 1
				' This returns Nothing when every region is hidden, whereas FirstVisibleRegion
				' falls back to index 0.
				If Not Me.Item(i).Hidden Then
					If tmpBlockOut Is Nothing Then
						tmpBlockOut = Me.Item(i)
					End If
					Return Me.Item(i)
				End If
			Next

			Return tmpBlockOut
		End Get
	End Property

	#End Region ' DefaultActiveRegion

	#Region "InitialCapacity Overrides"
	Protected Overrides ReadOnly Property InitialCapacity() As Integer
		Get
			Return Me.initialCapacityValue
		End Get
	End Property

	#End Region

	#Region "ISerializable"

	Private Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
		' Cache the persistence bits in a local var
		'
		Dim persistFlags As PropertyCategories = If(TypeOf context.Context Is PropertyCategories, CType(context.Context, PropertyCategories), PropertyCategories.All)

		If (persistFlags And PropertyCategories.ColScrollRegions) = 0 Then Return

		Utils.SerializeProperty(info, "Count", Me.Count)

		For index As Integer = 0 To Me.Count - 1
			Utils.SerializeProperty(info, index.ToString(), Me.Item(index))
		Next index

		Me.SerializeTag(info)
	End Sub

	Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
		' After deserialization Layout is Nothing, so members that read Layout must not run
		' until InitLayout has set it.
		MyBase.New(DirectCast(Nothing, UltraGridLayout))

		' Cache the persistence bits in a local var
		'
		Dim persistFlags As PropertyCategories = If(TypeOf context.Context Is PropertyCategories, CType(context.Context, PropertyCategories), PropertyCategories.All)

		If (persistFlags And PropertyCategories.ColScrollRegions) = 0 Then Return

		Dim entry As SerializationEntry
		Dim enumerator As SerializationInfoEnumerator = info.GetEnumerator()

		Do While enumerator.MoveNext()
			entry = enumerator.Current

			' Regions are taken by entry type, not by name, and are added in enumeration
			' order. They are added without change handlers or an owner layout until
			' InitLayout runs.
			If entry.ObjectType Is GetType(ColScrollRegion) Then
				Dim sr As ColScrollRegion = DirectCast(Utils.DeserializeProperty(entry, GetType(ColScrollRegion), Nothing), ColScrollRegion)

				If sr IsNot Nothing Then
					Me.InternalAdd(sr)
				End If
			Else

				Select Case entry.Name
					Case "Count"
						' Count only raises the initial capacity and never lowers it below 5.
						' Example: a stored Count of 8 gives 8, while a stored Count of 2
						' keeps 5.
						Me.initialCapacityValue = Math.Max(Me.initialCapacityValue, CInt(Utils.DeserializeProperty(entry, GetType(Integer), Me.initialCapacityValue)))
					Case "Tag"
						Me.DeserializeTag(entry)
				End Select

			End If
		Loop
	End Sub

	#End Region

	#Region "InitializeFrom"

	Friend Sub InitializeFrom(ByVal source As ColScrollRegionsCollection, ByVal propertyCategories As PropertyCategories)

		' Clone the tag of the source
		'
		If source.ShouldSerializeTag() Then
			Me.tagValue = source.Tag
		End If


		' Synchronize the count of col scroll regions.
		' 
		Dim delta As Integer = Me.Count - source.Count

		' Sync up the count.
		If delta > 0 Then ' Remove from the end
			' Extra regions are disposed from the end. Example: 4 here and 2 in source
			' disposes index 3, then index 2.
			For i As Integer = Me.Count To source.Count + 1 Step -1
				Me.Item(i - 1).Dispose()
				Me.InternalRemove(i - 1)
			Next
		End If

		If delta < 0 Then ' Add to the end
			For i As Integer = Me.Count To source.Count - 1
				Dim csr As ColScrollRegion = New ColScrollRegion(Me)
				Me.AddScrollRegionHelper(csr)
			Next i
		End If

		' clone the col scroll regions collection items
		' from the source to this collection
		For i As Integer = 0 To Me.Count - 1

			' After the count sync both collections are the same length, so copying by index
			' is always in range.
			Me.Item(i).InitializeFrom(source.Item(i))

		Next i

	End Sub

	#End Region

	#Region "CopyTo"
	Public Overloads Sub CopyTo(ByVal array() As ColScrollRegion, ByVal index As Integer)
		MyBase.CopyTo(array, index)
	End Sub
	#End Region


	Private Shared tmp As Integer = 0

End Class 'ColScrollRegionsCollection

#Region "ColSplitBoxUIElement Class"

Public Class ColSplitBoxUIElement
	Inherits SplitterUIElement


	Private colScrollRegions As ColScrollRegionsCollection


	'===========================================================================
	' ColSplitBoxUIElement (constructor)
	'===========================================================================
	Public Sub New(ByVal parent As UIElement, ByVal colScrollRegions As ColScrollRegionsCollection)
		MyBase.New(parent, True)

		Me.colScrollRegions = colScrollRegions

	End Sub

	'===========================================================================
	' InitAppearance
	'===========================================================================
	Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)

		Dim layout As UltraGridLayout = If(Me.colScrollRegions IsNot Nothing, Me.colScrollRegions.Layout, Nothing)

		' The splitter appearance is merged only when the layout sets one. Otherwise the
		' element keeps its defaults.
		If layout IsNot Nothing AndAlso layout.GetHasAppearance(UltraGridLayout.LayoutAppearanceIndex.SplitterBarVerticalAppearance) Then
			layout.SplitterBarVerticalAppearance.MergeData(appearance, requestedProps)
		End If

	End Sub


	'===========================================================================
	' BorderSides
	'===========================================================================

	Public Overrides ReadOnly Property BorderSides As Border3DSide
		Get
			Return Border3DSide.All
		End Get
	End Property

	'===========================================================================
	' ApplyAdjustment
	'===========================================================================
	Public Overrides Sub ApplyAdjustment(ByVal delta As Point)
		' A drag no wider than the box itself is ignored. The delta is offset by the box's
		' top-left to give a drop point. Example: Left 10, delta.X 150 gives X 160.
		If delta.X > Me.Rect.Width Then
			delta.Offset(Me.Rect.Left, Me.Rect.Top)
			Me.colScrollRegions.OnSplitBoxDrop(delta)
		End If
	End Sub

	Protected Overrides Function OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs, ByVal adjustableArea As Boolean, ByRef captureMouseForElement As UIElement) As Boolean
		' Edit mode ends after base handling, so the in-place editor is closed before the
		' splitter starts moving.
		Dim retVal As Boolean = MyBase.OnMouseDown(e, adjustableArea, captureMouseForElement)

		' Exit the edit mode when the user resizes or splits a col region.
		'
		If Me.colScrollRegions IsNot Nothing AndAlso Me.colScrollRegions.Layout.ActiveCell IsNot Nothing Then
			Me.colScrollRegions.Layout.ActiveCell.ExitEditMode()
		End If

		Return retVal
	End Function 'OnMouseDown

End Class

#End Region 'ColSplitBoxUIElement Class

#Region "ColSplitterBarUIElement Class"

Public Class ColSplitterBarUIElement
	Inherits SplitterUIElement


	Private colScrollRegionValue As ColScrollRegion

	Friend Sub New(ByVal parent As UIElement)
		MyBase.New(parent, True)
	End Sub

	'===========================================================================
	' InitAppearance
	'===========================================================================
	Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)

		Dim layout As UltraGridLayout = If(Me.ColScrollRegion IsNot Nothing, Me.ColScrollRegion.Layout, Nothing)

		If layout IsNot Nothing AndAlso layout.GetHasAppearance(UltraGridLayout.LayoutAppearanceIndex.SplitterBarVerticalAppearance) Then
			layout.SplitterBarVerticalAppearance.MergeData(appearance, requestedProps)
		End If

	End Sub

	Public Sub New(ByVal parent As UIElement, ByVal colScrollRegion As ColScrollRegion)
		Me.New(parent)

		Me.initialize(colScrollRegion)
	End Sub

	Friend Sub initialize(ByVal colScrollRegion As ColScrollRegion)
		Me.colScrollRegionValue = colScrollRegion

		' PrimaryContext ties this element to its region.
		MyBase.PrimaryContext = colScrollRegion
	End Sub

	Public ReadOnly Property ColScrollRegion() As ColScrollRegion
		Get
			Return Me.colScrollRegionValue
		End Get
	End Property

	Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle
		Get
			Return Me.colScrollRegionValue.Layout.BorderStyleSplitter
		End Get
	End Property

	Public Overrides Function SupportsLeftRightAdjustmentsFromPoint(ByVal point As Point) As Boolean

		' Index + 1 is read without a check, so this bar must belong to a region that has
		' another region after it.
		Dim count As Integer = Me.ColScrollRegion.Layout.ColScrollRegions.Count
		Dim index As Integer = Me.ColScrollRegion.Index

		' If any of the following regions is resizable then enable resizing
		' of this region. Also make sure that some previous resizing is
		' also possible.
		'
		If Me.ColScrollRegion.SizingMode = SizingMode.Fixed AndAlso _
		  Me.ColScrollRegion.Layout.ColScrollRegions(index + 1).SizingMode = SizingMode.Fixed Then

			Return False
		End If

		' Resizing is allowed only when some region after this one and some region at or
		' before it are Free.
		For i As Integer = index + 1 To count - 1
			If Me.ColScrollRegion.Layout.ColScrollRegions(i).SizingMode = SizingMode.Free Then
				For j As Integer = index To 0 Step -1
					If Me.ColScrollRegion.Layout.ColScrollRegions(j).SizingMode = SizingMode.Free Then
						Return True
					End If
				Next j
			End If
		Next i

		Return False
	End Function

	Public Overrides Sub ApplyAdjustment(ByVal delta As Point)
		' A zero horizontal delta would change nothing, so it is ignored.
		If delta.X = 0 Then Return

		' Get the columnScrollRegion associated with this splitterBar
		If Me.colScrollRegionValue.SizingMode = SizingMode.Fixed Then
			' For a Fixed region the drag walks left and resizes each Fixed region until it
			' reaches the first Free region. It resizes that Free region too and then stops.
			For i As Integer = Me.colScrollRegionValue.Index To 0 Step -1
				If Me.colScrollRegionValue.Layout.ColScrollRegions(i).SizingMode = SizingMode.Free Then
					Me.colScrollRegionValue.Layout.ColScrollRegions.OnResize(Me.colScrollRegionValue.Layout.ColScrollRegions(i), delta.X)
					Exit For
				End If

				Me.colScrollRegionValue.Layout.ColScrollRegions.OnResize(Me.colScrollRegionValue.Layout.ColScrollRegions(i), delta.X)
			Next
		Else
			Me.colScrollRegionValue.Layout.ColScrollRegions.OnResize(Me.colScrollRegionValue, delta.X)
		End If

		' The same delta is then applied to each Fixed region to the right, stopping at the
		' first Free one.
		For i As Integer = Me.colScrollRegionValue.Index + 1 To Me.colScrollRegionValue.Layout.ColScrollRegions.Count - 1
			If Me.colScrollRegionValue.Layout.ColScrollRegions(i).SizingMode = SizingMode.Free Then Exit For
			Me.colScrollRegionValue.Layout.ColScrollRegions.OnResize(Me.colScrollRegionValue.Layout.ColScrollRegions(i), delta.X)
		Next
	End Sub

	Protected Overrides Function OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs, ByVal adjustableArea As Boolean, ByRef captureMouseForElement As UIElement) As Boolean
		Dim retVal As Boolean = MyBase.OnMouseDown(e, adjustableArea, captureMouseForElement)

		' Exit the edit mode when the user resizes or splits a col region.
		'
		If Not Me.ColScrollRegion Is Nothing AndAlso Not Me.ColScrollRegion.Layout.ActiveCell Is Nothing Then
			Me.ColScrollRegion.Layout.ActiveCell.ExitEditMode()
		End If

		Return retVal
	End Function 'OnMouseDown


End Class

#End Region 'ColSplitterBarUIElement Class
