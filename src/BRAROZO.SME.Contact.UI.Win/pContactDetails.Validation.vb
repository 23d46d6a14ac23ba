' Decides whether the contact being edited in this panel holds unsaved changes, and checks the VAT
' number, for customer, supplier and bank contacts. ChangesHaveBeenMade compares the edited
' business object field by field with a snapshot copy (m_CopyCustomer, m_CopySupplier or
' m_CopyBank). When no snapshot exists it asks DataPresent whether the user has typed anything
' beyond the configured defaults. StopProcesses and EnableProcesses flip m_StopProcesses and the
' host's DoNotCloseCurrentForm flag, and VAT validation calls them. The rest handles focus,
' toolbar reloads, removing child controls, refreshing the shown contact and picking a default
' nominal account.
Imports BRAROZO.SME.Contact.BusinessLogic

Partial Public Class pContactDetails
    Inherits System.Windows.Forms.UserControl

#Region " Private Members "
#End Region

#Region " Controls "
#End Region

#Region " Form Validation Cat2 "
    ''' <summary>
    ''' Returns True when obj differs from its snapshot. The snapshot field is chosen by the exact
    ''' runtime type of obj, and an object whose type is none of the three classes falls through and
    ''' returns False. The comparison uses VB's non-short-circuit Or, so every field in the chain is
    ''' read even after one has differed.
    ''' </summary>
    Private Function ChangesHaveBeenMade(ByVal obj As Object) As Boolean
        Dim bHasChanged As Boolean
        Dim bLinkedCodeChanged As Boolean
        ' These instances supply the runtime type for the GetType tests below. In the matching
        ' branch the variable is then replaced by the cast obj.
        Dim oCustomer As New BRAROZO.SME.Contact.cCustomer(m_ConnectionString)
        Dim oSupplier As New BRAROZO.SME.Contact.cSupplier(m_ConnectionString)
        Dim oBank As New BRAROZO.SME.Contact.cBank(m_ConnectionString)

        ' A Nothing argument skips every branch and returns the default False.
        If obj IsNot Nothing Then
            If obj.GetType() Is oCustomer.GetType Then
                oCustomer = CType(obj, cCustomer)
                ' For customers an address change counts before the snapshot is checked. It
                ' returns True even when m_CopyCustomer is Nothing. This relies on ContactAddress1
                ' still being present, because there is no null check here.
                If Me.ContactAddress1.HasChanged Then
                    Return True
                End If
                If m_CopyCustomer Is Nothing Then
                    ' With no snapshot the contact has not been loaded from a saved record. Here a
                    ' "change" means that any data has been entered at all.
                    Return DataPresent(BRAROZO.SME.Contact.UI.Win.pContactDetails.eContactType.Customer)
                Else
                    'following section added to ensure no problems related to changing code rather than currency code
                    If oCustomer.CurrCode IsNot Nothing And m_CopyCustomer.CurrCode IsNot Nothing Then
                        ' The linked-code checks run only when both objects hold the code. Going
                        ' to or from Nothing does not set bLinkedCodeChanged here.
                        If oCustomer.CurrCode.CurrencyCode <> m_CopyCustomer.CurrCode.CurrencyCode Then
                            bLinkedCodeChanged = True
                        End If
                    End If
                    'End of new Section

                    'following section added to ensure_no problems related to changing Nominal Code account.
                    If oCustomer.NominalAccount IsNot Nothing And m_CopyCustomer.NominalAccount IsNot Nothing Then
                        ' Nominal accounts are compared by AccountID rather than by object
                        ' reference, so a reloaded copy of the same account does not count as a
                        ' change.
                        If oCustomer.NominalAccount.AccountID <> m_CopyCustomer.NominalAccount.AccountID Then
                            bLinkedCodeChanged = True
                        End If
                    End If
                    'end of new section

                    'following section added to ensure no problems related to changing Reporting Currency Code.
                    If oCustomer.ReportingCurrencyCode IsNot Nothing And m_CopyCustomer.ReportingCurrencyCode IsNot Nothing Then
                        If oCustomer.ReportingCurrencyCode.CurrencyCode <> m_CopyCustomer.ReportingCurrencyCode.CurrencyCode Then
                            bLinkedCodeChanged = True
                        End If
                    End If
                    'End of new section

                    'following section added to ensure no problems related to changing EECCode.
                    If oCustomer.EECCode IsNot Nothing And m_CopyCustomer.EECCode IsNot Nothing Then
                        ' EEC codes are compared by their Code string.
                        If oCustomer.EECCode.Code <> m_CopyCustomer.EECCode.Code Then
                            bLinkedCodeChanged = True
                        End If
                    End If
                    'End of new section
                    If oCustomer.BalM1 <> m_CopyCustomer.BalM1 Or _
                        oCustomer.BalM2 <> m_CopyCustomer.BalM2 Or _
                        oCustomer.BalM3 <> m_CopyCustomer.BalM3 Or _
                        oCustomer.BalNow <> m_CopyCustomer.BalNow Or _
                        oCustomer.BalTM <> m_CopyCustomer.BalTM Or _
                        oCustomer.Cat1.Code <> m_CopyCustomer.Cat1.Code Or _
                        oCustomer.Cat2.Code <> m_CopyCustomer.Cat2.Code Or _
                        oCustomer.Code <> m_CopyCustomer.Code Or _
                        oCustomer.Company <> m_CopyCustomer.Company Or _
                        oCustomer.ContactID <> m_CopyCustomer.ContactID Or _
                        oCustomer.CreditLimit <> m_CopyCustomer.CreditLimit Or _
                        bLinkedCodeChanged = True Or _
                        bLinkedCodeChanged = True Or _
                        oCustomer.Email <> m_CopyCustomer.Email Or _
                        oCustomer.Fax <> m_CopyCustomer.Fax Or _
                        oCustomer.Name <> m_CopyCustomer.Name Or _
                        bLinkedCodeChanged = True Or _
                        oCustomer.PrimaryContact <> m_CopyCustomer.PrimaryContact Or _
                        bLinkedCodeChanged = True Or _
                        oCustomer.Telephone <> m_CopyCustomer.Telephone Or _
                        oCustomer.ToAT <> m_CopyCustomer.ToAT Or _
                    oCustomer.ToEE <> m_CopyCustomer.ToEE Or _
                    oCustomer.ToLY <> m_CopyCustomer.ToLY Or _
                    oCustomer.ToTM <> m_CopyCustomer.ToTM Or _
                    oCustomer.ToYTD <> m_CopyCustomer.ToYTD Or _
                    oCustomer.VatCode <> m_CopyCustomer.VatCode Or _
                    oCustomer.Web <> m_CopyCustomer.Web Then
                        ' bLinkedCodeChanged is True when any of the four linked codes differed above. Cat1
                        ' and Cat2 are dereferenced without a check, so both objects need them
                        ' set.
                        bHasChanged = True
                    Else
                        ' Reached only when every listed field matches and none of the four linked
                        ' codes differed.
                        bHasChanged = False
                    End If
                End If

            End If
            'End of section 1

            If obj.GetType() Is oSupplier.GetType Then
                'SECTION 2 - ensures changes are detected for all contact types

                If obj.GetType() Is oSupplier.GetType Then
                    ' Unlike the customer and bank branches, the supplier branch returns
                    ' DataPresent before looking at the address. So without a snapshot, an
                    ' address-only edit is judged by DataPresent alone.
                    oSupplier = CType(obj, cSupplier)
                    If m_CopySupplier Is Nothing Then

                        Return DataPresent(BRAROZO.SME.Contact.UI.Win.pContactDetails.eContactType.Supplier)
                    Else
                        ' Checked only once a snapshot exists.
                        If Me.ContactAddress1.HasChanged Then
                            Return True
                        End If

                        'following section added to ensure no problems related to changing code rather than currency code
                        If oSupplier.CurrCode IsNot Nothing And m_CopySupplier.CurrCode IsNot Nothing Then
                            If oSupplier.CurrCode.CurrencyCode <> m_CopySupplier.CurrCode.CurrencyCode Then
                                ' These four linked-code checks mirror the customer ones: each
                                ' runs only when both the edited object and the snapshot hold that
                                ' code.
                                bLinkedCodeChanged = True
                            End If
                        End If
                        'End of new section

                        'following section added to ensure no problems related to changing Nominal Code account.
                        If oSupplier.NominalAccount IsNot Nothing And m_CopySupplier.NominalAccount IsNot Nothing Then
                            If oSupplier.NominalAccount.AccountID <> m_CopySupplier.NominalAccount.AccountID Then
                                bLinkedCodeChanged = True
                            End If
                        End If
                        'end of new section

                        'following section added to ensure no problems related to changing Reporting Currency Code.
                        If oSupplier.ReportingCurrencyCode IsNot Nothing And m_CopySupplier.ReportingCurrencyCode IsNot Nothing Then
                            If oSupplier.ReportingCurrencyCode.CurrencyCode <> m_CopySupplier.ReportingCurrencyCode.CurrencyCode Then
                                bLinkedCodeChanged = True
                            End If
                        End If
                        'End of new section

                        'following section added to ensure no problems related to changing EECCode.
                        If oSupplier.EECCode IsNot Nothing And m_CopySupplier.EECCode IsNot Nothing Then
                            If oSupplier.EECCode.Code <> m_CopySupplier.EECCode.Code Then
                                bLinkedCodeChanged = True
                            End If
                        End If
                        'End of new section

                        If oSupplier.BalM1 <> m_CopySupplier.BalM1 Or _
                            oSupplier.BalM2 <> m_CopySupplier.BalM2 Or _
                            oSupplier.BalM3 <> m_CopySupplier.BalM3 Or _
                            oSupplier.BalNow <> m_CopySupplier.BalNow Or _
                            oSupplier.BalTM <> m_CopySupplier.BalTM Or _
                            oSupplier.Cat1.Code <> m_CopySupplier.Cat1.Code Or _
                            oSupplier.Cat2.Code <> m_CopySupplier.Cat2.Code Or _
                            oSupplier.Code <> m_CopySupplier.Code Or _
                            oSupplier.Company <> m_CopySupplier.Company Or _
                            oSupplier.ContactID <> m_CopySupplier.ContactID Or _
                            oSupplier.CreditLimit <> m_CopySupplier.CreditLimit Or _
                            bLinkedCodeChanged = True Or _
                            bLinkedCodeChanged = True Or _
                            oSupplier.Email <> m_CopySupplier.Email Or _
                            oSupplier.Fax <> m_CopySupplier.Fax Or _
                            oSupplier.Name <> m_CopySupplier.Name Or _
                            bLinkedCodeChanged = True Or _
                           oSupplier.PrimaryContact <> m_CopySupplier.PrimaryContact Or _
                           bLinkedCodeChanged = True Or _
                           oSupplier.Telephone <> m_CopySupplier.Telephone Or _
                           oSupplier.ToAT <> m_CopySupplier.ToAT Or _
                         oSupplier.ToEE <> m_CopySupplier.ToEE Or _
                         oSupplier.ToLY <> m_CopySupplier.ToLY Or _
                         oSupplier.ToTM <> m_CopySupplier.ToTM Or _
                         oSupplier.ToYTD <> m_CopySupplier.ToYTD Or _
                         oSupplier.VatCode <> m_CopySupplier.VatCode Or _
                         oSupplier.Web <> m_CopySupplier.Web Then
                            ' As for customers, Cat1 and Cat2 are dereferenced on both objects
                            ' without a check.
                            bHasChanged = True
                        Else
                            bHasChanged = False
                        End If
                    End If

                End If
            End If
            'end of section 2

            If obj.GetType() Is oBank.GetType Then
                'Section 3

                oBank = CType(obj, cBank)

                ' As in the customer branch, an address change returns True before the snapshot is
                ' examined.
                If Me.ContactAddress1.HasChanged Then
                    Return True
                End If
                If m_CopyBank Is Nothing Then
                    ' A bank with no snapshot is judged by DataPresent using the Bank contact
                    ' type. That call also compares the bank account fields.
                    Return DataPresent(BRAROZO.SME.Contact.UI.Win.pContactDetails.eContactType.Bank)
                Else
                    'following section added to ensure no problems related to changing code rather than currency code
                    If oBank.CurrCode IsNot Nothing And m_CopyBank.CurrCode IsNot Nothing Then
                        If oBank.CurrCode.CurrencyCode <> m_CopyBank.CurrCode.CurrencyCode Then
                            bLinkedCodeChanged = True
                        End If
                    End If
                    'End of new section

                    'following section added to ensure no problems related to changing Nominal Code account.
                    If oBank.NominalAccount IsNot Nothing And m_CopyBank.NominalAccount IsNot Nothing Then
                        If oBank.NominalAccount.AccountID <> m_CopyBank.NominalAccount.AccountID Then
                            bLinkedCodeChanged = True
                        End If
                    End If
                    'end of new section

                    'following section added to ensure no problems related to changing Reporting Currency Code.
                    If oBank.ReportingCurrencyCode IsNot Nothing And m_CopyBank.ReportingCurrencyCode IsNot Nothing Then
                        If oBank.ReportingCurrencyCode.CurrencyCode <> m_CopyBank.ReportingCurrencyCode.CurrencyCode Then
                            bLinkedCodeChanged = True
                        End If
                    End If
                    'End of new section

                    'following section added to ensure no problems related to changing EECCode.
                    If oBank.EECCode IsNot Nothing And m_CopyBank.EECCode IsNot Nothing Then
                        If oBank.EECCode.Code <> m_CopyBank.EECCode.Code Then
                            bLinkedCodeChanged = True
                        End If
                    End If

                    ' The bank comparison lists the same fields as the customer and supplier ones,
                    ' except CreditLimit, which is not compared here.
                    If oBank.BalM1 <> m_CopyBank.BalM1 Or _
                        oBank.BalM2 <> m_CopyBank.BalM2 Or _
                        oBank.BalM3 <> m_CopyBank.BalM3 Or _
                        oBank.BalNow <> m_CopyBank.BalNow Or _
                        oBank.BalTM <> m_CopyBank.BalTM Or _
                        oBank.Cat1.Code <> m_CopyBank.Cat1.Code Or _
                        oBank.Cat2.Code <> m_CopyBank.Cat2.Code Or _
                    oBank.Code <> m_CopyBank.Code Or _
                    oBank.Company <> m_CopyBank.Company Or _
                    oBank.ContactID <> m_CopyBank.ContactID Or _
                    bLinkedCodeChanged = True Or _
                    bLinkedCodeChanged = True Or _
                    oBank.Email <> m_CopyBank.Email Or _
                    oBank.Fax <> m_CopyBank.Fax Or _
                    oBank.Name <> m_CopyBank.Name Or _
                    bLinkedCodeChanged = True Or _
                    oBank.PrimaryContact <> m_CopyBank.PrimaryContact Or _
                    bLinkedCodeChanged = True Or _
                    oBank.Telephone <> m_CopyBank.Telephone Or _
                    oBank.ToAT <> m_CopyBank.ToAT Or _
                oBank.ToEE <> m_CopyBank.ToEE Or _
                oBank.ToLY <> m_CopyBank.ToLY Or _
                oBank.ToTM <> m_CopyBank.ToTM Or _
                oBank.ToYTD <> m_CopyBank.ToYTD Or _
                oBank.VatCode <> m_CopyBank.VatCode Or _
                oBank.Web <> m_CopyBank.Web Then
                        bHasChanged = True
                    Else
                        bHasChanged = False
                    End If
                End If
                'End of Section 3
            End If
        End If
        ' Holds the result of whichever branch matched. It stays False when obj is Nothing or
        ' matches none of the types.
        Return bHasChanged
    End Function

    ''' <summary>
    ''' Cancelling keeps the focus in the VAT box until the number passes or is cleared.
    ''' </summary>
    Private Sub txtVatNo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtVatNo.Validating
        If ValidateVatRegNo(Me.txtVatNo.Text) = False Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' A blank number is accepted. A non-blank one is checked against the country in ucmbEECCode.
    ''' On failure the return value is never assigned and stays False, and StopProcesses blocks the
    ''' form from closing.
    ''' </summary>
    Private Function ValidateVatRegNo(ByVal sVatRegNo As String) As Boolean
        Dim Functions As BRAROZO.SME.Functions.Functions
        Functions = New BRAROZO.SME.Functions.Functions

        If sVatRegNo <> "" Then
            ' The EEC combo text is passed as the country, so the same number can pass for one
            ' selection and fail for another.
            If Functions.ValidateVATCode(sVatRegNo, Me.ucmbEECCode.Text) = False Then
                MsgBox("The VAT number you entered is not valid for the country selected.", MsgBoxStyle.Information, "Invalid VAT Number")
                StopProcesses()
            Else
                ValidateVatRegNo = True
                ' A successful check clears any earlier block set by a failed one.
                EnableProcesses()
            End If
        Else
            ValidateVatRegNo = True
            ' Clearing the box also lifts the block, so the user can leave a field they cannot
            ' fill correctly.
            EnableProcesses()
        End If

    End Function

#End Region

#Region " Form Validation General "
    ''' <summary>
    ''' Blocks the host form from closing and sets m_StopProcesses. The host flag is set only when a
    ''' forms manager is attached, but the local flag is always set.
    ''' </summary>
    Private Function StopProcesses()
        If Not m_oForms Is Nothing Then
            m_oForms.DoNotCloseCurrentForm = True
        End If
        m_StopProcesses = True
    End Function

    ''' <summary>
    ''' The reverse of StopProcesses: it allows the form to close and clears m_StopProcesses.
    ''' </summary>
    Private Function EnableProcesses()
        If Not m_oForms Is Nothing Then
            m_oForms.DoNotCloseCurrentForm = False
        End If
        m_StopProcesses = False
    End Function
#End Region

#Region " UI Events "
    ''' <summary>
    ''' Selecting all the text on entry lets a typed value replace the shown balance, such as
    ''' "0.00", instead of being inserted into it.
    ''' </summary>
    Private Sub txtBalNow_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBalNow.Enter
        Me.txtBalNow.Focus()
        Me.txtBalNow.SelectAll()
    End Sub

    ''' <summary>
    ''' Same select-all behaviour for the credit limit box.
    ''' </summary>
    Private Sub txtCreditLimit_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCreditLimit.Enter
        Me.txtCreditLimit.Focus()
        Me.txtCreditLimit.SelectAll()
    End Sub

    ''' <summary>
    ''' Receives activation of any form. It reloads the toolbar only when the activated form is this
    ''' control's own parent and a forms manager is attached. The plain Form argument is assigned to
    ''' a GenericForm variable by implicit conversion.
    ''' </summary>
    Private Sub FormActivated(ByVal aform As System.Windows.Forms.Form)
        Dim thisForm As BRAROZO.SME.Financials.Win.WinManager.GenericForm
        thisForm = aform
        If Not Me.ParentForm Is Nothing Then
            If Not m_oForms Is Nothing Then
                If thisForm Is Me.ParentForm Then LoadToolbar()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Re-runs the full initialisation for the given contact.
    ''' </summary>
    Private Sub RefreshForm(ByVal oContact As Object)
        Initialise(oContact)
    End Sub

    ''' <summary>
    ''' The control is removed from both the UserControl and the tab page, so it goes wherever it is
    ''' parented. Setting the field to Nothing makes the IsNot Nothing checks in DataPresent and
    ''' RefreshContact skip it afterwards.
    ''' </summary>
    Private Function RemoveBankAccounts() As Object
        If Not Me.BankAccounts1 Is Nothing Then
            Me.Controls.Remove(Me.BankAccounts1)
            Me.TabPage2.Controls.Remove(Me.BankAccounts1)
            Me.BankAccounts1 = Nothing
        End If
    End Function

    ''' <summary>
    ''' As with the bank accounts, the address control is removed from both possible parents and the
    ''' field is cleared. Code that reads ContactAddress1 without a check, such as
    ''' ChangesHaveBeenMade, needs it to still exist.
    ''' </summary>
    Private Function RemoveCompactAddress() As Object
        If Not Me.ContactAddress1 Is Nothing Then
            Me.Controls.Remove(Me.ContactAddress1)
            Me.TabPage1.Controls.Remove(Me.ContactAddress1)
            Me.ContactAddress1 = Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns True when the form holds data the user entered. It checks in order: the contact
    ''' code, the contact text boxes, the bank account fields for banks, and finally the customer or
    ''' supplier fields against the configured defaults. The first hit returns at once.
    ''' </summary>
    Private Function DataPresent(ByVal iContactType As eContactType) As Boolean
        Dim oCustomer As New BRAROZO.SME.Contact.cCustomer(m_ConnectionString)
        Dim oSupplier As New BRAROZO.SME.Contact.cSupplier(m_ConnectionString)
        Dim oBank As New BRAROZO.SME.Contact.cBank(m_ConnectionString)
        ' A new contact takes its code from m_ContactCodesTextBox. An existing one takes it from
        ' the ucmbContactCodes combo. Any non-blank code counts as data on its own.
        If NewContact = True Then
            If m_ContactCodesTextBox.Text <> "" Then
                If m_ContactCodesTextBox.Text <> "" Then DataPresent = True
                Exit Function
            End If
        Else
            If Me.ucmbContactCodes.Text <> "" Then
                DataPresent = True
                Exit Function
            End If
        End If
        ' Any non-blank name, contact, phone, web, fax or email entry counts as data.
        If Me.Contact1 IsNot Nothing Then
            If Me.Contact1.txtName.Text <> "" Or _
            Me.Contact1.txtPrimaryContact.Text <> "" Or _
            Me.Contact1.txtTel.Text <> "" Or _
            Me.Contact1.txtWeb.Text <> "" Or _
            Me.Contact1.txtFax.Text <> "" Or _
            Me.Contact1.txtEmail.Text <> "" Then
                DataPresent = True
                Exit Function
            End If
        End If

        ' In VB, And binds tighter than Or. So each balance test below reads "not blank and not
        ' 0.0 and not 0.00". For example, a current balance of "12.50" counts as data, while
        ' "0.00" does not.
        If iContactType = eContactType.Bank Then
            If Not Me.BankAccounts1 Is Nothing Then
                If Me.BankAccounts1.txtAccountNumber.Text <> "" Or _
                    Me.BankAccounts1.txtRollNumber.Text <> "" Or _
                     Me.BankAccounts1.txtSortCode1.Text <> "" Or _
                      Me.BankAccounts1.mbCurrentBalance2.Text <> "" And Me.BankAccounts1.mbCurrentBalance2.Text <> "0.0" And Me.BankAccounts1.mbCurrentBalance2.Text <> "0.00" Or _
                       Me.BankAccounts1.mbRecBalance2.Text <> "" And Me.BankAccounts1.mbRecBalance2.Text <> "0.0" And Me.BankAccounts1.mbRecBalance2.Text <> "0.00" Then
                    DataPresent = True
                    Exit Function
                End If
                ' A selected nominal code in the bank accounts control also counts as data.
                If Not Me.BankAccounts1.NominalCodes Is Nothing Then
                    If Me.BankAccounts1.NominalCodes.ucmbNominalCodes.Text <> "" Then
                        DataPresent = True
                        Exit Function
                    End If
                End If
            End If
        End If

        ' For a Bank type neither assignment runs, so eDefaultsType keeps the enum's default
        ' value. The defaults read with it are not used, because the final comparison covers
        ' customers and suppliers only.
        Dim eDefaultsType As BRAROZO.SME.DefaultsType
        If iContactType = eContactType.Customer Then eDefaultsType = BRAROZO.SME.DefaultsType.Customers
        If iContactType = eContactType.Supplier Then eDefaultsType = BRAROZO.SME.DefaultsType.Suppliers

        Dim sDefCat1 = m_AppEngine.GetDefault(eDefaultsType, BRAROZO.SME.DefaultsSubType.CT_Category1).DefaultValue
        Dim sDefCat2 = m_AppEngine.GetDefault(eDefaultsType, BRAROZO.SME.DefaultsSubType.CT_Category2).DefaultValue
        Dim sDefEEC = m_AppEngine.GetDefault(eDefaultsType, BRAROZO.SME.DefaultsSubType.CT_DefaultEEC).DefaultValue
        Dim sDefVat = m_AppEngine.GetDefault(eDefaultsType, BRAROZO.SME.DefaultsSubType.CT_DefaultVatCode).DefaultValue
        Dim sDefPSDisc As String
        ' The prompt payment discount default is read only for customers. For suppliers sDefPSDisc
        ' stays Nothing, which VB string comparison treats as "". So any non-blank discount text
        ' counts as data.
        If eDefaultsType = BRAROZO.SME.DefaultsType.Customers Then sDefPSDisc = m_AppEngine.GetDefault(eDefaultsType, BRAROZO.SME.DefaultsSubType.CT_DefaultPSDisc).DefaultValue

        Dim sDefCreditLimit As String = m_AppEngine.GetDefault(eDefaultsType, BRAROZO.SME.DefaultsSubType.CT_DefaultCreditLimit).DefaultValue
        Dim dCredLimit As Double
        Dim sCredLimit As String

        ' A blank default leaves dCredLimit at 0. A non-numeric default makes CDbl throw.
        If sDefCreditLimit.Trim.Length > 0 Then
            dCredLimit = CDbl(sDefCreditLimit)
        End If
        sCredLimit = dCredLimit.ToString()
        ' Normalises a zero limit to the "0.00" form that the text box shows. Other values keep
        ' ToString's form, for example a default of 500 gives "500".
        If sCredLimit = "0.0" Or sCredLimit = "0" Then
            sCredLimit = "0.00"
        End If

        If iContactType = eContactType.Customer Or iContactType = eContactType.Supplier Then
#Region "changed code 1"
            ' With And binding tighter than Or, each combo test means "not blank and not the
            ' default". For example, with a default credit limit of 500, a box showing "500"
            ' matches sCredLimit and is not data, while "0.00" is ignored by the first test. Any
            ' non-blank VAT number or non-zero current balance always counts.
            If Me.txtCreditLimit.Text <> "0.00" And Me.txtCreditLimit.Text <> sCredLimit Or _
                    Me.txtBalNow.Text <> "0.00" Or _
                    Me.txtVatNo.Text <> "" Or _
                    Me.ucmbEECCode.Text <> "" And Me.ucmbEECCode.Text <> sDefEEC Or _
                    Me.ucmbPSDisc.Text <> "" And Me.ucmbPSDisc.Text <> sDefPSDisc Or _
                    Me.ucmbCat1.Text <> "" And Me.ucmbCat1.Text <> sDefCat1 Or _
                    Me.ucmbCat2.Text <> "" And Me.ucmbCat2.Text <> sDefCat2 Then
                DataPresent = True
            Else

                ' Leaving here without assigning the result returns False.
                Exit Function
            End If
#End Region
        End If
    End Function

    ''' <summary>
    ''' Refreshes the panel only when the incoming contact has the same ContactID as the one being
    ''' edited. Other contacts are ignored. ContactID and IsBank are read by late binding on Object.
    ''' </summary>
    Public Sub RefreshContact(ByVal oContact As Object)
        Dim oTestBank As New BRAROZO.SME.Contact.cBank(m_ConnectionString)
#Region "Changing Contact Part 1"
        If oContact IsNot Nothing Then

            If m_BObject IsNot Nothing Then
                If oContact.ContactID = m_BObject.ContactID Then

                    ' The stored object is replaced before Initialise(Nothing), so initialisation
                    ' works from the new data.
                    m_BObject = oContact

                    Initialise(Nothing)

                    ' The Or here does not short-circuit, so IsBank is read on every incoming
                    ' object, not only on banks.
                    If oContact.IsBank Or oContact.GetType Is oTestBank.GetType Then
                        If Not Me.BankAccounts1 Is Nothing Then
                            Me.BankAccounts1.PopulateControl(oContact)
                        End If
                    End If
                End If
            End If

        End If
#End Region
    End Sub

    ''' <summary>
    ''' Returns True only for a non-Nothing object whose late-bound ContactID is non-zero. A zero ID
    ''' or Nothing gives False.
    ''' </summary>
    Private Function ObjectHasContactID(ByVal obj As Object) As Boolean
        If obj IsNot Nothing Then
            If obj.ContactID <> 0 Then
                ObjectHasContactID = True
            End If
        End If

    End Function

    ''' <summary>
    ''' Acts only when this control's parent is the active form and a contact is loaded, so events
    ''' from other open forms are ignored.
    ''' </summary>
    Private Sub NominalAccountChanged(ByVal iNominalAccountID As Integer) Handles DefaultNominalCodes.NominalIDChanged
        If Not m_oForms Is Nothing Then
            If m_oForms.ActiveGenericForm Is Me.ParentForm Then
                If Not m_BObject Is Nothing Then

                    ' A zero ID is treated as clearing the account. It shows a prompt and leaves
                    ' m_BObject unchanged.
                    If iNominalAccountID <> 0 Then
                        If Not m_AppEngine Is Nothing Then
                            Dim oAccount As New BRAROZO.SME.Codes.cNominalAccount(m_AppEngine.ConnectionBroker)
                            ' The account built on the previous line is replaced by the lookup
                            ' result.
                            oAccount = m_AppEngine.GetNominalAccount(iNominalAccountID)
                            If Not oAccount Is Nothing Then
                                If m_BObject.NominalAccount Is Nothing Then m_BObject.NominalAccount = New BRAROZO.SME.Codes.cNominalAccount(m_AppEngine.ConnectionBroker)
                                ' An account that is not found leaves the contact's current
                                ' NominalAccount in place.
                                m_BObject.NominalAccount = oAccount
                            End If
                        End If
                    Else
                        MsgBox("A nominal account is required")
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the analysis code of the given account when it is unassigned. Otherwise it returns
    ''' the first unassigned account in the combo's list. Returns Nothing when there is no engine,
    ''' the value is blank, the account is not found, or every account in the list is assigned.
    ''' </summary>
    Private Function SetDefaultNominalAccount(ByVal sNominalValue As String) As String
        ' bFound and i start at False and 0 on each call, so the scan below always begins at the
        ' first list item.
        Dim bFound As Boolean
        Dim oAccount As BRAROZO.SME.Codes.cNominalAccount
        Dim oPrevCodes As BRAROZO.SME.Codes.cNominalAccount
        Dim i As Integer

        If Not m_AppEngine Is Nothing Then
            If sNominalValue <> "" Then
                ' The account is looked up by its value string.
                oAccount = m_AppEngine.GetNominalAccount(sNominalValue)
                If Not oAccount Is Nothing Then
                    'if the account is not assigned then make the current account in the series the old code account
                    If oAccount.Assigned = True Then
                        ' With no list bound, an assigned account gives Nothing.
                        If DefaultNominalCodes.ucmbNominalCodes.DataSource Is Nothing = False Then
                            ' The search starts at index 0 on every call and stops at the first
                            ' unassigned entry or the end of the list. Items in DataSource are read
                            ' as cNominalAccount.
                            Do While bFound = False And i < DefaultNominalCodes.ucmbNominalCodes.DataSource.Count
                                'get the previous control, if assigned get, if not assigned, make this the control to derive the values from.
                                oPrevCodes = DefaultNominalCodes.ucmbNominalCodes.DataSource(i)
                                ' Null entries are skipped. For example, for the list [assigned,
                                ' unassigned B, unassigned C], the loop stops after index 1 and
                                ' returns B's analysis code.
                                If Not oPrevCodes Is Nothing Then
                                    If oPrevCodes.Assigned = False Then
                                        bFound = True
                                        SetDefaultNominalAccount = oPrevCodes.AnalysisCode
                                    End If
                                End If
                                ' The index advances on every pass, so the loop ends at the list's
                                ' Count even when no unassigned entry is found.
                                i += 1
                            Loop
                        End If
                    Else
                        ' An unassigned account is used as it is.
                        SetDefaultNominalAccount = oAccount.AnalysisCode
                    End If
                End If
            End If
        End If

    End Function
#End Region


End Class
