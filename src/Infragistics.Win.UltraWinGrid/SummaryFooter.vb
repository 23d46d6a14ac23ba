' Builds the summary footer of a grid rows collection as a tree of UI elements. The footer element
' stacks an optional caption strip, a fixed-summary area and a free-form area from top to bottom
' inside its own inner rectangle. Each area cuts its height into per-line elements by asking the
' SummaryValuesCollection for line heights until one is zero or less. The line elements then place
' one SummaryValueUIElement per summary value: fixed lines align each value under its column, and
' free-form lines drop values into left, center or right thirds. The footer stores the rows
' collection as its primary context, and descendants reach the rows and the summary values through
' GetContext on their ancestors. Wherever adjacent borders can be merged, rectangles are pulled up
' or left by one border thickness, so that neighbours share a single border line.
#Region "Imports"
Imports System.Drawing
Imports Infragistics.Win
Imports Infragistics.Shared
Imports Infragistics.Win.Layout
#End Region

#Region "SummaryFooterUIElement Class"

''' <summary>
''' The SummaryFooterUIElement object is created as a child of the RowsCollection UIElement
''' object when it contains a SummaryValues object. It holds summary footer caption and summary
''' value row(s) heirarchy.
''' </summary>
Public Class SummaryFooterUIElement
    Inherits UIElement

#Region "Private Variables"

    ''' <summary>
    ''' Refreshed at the start of every PositionChildElements from the column scroll region. It is
    ''' read by ClipChildren and, through an ancestor lookup, by each FixedSummaryLineUIElement, so
    ''' those readers see the value from the footer's most recent layout pass.
    ''' </summary>
    Friend usingFixedHeaders As Boolean = False

#End Region

    ''' <summary>
    ''' A null rows collection is rejected here, so Rows and SummaryValues have an owner as soon as
    ''' construction finishes.
    ''' </summary>
    Public Sub New(ByVal parent As UIElement, ByVal rows As RowsCollection)
        MyBase.New(parent)
        If rows Is Nothing Then
            Throw New System.ArgumentNullException(Infragistics.Shared.SR.GetString("LE_ArgumentNullException_342"), Infragistics.Shared.SR.GetString("LE_ArgumentNullException_343"))
        End If

        Me.Initialize(rows)
    End Sub

    ''' <summary>
    ''' The rows collection becomes the primary context. Rows casts it back, and
    ''' ContinueDescendantSearch compares incoming contexts against it by identity. Because it is
    ''' Friend, a reused footer can be re-pointed at another rows collection.
    ''' </summary>
    Friend Sub Initialize(ByVal ownerRows As RowsCollection)
        Me.PrimaryContext = ownerRows
    End Sub

#Region "InternalProperties"

#Region "Rows"

    ''' <summary>
    ''' CType expects PrimaryContext to be a RowsCollection or Nothing; any other object type would
    ''' make this cast throw.
    ''' </summary>
    Friend ReadOnly Property Rows() As Infragistics.Win.UltraWinGrid.RowsCollection
        Get
            Return CType(Me.PrimaryContext, RowsCollection)
        End Get
    End Property

#End Region ' Rows

#Region "SummaryValues"

    ''' <summary>
    ''' Returns Nothing when there is no owning rows collection. For that reason InitAppearance
    ''' checks the result before using it.
    ''' </summary>
    Friend ReadOnly Property SummaryValues() As Infragistics.Win.UltraWinGrid.SummaryValuesCollection
        Get
            Dim ownerRows As Infragistics.Win.UltraWinGrid.RowsCollection = _
                Me.Rows
            If Nothing Is ownerRows Then
                Return Nothing
            End If
            Return ownerRows.SummaryValues
        End Get
    End Property

#End Region ' SummaryValues

#End Region ' InternalProperties

#Region "GetContext"

    ''' <summary>
    ''' Requests for a SummaryValuesCollection are answered from the owning rows, so a caption, area
    ''' or line element asking for that type with checkParentElementContexts set gets this footer's
    ''' collection. Every other type falls through to the base implementation unchanged.
    ''' </summary>
    Public Overrides Function GetContext(ByVal type As System.Type, ByVal checkParentElementContexts As Boolean) As Object
        ' Implemented support for tracking down fixed and non-fixed summary row areas.
        '
        If GetType(Infragistics.Win.UltraWinGrid.SummaryValuesCollection) Is type Then
            Dim ownerRows As Infragistics.Win.UltraWinGrid.RowsCollection = Me.Rows
            If Nothing Is ownerRows Then
                Return Nothing
            End If

            Return ownerRows.SummaryValues
        End If

        Return MyBase.GetContext(type, checkParentElementContexts)
    End Function

#End Region ' GetContext

#Region "ContinueDescendantSearch"

    ''' <summary>
    ''' Prunes element searches beneath this footer. A row or a cell context stops the search,
    ''' because neither lives under a summary footer. A SummaryValuesCollection or a rows collection
    ''' that is not this footer's own also stops it. A null context array, or entries that are all
    ''' null, lets the search continue.
    ''' </summary>
    Protected Overrides Function ContinueDescendantSearch(ByVal type As System.Type, ByVal contexts() As Object) As Boolean
        If Not contexts Is Nothing Then
            Dim thisContext As System.Type = Nothing
            Dim c As Object = Me.PrimaryContext
            ' When there is no primary context, thisContext stays Nothing and never equals a real
            ' context's type, so the rows-identity check below is effectively skipped.
            thisContext = If(Nothing Is c, Nothing, c.GetType())

            For j As Integer = 0 To contexts.Length - 1
                Dim context As Object = contexts(j)

                If Not context Is Nothing Then

                    If TypeOf context Is UltraGridRow OrElse TypeOf context Is UltraGridCell Then
                        Return False
                    End If

                    Dim contextType As System.Type = context.GetType()

                    ' An exact type match is used here, so an object of a type derived from
                    ' SummaryValuesCollection would not be tested by this check.
                    If GetType(SummaryValuesCollection) Is contextType Then
                        If Not context Is Me.SummaryValues Then
                            Return False
                        End If
                    End If

                    If thisContext Is contextType Then
                        If Not context Is c Then
                            Return False
                        End If
                    End If
                End If
            Next
        End If
        Return True
    End Function

#End Region ' ContinueDescendantSearch

#Region "InitAppearance"

    ''' <summary>
    ''' The footer's appearance is resolved by the summary values collection. With no collection,
    ''' the appearance data is left untouched.
    ''' </summary>
    Protected Overrides Sub InitAppearance(ByRef appearance As Infragistics.Win.AppearanceData, ByRef requestedProps As Infragistics.Win.AppearancePropFlags)
        Dim values As Infragistics.Win.UltraWinGrid.SummaryValuesCollection = Me.SummaryValues
        If Not Nothing Is values Then
            values.ResolveSummaryFooterAppearance(appearance, requestedProps)
        End If
    End Sub

#End Region ' InitAppearance

#Region "BorderStyle"

    ''' <summary>
    ''' This is the same resolved style that PositionChildElements tests with
    ''' CanMergeAdjacentBorders before it overlaps the caption and value areas onto the footer's
    ''' border.
    ''' </summary>
    Public Overloads Overrides ReadOnly Property BorderStyle() As Infragistics.Win.UIElementBorderStyle
        Get
            Return Me.Rows.Band.BorderStyleSummaryFooterResolved
        End Get
    End Property

#End Region ' BorderStyle

#Region "ClipChildren"

    ''' <summary>
    ''' Clipping is forced on only while fixed headers are in use. In that mode, fixed-line value
    ''' elements are positioned from header coordinates and can extend past this element's bounds.
    ''' </summary>
    Protected Overrides ReadOnly Property ClipChildren() As Boolean
        Get
            If Me.usingFixedHeaders Then
                Return True
            End If

            Return MyBase.ClipChildren
        End Get
    End Property

#End Region ' ClipChildren

#Region "PositionChildElements"

    ''' <summary>
    ''' Lays out up to three children in order: caption, then the fixed area, then the free-form
    ''' area. Each child takes its slice off the top of remainingRect, whose bottom stays fixed
    ''' while its top moves down.
    ''' </summary>
    Protected Overrides Sub PositionChildElements()
        Dim csr As ColScrollRegion = CType(Me.GetContext(GetType(ColScrollRegion), True), ColScrollRegion)
        ' This is evaluated before any early return, so the fixed-header flag is current even when
        ' no children end up being created.
        Me.usingFixedHeaders = Not csr Is Nothing AndAlso Not Me.Rows Is Nothing AndAlso Me.Rows.Band.UseFixedHeadersResolved(csr)

        ' The previous children are set aside as a pool. ExtractExistingElement takes reusable
        ' instances of each type from this pool, and whatever is left is cleared at the end.
        Dim elements As UIElementsCollection = Me.childElementsCollection
        Me.childElementsCollection = Nothing

        ' Implemented PositionChildElements instead of using CreateElements so we can create
        ' the non-fixed value area elements and the fixed value area elements. Also implemented
        ' a SummaryFooterCaptionUIElement which gets displayed above the 
        ' fixed and non-fixed value areas.
        '
        Dim ownerRows As Infragistics.Win.UltraWinGrid.RowsCollection = Me.Rows
        ' A missing rows collection, a band without summaries, or a missing values collection all
        ' leave the footer with no children.
        If Nothing Is ownerRows Then
            Return
        End If

        Dim band As Infragistics.Win.UltraWinGrid.UltraGridBand = ownerRows.Band
        If Not band.HasSummaries Then
            Return
        End If

        Dim values As Infragistics.Win.UltraWinGrid.SummaryValuesCollection = ownerRows.SummaryValues
        If Nothing Is values Then
            Return
        End If

        Dim summaries As SummarySettingsCollection = band.Summaries

        ' Create the summary footer caption element if the caption is
        ' visible.
        '
        Dim isCaptionVisible As Boolean = band.SummaryFooterCaptionVisibleResolved

        Dim hasFixedSummaries As Boolean = summaries.HasFixedSummaries
        Dim hasFreeFormSummaries As Boolean = summaries.HasFreeFormSummaries
        ' remainingRect starts as the area inside the footer's borders and shrinks from the top as
        ' each child is placed.
        Dim remainingRect As Rectangle = Me.RectInsideBorders
        If isCaptionVisible Then
            Dim captionHeight As Integer = values.GetCaptionAreaHeight()
            Dim summarySR As SummaryFooterCaptionUIElement = CType(Infragistics.Win.UIElement.ExtractExistingElement(elements, GetType(SummaryFooterCaptionUIElement), True), SummaryFooterCaptionUIElement)
            ' The existing caption element is reused when the pool holds one; otherwise a new one
            ' is created.
            If summarySR Is Nothing Then summarySR = New SummaryFooterCaptionUIElement(Me)

            Dim rect As Rectangle = remainingRect
            rect.Height = captionHeight

            ' If borders can be merged then adjust the rect to accomodate the
            ' border.
            '
            If band.Layout.CanMergeAdjacentBorders(band.BorderStyleSummaryFooterResolved) AndAlso band.Layout.CanMergeAdjacentBorders(band.BorderStyleSummaryFooterCaptionResolved) Then
                Dim borderThickness As Integer = band.Layout.GetBorderThickness(band.BorderStyleSummaryFooterResolved)

                remainingRect.Y -= borderThickness
                remainingRect.Height += borderThickness

                captionHeight += borderThickness

                ' If there will be no fixed value area and free-form value
                ' area then add another border to the calculated summary 
                ' footer area height.
                '
                If Not hasFixedSummaries AndAlso Not hasFreeFormSummaries Then
                    captionHeight += borderThickness
                End If

                rect.Y = remainingRect.Y
                rect.Height = captionHeight

                ' Allow for room for the merged borders on the left and right sides.
                '
                rect.X -= borderThickness
                rect.Width += 2 * borderThickness
            End If

            ' The area below the caption keeps the original bottom: with a caption bottom of 30
            ' and a bottom of 70, remainingRect becomes Y=30 H=40.
            remainingRect.Height = remainingRect.Bottom - rect.Bottom
            remainingRect.Y = rect.Bottom

            summarySR.Rect = rect
            Me.ChildElements.Add(summarySR)
        End If

        ' Make allowances to be able to render the common border with
        ' summary value elements. Only do so if borders can be merged.
        '
        If band.Layout.CanMergeAdjacentBorders(band.BorderStyleSummaryFooterResolved,
                                               band.BorderStyleSummaryValueResolved) Then
            Dim borderThickness1 As Integer = band.Layout.GetBorderThickness(band.BorderStyleSummaryValueResolved)

            remainingRect.X -= borderThickness1
            remainingRect.Width += 2 * borderThickness1

            If Not isCaptionVisible Then
                remainingRect.Y -= borderThickness1
                remainingRect.Height += borderThickness1
            End If

            remainingRect.Height += borderThickness1
        End If

        ' The first value line moves up one thickness so that its top border shares the caption's
        ' bottom border line.
        If isCaptionVisible AndAlso band.Layout.CanMergeAdjacentBorders(band.BorderStyleSummaryFooterCaptionResolved, band.BorderStyleSummaryValueResolved) Then
            Dim borderThickness As Integer = band.Layout.GetBorderThickness(band.BorderStyleSummaryValueResolved)

            remainingRect.Y -= borderThickness
            remainingRect.Height += borderThickness
        End If

        ' Position the fixed value elements.
        '
        If hasFixedSummaries Then
            ' The fixed area's preferred height comes from the values collection. When no
            ' free-form area follows, the fixed area takes all remaining height instead, so no gap
            ' is left at the bottom.
            Dim fixedHeight As Integer = values.GetFixedFooterAreaHeight()

            ' If there will be no free-form value elements then the fixed value area
            ' takes up the remaining height.
            '
            If Not hasFreeFormSummaries Then fixedHeight = remainingRect.Height

            Dim fixedSA As FixedSummaryAreaUIElement = CType(Infragistics.Win.UIElement.ExtractExistingElement(elements, GetType(FixedSummaryAreaUIElement), True), FixedSummaryAreaUIElement)
            If fixedSA Is Nothing Then fixedSA = New FixedSummaryAreaUIElement(Me)

            Dim rect As Rectangle = remainingRect
            rect.Height = fixedHeight

            ' This carves the fixed area off the top of remainingRect; the free-form area gets
            ' what lies below it.
            remainingRect.Height = remainingRect.Bottom - rect.Bottom
            remainingRect.Y = rect.Bottom

            fixedSA.Rect = rect
            Me.ChildElements.Add(fixedSA)
        End If

        ' Create the free-form summaries area element if needed.
        '
        If hasFreeFormSummaries Then
            Dim freeFormSA As FreeFormSummaryAreaUIElement = CType(Infragistics.Win.UIElement.ExtractExistingElement(elements, GetType(FreeFormSummaryAreaUIElement), True), FreeFormSummaryAreaUIElement)
            If freeFormSA Is Nothing Then freeFormSA = New FreeFormSummaryAreaUIElement(Me)

            ' If both free-form and fixed value area elements exist then overlap the
            ' top common border with summary value area borders.
            '
            If hasFixedSummaries AndAlso band.Layout.CanMergeAdjacentBorders(band.BorderStyleSummaryValueResolved) Then
                Dim borderThickness As Integer = band.Layout.GetBorderThickness(band.BorderStyleSummaryValueResolved)

                remainingRect.Y -= borderThickness
                remainingRect.Height += borderThickness
            End If

            ' The free-form area always takes the full remainder, down to the bottom edge worked
            ' out above.
            freeFormSA.Rect = remainingRect
            Me.ChildElements.Add(freeFormSA)
        End If

        ' Any pooled elements that were not reused are dropped. The DirectCast requires the
        ' collection to be an ArrayList at run time.
        If elements IsNot Nothing Then DirectCast(elements, ArrayList).Clear()

    End Sub

#End Region ' PositionChildElements

End Class

#End Region ' SummaryFooterUIElement Class

#Region "FixedSummaryAreaUIElement Class"

''' <summary>
''' The FixedSummaryAreaUIElement object is created as a child of the SummaryFooterUIElement
''' object when the band has fixed summaries. It holds the FixedSummaryLineUIElement
''' object(s), one for each line of fixed summary values.
''' </summary>
Public Class FixedSummaryAreaUIElement
    Inherits UIElement

    ''' <summary>
    ''' This element holds no context of its own; its rows and values are found through its
    ''' ancestors.
    ''' </summary>
    Friend Sub New(ByVal parent As UIElement)
        MyBase.New(parent)
    End Sub

    ''' <summary>
    ''' The lookup walks up the parent chain, so the element must sit under an element that supplies
    ''' a RowsCollection context.
    ''' </summary>
    Private ReadOnly Property Rows() As Infragistics.Win.UltraWinGrid.RowsCollection
        Get
            Return CType(Me.GetContext(GetType(Infragistics.Win.UltraWinGrid.RowsCollection), True), Infragistics.Win.UltraWinGrid.RowsCollection)
        End Get
    End Property

    ''' <summary>
    ''' This type is answered by SummaryFooterUIElement.GetContext when the footer is an ancestor.
    ''' </summary>
    Friend ReadOnly Property SummaryValues() As Infragistics.Win.UltraWinGrid.SummaryValuesCollection
        Get
            Return CType(Me.GetContext(GetType(Infragistics.Win.UltraWinGrid.SummaryValuesCollection), True), Infragistics.Win.UltraWinGrid.SummaryValuesCollection)
        End Get
    End Property

#Region "InitAppearance"

    ''' <summary>
    ''' Deliberately sets no appearance properties, so this area contributes nothing of its own to
    ''' appearance resolution.
    ''' </summary>
    Protected Overrides Sub InitAppearance(ByRef appearance As Infragistics.Win.AppearanceData, ByRef requestedProps As Infragistics.Win.AppearancePropFlags)
        ' empty
    End Sub

#End Region ' InitAppearance

#Region "BorderStyle"

    Public Overloads Overrides ReadOnly Property BorderStyle() As Infragistics.Win.UIElementBorderStyle
        Get
            ' Return a none border style - summary footer uielement will do the actual
            ' rendering of the border.
            '
            Return Infragistics.Win.UIElementBorderStyle.None
        End Get
    End Property

#End Region ' BorderStyle

#Region "DrawBackColor"

    ''' <summary>
    ''' Skipping the background lets the footer's background show through the area.
    ''' </summary>
    Protected Overrides Sub DrawBackColor(ByRef drawParams As Infragistics.Win.UIElementDrawParams)
        ' Do nothing
    End Sub

#End Region ' DrawBackColor

#Region "PositionChildElements"

    ''' <summary>
    ''' Creates one FixedSummaryLineUIElement per fixed line level, stacked top to bottom, with the
    ''' last line stretched to the area's bottom.
    ''' </summary>
    Protected Overrides Sub PositionChildElements()
        Dim elements As UIElementsCollection = Me.childElementsCollection
        Me.childElementsCollection = Nothing

        Dim ownerRows As Infragistics.Win.UltraWinGrid.RowsCollection = Me.Rows
        If Nothing Is ownerRows Then
            Return
        End If

        Dim band As Infragistics.Win.UltraWinGrid.UltraGridBand = ownerRows.Band
        If Not band.HasSummaries Then
            Return
        End If

        Dim summaries As SummarySettingsCollection = band.Summaries

        Dim values As Infragistics.Win.UltraWinGrid.SummaryValuesCollection = ownerRows.SummaryValues
        If Nothing Is values Then
            Return
        End If

        Dim isCaptionVisible As Boolean = band.SummaryFooterCaptionVisibleResolved
        Dim hasFreeFormSummaries As Boolean = summaries.HasFreeFormSummaries

        Dim remainingRect As Rectangle = Me.RectInsideBorders

        ' Line levels are zero-based. The loop stops at the first level whose height is zero or
        ' less, so any later levels are never laid out; when level 0 has no height, no lines are
        ' created at all.
        Dim fixedAreaLine As Integer = 0

        Do While True
            Dim height As Integer = values.GetFixedSummaryLineHeight(fixedAreaLine)
            If height <= 0 Then Exit Do

            ' Create FixedSummaryLineUIElement object.
            '
            Dim fixedLineElem As FixedSummaryLineUIElement = CType(Infragistics.Win.UIElement.ExtractExistingElement(elements, GetType(FixedSummaryLineUIElement), True), FixedSummaryLineUIElement)
            If fixedLineElem Is Nothing Then
                fixedLineElem = New FixedSummaryLineUIElement(Me, fixedAreaLine)
            Else
                fixedLineElem.Initialize(fixedAreaLine)
            End If

            Dim rc As Rectangle = remainingRect
            rc.Height = height

            Dim isFirstLine As Boolean = 0 = fixedAreaLine
            ' Every line after the first moves up one border thickness so that it shares a border
            ' with the line above, when the value border style can merge.
            If Not isFirstLine AndAlso band.Layout.CanMergeAdjacentBorders(band.BorderStyleSummaryValueResolved) Then
                Dim borderThickness As Integer = band.Layout.GetBorderThickness(band.BorderStyleSummaryValueResolved)

                rc.Y -= borderThickness
                rc.Height += borderThickness
            End If

            Dim isLastLine As Boolean = values.GetFixedSummaryLineHeight(fixedAreaLine + 1) <= 0
            If isLastLine Then rc.Height = remainingRect.Bottom - rc.Top

            ' remainingRect keeps its bottom while its top moves to the bottom of the line just
            ' placed.
            remainingRect.Height = remainingRect.Bottom - rc.Bottom
            remainingRect.Y = rc.Bottom
            fixedLineElem.Rect = rc

            Me.ChildElements.Add(fixedLineElem)

            fixedAreaLine += 1
        Loop

        ' Line elements left in the pool, for levels that no longer exist, are discarded.
        If elements IsNot Nothing Then DirectCast(elements, ArrayList).Clear()

    End Sub

#End Region ' PositionChildElements

End Class

#End Region ' FixedSummaryAreaUIElement Class

#Region "FreeFormSummaryAreaUIElement Class"

''' <summary>
''' The FreeFormSummaryAreaUIElement object is created as a child of the SummaryFooterUIElement
''' object when the band has free-form summaries. It holds the FreeFormSummaryLineUIElement
''' object(s), one for each line of free-form summary values.
''' </summary>
Public Class FreeFormSummaryAreaUIElement
    Inherits UIElement

    ''' <summary>
    ''' Like the fixed area, this element has no context of its own and depends on its ancestors for
    ''' rows and values.
    ''' </summary>
    Friend Sub New(ByVal parent As UIElement)
        MyBase.New(parent)
    End Sub

    Private ReadOnly Property Rows() As Infragistics.Win.UltraWinGrid.RowsCollection
        Get
            Return CType(Me.GetContext(GetType(Infragistics.Win.UltraWinGrid.RowsCollection), True), Infragistics.Win.UltraWinGrid.RowsCollection)
        End Get
    End Property

    Friend ReadOnly Property SummaryValues() As Infragistics.Win.UltraWinGrid.SummaryValuesCollection
        Get
            Return CType(Me.GetContext(GetType(Infragistics.Win.UltraWinGrid.SummaryValuesCollection), True), Infragistics.Win.UltraWinGrid.SummaryValuesCollection)
        End Get
    End Property

#Region "InitAppearance"

    ''' <summary>
    ''' Sets no appearance properties of its own.
    ''' </summary>
    Protected Overrides Sub InitAppearance(ByRef appearance As Infragistics.Win.AppearanceData, ByRef requestedProps As Infragistics.Win.AppearancePropFlags)
        ' empty
    End Sub

#End Region ' InitAppearance

#Region "BorderStyle"

    Public Overloads Overrides ReadOnly Property BorderStyle() As Infragistics.Win.UIElementBorderStyle
        Get
            ' Return a none border style - summary footer uielement will do the actual
            ' rendering of the border.
            '
            Return Infragistics.Win.UIElementBorderStyle.None
        End Get
    End Property

#End Region ' BorderStyle

#Region "DrawBackColor"

    ''' <summary>
    ''' Skipping the background lets the footer's background show through.
    ''' </summary>
    Protected Overrides Sub DrawBackColor(ByRef drawParams As Infragistics.Win.UIElementDrawParams)
        ' Do nothing
    End Sub

#End Region ' DrawBackColor

#Region "PositionChildElements"

    ''' <summary>
    ''' Follows the same line-stacking steps as the fixed area but uses the free-form line heights,
    ''' so the same rules apply: contiguous levels from zero, border-sharing offsets after the first
    ''' line, and the last line stretched to the bottom.
    ''' </summary>
    Protected Overrides Sub PositionChildElements()
        Dim elements As UIElementsCollection = Me.childElementsCollection
        Me.childElementsCollection = Nothing

        Dim ownerRows As Infragistics.Win.UltraWinGrid.RowsCollection = Me.Rows
        If Nothing Is ownerRows Then
            Return
        End If

        Dim band As Infragistics.Win.UltraWinGrid.UltraGridBand = ownerRows.Band
        If Not band.HasSummaries Then
            Return
        End If

        Dim summaries As SummarySettingsCollection = band.Summaries

        Dim values As Infragistics.Win.UltraWinGrid.SummaryValuesCollection = ownerRows.SummaryValues
        If Nothing Is values Then
            Return
        End If

        Dim isCaptionVisible As Boolean = band.SummaryFooterCaptionVisibleResolved
        Dim hasFixedSummaries As Boolean = summaries.HasFixedSummaries

        Dim remainingRect As Rectangle = Me.RectInsideBorders

        Dim freeFormAreaLine As Integer = 0

        Do While True
            ' A height of zero or less ends the loop; an empty first level produces no free-form
            ' lines.
            Dim height As Integer = values.GetFreeFormSummaryLineHeight(freeFormAreaLine)
            If height <= 0 Then Exit Do

            ' Create FreeFormSummaryLineUIElement object.
            '
            Dim freeFormLineElem As FreeFormSummaryLineUIElement = CType(Infragistics.Win.UIElement.ExtractExistingElement(elements, GetType(FreeFormSummaryLineUIElement), True), FreeFormSummaryLineUIElement)
            If freeFormLineElem Is Nothing Then
                freeFormLineElem = New FreeFormSummaryLineUIElement(Me, freeFormAreaLine)
            Else
                freeFormLineElem.Initialize(freeFormAreaLine)
            End If

            Dim rc As Rectangle = remainingRect
            rc.Height = height

            Dim isFirstLine As Boolean = 0 = freeFormAreaLine
            ' Lines after the first overlap the previous line's bottom border by one thickness.
            If Not isFirstLine AndAlso band.Layout.CanMergeAdjacentBorders(band.BorderStyleSummaryValueResolved) Then
                Dim borderThickness As Integer = band.Layout.GetBorderThickness(band.BorderStyleSummaryValueResolved)

                rc.Y -= borderThickness
                rc.Height += borderThickness
            End If

            ' Looks ahead one level to find the last line, which then absorbs any height left over
            ' in the area.
            Dim isLastLine As Boolean = values.GetFreeFormSummaryLineHeight(freeFormAreaLine + 1) <= 0
            If isLastLine Then rc.Height = remainingRect.Bottom - rc.Top

            remainingRect.Height = remainingRect.Bottom - rc.Bottom
            remainingRect.Y = rc.Bottom

            freeFormLineElem.Rect = rc
            Me.ChildElements.Add(freeFormLineElem)

            freeFormAreaLine += 1
        Loop

        ' Unused pooled free-form line elements are discarded here.
        If elements IsNot Nothing Then DirectCast(elements, ArrayList).Clear()

    End Sub

#End Region ' PositionChildElements

End Class

#End Region ' FreeFormSummaryAreaUIElement Class

#Region "FreeFormSummaryLineUIElement Class"

''' <summary>
''' Shows the free-form summaries of one level on a single line. Each value goes into the left,
''' center or right third of the line according to its SummaryPosition.
''' </summary>
Public Class FreeFormSummaryLineUIElement
    Inherits UIElement

    ''' <summary>
    ''' The level is validated and stored through Initialize, which the parent area also calls
    ''' directly when it reuses this element.
    ''' </summary>
    Friend Sub New(ByVal parent As UIElement, ByVal level As Integer)
        MyBase.New(parent)

        Me.Initialize(level)
    End Sub

    Friend Sub Initialize(ByVal level As Integer)
        ' Negative levels are rejected, so after construction level is always zero or greater,
        ' never its -1 default.
        If level < 0 Then
            Throw New System.ArgumentOutOfRangeException(Infragistics.Shared.SR.GetString("LE_ArgumentOutOfRangeException_148"), level, Infragistics.Shared.SR.GetString("LE_ArgumentOutOfRangeException_344"))
        End If
        Me.level = level
    End Sub

    ''' <summary>
    ''' Resolved through ancestor contexts; when it is not found, PositionChildElements creates no
    ''' children.
    ''' </summary>
    Private ReadOnly Property Rows() As Infragistics.Win.UltraWinGrid.RowsCollection
        Get
            Return CType(Me.GetContext(GetType(Infragistics.Win.UltraWinGrid.RowsCollection), True), Infragistics.Win.UltraWinGrid.RowsCollection)
        End Get
    End Property

#Region "InitAppearance"

    ''' <summary>
    ''' Sets no appearance properties of its own.
    ''' </summary>
    Protected Overrides Sub InitAppearance(ByRef appearance As Infragistics.Win.AppearanceData, ByRef requestedProps As Infragistics.Win.AppearancePropFlags)
        ' empty
    End Sub

#End Region ' InitAppearance

#Region "BorderStyle"

    Public Overloads Overrides ReadOnly Property BorderStyle() As Infragistics.Win.UIElementBorderStyle
        Get
            ' Return a none border style - summary footer uielement will do the actual
            ' rendering of the border.
            '
            Return Infragistics.Win.UIElementBorderStyle.None
        End Get
    End Property

#End Region ' BorderStyle

#Region "DrawBackColor"

    ''' <summary>
    ''' Leaves the background undrawn so the footer's background shows through.
    ''' </summary>
    Protected Overrides Sub DrawBackColor(ByRef drawParams As Infragistics.Win.UIElementDrawParams)
        ' empty
    End Sub

#End Region ' DrawBackColor

#Region "PositionChildElements"

    ''' <summary>
    ''' Builds one SummaryValueUIElement for each free-form summary of this level that has a value
    ''' and a Left, Center or Right position.
    ''' </summary>
    Protected Overrides Sub PositionChildElements()

        Dim elements As UIElementsCollection = Me.childElementsCollection
        Me.childElementsCollection = Nothing

        Dim ownerRows As Infragistics.Win.UltraWinGrid.RowsCollection = Me.Rows
        If Nothing Is ownerRows Then
            Return
        End If

        Dim band As Infragistics.Win.UltraWinGrid.UltraGridBand = ownerRows.Band
        If Not band.HasSummaries Then
            Return
        End If

        Dim values As Infragistics.Win.UltraWinGrid.SummaryValuesCollection = ownerRows.SummaryValues
        If Nothing Is values Then
            Return
        End If

        ' Get the free-form summaries on this line.
        Dim summaries As SummarySettingsCollection = band.Summaries
        Dim list As New ArrayList
        ' Fills the list with the summaries assigned to this element's level.
        summaries.GetFreeFormSummariesForLevel(Me.level, list)

        Dim remainingRect As Rectangle = Me.RectInsideBorders

        ' The merge test and border thickness are worked out once, because every positioned value
        ' uses the same value border style.
        Dim layoutOK As Boolean = band.Layout.CanMergeAdjacentBorders(band.BorderStyleSummaryValueResolved)
        Dim borderThickness As Integer = band.Layout.GetBorderThickness(band.BorderStyleSummaryValueResolved)
        Dim i As Integer
        For i = 0 To list.Count - 1

            ' Entries that are not SummarySettings are skipped by the Nothing check below.
            Dim settings As SummarySettings = TryCast(list(i), SummarySettings)

            If settings IsNot Nothing Then
                ' Settings without a computed value produce no element.
                Dim value As SummaryValue = values.GetSummaryValueFor(settings)

                If value IsNot Nothing Then
                    Dim posRect As Rectangle = remainingRect

                    ' clip the rect based on the position
                    posRect.Width = remainingRect.Width \ 3
                    ' The line is split into thirds using integer division. For example, width 100
                    ' gives a third of 33 with remainder 1, so Left covers X 0–33, Center starts
                    ' at 33 and Right starts at 66.
                    Dim remainder As Integer = remainingRect.Width Mod 3

                    Select Case settings.SummaryPosition
                        Case Infragistics.Win.UltraWinGrid.SummaryPosition.Center
                            posRect.X += posRect.Width

                            ' When the borders are merged, the border should still be
                            ' included in the cell.
                            If layoutOK Then
                                ' Center moves left and widens by one thickness, so its left
                                ' border overlays the left third's right border. With thickness 1
                                ' it becomes X=32 W=34.
                                posRect.X -= borderThickness
                                posRect.Width += borderThickness
                            End If

                        Case Infragistics.Win.UltraWinGrid.SummaryPosition.Right
                            posRect.X += 2 * posRect.Width

                            ' For the right most rect, add all the extra pixels. 
                            ' [Pixels which are lost when dividing the rect by 3]
                            '
                            posRect.Width += remainder

                            ' When the borders are merged, the border should still be
                            ' included in the cell.
                            If layoutOK Then
                                posRect.X -= borderThickness
                                posRect.Width += borderThickness
                            End If

                        ' Left keeps the initial rectangle: the line's left edge, one third of its
                        ' width.
                        Case Infragistics.Win.UltraWinGrid.SummaryPosition.Left

                        ' Any other position value is skipped, and no element is created for it.
                        Case Else
                            Continue For

                    End Select

                    ' Value elements are reused from the pool in the order they are extracted, and
                    ' Initialize binds each one to the current value.
                    Dim elem As SummaryValueUIElement = CType(Infragistics.Win.UIElement.ExtractExistingElement(elements, GetType(SummaryValueUIElement), True), SummaryValueUIElement)

                    If elem Is Nothing Then
                        elem = New SummaryValueUIElement(Me, value)
                    Else
                        elem.Initialize(value)
                    End If

                    elem.Rect = posRect
                    Me.ChildElements.Add(elem)

                End If

            End If
        Next i

        ' Value elements left in the pool are cleared here.
        If elements IsNot Nothing Then DirectCast(elements, ArrayList).Clear()

    End Sub

#End Region ' PositionChildElements

#Region "Private Variables"

    ''' <summary>
    ''' Stays -1 only until Initialize runs, which the constructor always does.
    ''' </summary>
    Private level As Integer = -1

#End Region ' Private Variables

End Class

#End Region ' FreeFormSummaryLineUIElement Class

#Region "FixedSummaryLineUIElement Class"

''' <summary>
''' Shows the fixed summaries of one level on a single line, each aligned horizontally with its
''' resolved column. In row-layout mode the band's summary layout manager positions the values
''' instead. With fixed headers, values are clipped to the scrollable part and a separator marks the
''' boundary.
''' </summary>
Public Class FixedSummaryLineUIElement
    Inherits UIElement

    Friend Sub New(ByVal parent As UIElement, ByVal level As Integer)
        MyBase.New(parent)

        Me.Initialize(level)
    End Sub

    ''' <summary>
    ''' Negative levels throw, so the stored level is always valid for GetFixedSummariesForLevel.
    ''' </summary>
    Friend Sub Initialize(ByVal level As Integer)
        If level < 0 Then
            Throw New System.ArgumentOutOfRangeException(Infragistics.Shared.SR.GetString("LE_ArgumentOutOfRangeException_148"), level, Infragistics.Shared.SR.GetString("LE_ArgumentOutOfRangeException_344"))
        End If
        Me.level = level
    End Sub

    ''' <summary>
    ''' Resolved through ancestors; when it is Nothing, no value elements are created.
    ''' </summary>
    Private ReadOnly Property Rows() As Infragistics.Win.UltraWinGrid.RowsCollection
        Get
            Return CType(Me.GetContext(GetType(Infragistics.Win.UltraWinGrid.RowsCollection), True), Infragistics.Win.UltraWinGrid.RowsCollection)
        End Get
    End Property

    ''' <summary>
    ''' Returns False when no SummaryFooterUIElement is found above this line's parent. Otherwise it
    ''' mirrors the footer's flag from the footer's latest layout pass.
    ''' </summary>
    Private ReadOnly Property UsingFixedHeaders() As Boolean
        Get
            ' Check whether the summary footer is using fixed headers.
            '
            Dim sfuie As SummaryFooterUIElement = CType(Me.Parent.GetAncestor(GetType(SummaryFooterUIElement)), SummaryFooterUIElement)
            Return Not Nothing Is sfuie AndAlso sfuie.usingFixedHeaders
        End Get
    End Property

    ''' <summary>
    ''' Returns the horizontal span of the column's header through x and width, both -1 by default.
    ''' For a column in a group, x is the group header's on-screen outside origin plus the column's
    ''' header rect X plus its RelativeOrigin; for example 120 + 10 + 5 gives 135. Otherwise the
    ''' column header's own dimensions are written straight into x and width.
    ''' </summary>
    Friend Sub GetSummaryLocation(ByVal column As UltraGridColumn, ByRef x As Integer, ByRef width As Integer)
        ' Get the col scroll region of this element.
        '
        Dim context As Object = Me.GetContext(GetType(ColScrollRegion), True)

        Dim scrollRegion As Infragistics.Win.UltraWinGrid.ColScrollRegion = CType(context, Infragistics.Win.UltraWinGrid.ColScrollRegion)

        x = -1
        width = -1

        If Not column.Group Is Nothing AndAlso Not column.Group.Header Is Nothing Then
            Dim header As HeaderBase = column.Group.Header

            Dim scrollElemWidth As Integer = 0
            Dim indentation As Integer = 0

            ' Only the origin output, which arrives in indentation, is used; it anchors the
            ' column's position inside the group.
            header.GetDimensions(PositionDimensions.Outside, DimOriginBase.OnScreen, indentation, scrollElemWidth, scrollRegion)

            Dim visibleOrigin As Integer = header.GetOnScreenOrigin(scrollRegion, True)

            Dim headerRect As Rectangle = New Rectangle(0, 0, 0, 0)
            Dim origin As Rectangle = New Rectangle(0, 0, 0, 0)

            ' Retrieve the column's header metrics.
            '
            column.CalculateHeaderRect(headerRect, origin)

            ' The column's width is taken from its header rect, not from the group's width.
            x = indentation + headerRect.X + column.RelativeOrigin
            width = headerRect.Width
        Else
            column.Header.GetDimensions(PositionDimensions.Outside, DimOriginBase.OnScreen, x, width, scrollRegion)
        End If
    End Sub

    ''' <summary>
    ''' Takes a SummaryValueUIElement from the pool, or creates one, and binds it to the given
    ''' value. Because Initialize rejects Nothing, the value must not be null.
    ''' </summary>
    Friend Function InternalGetSummaryValueUIElement(ByVal oldElements As UIElementsCollection, ByVal value As SummaryValue) As SummaryValueUIElement
        Dim elem As SummaryValueUIElement = CType(Infragistics.Win.UIElement.ExtractExistingElement(oldElements, GetType(SummaryValueUIElement), True), SummaryValueUIElement)
        If elem Is Nothing Then
            elem = New SummaryValueUIElement(Me, value)
        Else
            elem.Initialize(value)
        End If

        Return elem
    End Function

#Region "InitAppearance"

    ''' <summary>
    ''' Sets no appearance properties of its own.
    ''' </summary>
    Protected Overrides Sub InitAppearance(ByRef appearance As Infragistics.Win.AppearanceData, ByRef requestedProps As Infragistics.Win.AppearancePropFlags)
        ' empty
    End Sub

#End Region ' InitAppearance

#Region "BorderStyle"

    Public Overloads Overrides ReadOnly Property BorderStyle() As Infragistics.Win.UIElementBorderStyle
        Get
            ' Return a none border style - summary footer uielement will do the actual
            ' rendering of the border.
            '
            Return Infragistics.Win.UIElementBorderStyle.None
        End Get
    End Property

#End Region ' BorderStyle

#Region "DrawBackColor"

    ''' <summary>
    ''' Leaves the background undrawn so the footer's background shows through.
    ''' </summary>
    Protected Overrides Sub DrawBackColor(ByRef drawParams As Infragistics.Win.UIElementDrawParams)
        ' empty
    End Sub

#End Region ' DrawBackColor

#Region "PositionChildElements"

    ''' <summary>
    ''' Positions the value elements of this level. The summary layout manager does this in
    ''' row-layout mode; otherwise each value is aligned to its column header.
    ''' </summary>
    Protected Overrides Sub PositionChildElements()
        Dim elements As UIElementsCollection = Me.childElementsCollection
        Me.childElementsCollection = Nothing

        Dim ownerRows As Infragistics.Win.UltraWinGrid.RowsCollection = Me.Rows
        If Nothing Is ownerRows Then
            Return
        End If

        Dim band As Infragistics.Win.UltraWinGrid.UltraGridBand = ownerRows.Band
        If Not band.HasSummaries Then
            Return
        End If

        Dim values As Infragistics.Win.UltraWinGrid.SummaryValuesCollection = ownerRows.SummaryValues
        If Nothing Is values Then
            Return
        End If

        ' Get the fixed summaries on this line.
        Dim summaries As SummarySettingsCollection = band.Summaries
        Dim list As New ArrayList
        ' Fills the list with the fixed summaries assigned to this element's level.
        summaries.GetFixedSummariesForLevel(Me.level, list)
        Dim remainingRect As Rectangle = Me.RectInsideBorders

        Dim layoutOK As Boolean = band.Layout.CanMergeAdjacentBorders(band.BorderStyleSummaryValueResolved)
        Dim borderThickness As Integer = band.Layout.GetBorderThickness(band.BorderStyleSummaryValueResolved)

        ' In row-layout mode the band's summary layout manager does all of the placement. It
        ' receives a container wrapping this element and the pool of old children.
        If band.UseRowLayoutResolved AndAlso Not band.SummaryLayoutManager Is Nothing Then
            Dim layoutManager As Object = band.SummaryLayoutManager

            band.SummaryLayoutManager.LayoutContainer(New LayoutContainerSummaryArea(Me, elements), Nothing)
        Else

            ' Support for fixed headers.
            '
            Dim csr As ColScrollRegion = CType(MyBase.GetContext(GetType(ColScrollRegion)), ColScrollRegion)

            ' scrollPos marks the start of the scrollable region. With active fixed headers it
            ' moves past the row selectors and the fixed headers; for example, Rect.X 0, selector
            ' 20 and fixed extent 150 give 170. Otherwise it equals Rect.X, so no value counts as
            ' overlapping a fixed area.
            Dim scrollPos As Integer = Me.Rect.X
            If Not csr Is Nothing AndAlso Me.UsingFixedHeaders AndAlso band.HasFixedHeaders(csr) Then scrollPos += band.RowSelectorExtent + band.GetFixedHeadersExtent(csr)

            ' Receives the width output of GetSummaryLocation for each column in turn.
            Dim nextVisibleOrigin_Fields As Integer = 0

            Dim elem As SummaryValueUIElement = Nothing

            For j As Integer = 0 To list.Count - 1
                Dim settings As SummarySettings = TryCast(list(j), SummarySettings)

                If Not settings Is Nothing Then
                    Dim value As SummaryValue = values.GetSummaryValueFor(settings)

                    If Not value Is Nothing Then
                        ' The column decides where the value goes horizontally; a value without a
                        ' resolved column is not shown.
                        Dim col As UltraGridColumn = settings.SummaryPositionColumnResolved

                        If Not col Is Nothing Then
                            Dim visibleOrigin As Integer

                            ' Gets the location of where to draw the value.
                            '
                            Me.GetSummaryLocation(col, visibleOrigin, nextVisibleOrigin_Fields)

                            ' A negative width, including the -1 default, means the column has no
                            ' usable location, so the value is skipped.
                            If nextVisibleOrigin_Fields >= 0 Then
                                Dim remainder As Integer = 0

                                ' A value that starts left of the line's inner rect is shifted
                                ' right and narrowed by the overshoot. For example, inner X 2 and
                                ' origin 0 give origin 2 and width reduced by 2. When fixed
                                ' headers apply and the overshoot is more than 2, the position is
                                ' kept as is.
                                If visibleOrigin < remainingRect.X Then
                                    remainder = remainingRect.X - visibleOrigin

                                    If band.UseFixedHeadersResolved(csr) AndAlso remainder > 2 Then
                                        remainder = 0
                                    End If
                                End If

                                visibleOrigin += remainder
                                nextVisibleOrigin_Fields -= remainder

                                ' Each value spans the full inner height of the line.
                                Dim sfRC As Rectangle = New Rectangle(visibleOrigin, remainingRect.Y, nextVisibleOrigin_Fields, remainingRect.Height)

                                ' Show the value if the column is fixed or still visible.
                                '
                                Dim colFixed As Boolean = band.IsHeaderFixed(csr, col.Header)
                                ' A non-fixed column whose right edge lies left of scrollPos is
                                ' hidden under the fixed area, so it gets no element.
                                If colFixed OrElse sfRC.Right >= scrollPos Then
                                    ' Set the clip rect of the summary value UIElement so it is only
                                    ' in the non-fixed summary footer area if the column is not fixed
                                    ' and extends into the fixed area.
                                    '
                                    Dim caClipRect As Rectangle = Rectangle.Empty
                                    ' A non-fixed value that starts inside the fixed area is
                                    ' clipped to the part from scrollPos onward. For example,
                                    ' scrollPos 170 and a value spanning 150–210 give a clip of
                                    ' X=170 W=40. Fixed columns and fully scrollable values keep
                                    ' an empty clip, which turns self-clipping off.
                                    If Not colFixed AndAlso sfRC.X < scrollPos Then
                                        caClipRect = sfRC
                                        caClipRect.X = scrollPos
                                        caClipRect.Width = sfRC.Right - caClipRect.X
                                    End If

                                    elem = Me.InternalGetSummaryValueUIElement(elements, value)

                                    If layoutOK Then
                                        ' Every value except one starting at the line's left edge
                                        ' moves left and widens by one thickness, so adjacent
                                        ' values share a border line.
                                        If sfRC.X > Me.Rect.X Then
                                            sfRC.X -= borderThickness
                                            sfRC.Width += borderThickness
                                        End If
                                    Else
                                        ' Resize the summary value element so it exactly fits the summary footer
                                        ' area.
                                        '
                                        If sfRC.Right > remainingRect.Right Then sfRC.Width = remainingRect.Right - sfRC.Left

                                        If sfRC.Left < remainingRect.Left Then sfRC.X = remainingRect.Left
                                    End If

                                    elem.Rect = sfRC
                                    ' The clip is set on every pass, including an empty one, so a
                                    ' reused element does not keep a clip from an earlier layout.
                                    elem.InternalSetClipSelfRegion(caClipRect)
                                    Me.ChildElements.Add(elem)
                                End If
                            End If
                        End If
                    End If
                End If
            Next j

            ' Create the fixed cell separator element in case it is needed.
            '
            If Me.UsingFixedHeaders Then
                ' A separator is added only when the scrollable region starts strictly inside the
                ' line.
                If scrollPos > Me.Rect.X AndAlso scrollPos < Me.Rect.Right Then
                    Dim separatorElem As FixedCellSeparatorUIElement = CType(Infragistics.Win.UIElement.ExtractExistingElement(elements, GetType(FixedCellSeparatorUIElement), True), FixedCellSeparatorUIElement)
                    If separatorElem Is Nothing Then separatorElem = New FixedCellSeparatorUIElement(Me)

                    separatorElem.Initialize(band)
                    ' A one-pixel line just left of scrollPos, spanning the line's full height.
                    separatorElem.Rect = New Rectangle(scrollPos - 1, Me.Rect.Y, 1, Me.Rect.Height)

                    Me.ChildElements.Add(separatorElem)
                End If
            End If

        End If

        ' Pooled elements that were not reused, including a separator that is no longer needed,
        ' are discarded.
        If elements IsNot Nothing Then DirectCast(elements, ArrayList).Clear()

    End Sub

#End Region ' PositionChildElements

#Region "Private Variables"

    ''' <summary>
    ''' Stays -1 only until Initialize runs from the constructor.
    ''' </summary>
    Private level As Integer = -1

#End Region ' Private Variables

End Class

#End Region ' FixedSummaryLineUIElement Class

#Region "SummaryValueUIElement Class"

''' <summary>
''' The SummaryValueUIElement object is created as a child of a summary line element
''' for each summary value and displays the summary text of that value.
''' </summary>
Public Class SummaryValueUIElement
    Inherits UIElement

    ''' <summary>
    ''' The value is bound through Initialize, which also serves reuse from a parent's element pool.
    ''' </summary>
    Friend Sub New(ByVal parent As UIElement, ByVal value As SummaryValue)
        MyBase.New(parent)

        Me.Initialize(value)
    End Sub

    Friend Sub Initialize(ByVal value As SummaryValue)
        If value Is Nothing Then
            ' A null value throws, so SummaryValue is never Nothing after construction.
            ' BorderStyle and PositionChildElements rely on this and dereference it directly.
            Throw New System.ArgumentNullException(Infragistics.Shared.SR.GetString("LE_ArgumentNullException_345"), Infragistics.Shared.SR.GetString("LE_ArgumentNullException_346"))
        End If
        Me.m_summaryValue = value
    End Sub

    Friend ReadOnly Property SummaryValue() As Infragistics.Win.UltraWinGrid.SummaryValue
        Get
            Return Me.m_summaryValue
        End Get
    End Property

    Private ReadOnly Property Rows() As Infragistics.Win.UltraWinGrid.RowsCollection
        Get
            Return CType(Me.GetContext(GetType(Infragistics.Win.UltraWinGrid.RowsCollection), True), Infragistics.Win.UltraWinGrid.RowsCollection)
        End Get
    End Property

    ''' <summary>
    ''' Passing Rectangle.Empty turns off self-clipping, hit-test restriction and the custom region.
    ''' </summary>
    Friend Sub InternalSetClipSelfRegion(ByVal clipSelfRect As Rectangle)
        Me.clipSelfRect = clipSelfRect
    End Sub

#Region "InitAppearance"

    ''' <summary>
    ''' Appearance is resolved by the summary value itself; the parent area and line elements
    ''' contribute none.
    ''' </summary>
    Protected Overrides Sub InitAppearance(ByRef appearance As Infragistics.Win.AppearanceData, ByRef requestedProps As Infragistics.Win.AppearancePropFlags)

        If Not Me.SummaryValue Is Nothing Then
            Me.SummaryValue.ResolveAppearance(appearance, requestedProps)
        End If
    End Sub

#End Region ' InitAppearance

#Region "BorderStyle"

    ''' <summary>
    ''' Unlike the area and line elements, value elements draw their own border. This is why the
    ''' line layouts shift value rectangles by one border thickness when merging.
    ''' </summary>
    Public Overloads Overrides ReadOnly Property BorderStyle() As Infragistics.Win.UIElementBorderStyle
        Get
            Return Me.SummaryValue.BorderStyleResolved
        End Get
    End Property

#End Region ' BorderStyle

#Region "PositionChildElements"

    ''' <summary>
    ''' Keeps exactly one TextUIElement child that shows the summary text and fills the area inside
    ''' the borders.
    ''' </summary>
    Protected Overrides Sub PositionChildElements()

        ' The text is treated as multi-line when the summary settings ask for more than one line.
        Dim multiLine As Boolean = Me.SummaryValue.SummarySettings.Lines > 1

        ' We're not currently wrapping text here
        '
        Dim wrapText As Boolean = False
        ' The existing text element is pulled out before the collection is cleared, so it survives
        ' the clear and is reused.
        Dim element As TextUIElement = CType(Infragistics.Win.UIElement.ExtractExistingElement(Me.ChildElements, GetType(TextUIElement), True), TextUIElement)
        DirectCast(Me.ChildElements, ArrayList).Clear()

        If element Is Nothing Then
            element = New TextUIElement(Me, Me.SummaryValue.SummaryText)
        Else
            element.Text = Me.SummaryValue.SummaryText
        End If

        element.MultiLine = multiLine
        element.WrapText = wrapText

        ' The text always fills the area inside this element's border.
        element.Rect = Me.RectInsideBorders
        Me.ChildElements.Add(element)

    End Sub

#End Region ' PositionChildElements

#Region "ClipSelf"

    ''' <summary>
    ''' Self-clipping is active only while a clip rectangle has been set by the fixed summary line.
    ''' </summary>
    Protected Overloads Overrides ReadOnly Property ClipSelf() As Boolean
        Get
            Return Not Me.clipSelfRect.IsEmpty
        End Get
    End Property

#End Region ' ClipSelf

#Region "Contains"

    ' Within the fixed header area of the grid, the summary values might extend over
    ' to the scrollable area and be visible. We want to only include the part of the summary
    ' value element that's in the scrollable area. So ClipSelf and Contains make sure the
    ' point is not in the fixed area and the clip region excludes the fixed area.
    '
    Public Overrides Function Contains(ByVal point As System.Drawing.Point, ByVal ignoreClipping As Boolean) As Boolean
        ' A point outside a set clip rectangle is rejected even when ignoreClipping is True, so
        ' clicks over the fixed area never reach this value.
        If Not Me.clipSelfRect.IsEmpty AndAlso Not Me.clipSelfRect.Contains(point) Then
            Return False
        End If

        Return MyBase.Contains(point, ignoreClipping)
    End Function

    ''' <summary>
    ''' Returns a new Region built from the clip rectangle on each call; when no clip is set, the
    ''' base region is used.
    ''' </summary>
    Public Overrides ReadOnly Property Region() As System.Drawing.Region
        Get
            If Me.clipSelfRect.IsEmpty Then
                Return MyBase.Region
            End If

            Return New System.Drawing.Region(Me.clipSelfRect)
        End Get
    End Property

#End Region

#Region "Private Variables"

    Private m_summaryValue As SummaryValue = Nothing

    ''' <summary>
    ''' Empty means no self-clipping. It is set on every layout pass of the fixed summary line.
    ''' </summary>
    Private clipSelfRect As Rectangle = Rectangle.Empty

#End Region ' Private Variables

End Class

#End Region ' SummaryValueUIElement Class

#Region "SummaryFooterCaptionUIElement Class"

''' <summary>
''' The SummaryFooterCaptionUIElement displays the caption of the summary footer.
''' </summary>
Public Class SummaryFooterCaptionUIElement
    Inherits UIElement

    ''' <summary>
    ''' This element has no context of its own; it reads the caption through the footer's
    ''' SummaryValuesCollection context.
    ''' </summary>
    Friend Sub New(ByVal parent As UIElement)
        MyBase.New(parent)
    End Sub

    Private ReadOnly Property Rows() As Infragistics.Win.UltraWinGrid.RowsCollection
        Get
            Return CType(Me.GetContext(GetType(Infragistics.Win.UltraWinGrid.RowsCollection), True), Infragistics.Win.UltraWinGrid.RowsCollection)
        End Get
    End Property

    ''' <summary>
    ''' Resolved by SummaryFooterUIElement.GetContext when the footer is an ancestor.
    ''' </summary>
    Friend ReadOnly Property SummaryValues() As Infragistics.Win.UltraWinGrid.SummaryValuesCollection
        Get
            Return CType(Me.GetContext(GetType(Infragistics.Win.UltraWinGrid.SummaryValuesCollection), True), Infragistics.Win.UltraWinGrid.SummaryValuesCollection)
        End Get
    End Property

#Region "InitAppearance"

    ''' <summary>
    ''' Caption appearance comes from the values collection; with no collection, nothing is set.
    ''' </summary>
    Protected Overrides Sub InitAppearance(ByRef appearance As Infragistics.Win.AppearanceData, ByRef requestedProps As Infragistics.Win.AppearancePropFlags)

        Dim values As Infragistics.Win.UltraWinGrid.SummaryValuesCollection = Me.SummaryValues

        If Not Nothing Is values Then
            values.ResolveSummaryFooterCaptionAppearance(appearance, requestedProps)
        End If
    End Sub

#End Region ' InitAppearance

#Region "BorderStyle"

    ''' <summary>
    ''' This caption style is also tested against the footer and value border styles in the footer's
    ''' layout before any borders are overlapped.
    ''' </summary>
    Public Overloads Overrides ReadOnly Property BorderStyle() As Infragistics.Win.UIElementBorderStyle
        Get
            Return Me.Rows.Band.BorderStyleSummaryFooterCaptionResolved
        End Get
    End Property

#End Region ' BorderStyle

#Region "PositionChildElements"

    ''' <summary>
    ''' Keeps a single TextUIElement showing the footer caption across the area inside the caption's
    ''' borders.
    ''' </summary>
    Protected Overrides Sub PositionChildElements()
        Dim element As TextUIElement = CType(Infragistics.Win.UIElement.ExtractExistingElement(Me.ChildElements, GetType(TextUIElement), True), TextUIElement)
        DirectCast(Me.ChildElements, ArrayList).Clear()

        ' Uses an empty caption when no SummaryValuesCollection can be found.
        Dim caption As String = If(Not Me.SummaryValues Is Nothing, Me.SummaryValues.GetSummaryFooterCaption(), "")

        If element Is Nothing Then
            element = New TextUIElement(Me, caption)
        Else
            element.Text = caption
        End If

        ' The caption text fills the area inside the caption's own border.
        element.Rect = Me.RectInsideBorders
        Me.ChildElements.Add(element)

    End Sub

#End Region ' PositionChildElements

End Class

#End Region ' SummaryFooterCaptionUIElement Class
