Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Runtime.Serialization

Imports Infragistics.Shared
Imports Infragistics.Shared.Serialization
Imports Infragistics.Win

#Region "GridItemBase Object class"

''' <summary>
''' GridItemBase is the base class for all selectable and activateable items within the grid.
''' </summary>
Public MustInherit Class GridItemBase
	Inherits SubObjectBase
	Implements ISelectableItem


	#Region "Private Member Variables"

	Protected selectedValue As Boolean = False

	#End Region

	Protected Sub New()
	End Sub

	#Region "GetUIElement Methods"

	Public Function GetUIElement() As UIElement
		' These overloads fill in the grid's active row and/or column scroll region for any
		' region not supplied.
		Return Me.GetUIElement(Me.Band.Layout.Grid.ActiveRowScrollRegion)
	End Function

	Public Function GetUIElement(ByVal rsr As RowScrollRegion) As UIElement
		Return Me.GetUIElement(rsr, Me.Band.Layout.Grid.ActiveColScrollRegion)
	End Function

	Public Function GetUIElement(ByVal csr As ColScrollRegion) As UIElement
		Return Me.GetUIElement(Me.Band.Layout.Grid.ActiveRowScrollRegion, csr)
	End Function

	Public Function GetUIElement(ByVal rsr As RowScrollRegion, ByVal csr As ColScrollRegion) As UIElement
		Return Me.GetUIElement(rsr, csr, True)
	End Function

	Public MustOverride Function GetUIElement(ByVal rsr As RowScrollRegion, ByVal csr As ColScrollRegion, ByVal verifyElements As Boolean) As UIElement

	#End Region

	#Region "InvalidateItem Methods"

	''' <summary>
	''' All InvalidateItem overloads pass recalcRects False unless it is given explicitly, so by
	''' default only a repaint is requested.
	''' </summary>
	Friend Sub InvalidateItem(ByVal rsr As RowScrollRegion, ByVal csr As ColScrollRegion)
		Me.InvalidateItem(rsr, csr, False)
	End Sub

	Friend Sub InvalidateItem(ByVal rsr As RowScrollRegion)

		Me.InvalidateItem(rsr, Me.Band.Layout.Grid.ActiveColScrollRegion, False)
	End Sub

	Friend Sub InvalidateItem(ByVal csr As ColScrollRegion)
		Me.InvalidateItem(Me.Band.Layout.Grid.ActiveRowScrollRegion, csr, False)
	End Sub

	Friend Sub InvalidateItem()
		Me.InvalidateItem(Me.Band.Layout.Grid.ActiveRowScrollRegion, Me.Band.Layout.Grid.ActiveColScrollRegion, False)
	End Sub

	Friend Sub InvalidateItem(ByVal recalcRects As Boolean)
		Me.InvalidateItem(Me.Band.Layout.Grid.ActiveRowScrollRegion, Me.Band.Layout.Grid.ActiveColScrollRegion, recalcRects)
	End Sub

	Friend Sub InvalidateItem(ByVal rsr As RowScrollRegion, ByVal csr As ColScrollRegion, ByVal recalcRects As Boolean)
		' Invalidation is skipped while the grid reports IsUpdating. The updating check is
		' only made when the band, layout and grid are all present.
		If Not Me.Band Is Nothing AndAlso Not Me.Band.Layout Is Nothing Then
			If Not Me.Band.Layout.Grid Is Nothing AndAlso Me.Band.Layout.Grid.IsUpdating Then
				Return
			End If
		End If

		' The public overloads pass True for verifyElements, but this call passes False.
		Dim element As UIElement = Me.GetUIElement(rsr, csr, False)

		If Not element Is Nothing Then
			' When recalcRects is True, child elements are marked dirty so their positions are
			' recalculated. Otherwise only the element is invalidated.
			If recalcRects Then
				' Recalc the positions of the child elements as well
				element.DirtyChildElements()
			Else
				element.Invalidate()
			End If

		End If
	End Sub

	Friend Sub InvalidateItemAllRegions()
		Me.InvalidateItemAllRegions(False) ' recalc rect
	End Sub

	Friend Sub InvalidateItemAllRegions(ByVal recalcRects As Boolean)
		If Not Me.Band Is Nothing AndAlso Not Me.Band.Layout Is Nothing Then
			If Not Me.Band.Layout.Grid Is Nothing AndAlso Me.Band.Layout.Grid.IsUpdating Then
				Return
			End If
		End If

		Dim rowRegions As RowScrollRegionsCollection = Me.Band.Layout.RowScrollRegions
		Dim colRegions As ColScrollRegionsCollection = Me.Band.Layout.ColScrollRegions
		Dim rsrLoop, csrLoop As Integer

		' The item is invalidated once for every pair of row and column regions that are
		' present, not hidden, and have an Extent of at least 1. For example, 2 such row
		' regions and 3 such column regions give 6 InvalidateItem calls. Hidden or zero-extent
		' regions are skipped.
		For rsrLoop = 0 To rowRegions.Count - 1
			If Not rowRegions(rsrLoop) Is Nothing AndAlso Not rowRegions(rsrLoop).Hidden _
				AndAlso rowRegions(rsrLoop).Extent >= 1 Then

				For csrLoop = 0 To colRegions.Count - 1
					If Not colRegions(csrLoop) Is Nothing AndAlso Not colRegions(csrLoop).Hidden _
						AndAlso colRegions(csrLoop).Extent >= 1 Then

						Me.InvalidateItem(rowRegions(rsrLoop), colRegions(csrLoop), recalcRects)
					End If
				Next csrLoop
			End If
		Next rsrLoop
	End Sub

	#End Region

	#Region "IsDisabled"

	Friend Overridable ReadOnly Property IsDisabled() As Boolean
		Get
			' An item counts as disabled only when its resolved activation is exactly
			' Activation.Disabled.
			Return Me.ActivationResolved = Activation.Disabled
		End Get
	End Property

	#End Region

	#Region "SetFocusAndActivate"

	Friend Overridable Function SetFocusAndActivate() As Boolean
		Return Me.SetFocusAndActivate(True, False, False)
	End Function

	Friend Overridable Function SetFocusAndActivate(ByVal byMouse As Boolean) As Boolean

		Return Me.SetFocusAndActivate(byMouse, False, False)

	End Function

	Friend Overridable Function SetFocusAndActivate(ByVal byMouse As Boolean, ByVal enterEditMode As Boolean) As Boolean

		Return Me.SetFocusAndActivate(byMouse, enterEditMode, False)

	End Function

	Friend Overridable Function SetFocusAndActivate(ByVal byMouse As Boolean, ByVal enterEditMode As Boolean, ByVal byTabKey As Boolean) As Boolean

		' The base implementation performs no activation and returns whether the item is
		' disabled. Overrides supply the real behaviour.
		Return Me.IsDisabled
	End Function

	#End Region

	#Region "Methods"

	''' <summary>
	''' Determines whether this item is activated.
	''' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Overridable Property Activated() As Boolean
		Get
			Return False
		End Get
		Set(ByVal Value As Boolean)
		End Set
	End Property

	''' <summary>
	''' Specifies whether the item supports selection. 
	''' </summary>
	''' <remarks>GridItems should override this property if they do not support selection. </remarks>
	Protected Overridable ReadOnly Property Selectable() As Boolean
		Get
			Return True
		End Get
	End Property

	Protected Friend Overridable ReadOnly Property Draggable() As Boolean
		Get
			Return False
		End Get
	End Property

	''' <summary>
	''' Determines whether the item can receive the focus.
	''' </summary>
	Public Overridable ReadOnly Property IsTabStop() As Boolean
		Get
			Return True
		End Get
	End Property

	Friend Overridable Sub InternalSelect(ByVal value As Boolean)
		' The Selected notification is raised only when the state actually changes, so setting
		' the same value twice raises nothing.
		If Me.selectedValue <> value Then
			Me.selectedValue = value

			Me.NotifyPropChange(PropertyIds.Selected, Nothing)

		End If
	End Sub

	#Region "GridItemBase"

	Friend Overridable Function GetRow() As UltraGridRow
		Return Nothing
	End Function

	Friend Overridable Function GetColumn() As UltraGridColumn
		Return Nothing
	End Function

	Friend Overridable Sub AddToCollection(ByVal selectedValue As Selected)
	End Sub

	Friend Overridable Sub RemoveFromCollection(ByVal selectedValue As Selected)
	End Sub

	Friend Overridable Sub SetInitialSelection(ByVal currentSelection As Selected, ByVal initialSelection As Selected)
	End Sub

	#End Region

	#End Region

	#Region "Properties"

	''' <summary>
	''' Determines the band that contains this item or to which this item belongs. 
	''' </summary>
	Public MustOverride ReadOnly Property Band() As UltraGridBand

	''' <summary>
	''' Determines whether the item is positioned against the row scroll region. 
	''' </summary>
	Friend MustOverride ReadOnly Property PivotOnRowScrollRegion() As Boolean

	''' <summary>
	''' Determines whether the item is positioned against the col scroll region. 
	''' </summary>
	Friend MustOverride ReadOnly Property PivotOnColScrollRegion() As Boolean

	''' <summary>
	''' Returns or sets whether this item is selected.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
	Public MustOverride Property Selected() As Boolean

	''' <summary>
	''' Used to identify the type of change to select state that is in process
	''' </summary>		
	Friend MustOverride ReadOnly Property SelectChangeType() As SelectChange

	Friend MustOverride Sub CalcSelectionRange(ByRef newSelection As Selected, ByVal clearExistingSelection As Boolean, ByVal [select] As Boolean, ByVal initialSelection As Selected)

	#End Region

	#Region "ISelectableItem Interface"

	Private ReadOnly Property ISelectableItemIsSelected() As Boolean Implements ISelectableItem.IsSelected
		Get
			Return Me.Selected
		End Get
	End Property

	Private ReadOnly Property ISelectableItemIsSelectable() As Boolean Implements ISelectableItem.IsSelectable
		Get
			Return Me.Selectable
		End Get
	End Property

	Private ReadOnly Property ISelectableItemIsDraggable() As Boolean Implements ISelectableItem.IsDraggable
		Get
			Return Me.Draggable
		End Get
	End Property

	#End Region

	#Region "Abstract Properties"

	''' <summary>
	''' Returns the resolved activation of the item.
	''' </summary>
	Friend MustOverride ReadOnly Property ActivationResolved() As Activation

	''' <summary>
	''' Returns the default selection strategy to use
	''' </summary>
	Friend MustOverride ReadOnly Property SelectionStrategyDefault() As ISelectionStrategy

	#End Region

End Class

#End Region

#Region "ActivateableGridItemBase Object class"

Public MustInherit Class ActivateableGridItemBase
	Inherits GridItemBase

	Protected Sub New()
	End Sub


	#Region "OnGridFocusChange"

	Friend Overridable Sub OnGridFocusChange(ByVal fGotFocus As Boolean)
		Me.InvalidateItem()
	End Sub

	#End Region

End Class

#End Region

#Region "SpecialBoxBase Object class"

''' <summary>
''' SpecialBoxBase is the base object which represents a group by box and add-new box.
''' </summary>
<Serializable(), _
TypeConverter(GetType(ExpandableObjectConverter))> _
Public MustInherit Class SpecialBoxBase
	Inherits SubObjectBase

	#Region "Private members"

	Private hiddenValue As Boolean = True
	Private appearanceHolderValue As AppearanceHolder = Nothing
	Private layoutValue As UltraGridLayout = Nothing
	Private promptValue As String = Nothing

	#End Region

	Protected Sub New(ByVal layout As UltraGridLayout)
		' The layout is assigned before Reset, so the appearance reset and prompt notification
		' run with the layout available. Reset also calls overridable members such as
		' DefaultHidden before a derived constructor body has run.
		Me.layoutValue = layout
		Me.Reset()
	End Sub

	#Region "Private Methods"

#Region "Appearance"
	''' <summary>
	''' Returns or sets the <see cref="Infragistics.Win.AppearanceBase">Appearance</see> object, which controls how the SpecialBox class appears.
	''' </summary>
	<LocalizedCategory("LC_Appearance"), LocalizedDescription("LD_SpecialBoxBase_P_Appearance"), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
	Public Property Appearance() As AppearanceBase

		Get

			' The holder is created on first access and its change event is hooked once. Every
			' later get re-points its Collection at the layout's Appearances.
			If Me.appearanceHolderValue Is Nothing Then
				Me.appearanceHolderValue = New AppearanceHolder()
				AddHandler Me.appearanceHolderValue.SubObjectPropChanged, Me.SubObjectPropChangeHandler
			End If

			If Not Me.Layout Is Nothing Then
				Me.appearanceHolderValue.Collection = Me.layoutValue.Appearances
			End If

			Return Me.appearanceHolderValue.Appearance

		End Get

		Set(ByVal Value As AppearanceBase)

			' The setter proceeds when there is no holder, the holder has no appearance, or a
			' different instance is assigned. Assigning the same appearance instance again
			' raises no notification.
			If Me.appearanceHolderValue Is Nothing OrElse _
				Not Me.appearanceHolderValue.HasAppearance OrElse _
				Not Me.appearanceHolderValue.Appearance Is Value Then
				If Me.appearanceHolderValue Is Nothing Then
					Me.appearanceHolderValue = New AppearanceHolder()
					AddHandler Me.appearanceHolderValue.SubObjectPropChanged, Me.SubObjectPropChangeHandler
				End If
				If Not Me.Layout Is Nothing Then
					Me.appearanceHolderValue.Collection = Me.layoutValue.Appearances
				End If
				Me.appearanceHolderValue.Appearance = Value
				Me.NotifyPropChange(PropertyIds.Appearance, Nothing)
			End If

		End Set

	End Property

	Protected Function ShouldSerializeAppearance() As Boolean
		Return Me.HasAppearance AndAlso Me.appearanceHolderValue.ShouldSerialize()
	End Function
#End Region

#Region "HasAppearance"
	''' <summary>
	''' Returns true if an Appearance object has been allocated.
	''' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property HasAppearance() As Boolean
		Get
			' This is False until an Appearance has actually been allocated in the holder.
			' Reading the Appearance property may allocate one.
			Return Not Me.appearanceHolderValue Is Nothing AndAlso Me.appearanceHolderValue.HasAppearance
		End Get
	End Property
#End Region

#Region "ResetAppearance"
	''' <summary>
	''' Resets an Appearance object back to its default state.
	''' </summary>
	Public Sub ResetAppearance()

		' Nothing is reset or notified when no appearance has been allocated.
		If Me.HasAppearance Then
			Me.appearanceHolderValue.Reset()
			Me.NotifyPropChange(PropertyIds.Appearance)
		End If
	End Sub

#End Region
	#End Region

	#Region "Internal Methods and Properties"

	Friend ReadOnly Property Layout() As UltraGridLayout
		Get
			Return Me.layoutValue
		End Get
	End Property

	#End Region

	#Region "Public Properties"

	''' <summary>
	''' A boolean indicating if the group by box or add-new box is hidden. If not hidden the group by box or add-new box is displayed within the UltraWinGrid at runtime.
	''' </summary>
	<LocalizedCategory("LC_Display"), LocalizedDescription("LD_SpecialBoxBase_P_Hidden")> _
	Public Property Hidden() As Boolean
		Get
			Return Me.hiddenValue
		End Get
		Set(ByVal Value As Boolean)
			If Me.hiddenValue <> Value Then

				Me.hiddenValue = Value

				Me.NotifyPropChange(PropertyIds.Hidden, Nothing)

			End If
		End Set
	End Property

	Protected Function ShouldSerializeHidden() As Boolean
		' The default comes from the overridable DefaultHidden, so derived boxes decide which
		' Hidden value is serialized.
		Return Not (Me.hiddenValue = Me.DefaultHidden)
	End Function

	Public Sub ResetHidden()
		Me.Hidden = Me.DefaultHidden
	End Sub

	''' <summary>
	''' The style of border drawn around the SpecialBox
	''' </summary>
	<LocalizedCategory("LC_Display"), LocalizedDescription("LD_SpecialBoxBase_P_BorderStyle")> _
	Public Property BorderStyle() As UIElementBorderStyle
		Get
			Return Me.borderStyleValue
		End Get

		Set(ByVal value As UIElementBorderStyle)

			If value <> Me.borderStyleValue Then
				' Values not defined in UIElementBorderStyle are rejected with an
				' ArgumentException. The check runs only when the value differs from the
				' current one.
				If Not System.Enum.IsDefined(GetType(UIElementBorderStyle), value) Then
					Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_163"))
				End If

				Me.borderStyleValue = value

				Me.NotifyPropChange(PropertyIds.BorderStyle, Nothing)
			End If
		End Set
	End Property

	Private borderStyleValue As UIElementBorderStyle

	Protected Function ShouldSerializeBorderStyle() As Boolean
		' Nothing is the enum's zero value, which serves as the default here. Any non-zero
		' style is serialized.
		Return Me.borderStyleValue <> Nothing
	End Function

	Public Sub ResetBorderStyle()
		Me.BorderStyle = Nothing
	End Sub

	''' <summary>
	''' Specifies the style of the connector drawn behind the buttons
	''' </summary>
	<LocalizedCategory("LC_Appearance"), LocalizedDescription("LD_SpecialBoxBase_P_ButtonConnectorStyle")> _
	Public Property ButtonConnectorStyle() As UIElementBorderStyle
		Get
			Return Me.buttonConnectorStyleValue
		End Get

		Set(ByVal Value As UIElementBorderStyle)
			If Value <> Me.buttonConnectorStyleValue Then
				If Not System.Enum.IsDefined(GetType(UIElementBorderStyle), Value) Then
					Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_268"))
				End If

				Me.buttonConnectorStyleValue = Value

				Me.NotifyPropChange(PropertyIds.ButtonConnectorStyle, Nothing)
			End If
		End Set
	End Property

	Private buttonConnectorStyleValue As UIElementBorderStyle

	Protected Function ShouldSerializeButtonConnectorStyle() As Boolean
		Return Me.buttonConnectorStyleValue <> Nothing
	End Function

	Public Sub ResetButtonConnectorStyle()
		Me.buttonConnectorStyleValue = Nothing
	End Sub

	Friend Overridable Sub InitializeFrom(ByVal source As SpecialBoxBase, ByVal propertyCategories As PropertyCategories)

		' Only the General property category is copied. Any other category leaves this box
		' unchanged.
		If (propertyCategories And PropertyCategories.General) = 0 Then
			Return
		End If

		Me.Hidden = source.hiddenValue
		Me.BorderStyle = source.borderStyleValue
		Me.ButtonConnectorStyle = source.buttonConnectorStyleValue
		Me.ButtonConnectorColor = source.buttonConnectorColorValue

		If Not source.appearanceHolderValue Is Nothing Then
			' The source's appearance holder is cloned rather than shared, so later changes to
			' one box's holder do not reach the other's.
			If Not Me.appearanceHolderValue Is Nothing Then
				RemoveHandler Me.appearanceHolderValue.SubObjectPropChanged, Me.SubObjectPropChangeHandler
			End If
			Me.appearanceHolderValue = source.appearanceHolderValue.Clone()
			AddHandler Me.appearanceHolderValue.SubObjectPropChanged, Me.SubObjectPropChangeHandler
		End If

		Me.Prompt = source.promptValue

		' Initialize the Tag
		'
		If source.ShouldSerializeTag() Then
			Me.tagValue = source.Tag
		End If

	End Sub

	''' <summary>
	''' The color of the connector drawn behind the buttons
	''' </summary>
	<LocalizedCategory("LC_Appearance"), LocalizedDescription("LD_SpecialBoxBase_P_ButtonConnectorColor")> _
	Public Property ButtonConnectorColor() As Color
		Get
			Return Me.buttonConnectorColorValue
		End Get

		Set(ByVal Value As Color)
			If Value <> Me.buttonConnectorColorValue Then
				Me.buttonConnectorColorValue = Value
				Me.NotifyPropChange(PropertyIds.ButtonConnectorColor, Nothing)
			End If
		End Set
	End Property

	Private buttonConnectorColorValue As Color

	Protected Function ShouldSerializeButtonConnectorColor() As Boolean
		' DarkBlue is the default connector colour, so any other colour is serialized.
		Return Me.buttonConnectorColorValue <> Color.DarkBlue
	End Function

	Public Sub ResetButtonConnectorColor()
		Me.ButtonConnectorColor = Color.DarkBlue
	End Sub

	''' <summary>
	''' Returns a boolean indicating if the SpecialBoxBase object has resettable properties which will be saved by the designer.
	''' </summary>
	''' <returns>True if one or more properties has been changed by the user.</returns>
	Public Overridable Function ShouldSerialize() As Boolean

		' This returns True if any single property differs from its default.
		Return Me.ShouldSerializeBorderStyle() _
			OrElse Me.ShouldSerializeButtonConnectorColor() _
			OrElse Me.ShouldSerializeButtonConnectorStyle() _
			OrElse Me.ShouldSerializeHidden() _
			OrElse Me.ShouldSerializePrompt() _
			OrElse Me.ShouldSerializeTag() _
			OrElse Me.ShouldSerializeAppearance()

	End Function

	''' <summary>
	''' Resets the SpecialBoxBase object back to its default state.
	''' </summary>		
	Public Overridable Sub Reset()
		Me.ResetBorderStyle()
		Me.ResetButtonConnectorColor()
		Me.ResetButtonConnectorStyle()
		Me.ResetHidden()
		Me.ResetPrompt()
		' ResetAppearance does nothing if no appearance has been allocated, so calling Reset
		' never creates one.
		Me.ResetAppearance()
	End Sub

	#End Region

	#Region "Event Handling"

	Friend Function OnSubObjectPropChangedHelper(ByVal propChange As PropChangeInfo) As Boolean

		' This returns True only when the change came from this box's own root appearance. The
		' change is then re-raised as an Appearance change with the original PropChangeInfo
		' passed along. Any other source returns False.
		If Me.HasAppearance AndAlso Me.appearanceHolderValue.RootAppearance Is propChange.Source Then
			Me.NotifyPropChange(PropertyIds.Appearance, propChange)
		Else
			Return False
		End If

		Return True

	End Function

	#End Region

	#Region "Public Methods"

	Protected Overrides Sub OnDispose()
		' The change handler is unhooked before the holder is reset, so the reset does not
		' raise notifications through this box.
		If Not Me.appearanceHolderValue Is Nothing Then
			RemoveHandler Me.appearanceHolderValue.SubObjectPropChanged, Me.SubObjectPropChangeHandler
			Me.appearanceHolderValue.Reset()
			Me.appearanceHolderValue = Nothing
		End If

		MyBase.OnDispose()
	End Sub

	''' <summary>
	''' Resolves the appearance of the box into the passed AppearanceData.
	''' </summary>
	''' <param name="appData">The AppearanceData object to which the properties need to be resolved or merged into (passed by reference).</param>
	Public Sub ResolveAppearance(ByRef appData As AppearanceData)
		Me.ResolveAppearance(appData, _
			AppearancePropFlags.AllRender Or AppearancePropFlags.FontData)
	End Sub

	''' <summary>
	''' Resolves the requested properties of the box's appearance into the passed AppearanceData.
	''' </summary>
	''' <param name="appData">The AppearanceData object to which the properties need to be resolved or merged into (passed by reference).</param>
	''' <param name="requestedProps">The properties to resolve.</param>
	Public Sub ResolveAppearance(ByRef appData As AppearanceData, ByVal requestedProps As AppearancePropFlags)
		' Unresolved properties are tracked against the UltraGridLayout type and start as the
		' requested flags.
		Dim context As New ResolveAppearanceContext(GetType(UltraGridLayout), requestedProps)


		' The box's own appearance is merged first, so any value it sets takes priority over
		' the defaults applied below.
		Me.Appearance.MergeData(appData, context.UnresolvedProps)

		' Handle the special defaults for the group by and add-new box area
		If AppearancePropFlags.BackColor = (AppearancePropFlags.BackColor And requestedProps) Then
			If Not appData.HasPropertyBeenSet(AppearancePropFlags.BackColor) Then
				appData.BackColor = SystemColors.ControlDark
			End If
		End If

		If AppearancePropFlags.ForeColor = (AppearancePropFlags.ForeColor And requestedProps) Then
			If Not appData.HasPropertyBeenSet(AppearancePropFlags.ForeColor) Then
				appData.ForeColor = SystemColors.Highlight
			End If
		End If

		' Left align the text and center it vertically
		'
		appData.TextHAlign = HAlign.Left
		appData.TextVAlign = VAlign.Middle

		' turn off these default propertie flags after processing them so we don't set
		' invisible values later 
		'
		context.UnresolvedProps = context.UnresolvedProps And Not (AppearancePropFlags.TextHAlign Or AppearancePropFlags.TextVAlign)

		' Font defaults are applied only when font data is still requested and unresolved
		' after the box appearance was merged.
		If Not context.UnresolvedProps = 0 Then

			If (context.UnresolvedProps And AppearancePropFlags.FontData) <> 0 Then

				If appData.FontData.SizeInPoints = 0 Then
					' An unset font size (0) defaults to 110% of the grid's font size. For
					' example, a 10pt grid font gives an 11pt box font.
					appData.FontData.SizeInPoints = Me.Layout.Grid.Font.SizeInPoints * 110.0F / 100.0F
				End If

				context.UnresolvedProps = context.UnresolvedProps Or AppearancePropFlags.FontData

			End If

		End If


	End Sub

	''' <summary>
	''' Invalidates the UIElement of the box.
	''' </summary>
	Public Sub Refresh()

		' Get the UIElement of the layout.
		'
		Dim uiElement As UIElement = Me.Layout.UIElement

		If uiElement Is Nothing Then Return

		' Locate the element for this box.
		'
		uiElement = uiElement.GetDescendant(Me.GetType(), Me)

		' If we found one, invalidate its rect.
		'
		If uiElement Is Nothing Then Return

		uiElement.Invalidate(True)

	End Sub

	''' <summary>
	''' Returns the current Cursor which should be displayed.
	''' </summary>
	Public Function GetCursor(ByVal element As HeaderUIElement) As Cursor
		' The cursor is taken from the header element's parent.
		Return element.Parent.Cursor
	End Function

	#End Region

	#Region "Friend Properties and Methods"

	''' <summary>
	''' This is an overridable hook so derived boxes can resolve the prompt appearance
	''' differently. The base version uses the box's own appearance.
	''' </summary>
	Friend Overridable Sub InternalResolvePromptAppearance(ByRef appData As AppearanceData, ByVal flags As AppearancePropFlags)
		Me.ResolveAppearance(appData, flags)
	End Sub

	Friend ReadOnly Property PromptSize() As Size
		Get
			Dim promptExtent As Size = Size.Empty

			' The prompt is trimmed before measuring, so a prompt of only spaces (including
			' the " " stored for a cleared prompt) takes no room and yields Size.Empty.
			If Me.Prompt.Trim().Length > 0 Then
				Dim appData As AppearanceData = Nothing
				Me.InternalResolvePromptAppearance(appData, AppearancePropFlags.FontData)

				promptExtent = Me.Layout.CalculateFontSize(appData, Me.Prompt)

				' Two pixels are added to the measured text width. For example, a measured
				' 80x13 becomes 82x13.
				promptExtent.Width += 2
			End If
			Return promptExtent
		End Get
	End Property

	Friend Overridable ReadOnly Property DefaultHidden() As Boolean
		Get
			Return True
		End Get
	End Property

	Friend MustOverride ReadOnly Property DefaultPrompt() As String

	#End Region

	#Region "Public Properties"

#Region "Prompt"
	''' <summary>
	''' Returns or sets the text displayed in the specialbox.
	''' </summary>
	<LocalizableAttribute(True), LocalizedDescription("LD_SpecialBoxBase_P_Prompt"), LocalizedCategory("LC_Display")> _
	Public Property Prompt() As String
		Get

			' The getter falls back to DefaultPrompt only when the field is Nothing or empty.
			' Because the setter never stores an empty string, in practice this happens only
			' after ResetPrompt or construction.
			If Me.promptValue Is Nothing OrElse Me.promptValue.Length < 1 Then
				Return Me.DefaultPrompt
			End If

			Return Me.promptValue

		End Get
		Set(ByVal Value As String)

			If Not String.Equals(Me.promptValue, Value) Then
				' An empty or null value is stored as a single space, so the getter's fallback
				' to DefaultPrompt is not triggered. Only ResetPrompt, which stores Nothing,
				' brings the default text back.
				If Value Is Nothing OrElse Value.Length < 1 Then
					' If the caption is empty string then just make it a space character
					' so we don't end up displaying the default caption.
					Me.promptValue = " "
				Else
					Me.promptValue = Value
				End If

				Me.NotifyPropChange(PropertyIds.Prompt)
			End If

		End Set

	End Property


	''' <summary>
	''' Returns whether the prompt property has been set
	''' </summary>
	Protected Function ShouldSerializePrompt() As Boolean
		' A prompt cleared through the setter is held as " ", so it still counts as set and is
		' serialized. That keeps the cleared state from reverting to the default prompt on
		' reload.
		Return Not Me.promptValue Is Nothing AndAlso Me.promptValue.Length > 0
	End Function

	''' <summary>
	''' Resets prompt property to default value
	''' </summary>
	Public Sub ResetPrompt()
		Me.promptValue = Nothing
		Me.NotifyPropChange(PropertyIds.Prompt)
	End Sub

#End Region

	#End Region

	Public Overrides Function ToString() As String
		Return String.Empty
	End Function

	#Region "Serialization"

	Friend Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)

		If Me.ShouldSerializeBorderStyle() Then Utils.SerializeProperty(info, "BorderStyle", Me.BorderStyle)
		If Me.ShouldSerializeAppearance() Then Utils.SerializeProperty(info, "AppearanceHolder", Me.appearanceHolderValue)

		If Me.ShouldSerializeButtonConnectorStyle() Then
			Utils.SerializeProperty(info, "ButtonConnectorStyle", Me.ButtonConnectorStyle)
		End If

		If Me.ShouldSerializeButtonConnectorColor() Then Utils.SerializeProperty(info, "ButtonConnectorColor", Me.ButtonConnectorColor)
		If Me.ShouldSerializeHidden() Then Utils.SerializeProperty(info, "Hidden", Me.hiddenValue)
		' ShouldSerializePrompt guarantees a non-empty field here, so Prompt returns the
		' stored value and not the default.
		If Me.ShouldSerializePrompt() Then Utils.SerializeProperty(info, "Prompt", Me.Prompt)

		' Serialize the Tag property
		'
		Me.SerializeTag(info)

	End Sub

	''' <summary>
	''' The layout is Nothing during deserialization, so the appearance holder is not attached
	''' to the layout's Appearances until InitLayout runs.
	''' </summary>
	Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

		' Reset runs first so that any property absent from the stream keeps its default
		' value.
		Me.Reset()

		For Each entry As SerializationEntry In info

			Select Case entry.Name

				Case "BorderStyle" : Me.BorderStyle = CType(Utils.DeserializeProperty(entry, GetType(UIElementBorderStyle), Me.borderStyleValue), UIElementBorderStyle)

				Case "AppearanceHolder" : Me.appearanceHolderValue = CType(Utils.DeserializeProperty(entry, GetType(AppearanceHolder), Nothing), AppearanceHolder)
					If Not Me.appearanceHolderValue Is Nothing Then AddHandler Me.appearanceHolderValue.SubObjectPropChanged, Me.SubObjectPropChangeHandler

				Case "ButtonConnectorStyle" : Me.ButtonConnectorStyle = CType(Utils.DeserializeProperty(entry, GetType(UIElementBorderStyle), Me.buttonConnectorStyleValue), UIElementBorderStyle)

				Case "ButtonConnectorColor" : Me.ButtonConnectorColor = CType(Utils.DeserializeProperty(entry, GetType(Color), Me.buttonConnectorColorValue), Color)

				Case "Hidden" : Me.Hidden = CBool(Utils.DeserializeProperty(entry, GetType(Boolean), Me.hiddenValue))
				' The prompt is assigned through the setter, so an empty serialized value
				' would be stored as " ".
				Case "Prompt" : Me.Prompt = CType(Utils.DeserializeProperty(entry, GetType(String), Me.promptValue), String)
				Case "Tag" : Me.DeserializeTag(entry)
			End Select

		Next

	End Sub

	#End Region

	#Region "Internal Methods"

	''' <summary>
	''' This assigns the layout after construction or deserialization, then lets OnInitLayout
	''' attach layout-dependent state.
	''' </summary>
	Friend Sub InitLayout(ByVal layout As UltraGridLayout)
		Me.layoutValue = layout

		Me.OnInitLayout()
	End Sub

	Friend Overridable Sub OnInitLayout()
		' This re-points an existing appearance holder at the layout's Appearances collection.
		' A holder not yet created is attached later, on first access of Appearance.
		If Not Me.layoutValue Is Nothing Then
			If Not Me.appearanceHolderValue Is Nothing Then
				Me.appearanceHolderValue.Collection = Me.layoutValue.Appearances
			End If
		End If
	End Sub

	#End Region

End Class

#End Region
