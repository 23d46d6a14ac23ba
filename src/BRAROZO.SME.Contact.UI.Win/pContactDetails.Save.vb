#Region " Imports "
Imports BRAROZO.SME
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.Controls.Extended
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Codes.UI.Win

#End Region

Partial Public Class pContactDetails
    Inherits System.Windows.Forms.UserControl

#Region "Member Variables"

#End Region

#Region "Screen Properties"

    ''' <summary>
    ''' Reports a duplicate code for an unsaved contact. It returns True only when exactly one
    ''' stored record of the same kind has the trimmed code and the current object's ContactID is
    ''' still 0. A contact that already has an ID is never flagged, so re-saving it under its own
    ''' code passes. The three arguments are used only for their types and must not be Nothing. Any
    ''' other object type gives False.
    ''' </summary>
    Private Function DoesContactExist(ByVal cust As BRAROZO.SME.Contact.cCustomer, ByVal supp As BRAROZO.SME.Contact.cSupplier, ByVal bank As BRAROZO.SME.Contact.cBank) As Boolean

        Dim bResult As Boolean = False

        If m_BObject.GetType Is cust.GetType() Then
            ' see if code exists for newly added contact
            Dim oCustList As New BRAROZO.SME.Contact.cCustomerList
            oCustList.Populate(m_ConnectionString, m_BObject.Code.Trim)
            If oCustList.Count = 1 And m_BObject.ContactID = 0 Then
                bResult = True
            Else
                bResult = False
            End If
        ElseIf m_BObject.GetType Is supp.GetType Then
            ' see if code exists for newly added contact
            Dim oSuppList As New BRAROZO.SME.Contact.cSupplierList
            oSuppList.Populate(m_ConnectionString, m_BObject.Code.Trim)
            If oSuppList.Count = 1 And m_BObject.ContactID = 0 Then
                bResult = True
            Else
                bResult = False
            End If
        ElseIf m_BObject.GetType Is bank.GetType Then
            ' see if code exists for newly added contact
            Dim oBankList As New BRAROZO.SME.Contact.cBankList
            oBankList.Populate(m_ConnectionString, m_BObject.Code.Trim)
            If oBankList.Count = 1 And m_BObject.ContactID = 0 Then
                bResult = True
            Else
                bResult = False
            End If
        Else
        End If

        Return bResult

    End Function

    ''' <summary>
    ''' Returns Succeeded without saving anything when m_oForms is Nothing or this control's form is
    ''' not the active generic form. With bTestIfCanBeSaved True it returns DataCanBeSaved before
    ''' any validation or save. Every failed check returns DataInvalid.
    ''' </summary>
    Public Function SaveData(ByVal bTestIfCanBeSaved As Boolean, Optional ByVal CloseForm As Boolean = False, Optional ByVal bCheckStepsAreComplete As Boolean = False) As BRAROZO.SME.SaveReturnEnum

        ' only save the currently active tab
        If Not m_oForms Is Nothing Then
            If m_oForms.ActiveGenericForm Is Me.ParentForm Then

                Dim iContactID As Integer
                Dim oTempCustomer As New cCustomer(m_ConnectionString)
                Dim oTempSupplier As New cSupplier(m_ConnectionString)
                Dim oTempBank As New cBank(m_ConnectionString)

                ' Change detection runs even for a test-only call. When a save-and-close or
                ' save-and-new set the override, the detected value is skipped and the flag is
                ' cleared below.
                If Not m_OverrideChangesMade Then b_ChangesMade = ChangesHaveBeenMade(m_BObject)

                If Not bTestIfCanBeSaved Then
                    If m_OverrideChangesMade Then
                        If b_ChangesMade Then
                            b_ChangesMade = False
                            ChangesMade = b_ChangesMade
                        End If
                    End If

                    Dim bStepComplete As Boolean

                    bStepComplete = CheckStepIsComplete()

                    If bStepComplete Then

                        'Fire the BeforeSaveContact event
                        m_Events.FireBeforeSaveContact(m_BObject)

                        Dim oValidateString As New StringValidation(Me)

                        ' Validate email addresses
                        If m_BObject.GetType Is oTempCustomer.GetType Then
                            Dim oCurrCust As cCustomer = m_BObject
                            If Not oValidateString.IsEmail(oCurrCust.Email) Then
                                Return SaveReturnEnum.DataInvalid
                            End If
                        End If
                        If m_BObject.GetType Is oTempSupplier.GetType Then
                            Dim oCurrSupp As cSupplier = m_BObject
                            If Not oValidateString.IsEmail(oCurrSupp.Email) Then
                                Return SaveReturnEnum.DataInvalid
                            End If
                        End If
                        If m_BObject.GetType Is oTempBank.GetType Then
                            Dim oCurrBank As cBank = m_BObject
                            If Not oValidateString.IsEmail(oCurrBank.Email) Then
                                Return SaveReturnEnum.DataInvalid
                            End If
                        End If

                        'Validation check VAT No
                        If txtVatNo.Text.Length > 0 Then
                            If Not ValidateVatRegNo(txtVatNo.Text) Then
                                Return SaveReturnEnum.DataInvalid
                            End If
                        End If

                        ' save new customer only if main tab first has been completed.
                        If DoesContactExist((oTempCustomer), (oTempSupplier), (oTempBank)) Then
                            MessageBox.Show("Code already exists.", "BRAROZO Bookkeeping", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            m_ContactCodesTextBox.Focus()
                            Return SaveReturnEnum.DataInvalid

                        Else

                            ' set discount criteria == discount code
                            If Not m_AppEngine Is Nothing Then
                                ' The discount code is looked up from the combo's text. Without an
                                ' app engine, PSDisc keeps its current value.
                                m_BObject.PSDisc = m_AppEngine.GetDiscountCode(Me.ucmbPSDisc.cmbPSDisc.Text)
                            End If

                            If m_BObject.NominalAccount IsNot Nothing Then
                                ' The nominal account is saved only when both its analysis code
                                ' and description are non-blank after trimming. It is treated as
                                ' new while AccountID is 0 or less, and it is saved before the
                                ' contact itself.
                                If m_BObject.NominalAccount.AnalysisCode.Trim <> "" And m_BObject.NominalAccount.Description.Trim <> "" Then
                                    m_BObject.NominalAccount.Assigned = True
                                    If m_BObject.NominalAccount.AccountID > 0 Then
                                        m_BObject.NominalAccount.IsNew = False
                                    Else
                                        m_BObject.NominalAccount.IsNew = True
                                    End If
                                    m_BObject.NominalAccount.Save()
                                End If
                            End If

                            'Commit the address on screen to the object as newly entered data
                            If Not Me.ContactAddress1 Is Nothing Then
                                ' Pushes the address typed on screen into the object so the Save
                                ' below writes it.
                                Me.ContactAddress1.CommitChanges()
                            End If

                            If m_BObject.GetType Is oTempCustomer.GetType Then

                                'We will need to intialize the object passed as the wrong type when the Events routine fired
                                oTempCustomer = m_BObject

                                ' The ID is read before Save so a contact that started at 0 counts
                                ' as new. For example, a new customer has ContactID 0 here and is
                                ' added to the master list. An existing one with ID 42 has its
                                ' cached entry, found by code, refreshed instead.
                                iContactID = oTempCustomer.ContactID

                                oTempCustomer.Save()

                                If iContactID <> 0 Then
                                    'update customer object within the cAppengine object when saving the second step only
                                    m_AppEngine.CustomerMasterList(oTempCustomer.Code).Refresh()
                                    m_AppEngine.CustomerMasterList.Update()
                                Else
                                    m_AppEngine.CustomerMasterList.Add(oTempCustomer)
                                End If

                                'Pass the selected contact object to all other controls

                                m_Events.FireSendContactID(oTempCustomer.ContactID)

                            End If

                            If m_BObject.GetType Is oTempSupplier.GetType Then

                                'We will need to intialize the object passed as the wrong type when the Events routine fired
                                oTempSupplier = m_BObject

                                ' Same as the customer branch: an ID of 0 before Save means the
                                ' supplier is added to the cached list, otherwise its cached entry
                                ' is refreshed.
                                iContactID = oTempSupplier.ContactID

                                oTempSupplier.Save()

                                If iContactID <> 0 Then
                                    'update supplier object within the cAppengine object when saving the second step only
                                    m_AppEngine.SupplierMasterList(oTempSupplier.Code).Refresh()
                                    m_AppEngine.SupplierMasterList.Update()
                                Else
                                    m_AppEngine.SupplierMasterList.Add(oTempSupplier)
                                End If

                                'Pass the selected contact object to all other controls

                                m_Events.FireSendContactID(oTempSupplier.ContactID)

                            End If

                            If m_BObject.GetType Is oTempBank.GetType Then

                                'We will need to intialize the object passed as the wrong type when the Events routine fired
                                oTempBank = m_BObject

                                ' Same rule for banks. The cached bank list is only updated for an
                                ' existing bank, with no per-code refresh.
                                iContactID = oTempBank.ContactID

                                oTempBank.Save()

                                'Save the Bank Account info for this contact
                                'We may be updating existing details/adding new so need to feed the object with the data from screen
                                oTempBank.Accounts = Me.BankAccounts1.BankAccountList

                                If iContactID <> 0 Then

                                    'update bank object within the cAppengine object when saving the second step only
                                    m_AppEngine.BankMasterList.Update()

                                Else
                                    m_AppEngine.BankMasterList.Add(oTempBank)
                                End If

                                'Pass the selected contact object to all other controls

                                m_Events.FireSendContactID(oTempBank.ContactID)

                            End If

                            'Fire a save events so main screen will sort object and saved bool property
                            m_Events.FireSaveContact(m_BObject)

                            'Update the toolbar to worso only if we have just closed a contact with the save and close button pushed and update is recent changes list, not if form is being closed by user
                            If Not Me.ParentForm Is Nothing Then
                                ' If the parent is not a GenericForm, the freshly created one is
                                ' tested instead. The toolbar reset then depends on that new
                                ' form's FormClosing value.
                                Dim oGenForm As New GenericForm
                                If Me.ParentForm.GetType Is oGenForm.GetType Then
                                    oGenForm = CType(Me.ParentForm, GenericForm)
                                End If

                                ' The toolbar is reset only while the form is closing, not on an
                                ' ordinary save.
                                If oGenForm.FormClosing Then
                                    Dim oTB As New ToolbarMaster(m_AppEngine)
                                    oTB.ResetToolbar(m_BObject)
                                    oTB.Dispose()
                                    oGenForm = Nothing
                                End If
                            End If

                            If CloseForm Then
                                ' Only records the request. CloseSavedForm does the actual closing
                                ' when its event arrives.
                                m_closeForm = True
                            End If

                        End If

                    Else
                        'Step not complete
                        Return SaveReturnEnum.DataInvalid
                    End If

                Else

                    'bTestIfCanBeSaved parameter is true
                    Return SaveReturnEnum.DataCanBeSaved

                End If

            Else
                'This tab page is NOT active
            End If

        Else
            'm_oForms not set

        End If

        ' Also reached when no save was attempted because the form was not active.
        Return SaveReturnEnum.Succeeded

    End Function

    ''' <summary>
    ''' The handlers are attached to shared events on the Events type. Leaving them attached would
    ''' keep this disposed control reachable and let its handlers keep running on later events.
    ''' </summary>
    Private Sub pContactDetails_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        'remove event handlers
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnAfterSaveContactEvent, AddressOf SaveContact
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnBeforeSaveContactEvent, AddressOf BeforeSaveContact
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSelectionChangedEvent, AddressOf ContactSelectionChanged
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndCloseContactEvent, AddressOf SaveAndCloseContact
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndNewContact, AddressOf SaveAndNewContact
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveContact, AddressOf SaveContactOnly
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnRefeshContactCatListEvent, AddressOf LoadCategoryCombos
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnUpdateBankBalance, AddressOf BankBalanceUpdated
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSendNominalIDEvent, AddressOf HaveNewNominalID
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnCancelSave, AddressOf CancelSave
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNewActiveForm, AddressOf FormActivated
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnUpdateBalanceNowEvent, AddressOf UpdateBalanceNow
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnRefreshContactScreen, AddressOf RefreshContact
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnCloseSavedFormEvent, AddressOf CloseSavedForm
        m_OverrideChangesMade = False
    End Sub

    Protected Sub SaveContact(ByVal m_contact As Object)

        If Not m_oForms Is Nothing Then
            ' Renames the active form after a save. False marks it as not a new contact.
            ChangeFormName(CType(m_oForms.ActiveGenericForm, GenericForm), m_contact, False)
        End If


    End Sub

    Public Sub HaveNewNominalID(ByVal pNewNominalAccountID As Integer)
        Dim oTempBank As New cBank(m_ConnectionString)
        ' nominal account/bank only has a nominal object created
        If Not m_BObject Is Nothing Then
            ' Banks are skipped, and an ID of 0 is ignored. A nominal account is replaced only
            ' when the object already has one.
            If Not m_BObject.GetType Is oTempBank.GetType Then
                If Not pNewNominalAccountID = 0 Then
                    If Not m_BObject Is Nothing Then
                        If Not m_BObject.NominalAccount Is Nothing Then
                            If Not m_AppEngine Is Nothing Then
                                m_BObject.NominalAccount = m_AppEngine.GetNominalAccount(pNewNominalAccountID)
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Protected Sub SaveContactOnly()
        If Not m_oForms Is Nothing AndAlso m_oForms.ActiveGenericForm Is Me.ParentForm Then
            ' The follow-up only runs when the save really succeeded. It also runs when SaveData
            ' returned Succeeded without saving because the form was not active, which this outer
            ' check guards against.
            If SaveData(False) = SaveReturnEnum.Succeeded Then
                Dim oTempCustomer As New cCustomer(m_ConnectionString)
                Dim oTempSupplier As New cSupplier(m_ConnectionString)
                Dim oTempBank As New cBank(m_ConnectionString)

                m_ExistingContact = True

                ' Once saved, the contact's code can no longer be edited on this screen.
                If Not m_ContactCodesTextBox Is Nothing Then m_ContactCodesTextBox.Enabled = False

                'turn flag of as changes have now been saved
                b_ChangesMade = False

                'Add an object to the neirarchy so that the contact can be deleted from the database
                If m_BObject.GetType Is oTempCustomer.GetType Then
                    ' Keeps a reference to the saved object of the matching type so the contact
                    ' can later be deleted.
                    m_CopyCustomer = m_BObject
                End If

                If m_BObject.GetType Is oTempSupplier.GetType Then
                    m_CopySupplier = m_BObject
                End If

                If m_BObject.GetType Is oTempBank.GetType Then
                    m_CopyBank = m_BObject
                End If

            End If
        End If
    End Sub
    Protected Sub MakeReadOnly()

        GroupBox1.Enabled = False
        TabPage1.Enabled = False
        TabPage2.Enabled = False

    End Sub
    Protected Sub SaveAndCloseContact()

        Dim oFuncs As New BRAROZO.SME.Functions.Functions
        Dim bResult As Boolean
        bResult = True

        ' Creates the window manager on first use so the active-form check can run.
        If m_oForms Is Nothing Then m_oForms = New finWindowsManager(m_MDIParent)

        If Not Me.ParentForm Is Nothing Then
            If oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                ' Forces the save through. SaveData then clears the changes flag instead of
                ' relying on change detection, and CloseForm True arms m_closeForm.
                m_OverrideChangesMade = True
                SaveData(False, True, bResult)
            End If
        End If


    End Sub
    Protected Sub CloseSavedForm()
        Dim oFuncs As New BRAROZO.SME.Functions.Functions

        If Not Me.ParentForm Is Nothing Then
            If m_oForms Is Nothing Then m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
            If oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                ' Closes only if the last save set m_closeForm, so a failed save leaves the form
                ' open.
                If m_closeForm Then
                    Me.ParentForm.Close()
                End If

            End If
        End If

    End Sub
    Protected Sub SaveAndNewContact()

        Dim oFuncs As New BRAROZO.SME.Functions.Functions
        Dim bResult As Boolean
        Dim oTempCustomer As New cCustomer(m_ConnectionString)
        Dim oTempSupplier As New cSupplier(m_ConnectionString)
        Dim oTempBank As New cBank(m_ConnectionString)
        Dim oTemp As Object
        bResult = True

        If m_oForms Is Nothing Then m_oForms = New finWindowsManager(m_MDIParent)

        If Not Me.ParentForm Is Nothing Then
            If m_oForms.ActiveGenericForm Is Me.ParentForm Then
                m_OverrideChangesMade = True
                ' Any result except DataInvalid continues to reset the screen.
                If SaveData(False, False, bResult) <> SaveReturnEnum.DataInvalid Then

                    'Set the flag identifying a brand New contact
                    If m_BObject.GetType Is oTempCustomer.GetType Then
                        ' A blank object of the same type as the one just saved becomes the new
                        ' business object. The blank objects were created with the connection
                        ' string at the top of this method.
                        oTemp = oTempCustomer
                    End If

                    If m_BObject.GetType Is oTempSupplier.GetType Then
                        oTemp = oTempSupplier
                    End If

                    If m_BObject.GetType Is oTempBank.GetType Then
                        oTemp = oTempBank
                    End If

                    Me.NewContact = True

                    m_BObject = Nothing
                    m_BObject = oTemp


                    'Now clear all data boxes for a newly entered screen, simply remove existing data from screen and reload with default settings
                    ContactAddress1.Contact = oTemp
                    ' The address and bank controls are pointed at the blank object before the
                    ' screen is cleared and re-initialised.
                    ContactAddress1.DefaultContact = CType(oTemp, cContact).PrimaryContact

                    If Not BankAccounts1 Is Nothing Then
                        Me.BankAccounts1.ClearObjects()
                        BankAccounts1.BusinessObject = oTemp
                        ' Clears the nominal link so the new bank does not inherit the previous
                        ' bank's account.
                        Me.BankAccounts1.NominalCodes.AnalysisCodeToDisplay = ""
                        Me.BankAccounts1.NominalCodes.NominalIDAssociated = 0

                        Me.BankAccounts1.PopulateControl(oTemp)
                    End If

                    If Not Contact1 Is Nothing Then
                        Me.Contact1.BusinessObject = oTemp
                    End If

                    ClearScreenValues()
                    Initialise(oTemp)

                    If oTemp.GetType Is oTempBank.GetType Then
                        ' Banks open on the first tab.
                        Me.TabPage1.Select()
                        Me.TabPage1.Focus()
                    End If

                    ' update form name
                    ChangeFormName(CType(Me.ParentForm, GenericForm), oTemp, True)

                    ' Trade-term defaults are loaded only while ContactID is 0, and only for
                    ' customers and suppliers.
                    If m_BObject.ContactID = 0 Then 'Only set the credit/discount disabled on a brand NEW contact
                        ' set enabled property of TRADE terms
                        If m_BObject.GetType Is oTempCustomer.GetType Then LoadDefaults(DefaultsType.Customer)
                        If m_BObject.GetType Is oTempSupplier.GetType Then LoadDefaults(DefaultsType.Supplier)
                    End If

                    'Set the focus on codes control
                    m_ContactCodesTextBox.Enabled = True
                    m_ContactCodesTextBox.Focus()

                End If
            End If
        End If

    End Sub

    Protected Sub BeforeSaveContact(ByRef m_contact As Object)

        'When a changed has been made to the object, a flag is set so values can be extracted before the object is used in question
        GetUpdatedFields()

    End Sub
    Protected Sub ContactSelectionChanged(ByVal m_contact As Object)

        If Not m_oForms Is Nothing Then
            ' Only the active form reacts, so other open contact screens keep their data.
            If m_oForms.ActiveGenericForm Is Me.ParentForm Then
                Dim oTempContact As Object

                oTempContact = m_contact

                'Remove the contact summary tabe control so data does not clash with any other screens
                BusinessObject = oTempContact
                ' The summary and activity controls are dropped so the previous contact's balances
                ' and activity are not shown for the newly selected one.
                If Not ContactSummary Is Nothing Then
                    'remove panel for new customer/supplier selected
                    Me.TabPage2.Controls.Remove(Me.ContactSummary)
                    ContactSummary.Dispose()
                    ContactSummary = Nothing
                End If

                'Remove the aCivity control too
                If Not tcContactInfo Is Nothing Then
                    tcContactInfo.Controls.Remove(tabActivity)
                    If Not tabActivity Is Nothing Then
                        tabActivity.Controls.Remove(CustSuppActivity1)
                        If Not CustSuppActivity1 Is Nothing Then
                            CustSuppActivity1.Dispose()
                            CustSuppActivity1 = Nothing
                        End If
                        tabActivity.Dispose()
                        tabActivity = Nothing
                    End If
                End If

                'New code allowing contact script to run again whenever a user changed route but has more than one contact in the same step, remove displayed account balance values
                RemoveBankAccounts()
                RemoveCompactAddress()

                ' Rebuilds the screen without a specific contact after the old panels are removed.
                Initialise(Nothing)

            End If
        End If

    End Sub

#End Region


End Class
