' Lists which key runs which combo action, depending on the combo's state and the modifier keys
' held. Each mapping gives a key, an action, a disallowed state, a required state, disallowed
' special keys and required special keys, all stored by the base class. InternalLoadAllActions
' replaces the contents with a table that has no modifier constraints. LoadDefaultMappings adds a
' table in which most entries disallow Alt. Item, GetEnumerator and CopyTo call
' VerifyMappingsAreLoaded before touching the list. CreateActionStateMappingsCollection supplies
' one state pair per action.
Imports Infragistics.Shared

#Region "ComboKeyActionMapping"

Public Class ComboKeyActionMapping
	Inherits KeyActionMappingBase

	Public Sub New(ByVal keyCode As Keys, ByVal actionCode As UltraComboAction, ByVal stateDisallowed As UltraComboState, ByVal stateRequired As UltraComboState, ByVal specialKeysDisallowed As SpecialKeys, ByVal specialKeysRequired As SpecialKeys)
		MyBase.New(keyCode, actionCode, stateDisallowed, stateRequired, specialKeysDisallowed, specialKeysRequired)
	End Sub

	''' <summary>
	''' The getter casts the base value back to UltraComboAction.
	''' </summary>
	Public Shadows Property ActionCode() As UltraComboAction
		Get
			Return CType(MyBase.ActionCode, UltraComboAction)
		End Get

		Set(ByVal Value As UltraComboAction)
			' Enum.IsDefined accepts only declared members, so undefined numbers and combinations
			' of members both raise ArgumentException.
			If Not System.Enum.IsDefined(GetType(UltraComboAction), Value) Then
				Throw New ArgumentException(SR.GetString("LE_ArgumentException_120"))
			End If

			MyBase.ActionCode = Value
		End Set
	End Property

	Public Shadows Property StateDisallowed() As UltraComboState
		Get
			Return CType(MyBase.StateDisallowed, UltraComboState)
		End Get

		Set(ByVal Value As UltraComboState)
			' Unlike ActionCode, no IsDefined check runs here, so combined flags such as Row Or
			' HasEdit are accepted and stored widened to Long.
			MyBase.StateDisallowed = CType(Value, Long)
		End Set
	End Property

	Public Shadows Property StateRequired() As UltraComboState
		Get
			Return CType(MyBase.StateRequired, UltraComboState)
		End Get

		Set(ByVal Value As UltraComboState)
			MyBase.StateRequired = CType(Value, Long)
		End Set
	End Property
End Class

#End Region ' ComboKeyActionMapping

#Region "ComboKeyActionMappings"

Public Class ComboKeyActionMappings
	Inherits KeyActionMappingsBase

	Public Sub New()
		MyBase.New(75)
	End Sub

	Friend Sub InternalLoadAllActions()

		' Paired entries for one key are told apart by state. Up needs Row for PrevRow but
		' disallows Row for FirstRow, so with a row present only PrevRow matches. Right disallows
		' both Row and HasEdit for FirstRow, and for NextRow it requires Row and disallows
		' HasEdit.
		Dim allActionsMapping As ComboKeyActionMapping() = New ComboKeyActionMapping() {
			New ComboKeyActionMapping(Keys.Up, UltraComboAction.PrevRow, CType(0, UltraComboState), UltraComboState.Row, CType(0, SpecialKeys), CType(0, SpecialKeys)),
			New ComboKeyActionMapping(Keys.Down, UltraComboAction.NextRow, CType(0, UltraComboState), UltraComboState.Row, CType(0, SpecialKeys), CType(0, SpecialKeys)),
			New ComboKeyActionMapping(Keys.Up, UltraComboAction.FirstRow, UltraComboState.Row, CType(0, UltraComboState), CType(0, SpecialKeys), CType(0, SpecialKeys)),
			New ComboKeyActionMapping(Keys.Right, UltraComboAction.FirstRow, UltraComboState.Row Or UltraComboState.HasEdit, CType(0, UltraComboState), CType(0, SpecialKeys), CType(0, SpecialKeys)),
			New ComboKeyActionMapping(Keys.Home, UltraComboAction.FirstRow, CType(0, UltraComboState), UltraComboState.IsDroppedDown, CType(0, SpecialKeys), CType(0, SpecialKeys)),
			New ComboKeyActionMapping(Keys.[End], UltraComboAction.LastRow, CType(0, UltraComboState), UltraComboState.IsDroppedDown, CType(0, SpecialKeys), CType(0, SpecialKeys)),
			New ComboKeyActionMapping(Keys.Right, UltraComboAction.NextRow, UltraComboState.HasEdit, UltraComboState.Row, CType(0, SpecialKeys), CType(0, SpecialKeys)),
			New ComboKeyActionMapping(Keys.Left, UltraComboAction.PrevRow, UltraComboState.HasEdit, UltraComboState.Row, CType(0, SpecialKeys), CType(0, SpecialKeys)),
			New ComboKeyActionMapping(Keys.PageUp, UltraComboAction.PageUp, CType(0, UltraComboState), UltraComboState.Row, CType(0, SpecialKeys), CType(0, SpecialKeys)),
			New ComboKeyActionMapping(Keys.PageDown, UltraComboAction.PageDown, CType(0, UltraComboState), UltraComboState.Row, CType(0, SpecialKeys), CType(0, SpecialKeys)),
			New ComboKeyActionMapping(Keys.Escape, UltraComboAction.CloseDropdown, CType(0, UltraComboState), UltraComboState.IsDroppedDown, CType(0, SpecialKeys), CType(0, SpecialKeys)),
			New ComboKeyActionMapping(Keys.F4, UltraComboAction.ToggleDropdown, CType(0, UltraComboState), CType(0, UltraComboState), CType(0, SpecialKeys), CType(0, SpecialKeys))
		}

		' Clearing first means calling this again rebuilds the list without duplicates.
		MyBase.Clear()

		For i As Integer = 0 To allActionsMapping.Length - 1
			MyBase.Add(allActionsMapping(i))
		Next i
	End Sub 'InternalLoadAllActions

	Public Overrides Sub LoadDefaultMappings()

		' This method does not call Clear, so these entries are added to whatever the list already
		' holds. Most entries disallow Alt, and Home and End disallow Alt or Ctrl. Enter and an
		' Up/Down-to-FirstRow pair appear only here, not in InternalLoadAllActions.
		Dim defaultMappings As ComboKeyActionMapping() = New ComboKeyActionMapping() {
			New ComboKeyActionMapping(Keys.Up, UltraComboAction.PrevRow, CType(0, UltraComboState), UltraComboState.Row, SpecialKeys.Alt, CType(0, SpecialKeys)),
			New ComboKeyActionMapping(Keys.Down, UltraComboAction.NextRow, CType(0, UltraComboState), UltraComboState.Row, SpecialKeys.Alt, CType(0, SpecialKeys)),
			New ComboKeyActionMapping(Keys.Up, UltraComboAction.FirstRow, UltraComboState.Row, CType(0, UltraComboState), SpecialKeys.Alt, CType(0, SpecialKeys)),
			New ComboKeyActionMapping(Keys.Down, UltraComboAction.FirstRow, UltraComboState.Row, CType(0, UltraComboState), SpecialKeys.Alt, CType(0, SpecialKeys)),
			New ComboKeyActionMapping(Keys.Right, UltraComboAction.FirstRow, UltraComboState.Row Or UltraComboState.HasEdit, CType(0, UltraComboState), SpecialKeys.Alt, CType(0, SpecialKeys)),
			New ComboKeyActionMapping(Keys.Left, UltraComboAction.FirstRow, UltraComboState.Row Or UltraComboState.HasEdit, CType(0, UltraComboState), SpecialKeys.Alt, CType(0, SpecialKeys)),
			New ComboKeyActionMapping(Keys.Home, UltraComboAction.FirstRow, CType(0, UltraComboState), UltraComboState.IsDroppedDown, SpecialKeys.Alt Or SpecialKeys.Ctrl, CType(0, SpecialKeys)),
			New ComboKeyActionMapping(Keys.[End], UltraComboAction.LastRow, CType(0, UltraComboState), UltraComboState.IsDroppedDown, SpecialKeys.Alt Or SpecialKeys.Ctrl, CType(0, SpecialKeys)),
			New ComboKeyActionMapping(Keys.Right, UltraComboAction.NextRow, UltraComboState.HasEdit, UltraComboState.Row, SpecialKeys.Alt, CType(0, SpecialKeys)),
			New ComboKeyActionMapping(Keys.Left, UltraComboAction.PrevRow, UltraComboState.HasEdit, UltraComboState.Row, SpecialKeys.Alt, CType(0, SpecialKeys)),
			New ComboKeyActionMapping(Keys.PageUp, UltraComboAction.PageUp, CType(0, UltraComboState), UltraComboState.Row, SpecialKeys.Alt, CType(0, SpecialKeys)),
			New ComboKeyActionMapping(Keys.PageDown, UltraComboAction.PageDown, CType(0, UltraComboState), UltraComboState.Row, SpecialKeys.Alt, CType(0, SpecialKeys)),
			New ComboKeyActionMapping(Keys.Escape, UltraComboAction.CloseDropdown, CType(0, UltraComboState), UltraComboState.IsDroppedDown, SpecialKeys.Alt, CType(0, SpecialKeys)),
			New ComboKeyActionMapping(Keys.Enter, UltraComboAction.CloseDropdown, CType(0, UltraComboState), UltraComboState.IsDroppedDown, SpecialKeys.Alt, CType(0, SpecialKeys)),
			New ComboKeyActionMapping(Keys.F4, UltraComboAction.ToggleDropdown, CType(0, UltraComboState), CType(0, UltraComboState), SpecialKeys.Alt, CType(0, SpecialKeys)),
			New ComboKeyActionMapping(Keys.Up, UltraComboAction.ToggleDropdown, CType(0, UltraComboState), CType(0, UltraComboState), CType(0, SpecialKeys), SpecialKeys.Alt),
			New ComboKeyActionMapping(Keys.Down, UltraComboAction.ToggleDropdown, CType(0, UltraComboState), CType(0, UltraComboState), CType(0, SpecialKeys), SpecialKeys.Alt)
		}

		For i As Integer = 0 To defaultMappings.Length - 1
			MyBase.Add(defaultMappings(i))
		Next i
	End Sub 'LoadDefaultMappings

	#Region "ComboKeyActionMappingEnumerator Class"
	Public Class ComboKeyActionMappingEnumerator
		Inherits DisposableObjectEnumeratorBase
		Public Sub New(ByVal mappings As ComboKeyActionMappings)
			MyBase.New(mappings)
		End Sub

		Public Shadows ReadOnly Property Current() As ComboKeyActionMapping
			Get
				Return CType(MyBase.Current, ComboKeyActionMapping)
			End Get
		End Property
	End Class
	#End Region ' ComboKeyActionMappingEnumerator Class

	Default Public Shadows Property Item(ByVal index As Integer) As ComboKeyActionMapping
		Get
			' The getter and setter both ensure the mappings are loaded first, so an index refers
			' to the loaded list. The setter writes straight into List at that index.
			VerifyMappingsAreLoaded()
			Return CType(MyBase.GetItem(index), ComboKeyActionMapping)
		End Get

		Set(ByVal Value As ComboKeyActionMapping)
			VerifyMappingsAreLoaded()
			Me.List(index) = CType(Value, Object)

		End Set

	End Property

	Public Shadows Function GetEnumerator() As ComboKeyActionMappingEnumerator
		' Verifies the mappings are loaded before enumeration begins, so the enumerator runs over
		' the loaded list.
		Me.VerifyMappingsAreLoaded()
		Return New ComboKeyActionMappingEnumerator(Me)
	End Function

	Public Shadows Sub CopyTo(ByVal array As ComboKeyActionMapping(), ByVal index As Integer)
		' Loads the mappings first, so the copy includes them.
		Me.VerifyMappingsAreLoaded()
		MyBase.CopyTo(array, index)
	End Sub

	Protected Overrides Function CreateActionStateMappingsCollection() As KeyActionMappingsBase.ActionStateMappingsCollection

		' Each action gets a pair of Long state values. PrevRow, NextRow, PageUp and PageDown
		' share 0 and 2, FirstRow has 2 and 0, LastRow and CloseDropdown share 0 and 1, and
		' ToggleDropdown has 0 for both.
		Dim mappings As KeyActionMappingsBase.ActionStateMapping() = New KeyActionMappingsBase.ActionStateMapping() {
			New KeyActionMappingsBase.ActionStateMapping(UltraComboAction.PrevRow, 0L, 2L),
			New KeyActionMappingsBase.ActionStateMapping(UltraComboAction.NextRow, 0L, 2L),
			New KeyActionMappingsBase.ActionStateMapping(UltraComboAction.FirstRow, 2L, 0L),
			New KeyActionMappingsBase.ActionStateMapping(UltraComboAction.LastRow, 0L, 1L),
			New KeyActionMappingsBase.ActionStateMapping(UltraComboAction.PageUp, 0L, 2L),
			New KeyActionMappingsBase.ActionStateMapping(UltraComboAction.PageDown, 0L, 2L),
			New KeyActionMappingsBase.ActionStateMapping(UltraComboAction.CloseDropdown, 0L, 1L),
			New KeyActionMappingsBase.ActionStateMapping(UltraComboAction.ToggleDropdown, 0L, 0L)
		}

		Return New KeyActionMappingsBase.ActionStateMappingsCollection(mappings)
	End Function 'CreateActionStateMappingsCollection
End Class

#End Region ' ComboKeyActionMappings
