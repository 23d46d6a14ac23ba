' A user control that edits one bank account's details. On load it builds a comparison copy from
' stored data, sets up a nominal code picker limited to bank codes, and fills the text and balance
' boxes. Each edit is then written straight onto the live account object. Shared application
' events, subscribed in the constructor and removed on dispose, deliver a newly chosen nominal
' account, trigger save or save-and-close, and rebuild the toolbar when the parent form is
' activated. Saving compares the live account with the copy to set ChangesMade, saves, optionally
' closes the parent form and raises a bank-accounts-changed event.
Imports BRAROZO.SME.Financials.Win.Tools
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Ledger.UI.Win


''' <summary>The window to add or edit bank account information.</summary>
Public Class EditBankAccount
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Taken from the engine's ConnectionBroker when AppEngine is set; used to build and populate
    ''' the comparison copy.
    ''' </summary>
    Private m_connectionString As String
    Private m_AppEngine As appEngine
    ''' <summary>
    ''' Handed to the nominal code picker as the codes to exclude; this file only creates it.
    ''' </summary>
    Private m_NominalIDArray As New ArrayList
    Private m_BankAccount As cBankAccount
    Private m_BankName As String
    ''' <summary>
    ''' The nominal account the bank account had on load, before any HaveNewNominalID replacement.
    ''' </summary>
    Private m_OldNominalAccount As cNominalAccount
    ''' <summary>
    ''' When True, SaveData skips recomputing b_ChangesMade and clears it instead; set by
    ''' SaveAndClose and reset on dispose.
    ''' </summary>
    Private m_OverrideChangesMade As Boolean
    Private m_oForms As finWindowsManager
    Private b_ChangesMade As Boolean
    ''' <summary>
    ''' Snapshot of the stored account that ChangesHaveBeenMade compares the live object against.
    ''' </summary>
    Private m_CopyBankAccount As cBankAccount
    ''' <summary>
    ''' Per instance, so each instance's first LoadToolbar call builds the tool collections even if
    ''' another instance already did.
    ''' </summary>
    Private bLocalToolbarCreated As Boolean
    Private m_oFuncs As New Functions.Functions
    ''' <summary>
    ''' Shared by every instance: each instance's first LoadToolbar replaces them, and later calls
    ''' from any instance reuse whatever was stored last.
    ''' </summary>
    Private Shared gToolsToInsertColl As Collection = New Collection
    Private Shared gNewPopupButtonsColl As Collection = New Collection

    ''' <summary>
    ''' Used only to raise the bank-accounts-changed event after a save.
    ''' </summary>
    Private WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events

#Region "Public methods and properties"

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' These are shared events, so every open instance receives each one; the handlers stay
        ' attached until Disposed removes them.
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnSendNominalIDEvent, AddressOf Me.HaveNewNominalID
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf FormActivated
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveBankAccount, AddressOf Save
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndCloseBankAccount, AddressOf SaveAndClose
    End Sub
    Public Property AppEngine() As appEngine
        Get
            Return m_AppEngine
        End Get
        Set(ByVal Value As appEngine)
            m_AppEngine = Value
            ' Setting Nothing keeps the previous connection string.
            If m_AppEngine Is Nothing = False Then
                m_connectionString = m_AppEngine.ConnectionBroker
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
    Public Property ChangesMade() As Boolean
        Get
            Return b_ChangesMade
        End Get
        Set(ByVal value As Boolean)
            b_ChangesMade = value
        End Set
    End Property
    ''' <summary>Gets or sets the current details of the bank account being edited.</summary>
    ''' <value>A bank account object.</value>
    Public Property BankAccountDetails() As cBankAccount
        Get
            Return m_BankAccount
        End Get
        Set(ByVal Value As cBankAccount)
            m_BankAccount = Value
        End Set
    End Property
    ''' <summary>Gets or sets the name of the bank to which the account belongs.</summary>
    ''' <value>The name of the bank.</value>
    Public Property BankName() As String
        Get
            Return m_BankName
        End Get
        Set(ByVal Value As String)
            m_BankName = Value
        End Set
    End Property

#End Region
#Region "Form events"
    Private Sub EditBankAccount_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The copy is loaded from the store, not from m_BankAccount, so later edits to the live
        ' object cannot affect it.
        CopyObject(m_BankAccount)
        BankNominalCode.ContactID = Nothing
        BankNominalCode.BusinessObject = Nothing
        BankNominalCode.Location = New System.Drawing.Point(448, 24)
        BankNominalCode.Name = "BankNominalCode"
        BankNominalCode.TabIndex = 9
        BankNominalCode.AppEngine = m_AppEngine
        ' Restricts the picker to bank nominal codes and excludes the codes in m_NominalIDArray.
        BankNominalCode.ShowOnlyBanks = True
        BankNominalCode.AvoidNominalCodeDuplication = True
        BankNominalCode.ExcludeNominalCodesArray = m_NominalIDArray
        ' With no account, the picker shows no preselected code and PopulateDetails leaves the
        ' fields empty.
        If m_BankAccount Is Nothing = False Then
            BankNominalCode.AnalysisCodeToDisplay = m_BankAccount.NominalAccount.AnalysisCode
            BankNominalCode.NominalIDAssociated = m_BankAccount.NominalAccount.AccountID
        End If
        BankNominalCode.Visible = True
        BankNominalCode.Initialise()

        ' Filling the text boxes raises their TextChanged handlers, which write the same values
        ' back to m_BankAccount.
        PopulateDetails()
        '16/07/06 Added to resolve problems with opening balances
        If m_BankAccount Is Nothing = False Then
            ' The account is handed the nominal account it had on load, so the original survives a
            ' later replacement by HaveNewNominalID.
            m_OldNominalAccount = m_BankAccount.NominalAccount
            m_BankAccount.OldNominalAccount = m_OldNominalAccount
        End If
    End Sub
    ''' <summary>
    ''' Declared without a return type and called only for its effects on the controls.
    ''' </summary>
    Private Function PopulateDetails()
        If m_BankAccount Is Nothing = False Then
            GroupBox.Text = "Edit bank account details: " & BankName
            txtAccountNumber.Text = m_BankAccount.AccountNumber
            txtSortCode.Text = m_BankAccount.SortCode
            txtRollNumber.Text = m_BankAccount.RollNumber
            ' The current balance is editable only in opening balances mode, with no posted
            ' transactions and a zero balance. Example: no transactions and balance 0 gives
            ' enabled; a balance of 150 gives disabled.
            If m_AppEngine.OpeningBalancesMode = True Then
                If m_BankAccount.TransactionsPosted = False And m_BankAccount.CurrentBalance = 0 Then
                    mbCurrentBalance2.Enabled = True
                Else
                    mbCurrentBalance2.Enabled = False
                End If
            Else
                mbCurrentBalance2.Enabled = False
            End If
            mbCurrentBalance2.Text = m_BankAccount.CurrentBalance
            mbRecBalance2.Text = m_BankAccount.ReconciledBalance
            ' Reconciled balance is always read-only here, so its ValueChanged handler only sees
            ' values set by code.
            mbRecBalance2.Enabled = False
            BankNominalCode.ucmbNominalCodes.Text = m_BankAccount.NominalAccount.AnalysisCode
        End If
    End Function
    ''' <summary>
    ''' Raised by the picker with the description of the chosen code.
    ''' </summary>
    Public Sub GetNominalCodeDesc(ByVal sNomDesc As String) Handles BankNominalCode.NominalCodeChanged
        lbNomAccDesc.Text = sNomDesc
    End Sub
    ''' <summary>
    ''' Edits go straight to the live object with no buffering; the copy is the only record of the
    ''' earlier values.
    ''' </summary>
    Private Sub txtAccountNumber_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAccountNumber.TextChanged
        m_BankAccount.AccountNumber = txtAccountNumber.Text
    End Sub
    Private Sub txtRollNumber_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRollNumber.TextChanged
        m_BankAccount.RollNumber = txtRollNumber.Text
    End Sub
    Private Sub txtSortCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSortCode.TextChanged
        m_BankAccount.SortCode = txtSortCode.Text
    End Sub
    Private Sub mbRecBalance2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mbRecBalance2.ValueChanged
        m_BankAccount.ReconciledBalance = mbRecBalance2.Value
    End Sub
    Private Sub mbCurrentBalance2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mbCurrentBalance2.ValueChanged
        m_BankAccount.CurrentBalance = mbCurrentBalance2.Value
    End Sub
    ''' <summary>
    ''' Every open instance handles this shared event, replacing its account's nominal account with
    ''' the one fetched by ID and stamping it with the picker's current code.
    ''' </summary>
    Protected Sub HaveNewNominalID(ByVal pNewNominalAccountID As Integer)
        If m_AppEngine Is Nothing = False Then
            m_BankAccount.NominalAccount = m_AppEngine.GetNominalAccount(pNewNominalAccountID)
            m_BankAccount.NominalAccount.AnalysisCode = BankNominalCode.NominalCode
        End If
    End Sub
    Private Function LoadToolbar()
        Dim oButtonTool As Infragistics.Win.UltraWinToolbars.ButtonTool
        Dim CellToBePopulatedWith As Infragistics.Win.UltraWinToolbars.ButtonTool
        Dim newButtons As Collection
        Dim tbList As Collection
        Dim toolbar As ToolbarMaster
        Dim popupButtons As Collection
        Dim tools As New BRAROZO.SME.Financials.Win.Tools.Tools(m_AppEngine)

        'Add tools from code
        popupButtons = New Collection
        newButtons = New Collection
        toolbar = New ToolbarMaster(m_AppEngine)
        If Not (bLocalToolbarCreated) Then
            'not yet created as yet so create it
            popupButtons = tools.CreateBankAccountButtons(True, False)
            tbList = tools.GetPopupButtonTools()

            ' The button keyed BankAccountEdit becomes the cell to populate.
            For Each oButtonTool In tbList
                If oButtonTool.Key = ToolbuttonKey.BankAccountEdit.ToString Then
                    CellToBePopulatedWith = oButtonTool
                    Exit For
                End If
            Next

            ' These two loops order the list with the edit button first and the rest in their
            ' original order. Example: [A, Edit, B] becomes [Edit, A, B], which lets the Else
            ' branch recover the edit button as item 1.
            For Each oButtonTool In tbList
                If oButtonTool.Key = CellToBePopulatedWith.Key Then
                    newButtons.Add(oButtonTool)
                    Exit For
                End If
            Next
            For Each oButtonTool In tbList
                If Not (oButtonTool.Key = CellToBePopulatedWith.Key) Then
                    newButtons.Add(oButtonTool)
                End If
            Next
            gToolsToInsertColl = New Collection
            gNewPopupButtonsColl = New Collection
            gToolsToInsertColl = popupButtons
            gNewPopupButtonsColl = newButtons
            bLocalToolbarCreated = True
        Else
            'already created so just retrieve it
            popupButtons = gToolsToInsertColl
            newButtons = gNewPopupButtonsColl
            ' Collection is 1-based, so item 1 is the edit button placed first when the list was
            ' built.
            CellToBePopulatedWith = CType(newButtons.Item(1), Infragistics.Win.UltraWinToolbars.ButtonTool)
        End If
        ' Builds onto the shared toolbar and manager held by ToolbarMaster; the temporary
        ' ToolbarMaster is disposed straight after.
        toolbar.CreateSpecificToolbar(popupButtons, CellToBePopulatedWith, newButtons, ToolbarMaster.m_Toolbar, ToolbarMaster.m_ToolbarManager)
        toolbar.Dispose()
    End Function
    '08/02/2007 ToolBar not opened correctly when clicking on edit bank account
    Public Sub FormActivated(ByVal aform As System.Windows.Forms.Form)
        ' Raised for any generic form activation; the toolbar is rebuilt only when the activated
        ' form is this control's parent.
        Dim oform As GenericForm
        oform = New BRAROZO.SME.Financials.Win.WinManager.GenericForm
        oform = aform
        If Not Me.ParentForm Is Nothing Then
            If oform Is Me.ParentForm Then
                LoadToolbar()
            End If
        End If
    End Sub
#End Region
#Region "Save/ close/ VAlidate"
    '31/08/2006 Implementation of nominal accounts
    Public Sub Save(ByVal AssignedSet As Boolean)
        ' AssignedSet is ignored; this saves without closing.
        SaveData(False, False)
    End Sub
    Public Sub SaveAndClose()
        ' With a windows manager, only the instance whose parent is the active generic form saves,
        ' so one shared request saves one account. Without a manager, every open instance saves
        ' and closes.
        If Not m_oForms Is Nothing Then
            If Not Me.ParentForm Is Nothing Then
                If m_oForms.ActiveGenericForm Is Me.ParentForm Then
                    m_OverrideChangesMade = True
                    SaveData(False, True)
                End If
            End If
        Else
            m_OverrideChangesMade = True
            SaveData(False, True)
        End If
    End Sub
    ''' <summary>
    ''' With bTestIfCanBeSaved True nothing is saved and ReturnFalse is returned; otherwise the
    ''' account is saved.
    ''' </summary>
    Public Function SaveData(ByVal bTestIfCanBeSaved As Boolean, Optional ByVal CloseForm As Boolean = False) As SaveReturnEnum
        ' Change detection runs only on a plain save; under the override the flag is cleared
        ' instead.
        If m_OverrideChangesMade = False Then
            b_ChangesMade = ChangesHaveBeenMade(m_BankAccount)
        End If
        If bTestIfCanBeSaved = False Then
            If m_OverrideChangesMade = True Then
                If b_ChangesMade = True Then
                    b_ChangesMade = False
                    ChangesMade = b_ChangesMade
                End If
            End If
            ' Saves whether or not any change was detected.
            m_BankAccount.Save()
            If CloseForm = True Then
                If Not Me.ParentForm Is Nothing Then
                    Me.ParentForm.Close()
                End If
            End If
            ' Raised after the parent form is closed, so listeners are told even when the form has
            ' gone.
            m_Events.FireBankAccountsChangedEvent()
        Else
            Return SaveReturnEnum.ReturnFalse
        End If
    End Function
    ''' <summary>
    ''' The result is discarded and e.Cancel is never set; on a bad value the box is refocused and
    ''' its text selected, and a message is shown.
    ''' </summary>
    Private Sub txtAccountNumber_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtAccountNumber.Validating
        ValidateAccountNumber(txtAccountNumber.Text)
    End Sub
    Private Function ValidateAccountNumber(ByVal sAccountNumber As String) As Boolean
        Dim bValid As Boolean
        ' Empty text counts as valid; any other text must pass the AccountNumber expression rule.
        If sAccountNumber <> "" Then
            If m_oFuncs.ValidateExpression(sAccountNumber, ExpressionToValidate.AccountNumber) = False Then
                txtAccountNumber.Focus()
                txtAccountNumber.SelectAll()
                MsgBox("The account number you entered is in an invalid format. It must be numeric; i.e. It may only contain numbers between 0 and 9.", MsgBoxStyle.Information, "Invalid Format")
                Exit Function
            Else
                bValid = True
            End If
        Else
            bValid = True
        End If
    End Function
    Private Sub txtSortCode_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtSortCode.Validating
        ValidateSortCode(txtSortCode.Text)
    End Sub
    ''' <summary>
    ''' Empty or matching text returns True; failing text refocuses the box, shows a message and
    ''' leaves the Boolean at its default False.
    ''' </summary>
    Private Function ValidateSortCode(ByVal sSortCode As String) As Boolean
        If sSortCode <> "" Then
            If m_oFuncs.ValidateExpression(sSortCode, ExpressionToValidate.SortCode) = False Then
                txtSortCode.Focus()
                txtSortCode.SelectAll()
                MsgBox("The sort code you entered is in an invalid format. It must be in the format XX-XX-XX, where 'X' represents a number.", MsgBoxStyle.Information, "Invalid Format")
                Exit Function
            Else
                Return True
            End If
        Else
            Return True
        End If
    End Function
    Private Sub txtRollNumber_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtRollNumber.Validating
        ValidateRollNumber(txtRollNumber.Text)
    End Sub
    Private Function ValidateRollNumber(ByVal sRollNumber As String) As Boolean
        If sRollNumber <> "" Then
            ' The NotNullable rule is applied only to text that is already non-empty.
            If m_oFuncs.ValidateExpression(sRollNumber, ExpressionToValidate.NotNullable) = False Then
                txtRollNumber.Focus()
                txtRollNumber.SelectAll()
                MsgBox("The roll number you entered is in an invalid format.", MsgBoxStyle.Information, "Invalid Format")
                Exit Function
            Else
                Return True
            End If
        Else
            Return True
        End If
    End Function
#End Region
    ''' <summary>
    ''' Removing the four shared handlers stops a disposed control from saving or rebuilding
    ''' toolbars on later events.
    ''' </summary>
    Private Sub EditBankAccount_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSendNominalIDEvent, AddressOf Me.HaveNewNominalID
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf FormActivated
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveBankAccount, AddressOf Save
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndCloseBankAccount, AddressOf SaveAndClose
        m_OverrideChangesMade = False
    End Sub
    ''' <summary>
    ''' Returns True when no copy exists. A nominal change counts only when both sides have a
    ''' nominal account. Example: copy account number 1234, live 12345 gives True. A Nothing account
    ''' falls through and returns False.
    ''' </summary>
    Private Function ChangesHaveBeenMade(ByVal obj As cBankAccount) As Boolean
        If obj Is Nothing = False Then
            If m_CopyBankAccount Is Nothing Then
                Return True
            End If
            Dim bAccountCodeChanged As Boolean
            If (obj.NominalAccount Is Nothing = False) And (m_CopyBankAccount.NominalAccount Is Nothing = False) Then
                If obj.NominalAccount.AccountID <> m_CopyBankAccount.NominalAccount.AccountID Then
                    bAccountCodeChanged = True
                End If
            End If
            If obj.AccountNumber <> m_CopyBankAccount.AccountNumber Or obj.AccountType <> m_CopyBankAccount.AccountType Or _
                obj.CurrentBalance <> m_CopyBankAccount.CurrentBalance Or obj.ReconciledBalance <> m_CopyBankAccount.ReconciledBalance Or _
                obj.RollNumber <> m_CopyBankAccount.RollNumber Or obj.SortCode <> m_CopyBankAccount.SortCode Or _
                bAccountCodeChanged = True Then
                Return True
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Built only once: the contact's stored accounts are loaded and the first is taken; if the
    ''' contact has none, the copy stays a new blank account on the connection string.
    ''' </summary>
    Private Function CopyObject(ByVal BankAcc As cBankAccount)
        Dim oBankAccountList As New cBankAccountList
        If BankAcc Is Nothing = False Then
            If m_CopyBankAccount Is Nothing Then
                m_CopyBankAccount = New cBankAccount(m_connectionString)
                oBankAccountList.Populate(m_connectionString, BankAcc.ContactID)
                If oBankAccountList.Count > 0 Then
                    m_CopyBankAccount = oBankAccountList.Item(0)
                End If
            End If
        End If
    End Function
End Class
