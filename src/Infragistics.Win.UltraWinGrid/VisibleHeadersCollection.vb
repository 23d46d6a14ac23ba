Option Strict On

Imports System.ComponentModel
Imports Infragistics.Shared


''' <summary>
''' A class representing a collection of <see cref="VisibleHeader"/> objects.
''' </summary>
''' <remarks>
''' <para class="body">
''' An instance of this class can be accessed through the <see cref="ColScrollRegion.VisibleHeaders"/> collection.
''' </para>
''' </remarks>
Public Class VisibleHeadersCollection
	Inherits SubObjectsCollectionBase

#Region "Constructor"

       Public Sub New(ByVal colScrollRegion As ColScrollRegion)
           Me.m_colScrollRegion = colScrollRegion
       End Sub 'New

#End Region 'Constructor

#Region "Properties"

       ''' <summary>
       ''' Returns a boolean property indicating if the collection is read-only
       ''' </summary>
       Public Overrides ReadOnly Property IsReadOnly() As Boolean
           Get
               Return True
           End Get
       End Property 'IsReadOnly

       ''' <summary>
       ''' Returns the ColScrollRegion object
       ''' </summary>
       Public ReadOnly Property ColScrollRegion() As ColScrollRegion
           Get
               Return Me.m_colScrollRegion
           End Get
       End Property

       ''' <summary>
       ''' Default public indexer for this collection
       ''' </summary>
       Default Public ReadOnly Property Item(ByVal index As Integer) As VisibleHeader
           Get
               Return CType(Me.GetItem(index), VisibleHeader)
           End Get
       End Property

       ' InitialCapacity can be used to intialize the array list with a certain
       ' capacity.
       <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
       Protected Overrides ReadOnly Property InitialCapacity() As Integer
           Get
               Return 30
           End Get
       End Property

#End Region 'Properties

#Region "Methods"

       ''' <summary>
       ''' Returns or sets the dirty flag of the collection.
       ''' </summary>
       Public Property Dirty() As Boolean
           Get
               Return Me.m_dirty
           End Get
           Set(ByVal Value As Boolean)
               Me.m_dirty = Value
           End Set
       End Property

       ''' <summary>
       ''' Created on first use with room for 100 entries. It holds detached headers for reuse.
       ''' </summary>
       Protected ReadOnly Property VisibleHeaderCache() As Stack
           Get
               If Me.m_visibleHeaderCache Is Nothing Then
                   Me.m_visibleHeaderCache = New Stack(100)
               End If

               Return Me.m_visibleHeaderCache
           End Get
       End Property

       ''' <summary>
       ''' A popped header carries no header or origin from before, so callers must call Initialize
       ''' on it.
       ''' </summary>
       Friend Function GetVisibleHeaderFromCache() As VisibleHeader
           If Me.VisibleHeaderCache.Count > 0 Then
               Return CType(Me.VisibleHeaderCache.Pop(), VisibleHeader)
           Else
               Return New VisibleHeader(Me.ColScrollRegion)
           End If
       End Function ' GetVisibleHeaderFromCache

       ' These methods manipulate the array list directly bypassing
       ' the disposed check.
       '
       Friend Function InternalAdd(ByVal visibleHeader As VisibleHeader) As Integer
           Return Me.list.Add(visibleHeader)
       End Function

       Friend Sub InternalInsert(ByVal index As Integer, ByVal visibleHeader As VisibleHeader)
           MyBase.InternalInsert(index, visibleHeader)
       End Sub

       ''' <summary>
       ''' Caches the visible header for recycling
       ''' </summary>
       ''' <param name="visibleHeader">The visible header to cache.</param>
       Protected Sub CacheVisibleHeaderForRecycling(ByVal visibleHeader As VisibleHeader)
           ' Detaching here drops the header's notification hook, so the cached object stays
           ' inert until it is reused.
           Me.VisibleHeaderCache.Push(visibleHeader)
           visibleHeader.Initialize(Nothing, 0)
       End Sub

       Friend Shadows Sub InternalRemove(ByVal visibleHeader As VisibleHeader)
           ' The header is cached before it leaves the list. A header that is not in the list is
           ' still pushed to the cache.
           Me.CacheVisibleHeaderForRecycling(visibleHeader)

           Me.list.Remove(visibleHeader)
       End Sub

       Friend Sub InternalClear()
           Dim vh As VisibleHeader

           ' Release the visible headers in the collection to the cache.
           '
           Dim x As VisibleHeaderEnumerator = Me.GetEnumerator()

           ' Every header goes to the cache before the list is cleared, so the next rebuild can
           ' reuse them instead of allocating new ones.
           While x.MoveNext()
               vh = x.Current

               Me.CacheVisibleHeaderForRecycling(vh)
           End While

           Me.list.Clear()

       End Sub

       ''' <summary>
       ''' Returns an enumerator for this collection
       ''' </summary>
       Public Function GetEnumerator() As VisibleHeaderEnumerator
           Return New VisibleHeaderEnumerator(Me)
       End Function

       ''' <summary>
       ''' Copies the elements of the collection to the array, starting at a particular array index.
       ''' </summary>
       ''' <param name="array">The one-dimensional array that is the destination of the elements copied from this collection. The array must have zero-based indexing. </param>
       ''' <param name="index">The zero-based index in array at which copying begins. </param>
       ''' <exception cref="ArgumentOutOfRangeException"> index is less than 0. </exception>
       ''' <exception cref="ArgumentException">The number of elements in the source collection is greater than the available space from arrayIndex to the end of the destination array. </exception>
       Public Overloads Sub CopyTo(ByVal array As VisibleHeader(), ByVal index As Integer)
           MyBase.CopyTo(array, index)
       End Sub ' CopyTo

#End Region 'Methods

#Region "Enumerator"

       ''' <summary>
       ''' An enumerator for enumerating the VisibleHeader objects within this collection.
       ''' </summary>
       Public Class VisibleHeaderEnumerator
           Inherits DisposableObjectEnumeratorBase

           Public Sub New(ByVal visibleHeaders As VisibleHeadersCollection)
               MyBase.New(visibleHeaders)
           End Sub 'New

           Public Shadows ReadOnly Property Current() As VisibleHeader
               Get
                   Return CType(MyBase.Current, VisibleHeader)
               End Get
           End Property

       End Class 'VisibleHeaderEnumerator

#End Region 'Enumerator

#Region "Private members"

       ''' <summary>
       ''' A new collection starts dirty.
       ''' </summary>
       Private m_dirty As Boolean = True
       Private m_colScrollRegion As ColScrollRegion
       Private m_visibleHeaderCache As Stack = Nothing

#End Region 'Private members

   End Class 'VisibleHeadersCollection

   ''' <summary>
   ''' One laid-out row in a row scroll region, holding its top, tier, header flag, the spacing
   ''' below it and its special flags. A card area is a single VisibleRow that stands for all cards
   ''' of a collection.
   ''' </summary>
   Public Class VisibleRow
       Inherits SubObjectBase

       Sub New(ByVal rowScrollRegion As RowScrollRegion)
           Me.m_rowScrollRegion = rowScrollRegion
       End Sub 'New

#Region "Properties"

       Public ReadOnly Property IsCardArea() As Boolean
           Get
               Return Me.m_cardArea
           End Get
       End Property

#End Region 'Properties

#Region "Methods"

       ' Unhook from row notifications prior to a potential dispose.
       '
       Friend Sub UnhookFromRowNotifications()
           ' Does nothing unless hooked, so Initialize and OnRowDisposed can both call it.
           If Me.m_hookedIntoRowNotifications Then
               If Not Me.m_row Is Nothing Then
                   RemoveHandler Me.m_row.SubObjectPropChanged, Me.SubObjectPropChangeHandler
                   RemoveHandler Me.m_row.SubObjectDisposed, Me.RowDisposedEventHandler
               End If
               Me.m_hookedIntoRowNotifications = False
           End If
       End Sub

       ''' <summary>
       ''' A root band row needs no parent visible row. Under a regular parent, the row's band must
       ''' be a child of the parent's band. Group-by parents are exempt because their rows share
       ''' the parent's band.
       ''' </summary>
       Friend Sub Initialize(ByVal parentVisibleRow As VisibleRow, ByVal row As UltraGridRow)

           ' If no parent visible row is supplied, the row must belong to a root band.
           '
           If parentVisibleRow Is Nothing Then
               If row.Band.ParentBand IsNot Nothing Then
                   Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_303"))
               End If
           ElseIf Not TypeOf parentVisibleRow.Row Is UltraGridGroupByRow AndAlso _
               parentVisibleRow.Band IsNot row.Band.ParentBand Then
               Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_304"))
           End If

           ' Prior to changing the row on a recyle, we'll unhook from
           ' the row notifications.
           ' 
           Me.UnhookFromRowNotifications()

           ' initialize the visible row object 
           ' with the specified information
           '
           Me.m_parentVisibleRow = parentVisibleRow

           ' We can't depend on the relationship between the parent row and
           ' its cards. These are virtual elements.
           '
           If Not row Is Nothing AndAlso row.IsCard Then
               ' A card maps to the first visible row of its collection, so every card in that
               ' collection resolves to the same visible row. It falls back to the card itself
               ' when the collection has no visible row.
               Me.m_row = row.ParentCollection.GetFirstVisibleRow
               If Me.m_row Is Nothing Then
                   Me.m_row = row
               End If

               Me.m_cardArea = True
               Me.m_hasHeader = True
           Else
               Me.m_row = row
               Me.m_cardArea = False
           End If

           ' Top and tier are reset here, and the view style sets them during layout.
           Me.m_top = 0
           Me.m_tier = 0

           ' sign up for notifications
           '
           If Not Me.m_row Is Nothing AndAlso Not row.IsCard Then
               ' Reached only for non-card rows; card areas never subscribe to row notifications.
               AddHandler Me.m_row.SubObjectPropChanged, Me.SubObjectPropChangeHandler

               AddHandler Me.m_row.SubObjectDisposed, Me.RowDisposedEventHandler
               ' Only hook into the rows notifications if the row object is not null.
               '
               Me.m_hookedIntoRowNotifications = True
           Else
               Me.m_hookedIntoRowNotifications = False
           End If
       End Sub 'Initialize

       Private Sub OnRowDisposed(ByVal obj As SubObjectBase)
           ' remove the binding
           '
           Me.UnhookFromRowNotifications()
       End Sub

       ''' <summary>
       ''' Created once and reused for both hooking and unhooking.
       ''' </summary>
       Private ReadOnly Property RowDisposedEventHandler() As SubObjectDisposedEventHandler
           Get
               If Me.m_rowDisposedEventHandler Is Nothing Then
                   Me.m_rowDisposedEventHandler = New SubObjectDisposedEventHandler(AddressOf Me.OnRowDisposed)
               End If

               Return Me.m_rowDisposedEventHandler
           End Get
       End Property

#End Region 'Methods

#Region "Properties"

       Public ReadOnly Property RowScrollRegion() As RowScrollRegion
           Get
               Return Me.m_rowScrollRegion
           End Get
       End Property

       Public ReadOnly Property ParentVisibleRow() As VisibleRow
           Get
               Return Me.m_parentVisibleRow
           End Get
       End Property

       Public ReadOnly Property Row() As UltraGridRow
           Get
               Return Me.m_row
           End Get
       End Property

       Public ReadOnly Property Origin() As Integer
           Get
               Return Me.Top
           End Get
       End Property

       Friend ReadOnly Property IsFirstRow() As Boolean
           Get
               ' We don't want to look at the template add row in this
               ' context...
               '
               Return (Me.m_row.ParentRow Is Nothing AndAlso Not _
                   Me.m_row.HasPrevSibling(True, IncludeRowTypes.TemplateAddRow))
           End Get
       End Property

       Friend Property HasHeader() As Boolean
           Get
               ' A set flag is reported as False when the band's headers have no height, so no
               ' space is reserved for an empty header.
               If Me.m_hasHeader AndAlso Me.m_row.Band.GetTotalHeaderHeight() < 1 Then
                   Return False
               End If

               Return Me.m_hasHeader
           End Get
           Set(ByVal Value As Boolean)
               ' Cards should always have their header, though they may
               ' not draw it based on the band's header visibility. This
               ' is to maintain consistency with the card generation.
               '
               If Me.IsCardArea Then
                   Me.m_hasHeader = True
               Else
                   Me.m_hasHeader = Value
               End If
           End Set
       End Property

       Friend Function GetTopOfRow() As Integer
           Return Me.GetTopOfRow(True)
       End Function

       ''' <summary>
       ''' When the row has a header, m_top is the header's top and the row itself starts below it.
       ''' Example: top 40 and header height 20 give 60, or 59 when the top border is merged.
       ''' </summary>
       Friend Function GetTopOfRow(ByVal adjustForOverlappedBorders As Boolean) As Integer
           Dim top As Integer = Me.m_top

           If Me.HasHeader Then
               Dim band As UltraGridBand = Me.m_row.Band

               top += band.GetTotalHeaderHeight()
           End If

           ' If this is the first row or if the row has first row O/S cell, then we need
           ' to adjust for the overlapped row borders.
           '
           If adjustForOverlappedBorders AndAlso Me.SkipDblTopBorderDisplay() Then
               top -= 1
           End If

           Return top
       End Function

       Friend Overloads Sub SetTopOfRow(ByVal top As Integer)
           Me.SetTopOfRow(top, True)
       End Sub

       ''' <summary>
       ''' This is the inverse of GetTopOfRow: 59 with header height 20 and a merged border gives
       ''' back 40. HasHeader must be set before calling, since it changes the result.
       ''' </summary>
       Friend Overloads Sub SetTopOfRow(ByVal top As Integer, ByVal adjustForOverlappedBorders As Boolean)
           If Me.HasHeader Then
               Me.m_top = top - Me.Band.GetTotalHeaderHeight()
           Else
               Me.m_top = top
           End If

           If adjustForOverlappedBorders AndAlso Me.SkipDblTopBorderDisplay Then
               Me.m_top += 1
           End If
       End Sub

       ''' <summary>
       ''' True only when all of these hold: the row has no spacing before it, it is not a group-by
       ''' row, and its borders merge. For cards, merging uses the card area border style; for
       ''' other rows it uses ShareRowBorders. The row must also sit below a header, be in tier 0
       ''' of a band with headers, or carry FirstRowOnSplitBarHorizontalFirstBand.
       ''' </summary>
       Friend Function SkipDblTopBorderDisplay() As Boolean
           If Me.Row.RowSpacingBeforeResolved > 0 Then
               Return False
           End If

           If TypeOf Me.Row Is UltraGridGroupByRow Then
               Return False
           End If

           Return (Me.HasHeader OrElse (Me.m_tier = 0 AndAlso _
               Me.Band.GetTotalHeaderHeight > 0) OrElse _
               ((ViewStyleSpecialFlags.FirstRowOnSplitBarHorizontalFirstBand And Me.m_specialFlags) <> 0)) AndAlso _
                   ((Me.Row.IsCard AndAlso Me.Band.Layout.CanMergeAdjacentBorders(Me.Band.BorderStyleCardAreaResolved)) OrElse (Not Me.Row.IsCard AndAlso Me.Band.ShareRowBorders))
       End Function

       ''' <summary>
       ''' Returns true if this visible row represents the first row in the list. 
       ''' Use this method when different views have different definition of what the 
       ''' first row is like in the outlook group by view style.
       ''' </summary>
       ''' <returns>True if it is the very first top level row in the grid.</returns>
       Friend Function IsAbsoluteFirstRow() As Boolean
           Return (Me.Row.ParentRow Is Nothing AndAlso _
               Not Me.Row.HasPrevSibling(False, True, IncludeRowTypes.TemplateAddRow))
       End Function

       ''' <summary>
       ''' Returns true if this visible row represents the last display row in the list. 
       ''' Use this method when different views have different definition of what the 
       ''' last row is like in the outlook group by view style.
       ''' </summary>
       ''' <param name="expandedOnly">If True checks only the expanded child rows otherwise checks child rows even if they are not expanded.</param>
       ''' <returns>True if the row is absolute last row</returns>
       Friend Function IsAbsoluteLastRow(ByVal expandedOnly As Boolean) As Boolean
           ' Don't include the template add row in the test.
           '
           If Me.Row.HasNextSibling(False, True, IncludeRowTypes.TemplateAddRow) OrElse _
               Me.Row.HasSiblingInNextSiblingBand(True) Then
               Return False
           End If

           ' With no later sibling in any band, the row is last when its band has no child bands.
           ' Otherwise it is last when it has no child rows, or, with expandedOnly, when it is
           ' collapsed.
           Dim band As UltraGridBand = Me.Band
           If Not band.HasChildBands Then
               Return True
           End If

           Return (expandedOnly AndAlso Not Me.Row.Expanded) OrElse _
               Not Me.Row.HasChild(True, IncludeRowTypes.TemplateAddRow)
       End Function

       Friend ReadOnly Property Band() As UltraGridBand
           Get
               Return Me.Row.Band
           End Get
       End Property

       Friend ReadOnly Property Bottom() As Integer
           Get
               ' Cards may not align with their rows. In
               ' determining the bottom, we should use the card
               ' area's top.
               '
               If Me.IsCardArea Then
                   ' Card areas measure from the area's top rather than the row top, because
                   ' cards need not line up with their row.
                   Return Me.Top + Me.GetTotalHeight
               End If

               Return Me.GetTopOfRow + Me.Row.BaseHeight
           End Get
       End Property

       Friend ReadOnly Property BottomInClient() As Integer
           Get
               ' The minus one gives the last pixel row inside the region. Example: row top 100,
               ' base height 20 and region origin 30 give 149.
               Return Me.Bottom + Me.RowScrollRegion.Origin - 1
           End Get
       End Property

       Friend ReadOnly Property BottomWithRowSpacingInClient() As Integer
           Get
               Dim bottom As Integer = Me.BottomInClient

               ' Card areas carry no per-row spacing. Other rows add the spacing both before and
               ' after.
               If Not Me.Row Is Nothing AndAlso Not Me.IsCardArea Then
                   bottom += Me.Row.RowSpacingBeforeResolved + Me.Row.RowSpacingAfterResolved
               End If

               Return bottom
           End Get
       End Property

       Public ReadOnly Property Top() As Integer
           Get
               Return Me.m_top
           End Get
       End Property

       Friend Function GetTop() As Integer
           Return Me.m_top
       End Function

       Friend Function SetTop(ByVal top As Integer) As Integer
           Dim oldTop As Integer = Me.m_top

           ' OrigTop records every top set here, and the return value is the previous top.
           Me.m_origTop = top
           Me.m_top = top

           Return oldTop
       End Function

       Friend Function GetTotalHeight() As Integer
           Return Me.GetTotalHeight(True)
       End Function

       ''' <summary>
       ''' Footers show only below the last row of a collection. Returns Nothing for cards and for
       ''' rows with a next sibling (filtered rows counted, template add row left out). Also
       ''' returns Nothing for expanded rows with a visible child band that shows rows.
       ''' </summary>
       Friend Function GetSummaryFootersToBeDisplayed(ByVal row As UltraGridRow) As SummaryValuesCollection()
           If row.IsCard Then
               Return Nothing
           End If

           Dim viewStyle As ViewStyleBase = Me.Band.Layout.ViewStyleImpl
           Dim foundLeaveNode As Boolean = True

           If foundLeaveNode AndAlso row.HasNextSibling(False, True, IncludeRowTypes.TemplateAddRow) Then
               foundLeaveNode = False
           End If

           If foundLeaveNode AndAlso row.Expanded AndAlso Not row.IsCard Then
               Dim foundExpandedChildBand As Boolean = False
               If (row.ChildBands IsNot Nothing) Then
                   For i As Integer = 0 To row.ChildBands.Count - 1
                       Dim childBand As UltraGridChildBand = row.ChildBands(i)
                       ' Only consider the child band if it isn't hidden
                       If Not childBand.Band.HiddenResolved Then
                           foundExpandedChildBand = row.HasChild(childBand.Band, True, IncludeRowTypes.TemplateAddRow)

                           Dim firstChildRow As UltraGridRow = Nothing
                           ' A band whose first child row is filtered out still counts as showing
                           ' rows when ShouldAddFilteredOutFirstChildRow returns True.
                           If Not foundExpandedChildBand AndAlso childBand.Rows.Band.ShouldAddFilteredOutFirstChildRow(viewStyle, Me.RowScrollRegion, childBand.Rows, firstChildRow) Then
                               foundExpandedChildBand = True
                           End If

                           If foundExpandedChildBand Then
                               Exit For
                           End If
                       End If
                   Next i
               End If
               If foundExpandedChildBand Then
                   foundLeaveNode = False
               End If
           End If

           If foundLeaveNode Then

               Dim list As ArrayList = New ArrayList()

               ' Group-by collections add no footer of their own.
               If Not row.ParentCollection.IsGroupByRows AndAlso row.ParentCollection.HasVisibleSummaryValues Then
                   list.Add(row.ParentCollection.SummaryValues)
               End If

               Dim currentRow As UltraGridRow = row
               Dim parentRow As UltraGridRow = currentRow.ParentRow

               ' Walks up while each ancestor is the last of its siblings, so footers are
               ' collected innermost first. The walk stops at an ancestor with a later visible
               ' child band, whose rows appear below this one.
               While parentRow IsNot Nothing AndAlso Not parentRow.HasNextSibling(False, True, IncludeRowTypes.TemplateAddRow)
                   Dim foundExpandedChildBand As Boolean = False
                   ' Only child bands after the current row's own band matter, since earlier ones
                   ' are drawn above it.
                   If (parentRow.ChildBands IsNot Nothing) Then
                       ' For all the child bands coming after the child band's band
                       For i As Integer = 1 + currentRow.ParentChildBand.Index To parentRow.ChildBands.Count - 1
                           Dim childBand As UltraGridChildBand = parentRow.ChildBands(i)
                           ' Only consider the child band if it isn't hidden
                           If Not childBand.Band.HiddenResolved Then
                               foundExpandedChildBand = parentRow.HasChild(childBand.Band, True, IncludeRowTypes.TemplateAddRow)

                               Dim firstChildRow As UltraGridRow = Nothing
                               If Not foundExpandedChildBand AndAlso childBand.Rows.Band.ShouldAddFilteredOutFirstChildRow(viewStyle, Me.RowScrollRegion, childBand.Rows, firstChildRow) Then
                                   foundExpandedChildBand = True
                               End If

                               If foundExpandedChildBand Then
                                   Exit For
                               End If
                           End If
                       Next i
                   End If
                   If foundExpandedChildBand Then
                       Exit While
                   End If

                   If Not parentRow.ParentCollection.IsGroupByRows AndAlso parentRow.ParentCollection.HasVisibleSummaryValues Then
                       list.Add(parentRow.ParentCollection.SummaryValues)
                   End If

                   currentRow = parentRow
                   parentRow = currentRow.ParentRow
               End While

               ' An empty list yields Nothing, never an empty array.
               If list IsNot Nothing AndAlso list.Count > 0 Then
                   Return CType(list.ToArray(GetType(SummaryValuesCollection)), SummaryValuesCollection())
               End If
           End If

           Return Nothing
       End Function

       ''' <summary>
       ''' Total height of the footers drawn below this row. Empty footers add nothing. One pixel
       ''' is added before the first non-empty footer. Four more are added for a separator before
       ''' each later footer, and before any footer of another band. Example: footers of 20 and 18,
       ''' the first from this row's band, give 1 + 20 + 18 + 4 = 43.
       ''' </summary>
       Friend Function GetHeightForSummariesHelper() As Integer
           Dim summaries() As SummaryValuesCollection = Me.GetSummaryFootersToBeDisplayed(Me.Row)
           Dim totalHeightForSummaries As Integer = 0
           If summaries IsNot Nothing Then
               Dim i As Integer = 0
               While i < summaries.Length
                   Dim height As Integer = summaries(i).GetSummaryFooterHeight()
                   If height > 0 Then
                       If 0 = totalHeightForSummaries Then
                           totalHeightForSummaries += 1
                       End If
                       totalHeightForSummaries += height

                       ' add the height for the separator
                       '
                       Dim continueCondition1 As Boolean = _
                           i <= 0
                       Dim continueCondition2 As Boolean = _
                           Not Me.Row Is Nothing AndAlso Not Me.Row.Band Is summaries(i).Band
                       If Not continueCondition1 OrElse _
                           continueCondition2 Then
                           totalHeightForSummaries += 4
                       End If
                   End If

                   i += 1
               End While
           End If


		Return totalHeightForSummaries
       End Function

       Friend Function GetTotalHeight(ByVal adjustForOverlappedBorders As Boolean) As Integer

           Dim totalHeight As Integer

           ' A hidden row still takes room for its header, its group-by row height and its
           ' summary footers.
           If Not Me.IsCardArea AndAlso Not Me.m_row Is Nothing AndAlso Me.m_row.HiddenResolved Then
               totalHeight = If(Me.HasHeader, Me.m_row.Band.GetTotalHeaderHeight(), 0)

               If TypeOf Me.m_row Is UltraGridGroupByRow Then
                   totalHeight += Me.m_row.TotalHeight
               End If

               totalHeight += Me.GetHeightForSummariesHelper()
               Return totalHeight
           End If

           Dim rowHeight As Integer = 0

           If Me.IsCardArea Then
               ' The available height is the region extent less the header height and this
               ' visible row's top.
               Dim csrHeight As Integer = Me.RowScrollRegion.Extent - Me.m_row.Band.GetTotalHeaderHeight

               ' Adjust for the position of the this visible row.
               ' If we are rendering a card row in the card area, the available 
               ' height should not include the height of the rows above it. 
               csrHeight -= Me.Top

               ' Leave room for the horizontal scroll bar.
               '
               If Me.RowScrollRegion.IsLastVisibleRegion AndAlso Not Me.Band.Layout.AutoFitColumns _
                      AndAlso (Me.Band.Layout.Scrollbars = Scrollbars.Both OrElse Me.Band.Layout.Scrollbars = Scrollbars.Automatic OrElse Me.Band.Layout.Scrollbars = Scrollbars.Horizontal) Then

                   csrHeight -= System.Windows.Forms.SystemInformation.HorizontalScrollBarHeight

               End If

               ' Band index 0 takes the whole available height, unless it has group-by sort
               ' columns in a view that supports group-by rows. When it does take the whole
               ' height, the merged-border adjustment is skipped.
               If ( _
                       Me.m_row.Band.Index = 0 AndAlso _
                       ( _
                           Not Me.m_row.Band.HasGroupBySortColumns OrElse _
                           Not Me.Row.Layout.ViewStyleImpl.SupportsGroupByRows _
                       ) _
                  ) Then

                   ' The card area of the root band fills the available height.
                   '
                   rowHeight = csrHeight
                   adjustForOverlappedBorders = False
               Else
                   rowHeight = Me.m_row.ParentCollection.CardAreaHeight

                   ' A stored card area height larger than the available height is clipped.
                   If rowHeight > csrHeight Then
                       If Me.m_row.Band.CardSettings.StyleResolved = CardStyle.VariableHeight OrElse _
                           CardStyle.Compressed = Me.m_row.Band.CardSettings.StyleResolved Then
                           ' Variable height and compressed cards are limited to the available height.
                           rowHeight = csrHeight
                       Else
                           ' Recalculate the card area height for the number of rows that fit.
                           '
                           Dim actualNum As Integer = Me.Row.ParentCollection.GetTotalActualRowsInCardArea(csrHeight)
                           rowHeight = Me.Band.CalculateRequiredCardAreaHeight(actualNum)
                           ' The recalculated height is written back to the collection, so later
                           ' card areas of the same collection start from it.
                           Me.Row.ParentCollection.CardAreaHeight = rowHeight
                       End If
                   End If
               End If

           Else
               rowHeight = m_row.TotalHeight
           End If

           ' Header, footers and the merged border apply to every row kind, card areas included.
           If Me.HasHeader Then
               rowHeight += Me.m_row.Band.GetTotalHeaderHeight()
           End If

           rowHeight += Me.GetHeightForSummariesHelper()

           If adjustForOverlappedBorders AndAlso Me.SkipDblTopBorderDisplay() Then
               rowHeight -= 1
           End If

           Return rowHeight
       End Function

       Friend Property Tier() As Integer
           Get
               Return Me.m_tier
           End Get
           Set(ByVal Value As Integer)
               Me.m_tier = Value
           End Set
       End Property

       Friend Property PostRowSpacing() As Integer
           Get
               Return Me.m_postRowSpacing
           End Get
           Set(ByVal Value As Integer)
               Me.m_postRowSpacing = Value
           End Set
       End Property

       Friend ReadOnly Property OrigTop() As Integer
           Get
               Return Me.m_origTop
           End Get
       End Property

       Friend ReadOnly Property HasPrevSibling() As Boolean
           Get
               Return Me.Row.HasPrevSibling(True, IncludeRowTypes.TemplateAddRow)
           End Get
       End Property

       Friend Sub SetNextCrossBandSibling(ByVal nextCrossBandSibling As VisibleRow)
           Me.m_nextCrossBandSibling = nextCrossBandSibling
       End Sub

       Friend Sub SetPrevCrossBandSibling(ByVal prevCrossBandSibling As VisibleRow)
           Me.m_prevCrossBandSibling = prevCrossBandSibling
       End Sub

       Friend Property SpecialFlags() As ViewStyleSpecialFlags
           Get
               Return Me.m_specialFlags
           End Get
           Set(ByVal Value As ViewStyleSpecialFlags)
               Me.m_specialFlags = Value
           End Set
       End Property

       Friend Function GetTopInClient() As Integer
           Return Me.GetTop + Me.RowScrollRegion.Origin
       End Function

       Friend Function GetTopOfRowInClient() As Integer
           Return Me.GetTopOfRow + Me.RowScrollRegion.Origin
       End Function

       Friend Function GetRowBaseWidthHelper(ByVal csr As ColScrollRegion) As Integer
           ' Group-by rows reach from the band origin to the wider of the region extent and its
           ' overall width. Other rows use the band extent. Both drop the fixed headers extent
           ' delta.
           If TypeOf Me.Row Is UltraGridGroupByRow Then
               Return Math.Max(csr.Extent, csr.OverallWidth) - csr.GetBandOrigin(Me.Band) _
                   - Me.Band.GetFixedHeaders_ExtentDelta(csr)
           End If

           Return csr.GetBandExtent(Me.Band) - Me.Band.GetFixedHeaders_ExtentDelta(csr)
       End Function

       ''' <summary>
       ''' Returns the rectangle of the row or of its header in the coordinate system chosen by
       ''' originBase. Throws ArgumentException when either enum value is not defined.
       ''' </summary>
       Friend Function GetDimensions(ByVal csr As ColScrollRegion, ByVal dimensions As VisibleRowDimensions, ByVal originBase As DimOriginBase) As System.Drawing.Rectangle
           Dim rowAreaIndent As Integer = 0
           ' The indent of a group-by row shifts X and narrows the width at the end of both
           ' branches.
           If TypeOf Me.Row Is UltraGridGroupByRow Then
               rowAreaIndent = Me.Band.CalcGroupByRowIndent(CType(Me.Row, UltraGridGroupByRow))
           End If

           If Not System.Enum.IsDefined(GetType(VisibleRowDimensions), dimensions) Then
               Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_305"))
           End If

		If Not System.Enum.IsDefined(GetType(DimOriginBase), originBase) Then
			Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_306"))
		End If

		Dim rect As New System.Drawing.Rectangle(0, 0, 0, 0)

		Dim bandOrigin As Integer

		' if the flag is for the header portion then get out
		'
		If dimensions = VisibleRowDimensions.HeaderOnly Then

			' A row without a header yields an empty rectangle.
			If Not Me.HasHeader Then
				Return rect
			End If

			Select Case originBase
				Case DimOriginBase.Normalized
					rect.X = 0
					rect.Y = 0
				Case DimOriginBase.OnScreen
					' Take into account the band header's fixed header origin delta.
					'
					rect.X = csr.GetBandOrigin(Me.Band) + csr.Origin - csr.Position + Me.Band.GetFixedHeaders_OriginDelta(csr)
					' Header rectangles start at the header's top, while row rectangles below
					' start at the top of the row.
					rect.Y = Me.GetTop + Me.RowScrollRegion.Origin
				Case DimOriginBase.Absolute
					rect.X = csr.GetBandOrigin(Me.Band)
					rect.Y = Me.GetTop
				Case DimOriginBase.Relative
					' Take into account the band header's fixed header origin delta.
					'
					rect.X = csr.GetBandOrigin(Me.Band) - csr.Position + Me.Band.GetFixedHeaders_OriginDelta(csr)
					rect.Y = Me.GetTop
			End Select

			rect.Width = Me.GetRowBaseWidthHelper(csr)

			' account for pre row area
			'
			Me.AdjustForPreRowArea(rect)

			rect.Height = Me.Band.GetTotalHeaderHeight()

			' Take the row area indent into account.
			'
			rect.X += rowAreaIndent
			rect.Width -= rowAreaIndent

			Return rect

		End If

		' now handle the case for cells and rows
		bandOrigin = csr.GetBandOrigin(Me.Band)

		Select Case originBase
			Case DimOriginBase.Normalized
				rect.X = 0
				rect.Y = 0
			Case DimOriginBase.OnScreen
				' Take into account the band header's fixed header origin delta.
				'
				rect.X = bandOrigin + csr.Origin - csr.Position + Me.Band.GetFixedHeaders_OriginDelta(csr)
				rect.Y = GetTopOfRowInClient()
			Case DimOriginBase.Absolute
				rect.X = bandOrigin
				rect.Y = Me.GetTopOfRow
			Case DimOriginBase.Relative
				' Take into account the band header's fixed header origin delta.
				'
				rect.X = bandOrigin - csr.Position + Me.Band.GetFixedHeaders_OriginDelta(csr)
				rect.Y = Me.GetTopOfRow
		End Select

		Dim preRowAreaExtent As Integer
		If Me.IsCardArea Then
			preRowAreaExtent = Me.Band.PreRowAreaExtent
			rect.X += preRowAreaExtent

			If Not Me.Band.ParentBand Is Nothing AndAlso _
				Me.Band.ParentBand.UseFixedHeaders Then
				If Me.Band.Layout.ViewStyleImpl.HasMultiRowTiers Then
					Dim csrPosition As Integer = csr.Position
					Dim origin As Integer, extent As Integer
					UltraGridBand.GetBandOriginExtent_HorizontalViewStyle(Me.Band.ParentBand, csr, csrPosition, _
						origin, extent)

					rect.X += csrPosition
				Else
					rect.X += csr.Position
				End If
			Else
				' Without fixed headers, the card area is pushed right only when its start is
				' scrolled out of view. Example: band origin 0, pre-row extent 10 and position
				' 50 add 40, so the left edge stays at the scroll position.
				If bandOrigin + preRowAreaExtent < csr.Position Then
					rect.X += csr.Position - bandOrigin - preRowAreaExtent
				End If
			End If

			rect.Width = 1
		Else
			rect.Width = Me.GetRowBaseWidthHelper(csr)
		End If

		' account for row spacing before
		rect.Y += Me.Row.RowSpacingBeforeResolved

		If Me.IsCardArea Then
			' The card area height excludes the header and adds one pixel.
			rect.Height = Me.GetTotalHeight - Me.Row.Band.GetTotalHeaderHeight + 1
		Else
			rect.Height = Me.Row.BaseHeight

			' only for rows of cells do we adjust for the embedded heights
			'
			If dimensions >= VisibleRowDimensions.PreRowArea Then
				' Relies on the enum order. Values from PreRowArea up trim the pre-row and row
				' selector areas, and values from Border up also trim the borders.
				Me.AdjustForPreRowArea(rect)
				Me.AdjustForRowSelectorArea(rect)

				' no need to adjust width
				If dimensions >= VisibleRowDimensions.Border Then
					' just adjust for the borders
					'
					Me.AdjustForRowBorders(rect)
				End If
			End If

		End If

		' Take the row area indent into account.
		'
		rect.X += rowAreaIndent
		rect.Width -= rowAreaIndent

		Return rect
	End Function


       Friend Sub AdjustForPreRowArea(ByRef rect As System.Drawing.Rectangle)
           Dim preRowAreaExtent As Integer = Me.Band.PreRowAreaExtent
           rect.X += preRowAreaExtent
           rect.Width -= preRowAreaExtent
       End Sub

       Friend Sub AdjustForRowSelectorArea(ByRef rect As System.Drawing.Rectangle)
           Dim rowSelectorExtent As Integer = Me.Band.RowSelectorExtent
           rect.X += rowSelectorExtent
           rect.Width -= rowSelectorExtent
       End Sub


       ''' <summary>
       ''' Example with thickness 1: a mergeable style with row selectors gives Y + 1, height - 2
       ''' and width - 1, leaving the left border shared with the selector. Otherwise both side
       ''' borders are removed as well, giving X + 1 and width - 2.
       ''' </summary>
       Friend Sub AdjustForRowBorders(ByRef rect As System.Drawing.Rectangle)

           Dim rowBorderStyle As UIElementBorderStyle = Me.Band.BorderStyleRowResolved
           Dim borderThickness As Integer = Me.Row.Layout.GetBorderThickness(rowBorderStyle)

           ' if there is no border, then get out
           '
           If borderThickness < 1 Then
               Return
           End If

           ' adjust rect based on top and bottom borders
           rect.Y += borderThickness
           rect.Height -= 2 * borderThickness

           ' if the border style can be merged, then only adjust for the 
           ' bottom, otherwise adjust for the left and right borders as well
           '
           If Not Me.Row.Layout.CanMergeAdjacentBorders(rowBorderStyle) OrElse _
               Me.Band.RowSelectorExtent < 1 Then
               rect.X += borderThickness
               rect.Width -= 2 * borderThickness
               Return
           End If

           ' adjust for the ending border
           rect.Width -= borderThickness
       End Sub

#End Region 'Methods

       ''' <summary>
       ''' Row property changes are forwarded to the owning row scroll region.
       ''' </summary>
       Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As Infragistics.Shared.PropChangeInfo)
           Me.m_rowScrollRegion.OnRowPropChange(Me, propChange)
       End Sub

#Region "Private members"

       Private m_postRowSpacing As Integer
       Private m_hasHeader As Boolean
       Private m_row As UltraGridRow = Nothing
       Private m_parentVisibleRow As VisibleRow = Nothing
       Private m_tier As Integer = 0
       Private m_origTop As Integer = 0
       Private m_specialFlags As ViewStyleSpecialFlags = CType(0, ViewStyleSpecialFlags)
       Private m_top As Integer = 0
       Private m_hookedIntoRowNotifications As Boolean = False
       ' Since the rows may or may not be split...
       '
       Private m_cardArea As Boolean = False
       Private m_rowScrollRegion As RowScrollRegion = Nothing
       Private m_nextCrossBandSibling As VisibleRow = Nothing
       Private m_prevCrossBandSibling As VisibleRow = Nothing
       ' A handler for the row's disposed notification.
       '
       Private m_rowDisposedEventHandler As SubObjectDisposedEventHandler = Nothing

#End Region 'Private members


   End Class
