Option Strict Off
Option Explicit On

Imports Infragistics.Win.UltraWinGrid
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Controls.Extended
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles
Imports Brarozo.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Financials.Win.Tools
Imports Infragistics.Win.UltraWinToolbars

''' <summary>
''' Summary of Contact Categories.
''' </summary>
''' <remarks></remarks>
Partial Public Class ContactCategories

#Region " Public Enum "

	Public Enum ContactType
		All = 0
		Customer = 1
		Supplier = 2
	End Enum

#End Region

#Region " Private Instance Variables "

	Private appBookKeeping As appEngine
	Private connectionString As String
	Private Const KEY_CODE As String = "CODE"
	Private Const KEY_DESC As String = "DESCRIPTION"
	Private Const KEY_CATEGORY As String = "CATEGORY"
	Private Const KEY_CATNO As String = "CATEGORYNO"
	Private Const KEY_CONTACT As String = "CONTACT"
	''' <summary>
	''' The grid is bound to this list.
	''' </summary>
	Private categoryList As cCategoryList = New Codes.cCategoryList
	''' <summary>
	''' This holds the rows being deleted between BeforeRowsDeleted and AfterRowsDeleted.
	''' </summary>
	Private categoryListToDelete As cCategoryList = New Codes.cCategoryList
	Private forReport As Boolean
	Private contactsUsed As ContactType
	Private m_oForms As finWindowsManager

	Private bLocalToolbarCreated As Boolean
	Private m_Toolbar As UltraToolbar
	Private m_ToolbarManager As UltraToolbarsManager

	Private WithEvents m_Events As BRAROZO.SME.Financials.Win.Events.Events = New BRAROZO.SME.Financials.Win.Events.Events()

#End Region

#Region "Public instance variable"
	Public ChangesMade As Boolean
	Public errorSaving As Boolean
#End Region

#Region " Shared Variables "
	''' <summary>
	''' These are per instance, so each control keeps its own toolbar collections.
	''' </summary>
	Private gToolsToInsertColl As Collection = New Collection
	Private gNewPopupButtonsColl As Collection = New Collection


#End Region

#Region " Instance Variable "

	Private m_oFuncs As BRAROZO.SME.Functions.Functions = New BRAROZO.SME.Functions.Functions

#End Region

#Region " Construction and Destruction "
	''' <summary>
	''' Creates a new instance of the ContactCategories class.
	''' </summary>
	''' <remarks></remarks>
	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		' These are Shared events, so each subscription holds a reference to this control
		' until RemoveHandler is called. Every open instance receives them.
		AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveContactCategoriesEvent, AddressOf SaveCategories
		AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndCloseContactCategoriesEvent, AddressOf SaveAndCloseCategories
		AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnAbandonContactCategoryChangesEvent, AddressOf CancelChanges
		AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf SetAsActiveWindow

	End Sub
#End Region

#Region " Private methods "

	''' <summary>
	''' Set the window manager
	''' </summary>
	''' <value>An instance of an finWindowsManager</value>
	''' <remarks></remarks>
	Public Property WindowsManager() As finWindowsManager
		Get
			Return m_oForms
		End Get
		Set(ByVal value As finWindowsManager)
			m_oForms = value
		End Set
	End Property

	''' <summary>
	''' Sets the application engine and populates the list
	''' </summary>
	''' <value>An instance of an appEngine</value>
	''' <remarks></remarks>
	Public Property setAppEngine() As appEngine
		Get
			Return appBookKeeping
		End Get
		Set(ByVal Value As appEngine)
			appBookKeeping = Value
			If Not appBookKeeping Is Nothing Then
				connectionString = appBookKeeping.ConnectionBroker
				' LoadList needs the connection string, so it is set first. Assigning Nothing
				' leaves the grid unchanged.
				LoadList()
			End If
		End Set

	End Property

	''' <summary>
	''' Setup for The Reports Frame
	''' </summary>
	''' <value>A Boolean value</value>
	''' <remarks></remarks>
	Public Property ReportUse() As Boolean
		Get
			Return forReport
		End Get
		Set(ByVal Value As Boolean)
			forReport = Value
			If forReport Then
				Panel1.Visible = True
			Else
				' Outside reports, the grid's own add-new row is turned off. New rows come
				' from AddNewRow instead.
				grdCategories.DisplayLayout.Override.AllowAddNew = AllowAddNew.No
				Panel1.Visible = False
			End If
		End Set
	End Property

	''' <summary>
	''' Sets the type of contact view in the grid eg Customer, Supplier, All contacts
	''' </summary>
	''' <value>A ContactType enumeration</value>
	''' <remarks></remarks>
	Public Property setContactType() As ContactType
		Get
			Return contactsUsed
		End Get
		Set(ByVal Value As ContactType)
			contactsUsed = Value
			If Not forReport Then
				' In edit mode, every assignment appends another blank row preset to the
				' chosen type.
				AddNewRow(False)
			End If
			FilterRows(contactsUsed)
		End Set
	End Property

	''' <summary>Parent form toolbar property</summary>
	''' <value>A Toolbar Object from the parent form</value>
	''' <remarks></remarks>
	Public Property Toolbar() As UltraToolbar
		Get
			Return m_Toolbar
		End Get
		Set(ByVal Value As UltraToolbar)
			m_Toolbar = Value
		End Set
	End Property

	''' <summary>Parent form toolbar manager property</summary>
	''' <value>Toolbar Manager Object from the parent form</value>
	''' <remarks></remarks>
	Public Property ToolbarManager() As UltraToolbarsManager
		Get
			Return m_ToolbarManager
		End Get
		Set(ByVal Value As UltraToolbarsManager)
			m_ToolbarManager = Value
		End Set
	End Property

	Private Sub ContactCategories_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
		RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnAbandonContactCategoryChangesEvent, AddressOf CancelChanges
		RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveContactCategoriesEvent, AddressOf SaveCategories
		RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndCloseContactCategoriesEvent, AddressOf SaveAndCloseCategories
		RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf SetAsActiveWindow

	End Sub

	''' <summary>Set up the layout of the grid.
	''' <para>Routine set up the layout of the grid with associated Value lists and other layout features.</para>
	''' <para>As this method is called every time the source of data is changed it makes the  categorylist property the dataSource shows correctly</para></summary>
	''' <remarks></remarks>
	Private Sub grdCategories_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdCategories.InitializeLayout
		' Layout initialises each time the DataSource is set, so the value lists are cleared
		' first. This keeps the keys "Contacts" and "Categories" unique.
		grdCategories.DisplayLayout.ValueLists.Clear()
		grdCategories.DisplayLayout.ValueLists.Add("Contacts")
		Dim vli As Infragistics.Win.ValueListItemsCollection = grdCategories.DisplayLayout.ValueLists("Contacts").ValueListItems
		vli.Clear()


		vli.Add("C", "Customer")
		vli.Add("S", "Supplier")
		vli = Nothing

		grdCategories.DisplayLayout.ValueLists.Add("Categories")
		vli = grdCategories.DisplayLayout.ValueLists("Categories").ValueListItems
		vli.Clear()

		vli.Add("1", "1")
		vli.Add("2", "2")
		vli = Nothing

		With e.Layout
			.Override.RowFilterMode = RowFilterMode.AllRowsInBand
			' enable filtering on the field as a whole...
			.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.True
			.Override.HeaderClickAction = HeaderClickAction.SortMulti

			With grdCategories.DisplayLayout.Bands(0)
				' These unbound columns hold the contact type and number split from the stored
				' category.
				.Columns.Insert(.Columns.Count, KEY_CONTACT)
				.Columns(KEY_CONTACT).DataType = GetType(System.String)
				.Columns.Insert(.Columns.Count, KEY_CATNO)
				.Columns(KEY_CATNO).DataType = GetType(System.Int32)

				If forReport Then
					' The Selected column exists only in report mode. Later code reads it by
					' key only in that mode or after checking the key.
					.Columns.Insert(.Columns.Count, "Selected")
					.Columns("Selected").DataType = GetType(System.Boolean)
				End If
			End With

			With .Override
				.RowFilterMode = RowFilterMode.AllRowsInBand
				' enable filtering on the field as a whole...
				.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.True
			End With

			.AutoFitColumns = True
		End With
	End Sub

	''' <summary>
	''' When a row is created this function is called. We use it to set up some defaults and the 
	''' combo header information for category type
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Private Sub grdCategories_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles grdCategories.InitializeRow
		' Rows are matched to list items through the row's list object, so sorting does not
		' affect the match. A stored category such as "s2" upper-cases to "S2" and
		' becomes Supplier, 2. Any other value leaves both cells empty.
		Dim currCat As String = CType(e.Row.ListObject, cCategoryCode).Category
		Dim currCat1 As String = currCat.ToUpper()


		If (currCat1 = "C1") Then
			e.Row.Cells(KEY_CONTACT).Value = "Customer"
			e.Row.Cells(KEY_CATNO).Value = 1
		ElseIf (currCat1 = "C2") Then
			e.Row.Cells(KEY_CONTACT).Value = "Customer"
			e.Row.Cells(KEY_CATNO).Value = 2
		ElseIf (currCat1 = "S1") Then
			e.Row.Cells(KEY_CONTACT).Value = "Supplier"
			e.Row.Cells(KEY_CATNO).Value = 1
		ElseIf (currCat1 = "S2") Then
			e.Row.Cells(KEY_CONTACT).Value = "Supplier"
			e.Row.Cells(KEY_CATNO).Value = 2
		End If

		' Report rows start selected, matching the Select All box which starts checked. Only
		' the Selected cell stays editable.
		If forReport Then
			e.Row.Cells("Selected").Value = True
			e.Row.Cells(KEY_CODE).Activation = Activation.Disabled
			e.Row.Cells(KEY_DESC).Activation = Activation.Disabled
			e.Row.Cells(KEY_CONTACT).Activation = Activation.Disabled
			e.Row.Cells(KEY_CATNO).Activation = Activation.Disabled

		Else
			' Saved rows lock their code. Contact and category are locked as well only when
			' the control has no parent form.
			If Not CType(e.Row.ListObject, cCategoryCode).IsNew Then
				e.Row.Cells(KEY_CODE).Activation = Activation.NoEdit
				If (Me.ParentForm Is Nothing) Then
					e.Row.Cells(KEY_CONTACT).Activation = Activation.NoEdit
					e.Row.Cells(KEY_CATNO).Activation = Activation.NoEdit
				End If
			Else
				e.Row.Cells(KEY_CODE).Activation = Activation.AllowEdit
			End If

		End If

	End Sub

	''' <summary>
	''' Set up the grid styles.
	''' </summary>
	''' <remarks>Set up the grid styles and formats. If it is a report we don't don't want the buttons </remarks>
	Private Sub setupGridStyles()
		If grdCategories.DisplayLayout.Appearances.Count > 0 Then
			grdCategories.DisplayLayout.Appearances.Clear()
		End If

		grdCategories.BeginUpdate()
		grdCategories.DisplayLayout.Override.CellAppearance.BorderColor = SystemColors.ControlLight
		grdCategories.DisplayLayout.Override.RowAppearance.BorderColor = SystemColors.ControlLight
		grdCategories.DisplayLayout.Appearance.BackColor = SystemColors.Window

		' Clearing the DataSource first forces a rebind and a new InitializeLayout, even when
		' the list is the same instance.
		grdCategories.DataSource = Nothing
		grdCategories.DataSource = categoryList

		grdCategories.EndUpdate()
	End Sub

	''' <summary>
	''' Set the column header text for the grid.
	''' </summary>
	''' <remarks></remarks>
	Private Sub setupGridColumns()
		Dim nCol As Integer
		Dim nMaxCol As Integer
		Dim sKey As String
		Dim oBand As UltraGridBand
		oBand = grdCategories.DisplayLayout.Bands(0)
		nMaxCol = oBand.Columns.Count
		For nCol = 0 To nMaxCol - 1
			sKey = UCase(oBand.Columns(nCol).Key)
			If sKey = KEY_CODE Then
				oBand.Columns(nCol).Width = 100
				oBand.Columns(nCol).Header.Caption = "Code"
			ElseIf sKey = KEY_DESC Then ' field for description
				oBand.Columns(nCol).Width = 250
				oBand.Columns(nCol).Header.Caption = "Description"
			ElseIf sKey = KEY_CONTACT Then
				oBand.Columns(nCol).Width = 100
				oBand.Columns(nCol).Header.Caption = "Contact Type"
				oBand.Columns(KEY_CONTACT).Style = ColumnStyle.DropDownValidate
				oBand.Columns(KEY_CONTACT).ValueList = grdCategories.DisplayLayout.ValueLists("Contacts")
			ElseIf sKey = KEY_CATNO Then
				oBand.Columns(nCol).Width = 100
				oBand.Columns(nCol).Header.Caption = "Category"
				oBand.Columns(KEY_CATNO).Style = ColumnStyle.DropDownValidate
				oBand.Columns(KEY_CATNO).ValueList = grdCategories.DisplayLayout.ValueLists("Categories")
			ElseIf sKey = "SELECTED" Then
				If forReport Then
					oBand.Columns(nCol).Width = 75
					oBand.Columns(nCol).Header.Caption = "Selected"
				End If
			Else
				' All other properties are hidden, including the stored CATEGORY value.
				oBand.Columns(nCol).Hidden = True
			End If
		Next nCol

		oBand.Columns(KEY_CODE).Header.VisiblePosition = 0
		oBand.Columns(KEY_DESC).Header.VisiblePosition = 1
		oBand.Columns(KEY_CONTACT).Header.VisiblePosition = 2
		oBand.Columns(KEY_CATNO).Header.VisiblePosition = 3
		' The Selected key lookup would fail outside report mode, where the column is absent.
		If forReport Then
			oBand.Columns("Selected").Header.VisiblePosition = 4
		End If

		oBand = Nothing
	End Sub

	''' <summary>
	''' Adds a new cCateogyCode object to the categoryList and adds values for Contact and Category
	''' </summary>
	''' <remarks></remarks>
	Private Sub AddNewRow(ByVal insertValues As Boolean)

		Dim cats As New cCategoryCode(connectionString)
		categoryList.Add(cats)
		grdCategories.Rows.Refresh(RefreshRow.ReloadData)
		Dim row As UltraGridRow = grdCategories.GetRow(ChildRow.Last)

		If insertValues Then
			Select Case contactsUsed
				Case ContactType.All
					' Values are copied from the row before the new one. The Tab handler only
					' adds rows after an existing last row, so index - 1 is valid there.
					row.Cells(KEY_CONTACT).Value = grdCategories.Rows(row.Index - 1).Cells(KEY_CONTACT).Value
					If grdCategories.Rows(row.Index - 1).Cells(KEY_CATNO).Text <> "" Then
						row.Cells(KEY_CATNO).Value = grdCategories.Rows(row.Index - 1).Cells(KEY_CATNO).Text

					End If
				Case ContactType.Customer
					row.Cells(KEY_CONTACT).Value = "Customer"
					row.Cells(KEY_CONTACT).Activation = Activation.NoEdit
					If grdCategories.Rows(row.Index - 1).Cells(KEY_CATNO).Text <> "" Then
						row.Cells(KEY_CATNO).Value = grdCategories.Rows(row.Index - 1).Cells(KEY_CATNO).Text
					End If
				Case ContactType.Supplier
					row.Cells(KEY_CONTACT).Value = "Supplier"
					row.Cells(KEY_CONTACT).Activation = Activation.NoEdit
					If grdCategories.Rows(row.Index - 1).Cells(KEY_CATNO).Text <> "" Then
						row.Cells(KEY_CATNO).Value = grdCategories.Rows(row.Index - 1).Cells(KEY_CATNO).Text
					End If
			End Select
		Else
			If contactsUsed = ContactType.Customer Then
				row.Cells(KEY_CONTACT).Value = "Customer"
			ElseIf contactsUsed = ContactType.Supplier Then
				row.Cells(KEY_CONTACT).Value = "Supplier"
			End If

			If Not row Is Nothing Then
				row.Cells(KEY_CONTACT).Activation = Activation.NoEdit
			End If
		End If

		FilterRows(contactsUsed)
	End Sub

	''' <summary>
	''' Saves the existing objects in the cCategoryCode object.
	''' </summary>
	''' <remarks></remarks>
	Public Function SaveData(ByVal bTestExists As Boolean) As SaveReturnEnum

		If Not bTestExists Then
			Dim nRow As Integer
			Dim bDuplicate As Boolean
			Dim bRow As Boolean
			errorSaving = False

			Dim rRow As UltraGridRow
			Dim cCategoryCode As String
			Dim cCategoryValue As String
			Dim cCategory As String

			' This commits the cell being edited, so the last typed value is included in the
			' checks below.
			grdCategories.PerformAction(UltraGridAction.ExitEditMode)

			nRow = 0
			' The scan stops at the first duplicate or missing category number. Rows lacking a
			' code, description or contact type are passed over without any check.
			Do Until nRow = grdCategories.Rows.Count Or bDuplicate
				rRow = grdCategories.Rows(nRow)
				cCategoryCode = rRow.Cells(KEY_CODE).Text
				cCategory = rRow.Cells(KEY_DESC).Text

				cCategoryValue = rRow.Cells(KEY_CATNO).Text
				If cCategoryCode.Length > 0 And cCategory.Length > 0 And rRow.Cells(KEY_CONTACT).Text.Length > 0 Then
					If cCategoryValue.Length > 0 Then
						' This rebuilds the stored category from the first letter of the
						' contact type plus the number, so "Customer" and 2 give "C2". It is
						' the reverse of the mapping in InitializeRow.
						rRow.Cells(KEY_CATEGORY).Value = rRow.Cells(KEY_CONTACT).Text.Substring(0, 1) + rRow.Cells(KEY_CATNO).Text
						If rRow.Cells(KEY_CODE).Activation = Activation.NoEdit Then
							bRow = True
						End If
						' Duplicates are matched on code, category number and contact type,
						' ignoring case. The same code may therefore exist once for Customer
						' and once for Supplier.
						If CheckForDuplicates(rRow.Cells(KEY_CODE).Text.Trim, rRow.Cells(KEY_CATNO).Text.Trim, rRow.Cells(KEY_CONTACT).Text.Trim) Then
							bDuplicate = True
						End If
					Else
						bDuplicate = True
						errorSaving = True
						MessageBox.Show("A Category Code is required.", "Cannot Save Category", MessageBoxButtons.OK, MessageBoxIcon.Warning)
					End If
				End If

				nRow += 1
			Loop

			If Not bDuplicate Then
				' The database update must come first. The shared lookup list is then cleared
				' and reloaded, and other views are told to refresh.
				categoryList.Update()
				CType(appBookKeeping.LookupCodes.Categories, ArrayList).Clear()
				appBookKeeping.LookupCodes.Categories.Populate(connectionString)
				m_Events.FireRefreshContactCatList()

				grdCategories.Rows.Refresh(RefreshRow.ReloadData)
				ChangesMade = False
			Else
				errorSaving = True
			End If
		Else
			' Only this path returns a value. The save path reports failure through
			' errorSaving instead.
			Return SaveReturnEnum.Exists

		End If
	End Function


	''' <summary>
	''' Save categories for editing forms
	''' </summary>
	''' <remarks></remarks>
	Protected Sub SaveCategories()
		' Every instance receives the save event. The checkIfActive call lets only the
		' instance on the active window save.
		If Me.ParentForm Is Nothing Then
			Exit Sub
		End If

		If (m_oForms Is Nothing) Then
			m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)

		End If

		If (m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms)) Then

			SaveData(False)
			' The flag is reset so a failed save does not carry into the next command.
			errorSaving = False
		End If
	End Sub

	''' <summary>
	''' Abandons the changes and closes the editing form.
	''' </summary>
	''' <remarks></remarks>
	Protected Sub CancelChanges()
		errorSaving = False
		If Me.ParentForm Is Nothing Then
			Exit Sub
		End If

		' A form named "CATEGORIES" is closed directly, without the active-window check.
		If Me.ParentForm.Name.ToUpper() = "CATEGORIES" Then
			If Not errorSaving Then
				Me.ParentForm.Close()
			End If

		Else

			If (m_oForms Is Nothing) Then
				m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)

			End If

			If (m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms)) Then

				If Not errorSaving Then
					Me.ParentForm.Close()

				End If
			End If
		End If
	End Sub


	''' <summary>
	''' Save categories for editing forms and close
	''' </summary>
	''' <remarks></remarks>
	Protected Sub SaveAndCloseCategories()

		If Me.ParentForm Is Nothing Then
			Exit Sub
		End If

		If Me.ParentForm.Name.ToUpper() = "CATEGORIES" Then

			SaveData(False)
			If Not errorSaving Then
				Me.ParentForm.Close()
			End If

		Else
			If (m_oForms Is Nothing) Then
				m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)

			End If

			If (m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms)) Then

				SaveData(False)
				If Not errorSaving Then
					Me.ParentForm.Close()
				End If
			End If
		End If
		errorSaving = False
	End Sub

	''' <summary>
	''' Shared event implementation to process the appropriate toolbard buttons when the embedded form is activated
	''' </summary>
	''' <param name="ActiveForm">The Active Form</param>
	''' <remarks></remarks>
	Protected Sub SetAsActiveWindow(ByVal ActiveForm As Form)
		If Not forReport Then
			Dim oTBMaster As New ToolbarMaster(appBookKeeping)

			If ActiveForm Is Me.ParentForm Then
				' The first activation builds the toolbar and keeps its tool collections in
				' this control's fields. Later activations rebuild from those collections. Only
				' Customer passes True, so All and Supplier load the same toolbar.
				If bLocalToolbarCreated = False Then
					' creates custom toolbar for this form - used to perform intitial creation only
					If contactsUsed = ContactType.Customer Then
						oTBMaster.LoadContactCategoryToolbar(Toolbar, ToolbarManager, True)
					Else
						oTBMaster.LoadContactCategoryToolbar(Toolbar, ToolbarManager, False)
					End If


					gToolsToInsertColl = ToolbarMaster.gToolsToInsertColl
					gNewPopupButtonsColl = ToolbarMaster.gNewPopupButtonsColl

					bLocalToolbarCreated = True
				Else
					' Creates the toolbar from existing collections
					oTBMaster.CreateSpecificToolbar(gToolsToInsertColl, Nothing, gNewPopupButtonsColl, Toolbar, ToolbarManager)
				End If

			End If
			' A ToolbarMaster is created and disposed on every activation.
			oTBMaster.Dispose()
			oTBMaster = Nothing
		End If

	End Sub

	''' <summary>
	''' Add a new rule if we are in the last cell of the grid and press TAB
	''' </summary>
	''' <remarks></remarks>
	Private Sub grdCategories_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
	  Handles grdCategories.KeyDown

		'Get active cell. If tab key pressed and we are in the last column of the last row then add
		'a new record
		If e.KeyValue = Keys.Tab Then
			If Not grdCategories.ActiveCell Is Nothing Then
				' Tab in the Category cell of the last row adds a row pre-filled from that
				' row.
				If Not grdCategories.ActiveCell.Row.HasNextSibling And UCase(grdCategories.ActiveCell.Column.Key) = KEY_CATNO Then
					AddNewRow(True)
				End If
			End If
		End If
		' Any key, including navigation keys, marks the data as changed.
		ChangesMade = True
	End Sub

	Private Sub grdCategories_BeforeRowsDeleted(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventArgs) Handles grdCategories.BeforeRowsDeleted
		Dim delRow As UltraGridRow
		' The objects are captured while the rows still hold their list items. After deletion
		' they no longer do.
		categoryListToDelete.Clear()
		For Each delRow In e.Rows
			categoryListToDelete.Add(CType(delRow.ListObject, cCategoryCode))
		Next
	End Sub

	Private Sub grdCategories_AfterRowsDeleted(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCategories.AfterRowsDeleted
		Dim row As cCategoryCode
		For Each row In categoryListToDelete
			' Deletion takes effect immediately, not at Save. The lookup list and grid are
			' reloaded afterwards.
			row.Delete()
		Next
		'Need to refresh the category codes collection after data changes.
		CType(appBookKeeping.LookupCodes.Categories, ArrayList).Clear()
		appBookKeeping.LookupCodes.Categories.Populate(connectionString)
		m_Events.FireRefreshContactCatList()
		LoadList()
		grdCategories.Rows.Refresh(RefreshRow.ReloadData)
	End Sub

	Private Sub LoadList()
		categoryList.Populate(connectionString)


		setupGridStyles()
		setupGridColumns()
		' This runs after the columns are set up, so read-only mode disables every cell,
		' Selected included.
		If appBookKeeping.CurrentCompany.CurrentMode = EditingMode.ReadOnly Then
			With grdCategories.DisplayLayout.Bands(0)
				Dim col As UltraGridColumn
				For Each col In .Columns
					col.CellActivation = Activation.Disabled
				Next col
			End With
		End If
	End Sub

	Private Sub grdCategories_CellChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles grdCategories.CellChange
		If e.Cell.Column.Key <> "Selected" Then

		Else
			' The value is flipped here so the loop below reads the state the user just chose.
			e.Cell.Value = Not e.Cell.Value
			Dim SelectAllChkd As Boolean = True
			For Each row As UltraGridRow In grdCategories.Rows
				' Comparing an Object to False relies on Option Strict Off.
				If row.Cells("Selected").Value = False Then
					SelectAllChkd = False
				End If
			Next
			' The handler is detached so that setting Checked does not overwrite every row's
			' Selected value.
			RemoveHandler chkSelectAll.CheckedChanged, AddressOf chkSelectAll_CheckedChanged
			chkSelectAll.Checked = SelectAllChkd
			AddHandler chkSelectAll.CheckedChanged, AddressOf chkSelectAll_CheckedChanged
		End If
	End Sub

	Private Sub SetSelectAll()

	End Sub

	Private Sub chkSelectAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged
		If chkSelectAll.Checked Then
			For Each row As UltraGridRow In grdCategories.Rows
				row.Cells("Selected").Value = True
			Next
		Else
			For Each row As UltraGridRow In grdCategories.Rows
				row.Cells("Selected").Value = False
			Next
		End If
	End Sub

	Private Sub AddDefaultRowFilters(ByVal contact As ContactType)
		' All adds no condition, so every row shows. Filters match the display text "Customer"
		' or "Supplier".
		Dim filters As ColumnFiltersCollection = grdCategories.DisplayLayout.Bands(0).ColumnFilters
		filters.ClearAllFilters()
		If contact = ContactType.Customer Then
			filters(KEY_CONTACT).FilterConditions.Add(FilterComparisionOperator.Equals, "Customer")
		ElseIf contact = ContactType.Supplier Then
			filters(KEY_CONTACT).FilterConditions.Add(FilterComparisionOperator.Equals, "Supplier")
		End If
	End Sub

	Private Sub FilterRows(ByVal contact As ContactType)
		AddDefaultRowFilters(contact)
		grdCategories.DisplayLayout.RefreshFilters()
	End Sub

	Private Sub ContactCategories_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		ChangesMade = False
	End Sub
	Private Function CheckForDuplicates(ByVal Code As String, ByVal Category As String, ByVal Contact As String) As Boolean

		Dim Counter As Integer = 0
		Dim row As UltraGridRow
		For Each row In grdCategories.Rows
			If row.Cells(KEY_CODE).Text.Trim.ToUpper = Code.ToUpper And row.Cells(KEY_CATNO).Text.Trim.ToUpper = Category.ToUpper And row.Cells(KEY_CONTACT).Text.Trim.ToUpper = Contact.ToUpper Then
				Counter = Counter + 1
			End If
		Next row
		' The row being checked counts itself, so only a count above 1 means another row
		' matches. When no message is shown the function returns False.
		If Counter > 1 Then
			MessageBox.Show("Category Code: '" + Code + "' has been entered." + vbNewLine + "The Categories have not been saved.", "Duplicate Category", MessageBoxButtons.OK, MessageBoxIcon.Warning)
			Return True
		End If
	End Function


	Private Sub grdCategories_Error(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ErrorEventArgs) Handles grdCategories.Error
		' This matches the grid's exact error text. The category is reset to 1, the grid's own
		' dialog is cancelled, and closing the form is stopped.
		If e.ErrorText = "Unable to update the data value: Value in the editor is not valid." AndAlso grdCategories.ActiveCell.Column.Key.Trim.ToUpper = KEY_CATNO Then
			MessageBox.Show("The Category: '" + grdCategories.ActiveCell.Text + "' is not valid.", "Invalid Category", MessageBoxButtons.OK, MessageBoxIcon.Warning)
			grdCategories.ActiveCell.Value = 1
			e.Cancel = True
			m_Events.FireCancelFormClose()
		End If
	End Sub

	Private Sub grdCategories_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles grdCategories.KeyPress

		If Not grdCategories.ActiveCell Is Nothing Then
			' Typing is swallowed in the contact and category cells, so their values come only
			' from the drop-down lists.
			If grdCategories.ActiveCell.Column.Key.ToUpper() = KEY_CATNO Or grdCategories.ActiveCell.Column.Key.ToUpper() = KEY_CONTACT Then
				e.Handled = True
			ElseIf Not IsNumeric(e.KeyChar) And Not e.KeyChar = ControlChars.Back And UCase(grdCategories.ActiveCell.Column.Key) = KEY_CATNO Then
				e.Handled = True

			ElseIf grdCategories.ActiveCell.Column.Key.ToUpper() = KEY_DESC Then
				' Descriptions are capped at 80 characters while typing. Backspace is still
				' allowed at the limit.
				If grdCategories.ActiveCell.Text.Length >= 80 And Not e.KeyChar = ControlChars.Back Then
					e.Handled = True
				Else
					ChangesMade = True
				End If
			Else
				ChangesMade = True
			End If
		End If
	End Sub

	Protected Overrides Sub OnLoad(ByVal e As EventArgs)
		MyBase.OnLoad(e)
		BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(grdCategories)
	End Sub

#End Region


End Class
