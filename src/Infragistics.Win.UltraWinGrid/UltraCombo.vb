#Region " Imports"
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Security.Permissions

Imports Infragistics.Shared
Imports Infragistics.Win
#End Region ' Imports


''' <summary>
''' Control for providing a combo box
''' </summary>
<DefaultProperty("DisplayLayout"),
Designer("Infragistics.Win.UltraWinGrid.Design.UltraComboDesigner, Infragistics.Win.UltraWinGrid.v3.1.Design, Version=3.1.20041.15, Culture=neutral, PublicKeyToken=7dd5c3163f2cd0cb"),
LicenseProvider(GetType(UltraLicenseProvider)),
DefaultEvent("InitializeLayout"),
UltraGridLicense("UltraCombo"),
ValueList.ValueListBindable(False),
ToolboxBitmap(GetType(UltraCombo))> _
Partial Public Class UltraCombo
	Inherits UltraDropDownBase
	Implements Infragistics.Shared.IUltraLicensedComponent, IProvidesEmbeddableEditor

#Region "Constructor"

	''' <summary>
	''' Initializes a new instance of an <b>UltraCombo</b> Control. 
	''' </summary>
	Public Sub New()
		' The cast selects the IValueListOwner overload for a null argument.
		Me.New(CType(Nothing, IValueListOwner))
	End Sub
#End Region

#Region " Internals"

	''' <summary>
	''' Releases the unmanaged resources used by the control and optionally releases the managed resources.
	''' </summary>
	''' <param name="disposing">True to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)

		If disposing Then

			If Not Nothing Is Me._internalEditor Then
				' The field is read instead of InternalEditor, so disposal never lazily
				' creates an editor just to detach it. It is detached from the value list
				' before being disposed below.
				CType(Me, IValueList).DeActivate(Me._internalEditor)
			End If

			If Not (Me.license Is Nothing) Then
				Me.license.Dispose()
				Me.license = Nothing
			End If

			If Not Nothing Is Me.dropDownControl Then
				Me.dropDownControl.Dispose()
				Me.dropDownControl = Nothing
			End If

			If Not Nothing Is Me.appearanceHolder Then
				' The handler is removed before Reset, so any change notification from Reset
				' no longer reaches this control.
				RemoveHandler Me.appearanceHolder.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler

				Me.appearanceHolder.Reset()
				Me.appearanceHolder = Nothing
			End If

			If Not Nothing Is Me.buttonAppearanceHolder Then
				RemoveHandler Me.buttonAppearanceHolder.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler

				Me.buttonAppearanceHolder.Reset()
				Me.buttonAppearanceHolder = Nothing
			End If

			If Not Me._externalEditor Is Nothing Then
				Me._externalEditor.Dispose()
				Me._externalEditor = Nothing
			End If

			' All six handlers attached in InternalEditor are removed before the editor is
			' disposed.
			If Not Me._internalEditor Is Nothing Then

				'unhook from the editor events
				RemoveHandler Me._internalEditor.KeyDown, AddressOf Me.OnEditorKeyDown
				RemoveHandler Me._internalEditor.KeyPress, AddressOf Me.OnEditorKeyPress
				RemoveHandler Me._internalEditor.KeyUp, AddressOf Me.OnEditorKeyUp
				RemoveHandler Me._internalEditor.ValueChanged, AddressOf Me.OnEditorValueChanged
				RemoveHandler Me._internalEditor.AfterEnterEditMode, AddressOf Me.OnAfterEditorEnterEditMode
				RemoveHandler Me._internalEditor.AfterExitEditMode, AddressOf Me.OnAfterEditorExitEditMode

				Me._internalEditor.Dispose()
				Me._internalEditor = Nothing
			End If

			If Not Me._editorOwner Is Nothing Then
				Me._editorOwner = Nothing
			End If

		End If

		MyBase.Dispose(disposing)

		If disposing Then
			Me._eventManager = Nothing
		End If
	End Sub

	Protected Overrides Function IsInputKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean

		If Me.DropDownStyle = UltraComboStyle.DropDown Then
			' In DropDown style, Tab and Shift+Tab reach the editor's KeyDown instead of
			' dialog-key handling. OnEditorKeyDown then leaves edit mode and moves focus
			' itself.
			If (keyData = Keys.Tab OrElse keyData = (Keys.Tab Or Keys.Shift)) Then
				Return True
			End If
		End If

		' Keys the editor wants count as input keys, and so do keys mapped to an action for
		' the current state.
		If Me.InternalEditor.IsInputKey(keyData) Then
			Return True
		End If

		Return Me.KeyActionMappings.IsKeyMapped(keyData, CLng(CInt(Me.CurrentState)))

	End Function

	Protected Overrides Sub OnCreateControl()
		MyBase.OnCreateControl()

		' Paired with the DeActivate in Dispose.
		CType(Me, IValueList).Activate(Me.valueListOwner)
	End Sub


	Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
		MyBase.OnEnabledChanged(e)
	End Sub


	Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
		' Set before the reentrancy check, so ShouldEnterEditModeOnFocus sees it even on a
		' nested call.
		Me.hasOnEnterBeenCalled = True

		' Entering edit mode can raise Enter again. The nested call only records the flag.
		If Me.inOnEnterMethod Then
			Return
		End If

		Try
			Me.inOnEnterMethod = True

			' OnEditorKeyDown sets this while tabbing out inside a user control, so focus does
			' not go back into the editor.
			If Not Me.dontGiveFocusToTextBox Then
				Me.SafeDirtyChildElements()

				' The embeddable element that edit mode attaches to must exist first;
				' otherwise GetDescendant finds nothing.
				Me.ControlUIElement.VerifyChildElements(True)

				' only call update when there are no child elements yet
				If Me.ControlUIElement.ChildElements.Count = 0 Then
					MyBase.Update()

				End If
				Dim embeddableElement As EmbeddableUIElementBase = TryCast(Me.ControlUIElement.GetDescendant(GetType(EmbeddableUIElementBase)), EmbeddableUIElementBase)

				If Not embeddableElement Is Nothing Then
					If Not Me.InternalEditor.IsInEditMode Then
						Me.InternalEditor.EnterEditMode(embeddableElement)
					End If
				End If
			End If

		Finally
			' Runs in Finally, so Enter reaches handlers even when entering edit mode throws.
			MyBase.OnEnter(e)

			Me.inOnEnterMethod = False
		End Try

	End Sub

	Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
		MyBase.OnFontChanged(e)

		Me.SetIdealHeight()

		Me.UIElement.DirtyChildElements(False)
	End Sub


	Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
		MyBase.OnGotFocus(e)

		If Me.dontGiveFocusToTextBox Then
			Return
		End If

		' Without a prior OnEnter, edit mode starts on focus only when the direct parent is a
		' UserControl.
		If Me.ShouldEnterEditModeOnFocus = False Then
			Return
		End If

		' No edit mode is entered while OnLeave is still running.
		If Me.inOnLeaveMethod Then
			Return
		End If

		If Not Me.InternalEditor.IsInEditMode Then

			Dim embeddableElement As EmbeddableUIElementBase = TryCast(Me.ControlUIElement.GetDescendant(GetType(EmbeddableUIElementBase)), EmbeddableUIElementBase)

			If Not embeddableElement Is Nothing Then
				Me.InternalEditor.EnterEditMode(embeddableElement)
			End If
		End If

		If Me.InternalEditor.CanFocus AndAlso Not Me.InternalEditor.Focused Then
			Me.InternalEditor.Focus()
		End If

		' The field is checked, so focus changes never create the UI element.
		If Not Me.element Is Nothing Then
			Me.element.DirtyChildElements()
		End If
	End Sub

	Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
		MyBase.OnKeyPress(e)

		If e.Handled Then
			Return

		End If

		If Me.DropDownStyle = UltraComboStyle.DropDownList Then
			' Route all keypresses to the editor otherwise there is no way for keyboard
			' input to get there
			Me.EditorOwner.RaiseKeyPress(e)
		End If
	End Sub

	Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
		MyBase.OnKeyDown(e)

		If e.Handled Then
			Return

		End If

		If Me.DropDownStyle = UltraComboStyle.DropDownList Then
			' Route all keypresses to the editor otherwise there is no way for keyboard
			' input to get there
			If Me.IsInputKey(e.KeyData) Then
				Me.EditorOwner.RaiseKeyDown(e)
			End If
		End If
	End Sub

	Protected Overrides Sub OnLocationChanged(ByVal e As EventArgs)
		Me.CloseUpList()

		MyBase.OnLocationChanged(e)
	End Sub

	Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)
		' Cleared first, so a later GotFocus without Enter is judged by the parent check in
		' ShouldEnterEditModeOnFocus.
		Me.hasOnEnterBeenCalled = False

		If Me.inOnLeaveMethod Then
			Return
		End If

		Me.inOnLeaveMethod = True

		Try
			' Edit mode ends before Leave handlers run.
			If Me.InternalEditor.IsInEditMode Then
				Me.InternalEditor.ExitEditMode(True, True)
			End If

			Me.SafeDirtyChildElements()

			MyBase.OnLeave(e)
		Finally
			Me.inOnLeaveMethod = False
		End Try


	End Sub ' OnLeave


	Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
		If Not Me.element Is Nothing Then
			Me.element.DirtyChildElements()
		End If

		MyBase.OnLostFocus(e)
	End Sub

	Protected Overrides Sub OnResize(ByVal eventArgs As EventArgs)

		' With AutoSize the height is reset to IdealHeight before base handling, so a resize
		' changes the width but not the height.
		Me.SetIdealHeight()
		MyBase.OnResize(eventArgs)

		' The bounds of a control is in relation to its parent. We want to position
		' the element at the top-left of the client area of this control.
		Me.UIElement.Rect = New Rectangle(New Point(0, 0), MyBase.Size)

		Me.UIElement.VerifyChildElements(True)
	End Sub

	Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)

		' InitializeText sets this to hide a text update from TextChanged handlers.
		If Me.preventOnTextChanged Then
			Return
		End If

		Dim currentText As String = Me.Text

		Try
			' Lets the Text setter accept a nested assignment made from a TextChanged handler.
			Me.inTextChangedEvent = True
			MyBase.OnTextChanged(e)
		Finally
			Me.inTextChangedEvent = False

			currentText = Me.Text
		End Try

		Me.UIElement.DirtyChildElements()

	End Sub

	''' <summary>
	''' Control Text property.
	''' </summary>
	Public Overrides Property Text() As String
		Get
			' While InitializeText runs, readers of Text, TextChanged handlers included, see
			' the stored base text rather than the editor's edit text.
			If Me.initializingText Then
				Return MyBase.Text
			End If

			' Always return an empty string in design mode or when no row is selected
			If Me.DropDownStyle = UltraComboStyle.DropDownList Then
				' In DropDownList style text exists only for a selected row. Design time and
				' no selection both read as empty.
				If Me.DesignMode Then
					Return String.Empty
				End If

				If CType(Me, IValueList).SelectedItemIndex < 0 Then
					Return String.Empty
				End If
			End If

			' While editing, the live edit text is newer than the stored base text.
			If Me.InternalEditor.IsInEditMode Then
				Return Me.InternalEditor.CurrentEditText
			Else
				Return MyBase.Text
			End If

		End Get
		Set(ByVal value As String)

			If String.Equals(value, MyBase.Text) Then
				Return
			End If

			' Only one assignment runs at a time. The exception is a TextChanged handler
			' setting Text while the outer set is still running; that nested set is honoured.
			If Me.inSetText = False OrElse Me.inTextChangedEvent Then
				Me.inSetText = True

				Dim originalValue As Object = Me.InternalEditor.GetDataFilteredDestinationValue(value, ConversionDirection.DisplayToEditor, Me.EditorOwner, Me)

				Try
					' Only if value is not in the process of being set.
					'
					If Not Me.inValueSet Then
						' We need to set the value into the editor 
						' if we are in edit mode.
						'
						If Me.InternalEditor.IsInEditMode Then

							' Prevent reentrancy.
							'
							If Me.initializingEditorValue Then
								' Pushing the value into the editor can raise the editor's
								' ValueChanged, which assigns Text again through
								' OnEditorValueChanged. This flag stops that nested
								' assignment.
								Return
							End If

							Me.initializingEditorValue = True

							Try
								Me.InternalEditor.SetEditorValueInternal(originalValue)

								' The editor might not have an edit context even if it was in edit
								' mode. We need to restore the edit text.
								'
								If Me.InternalEditor.IsInEditMode Then
									' After SetEditorValueInternal the editor's own text wins,
									' so the stored text matches what the editor shows.
									value = Me.InternalEditor.CurrentEditText
								End If
							Finally
								Me.initializingEditorValue = False
							End Try
						End If

						' lastIndex is passed by reference to GetValue, which may update it to
						' the row matching the text.
						Dim index As Integer = Me.lastIndex
						Dim tmpValue As Object

						' When a data filter handles display-to-editor conversion, the
						' filtered value is used as is instead of looking the text up in the
						' list.
						If Nothing IsNot Me.DataFilter AndAlso Me.InternalEditor.CanHandleConversionInternal(ConversionDirection.DisplayToEditor) = DefaultableBoolean.True Then
							tmpValue = originalValue
						Else
							tmpValue = CType(Me, IValueList).GetValue(value, index)
						End If

						Try
							' Suppressed here because ValueChanged is raised once below, after
							' the base text is stored.
							Me.dontFireValueChanged = True
							Me.ValueSetInternal(tmpValue)
						Finally
							Me.dontFireValueChanged = False
						End Try
					End If

					' Stored even when inValueSet, so the Text assignments made by
					' ValueSetInternal land in the base text.
					MyBase.Text = value

					' Don't fire this event if the value has been set already
					'
					If Not Me.inValueSet Then
						Me.FireEvent(ComboEventIds.ValueChanged, New EventArgs)
					End If
				Finally
					Me.inSetText = False
				End Try
			End If


		End Set
	End Property

	Protected Overrides ReadOnly Property ControlUIElement() As ControlUIElementBase
		Get
			Return Me.UIElement
		End Get
	End Property

#End Region

	Protected Friend Overrides Function GetCurrentState() As Long

		Return CInt(Me.CurrentState)

	End Function

	Protected Friend Overrides Function GetKeyActionMappings() As KeyActionMappingsBase
		Return Me.KeyActionMappings
	End Function

	Protected Friend Overrides ReadOnly Property InInitializeLayout() As Boolean
		Get
			Return Me.EventManager.InProgress(ComboEventIds.InitializeLayout)
		End Get
	End Property

	Protected Friend Overrides Function IsEventInProgress(ByVal eventId As System.Enum) As Boolean
		Dim comboId As ComboEventIds = DirectCast(eventId, ComboEventIds)
		Return Me.EventManager.InProgress(comboId)
	End Function

	Protected Friend Overrides Function OnActiveRowChange(ByVal newActiveRow As Infragistics.Win.UltraWinGrid.UltraGridRow, ByVal scrollIntoView As Boolean) As Boolean
		' A null row is refused and leaves value and text unchanged.
		If newActiveRow Is Nothing Then
			Return False
		End If

		Me.currentActiveRow = newActiveRow

		Me.lastIndex = Me.currentActiveRow.Index

		' Forces ValueSetInternal to run even when the row's value equals the current one, so
		' index and text always follow the active row.
		Me.dontCheckValueBeingOldValue = True

		Try
			Me.ValueSetInternal(CType(Me, IValueList).GetValue(Me.lastIndex))
		Finally
			Me.dontCheckValueBeingOldValue = False
		End Try

		Return True
	End Function


	Protected Friend Overrides Function OnActiveRowCleared(ByVal update As Boolean) As Boolean
		' Only the row reference is dropped. Value, Text and lastIndex keep their last state.
		Me.currentActiveRow = Nothing

		Return True
	End Function

	Protected Overrides Sub OnBasePropChanged(ByVal propChange As Infragistics.Shared.PropChangeInfo)

		Try

			' handle changes to the Appearance object
			'
			If Me.HasAppearance AndAlso propChange.Source Is Me.appearanceHolder.RootAppearance Then
				' Dirty the child elements which will cause elements to regenerate to pick
				' up any dimensions based on appearances.
				' 
				Me.UIElement.DirtyChildElements(True)
				Me.UIElement.VerifyChildElements(True)

				Me.SetIdealHeight()

				Me.NotifyPropChange(PropertyIds.Appearance, propChange)

			ElseIf Me.HasButtonAppearance AndAlso propChange.Source Is Me.buttonAppearanceHolder.RootAppearance Then
				Me.UIElement.DirtyChildElements(True)
				Me.UIElement.VerifyChildElements(True)

				Me.NotifyPropChange(PropertyIds.ButtonAppearance, propChange)

			ElseIf propChange.Source Is Me.DisplayLayout Then

				If Not propChange.FindPropId(AppearancePropIds.FontData) Is Nothing Then
					Me.DisplayLayout.ClearCachedCaptionHeight()

					Me.DisplayLayout.OnBaseFontChanged()

					Me.DisplayLayout.DirtyGridElement()

					Me.SetIdealHeight()

				Else
					Select Case DirectCast(propChange.PropId, PropertyIds)
						Case PropertyIds.AlphaBlendEnabled, PropertyIds.RowConnectorColor, PropertyIds.RowConnectorStyle

							Dim dirtyGridElement As Boolean = True

							' A change to the 3D border base colour only needs a repaint, not
							' regenerated grid elements.
							If Not propChange.FindPropId(AppearancePropIds.BorderColor3DBase) Is Nothing Then
								dirtyGridElement = False
							End If

							If dirtyGridElement Then
								Me.DisplayLayout.DirtyGridElement(False)
							Else
								MyBase.Invalidate()
							End If

						Case PropertyIds.Appearance, PropertyIds.CaptionAppearance

							Dim dirtyGridElement As Boolean = True

							' Without a trigger, the cached caption height and fonts are
							' rebuilt. A nested property change only refreshes elements.
							If propChange.Trigger Is Nothing Then
								Me.DisplayLayout.ClearCachedCaptionHeight()

								Me.DisplayLayout.OnBaseFontChanged()
							End If

							If Not propChange.FindPropId(AppearancePropIds.BorderColor3DBase) Is Nothing Then
								dirtyGridElement = False
							End If

							If dirtyGridElement Then
								Me.DisplayLayout.DirtyGridElement(False)
							Else
								MyBase.Invalidate()
							End If

						Case PropertyIds.ColScrollRegions, PropertyIds.RowScrollRegions

							' Only hiding, scrollbar or removal changes alter the layout; any
							' other change just repaints.
							If Not propChange.FindPropId(PropertyIds.Hidden) Is Nothing OrElse _
									Not propChange.FindPropId(PropertyIds.Scrollbar) Is Nothing OrElse _
									Not propChange.FindPropId(PropertyIds.Remove) Is Nothing Then
								Me.DisplayLayout.DirtyGridElement()
							Else
								MyBase.Invalidate()
							End If

						Case PropertyIds.Caption
							Me.DisplayLayout.DirtyGridElement()

						Case PropertyIds.Scrollbars

							Me.DisplayLayout.UIElement.DirtyChildElements()

						Case PropertyIds.BorderStyle
							Me.DisplayLayout.DirtyGridElement()

					End Select


				End If
			End If

		Finally

			' The base notification always runs, even when the handling above throws.
			MyBase.OnBasePropChanged(propChange)
		End Try

	End Sub

	Protected Overrides Sub OnPropertyChanged(ByVal e As PropertyChangedEventArgs)

		' An appearance change may alter the font or image, and so the ideal height.
		If Not e.ChangeInfo Is Nothing AndAlso _
			TypeOf e.ChangeInfo.PropId Is PropertyIds AndAlso _
			PropertyIds.Appearance = DirectCast(e.ChangeInfo.PropId, PropertyIds) Then

			' Dirty the child elements which will cause 
			' elements to regenerate to pick up any dimensions 
			' based on appearances.
			' 
			Me.UIElement.DirtyChildElements(True)
			Me.UIElement.VerifyChildElements(True)

			Me.SetIdealHeight()
		End If

		Me.UIElement.DirtyChildElements()

		MyBase.OnPropertyChanged(e)

	End Sub

	Protected Friend Overrides Sub OnSelectingNextControl()
		' Keyboard navigation to another control closes an open list.
		If Me.IsDroppedDown Then
			Me.CloseUpList()
		End If
	End Sub

	Protected Friend Overrides Function PerformKeyAction(ByVal actionCode As System.Enum, ByVal shiftKeyDown As Boolean, ByVal ctlKeyDown As Boolean) As Boolean
		Return Me.PerformAction(DirectCast(actionCode, UltraComboAction), shiftKeyDown, ctlKeyDown, True)
	End Function


#Region "Grid related properties"

	''' <summary>
	''' Returns or sets a value which determines the combo box appearance.
	''' </summary>
	<LocalizedCategory("LC_Appearance"),
	LocalizedDescription("LD_UltraCombo_P_Appearance"),
	DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> Public Property Appearance() As AppearanceBase
		Get
			If Me.appearanceHolder Is Nothing Then
				Me.appearanceHolder = New AppearanceHolder()

				AddHandler Me.appearanceHolder.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
			End If

			' Collection is reassigned on every read, so the holder resolves against the
			' current layout's Appearances.
			If Not Me.DisplayLayout Is Nothing Then
				Me.appearanceHolder.Collection = Me.DisplayLayout.Appearances
			End If

			Return Me.appearanceHolder.Appearance
		End Get
		Set(ByVal value As AppearanceBase)
			' Proceeds if no holder exists, the holder is empty, or the value is a different
			' object. Re-assigning the same object does nothing.
			If Me.appearanceHolder Is Nothing OrElse _
					Me.appearanceHolder.HasAppearance = False OrElse _
					Not value Is Me.appearanceHolder.Appearance Then
				If Me.appearanceHolder Is Nothing Then
					Me.appearanceHolder = New AppearanceHolder()

					AddHandler Me.appearanceHolder.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
				End If

				If Not Me.DisplayLayout Is Nothing Then
					Me.appearanceHolder.Collection = Me.DisplayLayout.Appearances
				End If

				Me.appearanceHolder.Appearance = value

				Me.NotifyPropChange(PropertyIds.Appearance)
			End If
		End Set
	End Property

	''' <summary>
	''' Indicates whether the appearance object exists.
	''' </summary>
	<Browsable(False), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public ReadOnly Property HasAppearance() As Boolean
		Get
			Return Not Me.appearanceHolder Is Nothing AndAlso Me.appearanceHolder.HasAppearance
		End Get
	End Property

	<EditorBrowsable(EditorBrowsableState.Advanced)> Protected Friend Function ShouldSerializeAppearance() As Boolean
		Return Me.HasAppearance AndAlso Me.Appearance.ShouldSerialize()
	End Function

	Public Sub ResetAppearance()
		If Me.HasAppearance Then
			Me.appearanceHolder.Reset()

			Me.NotifyPropChange(PropertyIds.Appearance)
		End If
	End Sub



	''' <summary>
	''' A boolean property that indicates whether the user can enter edit mode in the combo. If set to false, the user will be 
	''' able to simply scroll through items, much as they would in a ListBox.  UltraCombo property
	''' </summary>
	<LocalizedDescription("LD_UltraCombo_P_AutoEdit"), _
	LocalizedCategory("LC_Behavior")> Public Property AutoEdit() As Boolean
		Get
			Return Me._autoEdit
		End Get
		Set(ByVal value As Boolean)
			If Me._autoEdit <> value Then
				Me._autoEdit = value

				Me.NotifyPropChange(PropertyIds.AutoEdit)
			End If
		End Set
	End Property

	''' <summary>
	''' True is treated as the default, so only False is serialized.
	''' </summary>
	Protected Function ShouldSerializeAutoEdit() As Boolean
		Return Not Me._autoEdit
	End Function

	Public Sub ResetAutoEdit()
		Me.AutoEdit = True
	End Sub

	''' <summary>
	''' Autosize determines whether or not the control adjusts vertically (in height) in order to fit the text.
	''' </summary>
	<LocalizedCategory("LC_Behavior"), _
	LocalizedDescription("LD_UltraCombo_P_AutoSize")> _
	Public Property AutoSize() As Boolean
		Get
			Return Me._autoSize
		End Get
		Set(ByVal value As Boolean)

			If value <> Me._autoSize Then
				Me._autoSize = value

				' set ideal height only if auto size is true
				'
				If Me._autoSize Then
					Me.SetIdealHeight()
				End If

				Me.NotifyPropChange(PropertyIds.AutoSize)
			End If
		End Set
	End Property

	''' <summary>
	''' True is treated as the default, so only False is serialized.
	''' </summary>
	Protected Friend Function ShouldSerializeAutoSize() As Boolean
		Return Not Me._autoSize
	End Function

	''' <summary>
	''' Resets the autosize to its default value. 
	''' </summary>
	Public Function ResetAutoSize() As Boolean
		Me.AutoSize = True
		' Always returns True.
		Return True
	End Function

#End Region ' Grid related properties

#Region "UltraCombo properties"

	''' <summary>
	''' This property determines whether or not the control displays a three dimensional or flat border.  UltraCombo property. 
	''' </summary>
	<LocalizedCategory("LC_Appearance"), _
	LocalizedDescription("LD_UltraCombo_P_BorderStyle")> Public Property BorderStyle() As UIElementBorderStyle

		Get
			Return Me._borderStyle
		End Get

		Set(ByVal value As UIElementBorderStyle)
			' Undefined enum values throw before anything changes.
			If Not System.Enum.IsDefined(GetType(UIElementBorderStyle), value) Then
				Throw New InvalidEnumArgumentException(Infragistics.Shared.SR.GetString("LER_Exception_307"), CInt(value), GetType(UIElementBorderStyle))
			End If

			If value <> Me._borderStyle Then

				Me._borderStyle = value

				Me.SetIdealHeight()

				If Not Me.UIElement Is Nothing Then
					Me.UIElement.DirtyChildElements()
				End If

				Me.NotifyPropChange(PropertyIds.BorderStyle)
			End If
		End Set
	End Property

	Protected Friend Function ShouldSerializeBorderStyle() As Boolean
		Return UIElementBorderStyle.Default <> Me._borderStyle
	End Function

	''' <summary>
	''' Resets the border style to its default value. 
	''' </summary>
	Public Sub ResetBorderStyle()

		Me.BorderStyle = UIElementBorderStyle.Default

	End Sub

	Friend ReadOnly Property BorderStyleResolved() As UIElementBorderStyle

		Get
			' Default is drawn as Inset, which IdealHeight also uses for the border widths.
			If Me._borderStyle = UIElementBorderStyle.Default Then
				Return UIElementBorderStyle.Inset
			Else
				Return Me._borderStyle
			End If
		End Get

	End Property

	''' <summary>
	''' Returns or sets a value which determines the appearance of the drop down button.  UltraCombo property.
	''' When ButtonAppearance attribute is set to null(default),
	''' control looks at the appearance of its sub-elements. First control tries to resolve
	''' to appearance of UP element, if no appearance is found then it tries to resolve to
	''' appearance of text area element.
	''' </summary>
	<LocalizedCategory("LC_Appearance"), _
	LocalizedDescription("LD_UltraCombo_P_ButtonAppearance"), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> Public Property ButtonAppearance() As AppearanceBase
		Get
			If Me.buttonAppearanceHolder Is Nothing Then
				Me.buttonAppearanceHolder = New AppearanceHolder()
				AddHandler Me.buttonAppearanceHolder.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
			End If

			If Not Me.DisplayLayout Is Nothing Then
				Me.buttonAppearanceHolder.Collection = Me.DisplayLayout.Appearances
			End If

			Return Me.buttonAppearanceHolder.Appearance
		End Get
		Set(ByVal value As AppearanceBase)
			If Me.buttonAppearanceHolder Is Nothing OrElse _
					Me.buttonAppearanceHolder.HasAppearance = False OrElse _
					Not value Is Me.buttonAppearanceHolder.Appearance Then
				If Me.buttonAppearanceHolder Is Nothing Then
					Me.buttonAppearanceHolder = New AppearanceHolder()
					AddHandler Me.buttonAppearanceHolder.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
				End If

				If Not Me.DisplayLayout Is Nothing Then
					Me.buttonAppearanceHolder.Collection = Me.DisplayLayout.Appearances
				End If

				Me.buttonAppearanceHolder.Appearance = value

				Me.NotifyPropChange(PropertyIds.ButtonAppearance)
			End If
		End Set
	End Property

	<Browsable(False), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public ReadOnly Property HasButtonAppearance() As Boolean
		Get
			Return Not Me.buttonAppearanceHolder Is Nothing AndAlso Me.buttonAppearanceHolder.HasAppearance
		End Get
	End Property

	Protected Function ShouldSerializeButtonAppearance() As Boolean
		Return Me.HasButtonAppearance AndAlso Me.ButtonAppearance.ShouldSerialize()
	End Function

	''' <summary>
	''' Resets the appearance of the drop down button.
	''' </summary>
	<EditorBrowsable(EditorBrowsableState.Advanced)> _
	Public Sub ResetButtonAppearance()

		If Me.HasButtonAppearance Then
			Me.buttonAppearanceHolder.Reset()

			Me.NotifyPropChange(PropertyIds.ButtonAppearance)
		End If
	End Sub

	''' <summary>
	''' Indicates the combo's state (for key mappings).
	''' </summary>
	<Browsable(False), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public ReadOnly Property CurrentState() As UltraComboState
		Get

			' Bit flags: 1 = dropped down, 2 = active row, 4 = editable (any style other than
			' DropDownList). For example, an open DropDown-style combo with an active row
			' gives 1+2+4 = 7, and a closed DropDownList without a row gives 0. The result
			' selects key mappings and allowed actions.
			Dim value As Long = 0

			' state with active row
			If Not Me.ActiveRow Is Nothing Then
				value = value Or 2L
			End If

			' dropped down state
			If Me.IsDroppedDown Then
				value = value Or 1L
			End If

			' editable state
			If Me.DropDownStyle <> UltraComboStyle.DropDownList Then

				value = value Or 4L

			End If

			Return CType(CInt(value), UltraComboState)

		End Get
	End Property

	''' <summary>
	''' Determines which areas of the combo are drawn - currently the dropdown button and the text entry area.
	''' </summary>
	<LocalizedCategory("LC_Appearance"), _
	LocalizedDescription("LDR_UltraCombo_P_DisplayMode")> Public Property DisplayStyle() As EmbeddableElementDisplayStyle
		Get
			Return Me._displayStyle
		End Get
		Set(ByVal value As EmbeddableElementDisplayStyle)
			If value <> Me._displayStyle Then
				Me._displayStyle = value

				If Not Me.UIElement Is Nothing Then
					Me.SetIdealHeight()

					Me.UIElement.DirtyChildElements()
				End If

				Me.NotifyPropChange(Infragistics.Win.UltraWinMaskedEdit.PropertyIds.DisplayStyle)
			End If
		End Set
	End Property

	Protected Function ShouldSerializeDisplayStyle() As Boolean
		Return EmbeddableElementDisplayStyle.Default <> Me._displayStyle
	End Function

	''' <summary>
	''' Resets the DisplayStyle to its default value.
	''' </summary>
	Public Sub ResetDisplayStyle()
		Me.DisplayStyle = EmbeddableElementDisplayStyle.Default
	End Sub

	''' <summary>
	''' <p class="body">The <b>DropDownStyle</b> property determines the type of list that will drop down below the combo.  The 
	''' values for this property are UltraComboStyle.DropDown, where the combo looks and acts like a standard Windows 
	''' DropDown, and UltraComboStyle.DropDownList, where the combo looks and acts like a standard Windows DropDownList.</p>
	''' </summary>
	<DefaultValue(UltraComboStyle.DropDown), LocalizedDescription("LD_UltraCombo_P_DropDownStyle"), LocalizedCategory("LC_Appearance")> Public Property DropDownStyle() As UltraComboStyle

		Get
			Return Me._dropDownStyle
		End Get
		Set(ByVal value As UltraComboStyle)
			If value <> Me._dropDownStyle Then
				' Undefined values throw before the style changes.
				If Not System.Enum.IsDefined(GetType(UltraComboStyle), value) Then
					Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_270"))
				End If

				Me._dropDownStyle = value

				Me.UIElement.DirtyChildElements()

				Me.NotifyPropChange(PropertyIds.DropDownStyle)
			End If
		End Set

	End Property

	''' <summary>
	''' EventManager manages and provides state data for the various events. The event enable properties on this object determine whether an event is currently active.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
	Browsable(False)> Public ReadOnly Property EventManager() As ComboEventManager
		Get
			If Me._eventManager Is Nothing Then
				Me._eventManager = New ComboEventManager(Me)
			End If

			Return Me._eventManager
		End Get
	End Property

	''' <summary>
	''' Provides key to action mappings. Can be used to programmatically assign new actions to
	''' keys and to remove actions from keys.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
	Browsable(False)> Public ReadOnly Property KeyActionMappings() As ComboKeyActionMappings
		Get
			If Me._keyActionMappings Is Nothing Then
				Me._keyActionMappings = New ComboKeyActionMappings()
			End If

			Return Me._keyActionMappings
		End Get
	End Property


	''' <summary>
	''' Represents the distance between displayed text and the combo's boundary.  UltraCombo property. 
	''' </summary>
	<LocalizedDescription("LD_UltraCombo_P_Padding"), _
	LocalizedCategory("LC_Appearance")> Public Property Padding() As Size
		Get
			Return Me._padding
		End Get
		Set(ByVal value As Size)

			If value <> Me._padding Then

				' Negative width or height throws; zero is accepted. Example: New Size(0, 3)
				' is valid and adds 6 to IdealHeight.
				If value.Width < 0 OrElse value.Height < 0 Then
					Throw New ArgumentOutOfRangeException(Infragistics.Shared.SR.GetString("LER_Exception_326"), value, Infragistics.Shared.SR.GetString("LER_Exception_327"))
				End If

				Me._padding = value

				Me.SetIdealHeight()

				Me.NotifyPropChange(PropertyIds.Padding)
			End If
		End Set
	End Property

	Protected Function ShouldSerializePadding() As Boolean
		' Serialized unless both dimensions equal DEFAULT_PADDING (1).
		Return Not (UltraCombo.DEFAULT_PADDING = Me._padding.Width AndAlso UltraCombo.DEFAULT_PADDING = Me._padding.Height)
	End Function

	''' <summary>
	''' Resets padding to its default value (1,1). 
	''' </summary>
	Public Sub ResetPadding()
		Me.Padding = New Size(UltraCombo.DEFAULT_PADDING, UltraCombo.DEFAULT_PADDING)
	End Sub

	Protected Overrides ReadOnly Property IsReadOnly() As Boolean
		Get
			Return Me.ReadOnly
		End Get
	End Property

	Public Property [ReadOnly]() As Boolean
		Get
			Return Me._isReadOnly
		End Get
		Set(ByVal value As Boolean)
			If value <> Me._isReadOnly Then
				Me._isReadOnly = value

				Me.SafeDirtyChildElements()

				Me.NotifyPropChange(PropertyIds.ReadOnly)
			End If
		End Set
	End Property

	Protected Function ShouldSerializeReadOnly() As Boolean
		Return Me._isReadOnly
	End Function

	''' <summary>
	''' Resets the read-only status.  Defaults to false.
	''' </summary>
	Public Sub ResetReadOnly()
		Me.ReadOnly = False
	End Sub

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
	Browsable(False)> Public ReadOnly Property Textbox() As System.Windows.Forms.TextBox
		Get
			' Nothing whenever no editable text box applies: DropDownList style, design time,
			' or during or after disposal. Otherwise InternalEditor is cast to EditorWithText.
			If Me._dropDownStyle = UltraComboStyle.DropDownList OrElse Me.DesignMode Then
				Return Nothing
			End If

			If MyBase.IsDisposed OrElse MyBase.Disposing Then
				Return Nothing
			End If

			Return CType(Me.InternalEditor, EditorWithText).TextBox
		End Get
	End Property

	''' <summary>
	''' The elements on the surface of the combo will be represented by UI elements. These elements will have logical positions relative to
	''' other elements, and may have different appearances to a degree where object properties are provided.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
	Browsable(False)> Public ReadOnly Property UIElement() As UltraComboUIElement
		Get
			If Me.element Is Nothing Then
				Me.element = New UltraComboUIElement(Me)
			End If

			Return Me.element
		End Get
	End Property

	''' <summary>
	''' Returns the currently selected value. By setting this property, the selected row will change w/o firing before/after events.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
	Browsable(False), _
	Bindable(True), _
	DefaultValue(CType(Nothing, String))> Public Property Value() As Object
		Get
			' At design time Value returns the base text and bypasses the editor.
			If Me.DesignMode Then
				Return MyBase.Text
			End If

			' selectedValue is held in editor form. Reads convert it to owner form through the
			' data filter, and writes convert back.
			Return Me.InternalEditor.GetDataFilteredDestinationValue(Me.selectedValue, ConversionDirection.EditorToOwner, Me.EditorOwner, Me)
		End Get
		Set(ByVal newValue As Object)

			newValue = Me.InternalEditor.GetDataFilteredDestinationValue(newValue, ConversionDirection.OwnerToEditor, Me.EditorOwner, Me)

			Me.ValueSetInternal(newValue)
		End Set
	End Property

	Private Sub ValueSetInternal(ByVal value As Object)

		' If the value has not changed, don't set the value into the combo
		' unless we were told not to check.
		'
		If Not Me.dontCheckValueBeingOldValue AndAlso Not value Is Nothing AndAlso Not Me.selectedValue Is Nothing AndAlso value.Equals(Me.selectedValue) Then
			Return
		End If

		' An equal value gets past this point only when dontCheckValueBeingOldValue is set.
		' Otherwise the reference must change, so swapping Nothing for a value, or a value for
		' Nothing, passes, but setting Nothing twice does not.
		If Me.dontCheckValueBeingOldValue OrElse value IsNot Me.selectedValue Then

			' Only if value is not in the process of being set.
			'
			If Me.inValueSet = False Then

				Me.inValueSet = True

				Try

					' The value is stored even while Initializing.
					' InternalDataSourceInitialized later derives index and text from it.
					Me.selectedValue = value

					' Don't set index or text until initialization is done.

					If Not Me.Initializing Then

						' The value can be null.
						'
						If Me.selectedValue Is Nothing Then
							' Nothing means no row: index -1 clears the selection and the text
							' becomes empty.
							Me.lastIndex = -1
							Me.Text = String.Empty
							CType(Me, IValueList).SelectedItemIndex = Me.lastIndex

						Else

							' GetText fills lastIndex by reference with the matching row
							' index. Its returned text is not used; the display text comes
							' from the data filter conversion below.
							CType(Me, IValueList).GetText(Me.selectedValue, Me.lastIndex)
							CType(Me, IValueList).SelectedItemIndex = Me.lastIndex


							Dim displayMember As String = Nothing

							displayMember = CType(Me.InternalEditor.GetDataFilteredDestinationValue(value, ConversionDirection.EditorToDisplay, Me.EditorOwner, Me), String)

							If Not displayMember Is Nothing Then
								If String.Compare(Me.Text, displayMember) <> 0 Then
									Me.Text = displayMember
								End If
							Else
								' When the conversion yields no display string, the value is
								' kept but shown unmatched, with empty text and no selected
								' row.
								Me.Text = String.Empty
								Me.lastIndex = -1
								CType(Me, IValueList).SelectedItemIndex = Me.lastIndex
							End If
						End If

						Me.UIElement.Invalidate()

						' The Text setter sets dontFireValueChanged so that it can raise
						' ValueChanged once itself.
						If Not Me.dontFireValueChanged Then
							Me.FireEvent(ComboEventIds.ValueChanged, New EventArgs)
						End If
					End If


				Finally
					Me.inValueSet = False
				End Try

			End If

		End If
	End Sub

	''' <summary>
	'''  Returns or sets an entity called the DataFilter, whose
	'''  <see cref='Infragistics.Win.IEditorDataFilter'>conversions</see>
	'''  are applied to values passing between the editor, its display and the 
	'''  <see cref='Infragistics.Win.UltraWinGrid.UltraCombo.Value'>Value</see>
	'''  property.
	''' </summary>
	<DefaultValue(CType(Nothing, String)), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property DataFilter() As IEditorDataFilter
		Get
			Dim f As IEditorDataFilter
			f = Me.InternalEditor.DataFilter

			' Both editors must share one filter. The setter assigns both, and the getter
			' throws if they ever differ.
			If f IsNot Me.ExternalEditor.DataFilter Then
				Throw New Exception("Internal error: internal and external editors don't have same data filter. ")
			End If

			Return f
		End Get

		Set(ByVal value As IEditorDataFilter)
			Me.InternalEditor.DataFilter = value
			Me.ExternalEditor.DataFilter = value
		End Set
	End Property

#End Region

#Region "Hidden UltraCombo properties"

	Friend ReadOnly Property AllActionsMappings() As ComboKeyActionMappings
		Get
			If Me._allActionsMappings Is Nothing Then
				Me._allActionsMappings = New ComboKeyActionMappings()
				' Holds every action, so programmatic PerformAction ignores the user's key
				' remapping and is limited only by state.
				Me._allActionsMappings.InternalLoadAllActions()
			End If

			Return Me._allActionsMappings
		End Get
	End Property

	Protected Friend Overrides ReadOnly Property ControlForGridDisplay() As Control
		Get
			If Me.dropDownControl Is Nothing Then
				' Created once on first use and disposed in Dispose.
				Me.dropDownControl = New ComboDropDownControl(Me)
			End If


			Return Me.dropDownControl
		End Get
	End Property

	''' <summary>
	''' Returns the ideal height based on the currently set font, font size, etc.
	''' </summary>
	Private ReadOnly Property IdealHeight() As Integer
		Get
			Dim measureFont As Font = Me.Font
			Dim modFont As Font = Nothing
			If Me.HasAppearance AndAlso Me.Appearance.HasFontData Then
				modFont = Me.Appearance.CreateFont(measureFont)

				If Not modFont Is Nothing Then
					measureFont = modFont
				End If
			End If

			Dim imgHeight As Integer = 0
			Dim img As Image = Nothing
			If Me.HasAppearance Then
				img = Me.Appearance.GetImage(Me.ImageList)
			End If

			If Not img Is Nothing Then
				' The image gets a 2 px margin, but padding is not added to the image height.
				imgHeight = img.Height + 2
			End If

			Dim g As Graphics = DrawUtility.GetCachedGraphics(Me)

			' "Wj" covers both ascender and descender. Example: text of 15 px with
			' Padding.Height 1 gives 15+2+2 = 19. A 16 px image needs 18, so 19 stays. With
			' borders of 2 px top and bottom the height becomes 23.
			Dim totalHeight As Integer = g.MeasureString("Wj", measureFont).ToSize().Height

			totalHeight += 2 + (Me._padding.Height * 2)

			totalHeight = Math.Max(totalHeight, imgHeight)

			' Add in the border widths
			Dim borders As UIElementBorderWidths = DrawUtility.CalculateBorderWidths(Me.BorderStyleResolved, Border3DSide.All, Me.UIElement)

			totalHeight += borders.Bottom + borders.Top

			' Only the font created from the appearance is disposed; the control's Font is not
			' owned here.
			If Not modFont Is Nothing Then
				modFont.Dispose()
			End If

			' The cached Graphics must be handed back after measuring.
			DrawUtility.ReleaseCachedGraphics(g)

			Return totalHeight

		End Get
	End Property

	Friend ReadOnly Property TextHeight() As Integer
		Get
			Dim appData As New AppearanceData()

			Dim requestedProps As AppearancePropFlags = AppearancePropFlags.FontData

			Me.ResolveAppearance(appData, requestedProps)

			Dim textFont As Font = Me.Font
			Dim modFont As Font = Nothing

			' CreateFont may return Nothing; the control's Font is then used.
			modFont = appData.CreateFont(Me.Font)

			If Not modFont Is Nothing Then
				textFont = modFont
			End If

			Dim oneLineHeight As Integer = textFont.Height

			If Not modFont Is Nothing Then
				modFont.Dispose()
			End If

			modFont = Nothing

			Return oneLineHeight

		End Get
	End Property

#End Region

#Region "Methods"

	''' <summary>
	''' Toggles the DropDown from Down to Up.
	''' </summary>
	Public Sub ToggleDropdown()
		If Me.IsDroppedDown Then
			Me.CloseUpList()
		Else
			Me.DropDownList()
		End If
	End Sub

	Friend Sub CloseUpList()

		' Without edit mode there is no editor list to close.
		If Not Me.InternalEditor.IsInEditMode Then
			Return
		End If

		Me.InternalEditor.CloseUp()

	End Sub

	Friend Sub DropDownList()

		' Focusing the control goes through OnEnter and OnGotFocus, which enter edit mode. If
		' edit mode still is not active, the list is not opened.
		If Not Me.InternalEditor.IsInEditMode Then
			MyBase.Focus()
		ElseIf Not Me.InternalEditor.Focused AndAlso Me.InternalEditor.CanFocus Then
			Me.InternalEditor.Focus()
		End If

		If Not Me.InternalEditor.IsInEditMode Then
			Return
		End If

		Me.InternalEditor.DropDown()

	End Sub

	''' <summary>
	''' Invokes the specified action.
	''' </summary>
	''' <param name="actionCode">The action to invoke.</param>
	''' <returns>True if the action resulted in a change of cell or row active state, else false.</returns>
	Public Overridable Function PerformAction(ByVal actionCode As UltraComboAction) As Boolean
		Return Me.PerformAction(actionCode, False, False)
	End Function

	''' <summary>
	''' Invokes the specified action.
	''' </summary>
	''' <param name="actionCode">The action to invoke.</param>
	''' <param name="shift">true if the Shift-key of the keyboard is pressed.</param>
	''' <param name="control">true if the Control-key of the keyboard is pressed.</param>
	''' <returns>True if the action resulted in a change of cell or row active state, else false.</returns>
	Public Overridable Function PerformAction(ByVal actionCode As UltraComboAction, ByVal shift As Boolean, ByVal control As Boolean) As Boolean
		Return Me.PerformAction(actionCode, shift, control, False)
	End Function

	Friend Function PerformAction(ByVal actionCode As UltraComboAction, ByVal shift As Boolean, ByVal control As Boolean, ByVal checkIfActionIsAllowed As Boolean) As Boolean
		' The drop-down actions bypass the mapping check and always report True.
		Select Case actionCode
			Case UltraComboAction.ToggleDropdown
				Me.ToggleDropdown()
				Return True

			Case UltraComboAction.Dropdown
				Me.DropDownList()
				Return True

			Case UltraComboAction.CloseDropdown
				Me.CloseUpList()
				Return True


		End Select

		' Check the key action mappings only when asked to; otherwise check all the
		' action mappings so the action is still allowed programmatically.
		Dim actionAllowed As Boolean = True
		' Key-driven calls honour the user's mappings; programmatic calls check the full
		' action set.
		If checkIfActionIsAllowed Then
			actionAllowed = Me.KeyActionMappings.IsActionAllowed(actionCode, CLng(CInt(Me.CurrentState)))
		Else
			actionAllowed = Me.AllActionsMappings.IsActionAllowed(actionCode, CLng(CInt(Me.CurrentState)))
		End If

		If actionAllowed Then

			Dim item As GridItemBase = Me.DisplayLayout.GetSelectableItem(Me.MapToGridAction(actionCode), shift, control)

			If Not item Is Nothing Then
				Dim strategy As ISelectionStrategy = CType(Me, ISelectionManager).GetSelectionStrategy(item)

				If Not strategy Is Nothing Then
					Dim success As Boolean = strategy.ProcessKeyBoardItem(item, shift, control)

					If success Then

						If Me.IsDroppedDown Then
							Me.DisplayLayout.RowScrollRegions(0).ScrollRowIntoView(TryCast(item, UltraGridRow))
						End If

						' Repaints at once, so the new row shows before the next key.
						MyBase.Update()

					End If

					Return success

				End If
			End If
		End If

		Return False
	End Function

	Private Function MapToGridAction(ByVal comboAction As UltraComboAction) As UltraGridAction


		Dim gridAction As UltraGridAction = UltraGridAction.NextRow

		Select Case comboAction
			Case UltraComboAction.FirstRow
				gridAction = UltraGridAction.FirstRowInGrid

			Case UltraComboAction.LastRow
				gridAction = UltraGridAction.LastRowInGrid

			Case UltraComboAction.NextRow
				gridAction = UltraGridAction.NextRow

			Case UltraComboAction.PrevRow
				gridAction = UltraGridAction.PrevRow

			Case UltraComboAction.PageDown
				gridAction = UltraGridAction.PageDownRow

			Case UltraComboAction.PageUp
				gridAction = UltraGridAction.PageUpRow

			Case Else

				' Any other action throws, including the drop-down actions handled in
				' PerformAction. The initial NextRow is never returned for them.
				Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_271"), Infragistics.Shared.SR.GetString("LE_ArgumentException_362"))

		End Select

		Return gridAction
	End Function

	''' <summary>
	''' Used to obtain a resolved appearance based on the current state
	''' </summary>
	''' <param name="appData">An AppearanceData structure that will be initialized with property values if unset in the 'ref' parameter being passed in </param>
	''' <param name="requestedProps">The properties to be resolved</param>
	Public Sub ResolveAppearance(ByRef appData As AppearanceData, ByVal requestedProps As AppearancePropFlags)
		Me.ResolveAppearanceCore(appData, requestedProps)
	End Sub

	''' <summary>
	''' Used to obtain a resolved appearance based on the current state
	''' </summary>
	''' <param name="appData">An AppearanceData structure that will be initialized with property values if unset in the 'ref' parameter being passed in </param>
	''' <param name="requestedProps">The properties to be resolved</param>
	Friend Sub ResolveAppearanceCore(ByRef appData As AppearanceData, ByRef requestedProps As AppearancePropFlags)

		' start with the appearance associated with the combo
		If Me.HasAppearance Then
			' Explicit appearance values are merged first. The defaults below only fill
			' properties that are still unset.
			Me.appearanceHolder.Appearance.MergeData(appData, requestedProps)
		End If

		If ((requestedProps And AppearancePropFlags.BackColorDisabled) <> 0) AndAlso Not appData.HasPropertyBeenSet(AppearancePropFlags.BackColorDisabled) Then
			appData.BackColorDisabled = SystemColors.Control
			' Each filled property is removed from requestedProps. That parameter is ByRef, so
			' the caller sees only what remains unresolved.
			requestedProps = requestedProps And Not AppearancePropFlags.BackColorDisabled
		End If

		If ((requestedProps And AppearancePropFlags.ForeColorDisabled) <> 0) AndAlso Not appData.HasPropertyBeenSet(AppearancePropFlags.ForeColorDisabled) Then
			appData.ForeColorDisabled = SystemColors.GrayText
			requestedProps = requestedProps And Not AppearancePropFlags.ForeColorDisabled
		End If

		If ((requestedProps And AppearancePropFlags.BackColor) <> 0) AndAlso Not appData.HasPropertyBeenSet(AppearancePropFlags.BackColor) Then
			' Read-only combos get the control colour instead of the window colour.
			If Me.IsReadOnly Then
				appData.BackColor = SystemColors.Control
			Else
				appData.BackColor = SystemColors.Window
			End If
			requestedProps = requestedProps And Not AppearancePropFlags.BackColor
		End If


		If ((requestedProps And AppearancePropFlags.BorderColor) <> 0) AndAlso Not appData.HasPropertyBeenSet(AppearancePropFlags.BorderColor) Then
			appData.BorderColor = SystemColors.WindowFrame
			requestedProps = requestedProps And Not AppearancePropFlags.BorderColor
		End If

		If ((requestedProps And AppearancePropFlags.BorderColor3DBase) <> 0) AndAlso Not appData.HasPropertyBeenSet(AppearancePropFlags.BorderColor3DBase) Then
			appData.BorderColor3DBase = SystemColors.Control
			requestedProps = requestedProps And Not AppearancePropFlags.BorderColor3DBase
		End If

		If ((requestedProps And AppearancePropFlags.ForeColor) <> 0) AndAlso Not appData.HasPropertyBeenSet(AppearancePropFlags.ForeColor) Then
			appData.ForeColor = SystemColors.WindowText
			requestedProps = requestedProps And Not AppearancePropFlags.ForeColor
		End If

		' Stops once every requested property has been resolved.
		If requestedProps = 0 Then
			Return
		End If

		If ((requestedProps And AppearancePropFlags.ImageHAlign) <> 0) AndAlso Not appData.HasPropertyBeenSet(AppearancePropFlags.ImageHAlign) Then
			appData.ImageHAlign = HAlign.Left
			' Xor clears the flag only because the condition has just proved it is set. Run
			' unconditionally, it would turn the flag back on.
			requestedProps = requestedProps Xor AppearancePropFlags.ImageHAlign
		End If

		If ((requestedProps And AppearancePropFlags.ImageVAlign) <> 0) AndAlso Not appData.HasPropertyBeenSet(AppearancePropFlags.ImageVAlign) Then
			appData.ImageVAlign = VAlign.Middle
			requestedProps = requestedProps Xor AppearancePropFlags.ImageVAlign
		End If

		If ((requestedProps And AppearancePropFlags.TextHAlign) <> 0) AndAlso Not appData.HasPropertyBeenSet(AppearancePropFlags.TextHAlign) Then
			appData.TextHAlign = HAlign.Left
			requestedProps = requestedProps Xor AppearancePropFlags.TextHAlign
		End If

		If ((requestedProps And AppearancePropFlags.TextVAlign) <> 0) AndAlso Not appData.HasPropertyBeenSet(AppearancePropFlags.TextVAlign) Then
			appData.TextVAlign = VAlign.Middle
			requestedProps = requestedProps Xor AppearancePropFlags.TextVAlign
		End If

		If (requestedProps And AppearancePropFlags.ImageBackgroundStyle) <> 0 AndAlso Not appData.HasPropertyBeenSet(AppearancePropFlags.ImageBackgroundStyle) Then
			appData.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Stretched
			requestedProps = requestedProps Xor AppearancePropFlags.ImageBackgroundStyle
		End If

		If (requestedProps And AppearancePropFlags.TextTrimming) <> 0 AndAlso Not appData.HasPropertyBeenSet(AppearancePropFlags.TextTrimming) Then
			appData.TextTrimming = Infragistics.Win.TextTrimming.None
			requestedProps = requestedProps Xor AppearancePropFlags.TextTrimming
		End If

	End Sub


	Friend Sub InternalDataSourceInitialized()

		' A value set before data was bound keeps its selectedValue. Once rows exist, its
		' index and text are looked up here.
		If Not Me.selectedValue Is Nothing Then
			' Set the text first so the value is not cleared.
			'
			If Me.Text Is Nothing OrElse Me.Text.Length <= 0 Then

				' Also synchronize the index
				'
				CType(Me, IValueList).GetText(Me.selectedValue, Me.lastIndex)
				CType(Me, IValueList).SelectedItemIndex = Me.lastIndex

				Dim displayMember As String = ""
				displayMember = CStr(Me.InternalEditor.GetDataFilteredDestinationValue(Me.selectedValue, ConversionDirection.EditorToDisplay, Me.EditorOwner, Me))
				Me.Text = If(displayMember IsNot Nothing, displayMember, Nothing)
			End If

		End If
	End Sub

	Private Sub SetIdealHeight()
		' Height changes only under AutoSize; otherwise the height set by the user is kept.
		If Me.AutoSize Then
			' set the base class height to our ideal one
			MyBase.Height = Me.IdealHeight
		End If
	End Sub
#End Region

#Region "Events"


#Region "Combo Specific Events"

	''' <summary>
	''' Occurs when the layout is initialized.
	''' </summary>
	<LocalizedDescription("LD_UltraCombo_E_InitializeLayout")> _
	Public Custom Event InitializeLayout As InitializeLayoutEventHandler
		AddHandler(ByVal value As InitializeLayoutEventHandler)
			' Handlers live in the shared Events list, keyed by the static objects below, so
			' events nobody subscribes to hold no storage.
			MyBase.Events.AddHandler(EVENT_INTIALIZELAYOUT, value)
		End AddHandler
		RemoveHandler(ByVal value As InitializeLayoutEventHandler)
			MyBase.Events.RemoveHandler(EVENT_INTIALIZELAYOUT, value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As InitializeLayoutEventArgs)
			Dim handler As InitializeLayoutEventHandler = CType(MyBase.Events(EVENT_INTIALIZELAYOUT), InitializeLayoutEventHandler)
			If handler IsNot Nothing Then
				handler.Invoke(sender, e)
			End If
		End RaiseEvent
	End Event

	''' <summary>
	''' Occurs when a row is initialized.
	''' </summary>
	<LocalizedDescription("LD_UltraCombo_E_InitializeRow")> _
	Public Custom Event InitializeRow As InitializeRowEventHandler
		AddHandler(ByVal value As InitializeRowEventHandler)
			MyBase.Events.AddHandler(EVENT_INTIALIZEROW, value)
		End AddHandler
		RemoveHandler(ByVal value As InitializeRowEventHandler)
			MyBase.Events.RemoveHandler(EVENT_INTIALIZEROW, value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As InitializeRowEventArgs)
			Dim handler As InitializeRowEventHandler = CType(MyBase.Events(EVENT_INTIALIZEROW), InitializeRowEventHandler)
			If handler IsNot Nothing Then
				handler.Invoke(sender, e)
			End If
		End RaiseEvent
	End Event

	''' <summary>
	''' AfterDropDown is fired after the UltraCombo drop down list is opened. 
	''' </summary>
	<LocalizedDescription("LD_UltraCombo_E_AfterDropDown")> _
	Public Custom Event AfterDropDown As EventHandler
		AddHandler(ByVal value As EventHandler)
			MyBase.Events.AddHandler(EVENT_AFTERDROPDOWN, value)
		End AddHandler
		RemoveHandler(ByVal value As EventHandler)
			MyBase.Events.RemoveHandler(EVENT_AFTERDROPDOWN, value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
			Dim handler As EventHandler = CType(MyBase.Events(EVENT_AFTERDROPDOWN), EventHandler)
			If handler IsNot Nothing Then
				handler.Invoke(sender, e)
			End If
		End RaiseEvent
	End Event

	''' <summary>
	''' AfterCloseUp is fired after the UltraCombo drop down list is closed.
	'''  This event is always fired regardless of whether the dropdown list was closed via the keyboard or mouse.
	''' </summary>
	<LocalizedDescription("LD_UltraCombo_E_AfterCloseUp")> _
	Public Custom Event AfterCloseUp As EventHandler
		AddHandler(ByVal value As EventHandler)
			MyBase.Events.AddHandler(EVENT_AFTERCLOSEUP, value)
		End AddHandler
		RemoveHandler(ByVal value As EventHandler)
			MyBase.Events.RemoveHandler(EVENT_AFTERCLOSEUP, value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
			Dim handler As EventHandler = CType(MyBase.Events(EVENT_AFTERCLOSEUP), EventHandler)
			If handler IsNot Nothing Then
				handler.Invoke(sender, e)
			End If
		End RaiseEvent
	End Event

	''' <summary>
	''' BeforeDropDown is fired prior to the UltraCombo dropdown list opening.
	'''  This event is always fired regardless of whether the dropdown list was opened via the keyboard or mouse. Setting the cancel value to True will cancel the dropdown
	''' </summary>
	<LocalizedDescription("LD_UltraCombo_E_BeforeDropDown")> _
	Public Custom Event BeforeDropDown As CancelEventHandler
		AddHandler(ByVal value As CancelEventHandler)
			MyBase.Events.AddHandler(EVENT_BEFOREDROPDOWN, value)
		End AddHandler
		RemoveHandler(ByVal value As CancelEventHandler)
			MyBase.Events.RemoveHandler(EVENT_BEFOREDROPDOWN, value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As CancelEventArgs)
			Dim handler As CancelEventHandler = CType(MyBase.Events(EVENT_BEFOREDROPDOWN), CancelEventHandler)
			If handler IsNot Nothing Then
				handler.Invoke(sender, e)
			End If
		End RaiseEvent
	End Event

	''' <summary>
	''' RowSelected is fired when a row has been selected.
	''' </summary>
	<LocalizedDescription("LD_UltraCombo_E_RowSelected")> _
	Public Custom Event RowSelected As RowSelectedEventHandler
		AddHandler(ByVal value As RowSelectedEventHandler)
			MyBase.Events.AddHandler(EVENT_ROWSELECTED, value)
		End AddHandler
		RemoveHandler(ByVal value As RowSelectedEventHandler)
			MyBase.Events.RemoveHandler(EVENT_ROWSELECTED, value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As RowSelectedEventArgs)
			Dim handler As RowSelectedEventHandler = CType(MyBase.Events(EVENT_ROWSELECTED), RowSelectedEventHandler)
			If handler IsNot Nothing Then
				handler.Invoke(sender, e)
			End If
		End RaiseEvent
	End Event

	''' <summary>
	''' Event that is fired whenever the Value of the combo changes.
	''' </summary>
	''' <remarks>
	''' <p class="body">When the Value is set to <b>Nothing</b>, or when the selected row is cleared (deselected)
	''' this event is fired, however there is no row to pass to this event, so the ValueChanged event is the
	''' best place to handle these situations when the app wants to do something based on the selected
	''' row or whether a selected row is present.</p>
	''' </remarks>
	<LocalizedDescription("LD_UltraCombo_E_ValueChanged")> _
	Public Custom Event ValueChanged As EventHandler
		AddHandler(ByVal value As EventHandler)
			MyBase.Events.AddHandler(EVENT_VALUECHANGED, value)
		End AddHandler
		RemoveHandler(ByVal value As EventHandler)
			MyBase.Events.RemoveHandler(EVENT_VALUECHANGED, value)
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
			Dim handler As EventHandler = CType(MyBase.Events(EVENT_VALUECHANGED), EventHandler)
			If handler IsNot Nothing Then
				handler.Invoke(sender, e)
			End If
		End RaiseEvent
	End Event

#End Region


#Region "Event Firing routine"

	Friend Sub FireEvent(ByVal id As ComboEventIds, ByVal e As EventArgs)

		' see if we can fire this event
		If Not Me.EventManager.CanFireEvent(id) Then
			Return
		End If

		' Unknown ids are ignored rather than dispatched.
		If Not [Enum].IsDefined(GetType(ComboEventIds), id) Then
			Return
		End If

		' IsEventInProgress and InInitializeLayout read this counter. The Finally keeps it
		' balanced when a handler throws.
		Me.EventManager.IncrementInProgress(id)

		Try

			' call the virtual method corresponding to this event
			Select Case id

				Case ComboEventIds.AfterDropDown
					Me.OnAfterDropDown(e)

				Case ComboEventIds.AfterCloseUp
					Me.OnAfterCloseUp(e)

				Case ComboEventIds.BeforeDropDown
					Me.OnBeforeDropDown(TryCast(e, CancelEventArgs))


				Case ComboEventIds.InitializeLayout
					Me.OnInitializeLayout(TryCast(e, InitializeLayoutEventArgs))

				Case ComboEventIds.InitializeRow
					Me.OnInitializeRow(TryCast(e, InitializeRowEventArgs))

				Case ComboEventIds.RowSelected
					Me.OnRowSelected(TryCast(e, RowSelectedEventArgs))

				Case ComboEventIds.ValueChanged
					Me.OnValueChanged(e)

			End Select

		Finally
			Me.EventManager.DecrementInProgress(id)
		End Try
	End Sub

	Protected Overrides Sub FireAfterCloseUp()
		' Event args are created only when someone has subscribed.
		Dim handler As EventHandler = CType(Me.Events(UltraCombo.EVENT_AFTERCLOSEUP), EventHandler)

		If Not handler Is Nothing Then
			Me.FireEvent(ComboEventIds.AfterCloseUp, New EventArgs)
		End If
	End Sub

	Protected Overrides Sub FireAfterDropDown()
		Dim handler As EventHandler = CType(Me.Events(UltraCombo.EVENT_AFTERDROPDOWN), EventHandler)

		If Not handler Is Nothing Then
			Me.FireEvent(ComboEventIds.AfterDropDown, New EventArgs)
		End If
	End Sub

	Protected Overrides Function FireBeforeDropDown() As Boolean
		Dim handler As CancelEventHandler = CType(Me.Events(UltraCombo.EVENT_BEFOREDROPDOWN), CancelEventHandler)

		'If there are handlers then fire the event.
		If Not handler Is Nothing Then
			Dim eventArgs As New CancelEventArgs()
			Me.FireEvent(ComboEventIds.BeforeDropDown, eventArgs)
			' Cancel = True from any handler stops the drop-down. With no handlers it never
			' cancels.
			Return eventArgs.Cancel
		End If

		Return False
	End Function

	Protected Friend Overrides Sub FireInitializeLayout(ByVal e As InitializeLayoutEventArgs)
		' Base processing runs before handlers receive InitializeLayout.
		MyBase.FireInitializeLayout(e)

		Me.FireEvent(ComboEventIds.InitializeLayout, e)
	End Sub

	Protected Overrides Sub FireRowSelected(ByVal e As RowSelectedEventArgs)
		Dim handler As RowSelectedEventHandler = CType(Me.Events(UltraCombo.EVENT_ROWSELECTED), RowSelectedEventHandler)
		'If there are handlers then fire the event.
		If Not handler Is Nothing Then
			Me.FireEvent(ComboEventIds.RowSelected, e)
		End If
	End Sub

	Protected Friend Overrides Sub FireInitializeRow(ByVal e As InitializeRowEventArgs)
		Dim handler As InitializeRowEventHandler = CType(Me.Events(UltraCombo.EVENT_INTIALIZEROW), InitializeRowEventHandler)
		'If there are handlers then fire the event.
		If Not handler Is Nothing Then
			Me.FireEvent(ComboEventIds.InitializeRow, e)
		End If
	End Sub


	Protected Overrides Sub OnMouseEnterElement(ByVal e As UIElementEventArgs)
		If Not Me.EventManager.CanFireEvent(ComboEventIds.MouseEnterElement) Then
			Return
		End If

		Me.EventManager.IncrementInProgress(ComboEventIds.MouseEnterElement)

		Try
			MyBase.OnMouseEnterElement(e)
			'If a mouse handler throws an exception we decrement the
			'in-progress count before rethrowing
		Catch
			' The counter is decremented on both paths, and the exception is rethrown
			' unchanged.
			Me.EventManager.DecrementInProgress(ComboEventIds.MouseEnterElement)
			Throw
		End Try

		Me.EventManager.DecrementInProgress(ComboEventIds.MouseEnterElement)
	End Sub

	Protected Overrides Sub OnMouseLeaveElement(ByVal e As UIElementEventArgs)
		If Not Me.EventManager.CanFireEvent(ComboEventIds.MouseLeaveElement) Then
			Return
		End If

		Me.EventManager.IncrementInProgress(ComboEventIds.MouseLeaveElement)

		Try
			MyBase.OnMouseLeaveElement(e)
			'If a mouse handler throws an exception we decrement the
			'in-progress count before rethrowing
		Catch
			' The counter is decremented on both paths, and the exception is rethrown
			' unchanged.
			Me.EventManager.DecrementInProgress(ComboEventIds.MouseLeaveElement)
			Throw
		End Try

		Me.EventManager.DecrementInProgress(ComboEventIds.MouseLeaveElement)
	End Sub

#End Region ' Event Firing routine

#Region "OnXXX Event Methods for Firing Events"

	Protected Overridable Sub OnValueChanged(ByVal e As EventArgs)
		Dim valueChangedHandler As EventHandler = CType(Me.Events(UltraCombo.EVENT_VALUECHANGED), EventHandler)
		If Not valueChangedHandler Is Nothing Then
			valueChangedHandler.Invoke(Me, e)
		End If
	End Sub

	Protected Overridable Sub OnInitializeLayout(ByVal e As InitializeLayoutEventArgs)
		Dim initializeLayoutHandler As InitializeLayoutEventHandler = CType(Me.Events(UltraCombo.EVENT_INTIALIZELAYOUT), InitializeLayoutEventHandler)
		If Not initializeLayoutHandler Is Nothing Then
			initializeLayoutHandler.Invoke(Me, e)
		End If
	End Sub

	Protected Overridable Sub OnAfterDropDown(ByVal e As EventArgs)
		Dim afterDropDownHandler As EventHandler = CType(Me.Events(UltraCombo.EVENT_AFTERDROPDOWN), EventHandler)
		If Not afterDropDownHandler Is Nothing Then
			afterDropDownHandler.Invoke(Me, e)
		End If
	End Sub

	Protected Overridable Sub OnAfterCloseUp(ByVal e As EventArgs)
		Dim afterCloseUpHandler As EventHandler = CType(Me.Events(UltraCombo.EVENT_AFTERCLOSEUP), EventHandler)
		If Not afterCloseUpHandler Is Nothing Then
			afterCloseUpHandler.Invoke(Me, e)
		End If
	End Sub

	Protected Overridable Sub OnBeforeDropDown(ByVal e As CancelEventArgs)
		Dim beforeDropDownHandler As CancelEventHandler = CType(Me.Events(UltraCombo.EVENT_BEFOREDROPDOWN), CancelEventHandler)
		If Not beforeDropDownHandler Is Nothing Then
			beforeDropDownHandler.Invoke(Me, e)
		End If
	End Sub

	Protected Overridable Sub OnRowSelected(ByVal e As RowSelectedEventArgs)
		Dim rowSelectedHandler As RowSelectedEventHandler = CType(Me.Events(UltraCombo.EVENT_ROWSELECTED), RowSelectedEventHandler)
		If Not rowSelectedHandler Is Nothing Then
			rowSelectedHandler.Invoke(Me, e)
		End If
	End Sub

	Protected Overridable Sub OnInitializeRow(ByVal e As InitializeRowEventArgs)
		Dim initializeRowHandler As InitializeRowEventHandler = CType(Me.Events(UltraCombo.EVENT_INTIALIZEROW), InitializeRowEventHandler)
		If Not initializeRowHandler Is Nothing Then
			initializeRowHandler.Invoke(Me, e)
		End If
	End Sub

#End Region ' OnXXX Event Methods for Firing Events


#End Region ' Events

#Region "Licensing"

	<Editor(GetType(AboutDialogEditor), GetType(UITypeEditor)), _
	DesignOnly(True), _
	LocalizedDescription("LD_UltraCombo_P_About"), _
	LocalizedCategory("LC_Design"), _
	EditorBrowsable(EditorBrowsableState.Never), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
	ParenthesizePropertyName(True)> _
	Public ReadOnly Property About() As Object Implements Infragistics.Shared.IUltraLicensedComponent.About
		Get
			Return Nothing
		End Get
	End Property

	Private ReadOnly Property IUltraLicensedComponent_License() As Infragistics.Shared.UltraLicense Implements Infragistics.Shared.IUltraLicensedComponent.License
		Get
			Return Me.license
		End Get
	End Property

#End Region ' Licensing

#Region "Private/Internal Vars, Properties and Methods"

	Friend Shared DEFAULT_PADDING As Integer = 1

	Private license As Infragistics.Shared.UltraLicense

	Private _keyActionMappings As ComboKeyActionMappings
	Private _eventManager As ComboEventManager
	Private element As UltraComboUIElement
	Private dropDownControl As ComboDropDownControl
	Private appearanceHolder As AppearanceHolder
	Private _autoSize As Boolean
	Private Shared ReadOnly EVENT_INTIALIZELAYOUT As New Object
	Private Shared ReadOnly EVENT_INTIALIZEROW As New Object
	Private Shared ReadOnly EVENT_AFTERDROPDOWN As New Object
	Private Shared ReadOnly EVENT_AFTERCLOSEUP As New Object
	Private Shared ReadOnly EVENT_BEFOREDROPDOWN As New Object
	Private Shared ReadOnly EVENT_ROWSELECTED As New Object
	Private Shared ReadOnly EVENT_VALUECHANGED As New Object
	Private _dropDownStyle As UltraComboStyle
	Private _borderStyle As UIElementBorderStyle
	Private _padding As Size
	Private lastIndex As Integer
	Private selectedValue As Object
	Private _autoEdit As Boolean		 ' determines whether user can enter edit mode in combo
	Private inValueSet As Boolean
	Private inSetText As Boolean
	Private dontCheckValueBeingOldValue As Boolean
	Private _allActionsMappings As ComboKeyActionMappings
	Private hasOnEnterBeenCalled As Boolean

	Private inTextChangedEvent As Boolean

	' Allows cell activation operations to avoid giving focus
	' to the embedded editor.
	Friend dontGiveFocusToTextBox As Boolean

	Private _displayStyle As EmbeddableElementDisplayStyle

	Private dontFireValueChanged As Boolean

	Private _isReadOnly As Boolean
	Private buttonAppearanceHolder As AppearanceHolder

	' Track this within the OnLeave.
	'
	Private inOnLeaveMethod As Boolean

	' Track whether we are in the process of entering in the OnEnter.
	'
	Private inOnEnterMethod As Boolean

	Private preventOnTextChanged As Boolean

	Private initializingText As Boolean

	Private valueListOwner As Infragistics.Win.IValueListOwner

	Private initializingEditorValue As Boolean

	Friend Sub SafeDirtyChildElements()
		' Does nothing before the UI element exists, unlike UIElement, which would create it.
		If Not Me.element Is Nothing Then
			Me.element.DirtyChildElements(True)
		End If
	End Sub

	#Region "UltraCombo As EditorOwner"

	Private _internalEditor As UltraGridComboEditor
	Private _externalEditor As UltraGridComboEditor
	Private _editorOwner As UltraGridComboEditorOwner

	Friend Function InternalIsInputKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
		Return Me.IsInputKey(keyData)
	End Function

	Friend ReadOnly Property EditorOwner() As UltraGridComboEditorOwner
		Get
			' Once disposal has started, these lazy properties return Nothing instead of
			' creating objects. Callers during teardown must allow for that.
			If Me._editorOwner Is Nothing AndAlso Not MyBase.IsDisposed AndAlso Not MyBase.Disposing Then
				Me._editorOwner = New UltraGridComboEditorOwner(Me)
			End If

			Return Me._editorOwner
		End Get
	End Property

	Friend ReadOnly Property InternalEditor() As UltraGridComboEditor
		Get
			If Me._internalEditor Is Nothing AndAlso Not MyBase.IsDisposed AndAlso Not MyBase.Disposing Then
				' Every handler attached here is removed in Dispose.
				Me._internalEditor = New UltraGridComboEditor(Me)

				' subscribe to the editor events
				AddHandler Me._internalEditor.KeyDown, AddressOf Me.OnEditorKeyDown
				AddHandler Me._internalEditor.KeyPress, AddressOf Me.OnEditorKeyPress
				AddHandler Me._internalEditor.KeyUp, AddressOf Me.OnEditorKeyUp
				AddHandler Me._internalEditor.ValueChanged, AddressOf Me.OnEditorValueChanged

				' In order to support accessibility we need to
				' know when the editor has gone into or out of edit mode.
				'
				AddHandler Me._internalEditor.AfterEnterEditMode, AddressOf Me.OnAfterEditorEnterEditMode
				AddHandler Me._internalEditor.AfterExitEditMode, AddressOf Me.OnAfterEditorExitEditMode
			End If

			Return Me._internalEditor
		End Get
	End Property

	Friend ReadOnly Property ExternalEditor() As UltraGridComboEditor
		Get
			If Me._externalEditor Is Nothing AndAlso Not MyBase.IsDisposed AndAlso Not MyBase.Disposing Then
				' The external editor is a clone bound to the same owner. It is what
				' IProvidesEmbeddableEditor hands out, so other hosts never receive the
				' combo's own editor.
				Me._externalEditor = CType(Me.InternalEditor.Clone(Me.EditorOwner), UltraGridComboEditor)
			End If

			Return Me._externalEditor
		End Get
	End Property

	#Region "IProvidesEmbeddableEditor Interface Implementation"
	Private ReadOnly Property IProvidesEmbeddableEditor_Editor() As Infragistics.Win.EmbeddableEditorBase Implements Infragistics.Win.IProvidesEmbeddableEditor.Editor
		Get
			Return Me.ExternalEditor
		End Get
	End Property

	#End Region ' IProvidesEmbeddableEditor Interface Implementation

	Friend Sub OnEditorKeyDown(ByVal sender As Object, ByVal args As KeyEventArgs)
		' Editor keys are raised as the combo's KeyDown first. A handler that sets Handled
		' stops all further processing.
		MyBase.OnKeyDown(args)

		If args.Handled Then
			Return
		End If

		Dim exitedEditMode As Boolean = False

		' Tab always ends editing here and skips the editor's own key handling below.
		If args.KeyData = Keys.Tab OrElse args.KeyData = (Keys.Tab Or Keys.Shift) Then

			exitedEditMode = True
			If Me.InternalEditor.IsInEditMode Then
				Me.InternalEditor.ExitEditMode(True, True)
			End If

			Dim forward As Boolean = True

			If (args.KeyData And Keys.Shift) = Keys.Shift Then
				forward = False
			End If

			' When on a user control, let the dialog key processing move the focus
			' while preventing the focus from going back into the editor.
			If UltraCombo.IsOnUserControl(Me) Then
				Dim oldVal As Boolean = Me.dontGiveFocusToTextBox

				Try
					' Stops edit mode from being re-entered while focus returns to the combo,
					' so ProcessDialogKey moves on from the combo and not from the editor's
					' text box.
					Me.dontGiveFocusToTextBox = True

					' If the combo cannot take focus, Tab is left unhandled.
					If Not Me.Focus() Then
						Return
					End If

					args.Handled = Me.ProcessDialogKey(args.KeyData)
				Finally
					Me.dontGiveFocusToTextBox = oldVal
				End Try
			Else
				Me.SetFocusToNextControl(forward)
			End If


		End If

		If exitedEditMode Then
			Return
		End If

		CType(Me.InternalEditor, IEmbeddableTextBoxListener).OnKeyDown(args)
	End Sub

	Friend Sub OnEditorKeyPress(ByVal sender As Object, ByVal args As KeyPressEventArgs)
		MyBase.OnKeyPress(args)
	End Sub

	Friend Sub OnEditorKeyUp(ByVal sender As Object, ByVal args As KeyEventArgs)
		MyBase.OnKeyUp(args)
	End Sub

	Friend Shared Function IsOnUserControl(ByVal control As Control) As Boolean
		If control Is Nothing Then
			Return False
		End If


		Try

			Dim permission As New UIPermission(UIPermissionWindow.AllWindows)
			' Walking Parent needs UI permission under partial trust. If it is refused, the
			' method answers False.
			permission.Assert()

			Dim parent As Control = control.Parent

			' Checks every ancestor, unlike ShouldEnterEditModeOnFocus, which checks only the
			' direct parent.
			While Not parent Is Nothing
				If TypeOf parent Is UserControl Then
					Return True
				End If

				parent = parent.Parent
			End While
		Catch
			' Catch the security exception that might be thrown
			' under the partial trust scenarios when we don't
			' have the enough permissions to access the parent.
			Return False
		End Try

		Return False
	End Function

	Friend Sub OnEditorValueChanged(ByVal sender As Object, ByVal e As EventArgs)
		' Copies the edit text into Text with TextChanged still raised.
		Me.InitializeText(Me.InternalEditor.CurrentEditText, False)
	End Sub

	Private Sub InitializeText(ByVal text As String, ByVal preventTextChangedEvent As Boolean)
		' Both flags are saved and restored rather than cleared, so a nested call leaves the
		' outer call's state intact.
		Dim wasPreventingTextChanged As Boolean = Me.preventOnTextChanged

		Me.preventOnTextChanged = preventTextChangedEvent

		Dim wasInitializingText As Boolean = Me.initializingText


		Me.initializingText = True

		Try
			Me.Text = text

		Finally
			Me.initializingText = wasInitializingText
			Me.preventOnTextChanged = wasPreventingTextChanged
		End Try
	End Sub

	Friend ReadOnly Property BaseText() As String
		Get
			Return MyBase.Text
		End Get
	End Property

	Friend Enum TextBoxEvent
		Click
		DoubleClick
		MouseDown
		MouseMove
		MouseUp
		MouseHover
		MouseWheel
	End Enum

	Friend Sub InvokeTextBoxEvent(ByVal eventId As TextBoxEvent, ByVal e As EventArgs)
		Select Case eventId
			Case TextBoxEvent.Click
				MyBase.OnClick(e)

			Case TextBoxEvent.DoubleClick
				MyBase.OnDoubleClick(e)

			Case TextBoxEvent.MouseDown
				MyBase.OnMouseDown(CType(e, MouseEventArgs))

			Case TextBoxEvent.MouseMove
				MyBase.OnMouseMove(CType(e, MouseEventArgs))

			Case TextBoxEvent.MouseUp
				MyBase.OnMouseUp(CType(e, MouseEventArgs))

			Case TextBoxEvent.MouseHover
				MyBase.OnMouseHover(e)

			Case TextBoxEvent.MouseWheel
				MyBase.OnMouseWheel(CType(e, MouseEventArgs))
		End Select
	End Sub

	Private ReadOnly Property ShouldEnterEditModeOnFocus() As Boolean
		Get
			If Me.hasOnEnterBeenCalled Then
				Return True
			End If

			Dim permission As New UIPermission(UIPermissionWindow.AllWindows)

			Try
				permission.Assert()

				' Without a prior Enter, only a direct UserControl parent allows entering edit
				' mode on focus.
				Return Not MyBase.Parent Is Nothing AndAlso TypeOf MyBase.Parent Is UserControl
			Catch ex As System.Security.SecurityException
				' If the permission check fails, edit mode is entered.
				Return True
			End Try
		End Get
	End Property

	Private Sub OnAfterEditorEnterEditMode(ByVal sender As Object, ByVal e As EventArgs)
		' Screen readers are told the children may have changed each time edit mode starts or
		' ends.
		Me.AccessibilityNotifyClientsInternal(AccessibleEvents.Reorder, -1)
	End Sub

	Private Sub OnAfterEditorExitEditMode(ByVal sender As Object, ByVal e As EventArgs)
		Me.AccessibilityNotifyClientsInternal(AccessibleEvents.Reorder, -1)
	End Sub

	#End Region ' UltraCombo As EditorOwner

#End Region ' Private/Internal Vars, Properties and Methods

#Region "Accessibility"

	Protected Friend Overrides Function CreateAccessibilityInstance(ByVal relatedObject As Object) As AccessibleObject
		' The combo and its drop-down control get separate accessible objects.
		If relatedObject Is Me Then
			Return New UltraCombo.UltraComboAccessibleObject(Me)
		End If

		If TypeOf relatedObject Is ComboDropDownControl Then
			Return New UltraGridBase.UltraGridBaseAccessibleObject(Me)
		End If

		Return MyBase.CreateAccessibilityInstance(relatedObject)
	End Function

	Protected Class UltraComboAccessibleObject
		Inherits UltraControlBase.UltraControlAccessibleObject

		Private editor As AccessibleObject = Nothing

		Public Sub New(ByVal ownerControl As UltraCombo)
			MyBase.New(ownerControl)
		End Sub

		Public Overrides Property Name() As String
			Get
				Dim accName As String = MyBase.Name

				' Without an explicit name, the editor child's name is used.
				If accName Is Nothing AndAlso Me.GetChildCount() > 0 Then
					accName = Me.GetChild(0).Name
				End If

				Return accName
			End Get
			Set(ByVal value As String)
				MyBase.Name = value
			End Set
		End Property

		Public Overrides ReadOnly Property Role() As AccessibleRole
			Get
				' An explicit AccessibleRole wins; otherwise the editor's role is used.
				If MyBase.Owner.AccessibleRole <> AccessibleRole.Default Then
					Return MyBase.Owner.AccessibleRole
				End If

				If Me.GetChildCount() > 0 Then
					Return Me.GetChild(0).Role
				End If

				Return MyBase.Role
			End Get
		End Property

		Public Overrides Function GetChild(ByVal index As Integer) As AccessibleObject
			If index = 0 Then
				' Child 0 is always the editor's accessible object, created once and cached.
				If Me.editor Is Nothing Then
					Dim combo As UltraCombo = CType(MyBase.Owner, UltraCombo)
					Me.editor = combo.InternalEditor.CreateAccessibilityInstance(Me, combo.EditorOwner, MyBase.Owner)
				End If

				Return Me.editor
			End If

			index -= 1

			' Index 1 maps to the selected row when one exists.
			If index = 0 AndAlso Not CType(MyBase.Owner, UltraCombo).SelectedRow Is Nothing Then
				Return Me.GetSelected()
			End If

			If Not CType(MyBase.Owner, UltraCombo).SelectedRow Is Nothing Then
				index -= 1
			End If

			Return MyBase.GetChild(index)
		End Function

		Public Overrides Function GetChildCount() As Integer
			Return MyBase.GetChildCount() + 1
		End Function

		Public Overrides Function GetFocused() As AccessibleObject
			' Focus queries go to the editor while the combo has focus.
			If MyBase.Owner.Focused Then
				Return Me.GetChild(0).GetFocused()
			End If

			Return MyBase.GetFocused()
		End Function

		Public Overrides Function GetSelected() As AccessibleObject
			Return Me.GetChild(0).GetSelected()
		End Function
	End Class

#End Region ' Accessibility

End Class
