' Represents one grid row on screen as a UI element that divides its rectangle into child
' elements: for a normal row a pre-row area, a row selector and a cell area laid out left to
' right, and for a card a caption, a label area and a cell area stacked inside the card's borders.
' InitializeRow must run before layout or drawing, because Row, PositionChildElements and the
' border properties read the stored row without a null check. For card rows the element subscribes
' to the row's property-change and disposed events and dirties its children on each change; it
' unsubscribes when re-initialized, when the row is disposed or when it is disposed itself. Cards
' can also be resized by dragging the right border, which writes the new width into the band's
' card settings.
#Region "Imports Directives"

Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports Infragistics.Shared


#End Region


#If Not Infragistics_NoPublicSerialization Then
''' <summary>
''' Derives from AdjustableUIElement so that card resizing runs through
''' SupportsLeftRightAdjustmentsFromRightBorder, GetAdjustmentRange, OnElementAdjustmentStart and
''' ApplyAdjustment below.
''' </summary>
Public Class RowUIElement
    Inherits AdjustableUIElement

    ''' <summary>
    ''' Set through InitializeOverlapTopBorder and read only by PositionChildElements, which trims
    ''' the row selector's top edge by one pixel when it is True.
    ''' </summary>
    Private overlapTopBorder As Boolean

    ''' <summary>
    ''' Captured from the parent's rect each time InitializeRow runs and exposed unchanged through
    ''' OrigParentSize; later layout passes do not refresh it.
    ''' </summary>
    Private _origParentSize As System.Drawing.Size

    ' Keeps track of whether we hooked into the row for notifications.
    Private hookedIntoNotifications As Boolean = False

    ' Flags for the position of the card within the card area.
    Private _inFirstCardAreaCol As Boolean = False
    Private _inFirstCardAreaRow As Boolean = False
    ''' <summary>
    ''' InFirstCardAreaRow and InLastCardAreaCol are copied onto the card's label area and cell area
    ''' children in PositionChildElementsForCardArea.
    ''' </summary>
    Private _inLastCardAreaCol As Boolean = False

    ''' <summary>
    ''' Backing field for Row; it stays Nothing until InitializeRow assigns it together with
    ''' PrimaryContext.
    ''' </summary>
    Friend contextRow As UltraGridRow = Nothing

    ' SubObjectPropChangeHandler is hooked into the row's SubObjectPropChanged
    ' after the row has been initialized provided it is a card.
    Private _subObjectPropChangeHandler As SubObjectPropChangeEventHandler = Nothing

    ' RowDisposed handler hooked into the SubObjectDisposed event for the row.
    Private _rowDisposedHandler As SubObjectDisposedEventHandler = Nothing

    Public Sub New(ByVal parent As UIElement)
        MyBase.New(parent, True, False)
    End Sub

    ' SubObjectPropChanged
    Protected Overridable Sub OnSubObjectPropChanged(ByVal propChangeInfo As PropChangeInfo)
        ' Any property change on a hooked card row marks the children dirty, so the caption, label
        ' area and cell area are rebuilt on the next layout pass.
        Me.DirtyChildElements()
    End Sub

    ' RowDisposed
    Private Sub OnRowDisposed(ByVal obj As SubObjectBase)
        ' Unhook from the row's notifications.
        UnhookRromRowNotifications()
    End Sub

    ' SubObjectPropChangeHandler is hooked into the SubObjectPropChanged event
    ' after the "card" row has been initialized.
    Protected ReadOnly Property SubObjectPropChangeHandler() As SubObjectPropChangeEventHandler
        Get
            If _subObjectPropChangeHandler Is Nothing Then
                ' Created on first use and then reused, so InitializeRow and
                ' UnhookRromRowNotifications both pass the same delegate instance.
                _subObjectPropChangeHandler = New SubObjectPropChangeEventHandler(AddressOf Me.OnSubObjectPropChanged)
            End If

            Return _subObjectPropChangeHandler
        End Get
    End Property

    ' RowDisposedHandler is hooked into the SubObjectDisposed event when the row is initialized.
    Protected ReadOnly Property RowDisposedHandler() As SubObjectDisposedEventHandler
        Get
            If _rowDisposedHandler Is Nothing Then
                _rowDisposedHandler = New SubObjectDisposedEventHandler(AddressOf Me.OnRowDisposed)
            End If

            Return _rowDisposedHandler
        End Get
    End Property

    ' Unhook from row notifications in the OnDispose
    Protected Overrides Sub OnDispose()
        ' Runs before the base dispose so that a hooked card row stops calling
        ' OnSubObjectPropChanged on this element once it is disposed.
        UnhookRromRowNotifications()

        MyBase.OnDispose()
    End Sub

    ' Unhooks from the row's notifications if we hooked into them.
    Private Sub UnhookRromRowNotifications()
        If Me.hookedIntoNotifications Then
            ' The flag is cleared before the handlers are removed, so a second call (for example
            ' OnRowDisposed followed by OnDispose) does nothing.
            Me.hookedIntoNotifications = False

            ' Reads the row through Row, so this must run before InitializeRow replaces
            ' contextRow; otherwise the handlers would be removed from the new row and left
            ' attached to the old one.
            Dim row As UltraGridRow = Me.Row

            If Not row Is Nothing Then
                RemoveHandler row.SubObjectPropChanged, Me.SubObjectPropChangeHandler
                RemoveHandler row.SubObjectDisposed, Me.RowDisposedHandler
            End If
        End If
    End Sub

    ' Returns the item nearest to the point.
    Friend Function GetItemNearestPoint(ByVal point As Point, ByVal lastItem As ISelectableItem) As ISelectableItem
        ' The kind of the previous item decides the result: a row selection keeps returning this
        ' row, a cell selection searches the cells, and any other kind gives Nothing.
        If TypeOf lastItem Is UltraGridRow Then
            Return Me.Row
        End If

        If TypeOf lastItem Is UltraGridCell Then
            ' If the row has no cell area, such as a compressed card that only shows its caption,
            ' no cell can be found and Nothing is returned.
            Dim cellArea As RowCellAreaUIElement = TryCast(Me.GetDescendant(GetType(RowCellAreaUIElement)), RowCellAreaUIElement)
            If cellArea Is Nothing Then
                Return Nothing
            End If

            Dim childCell As CellUIElement, closestCellSoFar As CellUIElement = Nothing
            Dim closestCellDistanceSoFar As Integer = 0, distance As Integer = 0
            For i As Integer = 0 To cellArea.ChildElements.Count - 1
                childCell = TryCast(cellArea.ChildElements(i), CellUIElement)
                If childCell IsNot Nothing Then
                    Dim cellRect As Rectangle = childCell.Rect
                    ' A cell that contains the point is returned at once, without checking the
                    ' remaining cells.
                    If cellRect.Contains(point) Then
                        Return childCell.Cell
                    End If

                    ' Distance is the gap from the point to the cell's rect, summed over both
                    ' axes, and an axis counts zero when the point lies within the cell's span.
                    ' Example: point (5, 40) and a cell spanning X 10..50 and Y 0..20 gives 5 + 20
                    ' = 25.
                    distance = 0
                    If point.X < cellRect.Left Then
                        distance += cellRect.Left - point.X
                    ElseIf point.X > cellRect.Right Then
                        distance += point.X - cellRect.Right
                    End If

                    If point.Y < cellRect.Top Then
                        distance += cellRect.Top - point.Y
                    ElseIf point.Y > cellRect.Bottom Then
                        distance += point.Y - cellRect.Bottom
                    End If

                    ' The Nothing check lets the first cell seed the search whatever its distance,
                    ' and the strict less-than keeps the earlier cell when two cells are equally
                    ' far.
                    If closestCellSoFar Is Nothing OrElse distance < closestCellDistanceSoFar Then
                        closestCellSoFar = childCell
                        closestCellDistanceSoFar = distance
                    End If
                End If
            Next i

            If closestCellSoFar IsNot Nothing Then
                Return closestCellSoFar.Cell
            End If
        End If

        Return Nothing
    End Function

    ' Override GetContext to return the row's parent collection as the RowsCollection
    ' context of the row element.
    Public Overrides Function GetContext(ByVal type As Type, ByVal checkParentElementContexts As Boolean) As Object
        ' A request for a RowsCollection is answered with this row's own parent collection rather
        ' than with any collection held by an ancestor element; every other type goes to the base
        ' lookup.
        If GetType(Infragistics.Win.UltraWinGrid.RowsCollection) Is type AndAlso Me.Row IsNot Nothing Then
            Return Me.Row.ParentCollection
        End If

        Return MyBase.GetContext(type, checkParentElementContexts)
    End Function

    Protected Friend Sub InitializeRow(ByVal row As UltraGridRow)
        ' Unhook from the existing row's notifications.
        Me.UnhookRromRowNotifications()

        Me.PrimaryContext = row

        Me.contextRow = row

        ' Parent.Rect is read unconditionally, so the element must already have a parent when it
        ' is initialized.
        Me._origParentSize = Me.Parent.Rect.Size

        ' Only card rows are hooked, and hookedIntoNotifications records this so that no unhook is
        ' attempted for non-card rows.
        If row.IsCard Then
            ' Keep track of the hooking so that we can unhook later.
            Me.hookedIntoNotifications = True

            ' Hook into the row.
            AddHandler row.SubObjectPropChanged, Me.SubObjectPropChangeHandler
            AddHandler row.SubObjectDisposed, Me.RowDisposedHandler
        End If

    End Sub

    ' Returns whether the ancestor data area element is a row layout designer element.
    Private ReadOnly Property RowLayoutDesignerElement() As Boolean
        Get
            Dim dataArea As DataAreaUIElement = DirectCast(Me.GetAncestor(GetType(DataAreaUIElement)), DataAreaUIElement)

            ' Gives False when there is no DataAreaUIElement ancestor.
            Return dataArea IsNot Nothing AndAlso dataArea.RowLayoutDesignerElement
        End Get
    End Property

    ''' <summary>
    ''' Prunes descendant searches that target another row: the first non-null row or cell context
    ''' decides the result, True only if it is this row or a cell of this row. A header context seen
    ''' earlier ends the search with False unless the band uses row layout and its column headers
    ''' are not in a separate layout area. If nothing decides, the search continues.
    ''' </summary>
    Protected Overrides Function ContinueDescendantSearch(ByVal type As System.Type, ByVal contexts() As Object) As Boolean
        If Not contexts Is Nothing Then
            Dim row As UltraGridRow = Me.Row

            For i As Integer = 0 To contexts.Length - 1
                Dim ctx As Object = contexts(i)

                If Not ctx Is Nothing Then

                    If TypeOf ctx Is UltraGridRow Then
                        Return ctx Is row
                    ElseIf TypeOf ctx Is UltraGridCell Then
                        Return DirectCast(ctx, UltraGridCell).Row Is row

                    ElseIf TypeOf ctx Is HeaderBase AndAlso Not row Is Nothing Then
                        If Not row.Band.UseRowLayoutResolved OrElse row.Band.AreColumnHeadersInSeparateLayoutArea Then
                            Return False
                        End If
                    End If

                End If
            Next i
        End If

        Return True
    End Function

    ' This is to initialize the overlapTopBorder flag so that the row selector
    ' element's rect is adjusted accordingly.
    Friend Sub InitializeOverlapTopBorder(ByVal overlapTopBorder As Boolean)
        Me.overlapTopBorder = overlapTopBorder
    End Sub

    Friend Property InFirstCardAreaCol() As Boolean
        Get
            Return Me._inFirstCardAreaCol
        End Get
        Set(ByVal value As Boolean)
            Me._inFirstCardAreaCol = value
        End Set
    End Property

    Friend Property InFirstCardAreaRow() As Boolean
        Get
            Return Me._inFirstCardAreaRow
        End Get
        Set(ByVal value As Boolean)
            Me._inFirstCardAreaRow = value
        End Set
    End Property

    Friend Property InLastCardAreaCol() As Boolean
        Get
            Return Me._inLastCardAreaCol
        End Get
        Set(ByVal value As Boolean)
            Me._inLastCardAreaCol = value
        End Set
    End Property

    Private ReadOnly Property MergeRowSelectorTop() As Boolean
        Get

            ' Decides whether the row selector may grow up by one pixel so that its top border
            ' overlaps the row above; Row is read without a null check.
            Dim row As UltraGridRow = Me.Row
            Dim mergeRowSelector As Boolean = True

            ' For a row under a group-by row, only the first child (Index 0) can lose the merge:
            ' the visible rows are scanned from the top, and if the parent group-by row is reached
            ' before this row, the selector is not extended upward.
            If TypeOf row.ParentRow Is UltraGridGroupByRow Then
                If Not row.ParentRow Is Nothing Then

                    Dim scrollRegion As RowScrollRegion = CType(Me.GetContext(GetType(RowScrollRegion), True), RowScrollRegion)

                    If row.Index = 0 AndAlso Not scrollRegion Is Nothing Then

                        Dim vrColl As VisibleRowsCollection = scrollRegion.VisibleRows
                        Dim vr As VisibleRow

                        Dim counter As Integer

                        While counter < vrColl.Count
                            vr = vrColl(counter)

                            If vr.Row Is row.ParentRow Then
                                mergeRowSelector = False
                                Exit While
                            ElseIf vr.Row Is row Then
                                Exit While
                            End If

                            counter += 1
                        End While

                    End If
                End If
            Else

                ' For other rows, the visible rows are scanned until this row is found, keeping
                ' track of the row displayed just before it.
                Dim visibleRows As VisibleRowsCollection
                Dim vRow As VisibleRow
                Dim i As Integer
                Dim previousRow As VisibleRow = Nothing

                Dim region As RowScrollRegion = CType(Me.GetContext(GetType(RowScrollRegion), True), RowScrollRegion)

                If Not region Is Nothing Then

                    visibleRows = region.VisibleRows

                    Do While i < visibleRows.Count

                        vRow = visibleRows(i)

                        If vRow.Row Is row Then
                            ' Positive spacing before this row, or after the previous visible row,
                            ' leaves a gap with no border to share. Example:
                            ' RowSpacingBeforeResolved of 3 makes Not (3 <= 0) True, which turns
                            ' merging off.
                            If Not row.RowSpacingBeforeResolved <= 0 OrElse _
                               (Not previousRow Is Nothing _
                                    AndAlso Not previousRow.Row.RowSpacingAfterResolved <= 0) Then
                                mergeRowSelector = False
                                Exit Do
                            Else
                                ' With zero spacing, merging is still off when a row of another
                                ' band comes before this row, this row starts a tier above 0
                                ' without a header, and the view has multi-row tiers; in every
                                ' other case the scan stops with merging on.
                                If Not previousRow Is Nothing AndAlso _
                                   Not previousRow.Band Is row.Band AndAlso _
                                       visibleRows(i).Tier > 0 AndAlso _
                                       Not visibleRows(i).HasHeader AndAlso _
                                       row.Layout.ViewStyleImpl.HasMultiRowTiers Then
                                    mergeRowSelector = False
                                    Exit Do
                                Else
                                    Exit Do
                                End If
                            End If
                        End If

                        ' previousRow trails the loop by one step, so the checks above always
                        ' compare against the row displayed directly above.
                        previousRow = visibleRows(i)

                        i += 1
                    Loop
                End If
            End If
            ' Stays True when no scroll region is found or when this row is not among the visible
            ' rows.
            Return mergeRowSelector

        End Get
    End Property

    Friend ReadOnly Property OrigParentSize() As Size
        Get
            Return Me._origParentSize
        End Get
    End Property

    Public ReadOnly Property Row() As UltraGridRow
        Get
            Return Me.contextRow
        End Get
    End Property

    Protected Overrides Sub PositionChildElements()
        Dim row As UltraGridRow = Me.Row

        ' Cards use a stacked caption, label and cell layout handled separately; the rest of this
        ' method lays the children out from left to right.
        If row.IsCard Then
            Me.PositionChildElementsForCardArea()
            Return
        End If

        Dim preRowAreaExtent As Integer = row.Band.PreRowAreaExtent
        Dim rsExtent As Integer = row.Band.RowSelectorExtent

        Dim remainingRect As Rectangle = Me.Rect

        Dim dfChildElements As UIElementsCollection = Me.ChildElements

        ' The old children are kept in dfChildElements and the collection is reset, so each child
        ' below is reused from the old set through ExtractExistingElement or else created.
        ' Children not added again during this pass are no longer part of the element.
        Me.childElementsCollection = Nothing

        Dim tempRect As New Rectangle()

        ' The pre-row area is skipped inside the row layout designer. Its width is taken from
        ' remainingRect even when the area is not created, so the selector and cells keep the same
        ' offset. Example: rect X 0 width 300 with an extent of 15 gives the pre-row area X 0
        ' width 15 and leaves X 15 width 285.
        If Not Me.RowLayoutDesignerElement AndAlso preRowAreaExtent > 0 Then
            tempRect = remainingRect
            tempRect.Width = preRowAreaExtent
            remainingRect.Width -= preRowAreaExtent

            remainingRect.Offset(preRowAreaExtent, 0)

            ' Child elements are created only where they intersect the parent rect, so parts of a
            ' row that are scrolled out of view get no element.
            If tempRect.IntersectsWith(Me.Parent.Rect) Then
                Dim preRowArea As PreRowAreaUIElement = CType(UIElement.ExtractExistingElement(dfChildElements, GetType(PreRowAreaUIElement), True), PreRowAreaUIElement)

                If preRowArea Is Nothing Then
                    preRowArea = New PreRowAreaUIElement(Me)
                End If

                preRowArea.Rect = tempRect

                Me.ChildElements.Add(preRowArea)

            End If
        End If

        If rsExtent > 0 Then
            Dim rsRect As Rectangle = remainingRect
            rsRect.Width = rsExtent
            remainingRect.Width -= rsExtent

            remainingRect.Offset(rsExtent, 0)

            ' When adjacent borders can merge, the cell area starts one pixel to the left so that
            ' its left border overlaps the selector's right border; the width grows by one so the
            ' right edge stays put. Example: a selector of extent 20 at X 15 would put the cells
            ' at X 35, which becomes X 34.
            If Me.Row.Layout.CanMergeAdjacentBorders(Me.Row.Band.BorderStyleRowResolved) Then
                remainingRect.X -= 1
                remainingRect.Width += 1
            End If

            ' We have to shrink the row selector rect by 1 if its top border
            ' is going to be overlapped by its parent row element.
            If Me.overlapTopBorder Then
                rsRect.Y += 1
                rsRect.Height -= 1
            End If

            If rsRect.IntersectsWith(Me.Parent.Rect) Then
                Dim rsElement As RowSelectorUIElement = CType(UIElement.ExtractExistingElement(dfChildElements, GetType(RowSelectorUIElement), True), RowSelectorUIElement)

                If rsElement Is Nothing Then
                    rsElement = New RowSelectorUIElement(Me)
                End If

                ' If the origin of the row selector is not 0, or we are printing, then we
                ' shouldn't expand the width to the left.
                If Me.Row.Layout.CanMergeAdjacentBorders(Me.Row.Band.BorderStyleRowSelectorResolved) Then


                    If Me.Row.Band.GetOrigin(BandOrigin.RowSelector) = 0 AndAlso Not Me.Row.Layout.Grid.IsPrinting Then
                        rsRect.X -= 1
                        rsRect.Width += 1
                    End If

                    ' Extends the selector one pixel upward to share the top border with the row
                    ' above; if overlapTopBorder is also set, this cancels the earlier one-pixel
                    ' trim.
                    If Me.MergeRowSelectorTop Then

                        rsRect.Y -= 1
                        rsRect.Height += 1

                    End If
                End If

                rsElement.Rect = rsRect

                Me.ChildElements.Add(rsElement)
            End If
        End If


        ' The cell area takes whatever is left after the pre-row area and the row selector.
        If remainingRect.IntersectsWith(Me.Parent.Rect) Then
            Dim rowCellsArea As RowCellAreaUIElement = CType(UIElement.ExtractExistingElement(dfChildElements, GetType(RowCellAreaUIElement), True), RowCellAreaUIElement)

            If rowCellsArea Is Nothing Then
                rowCellsArea = New RowCellAreaUIElement(Me)
            End If

            rowCellsArea.Rect = remainingRect

            Me.ChildElements.Add(rowCellsArea)

        End If

    End Sub ' PositionChildElements


    Private Sub PositionChildElementsForCardArea()
        Dim row As UltraGridRow = Me.Row
        Dim remainingRect As Rectangle

        Dim dfChildElements As UIElementsCollection = Me.ChildElements

        ' Uses the same reuse-and-reset pattern for the old children as PositionChildElements.
        Me.childElementsCollection = Nothing

        Dim captionTotalheight As Integer = 0

        If row.Band.CardSettings.ShowCaption Then
            Dim caption As CardCaptionUIElement = CType(UIElement.ExtractExistingElement(dfChildElements, GetType(CardCaptionUIElement), True), CardCaptionUIElement)

            If caption Is Nothing Then
                caption = New CardCaptionUIElement(Me)
            End If

            remainingRect = Me.RectInsideBorders
            ' The caption spans the inside width at the band's caption height; with no row border,
            ' it is inset by the cell spacing on both the left and the right.
            remainingRect.Height = row.Band.CardCaptionHeight

            ' Handle border style none
            If row.Band.BorderStyleRowResolved = UIElementBorderStyle.None Then

                remainingRect.Inflate(-row.Band.CellSpacingResolved, 0)

            End If

            caption.Rect = remainingRect
            Me.ChildElements.Add(caption)

            ' The remainingrect for the CardLabelArea and RowCellArea elements will be lowered
            ' by the height of the caption.
            captionTotalheight = remainingRect.Height
        End If

        ' A compressed card shows only its caption, so the label area and cell area are not added
        ' and drop out of the children.
        If row.IsCardCompressed Then Return

        If Not row.Band.UseRowLayoutResolved AndAlso row.Band.CardSettings.StyleResolved <> CardStyle.Hidden Then
            Dim labelAreaElement As CardLabelAreaUIElement = CType(UIElement.ExtractExistingElement(dfChildElements, GetType(CardLabelAreaUIElement), True), CardLabelAreaUIElement)

            If labelAreaElement Is Nothing Then
                labelAreaElement = New CardLabelAreaUIElement(Me)
            End If

            labelAreaElement.InFirstCardAreaRow = Me.InFirstCardAreaRow

            ' The label area sits at the left below the caption and uses the resolved label width.
            ' For a borderless row it moves right by the cell spacing and narrows by the same
            ' amount, so its right edge does not change.
            remainingRect = Me.RectInsideBorders
            remainingRect.Y += captionTotalheight
            remainingRect.Height -= captionTotalheight

            remainingRect.Width = row.Band.CardLabelWidthResolved

            ' Handle border style none
            If row.Band.BorderStyleRowResolved = UIElementBorderStyle.None Then

                remainingRect.X += row.Band.CellSpacingResolved
                remainingRect.Width -= row.Band.CellSpacingResolved

            End If

            labelAreaElement.Rect = remainingRect
            Me.ChildElements.Add(labelAreaElement)

        End If

        Dim rowCellsArea As RowCellAreaUIElement = CType(UIElement.ExtractExistingElement(dfChildElements, GetType(RowCellAreaUIElement), True), RowCellAreaUIElement)

        If rowCellsArea Is Nothing Then
            rowCellsArea = New RowCellAreaUIElement(Me)
        End If

        rowCellsArea.InFirstCardAreaRow = Me.InFirstCardAreaRow
        rowCellsArea.InLastCardAreaCol = Me.InLastCardAreaCol

        remainingRect = Me.RectInsideBorders
        remainingRect.Y += captionTotalheight
        remainingRect.Height -= captionTotalheight

        ' Leave room for the label area if it is shown.
        If Not row.Band.UseRowLayoutResolved AndAlso row.Band.CardSettings.StyleResolved <> CardStyle.Hidden Then
            ' The cells start after the full label width even when the label area was inset for a
            ' borderless row, because that inset only moves the label area's left edge.
            remainingRect.X += row.Band.CardLabelWidthResolved
            remainingRect.Width = (remainingRect.Width - row.Band.CardLabelWidthResolved)
        End If

        rowCellsArea.Rect = remainingRect
        Me.ChildElements.Add(rowCellsArea)

    End Sub ' PositionChildElementsForCardArea


    Protected Overrides Sub DrawBackColor(ByRef drawParams As UIElementDrawParams)
    End Sub

    Protected Overrides Sub DrawImageBackground(ByRef drawParams As UIElementDrawParams)
    End Sub

    Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle
        Get
            ' Only cards draw a border at this level, using the band's row border style; normal
            ' rows draw none here.
            If Me.Row.IsCard Then
                Return Me.Row.Band.BorderStyleRowResolved

            Else
                Return UIElementBorderStyle.None

            End If
        End Get
    End Property

    Public Overrides ReadOnly Property BorderSides() As Border3DSide
        Get

            If Me.Row.IsCard Then
                Return Border3DSide.All
            Else
                ' Nothing here is the enum's zero value, so no side is flagged for a non-card row.
                Return Nothing
            End If
        End Get

    End Property

    Protected Overrides ReadOnly Property ClipChildren() As Boolean
        Get
            ' Cards clip their children to the card's bounds; normal rows do not.
            If Me.Row.IsCard Then
                Return True
            Else
                Return False
            End If
        End Get

    End Property

    Public Overrides Sub ApplyAdjustment(ByVal delta As Point)

        'Set the width of the card
        Me.Row.Band.CardSettings.Width = Me.Rect.Width + delta.X

        Me.ControlElement.DirtyChildElements()
    End Sub ' ApplyAdjustment

    Public Overrides Sub GetAdjustmentRange(ByVal point As Point, ByRef range As UIElementAdjustmentRangeParams)
        ' A fresh range allows no adjustment unless the point is on an edge that supports
        ' resizing.
        range = New UIElementAdjustmentRangeParams()

        ' Shrinking stops at a width of 20 pixels: for a card 150 wide, maxDeltaLeft is -130.
        If Me.SupportsLeftRightAdjustmentsFromPoint(point) Then

            ' Return a range that is a bit left of the left edge, but will not
            ' prevent the resize grip from being displayed anyway
            range.maxDeltaLeft = -(Me.Rect.Width - 20)

            Dim intersection As RowColRegionIntersectionUIElement = TryCast(Me.GetAncestor(GetType(RowColRegionIntersectionUIElement)), RowColRegionIntersectionUIElement)

            ' Limit the card to the right edge of the region intersection if there is one,
            ' otherwise to the right edge of the parent element.
            If intersection IsNot Nothing Then
                ' Growth is capped so that the card's right edge cannot pass the right edge of the
                ' region intersection.
                range.maxDeltaRight = intersection.Rect.Right - Me.Rect.Right
            Else
                range.maxDeltaRight = Me.Parent.Rect.Right - Me.Rect.Right
            End If


            ' set the leftRight bar to be at the right border
            range.leftRightAdjustmentBar.Height = Me.Parent.Rect.Height
            range.leftRightAdjustmentBar.Width = 0

            ' The bar is a zero-width vertical line at the card's right edge that spans the
            ' parent's height and starts one pixel below the parent's top.
            range.leftRightAdjustmentBar.Offset(Me.Rect.Right, Me.Parent.Rect.Top + 1)

        End If

    End Sub

    Protected Overrides Sub OnElementAdjustmentStart(ByVal isUpDownAdjustment As Boolean, ByVal initialUpDownAdjustmentPointInBottomBorder As Boolean, ByVal isLeftRightAdjustment As Boolean, ByVal initialLeftRightAdjustmentPointInRightBorder As Boolean)
        ' If the user is resizing, we need to exit edit mode so that the edit control doesn't interfere
        ' with drawing.
        If Me.Row.Band.Layout.ActiveCell IsNot Nothing Then
            Me.Row.Band.Layout.ActiveCell.ExitEditMode()
        End If
    End Sub

    ' This controls whether the right card border can be dragged to
    ' resize card. Used only when band.CardSettings.AllowSizing is true.
    Protected Overrides ReadOnly Property SupportsLeftRightAdjustmentsFromRightBorder() As Boolean
        Get
            ' Bands that use row layout never allow border resizing; otherwise resizing needs card
            ' view, AllowSizing set, and AutoFit off.
            If Me.Row IsNot Nothing AndAlso Me.Row.Band.UseRowLayoutResolved Then
                Return False
            End If
            If Me.Row.Band.CardView AndAlso Me.Row.Band.CardSettings.AllowSizing AndAlso Not Me.Row.Band.CardSettings.AutoFit Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ' This is an accessible element only when its region intersection is in the
    ' active row and column scroll regions.
    Public Overrides ReadOnly Property IsAccessibleElement() As Boolean
        Get
            Dim regionIntersection As RowColRegionIntersectionUIElement

            regionIntersection = TryCast(Me.GetAncestor(GetType(RowColRegionIntersectionUIElement)), RowColRegionIntersectionUIElement)

            If Not regionIntersection Is Nothing AndAlso _
               regionIntersection.RowScrollRegion Is Me.Row.Layout.ActiveRowScrollRegion AndAlso _
               regionIntersection.ColScrollRegion Is Me.Row.Layout.ActiveColScrollRegion Then
                Return True
            End If

            Return False
        End Get
    End Property


    Public Overrides ReadOnly Property AccessibilityInstance() As System.Windows.Forms.AccessibleObject
        Get
            ' Accessibility requests for this element are answered with the row's own accessible
            ' object.
            Return Me.Row.AccessibilityObject
        End Get
    End Property

End Class

#End If 'Not Infragistics_NoPublicSerialization
