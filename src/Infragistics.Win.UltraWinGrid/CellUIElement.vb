' A grid cell's UI element: it finds its row through its parent elements and holds its column as
' its primary context. Each time child elements are positioned, it builds the cell content as one
' of three things: a cell button, an image element, or an editor element with an optional edit
' button. When the editor does not draw the whole cell, the element paints the text itself.
' PositionChildElements stores the resolved display style in currentDisplayStyle, and the drawing
' overrides and the tooltip checks read it, so their results follow the last positioning pass.
' Mouse handlers decide between entering edit mode, keeping the editor focused and leaving edit
' mode. Hover shows a tooltip when the content does not fit. In row-layout bands, the adjustment
' overrides let the user resize the cell by dragging its edges.
#Region "Namespaces"

Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Security.Permissions

Imports Infragistics.Shared
Imports Infragistics.Win.Layout

#End Region

#Region "CellUIElement Class"
''' <summary>
''' An adjustable element for one cell; the column is stored as the primary context, and the row is
''' derived on each access from the element tree.
''' </summary>
Public Class CellUIElement
    Inherits AdjustableUIElement

#Region "Private Variables / Handling of Multiple Cell Elements"

    ''' <summary>
    ''' Set in OnMouseHover once a hover decided a tooltip was needed, whether or not one was
    ''' finally shown; only OnMouseEnter clears it, so each mouse enter allows at most one
    ''' successful tooltip pass.
    ''' </summary>
    Private hasAlreadyShownTheToolTipSinceMouseHover As Boolean = False
    ''' <summary>
    ''' Tracked by OnMouseEnter and OnMouseLeave; PositionChildElements reads it to include edit
    ''' elements for columns whose ButtonDisplayStyle is OnMouseEnter.
    ''' </summary>
    Private isMouseOverCell As Boolean = False
    ''' <summary>
    ''' Lets OnMouseLeave hide the grid's tooltip only when this element was the one that showed it.
    ''' </summary>
    Private showingToolTip As Boolean = False

    ''' <summary>
    ''' The sum of the layout's and the column's child-element cache versions, recorded at the last
    ''' PositionChildElements pass and exposed read-only through
    ''' VerifiedCellChildElementsCacheVersion.
    ''' </summary>
    Private cellChildElementsCacheVersion As Integer = 0

#End Region ' Private Variables / Handling of Multiple Cell Elements

#Region "Private Members"

    ' The border style is a member variable since it no longer just depends on
    ' whether the cell element is highlighted or not.
    '
    Friend cellBorderStyle As UIElementBorderStyle = UIElementBorderStyle.None
    ''' <summary>
    ''' Reset to All and then trimmed by CalcBorderSides on every positioning pass; BorderSides
    ''' returns it unchanged.
    ''' </summary>
    Private borderSidesValue As Border3DSide = Border3DSide.All

    ' This gets set whenever the child elements are positioned.
    Private currentDisplayStyle As CellDisplayStyle = CellDisplayStyle.Default

    ' The editor that was last used to create the embeddable element of this cell.
    Friend embeddableEditorLastUsed As EmbeddableEditorBase = Nothing

    ' Keeps track of whether the next cell is hidden so that this cell knows
    ' whether it has to draw its right border.
    '
    Friend nextCellHidden As Boolean = False

    ' A cell can retain its normal area while painting only part of it
    ' (e.g. with fixed headers).
    Private clipSelfRect As Rectangle = Rectangle.Empty

#End Region ' Private Members

    '/ <summary>
    '/ Creates a cell element with the specified parent element.
    '/ </summary>
    Friend Sub New(ByVal parentElem As UIElement)
        ' No primary context is set here, so Column returns Nothing until InitializeCell has run.
        MyBase.New(parentElem, True, True)
    End Sub

    '/ <summary>
    '/ The parameter version of the constructor. In addition to invoking the base
    '/ constructor, it calls InitializeCell to initialize the cell with the specified column
    '/ </summary>
    '/ <param name="parentElem">The parent element of this element</param>
    '/ <param name="gridColumn">The column of the cell</param>
    Public Sub New(ByVal parentElem As UIElement, ByVal gridColumn As UltraGridColumn)
        Me.New(parentElem)

        ' The assertion only fires in debug builds; a Nothing column still reaches InitializeCell
        ' and leaves Column returning Nothing.
        Debug.Assert(gridColumn IsNot Nothing, "No column in CellUIElement ctor !")

        InitializeCell(gridColumn)
    End Sub

    '/ <summary>
    '/ Called immediately after the cell is constructed. This is to init the object with the column.
    '/ </summary>
    '/ <param name="gridColumn">The UltraGridColumn with which to initialize the cell</param>
    Friend Sub InitializeCell(ByVal gridColumn As UltraGridColumn)
        ' Column reads this back with TryCast, so a context that is not an UltraGridColumn makes
        ' Column return Nothing.
        MyBase.PrimaryContext = gridColumn
    End Sub

    ''' <summary>
    ''' Reports the version sum stored by the last PositionChildElements call; it stays 0 until the
    ''' first pass.
    ''' </summary>
    Friend ReadOnly Property VerifiedCellChildElementsCacheVersion() As Integer
        Get
            Return Me.cellChildElementsCacheVersion
        End Get
    End Property

    Public ReadOnly Property Row() As UltraGridRow
        Get
            ' The common nesting is row element, then cell area, then cell, so the grandparent is
            ' tried first as a fast path before walking the context chain.
            Dim rowElem As RowUIElement = TryCast(Me.parentElement.Parent, RowUIElement)

            If rowElem IsNot Nothing Then
                Return rowElem.contextRow
            End If

            ' Fallback for cells not two levels below a RowUIElement; DirectCast of Nothing yields
            ' Nothing, so Row is Nothing when no ancestor supplies a row context.
            Return DirectCast(MyBase.Parent.GetContext(GetType(UltraGridRow)), UltraGridRow)
        End Get
    End Property

    Public ReadOnly Property Column() As UltraGridColumn
        Get
            ' TryCast keeps this from throwing when the primary context is some other type.
            Return TryCast(MyBase.PrimaryContext, UltraGridColumn)
        End Get
    End Property

#Region "Override Properties"

    ''' <summary>
    ''' True only while a non-empty rectangle set through InternalSetClipSelfRegion is in place;
    ''' CalcBorderSides clears it when the area does not use fixed headers or the band uses row
    ''' layout.
    ''' </summary>
    Protected Overrides ReadOnly Property ClipSelf() As Boolean
        Get
            Return Not Me.clipSelfRect.IsEmpty
        End Get
    End Property

    Public Overrides ReadOnly Property Region() As System.Drawing.Region
        Get
            ' With a clip rectangle, the element reports just that rectangle as its region, so
            ' painting and hit testing cover only the visible part of the cell.
            If Me.clipSelfRect.IsEmpty Then
                Return MyBase.Region
            Else
                ' Return a region containing just the rect we want to show.
                Return New System.Drawing.Region(Me.clipSelfRect)
            End If
        End Get
    End Property

    Public Overloads Overrides Function Contains(ByVal pt As Point, ByVal ignoreClipping As Boolean) As Boolean
        ' The clip check runs before the base call, so a point outside the clip rectangle is
        ' rejected even when ignoreClipping is True.
        If (Not Me.clipSelfRect.IsEmpty) AndAlso (Not Me.clipSelfRect.Contains(pt)) Then
            Return False
        End If

        Return MyBase.Contains(pt, ignoreClipping)
    End Function

    ''' <summary>
    ''' Passing Rectangle.Empty turns self-clipping off again, since every check tests IsEmpty.
    ''' </summary>
    Friend Sub InternalSetClipSelfRegion(ByVal clipSelfRect As Rectangle)
        Me.clipSelfRect = clipSelfRect
    End Sub

    Protected Overrides ReadOnly Property DrawsFocusRect() As Boolean
        Get
            ' No focus rectangle when the row has no allocated cell for this column, when the cell
            ' is not active, or when the column draws as a button for this row.
            Dim gridCell As UltraGridCell = Me.Row.GetCellIfAllocated(Me.Column)

            If Nothing Is gridCell OrElse Not gridCell.IsActiveCell OrElse Me.Column.IsColumnStyleButton(Me.Row) Then
                Return False
            End If

            Dim resolvedValueList As IValueList = gridCell.ValueListResolved

            ' In edit mode a focus rectangle is drawn only for a DropDownList cell whose resolved
            ' value list exists and is closed; the editor handles focus for every other edit
            ' state.
            If gridCell.IsInEditMode Then
                If gridCell.StyleResolved <> ColumnStyle.DropDownList OrElse Nothing Is resolvedValueList OrElse resolvedValueList.IsDroppedDown Then
                    Return False
                End If
            End If

            ' Only draw the focus rect in the active scroll regions.
            '
            Dim rscr As RowScrollRegion = TryCast(MyBase.GetContext(GetType(RowScrollRegion)), RowScrollRegion)
            ' Both scroll regions come from the context chain; a cell shown in several split
            ' regions draws focus only in the active pair.
            Dim cscr As ColScrollRegion = TryCast(MyBase.GetContext(GetType(ColScrollRegion)), ColScrollRegion)

            ' Reference comparison: a Nothing region never matches the grid's active region, so
            ' cells outside any scroll-region context get no focus rectangle.
            Return rscr Is gridCell.Layout.Grid.ActiveRowScrollRegion AndAlso cscr Is gridCell.Layout.Grid.ActiveColScrollRegion
        End Get
    End Property

    ' We only need to draw the background if the style is not a button or if 
    ' it's a button and we are not drawing with themes.
    ' 
    Protected Overrides Sub DrawImageBackground(ByRef drawParams As UIElementDrawParams)
        ' Three cases: not FullEditorDisplay draws the background; FullEditorDisplay with a
        ' button-style column and no themes draws it too; FullEditorDisplay otherwise leaves the
        ' background to the editor.
        If CellDisplayStyle.FullEditorDisplay <> Me.currentDisplayStyle Then
            MyBase.DrawImageBackground(drawParams)
        ElseIf Me.Column.IsColumnStyleButton(Me.Row) AndAlso Not drawParams.UsesThemes Then
            MyBase.DrawImageBackground(drawParams)
        End If
    End Sub

    ' If the cell display style is FullEditorDisplay, then the editor is drawing
    ' the whole element, so we can return.
    '
    Protected Overrides Sub DrawBackColor(ByRef drawParams As UIElementDrawParams)
        ' currentDisplayStyle is whatever PositionChildElements last set, so this relies on
        ' positioning having run before painting.
        If CellDisplayStyle.FullEditorDisplay <> Me.currentDisplayStyle Then
            MyBase.DrawBackColor(drawParams)
        End If
    End Sub

    ''' <summary>
    ''' Returns the string DrawForeground paints and the tooltip measures, substituting the column's
    ''' resolved null text for missing values.
    ''' </summary>
    Private Function GetCellTextHelper() As String
        Dim gridRow As UltraGridRow = Me.Row
        Dim gridColumn As UltraGridColumn = Me.Column

        ' PlainText bypasses the row's formatted text and uses the raw value's ToString; for
        ' example a Double 3.5 paints "3.5" whatever format the column has, while Nothing or
        ' DBNull paints NullTextResolved.
        If CellDisplayStyle.PlainText = Me.currentDisplayStyle Then
            Dim cellValue As Object = gridRow.GetCellValue(gridColumn)

            If cellValue Is Nothing OrElse System.DBNull.Value Is cellValue Then
                Return gridColumn.NullTextResolved
            Else
                Return cellValue.ToString()
            End If
        End If

        ' Other display styles use the row's text for the column, and only a Nothing result falls
        ' back to the null text; an empty string is painted as empty.
        Dim cellText As String = gridRow.GetCellText(gridColumn)
        If cellText Is Nothing Then
            Return gridColumn.NullTextResolved
        Else
            Return cellText
        End If
    End Function

    ' This function will paint the cell's data into the cell
    '
    Protected Overrides Sub DrawForeground(ByRef drawParams As UIElementDrawParams)

        ' If the cell display style is FullEditorDisplay, then the editor is drawing
        ' the whole element, so we can return.
        '
        If CellDisplayStyle.FullEditorDisplay = Me.currentDisplayStyle Then
            Return
        End If

        ' Only reached when no editor draws the whole cell, so this text is the cell's entire
        ' visible content in that mode.
        Dim ownerInfo As EmbeddableEditorOwnerInfo = Me.Column.EditorOwnerInfo
        Dim textToPaint As String = Me.GetCellTextHelper()

        ' get the rect to draw the text into
        Dim drawRect As Rectangle = Me.RectInsideBorders
        ' Padding starts at zero and is applied to every side: with padding 2x1, a 100x20 inner
        ' rect becomes 96x18, moved in by 2 horizontally and 1 vertically.
        Dim cellPadding As Size = New Size(0, 0)
        ownerInfo.GetPadding(Me, cellPadding)
        drawRect.Inflate(-cellPadding.Width, -cellPadding.Height)

        ' Multi-line and wrap settings come from the owner info for this element, so the painted
        ' text follows the same rules the editor would use.
        drawParams.DrawString(drawRect, textToPaint, ownerInfo.IsMultiLine(Me), ownerInfo.WrapText(Me))
    End Sub

#End Region ' Override Properties

#Region "Methods"

    Public ReadOnly Property HasCell() As Boolean
        Get
            Dim gridRow As UltraGridRow = Me.Row

            ' Asks the row whether a cell object exists for the column; Cell below may still
            ' attempt a lookup when this is False.
            Return gridRow.HasCell(Me.Column)
        End Get
    End Property

    Public ReadOnly Property Cell() As UltraGridCell
        Get
            ' Any exception from the row's cell lookup is swallowed and Nothing is returned, so
            ' every caller of Cell must allow for Nothing.
            Try
                Return Me.Row.Cells(Me.Column)
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    Public Overrides Function GetContext(ByVal contextType As Type, ByVal checkParentElementContexts As Boolean) As Object
        ' Requests for a cell context are answered from Cell, so they can yield Nothing; every
        ' other type goes to the base lookup.
        If GetType(UltraGridCell) Is contextType Then
            Return Me.Cell
        End If

        Return MyBase.GetContext(contextType, checkParentElementContexts)
    End Function

    ''' <summary>
    ''' Only the first non-Nothing context that is a cell or a column decides the result. For
    ''' example, contexts {row, cell from another column} give False, and contexts with neither type
    ''' give True, so the search continues.
    ''' </summary>
    Protected Overrides Function ContinueDescendantSearch(ByVal contextType As Type, ByVal contexts() As Object) As Boolean
        If contexts IsNot Nothing Then
            Dim gridRow As UltraGridRow = Me.Row
            Dim gridColumn As UltraGridColumn = Me.Column

            For i As Integer = 0 To contexts.Length - 1
                Dim context As Object = contexts(i)

                ' Nothing entries and contexts of other types are skipped rather than ending the
                ' search.
                If context IsNot Nothing Then
                    If TypeOf context Is UltraGridCell Then
                        Dim contextCell As UltraGridCell = DirectCast(context, UltraGridCell)

                        Return contextCell.Row Is gridRow AndAlso contextCell.Column Is gridColumn
                    ElseIf TypeOf context Is UltraGridColumn Then
                        Return gridColumn Is context
                    End If
                End If
            Next
        End If

        Return True
    End Function

    ' This function finds the embeddable element. We need it so we can position 
    ' it during painting.
    ' 
    Friend Function FindEmbeddableUIElement() As EmbeddableUIElementBase
        ' Finds the first embeddable child without removing it from the child list.
        Return Me.FindEmbeddableUIElement(False)
    End Function

    ''' <summary>
    ''' With extract True, the element is taken out of the child list: the list is cleared when it
    ''' was the only child, and otherwise its slot is set to Nothing. PositionChildElements clears
    ''' the whole list right afterwards.
    ''' </summary>
    Friend Function FindEmbeddableUIElement(ByVal extract As Boolean) As EmbeddableUIElementBase
        If Me.childElementsCollection IsNot Nothing Then
            Dim count As Integer = Me.childElementsCollection.Count

            For i As Integer = 0 To count - 1
                Dim eElem As EmbeddableUIElementBase = TryCast(Me.childElementsCollection(i), EmbeddableUIElementBase)

                If eElem IsNot Nothing Then
                    ' Only the first embeddable child is found or extracted; a later one stays in
                    ' the list.
                    If extract Then
                        If 1 = count Then
                            Me.childElementsCollection.Clear()
                        Else
                            Me.childElementsCollection(i) = Nothing
                        End If
                    End If

                    Return eElem
                End If
            Next
        End If

        Return Nothing
    End Function

    Protected Overrides Sub PositionChildElements()
        ' Cleared first so it names only the editor chosen in this pass; every early return before
        ' an editor is picked leaves it Nothing.
        Me.embeddableEditorLastUsed = Nothing

        Dim gridRow As UltraGridRow = Me.Row
        Dim gridColumn As UltraGridColumn = Me.Column
        Dim gridCell As UltraGridCell = gridRow.GetCellIfAllocated(gridColumn)

        ' Recorded before any early return, so even a pass that builds no children stores the
        ' current version sum.
        Me.cellChildElementsCacheVersion = gridRow.Band.Layout.CellChildElementsCacheVersion + gridColumn.CellChildElementsCacheVersion

        ' Extract the existing child elements so they can be reused.
        '
        Dim embeddableElem As EmbeddableUIElementBase = Nothing
        Dim cellButtonElem As CellButtonUIElement = Nothing
        Dim editButtonElem As EditButtonUIElement = Nothing

        ' Existing children are pulled out and the list emptied so each pass rebuilds the children
        ' from scratch, while reusing earlier instances of the same kind instead of allocating new
        ' ones.
        If Me.childElementsCollection IsNot Nothing Then
            embeddableElem = Me.FindEmbeddableUIElement(True)

            If Me.childElementsCollection.Count > 0 Then
                cellButtonElem = DirectCast(UIElement.ExtractExistingElement(Me.childElementsCollection, GetType(CellButtonUIElement), True), CellButtonUIElement)
                editButtonElem = DirectCast(UIElement.ExtractExistingElement(Me.childElementsCollection, GetType(EditButtonUIElement), True), EditButtonUIElement)
                Me.childElementsCollection.Clear()
            End If
        End If

        Dim rsr As RowScrollRegion = Nothing
        Dim csr As ColScrollRegion = Nothing
        ' The row/column intersection element gives the scroll regions directly; otherwise they
        ' come from the parent's context chain and may be Nothing.
        Dim isect As RowColRegionIntersectionUIElement = DirectCast(MyBase.Parent.GetAncestor(GetType(RowColRegionIntersectionUIElement)), RowColRegionIntersectionUIElement)

        If isect IsNot Nothing Then
            rsr = isect.RowScrollRegion
            csr = isect.ColScrollRegion
        Else
            rsr = DirectCast(MyBase.Parent.GetContext(GetType(RowScrollRegion)), RowScrollRegion)
            csr = DirectCast(MyBase.Parent.GetContext(GetType(ColScrollRegion)), ColScrollRegion)
        End If

        ' Runs before RectInsideBorders is read below, so the border style and sides this element
        ' reports are already current when the work rect is taken.
        Me.CalcBorderSides(csr)

        Dim grid As UltraGridBase = gridColumn.Layout.Grid
        ' Button and edit-button children are only created for an UltraGrid instance; other grid
        ' types go straight to the image and editor steps.
        Dim isUltraGrid As Boolean = TypeOf grid Is UltraGrid
        Dim workRect As Rectangle = Me.RectInsideBorders

        ' The cell's own style wins unless it is Default; for example a Default cell in an
        ' EditButton column resolves to EditButton.
        Dim resolvedStyle As ColumnStyle = If(gridCell IsNot Nothing AndAlso gridCell.Style <> ColumnStyle.Default, gridCell.Style, gridColumn.Style)
        Dim isButton As Boolean = ColumnStyle.Button = resolvedStyle
        Dim isEditButton As Boolean = ColumnStyle.EditButton = resolvedStyle

        ' A cell with its own editor or editor control doesn't show the column's buttons.
        '
        If isButton OrElse isEditButton Then
            ' Only an inherited button style is suppressed: a cell that has its own editor or
            ' editor control keeps none of the column's buttons, but an explicit cell style of
            ' Button or EditButton is kept.
            If gridCell IsNot Nothing AndAlso gridCell.Style = ColumnStyle.Default Then
                If gridCell.Editor IsNot Nothing OrElse gridCell.EditorControl IsNot Nothing Then
                    isEditButton = False
                    isButton = False
                End If
            End If
        End If

        If isUltraGrid Then
            ' A button cell consists only of the button over the whole work rect; the early return
            ' means no image or editor element is added.
            If isButton AndAlso gridColumn.ShouldBtnElementBeCreated(gridRow, rsr, csr) Then
                If cellButtonElem Is Nothing Then
                    cellButtonElem = New CellButtonUIElement(Me)
                End If

                cellButtonElem.Rect = workRect
                MyBase.ChildElements.Add(cellButtonElem)
                Return
            End If
        End If

        If isUltraGrid Then
            ' Edit buttons are skipped while printing; the appearance is resolved first because it
            ' decides whether space is reserved.
            If isEditButton AndAlso Not gridColumn.Layout.Grid.IsPrinting Then
                Dim appData As AppearanceData = New AppearanceData()
                Dim appDataFlags As AppearancePropFlags = AppearancePropFlags.AllRenderAndCursor
                Me.InitAppearance(appData, appDataFlags)

                If gridColumn.ShouldBtnElementSpaceBeReserved(gridRow, appData, rsr, csr) Then
                    ' Reserve the space for the edit button on the right side of the cell.
                    '
                    Dim buttonRect As Rectangle = workRect
                    ' The button takes a scroll-bar width from the right edge. For example, work
                    ' rect X=10 width 100 with width 17 gives buttonLeft 93, a 17-wide button and
                    ' an 83-wide work rect. A 10-wide cell gives buttonLeft 10, so the button
                    ' takes the whole cell and the work rect becomes 0 wide.
                    Dim buttonLeft As Integer = Math.Max(workRect.Left, buttonRect.Right - SystemInformation.VerticalScrollBarWidth)
                    buttonRect.Width -= buttonLeft - buttonRect.X
                    buttonRect.X = buttonLeft
                    workRect.Width = buttonRect.Left - workRect.Left

                    ' The space stays reserved even when the button itself is not created, so the
                    ' editor or image area keeps the narrowed width.
                    If gridColumn.ShouldBtnElementBeCreated(gridRow, rsr, csr) Then
                        If editButtonElem Is Nothing Then
                            editButtonElem = New EditButtonUIElement(Me)
                        End If

                        editButtonElem.Rect = buttonRect
                        MyBase.ChildElements.Add(editButtonElem)
                    End If
                End If
            End If
        End If

        ' Images in the cell value are drawn by the image renderer.
        '
        Dim cellValue As Object = If(Not gridColumn.ShouldCheckForImageCellValue, Nothing, gridRow.GetCellValue(gridColumn))

        ' When the column checks for image values, an Image value is handed to the layout's image
        ' renderer instead of the column's editor.
        If TypeOf cellValue Is System.Drawing.Image Then
            Me.currentDisplayStyle = CellDisplayStyle.FullEditorDisplay

            Dim imageEditor As EmbeddableEditorBase = Me.Column.Layout.ImageRenderer
            Me.embeddableEditorLastUsed = imageEditor

            ' The earlier embeddable element is passed for reuse only when it belongs to the image
            ' renderer; otherwise Nothing makes the renderer create a fresh one.
            embeddableElem = imageEditor.GetEmbeddableElement(Me, gridColumn.EditorOwnerInfo, Me, False, False, False, _
                If(embeddableElem Is Nothing OrElse embeddableElem.Editor Is imageEditor, embeddableElem, Nothing))
            embeddableElem.Rect = workRect
            MyBase.ChildElements.Add(embeddableElem)
            Return
        End If

        ' isActiveCell can only be True when a cell object exists, which later code relies on when
        ' it reads gridCell without checking it.
        Dim isActiveCell As Boolean = gridCell IsNot Nothing AndAlso gridCell.IsActiveCell
        Dim activeRsr As RowScrollRegion = gridColumn.Layout.ActiveRowScrollRegion
        Dim activeCsr As ColScrollRegion = gridColumn.Layout.ActiveColScrollRegion

        ' Stored for the drawing overrides and tooltip code, which depend on it until the next
        ' positioning pass.
        Me.currentDisplayStyle = gridColumn.GetCellDisplayStyleResolved(gridCell)

        ' Unless the editor draws the whole cell, it's only needed for the cell in edit mode.
        '
        If CellDisplayStyle.FullEditorDisplay <> Me.currentDisplayStyle Then
            ' Unless the editor draws the whole cell, an editor element is built only for the cell
            ' that is in edit mode or entering it, and only inside the active row and column
            ' scroll regions. Every other case returns with no editor child, and DrawForeground
            ' paints the text.
            If gridCell Is Nothing OrElse _
                ((Not gridCell.IsInEditMode AndAlso gridCell IsNot gridColumn.Layout.CellGoingIntoEditMode) OrElse _
                 activeRsr IsNot rsr OrElse activeCsr IsNot csr) Then
                Return
            End If
        End If

        ' Recorded even when Nothing, so embeddableEditorLastUsed always matches this pass's
        ' choice.
        Dim editor As EmbeddableEditorBase = gridColumn.GetEditor(gridRow)
        Me.embeddableEditorLastUsed = editor

        If editor IsNot Nothing Then
            Dim reserveSpaceForEditElements As Boolean = False
            Dim includeEditElements As Boolean = False

            ' In design mode or on a grid that is not an UltraGrid, both flags stay False, so the
            ' editor element gets neither edit elements nor reserved space.
            If isUltraGrid AndAlso Not grid.DesignMode Then
                ' For the active cell in the active regions, Always shows buttons outright;
                ' otherwise they appear only when the cell can be edited and modified.
                If isActiveCell AndAlso csr Is activeCsr AndAlso rsr Is activeRsr Then
                    If ButtonDisplayStyle.Always = gridColumn.ButtonDisplayStyle Then
                        reserveSpaceForEditElements = True
                        includeEditElements = True
                    ElseIf gridCell.IsInEditMode OrElse gridCell.CanEnterEditMode Then
                        includeEditElements = gridCell.CanBeModified
                        reserveSpaceForEditElements = includeEditElements
                    End If
                Else
                    ' Cells that are not active, or are outside the active regions, decide by
                    ' display style: row activation, cell activation or mouse-over each turn the
                    ' buttons on.
                    Select Case gridColumn.ButtonDisplayStyle
                        Case ButtonDisplayStyle.Always
                            includeEditElements = True
                            reserveSpaceForEditElements = True
                        Case ButtonDisplayStyle.OnRowActivate
                            If gridRow.IsActiveRow Then
                                includeEditElements = True
                                reserveSpaceForEditElements = True
                            End If
                        Case ButtonDisplayStyle.OnCellActivate
                            If isActiveCell Then
                                includeEditElements = True
                                reserveSpaceForEditElements = True
                            End If
                        Case ButtonDisplayStyle.OnMouseEnter
                            If Me.isMouseOverCell Then
                                includeEditElements = True
                                reserveSpaceForEditElements = True
                            End If
                    End Select

                    ' AndAlso binds tighter than OrElse, so this reads Always OR (can enter edit
                    ' mode AND can be modified). For example, OnRowActivate on the active row of a
                    ' read-only column ends with both flags False.
                    includeEditElements = includeEditElements AndAlso _
                        (ButtonDisplayStyle.Always = gridColumn.ButtonDisplayStyle OrElse _
                         gridColumn.CanCellEnterEditMode(gridRow) AndAlso gridColumn.CanBeModified(gridRow))
                    reserveSpaceForEditElements = includeEditElements
                End If
            End If

            ' Reuse the element being edited for the cell in edit mode.
            '
            If csr Is gridColumn.Layout.EmbeddableElementBeingEdited_ColScrollRegion AndAlso _
                rsr Is gridColumn.Layout.EmbeddableElementBeingEdited_RowScrollRegion AndAlso _
                gridCell IsNot Nothing Then

                ' When this cell is the one being edited in the layout's editing regions, the
                ' layout's element being edited is reused so the live editor keeps its state.
                If isActiveCell AndAlso gridCell.IsInEditMode Then
                    If gridColumn.Layout.EmbeddableElementBeingEdited IsNot Nothing Then
                        embeddableElem = gridColumn.Layout.EmbeddableElementBeingEdited
                    End If
                ElseIf gridColumn.Layout.EmbeddableElementBeingEdited IsNot Nothing AndAlso _
                    embeddableElem Is gridColumn.Layout.EmbeddableElementBeingEdited Then

                    ' Another cell must not keep the layout's element being edited, so it is
                    ' dropped and a fresh one is requested below.
                    embeddableElem = Nothing
                End If
            End If

            ' An element left over from a different editor can't be reused.
            If embeddableElem IsNot Nothing AndAlso embeddableElem.Editor IsNot editor Then
                embeddableElem = Nothing
            End If

            ' Space is reserved whenever edit elements are included, and the element returned, new
            ' or reused, becomes the only editor child, covering the work rect left after any edit
            ' button.
            embeddableElem = editor.GetEmbeddableElement(Me, gridColumn.EditorOwnerInfo, EmbeddableEditorOwnerInfo.GetOwnerContext(Me), _
                includeEditElements, includeEditElements OrElse reserveSpaceForEditElements, False, embeddableElem)
            embeddableElem.Rect = workRect
            MyBase.ChildElements.Add(embeddableElem)
        End If
    End Sub

    ''' <summary>
    ''' Uses the layout's cached cell appearance, which OnBeforeDraw and OnAfterDraw mark dirty
    ''' around each paint.
    ''' </summary>
    Protected Overrides Sub InitAppearance(ByRef appData As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        Me.Column.Layout.ResolvedCachedCellAppearance(Me.Row, Me.Column, appData, requestedProps)
    End Sub

    ''' <summary>
    ''' Mouse-down handler for the embedded editor element; setting EatMessage stops the editor from
    ''' also processing the press. Elements in the row-layout designer ignore it entirely.
    ''' </summary>
    Friend Sub OnEmbeddableElementMouseDown(ByVal sender As Object, ByVal e As EmbeddableMouseDownEventArgs)
        If Me.RowLayoutDesignerElement Then
            Return
        End If

        Dim gridCell As UltraGridCell = Me.Cell
        Dim gridColumn As UltraGridColumn = Me.Column
        Dim gridRow As UltraGridRow = Me.Row

        If gridRow Is Nothing OrElse gridColumn Is Nothing OrElse gridCell Is Nothing Then
            Return
        End If

        ' With Ctrl held, a left click is ignored. Otherwise And binds tighter than Or, so the
        ' condition below reads: (a button press whose resolved editor supports a dropdown) OR the
        ' band's click action is Edit.
        If MouseButtons.Left = e.MouseArgs.Button Then
            ' In multiselect mode, when you ctrl+click, it's a bug to change the
            ' selection. So just return if the control key is pressed.
            '
            If (System.Windows.Forms.Control.ModifierKeys And Keys.Control) = Keys.Control Then
                Return
            End If

            ' Clicking the dropdown button, or clicking a cell whose click action is
            ' Edit, enters edit mode.
            '
            If e.IsButton AndAlso gridCell.EditorResolved IsNot Nothing AndAlso gridCell.EditorResolved.SupportsDropDown OrElse _
                CellClickAction.Edit = gridColumn.Band.CellClickActionResolved Then

                ' If the cell is already in edit mode the press is eaten; if it cannot enter edit
                ' mode, the press falls through to the editor uneaten.
                If Not gridCell.IsInEditMode Then
                    ' if we're not in edit mode, then try to enter it
                    If gridCell.CanEnterEditMode Then
                        ' Activates the cell, which may put it in edit mode, then moves focus to
                        ' the editor if editing actually started.
                        gridCell.SetFocusAndActivate(True, True)
                        EnsureEditControlFocused()

                        ' Eat the mouse down event.
                        '
                        e.EatMessage = True
                        Return
                    End If
                Else
                    ' already in edit mode, so there's nothing to do
                    '
                    e.EatMessage = True
                    Return
                End If
            End If
        Else
            ' For other buttons, a press on the cell being edited keeps the editor focused; a
            ' press anywhere else takes the active cell out of edit mode.
            Dim activeCell As UltraGridCell = Me.Column.Layout.ActiveCell

            If activeCell Is gridCell AndAlso gridCell.IsInEditMode Then
                EnsureEditControlFocused()
                e.EatMessage = True
                Return
            End If

            If activeCell IsNot Nothing Then
                activeCell.ExitEditMode()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scales an image down to fit the work rect without distortion, never enlarges it, and aligns
    ''' it inside the rect; nothing is set when the image or the rect has a zero size.
    ''' </summary>
    Friend Shared Sub PositionImageElement(ByVal cellImage As System.Drawing.Image, _
        ByVal imageElem As ImageUIElement, _
        ByVal workRect As Rectangle, _
        ByVal horizontalAlign As HAlign, _
        ByVal verticalAlign As VAlign)

        ' Scale the image so it fits into the cell
        '
        Dim imageSize As Size = cellImage.Size

        If imageSize.Height > 0 AndAlso imageSize.Width > 0 AndAlso workRect.Height > 0 AndAlso workRect.Width > 0 Then

            ' A one-pixel inset is applied only when both sides exceed 4, so tiny cells keep their
            ' whole area.
            If (workRect.Height > 4 AndAlso workRect.Width > 4) Then
                workRect.Inflate(-1, -1)
            End If

            ' Get the smallest ratio between the heights and widths and use 
            ' that as the scale factor to avoid distortion.
            '
            Dim vScale As Double = CDbl(workRect.Width) / CDbl(imageSize.Width)
            ' The smaller ratio fits both dimensions. For example, a 100x100 image in a 50x20 rect
            ' (48x18 after the inset) gives ratios 0.48 and 0.18, so the image becomes 18x18.
            Dim hScale As Double = CDbl(workRect.Height) / CDbl(imageSize.Height)
            Dim scale As Double = System.Math.Min(vScale, hScale)

            If scale < 1 Then
                ' Fix truncates, and Max keeps each side at least 1 pixel for extreme ratios.
                imageSize.Width = System.Math.Max(1, CInt(Fix(scale * imageSize.Width)))
                imageSize.Height = System.Math.Max(1, CInt(Fix(scale * imageSize.Height)))
            End If

            ' position the image
            '
            Dim r As Rectangle = New Rectangle(workRect.Location, imageSize)

            ' Default alignment means centered both ways.
            If horizontalAlign = HAlign.Default Then
                horizontalAlign = HAlign.Center
            End If

            If verticalAlign = VAlign.Default Then
                verticalAlign = VAlign.Middle
            End If

            DrawUtility.AdjustHAlign(horizontalAlign, r, workRect)
            DrawUtility.AdjustVAlign(verticalAlign, r, workRect)

            imageElem.Image = cellImage
            imageElem.Scaled = True
            imageElem.Rect = r
        End If
    End Sub

    ' The layout caches the most frequently used appearance data while drawing
    ' a cell, so clear that cached data before and after drawing.
    '
    Protected Overrides Sub OnBeforeDraw()
        ' The cache is marked dirty before and after each paint so appearance values cached for
        ' one cell never carry over to another.
        MyBase.OnBeforeDraw()

        If Not Me.Column Is Nothing Then
            Me.Column.Layout.DirtyCachedCellAppearanceData()
        End If
    End Sub

    Protected Overrides Sub OnAfterDraw(ByRef drawParams As UIElementDrawParams)
        MyBase.OnAfterDraw(drawParams)

        If Not Me.Column Is Nothing Then
            Me.Column.Layout.DirtyCachedCellAppearanceData()
        End If
    End Sub

    ''' <summary>
    ''' Returns the style CalcBorderSides copied from the cell area during the last positioning
    ''' pass.
    ''' </summary>
    Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle
        Get
            Return Me.cellBorderStyle
        End Get
    End Property

    ' Takes in the col scroll region because with fixed headers it's a little
    ' slow to derive it here.
    '
    Private Overloads Sub CalcBorderSides(ByVal csr As ColScrollRegion)
        ' All sides start on; XOR below clears a side bit that is set, as each side's first toggle
        ' is applied to this starting value.
        Me.borderSidesValue = Border3DSide.All

        Dim col As UltraGridColumn = Me.Column
        ' The direct parent is normally the cell area; otherwise the nearest cell-area ancestor is
        ' used.
        Dim area As RowCellAreaUIElement = TryCast(Me.parentElement, RowCellAreaUIElement)

        If area Is Nothing Then
            area = DirectCast(MyBase.Parent.GetAncestor(GetType(RowCellAreaUIElement)), RowCellAreaUIElement)
        End If

        Me.cellBorderStyle = area.cellBorderStyle

        ' Reset the clip self rect if the area is not using fixed headers or the band
        ' uses row layout.
        '
        If Not area.usingFixedHeaders OrElse col.Band.UseRowLayoutResolved Then
            ' Self-clipping is only kept for fixed-header areas outside row layout.
            Me.clipSelfRect = Rectangle.Empty
        End If

        ' If cell spacing is 0, then merge the borders with the adjacent elements.
        ' 
        If area.cellSpacingResolved = 0 AndAlso col.Layout.CanMergeAdjacentBorders(Me.cellBorderStyle) Then
            ' Row-layout cells with zero spacing keep every side.
            If col.Band.UseRowLayoutResolved Then
                Return
            End If

            ' A side is dropped when the cell sits one pixel inside the matching edge of the area,
            ' because the area's own border is drawn there; for example area top 0 and cell top 1
            ' clears Top.
            If col.Layout.CanMergeAdjacentBorders(area.BorderStyle) Then
                Dim areaRect As Rectangle = area.Rect
                Dim elemRect As Rectangle = Me.Rect

                If areaRect.Top + 1 = elemRect.Top Then
                    Me.borderSidesValue = Me.borderSidesValue Xor Border3DSide.Top
                End If

                If areaRect.Bottom - 1 = elemRect.Bottom Then
                    Me.borderSidesValue = Me.borderSidesValue Xor Border3DSide.Bottom
                End If

                If areaRect.Left + 1 = elemRect.Left Then
                    Me.borderSidesValue = Me.borderSidesValue Xor Border3DSide.Left
                End If

                If areaRect.Right - 1 = elemRect.Right Then
                    Me.borderSidesValue = Me.borderSidesValue Xor Border3DSide.Right
                End If

            End If

            ' Adjacent cells share a border line, so the right side is toggled unless this is the
            ' last column or the next cell is hidden.
            If Not col.LastItem AndAlso _
                Not Me.nextCellHidden Then

                ' The last fixed header keeps its right border.
                '
                Dim includeRightBorder As Boolean = True

                ' With fixed headers, the cell under the last fixed header keeps its right border
                ' so the fixed part stays visibly separated.
                If area.usingFixedHeaders Then
                    Dim col_hdr As HeaderBase = col.Header

                    ' In a group, only the last item in its level is checked against the group's
                    ' header; other items skip the check.
                    If Not col.Group Is Nothing Then
                        If col.LastItemInLevel Then
                            col_hdr = col.Group.Header
                        Else
                            col_hdr = Nothing
                        End If
                    End If

                    If Not col_hdr Is Nothing AndAlso col.Band.IsHeaderLastFixedHeader(csr, col_hdr) Then
                        includeRightBorder = False
                    End If
                End If

                If includeRightBorder Then
                    Me.borderSidesValue = Me.borderSidesValue Xor Border3DSide.Right
                End If

            End If
        End If
    End Sub

    ' This specifies what sides of a cell have a border drawn.
    '
    Public Overrides ReadOnly Property BorderSides() As Border3DSide
        Get
            Return Me.borderSidesValue
        End Get
    End Property

    Protected Overrides Function OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        Return MyBase.OnMouseUp(e)
    End Function

    ' Gives the focus to the editor if the cell is in edit mode and the grid
    ' has focus.
    '
    Private Sub EnsureEditControlFocused()
        ' Focus moves to the editor only when the grid is an UltraGrid, this cell is the grid's
        ' active cell in edit mode, the grid has focus, and the editor can focus and is editing.
        Dim grid As UltraGrid = TryCast(Me.Column.Layout.Grid, UltraGrid)

        If Not grid Is Nothing AndAlso grid.ActiveCell Is Me.Cell AndAlso _
            Me.Cell.IsInEditMode AndAlso grid.Focused Then

            Dim editor As EmbeddableEditorBase = Me.Column.GetEditor(Me.Row)

            If Not editor Is Nothing AndAlso editor.CanFocus AndAlso editor.IsInEditMode Then
                Try
                    ' The window permission is asserted only for editor types sharing this
                    ' assembly's public key; any exception from the focus attempt is swallowed, so
                    ' a focus failure never escapes the mouse handler.
                    If DisposableObject.HasSamePublicKey(editor.GetType()) Then
                        Dim uiPerm As New UIPermission(UIPermissionWindow.AllWindows)
                        uiPerm.Assert()
                    End If

                    editor.Focus()
                Catch
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Empty override: the base class's click processing does not run for cell elements.
    ''' </summary>
    Protected Overrides Sub OnClick()
    End Sub

    Private ReadOnly Property RowLayoutDesignerElement() As Boolean
        Get
            ' Check if this cell element is a part of the row-layout designer UI.
            '
            Dim area As DataAreaUIElement = DirectCast(MyBase.GetAncestor(GetType(DataAreaUIElement)), DataAreaUIElement)
            ' True when the nearest data-area ancestor belongs to the row-layout designer; those
            ' cells take only base mouse behavior.
            Return Not area Is Nothing AndAlso area.RowLayoutDesignerElement
        End Get
    End Property

    ''' <summary>
    ''' Designer cells get only base handling. Otherwise the base handler always runs first, and its
    ''' result is returned unless a left click outside the adjustable area decides the outcome
    ''' itself.
    ''' </summary>
    Protected Overrides Function OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs, ByVal adjustableArea As Boolean, ByRef captureMouseForElement As UIElement) As Boolean
        If Me.RowLayoutDesignerElement Then
            Return MyBase.OnMouseDown(e, adjustableArea, captureMouseForElement)
        End If

        Dim baseResult As Boolean = MyBase.OnMouseDown(e, adjustableArea, captureMouseForElement)

        Dim gridCell As UltraGridCell = Me.Cell

        ' If the mouse is over an embeddable element, let that element handle
        ' the click. For example, for button style columns we need to let the
        ' button element handle the mouse down.
        '
        Dim eElem As EmbeddableUIElementBase = DirectCast(Me.GetDescendant(GetType(EmbeddableUIElementBase)), EmbeddableUIElementBase)
        ' A press inside the embedded editor element is left to that element, for example the
        ' button of a button-style column.
        If eElem IsNot Nothing Then
            If eElem.Rect.Contains(e.X, e.Y) Then
                Return baseResult
            End If
        End If

        ' Left clicks outside the resize area: Ctrl returns False so the selection is untouched,
        ' click action Edit activates the cell, focuses the editor and returns True, and anything
        ' else returns False.
        If Not adjustableArea AndAlso MouseButtons.Left = e.Button Then
            ' In multiselect mode, when you ctrl+click, it's a bug to change the
            ' selection. So just return if the control key is pressed.
            '
            If (System.Windows.Forms.Control.ModifierKeys And Keys.Control) = Keys.Control Then
                Return False
            End If

            If Me.Column.Band.CellClickActionResolved = CellClickAction.Edit Then
                gridCell.SetFocusAndActivate(True, True)
                EnsureEditControlFocused()

                Return True
            End If

            Return False
        End If

        ' Other buttons, or presses in the resize area, keep focus on the cell being edited or
        ' take a different active cell out of edit mode.
        Dim activeCell As UltraGridCell = Me.Column.Layout.ActiveCell

        If activeCell Is gridCell AndAlso gridCell.IsInEditMode Then
            EnsureEditControlFocused()
        ElseIf activeCell IsNot Nothing Then
            activeCell.ExitEditMode()
        End If

        Return baseResult
    End Function

    ' Returns the bounds of the cell's text as it would be drawn by the text element.
    '
    Private Function GetTextSize(ByVal textElement As DependentTextUIElement) As Rectangle
        ' Measures the cell text in the font and alignment of the resolved appearance, then
        ' returns a rectangle of that size placed by horizontal alignment; empty text or an empty
        ' text element gives Rectangle.Empty.
        Dim gridColumn As UltraGridColumn = Me.Column

        If gridColumn IsNot Nothing Then
            Dim cellText As String = gridColumn.GetCellText(Me.Row)

            If cellText Is Nothing Then
                cellText = String.Empty
            End If

            ' A Nothing text is treated as empty and, like any empty string, gives no rectangle.
            If cellText.Length < 1 Then
                Return Rectangle.Empty
            End If

            Dim appData As AppearanceData = New AppearanceData()
            Dim cellClipRect As Rectangle = Rectangle.Empty

            ' Called for the appearance it resolves into appData; the clip rectangle it fills is
            ' not used here.
            Me.Row.GetCellRect(Me.Column, cellClipRect, appData)

            Dim textRect As Rectangle = textElement.RectInsideBorders

            If textRect.IsEmpty Then
                Return Rectangle.Empty
            End If

            ' create font object if needed
            '
            Dim textFont As Font = Me.Column.Layout.Grid.Font
            Dim fontToDispose As Font = Nothing

            ' A font is created only when the appearance carries font data, and only a created
            ' font is disposed below; the grid's own font is never disposed.
            If appData.HasFontData Then
                fontToDispose = appData.CreateFont(textFont)
                If fontToDispose IsNot Nothing Then
                    textFont = fontToDispose
                End If
            End If

            ' Single-line elements measure without wrapping, and vertical text is measured in the
            ' vertical direction, to match how the element draws.
            Dim formatFlags As StringFormatFlags = 0

            If Not textElement.MultiLine Then
                formatFlags = formatFlags Or StringFormatFlags.NoWrap
            End If

            If textElement.Vertical Then
                formatFlags = formatFlags Or StringFormatFlags.DirectionVertical
            End If

            Dim textFormat As StringFormat = New StringFormat(formatFlags)

            ' Default or other alignments leave the StringFormat's defaults, and the offset step
            ' below moves nothing for them.
            Select Case appData.TextHAlign
                Case HAlign.Left
                    textFormat.Alignment = StringAlignment.Near
                Case HAlign.Right
                    textFormat.Alignment = StringAlignment.Far
                Case HAlign.Center
                    textFormat.Alignment = StringAlignment.Center
            End Select

            Select Case appData.TextVAlign
                Case VAlign.Top
                    textFormat.LineAlignment = StringAlignment.Near
                Case VAlign.Bottom
                    textFormat.LineAlignment = StringAlignment.Far
                Case VAlign.Middle
                    textFormat.LineAlignment = StringAlignment.Center
            End Select

            ' measure text
            '
            Dim grObj As Graphics = DrawUtility.GetCachedGraphics(gridColumn.Layout.Grid)
            ' The cached graphics and the format are released straight after measuring; the size
            ' is truncated by ToSize.
            Dim textSize As Size = grObj.MeasureString(cellText, textFont, textRect.Location, textFormat).ToSize()
            DrawUtility.ReleaseCachedGraphics(grObj)
            textFormat.Dispose()

            ' free the font if we created one
            If fontToDispose IsNot Nothing Then
                fontToDispose.Dispose()
            End If

            ' redefine the text rect to the bounds of the string
            textRect.Size = textSize

            ' Left text is moved 2 pixels right, right text ends 2 pixels inside the cell, and
            ' centered text is shifted by half the spare width: a 40-wide text in a 100-wide cell
            ' moves 30 pixels right.
            Dim availableWidth, textWidth As Integer
            Select Case appData.TextHAlign
                Case HAlign.Left
                    textRect.Offset(2, 0)
                Case HAlign.Right
                    textRect.X = (Me.Rect.Right - textRect.Width - 2)
                Case HAlign.Center
                    availableWidth = textRect.Width
                    textWidth = Me.Rect.Width
                    textRect.X += (textWidth - availableWidth) \ 2
            End Select

            Return textRect
        End If

        Return Rectangle.Empty
    End Function

    ' The tool-tip is displayed automatically if the cell's contents cannot be
    ' displayed fully.
    '
    Protected Overrides ReadOnly Property WantsMouseHoverNotification() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Checks once per mouse enter whether the cell content is cut off and, if so, shows the grid's
    ''' tooltip using the editor, the text element or a plain measurement, in that order.
    ''' </summary>
    Protected Overrides Sub OnMouseHover()
        ' The tooltip is shown only once per mouse enter.
        '
        If hasAlreadyShownTheToolTipSinceMouseHover Then
            Return
        End If

        Dim grid As UltraGrid = TryCast(Me.Column.Layout.Grid, UltraGrid)
        If grid Is Nothing Then
            Return
        End If

        ' No tooltip while the grid holds mouse capture, for example during a drag.
        If grid.Capture Then
            Return
        End If

        grid.PointToClient(System.Windows.Forms.Control.MousePosition)

        ' Buttons that are shown on mouse enter need the child elements to be repositioned.
        '
        If Me.Column.ButtonDisplayStyle = ButtonDisplayStyle.OnMouseEnter Then
            ' Repositioning lets PositionChildElements add the hover-only edit buttons now that
            ' isMouseOverCell is set.
            Me.DirtyChildElements()
        End If

        ' Flag to indicate if the tooltip needs to be displayed
        '
        Dim doToolTip As Boolean = False

        ' Tooltips apply only when the band's tip style is not Hide and the cell is not being
        ' edited.
        If TipStyle.Hide <> Me.Column.Band.TipStyleCellResolved Then
            If Not Me.HasCell OrElse Nothing Is Me.Cell OrElse Not Me.Cell.IsInEditMode Then

                ' An embedded editor element decides for itself whether its data is fully visible.
                Dim eElem As EmbeddableUIElementBase = DirectCast(Me.GetDescendant(GetType(EmbeddableUIElementBase)), EmbeddableUIElementBase)

                If Not eElem Is Nothing Then
                    ' Use the IsDataFullyVisible property to determine whether to show the tooltip.
                    '
                    doToolTip = Not eElem.IsDataFullyVisible
                Else
                    Dim eText As DependentTextUIElement = DirectCast(Me.GetDescendant(GetType(DependentTextUIElement)), DependentTextUIElement)
                    Dim bd As UltraGridBand = Me.Column.Band
                    If Not eText Is Nothing AndAlso Not bd Is Nothing Then
                        Dim appData As New AppearanceData
                        Dim cellClipRect As Rectangle = Rectangle.Empty

                        Me.Row.GetCellRect(Me.Column, cellClipRect, appData)

                        ' The visible area is the cell's clip rectangle intersected with the text
                        ' element, so text scrolled partly out of view counts as cut off.
                        Dim cr2 As Rectangle = Me.ClipRect
                        cr2.Intersect(eText.Rect)
                        Dim origWidth As Integer = cr2.Width
                        Dim origHeight As Integer = cr2.Height

                        Dim textRect As Rectangle = GetTextSize(eText)

                        ' The measured rect is first trimmed for rounding: 50x16 at (10,5) becomes
                        ' 49x12 at (11,7). A tooltip is needed if it then extends past either
                        ' visible edge, is at least as wide as the visible part, or is taller.
                        If textRect.IsEmpty Then
                            doToolTip = False
                        Else
                            ' Compensate for rounding in the text measurement.
                            textRect.Inflate(-1, -2)
                            textRect.Width += 1

                            ' Compare the text size rect with the visible rect.
                            If textRect.Left < cr2.Left OrElse textRect.Right > cr2.Right OrElse _
                                textRect.Width >= origWidth OrElse textRect.Height > origHeight Then

                                doToolTip = True
                            Else
                                doToolTip = False
                            End If
                        End If
                    ElseIf CellDisplayStyle.FullEditorDisplay <> Me.currentDisplayStyle Then
                        ' With neither element and no full-editor display, the tooltip is assumed
                        ' to be needed here; the show step below measures again before actually
                        ' showing it.
                        doToolTip = True
                    End If
                End If
            End If
        End If

        If doToolTip Then

            ' The tooltip object may be Nothing; the flag after this block is set regardless.
            Dim toolTipObj As ToolTip = grid.TooltipTool

            If Not toolTipObj Is Nothing Then
                Dim eElem As EmbeddableUIElementBase = DirectCast(Me.GetDescendant(GetType(EmbeddableUIElementBase)), EmbeddableUIElementBase)

                ' Editor-backed tooltips cover the whole cell in screen coordinates and let the
                ' editor render the content.
                If Not eElem Is Nothing Then
                    Dim elemRect As Rectangle = Me.Rect

                    toolTipObj.Show(grid.RectangleToScreen(elemRect), True, True, True, Rectangle.Empty, False, False, eElem.Editor, eElem.Owner, eElem.OwnerContext)
                    Me.showingToolTip = True
                Else
                    Dim eText As DependentTextUIElement = DirectCast(Me.GetDescendant(GetType(DependentTextUIElement)), DependentTextUIElement)

                    If Not eText Is Nothing Then
                        Dim appData As New AppearanceData
                        Dim cellClipRect As Rectangle = Rectangle.Empty
                        Me.Row.GetCellRect(Me.Column, cellClipRect, appData)

                        ' create font object if needed
                        '
                        Dim tipFont As Font = Me.Column.Layout.Grid.Font
                        Dim fontToDispose As Font = appData.CreateFont(tipFont)

                        If Not fontToDispose Is Nothing Then
                            tipFont = fontToDispose
                        End If

                        ' Text rect
                        ' 
                        Dim cr As Rectangle = Me.ClipRect
                        ' The text tooltip starts at the clip rectangle's corner, one pixel
                        ' higher, and is at least as tall as the visible cell.
                        Dim textRect As Rectangle = Me.GetTextSize(eText)
                        textRect.X = cr.X
                        textRect.Y = cr.Y - 1

                        If textRect.Height < cr.Height Then
                            textRect.Height = cr.Height
                        End If

                        ' Text
                        '
                        Dim cellText As String = Me.Column.GetCellText(Me.Row)
                        textRect = Me.Column.Layout.Grid.RectangleToScreen(textRect)
                        toolTipObj.SetMargin(1, 1, 1, 1)
                        toolTipObj.ToolTipText = cellText
                        toolTipObj.Font = tipFont

                        toolTipObj.Show(textRect, 0, False, False, True, Rectangle.Empty, False, False)
                        Me.showingToolTip = True

                        ' free up the font
                        If Not fontToDispose Is Nothing Then
                            fontToDispose.Dispose()
                        End If

                    ElseIf CellDisplayStyle.FullEditorDisplay <> Me.currentDisplayStyle Then
                        ' Only the font, alignment and trimming appearance is resolved, which is
                        ' all the measurement below needs.
                        Dim appDataLocal As New AppearanceData
                        Dim appDataFlagsLocal As AppearancePropFlags = AppearancePropFlags.FontData Or AppearancePropFlags.TextHAlign Or _
                            AppearancePropFlags.TextVAlign Or AppearancePropFlags.TextTrimming

                        Me.InitAppearance(appDataLocal, appDataFlagsLocal)

                        ' create font object if needed
                        '
                        Dim tipFont As Font = Me.Column.Layout.Grid.Font
                        Dim fontToDispose As Font = appDataLocal.CreateFont(tipFont)

                        If Not fontToDispose Is Nothing Then
                            tipFont = fontToDispose
                        End If

                        ' Multi-line cells are measured wrapped to the inner width, single-line
                        ' cells unconstrained, and the size is rounded up with Ceiling.
                        Dim measureGraphics As Graphics = DrawUtility.GetCachedGraphics(Me.Control)
                        Dim needToolTip As Boolean = False
                        Dim cellGraphicsText As String = Me.GetCellTextHelper()

                        If Not measureGraphics Is Nothing Then
                            ' Take multi-line cells into account when calculating the required size.
                            '
                            Dim requiredSize As Size = Size.Ceiling(If(Me.Column.EditorOwnerInfo.IsMultiLine(Me), _
                                measureGraphics.MeasureString(cellGraphicsText, tipFont, Me.RectInsideBorders.Width), measureGraphics.MeasureString(cellGraphicsText, tipFont)))
                            Dim actualSize As Rectangle = Me.ClipRect

                            ' If the text fits, no tooltip appears, but the flag below is still
                            ' set, so this mouse enter won't check again.
                            If actualSize.Width < requiredSize.Width OrElse actualSize.Height < requiredSize.Height Then
                                needToolTip = True
                            End If

                            DrawUtility.ReleaseCachedGraphics(measureGraphics)
                            measureGraphics = Nothing
                        End If

                        If needToolTip Then
                            toolTipObj.SetMargin(1, 1, 1, 1)
                            toolTipObj.ToolTipText = cellGraphicsText
                            toolTipObj.Font = tipFont

                            If Not fontToDispose Is Nothing Then
                                fontToDispose.Dispose()
                            End If

                            ' Cleared so the disposal after this block doesn't run a second time
                            ' on the same font.
                            fontToDispose = Nothing

                            Dim editor As EmbeddableEditorBase = Me.Column.GetEditor(Me.Row)

                            ' With an editor the tooltip renders through it, with this element as
                            ' owner context; otherwise a plain text tooltip covers the cell.
                            If Not editor Is Nothing Then
                                toolTipObj.Show(grid.RectangleToScreen(Me.Rect), True, True, True, Rectangle.Empty, False, False, editor, _
                                 Me.Column.EditorOwnerInfo, Me)
                            Else
                                toolTipObj.Show(grid.RectangleToScreen(Me.Rect), 0, True, True, True, Rectangle.Empty, False, False)
                            End If

                            ' Remember that the tooltip is showing so it can be hidden
                            ' when the mouse leaves the cell.
                            '
                            Me.showingToolTip = True
                        End If

                        If Not fontToDispose Is Nothing Then
                            fontToDispose.Dispose()
                        End If
                    End If
                End If
            End If

            ' We don't want to keep checking once we've shown the tooltip.
            '
            hasAlreadyShownTheToolTipSinceMouseHover = True
        End If
    End Sub

    '/ <summary>
    '/ Called when the mouse enters the cell's screen area
    '/ </summary>
    Protected Overrides Sub OnMouseEnter()
        ' Repositioning is needed because edit buttons for OnMouseEnter columns depend on this
        ' flag.
        Me.isMouseOverCell = True

        ' Invalidate the child elements as those may be drawn based on whether
        ' the mouse is over the cell.
        '
        Me.DirtyChildElements()

        ' Allow the tooltip to be shown again for this mouse enter.
        '
        Me.hasAlreadyShownTheToolTipSinceMouseHover = False
    End Sub

    '/ <summary>
    '/ Called when the mouse leaves the cell's screen area
    '/ </summary>
    Protected Overrides Sub OnMouseLeave()
        ' Cleared before the grid check, so the flag is reset even when the grid is not an
        ' UltraGrid.
        Me.isMouseOverCell = False

        Dim grid As UltraGrid = TryCast(Me.Column.Layout.Grid, UltraGrid)
        If grid Is Nothing Then
            Return
        End If

        ' If the tooltip was being shown, hide it.
        If Me.showingToolTip AndAlso grid.HasTooltipTool Then
            ' The flag is cleared before hiding, and only a tooltip this element showed is hidden.
            Me.showingToolTip = False

            Dim toolTipObj As ToolTip = grid.TooltipTool
            If Not toolTipObj Is Nothing Then
                toolTipObj.Hide()
            End If
        End If

        ' Invalidate the child elements as those may be drawn based on whether
        ' the mouse is over the cell.
        '
        Me.DirtyChildElements()
    End Sub

#End Region ' Methods

    Public Overrides ReadOnly Property SelectableItem() As Infragistics.Shared.ISelectableItem
        Get
            ' With RowSelect, clicking a cell selects its row; otherwise the cell, which may be
            ' Nothing, is the selectable item.
            If Me.Column.Band.CellClickActionResolved = CellClickAction.RowSelect Then
                Return Me.Row
            End If

            Return Me.Cell
        End Get
    End Property

    ' If the band uses row layout and the column allows cell sizing then cell
    ' elements are adjustable.
    '
    Public Overrides ReadOnly Property Adjustable() As Boolean
        Get
            ' Resizing applies only to row-layout bands whose column allows cell sizing in some
            ' direction; a missing row or column makes it False.
            Dim band As UltraGridBand = If(Me.Row IsNot Nothing, Me.Row.Band, Nothing)

            Return Not band Is Nothing AndAlso Not Me.Column Is Nothing AndAlso band.UseRowLayoutResolved AndAlso _
              RowLayoutSizing.None <> Me.Column.RowLayoutColumnInfo.AllowCellSizingResolved
        End Get
    End Property

    Public Overrides Sub ApplyAdjustment(ByVal delta As Point)
        ' Every adjustment first checks Adjustable, so a layout change during a drag cancels the
        ' resize.
        If Not Me.Adjustable Then
            Return
        End If

        ' Exit edit mode before resizing.
        '
        Dim gridLayout As UltraGridLayout = Me.Row.Band.Layout
        ' The edit is ended first; if the cell is still in edit mode afterwards, for example
        ' because leaving it was cancelled, the resize is abandoned.
        If Not gridLayout.ActiveCell Is Nothing AndAlso gridLayout.ActiveCell.IsInEditMode Then
            gridLayout.ActiveCell.ExitEditMode()

            If Not gridLayout.ActiveCell Is Nothing AndAlso gridLayout.ActiveCell.IsInEditMode Then
                Return
            End If
        End If

        ' The delta is applied to the column's layout item within the current container size.
        Me.Row.Band.ResizeLayoutItem(Me.Column, GetLayoutContainerSize(), delta)
    End Sub

    Public Overrides Sub GetAdjustmentRange(ByVal pt As Point, ByRef range As UIElementAdjustmentRangeParams)
        ' The base range is filled first, and then the resize limits from the band's layout
        ' replace its delta values.
        MyBase.GetAdjustmentRange(pt, range)

        Dim band As UltraGridBand = Me.Row.Band
        If band Is Nothing Then
            Return
        End If

        Dim cellRect As Rectangle = Me.Rect
        ' Cell spacing is added around the cell so the limits apply to the outer size of the
        ' layout item.
        cellRect.Inflate(Me.Column.Band.CellSpacingResolved, Me.Column.Band.CellSpacingResolved)

        MyBase.GetAncestor(GetType(RowColRegionIntersectionUIElement))

        ' The desktop work area around the middle of the cell's right edge limits how far the cell
        ' may grow.
        Dim avail As Rectangle = UIElement.GetDeskTopWorkArea(New Rectangle(cellRect.Right - 1, cellRect.Top + cellRect.Height \ 2, 1, 1))

        Dim reqMinHOuter As Integer = 0
        Dim reqMaxHOuter As Integer = 0
        Dim reqMinVOuter As Integer = 0
        Dim reqMaxVOuter As Integer = 0
        band.GetLayoutItemResizeRange(Me.Column, GetLayoutContainerSize(), reqMinHOuter, reqMaxHOuter, reqMinVOuter, _
          reqMaxVOuter)

        ' Bound the adjustment bars by the data area and the control element.
        '
        Dim dataArea As DataAreaUIElement = DirectCast(MyBase.GetAncestor(GetType(DataAreaUIElement)), DataAreaUIElement)
        Dim controlRect As Rectangle = MyBase.ControlElement.Rect
        ' Adjustment bars are confined to the data area inside the control, or to the control when
        ' there is no data area.
        Dim lineBounds As Rectangle = Rectangle.Intersect(controlRect, If(Not dataArea Is Nothing, dataArea.RectInsideBorders, controlRect))

        ' Configure the left/right and up/down ranges if this element supports each
        ' respective adjustment at the given point.
        '
        If Me.SupportsLeftRightAdjustmentsFromPoint(pt) Then
            ' Shrinking stops at the minimum width: a 100-wide outer rect with minimum 30 allows a
            ' delta of -70, and Min keeps the value at 0 or less.
            range.maxDeltaLeft = Math.Min(0, cellRect.Left + reqMinHOuter - cellRect.Right)

            ' With a maximum of 150 and width 100, growth is capped at 50 unless the work-area
            ' edge is closer; a zero maximum means only the work area limits it.
            If reqMaxHOuter > 0 Then
                ' Growth is allowed up to the smaller of the work-area edge and the maximum
                ' size.
                range.maxDeltaRight = Math.Max(0, Math.Min(avail.Right - cellRect.Right, reqMaxHOuter - cellRect.Width))
            Else
                range.maxDeltaRight = Math.Max(0, avail.Right - cellRect.Right)
            End If

            ' Configure the top and bottom of the left/right adjustment bar.
            ' 
            range.leftRightAdjustmentBar.Y = lineBounds.Top
            range.leftRightAdjustmentBar.Height = lineBounds.Bottom - lineBounds.Top
        End If

        If Me.SupportsUpDownAdjustmentsFromPoint(pt) Then
            ' The vertical range follows the same rules with the minimum and maximum heights and
            ' the work area's bottom edge.
            range.maxDeltaUp = Math.Min(0, cellRect.Top + reqMinVOuter - cellRect.Bottom)

            If reqMaxVOuter > 0 Then
                range.maxDeltaDown = Math.Max(0, Math.Min(reqMaxVOuter - cellRect.Height, avail.Bottom - cellRect.Bottom))
            Else
                range.maxDeltaDown = Math.Max(0, avail.Bottom - cellRect.Bottom)
            End If

            ' Configure the left and right of the up/down adjustment bar.
            ' 
            range.upDownAdjustmentBar.X = lineBounds.Left
            range.upDownAdjustmentBar.Width = lineBounds.Right - lineBounds.Left
        End If
    End Sub

    ''' <summary>
    ''' Horizontal resizing needs base support, an adjustable cell, a band, and Horizontal or Both
    ''' cell sizing; designer cells refuse it while only Ctrl is held.
    ''' </summary>
    Public Overrides Function SupportsLeftRightAdjustmentsFromPoint(ByVal pt As Point) As Boolean
        ' Determines if the adjustment can be made horizontally from the point.
        '
        If Not MyBase.SupportsLeftRightAdjustmentsFromPoint(pt) Then
            Return False
        End If

        If Not Me.Adjustable Then
            Return False
        End If

        Dim band As UltraGridBand = Me.Row.Band
        If band Is Nothing Then
            Return False
        End If

        If RowLayoutSizing.Horizontal <> Me.Column.RowLayoutColumnInfo.AllowCellSizingResolved AndAlso _
            RowLayoutSizing.Both <> Me.Column.RowLayoutColumnInfo.AllowCellSizingResolved Then

            Return False
        End If

        If Me.RowLayoutDesignerElement AndAlso Keys.Control = System.Windows.Forms.Control.ModifierKeys Then
            Return False
        End If

        Dim reqMinHOuter As Integer = 0
        Dim reqMaxHOuter As Integer = 0
        Dim reqMinVOuter As Integer = 0
        Dim reqMaxVOuter As Integer = 0
        band.GetLayoutItemResizeRange(Me.Column, GetLayoutContainerSize(), reqMinHOuter, reqMaxHOuter, reqMinVOuter, _
          reqMaxVOuter)

        ' A nonzero minimum equal to the maximum means a fixed width, so there is nothing to drag.
        If (0 <> reqMinHOuter) AndAlso (0 <> reqMaxHOuter) AndAlso (reqMinHOuter = reqMaxHOuter) Then
            Return False
        End If

        Return True
    End Function

    Public Overrides Function SupportsUpDownAdjustmentsFromPoint(ByVal pt As Point) As Boolean
        ' Determines if the adjustment can be made vertically from the point.
        '
        If Not MyBase.SupportsUpDownAdjustmentsFromPoint(pt) Then
            Return False
        End If

        If Not Me.Adjustable Then
            Return False
        End If

        Dim band As UltraGridBand = Me.Row.Band
        If band Is Nothing Then
            Return False
        End If

        If RowLayoutSizing.Vertical <> Me.Column.RowLayoutColumnInfo.AllowCellSizingResolved AndAlso _
            RowLayoutSizing.Both <> Me.Column.RowLayoutColumnInfo.AllowCellSizingResolved Then

            Return False
        End If

        If Me.RowLayoutDesignerElement AndAlso Keys.Control = System.Windows.Forms.Control.ModifierKeys Then
            Return False
        End If

        Dim reqMinHOuter As Integer = 0
        Dim reqMaxHOuter As Integer = 0
        Dim reqMinVOuter As Integer = 0
        Dim reqMaxVOuter As Integer = 0
        band.GetLayoutItemResizeRange(Me.Column, GetLayoutContainerSize(), reqMinHOuter, reqMaxHOuter, reqMinVOuter, _
          reqMaxVOuter)

        ' Vertically only the maximum must be nonzero: a minimum of 0 equal to a maximum of 0
        ' means no limit and still allows resizing.
        If (0 <> reqMaxVOuter) AndAlso (reqMinVOuter = reqMaxVOuter) Then
            Return False
        End If

        Return True
    End Function

    Private Function GetLayoutContainerSize() As Size
        ' Without a cell-area ancestor the container size is Size.Empty.
        Dim rcArea As RowCellAreaUIElement = DirectCast(MyBase.GetAncestor(GetType(RowCellAreaUIElement)), RowCellAreaUIElement)

        If Not rcArea Is Nothing Then
            Return rcArea.GetLayoutContainerSize()
        End If

        Return Size.Empty
    End Function

    Private ReadOnly Property SupportsAutoSizing() As Boolean
        Get
            ' Auto-sizing needs an adjustable cell in a band that is not in card view, a grid not
            ' in design mode, and a column auto-size mode other than None.
            Return Not Me.Column Is Nothing AndAlso Me.Adjustable AndAlso _
             Not Me.Column.Header.Band.CardView AndAlso _
             Not Me.Column.Header.Band.Layout.Grid.DesignMode AndAlso _
             ColumnAutoSizeMode.None <> Me.Column.AutoSizeModeResolved
        End Get
    End Property

    Public Overrides Function GetAdjustableCursor(ByVal pt As Point) As System.Windows.Forms.Cursor
        ' The layout's auto-size cursor is shown only where the cell resizes horizontally but not
        ' vertically; otherwise, or when that cursor is Nothing, the base cursor is used.
        If Me.SupportsAutoSizing AndAlso SupportsLeftRightAdjustmentsFromPoint(pt) AndAlso Not SupportsUpDownAdjustmentsFromPoint(pt) Then
            Dim cur As System.Windows.Forms.Cursor = Me.Column.Band.Layout.AutoSizeCursor
            If cur IsNot Nothing Then
                Return cur
            End If
        End If

        Return MyBase.GetAdjustableCursor(pt)
    End Function

    Protected Overrides Sub OnDoubleClick(ByVal adjustableArea As Boolean)
        MyBase.OnDoubleClick(adjustableArea)

        Dim gridRow As UltraGridRow = Me.Row
        Dim band As UltraGridBand = If(gridRow IsNot Nothing, gridRow.Band, Nothing)
        ' A double-click in the resize area auto-sizes the column's layout item across the row's
        ' parent collection, checked at the current mouse position.
        If adjustableArea AndAlso Not band Is Nothing AndAlso band.UseRowLayoutResolved AndAlso _
            Me.SupportsAutoSizing AndAlso Not Me.Control Is Nothing AndAlso _
            SupportsLeftRightAdjustmentsFromPoint(Me.Control.PointToClient(System.Windows.Forms.Control.MousePosition)) Then

            band.AutoResizeLayoutItem(Me.Column, gridRow.ParentCollection)
        End If
    End Sub

    ' Only cell elements in the active scroll region intersection are exposed
    ' to accessibility clients.
    '
    Public Overrides ReadOnly Property IsAccessibleElement() As Boolean
        Get
            ' Cells in other split regions are not exposed as accessible elements, so each cell is
            ' reported once.
            Dim isect As RowColRegionIntersectionUIElement = TryCast(MyBase.GetAncestor(GetType(RowColRegionIntersectionUIElement)), RowColRegionIntersectionUIElement)

            If Not isect Is Nothing AndAlso isect.RowScrollRegion Is Me.Column.Layout.ActiveRowScrollRegion AndAlso isect.ColScrollRegion Is Me.Column.Layout.ActiveColScrollRegion Then
                Return True
            End If

            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property AccessibilityInstance() As System.Windows.Forms.AccessibleObject
        Get
            ' Delegates to the cell's accessible object, which requires Cell to be non-Nothing.
            Return Me.Cell.AccessibilityObject
        End Get
    End Property

End Class

#End Region ' CellUIElement Class
