Option Explicit On 

Imports BRAROZO.SME.Financials.BusinessLogic

Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.Financials.Win.Events

Partial Public Class BankAccounts
    Inherits System.Windows.Forms.UserControl

#Region " Variables "

    Private m_connectionstring As String
    Friend m_AppEngine As appEngine

    Private m_Events As New BRAROZO.SME.Financials.Win.Events.Events()
    Private b_ChangesMade As Boolean

    Private m_BObject As Object
    ''' <summary>
    ''' Nothing when there are no accounts. m_iCurrentBankAcc indexes it.
    ''' </summary>
    Private oBankAccs() As cBankAccount

    Private m_iCurrentBankAcc As Integer

    Private SaveModeOverride As Boolean
    Private m_SaveMode As Boolean

    ''' <summary>
    ''' Field initialisers run before Load sets the connection string, so this first object gets
    ''' Nothing. Saves set ConnectionBroker before storing.
    ''' </summary>
    Private oNewBankAccount As New cBankAccount(m_connectionstring)
    Private m_BatchAccounts() As cBankAccount
    Private m_bIsBatchSave As Boolean

    Private m_NominalIDArray As New ArrayList()

    Private m_oFuncs As New Functions.Functions()

    Private m_oForms As finWindowsManager
    Private m_NewBankAcc As Boolean

    ' An 'ArrayList'-based array to store all the bank accounts retrieved from database
    Private m_BankAccList As New cBankAccountList()

    Public Event NominalBalanceUpdated(ByVal dNominalAccountBalance As Double)

#End Region

#Region " Events "

    Public Event EnableProcessesEvent()
    Public Event StopProcessesEvent()


#End Region


#Region "Contructor"

    ''' <summary>
    ''' Public constructor, calls the parental constructor
    ''' and sets up the current control to listen for Events
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call
        ' to setup the bank accounts information stored line
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnAfterSaveContactEvent, AddressOf Me.ProcessContactForSave
        ' These handlers are on shared events, so every instance receives every contact event
        ' until it is disposed.
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnSelectionChangedEvent, AddressOf Me.ContactSelectionChanged

        ' to setup the bank accounts information stored line
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnSendContactIDEvent, AddressOf Me.HaveContactID

        ' to get the nominal ID - just in case - created through non-modal window
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnSendNominalIDEvent, AddressOf Me.HaveNewNominalID

    End Sub

#End Region


#Region "Properties"
    'These four Properties have been added to allow the Ctrl passed in to become cached within the Form
    Public Property WindowsManager() As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    Public Property AppEngine() As BRAROZO.SME.Financials.BusinessLogic.appEngine
        Get
            Return m_AppEngine
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.BusinessLogic.appEngine)
            m_AppEngine = Value
        End Set
    End Property

    Public Property BusinessObject() As Object
        Get
            Return m_BObject
        End Get
        Set(ByVal Value As Object)
            m_BObject = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter clears and refills whichever list is held, including one assigned through the
    ''' setter, and returns only accounts with a nominal code.
    ''' </summary>
    Public Property BankAccountList() As cBankAccountList
        Get
            ' Make sure the bank account list used acquire is clear first
            m_BankAccList.Clear()

            ' Iterates through the array of the retrieved bank accounts and
            ' returns only those accounts that have a nominal code;
            ' doesn't return empty accounts, that are 'lying' in the memory
            ' as Accounts array, and were created automatically when nominal 
            ' account was selected
            Dim i As Integer = 0
            While oBankAccs IsNot Nothing AndAlso i < oBankAccs.Length
                ' Take each element separately
                Dim bankAccount As New cBankAccount(m_connectionstring)
                bankAccount = oBankAccs(i)

                ' Return bank account that has a nominal account associated
                If bankAccount.NominalAccount.AnalysisCode <> "" Then
                    m_BankAccList.Add(bankAccount)
                End If

                i += 1
            End While

            Return m_BankAccList
        End Get

        Set(ByVal Value As cBankAccountList)
            m_BankAccList = Value
        End Set
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' On Load event sets up the connection string and calls the
    ''' PopulateFields Method if the BusinessObject is not Empty
    ''' </summary>
    ''' <param name = "sender"></param>
    ''' <param name = "e"></param>
    ''' <remarks></remarks>
    Private Sub BankAccounts_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Me.NominalCodes.TabStop = True
        ' Places the nominal control after the roll number (2) and before the account type (4)
        ' in the tab order.
        Me.NominalCodes.TabIndex = 3

        If m_AppEngine IsNot Nothing Then
            m_connectionstring = m_AppEngine.ConnectionBroker
        End If

        If Me.m_BObject IsNot Nothing Then
            SetEnabledState(False, False, False)
            PopulateFields()
        End If

    End Sub

    ''' <summary>
    ''' bState unlocks every field, bEditMode only the roll number and type, and bEnterBalances
    ''' only the two balances. For example, (False, True, False) is the saved-account view: only
    ''' the roll number and type stay editable.
    ''' </summary>
    Private Sub SetEnabledState(ByVal bState As Boolean, ByVal bEditMode As Boolean, ByVal bEnterBalances As Boolean)
        Me.NominalCodes.Enabled = bState
        Me.mbCurrentBalance2.Enabled = bState Or bEnterBalances
        Me.mbRecBalance2.Enabled = bState Or bEnterBalances
        Me.txtAccountNumber.Enabled = bState
        Me.txtSortCode1.Enabled = bState
        Me.txtRollNumber.Enabled = bState Or bEditMode
        Me.cmbAccountType.Enabled = bState Or bEditMode
    End Sub

    Public Sub PopulateControl(ByVal obj As Object)
        PopulateFields(obj)
    End Sub
    ''' <summary>
    ''' Method that populates the fields from the corresponding
    ''' cBusinessObject properties
    ''' </summary>
    ''' <remarks></remarks>
    Private Function PopulateFields(Optional ByVal pBObject As Object = Nothing)


        Dim iContactID As Integer
        Dim i As Integer


        If m_AppEngine IsNot Nothing Then
            m_connectionstring = m_AppEngine.ConnectionBroker
            Dim accList As New cBankAccountList()
            Dim oBank As New cBank(m_connectionstring)

            If pBObject IsNot Nothing Then
                m_BObject = pBObject
            End If

            PopulateAccountType()

            If m_BObject IsNot Nothing Then
                iContactID = CInt(m_BObject.ContactID)

                ' A contact without an ID (0) loads no accounts from the database.
                If iContactID <> 0 Then
                    oBank.Accounts.Populate(m_connectionstring, iContactID)
                End If

                accList.Populate(m_connectionstring, iContactID)

                If oBank.Accounts.Count > 0 Then

                    ReDim Preserve oBankAccs(oBank.Accounts.Count - 1)

                    Dim i2 As Integer = 0
                    While i2 < oBank.Accounts.Count
                        oBankAccs(i2) = oBank.Accounts.Item(i2)
                        ' Keeps the nominal as loaded, so ShowBankAccount and
                        ' GetBankBalanceTotal can put it back when NominalAccount is cleared.
                        oBankAccs(i2).OldNominalAccount = oBankAccs(i2).NominalAccount
                        i2 += 1
                    End While

                    SetEnabledState(False, True, False)
                Else
                    ' A contact without accounts shows none, not those of the contact shown before.
                    ClearObjects()
                End If

                If oBankAccs IsNot Nothing Then
                    If oBankAccs.Length > 0 Then

                        m_iCurrentBankAcc = 0
                        m_NewBankAcc = False

                        txtAccountNumber.Text = oBankAccs(m_iCurrentBankAcc).AccountNumber

                        Me.mbCurrentBalance2.Text = CStr(oBankAccs(m_iCurrentBankAcc).CurrentBalance)
                        Me.mbRecBalance2.Text = CStr(oBankAccs(m_iCurrentBankAcc).ReconciledBalance)
                        txtRollNumber.Text = oBankAccs(m_iCurrentBankAcc).RollNumber
                        txtSortCode1.Text = oBankAccs(m_iCurrentBankAcc).SortCode
                        ' The stored type is an index into the list built by
                        ' PopulateAccountType.
                        cmbAccountType.SelectedIndex = oBankAccs(m_iCurrentBankAcc).AccountType

                        If txtAccountNumber.Text <> "" Then
                            SetEnabledState(False, True, False)
                        End If

                        ShowSaveMode(False)

                    Else
                        ClearScreenValues()
                        ShowSaveMode(True)
                    End If
                Else
                    ClearScreenValues()
                    ShowSaveMode(True)
                End If

                Me.NominalCodes.ContactID = iContactID

                Me.NominalCodes.Location = New System.Drawing.Point(128, 80)
                Me.NominalCodes.Name = "NominalCodes"
                Me.NominalCodes.Size = New System.Drawing.Size(144, 48)

                Me.NominalCodes.AppEngine = m_AppEngine
                Me.NominalCodes.ShowOnlyBanks = True
                Me.NominalCodes.AvoidNominalCodeDuplication = True
                ' The list is passed by reference, so the nominal control sees any later
                ' changes to it.
                Me.NominalCodes.ExcludeNominalCodesArray = Me.m_NominalIDArray

                Me.NominalCodes.ucmbNominalCodes.Text = oBankAccs(Me.m_iCurrentBankAcc).NominalAccount.AnalysisCode
                Me.NominalCodes.AnalysisCodeToDisplay = oBankAccs(Me.m_iCurrentBankAcc).NominalAccount.AnalysisCode
                Me.NominalCodes.NominalIDAssociated = oBankAccs(Me.m_iCurrentBankAcc).NominalAccount.AccountID
                Me.NominalCodes.Initialise()

                If oBankAccs IsNot Nothing Then
                    If oBankAccs.Length > 0 Then
                        ShowSaveMode(False)
                    Else
                        ShowSaveMode(True)
                    End If
                Else
                    ShowSaveMode(True)
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Saves the batch of bank accounts
    ''' </summary>
    ''' <remarks></remarks>
    Private Function SaveBatchAccounts(ByVal pContactID As Integer)
        ' Runs once the contact has an ID. It stores every in-memory account that HasData
        ' accepts, and skips empty or Nothing slots. For each account, the opening balance is
        ' posted and the nominal is marked assigned before the bank account is saved.
        Dim i As Integer

        Dim oBankAccCheck As New cBankAccount(m_connectionstring)

        While i < oBankAccs.Length
            ' Every time start with fresh new bank account object
            ' Eset the object so get a new one 
            oNewBankAccount = Nothing

            If oNewBankAccount Is Nothing Then
                oNewBankAccount = New cBankAccount(m_connectionstring)
            End If

            If oBankAccs(i) IsNot Nothing Then
                If HasData(oBankAccs(i)) Then
                    oNewBankAccount = oBankAccs(i)
                    oNewBankAccount.ConnectionBroker = m_connectionstring
                    oNewBankAccount.ContactID = pContactID
                    oNewBankAccount.LastChange = DateTime.Now

                    ' A non-zero balance marks the account as posted. In opening-balances
                    ' mode, ShowBankAccount then no longer unlocks the balance boxes for it.
                    If oNewBankAccount.CurrentBalance <> 0 Then
                        oNewBankAccount.TransactionsPosted = True
                    Else
                        oNewBankAccount.TransactionsPosted = False
                    End If

                    PostOpeningBalanceEntry(oNewBankAccount.CurrentBalance, oNewBankAccount.NominalAccount, oNewBankAccount)
                    ' SetNominalAccountAsAssigned works on oNewBankAccount, so it must be
                    ' pointed at the account being saved before this call.
                    Dim bReturn As Boolean = SetNominalAccountAsAssigned()

                    oNewBankAccount.Save()
                    ' The stored row is found by this nominal from now on, as for the accounts
                    ' PopulateFields loads.
                    oNewBankAccount.OldNominalAccount = oNewBankAccount.NominalAccount

                    m_Events.FireSaveBankAccountEvent(bReturn)

                    Dim bankFuncs As New CommonBankFuncs(m_AppEngine, ParentForm)
                    Dim nomID As Integer
                    If oNewBankAccount IsNot Nothing Then
                        If oNewBankAccount.NominalAccount IsNot Nothing Then
                            nomID = oNewBankAccount.NominalAccount.AccountID
                        End If
                    End If
                    ' nomID stays 0 when the account has no nominal.
                    bankFuncs.SetTransactionsFlag(nomID, False)

                    ' Clear the object to get the new one
                    oNewBankAccount = Nothing
                    oNewBankAccount = New cBankAccount(m_connectionstring)
                    m_Events.FireBankAccountsChangedEvent()
                End If
            End If

            i += 1
        End While

    End Function

    ''' <summary>
    ''' Remove the account from the memory
    ''' </summary>
    ''' <param name="iPlaceHolder"></param>
    ''' <remarks>
    ''' The <paramref name="iPlaceHolder"/> is the index of the array.
    ''' </remarks>
    Private Function RemoveAccountFromMemory(ByVal iPlaceHolder As Integer)
        ' Indexer to walk through the temporary array and the array
        ' which has been truncated
        Dim i, j As Integer
        Dim oBankAcc As New cBankAccount(m_connectionstring)
        Dim oRemainingAccs() As cBankAccount

        ' Temporary array of bank accounts which will hold all the bank
        ' accounts from the cBank object except the one to be truncated
        ReDim Preserve oRemainingAccs(oBankAccs.Length - 2)

        For Each b As cBankAccount In Me.oBankAccs
            If b IsNot Me.oBankAccs(iPlaceHolder) Then
                If i < oRemainingAccs.Length Then
                    oRemainingAccs(i) = b
                    i += 1
                End If
            End If
        Next

        ReDim oBankAccs(oRemainingAccs.Length - 1)
        oBankAccs = oRemainingAccs

        ' A single remaining slot that holds Nothing counts as no accounts at all.
        If oRemainingAccs.Length = 1 Then
            If oRemainingAccs(0) Is Nothing Then
                oRemainingAccs = Nothing
                oBankAccs = Nothing
            Else
                ReDim oBankAccs(oRemainingAccs.Length - 1)
                oBankAccs = oRemainingAccs
            End If
        End If

        ' fire the event to update the GUI
        m_Events.FireUpdateBankBalance(GetBankBalance())

        If oBankAccs IsNot Nothing Then
            If oBankAccs.Length > 0 Then
                If iPlaceHolder <> 0 Then
                    m_iCurrentBankAcc = iPlaceHolder - 1
                End If
            ElseIf oBankAccs.Length = 0 Then
                oBankAccs = Nothing
            End If
        End If

        ShowBankAccount()
    End Function

    ''' <summary>
    ''' Public method, saves the current bank account when in save mode,
    ''' otherwise deletes it
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SaveBankAccount() As Boolean

        Dim bFormInvalid As Boolean
        Dim bIsCompleteStepOK As Boolean

        Dim oBankAcc As New cBankAccount(m_connectionstring)

        Me.CausesValidation = True

        If m_SaveMode Then
            bIsCompleteStepOK = CheckStepIsComplete()
            bFormInvalid = Not bIsCompleteStepOK

            If Not bFormInvalid Then
                If m_BObject IsNot Nothing Then
                    If m_BObject.ContactID <> 0 Then

                        If oBankAccs(m_iCurrentBankAcc) IsNot Nothing Then
                            oNewBankAccount = oBankAccs(m_iCurrentBankAcc)
                            oNewBankAccount.ConnectionBroker = m_connectionstring

                            oNewBankAccount.ContactID = CInt(m_BObject.ContactID)
                            oNewBankAccount.LastChange = DateTime.Now

                            If oNewBankAccount.CurrentBalance <> 0 Then
                                oNewBankAccount.TransactionsPosted = True
                            Else
                                oNewBankAccount.TransactionsPosted = False
                            End If

                            PostOpeningBalanceEntry(oNewBankAccount.CurrentBalance, oNewBankAccount.NominalAccount, oNewBankAccount)
                            ' Must follow the assignment to oNewBankAccount above. It marks
                            ' that account's nominal as assigned and saves the nominal before
                            ' the bank account itself is saved.
                            SetNominalAccountAsAssigned()

                            ' An account that was deleted before is restored rather than
                            ' inserted again.
                            If oNewBankAccount.WasPreviouslyDeleted Then
                                oNewBankAccount.Undelete()
                            Else
                                oNewBankAccount.Save()
                            End If
                            oNewBankAccount.OldNominalAccount = oNewBankAccount.NominalAccount

                            ' A fresh scratch object is used so later edits in the text boxes
                            ' are not written into the account just saved.
                            oNewBankAccount = Nothing
                            oNewBankAccount = New cBankAccount(m_connectionstring)

                            ' fire the event to update the GUI
                            m_Events.FireUpdateBankBalance(GetBankBalance())

                            m_Events.FireBankAccountsChangedEvent()

                            SetEnabledState(False, True, False)
                        End If
                    Else
                        ' Set the flag that this a batch save
                        m_bIsBatchSave = True

                        ' fire the event to update the GUI
                        m_Events.FireUpdateBankBalance(GetBankBalance())

                        ' Set the compo state to non-editable only if we have something to save
                        If HasData(oBankAccs(m_iCurrentBankAcc)) Then
                            SetEnabledState(False, True, False)
                        End If
                    End If

                End If
            End If
        End If

        If Not m_SaveMode Then
            Dim oBankAccTemp As New cBankAccount(m_connectionstring)

            oBankAccTemp = oBankAccs(m_iCurrentBankAcc)

            ' Only accounts with an account number ask for confirmation; a blank account is
            ' removed without a prompt.
            If String.Compare(oBankAccTemp.AccountNumber, "") <> 0 Then
                If MsgBox("Are you sure you want to delete the bank account?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Delete Bank Account") = MsgBoxResult.No Then
                    Return False
                End If
            End If

            ' In batch mode the account was never stored, so it is only dropped from memory.
            If m_bIsBatchSave Then
                RemoveAccountFromMemory(m_iCurrentBankAcc)

            Else
                ' Deleting from the database also releases the nominal, so it can be linked to
                ' another bank account.
                oBankAccTemp.Delete()

                If oBankAccTemp.NominalAccount IsNot Nothing Then
                    With oBankAccTemp.NominalAccount
                        .Assigned = False
                        .Save()
                    End With
                End If

                RemoveAccountFromMemory(m_iCurrentBankAcc)

                ' fire the event to update the GUI
                m_Events.FireUpdateBankBalance(GetBankBalance())
            End If

            SetEnabledState(True, True, True)
        End If

        If bFormInvalid = False Then
            ShowSaveMode(False)
            m_NewBankAcc = False
        End If

        Return Not bFormInvalid

    End Function

    ''' <summary>
    ''' Posts an opening balance as a two-line journal: the bank's nominal gets minus the
    ''' entered balance and the contras suspense account gets plus it, so the two lines always
    ''' sum to zero. For example, an entered balance of 500 posts -500 to the bank nominal and
    ''' +500 to suspense.
    ''' </summary>
    Private Sub PostOpeningBalanceEntry(ByVal dblBalance As Double, ByVal OpenAcc As BRAROZO.SME.Codes.cNominalAccount, ByVal newBankAccount As cBankAccount)

        ' bank account
        Dim oJournalList As New BRAROZO.SME.Ledger.cJournalList
        Dim BankLedgerRef As Integer
        ' Read once, so both journal lines carry the same "B"-prefixed batch reference.
        Dim sBatchNumber As Object = AppEngine.LookupCodes.Counters.BankCount
        If newBankAccount IsNot Nothing Then
            If newBankAccount.NominalAccount IsNot Nothing Then
                BankLedgerRef = newBankAccount.NominalAccount.AccountID
            End If
        End If
        Dim oNomBalance As New BRAROZO.SME.Codes.cNominalAccountBalance(m_connectionstring, BankLedgerRef)
        Dim dBank As Double
        If newBankAccount IsNot Nothing Then
            If newBankAccount.NominalAccount IsNot Nothing Then
                dBank = -1.0 * oNomBalance.NomBalance
            End If
        End If
        ' Instance of cJournalItem object
        If dblBalance <> 0 And dblBalance <> dBank Then
            Dim oJournalItem As New BRAROZO.SME.Ledger.cJournalItem(Me.AppEngine.ConnectionBroker)

            With oJournalItem
                .NominalAccount = OpenAcc

                ' When posting to the banks set the base amount as -1 the 
                ' user entered balance. So contras suspense is credited when
                ' a balance is entered.
                ' when a balance is reduced as negaitive amount is entered
                ' a credit is done to the bank account.
                .BaseAmount = (-1.0) * dblBalance
                .TransDate = AppEngine.RunDate
                .BatchRef = "B" & sBatchNumber
                .UserReference = "Opening Balance"
                .LedgerRef = "BANK"
                .TransactionType = 19
                .VATCode.Code = 9
                .ConversionRate = 1
                .CurrencyCode = AppEngine.GetCurrencyCode("GBP")
                .TransactionNumber = AppEngine.LookupCodes.Counters.BankCount

                ' Add this journalItem to the list of items to be posted
                oJournalList.Add(oJournalItem)
            End With

            Dim oSuspenseItem As New BRAROZO.SME.Ledger.cJournalItem(Me.AppEngine.ConnectionBroker)

            With oSuspenseItem
                .NominalAccount = AppEngine.ControlAccounts.ContrasSuspenseAccount
                .BaseAmount = dblBalance
                .TransDate = AppEngine.RunDate
                .BatchRef = "B" & sBatchNumber
                .UserReference = "Opening Balance"
                .LedgerRef = "BANK"
                .TransactionType = 19
                .VATCode.Code = 9
                .ConversionRate = 1
                .CurrencyCode = AppEngine.GetCurrencyCode("GBP")
                .TransactionNumber = AppEngine.LookupCodes.Counters.BankCount

                oJournalList.Add(oSuspenseItem)

            End With

            ' Post a bank booking associated with this bank account.
            If AppEngine.PostJournalEntries(oJournalList, False) = 1 Then
                MessageBox.Show("An Opening Balance cannot be posted to a closed period." & vbCrLf & _
                                "Please change the Transaction Date.", _
                                "Closed Period", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                AppEngine.LookupCodes.Counters.BankCount = AppEngine.LookupCodes.Counters.BankCount + 1

                ' Save the new counter number.
                AppEngine.LookupCodes.Counters.Save()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Displays the current bankaccount record in the array to the
    ''' user
    ''' </summary>
    ''' <remarks></remarks>
    Private Function ShowBankAccount()
        If oBankAccs IsNot Nothing Then
            If oBankAccs.Length > 0 Then
                If oBankAccs(m_iCurrentBankAcc) IsNot Nothing Then
                    m_NewBankAcc = False
                    SetEnabledState(False, True, False)

                    txtAccountNumber.Text = oBankAccs(m_iCurrentBankAcc).AccountNumber
                    Me.mbCurrentBalance2.Text = CStr(oBankAccs(m_iCurrentBankAcc).CurrentBalance)
                    'If an opening balance has been entered the nominal account has not been saved in the database.
                    If oBankAccs(m_iCurrentBankAcc).NominalAccount Is Nothing Then
                        If oBankAccs(m_iCurrentBankAcc).OldNominalAccount IsNot Nothing Then
                            oBankAccs(m_iCurrentBankAcc).NominalAccount = oBankAccs(m_iCurrentBankAcc).OldNominalAccount
                        End If
                    End If
                    NominalCodes.Populate(oBankAccs(m_iCurrentBankAcc).NominalAccount.AnalysisCode, oBankAccs(m_iCurrentBankAcc).NominalAccount.AccountID)
                    Me.mbRecBalance2.Text = CStr(oBankAccs(m_iCurrentBankAcc).ReconciledBalance)
                    txtRollNumber.Text = oBankAccs(m_iCurrentBankAcc).RollNumber
                    txtSortCode1.Text = oBankAccs(m_iCurrentBankAcc).SortCode
                    cmbAccountType.SelectedIndex = oBankAccs(m_iCurrentBankAcc).AccountType

                    'If we are in opening balances mode we want users to be able to change the boxes that affect
                    'the amount e.g posting transactions through modals as well as the opening balance. 
                    If m_AppEngine.OpeningBalancesMode And Not oBankAccs(m_iCurrentBankAcc).TransactionsPosted Then
                        SetEnabledState(False, True, True)
                    Else
                        If txtAccountNumber.Text <> "" Then
                            SetEnabledState(False, True, False)
                        Else
                            SetEnabledState(False, False, False)
                        End If
                    End If

                End If
            Else
                SetEnabledState(True, True, True)
                ClearScreenValues()
            End If
        Else
            SetEnabledState(True, True, True)
            ClearScreenValues()
        End If


    End Function

    Public Function ShowSaveMode(ByVal b_Save As Boolean)

        ' The override wins over the requested mode. Both cases of m_SaveMode = False mean the
        ' Save/Delete button deletes.
        If SaveModeOverride = False Then
            If b_Save = False Then
                Me.btnSaveDelete.Text = "Delete"
                Me.btnNew.Text = "New"
                m_SaveMode = False
            Else
                Me.btnSaveDelete.Text = "Save"
                Me.btnNew.Text = "Cancel"
                m_SaveMode = True
            End If
        Else
            Me.btnSaveDelete.Text = "Delete"
            Me.btnNew.Text = "New"
            m_SaveMode = False
        End If

    End Function


    ''' <summary>
    ''' If the user is adding new account create a new bankaccount object and 
    ''' add in the next empty slot, make sure we have enough slots in the
    ''' array first
    ''' </summary>
    ''' <remarks></remarks>
    Private Function AddNewBankAccount()

        Dim oBankAcc As New cBankAccount(m_connectionstring)
        Dim iArraySize As Integer = If(oBankAccs Is Nothing, 0, Me.oBankAccs.Length)

        If oBankAccs Is Nothing Then
            ReDim Preserve oBankAccs(0)
        Else
            ReDim Preserve oBankAccs(oBankAccs.Length)
        End If

        m_iCurrentBankAcc = iArraySize
        oBankAccs(m_iCurrentBankAcc) = oBankAcc

        ' The slot is added and made current first, because ClearScreenValues raises the
        ' TextChanged handlers, and those write the cleared values into the current account.
        ClearScreenValues()
        m_NewBankAcc = True

        SetEnabledState(True, True, True)

    End Function

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click

        ' If the button has legend 'New' then
        If String.Compare(btnNew.Text, "New", False) = 0 Then

            ShowSaveMode(True)

            ' Show that the user may change this bank nominal - active status
            If Me.NominalCodes IsNot Nothing Then
                Me.NominalCodes.ExcludeNominalCode(Me.NominalCodes.ucmbNominalCodes.Text, False)
            End If

            btnBack.Enabled = False
            btnForward.Enabled = False

            AddNewBankAccount()

        Else ' get the old data, 
            ' Cancel: when New appended the current slot, shrinks the array to end just before it,
            ' which drops that account. Back then shows the one before. For example, with three
            ' accounts, New adds index 3; Cancel keeps indices 0 to 2, and Back moves to index
            ' 2. An account that was there before the edit stays, and so do the ones after it.
            If m_NewBankAcc Then
                ReDim Preserve oBankAccs(m_iCurrentBankAcc - 1)

                btnBack_Click(Nothing, Nothing)
            End If

            ShowSaveMode(False)
            btnBack.Enabled = True
            btnNew.Enabled = True
            btnForward.Enabled = True
        End If


    End Sub


    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click

        ' While this is set, ShowSaveMode keeps the buttons in Delete/New mode.
        ' ShowBankAccount assigns to the text boxes, and their TextChanged handlers call
        ' ShowSaveMode(True), so without the override, browsing alone would switch the buttons
        ' to Save/Cancel.
        SaveModeOverride = True

        If m_iCurrentBankAcc > 0 Then
            m_iCurrentBankAcc = m_iCurrentBankAcc - 1

            ShowBankAccount()

        End If

        SaveModeOverride = False

    End Sub

    Private Sub btnForward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnForward.Click

        SaveModeOverride = True


        If oBankAccs IsNot Nothing Then

            ' Stops at the last account; there is no wrap-around.
            If m_iCurrentBankAcc < (oBankAccs.Length - 1) Then
                m_iCurrentBankAcc = m_iCurrentBankAcc + 1

                ShowBankAccount()

            End If
        End If
        SaveModeOverride = False
    End Sub
    ' 10.01.2010 Agreed that the code below seems to be wrong!!!!!!!!!!!!!!!!!!!!
    Private Sub SetupNominalAccount(ByVal nominalAccount As BRAROZO.SME.Codes.cNominalAccount) Handles NominalCodes.SetupNominalAccount


        If oBankAccs IsNot Nothing Then
            If Me.oBankAccs(m_iCurrentBankAcc).NominalAccount Is Nothing Then
                Me.oBankAccs(m_iCurrentBankAcc).NominalAccount = New BRAROZO.SME.Codes.cNominalAccount(m_connectionstring)
            End If

            ' 10.01.2010 Need to keep in mind, that a new bank account object has to be created first
            ' and only after that we can set the nominal account for it!!! The code below is wrong!
            Me.oBankAccs(m_iCurrentBankAcc).NominalAccount = nominalAccount
        End If

    End Sub

    Private Sub btnSaveDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveDelete.Click

        Dim bDisableCRUD As Boolean
        'Checks if anything has been posted against the nominal codes.
        Dim commonFunctions As New CommonContactFuncs(m_AppEngine, ParentForm)
        Dim bSaveSuccesful As Boolean = True
        Dim oBankAcc As New cBankAccount(m_connectionstring)
        oBankAcc = oBankAccs(m_iCurrentBankAcc)

        Dim nominalID As Integer
        'If nominalCodes is nothing then the underlying account has been retrieved by the modal.
        If Me.NominalCodes IsNot Nothing Then
            If Me.NominalCodes.ucmbNominalCodes IsNot Nothing Then
                nominalID = CInt(Me.NominalCodes.ucmbNominalCodes.Value)
                If m_SaveMode Then
                    m_Events.FireSaveBankAccountEvent(False)
                End If
            End If
        End If


        ' The check runs in both modes.
        bDisableCRUD = Not commonFunctions.AllowDelete(nominalID, oBankAcc)
        commonFunctions.Dispose()
        commonFunctions = Nothing

        ' Activity on the nominal only blocks deletes; saving always goes ahead.
        If m_SaveMode = True Then
            bDisableCRUD = False
        End If

        If bDisableCRUD = False Then
            If Not Me.NominalCodes Is Nothing Then
                If m_SaveMode = True Then
                    ' In save mode, the chosen code is excluded from the nominal list of other
                    ' bank accounts; after a delete it is offered again. The rebuild selects the
                    ' code again, and its balance handler would put the nominal's balance over
                    ' the one typed.
                    Dim sBalance As String = Me.mbCurrentBalance2.Text
                    Me.NominalCodes.ExcludeNominalCode(Me.NominalCodes.ucmbNominalCodes.Text, True)
                    Me.mbCurrentBalance2.Text = sBalance
                Else
                    ' The rebuild selects the code again, and its change handler would switch the
                    ' delete to save mode.
                    SaveModeOverride = True
                    Me.NominalCodes.IncludeNominalCode(Me.NominalCodes.ucmbNominalCodes.Text)
                    SaveModeOverride = False
                End If
            End If

            bSaveSuccesful = SaveBankAccount()
        Else
            MsgBox("Cannot delete bank accounts with activity.", MsgBoxStyle.Exclamation, "Bank Account with Activity")
        End If

        ' Also true when a delete was refused, so navigation is re-enabled in that case too.
        If bSaveSuccesful Then
            btnBack.Enabled = True
            btnNew.Enabled = True
            btnForward.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Only the last character is checked, which covers typing one digit at a time. Removing it
    ''' sets Text again, so this handler runs once more with the shortened text. An empty box
    ''' stores nothing on the account.
    ''' </summary>
    Private Sub txtAccountNumber_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAccountNumber.TextChanged
        Dim iLen As Integer
        Dim sLastChar As String

        iLen = txtAccountNumber.Text.Length

        If Not iLen = 0 Then
            sLastChar = txtAccountNumber.Text.Substring(iLen - 1)
        End If

        If Not iLen = 0 Then
            If Not IsNumeric(sLastChar) Then
                txtAccountNumber.Text = txtAccountNumber.Text.Substring(0, iLen - 1)
                AccountNumberError.SetError(txtAccountNumber, "The account number must be numeric")
                txtAccountNumber.SelectionStart = txtAccountNumber.Text.Length
            Else
                Dim oBlankAccount As New cBankAccount(m_connectionstring)
                AccountNumberError.SetError(txtAccountNumber, "")
                b_ChangesMade = True
                ShowSaveMode(True)

                ' Edits made before any account exists go into a single blank account created
                ' on demand. The same pattern is used in the other change handlers.
                If oBankAccs Is Nothing Then
                    ReDim Preserve Me.oBankAccs(0)
                    oBankAccs(0) = oBlankAccount
                End If
                ' Each edit is written both to the scratch account and to the current element
                ' of the array.
                oNewBankAccount.AccountNumber = txtAccountNumber.Text
                Me.oBankAccs(m_iCurrentBankAcc).AccountNumber = txtAccountNumber.Text
            End If
        End If
    End Sub

    Private Sub txtRollNumber_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRollNumber.TextChanged
        Dim oBlankAccount As New cBankAccount(m_connectionstring)

        b_ChangesMade = True
        ShowSaveMode(True)

        If oBankAccs Is Nothing Then
            ReDim Preserve Me.oBankAccs(0)
            oBankAccs(0) = oBlankAccount
        End If
        oNewBankAccount.RollNumber = txtRollNumber.Text
        Me.oBankAccs(m_iCurrentBankAcc).RollNumber = txtRollNumber.Text
    End Sub

    Private Sub txtSortCode1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSortCode1.TextChanged
        Dim oBlankAccount As New cBankAccount(m_connectionstring)

        b_ChangesMade = True
        ShowSaveMode(True)

        If oBankAccs Is Nothing Then
            ReDim Preserve Me.oBankAccs(0)
            oBankAccs(0) = oBlankAccount
        End If
        oNewBankAccount.SortCode = txtSortCode1.Text

        Me.oBankAccs(m_iCurrentBankAcc).SortCode = txtSortCode1.Text
    End Sub

    Protected Sub NominalValueChanged(ByVal nominalCode As String) Handles NominalCodes.NominalCodeChanged

        If nominalCode <> "" Then
            Me.NominalCodesWarning.Visible = False
        End If

        Me.ShowSaveMode(True)
    End Sub

    Protected Sub NominalBalanceSent(ByVal dNominalAccountBalance As Double) Handles NominalCodes.NominalAccountBalance

        Me.mbCurrentBalance2.Text = CStr(dNominalAccountBalance)
        dNominalAccountBalance = 0

        'Use the total of the nominal balances, since the GetBankBalance method uses the balance retrieved from the DB and it has not been refreshed.
        dNominalAccountBalance = Me.GetBankBalanceTotal()
        'We want to be able to assign an opening balance to the account on the underlying cbankAcc object
        'but we dont want them to be able to add more once a transaction has been posted against the account
        'within the modals. If they change the account on the safebuttons screen and then go back the boxes are 
        'disabled. If they remove the balance the boxes are disabled.
        If m_AppEngine.OpeningBalancesMode And Me.oBankAccs(m_iCurrentBankAcc).TransactionsPosted = False And Me.oBankAccs(m_iCurrentBankAcc).CurrentBalance = 0 Or (Me.oBankAccs(m_iCurrentBankAcc).IsNew) _
             And oBankAccs(m_iCurrentBankAcc).CurrentBalance = 0 Then
            Me.mbCurrentBalance2.Enabled = True
            Me.mbRecBalance2.Enabled = True
        Else
            Me.mbCurrentBalance2.Enabled = False
            Me.mbRecBalance2.Enabled = False
        End If

        RaiseEvent NominalBalanceUpdated(dNominalAccountBalance)
    End Sub

    ''' <summary>
    ''' Sums the negated nominal balance of every account, and returns 0 when there are no
    ''' accounts. For example, nominal balances of -300 and -200 give 500. A missing nominal is
    ''' first restored from OldNominalAccount.
    ''' </summary>
    Public Function GetBankBalanceTotal() As Double

        If Me.oBankAccs IsNot Nothing Then

            Dim i As Integer = 0
            Dim nomBalance As Double
            While i < Me.oBankAccs.Length
                If Me.oBankAccs(i).NominalAccount Is Nothing Then
                    If Me.oBankAccs(i).OldNominalAccount IsNot Nothing Then
                        Me.oBankAccs(i).NominalAccount = Me.oBankAccs(i).OldNominalAccount
                    End If
                End If
                If Me.oBankAccs(i).NominalAccount IsNot Nothing Then
                    Dim oNomBalance As New BRAROZO.SME.Codes.cNominalAccountBalance(m_connectionstring, Me.oBankAccs(i).NominalAccount.AccountID)
                    nomBalance += -1.0 * oNomBalance.NomBalance
                End If
                i += 1
            End While
            Return nomBalance
        End If

    End Function

    Protected Sub HaveNewNominalID(ByVal pNewNominalAccountID As Integer)
        Dim oBlankAccount As New cBankAccount(m_connectionstring)

        If Me.ParentForm IsNot Nothing Then
            ' The nominal-ID event is shared by all windows, so only the control on the active
            ' window takes it, and only the ID its own nominal list chose: a window opening over
            ' it sends its list's ID while this one is still the active window.
            If (m_oFuncs.checkIfActive _
                    (Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) = True) AndAlso pNewNominalAccountID = Me.NominalCodes.NominalAccountID Then

                b_ChangesMade = True

                If oBankAccs Is Nothing Then
                    ReDim Preserve Me.oBankAccs(0)
                    oBankAccs(0) = oBlankAccount
                End If

                If m_AppEngine IsNot Nothing Then
                    Me.oBankAccs(Me.m_iCurrentBankAcc).NominalAccount = m_AppEngine.GetNominalAccount(pNewNominalAccountID)
                    Me.oNewBankAccount.NominalAccount = m_AppEngine.GetNominalAccount(pNewNominalAccountID)

                    If Me.oBankAccs(Me.m_iCurrentBankAcc).NominalAccount IsNot Nothing Then
                        ' The analysis code is taken from the nominal control, and the ID from
                        ' the event.
                        Me.oBankAccs(Me.m_iCurrentBankAcc).NominalAccount.AnalysisCode = Me.NominalCodes.NominalCode
                        Me.oBankAccs(Me.m_iCurrentBankAcc).NominalAccount.AccountID = pNewNominalAccountID
                    End If

                    If Me.oNewBankAccount.NominalAccount IsNot Nothing Then
                        Me.oNewBankAccount.NominalAccount.AnalysisCode = Me.NominalCodes.NominalCode
                        Me.oNewBankAccount.NominalAccount.AccountID = pNewNominalAccountID
                    End If
                End If
            End If
        End If
    End Sub

    Protected Sub ContactSelectionChanged(ByVal oContact As Object)
        PopulateFields(oContact)
    End Sub

    Protected Sub HaveContactID(ByVal pContactID As Integer)
        ' Only pending batch accounts are stored when a contact ID arrives, and only once: after
        ' that they are stored accounts of this contact.
        If m_bIsBatchSave Then
            SaveBatchAccounts(pContactID)
            m_bIsBatchSave = False
        End If

    End Sub

    Protected Sub ProcessContactForSave(ByVal oContact As Object)
        DoSave()
    End Sub

    Private Function DoSave()

        ' Runs only with unsaved edits. A failed save keeps the form open.
        If m_SaveMode = True Then
            If SaveBankAccount() = False Then
                StopProcesses()
            Else
                EnableProcesses()
            End If
        End If

    End Function

    ''' <summary>
    ''' The handlers are on shared events, which hold a reference to this control. Removing them
    ''' stops a disposed control from reacting to contact events.
    ''' </summary>
    Private Sub BankAccounts_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnAfterSaveContactEvent, AddressOf Me.ProcessContactForSave
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSelectionChangedEvent, AddressOf Me.ContactSelectionChanged

        ' to setup the bank accounts information stored line
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSendContactIDEvent, AddressOf Me.HaveContactID

        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSendNominalIDEvent, AddressOf Me.HaveNewNominalID

    End Sub

    Public Sub ClearObjects()

        oBankAccs = Nothing
        m_iCurrentBankAcc = 0
        m_NewBankAcc = False
    End Sub


    ''' <summary>
    ''' Setting these texts raises the change handlers, which write the blank values into the
    ''' current account and switch to save mode.
    ''' </summary>
    Public Function ClearScreenValues()
        Me.txtAccountNumber.Text = ""
        Me.mbCurrentBalance2.Text = "0.00"
        Me.NominalCodes.ucmbNominalCodes.Text = ""
        Me.NominalCodes.txtDescription.Text = ""
        Me.mbRecBalance2.Text = "0.00"
        Me.txtRollNumber.Text = ""
        Me.txtSortCode1.Text = ""
        Me.PopulateAccountType()
    End Function

    Private Function PopulateAccountType()

        If Me.cmbAccountType.Items.Count > 0 Then
            Me.cmbAccountType.Items.Clear()
        End If

        ' The order of the entries must not change. AccountType is saved and restored as the
        ' position in this list: 0 Current, 1 Savings, 2 Deposit, 3 Credit Card.
        Me.cmbAccountType.Items.Add("Current")
        Me.cmbAccountType.Items.Add("Savings")
        Me.cmbAccountType.Items.Add("Deposit")
        Me.cmbAccountType.Items.Add("Credit Card")

        Me.cmbAccountType.SelectedIndex = 0

    End Function

    Private Sub cmbAccountType_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAccountType.SelectedValueChanged
        Dim oBlankAccount As New cBankAccount(m_connectionstring)

        b_ChangesMade = True
        ShowSaveMode(True)

        If oBankAccs Is Nothing Then
            ReDim Preserve Me.oBankAccs(0)
            oBankAccs(0) = oBlankAccount
        End If

        ' The selected index is stored directly as the account type.
        oNewBankAccount.AccountType = cmbAccountType.SelectedIndex
        Me.oBankAccs(m_iCurrentBankAcc).AccountType = cmbAccountType.SelectedIndex
    End Sub
    ''' <summary>
    ''' Get's the bank balance by adding up all the balances for all the records
    ''' with a value of the CurrentBalance HELD IN memory.  This is called by the modals
    ''' in order to caluclate a contacts balance with the 'un saved' data accounted for
    ''' but NOT THE account transaction balance, as that is derived from thr system account.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Added new logic to allow this method to be used in both the main UI and
    ''' suspended and non-suspended modals (30.01.07) </remarks>
    Private Function GetBankBalance() As Double
        Dim oBankAccountDb As New cBankAccountList
        Dim iContactID As Integer
        Dim oBankAcc As cBankAccount
        Dim i As Integer

        Dim retVal As Double
        'Using for both the main section account AND the modals the ways in which
        ' we can get the bank account balance need to be different.
        If Me.m_BObject IsNot Nothing Then
            'Need to check whether we have a contactID coming from the contact control from the Main screen
            iContactID = CInt(Me.m_BObject.ContactID)
        End If

        ' If we have a contactID and we are NOT in the process of batch save pop the bank account 
        ' from the database and add all the amounts
        If iContactID <> 0 Then
            oBankAccountDb.Populate(m_connectionstring, iContactID)
            For Each oBankAcc In oBankAccountDb
                retVal += oBankAcc.CurrentBalance
            Next
        Else
            'We are in batch save mode
            If iContactID = 0 Or Me.m_bIsBatchSave Then
                'Now we are working with the oBankAccs object that holds all the un saved information
                If Me.m_bIsBatchSave Then
                    If Me.oBankAccs IsNot Nothing Then
                        Do While i < Me.oBankAccs.Length
                            oBankAcc = Me.oBankAccs(i)
                            If oBankAcc IsNot Nothing Then
                                retVal += oBankAcc.CurrentBalance
                            End If
                            i += 1
                        Loop
                    End If
                End If


            End If
        End If


        Return retVal
    End Function

    Private Sub mbRecBalance2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles mbRecBalance2.Enter
        mbRecBalance2.SelectAll()
    End Sub

    Private Sub mbCurrentBalance2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles mbCurrentBalance2.Enter
        mbCurrentBalance2.SelectAll()
    End Sub

    Private Sub txtRollNumber_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtRollNumber.Validating
        ' The event is not cancelled here; ValidateRollNumber moves focus back to the box
        ' instead.
        ValidateRollNumber(txtRollNumber.Text)
    End Sub

    ''' <summary>
    ''' An empty roll number is accepted. A failure sets DoNotCloseCurrentForm, so the hosting
    ''' form stays open, and success clears it again.
    ''' </summary>
    Private Function ValidateRollNumber(ByVal sRollNumber As String) As Boolean
        If sRollNumber <> "" Then
            If Me.m_oFuncs.ValidateExpression(sRollNumber, ExpressionToValidate.rollNumber) = False Then
                Me.txtRollNumber.Focus()
                Me.txtRollNumber.SelectAll()
                MsgBox("The roll number you entered is in an invalid format.", MsgBoxStyle.Information, "Invalid Format")
                StopProcesses()
                Return False
            Else
                EnableProcesses()
                Return True
            End If
        Else
            EnableProcesses()
            Return True
        End If
    End Function

    ''' <summary>
    ''' Checks is the step in the wizzard is fully completed 
    ''' </summary>
    ''' <returns>boolean value indiating if the step is completed</returns>
    ''' <remarks></remarks>
    Public Function CheckStepIsComplete() As Boolean
        Dim bNominalCodeFound As Boolean
        Dim bReturn As Boolean


        ' Clears any earlier stop before the checks run again.
        RaiseEvent EnableProcessesEvent()

        Me.CausesValidation = False

        If txtAccountNumber.Text = "" Then
            MsgBox("You must enter an account number to associate with this bank account.", _
                    MsgBoxStyle.Information, "Enter an Account Number")
            AccountNumberError.SetError(txtAccountNumber, "You must enter an account number")
            Return False
        End If

        If Not ValidateRollNumber(txtRollNumber.Text) Then
            Return False
        End If

        If Not txtAccountNumber.Text = "" Or _
                Not txtSortCode1.Text = "" Or _
                Not txtRollNumber.Text = "" Or _
                Not Me.mbCurrentBalance2.Text = "" And Not mbCurrentBalance2.Text = "0.0" And Not mbCurrentBalance2.Text = "0.00" Or _
                Not Me.mbRecBalance2.Text = "" And Not mbRecBalance2.Text = "0.0" And Not mbRecBalance2.Text = "0.00" Then

            If Me.NominalCodes.ucmbNominalCodes.Text = "" Then
                MsgBox("You must enter a nominal code to associate with this bank account.", _
                        MsgBoxStyle.Information, "Enter a Nominal Code")
                Me.NominalCodesWarning.Visible = True
                Me.NominalCodes.Focus()
                Return False
            ElseIf Me.NominalCodes.ucmbNominalCodes.Text.Length > 8 Then
                MsgBox("Nominal code must be 8 characters or less.", _
                        MsgBoxStyle.Information, "Enter a Valid Nominal Code")
                Me.NominalCodesWarning.Visible = True
                Me.NominalCodes.Focus()
                Return False
            ElseIf Me.NominalCodes.txtDescription.Text = "" Then
                MessageBox.Show("An Account Description has not been entered.", _
                                "Nominal Description Required", MessageBoxButtons.OK, _
                                MessageBoxIcon.Warning)
                Me.NominalCodes.txtDescription.Focus()
                Return False
            Else
                ' Only new accounts have their nominal checked or created; an existing account
                ' keeps the nominal it has.
                If Me.oBankAccs(m_iCurrentBankAcc).IsNew Then ' Check if the bank account is new
                    Dim oNominalList As New BRAROZO.SME.Codes.cNominalList
                    Dim oNominalAccount As New BRAROZO.SME.Codes.cNominalAccount(m_connectionstring)

                    ' Populate Nominal List
                    oNominalList.Populate(m_connectionstring, Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.Debtors), _
                            Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.DebSundryDebtors), True)

                    For Each oNominalAccount In oNominalList
                        ' Check to see if this is in the list

                        If Not bNominalCodeFound Then
                            ' Codes are matched after trimming and with case-sensitive
                            ' equality. A matching nominal that is already assigned to another
                            ' account is refused.
                            If oNominalAccount.AnalysisCode.Trim = Me.NominalCodes.ucmbNominalCodes.Text.Trim Then
                                If oNominalAccount.Assigned = True Then
                                    MessageBox.Show("This Nominal Account is already in use." & vbCrLf & _
                                                   "Please enter another Nominal Account.", _
                                                   "Nominal Account In Use", MessageBoxButtons.OK, _
                                                   MessageBoxIcon.Warning)
                                    Return False
                                Else
                                    bNominalCodeFound = True
                                    bReturn = True
                                    RaiseEvent EnableProcessesEvent()

                                End If
                            End If
                        End If
                    Next

                    ' An unknown code creates a new nominal in group C, sub-group F (bank and cash)
                    ' of the chart. It is saved and then linked to the current account.
                    If Not bNominalCodeFound Then
                        If Me.NominalCodes.txtDescription.Text.Trim.Length > 0 Then

                            Dim oAccount As New BRAROZO.SME.Codes.cNominalAccount(m_connectionstring)
                            oAccount.AnalysisCode = Me.NominalCodes.ucmbNominalCodes.Text.Trim
                            oAccount.Description = Me.NominalCodes.txtDescription.Text.Trim

                            oAccount.Group = Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.Debtors)
                            oAccount.SubGroup = Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.DebSundryDebtors)
                            oAccount.VATCode = Me.m_oFuncs.GetDefaultVATCode(oAccount.Group, oAccount.SubGroup)
                            oAccount.IsNew = True

                            If Me.checkForDuplicates(oAccount) Then
                                MessageBox.Show("This is a duplicate Nominal Account Code." & vbCrLf & _
                                               "Please enter another code.", _
                                               "Duplicate Nominal Account", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                                bReturn = False
                            Else
                                oAccount.AccountID = oAccount.Save()
                                Me.oBankAccs(m_iCurrentBankAcc).NominalAccount = oAccount

                                RaiseEvent EnableProcessesEvent()

                                'AppEngine Causes an infinite loop when save is clicked

                                Me.m_AppEngine.LookupCodes.NominalCodes.Clear()

                                'Refresh is not implemented for nominal codes.
                                Me.m_AppEngine.LookupCodes.NominalCodes.Populate(m_connectionstring, False)

                                bReturn = True
                            End If

                        Else

                            MessageBox.Show("An Account Decription has not been entered.", _
                                            "Nominal Description Required", MessageBoxButtons.OK,
                                            MessageBoxIcon.Warning)
                            bReturn = False
                        End If
                    End If
                Else
                    bReturn = True
                    Me.NominalCodesWarning.Visible = False
                End If
            End If
        End If

        Return bReturn
    End Function


    ''' <summary>
    ''' Does nothing when no windows manager has been supplied.
    ''' </summary>
    Private Function StopProcesses()
        If m_oForms IsNot Nothing Then
            m_oForms.DoNotCloseCurrentForm = True
        End If
    End Function

    Private Function EnableProcesses()
        If m_oForms IsNot Nothing Then
            m_oForms.DoNotCloseCurrentForm = False
        End If
    End Function

    ''' <summary>
    ''' Returns True only when a nominal was marked and saved.
    ''' </summary>
    Private Function SetNominalAccountAsAssigned() As Boolean

        If Me.oNewBankAccount IsNot Nothing Then
            If Me.oNewBankAccount.NominalAccount IsNot Nothing Then
                Me.oNewBankAccount.NominalAccount.Assigned = True
                Me.oNewBankAccount.NominalAccount.Save()
                Return True
            End If
        End If

        Return False

    End Function
    Private Sub mbCurrentBalance2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mbCurrentBalance2.TextChanged
        Dim oBlankAccount As New cBankAccount(m_connectionstring)

        b_ChangesMade = True
        ShowSaveMode(True)

        If oBankAccs Is Nothing Then
            ReDim Preserve oBankAccs(0)
            oBankAccs(0) = oBlankAccount
        End If

        ' "0.00" and "0.0" count as zero. Text that is not numeric leaves the stored balance
        ' unchanged.
        If mbCurrentBalance2.Text <> "0.00" And mbCurrentBalance2.Text <> "0.0" _
                And mbCurrentBalance2.Text <> "0.0" Then
            If IsNumeric(mbCurrentBalance2.Text) Then
                oNewBankAccount.CurrentBalance = CDbl(mbCurrentBalance2.Text)
                Me.oBankAccs(Me.m_iCurrentBankAcc).CurrentBalance = CDbl(mbCurrentBalance2.Text)
            End If
        Else
            oNewBankAccount.CurrentBalance = 0

            Me.oBankAccs(Me.m_iCurrentBankAcc).CurrentBalance = 0
        End If


    End Sub

    Private Sub mbRecBalance2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mbRecBalance2.TextChanged
        Dim oBlankAccount As New cBankAccount(m_connectionstring)

        b_ChangesMade = True
        ShowSaveMode(True)

        If oBankAccs Is Nothing Then
            ReDim Preserve oBankAccs(0)
            oBankAccs(0) = oBlankAccount
        End If

        ' "0.00" is not listed here, but CDbl turns it into 0 as well.
        If mbRecBalance2.Text <> "0" And mbRecBalance2.Text <> "0.0" _
              And mbRecBalance2.Text <> "0.0" Then
            If IsNumeric(mbRecBalance2.Text) Then
                oNewBankAccount.ReconciledBalance = CDbl(mbRecBalance2.Text)
                Me.oBankAccs(Me.m_iCurrentBankAcc).ReconciledBalance = CDbl(mbRecBalance2.Text)
            End If
        Else
            oNewBankAccount.ReconciledBalance = 0

            Me.oBankAccs(Me.m_iCurrentBankAcc).ReconciledBalance = 0
        End If

    End Sub

    ''' <summary>
    ''' A code counts as a duplicate when it already belongs to a nominal with a different
    ''' AccountID. For example, a new account with ID 0 against an existing code with ID 42 is a
    ''' duplicate.
    ''' </summary>
    Private Function checkForDuplicates(ByVal nominalAccount As BRAROZO.SME.Codes.cNominalAccount) As Boolean

        Dim tempAccount As New BRAROZO.SME.Codes.cNominalAccount(m_connectionstring)
        tempAccount = m_AppEngine.GetNominalAccount(nominalAccount.AnalysisCode)

        If tempAccount IsNot Nothing Then
            If tempAccount.AccountID <> nominalAccount.AccountID Then
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Any one of the account number, sort code, roll number, balances or nominal code counts
    ''' as data. The account type alone does not.
    ''' </summary>
    Private Function HasData(ByVal bankAcc As cBankAccount) As Boolean
        If bankAcc IsNot Nothing Then

            ' Do have a nominal account and assoicated data
            Dim bHasNomAccount As Boolean = False
            Dim bHasRLOrOtherData As Boolean = False

            If bankAcc.NominalAccount IsNot Nothing Then
                ' Is nominal account available
                If bankAcc.NominalAccount.AnalysisCode <> "" Then
                    ' with code
                    bHasNomAccount = True
                End If
            End If

            ' Does bank account have any other data?
            If bankAcc.AccountNumber <> "" Or _
                    bankAcc.CurrentBalance <> 0 Or _
                    bHasNomAccount Or _
                    bankAcc.ReconciledBalance <> 0 Or _
                    bankAcc.RollNumber <> "" Or _
                    bankAcc.SortCode <> "" Then

                bHasRLOrOtherData = True

            End If

            ' Return data available
            If bHasRLOrOtherData Then
                Return True
            End If
        End If

        Return False
    End Function

#End Region

End Class
