' Shows a form that posts one bank reconciliation adjustment, as a receipt or a remittance,
' against a nominal account and VAT code chosen in two combos. Callers must assign setAppEngine
' before setNomID and before showing the form, because the connection string, the combos and the
' Load handler all depend on the engine. Selection events from the shared event hub update the
' nomAccount and vatCode fields while this form is active. Save checks those fields, posts through
' the engine, and then fires refresh events so other open screens reload. The handlers attached in
' the constructor are detached when the form is disposed.
Imports System.ComponentModel
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinGrid

Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Codes

Partial Public Class BankRecAdjustment

#Region " DECLARATIONS "
	''' <summary>
	''' Filled from the engine's ConnectionBroker when setAppEngine is assigned, and passed to every
	''' bank, cashbook and list load below.
	''' </summary>
	Private connectionString As String
	Private appBookkeeping As Financials.BusinessLogic.appEngine
	Private nomID As Integer
	Private bankAccount As cBankAccount
	''' <summary>
	''' Replaced by NomAccountSelected whenever the user picks a code; cmdSave_Click reads whatever
	''' value is current.
	''' </summary>
	Private nomAccount As New cNominalAccount(connectionString)
	Private vatCode As New cVATCode(connectionString)
	Private m_Funcs As New BRAROZO.SME.Functions.Functions

    ''' <summary>
    ''' Shared, so every instance of this form fires its refresh events through one object.
    ''' </summary>
    Private Shared WithEvents m_Events As New Financials.Win.Events.Events

#End Region

#Region " Properties "
	Private m_oForms As finWindowsManager
#End Region

	Public Sub New()
		MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        AddHandler Financials.Win.Events.Events.OnNomAccountSelectedEvent, AddressOf NomAccountSelected
        ' These are shared static events, so each handler first checks the active form to react
        ' only to selections made on this window.
        AddHandler Financials.Win.Events.Events.OnVATCodeSelectedEvent, AddressOf VATCodeSelected

    End Sub

	Public Property setAppEngine() As Financials.BusinessLogic.appEngine
		Get
			Return appBookkeeping
		End Get
		Set(ByVal Value As Financials.BusinessLogic.appEngine)
			appBookkeeping = Value
			' A Nothing engine is stored, but it is not handed to the combos and the connection
			' string stays unchanged.
			If Not Value Is Nothing Then
				connectionString = appBookkeeping.ConnectionBroker
				Me.VatCombo1.setAppEngine = appBookkeeping
				Me.NomCodeCombo1.setAppEngine = appBookkeeping
			End If
		End Set
	End Property

	Public Property setNomID() As Integer
		Get
			Return nomID
		End Get
		Set(ByVal Value As Integer)
			nomID = Value
			' Zero loads nothing, so bankAccount keeps any account loaded earlier.
			If nomID <> 0 Then
				bankAccount = New cBankAccount(connectionString)
				bankAccount.NominalAccount.AccountID = nomID
				bankAccount.Refresh()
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

	Private Sub BankRecAdjustment_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		'  ****************************************************
		'            Add HELP information
		'      Help file location SmeFin\bkhelp.chm
		'   ****************************************************
		HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"
		For Each ctl As Control In Me.Controls
			HelpProvider1.SetHelpKeyword(ctl, "bank_adjustment.htm")
			HelpProvider1.SetHelpNavigator(ctl, HelpNavigator.Topic)
		Next
    ' The adjustment date defaults to the engine's run date, so the engine must already be set
    ' when the form loads.
    dtpAdjustmentDate.Value = appBookkeeping.RunDate
  End Sub

	Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub

	Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click


		Dim nReversed As Integer
		Dim cashbook As New cBank(connectionString)

		' Checks run in order: VAT code, nominal account, amount, posting date. The first failure
		' shows a message and returns without posting. For example, a VAT code of "0" gets the
		' "valid VAT Code" message.
		If Not vatCode Is Nothing Then
			If vatCode.Code.Trim.Length > 0 Then
				If vatCode.Code.Trim <> "0" Then
					If Not nomAccount Is Nothing Then
						If nomAccount.AccountID > 0 Then
							If txtAmount.Value > 0 Then
								'v5.0
								If Not BRAROZO.SME.Functions.Functions.ValidatePostingDate(dtpAdjustmentDate.Value, "Bank Adjustment") Then
									Exit Sub
								End If
								' When Receipt is checked the receipt posting is used; otherwise
								' the remittance posting is used. bankAccount is passed in both
								' account positions.
								If rbTypeReceipt.Checked Then
									nReversed = appBookkeeping.BankReconciliationAdjustmentReceipt(bankAccount, connectionString, nomAccount, vatCode, bankAccount, Me.dtpAdjustmentDate.DateTime, "ADJ", "B", Me.txtAmount.Value, Me.txtReference.Text, 1, Me.txtNarrative.Text)
								Else
									nReversed = appBookkeeping.BankReconciliationAdjustmentRemittance(bankAccount, connectionString, nomAccount, vatCode, bankAccount, Me.dtpAdjustmentDate.DateTime, "ADJ", "B", Me.txtAmount.Value, Me.txtReference.Text, 1, Me.txtNarrative.Text)
								End If
								' A return of 1 is treated as a closed period. Focus moves to the
								' date and the form stays open, so the user can retry.
								If nReversed = 1 Then
									MessageBox.Show("An Adjustment cannot be posted to a closed period." & vbCrLf & "Please change the Transaction Date.", "Closed Period", MessageBoxButtons.OK, MessageBoxIcon.Error)
									dtpAdjustmentDate.Focus()
									Exit Sub
								Else
									m_Events.FireBankRecRefreshList()
									m_Events.FireNominalListViewRefresh()
									m_Events.FireNomTransGridUpdateEvent()
									m_Events.FireUpdateBalanceNow()

                  ' The cashbook is reloaded using the bank's ContactID. If the list is empty, the
                  ' blank cBank created at the start is kept.
                  Dim list As New cBankList
                  Dim nBankID As Integer = bankAccount.ContactID
                  list.Populate(connectionString, nBankID)
                  If list.Count > 0 Then
                    If Not list.Item(0) Is Nothing Then
                      cashbook = list.Item(0)
                    End If
                  End If

									Dim oGroups As New ExplorerGroups
									If Not m_oForms Is Nothing Then
										' The contacts list refreshes only when a windows manager
										' was supplied and the explorer's current category is
										' Banks.
										If finWindowsManager.m_CurrentCategory = oGroups.Banks Then
											m_Events.FireRefreshContactsListView(cashbook)
										End If
									End If

									If Not cashbook Is Nothing Then
										m_Events.FireRefreshContactScreen(cashbook)
									End If

									Me.Close()

								End If
							Else
								MessageBox.Show("You have not entered an Amount.", "Bank Adjustment", MessageBoxButtons.OK, MessageBoxIcon.Error)
								Exit Sub
							End If
						Else
							MessageBox.Show("You have not entered a Nominal Code.", "Bank Adjustment", MessageBoxButtons.OK, MessageBoxIcon.Error)
							Exit Sub
						End If
					Else
						MessageBox.Show("You have not entered a Nominal Code.", "Bank Adjustment", MessageBoxButtons.OK, MessageBoxIcon.Error)
						Exit Sub
					End If
				Else
					MessageBox.Show("You have not entered a valid VAT Code.", "Bank Adjustment", MessageBoxButtons.OK, MessageBoxIcon.Error)
					Exit Sub
				End If
			Else
				MessageBox.Show("You have not entered a VAT Code.", "Bank Adjustment", MessageBoxButtons.OK, MessageBoxIcon.Error)
				Exit Sub
			End If
		Else
			MessageBox.Show("You have not entered a VAT Code.", "Bank Adjustment", MessageBoxButtons.OK, MessageBoxIcon.Error)
			Exit Sub
		End If

	End Sub

#Region "	Event Handlers"

	Protected Sub NomAccountSelected()
		' ActiveForm is Nothing when the application has no focused form, and in that case the
		' selection is ignored.
		If Windows.Forms.Form.ActiveForm Is Nothing Then Exit Sub

		If Windows.Forms.Form.ActiveForm.Name = Me.Name Then
			If Not Me.NomCodeCombo1.cmbNomCodes.Value Is Nothing Then
				' Looks up the account by the combo's displayed text. A cleared combo sets
				' nomAccount to Nothing, which makes Save report that no nominal code was entered.
				nomAccount = appBookkeeping.GetNominalAccount(NomCodeCombo1.cmbNomCodes.Text)
			Else
				nomAccount = Nothing
			End If
		End If
	End Sub

  Protected Sub VATCodeSelected()
    If Windows.Forms.Form.ActiveForm Is Nothing Then Exit Sub

    If Windows.Forms.Form.ActiveForm.Name = Me.Name Then
      If Not VatCombo1.cmbVAT.Value Is Nothing Then
        ' Unlike the nominal lookup, this one uses the combo's Value rather than its Text.
        vatCode = appBookkeeping.GetVatCode(VatCombo1.cmbVAT.Value)
      Else
        vatCode = Nothing
      End If
    End If
  End Sub

#End Region

  Private Sub BankRecAdjustment_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
    ' Detaches the shared static events so the disposed form no longer receives selection
    ' callbacks.
    RemoveHandler Financials.Win.Events.Events.OnNomAccountSelectedEvent, AddressOf NomAccountSelected
    RemoveHandler Financials.Win.Events.Events.OnVATCodeSelectedEvent, AddressOf VATCodeSelected
  End Sub
End Class
