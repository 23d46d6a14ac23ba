' Turns the main window's explorer-bar group changes and its toolbar and menu clicks into hosted
' screens. Most handlers build a user control, give it the application engine (appFinancials) and
' the window manager (m_oForms), and often a connection string and the standard toolbar. They then
' pass it to m_oForms.CreateForm with an ExGroups key and a caption. Several first call
' m_oForms.OpenForm to see whether a matching window already exists, and dispose the new control
' when it does. Entering the Nominal group and the period, year and VAT end screens is gated by a
' nominal password check. m_CurrentCategory is copied into the shared
' finWindowsManager.m_CurrentCategory so the window manager tracks the active area.
#Region " Imports "

Imports System.Windows.Forms
Imports Infragistics
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinGrid

Imports BRAROZO.SME.Reports.UI.Win
Imports BRAROZO.SME.Stock.UI.Win
Imports BRAROZO.SME.UI.Win
Imports BRAROZO.SME.Ledger.UI.Win

Imports BRAROZO.SME.UI.Win.ExtendedControlsVB
Imports BRAROZO.SME.Financials.BusinessLogic

Imports BRAROZO.SME.Stock
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Licensing
Imports BRAROZO.SME.Integration

Imports BRAROZO.Torlator.AutoUpdate
Imports BRAROZO.Torlator.ExceptionHandler
Imports System.Management
#End Region

Partial Public Class FinApp
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs before the explorer bar switches group, so cancelling here keeps the old group
    ''' selected. The new key becomes the current category at once. Only when it differs from
    ''' m_LastGroup does the switch do its heavier work: a password prompt for Nominal, a toolbar
    ''' rebuild, the category event and DoGroups.
    ''' </summary>
    Private Sub UltraExplorerBar1_SelectedGroupChanging(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinExplorerBar.CancelableGroupEventArgs) Handles UltraExplorerBar1.SelectedGroupChanging

        Dim g As UltraExplorerBarGroup
        Dim groupkey As String
        Dim okGetNominalPassword As Boolean

        g = e.Group
        If Not g Is Nothing Then
            groupkey = g.Key
            ' The category is recorded before the password check, so the failure branch further
            ' down must roll it back to m_LastGroup.
            m_CurrentCategory = g.Key
            If Not Me.m_oForms Is Nothing Then
                BRAROZO.SME.Financials.Win.WinManager.finWindowsManager.m_CurrentCategory = m_CurrentCategory
            End If
        End If

        ' If groupkey equals m_LastGroup, the whole block is skipped: no password prompt and no
        ' toolbar rebuild. For example, leaving Customers for Nominal prompts for the password,
        ' while any non-Nominal group goes through with okGetNominalPassword set to True.
        If StrComp(m_LastGroup, groupkey) <> 0 Then
            If StrComp(groupkey, ExGroups.Nominal) = 0 Then
                Dim pCheck As PasswordChecker
                pCheck = New PasswordChecker(appFinancials, Me)
                pCheck.PasswordType = BRAROZO.SME.PasswordType.NominalPassword
                pCheck.ConnectionStringToCheck = appFinancials.ConnectionBroker
                ' Only the Nominal group needs the password. Its result alone decides whether the
                ' switch is accepted.
                okGetNominalPassword = pCheck.EnterNominalPassword
            Else
                okGetNominalPassword = True
            End If
            If okGetNominalPassword Then
                ' m_LastGroup is advanced only after an accepted switch, so a failed Nominal
                ' attempt leaves the previous group as the comparison point for the next change.
                NominalPasswordFailed = False
                m_LastGroup = groupkey
                ' An empty connectionstring selects True for the first argument. For example, with
                ' connectionstring = "", the call is CreateStandardToolbar(True, groupkey, True).
                If StrComp(connectionstring, "") <> 0 Then
                    CreateStandardToolbar(False, groupkey, True)
                Else
                    CreateStandardToolbar(True, groupkey, True)
                End If
                ' The category event fires after the toolbar is rebuilt and before DoGroups works
                ' on the group.
                Me.m_Events.FireCategoryAreaChanegdEvent(groupkey)
                If Not g Is Nothing Then
                    ' g can be Nothing when the event carries no group. DoGroups is skipped then,
                    ' although the toolbar and the event still run.
                    DoGroups(g, True)
                End If
            Else
                NominalPasswordFailed = True
                ' Setting Cancel stops the explorer bar from leaving the current group, and the
                ' category is restored to match it in both this form and the shared window
                ' manager.
                e.Cancel = True
                m_CurrentCategory = m_LastGroup
                If Not Me.m_oForms Is Nothing Then
                    BRAROZO.SME.Financials.Win.WinManager.finWindowsManager.m_CurrentCategory = m_CurrentCategory
                End If
            End If

        End If
        ' This runs on every group change, including repeats of the last key and rejected Nominal
        ' attempts. Whenever category filtering is off, the window manager is resynced and
        ' ShowOrHideForm gets the current category and the flag.
        If Not m_FilterByCategory Then
            If Not Me.m_oForms Is Nothing Then
                BRAROZO.SME.Financials.Win.WinManager.finWindowsManager.m_CurrentCategory = m_CurrentCategory
                Me.m_oForms.ShowOrHideForm(m_CurrentCategory, m_FilterByCategory)
            End If
        End If


    End Sub
    ''' <summary>
    ''' Closing the main form ends the application's main window and runs its normal closing events.
    ''' </summary>
    Private Sub FileMenuExitApp_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles FileMenuExitApp.ToolClick
        Me.Close()
    End Sub
    Private Sub btCustOption1_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btCustOption1.ToolClick
        ListCustomers()
    End Sub
    ''' <summary>
    ''' Opens a blank contact screen for a new customer. A fresh cCustomer built from
    ''' ConnectionBroker is the business object, and NewContact is True.
    ''' </summary>
    Private Sub btCustOption2_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btCustOption2.ToolClick
        Dim bc As New cCustomer(Me.appFinancials.ConnectionBroker)

        Dim c As New BRAROZO.SME.Contact.UI.Win.pContactDetails

        c.WindowsManager = Me.m_oForms
        c.AppEngine = Me.appFinancials

        c.BusinessObject = bc
        c.NewContact = True

        Me.m_oForms.CreateForm(c, ExGroups.Customers, "Contact")
    End Sub
    ''' <summary>
    ''' Opens the contact screen for the chosen customer. If exactly one grid row is selected, its
    ''' ListObject is used; otherwise the grid's active row is used. For example, with three rows
    ''' selected, the active row wins.
    ''' </summary>
    Private Sub btCustOption3_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btCustOption3.ToolClick
        Dim selRows As New Infragistics.Win.UltraWinGrid.Selected
        Dim uc As BRAROZO.SME.Contact.UI.Win.pContactDetails
        uc = New BRAROZO.SME.Contact.UI.Win.pContactDetails
        Dim oCust As Object

        selRows = Me.ugrdCustList.Selected
        If Not selRows Is Nothing Then
            If selRows.Rows.Count = 1 Then
                oCust = selRows.Rows(0).ListObject
            Else
                Dim activeRow As UltraGridRow
                activeRow = Me.ugrdCustList.ActiveRow
                If Not activeRow Is Nothing Then
                    oCust = activeRow.ListObject
                End If
            End If
        End If

        uc.WindowsManager = Me.m_oForms
        uc.AppEngine = Me.appFinancials
        uc.BusinessObject = oCust


        Me.m_oForms.CreateForm(uc, ExGroups.Customers, "Contact")
    End Sub
    ''' <summary>
    ''' Uses the same row choice as the edit handler (one selected row, otherwise the active row)
    ''' and hands the bound object to DeleteObject.
    ''' </summary>
    Private Sub btCustOption4_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btCustOption4.ToolClick
        Dim selRows As New Infragistics.Win.UltraWinGrid.Selected
        Dim oCust As Object

        selRows = Me.ugrdCustList.Selected
        If Not selRows Is Nothing Then
            If selRows.Rows.Count = 1 Then
                oCust = selRows.Rows(0).ListObject
            Else
                Dim activeRow As UltraGridRow
                activeRow = Me.ugrdCustList.ActiveRow
                If Not activeRow Is Nothing Then
                    oCust = activeRow.ListObject
                End If
            End If
        End If
        DeleteObject(oCust)
    End Sub
    Private Sub CustomerMenuRaiseSalesInv_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles CustomerMenuRaiseSalesInv.ToolClick
        SalesManualInvoice()
    End Sub
    ''' <summary>
    ''' The opening balances control receives ConnectionBroker both through its constructor and
    ''' through ConnectString. It also gets the standard menu bar and the toolbars manager, and
    ''' fills its host window.
    ''' </summary>
    Private Sub ToolsMenuEnterOpeningBal_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ToolsMenuEnterOpeningBal.ToolClick
        Dim c As New BRAROZO.SME.Invoice.UI.Win.OpeningBals(appFinancials.ConnectionBroker)
        c.ConnectString = appFinancials.ConnectionBroker
        c.AppEngine = appFinancials
        c.Dock = DockStyle.Fill
        c.Toolbar = tStandardMenuBar
        c.ToolbarManager = UltraToolbarsManager1
        c.WindowsManager = Me.m_oForms

        Me.m_oForms.CreateForm(c, ExGroups.Generic, "Opening Balances")
    End Sub
    Private Sub CustomerMenuRaiseTradingInv_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles CustomerMenuRaiseTradingInv.ToolClick
        SalesTradingInvoice()
    End Sub
    ''' <summary>
    ''' Keeps a single sales invoice list. OpenForm is asked with NO_GUID and the caption. When it
    ''' reports the window exists, the freshly built list is disposed instead of shown.
    ''' </summary>
    Private Sub CustomerMenuListInvoices_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles CustomerMenuListInvoices.ToolClick

        Dim l As BRAROZO.SME.Invoice.UI.Win.InvoiceList
        l = New BRAROZO.SME.Invoice.UI.Win.InvoiceList(BRAROZO.SME.Invoice.UI.Win.InvoiceList.enumLedgerType.Sales)
        l.WindowsManager = Me.m_oForms
        l.ConnectString = Me.appFinancials.ConnectionBroker
        l.AppEngine = Me.appFinancials
        l.Toolbar = tStandardMenuBar
        l.ToolbarManager = UltraToolbarsManager1
        l.Ledger = BRAROZO.SME.Invoice.UI.Win.InvoiceList.enumLedgerType.Sales
        Dim strConsts As New StringConstants

        If Not Me.m_oForms Is Nothing Then
            If Me.m_oForms.OpenForm(strConsts.NO_GUID, "Sales Invoice List") = False Then
                ' The Customers group is selected before the list is created, so the new window
                ' opens under that category.
                SelectGroup(ExGroups.Customers)
                Me.m_oForms.CreateForm(l, ExGroups.Customers, "Sales Invoice List")
            Else
                l.Dispose()
                l = Nothing
            End If
        End If

    End Sub
    Private Sub CustomerMenuRaiseServiceInv_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles CustomerMenuRaiseServiceInv.ToolClick
        SalesServiceInvoice()
    End Sub
    ''' <summary>
    ''' Lists suppliers in a ListContacts control. The cSupplier is built from this form's
    ''' connectionstring field, not from ConnectionBroker.
    ''' </summary>
    Private Sub btSuppOption1_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btSuppOption1.ToolClick
        Dim l As New BRAROZO.SME.Contact.UI.Win.ListContacts
        Dim cs As New cSupplier(Me.connectionstring)


        l.WindowsManager = Me.m_oForms
        l.BusinessObject = cs
        l.AppEngine = Me.appFinancials

        Me.m_oForms.CreateForm(l, ExGroups.Suppliers, "Suppliers")

    End Sub
    ''' <summary>
    ''' Opens a blank contact screen for a new supplier, following the same pattern as the
    ''' new-customer handler.
    ''' </summary>
    Private Sub btSuppOption2_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btSuppOption2.ToolClick
        Dim uc As New BRAROZO.SME.Contact.UI.Win.pContactDetails
        Dim bc As New cSupplier(Me.connectionstring)
        uc.WindowsManager = Me.m_oForms
        uc.AppEngine = Me.appFinancials
        uc.BusinessObject = bc
        uc.NewContact = True
        Me.m_oForms.CreateForm(uc, ExGroups.Suppliers, "Supplier")

    End Sub
    ''' <summary>
    ''' Mirrors the customer edit handler on ugrdSuppList: one selected row, otherwise the active
    ''' row, supplies the supplier object.
    ''' </summary>
    Private Sub btSuppOption3_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btSuppOption3.ToolClick
        Dim selRows As New Infragistics.Win.UltraWinGrid.Selected
        Dim uc As BRAROZO.SME.Contact.UI.Win.pContactDetails

        uc = New BRAROZO.SME.Contact.UI.Win.pContactDetails
        Dim oSupp As Object

        selRows = Me.ugrdSuppList.Selected
        If Not selRows Is Nothing Then
            If selRows.Rows.Count = 1 Then
                oSupp = selRows.Rows(0).ListObject
            Else
                Dim activeRow As UltraGridRow
                activeRow = Me.ugrdSuppList.ActiveRow
                If Not activeRow Is Nothing Then
                    oSupp = activeRow.ListObject
                End If
            End If
        End If

        uc.WindowsManager = Me.m_oForms
        uc.AppEngine = Me.appFinancials
        uc.BusinessObject = oSupp


        Me.m_oForms.CreateForm(uc, ExGroups.Suppliers, "Contact")
    End Sub
    ''' <summary>
    ''' Mirrors the customer delete handler on the supplier grid, using the same row choice.
    ''' </summary>
    Private Sub btSuppOption4_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btSuppOption4.ToolClick
        Dim selRows As New Infragistics.Win.UltraWinGrid.Selected
        Dim oSupp As Object

        selRows = Me.ugrdSuppList.Selected
        If Not selRows Is Nothing Then
            If selRows.Rows.Count = 1 Then
                oSupp = selRows.Rows(0).ListObject
            Else
                Dim activeRow As UltraGridRow
                activeRow = Me.ugrdSuppList.ActiveRow
                If Not activeRow Is Nothing Then
                    oSupp = activeRow.ListObject
                End If
            End If
        End If
        DeleteObject(oSupp)
    End Sub
    Private Sub SupplierMenuRaisePurchInv_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles SupplierMenuRaisePurchInv.ToolClick
        PurchaseInvoice()
    End Sub
    ''' <summary>
    ''' Keeps a single purchase invoice list by caption. It switches to the Suppliers group before
    ''' creating it and disposes the unused control when a list is already open.
    ''' </summary>
    Private Sub SupplierMenuListInvoices_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles SupplierMenuListInvoices.ToolClick

        Dim l As New BRAROZO.SME.Invoice.UI.Win.InvoiceList(BRAROZO.SME.Invoice.UI.Win.InvoiceList.enumLedgerType.Purchase)

        l.WindowsManager = Me.m_oForms
        l.ConnectString = Me.appFinancials.ConnectionBroker
        l.AppEngine = Me.appFinancials
        l.Toolbar = tStandardMenuBar
        l.ToolbarManager = UltraToolbarsManager1
        l.Ledger = BRAROZO.SME.Invoice.UI.Win.InvoiceList.enumLedgerType.Purchase
        Dim strConsts As New StringConstants

        If Not Me.m_oForms Is Nothing Then
            If Me.m_oForms.OpenForm(strConsts.NO_GUID, "Purchase Invoice List") = False Then
                SelectGroup(ExGroups.Suppliers)
                Me.m_oForms.CreateForm(l, ExGroups.Suppliers, "Purchase Invoice List")
            Else
                l.Dispose()
                l = Nothing
            End If
        End If

    End Sub
    ''' <summary>
    ''' The Banks group is selected first, then a new bank contact screen is opened with a fresh
    ''' cBank.
    ''' </summary>
    Private Sub BankMenuNewBank_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles BankMenuNewBank.ToolClick
        SelectGroup(ExGroups.Banks)
        Dim bBank As New cBank(Me.connectionstring)
        Dim uBank As New BRAROZO.SME.Contact.UI.Win.pContactDetails
        uBank.WindowsManager = Me.m_oForms
        uBank.AppEngine = Me.appFinancials
        uBank.NewContact = True
        uBank.BusinessObject = bBank
        Me.m_oForms.CreateForm(uBank, ExGroups.Banks, "Bank")

    End Sub
    ''' <summary>
    ''' Toggles between undocked windows and MDI children. Undocking fires the event with False,
    ''' sets the flag and menu caption, and detaches each window in oWindowsList. Docking fires it
    ''' with True and reattaches every form in the shared FormArray to this form.
    ''' </summary>
    Private Sub ToolsMenuUndockDock_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ToolsMenuUndockDock.ToolClick

        Dim itm As ListToolItem
        Dim frmCheck As Form
        Dim frm As Form

        ' This instance is used only for its type, so that the overview window stays inside the
        ' main form when the others are undocked.
        Dim overView As New BRAROZO.SME.Financials.Win.WinManager.Overview

        ' The list is refreshed before the loop so the undock pass walks the windows open now.
        oWindowsList.RefreshWindowList()

        If Not Me.m_IsUnDocked Then
            Me.m_Events.FireUndockDockEvent(False)
            Me.m_IsUnDocked = True
            If Not Me.m_oForms Is Nothing Then
                Me.m_oForms.IsUndocked = Me.m_IsUnDocked
            End If
            Me.ToolsMenuUndockDock.SharedProps.Caption = "&Dock Windows"
            For Each itm In Me.oWindowsList.ListToolItems
                frmCheck = itm.Value
                If Not frmCheck Is Nothing Then
                    ' GetType compares exact types. Only a form whose type is exactly Overview is
                    ' kept docked.
                    If Not frmCheck.GetType Is overView.GetType Then
                        ' Clearing MdiParent turns the child into a top-level window.
                        frmCheck.MdiParent = Nothing
                    End If
                End If

            Next
        Else
            Me.m_Events.FireUndockDockEvent(True)
            Me.m_IsUnDocked = False
            If Not Me.m_oForms Is Nothing Then
                Me.m_oForms.IsUndocked = Me.m_IsUnDocked

            End If
            Me.ToolsMenuUndockDock.SharedProps.Caption = "&Undock Windows"
            If Not Me.m_oForms Is Nothing Then
                ' Docking walks the window manager's FormArray, not oWindowsList. So every form it
                ' tracks is reattached, including the overview window that never left.
                For Each frm In BRAROZO.SME.Financials.Win.WinManager.finWindowsManager.FormArray
                    If Not frm Is Nothing Then
                        frm.MdiParent = Me

                    End If

                Next
            End If
        End If

    End Sub
    Private Sub ToolsMenuOptions_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ToolsMenuOptions.ToolClick
        OpenOptions()
    End Sub
    Private Sub ToolsMenuEnterLic_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ToolsMenuEnterLic.ToolClick
        OpenLicence()
    End Sub
    ''' <summary>
    ''' Opens the accounts production export screen. It receives the engine through setAppEngine and
    ''' is created under the Generic group.
    ''' </summary>
    Private Sub ToolsMenuIntegration_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ToolsMenuIntegration.ToolClick

        Dim prodExport As New BRAROZO.SME.Integration.UI.Win.APIntegration

        prodExport.setAppEngine = appFinancials
        Me.m_oForms.CreateForm(prodExport, ExGroups.Generic, "BRAROZO Accounts Production Export")
    End Sub
    ''' <summary>
    ''' Opens the time and fees import screen, giving it the connection string and the engine.
    ''' </summary>
    Private Sub ToolsMenuTAFIntegration_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ToolsMenuTAFIntegration.ToolClick

        Dim prodImport As New BRAROZO.SME.Integration.UI.Win.TAFImport

        prodImport.ConnectBroker = appFinancials.ConnectionBroker
        prodImport.AppEngine = appFinancials
        Me.m_oForms.CreateForm(prodImport, ExGroups.Generic, "BRAROZO Time & Fees Import")

    End Sub
    ''' <summary>
    ''' Period end requires the nominal password. A window is created only when the password is
    ''' accepted and OpenForm finds no window with the control's Name.
    ''' </summary>
    Private Sub PeriodMenuPeriodEnd_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles PeriodMenuPeriodEnd.ToolClick
        Dim i As New BRAROZO.SME.Period.UI.Win.PeriodEnd(Me.appFinancials)
        Dim pCheck As PasswordChecker

        i.WindowsManager = Me.m_oForms
        pCheck = New PasswordChecker(Me.appFinancials, Me)
        pCheck.PasswordType = BRAROZO.SME.PasswordType.NominalPassword
        pCheck.ConnectionStringToCheck = Me.appFinancials.ConnectionBroker
        If pCheck.EnterNominalPassword() Then
            Dim strConsts As New StringConstants

            If Not Me.m_oForms Is Nothing Then
                ' The lookup uses i.Name rather than the caption. When a matching window exists,
                ' nothing new is shown.
                If Me.m_oForms.OpenForm(strConsts.NO_GUID, i.Name) = False Then
                    Me.m_oForms.CreateForm(i, ExGroups.Generic, "Period End")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Follows the period end pattern for the nominal year end screen: password first, then a
    ''' single window by control Name.
    ''' </summary>
    Private Sub PeriodMenuYearEnd_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles PeriodMenuYearEnd.ToolClick
        Dim i As New BRAROZO.SME.Period.UI.Win.NominalYearEnd(Me.appFinancials)
        Dim pCheck As PasswordChecker

        i.WindowsManager = Me.m_oForms
        pCheck = New PasswordChecker(Me.appFinancials, Me)
        pCheck.PasswordType = BRAROZO.SME.PasswordType.NominalPassword
        pCheck.ConnectionStringToCheck = Me.appFinancials.ConnectionBroker
        If pCheck.EnterNominalPassword() Then
            Dim strConsts As New StringConstants

            If Not Me.m_oForms Is Nothing Then
                If Me.m_oForms.OpenForm(strConsts.NO_GUID, i.Name) = False Then
                    Me.m_oForms.CreateForm(i, ExGroups.Generic, "Year End")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Follows the same password and single-window pattern for the VAT period end screen.
    ''' </summary>
    Private Sub VATMenuVATPeriodEnd_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles VATMenuVATPeriodEnd.ToolClick
        Dim i As New BRAROZO.SME.Period.UI.Win.VATPeriodEnd(Me.appFinancials)
        Dim pCheck As PasswordChecker

        i.WindowsManager = Me.m_oForms
        pCheck = New PasswordChecker(Me.appFinancials, Me)
        pCheck.PasswordType = BRAROZO.SME.PasswordType.NominalPassword
        pCheck.ConnectionStringToCheck = Me.appFinancials.ConnectionBroker
        If pCheck.EnterNominalPassword() Then
            Dim strConsts As New StringConstants

            If Not Me.m_oForms Is Nothing Then
                If Me.m_oForms.OpenForm(strConsts.NO_GUID, i.Name) = False Then
                    Me.m_oForms.CreateForm(i, ExGroups.Generic, "VAT Period End")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' VAT statistics open under the Companies group with all tabs shown. RefreshValues is called
    ''' only for a newly created window and after CreateForm has hosted it.
    ''' </summary>
    Private Sub VATMenuVATStats_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles VATMenuVATStats.ToolClick

        Dim vst As New BRAROZO.SME.Ledger.UI.Win.VATStats
        vst.AppEngine = Me.appFinancials
        vst.WindowsManager = Me.m_oForms
        SelectGroup(ExGroups.Companies)

        Dim strConsts As New StringConstants


        If Not Me.m_oForms Is Nothing Then
            If Me.m_oForms.OpenForm(strConsts.NO_GUID, vst.Name) = False Then
                Me.m_oForms.CreateForm(vst, ExGroups.Companies, "VAT Statistics", , BRAROZO.SME.Financials.Win.WinManager.GenericForm.genTabs.ShowAllTabs)
                vst.RefreshValues()
            End If
        End If
    End Sub
    ''' <summary>
    ''' The search screen and its embedded ListContacts1 both get the engine and the window manager.
    ''' The embedded list is bound to a new, empty cContact.
    ''' </summary>
    Private Sub ToolsMenuContactSearch_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ToolsMenuContactSearch.ToolClick
        Dim cs As New BRAROZO.SME.Contact.UI.Win.ContactSearch

        Dim c As New BRAROZO.SME.Contact.cContact
        cs.AppEngine = Me.appFinancials
        cs.WindowsManager = Me.m_oForms
        cs.ListContacts1.AppEngine = Me.appFinancials
        cs.ListContacts1.WindowsManager = Me.m_oForms
        cs.ListContacts1.WindowsManager = Me.m_oForms
        cs.ListContacts1.BusinessObject = c
        Me.m_oForms.CreateForm(cs, ExGroups.Generic, "Search Contacts")
    End Sub
    Private Sub HelpMenuContents_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles HelpMenuContents.ToolClick

        Dim strHelpFilePath As String

        ' The path comes from StartupPath, so the help file is found next to the executable
        ' whatever the current directory is. Mono opens the file only through this overload
        ' (the one with a HelpNavigator does nothing there); the viewer shows its contents.
        strHelpFilePath = System.Windows.Forms.Application.StartupPath + "\bkhelp.chm"

        Help.ShowHelp(Me, strHelpFilePath)

    End Sub
    ''' <summary>
    ''' Search opens the same help file through the same call as Contents.
    ''' </summary>
    Private Sub HelpMenuSearch_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles HelpMenuSearch.ToolClick


        Dim strHelpFilePath As String

        strHelpFilePath = System.Windows.Forms.Application.StartupPath + "\bkhelp.chm"


        Dim myHelp As Help
        ' ShowHelp is Shared, so calling it through a Help variable that was never assigned still
        ' works. Mono opens the file only through this overload, and the viewer has its own search.
        myHelp.ShowHelp(Me, strHelpFilePath)

    End Sub
    ''' <summary>
    ''' The About form is shown modeless. Its size grip is hidden and its owner is set only after
    ''' Show has returned.
    ''' </summary>
    Private Sub HelpMenuAbout_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles HelpMenuAbout.ToolClick

        Dim frm2 As New HelpAbout

        frm2.Show()
        frm2.SizeGripStyle = Windows.Forms.SizeGripStyle.Hide
        frm2.Owner = Me

    End Sub

    ''' <summary>
    ''' Builds its own finWindowsManager around this form instead of using m_oForms. The customer
    ''' list and its CreateForm call both go through that new manager. No return value is assigned,
    ''' so the function returns Nothing.
    ''' </summary>
    Private Function ListCustomers()

        Dim mdiForm As New BRAROZO.SME.Financials.Win.WinManager.finWindowsManager(Me)
        Dim uc As New BRAROZO.SME.Contact.UI.Win.ListContacts
        Dim bc As New cCustomer(Me.appFinancials.ConnectionBroker)

        uc.WindowsManager = mdiForm
        uc.BusinessObject = bc
        uc.AppEngine = Me.appFinancials

        mdiForm.CreateForm(uc, ExGroups.Customers, "Customers")

    End Function
    Private Function CreateCustomerIntroScreen()
    End Function

    ''' <summary>
    ''' No duplicate check is made, so each call opens another stock list view window under the
    ''' Stock group.
    ''' </summary>
    Private Sub loadStockListForm()

        Dim invStockList As New BRAROZO.SME.Stock.UI.Win.StockListView

        invStockList.WindowsManager = Me.m_oForms
        invStockList.setAppEngine = Me.appFinancials
        invStockList.Dock = DockStyle.Fill

        Me.m_oForms.CreateForm(invStockList, ExGroups.Stock, "List Stock Records")

    End Sub

    ''' <summary>
    ''' Keeps a single stock item grid by scanning GetForms for a form whose Name matches the
    ''' CreateForm caption, ignoring case. For example, a form named "LIST STOCK ITEMS" counts as
    ''' open, and no new grid is created.
    ''' </summary>
    Private Sub loadStockListGridForm()
        Dim invStockListGrid As New BRAROZO.SME.Stock.UI.Win.StockList
        Dim openForms As ArrayList
        Dim isopen As Boolean
        Dim frm As Form
        openForms = Me.m_oForms.GetForms

        For Each frm In openForms
            If frm.Name.ToUpper = "List Stock Items".ToUpper Then
                isopen = True
            End If
        Next

        If isopen <> True Then
            invStockListGrid.WindowsManager = Me.m_oForms
            invStockListGrid.setAppEngine = Me.appFinancials
            invStockListGrid.Dock = DockStyle.Fill
            Me.m_oForms.CreateForm(invStockListGrid, ExGroups.Stock, "List Stock Items")
        End If

    End Sub

    ''' <summary>
    ''' StockMovements serves both directions. setFormType "IN" makes this the receive-goods screen.
    ''' When OpenForm reports a match, the new control is disposed.
    ''' </summary>
    Private Sub loadStockReceiveForm()
        Dim invStockIn As New BRAROZO.SME.Stock.UI.Win.StockMovements
        invStockIn.setAppEngine = Me.appFinancials
        invStockIn.setFormType = "IN"
        invStockIn.Dock = DockStyle.Fill
        invStockIn.WindowsManager = Me.m_oForms
        Dim strConsts As New StringConstants

        If Not Me.m_oForms Is Nothing Then
            ' The same open behaviour is passed to both OpenForm and CreateForm. Receive uses
            ' AllowDuplicates; dispatch uses AllowDuplicateForms.
            If Me.m_oForms.OpenForm(strConsts.NO_GUID, invStockIn.Name, DuplicateFormTypes.AllowDuplicates) = False Then
                Me.m_oForms.CreateForm(invStockIn, ExGroups.Stock, "Receive Goods", , , , DuplicateFormTypes.AllowDuplicates)
            Else
                invStockIn.Dispose()
                invStockIn = Nothing
            End If
        End If



    End Sub
    ''' <summary>
    ''' The same StockMovements control with setFormType "OUT" becomes the dispatch screen. It is
    ''' disposed when OpenForm reports an existing match.
    ''' </summary>
    Private Sub loadStockDispatchForm()
        Dim invStockOut As New BRAROZO.SME.Stock.UI.Win.StockMovements
        invStockOut.setAppEngine = Me.appFinancials
        invStockOut.setFormType = "OUT"
        invStockOut.Dock = DockStyle.Fill
        invStockOut.WindowsManager = Me.m_oForms
        Dim strConsts As New StringConstants

        If Not Me.m_oForms Is Nothing Then
            If Me.m_oForms.OpenForm(strConsts.NO_GUID, invStockOut.Name, DuplicateFormTypes.AllowDuplicateForms) = False Then
                Me.m_oForms.CreateForm(invStockOut, ExGroups.Stock, "Dispatch Goods", , , , DuplicateFormTypes.AllowDuplicateForms)
            Else
                invStockOut.Dispose()
                invStockOut = Nothing
            End If
        End If
    End Sub


End Class
