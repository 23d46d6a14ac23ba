' A Windows Forms user control that lists bank accounts in one grid and cash-in-hand nominal
' accounts in another. Populate loads both lists through the connection string cached from
' AppEngine and binds them to the grids. It runs on Load, after a bank-account delete, and
' whenever the shared bank-accounts-changed event fires. Shared events from the Events class route
' activate, view, delete, close and refresh requests to handlers here, and most of them act only
' when this control's parent form is the windows manager's active generic form. Double-click and
' right-click menus open editors through the windows manager and Tools, so AppEngine and
' WindowsManager must be set before the control is shown.
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME.UI.Win
Imports BRAROZO.SME.Contact
Imports Infragistics.Win.UltraWinToolbars
Imports BRAROZO.SME.Financials.Win.Tools
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB

Public Class ListBankAccounts
    ''' <summary>
    ''' Windows manager that hosts the editor forms and reports the active generic form. When it is
    ''' Nothing, opening, viewing, closing and deleting bank accounts are skipped.
    ''' </summary>
    Private m_oForms As finWindowsManager
    Private m_Events As New BRAROZO.SME.Financials.Win.Events.Events
    Private m_AppEngine As appEngine
    ''' <summary>
    ''' Filled only by the AppEngine setter. Every data object built here receives it, so AppEngine
    ''' must be assigned before Load runs Populate.
    ''' </summary>
    Private m_connectionString As String
    ''' <summary>
    ''' Passed to CommonContactFuncs when a delete is checked.
    ''' </summary>
    Private m_MDIParent As System.Windows.Forms.Form


    Public Property WindowsManager() As finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    Public Property AppEngine() As appEngine
        Get
            Return m_AppEngine
        End Get
        Set(ByVal Value As appEngine)
            ' Assigning Nothing keeps the connection string cached from the previous engine.
            m_AppEngine = Value
            If Not m_AppEngine Is Nothing Then
                m_connectionString = m_AppEngine.ConnectionBroker
            End If
        End Set
    End Property
    Public Property MDIParent() As Form
        Get
            Return m_MDIParent
        End Get
        Set(ByVal Value As Form)
            m_MDIParent = Value
        End Set
    End Property
    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' These are shared events on the Events type, so every live instance of this control
        ' receives each raise. The handlers filter by form themselves.
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf FormActivated
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnViewBankAccount, AddressOf ViewBankAccount
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnDeleteBankAccountEvent, AddressOf DeleteAccount
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnCloseBankAccountsList, AddressOf CloseBankAccountsList
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnBankAccountsChanged, AddressOf BankAccountsChanged

    End Sub

    ''' <summary>
    ''' Shapes the bank grid after each bind. Only the eight listed properties of the bound objects
    ''' stay visible, in a fixed order and with readable captions.
    ''' </summary>
    Private Sub grdBankAccounts_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdBankAccounts.InitializeLayout
        Dim i As Integer
        Dim sKey As String
        Dim subGrid As Infragistics.Win.UltraWinGrid.UltraGrid
        Dim oTestNominalAccount As BRAROZO.SME.Codes.cNominalAccount

        oTestNominalAccount = New BRAROZO.SME.Codes.cNominalAccount(m_connectionString)

        subGrid = sender
        With subGrid.DisplayLayout.Bands(0)
        End With

        Dim eLayout As Infragistics.Win.UltraWinGrid.UltraGridLayout
        eLayout = e.Layout
        With eLayout.Override

            ' Clicking any cell selects the whole row, so GetSelection can read the choice from
            ' Selected.Rows.
            .CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        End With


        With grdBankAccounts.DisplayLayout
            ' Every column not named below is hidden. That covers any other public property the
            ' bound objects expose.
            For i = 0 To .Bands(0).Columns.Count - 1
                sKey = .Bands(0).Columns(i).Key
                'Show only relevant code properties
                Select Case sKey
                    Case "BankName", "AccountNumber", "NominalCode", "NominalDescription", "CurrentBalance", _
                        "ReconciledBalance", "RollNumber", "SortCode"
                        .Bands(0).Columns(i).Hidden = False
                    Case Else
                        .Bands(0).Columns(i).Hidden = True
                End Select
            Next
        End With
        ' The keyed lookups below assume each named column exists on the bound type. This guard
        ' only skips them when the band has no columns at all.
        If e.Layout.Bands(0).Columns.Count > 0 Then
            'Make columns visible with proper positions and captions
            e.Layout.Bands(0).Columns("BankName").Header.VisiblePosition = 0
            e.Layout.Bands(0).Columns("BankName").Header.Caption = "Bank Name"

            e.Layout.Bands(0).Columns("AccountNumber").Header.VisiblePosition = 1
            e.Layout.Bands(0).Columns("AccountNumber").Header.Caption = "Acc No"

            e.Layout.Bands(0).Columns("SortCode").Header.VisiblePosition = 2
            e.Layout.Bands(0).Columns("SortCode").Header.Caption = "Sort Code"

            e.Layout.Bands(0).Columns("RollNumber").Header.VisiblePosition = 3
            e.Layout.Bands(0).Columns("RollNumber").Header.Caption = "Roll Number"

            e.Layout.Bands(0).Columns("CurrentBalance").Header.VisiblePosition = 4
            e.Layout.Bands(0).Columns("CurrentBalance").Header.Caption = "Current Balance"
            ' Custom numeric format with at least one integer digit and exactly two decimals. For
            ' example, 1234.5 shows as 1234.50 and 0.5 shows as 0.50.
            e.Layout.Bands(0).Columns("CurrentBalance").Format = "#0.00"

            e.Layout.Bands(0).Columns("CurrentBalance").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right

            e.Layout.Bands(0).Columns("ReconciledBalance").Header.VisiblePosition = 5
            e.Layout.Bands(0).Columns("ReconciledBalance").Header.Caption = "Reconciled Balance"
            e.Layout.Bands(0).Columns("ReconciledBalance").Format = "#0.00"

            e.Layout.Bands(0).Columns("ReconciledBalance").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right

            e.Layout.Bands(0).Columns("NominalCode").Header.VisiblePosition = 6
            e.Layout.Bands(0).Columns("NominalCode").Header.Caption = "Nominal Code"

            e.Layout.Bands(0).Columns("NominalDescription").Header.VisiblePosition = 7
            e.Layout.Bands(0).Columns("NominalDescription").Header.Caption = "Nominal Description"


        End If
        ' An alpha of 192 out of 255 makes cells, headers and rows partly transparent. The active
        ' row and cell are opaque, so the current row stands out.
        With e.Layout.Override ''Used for styling the display
            .CellAppearance.BackColorAlpha = Infragistics.Win.Alpha.UseAlphaLevel
            .CellAppearance.AlphaLevel = 192
            .HeaderAppearance.AlphaLevel = 192
            .HeaderAppearance.BackColorAlpha = Infragistics.Win.Alpha.UseAlphaLevel
            .CellSpacing = 0
            .CellPadding = 0
            .RowAppearance.BackColor = System.Drawing.Color.Azure
            .CellAppearance.BackColor = System.Drawing.Color.White

            .BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None
            .BorderStyleRow = Infragistics.Win.UIElementBorderStyle.None
            .RowAppearance.AlphaLevel = 192
            .RowAppearance.BackColorAlpha = Infragistics.Win.Alpha.UseAlphaLevel

            .CellAppearance.AlphaLevel = 192
            .CellAppearance.BackColorAlpha = Infragistics.Win.Alpha.UseAlphaLevel
            .ActiveRowAppearance.BackColorAlpha = Infragistics.Win.Alpha.Opaque
            .ActiveCellAppearance.BackColorAlpha = Infragistics.Win.Alpha.Opaque
        End With

        ' Stretches the visible columns to fill the grid width instead of using their natural
        ' widths.
        grdBankAccounts.DisplayLayout.AutoFitColumns = True

        'Turn off ability to delete
        e.Layout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
        ' Only band 0 is laid out, so expansion indicators are never shown. Deletion is handled by
        ' DeleteAccount rather than by the grid.
        e.Layout.Override.ExpansionIndicator = Infragistics.Win.UltraWinGrid.ShowExpansionIndicator.Never
    End Sub

    ''' <summary>
    ''' Same layout scheme as the bank grid, applied to the formattedNominalAccount objects bound to
    ''' the cash-in-hand grid.
    ''' </summary>
    Private Sub grdCashInHand_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdCashInHand.InitializeLayout


        Dim i As Integer
        Dim sKey As String
        Dim subGrid As Infragistics.Win.UltraWinGrid.UltraGrid

        subGrid = sender
        With subGrid.DisplayLayout.Bands(0)
        End With

        Dim eLayout As Infragistics.Win.UltraWinGrid.UltraGridLayout
        eLayout = e.Layout
        With eLayout.Override

            .CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        End With

        With grdCashInHand.DisplayLayout
            For i = 0 To .Bands(0).Columns.Count - 1
                sKey = .Bands(0).Columns(i).Key
                'Show only relevant code properties
                Select Case sKey
                    ' Only these four columns stay visible. NominalBalance holds the sign-flipped
                    ' balance set in Populate.
                    Case "AnalysisCode", "Description", "VATCode", "NominalBalance"
                        .Bands(0).Columns(i).Hidden = False
                    Case Else
                        .Bands(0).Columns(i).Hidden = True
                End Select
            Next
        End With
        If e.Layout.Bands(0).Columns.Count > 0 Then
            'Make columns visible with proper positions and captions
            e.Layout.Bands(0).Columns("AnalysisCode").Header.VisiblePosition = 0
            e.Layout.Bands(0).Columns("AnalysisCode").Header.Caption = "Code"

            e.Layout.Bands(0).Columns("Description").Header.VisiblePosition = 1
            e.Layout.Bands(0).Columns("Description").Header.Caption = "Description"

            e.Layout.Bands(0).Columns("VATCode").Header.VisiblePosition = 2
            e.Layout.Bands(0).Columns("VATCode").Header.Caption = "Vat Code"

            e.Layout.Bands(0).Columns("NominalBalance").Header.VisiblePosition = 3
            e.Layout.Bands(0).Columns("NominalBalance").Header.Caption = "Balance"
            e.Layout.Bands(0).Columns("NominalBalance").Format = "#0.00"

            e.Layout.Bands(0).Columns("NominalBalance").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right

        End If
        With e.Layout.Override ''Used for styling the display
            .CellAppearance.BackColorAlpha = Infragistics.Win.Alpha.UseAlphaLevel
            .CellAppearance.AlphaLevel = 192
            .HeaderAppearance.AlphaLevel = 192
            .HeaderAppearance.BackColorAlpha = Infragistics.Win.Alpha.UseAlphaLevel
            .CellSpacing = 0
            .CellPadding = 0
            .RowAppearance.BackColor = System.Drawing.Color.Azure
            .CellAppearance.BackColor = System.Drawing.Color.White

            .BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None
            .BorderStyleRow = Infragistics.Win.UIElementBorderStyle.None
            .RowAppearance.AlphaLevel = 192
            .RowAppearance.BackColorAlpha = Infragistics.Win.Alpha.UseAlphaLevel

            .CellAppearance.AlphaLevel = 192
            .CellAppearance.BackColorAlpha = Infragistics.Win.Alpha.UseAlphaLevel
            .ActiveRowAppearance.BackColorAlpha = Infragistics.Win.Alpha.Opaque
            .ActiveCellAppearance.BackColorAlpha = Infragistics.Win.Alpha.Opaque
        End With

        grdCashInHand.DisplayLayout.AutoFitColumns = True

        'Turn off ability to delete
        e.Layout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
        e.Layout.Override.ExpansionIndicator = Infragistics.Win.UltraWinGrid.ShowExpansionIndicator.Never
    End Sub

    ''' <summary>
    ''' Points help at the .chm beside the executable. Each direct child control gets the same
    ''' topic, but controls nested inside containers are not reached by this loop.
    ''' </summary>
    Private Sub ListBankAccounts_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"

        Dim ctrl As Control
        For Each ctrl In Me.Controls
            Me.HelpProvider1.SetHelpKeyword(ctrl, "list_bank_accounts.htm")
            Me.HelpProvider1.SetHelpNavigator(ctrl, System.Windows.Forms.HelpNavigator.Topic)
        Next ctrl
        Populate()
    End Sub
    ''' <summary>
    ''' Rebuilds both grids from the database each time it is called. It returns no value and is
    ''' used only for its effect.
    ''' </summary>
    Private Function Populate()

        Dim oAccounts As cBankAccountList
        Dim idx As Integer
        Dim oBankAcc As formattedBankAccount
        Dim oBanks As ArrayList = New ArrayList
        Dim oAccountList As BRAROZO.SME.Codes.cNominalList
        Dim oFormattedAcc As formattedNominalAccount
        Dim oAccount As BRAROZO.SME.Codes.cNominalAccount
        Dim aCash As ArrayList = New ArrayList
        Dim oBalance As BRAROZO.SME.Codes.cNominalAccountBalance
        Dim iNominalID As Integer

        oAccounts = New cBankAccountList

        oAccountList = New BRAROZO.SME.Codes.cNominalList


        'Load Cash in Hand
        oAccountList.Populate(m_connectionString, "F", "E", False)

        ' oFormattedAcc is reset to Nothing after each Add. A Nothing item in the list therefore
        ' adds a Nothing entry to aCash rather than repeating the previous account.
        For idx = 0 To oAccountList.Count - 1
            If Not oAccountList.Item(idx) Is Nothing Then
                oAccount = oAccountList.Item(idx)
                oFormattedAcc = New formattedNominalAccount
                oFormattedAcc.NominalAccount = oAccount
                ' The displayed balance is the negated ledger balance. For example, a
                ' GetAccountBalance of -150.00 shows as 150.00.
                oFormattedAcc.NominalBalance = -oFormattedAcc.GetAccountBalance
            End If
            aCash.Add(oFormattedAcc)
            oFormattedAcc = Nothing
        Next

        ' When no cash accounts come back, the grid keeps whatever DataSource it already had.
        If aCash.Count > 0 Then
            grdCashInHand.DataSource = aCash

        End If

        oBalance = New BRAROZO.SME.Codes.cNominalAccountBalance(m_connectionString, iNominalID)

        ' Each bank account is wrapped and FormatMyself is called, which supplies the display
        ' properties used by the grid columns. Unlike the cash grid, this grid is rebound even
        ' when the list is empty.
        oAccounts.Populate(m_connectionString)

        For idx = 0 To oAccounts.Count - 1

            oBankAcc = New formattedBankAccount(m_connectionString)

            oBankAcc.BankAccount = oAccounts.Item(idx)
            oBankAcc.FormatMyself()

            oBanks.Add(oBankAcc)

        Next

        grdBankAccounts.DataSource = oBanks

    End Function

    ''' <summary>
    ''' Double-clicking the bank grid opens the editor for the row returned by GetSelection.
    ''' </summary>
    Private Sub grdBankAccounts_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdBankAccounts.DoubleClick
        OpenBankAccount()
    End Sub
    ''' <summary>
    ''' Double-clicking the cash grid opens the nominal account editor for the row returned by
    ''' GetCashInHandSelection.
    ''' </summary>
    Private Sub grdCashInHand_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCashInHand.DoubleClick
        OpenCashInHandAccount()

    End Sub
    ''' <summary>
    ''' Fills an EditBankAccount with the engine, the selected account and its bank name. The
    ''' manager then opens it with a fixed "NO GUID" identifier and the Generic duplicate type.
    ''' Nothing opens when there is no selection or no manager.
    ''' </summary>
    Private Sub OpenBankAccount()
        Dim oBankAccount As cBankAccount
        Dim oBank As EditBankAccount
        Dim oBankAcc As formattedBankAccount
        oBank = New EditBankAccount
        oBankAcc = GetSelection()
        If Not oBankAcc Is Nothing Then
            oBankAccount = oBankAcc.BankAccount
            oBank.AppEngine = m_AppEngine
            oBank.BankAccountDetails = oBankAccount
            oBank.BankName = oBankAcc.BankName
            If Not m_oForms Is Nothing Then
                m_oForms.CreateForm(oBank, "Banks", "Edit Bank Account: " & oBankAcc.BankName, GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.Generic)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads NominalAccount from the selected row through late binding. It opens a nominal account
    ''' editor keyed by the account's AccountID, and the code box is disabled so the code cannot be
    ''' changed.
    ''' </summary>
    Private Function OpenCashInHandAccount()
        Dim oCashNominalAccount As BRAROZO.SME.Codes.cNominalAccount
        Dim oNomAcc As BRAROZO.SME.Ledger.UI.Win.NominalAccount
        Dim oTestNominalAccount As BRAROZO.SME.Codes.cNominalAccount
        oTestNominalAccount = New BRAROZO.SME.Codes.cNominalAccount(m_connectionString)

        Dim oSelectedCashAccount As Object
        Dim oNominalObj As Object
        oNomAcc = New BRAROZO.SME.Ledger.UI.Win.NominalAccount

        oSelectedCashAccount = GetCashInHandSelection()
        If Not oSelectedCashAccount Is Nothing Then
            oNominalObj = oSelectedCashAccount.NominalAccount
        End If

        ' AndAlso skips the type test when nothing is selected. The test compares against the
        ' exact runtime type of a freshly built cNominalAccount, so a subclass instance would not
        ' open.
        If Not oNominalObj Is Nothing AndAlso oNominalObj.GetType() Is oTestNominalAccount.GetType Then

            oCashNominalAccount = oNominalObj
            oNomAcc.setAppEngine = m_AppEngine
            oNomAcc.setNomAcc = oCashNominalAccount
            oNomAcc.setFormType = 2
            oNomAcc.txtCode.Enabled = False
            ' Unlike OpenBankAccount, this call is made without first checking m_oForms for
            ' Nothing.
            m_oForms.CreateForm(oNomAcc, "Generic", "Nominal Account: " & oCashNominalAccount.AnalysisCode, GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, oCashNominalAccount.AccountID, DuplicateFormTypes.Generic)

        End If
    End Function
    ''' <summary>
    ''' Returns the bound object of the chosen bank row. With exactly one selected row it returns
    ''' that row's ListObject. With several selected rows the loop only walks them, so Nothing is
    ''' returned. With none selected it falls back to the active row, for example the row made
    ''' active by a right-click.
    ''' </summary>
    Private Function GetSelection()
        Dim selected As New Infragistics.Win.UltraWinGrid.Selected
        Dim aCollection As Infragistics.Win.UltraWinGrid.SelectedRowsCollection = New Infragistics.Win.UltraWinGrid.SelectedRowsCollection
        Dim colIt As Infragistics.Win.UltraWinGrid.SelectedColsCollection = New Infragistics.Win.UltraWinGrid.SelectedColsCollection
        Dim oRow As Object
        Dim idx As Integer
        Dim oSelObject As Object

        selected = grdBankAccounts.Selected
        aCollection = selected.Rows

        If aCollection.Count > 1 Then

            For idx = 0 To aCollection.Count - 1
                oRow = aCollection.Item(idx)
            Next
        ElseIf aCollection.Count > 0 Then

            oRow = aCollection.Item(0)
            If Not oRow Is Nothing Then
                oSelObject = oRow.ListObject
            End If
        End If

        If aCollection.Count = 0 Then
            If Not grdBankAccounts.ActiveRow Is Nothing Then
                If Not grdBankAccounts.ActiveRow.ListObject Is Nothing Then
                    oSelObject = grdBankAccounts.ActiveRow.ListObject
                End If
            End If

        End If
        Return oSelObject

    End Function
    ''' <summary>
    ''' Same selection rule as GetSelection, applied to the cash-in-hand grid. One selected row
    ''' returns its object, several return Nothing, and none falls back to the active row.
    ''' </summary>
    Private Function GetCashInHandSelection()
        Dim selected As New Infragistics.Win.UltraWinGrid.Selected
        Dim aCollection As Infragistics.Win.UltraWinGrid.SelectedRowsCollection = New Infragistics.Win.UltraWinGrid.SelectedRowsCollection
        Dim colIt As Infragistics.Win.UltraWinGrid.SelectedColsCollection = New Infragistics.Win.UltraWinGrid.SelectedColsCollection
        Dim oRow As Object
        Dim idx As Integer
        Dim oSelObject As Object

        selected = grdCashInHand.Selected
        aCollection = selected.Rows

        If aCollection.Count > 1 Then

            For idx = 0 To aCollection.Count - 1
                oRow = aCollection.Item(idx)
            Next
        ElseIf aCollection.Count > 0 Then

            oRow = aCollection.Item(0)
            If Not oRow Is Nothing Then
                oSelObject = oRow.ListObject
            End If
        End If

        If aCollection.Count = 0 Then
            If Not grdCashInHand.ActiveRow Is Nothing Then
                If Not grdCashInHand.ActiveRow.ListObject Is Nothing Then
                    oSelObject = grdCashInHand.ActiveRow.ListObject
                End If
            End If

        End If
        Return oSelObject
    End Function
    ''' <summary>
    ''' Called for every generic form activation. The argument is converted to GenericForm, and the
    ''' toolbar is reloaded only when the activated form is the one hosting this control.
    ''' </summary>
    Public Sub FormActivated(ByVal aform As System.Windows.Forms.Form)


        Dim iform As New GenericForm

        iform = aform
        If Not Me.ParentForm Is Nothing Then

            If iform Is Me.ParentForm Then
                LoadToolbar()
            End If

        End If

    End Sub
    ''' <summary>
    ''' On its first call per instance, this builds the bank toolbar buttons and the popup list and
    ''' stores them in the shared fields. Later calls reuse those shared fields. Popups are
    ''' reordered so the new dropdown comes first, for example keys [A, NEW, B] become [NEW, A, B].
    ''' If NEW appears twice, only the first is kept, because the second loop excludes every NEW.
    ''' </summary>
    Private Function LoadToolbar()
        Dim oToolbarMaster As ToolbarMaster
        Dim ctlTools As Tools = New Tools(m_AppEngine)
        Dim PopupTools As Collection
        Dim oNewPopupToolsColl As Collection = New Collection
        Dim oPopup As Infragistics.Win.UltraWinToolbars.ButtonTool
        Dim oToolsToInsertColl As Collection = New Collection
        oToolbarMaster = New ToolbarMaster(m_AppEngine)

        If Not bLocalToolbarCreated Then
            oToolsToInsertColl = ctlTools.CreateBankAccountButtons(False, False)
            PopupTools = ctlTools.GetPopupButtonTools
            For Each oPopup In PopupTools
                If oPopup.Key = ToolbuttonKey.IDC_NEW_DROPDOWN.ToString Then
                    oNewPopupToolsColl.Add(oPopup)
                    Exit For
                End If
            Next

            For Each oPopup In PopupTools
                If oPopup.Key <> ToolbuttonKey.IDC_NEW_DROPDOWN.ToString Then
                    oNewPopupToolsColl.Add(oPopup)
                End If
            Next
            gToolsToInsertColl = New Collection
            gNewPopupButtonsColl = New Collection
            gToolsToInsertColl = oToolsToInsertColl
            gNewPopupButtonsColl = oNewPopupToolsColl


            ' The flag is per instance but the collections are Shared. A newly created list
            ' control therefore rebuilds and overwrites them for all instances.
            bLocalToolbarCreated = True
        Else

            oToolsToInsertColl = gToolsToInsertColl
            oNewPopupToolsColl = gNewPopupButtonsColl
        End If
        ' Merges the buttons into the shared main toolbar held by ToolbarMaster, then disposes
        ' this helper instance.
        oToolbarMaster.CreateSpecificToolbar(oToolsToInsertColl, Nothing, oNewPopupToolsColl, ToolbarMaster.m_Toolbar, ToolbarMaster.m_ToolbarManager)
        oToolbarMaster.Dispose()

    End Function
    ''' <summary>
    ''' Returns True for the four bank-related keys. Otherwise the function result is still its
    ''' default False, and the answer is taken from IsOtherToolbarItem.
    ''' </summary>
    Private Function IsBankToolbarItem(ByVal pKey As String) As Boolean
        Select Case pKey
            Case ToolbuttonKey.IDC_NEW_DROPDOWN.ToString
                IsBankToolbarItem = True
            Case ToolbuttonKey.IDM_VIEW_PAYMENTS.ToString
                IsBankToolbarItem = True
            Case ToolbuttonKey.IDM_VIEW_RECEIPTS.ToString
                IsBankToolbarItem = True
            Case ToolbuttonKey.IDM_VIEW_CONTACTS.ToString
                IsBankToolbarItem = True
        End Select
        If Not IsBankToolbarItem Then
            IsBankToolbarItem = IsOtherToolbarItem(pKey)
        End If
    End Function
    ''' <summary>
    ''' True only for the keys Cut, Copy and Paste, and False for any other key, including an empty
    ''' one.
    ''' </summary>
    Private Function IsOtherToolbarItem(ByVal pKey As String) As Boolean
        Select Case pKey
            Case "Cut"
                IsOtherToolbarItem = True
            Case "Copy"
                IsOtherToolbarItem = True
            Case "Paste"
                IsOtherToolbarItem = True
        End Select
    End Function
    ''' <summary>
    ''' Because the close event is shared, only the list whose parent form is the active generic
    ''' form closes, and other open lists stay open.
    ''' </summary>
    Public Sub CloseBankAccountsList()
        If Not m_oForms Is Nothing Then
            If Not Me.Parent Is Nothing Then
                If Me.ParentForm Is m_oForms.ActiveGenericForm Then
                    ParentForm.Close()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Uses the same active-form guard as closing, so a shared view request opens the selection
    ''' only from the active list.
    ''' </summary>
    Public Sub ViewBankAccount()

        If Not m_oForms Is Nothing Then
            If Not Me.Parent Is Nothing Then
                If Me.ParentForm Is m_oForms.ActiveGenericForm Then
                    OpenBankAccount()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Deletes the account selected in the bank grid. Deletion goes ahead when AllowDelete returns
    ''' True, which leaves bCanDelete False. When AllowDelete returns False the warning is shown. An
    ''' account without a nominal account skips the AllowDelete check, leaves bCanDelete False, and
    ''' is deleted.
    ''' </summary>
    Public Sub DeleteAccount()
        Dim bCanDelete As Boolean
        Dim oBankAccount As cBankAccount
        Dim comfuncs As CommonContactFuncs = New CommonContactFuncs(m_AppEngine, m_MDIParent)
        Dim oBankAcc As formattedBankAccount

        Dim oNominal As BRAROZO.SME.Codes.cNominalAccount
        Dim oDeletingAcc As Object
        Dim oTestNominalAccount As BRAROZO.SME.Codes.cNominalAccount
        Dim oAcct As BRAROZO.SME.Codes.cNominalAccount

        oTestNominalAccount = New BRAROZO.SME.Codes.cNominalAccount(m_connectionString)
        oDeletingAcc = GetSelection()

        If Not oDeletingAcc Is Nothing Then
            If oDeletingAcc.GetType Is oTestNominalAccount.GetType Then
                ' A plain cNominalAccount selection is deleted straight away. This branch has no
                ' active-form or activity check and does not repopulate.
                oNominal = oDeletingAcc
                oNominal.Delete()
            Else
                oBankAcc = oDeletingAcc

                If Not m_oForms Is Nothing Then
                    If Not Me.ParentForm Is Nothing Then
                        If Me.ParentForm Is m_oForms.ActiveGenericForm Then
                            If Not oBankAcc Is Nothing Then
                                oBankAccount = oBankAcc.BankAccount
                            End If
                            If Not oBankAccount Is Nothing Then
                                If Not oBankAccount.NominalAccount Is Nothing Then
                                    bCanDelete = Not comfuncs.AllowDelete(oBankAccount.NominalAccount.AccountID, oBankAccount)
                                End If
                                If Not bCanDelete Then
                                    oBankAccount.Delete()
                                    If Not oBankAccount.NominalAccount Is Nothing Then
                                        ' The linked nominal account is reloaded through the
                                        ' engine and marked as no longer assigned. That frees it
                                        ' for another bank account before the grids are refreshed.
                                        oAcct = m_AppEngine.GetNominalAccount(oBankAccount.NominalAccount.AccountID)
                                        If Not oAcct Is Nothing Then
                                            oAcct.Assigned = False
                                            oAcct.Save()
                                        End If
                                    End If
                                    Populate()
                                Else
                                    MsgBox("Cannot delete bank accounts with activity.", MsgBoxStyle.Exclamation, "Bank Account with Activity")
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If


    End Sub
    ''' <summary>
    ''' This has no active-form filter, so every open list refreshes when the shared change event is
    ''' raised.
    ''' </summary>
    Public Sub BankAccountsChanged()
        Populate()
    End Sub

    ''' <summary>
    ''' The manager, toolbar and popup exist only to host the right-click menus. They are rebuilt on
    ''' each right-click, and the manager is docked in this control but kept hidden.
    ''' </summary>
    Private WithEvents uToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Private WithEvents uToolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("uToolbar")
    Private WithEvents uContextMenu As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("uContextMenu")


    ''' <summary>
    ''' Per-instance flag that records whether LoadToolbar has already filled the shared
    ''' collections.
    ''' </summary>
    Private bLocalToolbarCreated As Boolean
    ''' <summary>
    ''' Shared across all instances, so the toolbar button sets built once are reused by every list
    ''' control.
    ''' </summary>
    Shared gToolsToInsertColl As Collection = New Collection
    Shared gNewPopupButtonsColl As Collection = New Collection


    ''' <summary>
    ''' A right-click rebuilds the context menu from scratch and makes the row under the pointer
    ''' active. The menu's actions then work on that row whenever GetSelection falls back to the
    ''' active row. Other mouse buttons do nothing.
    ''' </summary>
    Private Sub grdBankAccounts_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdBankAccounts.MouseDown
        Dim row As Infragistics.Win.UltraWinGrid.UltraGridRow
        Dim Element As Infragistics.Win.UIElement
        Dim oToolsColl As Collection
        Dim ipoint As Point
        Dim otools As Tools
        Dim oTool As ButtonTool

        Select Case e.Button
            Case MouseButtons.Left
            Case MouseButtons.Right

                'Build the menu
                Me.uContextMenu.Tools.Clear()
                Me.uToolbar.Tools.Clear()
                Me.uToolbarManager.Tools.Clear()
                Me.uToolbarManager.Toolbars.Clear()


                ' Toolbars.Clear removed the toolbar, so it is added back under the same key
                ' before the popup is attached to it.
                Me.uToolbar = Me.uToolbarManager.Toolbars.AddToolbar(Me.uToolbar.Key)
                Me.uToolbarManager.DockWithinContainer = Me
                Me.uToolbarManager.Visible = False
                Me.uContextMenu.SharedProps.DisplayStyle = ToolDisplayStyle.ImageAndText
                Me.uContextMenu.Settings.PopupStyle = PopupStyle.Toolbar
                Me.uContextMenu.Settings.IsSideStripVisible = Infragistics.Win.DefaultableBoolean.False
                uToolbarManager.Tools.Add(Me.uContextMenu)
                Me.uToolbar.Tools.AddTool(Me.uContextMenu.Key)


                ipoint = New Point
                ipoint.X = e.X
                ipoint.Y = e.Y

                ' Hit-tests in grid coordinates. A right-click on a header or on empty space finds
                ' no row and leaves the active row unchanged.
                Element = Me.grdBankAccounts.DisplayLayout.UIElement.ElementFromPoint(ipoint)
                row = Element.GetContext(GetType(Infragistics.Win.UltraWinGrid.UltraGridRow))
                If (Not row Is Nothing) Then

                    Me.grdBankAccounts.ActiveRow = row
                End If

                otools = New BRAROZO.SME.Financials.Win.Tools.Tools(m_AppEngine)
                oToolsColl = otools.CreateBankAccountButtons(False, False)
                ' Popup entries are added by key, so each tool is registered with the manager
                ' first. Nothing entries from Tools are skipped.
                For Each oTool In oToolsColl

                    If Not oTool Is Nothing Then

                        Me.uToolbarManager.Tools.Add(oTool)
                        Me.uContextMenu.Tools.AddTool(oTool.Key)
                    End If


                Next


                Me.uContextMenu.ShowPopup()
            Case MouseButtons.Middle
            Case MouseButtons.XButton1
            Case MouseButtons.XButton2
            Case MouseButtons.None
        End Select

    End Sub
    ''' <summary>
    ''' Same menu rebuild as the bank grid. The items come from the nominal button set instead of
    ''' the bank account buttons.
    ''' </summary>
    Private Sub grdCashInHand_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdCashInHand.MouseDown
        Dim row As Infragistics.Win.UltraWinGrid.UltraGridRow
        Dim Element As Infragistics.Win.UIElement
        Dim oToolsColl As Collection
        Dim ipoint As Point
        Dim otools As Tools
        Dim oTool As ButtonTool
        Select Case e.Button
            Case MouseButtons.Left
            Case MouseButtons.Right

                'Build the menu
                Me.uContextMenu.Tools.Clear()
                Me.uToolbar.Tools.Clear()
                Me.uToolbarManager.Tools.Clear()
                Me.uToolbarManager.Toolbars.Clear()


                Me.uToolbar = Me.uToolbarManager.Toolbars.AddToolbar(Me.uToolbar.Key)
                Me.uToolbarManager.DockWithinContainer = Me
                Me.uToolbarManager.Visible = False
                Me.uContextMenu.SharedProps.DisplayStyle = ToolDisplayStyle.ImageAndText
                Me.uContextMenu.Settings.PopupStyle = PopupStyle.Toolbar
                Me.uContextMenu.Settings.IsSideStripVisible = Infragistics.Win.DefaultableBoolean.False
                uToolbarManager.Tools.Add(Me.uContextMenu)
                Me.uToolbar.Tools.AddTool(Me.uContextMenu.Key)


                ipoint = New Point
                ipoint.X = e.X
                ipoint.Y = e.Y

                Element = Me.grdCashInHand.DisplayLayout.UIElement.ElementFromPoint(ipoint)
                row = Element.GetContext(GetType(Infragistics.Win.UltraWinGrid.UltraGridRow))
                If (Not row Is Nothing) Then

                    Me.grdCashInHand.ActiveRow = row
                End If

                otools = New BRAROZO.SME.Financials.Win.Tools.Tools(m_AppEngine)
                oToolsColl = otools.CreateNominalButtons(True)
                For Each oTool In oToolsColl

                    If Not oTool Is Nothing Then

                        Me.uToolbarManager.Tools.Add(oTool)
                        Me.uContextMenu.Tools.AddTool(oTool.Key)
                    End If


                Next


                Me.uContextMenu.ShowPopup()
            Case MouseButtons.Middle
            Case MouseButtons.XButton1
            Case MouseButtons.XButton2
            Case MouseButtons.None
        End Select

    End Sub
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' MyBase.OnLoad raises Load, so help setup and Populate run before the shared grid style
        ' is applied to both grids.
        MyBase.OnLoad(e)

        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(Me.grdBankAccounts)
        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(Me.grdCashInHand)

    End Sub
End Class
