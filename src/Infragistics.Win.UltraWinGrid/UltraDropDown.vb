' Defines two pieces of a grid-based drop-down: a UI element that hosts an UltraCombo's embeddable
' editor element, and the UltraDropDown control that exposes its events. UltraComboUIElement hands
' appearance, cursor, key mappings, state and key actions to its UltraCombo, and rebuilds its
' single child element from the combo's editor on each layout pass. UltraDropDown keeps event
' handlers in the component's Events list, one shared key object per event. The base class calls
' the Fire* overrides, and each of these builds its arguments only when a handler exists.
' FireEvent then checks the lazily created DropDownEventManager, raises the event's in-progress
' count, dispatches to the On* method and lowers the count again. Property changes that come from
' DisplayLayout either dirty the grid element for a full relayout or only invalidate for a
' repaint.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Design
Imports System.Windows.Forms

''' <summary>
''' UI element for an UltraCombo, whose only child is the embeddable element supplied by the combo's
''' internal editor, sized to fill the area inside the borders.
''' </summary>
Public Class UltraComboUIElement
    Inherits ControlUIElementBase

    ''' <summary>
    ''' The combo is passed for both base constructor arguments and also becomes PrimaryContext.
    ''' </summary>
    Friend Sub New(ByVal comboControl As UltraCombo)
        MyBase.New(comboControl, comboControl)

        MyBase.PrimaryContext = comboControl
    End Sub 'New

    Public ReadOnly Property Combo() As UltraCombo
        Get
            ' DirectCast throws InvalidCastException if Control is not an UltraCombo, so the
            ' element must only be built around a combo.
            Return DirectCast(Me.Control, UltraCombo)
        End Get
    End Property

    Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        ' All appearance resolution is done by the combo, so the element has no appearance of its
        ' own.
        Combo.ResolveAppearance(appearance, requestedProps)
    End Sub

    Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle
        Get
            Return UIElementBorderStyle.None
        End Get
    End Property

    Protected Overrides Sub OnMouseEnter()
        ' Marks child elements dirty before the base handling so they are rebuilt on the next
        ' layout pass, which lets anything that depends on the mouse being over the control be
        ' redrawn.
        MyBase.DirtyChildElements()
        MyBase.OnMouseEnter()
    End Sub

    Protected Overrides Sub OnMouseLeave()
        MyBase.DirtyChildElements()
        MyBase.OnMouseLeave()
    End Sub

    Public Overrides ReadOnly Property BorderSides() As Border3DSide
        Get
            Return Border3DSide.All
        End Get
    End Property

    ''' <summary>
    ''' Clipping keeps the embedded editor element from painting outside this element's bounds.
    ''' </summary>
    Protected Overrides ReadOnly Property ClipChildren() As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides Sub PositionChildElements()
        ' Pulls any existing child of the editor's embeddable type out of the list so it can be
        ' handed back to the editor for reuse instead of being recreated.
        Dim existingElement As EmbeddableUIElementBase = CType(UIElement.ExtractExistingElement(MyBase.ChildElements, Combo.InternalEditor.GetEmbeddableElementType(), True), EmbeddableUIElementBase)

        ' Clearing happens after the extraction, so the reusable element is kept even though the
        ' list is emptied.
        MyBase.ChildElements.Clear()

        Dim element As EmbeddableUIElementBase = Combo.InternalEditor.GetEmbeddableElement(Me, Combo.EditorOwner, Combo, True, False, True, existingElement)

        ' If the editor returns Nothing, the element is left with no children and draws nothing
        ' inside its borders.
        If element IsNot Nothing Then
            element.Rect = Me.RectInsideBorders
            MyBase.ChildElements.Add(element)
        End If
    End Sub

    Protected Overrides Function OnPreMouseDown(ByRef msgInfo As MouseMessageInfo) As Boolean
        ' Returns False for every mouse down and takes no action here.
        Return False
    End Function

    Public Overrides ReadOnly Property Cursor() As System.Windows.Forms.Cursor
        Get
            ' A fresh AppearanceData is resolved with only the Cursor flag, so nothing else in it
            ' is meaningful.
            Dim appearance As AppearanceData
            appearance = New AppearanceData()

            Combo.ResolveAppearance(appearance, AppearancePropFlags.Cursor)

            ' When the combo's appearance leaves Cursor unset, the base element's cursor is used
            ' instead.
            If appearance.Cursor IsNot Nothing Then
                Return appearance.Cursor
            End If

            Return MyBase.Cursor
        End Get
    End Property

    Protected Overrides ReadOnly Property KeyActionMappings() As KeyActionMappingsBase
        Get
            ' Keyboard handling for this element uses the combo's mappings, its CurrentState and
            ' its PerformKeyAction, so all three must agree on the same set of states and actions.
            Return Combo.KeyActionMappings
        End Get
    End Property

    Protected Overrides ReadOnly Property CurrentState() As Long
        Get
            ' CInt narrows the combo's state to an Integer before it is widened back to Long, so
            ' the state value must fit in 32 bits or CInt raises OverflowException.
            Return CInt(Combo.CurrentState)
        End Get
    End Property

    Protected Overrides Function PerformKeyAction(ByVal actionCode As System.Enum, ByVal shiftKeyDown As Boolean, ByVal ctlKeyDown As Boolean) As Boolean
        Return Combo.PerformKeyAction(actionCode, shiftKeyDown, ctlKeyDown)
    End Function

End Class

''' <summary>
''' Grid control that drops down for an owner. It is licensed on construction, hidden and not
''' selectable at run time, handles no keyboard actions, and raises its events through FireEvent and
''' the event manager.
''' </summary>
<DefaultProperty("DisplayLayout"), _
 ToolboxBitmap(GetType(UltraDropDown)), _
 DefaultEvent("InitializeLayout"), _
 Designer("Infragistics.Win.UltraWinGrid.Design.UltraGridDesigner, Infragistics.Win.UltraWinGrid.v3.1.Design, Version=3.1.20041.15, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb"), _
 LicenseProvider(GetType(Infragistics.Shared.UltraLicenseProvider)), _
 UltraGridLicense("UltraDropDown")> _
Public Class UltraDropDown
    Inherits UltraDropDownBase
    Implements Infragistics.Shared.IUltraLicensedComponent

#Region "Events"

    ''' <summary>
    ''' Each custom event stores handlers in the inherited Events list under its own shared key
    ''' object, and RaiseEvent reads the combined delegate back from that list and calls it only if
    ''' some handler is attached.
    ''' </summary>
    <Infragistics.Shared.LocalizedDescription("LD_UltraDropDown_E_InitializeLayout")> _
    Public Custom Event InitializeLayout As InitializeLayoutEventHandler
        AddHandler(ByVal value As InitializeLayoutEventHandler)
            MyBase.Events.AddHandler(EVENT_INTIALIZELAYOUT, value)
        End AddHandler
        RemoveHandler(ByVal value As InitializeLayoutEventHandler)
            MyBase.Events.RemoveHandler(EVENT_INTIALIZELAYOUT, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As InitializeLayoutEventArgs)
            Dim eventDelegate As InitializeLayoutEventHandler = CType(MyBase.Events(EVENT_INTIALIZELAYOUT), InitializeLayoutEventHandler)
            If eventDelegate IsNot Nothing Then eventDelegate(sender, e)
        End RaiseEvent
    End Event

    <Infragistics.Shared.LocalizedDescription("LD_UltraDropDown_E_InitializeRow")> _
    Public Custom Event InitializeRow As InitializeRowEventHandler
        AddHandler(ByVal value As InitializeRowEventHandler)
            MyBase.Events.AddHandler(EVENT_INTIALIZEROW, value)
        End AddHandler
        RemoveHandler(ByVal value As InitializeRowEventHandler)
            MyBase.Events.RemoveHandler(EVENT_INTIALIZEROW, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As InitializeRowEventArgs)
            Dim eventDelegate As InitializeRowEventHandler = CType(MyBase.Events(EVENT_INTIALIZEROW), InitializeRowEventHandler)
            If eventDelegate IsNot Nothing Then eventDelegate(sender, e)
        End RaiseEvent
    End Event

    <Infragistics.Shared.LocalizedDescription("LD_UltraDropDown_E_AfterDropDown")> _
    Public Custom Event AfterDropDown As DropDownEventHandler
        AddHandler(ByVal value As DropDownEventHandler)
            MyBase.Events.AddHandler(EVENT_AFTERDROPDOWN, value)
        End AddHandler
        RemoveHandler(ByVal value As DropDownEventHandler)
            MyBase.Events.RemoveHandler(EVENT_AFTERDROPDOWN, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As DropDownEventArgs)
            Dim eventDelegate As DropDownEventHandler = CType(MyBase.Events(EVENT_AFTERDROPDOWN), DropDownEventHandler)
            If eventDelegate IsNot Nothing Then eventDelegate(sender, e)
        End RaiseEvent
    End Event

    <Infragistics.Shared.LocalizedDescription("LD_UltraDropDown_E_AfterCloseUp")> _
    Public Custom Event AfterCloseUp As DropDownEventHandler
        AddHandler(ByVal value As DropDownEventHandler)
            MyBase.Events.AddHandler(EVENT_AFTERCLOSEUP, value)
        End AddHandler
        RemoveHandler(ByVal value As DropDownEventHandler)
            MyBase.Events.RemoveHandler(EVENT_AFTERCLOSEUP, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As DropDownEventArgs)
            Dim eventDelegate As DropDownEventHandler = CType(MyBase.Events(EVENT_AFTERCLOSEUP), DropDownEventHandler)
            If eventDelegate IsNot Nothing Then eventDelegate(sender, e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Handlers may set Cancel on the arguments; FireBeforeDropDown returns that value to the
    ''' caller.
    ''' </summary>
    <Infragistics.Shared.LocalizedDescription("LD_UltraDropDown_E_BeforeDropDown")> _
    Public Custom Event BeforeDropDown As System.ComponentModel.CancelEventHandler
        AddHandler(ByVal value As System.ComponentModel.CancelEventHandler)
            MyBase.Events.AddHandler(EVENT_BEFOREDROPDOWN, value)
        End AddHandler
        RemoveHandler(ByVal value As System.ComponentModel.CancelEventHandler)
            MyBase.Events.RemoveHandler(EVENT_BEFOREDROPDOWN, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
            Dim eventDelegate As System.ComponentModel.CancelEventHandler = CType(MyBase.Events(EVENT_BEFOREDROPDOWN), System.ComponentModel.CancelEventHandler)
            If eventDelegate IsNot Nothing Then eventDelegate(sender, e)
        End RaiseEvent
    End Event

    <Infragistics.Shared.LocalizedDescription("LD_UltraDropDown_E_RowSelected")> _
    Public Custom Event RowSelected As RowSelectedEventHandler
        AddHandler(ByVal value As RowSelectedEventHandler)
            MyBase.Events.AddHandler(EVENT_ROWSELECTED, value)
        End AddHandler
        RemoveHandler(ByVal value As RowSelectedEventHandler)
            MyBase.Events.RemoveHandler(EVENT_ROWSELECTED, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RowSelectedEventArgs)
            Dim eventDelegate As RowSelectedEventHandler = CType(MyBase.Events(EVENT_ROWSELECTED), RowSelectedEventHandler)
            If eventDelegate IsNot Nothing Then eventDelegate(sender, e)
        End RaiseEvent
    End Event

#End Region ' Events

    ' License wrapper member variable.
    Private _license As Infragistics.Shared.UltraLicense = Nothing

    ''' <summary>
    ''' Created on first use by the EventManager property, so it must be read through that property
    ''' rather than through this field.
    ''' </summary>
    Private _eventManager As DropDownEventManager = Nothing

#Region "Constructor and destructor"

    Public Sub New()
        MyBase.New()

        ' Attempt to create a license object based on the assembly in which this component or a derived type is defined.
        Try
            ' Validate may throw; a FileNotFoundException is swallowed and leaves _license as
            ' Nothing, while other exceptions still propagate out of the constructor.
            Me._license = TryCast(System.ComponentModel.LicenseManager.Validate(GetType(UltraDropDown), Me), Infragistics.Shared.UltraLicense)
        Catch ex As System.IO.FileNotFoundException
        End Try

        ' At run time the control starts hidden and cannot take focus, so it stays off screen
        ' until shown; in design mode it stays visible so it can be edited.
        If Not Me.DesignMode Then
            Me.Visible = False ' don't allow the drop down to draw when not needed
            Me.SetStyle(ControlStyles.Selectable, False)
        End If

    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The license is released only on explicit disposal, and the field is cleared so a second
        ' Dispose does nothing with it.
        If disposing Then
            If Not Me._license Is Nothing Then
                Me._license.Dispose()
                Me._license = Nothing
            End If
        End If

        MyBase.Dispose(disposing)
    End Sub

#End Region ' Constructor and destructor

    ''' <summary>
    ''' Design-time only and always Nothing; it exists so the about-dialog editor can be attached to
    ''' it in the property grid.
    ''' </summary>
    <ParenthesizePropertyName(True), _
     Editor(GetType(Infragistics.Shared.AboutDialogEditor), GetType(UITypeEditor)), _
     DesignOnly(True), _
     Infragistics.Shared.LocalizedDescription("LD_UltraDropDown_P_About"), _
     Infragistics.Shared.LocalizedCategory("LC_Design"), _
     EditorBrowsable(EditorBrowsableState.Never), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property About() As Object
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Implemented privately, so the license is reachable only through the interface.
    ''' </summary>
    Private ReadOnly Property License() As Infragistics.Shared.UltraLicense Implements Infragistics.Shared.IUltraLicensedComponent.License
        Get
            Return Me._license
        End Get
    End Property

    Protected Overloads Overrides Sub OnResize(ByVal eventArgs As EventArgs)
        MyBase.OnResize(eventArgs)

        ' reposition the children if necessary
        If Me.Created Then
            Me.DisplayLayout.DirtyGridElement()
            Me.DisplayLayout.ColScrollRegions.DirtyMetrics()
            Me.DisplayLayout.RowScrollRegions.DirtyAllVisibleRows()
        End If

    End Sub

    Protected Overloads Overrides Sub OnPaint(ByVal pe As PaintEventArgs)
        ' Only initialize the col scroll regions during the first paint.
        If Me.FirstDraw Then
            ' The flag is reset before the metrics are dirtied, so a paint that happens during
            ' this work does not repeat the setup.
            Me.ResetFirstDrawFlag()

            Me.DisplayLayout.GetColScrollRegions(True).DirtyMetrics()
        End If

        MyBase.OnPaint(pe)

    End Sub

    Protected Overrides ReadOnly Property ControlUIElement() As ControlUIElementBase
        Get
            ' Returns Nothing when there is no DisplayLayout, so callers must check for Nothing.
            If Not Me.DisplayLayout Is Nothing Then
                Return CType(Me.DisplayLayout.UIElement, ControlUIElementBase)
            End If

            Return Nothing
        End Get
    End Property

    Protected Friend Overrides Function GetCurrentState() As Long
        ' The drop-down reports a state of zero and, below, no key mappings; it also returns False
        ' from PerformKeyAction, so it handles no keyboard actions itself.
        Return 0
    End Function 'GetCurrentState

    Protected Friend Overrides Function GetKeyActionMappings() As KeyActionMappingsBase
        Return Nothing
    End Function

    Protected Friend Overrides ReadOnly Property InInitializeLayout() As Boolean
        Get
            ' True only while an InitializeLayout handler is running, because FireInitializeLayout
            ' raises this event's in-progress count around the call.
            Return Me.EventManager.InProgress(Infragistics.Win.UltraWinGrid.DropDownEventIds.InitializeLayout)
        End Get
    End Property

    Protected Friend Overrides Function IsEventInProgress(ByVal eventId As System.Enum) As Boolean
        Dim id As DropDownEventIds = CType(eventId, DropDownEventIds)

        Return Me.EventManager.InProgress(id)
    End Function

    ''' <summary>
    ''' Only changes whose source is DisplayLayout are handled here; the Finally makes sure the base
    ''' handler runs for every change, including after the early Return and after an exception.
    ''' </summary>
    Protected Overrides Sub OnBasePropChanged(ByVal propChange As Infragistics.Shared.PropChangeInfo)
        Try
            If propChange.Source Is Me.DisplayLayout Then
                ' A font change anywhere in the change chain clears the cached caption height and
                ' dirties the grid element, then skips the Select because a full relayout already
                ' covers the other cases.
                If propChange.FindPropId(AppearancePropIds.FontData) IsNot Nothing Then
                    Me.DisplayLayout.ClearCachedCaptionHeight()
                    Me.DisplayLayout.OnBaseFontChanged()
                    Me.DisplayLayout.DirtyGridElement()
                    Return
                End If

                Select Case CType(propChange.PropId, PropertyIds)
                    Case PropertyIds.AlphaBlendEnabled, PropertyIds.RowConnectorColor, PropertyIds.RowConnectorStyle

                        ' If the change chain contains BackColor, only a repaint is needed; for
                        ' example, a RowConnectorColor change caused by a BackColor change calls
                        ' Invalidate, while any other such change calls DirtyGridElement(False).
                        Dim dirtyMetricsNow As Boolean = True

                        If propChange.FindPropId(AppearancePropIds.BackColor) IsNot Nothing Then
                            dirtyMetricsNow = False
                        End If

                        If dirtyMetricsNow Then
                            Me.DisplayLayout.DirtyGridElement(False)
                        Else
                            Me.Invalidate()
                        End If

                    Case PropertyIds.Appearance, PropertyIds.CaptionAppearance

                        Dim dirtyMetrics As Boolean = True

                        ' Caption height and font state are recomputed only when the change has no
                        ' Trigger; changes that carry a Trigger go straight to the BackColor
                        ' check.
                        If propChange.Trigger Is Nothing Then
                            Me.DisplayLayout.ClearCachedCaptionHeight()
                            Me.DisplayLayout.OnBaseFontChanged()
                        End If

                        ' As in the case above, a BackColor change only invalidates and does not
                        ' dirty the metrics.
                        If propChange.FindPropId(AppearancePropIds.BackColor) IsNot Nothing Then
                            dirtyMetrics = False
                        End If

                        If dirtyMetrics Then
                            Me.DisplayLayout.DirtyGridElement(False)
                        Else
                            Me.Invalidate()
                        End If

                    Case PropertyIds.BorderStyle
                        Me.DisplayLayout.DirtyGridElement()

                    Case PropertyIds.Caption
                        Me.DisplayLayout.DirtyGridElement()

                    Case PropertyIds.ColScrollRegions, PropertyIds.RowScrollRegions
                        ' When Hidden, ScrollBar or Remove changes dirty the metrics
                        ' of the scroll bar elements since they have to be repositioned.
                        If propChange.FindPropId(PropertyIds.Hidden) IsNot Nothing OrElse propChange.FindPropId(PropertyIds.Scrollbar) IsNot Nothing OrElse propChange.FindPropId(PropertyIds.Remove) IsNot Nothing Then
                            Me.DisplayLayout.DirtyGridElement()
                        Else
                            Me.Invalidate()
                        End If

                    Case PropertyIds.Scrollbars
                        ' A Scrollbars change rebuilds the child elements of the layout's UI
                        ' element so that scroll bars are added or removed.
                        Me.DisplayLayout.UIElement.DirtyChildElements()
                End Select
            End If
        Finally
            MyBase.OnBasePropChanged(propChange)
        End Try
    End Sub 'OnBasePropChanged

    Protected Friend Overrides Function PerformKeyAction(ByVal actionCode As System.Enum, ByVal shiftKeyDown As Boolean, ByVal ctlKeyDown As Boolean) As Boolean
        ' Returns False for every action, so no key action is ever performed by the drop-down.
        Return False
    End Function

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property EventManager() As DropDownEventManager
        Get

            ' Lazily created on first access and then reused, so every caller shares one
            ' in-progress state.
            If Me._eventManager Is Nothing Then
                Me._eventManager = New DropDownEventManager(Me)
            End If

            Return Me._eventManager
        End Get
    End Property

    ''' <summary>
    ''' Each key is a distinct object compared by reference; being Shared, every instance uses the
    ''' same key for a given event in its own Events list.
    ''' </summary>
    Private Shared ReadOnly EVENT_INTIALIZELAYOUT As New Object
    Private Shared ReadOnly EVENT_INTIALIZEROW As New Object

    Private Shared ReadOnly EVENT_AFTERDROPDOWN As New Object
    Private Shared ReadOnly EVENT_AFTERCLOSEUP As New Object
    Private Shared ReadOnly EVENT_BEFOREDROPDOWN As New Object
    Private Shared ReadOnly EVENT_ROWSELECTED As New Object

    ''' <summary>
    ''' Central dispatcher: CanFireEvent can block the event, and IsDefined drops values such as
    ''' CType(99, DropDownEventIds) that no enum member has.
    ''' </summary>
    Friend Sub FireEvent(ByVal id As DropDownEventIds, ByVal e As System.EventArgs)
        ' make sure we can fire this event
        If (Not Me.EventManager.CanFireEvent(id)) Then Return

        If Not [Enum].IsDefined(GetType(DropDownEventIds), id) Then Return

        ' The count is raised even for defined ids that the Select does not handle, such as
        ' InitializeRow, so for those ids the call only raises and lowers the count.
        Me.EventManager.IncrementInProgress(id)
        Try
            Select Case id
                Case DropDownEventIds.BeforeDropDown
                    ' TryCast passes Nothing to the On* method when the arguments are of the wrong
                    ' type, and the handler then receives Nothing.
                    Me.OnBeforeDropDown(TryCast(e, CancelableDropDownEventArgs))
                Case DropDownEventIds.AfterDropDown
                    Me.OnAfterDropDown(TryCast(e, DropDownEventArgs))
                Case DropDownEventIds.AfterCloseUp
                    Me.OnAfterCloseUp(TryCast(e, DropDownEventArgs))
                Case DropDownEventIds.RowSelected
                    Me.OnRowSelected(TryCast(e, RowSelectedEventArgs))
            End Select
        Finally
            ' Lowering the count in Finally keeps it balanced when a handler throws; otherwise
            ' IsEventInProgress would keep reporting True.
            Me.EventManager.DecrementInProgress(id)
        End Try
    End Sub

    Protected Friend Overrides Sub FireInitializeLayout(ByVal e As InitializeLayoutEventArgs)
        ' The base runs first and is not covered by this event's in-progress count or by
        ' CanFireEvent.
        MyBase.FireInitializeLayout(e)

        Dim eventDelegate As InitializeLayoutEventHandler = CType(Me.Events(EVENT_INTIALIZELAYOUT), InitializeLayoutEventHandler)

        ' With no handler attached nothing is counted, so InInitializeLayout stays False.
        If (eventDelegate Is Nothing) Then Return

        ' make sure we can fire this event
        If Not Me.EventManager.CanFireEvent(DropDownEventIds.InitializeLayout) Then Return

        Me.EventManager.IncrementInProgress(DropDownEventIds.InitializeLayout)

        Try
            eventDelegate.Invoke(Me, e)
        Finally
            Me.EventManager.DecrementInProgress(DropDownEventIds.InitializeLayout)
        End Try

    End Sub

    Protected Overrides Sub FireAfterCloseUp()
        ' Arguments are built only when a handler exists; they carry the owner's control, or
        ' Nothing when there is no owner.
        Dim eventHandler As DropDownEventHandler = CType(Me.Events(EVENT_AFTERCLOSEUP), DropDownEventHandler)
        If eventHandler IsNot Nothing Then
            Me.FireEvent(DropDownEventIds.AfterCloseUp, New DropDownEventArgs(If(Me.Owner IsNot Nothing, Me.Owner.Control, Nothing)))
        End If
    End Sub

    Protected Overrides Sub FireAfterDropDown()
        Dim eventHandler As DropDownEventHandler = CType(Me.Events(EVENT_AFTERDROPDOWN), DropDownEventHandler)
        If eventHandler IsNot Nothing Then
            Me.FireEvent(DropDownEventIds.AfterDropDown, New DropDownEventArgs(If(Me.Owner IsNot Nothing, Me.Owner.Control, Nothing)))
        End If
    End Sub

    ''' <summary>
    ''' Returns False when no handler is attached; if FireEvent blocks the dispatch, the value
    ''' returned is whatever Cancel was when the arguments were created.
    ''' </summary>
    Protected Overrides Function FireBeforeDropDown() As Boolean
        Dim eventHandler As System.ComponentModel.CancelEventHandler = CType(Me.Events(EVENT_BEFOREDROPDOWN), System.ComponentModel.CancelEventHandler)
        If eventHandler IsNot Nothing Then
            Dim e As New CancelableDropDownEventArgs(If(Me.Owner IsNot Nothing, Me.Owner.Control, Nothing))
            Me.FireEvent(DropDownEventIds.BeforeDropDown, e)
            Return e.Cancel
        End If

        Return False
    End Function

    Protected Overrides Sub FireRowSelected(ByVal e As RowSelectedEventArgs)
        Dim eventHandler As RowSelectedEventHandler = CType(Me.Events(EVENT_ROWSELECTED), RowSelectedEventHandler)
        If eventHandler IsNot Nothing Then
            Me.FireEvent(DropDownEventIds.RowSelected, e)
        End If
    End Sub

    ''' <summary>
    ''' Overridable raise points; each reads the delegate again from Events, so a derived override
    ''' that calls the base still reaches the attached handlers.
    ''' </summary>
    Protected Overridable Sub OnAfterDropDown(ByVal e As DropDownEventArgs)
        Dim eventDelegate As DropDownEventHandler = CType(Me.Events(EVENT_AFTERDROPDOWN), DropDownEventHandler)
        If (eventDelegate Is Nothing) Then Return
        eventDelegate(Me, e)
    End Sub

    Protected Overridable Sub OnAfterCloseUp(ByVal e As DropDownEventArgs)
        Dim eventDelegate As DropDownEventHandler = CType(Me.Events(EVENT_AFTERCLOSEUP), DropDownEventHandler)
        If (eventDelegate Is Nothing) Then Return
        eventDelegate(Me, e)
    End Sub

    Protected Overridable Sub OnBeforeDropDown(ByVal e As CancelableDropDownEventArgs)
        Dim eventDelegate As System.ComponentModel.CancelEventHandler = CType(Me.Events(EVENT_BEFOREDROPDOWN), System.ComponentModel.CancelEventHandler)
        If (eventDelegate Is Nothing) Then Return
        eventDelegate(Me, e)
    End Sub

    Protected Overridable Sub OnRowSelected(ByVal e As RowSelectedEventArgs)
        Dim eventDelegate As RowSelectedEventHandler = CType(Me.Events(EVENT_ROWSELECTED), RowSelectedEventHandler)
        If (eventDelegate Is Nothing) Then Return
        eventDelegate(Me, e)
    End Sub

    ' Action has to take place on these events because the drop down grid can enter a state
    ' where the user mouse downs on a row and moves the mouse outside of the grid.
    Protected Overrides Sub OnMouseEnterElement(ByVal e As UIElementEventArgs)
        ' make sure we can fire this event
        If (Not Me.EventManager.CanFireEvent(DropDownEventIds.MouseEnterElement)) Then Return

        ' The catch lowers the count and rethrows, and the normal path lowers it after the try, so
        ' the count is balanced on both paths.
        Me.EventManager.IncrementInProgress(DropDownEventIds.MouseEnterElement)

        Try
            MyBase.OnMouseEnterElement(e)
        Catch
            Me.EventManager.DecrementInProgress(DropDownEventIds.MouseEnterElement)
            Throw
        End Try

        Me.EventManager.DecrementInProgress(DropDownEventIds.MouseEnterElement)
    End Sub

    Protected Overrides Sub OnMouseLeaveElement(ByVal e As UIElementEventArgs)
        ' make sure we can fire this event
        If (Not Me.EventManager.CanFireEvent(DropDownEventIds.MouseLeaveElement)) Then Return

        ' Same balanced counting as for mouse enter, so a throw from the base handler cannot leave
        ' MouseLeaveElement marked as in progress.
        Me.EventManager.IncrementInProgress(DropDownEventIds.MouseLeaveElement)

        Try
            MyBase.OnMouseLeaveElement(e)
        Catch
            Me.EventManager.DecrementInProgress(DropDownEventIds.MouseLeaveElement)
            Throw
        End Try

        Me.EventManager.DecrementInProgress(DropDownEventIds.MouseLeaveElement)
    End Sub

    Protected Friend Overrides Sub FireInitializeRow(ByVal e As InitializeRowEventArgs)
        ' check if there is a InitializeRow in the Events
        Dim eventDelegate As InitializeRowEventHandler = CType(Me.Events(EVENT_INTIALIZEROW), InitializeRowEventHandler)

        ' With no handler attached the event is neither checked nor counted; with one,
        ' CanFireEvent can still block it.
        If eventDelegate IsNot Nothing Then

            ' make sure we can fire this event
            If Not Me.EventManager.CanFireEvent(DropDownEventIds.InitializeRow) Then Return

            ' fire the event 
            Me.EventManager.IncrementInProgress(DropDownEventIds.InitializeRow)
            Try
                ' The handler receives this control as sender; its count stays raised for the
                ' whole call so IsEventInProgress reports it as running.
                eventDelegate.Invoke(Me, e)
            Catch
                Me.EventManager.DecrementInProgress(DropDownEventIds.InitializeRow)
                Throw
            End Try

            Me.EventManager.DecrementInProgress(DropDownEventIds.InitializeRow)
        End If
    End Sub

    Protected Friend Overrides Function OnActiveRowChange(ByVal newActiveRow As UltraGridRow, ByVal scrollIntoView As Boolean) As Boolean
        ' Returns False and leaves the active row as it is; the row clear below returns False in
        ' the same way.
        Return False
    End Function

    Protected Friend Overrides Function OnActiveRowCleared(ByVal update As Boolean) As Boolean
        Return False
    End Function 'OnActiveRowCleared

End Class
