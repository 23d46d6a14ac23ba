' Builds and caches the contact panel's toolbar, keeps its balance box current, filters keys in
' its numeric boxes, clears and checks its inputs before a step may go on, renames the host form
' and keeps stored copies of the contact. Each method tells customer, supplier and bank apart by
' comparing the exact runtime type of m_BObject (or the passed object) with throwaway cCustomer,
' cSupplier and cBank instances built on m_ConnectionString. LoadToolbar shares its results across
' calls through gToolsToInsertColl and gNewPopupButtonsColl, guarded by bLocalToolbarCreated.
' CheckStepIsComplete writes the entered code onto m_BObject and shows warning labels that the
' TextChanged handler and a fully passing check hide again.
Option Strict Off
Option Explicit On

Imports BRAROZO.SME.Financials.Win.Tools
Imports BRAROZO.SME.Codes.UI.Win
Imports BRAROZO.SME.Invoice
Imports BRAROZO.SME.Invoice.UI.Win
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.FinEnums
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME.Ledger.UI.Win
Imports BRAROZO.SME.Financials.Win.CustomExceptions
Imports BRAROZO.SME.Controls.Extended
Imports BRAROZO.SME.UI.Win
Imports BRAROZO.SME.Financials.BusinessLogic.Extensions
Imports BRAROZO.ADO.SME


Partial Public Class pContactDetails
	Inherits System.Windows.Forms.UserControl

	''' <summary>
	''' The first call builds the contact-type buttons and the reordered popup list, then caches
	''' both; later calls reuse the cache. Either way the collections go to a short-lived
	''' ToolbarMaster, which fills the shared ToolbarMaster.m_Toolbar and m_ToolbarManager and is
	''' then disposed.
	''' </summary>
	Private Function LoadToolbar()
		Dim btnTool As Infragistics.Win.UltraWinToolbars.ButtonTool
		Dim defaultTool As Infragistics.Win.UltraWinToolbars.ButtonTool
		Dim popupTools As Collection
		Dim oCustomer As New cCustomer(m_ConnectionString)
		Dim oSupplier As New cSupplier(m_ConnectionString)
		Dim oBank As New cBank(m_ConnectionString)
		Dim oTools As New BRAROZO.SME.Financials.Win.Tools.Tools(m_AppEngine)
		Dim toolsToInsert As New Collection
		Dim newPopupButtons As New Collection
		Dim oToolbarMaster As New ToolbarMaster(m_AppEngine)

		If Not bLocalToolbarCreated Then
			' The oCustomer, oSupplier and oBank instances exist only to supply a type. Is
			' compares exact types, so a subclass of one of them matches no branch.
			If m_BObject.GetType Is oCustomer.GetType Then
				' If m_BObject matches none of the three types, toolsToInsert stays the empty
				' Collection created above.
				toolsToInsert = oTools.CreateCustomerButtons(False, False)
			ElseIf m_BObject.GetType Is oSupplier.GetType Then
				toolsToInsert = oTools.CreateSupplierButtons(False, False)
			ElseIf m_BObject.GetType Is oBank.GetType Then
				toolsToInsert = oTools.CreateBankButtons(False, False)
			End If

			popupTools = oTools.GetPopupButtonTools()

			'find the default button for this type of contact
			For Each btnTool In popupTools
				' The type test repeats on each button, so only the matching new-contact key is
				' sought, e.g. btNewSupplier for a cSupplier.
				If m_BObject.GetType Is oCustomer.GetType Then
					If btnTool.Key = ToolbuttonKey.btNewCustomer.ToString Then
						defaultTool = btnTool
						Exit For
					End If
				ElseIf m_BObject.GetType Is oSupplier.GetType Then
					If btnTool.Key = ToolbuttonKey.btNewSupplier.ToString Then
						defaultTool = btnTool
						Exit For
					End If
				ElseIf m_BObject.GetType Is oBank.GetType Then
					If btnTool.Key = ToolbuttonKey.btNewBank.ToString Then
						defaultTool = btnTool
						Exit For
					End If
				End If
			Next

			'the default button goes first
			For Each btnTool In popupTools
				' Two passes put the default first and keep the others in their original order:
				' popup order A, btNewCustomer, B becomes btNewCustomer, A, B.
				If btnTool.Key = defaultTool.Key Then
					newPopupButtons.Add(btnTool)
					Exit For
				End If
			Next

			For Each btnTool In popupTools
				If btnTool.Key <> defaultTool.Key Then newPopupButtons.Add(btnTool)
			Next

			' The globals end up pointing at the same collection objects as the locals, and the
			' flag makes every later call take the Else branch.
			gToolsToInsertColl = New Collection
			gNewPopupButtonsColl = New Collection
			gToolsToInsertColl = toolsToInsert
			gNewPopupButtonsColl = newPopupButtons
			bLocalToolbarCreated = True
		Else
			' Reuses the collections built by the first call, without repeating the type checks.
			toolsToInsert = gToolsToInsertColl
			newPopupButtons = gNewPopupButtonsColl
		End If

		oToolbarMaster.CreateSpecificToolbar(toolsToInsert, defaultTool, newPopupButtons, ToolbarMaster.m_Toolbar, ToolbarMaster.m_ToolbarManager)
		oToolbarMaster.Dispose()
	End Function

	Public Sub BankBalanceUpdated(ByVal dAmount As Double)
		' The amount is turned into text, parsed back to Double and, with Option Strict Off,
		' converted again for the text box, so 12.5 shows as "12.5".
		txtBalNow.Text = Double.Parse(CStr(dAmount))
	End Sub

	Protected Sub UpdateBalanceNow()
		Dim oBank As New cBank(m_ConnectionString)
		Dim oCustomer As New cCustomer(m_ConnectionString)
		Dim oSupplier As New cSupplier(m_ConnectionString)

		' A contact not saved yet has no stored balance, and keeps the one it shows.
		If m_BObject IsNot Nothing AndAlso m_BObject.ContactID <> 0 Then
			' BalNow is taken from a freshly loaded record of the same type onto the panel object,
			' whose BalNow the text box then shows.
			If m_BObject.GetType Is oBank.GetType Then
				oBank.ContactID = m_BObject.ContactID
				oBank.Refresh()
				m_BObject.BalNow = oBank.BalNow
			ElseIf m_BObject.GetType Is oCustomer.GetType Then
				oCustomer.ContactID = m_BObject.ContactID
				oCustomer.Refresh()
				m_BObject.BalNow = oCustomer.BalNow
			ElseIf m_BObject.GetType Is oSupplier.GetType Then
				oSupplier.ContactID = m_BObject.ContactID
				oSupplier.Refresh()
				m_BObject.BalNow = oSupplier.BalNow
			End If
			' Reached for any saved contact, so a type matching none of the branches still shows
			' its current BalNow unchanged.
			txtBalNow.Text = m_BObject.BalNow
		End If
	End Sub

	''' <summary>
	''' Shared by the credit limit and balance boxes: digits, backspace and "." reach the box, and
	''' setting Handled drops every other key before it is inserted.
	''' </summary>
	Private Sub txtCreditLimit_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _
		txtCreditLimit.KeyPress, txtBalNow.KeyPress
		'If the character is not a number
		If Not IsNumeric(e.KeyChar) And e.KeyChar <> ControlChars.Back And e.KeyChar.ToString <> "." Then
			e.Handled = True 'Not a number - dont add to the textbox
		End If
	End Sub

	''' <summary>
	''' The reference code is cleared in the text box for a new contact and in the combo otherwise.
	''' The category and EEC combos are set to DropDown style before their Text is blanked, the
	''' category lists are reloaded, and the child controls clear themselves when present.
	''' </summary>
	Private Function ClearScreenValues()

		If NewContact Then
			If m_ContactCodesTextBox IsNot Nothing Then m_ContactCodesTextBox.Text = ""
		Else
			ucmbContactCodes.Text = ""
		End If
		txtBalNow.Text = 0
		txtCreditLimit.Text = 0
		txtVatNo.Text = ""
		ucmbCat1.DropDownStyle = Infragistics.Win.UltraWinGrid.UltraComboStyle.DropDown
		ucmbCat1.Text = ""
		ucmbCat2.DropDownStyle = Infragistics.Win.UltraWinGrid.UltraComboStyle.DropDown
		ucmbCat2.Text = ""
		ucmbEECCode.DropDownStyle = Infragistics.Win.UltraWinGrid.UltraComboStyle.DropDown
		ucmbEECCode.Text = ""
		If DefaultNominalCodes IsNot Nothing Then
			DefaultNominalCodes.ucmbNominalCodes.Text = ""
		End If
		LoadCategoryCombos()
		If BankAccounts1 IsNot Nothing Then BankAccounts1.ClearScreenValues()
		If Contact1 IsNot Nothing Then Contact1.ClearScreenValues()
	End Function

	Private Sub ErrorOccurredEventHandler(ByVal errOccurred As Boolean) Handles Contact1.ErrorOccurredEvent
		' Contact1 reports save errors through this event, and ErrorSaving simply mirrors the
		' latest value.
		ErrorSaving = errOccurred

	End Sub

	''' <summary>
	''' Checks run in a fixed order. A missing bank account, reference code or name stops at the
	''' first failure with a message and focus. A nominal code, period discount or Validate failure
	''' only clears bValid, so later checks still run and may show further messages.
	''' </summary>
	Private Function CheckStepIsComplete() As Boolean
		Dim bValid As Boolean

		Dim oCustomer As New cCustomer(m_ConnectionString)
		Dim oSupplier As New cSupplier(m_ConnectionString)
		Dim oBank As New cBank(m_ConnectionString)
		bValid = True

		If m_BObject.GetType Is oBank.GetType Then
			' BankAccounts1 is used here without a Nothing check, so bank panels depend on it
			' being present.
			If BankAccounts1.BankAccountList.Count < 1 Then
				MsgBox("You must create at least one bank account and associate it with this bank before you may continue", MsgBoxStyle.Information, "Incomplete details")
				bValid = False
				Return bValid
			End If
		End If

		' An existing contact's code comes from ucmbContactCodes, and a new contact's code from
		' m_ContactCodesTextBox.
		If m_NewContact = False Then
			'data has to come from existing combo boxes
			If ucmbContactCodes.Text = "" Then
				'Display mandatory info in red if applicable, this is done for the reference code
				ucmbContactCodes.ForeColor = Color.Red
				bValid = False
				ReferenceCodeWarning.Visible = True
				MsgBox("You must enter a reference code to continue.", MsgBoxStyle.Information, "Incomplete details")
				If BankAccounts1 IsNot Nothing Then BankAccounts1.ShowSaveMode(True)
				ucmbContactCodes.Focus()
				' Exit Function in a Boolean function returns False, which matches bValid.
				Exit Function
			End If
		Else
			If m_ContactCodesTextBox.Text = "" Then
				'Display mandatory info in red if applicable, this is done for the reference code
				bValid = False
				ReferenceCodeWarning.Visible = True
				MsgBox("You must enter a reference code to continue.", MsgBoxStyle.Information, "Incomplete details")
				m_ContactCodesTextBox.Focus()
				If BankAccounts1 IsNot Nothing Then BankAccounts1.ShowSaveMode(True)
				Exit Function
			ElseIf UniqueContactCode(m_ContactCodesTextBox.Text) Then
				' The code is written onto m_BObject before the later checks run, so it stays set
				' even if the step then fails.
				m_BObject.Code = m_ContactCodesTextBox.Text
			Else
				' For a code that UniqueContactCode rejects, this method shows no message; it only
				' fails the step and returns focus to the box.
				bValid = False
				m_ContactCodesTextBox.Focus()
				Exit Function
			End If
		End If

		If Contact1 IsNot Nothing Then
			' With m_BObject Nothing a blank name passes here. Only customers and suppliers switch
			' BankAccounts1 to save mode, and any type other than the three gets the company-name
			' message.
			If Contact1.txtName.Text = "" Then
				If m_BObject IsNot Nothing Then
					If m_BObject.GetType Is oCustomer.GetType Then
						bValid = False
						MsgBox("You must enter a customer name to continue.", MsgBoxStyle.Information, "Incomplete details")
						If BankAccounts1 IsNot Nothing Then BankAccounts1.ShowSaveMode(True)
						Contact1.txtName.Focus()
						Return bValid
					ElseIf m_BObject.GetType Is oSupplier.GetType Then
						bValid = False
						MsgBox("You must enter a supplier name to continue.", MsgBoxStyle.Information, "Incomplete details")
						If BankAccounts1 IsNot Nothing Then BankAccounts1.ShowSaveMode(True)
						Contact1.txtName.Focus()
						Return bValid
					ElseIf m_BObject.GetType Is oBank.GetType Then
						bValid = False
						MsgBox("You must enter a bank name to continue.", MsgBoxStyle.Information, "Incomplete details")
						Contact1.txtName.Focus()
						Return bValid
					Else
						bValid = False
						MsgBox("You must enter a company name to continue.", MsgBoxStyle.Information, "Incomplete details")
						Contact1.txtName.Focus()
						Return bValid
					End If
				End If
			End If
		End If

		'Nominal code for customers and suppliers
		If DefaultNominalCodes IsNot Nothing Then
			If m_BObject IsNot Nothing Then
				' Trim makes a code of spaces count as blank. The warning shows for every type,
				' but only customers and suppliers fail, so a bank with a blank code stays valid.
				If DefaultNominalCodes.ucmbNominalCodes.Text.Trim = "" Then
					NominalCodeWarning.Visible = True
					If m_BObject.GetType Is oCustomer.GetType Then
						bValid = False
						MsgBox("You must enter a nominal code to associate with a customer.", MsgBoxStyle.Information, "Incomplete details")
						DefaultNominalCodes.Focus()
					ElseIf m_BObject.GetType Is oSupplier.GetType Then
						bValid = False
						MsgBox("You must enter a nominal code to associate with a supplier.", MsgBoxStyle.Information, "Incomplete details")
						DefaultNominalCodes.Focus()
					End If
				End If
			End If
		End If

		'deal with the period surcharge or discount
		If ContactAddress1 IsNot Nothing Then
			'removed validation for sage line 190
		End If

		If ucmbPSDisc IsNot Nothing Then
			'PSDiscountError is True if an invalid value has been entered
			If ucmbPSDisc.PSDiscountError = True Then
				bValid = False
			End If
		End If

		'Just perform usual validation
		If Validate() = False Then
			bValid = False
		End If

		If bValid Then
			'reset required fields
			ReferenceCodeWarning.Visible = False
			NominalCodeWarning.Visible = False
			If Contact1 IsNot Nothing Then Contact1.NameWarning.Visible = False
		End If

		Return bValid
	End Function

	Private Sub m_ContactCodesTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ContactCodesTextBox.TextChanged
		' Hides the warning as soon as any text is typed and never shows it again.
		If m_ContactCodesTextBox.Text <> "" Then ReferenceCodeWarning.Visible = False
	End Sub

	''' <summary>
	''' The caption is chosen from the form's Tag. With Tag "Suppliers" and an existing bobj named
	''' "Delta", Name becomes "Edit Supplier: Delta", while a new one gets "Supplier". Any other Tag
	''' leaves Name alone. Because binding is late, bobj needs Name and ContactID members.
	''' </summary>
	Private Function ChangeFormName(ByVal aform As GenericForm, ByVal bobj As Object, Optional ByVal bIsNew As Boolean = False)

		If aform IsNot Nothing Then
			Select Case aform.Tag
				Case "Customers"

					If bIsNew = False Then
						aform.Name = "Edit Customer: " & bobj.Name
					Else
						aform.Name = "Customer"
					End If


				Case "Suppliers"
					If bIsNew = False Then
						aform.Name = "Edit Supplier: " & bobj.Name
					Else
						aform.Name = "Supplier"
					End If

				Case "Banks"
					If bIsNew = False Then
						aform.Name = "Edit Bank: " & bobj.Name
					Else
						aform.Name = "Bank"
					End If
			End Select

			If m_oForms IsNot Nothing Then
				' The form is re-keyed to the contact's ContactID before it is refreshed.
				m_oForms.ChangeCompanyGuid(aform, bobj.ContactID)
			End If
			aform.Refresh()
		End If
	End Function

	''' <summary>
	''' Reloads the contact by ContactID into the m_Copy field for its type. Because types are
	''' matched exactly, at most one branch runs. When no row comes back, the field keeps its
	''' previous value.
	''' </summary>
	Private Function CopyObject(ByVal obj As Object)
		Dim oCustomer As New cCustomer(m_ConnectionString)
		Dim oSupplier As New cSupplier(m_ConnectionString)
		Dim oBank As New cBank(m_ConnectionString)
		Dim oCustomerList As New cCustomerList
		Dim oSupplierList As New cSupplierList
		Dim oBankList As New cBankList

		If obj IsNot Nothing Then
			If obj.GetType Is oCustomer.GetType Then
				oCustomerList.Populate(m_ConnectionString, obj.ContactID)
				If (oCustomerList.Count > 0) Then
					m_CopyCustomer = oCustomerList.Item(0)
				End If
			End If
			If obj.GetType Is oSupplier.GetType Then
				oSupplierList.Populate(m_ConnectionString, obj.ContactID)
				If (oSupplierList.Count > 0) Then
					m_CopySupplier = oSupplierList.Item(0)
				End If
			End If
			If obj.GetType Is oBank.GetType Then
				oBankList.Populate(m_ConnectionString, obj.ContactID)
				If (oBankList.Count > 0) Then
					m_CopyBank = oBankList.Item(0)
				End If
			End If
		End If
	End Function

End Class
