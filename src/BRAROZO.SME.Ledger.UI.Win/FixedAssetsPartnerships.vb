' Lets the user build or edit one set of nominal accounts for either fixed assets or partners,
' showing one grid row per account, with the set's name typed into txtName. setFormType and
' NominalSet must be set before setAppEngine, because setting the engine runs LoadAccountDetails
' at once and that method reads both. For a new set it makes one blank account per sub-group of
' the chosen nominal group and gives each a suggested code. For an existing set it loads that
' set's accounts and rate name. Toolbar verbs arrive as shared events wired up in the constructor.
' Save, Save and New, and Save and Close all go through SaveData, which validates with
' areCodesValid and then writes the accounts and their rates.
Imports System.Data.OleDb
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Functions.Functions
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.Win.WinManager

Public Class FixedAssetsPartnerships
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Only Fixed_Assets is ever tested, so an unset formType (0) behaves as Partners everywhere in
    ''' this control.
    ''' </summary>
    Public Enum formUse
        Fixed_Assets = 1
        Partners = 2
    End Enum

    ''' <summary>
    ''' Read by LoadAccountDetails, SaveData, FormActivate and getDefaultNomCode to choose the
    ''' group, the messages, the toolbar and the code step.
    ''' </summary>
    Private formType As formUse
    Private appBookkeeping As appEngine
    Private connectionString As String
    ''' <summary>
    ''' Sub-groups of the current nominal group, filled only when a new set is being built.
    ''' </summary>
    Private subGroupsList As New cNominalSubGroupsList
    ''' <summary>
    ''' Grid data source: each grdCodes row is bound to one cNominalAccount in this list, so cell
    ''' edits land on these objects and SaveData saves them.
    ''' </summary>
    Private nomList As New cNominalList

    ''' <summary>
    ''' setupGridColumns compares these to upper-cased column keys, so they must stay upper case.
    ''' </summary>
    Private Const KEY_CODE As String = "ANALYSISCODE"
    Private Const KEY_DESC As String = "DESCRIPTION"
    Private Const KEY_GROUP As String = "GROUP"
    Private Const KEY_SUBGROUP As String = "SUBGROUP"
    ''' <summary>
    ''' The name text already merged into every row description; txtName_TextChanged replaces this
    ''' text in each description with the new text.
    ''' </summary>
    Private nameEntered As String
    ''' <summary>
    ''' Set in grdCodes_KeyDown and read in grdCodes_KeyPress for the same key stroke, to swallow
    ''' characters that are not allowed.
    ''' </summary>
    Private booRestrictKeypress As Boolean
    ''' <summary>
    ''' True after a failed SaveData; the verb handlers read it and then reset it to False.
    ''' </summary>
    Public errorSaving As Boolean
    ''' <summary>
    ''' Shared instance used to raise FireRefreshNominalRates after a successful save.
    ''' </summary>
    Public Shared WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events                ' nominal rate Task Pane events
    Public ChangesMade As Boolean
    ''' <summary>
    ''' Set by SaveAndClose when its save succeeded; CloseSavedForm closes the parent form only when
    ''' it is True.
    ''' </summary>
    Private closeForm As Boolean

    ''' <summary>
    ''' Created on first use from the parent form's own ParentForm and passed to checkIfActive.
    ''' </summary>
    Private m_oForms As finWindowsManager
    Private m_oFuncs As New Functions.Functions

    ''' <summary>
    ''' False until the first activation has loaded the nominal rates toolbar and cached its tool
    ''' collections in ToolsToInsert and NewPopupButtonsToInsert.
    ''' </summary>
    Private localToolbarCreated As Boolean
    Private ToolsToInsert As New Collection
    Private NewPopupButtonsToInsert As New Collection

    Private ExistingSetRates As Boolean                 'to keep track of whether setrate is coming from an existing set of rates
    ''' <summary>
    ''' 0 means a set that has not been saved yet; SaveData gives it the next free number, and
    ''' SaveAndNew sets it back to 0.
    ''' </summary>
    Private nomSet As Integer

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' The event handlers are shared, so every live instance receives every verb; each handler
    ''' therefore checks that its own parent form is the active one.
    ''' FixedAssetsPartnerships_Disposed removes the same handlers.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf FormActivate
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndCloseNominalRatesEvent, AddressOf SaveAndClose
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndNewNominalRatesEvent, AddressOf SaveAndNew
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveNominalRatesEvent, AddressOf Save
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnCloseSavedFormEvent, AddressOf CloseSavedForm
        ' Abandon maps to FormClose, which closes without saving.
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnAbandonNominalRatesEvent, AddressOf FormClose
    End Sub

#End Region

#Region " Properties "
    'Type of Control Access - FixedAsset Or Partner
    Public Property setFormType() As formUse
        Get
            Return formType
        End Get
        Set(ByVal Value As formUse)
            ' Storing the type does not reload the grid; it must be set before setAppEngine.
            formType = Value
        End Set
    End Property

    'Set Application Bookkeeping details
    Public Property setAppEngine() As appEngine
        Get
            Return appBookkeeping
        End Get
        Set(ByVal Value As appEngine)
            ' Assigning the engine is what loads the grid. A Nothing engine stores Nothing, keeps
            ' the old connection string and skips the load.
            appBookkeeping = Value
            If Not appBookkeeping Is Nothing Then
                connectionString = appBookkeeping.ConnectionBroker
                LoadAccountDetails()
            End If
        End Set
    End Property

    Public Property WindowsManager() As finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    ''' <summary>
    ''' Only read during LoadAccountDetails, so it must be set before setAppEngine to open an
    ''' existing set; a later change takes effect at the next reload or save.
    ''' </summary>
    Public Property NominalSet() As Integer
        Get
            Return nomSet
        End Get
        Set(ByVal Value As Integer)
            nomSet = Value
        End Set
    End Property
#End Region

    ' ******************************************************************************************************
    ' FUNCTION:     FixedAssetsPartnerships_Load
    ' DESCRIPTION:  Load event for Fixed Assets Nominal Rates control
    ' **************************************************************************
    Private Sub FixedAssetsPartnerships_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'added code for help here
        HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"
        ' Only direct child controls get the help topic; controls nested inside containers are not
        ' visited.
        Dim ctl As Control

        For Each ctl In Me.Controls
            HelpProvider1.SetHelpKeyword(ctl, "fixed_asset_new.htm")
            HelpProvider1.SetHelpNavigator(ctl, HelpNavigator.Topic)
        Next ctl

        'end of added code for help
        txtName.MaxLength = 31
        ' Cleared here so that a TextChanged raised earlier, while an existing name was loaded
        ' into txtName, is not counted as a user edit.
        ChangesMade = False

    End Sub

    ' ******************************************************************************************************
    ' PURPOSE:      To initialise the form display
    ' ***********************************************************************************
    Private Sub LoadAccountDetails()
        ' Rebinds the grid to nomList, then fills nomList either with new blank accounts per
        ' sub-group or with the accounts of set nomSet.
        Dim strGroup As String, nomAcct As cNominalAccount, nomID As Integer
        Dim nomRate As New cNominalRate(connectionString)

        ' Styles must come first, because setupGridStyles binds the grid to nomList and
        ' setupGridColumns configures the band that binding creates.
        setupGridStyles()
        setupGridColumns()

        If formType = formUse.Fixed_Assets Then
            strGroup = GetNominalGroupLetter(NominalGroupIndex.Fixed_Assets)
        Else
            strGroup = GetNominalGroupLetter(NominalGroupIndex.Partnership_and_Members_funds)
        End If

        ' Load up Blank nominal list and lookuplist
        nomList.Clear()

        ' New set: one row per sub-group of the group, each with a suggested code and a
        ' description still waiting for the name.
        If nomSet = 0 Then
            'TO Get Nominal Sub Groups Based on the Accounts Type (Fixed Assets or Partnership Accounts!)

            subGroupsList.Populate(connectionString, strGroup)

            For Each nomSubGroups As cNominalSubGroups In subGroupsList
                nomAcct = New cNominalAccount(connectionString)
                nomList.Add(nomAcct)
                ' The grid is refreshed after each Add so that GetRow(ChildRow.Last) returns the
                ' row bound to the account just added; the cell writes then reach that account.
                grdCodes.Rows.Refresh(RefreshRow.ReloadData)
                grdCodes.Rows.Refresh(RefreshRow.RefreshDisplay)
                With grdCodes.GetRow(ChildRow.Last)
                    .Cells(KEY_CODE).Value = getDefaultNomCode(strGroup, nomSubGroups.SubGroup)
                    .Cells(KEY_GROUP).Value = strGroup
                    .Cells(KEY_SUBGROUP).Value = nomSubGroups.SubGroup
                    ' The description starts as " - " plus the proper-cased sub-group name, for
                    ' example " - Motor Vehicles". txtName_TextChanged later puts the typed name
                    ' in front of it.
                    .Cells(KEY_DESC).Value = " - " & StrConv(nomSubGroups.Description, VbStrConv.ProperCase)
                End With
            Next
        Else
            ' Load up the nominal rates from the existing set
            nomList.Populate(connectionString, nomSet)
            grdCodes.Rows.Refresh(RefreshRow.RefreshDisplay)

            ' Picks the account in the key sub-group (fixed assets, or partners' current account)
            ' to read the set name from; the last match wins, and nomID stays 0 if none matches.
            For Each nomAcct In nomList
                If formType = formUse.Fixed_Assets Then
                    If nomAcct.SubGroup = GetNominalSubGroupLetter(NominalSubGroupIndex.Fixed_Assets) Then
                        nomID = nomAcct.AccountID
                    End If
                Else
                    If nomAcct.SubGroup = GetNominalSubGroupLetter(NominalSubGroupIndex.Partners_current_account) Then
                        nomID = nomAcct.AccountID
                    End If
                End If
            Next

            nomRate.AccountID = nomID
            nomRate.Refresh()
            ' nameEntered is set before txtName.Text, so the TextChanged this raises finds the two
            ' equal and leaves the loaded descriptions untouched.
            nameEntered = nomRate.RateDescription
            txtName.Text = nomRate.RateDescription

        End If
    End Sub

    ' ******************************************************************************************************
    ' PURPOSE:      To prepare the grid (nothing to initialise other than default column collapse)
    ' ***********************************************************************************
    Private Sub grdCodes_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdCodes.InitializeLayout
        With e.Layout
            ' A single header click sorts by that column, and row filtering applies to every row
            ' in the band.
            .Override.HeaderClickAction = HeaderClickAction.SortSingle
            .Override.RowFilterMode = RowFilterMode.AllRowsInBand
            .Override.AllowRowFiltering = DefaultableBoolean.[True]
        End With
        grdCodes.DisplayLayout.AutoFitColumns = True
        ' Rows come only from nomList, so the grid must not offer a new-row line.
        grdCodes.DisplayLayout.Override.AllowAddNew = AllowAddNew.No
    End Sub

    ' ******************************************************************************************************
    ' PURPOSE:      Build grid styles
    ' ***********************************************************************************
    Private Sub setupGridStyles()
        With grdCodes

            If .DisplayLayout.Appearances.Count > 0 Then .DisplayLayout.Appearances.Clear()
            ' BeginUpdate/EndUpdate stop repainting while the appearances and the data source are
            ' replaced.
            .BeginUpdate()

            .DisplayLayout.Override.CellAppearance.BorderColor = SystemColors.ControlLight
            .DisplayLayout.Override.RowAppearance.BorderColor = SystemColors.ControlLight

            .DisplayLayout.Appearance.BackColor = SystemColors.Window
            ' Clearing first drops the old rows, so assigning the same nomList object again binds
            ' it afresh.
            .DataSource = Nothing           ' clear existing rows
            .DataSource = nomList           ' set to populated array

            .EndUpdate()
        End With
    End Sub

    ' ******************************************************************************************************
    ' PURPOSE:      To set up the column sizes on the grid
    ' ***********************************************************************************
    Private Sub setupGridColumns()

        With grdCodes.DisplayLayout.Bands(0)
            Dim colId As Integer
            Dim colCount As Integer = .Columns.Count

            For colId = 0 To colCount - 1
                ' Column keys are upper-cased before matching, so bound property names match the
                ' KEY_ constants whatever their case.
                Select Case UCase(.Columns(colId).Key)
                    Case KEY_CODE
                        .Columns(colId).Width = 100
                        .Columns(colId).Header.Caption = "N/C"
                        ' Codes may be at most 7 characters and are the only editable cells.
                        .Columns(colId).FieldLen = 7
                        .Columns(colId).CellActivation = Activation.AllowEdit
                    Case KEY_DESC
                        .Columns(colId).Width = 250
                        .Columns(colId).Header.Caption = "Name"
                        .Columns(colId).FieldLen = 50
                        ' Descriptions cannot be edited in the grid; they change only through
                        ' txtName_TextChanged.
                        .Columns(colId).CellActivation = Activation.Disabled
                    Case Else
                        ' Every bound property other than code and description is hidden.
                        .Columns(colId).Hidden = True   ' header rows set as hidden! (just use for structural definitions)
                End Select
            Next colId

            .Columns(KEY_CODE).Header.VisiblePosition = 0
            .Columns(KEY_DESC).Header.VisiblePosition = 1

        End With

    End Sub
    ' ******************************************************************************************************
    ' PURPOSE:      Save the data to parent object or insert into database
    ' ***********************************************************************************
    Public Function SaveData(ByVal bTestExists As Boolean) As SaveReturnEnum
        ' With bTestExists True it returns ALREADY_EXISTS and writes nothing. On every other path
        ' it ends without Return, so the enum's default comes back and the real outcome is
        ' reported in errorSaving.
        Dim nomSave As New cNominalAccount(connectionString)
        Dim nomRate As cNominalRate
        Dim bNewSet As Boolean

        If bTestExists = False Then
            errorSaving = False
            ' Moving the active cell commits any edit still open in the grid to its bound account
            ' before the codes are checked.
            grdCodes.PerformAction(UltraGridAction.PrevCellByTab)
            If txtName.Text.Length > 0 Then
                If areCodesValid() Then
                    ' First save of a new set: the set number is the highest existing set plus one
                    ' (for example 4 gives 5). nomSet keeps it, so a later save updates the same
                    ' set.
                    If nomSet = 0 Then
                        nomSet = appBookkeeping.GetMaxNominalSet(connectionString)
                        nomSet += 1
                        bNewSet = True
                    End If
                    For Each nomSave In nomList

                        ' Every account in the set is saved with VAT ignored.
                        nomSave.VATCode = CInt(VATCode.VAT_Ignored)       'VAT NOT APPLICABLE FOR LOC AUTH OR NHS TRUST
                        nomSave.NominalSet = nomSet
                        nomSave.Save()

                        nomRate = New cNominalRate(connectionString)
                        ' The rate is keyed by the account's AccountID as read after Save.
                        nomRate.AccountID = nomSave.AccountID

                        ' New set: every rate starts at 0. Existing set: Refresh loads the stored
                        ' rate, so only the description and NewCode change.
                        If bNewSet Then
                            nomRate.NomRate = 0
                        Else
                            nomRate.Refresh()
                        End If

                        ' The rate description is stored trimmed, whereas the row descriptions
                        ' contain the name exactly as typed.
                        nomRate.RateDescription = txtName.Text.Trim()
                        nomRate.NewCode = bNewSet
                        nomRate.Save()
                    Next

                    If formType = formUse.Fixed_Assets Then
                        MessageBox.Show("The Fixed Asset " & txtName.Text & " has been saved.", "Save Fixed Assets", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show("The Partner " & txtName.Text & " has been saved.", "Save Partners", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                    ' The application's nominal code lookup is reloaded so that newly saved codes
                    ' appear in it.
                    appBookkeeping.LookupCodes.NominalCodes.Clear()
                    appBookkeeping.LookupCodes.NominalCodes.Populate(connectionString, False)

                    ' Tells other views listening for this event to reload their nominal rates.
                    m_Events.FireRefreshNominalRates()

                    ChangesMade = False
                    errorSaving = False
                Else
                    ' areCodesValid has already shown the reason, so nothing more is reported
                    ' here.
                    errorSaving = True
                End If
            Else
                errorSaving = True
                If formType = formUse.Fixed_Assets Then
                    MessageBox.Show("A name has not been entered for the Fixed Asset.", "Save Fixed Assets", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show("A name has not been entered for the Partner.", "Save Partners", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If
        Else
            Return SaveReturnEnum.ALREADY_EXISTS
        End If
    End Function

    '*******************************************************************
    '*
    '* PURPOSE    : Load new menu structure on form activate
    '*
    '*******************************************************************
    Protected Sub FormActivate(ByVal ActiveForm As Form)

        ' The helper is built per activation around the current engine and released at the end.
        Dim oCommonLedgerFuncs As New CommonLedgerFuncs(appBookkeeping)

        ' The activate event is shared, so only the control whose parent form was activated
        ' changes the toolbar.
        If Not Me.ParentForm Is Nothing AndAlso Me.ParentForm Is ActiveForm Then
            If localToolbarCreated Then
                ' Later activations reinsert the tools cached from the first one instead of
                ' loading the toolbar again.
                oCommonLedgerFuncs.CreateSpecificToolbar(Me.ToolsToInsert, Nothing, Me.NewPopupButtonsToInsert, CommonLedgerFuncs.m_Toolbar, CommonLedgerFuncs.m_ToolbarManager)
            Else
                If formType = formUse.Fixed_Assets Then
                    oCommonLedgerFuncs.LoadNomRatesToolbar(CommonLedgerFuncs.m_Toolbar, CommonLedgerFuncs.m_ToolbarManager, CommonLedgerFuncs.FormType.FixedAsset)
                Else
                    oCommonLedgerFuncs.LoadNomRatesToolbar(CommonLedgerFuncs.m_Toolbar, CommonLedgerFuncs.m_ToolbarManager, CommonLedgerFuncs.FormType.Partner)
                End If
                ' The tool collections built for this form type are kept for reuse on the next
                ' activation.
                ToolsToInsert = oCommonLedgerFuncs.collToolsToInsert
                NewPopupButtonsToInsert = oCommonLedgerFuncs.collPopupButtonsToInsert
                localToolbarCreated = True
            End If
        End If

        oCommonLedgerFuncs = Nothing

    End Sub

    '**********************************************************
    '* CONTROL VERBS!
    '**********************************************************
    '*
    '* PURPOSE    : Save current Nominal Rate set
    '*
    '**********************************************************
    Protected Sub Save()

        ' Runs in every live instance; it saves only when checkIfActive accepts this control's
        ' form. The save result is ignored, and errorSaving is reset afterwards.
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

    '**********************************************************
    '*
    '* PURPOSE    : Save Nominal rates Information then allow for a new entry
    '*
    '**********************************************************
    Protected Sub SaveAndNew()
        If Not Me.ParentForm Is Nothing Then
            If m_oForms Is Nothing Then
                m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
            End If
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                SaveData(False)
                If errorSaving = False Then
                    ' After a successful save the control goes back to new-set mode. nameEntered
                    ' is cleared before txtName, so clearing the text leaves the descriptions
                    ' alone, and LoadAccountDetails rebuilds blank rows.
                    nomSet = 0
                    nameEntered = ""
                    txtName.Text = ""
                    LoadAccountDetails()
                    ' Cleared after the reload because the txtName change above set it.
                    ChangesMade = False
                End If
                ' Reset whether or not the save succeeded, so the next verb starts clean.
                errorSaving = False
            End If
        End If
    End Sub

    '**********************************************************
    '*
    '* PURPOSE    : Save current Nominal Rate set and close corresponding form
    '*
    '**********************************************************
    Protected Sub SaveAndClose()
        If Not Me.ParentForm Is Nothing Then
            ' When hosted on the form named STOCKCODETABLES it saves without the active-form
            ' check, and closeForm is only ever set True on this path.
            If Me.ParentForm.Name.ToUpper = "STOCKCODETABLES" Then
                SaveData(False)
                If errorSaving = False Then
                    closeForm = True
                End If

            Else
                If m_oForms Is Nothing Then
                    m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
                End If

                If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                    SaveData(False)
                    ' Closing itself happens later in CloseSavedForm, when OnCloseSavedFormEvent
                    ' arrives; here it is only recorded whether the save succeeded.
                    closeForm = (errorSaving = False)
                End If
            End If
            errorSaving = False
        End If

    End Sub

    '**********************************************************
    '* 
    '* PURPOSE    : Close form after being saved.
    '* 
    '**********************************************************
    Protected Sub CloseSavedForm()
        If Not Me.ParentForm Is Nothing Then
            If m_oForms Is Nothing Then
                m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
            End If

            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                ' Closes only after a successful save-and-close has set closeForm; otherwise the
                ' form stays open to show the error.
                If closeForm Then
                    Me.ParentForm.Close()
                End If
            End If
        End If
    End Sub


    '*********************************************************************************************************
    '*
    '* PURPOSE    : Close the form
    '*
    '****************************************************************************************
    Protected Sub FormClose()

        If Not Me.ParentForm Is Nothing Then
            If m_oForms Is Nothing Then
                m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
            End If
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                'Abandon all changes
                ChangesMade = False
                ' ChangesMade is cleared before Close, so the edits count as abandoned while the
                ' form closes.
                Me.ParentForm.Close()

            End If
        End If
    End Sub

    ' ******************************************************************************************************
    ' PURPOSE:      To determine the default codes to show the client based on the existing default codes
    '               i.e Fixed Assets follow SUB_GROUP numbers. 
    '                   Partners follow their defined series (see chart.dbf)
    ' ***********************************************************************************
    Private Function getDefaultNomCode(ByVal group As String, ByVal subGroup As String) As String
        ' Suggests the next code for a sub-group from the code of the existing account with the
        ' highest AccountID, or from the chart's initial code when none exist.
        Dim baseCode As String = "", nomTest As cNominalAccount, nextCodeNo As Long
        Dim nomChk As New cNominalList, codePrefix As String
        Dim highestID As Integer = 0
        nomChk.Populate(connectionString, group, subGroup, True)     ' use single command
        ' The highest AccountID is taken as the most recently created account; its code is the
        ' base for the next one.
        For Each nomTest In nomChk              ' iterate through existing Fixed Asset and Partnership Accounts
            If nomTest.AccountID > highestID Then
                highestID = nomTest.AccountID
                baseCode = nomTest.AnalysisCode
            End If
        Next

        ' Codes are parsed with Integer.Parse, so a base containing non-digit characters (other
        ' than a "/" suffix) throws, and leading zeros are lost, e.g. "0030" gives "31" on an
        ' industry chart.
        If baseCode.Length > 0 Then              ' design to look for a common sequence of numbers i.e. 000200, 000250
            If InStr(baseCode, "/") = 0 Then
                ' The Industry chart is tested first, so it always steps by 1 whatever the nominal
                ' format.
                If appBookkeeping.ChartType = ChartTypeEnum.Industry Then
                    nextCodeNo = Integer.Parse(baseCode) + 1
                    Return nextCodeNo.ToString
                ElseIf appBookkeeping.NominalFormat = NominalFormat.Numeric Then
                    ' Numeric format: fixed assets step by 60 (200 gives 260), partners by 100 on
                    ' a housing association chart, otherwise by 1.
                    If formType = formUse.Fixed_Assets Then
                        nextCodeNo = Integer.Parse(baseCode) + 60
                    Else
                        If appBookkeeping.ChartType = ChartTypeEnum.Housing_Association Then
                            nextCodeNo = Integer.Parse(baseCode) + 100
                        Else
                            nextCodeNo = Integer.Parse(baseCode) + 1
                        End If
                    End If
                    Return nextCodeNo.ToString
                Else
                    ' Any other format steps by 10.
                    nextCodeNo = Integer.Parse(baseCode) + 10
                    Return nextCodeNo.ToString
                End If
            Else
                ' Only the part before the first "/" is incremented, and the suffix is kept, e.g.
                ' "0020/01" gives "30/01" off an industry chart.
                codePrefix = baseCode.Substring(0, InStr(baseCode, "/") - 1)
                If appBookkeeping.ChartType = ChartTypeEnum.Industry Then
                    nextCodeNo = Integer.Parse(codePrefix) + 1
                    baseCode = Replace(baseCode, codePrefix, CStr(nextCodeNo))
                    Return baseCode.ToString
                Else
                    nextCodeNo = Integer.Parse(codePrefix) + 10
                    baseCode = Replace(baseCode, codePrefix, CStr(nextCodeNo))
                    Return baseCode.ToString
                End If
            End If
        Else                                        ' no existing Accounts in FA/Partners

            ' gets sensible default depending on whether using co or CIPFA chart
            Dim initialCode As String = getInitialCode(group, subGroup)
            ' No chart default for this sub-group gives an empty code, which areCodesValid later
            ' reports as blank.
            If String.IsNullOrEmpty(initialCode) Then Return ""
            ' The round trip through Integer.Parse drops leading zeros: "0100" becomes "100", so
            ' the result is "101" on an industry chart and "110" otherwise.
            baseCode = CStr(Integer.Parse(initialCode))      ' get default setting for sub-group nominal from charts.mdb

            If appBookkeeping.ChartType = ChartTypeEnum.Industry Then
                nextCodeNo = Integer.Parse(baseCode) + 1                           ' get next available company code
                Return nextCodeNo.ToString                    ' return new value 
            Else
                nextCodeNo = Integer.Parse(baseCode) + 10
                Return nextCodeNo.ToString
            End If
        End If


    End Function
    ' ******************************************************************************************************
    ' PURPOSE:      Check for duplicate codes and missing data
    '               Should always be one code entry left blank (NOT REALLY REQUIRED HERE)
    '               Analysis Code: Unique, not blank
    '               Description: Not blank (Discount Has a Default)
    '               VAT code: Not blank (as may break VAT Report) 
    ' ***********************************************************************************
    Private Function areCodesValid() As Boolean
        Dim bMissingAnalCode As Boolean, bDuplicatedAnalCode As Boolean
        Dim i As Integer, iUBound As Integer
        Dim bMissingDesc As Boolean
        Dim nomAcct As New cNominalAccount
        Dim nomChk As New cNominalAccount

        ' The loop stops at the start of the item after the first problem is found, but every
        ' check on that item still runs; an empty list passes.
        iUBound = nomList.Count
        While Not (i = iUBound Or bMissingAnalCode Or bDuplicatedAnalCode Or bMissingDesc)
            nomChk = nomList.Item(i)
            ' A new account (AccountID 0) is a duplicate if its code already exists in the ledger
            ' or appears on any other row of this set.
            If nomChk.AccountID = 0 Then
                If nomList.Item(i).AnalysisCode.Length > 0 Then
                    nomAcct = appBookkeeping.GetNominalAccount(nomList.Item(i).AnalysisCode)
                    If Not nomAcct Is Nothing Then
                        bDuplicatedAnalCode = True
                    End If
                    For j As Integer = 0 To iUBound - 1
                        If j <> i AndAlso nomList.Item(j).AnalysisCode = nomChk.AnalysisCode Then
                            bDuplicatedAnalCode = True
                        End If
                    Next
                Else
                    bMissingAnalCode = True
                End If

                If nomList.Item(i).Description.Length = 0 Then
                    bMissingDesc = True
                End If
            Else
                ' An existing account is a duplicate only if its code belongs to a different
                ' account in the ledger; other rows of the set are not compared.
                If nomChk.AnalysisCode.Length > 0 Then
                    nomAcct = appBookkeeping.GetNominalAccount(nomList.Item(i).AnalysisCode)
                    If Not nomAcct Is Nothing Then
                        If nomAcct.AccountID <> nomChk.AccountID Then
                            bDuplicatedAnalCode = True
                        End If
                    End If

                Else
                    bMissingAnalCode = True
                End If

                If nomList.Item(i).Description.Length = 0 Then
                    bMissingDesc = True
                End If
            End If
            i += 1
        End While

        ' Only one message is shown, in this order of priority: blank code, duplicate code, blank
        ' name.
        If bMissingAnalCode Then
            MessageBox.Show("An Account Code is blank. All Accounts must have a Code!", "Save Nominal Account", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        ElseIf bDuplicatedAnalCode Then
            MessageBox.Show("Duplicate Account Code entered. All Codes must be different!", "Save Nominal Account", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        ElseIf bMissingDesc Then
            MessageBox.Show("An Account Name is blank. All Accounts must have a Name!", "Save Nominal Account", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        Else
            Return True
        End If

    End Function

    ' ******************************************************************************************************
    ' FUNCTION:     txtName_TextChanged 
    ' ***********************************************************************************
    Private Sub txtName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        ' Any text change, including one made in code, marks the control as changed.
        ChangesMade = True
        ' Both branches do the same thing. With no earlier name the typed text is put in front of
        ' each description. Otherwise the first occurrence of the old name is replaced, so typing
        ' "V" then "Va" turns " - Motor Vehicles" into "V - Motor Vehicles" and then "Va - Motor
        ' Vehicles".
        If nomSet = 0 Then
            If txtName.Text <> nameEntered Then
                For Each row As UltraGridRow In Me.grdCodes.Rows
                    If nameEntered.Length = 0 Then
                        row.Cells(KEY_DESC).Value = txtName.Text & row.Cells(KEY_DESC).Text
                    Else
                        ' Replace is limited to one match from position 1, so a sub-group name
                        ' that contains the set name is not also changed. If the old name is no
                        ' longer in the description, the row is left as it is.
                        row.Cells(KEY_DESC).Value = Replace(row.Cells(KEY_DESC).Text, nameEntered, txtName.Text, 1, 1)
                    End If
                Next
                ' Remembered so that the next change replaces exactly what is now in the
                ' descriptions.
                nameEntered = txtName.Text
            End If
        Else
            If txtName.Text <> nameEntered Then
                For Each row As UltraGridRow In Me.grdCodes.Rows
                    If nameEntered.Length = 0 Then
                        row.Cells(KEY_DESC).Value = txtName.Text & row.Cells(KEY_DESC).Text
                    Else
                        row.Cells(KEY_DESC).Value = Replace(row.Cells(KEY_DESC).Text, nameEntered, txtName.Text, 1, 1)
                    End If
                Next row
                nameEntered = txtName.Text
            End If
        End If

    End Sub

    ' ******************************************************************************************************
    ' FUNCTION:     txtName_GotFocus 
    ' ***********************************************************************************
    Private Sub txtName_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.GotFocus
        ' Resyncs the merge baseline with the shown text before the user starts typing.
        nameEntered = txtName.Text
    End Sub

    ' ******************************************************************************************************
    ' PURPOSE:      Given a group and sub-group return the initial nominal code from charts.mdb
    ' ***********************************************************************************
    Private Function getInitialCode(ByVal group As String, ByVal subGroup As String) As String
        Dim strConnection As String, cmSelect As New OleDbCommand
        Dim rdr As OleDbDataReader, initialCodeResult As String

        strConnection = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" & Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & Application.CompanyName & "\Charts.mdb'"

        cmSelect = New OleDbCommand
        cmSelect.CommandType = CommandType.StoredProcedure
        cmSelect.CommandText = "qrySelectInitialCodeByGroupAndSubGroup"

        cmSelect.Parameters.Add("psGroup", group)
        cmSelect.Parameters.Add("psSubGroup", subGroup)

        ' The stored query runs on the control's connectionString; with several rows the last
        ' AnalysisCode read wins.
        rdr = dataLayer.ExecuteOLEReader(connectionString, cmSelect)

        If Not rdr Is Nothing Then
            If rdr.FieldCount > 0 Then
                While rdr.Read
                    initialCodeResult = rdr.Item("AnalysisCode").ToString
                End While
            End If
        End If

        ' The reader is closed here when still open; with no reader or no rows the function
        ' returns Nothing, which getDefaultNomCode treats as empty.
        If Not rdr Is Nothing Then
            If Not rdr.IsClosed Then rdr.Close()
        End If

        Return initialCodeResult

    End Function
    ' ******************************************************************************************************
    ' PURPOSE:      Control cell entry box
    ' ***********************************************************************************
    Private Sub grdCodes_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles grdCodes.KeyPress
        ' Counts as a change even when the character is then swallowed.
        ChangesMade = True
        ' KeyDown runs before KeyPress for the same key, so this uses the verdict just made for
        ' that key.
        e.Handled = booRestrictKeypress
    End Sub

    ' ******************************************************************************************************
    ' PURPOSE:      Control keys for access to the grids details
    ' ***********************************************************************************
    Private Sub grdCodes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdCodes.KeyDown
        ' Allowed keys: top-row digits, keypad digits, arrows, OemQuestion and keypad Divide
        ' (both give "/"), Backspace and Delete. Any other key is swallowed in KeyPress.
        If (e.KeyValue < Asc("0") Or e.KeyValue > Asc("9")) And (e.KeyValue < Keys.NumPad0 Or e.KeyValue > Keys.NumPad9) _
        And (e.KeyValue < Keys.Left Or e.KeyValue > Keys.Down) And e.KeyValue <> Keys.OemQuestion And e.KeyValue <> Keys.Back And e.KeyValue <> Keys.Delete And e.KeyValue <> Keys.Divide Then
            ' The test uses the key code only, so a digit key still passes while Shift is held.
            booRestrictKeypress = True
        Else
            booRestrictKeypress = False
        End If
    End Sub

    Private Sub FixedAssetsPartnerships_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Removes exactly the handlers added in the constructor, so a disposed control no longer
        ' reacts to the shared verbs.
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf FormActivate
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndCloseNominalRatesEvent, AddressOf SaveAndClose
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndNewNominalRatesEvent, AddressOf SaveAndNew
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveNominalRatesEvent, AddressOf Save
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnCloseSavedFormEvent, AddressOf CloseSavedForm
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnAbandonNominalRatesEvent, AddressOf FormClose
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        ' The base OnLoad raises Load, so FixedAssetsPartnerships_Load runs before the shared grid
        ' style is applied.
        MyBase.OnLoad(e)

        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(grdCodes)

    End Sub
End Class
