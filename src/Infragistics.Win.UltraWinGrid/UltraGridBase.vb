' Provides the shared base for the grid-style controls. It owns one display layout, a lazily
' created collection of saved layouts, the data source and data member, the binding manager taken
' from the BindingContext, and the active row and scroll-region state. Every change of data source
' or data member, and each DataBind or SetDataBinding call, resets the initialize-layout flag and
' goes through Set_ListManager, which commits pending edits, swaps the binding manager, hooks the
' list's ListChanged event and dirties the layout. Between BeginInit and EndInit binding is
' deferred; EndInit, OnCreateControl and the designer-host callbacks later call
' VerifyDataSourceAttached to attach it. A requested row can be parked in TempActiveRow and is
' applied when a one-second timer ticks, while the nested accessible object exposes the grid's
' parts as one flat list of children in a fixed order.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.Serialization
Imports System.Runtime.InteropServices
Imports Infragistics.Shared
Imports Infragistics.Shared.Serialization
Imports Infragistics.Win.Layout

#Region "UltraGridBase class"

''' <summary>
''' UltraWinGrid is a rich data-bound Windows
''' Forms control which allows you to display and interact with data
''' in source such as a database. UltraGridBase represents a base class for a Grid.
''' </summary>
<LocalizedUltraPropertyPage("PropertyPageCaptionGroupsAndColumns", "Infragistics.Win.UltraWinGrid.Design.UltraGridGroupColumnsPropControl, Infragistics.Win.UltraWinGrid.v3.1.Design, Version=3.1.20041.15, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb"), _
DesignerSerializer(GetType(UltraCodeDomSerializer), GetType(CodeDomSerializer))> _
Public MustInherit Class UltraGridBase
    Inherits UltraControlBase
    Implements IUIElementTextProvider, IUIElementProvider, ISupportInitialize, Infragistics.Win.UltraWinGrid.Design.IGridDesignInfo, ICodeDomSerializable

#Region "Abstract Members"

    ''' <summary>
    ''' Derived controls supply the key-to-action mappings here, and PerformKeyAction runs an action
    ''' with the Shift and Ctrl states passed separately.
    ''' </summary>
    Protected Friend MustOverride Function GetKeyActionMappings() As KeyActionMappingsBase

    Protected Friend MustOverride Function GetCurrentState() As Long

    Protected Friend MustOverride Function PerformKeyAction(ByVal actionCode As System.Enum, ByVal shiftKeyDown As Boolean, ByVal ctlKeyDown As Boolean) As Boolean

    ''' <summary>
    ''' SetActiveRow ignores the Boolean result of OnActiveRowChange and instead rereads ActiveRow
    ''' afterwards to learn whether the change took effect.
    ''' </summary>
    Protected Friend MustOverride Function OnActiveRowChange(ByVal newActiveRow As UltraGridRow, ByVal scrollIntoView As Boolean) As Boolean

    ''' <summary>
    ''' SetActiveRow stops without changing the active row when this returns False, so a derived
    ''' control can refuse to give up its current active row here.
    ''' </summary>
    Protected Friend MustOverride Function OnActiveRowCleared(ByVal update As Boolean) As Boolean

    Protected Friend MustOverride Sub FireInitializeRow(ByVal e As InitializeRowEventArgs)

    Protected Friend MustOverride ReadOnly Property InInitializeLayout() As Boolean

    Protected Friend MustOverride Function IsEventInProgress(ByVal eventId As System.Enum) As Boolean

    ''' <summary>
    ''' Win32 SendMessage import available to other types in the assembly; CharSet.Auto lets the
    ''' runtime pick the ANSI or Unicode entry point for the platform.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=CharSet.Auto)> _
    Friend Shared Function SendMessage(ByVal hWnd As Integer, ByVal msg As UInteger, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer
    End Function

#End Region

#Region "Member Variables"

    ''' <summary>
    ''' Created once in the constructor and linked back to this control; Dispose disposes it and
    ''' sets it to Nothing, after which DisplayLayout returns Nothing.
    ''' </summary>
    Private layout As UltraGridDisplayLayout = Nothing
    ''' <summary>
    ''' Stays Nothing until Layouts is first read; ShouldSerializeLayouts, ResetLayouts, EndInit and
    ''' Dispose test the field directly so they do not create the collection as a side effect.
    ''' </summary>
    Private layoutsValue As LayoutsCollection = Nothing
    ''' <summary>
    ''' True from construction until a derived control calls ResetFirstDrawFlag; no member of this
    ''' class sets it back to True.
    ''' </summary>
    Private firstDrawValue As Boolean = True

    ''' <summary>
    ''' True between BeginInit and EndInit; while it is set, Set_ListManager returns at once, so
    ''' data source and data member assignments made during loading are only stored and attached
    ''' later.
    ''' </summary>
    Private initializingValue As Boolean = False

    ' Keeps track of whether the initialize layout event has already been fired
    Private initializeLayoutFiredValue As Boolean = False
    ''' <summary>
    ''' Protected so a derived control can set it; other types in the assembly read it through
    ''' Drawing.
    ''' </summary>
    Protected drawingValue As Boolean = False
    Private dataSourceValue As Object = Nothing
    ''' <summary>
    ''' Starts as an empty string and the DataMember setter turns Nothing into an empty string, but
    ''' SetDataBinding stores its argument as given and Dispose sets the field to Nothing.
    ''' </summary>
    Private dataMemberValue As String = String.Empty
    ''' <summary>
    ''' The manager returned by BindingContext for the current data source and member, or Nothing
    ''' when there is no data source or no BindingContext; replaced on each Set_ListManager pass
    ''' that gets past its guards.
    ''' </summary>
    Private bindingManagerValue As System.Windows.Forms.BindingManagerBase = Nothing
    ''' <summary>
    ''' Re-entrancy guard for Set_ListManager: a rebind requested while one is in progress,
    ''' including from BindingListChanged, VerifyDataSourceAttached or OnListManagerSet, is dropped
    ''' rather than nested.
    ''' </summary>
    Private inSet_ListManager As Boolean = False

    ''' <summary>
    ''' The active column scroll region.
    ''' </summary>
    Private activeColScrollRegionValue As ColScrollRegion = Nothing

    ''' <summary>
    ''' The active row scroll region.
    ''' </summary>
    Private activeRowScrollRegionValue As RowScrollRegion = Nothing

    ''' <summary>
    ''' Active row.
    ''' </summary>
    Protected currentActiveRow As UltraGridRow = Nothing

    ''' <summary>
    ''' A row that another part of the control believes should be active.
    ''' </summary>
    Private tempActiveRowValue As UltraGridRow = Nothing

    ''' <summary>
    ''' Created on demand the first time TempActiveRow receives a row while synchronization is not
    ''' suspended, then reused; Dispose stops, detaches and disposes it.
    ''' </summary>
    Private paintTimer As System.Windows.Forms.Timer = Nothing

    Private imageListValue As System.Windows.Forms.ImageList = Nothing

    ''' <summary>
    ''' Cached so the same delegate instance is passed to AddHandler in Layouts and to RemoveHandler
    ''' in Dispose.
    ''' </summary>
    Private subObjectPropChangeHandlerValue As Infragistics.Shared.SubObjectPropChangeEventHandler = Nothing

    ''' <summary>
    ''' Guards the ActiveRow getter while it clears a stale row, because exiting edit mode and
    ''' clearing the row can read ActiveRow again and would otherwise re-enter the cleanup.
    ''' </summary>
    Private in_getActiveRow As Boolean = False
    ''' <summary>
    ''' Re-entrancy guard for VerifyDataSourceAttached; reset in a Finally block so an exception
    ''' does not leave it set.
    ''' </summary>
    Private in_VerifyDataSourceAttached As Boolean = False
    ''' <summary>
    ''' Starts True so the first BeginInit clears the loaded bands and resets the display layout;
    ''' EndInit sets it to the current DesignMode value, so a later BeginInit repeats the reset only
    ''' when the previous EndInit ran in design mode.
    ''' </summary>
    Private endInitDuringDesignModeRecieved As Boolean = True
    ''' <summary>
    ''' True only between the CodeDom serializer's BeforeSerialize and AfterSerialize callbacks, and
    ''' exposed through IsSerializing.
    ''' </summary>
    Private isSerializingValue As Boolean = False
    ''' <summary>
    ''' When True, the TempActiveRow setter stores the row but neither starts nor stops the timer;
    ''' set and cleared by SuspendRowSynchronization and ResumeRowSynchronization.
    ''' </summary>
    Private rowSynchronizationSuspendedValue As Boolean = False
    Friend tmp As Integer = 0
    ''' <summary>
    ''' Set while DesignTimeDataSourceInitialization runs so OnPropertyChanged swallows the
    ''' notifications raised by the deferred designer-time binding.
    ''' </summary>
    Private preventPropChangeNotification As Boolean = False

    ''' <summary>
    ''' Key for the FilterRow handlers in the control's Events list; being Shared and ReadOnly it
    ''' gives every instance the same key identity.
    ''' </summary>
    Private Shared ReadOnly EVENT_FILTERROW As New Object

#End Region

#Region "Constructor"

    ''' <summary>
    ''' The layout is built first and InitGrid gives it a back reference to this control; the styles
    ''' then configure painting and clicking, and the final subscription feeds the layout's property
    ''' changes into OnSubObjectPropChanged.
    ''' </summary>
    Protected Sub New()

        Me.layout = New UltraGridDisplayLayout()
        Me.layout.InitGrid(Me)

        ' AllPaintingInWmPaint skips the separate background-erase message, ResizeRedraw repaints
        ' the whole control on resize, and the framework's double buffering is turned off;
        ' StandardClick and StandardDoubleClick keep Click and DoubleClick raised by the base
        ' control.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.Selectable, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, False)
        Me.SetStyle(ControlStyles.StandardClick, True)
        Me.SetStyle(ControlStyles.StandardDoubleClick, True)

        ' Dispose removes this handler by creating a new delegate for the same method and target,
        ' which works because delegate equality compares method and target rather than the
        ' delegate instance.
        AddHandler CType(Me.layout, Infragistics.Shared.SubObjectBase).SubObjectPropChanged, New Infragistics.Shared.SubObjectPropChangeEventHandler(AddressOf Me.OnSubObjectPropChanged)
    End Sub

#End Region

#Region "BackColor, ForeColor Hide"

    ''' <summary>
    ''' A plain pass-through to the base color, hidden from the property browser, designer
    ''' serialization and IntelliSense; ForeColor below follows the same pattern.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Never)> _
    Public Overrides Property BackColor() As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal Value As Color)
            MyBase.BackColor = Value
        End Set

    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Never)> _
    Public Overrides Property ForeColor() As Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(ByVal Value As Color)
            MyBase.ForeColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike BackColor and ForeColor this carries no serialization-visibility attribute, so it is
    ''' hidden from the browser and IntelliSense but still follows the default serialization rules.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> _
    Public Overrides Property BackgroundImage() As Image
        Get
            Return MyBase.BackgroundImage
        End Get
        Set(ByVal Value As Image)
            MyBase.BackgroundImage = Value
        End Set
    End Property

#End Region 'BackColor, ForeColor Hide

#Region "Drawing State"

    ''' <summary>
    ''' Read-only view of drawingValue for other types in the assembly.
    ''' </summary>
    Friend ReadOnly Property Drawing() As Boolean
        Get
            Return Me.drawingValue
        End Get
    End Property

    Friend ReadOnly Property FirstDraw() As Boolean
        Get
            Return Me.firstDrawValue
        End Get
    End Property

    ''' <summary>
    ''' After this call FirstDraw reports False for the rest of the control's life, since no member
    ''' here sets the flag back.
    ''' </summary>
    Protected Sub ResetFirstDrawFlag()
        Me.firstDrawValue = False
    End Sub

#End Region

#Region "BindingManager"

    ''' <summary>
    ''' Nothing until Set_ListManager finds both a data source and a BindingContext;
    ''' BindingListChanged compares it with band 0's manager to decide whether the grid needs
    ''' rebinding.
    ''' </summary>
    Friend ReadOnly Property BindingManager() As System.Windows.Forms.BindingManagerBase
        Get
            Return Me.bindingManagerValue
        End Get
    End Property

    ''' <summary>
    ''' Handles ListChanged from the IBindingList behind the current CurrencyManager. A Reset
    ''' rebinds only when band 0 is not already using this manager; a schema change rebinds at once
    ''' unless band 0 is bound here and already has ordinary bound columns, then resets the
    ''' initialize-layout flag and applies the same band 0 check. Other change types, such as item
    ''' additions, fall through with no action. Exceptions are swallowed so a failure while
    ''' rebinding does not propagate into the code that raised ListChanged.
    ''' </summary>
    Private Sub BindingListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs)
        Try
            Dim checkListManager As Boolean = False

            Select Case e.ListChangedType
                Case ListChangedType.Reset
                    checkListManager = True

                Case ListChangedType.PropertyDescriptorAdded, ListChangedType.PropertyDescriptorDeleted, ListChangedType.PropertyDescriptorChanged
                    If Not Me.layout Is Nothing AndAlso Me.layout.Bands.Count > 0 AndAlso _
                        Me.BindingManager Is Me.layout.Bands(0).BindingManager Then

                        Dim columns As ColumnsCollection = Me.layout.Bands(0).Columns
                        ' Counts bound columns that are not chaptered; for example 5 bound columns
                        ' of which 2 are chaptered gives 3, so the handler returns, while 2 bound
                        ' columns that are both chaptered gives 0 and the grid is rebound to pick
                        ' up the new properties.
                        Dim boundColumnCount As Integer = columns.BoundColumnsCount - columns.ChapteredColumnsCount

                        If boundColumnCount > 0 Then
                            ' Returning here also skips the flag reset below, so an
                            ' InitializeLayout already fired for this binding keeps counting.
                            Return
                        End If

                        Me.Set_ListManager(Me.DataSource, Me.DataMember)
                    End If

                    ' Reached whenever band 0 is not bound to this manager or has no plain bound
                    ' columns; the next layout initialization is then treated as the first for
                    ' this binding.
                    Me.ResetInitializeLayoutFiredFlag()
                    checkListManager = True
            End Select

            If checkListManager Then
                ' Rebinds only when there is no layout, no band, or band 0 holds a different
                ' manager than the one this control tracks.
                If Me.layout Is Nothing OrElse Me.layout.Bands.Count <= 0 OrElse _
                    Not Me.BindingManager Is Me.layout.Bands(0).BindingManager Then

                    Me.Set_ListManager(Me.DataSource, Me.DataMember)
                End If
            End If
        Catch
        End Try
    End Sub

#End Region

#Region "ActiveColScrollRegion"

    ''' <summary>
    ''' The getter repairs a missing or disposed region by falling back to the layout's first
    ''' visible column region, or Nothing when there is no layout or region collection. The setter
    ''' ignores reassignment of the current region, rejects a region from another layout with
    ''' ArgumentException, and repaints the active row while the control contains the focus.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    Browsable(False)> _
    Public Property ActiveColScrollRegion() As ColScrollRegion

        Get
            'If activeColumnScrollRegion is nothing or disposed
            If Me.activeColScrollRegionValue Is Nothing OrElse _
                 Me.activeColScrollRegionValue.Disposed Then
                If Not (Me.DisplayLayout Is Nothing) AndAlso _
                    Not (Me.DisplayLayout.ColScrollRegions) Is Nothing Then
                    Me.activeColScrollRegionValue = DirectCast(Me.DisplayLayout.ColScrollRegions.FirstVisibleRegion, ColScrollRegion)
                Else
                    Me.activeColScrollRegionValue = Nothing
                End If
            End If

            Return Me.activeColScrollRegionValue
        End Get
        Set(ByVal Value As ColScrollRegion)
            If Me.activeColScrollRegionValue Is Value Then
                Return
            End If

            ' Rejects any region whose Layout is not this control's display layout, which includes
            ' regions taken from another grid.
            If Not Value.Layout Is Me.layout Then
                Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_293"))
            End If

            Me.activeColScrollRegionValue = Value

            ' Refresh the entire active row when active column is changed.
            If Not Me.currentActiveRow Is Nothing AndAlso Me.ContainsFocus AndAlso _
                Not Me.ActiveRow Is Nothing Then

                ' Testing the field first avoids the ActiveRow getter when there is no row; the
                ' getter then clears a stale row, so the repaint runs only for a row that is still
                ' valid.
                Me.ActiveRow.InvalidateItemAllRegions()

            End If
        End Set
    End Property

    ''' <summary>
    ''' Clears the cached region so the next ActiveColScrollRegion read picks the first visible
    ''' region again; GetActiveColScrollRegion would instead pick the collection's default active
    ''' region.
    ''' </summary>
    Friend Sub InternalResetActiveColScrollRegion()
        Me.activeColScrollRegionValue = Nothing
    End Sub

    ''' <summary>
    ''' Same as the column version: the next ActiveRowScrollRegion read falls back to the first
    ''' visible row region.
    ''' </summary>
    Friend Sub InternalResetActiveRowScrollRegion()
        Me.activeRowScrollRegionValue = Nothing
    End Sub

    ''' <summary>
    ''' The base control has no tooltip component and returns Nothing; derived controls override it
    ''' to supply one.
    ''' </summary>
    Protected Friend Overridable ReadOnly Property TooltipTool() As ToolTip
        Get
            Return Nothing
        End Get
    End Property

    ' Wraps the ScrollControl method of the base control
    Friend Function InternalScrollControl(ByVal xAmount As Integer, ByVal yAmount As Integer, ByVal scrollRect As Rectangle, ByVal clipRect As Rectangle, ByRef updateRect As Rectangle, ByVal [erase] As Boolean, ByVal invalidate As Boolean, ByVal scrollChildren As Boolean, ByVal smoothScrollAmount As Short) As Int32
        ' Exposes the protected ScrollControl of the base class to other types in the assembly,
        ' passing each argument through unchanged and writing the updated rectangle back through
        ' updateRect.
        Return MyBase.ScrollControl(xAmount, yAmount, scrollRect, clipRect, updateRect, [erase], invalidate, scrollChildren, smoothScrollAmount)
    End Function

#End Region

#Region "Active row scroll region"

    ''' <summary>
    ''' Mirrors ActiveColScrollRegion for rows: a missing or disposed region falls back to the first
    ''' visible row region, a region from another layout is rejected, and a change repaints the
    ''' active row across all regions while the control contains the focus.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    Browsable(False)> _
    Public Property ActiveRowScrollRegion() As RowScrollRegion

        Get
            'If activeRowScrollRegion is nothing or disposed
            If Me.activeRowScrollRegionValue Is Nothing OrElse _
                 Me.activeRowScrollRegionValue.Disposed Then
                If Not (Me.DisplayLayout Is Nothing) AndAlso _
                    Not (Me.DisplayLayout.RowScrollRegions) Is Nothing Then
                    Me.activeRowScrollRegionValue = DirectCast(Me.DisplayLayout.RowScrollRegions.FirstVisibleRegion, RowScrollRegion)
                Else
                    Me.activeRowScrollRegionValue = Nothing
                End If
            End If

            Return Me.activeRowScrollRegionValue
        End Get
        Set(ByVal Value As RowScrollRegion)
            If Me.activeRowScrollRegionValue Is Value Then
                Return
            End If

            If Not Value.Layout Is Me.layout Then
                Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_293"))
            End If

            Me.activeRowScrollRegionValue = Value

            If Not Me.currentActiveRow Is Nothing AndAlso _
                Me.ContainsFocus AndAlso _
                Not Me.ActiveRow Is Nothing Then

                Me.ActiveRow.InvalidateItemAllRegions()

            End If


        End Set
    End Property

#End Region

#Region "PaintTimer Tick"

    ''' <summary>
    ''' Runs when the timer started by TempActiveRow elapses. It disables the timer first, so the
    ''' tick happens once per Start, then makes the parked row active: UltraGrid does this through
    ''' EnsureTempActiveRowAssigned, while other derived controls assign TempActiveRow to ActiveRow
    ''' when they differ. A missing or disposed layout ends the tick at once, leaving the timer as
    ''' it was.
    ''' </summary>
    Friend Sub PaintTimer_Tick(ByVal source As Object, ByVal e As EventArgs)

        If Me.DisplayLayout Is Nothing OrElse Me.DisplayLayout.Disposed Then
            Return
        End If

        If Not Me.paintTimer Is Nothing Then
            Me.paintTimer.Enabled = False
        End If

        If TypeOf Me Is UltraGrid Then
            CType(Me, UltraGrid).EnsureTempActiveRowAssigned()
        Else
            If Not Me.TempActiveRow Is Nothing AndAlso _
                Not Me.ActiveRow Is Me.TempActiveRow Then

                ' On the normal path SetActiveRow clears TempActiveRow, which also stops the timer
                ' when synchronization is not suspended.
                Me.ActiveRow = Me.TempActiveRow

            End If
        End If


        Return


    End Sub

#End Region

#Region "TempActiveRow"

    ''' <summary>
    ''' Holds a row that should become active shortly; the setter restarts a one-second countdown on
    ''' each new value, so rapid changes collapse into a single activation of the last row. For
    ''' example, setting row A and then row B half a second later makes the tick fire about one and
    ''' a half seconds after A, with B. Setting Nothing stops any pending countdown, and while row
    ''' synchronization is suspended only the field changes.
    ''' </summary>
    Friend Property TempActiveRow() As UltraGridRow
        Get
            Return Me.tempActiveRowValue
        End Get
        Set(ByVal Value As UltraGridRow)
            ' Reassigning the same row is ignored, so it neither restarts nor stops the countdown.
            If Me.tempActiveRowValue Is Value Then
                Return
            End If

            Me.tempActiveRowValue = Value

            ' Suspension leaves the timer untouched, so a row parked now is applied only by a tick
            ' already pending or after the next change of TempActiveRow.
            If Me.RowSynchronizationSuspended Then
                Return
            End If

            ' The timer is created only when a row, not Nothing, is assigned, so controls that
            ' never park a row never allocate one.
            If Me.paintTimer Is Nothing AndAlso Not Me.tempActiveRowValue Is Nothing Then
                Me.paintTimer = Utilities.CreateTimer()
                AddHandler Me.paintTimer.Tick, AddressOf PaintTimer_Tick
            End If

            If Not Me.paintTimer Is Nothing Then

                ' Stopping before restarting resets the countdown, which is what makes a newer row
                ' postpone the tick instead of adding a second one.
                Me.paintTimer.Stop()

                If Not Me.tempActiveRowValue Is Nothing Then

                    ' One thousand milliseconds; a Nothing value leaves the timer stopped.
                    Me.paintTimer.Interval = 1000
                    Me.paintTimer.Start()

                End If

            End If
        End Set
    End Property

#End Region

#Region "ActiveRowInvalidHelper"

    ''' <summary>
    ''' Clears the active row while keeping a parked row that is still valid. The field is emptied
    ''' directly, so the TempActiveRow = Nothing inside the base ClearActiveRow sees no change and
    ''' returns early without stopping the timer; the row is then restored, again through the field,
    ''' so the pending tick still applies it. A parked row that is no longer valid is dropped
    ''' together with the active row.
    ''' </summary>
    Friend Sub ActiveRowInvalidHelper()
        Dim tempActiveRowTmp As UltraGridRow = Me.TempActiveRow
        Dim stillValid As Boolean = Not tempActiveRowTmp Is Nothing AndAlso tempActiveRowTmp.IsStillValid

        If stillValid Then
            Me.tempActiveRowValue = Nothing
        End If

        Me.ClearActiveRow()

        If stillValid Then
            Me.tempActiveRowValue = tempActiveRowTmp
        End If
    End Sub

#End Region 'ActiveRowInvalidHelper


#Region "ActiveRow"

    ''' <summary>
    ''' The getter validates lazily: a row that IsStillValid rejects is cleared on the next read,
    ''' after any UltraGrid cell in edit mode has left it, so callers see Nothing rather than a
    ''' stale row. The setter treats assigning the current row as a request to cancel the parked
    ''' TempActiveRow and otherwise calls SetActiveRow with scrolling enabled.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
   Browsable(False)> _
    Public Property ActiveRow() As UltraGridRow

        Get
            ' If the current active row is not valid anymore, then set it to null.
            ' And before we do that, we need to exit the edit mode. Otherwise the
            ' cell in edit mode may cache the stale row.
            ' 
            ' ------------------------------------------------------------------------
            If Not Me.currentActiveRow Is Nothing AndAlso Not Me.in_getActiveRow AndAlso _
                Not Me.currentActiveRow.IsStillValid Then

                ' Set before the cleanup because ExitEditMode and ClearActiveRow can read
                ' ActiveRow again; while set, nested reads skip validation and return the field as
                ' it is.
                Me.in_getActiveRow = True

                Try
                    Dim grid As UltraGrid = TryCast(Me, UltraGrid)
                    If Not grid Is Nothing AndAlso Not grid.ActiveCell Is Nothing AndAlso _
                        grid.ActiveCell.IsInEditMode Then
                        ' Errors from ending the edit are ignored so the stale row is still
                        ' cleared.
                        grid.ActiveCell.ExitEditMode(True, True)
                    End If
                Catch
                End Try

                ' Use the active row invalid helper method.
                '
                Me.ActiveRowInvalidHelper()

                Me.in_getActiveRow = False
            End If
            ' ------------------------------------------------------------------------

            Return Me.currentActiveRow
        End Get
        Set(ByVal Value As UltraGridRow)
            ' Assigning the row that is already active does not re-run activation; it only
            ' discards any row parked for the timer.
            If Me.currentActiveRow Is Value Then

                Me.TempActiveRow = Nothing
                Return
            End If

            Me.SetActiveRow(Value, True)
        End Set
    End Property

    ''' <summary>
    ''' Makes row active through the derived control's hooks. A row that is no longer valid becomes
    ''' Nothing, which clears the active row; a template add-row whose resolved activation is
    ''' Disabled is refused with no change at all. The parked row is cleared, the current row is
    ''' released through OnActiveRowCleared, which can veto, and only then does OnActiveRowChange
    ''' install the new row with scrollIntoView passed through.
    ''' </summary>
    Friend Sub SetActiveRow(ByVal row As UltraGridRow, ByVal scrollIntoView As Boolean)

        If Not row Is Nothing AndAlso Not row.IsStillValid Then
            row = Nothing
        End If

        If Not row Is Nothing AndAlso row.IsTemplateAddRow AndAlso _
            Activation.Disabled = row.ActivationResolved Then
            Return
        End If

        Me.TempActiveRow = Nothing

        ' A False result means the derived control kept its current active row, so the new row is
        ' not applied.
        If Not Me.OnActiveRowCleared(True) Then
            Return
        End If

        ' After clearing the active row, again set the temp active row to nothing since 
        ' clearing active row could set temp active row to old active row.
        '
        Me.TempActiveRow = Nothing

        ' Its result is not used; the check below reads ActiveRow to learn whether the change
        ' happened.
        Me.OnActiveRowChange(row, scrollIntoView)

        ' Accessibility clients hear of focus only when the requested row really became active and
        ' the focus is inside this control; AccessibilityNotifyClientsInternal also skips controls
        ' without a live handle.
        If Me.ActiveRow Is row AndAlso Me.ContainsFocus Then
            Me.AccessibilityNotifyClientsInternal(System.Windows.Forms.AccessibleEvents.Focus, _
                0)
        End If

    End Sub

#End Region 'ActiveRow

#Region "FireXXX"

    ''' <summary>
    ''' The Fire hooks are empty in the base class; derived controls override them to raise their
    ''' events, and being Protected Friend they can be called by other types in the assembly through
    ''' a base reference.
    ''' </summary>
    Protected Friend Overridable Sub FireAfterColPosChanged(ByVal e As AfterColPosChangedEventArgs)
    End Sub

    Protected Friend Overridable Sub FireAfterGroupPosChanged(ByVal e As AfterGroupPosChangedEventArgs)
    End Sub

    Protected Friend Overridable Sub FireAfterRowRegionScroll(ByVal e As RowScrollRegionEventArgs)
    End Sub

    Protected Friend Overridable Sub FireBeforeColRegionScroll(ByVal e As BeforeColRegionScrollEventArgs)
    End Sub

    Protected Friend Overridable Sub FireBeforeColPosChanged(ByVal e As BeforeColPosChangedEventArgs)
    End Sub

    Protected Friend Overridable Sub FireBeforeGroupPosChanged(ByVal e As BeforeGroupPosChangedEventArgs)
    End Sub

    Protected Friend Overridable Sub FireBeforeRowRegionScroll(ByVal e As BeforeRowRegionScrollEventArgs)
    End Sub

#End Region 'FireXXX

#Region "SetFlags"

    ''' <summary>
    ''' True once FireInitializeLayout has run; cleared through ResetInitializeLayoutFiredFlag by
    ''' the DataSource and DataMember setters, DataBind, SetDataBinding and schema changes seen in
    ''' BindingListChanged.
    ''' </summary>
    Friend ReadOnly Property InitializeLayoutFired() As Boolean
        Get
            Return Me.initializeLayoutFiredValue
        End Get
    End Property

    Friend Sub ResetInitializeLayoutFiredFlag()
        Me.initializeLayoutFiredValue = False
    End Sub

#End Region

#Region "FireInitializeLayout"

    ''' <summary>
    ''' The base implementation only records that the event has fired; an override that does not
    ''' call MyBase leaves InitializeLayoutFired False.
    ''' </summary>
    Protected Friend Overridable Sub FireInitializeLayout(ByVal e As InitializeLayoutEventArgs)
        ' set the flag to true so that we know to apply saved layout properties from now on
        Me.initializeLayoutFiredValue = True
    End Sub

#End Region 'FireInitializeLayout

#Region "Unhandled Friend UI Properties"

    ''' <summary>
    ''' Returns the layout used for printing.
    ''' </summary>
    Protected Friend Overridable ReadOnly Property PrintLayout() As UltraGridLayout
        Get
            ' The base reports no print layout, not printing and no printing support, and the
            ' IsPrinting setter below discards its value, so derived controls override these
            ' members to add printing.
            Return Nothing
        End Get
    End Property

    Protected Friend Overridable Property IsPrinting() As Boolean
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    Protected Friend Overridable ReadOnly Property SupportsPrinting() As Boolean
        Get
            Return False
        End Get
    End Property


    ''' <summary>
    ''' ControlForGridDisplay property abstraction. Override this 
    ''' property if the grid element will be drawn on a control 
    ''' other than itself.
    ''' </summary>
    ''' 
    Protected Friend Overridable ReadOnly Property ControlForGridDisplay() As Control
        Get
            ' OnMouseWheel converts mouse coordinates into this control when it differs from the
            ' grid itself, and the accessible object uses it as its owner.
            Return Me
        End Get
    End Property

#End Region

#Region "OnSelectingNextControl"

    ''' <summary>
    ''' Called before the focus is shifted to the next control.
    ''' </summary>
    ''' 
    Protected Friend Overridable Sub OnSelectingNextControl()


    End Sub

#End Region 'OnSelectingNextControl

#Region "OnPropertyChanged"

    ''' <summary>
    ''' Drops property-change notifications while designer-time data binding runs under
    ''' DesignTimeDataSourceInitialization; at other times the base raises them as usual.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(ByVal e As PropertyChangedEventArgs)
        If Me.preventPropChangeNotification Then
            Return
        End If

        MyBase.OnPropertyChanged(e)
    End Sub

#End Region

#Region "OnSubObjectPropChanged"

    ''' <summary>
    ''' Maps a sub-object change to the control-level property id: changes from the display layout
    ''' are reported as DisplayLayout and changes from the saved layouts collection as Layouts,
    ''' carrying the original change as the nested info. Changes from any other source are ignored
    ''' here, which derived overrides can extend.
    ''' </summary>
    Protected Overridable Sub OnBasePropChanged(ByVal propChange As Infragistics.Shared.PropChangeInfo)
        If propChange.Source Is Me.DisplayLayout Then
            Me.NotifyPropChange(PropertyIds.DisplayLayout, propChange)
            Exit Sub
        End If

        If propChange.Source Is Me.layoutsValue Then
            Me.NotifyPropChange(PropertyIds.Layouts, propChange)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Public handler target used for both the display layout and the saved layouts collection; it
    ''' only forwards to the overridable OnBasePropChanged.
    ''' </summary>
    Public Sub OnSubObjectPropChanged(ByVal propChange As Infragistics.Shared.PropChangeInfo)
        Me.OnBasePropChanged(propChange)
    End Sub

#End Region

#Region "OnFontChanged"

    ''' <summary>
    ''' Called when the font for the control is changed.
    ''' </summary>
    ''' 
    Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
        ' Reset the char height so it will be calculated based on the new font
        Me.DisplayLayout.ClearCachedCaptionHeight()

        ' After the cached caption height is cleared the layout learns of the new base font and
        ' the grid element is dirtied; the base call comes last, so FontChanged handlers run after
        ' the layout has been updated.
        Me.DisplayLayout.OnBaseFontChanged()

        ' Dirty the grid element so any autofit columns are resized accordingly.
        '
        Me.DisplayLayout.DirtyGridElement()

        MyBase.OnFontChanged(e)
    End Sub

#End Region

#Region "OnCreateControl"

    ''' <summary>
    ''' Verifies Data Source attachment now that the Control has been 
    ''' completely initialized
    ''' </summary>
    '''
    Protected Overrides Sub OnCreateControl()

        ' The base call comes first so the control is created before VerifyDataSourceAttached
        ' attempts the deferred binding; that method still returns early when no BindingContext is
        ' available.
        MyBase.OnCreateControl()

        Me.VerifyDataSourceAttached()

    End Sub

#End Region

#Region "Dispose"

    ''' <summary>
    ''' Disposes of the component.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The timer is stopped and its handler detached before the layout is released, so no
        ' further tick reaches this control during teardown.
        If disposing AndAlso Not Me.paintTimer Is Nothing Then
            Me.paintTimer.Enabled = False
            RemoveHandler Me.paintTimer.Tick, AddressOf PaintTimer_Tick
            Me.paintTimer.Dispose()
            Me.paintTimer = Nothing
        End If

        If disposing AndAlso Not Me.layout Is Nothing Then
            ' The layout subscription is removed before the layout is disposed; a fresh delegate
            ' for the same method and target compares equal to the one added in the constructor.
            RemoveHandler CType(Me.layout, Infragistics.Shared.SubObjectBase).SubObjectPropChanged, New Infragistics.Shared.SubObjectPropChangeEventHandler(AddressOf Me.OnSubObjectPropChanged)
            CType(layout, Infragistics.Shared.DisposableObject).Dispose()
            Me.layout = Nothing

        End If

        ' Managed references are released only when disposing is True; each unhook is wrapped in
        ' Try so one failure does not stop the rest of the cleanup.
        If disposing Then
            ' Release reference to the active col and row scroll regions so
            ' threads don't grab a disposed region.
            ' 
            Me.activeColScrollRegionValue = Nothing
            Me.activeRowScrollRegionValue = Nothing

            Me.currentActiveRow = Nothing
            Me.tempActiveRowValue = Nothing

            Try
                If TypeOf Me.dataSourceValue Is System.ComponentModel.IComponent Then
                    RemoveHandler DirectCast(Me.dataSourceValue, System.ComponentModel.IComponent).Disposed, AddressOf Me.DataSource_Disposed
                End If
            Catch
            End Try

            ' Fields are cleared directly rather than through DataSource and DataMember so no
            ' rebinding or property notification runs during disposal.
            Me.dataSourceValue = Nothing
            Me.dataMemberValue = Nothing


            Try
                ' Detaches BindingListChanged from the list of the old manager before the
                ' reference is dropped.
                UnhookFromBindingManager(Me.bindingManagerValue)
            Catch
            End Try

            Me.bindingManagerValue = Nothing


            Try
                If Not Me.layoutsValue Is Nothing Then
                    ' Uses the cached delegate from SubObjectPropChangeHandler, the same instance
                    ' that Layouts subscribed.
                    RemoveHandler CType(Me.layoutsValue, Infragistics.Shared.SubObjectBase).SubObjectPropChanged, Me.SubObjectPropChangeHandler
                End If

                Me.layoutsValue = Nothing
            Catch
            End Try
        End If


        MyBase.Dispose(disposing)
    End Sub

#End Region 'Dispose

#Region "Layouts"

    ''' <summary>
    ''' Created on first use and then reused, giving Layouts and Dispose one shared delegate
    ''' instance for subscribing and unsubscribing.
    ''' </summary>
    Protected ReadOnly Property SubObjectPropChangeHandler() As Infragistics.Shared.SubObjectPropChangeEventHandler
        Get
            If Me.subObjectPropChangeHandlerValue Is Nothing Then
                Me.subObjectPropChangeHandlerValue = New Infragistics.Shared.SubObjectPropChangeEventHandler(AddressOf Me.OnSubObjectPropChanged)
            End If

            Return Me.subObjectPropChangeHandlerValue
        End Get
    End Property

    ''' <summary>
    ''' Contains a collection of Layout objects.
    ''' </summary>
    ''' 
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content), _
    LocalizedDescription("LD_UltraGridBase_P_Layouts"), _
    LocalizedCategory("LC_Layout")> _
    Public ReadOnly Property Layouts() As LayoutsCollection
        Get
            ' The collection is created on first read and subscribed at once, so changes inside it
            ' reach OnBasePropChanged and are reported as Layouts changes.
            If Me.layoutsValue Is Nothing Then
                Me.layoutsValue = New LayoutsCollection()
                AddHandler CType(Me.layoutsValue, Infragistics.Shared.SubObjectBase).SubObjectPropChanged, Me.SubObjectPropChangeHandler
            End If

            Return Me.layoutsValue
        End Get
    End Property

    Protected Function ShouldSerializeLayouts() As Boolean
        ' Tests the field first so the serializer's query does not create an empty collection; at
        ' least one saved layout is needed for the property to be written.
        Return Not Me.layoutsValue Is Nothing AndAlso Me.Layouts.Count > 0
    End Function

    Public Sub ResetLayouts()
        ' Empties an existing collection but keeps the instance and its subscription; when none
        ' exists yet, nothing is created.
        If Not Me.layoutsValue Is Nothing Then
            Me.layoutsValue.Clear()
        End If
    End Sub

#End Region

#Region "ISupportInitialize Members"

#Region "BeginInit"

    ''' <summary>
    ''' Signals the object that initialization is starting.
    ''' </summary>
    Private Sub ISupportInitialize_BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit

        ' Marks the control as initializing, then clears the loaded bands and resets the display
        ' layout on the first BeginInit and after a design-mode EndInit, and finally gives derived
        ' controls their OnBeginInit hook.
        Me.initializingValue = True

        ' If we have already been initialized in design mode
        ' then clear all the bands on the base layout so we don't wind up with
        ' duplicate columns.
        '
        If Me.endInitDuringDesignModeRecieved AndAlso Not Me.DisplayLayout Is Nothing Then
            ' Cleared at once so a second BeginInit before the next EndInit does not reset the
            ' layout again.
            Me.endInitDuringDesignModeRecieved = False

            ' Clear the LoadedBands of the display layout (base layout)
            '
            Me.DisplayLayout.InternalClearLoadedBands()

            Me.DisplayLayout.Reset()
        End If

        ' Called last so derived controls see the layout already reset.
        Me.OnBeginInit()
    End Sub

#End Region

#Region "EndInit"

    ''' <summary>
    ''' Signals the object that initialization is complete.
    ''' </summary>
    Private Sub ISupportInitialize_EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit

        ' The post-load steps run in a fixed order: remember whether this load was in design mode,
        ' finish the layout's deserialization, copy each saved layout's loaded bands into its
        ' bands, defer designer-time binding to the designer host, clear the initializing flag,
        ' attach the data source at run time, and call OnEndInit.
        Me.endInitDuringDesignModeRecieved = Me.DesignMode

        ' This will cause the module level collections to be cloned if necessary
        Me.DisplayLayout.OnDeserializationComplete()

        ' Copy the loaded bands into each of the layouts
        If Not (Me.layoutsValue Is Nothing) Then


            ' Walks the saved layouts by index; a layout whose loaded bands are Nothing or empty
            ' keeps its current bands. With three saved layouts where only the second was
            ' deserialized with bands, only the second gets InternalCopyFromBandsSerializer.
            For i As Int32 = 0 To Me.layoutsValue.Count - 1
                Dim loadedBands As BandsSerializer = Me.layoutsValue(i).LoadedBandsInternal


                If Not loadedBands Is Nothing AndAlso loadedBands.Count > 0 Then
                    Me.layoutsValue(i).Bands.InternalCopyFromBandsSerializer(loadedBands)
                End If

            Next

        End If

        ' If we are in design mode, hook into the Designer Host's events now.
        '
        Me.HookDesignerHostLoaded()

        ' Must be cleared before VerifyDataSourceAttached, because Set_ListManager returns
        ' immediately while Initializing is True.
        Me.initializingValue = False

        ' Don't try to verify data source attached if the control hasn't been
        ' created yet.
        ' 
        If False = Me.DesignMode AndAlso Me.Created Then

            ' At run time the binding happens here only if the control already exists; otherwise
            ' OnCreateControl performs it, and in design mode the designer-host callbacks hooked
            ' above do it instead.
            Me.VerifyDataSourceAttached()


        End If

        Me.OnEndInit()
    End Sub

#End Region

#Region "HookDesignerHostLoaded"

    ''' <summary>
    ''' In design mode, defers the data source attachment until the designer is done: an open
    ''' transaction takes precedence and is waited on through TransactionClosing, otherwise a load
    ''' in progress is waited on through LoadComplete. With neither in progress, or outside design
    ''' mode, nothing is hooked.
    ''' </summary>
    Private Sub HookDesignerHostLoaded()
        If Not Me.DesignMode Then
            Return
        End If

        Dim dh As IDesignerHost = TryCast(Me.GetService(GetType(IDesignerHost)), IDesignerHost)

        If Not dh Is Nothing Then

            ' Hook into the host's TransactionClosing or LoadComplete event & set the 
            ' data source properties once it fires.
            '
            If dh.InTransaction Then
                AddHandler dh.TransactionClosing, AddressOf OnDesignerTransactionClosing
            ElseIf dh.Loading Then
                AddHandler dh.LoadComplete, AddressOf OnDesignerHostLoadComplete
            End If

        End If
    End Sub

#Region "OnDesignerTransactionClosing"

    ''' <summary>
    ''' One-shot handler: performs the deferred binding, then unsubscribes itself from the host so
    ''' later transactions do not repeat it.
    ''' </summary>
    Private Sub OnDesignerTransactionClosing(ByVal sender As Object, ByVal e As System.ComponentModel.Design.DesignerTransactionCloseEventArgs)
        Me.DesignTimeDataSourceInitialization()

        Dim dh As IDesignerHost = TryCast(Me.GetService(GetType(IDesignerHost)), IDesignerHost)

        If Not dh Is Nothing Then
            RemoveHandler dh.TransactionClosing, AddressOf OnDesignerTransactionClosing
        End If
    End Sub

    ''' <summary>
    ''' Attaches the data source while property-change notifications are suppressed; the Finally
    ''' block lifts the suppression even if attaching throws.
    ''' </summary>
    Private Sub DesignTimeDataSourceInitialization()
        Me.preventPropChangeNotification = True

        Try
            Me.VerifyDataSourceAttached()
        Finally

            Me.preventPropChangeNotification = False

        End Try
    End Sub

#End Region

#Region "OnDesignerHostLoadComplete"

    ''' <summary>
    ''' Same one-shot pattern as the transaction handler, for the designer host finishing its load.
    ''' </summary>
    Private Sub OnDesignerHostLoadComplete(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.DesignTimeDataSourceInitialization()

        Dim dh As IDesignerHost = TryCast(Me.GetService(GetType(IDesignerHost)), IDesignerHost)

        If Not dh Is Nothing Then
            ' Un-hook from the event handler.
            RemoveHandler dh.LoadComplete, AddressOf OnDesignerHostLoadComplete
        End If
    End Sub

#End Region

#End Region 'HookDesignerHostLoaded

#Region "VerifyDataSourceAttached"

    ''' <summary>
    ''' Performs the deferred binding. It needs a BindingContext, ignores re-entry, and does nothing
    ''' while Set_ListManager runs. It rebinds only when the layout has no band, or band 0 has no
    ''' binding manager, and a data source is set; it then applies any band settings loaded earlier
    ''' and makes sure the bands collection knows its layout.
    ''' </summary>
    Friend Sub VerifyDataSourceAttached()
        If Me.BindingContext Is Nothing Then
            Return
        End If

        ' Prevent recursing back into this method.
        '
        ' --------------------------------------------------------------------------------
        If Me.in_VerifyDataSourceAttached Then
            Return
        End If

        Me.in_VerifyDataSourceAttached = True

        Try

            If Not Me.inSet_ListManager Then
                ' A band 0 that already has a binding manager counts as attached, so repeated
                ' calls do not rebind a grid that is already bound.
                If Me.DisplayLayout.Bands.Count < 1 OrElse Me.DisplayLayout.Bands(0).BindingManager Is Nothing Then
                    If Not Me.dataSourceValue Is Nothing Then
                        Me.Set_ListManager(Me.dataSourceValue, Me.dataMemberValue)
                    End If

                End If

                ' Apply any layout info we had stored but couldn't apply because bands weren't set up
                Me.DisplayLayout.ApplyLoadedBands()

                ' Gives the bands collection its owning layout when it has none yet.
                If Me.DisplayLayout.Bands.Layout Is Nothing Then
                    Me.DisplayLayout.Bands.InitLayout(Me.DisplayLayout)
                End If
            End If
        Finally
            Me.in_VerifyDataSourceAttached = False
        End Try
        ' --------------------------------------------------------------------------------
    End Sub


#End Region 'VerifyDataSourceAttached

#End Region

#Region "Initializing"

    ''' <summary>
    ''' True between BeginInit and EndInit; Set_ListManager uses it to defer binding.
    ''' </summary>
    Friend ReadOnly Property Initializing() As Boolean
        Get
            Return Me.initializingValue
        End Get
    End Property

#End Region

#Region "ImageList"

    <LocalizedDescription("LD_UltraGridBase_P_ImageList"), _
    LocalizedCategory("LC_Appearance")> _
    Public Property ImageList() As System.Windows.Forms.ImageList
        Get
            Return Me.imageListValue
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            ' Only a different image list triggers work; child elements are dirtied recursively so
            ' their images are resolved again, but only once the control has been created and its
            ' main element exists.
            If Not Value Is Me.imageListValue Then
                Me.imageListValue = Value

                If Me.Created AndAlso Not Me.layout.UIElement Is Nothing Then
                    CType(Me.layout.UIElement, UIElement).DirtyChildElements(True)
                End If

                Me.NotifyPropChange(PropertyIds.ImageList)
            End If
        End Set
    End Property

    Protected Function ShouldSerializeImageList() As Boolean
        ' Written by the designer only when an image list is assigned.
        Return Not (Me.imageListValue Is Nothing)
    End Function

    <EditorBrowsable(EditorBrowsableState.Advanced)> _
    Public Sub ResetImageList()
        ' Goes through the property so the element refresh and change notification still happen.
        Me.ImageList = Nothing
    End Sub

#End Region

#Region "Display Layout"

    ''' <summary>
    ''' Returns the DisplayLayout object in the grid. The DisplayLayout property provides access
    ''' to UltraGridLayout object that contains appearances and other layout information for the grid.
    ''' </summary>
    ''' 
    <LocalizedCategory("LC_Layout"), _
    LocalizedDescription("LD_UltraGridBase_P_DisplayLayout"), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property DisplayLayout() As UltraGridLayout
        Get
            ' Returns the layout created in the constructor, or Nothing after Dispose.
            Return Me.layout
        End Get
    End Property

    Protected Function ShouldSerializeDisplayLayout() As Boolean
        ' Serialized when the layout reports non-default settings or has been told to force
        ' serialization.
        Return Me.layout.ShouldSerialize() OrElse Me.layout.ForceSerialization
    End Function

    Public Sub ResetDisplayLayout()
        ' Resets the existing layout in place rather than replacing it, so the subscriptions to
        ' that instance stay valid.
        Me.layout.Reset()
    End Sub

#End Region

#Region "IUIElementProvider & ITextProvider"

    Private Function IUIElementProvider_GetBorderStyle(ByVal element As UIElement) As UIElementBorderStyle Implements IUIElementProvider.GetBorderStyle
        ' The grid's own element draws a raised border on the sides returned by GetBorderSides.
        Return UIElementBorderStyle.Raised
    End Function

    Private Function IUIElementProvider_GetCursor(ByVal element As UIElement) As System.Windows.Forms.Cursor Implements IUIElementProvider.GetCursor
        ' Uses the cursor of the parent of the layout's main element.
        Return CType(Me.layout.UIElement, UIElement).Parent.Cursor
    End Function

    Private Function IUIElementProvider_GetBorderSides(ByVal element As UIElement) As System.Windows.Forms.Border3DSide Implements IUIElementProvider.GetBorderSides
        ' Returns all four sides; Border3DSide.All already covers them.
        Return System.Windows.Forms.Border3DSide.Left Or System.Windows.Forms.Border3DSide.Right Or _
                System.Windows.Forms.Border3DSide.Top Or System.Windows.Forms.Border3DSide.Bottom Or _
                Border3DSide.All
    End Function

    ''' <summary>
    ''' No appearance adjustments are made for the grid element.
    ''' </summary>
    Private Sub IUIElementProvider_InitElementAppearance(ByVal element As UIElement, ByRef appearance As Infragistics.Win.AppearanceData, ByRef requestedProps As Infragistics.Win.AppearancePropFlags) Implements IUIElementProvider.InitElementAppearance
    End Sub

    Private Function IUIElementTextProvider_GetText(ByVal element As DependentTextUIElement) As String Implements IUIElementTextProvider.GetText

        ' The grid element shows the control's Text, which is why OnTextChanged dirties the
        ' element.
        Return Me.Text
    End Function

    Private Function IUIElementTextProvider_IsMultiLine(ByVal element As DependentTextUIElement) As Boolean Implements IUIElementTextProvider.IsMultiLine
        ' Caption text is single-line and, through WrapText, not wrapped.
        Return False
    End Function

    Private Function IUIElementTextProvider_WrapText(ByVal element As DependentTextUIElement) As Boolean Implements IUIElementTextProvider.WrapText
        ' Calls through the interface so a derived class that re-implements IsMultiLine also
        ' changes wrapping.
        Return CType(Me, IUIElementTextProvider).IsMultiLine(element)
    End Function

    Private Sub IUIElementTextProvider_GetTextPadding(ByVal element As DependentTextUIElement, ByRef padding As System.Drawing.Size) Implements IUIElementTextProvider.GetTextPadding

        ' Two pixels of padding on each axis around the caption text.
        padding.Width = 2
        padding.Height = 2
    End Sub

    Private Function IUIElementTextProvider_IsVertical(ByVal element As DependentTextUIElement) As Boolean Implements IUIElementTextProvider.IsVertical

        Return False
    End Function

    Private Sub IUIElementTextProvider_AdjustTextDisplayRect(ByVal element As DependentTextUIElement, ByRef displayRect As System.Drawing.Rectangle) Implements IUIElementTextProvider.AdjustTextDisplayRect


    End Sub

    Private Function IUIElementTextProvider_HotkeyPrefix(ByVal element As DependentTextUIElement) As System.Drawing.Text.HotkeyPrefix Implements IUIElementTextProvider.HotkeyPrefix
        ' Ampersands in the caption are drawn literally rather than as mnemonic prefixes.
        Return System.Drawing.Text.HotkeyPrefix.None

    End Function

#End Region 'IUIElementProvider & ITextProvider

#Region "Rows"

    ''' <summary>
    ''' The Rows collection represents the top-level rows of the control. Each row in the
    ''' collection has a Cells Collection that is composed of all of the cells in that row.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Rows() As RowsCollection
        Get
            ' Top-level rows come from the display layout; after Dispose this returns Nothing.
            If Not Me.DisplayLayout Is Nothing Then
                Return Me.DisplayLayout.Rows
            Else
                Return Nothing
            End If
        End Get
    End Property

#End Region 'Rows

#Region "DataSource"

#Region "DataMember"

    ''' <summary>
    ''' Gets or sets the specific table in a DataSource for 
    ''' binding the control.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">DataMember is an indirect reference to the the tables or 
    ''' columns in a DataSource. Two rules of thumb govern its assignment:</p>
    ''' <ul>
    '''     <li>If the DataSource is capable of holding more than one table of data, as 
    '''     in the cases of data sets and data views, the DataMember names the table 
    '''     to be used.</li>
    '''     <li>If the DataSource holds a single table, or if it returns a collection of 
    '''     simple strings, you should leave the DataMember property blank.</li>
    ''' </ul>
    ''' </remarks>
    <DefaultValue(""), _
    LocalizedDescription("LD_UltraGridBase_P_DataMember"), _
    LocalizedCategory("LC_Data"), _
    Editor("System.Windows.Forms.Design.DataMemberListEditor, System.Design", "System.Drawing.Design.UITypeEditor, System.Drawing"), _
    RefreshProperties(RefreshProperties.All)> _
    Public Property DataMember() As String
        Get
            Return Me.dataMemberValue
        End Get
        Set(ByVal Value As String)
            ' The comparison is an ordinal String.Equals, so a change of letter case counts as a
            ' new member; when the field is Nothing, as after SetDataBinding with Nothing, any
            ' assignment goes through.
            If Not (Me.dataMemberValue Is Nothing) AndAlso Me.dataMemberValue.Equals(Value) Then
                Return
            End If

            ' Nothing is stored as an empty string, which matches the DefaultValue attribute.
            Me.dataMemberValue = If(Value Is Nothing, String.Empty, Value)

            ' Reset the flag so we know when the layout is
            ' first initialized for the new binding.
            '
            Me.ResetInitializeLayoutFiredFlag()
            Me.Set_ListManager(Me.dataSourceValue, Me.dataMemberValue)

            ' The change notification is raised after the rebind, so listeners see the new binding
            ' already in place.
            Me.NotifyPropChange(PropertyIds.DataMember)
        End Set
    End Property

#End Region 'DataMember

#Region "DataBind"

    ''' <summary>
    ''' Rebinds to the current data source and member even when neither has changed, which the
    ''' property setters would skip; no property-change notification is raised.
    ''' </summary>
    Public Sub DataBind()

        ' Reset the flag so we know when the layout is
        ' first initialized for the new binding.
        '
        Me.ResetInitializeLayoutFiredFlag()

        Me.Set_ListManager(Me.dataSourceValue, Me.dataMemberValue)
    End Sub

#End Region 'DataBind

#Region "DataSource_Disposed"

    Private Sub DataSource_Disposed(ByVal sender As Object, ByVal e As EventArgs)
        ' Clears the member before the source; each setter rebinds, so the second pass ends with
        ' no binding manager, and the DataSource setter also removes this Disposed handler.
        Me.DataMember = Nothing
        Me.DataSource = Nothing
    End Sub

#End Region 'DataSource_Disposed

#Region "DataSource"

    ''' <summary>
    ''' Represents the source of data (which may be a data table, view, array list 
    ''' or some other data store that implements the IList, IBindingList, or 
    ''' ICurrency interface) from which the control will display its contents.
    ''' </summary>
    <RefreshProperties(RefreshProperties.All), _
    LocalizedDescription("LD_UltraGridBase_P_DataSource"), _
    DefaultValue(CStr(Nothing)), _
    LocalizedCategory("LC_Data"), _
    TypeConverter("System.Windows.Forms.Design.DataSourceConverter, System.Design")> _
    Public Property DataSource() As Object
        Get
            Return Me.dataSourceValue
        End Get
        Set(ByVal Value As Object)

            ' Uses the stored object's Equals, so an object equal to the current one is ignored;
            ' when the field is Nothing the check is skipped and even a Nothing assignment
            ' rebinds.
            If Not (Me.dataSourceValue Is Nothing) AndAlso Me.dataSourceValue.Equals(Value) Then
                Return
            End If

            ' Moves the Disposed subscription from the old component to the new one, so disposing
            ' the bound component clears the grid's binding through DataSource_Disposed.
            If Not Me.dataSourceValue Is Nothing AndAlso TypeOf (Me.dataSourceValue) Is System.ComponentModel.IComponent Then
                RemoveHandler CType(Me.dataSourceValue, System.ComponentModel.IComponent).Disposed, AddressOf Me.DataSource_Disposed
            End If

            Me.dataSourceValue = Value

            If TypeOf (Me.dataSourceValue) Is System.ComponentModel.IComponent Then
                AddHandler CType(Me.dataSourceValue, System.ComponentModel.IComponent).Disposed, AddressOf Me.DataSource_Disposed
            End If

            ' Reset the flag so we know when the layout is
            ' first initialized for the new binding.
            '
            Me.ResetInitializeLayoutFiredFlag()
            Me.Set_ListManager(Me.dataSourceValue, Me.dataMemberValue)

            Me.NotifyPropChange(PropertyIds.DataSource)
        End Set
    End Property

#End Region 'DataSource

#Region "SetDataBinding"

    ' Binds the grid to the specified data source and data member.
    Public Sub SetDataBinding(ByVal dataSource As Object, ByVal dataMember As String)

        ' Sets both values with one rebind instead of two. Because the fields are written
        ' directly, the Disposed subscription of a component source is not moved, a Nothing member
        ' stays Nothing, and no property-change notifications are raised.
        Me.dataSourceValue = dataSource
        Me.dataMemberValue = dataMember

        Me.ResetInitializeLayoutFiredFlag()
        Me.Set_ListManager(Me.dataSourceValue, Me.dataMemberValue)
    End Sub

#End Region 'SetDataBinding

#Region "InSet_ListManager"

    ''' <summary>
    ''' Lets other types in the assembly tell whether a rebind is in progress.
    ''' </summary>
    Friend ReadOnly Property InternalInSet_ListManager() As Boolean
        Get
            Return Me.inSet_ListManager
        End Get
    End Property

#End Region

#Region "Set_ListManager"

    ' Unhooks the ListChanged event of the list of the binding manager.
    '
    Private Sub UnhookFromBindingManager(ByVal bindingManager As System.Windows.Forms.BindingManagerBase)
        ' Only a CurrencyManager over an IBindingList has a ListChanged subscription to remove; a
        ' PropertyManager or Nothing is ignored.
        Dim currency As CurrencyManager = TryCast(bindingManager, CurrencyManager)

        If Not currency Is Nothing AndAlso TypeOf (currency.List) Is IBindingList Then

            Dim bindingList As IBindingList = CType(currency.List, IBindingList)

            If Not bindingList Is Nothing Then
                RemoveHandler bindingList.ListChanged, AddressOf BindingListChanged
            End If

        End If
    End Sub

    ''' <summary>
    ''' Central rebinding routine. Outside initialization and re-entry, it commits pending edits on
    ''' the old manager, unhooks it, asks the BindingContext for the manager of the current
    ''' DataSource and DataMember, hooks the new list's ListChanged event, and then makes the layout
    ''' rebuild its bands, elements, column lists and column scroll metrics before letting derived
    ''' controls react.
    ''' </summary>
    Private Sub Set_ListManager(ByVal newDataSource As Object, ByVal newDataMember As String)

        ' if we are initializing or if we are already in this method
        ' then bail out
        '
        If Me.Initializing OrElse Me.inSet_ListManager Then
            ' Returning here leaves the values stored; EndInit or a later VerifyDataSourceAttached
            ' attaches them.
            Return
        End If

        Me.inSet_ListManager = True

        ' Edits are committed while the old manager is still in place so the commit targets the
        ' list being left.
        Try

            'update the list manager before we unhook
            ' from the old one
            Me.UpdateListManager()

            ' Unhook from the old binding manager before obtaining a new one.
            '
            Me.UnhookFromBindingManager(Me.bindingManagerValue)

            'now get the currency manager
            If Not Me.DataSource Is Nothing AndAlso Not Me.BindingContext Is Nothing Then
                ' The BindingContext hands out one manager per data source and member pair, so
                ' controls bound to the same pair share currency.
                Me.bindingManagerValue = Me.BindingContext(Me.DataSource, Me.DataMember)
            Else
                Me.bindingManagerValue = Nothing
            End If

            ' Hook into the list changed event of the new binding manager.
            '
            Dim currency As CurrencyManager = TryCast(Me.bindingManagerValue, CurrencyManager)

            ' ListChanged is hooked only for a CurrencyManager over an IBindingList; other
            ' managers give no change notifications here.
            If Not currency Is Nothing AndAlso TypeOf (currency.List) Is IBindingList Then

                Dim bindingList As IBindingList = CType(currency.List, IBindingList)

                If Not bindingList Is Nothing Then
                    AddHandler bindingList.ListChanged, AddressOf BindingListChanged

                End If
            End If


            ' if we are not attached to a real layout then
            ' we are done
            If Me.DisplayLayout Is Nothing Then
                ' Returning inside the Try still runs the Finally block, so the guard is released.
                Return
            End If

            ' notify the layout object of the new
            ' CurrencyManager.
            Me.DisplayLayout.ListManagerUpdated()

            ' dirty the child elements so bands and columns get recreated.
            '
            CType(Me.layout.UIElement, UIElement).DirtyChildElements()

            ' Marks the synchronized column lists for rebuilding after the band structure may have
            ' changed.
            Me.layout.SynchronizedColListsDirty = True

            ' Dirty the col scroll region metrics and initialize them again
            Me.DisplayLayout.ColScrollRegions.DirtyMetrics()
            ' Metrics are dirtied first and then recalculated so the column scroll regions match
            ' the new columns.
            Me.DisplayLayout.ColScrollRegions.InitializeMetrics()

            ' Allow derived classes to react
            Me.OnListManagerSet()
        Finally
            Me.inSet_ListManager = False
        End Try

    End Sub

    ''' <summary>
    ''' Runs inside Set_ListManager's guard, so a rebind requested from an override is ignored.
    ''' </summary>
    Protected Overridable Sub OnListManagerSet()
        ' Allow derived classes to implement code when the list
        ' manager is set
        '
    End Sub


    ''' <summary>
    ''' Leaves edit mode on the active cell and ends the current edit on the old binding manager; a
    ''' failure in either is swallowed so the rebind still proceeds.
    ''' </summary>
    Private Sub UpdateListManager()
        ' Exit edit mode and end the current edit on the binding manager.
        ' Wrapped in a try-catch since either could throw an exception.
        '
        Try

            Dim activeCell As UltraGridCell = If(Not Me.DisplayLayout Is Nothing, Me.DisplayLayout.ActiveCell, Nothing)
            If Not activeCell Is Nothing AndAlso activeCell.IsInEditMode Then
                activeCell.ExitEditMode(False, True)
            End If

            If Not Me.bindingManagerValue Is Nothing Then
                Me.bindingManagerValue.EndCurrentEdit()
            End If


        Catch
        End Try

    End Sub

#End Region

#End Region 'DataSource

#Region "GetSizeOfImages"

    ''' <summary>
    ''' Returns the image list's image size, or an empty 0 by 0 size when no image list is set.
    ''' </summary>
    Friend Function GetSizeOfImages() As System.Drawing.Size
        If Not Me.ImageList Is Nothing Then
            Return Me.ImageList.ImageSize
        Else
            Dim sizeEmpty As System.Drawing.Size = New System.Drawing.Size(0, 0)
            Return sizeEmpty
        End If

    End Function

#End Region 'GetSizeOfImages

#Region "GetFirstLastRow/Band/Col etc..."

    ''' <summary>
    ''' Returns the first or last top-level row, or Nothing when there are none; with three rows,
    ''' first gives index 0 and last index 2.
    ''' </summary>
    Friend Function GetFirstLastRowHelper(ByVal first As Boolean) As UltraGridRow
        If Me.Rows.Count = 0 Then
            Return Nothing
        End If

        If first Then
            Return Me.Rows(0)
        Else
            Return Me.Rows(Me.Rows.Count - 1)
        End If
    End Function

    ''' <summary>
    ''' Supports ChildRow.First and ChildRow.Last; any other value throws ArgumentException.
    ''' </summary>
    Public Overloads Function [GetRow](ByVal child As ChildRow) As UltraGridRow
        Dim row As UltraGridRow

        Select Case child
            Case ChildRow.First
                row = GetFirstLastRowHelper(True)
            Case ChildRow.Last
                row = GetFirstLastRowHelper(False)
            Case Else
                Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_294"))
        End Select

        Return row
    End Function

#End Region 'GetFirstLastRow/Band/Col etc...

#Region "ClearActiveRow"

    ''' <summary>
    ''' The base clears the parked row, which also stops the timer unless synchronization is
    ''' suspended, then drops the active row without calling any hooks; derived controls can extend
    ''' it.
    ''' </summary>
    Protected Friend Overridable Sub ClearActiveRow()

        Me.TempActiveRow = Nothing
        Me.currentActiveRow = Nothing
    End Sub

#End Region

#Region "GetActiveColScrollRegion"

    ''' <summary>
    ''' Unlike the ActiveColScrollRegion getter, this returns the cached region without checking
    ''' whether it is disposed, and a cold lookup picks the collection's DefaultActiveRegion rather
    ''' than its first visible region. With a cached region, initializeMetrics still makes the
    ''' layout initialize region metrics. Nothing is returned when there is no layout, no collection
    ''' or an empty collection, and a found region is cached for later calls.
    ''' </summary>
    Public Function GetActiveColScrollRegion(ByVal initializeMetrics As Boolean) As ColScrollRegion

        If Not Me.activeColScrollRegionValue Is Nothing Then

            If initializeMetrics Then
                Me.layout.GetColScrollRegions(initializeMetrics)
            End If

            Return Me.activeColScrollRegionValue
        End If

        ' before we do anything ensure the display layout is still valid
        '
        If Me.layout Is Nothing Then
            Return Nothing
        End If

        Dim colScrollRegions As ColScrollRegionsCollection = _
            Me.layout.GetColScrollRegions(initializeMetrics)

        If colScrollRegions Is Nothing Then
            Return Nothing
        End If


        ' Even though the collection may be valid, we may not have any
        ' scroll regions, so check the count before proceeding.
        if colScrollRegions.Count < 1 then
            return Nothing
        end if
        '----------------------------------------------------------------------------
        Me.activeColScrollRegionValue = colScrollRegions.DefaultActiveRegion
        Return Me.activeColScrollRegionValue
    End Function

#End Region

#Region "Friend DesignMode"

    ''' <summary>
    ''' Widens the protected DesignMode of the base to Friend access for other types in the
    ''' assembly.
    ''' </summary>
    Friend Shadows ReadOnly Property DesignMode() As Boolean
        Get
            Return MyBase.DesignMode
        End Get
    End Property

#End Region


#Region "OnKeyDown Forwarded Members"

    ''' <summary>
    ''' Handles keys forwarded from elsewhere in the assembly, giving Tab and Shift+Tab special
    ''' treatment. On an UltraGrid whose TabNavigation is NextControlOnLastCell, Tab leaves the grid
    ''' from the last visible cell and Shift+Tab from the first; with TabNavigation NextControl, or
    ''' on an UltraCombo, both keys leave at once. Leaving exits edit mode and moves focus to the
    ''' next or previous control, and any other key reaches the base OnKeyDown. For example, Tab on
    ''' a middle cell with NextControlOnLastCell goes to the base handler.
    ''' </summary>
    Friend Sub OnKeyDownForwarded(ByVal e As KeyEventArgs)

        Dim bForwardToContainer As Boolean = False

        If DisplayLayout Is Nothing Then
            MyBase.OnKeyDown(e)
            Return
        End If

        ' -----------------------------------------------------------------------------------
        If Keys.Tab = e.KeyData OrElse (Keys.Tab Or Keys.Shift) = e.KeyData Then
            If TypeOf Me Is UltraGrid AndAlso _
                TabNavigation.NextControlOnLastCell = DisplayLayout.TabNavigation Then

                ' e.Modifiers separates Shift+Tab from Tab; the outer test already excludes other
                ' modifier combinations.
                If Keys.Shift = e.Modifiers Then

                    bForwardToContainer = CType(Me, UltraGrid).IsActiveCellFirstVisibleCell()
                Else
                    bForwardToContainer = CType(Me, UltraGrid).IsActiveCellLastVisibleCell()
                End If

            End If

        End If

        ' Shift the focus out of the grid when the tab key is pressed.
        '
        If bForwardToContainer OrElse _
        ((System.Windows.Forms.Keys.Tab = e.KeyData OrElse _
            ((System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.Tab) = e.KeyData) _
                )) AndAlso _
            (TabNavigation.NextControl = Me.DisplayLayout.TabNavigation OrElse TypeOf (Me) Is UltraCombo) Then

            If Not Me.DisplayLayout.ActiveCell Is Nothing Then
                Me.DisplayLayout.ActiveCell.ExitEditMode()
            End If

            Try
                ' Walks up the parents to the nearest UserControl; leftControl ends as Nothing
                ' when there is none.
                Dim leftControl As Control = Me.Parent
                ' Look for the containing user control.
                While Not leftControl Is Nothing AndAlso Not TypeOf (leftControl) Is UserControl
                    leftControl = leftControl.Parent
                End While
                ' If we're inside a user control, let the combo process the tab key itself.
                If Keys.Tab = e.KeyData OrElse (Keys.Tab Or Keys.Shift) = e.KeyData Then
                    ' Inside a UserControl the combo takes focus itself and lets ProcessDialogKey
                    ' handle the key, instead of calling SetFocusToNextControl.
                    If TypeOf Me Is UltraCombo AndAlso TypeOf leftControl Is UserControl Then

                        Dim combo As UltraCombo = DirectCast(Me, UltraCombo)

                        ' The flag is saved and set around Focus so focusing here does not pass
                        ' focus on to the combo's text box, and the Finally block restores it even
                        ' if Focus throws.
                        Dim dontGiveFocusToTextBox As Boolean = combo.dontGiveFocusToTextBox
                        combo.dontGiveFocusToTextBox = True
                        Try
                            combo.Focus()
                        Finally
                            combo.dontGiveFocusToTextBox = dontGiveFocusToTextBox
                        End Try

                        ' process the shift-tab (or tab) key now that we have focus
                        Me.ProcessDialogKey(e.KeyData)

                        Me.OnSelectingNextControl()
                        Return

                    End If
                End If

                ' Derived controls get OnSelectingNextControl before focus moves; Not e.Shift
                ' makes Tab move forward and Shift+Tab backward.
                Me.OnSelectingNextControl()

                ' Shift the focus to the next control in the
                ' parent of the grid.
                Me.SetFocusToNextControl(Not e.Shift)


            Catch
            End Try

            ' Errors while moving focus are ignored, and in this branch the key is not passed to
            ' the base handler.
            Return
        End If

        ' -----------------------------------------------------------------------------------

        MyBase.OnKeyDown(e)

    End Sub

    ''' <summary>
    ''' Key press and key up go straight to the base handlers so the control's own KeyPress and
    ''' KeyUp events are raised.
    ''' </summary>
    Friend Sub OnKeyPressForwarded(ByVal e As KeyPressEventArgs)

        MyBase.OnKeyPress(e)
    End Sub

    Friend Sub OnKeyUpForwarded(ByVal e As KeyEventArgs)

        MyBase.OnKeyUp(e)
    End Sub

#End Region 'OnKeyDown Forwarded Members

#Region "OnMouseWheel"

    ''' <summary>
    ''' Routes a wheel turn to the first target that applies: an open value list on the active cell,
    ''' an open swap or filter drop-down of an UltraGrid, the row scroll region under the pointer,
    ''' and finally the active row scroll region. The base OnMouseWheel runs in the Finally block,
    ''' so it is raised on every path, including the early returns.
    ''' </summary>
    Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
        Try
            ' Get the mouse point on the grid.
            ' 
            ' ----------------------------------------
            Dim controlForGridDisplay As Control = Me.ControlForGridDisplay
            Dim mousePoint As Point = New Point(e.X, e.Y)
            ' When the grid is drawn on another control, the point is converted through screen
            ' coordinates into that control's client space, so hit-testing matches what is
            ' displayed.
            If Not Object.ReferenceEquals(controlForGridDisplay, Me) AndAlso Not controlForGridDisplay Is Nothing AndAlso Not controlForGridDisplay.IsDisposed AndAlso Not IsDisposed Then

                mousePoint = Me.PointToScreen(mousePoint)
                mousePoint = controlForGridDisplay.PointToClient(mousePoint)
            End If
            ' ----------------------------------------

            Dim element As UIElement = CType(DisplayLayout.UIElement, UIElement).ElementFromPoint(mousePoint)

            ' if the active cell's value list is dropped down then scroll it instead
            ' of this grid.
            '
            Dim activeCell As UltraGridCell = DisplayLayout.ActiveCell
            Dim valueList As Infragistics.Win.IValueList = If(Not activeCell Is Nothing, activeCell.ValueListResolved, Nothing)

            If Not valueList Is Nothing Then

                ' An open list consumes the wheel even when it cannot be scrolled; only an
                ' UltraDropDownBase with a visible, enabled scroll bar is moved, one line per
                ' wheel event, downwards for a negative Delta.
                If valueList.IsDroppedDown Then
                    ' Scroll the drop down if it's an UltraDropDownBase.
                    '
                    Dim dropDown As Infragistics.Win.UltraWinGrid.UltraDropDownBase = TryCast(valueList, UltraDropDownBase)
                    If Not dropDown Is Nothing AndAlso dropDown.ActiveRowScrollRegion.ScrollBarInfo.Visible AndAlso dropDown.ActiveRowScrollRegion.ScrollBarInfo.EnabledResolved Then

                        If e.Delta < 0 Then
                            dropDown.ActiveRowScrollRegion.Scroll(RowScrollAction.LineDown)
                        Else
                            dropDown.ActiveRowScrollRegion.Scroll(RowScrollAction.LineUp)
                        End If
                    End If

                    Return
                End If

            End If

            ' Swap and filter drop-downs are checked next and take the whole event through their
            ' own ProcessOnMouseWheel.
            If TypeOf DisplayLayout.Grid Is UltraGrid Then

                Dim grid As UltraGrid = TryCast(DisplayLayout.Grid, UltraGrid)


                If grid.HasSwapDropDown AndAlso CType(grid.SwapDropDown, IValueList).IsDroppedDown Then
                    grid.SwapDropDown.ProcessOnMouseWheel(e)
                    Return
                End If

                If grid.HasFilterDropDown AndAlso CType(grid.FilterDropDown, IValueList).IsDroppedDown Then
                    grid.FilterDropDown.ProcessOnMouseWheel(e)
                    Return
                End If

            End If

            Dim activeRowScrollRegion As RowScrollRegion = Nothing

            If Not element Is Nothing Then
                ' The region under the pointer wins over the active region, so with split row
                ' regions the wheel scrolls the one the mouse is over.
                activeRowScrollRegion = TryCast(element.GetContext(GetType(RowScrollRegion)), RowScrollRegion)
            End If

            If activeRowScrollRegion Is Nothing Then
                activeRowScrollRegion = Me.ActiveRowScrollRegion
            End If

            ' With no region at all, only the base handler runs.
            If activeRowScrollRegion Is Nothing Then

                Return
            End If

            ' Scrolls by the system's wheel line setting, at least one line: with a setting of 3
            ' and a negative Delta, LineDown runs three times, and a zero or negative setting
            ' scrolls a single line. A Delta of zero or more scrolls up.
            If activeRowScrollRegion.ScrollBarInfo.Visible AndAlso activeRowScrollRegion.ScrollBarInfo.EnabledResolved Then
                ' Scroll with mouse wheel based on the MouseWheelScrollLines system settings.
                '
                Dim scrollAmount As Integer = Math.Max(1, SystemInformation.MouseWheelScrollLines)
                ' The flag is raised only for multi-line scrolls and restored to its earlier value
                ' in the Finally block, so an exception in Scroll does not leave it changed.
                Dim oldDontUpdateInOnScroll As Boolean = activeRowScrollRegion.dontUpdateInOnScroll
                If scrollAmount > 1 Then
                    activeRowScrollRegion.dontUpdateInOnScroll = True
                End If

                Try
                    Dim i As Integer = 0
                    While i < scrollAmount
                        If e.Delta < 0 Then
                            activeRowScrollRegion.Scroll(RowScrollAction.LineDown)
                        Else
                            activeRowScrollRegion.Scroll(RowScrollAction.LineUp)
                        End If
                        i += 1
                    End While
                Finally
                    activeRowScrollRegion.dontUpdateInOnScroll = oldDontUpdateInOnScroll
                End Try

            End If

        Finally
            MyBase.OnMouseWheel(e)
        End Try
    End Sub

#End Region 'OnMouseWheel

#Region "OnTextChanged"

    Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
        ' Dirty the grid element so the text of the grid element is 
        ' read again.
        '
        Me.DisplayLayout.DirtyGridElement()

        MyBase.OnTextChanged(e)
    End Sub

#End Region 'OnTextChanged

#Region "IsPointDesignTimeActive"

    ''' <summary>
    ''' Tells the designer which points take mouse input at design time: headers and their contents,
    ''' column and row split boxes and splitter bars, their intersection, expansion indicators,
    ''' group-by buttons and their contents, group-by row expansion indicators and swap buttons.
    ''' Ancestor checks are used where the hit element can be a child, such as text inside a header.
    ''' Any other point is left to the base class.
    ''' </summary>
    Protected Overrides Function IsPointDesignTimeActive(ByVal pt As Point) As Boolean
        Dim element As UIElement = CType(Me.DisplayLayout.UIElement, UIElement).ElementFromPoint(pt)

        If Not element Is Nothing Then
            If Not element.GetAncestor(GetType(BandHeadersUIElement)) Is Nothing OrElse Not element.GetAncestor(GetType(HeaderUIElement)) Is Nothing OrElse TypeOf element Is ColSplitBoxUIElement OrElse TypeOf element Is ColSplitterBarUIElement OrElse TypeOf element Is ExpansionIndicatorUIElement OrElse Not element.GetAncestor(GetType(GroupByButtonUIElement)) Is Nothing OrElse TypeOf element Is GroupByRowExpansionIndicatorUIElement OrElse TypeOf element Is RowSplitBoxUIElement OrElse TypeOf element Is RowSplitterBarUIElement OrElse TypeOf element Is SplitterIntersectionUIElement OrElse TypeOf element Is SwapButtonUIElement Then

                Return True
            End If
        End If

        Return MyBase.IsPointDesignTimeActive(pt)
    End Function

#End Region 'IsPointDesignTimeActive

#Region "DesignerHost"

    Friend ReadOnly Property DesignerHost() As IDesignerHost

        Get

            ' Nothing when the control is not sited in a designer.
            Return TryCast(Me.GetService(GetType(IDesignerHost)), IDesignerHost)

        End Get

    End Property

#End Region 'DesignerHost

#Region "IsInputChar"

    ''' <summary>
    ''' Every other character counts as input, so the grid receives it rather than having it offered
    ''' as a mnemonic.
    ''' </summary>
    Protected Overrides Function IsInputChar(ByVal charCode As Char) As Boolean

        ' Don't treat characters typed with the Alt key as input so that
        ' menu shortcut keys are processed.
        ' 
        If (Control.ModifierKeys And Keys.Alt) = Keys.Alt Then
            Return False
        End If

        Return True

    End Function


#End Region 'IsInputChar

#Region "OnEnabledChanged"

    Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
        ' The base runs first, then the grid element is dirtied; the layout test covers calls
        ' after Dispose.
        MyBase.OnEnabledChanged(e)

        ' Dirty the grid element so the colors get updated
        If Not Me.layout Is Nothing Then
            Me.layout.DirtyGridElement()
        End If

    End Sub

#End Region 'OnEnabledChanged

#Region "Init Notifications"

    ''' <summary>
    ''' Hook for derived controls, called at the end of BeginInit after the layout reset.
    ''' </summary>
    Protected Overridable Sub OnBeginInit()
        ' Provide a mechanism for sub-classes to respond to this event
    End Sub

    ''' <summary>
    ''' Hook for derived controls, called last in EndInit, after loaded bands are copied and the
    ''' data source is verified.
    ''' </summary>
    Protected Overridable Sub OnEndInit()
        ' Provide a mechanism for sub-classes to respond to this event
    End Sub

#End Region

#Region "IDesignInfo interface"

    Private Function IDesignInfo_GetCellAreaGridBagLayoutManager(ByVal band As UltraGridBand) As GridBagLayoutManager Implements Infragistics.Win.UltraWinGrid.Design.IGridDesignInfo.GetCellAreaGridBagLayoutManager
        ' Returns Nothing when the band's row layout manager is not a GridBagLayoutManager; the
        ' header and summary variants below behave the same way.
        Return TryCast(band.RowLayoutManager, GridBagLayoutManager)
    End Function

    Private Function IDesignInfo_GetHeaderAreaGridBagLayoutManager(ByVal band As UltraGridBand) As GridBagLayoutManager Implements Infragistics.Win.UltraWinGrid.Design.IGridDesignInfo.GetHeaderAreaGridBagLayoutManager
        Return TryCast(band.HeaderLayoutManager, GridBagLayoutManager)
    End Function

    Private Function IDesignInfo_GetSummaryAreaGridBagLayoutManager(ByVal band As UltraGridBand) As GridBagLayoutManager Implements Infragistics.Win.UltraWinGrid.Design.IGridDesignInfo.GetSummaryAreaGridBagLayoutManager
        Return TryCast(band.SummaryLayoutManager, GridBagLayoutManager)
    End Function

    Private Sub IDesignInfo_EnsureColScrollRegionMetricsInitialized() Implements Infragistics.Win.UltraWinGrid.Design.IGridDesignInfo.EnsureColScrollRegionMetricsInitialized
        ' Initializes metrics only for regions that already exist, so a design-time query does not
        ' allocate the collection.
        If Not Me.layout Is Nothing AndAlso Not Me.layout.Disposed AndAlso Me.layout.ColScrollRegionsAllocated Then
            Me.layout.ColScrollRegions.InitializeMetrics()
        End If
    End Sub

#End Region

#Region "ICodeDomSerializable Members"

    ''' <summary>
    ''' Lets other code tell whether the designer is currently generating code for this control.
    ''' </summary>
    Friend ReadOnly Property IsSerializing() As Boolean
        Get
            Return Me.isSerializingValue
        End Get
    End Property

    Private Sub ICodeDomSerializable_BeforeSerialize(ByVal serializationInfo As CodeDomSerializationInfo) Implements ICodeDomSerializable.BeforeSerialize
        Me.isSerializingValue = True
    End Sub

    Private Sub ICodeDomSerializable_AfterSerialize(ByVal serializationInfo As CodeDomSerializationInfo) Implements ICodeDomSerializable.AfterSerialize
        Me.isSerializingValue = False
    End Sub

    ''' <summary>
    ''' No work is done after deserialization here; EndInit performs the post-load steps.
    ''' </summary>
    Private Sub ICodeDomSerializable_AfterDeserialize(ByVal manager As System.ComponentModel.Design.Serialization.IDesignerSerializationManager) Implements ICodeDomSerializable.AfterDeserialize
    End Sub

#End Region 'ICodeDomSerializable Members 

#Region "SuspendRowSynchronization/ResumeRowSynchronization"

    ''' <summary>
    ''' Call to prevent the <see cref="ActiveRow"/> from being synchronized 
    ''' with other rows, such as sibling rows.
    ''' </summary>
    ''' <seealso cref="ResumeRowSynchronization"/>
    ''' <seealso cref="ActiveRow"/>
    <EditorBrowsable(EditorBrowsableState.Advanced)> _
    Public Sub SuspendRowSynchronization()
        ' Sets a plain flag rather than a counter, so one ResumeRowSynchronization ends any number
        ' of Suspend calls.
        Me.rowSynchronizationSuspendedValue = True
    End Sub

    ''' <summary>
    ''' Call to end the<see cref="SuspendRowSynchronization"/> state.
    ''' </summary>
    ''' <seealso cref="SuspendRowSynchronization"/>
    ''' <seealso cref="ActiveRow"/>
    <EditorBrowsable(EditorBrowsableState.Advanced)> _
    Public Sub ResumeRowSynchronization()
        ' Resuming does not start the timer, so a row parked while suspended waits for a tick
        ' already pending or for the next change of TempActiveRow.
        Me.rowSynchronizationSuspendedValue = False
    End Sub

    Friend ReadOnly Property RowSynchronizationSuspended() As Boolean
        Get
            Return Me.rowSynchronizationSuspendedValue
        End Get
    End Property

#End Region ' SuspendRowSynchronization/ResumeRowSynchronization

#Region "Filter Row"

    ''' <summary>
    ''' Invoked when the data in a cell is required for filtering.
    ''' </summary>
    <LocalizedDescription("LD_UltraGrid_E_FilterRow")> _
    Public Custom Event FilterRow As FilterRowEventHandler
        AddHandler(ByVal value As FilterRowEventHandler)
            ' Handlers live in the control's Events list under the shared key, so instances
            ' without subscribers store nothing for this event.
            Me.Events.AddHandler(EVENT_FILTERROW, value)
        End AddHandler
        RemoveHandler(ByVal value As FilterRowEventHandler)
            Me.Events.RemoveHandler(EVENT_FILTERROW, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As FilterRowEventArgs)
            ' Reads the combined delegate for the key; with no subscribers, raising the event does
            ' nothing.
            Dim handler As FilterRowEventHandler = CType(Me.Events(EVENT_FILTERROW), FilterRowEventHandler)
            If Not handler Is Nothing Then
                handler.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Overridable so derived controls can act before or instead of raising FilterRow.
    ''' </summary>
    Protected Overridable Sub OnFilterRow(ByVal e As FilterRowEventArgs)
        RaiseEvent FilterRow(Me, e)
    End Sub

    Friend Overridable Sub FireFilterRow(ByVal e As FilterRowEventArgs)
        ' Internal entry point that routes through the overridable OnFilterRow.
        OnFilterRow(e)
    End Sub

#End Region ' Filter Row

#Region "DesignerChangeNotificationsDisabled"

    ''' <summary>
    ''' Returns true when designer change notifications are disabled.
    ''' </summary>
    ''' <remarks>
    ''' <para class="note">This property is for internal use only and is subject to change in future releases of the product. </para>
    ''' </remarks>
    Friend Shadows Property DesignerChangeNotificationsDisabled() As Boolean
        Get
            ' Shadows the base property, passing both get and set through, so other types in the
            ' assembly can use it.
            Return MyBase.DesignerChangeNotificationsDisabled
        End Get
        Set(ByVal value As Boolean)
            MyBase.DesignerChangeNotificationsDisabled = value
        End Set
    End Property

#End Region ' DesignerChangeNotificationsDisabled

#Region "Accessibility"

    Protected Overloads Overrides Function CreateAccessibilityInstance() As AccessibleObject
        ' The control's own accessible object comes from the object-based overload, which maps the
        ' control itself to UltraGridBaseAccessibleObject.
        Return Me.CreateAccessibilityInstance(CObj(Me))
    End Function

    ''' <summary>
    ''' Builds the accessible object for a grid part by its runtime type; the tests run in order and
    ''' the first match wins. Cells, rows, region intersections and several grid elements get new
    ''' wrapper objects, header accessible objects passed in are unwrapped, and the control itself
    ''' gets the root object. Anything unmatched yields Nothing, leaving derived overrides to handle
    ''' other types.
    ''' </summary>
    Protected Friend Overloads Overridable Function CreateAccessibilityInstance(ByVal relatedObject As Object) As AccessibleObject

        Dim AccessibleObject As AccessibleObject = Nothing

        If TypeOf relatedObject Is UltraGridCell Then
            AccessibleObject = New UltraGridCell.CellAccessibleObject(TryCast(relatedObject, UltraGridCell)).AccessibleObject

        ElseIf TypeOf relatedObject Is UltraGridRow Then
            AccessibleObject = New UltraGridRow.RowAccessibleObject(TryCast(relatedObject, UltraGridRow)).AccessibleObject


        ElseIf TypeOf relatedObject Is RowColRegionIntersectionUIElement Then
            AccessibleObject = DirectCast(New RowColRegionIntersectionUIElement.RowColRegionAccessibleObject(TryCast(relatedObject, RowColRegionIntersectionUIElement)), AccessibleObjectWrapper).AccessibleObject

        ElseIf TypeOf relatedObject Is ColumnHeader.ColumnHeaderAccessibleObject Then
            AccessibleObject = TryCast(relatedObject, ColumnHeader.ColumnHeaderAccessibleObject).AccessibleObject


        ElseIf TypeOf relatedObject Is GroupHeader.GroupHeaderAccessibleObject Then
            AccessibleObject = TryCast(relatedObject, GroupHeader.GroupHeaderAccessibleObject).AccessibleObject


        ElseIf TypeOf relatedObject Is BandHeader.BandHeaderAccessibleObject Then
            AccessibleObject = TryCast(relatedObject, BandHeader.BandHeaderAccessibleObject).AccessibleObject


        ElseIf TypeOf relatedObject Is HeadersCollection.HeadersAccessibleObject Then
            AccessibleObject = TryCast(relatedObject, HeadersCollection.HeadersAccessibleObject).AccessibleObject

            ' the grid itself
        ElseIf relatedObject Is Me Then
            AccessibleObject = New UltraGridBaseAccessibleObject(Me)


            ' grid elements
        ElseIf TypeOf relatedObject Is CaptionAreaUIElement Then
            AccessibleObject = DirectCast(New CaptionAreaUIElement.CaptionAreaAccessibleObject(TryCast(relatedObject, CaptionAreaUIElement)), AccessibleObjectWrapper).AccessibleObject


        ElseIf TypeOf relatedObject Is DataAreaUIElement Then
            AccessibleObject = DirectCast(New DataAreaUIElement.DataAreaAccessibleObject(TryCast(relatedObject, DataAreaUIElement)), AccessibleObjectWrapper).AccessibleObject


        ElseIf TypeOf relatedObject Is AddNewRowButtonUIElement Then
            AccessibleObject = DirectCast(New AddNewRowButtonUIElement.AddNewButtonAccessibleObject(TryCast(relatedObject, AddNewRowButtonUIElement)), AccessibleObjectWrapper).AccessibleObject

        ElseIf TypeOf relatedObject Is AddNewBoxUIElement Then
            ' The add-new box has no dedicated wrapper, so a generic element object with the
            ' Grouping role and a localized name is used; the group-by box below is handled the
            ' same way.
            AccessibleObject = DirectCast(New UIElementAccessibleObject(TryCast(relatedObject, UIElement), System.Windows.Forms.AccessibleRole.Grouping, Infragistics.Shared.SR.GetString("AccessibleName_AddNewBoxArea")), AccessibleObjectWrapper).AccessibleObject


        ElseIf TypeOf relatedObject Is GroupByButtonUIElement Then
            AccessibleObject = DirectCast(New GroupByButtonUIElement.GroupByButtonAccessibleObject(TryCast(relatedObject, GroupByButtonUIElement)), AccessibleObjectWrapper).AccessibleObject


        ElseIf TypeOf relatedObject Is GroupByBoxUIElement Then
            AccessibleObject = DirectCast(New UIElementAccessibleObject(TryCast(relatedObject, GroupByBoxUIElement), System.Windows.Forms.AccessibleRole.Grouping, Infragistics.Shared.SR.GetString("AccessibleName_GroupByBox")), AccessibleObjectWrapper).AccessibleObject


        ElseIf TypeOf relatedObject Is GroupByBandLabelUIElement Then
            AccessibleObject = DirectCast(New GroupByBandLabelUIElement.GroupByBandlLabelAccessibleObject(TryCast(relatedObject, GroupByBandLabelUIElement)), AccessibleObjectWrapper).AccessibleObject


        ElseIf TypeOf relatedObject Is GroupByBoxPromptUIElement Then
            AccessibleObject = DirectCast(New GroupByBoxPromptUIElement.GroupByPromptAccessibleObject(TryCast(relatedObject, GroupByBoxPromptUIElement)), AccessibleObjectWrapper).AccessibleObject


        Else
            ' Derived classes may add additional accessibility objects. 
        End If

        Return AccessibleObject
    End Function

    Friend Sub AccessibilityNotifyClientsInternal(ByVal accEvent As AccessibleEvents, ByVal childID As Integer)

        ' Accessibility notifications are raised against the window handle, so a disposed or
        ' disposing control, or one without a handle, is skipped.
        If Me.IsDisposed OrElse _
            Me.Disposing OrElse _
            Not Me.IsHandleCreated Then
                Return
        End If

        Me.AccessibilityNotifyClients(accEvent, childID)

    End Sub

#End Region 'Accessibility

#Region "UltraGridBaseAccessibleObject"

    ''' <summary>
    ''' Root accessible object of the grid. It is owned by ControlForGridDisplay but reads layout
    ''' data from the grid, and it presents children in a fixed order: the focused object when the
    ''' owner has focus, accessible child elements of the main element, each band's column-header
    ''' object, the template add-row at the top, the top-level rows, the template add-row at the
    ''' bottom, band 0's card scroll bar, and then the base class's children.
    ''' </summary>
    Protected Class UltraGridBaseAccessibleObject
        Inherits UltraControlBase.UltraControlAccessibleObject

        Private gridValue As UltraGridBase

        Public Sub New(ByVal grid As UltraGridBase)
            ' Passes ControlForGridDisplay to the base so bounds and focus come from the control
            ' that displays the grid.
            MyBase.New(grid.ControlForGridDisplay)
            Me.gridValue = grid
        End Sub


        ''' <summary>
        ''' Reports the base bounds, which are those of the owning control on screen.
        ''' </summary>
        Public Overrides ReadOnly Property Bounds() As Rectangle
            Get
                ' Use the control's location on the screen instead of the location of the element.
                '
                Return MyBase.Bounds
            End Get
        End Property

#Region "GetChild"

        ''' <summary>
        ''' Maps a flat index onto the child order by testing each segment and subtracting its size.
        ''' For example, with the owner focused, two accessible elements, one band with a header
        ''' object, the template row at the top and ten rows, index 0 is the focused object, 1 and 2
        ''' the elements, 3 the headers, 4 the template row, and 5 to 14 the rows 0 to 9; index 5
        ''' reaches the row test as 0 and returns row 0.
        ''' </summary>
        Public Overrides Function GetChild(ByVal index As Integer) As AccessibleObject
            Dim mainElement As UIElement = Me.gridValue.DisplayLayout.UIElement

            If mainElement Is Nothing Then
                Return Nothing
            End If

            Dim focusedObject As AccessibleObject
            Dim childElement As UIElement

            Dim i_child As Integer = 0

            Dim accessibleHeaderObject As AccessibleObject

            ' start with the focused child if necessary
            If MyBase.Owner.Focused Then

                focusedObject = Me.GetFocused()

                ' if the relative index is 0 return the focused child
                If index = 0 Then
                    mainElement.VerifyChildElements()
                    Return focusedObject
                End If

                ' The focused object takes slot 0, so later segments start one index later.
                index -= 1
            End If

            ' go through the accessible child elements
            For i_child = 0 To mainElement.ChildElements.Count - 1
                childElement = mainElement.ChildElements(i_child)
                If childElement.IsAccessibleElement Then
                    If index = 0 Then
                        Return childElement.AccessibilityInstance
                    End If

                    index -= 1
                End If
            Next i_child

            ' column headers of the bands
            For Each band As UltraGridBand In Me.gridValue.DisplayLayout.Bands

                If Not band.ColHeadersAccessibilityObject Is Nothing Then
                    If 0 = index Then

                        Return band.ColHeadersAccessibilityObject
                    End If

                    index -= 1

                End If
            Next

            ' A template row at the top sits between the headers and the data rows; the row test
            ' below works on the remaining index.
            If Me.gridValue.DisplayLayout.Rows.TemplateRowLocationDefault = TemplateAddRowLocation.Top Then
                If index = 0 Then
                    Return Me.gridValue.DisplayLayout.Rows.TemplateAddRow.AccessibilityObject
                End If
                index -= 1
            End If

            ' the rows
            If index >= 0 AndAlso index < Me.gridValue.DisplayLayout.Rows.Count Then
                Return Me.gridValue.DisplayLayout.Rows(index).AccessibilityObject
            End If

            ' Subtract the rows from the index.
            '
            index -= Me.gridValue.DisplayLayout.Rows.Count

            If Me.gridValue.DisplayLayout.Rows.TemplateRowLocationDefault = TemplateAddRowLocation.Bottom Then
                If index = 0 Then
                    Return Me.gridValue.DisplayLayout.Rows.TemplateAddRow.AccessibilityObject
                End If
                index -= 1
            End If

            ' the card scroll bar
            If Me.gridValue.DisplayLayout.Bands.Count > 0 Then
                ' Only band 0 contributes a card scroll bar entry; whatever index remains is
                ' handed to the base class for its own children.
                accessibleHeaderObject = Me.gridValue.DisplayLayout.Bands(0).CardScrollbarAccessibilityObject

                If Not accessibleHeaderObject Is Nothing Then

                    If 0 = index Then
                        Return accessibleHeaderObject
                    End If

                    index -= 1

                End If

            End If

            ' let the base handle custom children
            Return MyBase.GetChild(index)
        End Function

#End Region 'GetChild

#Region "GetChildCount"

        ''' <summary>
        ''' Counts the segments GetChild walks: the focused slot, accessible elements, header
        ''' objects, band 0's card scroll bar, the top-level rows and a template add-row whenever
        ''' its location is not None, plus the base class's children. With no main element the count
        ''' is 0.
        ''' </summary>
        Public Overrides Function GetChildCount() As Integer
            Dim iCount As Integer = 0

            Dim mainElement As UIElement = Me.gridValue.DisplayLayout.UIElement

            If mainElement Is Nothing Then
                Return 0
            End If

            ' 1st child is focused child (if any)
            If MyBase.Owner.Focused Then
                iCount += 1
            End If

            ' count the accessible child elements
            Dim childElement As UIElement
            Dim i_child As Integer
            For i_child = 0 To mainElement.ChildElements.Count - 1
                childElement = mainElement.ChildElements(i_child)
                If childElement.IsAccessibleElement Then
                    iCount += 1
                End If
            Next i_child

            ' column headers of the bands and band 0's card scroll bar
            For Each band As UltraGridBand In Me.gridValue.DisplayLayout.Bands

                If Not band.ColHeadersAccessibilityObject Is Nothing Then
                    iCount += 1
                End If

                ' Tests identity with band 0 so only the first band's card scroll bar is counted.
                If band Is Me.gridValue.DisplayLayout.Bands(0) AndAlso Not band.CardScrollbarAccessibilityObject Is Nothing Then
                    iCount += 1
                End If

            Next

            ' the rows
            iCount += Me.gridValue.DisplayLayout.Rows.Count

            ' the template add-row
            If Me.gridValue.DisplayLayout.Rows.TemplateRowLocationDefault <> TemplateAddRowLocation.None Then
                iCount += 1
            End If

            ' call the base for custom children
            iCount += MyBase.GetChildCount()

            Return iCount
        End Function

#End Region 'GetChildCount

#Region "GetFocused"

        ''' <summary>
        ''' While the grid has focus, reports the innermost focused part: the active cell's focused
        ''' object on an UltraGrid with an active cell, otherwise the active row, or this object
        ''' when there is no active row. Without focus the base's focused child control is reported.
        ''' </summary>
        Public Overrides Function GetFocused() As AccessibleObject
            Dim grid As UltraGridBase = Me.Grid

            If grid.Focused Then
                If Not grid.ActiveRow Is Nothing Then
                    If TypeOf grid Is UltraGrid Then

                        Dim cell As UltraGridCell = CType(grid, UltraGrid).ActiveCell

                        If Not cell Is Nothing Then

                            Return cell.AccessibilityObject.GetFocused()
                        End If

                    End If

                    Return grid.ActiveRow.AccessibilityObject

                Else
                    Return Me
                End If
            Else
                Return MyBase.GetFocusedChildControl()
            End If
        End Function

#End Region 'GetFocused

#Region "GetSelected"

        ''' <summary>
        ''' Reports a selection only for a focused UltraGrid with an active row and an active cell,
        ''' delegating to the cell; otherwise Nothing.
        ''' </summary>
        Public Overrides Function GetSelected() As AccessibleObject
            Dim grid As UltraGridBase = Me.Grid

            If grid.Focused AndAlso Not grid.ActiveRow Is Nothing AndAlso TypeOf grid Is UltraGrid Then
                Dim cell As UltraGridCell = CType(grid, UltraGrid).ActiveCell
                If Not cell Is Nothing Then
                    Return cell.AccessibilityObject.GetSelected()
                End If
            End If

            Return Nothing
        End Function

#End Region ' GetSelected

#Region "HitTest"

        Public Overrides Function HitTest(ByVal x As Integer, ByVal y As Integer) As AccessibleObject
            ' The base hit test runs first; a result other than this object, including Nothing, is
            ' returned as is, and only a hit on the grid itself is refined through the main
            ' element.
            Dim obj As AccessibleObject = MyBase.HitTest(x, y)

            If Not obj Is Me Then
                Return obj
            End If

            Dim mainElement As UIElement = Me.gridValue.DisplayLayout.UIElement

            If mainElement Is Nothing Then
                Return Nothing
            End If

            Return mainElement.HitTest(x, y)
        End Function

#End Region 'HitTest

#Region "Navigate"

        Public Overrides Function Navigate(ByVal navdir As AccessibleNavigation) As AccessibleObject
            ' Navigation is delegated entirely to the main UI element; Nothing is returned while
            ' that element does not exist.
            Dim mainElement As UIElement = Me.gridValue.DisplayLayout.UIElement

            If mainElement Is Nothing Then
                Return Nothing
            End If

            Return mainElement.Navigate(navdir)
        End Function

#End Region 'Navigate

#Region "Role"

        ''' <summary>
        ''' The Table role is reported while AccessibleRole is left at Default; an explicit role set
        ''' on the control is reported by the base.
        ''' </summary>
        Public Overrides ReadOnly Property Role() As System.Windows.Forms.AccessibleRole
            Get
                ' Report the table role unless an accessible role was set on the control.
                If Me.gridValue.AccessibleRole = System.Windows.Forms.AccessibleRole.Default Then

                    Return System.Windows.Forms.AccessibleRole.Table


                Else
                    Return MyBase.Role
                End If
            End Get
        End Property

#End Region 'Role


#Region "Grid"

        Public ReadOnly Property Grid() As UltraGridBase
            Get
                ' Used by GetFocused and GetSelected to reach the owning grid.
                Return Me.gridValue
            End Get
        End Property

#End Region 'Grid

    End Class 'UltraGridBaseAccessibleObject

#End Region 'UltraGridBaseAccessibleObject

End Class 'end of UltraGridBase class

#End Region
