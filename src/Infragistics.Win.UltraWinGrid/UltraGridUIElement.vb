Imports System.Security.Permissions

''' <summary>
''' An editor whose value list and text-area events are provided by an UltraCombo. It either
''' creates that combo itself or uses one supplied by the caller.
''' </summary>
Public Class UltraGridComboEditor
    Inherits EditorWithCombo
    Implements IEmbeddableTextBoxListener

    Private comboControl As UltraCombo

    Public Sub New()
        Me.New(Nothing, Nothing)
    End Sub

    Public Sub New(ByVal defaultOwner As EmbeddableEditorOwnerBase)
        Me.New(Nothing, defaultOwner)
    End Sub

    Public Sub New(ByVal combo As UltraCombo)
        Me.New(combo, Nothing)
    End Sub

    Private createdCombo As Boolean = True
    Public Sub New(ByVal combo As UltraCombo, ByVal defaultOwner As EmbeddableEditorOwnerBase)
        MyBase.New(defaultOwner)

        Me.comboControl = combo

        ' The editor owns the combo only when none was passed in. Only an owned combo is added
        ' to and removed from the containing control, and disposed.
        Me.createdCombo = Me.comboControl Is Nothing
    End Sub

    Public ReadOnly Property Control() As UltraCombo
        Get
            If Me.comboControl Is Nothing Then
                ' Make sure that the control is only created once.
                Me.comboControl = New UltraCombo(Me)
                ' The combo is parented to the owner's control during edit mode. An empty size
                ' keeps it from taking any area there.
                Me.comboControl.Size = Size.Empty
            End If
            Return Me.comboControl
        End Get
    End Property

    Public Overrides ReadOnly Property ValueList() As IValueList
        Get
            ' Reading the value list creates the owned combo if it does not exist yet.
            Return Me.Control
        End Get
    End Property

    Public Overrides Function Clone(ByVal defaultOwner As EmbeddableEditorOwnerBase) As EmbeddableEditorBase
        ' The clone shares this editor's combo if it already exists, and does not own it. If
        ' the combo has not been created yet, the clone gets Nothing and creates its own.
        Dim editor As New UltraGridComboEditor(Me.comboControl, defaultOwner)
        editor.InitializeFrom(Me)

        Return editor
    End Function

    Protected Overloads Overrides ReadOnly Property ResetValueListOnExitEditMode() As Boolean
        Get
            Return False
        End Get
    End Property

    Protected Overrides Sub OnTextBoxMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnTextBoxMouseWheel(e)

        Dim loc As Point = Me.MapTextBoxPtToCombo(New Point(e.X, e.Y))
        Dim args As New MouseEventArgs(e.Button, e.Clicks, loc.X, loc.Y, e.Delta)
        ' This reads the field directly, so the combo must already exist. For an owned combo,
        ' OnAfterEnterEditMode creates it through Control.
        Me.comboControl.InvokeTextBoxEvent(UltraCombo.TextBoxEvent.MouseWheel, args)
    End Sub

    Private Function MapTextBoxPtToCombo(ByVal textboxPt As Point) As Point
        Dim tb As System.Windows.Forms.Control = Me.TextBox
        Dim cb As System.Windows.Forms.Control = Me.comboControl

        If tb IsNot Nothing AndAlso cb IsNot Nothing _
            AndAlso Not tb.IsDisposed AndAlso Not cb.IsDisposed Then
            ' The text box and the combo have different client origins, so the point is mapped
            ' through screen coordinates.
            Dim scrPt As Point = tb.PointToScreen(textboxPt)
            Return cb.PointToClient(scrPt)
        Else
            ' If either control is missing or disposed, the point is passed on unchanged.
            Return textboxPt
        End If
    End Function

    Protected Overrides Overloads Sub OnAfterEnterEditMode()
        Me.VerifyNotDisposed()

        MyBase.OnAfterEnterEditMode()

        If Me.createdCombo Then
            ' Add the Combo to the containing control
            Dim containingControl As System.Windows.Forms.Control = Me.ElementBeingEdited.Owner.GetControl(Me.ElementBeingEdited.OwnerContext)
            ' The combo is added to the owner's control before CreateControl, so its handle is
            ' created as a child of that control. Data source attachment is checked only after
            ' this.
            containingControl.Controls.Add(Me.Control)

            If Not Me.Control.Created Then
                Me.Control.CreateControl()
            End If
            Me.Control.VerifyDataSourceAttached()
        End If
    End Sub

    Protected Overrides Overloads Sub OnAfterExitEditMode()
        MyBase.OnAfterExitEditMode()

        ' Clearing Parent detaches the owned combo but keeps it alive. Control reuses it on
        ' the next edit.
        If Me.createdCombo Then
            ' Take the Combo out of the containing control
            Me.Control.Parent = Nothing
        End If
    End Sub

    Protected Overrides Overloads Sub OnDispose()
        If Me.createdCombo _
            AndAlso Me.comboControl IsNot Nothing AndAlso Not Me.comboControl.Disposing AndAlso Not Me.comboControl.IsDisposed Then
            ' Only dispose the control if it was implicitly created through
            ' our Control property. 
            Me.comboControl.Dispose()
            ' Once the field is cleared, a later read of Control would create a new combo. The
            ' checks above keep a combo that is already disposing from being disposed a second
            ' time.
            Me.comboControl = Nothing
        End If

        MyBase.OnDispose()
    End Sub

#Region "IEmbeddableTextBoxListener Interface"

    ' The methods in this section get called when the mouse acts on the text area
    ' of the editor. They forward the notifications to the UltraCombo, which raises
    ' the corresponding events for the text area.
    ' Mouse coordinates are relative to the text region, so they are mapped
    ' to the combo's client area first.

#Region "OnClick and OnDoubleClick"

    ' Method called when the mouse is clicked and the mouse cursor is 
    ' inside the text area of the editor. 
    Private Sub OnClick() Implements IEmbeddableTextBoxListener.OnClick
        Me.comboControl.InvokeTextBoxEvent(UltraCombo.TextBoxEvent.Click, EventArgs.Empty)
    End Sub

    ' Method called when the mouse is double clicked and the mouse cursor is 
    ' inside the text area of the editor. 
    Private Sub OnDoubleClick() Implements IEmbeddableTextBoxListener.OnDoubleClick
        Me.comboControl.InvokeTextBoxEvent(UltraCombo.TextBoxEvent.DoubleClick, EventArgs.Empty)
    End Sub

#End Region 'OnClick and OnDoubleClick

#Region "OnMouseHover"

    ' Method called when the mouse is hovering over the text area of the editor. 
    Private Sub OnMouseHover() Implements IEmbeddableTextBoxListener.OnMouseHover
        Me.comboControl.InvokeTextBoxEvent(UltraCombo.TextBoxEvent.MouseHover, EventArgs.Empty)
    End Sub

#End Region 'OnMouseHover

#Region "OnMouseMove"

    ' Method called when the mouse moved into the text area of the editor. 
    Private Sub OnMouseMove(ByVal e As MouseEventArgs) Implements IEmbeddableTextBoxListener.OnMouseMove
        Dim loc As Point = Me.MapTextBoxPtToCombo(New Point(e.X, e.Y))
        Dim args As New MouseEventArgs(e.Button, e.Clicks, loc.X, loc.Y, e.Delta)
        Me.comboControl.InvokeTextBoxEvent(UltraCombo.TextBoxEvent.MouseMove, args)
    End Sub

#End Region 'OnMouseMove

#Region "OnMouseDown"

    ' Method called when a mouse button is pressed and the mouse cursor is 
    ' inside the text area of the editor. 
    Private Sub OnMouseDown(ByVal e As MouseEventArgs) Implements IEmbeddableTextBoxListener.OnMouseDown
        Dim loc As Point = Me.MapTextBoxPtToCombo(New Point(e.X, e.Y))
        Dim args As New MouseEventArgs(e.Button, e.Clicks, loc.X, loc.Y, e.Delta)
        Me.comboControl.InvokeTextBoxEvent(UltraCombo.TextBoxEvent.MouseDown, args)
    End Sub

#End Region 'OnMouseDown

#Region "OnMouseUp"

    ' Method called when a mouse button is released and the mouse cursor is 
    ' inside the text area of the editor. 
    Private Sub OnMouseUp(ByVal e As MouseEventArgs) Implements IEmbeddableTextBoxListener.OnMouseUp
        Dim loc As Point = Me.MapTextBoxPtToCombo(New Point(e.X, e.Y))
        Dim args As New MouseEventArgs(e.Button, e.Clicks, loc.X, loc.Y, e.Delta)
        Me.comboControl.InvokeTextBoxEvent(UltraCombo.TextBoxEvent.MouseUp, args)
    End Sub

#End Region 'OnMouseUp

#End Region 'IEmbeddableTextBoxListener Interface

    ''' <summary>
    ''' Returns the converted value of the specified object based on the direction parameter
    ''' </summary>
    ''' <param name="direction">Represents the direction the conversion should take i.e. from the editor to the data source, if possible, or from the provider to the editor.</param>
    ''' <param name="sourceVal">The source value to convert.</param>
    ''' <param name="destinationType">The type that the source value should conform to.</param>
    ''' <param name="isValidConversion">Bool that specifies whether a valid conversion can be made.</param>
    ''' <param name="owner">The owner of the object receiving the data.</param>
    ''' <param name="ownerContext">The owner context for more specific descriptions of the owner's properties.</param>
    ''' <returns>The converted value</returns>
    Protected Overrides Function GetAutoConvertedDestinationValue(ByVal direction As ConversionDirection, ByVal sourceVal As Object, ByVal destinationType As System.Type, ByRef isValidConversion As Boolean, ByVal owner As EmbeddableEditorOwnerBase, ByVal ownerContext As Object) As Object
        ' In both data directions the value passes through unchanged and is always reported as
        ' convertible. Only the other directions use the base conversion.
        If direction = ConversionDirection.EditorToDataSource OrElse direction = ConversionDirection.DataSourceToEditor Then
            isValidConversion = True
            Return sourceVal
        End If
        Return MyBase.GetAutoConvertedDestinationValue(direction, sourceVal, destinationType, isValidConversion, owner, ownerContext)
    End Function

    ''' <summary>
    ''' Returns whether the destination value is within the limits that it can be accepted at.
    ''' </summary>
    ''' <param name="direction">Represents the direction the conversion should take i.e. from the editor to the data source, if possible, or from the provider to the editor.</param>
    ''' <param name="destinationVal">The value to be checked against.</param>
    ''' <param name="owner">The owner of the object receiving the data.</param>
    ''' <param name="ownerContext">The owner context for more specific descriptions of the owner's properties.</param>
    ''' <param name="message">An error message that should be sent if the value is not within the limits.</param>
    ''' <returns>Returns true if the destination values is within limits</returns>
    Protected Overrides Function IsDestinationValueValid(ByVal direction As ConversionDirection, ByVal destinationVal As Object, ByVal owner As EmbeddableEditorOwnerBase, ByVal ownerContext As Object, ByRef message As String) As Boolean
        message = String.Empty
        ' In the same two directions every value is accepted, with an empty message.
        If direction = ConversionDirection.EditorToDataSource OrElse direction = ConversionDirection.DataSourceToEditor Then
            message = String.Empty
            Return True
        End If

        Return MyBase.IsDestinationValueValid(direction, destinationVal, owner, ownerContext, message)
    End Function

End Class

''' <summary>
''' An editor owner that answers every query from a single UltraCombo. The owner context is only
''' checked in GetValue.
''' </summary>
Public Class UltraGridComboEditorOwner
    Inherits EmbeddableEditorOwnerBase

    Private control As UltraCombo
    Public Sub New(ByVal control As UltraCombo)
        Me.control = control
    End Sub

    Public Overloads Overrides Function GetControl(ByVal ownerContext As Object) As System.Windows.Forms.Control
        Return control
    End Function

    Public Overloads Overrides Function GetDataType(ByVal ownerContext As Object) As System.Type
        ' Object is reported as the data type, so the owner places no type restriction on
        ' values.
        Return GetType(Object)
    End Function

    Public Overloads Overrides Function GetPadding(ByVal ownerContext As Object, ByRef size As System.Drawing.Size) As Boolean
        size = control.Padding
        Return True
    End Function

    Public Overloads Overrides Function GetValue(ByVal ownerContext As Object) As Object
        ' When asked with the combo itself as context and no value is set, the text is
        ' returned so the display is not left empty. Any other context gets Value, even when
        ' it is Nothing.
        If ownerContext Is control AndAlso Me.control.Value Is Nothing Then
            Return Me.control.BaseText
        Else

            Return Me.control.Value
        End If
    End Function

    Public Overloads Overrides Function IsEnabled(ByVal ownerContext As Object) As Boolean
        Return control.Enabled
    End Function

    Public Overloads Overrides Function GetBorderStyle(ByVal ownerContext As Object, ByRef borderStyle As Infragistics.Win.UIElementBorderStyle) As Boolean
        borderStyle = Me.control.BorderStyleResolved
        Return True
    End Function

    Public Overloads Overrides Function GetDisplayStyle(ByVal ownerContext As Object) As EmbeddableElementDisplayStyle
        Return Me.control.DisplayStyle
    End Function

    Public Overloads Overrides Function IsReadOnly(ByVal ownerContext As Object) As Boolean
        Return Me.control.ReadOnly
    End Function

    Public Overloads Overrides Function GetImageList(ByVal ownerContext As Object) As System.Windows.Forms.ImageList
        Return Me.control.ImageList
    End Function

    Public Overloads Overrides Function GetContextMenu(ByVal ownerContext As Object) As System.Windows.Forms.ContextMenu
        Return Me.control.ContextMenu
    End Function

    Public Overloads Overrides Function ShouldDrawFocus(ByVal ownerContext As Object) As Boolean
        ' This condition matches the one that applies highlight colours to "SelectedText" in
        ' ResolveAppearance. The two should be changed together.
        Return Me.control.DropDownStyle = UltraComboStyle.DropDownList AndAlso Not Me.control.IsDroppedDown AndAlso Me.control.Focused
    End Function

    Public Overloads Overrides Function MustSelectFromList(ByVal ownerContext As Object) As Boolean
        Return Me.control.DropDownStyle = UltraComboStyle.DropDownList
    End Function

    Public Overloads Overrides Function DrawAsActive(ByVal ownerContext As Object) As DefaultableBoolean
        ' Design mode always draws as active. A non-standard display style on a form that is
        ' not active draws as inactive. Everything else is left to the default.
        If Me.DesignMode Then Return DefaultableBoolean.True

        If Me.control.DisplayStyle <> EmbeddableElementDisplayStyle.Standard AndAlso
            Not (Utilities.IsControlOnActiveForm(Me.control)) Then
            Return DefaultableBoolean.False
        End If
        Return DefaultableBoolean.Default
    End Function

    Public Overrides ReadOnly Property DesignMode() As Boolean
        Get
            Return control.DesignMode
        End Get
    End Property

    ''' <summary>
    ''' One context is kept for the whole owner, and ownerContext is ignored. A second context
    ''' would replace the first.
    ''' </summary>
    Dim editorContext As Object = Nothing
    Public Overrides Function GetEditorContext(ByVal ownerContext As Object) As Object
        Return Me.editorContext
    End Function

    Public Overrides Sub SetEditorContext(ByVal ownerContext As Object, ByVal editorContext As Object)
        Me.editorContext = editorContext
    End Sub

    Public Overrides Function GetValueList(ByVal ownerContext As Object) As IValueList
        Return Me.control
    End Function

    Public Overrides Overloads Function GetAutoEdit(ByVal ownerContext As Object) As Boolean
        Return Me.control.AutoEdit
    End Function

    Public Overrides Overloads Function IsKeyMapped(ByVal keyData As System.Windows.Forms.Keys, ByVal element As EmbeddableUIElementBase) As Boolean
        Return Me.control.InternalIsInputKey(keyData)
    End Function

    Public Overrides Overloads Function GetEditor(ByVal ownerContext As Object) As EmbeddableEditorBase
        Return Me.control.InternalEditor
    End Function

    Public Overloads Overrides Function GetSizeOfImages(ByVal ownerContext As Object, ByRef sizeOfImages As System.Drawing.Size) As Boolean
        sizeOfImages = Me.control.DisplayLayout.SizeOfImages
        Return True
    End Function

    Public Overloads Overrides Function ResolveAppearance(ByVal ownerContext As Object, ByRef appearance As Infragistics.Win.AppearanceData, ByRef requestedProps As Infragistics.Win.AppearancePropFlags, ByVal area As Infragistics.Win.EmbeddableEditorArea, ByVal hotTracking As Boolean, ByVal customArea As String) As Boolean
        Dim returnValue As Boolean = False
        Select Case area
            Case EmbeddableEditorArea.Value, EmbeddableEditorArea.Editor
                Me.control.ResolveAppearance(appearance, requestedProps)
                returnValue = True
            Case EmbeddableEditorArea.Button
                If Me.control.HasButtonAppearance Then
                    Me.control.ButtonAppearance.MergeData(appearance, requestedProps)
                End If
                returnValue = True
            Case EmbeddableEditorArea.CustomArea
                If customArea.Equals("SelectedText") Then
                    ' Outline the selected text
                    If Me.control.HasAppearance Then
                        Me.control.Appearance.MergeData(appearance, requestedProps)
                        returnValue = True
                    End If

                    ' Don't show selection if not focused
                    If Me.control.Focused AndAlso Me.control.DropDownStyle = UltraComboStyle.DropDownList AndAlso Not Me.control.IsDroppedDown Then
                        ' The highlight colours are set after the Appearance merge, so they
                        ' take precedence over the control's own back and fore colours.
                        appearance.BackColor = System.Drawing.SystemColors.Highlight
                        ' Clearing the flags marks these colours as resolved, so later
                        ' resolution will not replace them.
                        requestedProps = requestedProps And Not AppearancePropFlags.BackColor
                        appearance.ForeColor = System.Drawing.SystemColors.HighlightText
                        requestedProps = requestedProps And Not AppearancePropFlags.ForeColor

                        returnValue = True
                    End If

                End If
        End Select
        ' Value, Editor and Button always report that they were resolved. A custom area only
        ' does so when one of its branches applied.
        Return returnValue
    End Function

    Public Overrides Overloads Function GetEditorElement(ByVal ownerContext As Object) As EmbeddableUIElementBase
        Dim editorElement As UIElement = CType(Me.control, IUltraControlElement).MainUIElement
        If editorElement Is Nothing Then
            Return Nothing
        End If

        ' This returns the first embeddable element found under the main element. It returns
        ' Nothing before the main element exists.
        Return TryCast(editorElement.GetDescendant(GetType(EmbeddableUIElementBase)), EmbeddableUIElementBase)
    End Function

    Public Overrides Sub OnEditorMouseDown(ByVal embeddableElem As Infragistics.Win.EmbeddableUIElementBase, ByVal e As Infragistics.Win.EmbeddableMouseDownEventArgs)
        Dim combo As UltraCombo = Me.control

        ' The message is eaten unless the combo is enabled, contains the clicked element and
        ' ends up with focus.
        Dim eat As Boolean = True

        If combo IsNot Nothing AndAlso combo.Enabled AndAlso embeddableElem IsNot Nothing _
                AndAlso embeddableElem.HasAncestor(combo.UIElement) Then
            ' Make sure the ultracombo has the focus.
            If Not combo.ContainsFocus Then
                Try
                    Dim permission As UIPermission = Nothing
                    ' The UI permission is asserted only for a control type that has the same
                    ' public key. Any exception from Focus is swallowed, and the eat test
                    ' below decides what happens next.
                    If Infragistics.Shared.DisposableObject.HasSamePublicKey(combo.GetType()) Then
                        permission = New UIPermission(UIPermissionWindow.AllWindows)
                        permission.Assert()
                    End If

                    combo.Focus()

                    If Not permission Is Nothing Then
                        System.Security.CodeAccessPermission.RevertAssert()
                    End If
                Catch ' Catch any exceptions caused by the focus
                End Try
            End If

            ' If the combo does not have the focus at this point,
            ' then go ahead and eat the mouse message.
            eat = Not combo.Enabled OrElse Not combo.ContainsFocus
        End If

        e.EatMessage = eat
    End Sub

    Public Overrides Function EnterEditModeOnClick(ByVal ownerContext As Object) As Boolean
        ' A click enters edit mode only when the combo already has focus.
        Return Me.control.ContainsFocus
    End Function

    Public Overrides Sub AccessibilityNotifyClients(ByVal ownerContext As Object, ByVal eventId As System.Windows.Forms.AccessibleEvents)
        Dim cellRow As Integer = 0

        Select Case eventId
            Case AccessibleEvents.Selection
                ' Selection and value-change notifications pass 1 as the row argument. All
                ' other events pass 0.
                cellRow = 1

            Case AccessibleEvents.ValueChange
                cellRow = 1
        End Select

        Me.control.AccessibilityNotifyClientsInternal(eventId, cellRow)
    End Sub

End Class

''' <summary>
''' The grid's main element. It lays out the page header and footer when printing, or the
''' caption, group-by box and add-new box otherwise, with the data area always added last.
''' </summary>
Public Class UltraGridUIElement
    Inherits ControlUIElementBase

    Private gridLayout As UltraGridLayout

    Friend Sub New(ByVal grid As UltraGridBase, ByVal layout As UltraGridLayout, ByVal hookEvents As Boolean)
        MyBase.New(grid.ControlForGridDisplay, grid, hookEvents)
        Me.gridLayout = layout
        ' The layout is the primary context, so descendants can find it through GetContext.
        Me.PrimaryContext = layout
    End Sub

    Friend ReadOnly Property DataAreaElement() As DataAreaUIElement
        Get
            Return Me.dataArea
        End Get
    End Property

    Public ReadOnly Property Layout() As UltraGridLayout
        Get
            Return Me.gridLayout
        End Get
    End Property

    Public Overrides ReadOnly Property IsPrint() As Boolean
        Get
            Return Me.Layout.IsPrintLayout
        End Get
    End Property

    Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef flags As AppearancePropFlags)

        Dim context As New ResolveAppearanceContext(GetType(UltraGridLayout), flags)

        Me.Layout.ResolveAppearance(appearance, context)
        MyBase.InitAppearance(appearance, context.UnresolvedProps)
    End Sub

    Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle
        Get
            Return Me.Layout.BorderStyleResolved
        End Get
    End Property

    Public Overrides ReadOnly Property BorderSides() As Border3DSide
        Get
            Return (Border3DSide.Left Or Border3DSide.Right Or _
                Border3DSide.Top Or Border3DSide.Bottom Or Border3DSide.Flat)
        End Get
    End Property

    Public Overrides Property Rect() As Rectangle
        Get
            Return Me.rectValue
        End Get
        Set(ByVal Value As Rectangle)
            MyBase.Rect = Value
            ' Setting Rect through this property verifies the child elements again.
            ' InternalInitializeRect with verify set to False skips that step.
            Me.VerifyChildElements(Me.ControlElement, False)
        End Set
    End Property

    ''' <summary>
    ''' Internal method used to initialize the rectangle of the element to the
    ''' size of the grid's display control.
    ''' </summary>
    ''' <param name="verify">If true, sets the rectangle through this element's Rect property so the child elements are verified</param>
    Friend Sub InternalInitializeRect(ByVal verify As Boolean)
        If Not Me.Grid Is Nothing Then
            Dim gridRect As New Rectangle(New Point(0, 0), Me.Grid.ControlForGridDisplay.Size)

            If verify Then
                Me.Rect = gridRect
            Else
                MyBase.Rect = gridRect
            End If
        End If
    End Sub

    Private dataArea As DataAreaUIElement = Nothing
    Private captionArea As CaptionAreaUIElement = Nothing
    Private addNewBoxArea As AddNewBoxUIElement = Nothing
    Private groupByBoxArea As GroupByBoxUIElement = Nothing
    Private pageFooterArea As PageFooterUIElement = Nothing
    Private pageHeaderArea As PageHeaderUIElement = Nothing

    Protected Overrides Sub PositionChildElements()
        ' The child list is rebuilt on every pass. Existing area elements are reused unless
        ' they have been disposed, so their state survives relayout.
        Me.ChildElements.Clear()

        If Me.dataArea Is Nothing OrElse Me.dataArea.Disposed Then
            Me.dataArea = New DataAreaUIElement(Me)
        End If

        Dim areaRect As Rectangle = Me.RectInsideBorders
        Dim mainGrid As UltraGrid = TryCast(Me.Grid, UltraGrid)

        If Not mainGrid Is Nothing AndAlso mainGrid.IsPrinting Then
            '/////////////////////////////////////////////////////
            ' The goal of the code in this block is to divide up 
            ' the screen area available for the UltraGrid into 
            ' three discrete areas: the area taken up by the page 
            ' header, the area taken up by the page footer, and 
            ' the area taken up by the UI elements belonging to
            ' the grid's layout. For a printing layout, the area 
            ' for the page header and the page footer is defined 
            ' by the logical page.
            '/////////////////////////////////////////////////////

            ' Get the logical page to access information about
            ' the page header and the page footer
            '
            Dim info As LogicalPageInfo = mainGrid.PrintManager.GetLogicalPageInfo(mainGrid.PrintManager.CurrentPrintingPage.y)

            ' Initialize a rectangle for each of the two areas (that
            ' is, page header and page footer). One of the areas may
            ' actually have a height of zero pixels- the calculations 
            ' performed below will be the same whether or not this is 
            ' the case.
            Dim footerRect As Rectangle = areaRect
            Dim headerRect As Rectangle = areaRect
            If info Is Nothing Then
                ' Dont show the page header and footer
                footerRect.Height = 0
                headerRect.Height = 0

                ' With no logical page info, each height is only twice the grid's border
                ' thickness. A thickness of 1 gives 2 pixels, which is above zero, so the
                ' blocks below still add both areas.
                headerRect.Height += 2 * mainGrid.PrintLayout.GetBorderThickness(Me.BorderStyle)
                footerRect.Height += 2 * mainGrid.PrintLayout.GetBorderThickness(Me.BorderStyle)
            Else
                footerRect.Height = info.LogicalPageLayoutInfo.PageFooterHeight
                headerRect.Height = info.LogicalPageLayoutInfo.PageHeaderHeight

                ' Add space for the borders
                headerRect.Height += 2 * mainGrid.PrintLayout.GetBorderThickness(info.LogicalPageLayoutInfo.PageHeaderBorderStyle)
                footerRect.Height += 2 * mainGrid.PrintLayout.GetBorderThickness(info.LogicalPageLayoutInfo.PageFooterBorderStyle)

            End If

            ' A height of exactly -1 is turned into no area. Any other value of zero or less
            ' is skipped by the "> 0" tests below.
            If footerRect.Height = -1 Then
                footerRect.Height = 0
            End If

            If headerRect.Height = -1 Then
                headerRect.Height = 0
            End If

            ' NOTE: The child elements collection maintains a back-to-front
            ' list of child UI elements which may overlap each other. The 
            ' page header and page footer areas are positioned so that the 
            ' data area, which is added last, does not hide them.

            ' Add the page header area if it has a non-zero height.
            If headerRect.Height > 0 Then
                If Me.pageHeaderArea Is Nothing OrElse Me.pageHeaderArea.Disposed Then
                    Me.pageHeaderArea = New PageHeaderUIElement(Me)
                End If

                ' Adjust the available area for the UI layout so
                ' that it is defined below the page header
                areaRect.Height -= headerRect.Height
                ' The data area moves down by the header height and loses the same amount of
                ' height. The header keeps the top of the original area.
                areaRect.Offset(0, headerRect.Height)

                ' Add the page header
                Me.ChildElements.Add(Me.pageHeaderArea)
                Me.pageHeaderArea.Rect = headerRect
            End If

            ' Add the page footer area if it has a non-zero height
            If footerRect.Height > 0 Then
                If Me.pageFooterArea Is Nothing OrElse Me.pageFooterArea.Disposed Then
                    Me.pageFooterArea = New PageFooterUIElement(Me)
                End If

                ' Adjust the available area for the UI layout so 
                ' that it is defined above the page footer
                areaRect.Height -= footerRect.Height
                ' The footer rectangle still has the top of the full inner area. Moving it
                ' down by the header height plus the shrunken data height places it at the
                ' bottom. For example, with an inner area of Y 0 and height 1000, a header of
                ' 50 and a footer of 30, the data area becomes Y 50 and height 920, and the
                ' footer becomes Y 970 and height 30.
                footerRect.Offset(0, headerRect.Height + areaRect.Height)

                ' Add the page footer
                Me.ChildElements.Add(Me.pageFooterArea)
                Me.pageFooterArea.Rect = footerRect
            End If

        ElseIf Not mainGrid Is Nothing Then
            Dim captionRect As Rectangle = areaRect
            Dim addNewBoxRect As Rectangle = areaRect

            captionRect.Height = Me.gridLayout.CachedCaptionHeight

            'IMPORTANT: DONOT reposition the addnew box and groupby box
            'areas above the data area in such a way that they might 
            'cause other child elements to hide beneath.
            '
            If Me.captionArea Is Nothing OrElse Me.captionArea.Disposed Then
                Me.captionArea = New CaptionAreaUIElement(Me)
            End If
            If Me.addNewBoxArea Is Nothing OrElse Me.addNewBoxArea.Disposed Then
                ' These areas are only created while they are visible, so a field stays
                ' Nothing until its box is first shown. The later "Not Hidden" checks must
                ' stay in step with these checks, or they would use a Nothing element.
                If Not Me.Layout.AddNewBox.Hidden Then
                    Me.addNewBoxArea = New AddNewBoxUIElement(Me)
                    Me.addNewBoxArea.InitializeAddNewBox(Me.Layout.AddNewBox)
                End If
            End If

            If Me.groupByBoxArea Is Nothing OrElse Me.groupByBoxArea.Disposed Then

                If Not Me.Layout.GroupByBox.HiddenResolved Then
                    Me.groupByBoxArea = New GroupByBoxUIElement(Me)
                    Me.groupByBoxArea.InitializeGroupByBox(Me.Layout.GroupByBox)
                End If

            End If

            'Change the data rectangle to the remaining portion 
            'if the grid has caption
            If mainGrid.HasCaption Then
                areaRect.Height -= captionRect.Height
                areaRect.Offset(0, captionRect.Height)

            End If

            'Assign the rectangle for the groupby box
            If Not Me.Layout.GroupByBox.HiddenResolved Then

                Dim groupByBoxRect As Rectangle = areaRect
                ' The group-by box gets at most half of the remaining height. With 300 pixels
                ' left and an ideal height of 40, it gets 40. With 60 left, it gets 30.
                groupByBoxRect.Height = Math.Min(areaRect.Height \ 2, Me.Layout.GroupByBox.IdealHeight)

                'Assign the rectangle so that the data area starts below the groupby box
                Me.groupByBoxArea.Rect = groupByBoxRect
                areaRect.Y += groupByBoxRect.Height
                areaRect.Height -= groupByBoxRect.Height
                ' The rectangle is assigned before the element is added to the child
                ' collection. The data area then starts below the box.
                Me.ChildElements.Add(Me.groupByBoxArea)

            End If

            'Assign the rectangle for the addNewBoxArea
            If Not Me.Layout.AddNewBox.Hidden Then

                addNewBoxRect = areaRect
                addNewBoxRect.Height = Me.gridLayout.AddNewBoxMaxHeight
                areaRect.Height -= addNewBoxRect.Height
                ' The add-new box takes the bottom of the remaining area. With an area of Y 70
                ' and height 400 and a box height of 30, the data area becomes height 370 and
                ' the box becomes Y 440.
                addNewBoxRect.Offset(0, areaRect.Height)

            End If

            If mainGrid.HasCaption Then

                ' The caption only grows when borders can merge, and only when themes are off
                ' or this is a print layout. A caption of (0, 0, 500, 20) becomes (-1, -1,
                ' 502, 21).
                If Me.Layout.CanMergeAdjacentBorders(Me.Grid.DisplayLayout.BorderStyleHeaderDefault) AndAlso
                    (Not Me.Layout.Grid.SupportThemes OrElse Me.Layout.IsPrintLayout) Then

                    ' Extend the caption 1px up and to the left and make it 
                    ' 1px wider to prevent overlapping raised borders.
                    captionRect.Y = captionRect.Y - 1
                    captionRect.Height = captionRect.Height + 1
                    captionRect.X = captionRect.X - 1
                    captionRect.Width = captionRect.Width + 2

                End If
                Me.ChildElements.Add(Me.captionArea)
                Me.captionArea.Rect = captionRect
            End If

            If Not Me.Layout.AddNewBox.Hidden Then

                Me.ChildElements.Add(Me.addNewBoxArea)
                Me.addNewBoxArea.Rect = addNewBoxRect
            End If

        End If

        ' add the data area last so that it covers the background area
        Me.ChildElements.Add(Me.dataArea)
        Me.dataArea.Rect = areaRect

    End Sub

    Public ReadOnly Property Grid() As UltraGridBase
        Get
            Return Me.Layout.Grid
        End Get
    End Property

    Protected Overrides Function OnPreMouseDown(ByRef msgInfo As MouseMessageInfo) As Boolean
        If TypeOf Me.Grid Is UltraGrid Then

            ' Bring the clicked scroll region into view.
            '
            Dim overElem As UIElement = Me.ElementFromPoint(New Point(msgInfo.X, msgInfo.Y))

            If Not overElem Is Nothing Then

                ' do special check for scroll region if the mouse is 
                ' over a child of the colscrollregion
                '
                If TypeOf overElem Is RowColRegionIntersectionUIElement OrElse Not overElem.GetAncestor(GetType(RowColRegionIntersectionUIElement)) Is Nothing Then

                    Dim rowRegion As RowScrollRegion = CType(overElem.GetContext(GetType(RowScrollRegion)), RowScrollRegion)
                    Dim colRegion As ColScrollRegion = CType(overElem.GetContext(GetType(ColScrollRegion)), ColScrollRegion)

                    'Ensure that the active row and column scroll regions are
                    ' determined by the row and column scroll regions of the cell
                    ' that is being clicked on and not by some other active cell
                    ' if that cell is in edit mode and the row/col scroll regions change
                    ' when that cell is committed.
                    Dim setActiveScrollRegions As Boolean = True
                    Dim ownerGrid As UltraGrid = TryCast(Me.Grid, UltraGrid)
                    If Not colRegion Is Nothing AndAlso Not rowRegion Is Nothing AndAlso Not ownerGrid Is Nothing Then
                        ' The clicked cell's edit mode is left only when its scroll regions
                        ' differ from those of the element being edited.
                        If colRegion IsNot ownerGrid.DisplayLayout.EmbeddableElementBeingEdited_ColScrollRegion _
                            OrElse rowRegion IsNot ownerGrid.DisplayLayout.EmbeddableElementBeingEdited_RowScrollRegion Then

                            Dim activeCell As UltraGridCell = ownerGrid.ActiveCell
                            If Not activeCell Is Nothing AndAlso activeCell.IsInEditMode Then
                                Dim cell As UltraGridCell = CType(overElem.GetContext(GetType(UltraGridCell), True), UltraGridCell)
                                If cell Is activeCell Then
                                    activeCell.ExitEditMode(False, False)
                                    ' If leaving edit mode did not happen, the active scroll
                                    ' regions are left unchanged.
                                    setActiveScrollRegions = Not activeCell.IsInEditMode
                                End If
                            End If
                        End If
                    End If

                    If setActiveScrollRegions Then
                        If Not rowRegion Is Nothing Then _
                            Me.Grid.ActiveRowScrollRegion = rowRegion

                        If Not colRegion Is Nothing Then _
                            Me.Grid.ActiveColScrollRegion = colRegion
                    End If

                End If

                ' A right mouse down gets the default processing.
                If msgInfo.Buttons = Windows.Forms.MouseButtons.Right Then
                    ' A right button press returns before the focus handling, so it never
                    ' takes focus here.
                    Return False
                End If

                ' Now if the control doesn't have the focus then get it and
                ' return true so the mouse down doesn't get passed on to the 
                ' default window proc and processed twice
                '
                If Me.Grid.Enabled AndAlso Not Me.Grid.ContainsFocus Then

                    ' Calling Focus in design mode does not work because the   
                    ' designer host forces the control to keep the focus.
                    If Not Me.Grid.DesignMode Then
                        Try
                            If Infragistics.Shared.DisposableObject.HasSamePublicKey(Me.Grid.GetType()) Then
                                Dim permission As New UIPermission(UIPermissionWindow.AllWindows)
                                permission.Assert()
                            End If

                            Me.Grid.Focus()

                        Catch ' Catch any exceptions caused by the focus
                        End Try

                    End If

                    If Not Me.Grid.ContainsFocus AndAlso Not Me.Grid.DesignMode Then

                        ' Returning True consumes the press when focus could not be taken, so
                        ' it is not processed a second time. In design mode this never
                        ' happens.
                        Return True
                    End If
                End If
            End If
        End If

        ' call the base class
        Return False
    End Function

    ''' <summary>
    ''' The scroll regions check their sizes before drawing, so their rectangles match the
    ''' current client size.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal invalidRectangle As Rectangle, ByVal doubleBuffer As Boolean, ByVal alphaBlendMode As AlphaBlendMode)
        ' Verify the rects of the scrollable elements
        Me.Layout.ColScrollRegions.CheckIfSizeChanged()
        Me.Layout.RowScrollRegions.CheckIfSizeChanged()

        MyBase.Draw(graphics, invalidRectangle, doubleBuffer, alphaBlendMode)
    End Sub

    Protected Overrides ReadOnly Property KeyActionMappings() As KeyActionMappingsBase
        Get
            Return Me.Grid.GetKeyActionMappings()
        End Get
    End Property

    Protected Overrides ReadOnly Property CurrentState() As Long
        Get
            Return Me.Grid.GetCurrentState()
        End Get
    End Property

    Protected Overrides Function PerformKeyAction(ByVal actionCode As System.Enum, ByVal shiftKeyDown As Boolean, ByVal ctlKeyDown As Boolean) As Boolean
        Return Me.Grid.PerformKeyAction(actionCode, shiftKeyDown, ctlKeyDown)
    End Function

    Protected Overrides Sub DrawImageBackground(ByRef drawParams As UIElementDrawParams)
        ' Custom drawing is only used for a print layout whose origin is Control,
        ' PrintLayoutArea or PrintLayoutPage. Every other case uses the base drawing.
        If Me.Layout Is Nothing OrElse Not Me.Layout.IsPrintLayout OrElse _
            (ImageBackgroundOrigin.Control <> drawParams.AppearanceData.ImageBackgroundOrigin AndAlso _
            ImageBackgroundOrigin.PrintLayoutArea <> drawParams.AppearanceData.ImageBackgroundOrigin AndAlso _
            ImageBackgroundOrigin.PrintLayoutPage <> drawParams.AppearanceData.ImageBackgroundOrigin) Then
            MyBase.DrawImageBackground(drawParams)
            Exit Sub
        End If

        If drawParams.AppearanceData.ImageBackground Is Nothing Then Exit Sub

        Dim insideRect As Rectangle = Me.RectInsideBorders
        ' Nothing is drawn when the area inside the borders is not part of the invalid region.
        If Not insideRect.IntersectsWith(drawParams.InvalidRect) Then Exit Sub
        Dim clipRect As Rectangle = insideRect
        Dim originRect As Rectangle = New Rectangle(0, 0, 0, 0)

        Select Case drawParams.AppearanceData.ImageBackgroundOrigin
            Case ImageBackgroundOrigin.Control ' Origin is the whole Grid.
                ' All three origins use the inside rectangle here, so in this element they
                ' give the same placement.
                originRect = insideRect
            Case ImageBackgroundOrigin.PrintLayoutArea ' Origin is entire Grid printing area.
                originRect = insideRect
            Case ImageBackgroundOrigin.PrintLayoutPage ' Origin is each individual page.
                originRect = insideRect
        End Select

        ' Set the clipping region to the inside of the border
        Dim savedClippingRegion As Region = drawParams.Graphics.Clip
        ' The clip is narrowed to the inside of the borders, and the saved clip is restored at
        ' the end.
        Dim clipRegion As Region = New Region(clipRect)
        drawParams.Graphics.IntersectClip(clipRegion)
        clipRegion.Dispose()

        Select Case drawParams.AppearanceData.ImageBackgroundStyle
            Case ImageBackgroundStyle.Stretched
                ' only calculate this once
                Dim adjustedClipRect As Rectangle = New Rectangle(0, 0, drawParams.AppearanceData.ImageBackground.Width, drawParams.AppearanceData.ImageBackground.Height)
                Dim backgroundOrigin As Rectangle = originRect
                If Not drawParams.AppearanceData.ImageHAlign = HAlign.Left AndAlso Not drawParams.AppearanceData.ImageHAlign = HAlign.Default Then
                    DrawUtility.AdjustHAlign(drawParams.AppearanceData.ImageHAlign, adjustedClipRect, backgroundOrigin)
                End If
                If Not drawParams.AppearanceData.ImageVAlign = VAlign.Top AndAlso Not drawParams.AppearanceData.ImageVAlign = VAlign.Default Then
                    ' start at origin
                    DrawUtility.AdjustVAlign(drawParams.AppearanceData.ImageVAlign, adjustedClipRect, backgroundOrigin)
                End If
                If adjustedClipRect.IntersectsWith(drawParams.InvalidRect) Then
                    ' ok draw it
                    drawParams.DrawBackColor(adjustedClipRect)
                    drawParams.Graphics.DrawImage(drawParams.AppearanceData.ImageBackground, adjustedClipRect)
                End If
            Case ImageBackgroundStyle.Tiled
                ' Note: the tile size has to be the same for all areas of the grid that
                ' are tiled. This is because otherwise the parts of the image will not
                ' line up.
                Dim imageRect As Rectangle = New Rectangle(0, 0, drawParams.AppearanceData.ImageBackground.Width, drawParams.AppearanceData.ImageBackground.Height)

                Dim y As Integer = originRect.Top
                While y < originRect.Bottom
                    If y > clipRect.Bottom Then ' no need to draw any more rows
                        Exit While
                    End If

                    ' Rows that end above the clip are skipped. With an image 32 high, an
                    ' origin at 0 and a clip top of 100, the rows at 0, 32 and 64 are skipped
                    ' and drawing starts at 96.
                    If y + imageRect.Height >= clipRect.Top Then
                        Dim x As Integer = originRect.Left
                        While x < originRect.Right

                            If x > clipRect.Right Then ' no need to draw any more columns
                                Exit While
                            End If

                            If x + imageRect.Width >= clipRect.Left Then
                                drawParams.Graphics.DrawImage(drawParams.AppearanceData.ImageBackground, x, y, imageRect.Width, imageRect.Height)
                            End If

                            x += imageRect.Width ' move to next position
                        End While
                    End If

                    y += imageRect.Height ' move to next offset
                End While

            Case ImageBackgroundStyle.Centered
                Dim centeredRect As Rectangle = New Rectangle(0, 0, drawParams.AppearanceData.ImageBackground.Width, drawParams.AppearanceData.ImageBackground.Height)

                ' First center it in the origin
                DrawUtility.AdjustHAlign(HAlign.Center, centeredRect, originRect)

                ' Then center it vertically
                DrawUtility.AdjustVAlign(VAlign.Middle, centeredRect, originRect)

                ' Draw it if we need to
                If centeredRect.IntersectsWith(drawParams.InvalidRect) Then
                    ' The image is drawn at its own size, centred both ways in the origin, and
                    ' only when that rectangle touches the invalid region.
                    drawParams.Graphics.DrawImage(drawParams.AppearanceData.ImageBackground, centeredRect)
                End If

            Case ImageBackgroundStyle.Embedded
                ' Embedded and any unlisted style draw the image scaled to the whole origin
                ' rectangle.
                drawParams.Graphics.DrawImage(drawParams.AppearanceData.ImageBackground, originRect)

            Case Else
                drawParams.Graphics.DrawImage(drawParams.AppearanceData.ImageBackground, originRect)
        End Select

        ' Restore the clipping region
        If savedClippingRegion IsNot Nothing Then
            drawParams.Graphics.Clip = savedClippingRegion
            savedClippingRegion.Dispose()
        End If
    End Sub

    Friend Sub InternalSuspendSyncMouseEnter()
        Me.SuspendSyncMouseEnter()
    End Sub

    Friend Sub InternalResumeSyncMouseEnter()
        Me.ResumeSyncMouseEnter()
    End Sub

    Friend ReadOnly Property InternalIsSyncMouseEnterSuspended() As Boolean
        Get
            Return Me.IsSyncMouseEnterSuspended
        End Get
    End Property

End Class

<AttributeUsage(AttributeTargets.Class)> _
Friend NotInheritable Class UltraGridLicenseAttribute
    Inherits Infragistics.Shared.UltraLicenseBaseAttribute

    ' Constructor
    '
    Friend Sub New(ByVal componentName As String)
        MyBase.New(componentName)
    End Sub

#Region "LicenseException"

    ' Products
    '
    Private Shared products() As Infragistics.Shared.UltraProductInfoBase

    Public Overrides Function GetLicensedWithProducts() As Infragistics.Shared.UltraProductInfoBase()
        Return UltraGridLicenseAttribute.products
    End Function

    Shared Sub New()

        ' The product list is built once for the type. Every call to GetLicensedWithProducts
        ' returns that same array.
        UltraGridLicenseAttribute.products = _
        New Infragistics.Shared.UltraProductInfoBase() { _
            New Infragistics.Shared.UltraProductInfo("UltraWinGrid", "Infragistics.UltraWinGrid.NET", "3304", New Guid("{9908AACF-EEC4-4D89-951D-8D8DE6339A6C}"), True, 3, 1), _
            New Infragistics.Shared.UltraProductInfo("NetAdvantage 2004 Vol. 1", "Infragistics.NET.Advantage", "8409", New Guid("{2353EDA0-6995-4113-807F-9EB2D7E31649}"), True, 4, 1) _
        }

    End Sub

#End Region 'LicenseException

End Class

''' <summary>
''' Holds the current and original value of an unbound cell so that an edit can be rolled back.
''' Both values start as Nothing and are set back to Nothing by Clear.
''' </summary>
Friend Class UnBoundData

    Friend Sub New()
        Me.Clear()
    End Sub
    Protected Sub OnDispose()
        Me.Clear()
    End Sub

    Friend Sub Clear()
        Me.currentValue = Nothing
        Me.originalValue = Nothing
    End Sub

    Private currentValue As Object
    Private originalValue As Object

    ' Supported when editing unbound rows. When a value is set, the previous
    ' value is stored as the original value, so it can be restored
    ' when a cancel update is called
    Friend Property Current() As Object
        Get
            Return Me.currentValue
        End Get
        Set(ByVal Value As Object)
            ' Every assignment shifts the values along by one step. With original 3 and
            ' current 5, setting 7 leaves original 5 and current 7, and the 3 is lost. Only
            ' the value just before the latest set can be restored.
            Me.originalValue = Me.currentValue
            Me.currentValue = Value
        End Set
    End Property

    Friend Property Original() As Object
        Get
            Return Me.originalValue
        End Get
        Set(ByVal Value As Object)
            Me.originalValue = Value
        End Set
    End Property

    Friend Sub Reset(ByVal Value As Object, ByVal Original As Object)
        ' The order matters here. Setting Current first copies the old current into Original,
        ' and the next line then overwrites that with the supplied value. If the two lines
        ' were swapped, the supplied original would be replaced by the old current.
        Me.Current = Value
        Me.Original = Original
    End Sub
    Friend Sub RestoreOriginal()
        ' Going through the Current setter moves the discarded value into Original. With
        ' current 5 and original 3, the result is current 3 and original 5. A second call
        ' would therefore bring back 5.
        Dim originalVal As Object = Me.Original
        Me.Current = originalVal
    End Sub

    Friend Sub SaveOriginal()
        ' When the current value is Nothing, the stored original is kept as it is rather than
        ' being cleared.
        If Me.currentValue Is Nothing Then
            Return
        End If
        Me.Original = Me.currentValue
    End Sub

End Class
