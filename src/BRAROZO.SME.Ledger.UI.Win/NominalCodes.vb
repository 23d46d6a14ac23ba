' Wraps an Infragistics combo in a user control that lists nominal accounts and reports the chosen
' one to its host. The host sets the filter flags, the app engine and the display code before
' Load. Load calls Initialise, which takes the connection string, may preload the exclusion list
' and then calls Populate. Populate rebuilds the combo's data source and m_NominalCodes together,
' which the Leave check later relies on. ValueChanged raises the selection events, and a shared
' bank-account-saved event writes the description back to the selected account.
Option Explicit On 
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinGrid
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Period
Imports BRAROZO.SME.Controls.Extended
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.Contact
Public Class NominalCodes

    ''' <summary>
    ''' Used only to broadcast the selected account ID, through FireSendNominalID in ValueChanged.
    ''' </summary>
    Private WithEvents m_Events As New Events

    ''' <summary>
    ''' When non-empty, Initialise passes this to Populate so that this code stays listed even if it
    ''' is excluded or already assigned.
    ''' </summary>
    Private m_AnalysisCodeToDisplay As String   'To know exactly which nominal code to display depending on interface
    ' enquiring

    Private m_NominalIDAssociated As Integer 'in cases where the analysiscodetodisplay is not enough
    Private m_ContactID As Integer
    Private m_BObject As Object
    Private m_AppEngine As appEngine
    Private m_NominalAccountID As Integer
    Private m_NominalCode As String
    ''' <summary>
    ''' Analysis codes currently in the combo, kept in the same order as its data source; Leave
    ''' rejects typed text not found here.
    ''' </summary>
    Private m_NominalCodes As New ArrayList
    ''' <summary>
    ''' The three Show flags each trigger a separate Populate call on the same cNominalList, one
    ''' after another, so setting more than one depends on how that list accumulates.
    ''' </summary>
    Private m_ShowForBanks As Boolean
    Private m_ShowForCustomers As Boolean
    Private m_ShowForSuppliers As Boolean
    Private m_bSuppressEvents As Boolean
    ''' <summary>
    ''' Empty until Initialise runs with an app engine set, so Populate before then queries with no
    ''' connection string.
    ''' </summary>
    Private m_ConnectionString As String

    ''' <summary>
    ''' When true, Initialise adds the nominal code of every bank account for ContactID to the
    ''' exclusion list.
    ''' </summary>
    Private m_AvoidNominalCodeDuplication As Boolean
    ''' <summary>
    ''' Only consulted when ShowOnlyBanks is set; other modes list every account returned.
    ''' </summary>
    Private m_ExcludeNominalCodesArray As New ArrayList

    Private m_Funcs As New Global.BRAROZO.SME.Functions.Functions

    Public Event NominalIDChanged(ByVal iNominalAccountID As Integer)
    Public Event SetupNominalAccount(ByVal nominalAccount As cNominalAccount)
    Public Event NominalAccountBalance(ByVal dNominalBalance As Double)
    Public Event NominalCodeChanged(ByVal sNominalDesc As String)

    ''' <summary>
    ''' The handler attaches to a shared event, so it must be removed in Disposed or the shared
    ''' event would keep this control reachable.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        AddHandler Global.BRAROZO.SME.Financials.Win.Events.Events.OnSaveBankAccount, AddressOf Me.BankAccountSaved

    End Sub


    '------------------------------------
    ' PROPERTIES
    '------------------------------------
    Property AnalysisCodeToDisplay() As String
        Get
            Return m_AnalysisCodeToDisplay
        End Get
        Set(ByVal Value As String)
            m_AnalysisCodeToDisplay = Value
        End Set
    End Property
    Property NominalIDAssociated() As Integer
        Get
            Return m_NominalIDAssociated
        End Get
        Set(ByVal Value As Integer)
            m_NominalIDAssociated = Value
        End Set
    End Property

    Property AppEngine() As appEngine
        Get
            Return m_AppEngine
        End Get
        Set(ByVal Value As appEngine)
            m_AppEngine = Value
        End Set
    End Property

    Property AvoidNominalCodeDuplication() As Boolean
        Get
            Return m_AvoidNominalCodeDuplication
        End Get
        Set(ByVal Value As Boolean)
            m_AvoidNominalCodeDuplication = Value
        End Set
    End Property

    Property ExcludeNominalCodesArray() As ArrayList
        Get
            Return m_ExcludeNominalCodesArray
        End Get
        Set(ByVal Value As ArrayList)
            m_ExcludeNominalCodesArray = Value
        End Set
    End Property

    Property BusinessObject() As Object
        Get
            Return m_BObject
        End Get
        Set(ByVal Value As Object)
            m_BObject = Value
        End Set
    End Property

    Property NominalAccountID() As Integer
        Get
            Return m_NominalAccountID
        End Get
        Set(ByVal Value As Integer)
            m_NominalAccountID = Value
        End Set
    End Property

    Property NominalCode() As String
        Get
            Return m_NominalCode
        End Get
        Set(ByVal Value As String)
            m_NominalCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Populate sets the style back to DropDown on most paths, so the style chosen here may not
    ''' survive a repopulate.
    ''' </summary>
    Property ShowOnlyBanks() As Boolean
        Get
            Return m_ShowForBanks
        End Get
        Set(ByVal Value As Boolean)
            m_ShowForBanks = Value
            ucmbNominalCodes.DropDownStyle = UltraComboStyle.DropDown
        End Set
    End Property

    Property ShowOnlyCustomers() As Boolean
        Get
            Return m_ShowForCustomers
        End Get
        Set(ByVal Value As Boolean)
            m_ShowForCustomers = Value
            ucmbNominalCodes.DropDownStyle = UltraComboStyle.DropDown
        End Set
    End Property
    ''' <summary>
    ''' Unlike the other two filters this asks for a list-only combo, but Populate's non-bank branch
    ''' switches it to DropDown for every row it adds.
    ''' </summary>
    Property ShowOnlySuppliers() As Boolean
        Get
            Return m_ShowForSuppliers
        End Get
        Set(ByVal Value As Boolean)
            m_ShowForSuppliers = Value
            ucmbNominalCodes.DropDownStyle = UltraComboStyle.DropDownList
        End Set
    End Property

    ''' <summary>
    ''' Read only by Initialise, and only when AvoidNominalCodeDuplication is on, so it must be set
    ''' before Load.
    ''' </summary>
    Property ContactID() As Integer
        Get
            Return m_ContactID
        End Get
        Set(ByVal Value As Integer)
            m_ContactID = Value
        End Set
    End Property

    ''' <summary>
    ''' Every property that Initialise reads has to be assigned before the control loads.
    ''' </summary>
    Private Sub NominalCodes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Initialise()

    End Sub

    ''' <summary>
    ''' Exclusion codes are appended without clearing the list first, so a second call adds the same
    ''' codes again; Contains checks still behave.
    ''' </summary>
    Function Initialise()
        'Get Connection from App Engine;

        If m_AppEngine IsNot Nothing Then
            Me.m_ConnectionString = m_AppEngine.ConnectionBroker

            If Me.AvoidNominalCodeDuplication Then

                Dim myAccountList As New cBankAccountList

                myAccountList.Populate(m_ConnectionString, ContactID)

                For idx As Integer = 0 To myAccountList.Count - 1
                    m_ExcludeNominalCodesArray.Add(myAccountList(idx).NominalAccount.AnalysisCode)
                Next

            End If



        End If

        Me.Visible = True

        ' Nothing and "" are treated alike, so either one means there is no code to preselect.
        If m_AnalysisCodeToDisplay <> Nothing And m_AnalysisCodeToDisplay <> "" Then
            Populate(m_AnalysisCodeToDisplay, m_NominalIDAssociated)
        Else
            Populate()
        End If
    End Function

    ''' <summary>
    ''' sAnalysisCodeToDisplay exempts one code from the exclusion and assigned filters;
    ''' iNominalIDAssociated is selected after binding.
    ''' </summary>
    Sub Populate(Optional ByVal sAnalysisCodeToDisplay As String = "", Optional ByVal iNominalIDAssociated As Integer = 0)

        Dim iCount As Integer
        Dim i As Integer

        Dim tNominalList As New cNominalList

        ' Unbinding first lets the new list, or no list at all, replace the old rows.
        ucmbNominalCodes.DataSource = Nothing

        If m_ShowForBanks Then
            tNominalList.Populate(m_ConnectionString)
        End If

        If m_ShowForCustomers Then
            tNominalList.Populate(m_ConnectionString, NominalListFilter.Customer)
        End If

        If m_ShowForSuppliers Then
            tNominalList.Populate(m_ConnectionString, NominalListFilter.Supplier)
        End If

        Dim listedAccounts As New ArrayList

        ' Rebuilt in step with listedAccounts so both always hold the same codes.
        m_NominalCodes.Clear()

        For iCount = 0 To tNominalList.Count - 1

            ' For example, with exclusions {"1200","1210"} and display code "1210", 1200 is
            ' skipped and 1210 goes on to the assigned check.
            If m_ShowForBanks And Not (m_ExcludeNominalCodesArray Is Nothing) Then

                If (Not m_ExcludeNominalCodesArray.Contains(tNominalList(iCount).AnalysisCode)) _
                    Or (tNominalList(iCount).AnalysisCode = sAnalysisCodeToDisplay) Then

                    ucmbNominalCodes.DropDownStyle = UltraComboStyle.DropDown
                    Dim tNominalAccount As New cNominalAccount(Me.m_ConnectionString)
                    tNominalAccount = tNominalList(iCount)

                    ' When called from ExcludeNominalCode with the force flag, an assigned account
                    ' is dropped even if it is the display code; otherwise the display code is
                    ' kept when assigned.
                    If m_PopulateCalledFrom_ExcludeNominalCode Then 'populated from ExcludeNominalCode
                        If Not tNominalAccount.Assigned Then
                            listedAccounts.Add(tNominalAccount)
                            m_NominalCodes.Add(tNominalAccount.AnalysisCode)
                        End If

                    Else

                        If (Not tNominalAccount.Assigned) _
                        Or (tNominalAccount.AnalysisCode = sAnalysisCodeToDisplay) Then
                            listedAccounts.Add(tNominalAccount)
                            m_NominalCodes.Add(tNominalAccount.AnalysisCode)
                        End If

                    End If

                End If

            Else
                ucmbNominalCodes.DropDownStyle = UltraComboStyle.DropDown

                Dim tNominalAccount As New cNominalAccount(Me.m_ConnectionString)
                tNominalAccount = tNominalList(iCount)
                If Not tNominalAccount Is Nothing Then
                    listedAccounts.Add(tNominalAccount)
                    m_NominalCodes.Add(tNominalAccount.AnalysisCode)
                End If

            End If
        Next

        ' Clearing the flag limits the stricter rule to this one Populate call.
        If m_PopulateCalledFrom_ExcludeNominalCode Then 'populated from ExcludeNominalCode
            m_PopulateCalledFrom_ExcludeNominalCode = False
        End If


        ' With nothing listed, the data source stays Nothing, so the column lookups below are
        ' guarded by the column count.
        If listedAccounts.Count > 0 Then
            ucmbNominalCodes.DataSource = listedAccounts
        Else
            ucmbNominalCodes.DropDownStyle = UltraComboStyle.DropDown

        End If

        Dim CodesLayout As UltraGridLayout
        CodesLayout = ucmbNominalCodes.DisplayLayout

        ' Only the code and description columns stay visible; all other properties of the bound
        ' objects are hidden.
        For i = 0 To ucmbNominalCodes.DisplayLayout.Bands(0).Columns.Count - 1

            If CodesLayout.Bands(0).Columns(i).Key <> "AnalysisCode" And CodesLayout.Bands(0).Columns(i).Key <> "Description" Then
                CodesLayout.Bands(0).Columns(i).Hidden = True
            End If

        Next

        If ucmbNominalCodes.DisplayLayout.Bands(0).Columns.Count > 0 Then
            ucmbNominalCodes.DisplayLayout.Bands(0).Columns("AnalysisCode").Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate
            ucmbNominalCodes.DisplayLayout.Bands(0).Columns("AnalysisCode").Width = 200

        End If

        ' AccountID as the value makes Value the account ID, which ValueChanged compares with 0
        ' and reports.
        If ucmbNominalCodes.ValueMember = "" Or ucmbNominalCodes.ValueMember = Nothing Then
            ucmbNominalCodes.ValueMember = "AccountID"
        End If

        If ucmbNominalCodes.DisplayMember = "" Or ucmbNominalCodes.DisplayMember = Nothing Then
            ucmbNominalCodes.DisplayMember = "AnalysisCode"
        End If


        If ucmbNominalCodes.DisplayLayout.Bands(0).Columns.Count > 0 Then
            With ucmbNominalCodes.DisplayLayout
                .Bands(0).Columns("AnalysisCode").Header.VisiblePosition = 0 'analysis code
                .Bands(0).Columns("Description").Header.VisiblePosition = 1 'description
                .Bands(0).Columns("AnalysisCode").Header.Caption = "Nominal Code"
                .Override.CellSpacing = 0
                .Override.CellPadding = 0
                .Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None
                .Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.None
            End With
        End If


        ' Assigning Value here fires ValueChanged, so the host gets its events during Populate.
        If sAnalysisCodeToDisplay <> "" Then
            If iNominalIDAssociated <> 0 Then
                ucmbNominalCodes.Value = iNominalIDAssociated
            End If
        End If

        m_bSuppressEvents = False

    End Sub

    ''' <summary>
    ''' Reports the selection: the account ID comes from Value, the description from the selected
    ''' row's object, and the balance from a fresh cNominalAccountBalance.
    ''' </summary>
    Private Sub ucmbNominalCodes_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucmbNominalCodes.ValueChanged
        Dim dNominalBalance As Double
        Dim tNominalAccount As cNominalAccount
        Dim sNominalDesc As String

        ' Zeroed first so that a cleared or zero value leaves NominalAccountID at 0 and raises
        ' nothing.
        Me.m_NominalAccountID = 0
        ' Resets the members, undoing any F8 switch to the description display.
        ucmbNominalCodes.ValueMember = "AccountID"
        ucmbNominalCodes.DisplayMember = "AnalysisCode"

        Me.m_NominalCode = ucmbNominalCodes.Text
        If ucmbNominalCodes.Value <> 0 Then
            Me.m_NominalAccountID = ucmbNominalCodes.Value
            If Not ucmbNominalCodes.SelectedRow Is Nothing Then
                tNominalAccount = ucmbNominalCodes.SelectedRow.ListObject
            End If
            If Not tNominalAccount Is Nothing Then
                sNominalDesc = tNominalAccount.Description
            End If
            txtDescription.Text = sNominalDesc
            Dim tNominalAccountBalance As New cNominalAccountBalance(m_ConnectionString, m_NominalAccountID)

            ' The stored balance is negated, so a NomBalance of 150 is reported as -150.
            dNominalBalance = -1 * tNominalAccountBalance.NomBalance

            ' The shared broadcast fires first, followed by the code, ID and balance events in
            ' that order.
            m_Events.FireSendNominalID(m_NominalAccountID)
            RaiseEvent NominalCodeChanged(sNominalDesc)
            RaiseEvent NominalIDChanged(m_NominalAccountID)
            RaiseEvent NominalAccountBalance(dNominalBalance)
        End If


    End Sub

    ''' <summary>
    ''' Adds the code once at most. With the force flag, the same code is passed as the display
    ''' code, so it still appears, but only if unassigned.
    ''' </summary>
    Function ExcludeNominalCode(ByVal exNominalCode As String, Optional ByVal bForceShowNominalAccount As Boolean = False)
        If exNominalCode <> "" Then
            If Not m_ExcludeNominalCodesArray.Contains(exNominalCode) Then
                m_ExcludeNominalCodesArray.Add(exNominalCode)

            End If
        End If


        If bForceShowNominalAccount Then
            m_PopulateCalledFrom_ExcludeNominalCode = True
            Populate(exNominalCode)           'Re-populates the nominalcodes
        Else
            Populate()
        End If
    End Function

    ''' <summary>
    ''' Set only by ExcludeNominalCode and cleared at the end of the Populate call it triggers.
    ''' </summary>
    Private m_PopulateCalledFrom_ExcludeNominalCode As Boolean = False
    ''' <summary>
    ''' Removes every copy of the code, then repopulates with it as the display code so it reappears
    ''' even if assigned.
    ''' </summary>
    Function IncludeNominalCode(ByVal incNominalCode As String)

        If incNominalCode <> "" Then

            Dim i As Integer = 0

            ' The index advances only when nothing is removed, because RemoveAt shifts the next
            ' item into position i.
            While i <= m_ExcludeNominalCodesArray.Count - 1

                If m_ExcludeNominalCodesArray.Item(i) = incNominalCode Then
                    m_ExcludeNominalCodesArray.RemoveAt(i)
                Else
                    i += 1
                End If

            End While

        End If

        Populate(incNominalCode)          'Re-populates the nominalcodes

    End Function

    ''' <summary>
    ''' Runs on each layout initialisation, which follows every data source bind in Populate.
    ''' </summary>
    Private Sub ucmbNominalCodes_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles ucmbNominalCodes.InitializeLayout
        Me.Visible = True
        ucmbNominalCodes.DropDownWidth = -1
    End Sub

    ''' <summary>
    ''' Writes the description box back to the selected account when a bank account is saved. It
    ''' needs both a combo text and a description, plus an app engine.
    ''' </summary>
    Private Sub BankAccountSaved(ByVal AssignedSet As Boolean)
        Dim tNominalAccount As cNominalAccount
        tNominalAccount = New cNominalAccount(m_ConnectionString)

        If ucmbNominalCodes.Text <> "" And txtDescription.Text <> "" Then
            Dim iNominalAccountID As Integer = ucmbNominalCodes.Value
            If Not (m_AppEngine Is Nothing) Then


                tNominalAccount = m_AppEngine.GetNominalAccount(iNominalAccountID)

                If Not tNominalAccount Is Nothing Then
                    tNominalAccount.Refresh()
                    tNominalAccount.Description = txtDescription.Text

                    ' Assigned can only be set to true here, never cleared.
                    If AssignedSet Then
                        tNominalAccount.Assigned = True
                    End If

                    tNominalAccount.Save()

                    ' Rebuilds the app engine's shared nominal lookup so other consumers see the
                    ' saved description and assigned state.
                    m_AppEngine.LookupCodes.NominalCodes.Clear()
                    m_AppEngine.LookupCodes.NominalCodes.Populate(m_ConnectionString, False)

                    RaiseEvent SetupNominalAccount(tNominalAccount)

                End If

            End If

        End If


    End Sub

    Private Sub NominalCodes_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        RemoveHandler Global.BRAROZO.SME.Financials.Win.Events.Events.OnSaveBankAccount, AddressOf Me.BankAccountSaved
    End Sub

    ''' <summary>
    ''' Display is forced back to codes before the check, because m_NominalCodes holds codes, not
    ''' descriptions.
    ''' </summary>
    Private Sub ucmbNominalCodes_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucmbNominalCodes.Leave
        If m_NominalCodes IsNot Nothing Then
            SetDisplayMember("AnalysisCode")
            If ucmbNominalCodes.Text <> "" Then
                If Not m_NominalCodes.Contains(ucmbNominalCodes.Text) Then
                    ' With an empty list, nothing is rejected and typed text is kept.
                    If m_NominalCodes.Count > 0 Then
                        MsgBox("You cannot enter new nominal codes here. Please go to the Nominal section if you want to enter new codes.", MsgBoxStyle.Information, "Invalid Nominal Code")
                        ucmbNominalCodes.Text = ""
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keystrokes are filtered only while codes are displayed; description mode accepts any
    ''' character.
    ''' </summary>
    Private Sub ucmbNominalCodes_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ucmbNominalCodes.KeyPress
        If ucmbNominalCodes.DisplayMember = "AnalysisCode" Then
            e.Handled = m_Funcs.ValidateNominalCodeInputChar(e.KeyChar)
        End If

    End Sub

    ''' <summary>
    ''' Columns are sized to the visible rows each time the list opens, and the list always opens
    ''' showing codes.
    ''' </summary>
    Private Sub ucmbNominalCodes_BeforeDropDown(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ucmbNominalCodes.BeforeDropDown
        If ucmbNominalCodes.DataSource IsNot Nothing Then
            ucmbNominalCodes.DisplayLayout.Grid.DisplayLayout.Bands(0).Columns("AnalysisCode").PerformAutoResize(PerformAutoSizeType.VisibleRows)
            ucmbNominalCodes.DisplayLayout.Grid.DisplayLayout.Bands(0).Columns("Description").PerformAutoResize(PerformAutoSizeType.VisibleRows)
        End If
        SetDisplayMember("AnalysisCode")
    End Sub

    Private Sub ucmbNominalCodes_AfterCloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucmbNominalCodes.AfterCloseUp
        SetDisplayMember("AnalysisCode")
    End Sub

    ''' <summary>
    ''' F8 toggles whether the edit portion shows the code or the description.
    ''' </summary>
    Private Sub ucmbNominalCodes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ucmbNominalCodes.KeyDown
        If e.KeyCode = Keys.F8 Then
            If ucmbNominalCodes.DisplayMember = "AnalysisCode" Then
                SetDisplayMember("Description")
            Else
                SetDisplayMember("AnalysisCode")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Does nothing without a data source, since the columns may not exist then; otherwise it
    ''' clears the sort arrow on the column not being displayed.
    ''' </summary>
    Private Sub SetDisplayMember(ByVal columnKey As String)
        If ucmbNominalCodes.DataSource IsNot Nothing Then
            If columnKey = "AnalysisCode" Then
                ucmbNominalCodes.DisplayMember = "AnalysisCode"
                ucmbNominalCodes.DisplayLayout.Bands(0).Columns("Description").SortIndicator = SortIndicator.None
            Else
                ucmbNominalCodes.DisplayMember = "Description"
                ucmbNominalCodes.DisplayLayout.Bands(0).Columns("AnalysisCode").SortIndicator = SortIndicator.None
            End If
        End If
    End Sub


    Private Sub ucmbNominalCodes_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucmbNominalCodes.TextChanged

    End Sub

    ''' <summary>
    ''' MyBase.OnTextChanged is not called, so this control's own TextChanged event is not raised
    ''' through this override.
    ''' </summary>
    Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)

    End Sub

    Private Sub ucmbNominalCodes_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ucmbNominalCodes.Validating

    End Sub


    Private Sub ucmbNominalCodes_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucmbNominalCodes.Validated

    End Sub

    Private Sub ucmbNominalCodes_RowSelected(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.RowSelectedEventArgs) Handles ucmbNominalCodes.RowSelected

    End Sub

End Class
