' Builds and refreshes the main window's explorer-bar panels, toolbars and document windows for
' companies, contacts, banks, stock and the nominal ledger. Each Populate routine throws away or
' reuses a list view, wires it to the shared window manager m_oForms and the application engine
' appFinancials, and docks it inside the group's container. Menu handlers select a group first and
' then ask m_oForms to open or create a form. Tab events filter forms by the current category
' unless m_DoNotPerformDisplayChecks is set. On closing, window geometry is saved and an old
' central data file may be deleted.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Windows.Forms.ToolBarButton
Imports System.IO
Imports System.IO.File
Imports System.Enum
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinTabbedMdi
Imports Infragistics.Win.UltraWinSchedule
Imports Infragistics.Win.UltraWinChart
Imports Infragistics.Win.UltraWinStatusBar
Imports Infragistics.Win.UltraWinExplorerBar
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.CustomExceptions
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.Core.DataAccess.dataLayer
Imports BRAROZO.SME.Contact
Imports helpdummy = BRAROZO.SME.Contact.UI.Win
Imports helpdummy2 = BRAROZO.SME.Contact.cBank


Partial Public Class FinApp
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the stock code tables as a managed window. If m_oForms reports that a form with this
    ''' name is already open, the new instance is disposed instead of being shown twice.
    ''' </summary>
    Private Sub loadStockCodeTablesForm()
        Dim codeTable As Stock.UI.Win.StockCodes
        Dim strConsts As New StringConstants

        codeTable = New Stock.UI.Win.StockCodes
        codeTable.Dock = DockStyle.Fill
        ' The window manager and engine must be set before CreateForm so the form can register
        ' itself and reach business data.
        codeTable.WindowsManager = m_oForms

        codeTable.setAppEngine = appFinancials

        If Not m_oForms Is Nothing Then
            ' OpenForm returns True when it found and surfaced an existing form, so only a False
            ' result creates a new window.
            If Not m_oForms.OpenForm(strConsts.NO_GUID, codeTable.Name) Then
                m_oForms.CreateForm(codeTable, ExGroups.Stock, "View Stock Codes", , , "Code Tables")

            Else
                codeTable.Dispose()
                codeTable = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the nominal ledger unless a form named NOMINAL LEDGER (any case) is already in the
    ''' manager's list.
    ''' </summary>
    Private Sub loadNominalLedger()
        Dim NomLedger As New Ledger.UI.Win.nominalLedger
        Dim pForms As ArrayList
        Dim opn As Form
        Dim bState As Boolean

        pForms = m_oForms.GetForms

        ' The scan checks every open form and does not stop early. Any match sets bState, which
        ' skips creation below.
        For Each opn In pForms
            If opn.Name.ToUpper = "NOMINAL LEDGER" Then
                bState = True
            End If
        Next

        If bState = False Then
            NomLedger.WindowsManager = m_oForms
            NomLedger.setNoCols = 4
            NomLedger.setAppEngine = appFinancials
            NomLedger.Dock = DockStyle.Fill

            m_oForms.CreateForm(NomLedger, ExGroups.Nominal, "Nominal Ledger", , , "Nominal Ledger")

        End If

    End Sub


    ''' <summary>
    ''' Deletes a customer, supplier or bank after activity checks and user confirmation. Types are
    ''' compared against throwaway instances built on the same connection broker.
    ''' </summary>
    Private Function DeleteObject(ByVal p_BObject) As Object

        Dim oCustomer As New cCustomer(Me.appFinancials.ConnectionBroker)
        Dim oSupplier As New cSupplier(Me.appFinancials.ConnectionBroker)
        Dim oBank As New cBank(Me.appFinancials.ConnectionBroker)
        Dim bHasActivity As Boolean
        Dim p_Object

        ' A bank counts as active when its current balance is not zero, for example a BalNow of
        ' 0.01.
        If p_BObject.GetType Is oBank.GetType Then
            If p_BObject.BalNow <> 0 Then
                bHasActivity = True
            End If
        End If

        ' Both sides of Or are evaluated. A customer or supplier counts as active when its last
        ' invoice date differs from the sentinel date it is compared to here.
        If p_BObject.GetType Is oCustomer.GetType Or p_BObject.GetType Is oSupplier.GetType Then
            If p_BObject.LastInvoiceDate <> #1/1/1899# Then
                bHasActivity = True
            End If
        End If

        If bHasActivity Then
            MsgBox("Cannot delete contact with activity.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Contact with Activity")

        Else
            If MsgBox("Are you sure you want to permanently delete this contact?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "Delete?") = MsgBoxResult.Yes Then
                ' For each type, the master-list entry with the same Code is deleted first and the
                ' object is then removed from the list. After that, p_Object holds an instance of
                ' the matching type for the save event.
                If p_BObject.GetType Is oCustomer.GetType Then
                    Me.appFinancials.CustomerMasterList.Item(p_BObject.Code).Delete()
                    Me.appFinancials.CustomerMasterList.Remove(p_BObject)
                    p_Object = oCustomer
                End If
                If p_BObject.GetType Is oSupplier.GetType Then
                    Me.appFinancials.SupplierMasterList.Item(p_BObject.Code).Delete()
                    Me.appFinancials.SupplierMasterList.Remove(p_BObject)
                    p_Object = oSupplier
                End If
                If p_BObject.GetType Is oBank.GetType Then
                    Me.appFinancials.BankMasterList.Item(p_BObject.Code).Delete()
                    Me.appFinancials.BankMasterList.Remove(p_BObject)
                    p_Object = oBank
                End If
                If Not p_BObject Is Nothing Then
                    ' FireSaveContact runs only for the three known types, so listeners can
                    ' refresh. Any other type is left untouched and raises no event.
                    If p_BObject.GetType Is oCustomer.GetType Or p_BObject.GetType Is oSupplier.GetType Or p_BObject.GetType Is oBank.GetType Then
                        Me.m_Events.FireSaveContact(p_Object)
                    End If
                End If
            End If

        End If
    End Function

    ''' <summary>
    ''' Rebuilds the company list view from scratch every time, disposing any previous instance
    ''' first.
    ''' </summary>
    Private Sub PopulateCompanyList(ByVal MyCompanyGroup As UltraExplorerBarGroup)


        If Not oCompanyLV Is Nothing Then
            oCompanyLV.Dispose()
            oCompanyLV = Nothing

        End If

        oCompanyLV = New Contact.UI.Win.CompanyListView(Me)

        ' Without an application engine (no company open yet), the licence comes from m_License
        ' when that is set. Otherwise both the engine and its licence are assigned.
        If Me.appFinancials Is Nothing Then
            If Not Me.m_License Is Nothing Then
                oCompanyLV.License = Me.m_License
            End If
        Else
            Me.oCompanyLV.AppEngine = Me.appFinancials
            oCompanyLV.License = Me.appFinancials.Licence
        End If

        oCompanyLV.Name = "Company ListView"
        oCompanyLV.WindowsManager = m_oForms

        ' Setting Parent to the group's container is what makes the list appear inside that
        ' explorer-bar group.
        oCompanyLV.Parent = MyCompanyGroup.Container

        oCompanyLV.Dock = DockStyle.Fill

    End Sub

    ''' <summary>
    ''' Reuses the customer list view unless it is stale. The BusinessObject passed in tells the
    ''' list view which kind of contact to show.
    ''' </summary>
    Private Sub PopulateCustomerList(ByVal MyCustGroup As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup)
        Dim oCustomer As New cCustomer(connectionstring)

        ' The view is rebuilt when its row count differs from the master list or is zero. For
        ' example, 12 customers against 10 shown rows triggers a rebuild, and so does an empty
        ' view even when both counts are 0.
        If Me.appFinancials.CustomerMasterList.Count <> oContactLVCust.ListCount Or oContactLVCust.ListCount = 0 Then
            oContactLVCust.Dispose()
            oContactLVCust = New BRAROZO.SME.Contact.UI.Win.ContactsListView(Me, Me.appFinancials)
        End If

        oContactLVCust.WindowsManager = m_oForms
        oContactLVCust.AppEngine = Me.appFinancials

        oContactLVCust.Name = "Customer ListView"
        oContactLVCust.BusinessObject = oCustomer

        oContactLVCust.Parent = MyCustGroup.Container

        ' Sharing the standard toolbar and manager lets the list view add its own buttons to the
        ' main toolbar.
        oContactLVCust.Toolbar = tStandardMenuBar
        oContactLVCust.ToolbarManager = UltraToolbarsManager1
        oContactLVCust.Dock = DockStyle.Fill
    End Sub


    ''' <summary>
    ''' Same reuse rule as the customer list, applied to suppliers and compared against
    ''' SupplierMasterList.
    ''' </summary>
    Private Sub PopulateSupplierList(ByVal MySuppGroup As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup)
        Dim oSupplier As New cSupplier(connectionstring)

        If Me.appFinancials.SupplierMasterList.Count <> oContactLVSupp.ListCount Or oContactLVSupp.ListCount = 0 Then
            oContactLVSupp.Dispose()
            oContactLVSupp = New BRAROZO.SME.Contact.UI.Win.ContactsListView(Me, Me.appFinancials)
        End If


        oContactLVSupp.WindowsManager = m_oForms
        oContactLVSupp.AppEngine = Me.appFinancials

        oContactLVSupp.Name = "Supplier ListView"
        oContactLVSupp.BusinessObject = oSupplier

        oContactLVSupp.Parent = MySuppGroup.Container

        oContactLVSupp.Toolbar = tStandardMenuBar
        oContactLVSupp.ToolbarManager = UltraToolbarsManager1
        oContactLVSupp.Dock = DockStyle.Fill
    End Sub

    ''' <summary>
    ''' Same reuse rule, but the count is compared against BankAccountMasterList, while the bound
    ''' object is a cBank.
    ''' </summary>
    Private Sub PopulateBanksList(ByVal MyBanksGroup As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup)
        Dim oBank As New cBank(connectionstring)

        If Me.appFinancials.BankAccountMasterList.Count <> oContactLVBank.ListCount Or oContactLVBank.ListCount = 0 Then
            oContactLVBank.Dispose()
            oContactLVBank = New BRAROZO.SME.Contact.UI.Win.ContactsListView(Me, Me.appFinancials)
        End If

        oContactLVBank.WindowsManager = m_oForms
        oContactLVBank.AppEngine = Me.appFinancials

        oContactLVBank.Name = "Banks ListView"
        oContactLVBank.BusinessObject = oBank
        oContactLVBank.Parent = MyBanksGroup.Container

        oContactLVBank.Toolbar = tStandardMenuBar
        oContactLVBank.ToolbarManager = UltraToolbarsManager1
        oContactLVBank.Dock = DockStyle.Fill
    End Sub

    ''' <summary>
    ''' Always recreates the stock grid, then reloads the toolbar for the stock group so its buttons
    ''' match the new grid.
    ''' </summary>
    Private Sub PopulateStockGrid(ByVal MyStockGroup As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup)

        If Not stockGrid Is Nothing Then
            stockGrid.Dispose()
            stockGrid = Nothing
        End If

        stockGrid = New Stock.UI.Win.StockListView
        stockGrid.WindowsManager = m_oForms
        stockGrid.setAppEngine = appFinancials

        stockGrid.Parent = MyStockGroup.Container
        stockGrid.Dock = DockStyle.Fill

        LoadToolbar(ExGroups.Stock, "")
    End Sub

    ''' <summary>
    ''' Always recreates the nominal ledger grid and loads the nominal group toolbar afterwards.
    ''' </summary>
    Private Sub PopulateNomLedgerGrid(ByVal MyNomLedgerGroup As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup)

        If Not nomLedgerGrid Is Nothing Then
            nomLedgerGrid.Dispose()
            nomLedgerGrid = Nothing
        End If

        nomLedgerGrid = New Ledger.UI.Win.NominalListView
        nomLedgerGrid.WindowsManager = m_oForms
        nomLedgerGrid.setAppEngine = appFinancials

        nomLedgerGrid.Parent = MyNomLedgerGroup.Container
        nomLedgerGrid.Dock = DockStyle.Fill

        LoadToolbar(ExGroups.Nominal, "")
    End Sub

    ''' <summary>
    ''' Builds a minimal toolbar for the state before a company is open. Of the popup tools, only
    ''' the company popup is kept; every other popup tool is disabled.
    ''' </summary>
    Public Function LoadSkeletonToolbar(ByVal pToolbar As UltraToolbar, ByVal pToolbarManager As UltraToolbarsManager)
        Dim toolObj As New Tools.Tools(appFinancials)
        Dim oNewButtonTool As ButtonTool
        Dim pButtonToolColl As Collection
        Dim pPopupButtonToolColl As Collection

        Dim Coll As New Microsoft.VisualBasic.Collection
        pPopupButtonToolColl = toolObj.GetPopupButtonTools

        For Each oNewButtonTool In pPopupButtonToolColl

            If oNewButtonTool.Key = ToolbuttonKey.tbCompanyPopup.ToString Then
                Coll.Add(oNewButtonTool)
            Else
                oNewButtonTool.SharedProps.Enabled = False
            End If
        Next

        ' An empty button collection and Nothing are passed, so the resulting toolbar holds only
        ' the collected popup tools.
        CreateSpecificToolbar(New Microsoft.VisualBasic.Collection, Nothing, Coll, pToolbar, pToolbarManager)
    End Function

    ''' <summary>
    ''' No Case matches any key, so bState stays False for every input.
    ''' </summary>
    Private Function IsOtherToolbarItem(ByVal pKey As String) As Boolean
        Dim bState As Boolean = False

        Select Case pKey

            Case Else
        End Select

        Return bState

    End Function

    ''' <summary>
    ''' Passes straight through to Tools.CreateMyToolbar, using a Tools instance bound to the
    ''' current engine.
    ''' </summary>
    Public Function CreateSpecificToolbar(ByVal pButtonToolColl As Collection, ByVal pNewButtonTool As ButtonTool, ByVal pNewPopupButtonToolColl As Collection, ByVal pToolbar As UltraToolbar, ByVal pToolbarManager As UltraToolbarsManager) As UltraToolbar

        Dim toolObj As New Tools.Tools(appFinancials)

        Return toolObj.CreateMyToolbar(pButtonToolColl, pNewButtonTool, pNewPopupButtonToolColl, pToolbar, pToolbarManager)
    End Function

    ''' <summary>
    ''' Switches to a newly selected company. The connection string must be stored before
    ''' RefreshApplication, which rebuilds the application against it.
    ''' </summary>
    Protected Sub CompanySelected(ByVal psConnectString As String)

        connectionstring = psConnectString

        Call RefreshApplication(True, True, False)

        If Not Me.appFinancials Is Nothing Then

            ' The VAT menu is hidden when the company is flagged as not VAT registered.
            Me.UltraToolbarsManager1.Toolbars("Main Menu").Tools("VATMenuTool").SharedProps.Visible = Not Me.appFinancials.NonVatRegistered

        End If

    End Sub

    ''' <summary>
    ''' Removes and disposes every control in every explorer-bar group. Removing the control at
    ''' index a shifts the rest down, so a stays 0 and the loop ends when the container is empty.
    ''' </summary>
    Private Function ClearListViews()
        Dim nCont As Control
        Dim a As Integer
        Dim group As UltraExplorerBarGroup

        For Each group In Me.UltraExplorerBar1.Groups
            If group.Container.Controls.Count > 0 Then
                Do While a < group.Container.Controls.Count
                    nCont = group.Container.Controls(a)

                    group.Container.Controls.Remove(nCont)
                    nCont.Dispose()
                    nCont = Nothing
                Loop
            End If

            ' Resets the index for the next group. The first group relies on the Integer default
            ' of 0.
            a = 0
        Next

    End Function

    ''' <summary>
    ''' Clears the context toolbar always. By default it also clears the main menu, the standard
    ''' toolbar and every tool in the manager.
    ''' </summary>
    Private Function ClearToolbars(Optional ByVal DoNotClearMainMenu As Boolean = False)

        Me.tContextFormsMenuBar.Tools.Clear()

        If DoNotClearMainMenu = False Then
            Me.MainMenuBar.Tools.Clear()
            Me.tStandardMenuBar.Tools.Clear()
            UltraToolbarsManager1.Tools.Clear()

        Else

            ' Keep mode: only standard-toolbar tools whose key is not on the main menu are
            ' removed, both from the manager and from the bar.
            Dim a As Integer

            Do While a < Me.tStandardMenuBar.Tools.Count
                Dim toolbarToColl As ToolBase = Me.tStandardMenuBar.Tools(a)

                If Me.MainMenuBar.Tools.Exists(toolbarToColl.Key) = False Then
                    If Me.UltraToolbarsManager1.Tools.Exists(toolbarToColl.Key) Then
                        Me.UltraToolbarsManager1.Tools.Remove(toolbarToColl)

                    End If

                    If Me.tStandardMenuBar.Tools.Exists(toolbarToColl.Key) Then
                        Me.tStandardMenuBar.Tools.Remove(toolbarToColl)
                    End If
                    ' Removing a tool shifts the later ones down, so the index is stepped back
                    ' before the increment. For example, with tools A, B, C and B removed at index
                    ' 1, index 1 is checked again and finds C.
                    a = a - 1
                End If

                a = a + 1

            Loop

        End If

    End Function

    ''' <summary>
    ''' Maps an explorer group name to a Tools category. Only customers, suppliers and stock are
    ''' mapped; any other string leaves the result at the enum's default value.
    ''' </summary>
    Private Function ConvertCategory(ByVal psCat As String) As BRAROZO.SME.Financials.Win.Tools.Tools.Category

        If psCat = ExGroups.Customers Then
            ConvertCategory = Tools.Tools.Category.Customers

        End If

        If psCat = ExGroups.Suppliers Then
            ConvertCategory = Tools.Tools.Category.Suppliers

        End If

        If psCat = ExGroups.Stock Then
            ConvertCategory = Tools.Tools.Category.Stock

        End If
    End Function


    ''' <summary>
    ''' If the window manager says other processes must stop first, closing is cancelled before any
    ''' state is saved.
    ''' </summary>
    Private Sub FinApp_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        If Not Me.m_oForms Is Nothing Then
            If Me.m_oForms.StopOtherProcesses Then
                e.Cancel = True
                Exit Sub
            End If

        End If

        Dim oConfigReaderWriter As New Functions.ConfigReaderWriter

        If Not appFinancials Is Nothing Then
            If appFinancials.ConnectionBroker <> "" Then
                ' Resets the nominal password flag for the open company, but only when a
                ' connection is set.
                appFinancials.SaveNominalPasswordFlag(appFinancials.ConnectionBroker, False)
            End If
        End If


        ' Geometry is saved only for a restored or maximised, non-zero-sized window, so a
        ' minimised position is never written to the config.
        If Me.WindowState <> FormWindowState.Minimized And Me.Width <> 0 And Me.Height <> 0 Then
            oConfigReaderWriter.WriteXMLData("ScreenConfiguration", "Width", Functions.ConfigReaderWriter.ConfigFileType.FinAppConfig, Me.Width())
            oConfigReaderWriter.WriteXMLData("ScreenConfiguration", "Height", Functions.ConfigReaderWriter.ConfigFileType.FinAppConfig, Me.Height())
            oConfigReaderWriter.WriteXMLData("ScreenConfiguration", "Left", Functions.ConfigReaderWriter.ConfigFileType.FinAppConfig, Me.Left())
            oConfigReaderWriter.WriteXMLData("ScreenConfiguration", "Top", Functions.ConfigReaderWriter.ConfigFileType.FinAppConfig, Me.Top())
        End If


        ' Closes the database connection for the old central location, which has to happen before
        ' that file can be deleted below.
        CloseDatabaseConnection(connectionStringPart1 & oldCentralLocation & ";Jet OLEDB:Database Password=DB_PASSWORD_PLACEHOLDER")


        ' The old central file is deleted only when a move was flagged, both files exist and the
        ' paths differ. A failed delete is written to the console and does not stop closing.
        If CentralLocationChanged Then
            If System.IO.File.Exists(newCentralLocation) Then
                If System.IO.File.Exists(oldCentralLocation) Then

                    If oldCentralLocation <> newCentralLocation Then
                        Try

                            File.Delete(oldCentralLocation)
                        Catch ex As Exception
                            Console.WriteLine("Error occurred on deleting the file: " & ex.Message)
                        End Try
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Before a tab shows, the Overview form stored in the selected group's Tag is looked up in the
    ''' first tab group. Its index is then passed to DoOverviewSettings.
    ''' </summary>
    Private Sub UltraTabbedMdiManager1_TabDisplaying(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTabbedMdi.MdiTabEventArgs) Handles UltraTabbedMdiManager1.TabDisplaying
        Dim p_Overview As Overview
        Dim group As UltraExplorerBarGroup
        Dim indexGroup As Integer


        ' The window manager can set this flag through OverrideFormDisplayOptions to skip these
        ' checks while it arranges forms.
        If m_DoNotPerformDisplayChecks Then
            Exit Sub
        End If

        group = UltraExplorerBar1.SelectedGroup

        If Not group Is Nothing Then
            If Not group.Tag Is Nothing Then

                p_Overview = CType(group.Tag, Overview)
                indexGroup = UltraTabbedMdiManager1.TabGroups.Item(0).Tabs.IndexOf(p_Overview)

                Call DoOverviewSettings(indexGroup)
            End If
        End If
    End Sub

    ''' <summary>
    ''' With category filtering on, a non-overview form is unhidden when its Tag equals the current
    ''' category or the generic group, and hidden otherwise. With filtering off, every non-overview
    ''' form is unhidden.
    ''' </summary>
    Private Sub UltraTabbedMdiManager1_TabDisplayed(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTabbedMdi.MdiTabEventArgs) Handles UltraTabbedMdiManager1.TabDisplayed
        Dim p_Overview As Overview

        If m_DoNotPerformDisplayChecks Then
            Exit Sub
        End If

        ' This instance is only used for its type in the comparisons below.
        p_Overview = New Overview

        If Not e.Tab.Form Is Nothing Then
            If Me.m_FilterByCategory Then
                If e.Tab.Form.GetType IsNot p_Overview.GetType Then
                    If e.Tab.Form.Tag = Me.m_CurrentCategory Or e.Tab.Form.Tag = ExGroups.Generic Then
                        Me.m_oForms.SetUnhideForm(e.Tab.Form)
                    Else
                        Me.m_oForms.SetHideForm(e.Tab.Form)
                    End If
                End If
            Else
                If e.Tab.Form.GetType IsNot p_Overview.GetType Then
                    Me.m_oForms.SetUnhideForm(e.Tab.Form)
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Handles the manager's OverrideFormDisplayOptions event. The flag it sets turns off the logic
    ''' in both tab handlers above.
    ''' </summary>
    Private Sub OverrideFormDisplayOperations(ByVal overrideOperations As Boolean) Handles m_oForms.OverrideFormDisplayOptions
        Me.m_DoNotPerformDisplayChecks = overrideOperations
    End Sub

    ''' <summary>
    ''' Starts a new company only when the companies group is not current and CloseOpenWindows
    ''' returns True. The helper is disposed right after use.
    ''' </summary>
    Public Sub NewCompany()
        Dim pContactFuncs As Contact.UI.Win.CommonContactFuncs

        If m_CurrentCategory <> ExGroups.Companies Then
            If CloseOpenWindows() Then
                SelectGroup(ExGroups.Companies)
                pContactFuncs = New Contact.UI.Win.CommonContactFuncs(appFinancials, Me)
                pContactFuncs.WindowsManager = m_oForms
                pContactFuncs.NewCompany()

                pContactFuncs.Dispose()

            End If
        End If

    End Sub

    ''' <summary>
    ''' Unlike NewCompany, this does not call CloseOpenWindows before switching to the companies
    ''' group.
    ''' </summary>
    Public Sub OpenCompany()
        Dim pContactFuncs As Contact.UI.Win.CommonContactFuncs

        If m_CurrentCategory <> ExGroups.Companies Then
            SelectGroup(ExGroups.Companies)

            pContactFuncs = New Contact.UI.Win.CommonContactFuncs(appFinancials, Me)
            pContactFuncs.WindowsManager = m_oForms
            pContactFuncs.OpenCompany()

            pContactFuncs.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Same pattern as OpenCompany, handing off to RegisterOrMigrateCompany.
    ''' </summary>
    Public Sub RegisterMigrateCompany()
        Dim pContactFuncs As Contact.UI.Win.CommonContactFuncs

        If m_CurrentCategory <> ExGroups.Companies Then
            SelectGroup(ExGroups.Companies)

            pContactFuncs = New Contact.UI.Win.CommonContactFuncs(appFinancials, Me)
            pContactFuncs.WindowsManager = m_oForms
            pContactFuncs.RegisterOrMigrateCompany()

            pContactFuncs.Dispose()
        End If

    End Sub


    ''' <summary>
    ''' Selects the banks group, then opens bank account activity. An already open instance found by
    ''' name is surfaced, and the new one is disposed.
    ''' </summary>
    Private Sub BankMenuBankAccountActivity_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles BankMenuBankAccountActivity.ToolClick
        Dim oBankActivity As Contact.UI.Win.BankAccountActivity
        Dim strConsts As New StringConstants

        Call SelectGroup(ExGroups.Banks)

        oBankActivity = New Contact.UI.Win.BankAccountActivity
        oBankActivity.AppEngine = appFinancials
        oBankActivity.WindowsManager = m_oForms
        oBankActivity.Toolbar = tStandardMenuBar
        oBankActivity.ToolbarManager = UltraToolbarsManager1

        If Not m_oForms Is Nothing Then
            If Not m_oForms.OpenForm(strConsts.NO_GUID, oBankActivity.Name) Then
                m_oForms.CreateForm(oBankActivity, ExGroups.Banks, "View Bank Account Activity", , , "NO GUID")
            Else
                oBankActivity.Dispose()
                oBankActivity = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens sales receipts for the banks group. The ledger type is passed both to the constructor
    ''' and to the Ledger property.
    ''' </summary>
    Private Sub BankMenuReceivePayment_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles BankMenuReceivePayment.ToolClick
        Dim pReceiptsAndPayments As Contact.UI.Win.ReceiptsAndPayments
        Dim strConsts As New StringConstants

        SelectGroup(ExGroups.Banks)

        pReceiptsAndPayments = New Contact.UI.Win.ReceiptsAndPayments(Me.appFinancials.ConnectionBroker, Contact.UI.Win.ReceiptsAndPayments.enumLedgerType.Sales)
        pReceiptsAndPayments.Ledger = Contact.UI.Win.ReceiptsAndPayments.enumLedgerType.Sales

        pReceiptsAndPayments.ConnectString = Me.appFinancials.ConnectionBroker
        pReceiptsAndPayments.AppEngine = Me.appFinancials
        pReceiptsAndPayments.Toolbar = tStandardMenuBar
        pReceiptsAndPayments.ToolbarManager = UltraToolbarsManager1
        pReceiptsAndPayments.WindowsManager = m_oForms

        If Not m_oForms Is Nothing Then
            ' RefreshContents is passed to both OpenForm and CreateForm, so a duplicate window
            ' refreshes its contents instead of opening a second copy.
            If Not m_oForms.OpenForm(strConsts.NO_GUID, pReceiptsAndPayments.Name, DuplicateFormTypes.RefreshContents) Then
                m_oForms.CreateForm(pReceiptsAndPayments, ExGroups.Banks, "Sales Receipts", , , "NO GUID", DuplicateFormTypes.RefreshContents)

            Else
                pReceiptsAndPayments.Dispose()
                pReceiptsAndPayments = Nothing
            End If
        End If
    End Sub

End Class
