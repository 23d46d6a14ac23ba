' A user control that records a transfer between two bank accounts as a pair of journal items
' posted through the app engine. The constructor wires its handlers to shared events, and the
' Disposed handler unwires them. Each handler for save, new or cancel first checks that the parent
' form is the active window, so only the focused transfer window reacts. BankAccSelected resolves
' each chosen account, shows its balance and caches its nominal ID, which SaveData later uses to
' refuse same-account transfers. SaveData reports failure through errorSaving, which SaveAndClose
' and SaveAndNew read after calling it. SaveAndClose sets closeForm, and CloseSavedForm reads it
' to decide whether to close the parent form.
Option Strict Off
Option Explicit On 

Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Ledger
Imports Brarozo.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.WinManager
Imports Infragistics.Win.UltraWinToolbars

Public Class BankTransfer
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Used only to fire refresh and balance events outward. The subscriptions in New go to shared
    ''' events reached through the Events type, not to this instance.
    ''' </summary>
    Private WithEvents m_Events As New Financials.Win.Events.Events
    Private appBookkeeping As Financials.BusinessLogic.appEngine
    Private m_oForms As Financials.Win.WinManager.finWindowsManager
    Private m_oFuncs As New Functions.Functions
    Private connectionString As String
    Private m_Toolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar
    Private m_ToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    ''' <summary>
    ''' Shared by every BankTransfer instance. They are filled from CommonBankFuncs on an instance's
    ''' first activation and reused to rebuild the toolbar on its later activations.
    ''' </summary>
    Private Shared gToolsToInsertColl As New Collection
    Private Shared gNewPopupButtonsColl As New Collection
    ''' <summary>
    ''' Per instance, unlike the collections above. A second instance's first activation therefore
    ''' loads the toolbar again and overwrites the shared collections.
    ''' </summary>
    Private bLocalToolbarCreated As Boolean
    ''' <summary>
    ''' Nominal account IDs last resolved by BankAccSelected, starting at 0. SaveData compares these
    ''' cached values, not the current combo values, to detect a transfer to the same account.
    ''' </summary>
    Private sourceBankNomID As Integer
    Private destinationBankNomID As Integer

    ''' <summary>
    ''' Set True by edits to the amount, narrative and reference. It is cleared on load, after a
    ''' successful post, on reset and on cancel.
    ''' </summary>
    Public ChangesMade As Boolean
    ''' <summary>
    ''' Cleared at the start of each real save and set True by any failed check or post.
    ''' SaveAndClose and SaveAndNew read it after calling SaveData.
    ''' </summary>
    Private errorSaving As Boolean
    Private closeForm As Boolean
    ''' <summary>
    ''' Mirror of the date editor's text, kept by dtTransDate_TextChanged and reshaped by
    ''' SetTransferDate.
    ''' </summary>
    Private transferDate As String

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' These are shared events, so every open instance receives each one. That is why the
        ' handlers check for the active window, and why Disposed must remove the same handlers so
        ' a disposed control stops receiving them.
        AddHandler Financials.Win.Events.Events.OnBankTransSaveAndCloseEvent, AddressOf SaveAndClose
        AddHandler Financials.Win.Events.Events.OnBankTransSaveAndNewEvent, AddressOf SaveAndNew
        AddHandler Financials.Win.Events.Events.OnBankTransCancelEvent, AddressOf Cancel
        AddHandler Financials.Win.Events.Events.OnBankAccountSelected, AddressOf BankAccSelected
        AddHandler Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf SetAsActiveWindow
        AddHandler Financials.Win.Events.Events.OnCloseSavedFormEvent, AddressOf CloseSavedForm
    End Sub

    ''' <summary>
    ''' Assigning an engine also passes its ConnectionBroker to both account combos. Assigning
    ''' Nothing stores it but leaves the combos untouched. Load reads RunDate from this engine, so
    ''' it must be set before the control loads.
    ''' </summary>
    Public Property setAppEngine() As appEngine
        Get
            Return appBookkeeping
        End Get
        Set(ByVal Value As appEngine)
            appBookkeeping = Value
            If appBookkeeping IsNot Nothing Then
                connectionString = appBookkeeping.ConnectionBroker

                cmbBankAccSource.ConnectionString = connectionString
                cmbBankAccDest.ConnectionString = connectionString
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

    Public Property Toolbar() As UltraToolbar
        Get
            Return m_Toolbar
        End Get
        Set(ByVal Value As UltraToolbar)
            m_Toolbar = Value
        End Set
    End Property

    Public Property ToolbarManager() As UltraToolbarsManager
        Get
            Return m_ToolbarManager
        End Get
        Set(ByVal Value As UltraToolbarsManager)
            m_ToolbarManager = Value
        End Set
    End Property

    Private Sub BankTransfer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The help file is looked up beside the executable. The loop only covers direct children
        ' of this control, not controls nested inside them.
        HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"
        For Each ctrl As Control In Me.Controls
            HelpProvider1.SetHelpKeyword(ctrl, "bank_account_transfer.htm")
            HelpProvider1.SetHelpNavigator(ctrl, Windows.Forms.HelpNavigator.Topic)
        Next

        txtReference.MaxLength = 10
        txtNarrative.MaxLength = 100
        ' The transfer date defaults to the engine's run date.
        dtTransDate.Value = appBookkeeping.RunDate

        ' DBNull leaves the new-balance boxes blank until a positive amount is entered.
        txtNewBalSource.Value = DBNull.Value
        txtNewBalDest.Value = DBNull.Value

        txtBalDest.BackColor = SystemColors.Window
        txtBalSource.BackColor = SystemColors.Window
        txtNewBalDest.BackColor = SystemColors.Window
        txtNewBalSource.BackColor = SystemColors.Window
        Me.cmbBankAccSource.UltraCombo1.Focus()
        ChangesMade = False
        ' All four balance boxes are display-only; BankAccSelected and the calculate methods fill
        ' them.
        Me.txtNewBalSource.Enabled = False
        Me.txtNewBalDest.Enabled = False
        Me.txtBalDest.Enabled = False
        Me.txtBalSource.Enabled = False

    End Sub

    Private Sub BankTransfer_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed

        RemoveHandler Financials.Win.Events.Events.OnBankTransSaveAndCloseEvent, AddressOf SaveAndClose
        RemoveHandler Financials.Win.Events.Events.OnBankTransSaveAndNewEvent, AddressOf SaveAndNew
        RemoveHandler Financials.Win.Events.Events.OnBankTransCancelEvent, AddressOf Cancel
        RemoveHandler Financials.Win.Events.Events.OnBankAccountSelected, AddressOf BankAccSelected
        RemoveHandler Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf SetAsActiveWindow
        RemoveHandler Financials.Win.Events.Events.OnCloseSavedFormEvent, AddressOf CloseSavedForm

    End Sub

    ''' <summary>
    ''' A True argument returns Success at once, without checking or posting anything. Otherwise the
    ''' checks run in this order: source, destination, same account, date, amount, posting date.
    ''' Each failure shows a warning, sets errorSaving and exits. The non-test path has no Return,
    ''' so it yields the enum's default value, and callers look at errorSaving instead.
    ''' </summary>
    Public Function SaveData(ByVal bTestExists As Boolean) As SaveReturnEnum

        Dim oNote As cNote
        Dim oJournalItem As cJournalItem
        Dim oJournalList As cJournalList

        If Not bTestExists Then

            oJournalList = New cJournalList
            errorSaving = False

            ' A compact date typed without slashes is reshaped here as well, in case the date box
            ' never lost focus.
            If InStr(Me.dtTransDate.Text, "/") = 0 Then SetTransferDate()

            If Not cmbBankAccSource.UltraCombo1.Text.Trim.Length > 0 Then
                errorSaving = True
                MessageBox.Show("A Source Bank Account is required.", "Bank Transfer Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Function
            End If

            If Not cmbBankAccDest.UltraCombo1.Text.Trim.Length > 0 Then
                errorSaving = True
                MessageBox.Show("A Destination Bank Account is required.", "Bank Transfer Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Function
            End If

            ' This relies on BankAccSelected having run after the last combo change; otherwise
            ' stale IDs are compared.
            If Me.sourceBankNomID = Me.destinationBankNomID Then
                errorSaving = True
                MessageBox.Show("You cannot make a transfer from a bank account to itself!", "Bank Transfer Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Function
            End If

            If Not Me.dtTransDate.Text.Trim.Length > 0 Then
                errorSaving = True
                MessageBox.Show("A Transfer Date is required.", "Bank Transfer Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Function
            End If

            ' The negated test rejects both zero and negative amounts, for example 0 or -5.
            If Not (Me.txtAmount.Value > 0) Then
                errorSaving = True
                MessageBox.Show("The Transfer Amount must be greater than 0.", "Bank Transfer Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Function
            End If

            Try
                ' The helper receives the dialog title. When it returns False, no further message
                ' is shown here.
                If Not Functions.Functions.ValidatePostingDate(Me.dtTransDate.DateTime, "Bank Transfer Error") Then
                    errorSaving = True
                    Exit Function
                End If

                ' The source line carries the positive amount and the destination line the negated
                ' amount. For example, 250 gives +250 on the source and -250 on the destination,
                ' so the pair nets to zero. Both lines share the date, the BANKTRANS ledger
                ' reference, the user reference and an optional narrative note.
                oJournalItem = New cJournalItem

                With oJournalItem
                    .NominalAccount = Me.appBookkeeping.GetNominalAccount(Me.cmbBankAccSource.UltraCombo1.Value)
                    .TransDate = Me.dtTransDate.Value.Date
                    .LedgerRef = "BANKTRANS"
                    .BaseAmount = CType(Me.txtAmount.Value, Double)
                    .UserReference = txtReference.Text
                    If Trim(txtNarrative.Text) <> "" Then
                        oNote = New cNote
                        oNote.Narrative = txtNarrative.Text
                        .Narrative.Add(oNote)
                    End If

                    If oJournalItem.VATCode IsNot Nothing Then
                        If oJournalItem.VATCode.Code <> "" Then
                            .VatCodeID = Integer.Parse(oJournalItem.VATCode.Code)
                        End If
                    End If
                End With
                oJournalList.Add(oJournalItem)

                oJournalItem = New cJournalItem

                With oJournalItem
                    .NominalAccount = Me.appBookkeeping.GetNominalAccount(Me.cmbBankAccDest.UltraCombo1.Value)
                    .TransDate = Me.dtTransDate.Value.Date
                    .LedgerRef = "BANKTRANS"
                    .BaseAmount = -1 * Me.txtAmount.Value
                    .UserReference = Me.txtReference.Text
                    If Trim(txtNarrative.Text) <> "" Then
                        oNote = New cNote
                        oNote.Narrative = txtNarrative.Text
                        .Narrative.Add(oNote)
                    End If

                    If oJournalItem.VATCode IsNot Nothing Then
                        If oJournalItem.VATCode.Code <> "" Then
                            .VatCodeID = Integer.Parse(oJournalItem.VATCode.Code)
                        End If
                    End If
                End With
                oJournalList.Add(oJournalItem)

                Dim cbfuncs As CommonBankFuncs

                cbfuncs = New CommonBankFuncs(Me.appBookkeeping, Me.ParentForm)
                ' Both accounts are flagged before posting, so the flags stay set even when the
                ' post reports a closed period.
                cbfuncs.SetTransactionsFlag(True, CType(Me.cmbBankAccSource.UltraCombo1.Value, Integer))
                cbfuncs.SetTransactionsFlag(True, CType(Me.cmbBankAccDest.UltraCombo1.Value, Integer))

                ' Only PeriodIsClosed counts as a failure. Any other result is reported as
                ' completed, fires the grid and balance update events and clears ChangesMade.
                If appBookkeeping.PostBankTransfer(oJournalList) = PostResults.PeriodIsClosed Then
                    MessageBox.Show("A Bank Transfer cannot be posted to a closed period." & vbNewLine & "Please change the Transaction Date.", "Closed Period", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    errorSaving = True
                    dtTransDate.Focus()
                Else
                    MessageBox.Show("The transfer from " & Me.cmbBankAccSource.lblName.Text & " to " & Me.cmbBankAccDest.lblName.Text.Trim & " has been completed.", "Bank Transfer Complete", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    m_Events.FireNomTransGridUpdateEvent()
                    m_Events.FireUpdateBalanceNow()
                    ChangesMade = False
                End If

            Catch ex As Exception
                ' Any exception from the nominal lookups, the flagging or the post ends here. The
                ' message names both accounts from their combo labels.
                errorSaving = True
                MessageBox.Show("The transfer from " & Me.cmbBankAccSource.lblName.Text & " to " & Me.cmbBankAccDest.lblName.Text.Trim & " has failed.", "Bank Transfer Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Function
            End Try

        Else
            Return SaveReturnEnum.Success
        End If

    End Function

    ''' <summary>
    ''' This saves first and stops on error. The window itself is not closed here: closeForm is set
    ''' so that CloseSavedForm closes it when its event arrives. After that, the nominal list, the
    ''' bank contacts list and the contact screens owning the source and destination accounts are
    ''' refreshed.
    ''' </summary>
    Protected Sub SaveAndClose()
        Dim oBank As cBank
        Dim oBankAcc As cBankAccount
        Dim oBanks As cBankList
        Dim iContactID As Integer
        Dim bankListItemNom As Integer

        If Not Me.ParentForm Is Nothing Then
            'check if the form is the active form, it might have been floated
            If (m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms)) Then
                SaveData(False)

                If errorSaving Then Exit Sub

                closeForm = True

                Me.m_Events.FireNominalListViewRefresh()

                Dim oGroups As New ExplorerGroups
                oBank = New cBank(connectionString)

                If Not m_oForms Is Nothing Then  ' might be being called externally to the contact module.
                    ' dont want to perform the following if called during data migration
                    If finWindowsManager.m_CurrentCategory = oGroups.Banks Then
                        m_Events.FireRefreshContactsListView(oBank)
                    End If
                End If

                ' The owning contact is found by loading a bank account by the source nominal ID.
                ' The first bank in that contact's list is then used for the screen refresh.
                oBanks = New cBankList
                oBankAcc = New cBankAccount(connectionString)
                oBankAcc.NominalAccount.AccountID = Me.cmbBankAccSource.NominalID

                oBankAcc.Refresh()
                iContactID = oBankAcc.ContactID
                ' A contact ID of 0 skips both contact-screen refreshes, including the one for the
                ' destination.
                If iContactID <> 0 Then
                    oBanks.Populate(connectionString, iContactID)
                    If Not oBanks(0) Is Nothing Then
                        oBank = oBanks(0)
                    End If
                    If Not oBank Is Nothing Then
                        m_Events.FireRefreshContactScreen(oBank)
                    End If

                    bankListItemNom = Me.cmbBankAccDest.NominalID

                    ' The same cBankAccount object is pointed at the destination nominal ID and
                    ' refreshed to find that account's contact.
                    oBankAcc.NominalAccount.AccountID = bankListItemNom
                    oBankAcc.Refresh()
                    iContactID = oBankAcc.ContactID
                    oBanks.Populate(connectionString, iContactID)
                    If Not oBanks(0) Is Nothing Then
                        oBank = oBanks(0)
                    End If
                    If Not oBank Is Nothing Then
                        m_Events.FireRefreshContactScreen(oBank)
                    End If
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' If no windows manager was supplied, one is built from the grandparent form so checkIfActive
    ''' has one to use. closeForm is only assigned in SaveAndClose, so once a save-and-close
    ''' succeeds, any later close-saved event while active closes the form.
    ''' </summary>
    Protected Sub CloseSavedForm()

        ' close this window if we are saving and closing
        If Not Me.ParentForm Is Nothing Then
            'check if the form is the active form, it might have been floated
            If m_oForms Is Nothing Then
                m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
            End If
            If (m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms)) Then
                If closeForm Then
                    Me.ParentForm.Close()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The form is cleared only after a successful save, so rejected input stays on screen to be
    ''' corrected.
    ''' </summary>
    Protected Sub SaveAndNew()
        If Not Me.ParentForm Is Nothing Then
            'check if the form is the active form, it might have been floated
            If (m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms)) Then
                SaveData(False)
                If Not errorSaving Then
                    resetForm()
                End If
            End If
        End If
    End Sub

    Protected Sub Cancel()
        If Not Me.ParentForm Is Nothing Then
            'check if the form is the active form, it might have been floated
            If (m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms)) Then
                ' The flag is cleared before Close so it reports no pending edits while the form
                ' closes.
                ChangesMade = False
                Me.ParentForm.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The date and the cached nominal IDs are kept. ChangesMade is cleared last because setting
    ''' the amount, narrative and reference fires their change handlers, which set it back to True.
    ''' The amount change also blanks the new balances through the calculate methods.
    ''' </summary>
    Private Sub resetForm()
        Me.cmbBankAccSource.UltraCombo1.ResetText()
        Me.cmbBankAccDest.UltraCombo1.ResetText()
        Me.cmbBankAccSource.lblName.Text = ""
        Me.cmbBankAccDest.lblName.Text = ""
        Me.txtBalSource.Value = 0R
        Me.txtBalDest.Value = 0R
        Me.txtAmount.Value = 0R
        Me.txtNarrative.Text = ""
        Me.txtReference.Text = ""
        Me.txtNewBalSource.Value = DBNull.Value
        Me.txtNewBalDest.Value = DBNull.Value
        ChangesMade = False
    End Sub

    ''' <summary>
    ''' New source balance is the current balance minus the amount; for example, 1000 - 250 gives
    ''' 750. An amount of zero or less blanks the box.
    ''' </summary>
    Private Sub calculateNewSourceBalance()
        ' When transfer amount is amended, update the new starting balance

        If txtAmount.Value > 0 Then
            txtNewBalSource.Value = txtBalSource.Value - txtAmount.Value
        Else
            txtNewBalSource.Value = DBNull.Value
        End If
    End Sub

    ''' <summary>
    ''' New destination balance is the current balance plus the amount; for example, 400 + 250 gives
    ''' 650. An amount of zero or less blanks the box.
    ''' </summary>
    Private Sub calculateNewDestinationBalance()
        ' When transfer amount is amended, update the new starting balance

        If txtAmount.Value > 0 Then
            txtNewBalDest.Value = txtBalDest.Value + txtAmount.Value
        Else
            txtNewBalDest.Value = DBNull.Value
        End If
    End Sub

    ''' <summary>
    ''' Runs on a shared event with no active-window check, so every open transfer instance
    ''' reprocesses both combos. Each filled combo is resolved by its text, whereas SaveData
    ''' resolves by the combo's Value. An empty combo shows a zero balance.
    ''' </summary>
    Protected Sub BankAccSelected()

        Dim bankItemList As cBankAccountList
        Dim nominalID As Integer
        Dim oNominalAccountValue As cNominalAccount

        bankItemList = New cBankAccountList

        If Me.cmbBankAccSource.UltraCombo1.Text.Trim.Length > 0 Then
            bankItemList.Clear()

            oNominalAccountValue = New cNominalAccount(connectionString)
            oNominalAccountValue = appBookkeeping.GetNominalAccount(Me.cmbBankAccSource.UltraCombo1.Text)

            ' An unknown account zeroes the balance, warns and clears the combo, but leaves the
            ' cached source ID as it was.
            If oNominalAccountValue Is Nothing Then
                nominalID = 0
                Me.txtBalSource.Value = 0R
                MessageBox.Show("The Source Bank Account is not valid.", _
                    "Invalid Bank Account", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.cmbBankAccSource.UltraCombo1.ResetText()
            Else
                nominalID = oNominalAccountValue.AccountID

                ' A credit card account, one in the current liabilities group and credit cards
                ' subgroup, takes its balance from the nominal balance with the sign flipped: -300
                ' shows as 300. Other accounts use the current balance of the first matching bank
                ' account record.
                If oNominalAccountValue.Group = Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.CurrentLiabilities) And _
              oNominalAccountValue.SubGroup = Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.CreditCards) Then
                    ' customer account mode only
                    Dim oNomBalance As New cNominalAccountBalance(connectionString, nominalID)
                    Me.txtBalSource.Value = -1 * oNomBalance.NomBalance
                Else
                    bankItemList.Populate(connectionString, nominalID, True)
                    ' If no record matches, the balance box keeps its earlier value.
                    If bankItemList.Count > 0 Then
                        Me.txtBalSource.Value = bankItemList.Item(0).CurrentBalance
                    End If
                End If

                ' The new balance is recomputed only when the account has changed, using the
                ' balance just loaded. The ID is then cached for the same-account check.
                If nominalID <> Me.sourceBankNomID Then
                    calculateNewSourceBalance()
                    Me.sourceBankNomID = nominalID
                    nominalID = 0
                End If

            End If
        Else
            txtBalSource.Value = 0R
        End If

        If Me.cmbBankAccDest.UltraCombo1.Text.Trim.Length > 0 Then
            bankItemList.Clear()

            oNominalAccountValue = New cNominalAccount(connectionString)
            oNominalAccountValue = appBookkeeping.GetNominalAccount(Me.cmbBankAccDest.UltraCombo1.Text)

            ' The destination is handled the same way as the source, filling the destination boxes
            ' and cached ID.
            If oNominalAccountValue Is Nothing Then
                nominalID = 0
                txtBalDest.Value = 0R
                MessageBox.Show("The Destination Bank Account is not valid.", _
                    "Invalid Bank Account", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.cmbBankAccDest.UltraCombo1.ResetText()
            Else
                nominalID = oNominalAccountValue.AccountID

                If oNominalAccountValue.Group = Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.CurrentLiabilities) And _
               oNominalAccountValue.SubGroup = Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.CreditCards) Then
                    ' customer account mode only
                    Dim oNomBalance As New cNominalAccountBalance(connectionString, nominalID)
                    Me.txtBalDest.Value = -1 * oNomBalance.NomBalance
                Else
                    bankItemList.Populate(connectionString, nominalID, True)
                    If bankItemList.Count > 0 Then
                        Me.txtBalDest.Value = bankItemList.Item(0).CurrentBalance
                    End If
                End If

                If nominalID <> Me.destinationBankNomID Then
                    calculateNewDestinationBalance()
                    Me.destinationBankNomID = nominalID
                    nominalID = 0
                End If

            End If
        Else
            txtBalDest.Value = 0R
        End If

    End Sub

    ''' <summary>
    ''' Only activation of this control's parent form changes the toolbar. The first activation per
    ''' instance loads the transfer toolbar and copies the collections it produced from
    ''' CommonBankFuncs' shared fields. Later activations rebuild the toolbar from those stored
    ''' collections.
    ''' </summary>
    Protected Sub SetAsActiveWindow(ByVal ActiveForm As System.Windows.Forms.Form)
        ' The form activation allows for the changing of the toolbar to look like the one for this form

        Dim oCommonFuncs As CommonBankFuncs

        oCommonFuncs = New CommonBankFuncs(Me.appBookkeeping, Me.ParentForm)

        If ActiveForm Is Me.ParentForm Then
            If Not bLocalToolbarCreated Then
                oCommonFuncs.LoadTransferToolbar(Me.Toolbar, Me.ToolbarManager)
                gToolsToInsertColl = CommonBankFuncs.gToolsToInsertColl
                gNewPopupButtonsColl = CommonBankFuncs.gNewPopupButtonsColl
                bLocalToolbarCreated = True
            Else
                oCommonFuncs.CreateSpecificToolbar(gToolsToInsertColl, Nothing, gNewPopupButtonsColl, Me.Toolbar, Me.ToolbarManager)
            End If
        End If

    End Sub

#Region "Event Methods"
    ''' <summary>
    ''' Every amount change marks the form dirty and recomputes both projected balances.
    ''' </summary>
    Private Sub txtAmount_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAmount.ValueChanged
        ChangesMade = True
        calculateNewSourceBalance()
        calculateNewDestinationBalance()
    End Sub

    Private Sub txtNarrative_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNarrative.TextChanged
        ChangesMade = True
    End Sub

    Private Sub txtReference_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtReference.TextChanged
        ChangesMade = True
    End Sub

    Private Sub cmbBankAccSource_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBankAccSource.Leave
    End Sub

    ''' <summary>
    ''' This keeps transferDate in step with the text, including when SetTransferDate writes the
    ''' reformatted text back.
    ''' </summary>
    Private Sub dtTransDate_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtTransDate.TextChanged
        transferDate = dtTransDate.Text
    End Sub

    ''' <summary>
    ''' A value that is not a date keeps focus here with a warning. Otherwise text without slashes
    ''' is reshaped.
    ''' </summary>
    Private Sub dtTransDate_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtTransDate.Leave

        If Not IsDate(dtTransDate.Value) Then
            MessageBox.Show("Transfer Date Required.", "BRAROZO Bookkeeping", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            dtTransDate.Focus()
            Exit Sub
        End If

        ' The following allows the user to enter 021201 as the date, meaning 02/12/01 (i.e 2nd Dec 2001)
        ' must be in the form ddmmyy, not mmddyy.

        If InStr(dtTransDate.Text, "/") = 0 Then
            SetTransferDate()
        End If

    End Sub

    ''' <summary>
    ''' The text is split into two characters, two characters and the rest, joined with slashes:
    ''' "021201" becomes "02/12/01" and "15032024" becomes "15/03/2024". The result is applied only
    ''' if IsDate accepts it under the current culture.
    ''' </summary>
    Private Sub SetTransferDate()
        ' Text too short to split, or that does not form a valid date, skips the
        ' conversion.
        If transferDate.Length >= 4 Then
            Dim formattedDate As String = transferDate.Substring(0, 2) & "/" & transferDate.Substring(2, 2) & "/" & transferDate.Substring(4)
            If IsDate(formattedDate) Then
                transferDate = formattedDate
                ' The parsed value and the slashed text are both written back so the editor shows
                ' the reformatted date.
                dtTransDate.Value = CDate(transferDate)
                dtTransDate.Text = transferDate
            End If
        End If
    End Sub

    ''' <summary>
    ''' Tab moves to the reference box and Shift+Tab to the date box, whatever the form's tab order.
    ''' </summary>
    Private Sub txtAmount_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAmount.KeyDown
        If e.KeyCode = Keys.Tab Then
            If e.Shift Then
                Me.dtTransDate.Focus()
            Else
                Me.txtReference.Focus()
            End If
        End If
    End Sub

#End Region

End Class
