' A user control that shows nominal accounts in a grid with one rate per account, serving either
' fixed asset depreciation rates or partners' shares of profit depending on formType. The host
' sets the app engine (which supplies the connection string), the group, the subgroup and the form
' type before the control loads, and loading fills a cNominalRateList and binds it to the grid.
' Commands arrive through shared events wired in the constructor and unwired on Disposed, so every
' open instance receives every event. For that reason the save and close handlers first check
' through checkIfActive that their parent form is the active one. Saving on partner forms requires
' the shares to total exactly 100, and save-and-close records its outcome in closeForm for the
' CloseSavedForm event raised afterwards.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Functions

Public Class NominalRates
	Inherits System.Windows.Forms.UserControl
	
#Region "Globals"
	Public Shared WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events
	''' <summary>
	''' Filled only by the setAppEngine setter and passed to both Populate and Update, so it stays
	''' unset until an engine is assigned.
	''' </summary>
	Private connectionString As String
	Private formType As formUse
	''' <summary>
	''' The single list bound as the grid's DataSource; LoadList refills this same object and
	''' SaveData sums and writes it back.
	''' </summary>
	Private nomRatesList As New cNominalRateList
	Private group As String
	Private subGroup As String
	
	Private Const COL_CODE As String = "AnalysisCode"
	Private Const COL_DESC As String = "Description"
	Private Const COL_RATE As String = "NomRate"
	Private Const VALUE_FORMAT As String = "#,##0.00 ;#,##0.00-"
	
	Private appBookkeeping As appEngine
	
	Private m_oForms As finWindowsManager
	
	Private m_oFuncs As New BRAROZO.SME.Functions.Functions
	
	''' <summary>
	''' Set True by SaveData when partner shares do not total 100; SaveAndClose reads it to decide
	''' whether the form may close.
	''' </summary>
	Public errorSaving As Boolean
	''' <summary>
	''' Set by any character typed in the grid and cleared by a successful save or by abandoning the
	''' form.
	''' </summary>
	Public ChangesMade As Boolean
	
       Private closeForm As Boolean
       ''' <summary>
       ''' False until the first activation has loaded the toolbar; after that, FormActivate
       ''' reinserts the two cached tool collections below instead of loading it again.
       ''' </summary>
       Private localToolbarCreated As Boolean
       Private ToolsToInsert As New Collection
       Private NewPopupButtonsToInsert As New Collection

#End Region

	Public Sub New()
		MyBase.New()
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()

		' The events are shared, so each handler here is matched by a RemoveHandler in
		' NominalRates_Disposed; a handler left registered would keep being called after the
		' control is gone.
		AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnRefreshNominalRatesEvent, AddressOf LoadList
		AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf FormActivate
		AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNewFixedAssetsEvent, AddressOf NewFixedAsset
		AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNewPartnersEvent, AddressOf NewPartner
		AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndCloseNominalRatesEvent, AddressOf SaveAndClose
		AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveNominalRatesEvent, AddressOf Save
		AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnCloseSavedFormEvent, AddressOf CloseSavedForm
		AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnAbandonNominalRatesEvent, AddressOf FormClose

		'Add any initialization after the InitializeComponent() call
	End Sub
	
#Region "Properties"
	
	Public Property setFormType() As formUse
		Get
			Return formType
		End Get
		Set(ByVal Value As formUse)
			formType = Value
		End Set
	End Property
	
	''' <summary>
	''' Assigning an engine also copies its ConnectionBroker into connectionString; assigning
	''' Nothing leaves the previous connection string in place.
	''' </summary>
	Public Property setAppEngine() As appEngine
		Get
			Return appBookkeeping
		End Get
		Set(ByVal Value As appEngine)
			appBookkeeping = Value
			If Not appBookkeeping Is Nothing Then
				connectionString = appBookkeeping.ConnectionBroker
			End If
		End Set
	End Property
	
	''' <summary>
	''' Group and subgroup are passed to Populate as the filter, so they must be set before the
	''' control loads.
	''' </summary>
	Public Property nomGroup() As String
		Get
			nomGroup = group
		End Get
		Set(ByVal Value As String)
			group = Value
		End Set
	End Property

	Public Property nomSubGroup() As String
		Get
			nomSubGroup = subGroup
		End Get
		Set(ByVal Value As String)
			subGroup = Value
		End Set
	End Property

	Public Property WindowsManager() As finWindowsManager
		Get
			WindowsManager = m_oForms
		End Get
		Set(ByVal Value As finWindowsManager)
			m_oForms = Value
		End Set
	End Property
	
#End Region
	
#Region "UI Functions"
	
	''' <summary>
	''' Sets the help file, loads and binds the list, then titles the parent form according to the
	''' form type.
	''' </summary>
	Private Sub NominalRates_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
           Me.HelpProvider1.HelpNamespace = (System.Windows.Forms.Application.StartupPath & "\bkhelp.chm")
		
		Dim ctrl As System.Windows.Forms.Control
		' Partner forms get only the help namespace; every other mode points each top-level
		' control at the fixed assets topic.
		If (Me.formType <> formUse.Partners_View) And (Me.formType <> formUse.Partners_Shares) Then
			For	Each ctrl In Me.Controls
				Me.HelpProvider1.SetHelpKeyword(ctrl, "fixed_assets.htm")
				Me.HelpProvider1.SetHelpNavigator(ctrl, HelpNavigator.Topic)
			Next ctrl
		End If
		LoadList()

		If Me.formType = formUse.Fixed_Asset_Depreciation Then
			Me.ParentForm.Text = "Fixed Asset Depreciation Rates"
		ElseIf Me.formType = formUse.Partners_Shares Then
			Me.ParentForm.Text = "Capital: Partnerships - Share of Profits"
		ElseIf Me.formType = formUse.Fixed_Asset_View Then
			Me.ParentForm.Text = "Fixed Asset Depreciation Rates"
		ElseIf Me.formType = formUse.Partners_View Then
			Me.ParentForm.Text = "Capital: Partnerships - Share of Profits"
		End If
	End Sub
	
	''' <summary>
	''' Clears any stored appearances and applies light borders and a window background, wrapped in
	''' Begin/EndUpdate so the grid repaints once.
	''' </summary>
	Private Sub setupGridStyles()

		If grdNominalRates.DisplayLayout.Appearances.Count > 0 Then
			grdNominalRates.DisplayLayout.Appearances.Clear()
		End If
		grdNominalRates.BeginUpdate()
			grdNominalRates.DisplayLayout.Override.CellAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
			grdNominalRates.DisplayLayout.Override.RowAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
			grdNominalRates.DisplayLayout.Appearance.BackColor = System.Drawing.SystemColors.Window
		grdNominalRates.EndUpdate()
	End Sub
	
	''' <summary>
	''' Walks every column the bound list exposes in band 0, shows only the code, description and
	''' rate columns in that order, and hides every other column.
	''' </summary>
	Private Sub setupGridColumns()
		Dim I As Integer
		Dim colKey As String
		With grdNominalRates.DisplayLayout.Bands(0)
			For I = 0 To .Columns.Count - 1
				
				colKey = .Columns(I).Key
				
				If colKey = COL_CODE Then
					.Columns(COL_CODE).Header.Caption = "N/C"
					.Columns(COL_CODE).Header.VisiblePosition = 0
					.Columns(COL_CODE).CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
					.Columns(COL_CODE).Width = 50
				ElseIf colKey = COL_DESC Then
					.Columns(COL_DESC).Header.Caption = "Nominal Account"
					.Columns(COL_DESC).Width = 250
					.Columns(COL_DESC).Header.VisiblePosition = 1
					.Columns(COL_DESC).CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
				ElseIf colKey = COL_RATE Then
					.Columns(COL_RATE).Header.Caption = "Rate"
					.Columns(COL_RATE).Format = "d"
					.Columns(COL_RATE).Width = 50
					.Columns(COL_RATE).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Center
					
                       ' While the company is in Edit mode the rate column is made read-only,
                       ' leaving all three visible columns non-editable.
                       If appBookkeeping.CurrentCompany.CurrentMode = EditingMode.Edit Then
						.Columns(COL_RATE).CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
					End If
					
					.Columns(COL_RATE).Header.VisiblePosition = 2
					' The 0 to 100 bounds match the message that grdNominalRates_Error shows for a
					' rejected rate.
					.Columns(COL_RATE).MaxValue = 100.0!
					.Columns(COL_RATE).MinValue = 0.0!
				Else
					.Columns(I).Hidden = True
				End If
			Next I
		End With
		grdNominalRates.DisplayLayout.AutoFitColumns = True
	End Sub
	
	''' <summary>
	''' Passing True only returns NothingToSave; passing False validates and writes the list.
	''' Callers in this control act on errorSaving rather than on the return value.
	''' </summary>
	Public Function SaveData(ByVal bTestExists As Boolean) As BRAROZO.SME.SaveReturnEnum
		Dim I As Integer
		If Not bTestExists Then
			Dim fTotalShare As Single = 0
			Dim bTotalOK As Boolean = True
							
			errorSaving = False
			' A value still being typed into a cell is committed before the total is summed
			' and the list saved.
			grdNominalRates.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode)
			
			' Both partner modes must total exactly 100: shares of 60 and 40 are saved, while 60
			' and 30 sum to 90, show that figure in the message, set errorSaving and write
			' nothing.
			If Me.formType = formUse.Partners_Shares Or Me.formType = formUse.Partners_View Then
				Dim objPartner As cNominalRate
				
                   For Each objPartner In nomRatesList
                       fTotalShare += objPartner.NomRate
                   Next
			
				If Not fTotalShare = 100 Then bTotalOK = False
			End If
				
			If bTotalOK Then
				
				' Only reached when the total check passed or the form is a fixed asset form,
				' which has no total rule.
				nomRatesList.Update(connectionString)
				
				ChangesMade = False
				errorSaving = False
			Else
				MsgBox("The partners shares must add up to 100%, currently they add up to " & CStr(fTotalShare) & vbCr & "Please rectify the problem before saving again", MsgBoxStyle.Critical, "Shares do not total 100%")
				errorSaving = True
			End If
		Else
			Return SaveReturnEnum.NothingToSave
		End If
		
	End Function
	
	''' <summary>
	''' Acts only in the two view modes and only when the form being activated is this control's own
	''' parent.
	''' </summary>
	Protected Sub FormActivate(ByVal ActiveForm As System.Windows.Forms.Form)
		If Me.formType = formUse.Fixed_Asset_View Or Me.formType = formUse.Partners_View Then
			
               Dim pToolbars As New CommonLedgerFuncs(appBookkeeping)

			If Not Me.ParentForm Is Nothing Then
				If ActiveForm Is ParentForm Then
					If localToolbarCreated Then
                           pToolbars.CreateSpecificToolbar(ToolsToInsert, Nothing, NewPopupButtonsToInsert, CommonLedgerFuncs.m_Toolbar, CommonLedgerFuncs.m_ToolbarManager)
					Else
						If Me.formType = formUse.Fixed_Asset_View Then
                               pToolbars.LoadNomRatesToolbar(CommonLedgerFuncs.m_Toolbar, CommonLedgerFuncs.m_ToolbarManager, CommonLedgerFuncs.FormType.FixedAssetsDeprec)
						ElseIf Me.formType = formUse.Partners_View Then
                               pToolbars.LoadNomRatesToolbar(CommonLedgerFuncs.m_Toolbar, CommonLedgerFuncs.m_ToolbarManager, CommonLedgerFuncs.FormType.PartnersDeprec)
						End If
						' Keeps the collections built by LoadNomRatesToolbar so later activations
						' can reinsert the same tools.
						ToolsToInsert = pToolbars.collToolsToInsert
						NewPopupButtonsToInsert = pToolbars.collPopupButtonsToInsert

						localToolbarCreated = True
					End If
				End If
			End If
			
			pToolbars = Nothing
			
		End If
	End Sub
	
	''' <summary>
	''' Opens an empty fixed asset entry form. If there is no engine, pOK stays False and the
	''' not-allowed message is shown, the same as in Edit or Delete mode.
	''' </summary>
	Protected Sub NewFixedAsset()
		
		Dim pOK As Boolean
		
		If Not appBookkeeping Is Nothing Then
			If (appBookkeeping.CurrentCompany.CurrentMode <> EditingMode.Edit) And (appBookkeeping.CurrentCompany.CurrentMode <> EditingMode.Delete) Then
				pOK = True
			Else
				pOK = False
			End If
		End If
		
		If pOK Then
			If Not Me.ParentForm Is Nothing Then
                   Dim pfrm As New FixedAssetsPartnerships

				' When the host supplied no windows manager, one is built from the parent form's
				' own parent; Save, SaveAndClose and FormClose do the same.
				If m_oForms Is Nothing Then
					m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
				End If

				pfrm.setFormType = FixedAssetsPartnerships.formUse.Fixed_Assets
				pfrm.setAppEngine = appBookkeeping
				pfrm.WindowsManager = m_oForms
					
				m_oForms.CreateForm(pfrm, "Nominal", "Fixed Assets", GenericForm.genTabs.Introduction, GenericForm.genTabs.AllTabs, "NO GUID", DuplicateFormTypes.None)
			End If
		Else
			MsgBox("You are not allowed to enter new details while in this mode of database review", MsgBoxStyle.Critical, "New Data Entry Not Allowed")
		End If
	End Sub
	
	''' <summary>
	''' Same rules as NewFixedAsset, but opens the entry form in partners mode.
	''' </summary>
	Protected Sub NewPartner()
		
		Dim pOK As Boolean
		
		If Not appBookkeeping Is Nothing Then
               If (appBookkeeping.CurrentCompany.CurrentMode <> EditingMode.Edit) And (appBookkeeping.CurrentCompany.CurrentMode <> EditingMode.Delete) Then
				pOK = True
			Else
				pOK = False
			End If
		End If
		
		If pOK Then
			If Not Me.ParentForm Is Nothing Then
                   Dim pfrm As New FixedAssetsPartnerships
				
				If m_oForms Is Nothing Then
					m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
				End If
				
				pfrm.setFormType = FixedAssetsPartnerships.formUse.Partners
				pfrm.setAppEngine = appBookkeeping
				pfrm.WindowsManager = m_oForms
				
				m_oForms.CreateForm(pfrm, "Nominal", "Partnerships", GenericForm.genTabs.Introduction, GenericForm.genTabs.AllTabs, "NO GUID", DuplicateFormTypes.None)
			End If
		Else
			MsgBox("You are not allowed to enter new details while in this mode of database review", MsgBoxStyle.Critical, "New Data Entry Not Allowed")
		End If
	End Sub
	
	''' <summary>
	''' errorSaving is cleared straight after the save, so a failed partner total is reported only
	''' through SaveData's message box.
	''' </summary>
	Protected Sub Save()
		If Not Me.ParentForm Is Nothing Then
			If m_oForms Is Nothing Then
				m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
			End If
			If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
				SaveData(False)
				errorSaving = False
			End If
		End If
	End Sub
	
	Protected Sub SaveAndClose()
		If Not Me.ParentForm Is Nothing Then
			If m_oForms Is Nothing Then
				m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
			End If
			' When this form is not active, closeForm keeps whatever value it already had.
			If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
				SaveData(False)
				closeForm = Not errorSaving
			End If
			' closeForm is set False when the save failed. CloseSavedForm, raised afterwards,
			' closes the form only if this set it.
			' errorSaving is cleared after being read so the next save starts clean.
			errorSaving = False
		End If
	End Sub
	
	''' <summary>
	''' closeForm is not reset here, so it keeps the result of the last SaveAndClose until the next
	''' one runs.
	''' </summary>
	Protected Sub CloseSavedForm()
		If Not Me.ParentForm Is Nothing Then
			If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
				If closeForm Then
					Me.ParentForm.Close()
				End If
			End If
		End If
	End Sub
	
	''' <summary>
	''' Abandon clears ChangesMade before closing, so unsaved grid edits are discarded without a
	''' prompt.
	''' </summary>
	Protected Sub FormClose()
		If Not Me.ParentForm Is Nothing Then
			If m_oForms Is Nothing Then
				m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
			End If
			If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
				ChangesMade = False
				Me.ParentForm.Close()
			End If
		End If
	End Sub
	
	''' <summary>
	''' Also the handler for the shared refresh event, which runs on every open instance without an
	''' active-form check. The column setup is repeated after each rebind because the bound list
	''' supplies the band's columns.
	''' </summary>
	Protected Sub LoadList() 

		nomRatesList.Populate(connectionString, group, subGroup)
		
		grdNominalRates.DataSource = nomRatesList
		setupGridStyles()
		setupGridColumns()
		grdNominalRates.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.ReloadData)
	End Sub
	
	Private Sub NominalRates_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
		RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnRefreshNominalRatesEvent, AddressOf LoadList
		RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf FormActivate
		RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNewFixedAssetsEvent, AddressOf NewFixedAsset
		RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNewPartnersEvent, AddressOf NewPartner
		RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndCloseNominalRatesEvent, AddressOf SaveAndClose
		RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveNominalRatesEvent, AddressOf Save
		RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnCloseSavedFormEvent, AddressOf CloseSavedForm
		RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnAbandonNominalRatesEvent, AddressOf FormClose
	End Sub
	
	''' <summary>
	''' Outside Edit and Delete modes, a double-click in a view mode opens the detail form for the
	''' active row's NominalSet; in the two editing modes nothing opens.
	''' </summary>
	Private Sub grdNominalRates_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grdNominalRates.DoubleClick
		Dim pOK As Boolean
		If Not appBookkeeping Is Nothing Then
               If (appBookkeeping.CurrentCompany.CurrentMode <> EditingMode.Edit) And (appBookkeeping.CurrentCompany.CurrentMode <> EditingMode.Delete) Then
				pOK = True
			Else
				pOK = False
			End If
		End If
					
		If pOK Then
			If grdNominalRates.ActiveRow Is Nothing Then Exit Sub
			With CType(grdNominalRates.DataSource, cNominalRateList)
                   Dim pfrm As New FixedAssetsPartnerships
				' The row index is used directly as the list index, so the grid's row order must
				' match the list's order.
				Dim pNomSet As Integer = CType(.Item(grdNominalRates.ActiveRow.Index), cNominalRate).NominalSet
				If Me.formType = formUse.Fixed_Asset_View Then
					pfrm.setFormType = FixedAssetsPartnerships.formUse.Fixed_Assets
					pfrm.NominalSet = pNomSet
					pfrm.setAppEngine = appBookkeeping
					pfrm.WindowsManager = m_oForms
					m_oForms.CreateForm(pfrm, "Nominal", "Fixed Assets", GenericForm.genTabs.Introduction, GenericForm.genTabs.AllTabs, "NO GUID", DuplicateFormTypes.None)
				ElseIf Me.formType = formUse.Partners_View Then
					pfrm.setFormType = FixedAssetsPartnerships.formUse.Partners
					pfrm.NominalSet = pNomSet
					pfrm.setAppEngine = appBookkeeping
					pfrm.WindowsManager = m_oForms
					m_oForms.CreateForm(pfrm, "Nominal", "Partnerships", GenericForm.genTabs.Introduction, GenericForm.genTabs.AllTabs, "NO GUID", DuplicateFormTypes.None)
				End If
			End With
		Else
			MsgBox("You are not allowed to edit details while in this mode of database review", MsgBoxStyle.Critical, "Edit Is Not Allowed")
		End If
	End Sub
	
	''' <summary>
	''' Any character key pressed in the grid counts as a change, whether or not a value actually
	''' changes.
	''' </summary>
	Private Sub grdNominalRates_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles grdNominalRates.KeyPress
		ChangesMade = True
	End Sub
	
	''' <summary>
	''' Handles data errors on the rate column only: the cell is reset to 0 and its text selected.
	''' An empty rejected input cancels the error event instead of showing the message.
	''' </summary>
	Private Sub grdNominalRates_Error(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ErrorEventArgs) Handles grdNominalRates.Error
		With e
			If .DataErrorInfo.Cell.Column.Key = COL_RATE Then
				.DataErrorInfo.Cell.Value = 0
				.DataErrorInfo.Cell.SelStart = 0
				.DataErrorInfo.Cell.SelLength = .DataErrorInfo.Cell.Text.Length
				If .DataErrorInfo.InvalidValue Is "" Then .Cancel = True
				.ErrorText = "Rate must be between 0 and 100"
				.DataErrorInfo.Cell.Column.ResetDefaultCellValue()
			End If
		End With
	End Sub
	
	''' <summary>
	''' Rows can never be deleted from the grid, so the list's membership comes only from Populate.
	''' </summary>
	Private Sub grdNominalRates_BeforeRowsDeleted(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventArgs) Handles grdNominalRates.BeforeRowsDeleted
		e.Cancel = True
	End Sub
	
	''' <summary>
	''' MyBase.OnLoad raises Load first, so NominalRates_Load and its own grid styling run before
	''' the common grid style is applied.
	''' </summary>
	Protected Overrides Sub OnLoad(ByVal e As EventArgs)
		MyBase.OnLoad(e)
		
		BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(grdNominalRates)
	End Sub
	
#End Region
	
#Region "Enumerations"
	
	''' <summary>
	''' Depreciation and Shares are the editing uses. The two View uses add a toolbar on activation
	''' and open a detail form on double-click. Both partner values trigger the 100 percent check in
	''' SaveData.
	''' </summary>
	Public Enum formUse
		Fixed_Asset_Depreciation = 1
		Partners_Shares = 2
		Fixed_Asset_View = 3
		Partners_View = 4
	End Enum
	
#End Region
End Class
