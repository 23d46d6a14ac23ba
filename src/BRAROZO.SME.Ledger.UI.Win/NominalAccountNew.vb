' Hosts the NominalAccount1 child control for entering a new nominal account, and answers shared
' application events for save, save-and-close, save-and-new, close, activation and edits.
' setAppEngine must be assigned before any save, because it supplies the engine, the connection
' string and the setup of the child control. Every save route calls SaveData and then reads the
' public errorSaving flag to decide whether to go on. A successful save then opens an activity
' form, resets for another entry, or marks closeForm so that the later close event shuts the form.
' Handlers are attached in the constructor and detached when the control is disposed.
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Codes.UI.Win
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME
Imports BRAROZO.SME.Financials.Win.WinManager
Imports System.Windows.Forms

Public Class NominalAccountNew

    ''' <summary>
    ''' The events are reached through the Events type, so every open instance of this control
    ''' receives each one. Most handlers act only when m_oFuncs.checkIfActive returns True for this
    ''' control's parent form. The Disposed handler removes the same six handlers.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call


        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalSaveAccountEvent, AddressOf SaveNomAccount
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalSaveAndCloseAccountEvent, AddressOf SaveAndCloseNomAccount
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalSaveAndNewAccountEvent, AddressOf SaveAndNewNomAccount
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnCloseSavedFormEvent, AddressOf CloseSavedForm
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf FormActivate
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnChangeMadeEvent, AddressOf MadeChanges

    End Sub

    ''' <summary>
    ''' Stays Nothing until setAppEngine is assigned; used for VAT lookups, account lookups and the
    ''' nominal code refresh.
    ''' </summary>
    Private appBookkeeping As appEngine
    ''' <summary>
    ''' The account being entered; it is replaced by SaveData through setNomAcc and by resetForm.
    ''' </summary>
    Private nomAccount As cNominalAccount
    Private connectionString As String
    Private m_oForms As finWindowsManager
    ''' <summary>
    ''' Set only by SaveAndCloseNomAccount after an error-free save; CloseSavedForm reads it.
    ''' </summary>
    Private closeForm As Boolean
    Private m_oFuncs As New Functions.Functions

    'Toolbar Settings
    Private localToolbarCreated As Boolean
    ''' <summary>
    ''' Filled from CommonLedgerFuncs on first activation and reused on later activations.
    ''' </summary>
    Private ToolsToInsert As New Collection
    Private NewPopupButtonsToInsert As New Collection
    Public Shared WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events()

    ''' <summary>
    ''' Carries SaveData's outcome to callers. It is True after any validation failure, after a
    ''' duplicate code, or when there is no parent form.
    ''' </summary>
    Public errorSaving As Boolean


    Public Property WindowsManager() As finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    ''' <summary>
    ''' Assigning Nothing leaves connectionString and the child control as they were.
    ''' </summary>
    Public Property setAppEngine() As appEngine
        Get
            Return appBookkeeping
        End Get
        Set(ByVal Value As appEngine)
            appBookkeeping = Value
            If appBookkeeping IsNot Nothing Then
                connectionString = appBookkeeping.ConnectionBroker
                setupNominalAccount1()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Also pushes the account into the child control, so both refer to the same object.
    ''' </summary>
    Public Property setNomAcc() As cNominalAccount
        Get
            Return nomAccount
        End Get
        Set(ByVal Value As cNominalAccount)
            nomAccount = Value
            NominalAccount1.setNomAcc = nomAccount
        End Set
    End Property
    ''' <summary>
    ''' If bTestExists is True, returns IndicateExists without validating or saving. Otherwise
    ''' checks code, description, type, sub-type and VAT in that order, and the first empty field
    ''' gets a warning and the focus. For example, code "4000" with a blank description shows the
    ''' description message and sets errorSaving. Callers read errorSaving rather than the return
    ''' value.
    ''' </summary>
    Public Function SaveData(ByVal bTestExists As Boolean) As SaveReturnEnum

        Dim bVatCode As Boolean
        Dim vatCode As cVATCode
        Dim vatCodeNumber As Integer

        ' With no parent form there is nowhere to show messages or build a windows manager, so
        ' this fails silently.
        If Me.ParentForm Is Nothing Then
            errorSaving = True
            Exit Function
        End If

        ' Builds the windows manager lazily from the grandparent form when none was assigned.
        If m_oForms Is Nothing Then
            m_oForms = New BRAROZO.SME.Financials.Win.WinManager.finWindowsManager(Me.ParentForm.ParentForm())

        End If
        If bTestExists = False Then

            errorSaving = False

            If NominalAccount1.txtCode.Text.Trim.Length > 0 Then
                If NominalAccount1.txtDescription.Text.Trim.Length > 0 Then
                    If NominalAccount1.cmbType.Text.Trim.Length > 0 Then
                        ' The VAT lookup runs before the sub-type check so that bVatCode is ready
                        ' for the combined test below. Integer.TryParse guards the lookup.
                        If Integer.TryParse(NominalAccount1.VatCombo1.cmbVAT.Text.Trim, vatCodeNumber) Then
                            vatCode = appBookkeeping.GetVatCode(vatCodeNumber)
                            If vatCode IsNot Nothing Then
                                bVatCode = True
                            End If
                        End If
                        If NominalAccount1.cmbSubType.Text.Trim.Length > 0 Then
                            ' The VAT text must be non-empty, numeric and found by GetVatCode. For
                            ' example, "1.5" passes IsNumeric but fails Integer.TryParse, so
                            ' bVatCode stays False and the invalid-code warning is shown.
                            If NominalAccount1.VatCombo1.cmbVAT.Text.Trim.Length > 0 And IsNumeric(NominalAccount1.VatCombo1.cmbVAT.Text) And bVatCode Then
                                ' Reads the edited account back from the child control; the setter
                                ' hands the same object back to it.
                                setNomAcc = NominalAccount1.setNomAcc
                                ' Runs before Save so that a clashing code is never written.
                                If checkForDuplicates(nomAccount) Then
                                    MessageBox.Show("Account Code already exists.  Please enter a new code.", "Duplicate Account Code", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    NominalAccount1.txtCode.Focus()
                                    errorSaving = True
                                    Exit Function
                                End If

                                If bVatCode Then
                                    nomAccount.VATCode = CInt(vatCode.Code)
                                End If
                                nomAccount.Save()
                                ' Reloads the shared nominal code lookup and then asks list views
                                ' to refresh, so the new code shows up elsewhere.
                                appBookkeeping.LookupCodes.NominalCodes.Clear()
                                appBookkeeping.LookupCodes.NominalCodes.Populate(connectionString, False)
                                m_Events.FireNominalListViewRefresh()
                                errorSaving = False
                                ChangesMade = False

                            Else
                                ' An empty VAT box is also not numeric, so it produces both
                                ' warnings in turn.
                                If Not (NominalAccount1.VatCombo1.cmbVAT.Text.Trim.Length > 0) Then
                                    MessageBox.Show("A VAT Code must be entered.", "Enter VAT Code", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                End If
                                If Not IsNumeric(NominalAccount1.VatCombo1.cmbVAT.Text) Or Not bVatCode Then
                                    MessageBox.Show("A valid VAT Code must be entered.", "Enter a valid VAT Code", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                End If
                                NominalAccount1.VatCombo1.cmbVAT.Focus()
                                errorSaving = True
                                Exit Function
                            End If
                        Else
                            MessageBox.Show("An Account Sub-Type must be entered.", "Enter Account Sub-Type", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            NominalAccount1.cmbSubType.Focus()
                            errorSaving = True
                            Exit Function
                        End If
                    Else
                        MessageBox.Show("An Account Type must be entered.", "Enter Account Type", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        NominalAccount1.cmbType.Focus()
                        errorSaving = True
                        Exit Function
                    End If
                Else
                    MessageBox.Show("An Account Description must be entered.", "Enter Account Description", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    NominalAccount1.txtDescription.Focus()
                    errorSaving = True
                    Exit Function
                End If
            Else
                MessageBox.Show("An Account Code must be entered.", "Enter Account Code", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                NominalAccount1.txtCode.Focus()
                errorSaving = True
                Exit Function
            End If
        Else
            Return SaveReturnEnum.IndicateExists
        End If
    End Function

    ''' <summary>
    ''' After a successful save, opens a NominalActivity form for the saved account with all tabs,
    ''' keyed "N" plus the AccountID (for example "N42"), and then closes this form. If the save
    ''' fails, the form stays open for correction.
    ''' </summary>
    Protected Sub SaveNomAccount()
        Dim locCodes As New cLookupCodes(connectionString)

        If Me.ParentForm IsNot Nothing Then
            If m_oForms Is Nothing Then
                m_oForms = New finWindowsManager(Me.ParentForm.ParentForm())
            End If
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                Dim nomActivity As New NominalActivity
                SaveData(False)
                If errorSaving = True Then
                    Exit Sub
                End If
                nomActivity.WindowsManager = m_oForms
                nomActivity.setAppEngine = appBookkeeping
                nomActivity.setNomAcc = nomAccount
                m_oForms.CreateForm(nomActivity, "Nominal", "Nominal Account: " & nomAccount.AnalysisCode, _
                    BRAROZO.SME.Financials.Win.WinManager.GenericForm.genTabs.Introduction, BRAROZO.SME.Financials.Win.WinManager.GenericForm.genTabs.AllTabs, "N" & nomAccount.AccountID, DuplicateFormTypes.NominalTypeForm)
                Me.ParentForm.Close()
            End If
        End If

    End Sub

    ''' <summary>
    ''' After a successful save, clears the form so the next account can be entered straight away.
    ''' </summary>
    Protected Sub SaveAndNewNomAccount()
        Dim locCodes As New cLookupCodes(connectionString)
        If Me.ParentForm IsNot Nothing Then
            If m_oForms Is Nothing Then
                m_oForms = New finWindowsManager(Me.ParentForm.ParentForm())
            End If
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then

                SaveData(False)
                If errorSaving = True Then
                    Exit Sub
                End If
                resetForm()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Does not close directly; it only sets closeForm, and the form closes when
    ''' OnCloseSavedFormEvent reaches CloseSavedForm.
    ''' </summary>
    Protected Sub SaveAndCloseNomAccount()
        Dim locCodes As New cLookupCodes(connectionString)
        If Me.ParentForm IsNot Nothing Then
            If m_oForms Is Nothing Then
                m_oForms = New finWindowsManager(Me.ParentForm.ParentForm())
            End If
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                SaveData(False)
                If errorSaving = True Then
                    Exit Sub
                End If
                closeForm = True
            End If
        End If
    End Sub

    Protected Sub CloseSavedForm()

        If Me.ParentForm IsNot Nothing Then
            If closeForm Then
                Me.ParentForm.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Acts only when the activated form is this control's parent. The first activation loads the
    ''' nominal toolbar and caches its tool and popup collections. Later activations rebuild the
    ''' toolbar from those cached collections.
    ''' </summary>
    Protected Sub FormActivate(ByVal ActiveForm As Form)
        Dim oCLFuncs As New CommonLedgerFuncs(appBookkeeping)

        If Me.ParentForm IsNot Nothing Then
            If m_oForms Is Nothing Then
                m_oForms = New BRAROZO.SME.Financials.Win.WinManager.finWindowsManager(Me.ParentForm.ParentForm())
            End If
            If ActiveForm Is Me.ParentForm Then

                'Change Toolbar from within procedure 
                If localToolbarCreated = True Then
                    oCLFuncs.CreateSpecificToolbar(ToolsToInsert, Nothing, NewPopupButtonsToInsert, CommonLedgerFuncs.m_Toolbar, CommonLedgerFuncs.m_ToolbarManager)
                Else
                    oCLFuncs.LoadNominalToolbar(CommonLedgerFuncs.m_Toolbar, CommonLedgerFuncs.m_ToolbarManager, CommonLedgerFuncs.FormType.NominalAccountNew)
                    ToolsToInsert = oCLFuncs.collToolsToInsert
                    NewPopupButtonsToInsert = oCLFuncs.collPopupButtonsToInsert
                    localToolbarCreated = True
                End If
            End If
            oCLFuncs = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Marks unsaved edits, which a successful SaveData clears again.
    ''' </summary>
    Protected Sub MadeChanges()
        If Me.ParentForm IsNot Nothing Then
            If m_oForms Is Nothing Then
                m_oForms = New BRAROZO.SME.Financials.Win.WinManager.finWindowsManager(Me.ParentForm.ParentForm())
            End If
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                ChangesMade = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Puts the child control in form type 1 with the engine and the current account, and disables
    ''' chkChangeAcc for new entries.
    ''' </summary>
    Private Sub setupNominalAccount1()

        NominalAccount1.setFormType = 1
        NominalAccount1.setAppEngine = appBookkeeping
        NominalAccount1.setNomAcc = nomAccount
        NominalAccount1.chkChangeAcc.Enabled = False
    End Sub

    Private Sub NominalAccountNew_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalSaveAccountEvent, AddressOf SaveNomAccount
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalSaveAndCloseAccountEvent, AddressOf SaveAndCloseNomAccount
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalSaveAndNewAccountEvent, AddressOf SaveAndNewNomAccount
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnCloseSavedFormEvent, AddressOf CloseSavedForm
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf FormActivate
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnChangeMadeEvent, AddressOf MadeChanges
    End Sub

    Public ChangesMade As Boolean
    ''' <summary>
    ''' Starts a fresh account on the stored connection string, rebinds the child control to it, and
    ''' clears its fields through resetControl.
    ''' </summary>
    Private Sub resetForm()
        nomAccount = Nothing
        nomAccount = New cNominalAccount(connectionString)
        NominalAccount1.setAppEngine = appBookkeeping
        NominalAccount1.setNomAcc = nomAccount

        NominalAccount1.chkChangeAcc.Enabled = False

        NominalAccount1.resetControl()
    End Sub
    ''' <summary>
    ''' Looks up an existing account by AnalysisCode. It counts as a duplicate only when one is
    ''' found with a different AccountID. For example, a stored account with ID 7 against an entry
    ''' with ID 12 returns True, while a match on the same ID is the record itself. When the lookup
    ''' returns Nothing, the function ends without a Return and so gives False.
    ''' </summary>
    Private Function checkForDuplicates(ByVal nominalAccount As cNominalAccount) As Boolean

        Dim existingAccount As New cNominalAccount(connectionString)

        existingAccount = appBookkeeping.GetNominalAccount(nominalAccount.AnalysisCode)
        If existingAccount IsNot Nothing Then
            If existingAccount.AccountID <> nominalAccount.AccountID Then
                Return True
            End If
        End If


    End Function

    ''' <summary>
    ''' The help file is expected in the application's startup folder.
    ''' </summary>
    Private Sub NominalAccountNew_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        HelpProvider1.HelpNamespace = Application.StartupPath() & "\bkhelp.chm"
        Dim ctl As Control = Nothing
        ' Only direct children of this control get the topic; controls nested inside them are not
        ' visited.
        For Each ctl In Me.Controls
            HelpProvider1.SetHelpKeyword(ctl, "nominal_record.htm")
            HelpProvider1.SetHelpNavigator(ctl, HelpNavigator.Topic)
        Next
    End Sub
End Class
