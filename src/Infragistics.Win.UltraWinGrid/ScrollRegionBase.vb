Imports System.ComponentModel

Imports Infragistics.Win.UltraWinScrollBar
Imports Infragistics.Shared
Imports Infragistics.Shared.Serialization
Imports Infragistics.Win

#Region "ScrollRegionBase Class"
''' <summary>
''' Abstract Base Class for the ScrollRegion Class. 
''' Defines common behavior and functionality for both 
''' ScrollRegion and the ColScrollRegion classes.
''' </summary>
Public MustInherit Class ScrollRegionBase
	Inherits SubObjectBase

	Friend lastScrollType As ScrollEventType
	Private scrollbarValue As Scrollbar
	Private sizingModeValue As SizingMode
	Protected scrollbarRectValue As Rectangle
	Protected cachedScrollOriginValue As Integer
	Protected extentLastResize As Integer

	Protected MustOverride ReadOnly Property IsVerticalScrollbar() As Boolean

	Friend MustOverride Function OnScroll(ByVal scrollInfo As ScrollBarInfo, ByVal scrollType As ScrollEventType, ByVal exitEditMode As Boolean, ByVal invalidateRegion As Boolean) As Boolean

	Public MustOverride ReadOnly Property Rect() As Rectangle

	Protected MustOverride Sub ResetScrollInfo()

	Friend MustOverride Sub CheckIfSizeChanged()

	Friend MustOverride Function WillScrollbarBeShown(ByVal assumeRowScrollbarsVisible As Boolean) As Boolean

	Friend MustOverride Sub PositionScrollbar(ByVal resetInfo As Boolean)

	Friend ReadOnly Property InOnScroll() As Boolean
		Get
			Return Me.inOnScrollValue
		End Get
	End Property

	Protected collectionValue As ScrollRegionsCollectionBase = Nothing
	Private hiddenValue As Boolean = False
	Private originValue As Integer = 0
	Private extentValue As Integer = 0
	Private exclusiveItemsValue As HeadersCollection = Nothing
	Protected scrollbarRectSet As Boolean = False
	Protected scrollbarPositionDirty As Boolean = False
	Protected regenerating As Boolean = False
	Protected originCached As Boolean = False
	Protected scrolling As Boolean = False
	Protected regeneratedDuringScrolling As Boolean = False
	Protected eventInterrupted As Boolean = False
	Protected dirtyGridElement As Boolean = False
	Protected scrollBarInfoValue As ScrollBarInfo = Nothing
	Protected clonedFromRegion As ScrollRegionBase = Nothing
	Private inOnScrollValue As Boolean = False

	Friend Sub New()
	End Sub

	''' <summary>
	''' Returns a reference to the Layout object that contains this object.
	''' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property Layout() As UltraGridLayout
		Get
			If Not Me.collectionValue Is Nothing Then
				Return Me.collectionValue.Layout
			End If
			Return Nothing
		End Get
	End Property

	''' <summary>
	''' Returns a reference to the scroll region this one has been cloned from,
	''' or Nothing if this scroll region hasn't been cloned.
	''' </summary>
	Protected ReadOnly Property ClonedFrom() As ScrollRegionBase
		Get
			Return Me.clonedFromRegion
		End Get
	End Property

	''' <summary>
	''' Returns true if this is a clone; false otherwise.
	''' </summary>
	''' <remarks>A clone is generated temporarily when generating the
	''' elements, and that is done during painting. Additionally, in paint
	''' mode, this object will be synchronized with the original (i.e. it is
	''' kept hidden, etc...). Therefore, it is sometimes important to be able 
	''' to recognize that this instance is, in fact, a clone.
	''' </remarks>
	Public ReadOnly Property IsClone() As Boolean
		Get
			Return Not Me.clonedFromRegion Is Nothing
		End Get
	End Property

	''' <summary>
	''' Convenience overloads. By default they exit edit mode and do not invalidate the region.
	''' </summary>
	Friend Function OnScroll(ByVal scrollInfo As ScrollBarInfo, ByVal scrollType As ScrollEventType, ByVal exitEditMode As Boolean) As Boolean
		Return Me.OnScroll(scrollInfo, scrollType, exitEditMode, False)
	End Function

	Friend Function OnScroll(ByVal scrollInfo As ScrollBarInfo, ByVal scrollType As ScrollEventType) As Boolean
		Return Me.OnScroll(scrollInfo, scrollType, True, False)
	End Function

	''' <summary>
	''' Scroll event handler. Edit mode is left before the scroll value is applied, so a cell
	''' that refuses to leave edit mode stops the scroll.
	''' </summary>
	Friend Sub OnScroll(ByVal sender As Object, ByVal e As ScrollEventArgs)
		If Not Me.Layout.ActiveCell Is Nothing AndAlso Me.Layout.ActiveCell.IsInEditMode Then
			Me.Layout.ActiveCell.ExitEditMode()

			' The exit edit mode could have caused synchronous dispose of the layout
			' and hence the region.
			'
			If Me.Disposed Then
				Return
			End If

			If Not Me.Layout.ActiveCell Is Nothing AndAlso Me.Layout.ActiveCell.IsInEditMode Then

				' When coming through the scroll bar click event, and we are in edit mode and
				' cell operation is on ExitEditMode (default), the mouse down first exits
				' edit mode and doesn't pass the event on down the change (like assigning
				' origins). The value was set by the scroll bar to it's future value if
				' this wasn't canceled. That's why in our handler I am doing the work that
				' needs to be done supposing that the value won't be changed. However since
				' we didn't exit the edit mode, this is not right. Therefore cancel the
				' scroll to prevent any changes to the scroll info to accomodate this situation.
				' 
				If TypeOf sender Is ScrollBarInfo Then
					' Puts the proposed value back to the current one, so the scrollbar stays
					' where it was.
					e.NewValue = DirectCast(sender, ScrollBarInfo).Value

					DirectCast(sender, ScrollBarInfo).CancelScroll(True)
				End If

				Return
			End If
		End If

		Me.scrollBarInfoValue.Value = e.NewValue
		' The flag is set for the duration of the overridable OnScroll, and Finally clears it
		' even if that call throws.
		Me.inOnScrollValue = True
		Try
			Me.OnScroll(DirectCast(sender, ScrollBarInfo), e.Type)
		Finally
			Me.inOnScrollValue = False
		End Try
		' Passes back any change OnScroll made to the value, so the scrollbar shows the value
		' the region actually used.
		e.NewValue = Me.scrollBarInfoValue.Value
	End Sub

	''' <summary>
	''' Returns the ScrollBarInfo instance used for this region.
	''' </summary>
	Friend ReadOnly Property ScrollBarInfo() As ScrollBarInfo
		Get
			' Create a container for the scroll Bar that we will pass to the scrollbar element.
			If Me.scrollBarInfoValue Is Nothing Then
				' A region without a layout still gets scroll info, but without a grid, look
				' or priority-scrolling setting.
				Dim grid As UltraControlBase = If(Me.Layout Is Nothing, Nothing, Me.Layout.Grid)

				If IsVerticalScrollbar Then
					Me.scrollBarInfoValue = New ScrollBarInfo(grid, Orientation.Vertical, CType(Nothing, AppearancesCollection))
				Else
					Me.scrollBarInfoValue = New ScrollBarInfo(grid, Orientation.Horizontal, CType(Nothing, AppearancesCollection))
				End If

				If Not Me.Layout Is Nothing Then Me.scrollBarInfoValue.ScrollBarLook = Me.Layout.ScrollBarLook

				' Hook a scroll handler.
				'
				AddHandler Me.scrollBarInfoValue.Scroll, AddressOf Me.OnScroll

				Me.scrollBarInfoValue.AutoDisable = True

				If Not Me.Layout Is Nothing Then
					Me.scrollBarInfoValue.PriorityScrolling = Me.Layout.PriorityScrolling
				End If
			End If

			Return Me.scrollBarInfoValue
		End Get
	End Property

	Friend ReadOnly Property HasScrollBarInfo() As Boolean
		Get
			Return Not Me.scrollBarInfoValue Is Nothing
		End Get
	End Property

	''' <summary>
	''' Releases the resources used by this object
	''' </summary>
	Protected Overrides Sub OnDispose()
		' After this the property getter would create a new, hooked instance, so disposal only
		' releases the instance that exists now.
		If Not Me.scrollBarInfoValue Is Nothing Then
			RemoveHandler Me.scrollBarInfoValue.Scroll, AddressOf Me.OnScroll

			Me.scrollBarInfoValue.Dispose()

			Me.scrollBarInfoValue = Nothing
		End If
	End Sub

	''' <summary>
	''' Gets or sets the origin of the region.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Property Origin() As Integer
		Get
			Return Me.originValue
		End Get

		Set(ByVal Value As Integer)
			Me.originValue = Value
		End Set
	End Property

	''' <summary>
	''' Hidden, Scrollbar and SizingMode are written only when they differ from their defaults.
	''' Extent is always written, and Origin never is.
	''' </summary>
	Friend Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
		If ShouldSerializeHidden() Then
			Utils.SerializeProperty(info, "Hidden", Me.hiddenValue)
		End If

		If ShouldSerializeScrollbar() Then
			Utils.SerializeProperty(info, "Scrollbar", Me.Scrollbar)
		End If

		If ShouldSerializeSizingMode() Then
			Utils.SerializeProperty(info, "SizingMode", Me.SizingMode)
		End If

		Utils.SerializeProperty(info, "Extent", Me.extentValue)

		' Serialize the Tag property
		MyBase.SerializeTag(info)
	End Sub

	Friend Sub InitCollection(ByVal collection As ScrollRegionsCollectionBase)
		Me.collectionValue = collection
	End Sub

	Friend ReadOnly Property Collection() As ScrollRegionsCollectionBase
		Get
			Return Me.collectionValue
		End Get
	End Property

	' Was Exclusive
	' And changed to an Int32 rather than bool.
	'
	Friend Property Extent() As Integer
		Get
			Return Me.extentValue
		End Get

		Set(ByVal Value As Integer)
			Me.extentValue = Value
		End Set
	End Property

	''' <summary>
	''' Returns true if the region is the first visible one.
	''' </summary>
	Public ReadOnly Property IsFirstVisibleRegion As Boolean
		Get
			' A clone answers for the region it was cloned from, and it does the same in
			' IsLastVisibleRegion and AreAnyOtherScrollRegionsVisible.
			If Not Me.clonedFromRegion Is Nothing Then
				Return Me.clonedFromRegion.IsFirstVisibleRegion
			End If
			Return Me Is Me.collectionValue.FirstVisibleRegion
		End Get
	End Property

	''' <summary>
	''' Returns true if the region is the last visible one.
	''' </summary>
	Public ReadOnly Property IsLastVisibleRegion As Boolean
		Get
			If Not Me.clonedFromRegion Is Nothing Then
				Return Me.clonedFromRegion.IsLastVisibleRegion
			End If
			Return Me Is Me.collectionValue.LastVisibleRegion
		End Get
	End Property

	Friend Property ScrollbarRect() As Rectangle
		Get
			Return Me.scrollbarRectValue
		End Get

		Set(ByVal Value As Rectangle)
			' The first assignment always goes through, even an empty rectangle. After that,
			' an unchanged rectangle does nothing.
			If Me.scrollbarRectSet Then
				If Me.ScrollbarRect.Equals(Value) Then
					Return
				End If
			End If

			Me.scrollbarRectValue = Value
			Me.scrollbarRectSet = True

			' An empty rectangle hides a visible scrollbar and skips positioning.
			If Me.scrollbarRectValue.IsEmpty Then
				If Not Me.scrollBarInfoValue Is Nothing AndAlso Me.scrollBarInfoValue.Visible Then
					Me.scrollBarInfoValue.Hide()
				End If
				Return
			End If

			Me.PositionScrollbar(True)
		End Set
	End Property

	Friend Overridable Sub SetOriginAndExtent(ByVal newOrigin As Integer, ByVal newExtent As Integer)
		' Unchanged values still reposition the scrollbar, but without resetting its info.
		If Me.originValue = newOrigin AndAlso Me.extentValue = newExtent Then
			Me.PositionScrollbar(False)
			Return
		End If

		Me.originValue = newOrigin
		Me.extentValue = newExtent
		Me.PositionScrollbar(True)
	End Sub

	Private Function AreAnyOtherScrollRegionsVisible() As Boolean
		If Not Me.clonedFromRegion Is Nothing Then
			Return Me.clonedFromRegion.AreAnyOtherScrollRegionsVisible()
		End If

		Dim regions As ScrollRegionsCollectionBase = Me.Collection
		If Not regions Is Nothing Then
			For i As Integer = 0 To regions.Count - 1
				Dim region As ScrollRegionBase = TryCast(regions.GetItem(i), ScrollRegionBase)
				If Not region Is Nothing AndAlso region IsNot Me AndAlso Not region.Hidden Then
					Return True
				End If
			Next i
		End If

		Return False
	End Function

	''' <summary>
	''' Hiding the only visible region throws. Setting the value to False never throws.
	''' </summary>
	Public Property Hidden() As Boolean
		Get
			Return Me.hiddenValue
		End Get

		Set(ByVal Value As Boolean)
			If Value <> Me.hiddenValue Then
				If Value AndAlso Not Me.AreAnyOtherScrollRegionsVisible() Then
					Throw New ArgumentException(SR.GetString("LE_ArgumentException_258"))
				End If

				' If this region is the active one, the active region is reset before the
				' hidden state is stored.
				If Value AndAlso Not Me.Disposed AndAlso Not Me.Layout Is Nothing AndAlso Not Me.Layout.Disposed AndAlso Not Me.Layout.Grid Is Nothing AndAlso Not Me.Layout.Grid.IsDisposed Then
					If Me Is Me.Layout.ActiveColScrollRegion Then
						Me.Layout.Grid.InternalResetActiveColScrollRegion()
					ElseIf Me Is Me.Layout.ActiveRowScrollRegion Then
						Me.Layout.Grid.InternalResetActiveRowScrollRegion()
					End If
				End If

				Me.hiddenValue = Value

				If Not Me.Layout Is Nothing Then
					Me.Layout.DirtyGridElement()
				End If
			End If
		End Set
	End Property

	Protected Function ShouldSerializeHidden() As Boolean
		Return Me.hiddenValue
	End Function

	Public Sub ResetHidden()
		Me.Hidden = False
	End Sub

	''' <summary>
	''' Does nothing for a layout that is not the display layout. The repaint is clipped to this
	''' region, so a rectangle outside it does nothing.
	''' </summary>
	Friend Sub Invalidate(ByVal intersectRect As Rectangle)
		If Not Me.Layout.IsDisplayLayout Then
			Return
		End If

		If intersectRect.IntersectsWith(Me.Rect) Then
			intersectRect.Intersect(Me.Rect)
			Me.Layout.Grid.ControlForGridDisplay.Invalidate(intersectRect)
		End If
	End Sub

	Friend Sub Invalidate()
		If Not Me.Layout.IsDisplayLayout Then
			Return
		End If

		Me.Layout.Grid.ControlForGridDisplay.Invalidate(Me.Rect)
	End Sub

	''' <summary>
	''' Extent is not part of this check, even though GetObjectData always writes it.
	''' </summary>
	Public Overridable Function ShouldSerialize() As Boolean
		Return Me.ShouldSerializeHidden() OrElse Me.ShouldSerializeScrollbar() OrElse Me.ShouldSerializeSizingMode() OrElse MyBase.ShouldSerializeTag()
	End Function

	''' <summary>
	''' Origin and Extent are not reset here.
	''' </summary>
	Public Overridable Sub Reset()
		Me.ResetHidden()
		Me.ResetScrollbar()
		Me.ResetSizingMode()
		MyBase.ResetTag()
	End Sub

	Public Property Scrollbar() As Scrollbar
		Get
			Return Me.scrollbarValue
		End Get

		Set(ByVal Value As Scrollbar)
			If Value <> Me.scrollbarValue Then
				' Values that are not defined in the enum are rejected. Only a real change
				' raises the property change notification.
				If Not [Enum].IsDefined(GetType(Scrollbar), Value) Then
					Throw New ArgumentException(SR.GetString("LE_ArgumentException_259"))
				End If

				Me.scrollbarValue = Value
				MyBase.NotifyPropChange(PropertyIds.Scrollbar, Nothing)
			End If
		End Set
	End Property

	Protected Function ShouldSerializeScrollbar() As Boolean
		Return Not (Me.scrollbarValue = Infragistics.Win.UltraWinGrid.Scrollbar.Default)
	End Function

	Public Sub ResetScrollbar()
		Me.Scrollbar = Infragistics.Win.UltraWinGrid.Scrollbar.Default
	End Sub

	Public Property SizingMode() As SizingMode
		Get
			Return Me.sizingModeValue
		End Get

		Set(ByVal Value As SizingMode)
			If Value <> Me.sizingModeValue Then
				If Not [Enum].IsDefined(GetType(SizingMode), Value) Then
					Throw New ArgumentException(SR.GetString("LE_ArgumentException_260"))
				End If

				Me.sizingModeValue = Value
				MyBase.NotifyPropChange(PropertyIds.SizingMode, Nothing)
			End If
		End Set
	End Property

	Protected Function ShouldSerializeSizingMode() As Boolean
		Return Not (Me.sizingModeValue = Infragistics.Win.UltraWinGrid.SizingMode.Free)
	End Function

	Public Sub ResetSizingMode()
		Me.SizingMode = Infragistics.Win.UltraWinGrid.SizingMode.Free
	End Sub

	Protected Sub ShowScrollbar(ByVal show As Boolean, ByVal resetInfo As Boolean)
		If show Then
			' Uses the ScrollBarInfo property, so the scroll info is created here if it does
			' not exist yet.
			Me.ScrollBarInfo.Show()
		Else
			Me.ScrollBarInfo.Hide()
		End If

		If resetInfo Then
			Me.ResetScrollInfo()
		End If
	End Sub

	Protected ReadOnly Property ScrollbarResolved() As Scrollbar
		Get
			' A clone always resolves the same way as its original.
			If Me.IsClone Then
				Return Me.ClonedFrom.ScrollbarResolved
			End If

			' Default takes its value from the layout setting. For example, Vertical gives
			' Show for a vertical region and Hide for a horizontal one.
			If Me.Scrollbar = Infragistics.Win.UltraWinGrid.Scrollbar.Default Then
				Select Case Me.Layout.ScrollbarsResolved
					Case Scrollbars.None
						Return Infragistics.Win.UltraWinGrid.Scrollbar.Hide
					Case Scrollbars.Vertical
						If Me.IsVerticalScrollbar Then
							Return Infragistics.Win.UltraWinGrid.Scrollbar.Show
						End If
						Return Infragistics.Win.UltraWinGrid.Scrollbar.Hide
					Case Scrollbars.Horizontal
						If Me.IsVerticalScrollbar Then
							Return Infragistics.Win.UltraWinGrid.Scrollbar.Hide
						End If
						Return Infragistics.Win.UltraWinGrid.Scrollbar.Show
					Case Scrollbars.Both
						Return Infragistics.Win.UltraWinGrid.Scrollbar.Show
					Case Scrollbars.Automatic
						Return Infragistics.Win.UltraWinGrid.Scrollbar.ShowIfNeeded
					Case Else
						Return Infragistics.Win.UltraWinGrid.Scrollbar.Show
				End Select
			End If

			Return Me.Scrollbar
		End Get
	End Property

	Friend ReadOnly Property ExclusiveItems() As HeadersCollection
		Get
			If Me.exclusiveItemsValue Is Nothing Then
				Me.exclusiveItemsValue = New HeadersCollection(0)
			End If

			Return Me.exclusiveItemsValue
		End Get
	End Property

	Friend ReadOnly Property HasExclusiveItems() As Boolean
		Get
			' Reports the items without creating the collection.
			Return Not Me.exclusiveItemsValue Is Nothing AndAlso Me.exclusiveItemsValue.Count > 0
		End Get
	End Property

	Friend Function WillScrollbarBeShown() As Boolean
		Return Me.WillScrollbarBeShown(False)
	End Function

	Friend ReadOnly Property CanScrollbarBeShown() As Boolean
		Get
			Dim resolved As Scrollbar = Me.ScrollbarResolved
			Dim canShow As Boolean

			' Only Hide rules out a scrollbar. Any other value, including ShowIfNeeded, allows
			' one.
			Select Case resolved
				Case Infragistics.Win.UltraWinGrid.Scrollbar.Show, Infragistics.Win.UltraWinGrid.Scrollbar.ShowIfNeeded
					canShow = True
				Case Infragistics.Win.UltraWinGrid.Scrollbar.Hide
					canShow = False
				Case Else
					canShow = True
			End Select

			Return canShow
		End Get
	End Property

	Friend ReadOnly Property CachedScrollOrigin() As Integer
		Get
			' The cached value is stored offset by SCROLL_ORIGIN_BASE. For example, a stored
			' value of SCROLL_ORIGIN_BASE + 40 gives 40.
			Return Me.cachedScrollOriginValue - SCROLL_ORIGIN_BASE
		End Get
	End Property

	Friend ReadOnly Property BrushOrigin() As Integer
		Get
			' Used to align patterns with the scroll position. For example, a cached value of
			' 13 gives 5. A negative value gives a result of zero or less, because Mod takes
			' the sign of the dividend.
			Return Me.cachedScrollOriginValue Mod 8
		End Get
	End Property

	Friend ReadOnly Property PenOrigin() As Integer
		Get
			Return Me.cachedScrollOriginValue Mod 2
		End Get
	End Property

	Friend Shared ReadOnly SCROLL_ORIGIN_BASE As Integer = 1073741824
End Class
#End Region ' ScrollRegionBase Class
