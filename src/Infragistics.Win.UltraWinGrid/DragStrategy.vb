#Region " Imports "

Imports System
Imports System.Drawing

#End Region ' Imports

''' <summary>
''' Base for header drag strategies. It holds the dragged items, finds the header under a point,
''' keeps drops inside the starting column scroll region, and picks the before or after side.
''' </summary>
Friend mustinherit class DragStrategy


#Region " Constants "

	''' <summary>
	''' Returned by GetNewVisiblePos when the header is not in the list or an argument is
	''' Nothing.
	''' </summary>
	Friend Const INVALID_DROP_POS As Integer = -1

#End Region

#Region " Member Variables "

	''' <summary>
	''' Recomputed on every IsLocationValid call. True only when the region under the point is
	''' the same object as csr.
	''' </summary>
	Protected sameCSR As Boolean

#End Region

#Region " Constructors "

#Region " Abstract "

	Friend mustoverride function BeginDrag( ByVal headerItem As HeaderBase ) As Boolean
	Friend mustoverride function IsDropValid( ByVal mouseLoc As Point, ByVal dropLocationInfo As DropLocationInfo, ByVal itemBounds As Rectangle ) As Boolean
	Friend mustoverride function Drop( ByVal point As Point, ByVal dropLocationInfo As DropLocationInfo, ByVal itemBounds As Rectangle ) As Boolean
	Friend mustoverride function CreateDragItemsList( ByVal headerItem As HeaderBase ) As Boolean

	Protected mustoverride function IsGridItemValid( ByVal gridItem As GridItemBase ) As Boolean

#End Region

	Friend Sub New( ByVal band As UltraGridBand, ByVal grid As UltraGrid, ByVal selected As Selected )
		Me.band = band
		Me.grid = grid
		Me.selected = selected
		Me.m_dragItems = New ArrayList()
	End Sub

#End Region

#Region " Protected Vars "
	Protected grid As UltraGrid = Nothing
	Protected band As UltraGridBand = Nothing
	Protected selected As Selected = Nothing

	' For group by drag and also for groupby-non-groupbyrow,
	' we need to know the starting ColumnScrollRegion
	' since if we drag in another one, the header is
	' no longer visible so we cannot change its position
	'
	Protected csr As ColScrollRegion = Nothing


	''' <summary>
	''' Created in the constructor and never replaced. GetItemCount and SetInBeforePosChanged
	''' rely on it being set.
	''' </summary>
	Protected m_dragItems As ArrayList = Nothing
#End Region

#Region " Utility Methods "

	''' <summary>
	''' Nothing entries are skipped, so the result can be shorter than the collection.
	''' </summary>
	Friend Shared function ToHeaderArray( ByVal headers As SelectedColsCollection ) As HeaderBase()
		Dim headersArray As New System.Collections.ArrayList( headers.Count )

		For i As Integer = 0 To headers.Count - 1
			Dim header As HeaderBase = headers( i )

			If Not header Is Nothing Then
				headersArray.Add( header )
			End If
		Next i

		Return DirectCast( headersArray.ToArray( GetType(HeaderBase) ), HeaderBase() )
	End Function


#End Region

	Friend shared function ToHeaderArray( ByVal groups As GroupsCollection ) As HeaderBase()
		Dim headersArray As New System.Collections.ArrayList( groups.Count )

		Dim i As Integer
		Dim group As UltraGridGroup
		For i = 0 To groups.Count - 1
			group = groups(i)
			If Not group Is Nothing AndAlso Not group.Header Is Nothing Then
				headersArray.Add( group.Header )
			End If
		Next i

		Return DirectCast( headersArray.ToArray( GetType(HeaderBase) ), HeaderBase() )
	End Function

       ''' <summary>
       ''' Every element must be non-Nothing, since its Header is read directly.
       ''' </summary>
       Friend Shared Function ToColumnHeaderArray(ByVal array As UltraGridColumn()) As ColumnHeader()
           Dim ret As ColumnHeader() = New ColumnHeader(array.Length - 1) {}
           Dim i As Integer = 0
           While i < array.Length
               ret(i) = array(i).Header
               i += 1
           End While
           Return ret
       End Function

       Friend Shared Function ToGroupHeaderArray(ByVal array As UltraGridGroup()) As GroupHeader()
           Dim ret As GroupHeader() = New GroupHeader(array.Length - 1) {}
           Dim i As Integer = 0
           While i < array.Length
               ret(i) = array(i).Header
               i += 1
           End While
           Return ret
       End Function 'ToGroupHeaderArray

       ''' <summary>
       ''' Accepts headers or columns and skips anything else. The result keeps the input length,
       ''' so skipped items leave trailing Nothing entries: {header, "x", column} gives {header,
       ''' column.Header, Nothing}.
       ''' </summary>
       Friend Shared Function ToColumnHeaderArray(ByVal array As Object()) As ColumnHeader()
           Dim ret As ColumnHeader() = New ColumnHeader(array.Length - 1) {}
           Dim count As Integer = 0
           Dim i As Integer = 0
           While i < array.Length
               Dim h As ColumnHeader = TryCast(array(i), ColumnHeader)
               Dim c As UltraGridColumn = TryCast(array(i), UltraGridColumn)

               If h IsNot Nothing Then
                   ret(count) = h
                   count += 1
               ElseIf c IsNot Nothing Then
                   ret(count) = c.Header
                   count += 1
               End If
               ' anything else is ignored
               i += 1
           End While
           Return ret
       End Function 'ToColumnHeaderArray

       Friend Shared Function ToGroupHeaderArray(ByVal array As Object()) As GroupHeader()
           Dim ret As GroupHeader() = New GroupHeader(array.Length - 1) {}
           Dim count As Integer = 0
           Dim i As Integer = 0
           While i < array.Length
               Dim h As GroupHeader = TryCast(array(i), GroupHeader)
               Dim c As UltraGridGroup = TryCast(array(i), UltraGridGroup)

               If h IsNot Nothing Then
                   ret(count) = h
                   count += 1
               ElseIf c IsNot Nothing Then
                   ret(count) = c.Header
                   count += 1
               End If
               ' anything else is ignored
               i += 1
           End While
           Return ret
       End Function 'ToGroupHeaderArray

#Region " Utility Methods "

#Region "IsLocationValid"

       ''' <summary>
       ''' Order of checks: header under the point, or an extended location; the strategy's
       ''' IsGridItemValid; then every dragged header's IsValidDropArea. A header refusal clears
       ''' GridItem. A different column scroll region gives False but leaves GridItem set. With no
       ''' drag items the result is False.
       ''' </summary>
       Friend Overridable Function IsLocationValid(ByVal point As Point, ByVal dropLocationInfo As DropLocationInfo, ByRef itemBounds As Rectangle) As Boolean
           Dim CSRfromPoint As ColScrollRegion = Nothing
           Dim CSRCollectionInBand As ColScrollRegionsCollection = Nothing
           CSRCollectionInBand = Me.grid.DisplayLayout.GetColScrollRegions(False)

           ' Outside every region this is Nothing, so sameCSR is then True only if csr is also
           ' Nothing.
           CSRfromPoint = CSRCollectionInBand.GetRegionFromOrigin(point.X)

           Me.sameCSR = CSRfromPoint Is Me.csr

           ' assume failure...
           '
           Dim result As Boolean = False

           ' check to see if mouse Is over a valid GridItem...
           '
           Dim gridItem As GridItemBase = TryCast(Me.GetGridItem(point, itemBounds), GridItemBase)

           ' With no header under the point, only a subclass's IsExtendedLocationValid can accept
           ' the location. The base version always refuses.
           If gridItem Is Nothing AndAlso Not Me.IsExtendedLocationValid(point, dropLocationInfo, itemBounds) Then
               Return False
           End If

           ' if we are over a valid grid item, check to see if it Is valid in the
           ' context of this drag strategy...
           '
           If gridItem IsNot Nothing Then

               If Not Me.IsGridItemValid(gridItem) Then
                   Return result
               End If

               dropLocationInfo.GridItem = gridItem
           End If

           ' no need to check on a column or group header... the gridItem will be null...
           ' if they are hovering in between, just make the drop a possibility...
           '
           Dim header As HeaderBase

           ' Stops at the first refusal. A non-header entry keeps the previous result, so one at
           ' index 0 fails the check.
           For i As Integer = 0 To Me.m_dragItems.Count - 1
               header = TryCast(Me.m_dragItems(i), HeaderBase)

               If header IsNot Nothing Then
                   result = header.IsValidDropArea(dropLocationInfo, point)
               End If

               If Not result Then
                   Exit For
               End If
           Next

           If Not result Then
               dropLocationInfo.GridItem = Nothing
           End If

           ' Don't let it drop in a different column scroll region.
           ' 
           If Not Me.sameCSR Then
               result = False
           End If

           Return result
       End Function

#End Region

	Friend overridable function IsExtendedLocationValid( ByVal point As Point, ByVal dropLocationInfo As DropLocationInfo, ByRef itemBounds As Rectangle ) As Boolean
		Return false
	End Function

#End Region

	''' <summary>
	''' The midpoint decides the side. Left 100 and Width 80 give a threshold of 140: X 139 is
	''' Before and X 140 is After. A header scrolled under the fixed headers always gets After.
	''' </summary>
	Friend overridable sub GetDropLocation( ByVal dropLocationInfo As DropLocationInfo,
											ByVal point As Point, ByVal itemBounds As Rectangle )
		' They must drop us either before or after the item we found...
		'
		Dim threshHold As Integer = itemBounds.Left + ( itemBounds.Width \ 2 )

		If point.X < threshHold Then
			dropLocationInfo.DropLocation = DropLocation.Before
		Else
			dropLocationInfo.DropLocation = DropLocation.After
		End If

		' if dragging over a column after a fixed column, make sure the drop location is after the drop item
		' that is fixed bc an item cannot be dropped before a fixed item
		If dropLocationInfo.IsDropTargetColumn OrElse dropLocationInfo.IsDropTargetGroup Then
			' get the column header for the passed in drop location info
			' could be column or a group (one level higher in a hierarchical grid)
			'
			Dim dropItemHeader As HeaderBase = If(Not dropLocationInfo.IsDropTargetColumn, DirectCast(dropLocationInfo.GroupHeader, HeaderBase), _
				DirectCast(dropLocationInfo.ColumnHeader, HeaderBase))

			' if dropitemheader != null, determine if it is fixed
			If dropItemHeader IsNot Nothing Then
				' get the active columnScrollRegion for the layout
				'
				Dim columnScrollRegion As ColScrollRegion = dropItemHeader.Band.Layout.ActiveColScrollRegion

				' use band to determine if the passed in columnheader is fixed or not
				If dropItemHeader.Band.IsHeaderScrolledUnderFixedHeaders(columnScrollRegion, dropItemHeader) Then
					' if it is fixed, make sure the drop location is after the drop column
					dropLocationInfo.DropLocation = DropLocation.After
				End If
			End If
		End If
	End Sub ' GetDropLocation

#Region " Properties "

	Friend ReadOnly Property DragItems() As ArrayList
		Get
			Return Me.m_dragItems
		End Get
	End Property

	''' <summary>
	''' True only when more than one item is being dragged.
	''' </summary>
	Friend overridable function IsMultiItemDrag() As Boolean
		Return Me.GetItemCount() > 1
	End Function

	Friend overridable function GetDragBitmapItem() As HeaderBase
		Dim header As HeaderBase = Nothing

		If Not Me.m_dragItems Is Nothing AndAlso Me.m_dragItems.Count > 0 Then
			header = TryCast(Me.m_dragItems( 0 ), HeaderBase)
		End If

		Return header
	End Function

#End Region ' Properties

#Region " Methods "

#Region " GetGridItem "

	''' <summary>
	''' Returns the header under the point, never a band header, together with the bounds of its
	''' whole header element. A hit on a child such as a sort indicator still reports the
	''' header's rectangle. With no header found, bounds are set to empty.
	''' </summary>
	Protected Overridable Function GetGridItem( ByVal point As Point, ByRef bounds As Rectangle ) As Object
		Dim layout As UltraGridLayout = Me.grid.DisplayLayout

		If layout Is Nothing Then
			Return Nothing
		End If

		Dim element As UIElement = layout.GetUIElement( True )

		If element Is Nothing Then
			Return Nothing
		End If

		element = element.ElementFromPoint( point )

		Dim obj As Object = Nothing

		If Not element Is Nothing Then
			obj = TryCast(element.SelectableItem, GridItemBase)
		End If

		' Only headers can be drop targets. Band headers refer to headers associated
		' with a band, but the band header is not itself draggable. So ignore it.
		'
		If Not TypeOf obj Is HeaderBase OrElse TypeOf obj Is BandHeader Then
			obj = Nothing
		End If

		If Not obj Is Nothing Then

			' Look at the element from point. If it is a child element, like a sort indicator
			' or an icon, then use the bounds of the header element.
			'
			Dim parentElement As UIElement = element.GetAncestor( GetType(HeaderUIElement) )

			If Not parentElement Is Nothing Then
				element = parentElement
			End If

			If Not element Is Nothing Then
				bounds = element.Rect
			End If

		Else
			bounds = System.Drawing.Rectangle.Empty
		End If

		Return obj
	End Function

#End Region ' GetGridItem

#Region " GetNewVisiblePos "

	' Returns the new visible position if the item is moved
	' headerItem is the one being moved
	' orderedHeaders is a list that is ordered by visible columns
	'
	Friend function GetNewVisiblePos( ByVal headerItem As HeaderBase, ByVal orderedHeaders As ArrayList ) As Integer
		If headerItem Is Nothing OrElse orderedHeaders Is Nothing Then
			Return INVALID_DROP_POS
		End If

		Dim visPos As Integer = 0
		Dim newPos As Integer = INVALID_DROP_POS

		Dim j As Integer = 0
		While j < orderedHeaders.Count
			If orderedHeaders(j) Is headerItem Then
				newPos = visPos
				Exit While
			End If
               j += 1
               visPos += 1
		End While

		Return newPos
	End Function

#End Region ' GetNewVisiblePos

#Region " CompareVisiblePositions "

	' returns true if newHeaderList.visiblePositions are unchanged from
       '  headerList.visiblePositions
	'
	Friend function CompareVisiblePositions( ByVal newHeaderList As ArrayList, ByVal existingHeaderList As ArrayList ) As Boolean
		if newHeaderList is nothing OrElse existingHeaderList is nothing Then 
			Return False
		End If

		For i As Integer = 0 To existingHeaderList.Count - 1
			Dim existingHeader As HeaderBase = TryCast(existingHeaderList(i), HeaderBase)

			Dim j As Integer
			For j = 0 To newHeaderList.Count - 1
				Dim newHeader As HeaderBase = TryCast(newHeaderList(j), HeaderBase)

				If Not newHeader Is Nothing Then
					If newHeader Is existingHeader Then
                           Dim newPos As Integer = Me.GetNewVisiblePos(existingHeader, newHeaderList)
                           Dim curPos As Integer = existingHeader.VisiblePosition

                           If newPos = curPos Then
                               ' Found it and it's the same position
                               Exit For
                           Else
                               ' Found it, but its now different position
                               Return False
                           End If
                       End If
                   End If
               Next j
           Next i

           ' Made it through the loop, so they're all the same
           '
           Return True
       End Function

#End Region ' CompareVisiblePositions

#Region " GetItemCount "

	Friend function GetItemCount() As Integer
		Return Me.m_dragItems.Count
	End Function

#End Region ' GetItemCount

#Region " SetInBeforePosChanged "

       ''' <summary>
       ''' Every drag item must be a HeaderBase, because the cast result is used without a Nothing
       ''' check.
       ''' </summary>
       Friend Function SetInBeforePosChanged(ByVal newValue As Boolean) As Boolean
           For i As Integer = 0 To Me.m_dragItems.Count - 1
               Dim header As HeaderBase = TryCast(Me.m_dragItems(i), HeaderBase)

               header.SetInBeforePosChanged(newValue)
           Next
           Return True
       End Function

#End Region ' SetInBeforePosChanged

#End Region ' Methods

   End Class 'DragStrategy 
