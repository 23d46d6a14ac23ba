' Handles the main window's menu and toolbar clicks: most handlers first switch the explorer bar
' to the matching group with SelectGroup, then build a child form and hand it to the shared
' windows manager m_oForms. Most child forms receive the shared application engine appFinancials
' and m_oForms, and several also get the standard toolbar and toolbar manager. Some handlers call
' m_oForms.OpenForm before CreateForm and create a new form only when OpenForm returns False; the
' others call CreateForm on every click. Company creation and migration are limited by a licence
' company count, and migration continues through the MigrationFileSelected and MigrationFinished
' events of the oRegisterComp and oCompCreationWizard fields. Nominal ledger entries check
' NominalPasswordFailed first.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Stock.UI.Win
Imports BRAROZO.SME.Invoice
Imports BRAROZO.SME.Stock
Imports BRAROZO.SME.UI.Win
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME.Ledger.UI.Win
Imports BRAROZO.SME.Contact
Imports ContactTypeIndex = BRAROZO.SME.Functions.ContactTypeIndex
Imports BRAROZO.SME.Contact.UI.Win
Imports BRAROZO.SME.Reports.UI.Win
Imports agreementIndex = BRAROZO.SME.Functions.AgreementIndex
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.CustomExceptions
Imports ADODB
Imports CrystalDecisions.Shared
Imports BRAROZO.SME.Reports.UI
Imports BRAROZO.SME.Contact.UI
Imports BRAROZO.SME.Controls.Extended
Imports BRAROZO.SME.Codes.UI.Win
Imports brarozo.torlator.ExceptionHandler
Imports Infragistics.Win


Partial Public Class FinApp
    Inherits System.Windows.Forms.Form



#Region " Windows Form Designer generated code "
#End Region


    ''' <summary>
    ''' Opens bank receipts on the sales ledger, which is set both in the constructor and through
    ''' the Ledger property. The payment handler below differs only in using Purchase, the
    ''' BankPayments duplicate type and its caption.
    ''' </summary>
    Private Sub BankMenuBankReceipt_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles BankMenuBankReceipt.ToolClick
        SelectGroup(ExGroups.Banks)
        Dim myForm As New BankReceiptsAndPayments(appFinancials.ConnectionBroker, BankReceiptsAndPayments.enumLedgerType.Sales)

        With myForm
            .Ledger = BankReceiptsAndPayments.enumLedgerType.Sales
            .ConnectString = appFinancials.ConnectionBroker
            .AppEngine = appFinancials
            .Toolbar = tStandardMenuBar
            .ToolbarManager = UltraToolbarsManager1
            .WindowsManager = m_oForms

            ' StringConstants supplies the NO_GUID key for the OpenForm lookup below.
            Dim strConsts As New StringConstants

            ' When m_oForms is Nothing this handler shows nothing, because it does not create a
            ' windows manager the way the reconciliation and transfer handlers do.
            If Not m_oForms Is Nothing Then
                ' The form's Name and the BankReceipts duplicate type are the lookup keys. Only a
                ' False result leads to CreateForm, which places the form under the Banks group
                ' with the Introduction and ShowAllTabs tab settings.
                If m_oForms.OpenForm(strConsts.NO_GUID, myForm.Name, DuplicateFormTypes.BankReceipts) = False Then
                    m_oForms.CreateForm(myForm, ExGroups.Banks, "Bank Receipts", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.BankReceipts)
                Else
                    ' OpenForm returned True, so this instance is never passed to the manager; it
                    ' is disposed and the reference cleared.
                    myForm.Dispose()
                    myForm = Nothing
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Bank payments use the Purchase ledger type and the BankPayments duplicate type, and
    ''' otherwise follow the receipts handler step for step.
    ''' </summary>
    Private Sub BankMenuBankPayment_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles BankMenuBankPayment.ToolClick
        SelectGroup(ExGroups.Banks)
        Dim myForm As New BankReceiptsAndPayments(appFinancials.ConnectionBroker, BankReceiptsAndPayments.enumLedgerType.Purchase)

        With myForm
            .Ledger = BankReceiptsAndPayments.enumLedgerType.Purchase
            .ConnectString = appFinancials.ConnectionBroker
            .AppEngine = appFinancials
            .Toolbar = tStandardMenuBar
            .ToolbarManager = UltraToolbarsManager1
            .WindowsManager = m_oForms

            Dim strConsts As New StringConstants

            If Not m_oForms Is Nothing Then
                If m_oForms.OpenForm(strConsts.NO_GUID, myForm.Name, DuplicateFormTypes.BankPayments) = False Then
                    m_oForms.CreateForm(myForm, ExGroups.Banks, "Bank Payments", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.BankPayments)
                Else
                    myForm.Dispose()
                    myForm = Nothing
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Uses ReceiptsAndPayments rather than BankReceiptsAndPayments, with the Purchase ledger, the
    ''' MakePayments duplicate type and the caption "Purchase Payments".
    ''' </summary>
    Private Sub BankMenuMakePayment_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles BankMenuMakePayment.ToolClick
        SelectGroup(ExGroups.Banks)
        Dim myForm As New ReceiptsAndPayments(appFinancials.ConnectionBroker, ReceiptsAndPayments.enumLedgerType.Purchase)

        With myForm
            .Ledger = ReceiptsAndPayments.enumLedgerType.Purchase
            .ConnectString = appFinancials.ConnectionBroker
            .AppEngine = appFinancials
            .Toolbar = tStandardMenuBar
            .ToolbarManager = UltraToolbarsManager1
            .WindowsManager = m_oForms

            Dim strConsts As New StringConstants
            If Not m_oForms Is Nothing Then
                If m_oForms.OpenForm(strConsts.NO_GUID, myForm.Name, DuplicateFormTypes.MakePayments) = False Then
                    m_oForms.CreateForm(myForm, ExGroups.Banks, "Purchase Payments", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.MakePayments)
                Else
                    myForm.Dispose()
                    myForm = Nothing
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' The bank account list gets no toolbar or toolbar manager. MDIParent is set to this window,
    ''' and it uses DuplicateFormTypes.None. When OpenForm returns True, the new instance is simply
    ''' not used.
    ''' </summary>
    Private Sub BankMenuListBankAccounts_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles BankMenuListBankAccounts.ToolClick
        SelectGroup(ExGroups.Banks)
        Dim myForm As New ListBankAccounts

        Dim strConsts As New StringConstants

        myForm.WindowsManager = m_oForms
        myForm.AppEngine = appFinancials
        myForm.MDIParent = Me
        If Not m_oForms Is Nothing Then
            If m_oForms.OpenForm(strConsts.NO_GUID, myForm.Name, DuplicateFormTypes.None) = False Then
                m_oForms.CreateForm(myForm, ExGroups.Banks, "List Bank Accounts", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.None)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike the handlers above, this one creates m_oForms from ParentForm when it is missing, so
    ''' the Nothing check further down always passes.
    ''' </summary>
    Private Sub BankMenuReconcile_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles BankMenuReconcile.ToolClick
        Dim myForm As New BankReconciliation
        SelectGroup(ExGroups.Banks)
        If m_oForms Is Nothing Then
            m_oForms = New finWindowsManager(Me.ParentForm)
        End If
        myForm.setAppEngine = appFinancials
        ' Fill docking makes the form take up the whole of its container.
        myForm.Dock = DockStyle.Fill
        With myForm
            .Toolbar = tStandardMenuBar
            .ToolbarManager = UltraToolbarsManager1
            .WindowsManager = m_oForms
            Dim strConsts As New StringConstants

            If Not m_oForms Is Nothing Then
                If m_oForms.OpenForm(strConsts.NO_GUID, .Name, DuplicateFormTypes.None) = False Then
                    m_oForms.CreateForm(myForm, ExGroups.Banks, "Bank Reconciliation", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.None)
                End If

            End If
        End With
    End Sub

    ''' <summary>
    ''' Like reconciliation, this handler creates m_oForms when it is missing. In the CreateForm
    ''' call, "Bank Transfer" goes in the argument where the other handlers pass "NO GUID".
    ''' </summary>
    Private Sub BankMenuTransferMoney_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles BankMenuTransferMoney.ToolClick
        SelectGroup(ExGroups.Banks)
        Dim myForm As New BankTransfer
        If m_oForms Is Nothing Then
            m_oForms = New finWindowsManager(Me.ParentForm)
        End If

        myForm.setAppEngine = appFinancials
        myForm.Dock = DockStyle.Fill
        myForm.WindowsManager = m_oForms
        myForm.Toolbar = tStandardMenuBar
        myForm.ToolbarManager = UltraToolbarsManager1

        With myForm
            Dim strConsts As New StringConstants

            If Not m_oForms Is Nothing Then
                If m_oForms.OpenForm(strConsts.NO_GUID, myForm.Name, DuplicateFormTypes.None) = False Then
                    m_oForms.CreateForm(myForm, ExGroups.Banks, "Bank Transfer", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "Bank Transfer", DuplicateFormTypes.None)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' The company menu handlers from here to the Vat statistics item only switch the explorer bar
    ''' to the Companies group; they open no form.
    ''' </summary>
    Private Sub CompanyMenuCreateNewFAsset_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles CompanyMenuCreateNewFAsset.ToolClick
        SelectGroup(ExGroups.Companies)
    End Sub

    Private Sub CompanyMenuCreatePartner_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles CompanyMenuCreatePartner.ToolClick
        SelectGroup(ExGroups.Companies)
    End Sub

    Private Sub CompanyMenuListFAssets_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles CompanyMenuListFAssets.ToolClick
        SelectGroup(ExGroups.Companies)
    End Sub

    Private Sub CompanyMenuListPartners_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles CompanyMenuListPartners.ToolClick
        SelectGroup(ExGroups.Companies)
    End Sub

    Private Sub CompanyMenuVatPeriodEnd_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles CompanyMenuVatPeriodEnd.ToolClick
        SelectGroup(ExGroups.Companies)
    End Sub

    Private Sub CompanyMenuVatReport_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles CompanyMenuVatReport.ToolClick
        SelectGroup(ExGroups.Companies)
    End Sub

    Private Sub CompanyMenuVatStats_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles CompanyMenuVatStats.ToolClick
        SelectGroup(ExGroups.Companies)
    End Sub

    ''' <summary>
    ''' The generic ListContacts form is made customer-specific only through its BusinessObject, a
    ''' cCustomer built on the current connectionstring. OpenForm is not consulted, so each click
    ''' creates another list form.
    ''' </summary>
    Private Sub CustomerMenuListCustomers_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles CustomerMenuListCustomers.ToolClick
        SelectGroup(ExGroups.Customers)
        Dim BusinessObject As cCustomer
        Dim frmListContacts As New ListContacts
        BusinessObject = New cCustomer(connectionstring)
        frmListContacts.WindowsManager = m_oForms
        frmListContacts.UseListView = False
        frmListContacts.AppEngine = appFinancials
        frmListContacts.BusinessObject = BusinessObject
        m_oForms.CreateForm(frmListContacts, ExGroups.Customers, "List Customers", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.None)

    End Sub

    ''' <summary>
    ''' New customers use the same pContactDetails form as new suppliers. NewContact set to True and
    ''' a fresh cCustomer business object are what set it up as a new customer entry.
    ''' </summary>
    Private Sub CustomerMenuNewCustomer_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles CustomerMenuNewCustomer.ToolClick
        Dim BusinessObject As cCustomer
        Dim contactDetails As pContactDetails

        SelectGroup(ExGroups.Customers)
        BusinessObject = New cCustomer(connectionstring)
        contactDetails = New pContactDetails
        contactDetails.WindowsManager = m_oForms
        contactDetails.AppEngine = appFinancials
        contactDetails.NewContact = True
        contactDetails.BusinessObject = BusinessObject

        m_oForms.CreateForm(contactDetails, ExGroups.Customers, "Customer", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.None)


    End Sub

    ''' <summary>
    ''' The print-invoice and receive-payment customer items only switch the explorer group.
    ''' </summary>
    Private Sub CustomerMenuPrintInv_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles CustomerMenuPrintInv.ToolClick
        SelectGroup(ExGroups.Customers)
    End Sub

    Private Sub CustomerMenuReceivePayment_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles CustomerMenuReceivePayment.ToolClick
        SelectGroup(ExGroups.Customers)
    End Sub

    ''' <summary>
    ''' GetLicence(1) loads a licence, and Populate fills its Companies list for that LicenceID. A
    ''' company can be created only while Limit1 is strictly greater than the company count: with
    ''' Limit1 = 3, two companies lead to CreateNewCompany, while three show the limit message.
    ''' </summary>
    Private Sub FileMenuCreateNewCompany_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles FileMenuCreateNewCompany.ToolClick
        SelectGroup(ExGroups.Companies)
        Dim licenceObj As New Licensing.License
        licenceObj.GetLicence(1)
        licenceObj.Companies.Populate(licenceObj.LicenceID)

        If licenceObj.Limit1 > licenceObj.Companies.Count Then
            CreateNewCompany()
        Else
            ' Both messages report the same limit. This branch only picks the singular word
            ' "company" when Limit1 is exactly 1 and "companies" otherwise.
            If licenceObj.Limit1 = 1 Then
                MsgBox("Your licence only allows the creation of " + licenceObj.Limit1.ToString + " company" + Chr(13) + _
                       "This limit has been reached, Please contact BRAROZO Sales" + Chr(13) + " on 01632 960000 to extend the licence limit", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Licence limit reached")
            Else
                MsgBox("Your licence only allows the creation of " + licenceObj.Limit1.ToString + " companies" + Chr(13) + _
                       "This limit has been reached, Please contact BRAROZO Sales" + Chr(13) + " on 01632 960000 to extend the licence limit", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Licence limit reached")
            End If


        End If
    End Sub

    ''' <summary>
    ''' OpenExistingCompany is shown modally, so the status bar update below runs only after the
    ''' dialog closes and picks up the mode of whichever company is then current.
    ''' </summary>
    Private Sub FileMenuOpenCompany_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles FileMenuOpenCompany.ToolClick
        SelectGroup(ExGroups.Companies)
        Dim openExisting As New OpenExistingCompany
        openExisting.AppEngine = appFinancials
        openExisting.ShowDialog()


        Dim sMode As String
        ' When appFinancials is Nothing, sMode is never assigned and UpdateStatusBar receives
        ' Nothing for the current-mode panel.
        If Not appFinancials Is Nothing Then
            sMode = GetMode(appFinancials.CurrentCompany.CurrentMode)
        End If
        UpdateStatusBar(sMode, StatusBarPanels.CURRENTMODE)
    End Sub


    ''' <summary>
    ''' Migration applies the same licence company limit as creating a new company. The registration
    ''' dialog is shown modally only while the limit has not been reached.
    ''' </summary>
    Private Sub FileMenuMigrateCompany_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles FileMenuMigrateCompany.ToolClick
        SelectGroup(ExGroups.Companies)

        ' A new RegisterCompany is stored in the field before the licence check. The
        ' MigrationFileSelected handler below is bound to whatever instance this field holds.
        oRegisterComp = New RegisterCompany
        Dim licenceObj As New Licensing.License
        licenceObj.GetLicence(1)
        licenceObj.Companies.Populate(licenceObj.LicenceID)

        If licenceObj.Limit1 > licenceObj.Companies.Count Then
            oRegisterComp.AppEngine = appFinancials
            oRegisterComp.ShowDialog()
        Else
            If licenceObj.Limit1 = 1 Then
                MsgBox("Your licence only allows the creation of " + licenceObj.Limit1.ToString + " company" + Chr(13) + _
                       "This limit has been reached, Please contact BRAROZO Sales" + Chr(13) + " on 01632 960000 to extend the licence limit", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Licence limit reached")
            Else
                MsgBox("Your licence only allows the creation of " + licenceObj.Limit1.ToString + " companies" + Chr(13) + _
                       "This limit has been reached, Please contact BRAROZO Sales" + Chr(13) + " on 01632 960000 to extend the licence limit", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Licence limit reached")
            End If
        End If

    End Sub

    ''' <summary>
    ''' The sender must be an ArrayList holding the cCompany to migrate at index 0 and the company
    ''' number at index 1, which is converted with CInt. Any exception from these steps ends the
    ''' handler and its message is shown to the user.
    ''' </summary>
    Private Sub GrabMigrationFile(ByVal sender As Object, ByVal e As EventArgs) Handles oRegisterComp.MigrationFileSelected
        Dim objAr As New ArrayList
        Try
            objAr = CType(sender, ArrayList)
            Dim migrationCompany As cCompany = CType(objAr(0), cCompany)
            ' The registration dialog is hidden, not disposed, because its ChartType,
            ' NominalFormat, VatRegistrationType, FileToRegister and NominalPassword are read in
            ' the GrabMigrationFile call below.
            oRegisterComp.Hide()
            oCompCreationWizard = New CompCreationWiz

            ' The wizard is configured and shown only when CloseOpenWindows returns True;
            ' otherwise the handler ends with the registration dialog still hidden.
            If CloseOpenWindows() = True Then
                oCompCreationWizard.WindowsManager = m_oForms
                oCompCreationWizard.AppEngine = appFinancials
                oCompCreationWizard.MigrationFile = True
                ' CInt throws when the second ArrayList entry cannot be converted; the Catch below
                ' reports that error in a message box.
                oCompCreationWizard.CompanyNumber = CInt(objAr(1))
                ' The wizard is registered with the manager first, and only then is it given the
                ' migration company and the registration settings, so GrabMigrationFile runs on a
                ' form that is already created.
                m_oForms.CreateForm(oCompCreationWizard, ExGroups.Companies, "Create A New Company", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.None)
                oCompCreationWizard.GrabMigrationFile(migrationCompany, oRegisterComp.ChartType, oRegisterComp.NominalFormat, oRegisterComp.VatRegistrationType, oRegisterComp.FileToRegister, oRegisterComp.NominalPassword)
            End If

        Catch ex As Exception
            ' The exception's own message follows a fixed first line, separated by a carriage
            ' return.
            MsgBox("The company migration could not be completed." + Chr(13) + ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Migrate Company")
        End Try
    End Sub

    ''' <summary>
    ''' The wizard reports the migrated company's connection through the sender, whose ToString
    ''' value replaces connectionstring. Later handlers pass that string to cCustomer, cSupplier and
    ''' cNominalAccount, and RefreshApplication is then called with all three flags True.
    ''' </summary>
    Private Sub MigrationCompleted(ByVal sender As Object, ByVal e As EventArgs) Handles oCompCreationWizard.MigrationFinished
        connectionstring = sender.ToString
        RefreshApplication(True, True, True)
    End Sub

    ''' <summary>
    ''' SelectGroup runs before the NominalPasswordFailed check, so the explorer bar moves to
    ''' Nominal even when access to the ledger is refused.
    ''' </summary>
    Private Sub NominalMenuListNomAccounts_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles NominalMenuListNomAccounts.ToolClick
        SelectGroup(ExGroups.Nominal)
        If NominalPasswordFailed = False Then
            loadNominalLedger()
        End If
    End Sub

    Private Sub NominalMenuEnterNomTrans_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles NominalMenuEnterNomTrans.ToolClick
        SelectGroup(ExGroups.Nominal)
        If NominalPasswordFailed = False Then
            JournalEntry()
        End If
    End Sub

    ''' <summary>
    ''' The fixed-asset and partner view items both go through OpenNominalRates, which does its own
    ''' group switch and password check.
    ''' </summary>
    Private Sub NominalMenuViewFixedAsset_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles NominalMenuViewFixedAsset.ToolClick
        OpenNominalRates(True)
    End Sub

    ''' <summary>
    ''' The fixed-asset form is constructed only after the password check passes. It is a
    ''' FixedAssetsPartnerships form set to the Fixed_Assets use and created without an OpenForm
    ''' lookup.
    ''' </summary>
    Private Sub NominalMenuNewFixedAsset_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles NominalMenuNewFixedAsset.ToolClick

        Dim myForm As FixedAssetsPartnerships
        SelectGroup(ExGroups.Nominal)
        If NominalPasswordFailed Then
            Exit Sub
        End If

        myForm = New FixedAssetsPartnerships

        myForm.setFormType = FixedAssetsPartnerships.formUse.Fixed_Assets
        myForm.setAppEngine = appFinancials
        myForm.WindowsManager = m_oForms
        m_oForms.CreateForm(myForm, ExGroups.Nominal, "Fixed Assets", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.None)

    End Sub

    ''' <summary>
    ''' After the password check, the depreciation dialog comes from DepreciationAdjuster.GetDialog
    ''' with the engine and is shown modally. The handler waits until that dialog closes.
    ''' </summary>
    Private Sub NominalMenuFixedAssetDepreciation_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles NominalMenuFixedAssetDepreciation.ToolClick


        Dim MyDepreciationForm As DepreciationAdjuster
        SelectGroup(ExGroups.Nominal)
        If NominalPasswordFailed Then
            Exit Sub
        End If

        MyDepreciationForm = New DepreciationAdjuster

        DepreciationAdjuster.GetDialog(appFinancials).ShowDialog()

    End Sub

    Private Sub NominalMenuViewPartners_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles NominalMenuViewPartners.ToolClick
        OpenNominalRates(False)
    End Sub

    ''' <summary>
    ''' Uses the same FixedAssetsPartnerships form as new fixed assets, set to the Partners use.
    ''' When m_oForms is missing, it is created from the parent form's own parent.
    ''' </summary>
    Private Sub NominalMenuNewPartners_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles NominalMenuNewPartners.ToolClick


        Dim myForm As FixedAssetsPartnerships
        SelectGroup(ExGroups.Nominal)
        If NominalPasswordFailed Then
            Exit Sub
        End If

        myForm = New FixedAssetsPartnerships
        If m_oForms Is Nothing Then
            m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
        End If
        myForm.setFormType = FixedAssetsPartnerships.formUse.Partners
        myForm.setAppEngine = appFinancials
        myForm.WindowsManager = m_oForms
        m_oForms.CreateForm(myForm, ExGroups.Nominal, "Partnerships", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.None)

    End Sub

    ''' <summary>
    ''' Instead of opening a form directly, a new nominal account is requested by raising
    ''' FireNominalNewAccount on m_Events, leaving the work to that event's subscribers.
    ''' </summary>
    Private Sub NominalMenuNewNomAccounts_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles NominalMenuNewNomAccounts.ToolClick
        SelectGroup(ExGroups.Nominal)
        If NominalPasswordFailed = False Then
            m_Events.FireNominalNewAccount()
        End If
    End Sub
    ''' <summary>
    ''' Returns at once when the explorer bar's selected group text already equals the Nominal
    ''' group, so the new-account form is built only when coming from another group. After the
    ''' password check, it creates a cNominalAccount on connectionstring and opens NominalAccountNew
    ''' filled to its container.
    ''' </summary>
    Protected Sub LoadNewNominal()
        If UltraExplorerBar1.SelectedGroup.Text = ExGroups.Nominal Then Exit Sub
        SelectGroup(ExGroups.Nominal)
        If NominalPasswordFailed Then
            Exit Sub
        End If

        Dim myForm As NominalAccountNew
        Dim NomAcc As cNominalAccount

        myForm = New NominalAccountNew
        NomAcc = New cNominalAccount(connectionstring)
        If m_oForms Is Nothing Then
            m_oForms = New finWindowsManager(Me.ParentForm)
        End If

        myForm.WindowsManager = m_oForms
        myForm.setAppEngine = appFinancials
        myForm.setNomAcc = NomAcc
        myForm.Dock = DockStyle.Fill

        m_oForms.CreateForm(myForm, ExGroups.Nominal, "New Nominal Account", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.None)

    End Sub

    ''' <summary>
    ''' True opens the fixed-asset depreciation rates view, with the Assets group and FAD subgroup
    ''' letters, and only when OpenForm finds no open form of that name. False opens the partners'
    ''' profit-share view with the Capital group and CPS subgroup letters.
    ''' </summary>
    Protected Sub OpenNominalRates(ByVal FixedAssets As Boolean)

        Dim myForm As New NominalRates
        SelectGroup(ExGroups.Nominal)
        If NominalPasswordFailed Then
            Exit Sub
        End If

        ' The group and subgroup values are letters looked up from the index enums through
        ' Functions.Functions, not literals.
        If FixedAssets = True Then

            myForm.setFormType = NominalRates.formUse.Fixed_Asset_View
            myForm.setAppEngine = appFinancials

            myForm.nomGroup = Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.Assets) ' Fixed Assets
            myForm.nomSubGroup = Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.FAD)  ' Fixed Asset Depreciation

            myForm.WindowsManager = m_oForms
            Dim strConsts As New StringConstants
            If Not m_oForms Is Nothing Then
                If Not m_oForms.OpenForm(strConsts.NO_GUID, myForm.Name, DuplicateFormTypes.None) Then
                    m_oForms.CreateForm(myForm, ExGroups.Nominal, "Fixed Assets - Depreciation Rates", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.None)
                End If
            End If

        Else
            ' This branch calls CreateForm without an OpenForm lookup or a Nothing check, so each
            ' call adds another partners view.
            myForm.setFormType = NominalRates.formUse.Partners_View
            myForm.setAppEngine = appFinancials

            myForm.nomGroup = Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.Capital)
            myForm.nomSubGroup = Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.CPS)

            myForm.WindowsManager = m_oForms
            m_oForms.CreateForm(myForm, ExGroups.Nominal, "Capital : Partnerships - Share of profits", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.None)
        End If
    End Sub

    ''' <summary>
    ''' This toolbar button opens loadStockListForm, while the List Stock menu item below opens
    ''' loadStockListGridForm, so the two entry points show different list forms.
    ''' </summary>
    Private Sub btStockOption1_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btStockOption1.ToolClick
        SelectGroup(ExGroups.Stock)
        loadStockListForm()
    End Sub

    Private Sub StockMenuListStock_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles StockMenuListStock.ToolClick
        SelectGroup(ExGroups.Stock)
        loadStockListGridForm()
    End Sub

    Private Sub StockMenuNewStock_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles StockMenuNewStock.ToolClick
        ' Switches to the Stock group only when it is not already selected, then raises
        ' FireStockNewItemEvent instead of opening a form here.
        If UltraExplorerBar1.SelectedGroup.Text <> ExGroups.Stock Then SelectGroup(ExGroups.Stock)
        m_Events.FireStockNewItemEvent()


    End Sub
    Private Sub StockMenuReceiveGoods_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles StockMenuReceiveGoods.ToolClick
        SelectGroup(ExGroups.Stock)
        loadStockReceiveForm()
    End Sub

    ''' <summary>
    ''' Toolbar buttons 2 to 4 call the same loaders as the receive, dispatch and code-table menu
    ''' items, but they skip SelectGroup, so the explorer group does not change.
    ''' </summary>
    Private Sub btStockOption2_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btStockOption2.ToolClick
        loadStockReceiveForm()
    End Sub

    Private Sub StockMenuDispatchGoods_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles StockMenuDispatchGoods.ToolClick
        SelectGroup(ExGroups.Stock)
        loadStockDispatchForm()
    End Sub

    Private Sub btStockOption3_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btStockOption3.ToolClick
        loadStockDispatchForm()
    End Sub


    Private Sub StockMenuStockTables_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles StockMenuStockTables.ToolClick
        SelectGroup(ExGroups.Stock)
        loadStockCodeTablesForm()
    End Sub

    Private Sub btStockOption4_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btStockOption4.ToolClick
        loadStockCodeTablesForm()
    End Sub

    ''' <summary>
    ''' The supplier list mirrors the customer list: the same ListContacts form is given a cSupplier
    ''' business object on connectionstring and is created on every click.
    ''' </summary>
    Private Sub SupplierMenuListSuppliers_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles SupplierMenuListSuppliers.ToolClick

        SelectGroup(ExGroups.Suppliers)
        Dim frmListSuppliers As New ListContacts
        Dim objSupp As New cSupplier(connectionstring)

        frmListSuppliers.WindowsManager = m_oForms

        frmListSuppliers.UseListView = False

        frmListSuppliers.AppEngine = appFinancials
        frmListSuppliers.BusinessObject = objSupp

        m_oForms.CreateForm(frmListSuppliers, ExGroups.Suppliers, "List Suppliers", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.None)
    End Sub

    ''' <summary>
    ''' Builds the same pContactDetails entry form as a new customer, with NewContact set to True
    ''' and a supplier business object.
    ''' </summary>
    Private Sub SupplierMenuNewSupplier_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles SupplierMenuNewSupplier.ToolClick

        SelectGroup(ExGroups.Suppliers)
        Dim c As cSupplier
        c = New cSupplier(connectionstring)

        Dim cDetailsSupp As pContactDetails

        cDetailsSupp = New pContactDetails
        cDetailsSupp.WindowsManager = m_oForms
        cDetailsSupp.AppEngine = appFinancials
        cDetailsSupp.NewContact = True
        cDetailsSupp.BusinessObject = c

        m_oForms.CreateForm(cDetailsSupp, ExGroups.Suppliers, "Supplier", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.None)
    End Sub

    ''' <summary>
    ''' The make-payment and print-invoice supplier items only switch the explorer group.
    ''' </summary>
    Private Sub SupplierMenuMakePayment_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles SupplierMenuMakePayment.ToolClick
        SelectGroup(ExGroups.Suppliers)
    End Sub

    Private Sub SupplierMenuPrintInv_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles SupplierMenuPrintInv.ToolClick
        SelectGroup(ExGroups.Suppliers)
    End Sub

    ''' <summary>
    ''' The customer statement report is requested by raising FireReportCustStatement, after the
    ''' group switch to Customers.
    ''' </summary>
    Private Sub ReportingMenuStatement_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuStatement.ToolClick
        SelectGroup(ExGroups.Customers)
        m_Events.FireReportCustStatement()
    End Sub

    ''' <summary>
    ''' The ReportOptions dialog for the sales day book receives the windows manager and engine. The
    ''' explorer bar switches to Customers only when the dialog returns OK, so cancelling leaves the
    ''' current group selected.
    ''' </summary>
    Private Sub ReportingMenuSalesDayBook_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuSalesDayBook.ToolClick
        Dim dr As DialogResult

        Dim myReportOptions As ReportOptions
        myReportOptions = New ReportOptions(Reports.UI.Win.ReportType.SalesDayBook, m_oForms, appFinancials)
        dr = myReportOptions.ShowDialog()
        If dr = DialogResult.OK Then
            SelectGroup(ExGroups.Customers)
        End If

    End Sub

    ''' <summary>
    ''' The purchase day book works like the sales day book, except that an OK result switches the
    ''' explorer bar to the Suppliers group.
    ''' </summary>
    Private Sub ReportingMenuPurchaseDayBook_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuPurchaseDayBook.ToolClick
        Dim dr As DialogResult

        Dim myReportOptions As ReportOptions
        myReportOptions = New ReportOptions(Reports.UI.Win.ReportType.PurchaseDayBook, m_oForms, appFinancials)
        dr = myReportOptions.ShowDialog()
        If dr = DialogResult.OK Then
            SelectGroup(ExGroups.Suppliers)

        End If

    End Sub

End Class
