' Turns toolbar clicks into application events and builds section toolbars from one shared pool of
' button tools. SetupStandardToolbar walks m_SuperCollection twice: first for the Category.Generic
' tools, then for the tools of one section's category. It registers each tool with the toolbars
' manager and places it on the target toolbar. The click handlers end in Fire calls on m_Events,
' so the real saving, opening, deleting and printing happens in whatever listens to those events.
' The new-contact paths build a cCustomer, cSupplier or cBank from m_ConnectionString and send it
' with the event, and GetButton returns a pooled tool by its key.
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Contact
Imports ToolBarXML = BRAROZO.SME.Codes.UI.Win.Tools

Partial Public Class Tools

#Region " Declarations "

#End Region

#Region " SetupStandardToolbar "
    ''' <summary>
    ''' Builds one toolbar as the common tools (Category.Generic) followed by the tools whose category
    ''' equals pCategory. Tools appear in the order they sit in m_SuperCollection, so reordering
    ''' that collection reorders every toolbar. Every item in the collection must be a
    ''' ButtonTool, because the typed For Each casts each element and throws on anything else.
    ''' </summary>
    Private Function SetupStandardToolbar(ByVal pCategory As Category, _
                                                    ByVal pToolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar, _
                                                    ByVal pToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager) As Object


        ' Inferred as Boolean from the True literal. It marks the first tool added in the current
        ' pass so that tool can start a group, and it is reset before the second pass so the
        ' section tools get their own first tool.
        Dim bFirstTime = True

        ' Starts as False by default and is never reset within the call. So at most one
        ' Company-tagged common tool per toolbar is promoted to a group start by the branch below.
        Dim bNewGroup As Boolean
        'Add common tools
        For Each lTool As Infragistics.Win.UltraWinToolbars.ButtonTool In m_SuperCollection
            ' Generic tools are taken whatever pCategory is, so every toolbar built through this
            ' method opens with the same common tools in the same order.
            If lTool.SharedProps.Category = Category.Generic Then
                ' The tool goes into the manager's collection before the toolbar refers to it.
                ' AddTool on the next line takes only a key, and that key is resolved against the
                ' manager's tools.
                pToolbarManager.Tools.Add(lTool)
                ' AddTool places an instance of the shared tool on this toolbar. InstanceProps set
                ' below change only this placement, while SharedProps such as Category belong to
                ' the tool wherever it appears.
                pToolbar.Tools.AddTool(lTool.Key)

                ' The first Company-tagged common tool starts a new visual group, and only
                ' that one, because bNewGroup is then set. Nothing earlier starts a group
                ' except the very first tool. Example: common tools A, B(Company), C(Company)
                ' give groups [A] [B C].
                If lTool.Tag = "Company" And bNewGroup = False And bFirstTime = False Then
                    ' IsFirstInGroup puts a group separator before this instance on this toolbar
                    ' only. The same tool on another toolbar keeps its own setting.
                    pToolbar.Tools(lTool.Key).InstanceProps.IsFirstInGroup = True
                    ' Setting the flag here stops any later Company-tagged common tool from
                    ' opening a further group in this call.
                    bNewGroup = True
                End If

                ' This test runs after the Company test, so the very first tool never sets
                ' bNewGroup. If it is itself tagged Company, the next Company tool still opens
                ' a group: A(Company), B(Company) give [A] [B].
                If bFirstTime Then
                    pToolbar.Tools(lTool.Key).InstanceProps.IsFirstInGroup = True
                    ' Cleared right after use, so within this pass only the first Generic tool is
                    ' marked through this branch.
                    bFirstTime = False
                End If
            End If
        Next lTool

        'Add Company specific tools
        bFirstTime = True
        ' bFirstTime was reset above so that the first category tool starts its own group,
        ' which separates the section tools from the common tools.
        For Each lTool As Infragistics.Win.UltraWinToolbars.ButtonTool In m_SuperCollection
            ' The tools whose SharedProps.Category equals pCategory are appended after all Generic
            ' tools, keeping their order in m_SuperCollection. Tools of other categories are
            ' skipped here.
            If lTool.SharedProps.Category = pCategory Then
                ' Same two-step registration as the common tools: the manager first, then the
                ' toolbar by key.
                pToolbarManager.Tools.Add(lTool)
                pToolbar.Tools.AddTool(lTool.Key)
                ' The first matching tool opens a new group, so a separator divides the common
                ' tools from the section tools. If no tool matches pCategory, the toolbar holds
                ' only the common tools and gets no extra separator.
                If bFirstTime Then
                    pToolbar.Tools(lTool.Key).InstanceProps.IsFirstInGroup = True
                    bFirstTime = False
                End If
            End If
        Next lTool
    End Function
#End Region

#Region " New Stuff "

    ''' <summary>
    ''' Handles a click anywhere on the New popup, but picks the action from the caption of the
    ''' popup's first tool, Tools(0), not from e.Tool. The result therefore depends on which tool
    ''' sits at index 0, not on which item was clicked.
    ''' </summary>
    Private Sub NewSuperPopup_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles NewSuperPopup.ToolClick

        ' Both guards leave the click doing nothing when the popup is Nothing or holds no tools,
        ' which is the case where Tools(0) would fail.
        If Not Me.NewSuperPopup Is Nothing Then
            If Me.NewSuperPopup.Tools.Count > 0 Then
                ' Select Case True runs only the first Case whose condition is True, so the order
                ' of the cases matters. A caption containing both Customer and Bank would create a
                ' customer.
                Select Case True
                    ' IndexOf returns a zero-based position, or -1 when the word is absent, and
                    ' the test is > 0. The word must therefore appear after the first character:
                    ' New Customer gives 4 and matches, while a caption that starts with Customer
                    ' gives 0 and does not.
                    Case Me.NewSuperPopup.Tools(0).UnderlyingTool.CaptionResolved.ToString.IndexOf("Customer") > 0
                        'Do the New Customer bit
                        Me.CreateNewCustomer()
                    ' Reached only when the caption has no Customer after its first character.
                    ' Like the Customer case, a new supplier object is created and sent with the
                    ' create-contact event.
                    Case Me.NewSuperPopup.Tools(0).UnderlyingTool.CaptionResolved.ToString.IndexOf("Supplier") > 0
                        'Do the New Supplier bit
                        Me.CreateNewSupplier()
                    Case Me.NewSuperPopup.Tools(0).UnderlyingTool.CaptionResolved.ToString.IndexOf("Bank") > 0
                        'Do the New Bank Bit
                        Me.CreateNewBank()
                    ' Company is tested after Customer, Supplier and Bank. A caption that reaches
                    ' this case fires the new-company event with no object attached.
                    Case Me.NewSuperPopup.Tools(0).UnderlyingTool.CaptionResolved.ToString.IndexOf("Company") > 0
                        'Do the New Company Bit
                        Me.CreateNewCompany()
                    ' Example: New Stock Item gives -1 for Customer, Supplier, Bank and Company,
                    ' then 4 for Stock, so the new-stock-item event fires here.
                    Case Me.NewSuperPopup.Tools(0).UnderlyingTool.CaptionResolved.ToString.IndexOf("Stock") > 0
                        'Do the New Stock Bit
                        Me.m_Events.FireStockNewItemEvent()
                    Case Me.NewSuperPopup.Tools(0).UnderlyingTool.CaptionResolved.ToString.IndexOf("Nominal") > 0
                        'Do the New Nominal Account Bit
                        Me.m_Events.FireNominalNewAccount()
                    ' The last two cases need the whole caption to match exactly, including case
                    ' and spacing. A caption that matches no case falls through the Select and
                    ' nothing happens.
                    Case Me.NewSuperPopup.Tools(0).UnderlyingTool.CaptionResolved.ToString = "New Manual Invoice"
                        'Do the New Manual Invoice Bit
                        Me.m_Events.FireCreateRemoteManualInvoice()
                    Case Me.NewSuperPopup.Tools(0).UnderlyingTool.CaptionResolved.ToString = "New Purchase Invoice"
                        'Do the New Purchase Invoice Bit
                        Me.m_Events.FireCreateRemotePurchaseInvoice()
                End Select
            End If
        End If

    End Sub

    ''' <summary>
    ''' Creates a new customer object bound to this instance's connection string and passes it with
    ''' the create-contact event. This class keeps no reference to it after the call returns.
    ''' </summary>
    Private Sub CreateNewCustomer()

        Dim newCustomer As BRAROZO.SME.Contact.cCustomer
        newCustomer = New BRAROZO.SME.Contact.cCustomer(Me.m_ConnectionString)
        Me.m_Events.FireCreateContactEvent(newCustomer)

    End Sub

    ''' <summary>
    ''' Same pattern as CreateNewCustomer with a supplier object. One create-contact event carries
    ''' customers, suppliers and banks alike, so the kind of contact travels only in the object's
    ''' class.
    ''' </summary>
    Private Sub CreateNewSupplier()

        Dim newSupplier As BRAROZO.SME.Contact.cSupplier
        newSupplier = New BRAROZO.SME.Contact.cSupplier(Me.m_ConnectionString)
        Me.m_Events.FireCreateContactEvent(newSupplier)

    End Sub

    ''' <summary>
    ''' Same pattern again with a bank object. The toolbar's bank buttons and the New popup's Bank
    ''' caption both reach the create-contact event through here.
    ''' </summary>
    Private Sub CreateNewBank()

        Dim newBank As BRAROZO.SME.Contact.cBank
        newBank = New BRAROZO.SME.Contact.cBank(Me.m_ConnectionString)
        Me.m_Events.FireCreateContactEvent(newBank)

    End Sub

    ''' <summary>
    ''' Unlike the contact creators, this builds no object first, so the new-company event carries
    ''' no data.
    ''' </summary>
    Private Sub CreateNewCompany()

        Me.m_Events.FireNewCompanyEvent()

    End Sub

    Private Sub EditCompany()

        Me.m_Events.FireEditCompany()

    End Sub

    ''' <summary>
    ''' The address add and delete events carry no arguments, so nothing here says which contact or
    ''' address they apply to.
    ''' </summary>
    Private Sub btNewAddress_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btNewAddress.ToolClick
        Me.m_Events.FireNewAddressEvent()
    End Sub

    Private Sub btDeleteAddress_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btDeleteAddress.ToolClick
        Me.m_Events.FireDeleteAddressEvent()
    End Sub

    ''' <summary>
    ''' Goes through CreateNewCustomer and so raises FireCreateContactEvent, the same as
    ''' btNewCustomer. The ForPopup variant below raises the remote event instead.
    ''' </summary>
    Private Sub btNewCustomerForNewBtn_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btNewCustomerForNewBtn.ToolClick
        Me.CreateNewCustomer()
    End Sub

    ''' <summary>
    ''' Builds the customer inline rather than calling CreateNewCustomer, because this path must
    ''' raise FireCreateRemoteContactEvent and not the create-contact event that CreateNewCustomer
    ''' fires.
    ''' </summary>
    Private Sub btNewCustomerForNewBtnForPopup_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btNewCustomerForNewBtnForPopup.ToolClick

        Dim newCustomer As BRAROZO.SME.Contact.cCustomer
        newCustomer = New BRAROZO.SME.Contact.cCustomer(Me.m_ConnectionString)
        Me.m_Events.FireCreateRemoteContactEvent(newCustomer)

    End Sub

    Private Sub btNewCustomer_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btNewCustomer.ToolClick
        Me.CreateNewCustomer()
    End Sub

    ''' <summary>
    ''' The customer, bank and supplier delete buttons all raise the same argument-less
    ''' FireDeleteContactEvent, so the event itself does not say which kind of contact is meant.
    ''' </summary>
    Private Sub btDeleteCustomer_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btDeleteCustomer.ToolClick
        Me.m_Events.FireDeleteContactEvent()
    End Sub

    ''' <summary>
    ''' The customer, bank and supplier open buttons likewise share FireViewContactEvent with no
    ''' arguments.
    ''' </summary>
    Private Sub btOpenExistingCustomer_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btOpenExistingCustomer.ToolClick
        Me.m_Events.FireViewContactEvent()
    End Sub

    ''' <summary>
    ''' Raises the save-and-close event first and the close-saved-form event second. The same
    ''' two-call order appears for bank transfers, stock, nominal accounts and nominal rates.
    ''' </summary>
    Private Sub btSaveCloseContact_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btSaveCloseContact.ToolClick
        Me.m_Events.FireSaveAndCloseContactEvent()

        Me.m_Events.FireCloseSavedFormEvent()
    End Sub

    ''' <summary>
    ''' Raises only the save-and-new event. No close-saved-form event follows, unlike the
    ''' save-and-close handler above.
    ''' </summary>
    Private Sub btSaveNewContact_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btSaveNewContact.ToolClick
        Me.m_Events.FireSaveAndNewContact()
    End Sub

    Private Sub btSaveContact_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btSaveContact.ToolClick
        Me.m_Events.FireSaveContact()
    End Sub

    ''' <summary>
    ''' Customer categories pass True and supplier categories pass False to the same
    ''' FireContactCategories. That flag is the only thing that tells the two requests apart.
    ''' </summary>
    Private Sub btCustomerCategories_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btCustomerCategories.ToolClick
        Me.m_Events.FireContactCategories(True)
    End Sub

    ''' <summary>
    ''' The save, save-and-close and abandon events for categories are shared by customers and
    ''' suppliers and take no flag. Only the opening call above distinguishes the two.
    ''' </summary>
    Private Sub btSaveAndCloseCustomerCategories_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btSaveAndCloseCustomerCategories.ToolClick
        Me.m_Events.FireSaveAndCloseContactCategories()
    End Sub

    Private Sub btSaveCustomerCategories_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btSaveCustomerCategories.ToolClick
        Me.m_Events.FireSaveContactCategories()
    End Sub

    Private Sub btAbandonCustomerCategoryChanges_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btAbandonCustomerCategoryChanges.ToolClick
        Me.m_Events.FireAbandonContactCategoryChanges()
    End Sub

    Private Sub btBankViewBankAccount_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btBankViewBankAccount.ToolClick
        Me.m_Events.FireViewBankAccountEvent()
    End Sub

    ''' <summary>
    ''' Raises a single save-and-close event for bank accounts, without the close-saved-form event
    ''' that the contact save-and-close adds.
    ''' </summary>
    Private Sub btBankSaveAndCloseBankAccount_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btBankSaveAndCloseBankAccount.ToolClick
        Me.m_Events.FireSaveAndCloseBankAccountEvent()
    End Sub

    ''' <summary>
    ''' Passes False to FireSaveBankAccountEvent. What the flag controls is decided by that event's
    ''' definition, not here.
    ''' </summary>
    Private Sub btBankSaveBankAccount_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btBankSaveBankAccount.ToolClick
        Me.m_Events.FireSaveBankAccountEvent(False)
    End Sub

    Private Sub btBankDeleteBankAccount_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btBankDeleteBankAccount.ToolClick
        Me.m_Events.FireDeleteBankAccountEvent()
    End Sub

    Private Sub btBankCloseListOfBankAccounts_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btBankCloseListOfBankAccounts.ToolClick
        Me.m_Events.FireCloseBankAccountsListEvent()
    End Sub

    ''' <summary>
    ''' Goes through CreateNewBank, so it raises the local create-contact event, while the ForPopup
    ''' handler below raises the remote one.
    ''' </summary>
    Private Sub btNewBank_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btNewBank.ToolClick
        Me.CreateNewBank()
    End Sub

    ''' <summary>
    ''' Same inline pattern as the customer popup handler: a new cBank on m_ConnectionString is sent
    ''' with FireCreateRemoteContactEvent.
    ''' </summary>
    Private Sub btNewBankForNewBtnForPopup_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btNewBankForNewBtnForPopup.ToolClick

        Dim newBank As BRAROZO.SME.Contact.cBank
        newBank = New BRAROZO.SME.Contact.cBank(Me.m_ConnectionString)
        Me.m_Events.FireCreateRemoteContactEvent(newBank)

    End Sub

    Private Sub btDeleteBank_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btDeleteBank.ToolClick
        Me.m_Events.FireDeleteContactEvent()
    End Sub

    Private Sub btOpenExistingBank_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btOpenExistingBank.ToolClick
        Me.m_Events.FireViewContactEvent()
    End Sub

    ''' <summary>
    ''' Starts reconciliation through FireBankReconcileEvent. The handlers in the Bank
    ''' Reconcilliation region raise the related BankRec events.
    ''' </summary>
    Private Sub btReconcile_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btReconcile.ToolClick
        Me.m_Events.FireBankReconcileEvent()
    End Sub

#Region " Bank Reconcilliation "
    ''' <summary>
    ''' Cancel raises only its own event and closes nothing itself.
    ''' </summary>
    Private Sub btReconcileCancel_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btReconcileCancel.ToolClick
        Me.m_Events.FireBankRecCancelEvent()
    End Sub

    ''' <summary>
    ''' Reconciliation save-and-close raises one event, with no FireCloseSavedFormEvent after it,
    ''' unlike the bank transfer save-and-close below.
    ''' </summary>
    Private Sub btReconcileSaveAndClose_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btReconcileSaveAndClose.ToolClick
        Me.m_Events.FireBankRecSaveAndCloseEvent()
    End Sub

    Private Sub btReconcilePrint_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btReconcilePrint.ToolClick
        Me.m_Events.FireBankRecPrintEvent()
    End Sub

    Private Sub btReconcileAdjustment_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btReconcileAdjustment.ToolClick
        Me.m_Events.FireBankRecAdjustmentEvent()
    End Sub

    Private Sub btReconcileSaveAndNew_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btReconcileSaveAndNew.ToolClick
        Me.m_Events.FireBankRecSaveAndNewEvent()
    End Sub

#End Region

#Region " Bank Transfer "

    ''' <summary>
    ''' Opens the transfer through FireBankTransferEvent. The handlers that follow raise the cancel,
    ''' save-and-close and save-and-new transfer events.
    ''' </summary>
    Private Sub btBankTransfer_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btBankTransfer.ToolClick
        Me.m_Events.FireBankTransferEvent()
    End Sub

    Private Sub btBankTransCancel_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btBankTransCancel.ToolClick
        Me.m_Events.FireBankTransCancelEvent()
    End Sub

    ''' <summary>
    ''' Same two-call order as the contact save-and-close: the transfer save-and-close event first,
    ''' then close-saved-form.
    ''' </summary>
    Private Sub btBankTransSaveAndClose_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btBankTransSaveAndClose.ToolClick
        Me.m_Events.FireBankTransSaveAndCloseEvent()
        Me.m_Events.FireCloseSavedFormEvent()
    End Sub

    Private Sub btBankTransSaveAndNew_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btBankTransSaveAndNew.ToolClick
        Me.m_Events.FireBankTransSaveAndNewEvent()
    End Sub

#End Region

    ''' <summary>
    ''' Raises the open-company event with no arguments, so nothing here says which company to open.
    ''' </summary>
    Private Sub btOpenCompany_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btOpenCompany.ToolClick
        Me.m_Events.FireOpenCompanyEvent()
    End Sub

    ''' <summary>
    ''' The toolbar, New-button and New-popup company buttons all end in CreateNewCompany. Unlike
    ''' customers, suppliers and banks, the popup has no remote variant.
    ''' </summary>
    Private Sub btNewCompany_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btNewCompany.ToolClick
        Me.CreateNewCompany()
    End Sub

    Private Sub btNewCompanyForNewBtnForPopup_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btNewCompanyForNewBtnForPopup.ToolClick
        Me.CreateNewCompany()
    End Sub

    Private Sub btNewCompanyForNewBtn_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btNewCompanyForNewBtn.ToolClick
        Me.CreateNewCompany()
    End Sub

    ''' <summary>
    ''' The Migrate and Register buttons raise the same FireRegisterMigrateCompanyEvent. The event
    ''' carries nothing that tells the two buttons apart.
    ''' </summary>
    Private Sub btMigrateCompany_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btMigrateCompany.ToolClick
        Me.m_Events.FireRegisterMigrateCompanyEvent()
    End Sub

    Private Sub btRenameCompany_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btRenameCompany.ToolClick
        Me.m_Events.FireRenameCompanyEvent()
    End Sub

    Private Sub btDeleteCompany_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btDeleteCompany.ToolClick
        Me.m_Events.FireDeleteCompanyEvent()
    End Sub

    Private Sub btRegisterCompany_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btRegisterCompany.ToolClick
        Me.m_Events.FireRegisterMigrateCompanyEvent()
    End Sub

    ''' <summary>
    ''' Goes through CreateNewSupplier, raising the local create-contact event.
    ''' </summary>
    Private Sub btNewSupplier_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btNewSupplier.ToolClick
        Me.CreateNewSupplier()
    End Sub

    Private Sub btNewSupplierForNewBtn_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btNewSupplierForNewBtn.ToolClick
        Me.CreateNewSupplier()
    End Sub

    ''' <summary>
    ''' Builds a cSupplier inline so that it can raise FireCreateRemoteContactEvent, matching the
    ''' customer and bank popup handlers.
    ''' </summary>
    Private Sub btNewSupplierForNewBtnForPopup_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btNewSupplierForNewBtnForPopup.ToolClick

        Dim newSupplier As BRAROZO.SME.Contact.cSupplier
        newSupplier = New BRAROZO.SME.Contact.cSupplier(Me.m_ConnectionString)
        Me.m_Events.FireCreateRemoteContactEvent(newSupplier)

    End Sub

    Private Sub btDeleteSupplier_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btDeleteSupplier.ToolClick
        Me.m_Events.FireDeleteContactEvent()
    End Sub

    Private Sub btOpenExistingSupplier_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btOpenExistingSupplier.ToolClick
        Me.m_Events.FireViewContactEvent()
    End Sub

    ''' <summary>
    ''' Passes False, the supplier side of the shared FireContactCategories flag. The customer
    ''' categories button passes True.
    ''' </summary>
    Private Sub btSupplierCategories_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btSupplierCategories.ToolClick
        Me.m_Events.FireContactCategories(False)
    End Sub

    ''' <summary>
    ''' Abandon, save-and-close and save for supplier categories raise exactly the same events as
    ''' the customer category buttons.
    ''' </summary>
    Private Sub btAbandonSupplierCategoryChanges_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btAbandonSupplierCategoryChanges.ToolClick
        Me.m_Events.FireAbandonContactCategoryChanges()
    End Sub

    Private Sub btSaveAndCloseSupplierCategories_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btSaveAndCloseSupplierCategories.ToolClick
        Me.m_Events.FireSaveAndCloseContactCategories()
    End Sub

    Private Sub btSaveSupplierCategories_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btSaveSupplierCategories.ToolClick
        Me.m_Events.FireSaveContactCategories()
    End Sub

#Region " Stocks "

    ''' <summary>
    ''' One handler serves three buttons through a multi-item Handles clause. Whichever is clicked,
    ''' the same new-stock-item event fires, and sender, which is unused here, is the only thing
    ''' that would tell them apart.
    ''' </summary>
    Private Sub btNewStock_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btNewStock.ToolClick, _
    btNewStockForNewBtn.ToolClick, btNewStockForNewBtnForPopup.ToolClick
        Me.m_Events.FireStockNewItemEvent()
    End Sub

    Private Sub btOpenStock_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btOpenStock.ToolClick
        Me.m_Events.FireStockOpenItemEvent()
    End Sub

    Private Sub btSaveStock_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btSaveStock.ToolClick
        Me.m_Events.FireStockSaveItemEvent()
    End Sub

    ''' <summary>
    ''' Deletes through FireStockDeleteItemEvent, which is separate from FireStockDeleteRow raised
    ''' by btDeleteStockRow below.
    ''' </summary>
    Private Sub btDeleteStock_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btDeleteStock.ToolClick
        Me.m_Events.FireStockDeleteItemEvent()
    End Sub

    Private Sub btGoodsReceived_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btGoodsReceived.ToolClick
        Me.m_Events.FireStockGoodReceivedEvent()
    End Sub

    Private Sub btGoodsDispatched_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btGoodsDispatched.ToolClick
        Me.m_Events.FireStockGoodsDispatchedEvent()
    End Sub

    Private Sub btStockCodeTables_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btStockCodeTables.ToolClick
        Me.m_Events.FireStockViewCodeTablesEvent()
    End Sub


    Private Sub btDeleteStockRow_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btDeleteStockRow.ToolClick
        Me.m_Events.FireStockDeleteRow()
    End Sub

    ''' <summary>
    ''' Same two-call order: the stock save-and-close event, then close-saved-form.
    ''' </summary>
    Private Sub btSaveAndCloseStock_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btSaveAndCloseStock.ToolClick
        Me.m_Events.FireStockSaveAndCloseEvent()
        Me.m_Events.FireCloseSavedFormEvent()
    End Sub

    Private Sub btSaveAndNewStock_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btSaveAndNewStock.ToolClick
        Me.m_Events.FireStockSaveAndNewEvent()
    End Sub

    ''' <summary>
    ''' The stock cancel button raises the abandon-changes event rather than a separate cancel
    ''' event.
    ''' </summary>
    Private Sub btStockCancel_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btStockCancel.ToolClick
        Me.m_Events.FireStockAbandonChangesEvent()
    End Sub

#End Region
    ''' <summary>
    ''' Journals save-and-close raises one event, with no close-saved-form event after it.
    ''' </summary>
    Private Sub btSaveAndCloseJournals_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btSaveAndCloseJournals.ToolClick
        Me.m_Events.FireJournalSaveAndCloseEvent()
    End Sub

    Private Sub btClearJournals_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btClearJournals.ToolClick
        Me.m_Events.FireJournalsClearEvent()
    End Sub

    Private Sub btSaveAndNewJournals_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btSaveAndNewJournals.ToolClick
        Me.m_Events.FireJournalSaveAndNewEvent()
    End Sub

#Region " Nominal Accounts "

    ''' <summary>
    ''' A multi-item Handles clause again: the toolbar, New-button and New-popup nominal buttons all
    ''' raise FireNominalNewAccount, the same event the New popup's Nominal caption fires.
    ''' </summary>
    Private Sub btNewNominalAcc_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btNewNominalAcc.ToolClick, _
    btNewNominalAccForNewBtnForPopup.ToolClick, btNewNominalAccForNewBtn.ToolClick
        Me.m_Events.FireNominalNewAccount()
    End Sub

    Private Sub btOpenNominalAcc_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btOpenNominalAcc.ToolClick
        Me.m_Events.FireNominalOpenAccount()
    End Sub

    Private Sub btSaveNominalAcc_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btSaveNominalAcc.ToolClick
        Me.m_Events.FireNominalSaveAccount()
    End Sub

    Private Sub btDeleteNominalAcc_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btDeleteNominalAcc.ToolClick
        Me.m_Events.FireNominalDeleteAccount()
    End Sub

    ''' <summary>
    ''' Same two-call order: the nominal save-and-close event, then close-saved-form.
    ''' </summary>
    Private Sub btSaveAndCloseNominalAcc_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btSaveAndCloseNominalAcc.ToolClick
        Me.m_Events.FireNominalSaveAndCloseAccount()
        Me.m_Events.FireCloseSavedFormEvent()
    End Sub

    Private Sub btSaveAndNewNominalAcc_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btSaveAndNewNominalAcc.ToolClick
        Me.m_Events.FireNominalSaveAndNewAccount()
    End Sub

    Private Sub btListNominalAccounts_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btListNominalAccounts.ToolClick
        Me.m_Events.FireNominalListAccounts()
    End Sub

    ''' <summary>
    ''' Nominal cancel raises the abandon-changes event, mirroring the stock cancel handler.
    ''' </summary>
    Private Sub btNominalCancel_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btNominalCancel.ToolClick
        Me.m_Events.FireNominalAbandonChangesEvent()
    End Sub

#End Region

#Region " Fixed Assets "

    ''' <summary>
    ''' This region also holds the partners button. Both handlers raise argument-less new events.
    ''' </summary>
    Private Sub btFixedAssetsNew_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btFixedAssetsNew.ToolClick
        Me.m_Events.FireNewFixedAssets()
    End Sub

    Private Sub btPartnersNew_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btPartnersNew.ToolClick
        Me.m_Events.FireNewPartners()
    End Sub

#End Region

#Region " Nominal Rates "

    ''' <summary>
    ''' Abandon and save for nominal rates raise their own events and close nothing themselves.
    ''' </summary>
    Private Sub btNominalRatesAbandon_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btNominalRatesAbandon.ToolClick
        Me.m_Events.FireAbandonNominalRates()
    End Sub

    Private Sub btNominalRatesSave_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btNominalRatesSave.ToolClick
        Me.m_Events.FireSaveNominalRates()
    End Sub

    ''' <summary>
    ''' Same two-call order: save-and-close nominal rates, then close-saved-form.
    ''' </summary>
    Private Sub btNominalRatesSaveClose_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btNominalRatesSaveClose.ToolClick
        Me.m_Events.FireSaveAndCloseNominalRates()
        Me.m_Events.FireCloseSavedFormEvent()
    End Sub

    Private Sub btNominalRatesSaveNew_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btNominalRatesSaveNew.ToolClick
        Me.m_Events.FireSaveAndNewNominalRates()
    End Sub

#End Region

#Region " Invoices "

    ''' <summary>
    ''' The invoice save buttons are split between goods-or-service events and manual-or-purchase
    ''' events. None of the four save handlers in this region raises FireCloseSavedFormEvent.
    ''' </summary>
    Private Sub btSaveAndNewGoodsOrServiceInvoice_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btSaveAndNewGoodsOrServiceInvoice.ToolClick
        Me.m_Events.FireSaveAndNewGoodsOrServiceInvoice()
    End Sub

    Private Sub btSaveAndCloseGoodsOrServiceInvoice_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btSaveAndCloseGoodsOrServiceInvoice.ToolClick
        Me.m_Events.FireSaveAndCloseGoodsOrServiceInvoice()
    End Sub

    Private Sub btSaveAndNewManualOrPurchaseInvoice_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btSaveAndNewManualOrPurchaseInvoice.ToolClick
        Me.m_Events.FireSaveAndNewManualOrPurchaseInvoice()
    End Sub

    Private Sub btSaveAndCloseManualOrPurchaseInvoice_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btSaveAndCloseManualOrPurchaseInvoice.ToolClick
        Me.m_Events.FireSaveAndCloseManualOrPurchaseInvoice()
    End Sub

    ''' <summary>
    ''' Abandon is likewise split by invoice kind, so each toolbar must carry the abandon button
    ''' that matches its invoice form.
    ''' </summary>
    Private Sub btAbandonManualOrPurchaseInvoice_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btAbandonManualOrPurchaseInvoice.ToolClick

        Me.m_Events.FireAbandonManualOrPurchaseInvoice()

    End Sub

    Private Sub btAbandonGoodsOrServiceInvoice_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btAbandonGoodsOrServiceInvoice.ToolClick
        Me.m_Events.FireAbandonGoodsOrServiceInvoice()
    End Sub

#End Region

#Region " Invoice List "

    ''' <summary>
    ''' These invoice list buttons raise list-specific events that take no arguments, so none of
    ''' them names the selected invoice.
    ''' </summary>
    Private Sub btOpenOnInvoiceList_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btOpenOnInvoiceList.ToolClick
        Me.m_Events.FireOpenOnInvoiceList()
    End Sub

    Private Sub btCancelOnInvoiceList_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btCancelOnInvoiceList.ToolClick
        Me.m_Events.FireCancelOnInvoiceList()
    End Sub

    Private Sub btModifyOnInvoiceList_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btModifyOnInvoiceList.ToolClick
        Me.m_Events.FireModifyOnInvoiceList()
    End Sub

    ''' <summary>
    ''' The handler name says InvoiceList, but the Handles clause wires it to
    ''' btPrintInvoiceOnInvoiceList. The Handles clause is what binds it.
    ''' </summary>
    Private Sub btPrintInvoiceInvoiceList_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btPrintInvoiceOnInvoiceList.ToolClick
        Me.m_Events.FirePrintInvoiceOnInvoiceList()
    End Sub

    Private Sub btPrintBatchInvoiceList_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btPrintBatchOnInvoiceList.ToolClick
        Me.m_Events.FirePrintBatchOnInvoiceList()
    End Sub

    ''' <summary>
    ''' The invoice list, audit trails, customer list, supplier list and invoice list report buttons
    ''' all raise the one FireExportToExcel, with no argument naming the grid to export.
    ''' </summary>
    Private Sub btExportToExcelOnInvoiceList_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btExportToExcelOnInvoiceList.ToolClick
        Me.m_Events.FireExportToExcel()
    End Sub

    ''' <summary>
    ''' Raises the net calculation as an event, so the arithmetic runs in the listener and not in
    ''' this class.
    ''' </summary>
    Private Sub btCalculateInvoiceNet_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btCalculateInvoiceNet.ToolClick
        Me.m_Events.FireCalculateInvoiceNetEvent()
    End Sub

#End Region

#Region " Reports "

    ''' <summary>
    ''' Each stock report button raises its own report event. Neither passes filter values.
    ''' </summary>
    Private Sub btReportStockCodesList_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btReportStockCodesList.ToolClick
        Me.m_Events.FireReportStockCodesList()
    End Sub

    Private Sub btReportStockCodesListPerBin_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btReportStockCodesListPerBin.ToolClick
        Me.m_Events.FireReportStockCodesListPerBin()
    End Sub

#End Region

#Region " Audit Trails "

    ''' <summary>
    ''' The audit trails grid and report each have their own close event, so closing one does not
    ''' raise the other's event.
    ''' </summary>
    Private Sub btCloseAuditTrailsGrid_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btCloseAuditTrailsGrid.ToolClick
        Me.m_Events.FireCloseAuditTrailsGrid()
    End Sub

    Private Sub btCloseAuditTrailsReport_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btCloseAuditTrailsReport.ToolClick
        Me.m_Events.FireCloseAuditTrailsReport()
    End Sub

    Private Sub btViewAuditTrailsReport_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btViewAuditTrailsReport.ToolClick
        Me.m_Events.FireViewAuditTrailsReport()
    End Sub

    Private Sub btPrintAuditTrailsReport_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btPrintAuditTrailsReport.ToolClick
        Me.m_Events.FirePrintAuditTrailsReport()
    End Sub

    ''' <summary>
    ''' The new audit trails report is wired here only to its New-popup button.
    ''' </summary>
    Private Sub btNewAuditTrailsReportForNewBtnForPopup_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btNewAuditTrailsReportForNewBtnForPopup.ToolClick
        Me.m_Events.FireNewAuditTrailsReport()
    End Sub

    Private Sub btExportAuditTrailsToExcel_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btExportAuditTrailsToExcel.ToolClick
        Me.m_Events.FireExportToExcel()
    End Sub

#End Region

#Region " Customer List "

    ''' <summary>
    ''' The customer list follows the audit trails pattern: separate close events for the grid and
    ''' the report, plus view, print and the shared export.
    ''' </summary>
    Private Sub btCloseCustomerListGrid_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btCloseCustomerListGrid.ToolClick
        Me.m_Events.FireCloseCustomerListGrid()
    End Sub

    Private Sub btCloseCustomerListReport_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btCloseCustomerListReport.ToolClick
        Me.m_Events.FireCloseCustomerListReport()
    End Sub

    Private Sub btViewCustomerListReport_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btViewCustomerListReport.ToolClick
        Me.m_Events.FireViewCustomerListReport()
    End Sub

    Private Sub btPrintCustomerListReport_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btPrintCustomerListReport.ToolClick
        Me.m_Events.FirePrintCustomerListReport()
    End Sub

    Private Sub btExportCustomerListToExcel_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btExportCustomerListToExcel.ToolClick
        Me.m_Events.FireExportToExcel()
    End Sub

#End Region

#Region " Supplier List "

    ''' <summary>
    ''' The supplier list uses the same grid and report pattern as the customer list, with
    ''' supplier-specific events.
    ''' </summary>
    Private Sub btCloseSupplierListGrid_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btCloseSupplierListGrid.ToolClick
        Me.m_Events.FireCloseSupplierListGrid()
    End Sub

    Private Sub btCloseSupplierListReport_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btCloseSupplierListReport.ToolClick
        Me.m_Events.FireCloseSupplierListReport()
    End Sub

    Private Sub btViewSupplierListReport_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btViewSupplierListReport.ToolClick
        Me.m_Events.FireViewSupplierListReport()
    End Sub

    Private Sub btPrintSupplierListReport_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btPrintSupplierListReport.ToolClick
        Me.m_Events.FirePrintSupplierListReport()
    End Sub

    Private Sub btExportSupplierListToExcel_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btExportSupplierListToExcel.ToolClick
        Me.m_Events.FireExportToExcel()
    End Sub

#End Region

#Region " Invoice List "

    ''' <summary>
    ''' A second region with the same Invoice List title holds the grid and report pair, separate
    ''' from the invoice list actions above.
    ''' </summary>
    Private Sub btCloseInvoiceListGrid_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btCloseInvoiceListGrid.ToolClick
        Me.m_Events.FireCloseInvoiceListGrid()
    End Sub

    Private Sub btCloseInvoiceListReport_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btCloseInvoiceListReport.ToolClick
        Me.m_Events.FireCloseInvoiceListReport()
    End Sub

    Private Sub btViewInvoiceListReport_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btViewInvoiceListReport.ToolClick
        Me.m_Events.FireViewInvoiceListReport()
    End Sub

    Private Sub btPrintInvoiceListReport_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btPrintInvoiceListReport.ToolClick
        Me.m_Events.FirePrintInvoiceListReport()
    End Sub

    Private Sub btExportInvoiceListToExcel_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btExportInvoiceListToExcel.ToolClick
        Me.m_Events.FireExportToExcel()
    End Sub
#End Region

#Region " Receipt "

    ''' <summary>
    ''' Receipt save-and-close raises one event, with no close-saved-form event after it.
    ''' </summary>
    Private Sub btSaveAndCloseReceipt_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btSaveAndCloseReceipt.ToolClick
        Me.m_Events.FireSaveAndCloseReceipt()
    End Sub

    Private Sub btSaveAndNewReceipt_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btSaveAndNewReceipt.ToolClick
        Me.m_Events.FireSaveAndNewReceipt()
    End Sub

    ''' <summary>
    ''' Clearing a receipt is its own event, separate from save-and-new.
    ''' </summary>
    Private Sub btClearReceipt_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btClearReceipt.ToolClick
        Me.m_Events.FireClearReceipt()
    End Sub

    Private Sub autoAllocateReceipt_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles autoAllocateReceipt.ToolClick
        Me.m_Events.FireAutoAllocateReceiptEvent()
    End Sub

    ''' <summary>
    ''' The event name is spelled Unallocate while the button is withdrawUnallocatedReceipt. Search
    ''' for both spellings when tracing this path.
    ''' </summary>
    Private Sub withdrawUnallocatedReceipt_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles withdrawUnallocatedReceipt.ToolClick
        Me.m_Events.FireWithdrawUnallocateReceiptEvent()
    End Sub

    Private Sub endPayslipReceipt_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles endPayslipReceipt.ToolClick
        Me.m_Events.FireEndPayslipReceiptEvent()
    End Sub

#End Region

#Region " Opening Balances "

    ''' <summary>
    ''' The opening balances buttons raise their own save-and-new, save-and-close and abandon
    ''' events. Save-and-close is not followed by close-saved-form.
    ''' </summary>
    Private Sub btSaveAndNewOpeningBalances_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btSaveAndNewOpeningBalances.ToolClick
        Me.m_Events.FireSaveAndNewOpeningBalances()
    End Sub

    Private Sub btSaveAndCloseOpeningBalances_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btSaveAndCloseOpeningBalances.ToolClick
        Me.m_Events.FireSaveAndCloseOpeningBalances()


    End Sub

    Private Sub btAbandonOpeningBalances_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btAbandonOpeningBalances.ToolClick
        Me.m_Events.FireAbandonOpeningBalances()

    End Sub

#End Region

#End Region


    ''' <summary>
    ''' Looks up a pooled tool by key in m_SuperCollection and returns that same object, the one
    ''' SetupStandardToolbar places on toolbars. Changes to its SharedProps therefore show
    ''' everywhere the tool appears. When m_SuperCollection is Nothing, execution reaches End
    ''' Function and the caller gets Nothing.
    ''' </summary>
    Public Function GetButton(ByVal pButtonKey As String) As Infragistics.Win.UltraWinToolbars.ButtonTool
        Dim superButton As Infragistics.Win.UltraWinToolbars.ButtonTool

        ' Only the collection itself is checked here. What happens for a key that is not in it
        ' depends on m_SuperCollection's indexer.
        If Not IsNothing(m_SuperCollection) Then
            superButton = m_SuperCollection(pButtonKey)

            Return superButton
        End If
    End Function

End Class
