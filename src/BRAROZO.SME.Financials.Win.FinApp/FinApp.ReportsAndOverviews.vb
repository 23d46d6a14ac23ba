' Handles the financials main MDI window's reporting menu, its per-group overview screens, the
' options and licence dialogs, the run date status panel and the disabling of commands for review
' copies. Most report commands switch the explorer bar to the matching group through SelectGroup
' and then raise a report event on m_Events for other code to handle. Each explorer bar group
' keeps its Overview form in its Tag. DoGroups builds the group's overview control and passes it
' to DoOverviewScreen, which creates or re-shows that Overview and then calls DoOverviewSettings
' to pin it as the first tab and hide forms from other categories. The m_ShowOverviewScreens and
' m_FilterByCategory flags, set by ShowOverviewScreens and FilterFormsByCategory, steer that flow,
' and OverviewFormClosed clears the Tag that holds a given Overview so the next pass builds a new
' one.
Option Explicit On 

Imports BRAROZO.SME.Financials.Win.FinApp.FinApp
Imports System.Windows.Forms
Imports BRAROZO.SME.Financials.Win.Tools
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Financials.Win.FinApp.dlgOptions
Imports BRAROZO.SME.Reports.UI.Win
Imports BRAROZO.SME.Codes.Codes
Imports BRAROZO.SME.Codes.UI.Win
Imports BRAROZO.SME.Financials.Win.FinApp.EnterLic
Imports BRAROZO.SME.Licensing
Imports BRAROZO.SME.Invoice.InvoiceSales
Imports BRAROZO.SME.Invoice.InvoicePayments
Imports BRAROZO.SME.Reports.Reports
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME.Ledger.Ledger
Imports BRAROZO.SME.Ledger.UI.Win
Imports BRAROZO.SME.Stock.UI.Win
Imports BRAROZO.SME.Stock
Imports BRAROZO.SME.Invoice.UI.Win
Imports BRAROZO.SME.Financials.Win.MainMenuItem
Imports BRAROZO.SME.Period.UI.Win
Imports BRAROZO.SME
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinExplorerBar
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Contact.UI.Win
Imports BRAROZO.SME.Codes.UI.Win.ReleaseNotes

Partial Public Class FinApp


    Inherits System.Windows.Forms.Form

#Region "Declarations"


#Region "Define variables for the class"

#End Region

#End Region

#Region "Class level objects"

    'Events class that raises events

    'Windows Manager class to take care of all the
    'open windows. Also it is the one containing all the
    'other windows


#End Region

#Region "Reporting menu events"

    Private Sub ReportingMenuReceiptsDayBook_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuReceiptsDayBook.ToolClick

        ' Day-book reports go through a modal ReportOptions dialog that is given the windows
        ' manager and the application engine.
        Dim oReportOptions As New ReportOptions(Reports.UI.Win.ReportType.ReceiptsDaybook, m_oForms, appFinancials)

        ' The explorer bar moves to Customers only when the dialog returns OK, so cancelling
        ' leaves the current group selected.
        If oReportOptions.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            SelectGroup(ExGroups.Customers)
        End If

    End Sub

    ''' <summary>
    ''' Same flow as the receipts day book, but the Suppliers group is selected on OK.
    ''' </summary>
    Private Sub ReportingMenuPaymentsDayBook_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuPaymentsDayBook.ToolClick

        Dim oReportOptions As New ReportOptions(Reports.UI.Win.ReportType.PaymentsDaybook, m_oForms, appFinancials)

        If oReportOptions.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            SelectGroup(ExGroups.Suppliers)
        End If

    End Sub

    ''' <summary>
    ''' Customer reports all follow one pattern: switch the explorer bar to Customers if that group
    ''' exists, then raise the report event on m_Events; this form does not build the report itself.
    ''' </summary>
    Private Sub ReportingMenuCustLedgers_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuCustLedgers.ToolClick

        SelectGroup(ExGroups.Customers)
        m_Events.FireReportCustLedger()

    End Sub

    ''' <summary>
    ''' The aged report event is shared: True is passed from the aged debtors command and False from
    ''' the aged creditors command.
    ''' </summary>
    Private Sub ReportingMenuAgedDebtors_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuAgedDebtors.ToolClick

        SelectGroup(ExGroups.Customers)
        m_Events.FireReportAgedDebtorsCreditors(True)

    End Sub

    ''' <summary>
    ''' The contact history, list, detailed list and turnover events take the same Boolean as the
    ''' aged report, with True from the customer commands and False from the matching supplier
    ''' commands.
    ''' </summary>
    Private Sub ReportingMenuCustHistory_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuCustHistory.ToolClick

        SelectGroup(ExGroups.Customers)
        m_Events.FireReportContactHistory(True)

    End Sub

    Private Sub ReportingMenuCustList_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuCustList.ToolClick

        SelectGroup(ExGroups.Customers)
        m_Events.FireReportContactList(True)

    End Sub

    Private Sub ReportingMenuCustListDetailed_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuCustListDetailed.ToolClick

        SelectGroup(ExGroups.Customers)
        m_Events.FireReportContactListDetailed(True)

    End Sub

    Private Sub ReportingMenuSalesTurnover_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuSalesTurnover.ToolClick

        SelectGroup(ExGroups.Customers)
        m_Events.FireReportContactTurnover(True)

    End Sub

    ''' <summary>
    ''' Supplier reports mirror the customer ones and select the Suppliers group first; remittance
    ''' and supplier ledger have their own events with no Boolean.
    ''' </summary>
    Private Sub ReportingMenuRemittance_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuRemittance.ToolClick

        SelectGroup(ExGroups.Suppliers)
        m_Events.FireReportSupplierRemittance()

    End Sub

    Private Sub ReportingMenuSuppLedgers_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuSuppLedgers.ToolClick

        SelectGroup(ExGroups.Suppliers)
        m_Events.FireReportSupplierLedger()

    End Sub

    ''' <summary>
    ''' False asks for the creditors side of the event that ReportingMenuAgedDebtors raises with
    ''' True.
    ''' </summary>
    Private Sub ReportingMenuAgedCreditors_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuAgedCreditors.ToolClick

        SelectGroup(ExGroups.Suppliers)
        m_Events.FireReportAgedDebtorsCreditors(False)

    End Sub

    Private Sub ReportingMenuSuppHistory_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuSuppHistory.ToolClick

        SelectGroup(ExGroups.Suppliers)
        m_Events.FireReportContactHistory(False)

    End Sub

    Private Sub ReportingMenuSuppList_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuSuppList.ToolClick

        SelectGroup(ExGroups.Suppliers)
        m_Events.FireReportContactList(False)

    End Sub

    Private Sub ReportingMenuSuppListDetailed_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuSuppListDetailed.ToolClick

        SelectGroup(ExGroups.Suppliers)
        m_Events.FireReportContactListDetailed(False)

    End Sub

    Private Sub ReportingMenuPurchaseTurnover_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuPurchaseTurnover.ToolClick

        SelectGroup(ExGroups.Suppliers)
        m_Events.FireReportContactTurnover(False)

    End Sub

    ''' <summary>
    ''' Nominal reports select the Nominal group, then raise one parameterless event per report.
    ''' </summary>
    Private Sub ReportingMenuNominalLedgers_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuNominalLedgers.ToolClick

        SelectGroup(ExGroups.Nominal)
        m_Events.FireReportNominalLedger()

    End Sub

    Private Sub ReportingMenuNominalCodesList_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuNominalCodesList.ToolClick

        SelectGroup(ExGroups.Nominal)
        m_Events.FireReportNominalCodesList()

    End Sub

    Private Sub ReportingMenuNominalTrialBalance_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuNominalTrialBalance.ToolClick

        SelectGroup(ExGroups.Nominal)
        m_Events.FireReportNominalTrialBalanceActive()

    End Sub

    Private Sub ReportingMenuNominalControlAccBalance_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuNominalControlAccBalance.ToolClick

        SelectGroup(ExGroups.Nominal)
        m_Events.FireReportControlAccounts()

    End Sub

    Private Sub ReportingMenuNominalQuickFigures_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuNominalQuickFigures.ToolClick

        SelectGroup(ExGroups.Nominal)
        m_Events.FireReportQuickFigures()

    End Sub

    Private Sub ReportingMenuNominalFixedAssets_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuNominalFixedAssets.ToolClick

        SelectGroup(ExGroups.Nominal)
        m_Events.FireReportFixedAssets()

    End Sub

    ''' <summary>
    ''' Unlike the other reports, the audit trail is opened here directly as an AuditTrailGrid
    ''' rather than through an event.
    ''' </summary>
    Private Sub ReportingMenuAudit_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuAudit.ToolClick
        Dim oAudit As New AuditTrailGrid()

        ' Before it is registered, the grid is given the engine, this form as MDI parent, the
        ' windows manager, the main toolbar manager and the standard menu bar.
        oAudit.AppEngine = appFinancials
        oAudit.MDIParent = Me
        oAudit.WindowsManager = m_oForms
        oAudit.ToolbarManager = UltraToolbarsManager1
        oAudit.Toolbar = tStandardMenuBar

        ' CreateForm files the grid under the Generic group with the Introduction tab and all tabs
        ' shown, and passes NoDuplication as its duplicate rule; DoOverviewSettings never hides a
        ' tab form whose Tag is the Generic key.
        m_oForms.CreateForm(oAudit, ExGroups.Generic, "Audit Trails", _
                  GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.NoDuplication)

    End Sub

    ''' <summary>
    ''' Stock reports select the Stock group and raise one event each, none of them taking
    ''' arguments.
    ''' </summary>
    Private Sub ReportingMenuStockList_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuStockList.ToolClick

        SelectGroup(ExGroups.Stock)
        m_Events.FireReportStockCodesList()

    End Sub

    Private Sub ReportingMenuStockValuation_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuStockValuation.ToolClick

        SelectGroup(ExGroups.Stock)
        m_Events.FireReportStockValuation()

    End Sub

    Private Sub ReportingMenuStockTurnover_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuStockTurnover.ToolClick

        SelectGroup(ExGroups.Stock)
        m_Events.FireReportStockTurnover()

    End Sub

    Private Sub ReportingMenuStockReOrderList_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuStockReOrderList.ToolClick

        SelectGroup(ExGroups.Stock)
        m_Events.FireReportStockReorderList()

    End Sub

    Private Sub ReportingMenuStockPriceList_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuStockPriceList.ToolClick

        SelectGroup(ExGroups.Stock)
        m_Events.FireReportStockPriceList()

    End Sub

    Private Sub ReportingMenuStockCodeTables_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuStockCodeTables.ToolClick

        SelectGroup(ExGroups.Stock)
        m_Events.FireReportStockCodeTables()

    End Sub

    Private Sub ReportingMenuStockAudit_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuStockAudit.ToolClick

        SelectGroup(ExGroups.Stock)
        m_Events.FireReportStockAuditTrails()

    End Sub

    ''' <summary>
    ''' VAT returns and statistics come under the Companies group, so that group is selected before
    ''' each VAT event.
    ''' </summary>
    Private Sub ReportingMenuVAT100_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuVAT100.ToolClick

        SelectGroup(ExGroups.Companies)
        m_Events.FireVAT100Report()

    End Sub

    Private Sub ReportingMenuVAT101_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuVAT101.ToolClick

        SelectGroup(ExGroups.Companies)
        m_Events.FireVAT101Report()

    End Sub

    Private Sub ReportingMenuVATDetailed_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuVATDetailed.ToolClick

        SelectGroup(ExGroups.Companies)
        m_Events.FireDetailedVATReport()

    End Sub

    Private Sub ReportingMenuVATStatistics_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ReportingMenuVATStatistics.ToolClick

        SelectGroup(ExGroups.Companies)
        m_Events.FireReportVATStatistics()

    End Sub

#End Region

#Region "Selection procedures"

    ''' <summary>
    '''     if the specified group is present, select it. Otherwise do nothing
    ''' </summary>
    ''' <param name="sGroup">Group to be selected</param>
    ''' <remarks></remarks>
    Public Function SelectGroup(ByVal sGroup As String)
        ' The argument is a group key such as an ExGroups value. Groups.IndexOf returns -1 when no
        ' group has that key, and only then is the selection left as it was. No return value is
        ' set, so callers get Nothing.
        Dim sInt As Integer

        sInt = UltraExplorerBar1.Groups.IndexOf(sGroup)

        If sInt <> -1 Then
            UltraExplorerBar1.SelectedGroup = UltraExplorerBar1.Groups(sInt)
        End If
    End Function

#End Region

#Region "Overview Screen Stuff"

    ''' <summary>
    '''     Set the  property to show or hide the Overview Screens
    ''' </summary>
    ''' <param name="bShow">Boolean showing whether to show the screens</param>
    ''' <remarks></remarks>
    Public Sub ShowOverviewScreens(ByVal bShow As Boolean)

        Dim selGroup As UltraExplorerBarGroup
        Dim oScreen As Overview
        Dim selectedGroup As UltraExplorerBarGroup

        ' The flag is stored first because DoOverviewScreen, reached through DoGroups below, reads
        ' m_ShowOverviewScreens to decide whether to build or close overviews.
        m_ShowOverviewScreens = bShow

        If m_ShowOverviewScreens = False Then
            ' Turning overviews off closes every Overview kept in a group Tag and clears the Tag,
            ' so switching back on later builds new ones.
            For Each selGroup In UltraExplorerBar1.Groups
                If Not selGroup.Tag Is Nothing Then
                    oScreen = CType(selGroup.Tag, Overview)
                    If Not oScreen Is Nothing Then
                        oScreen.Close()
                        selGroup.Tag = Nothing
                    End If
                End If
            Next
        Else
            ' Turning them on rebuilds only the selected group's overview, and False skips
            ' repopulating that group's list view.
            selectedGroup = UltraExplorerBar1.SelectedGroup
            If Not selectedGroup Is Nothing Then
                DoGroups(selectedGroup, False)
            End If
        End If

    End Sub

    ''' <summary>
    '''     sets whether to filter all forms by the overview being displayed
    ''' </summary>
    ''' <param name="bFilter">Boolean indicating whether to filter forms by category</param>
    ''' <remarks></remarks>
    Public Sub FilterFormsByCategory(ByVal bFilter As Boolean)

        ' When m_oForms is Nothing only the flag is stored; DoOverviewSettings still reads it on
        ' the next overview pass.
        m_FilterByCategory = bFilter
        If Not m_oForms Is Nothing Then
            If m_FilterByCategory Then
                ' The shared current category on finWindowsManager is updated only when filtering
                ' is turned on, and turning it off leaves the last value in place.
                finWindowsManager.m_CurrentCategory = m_CurrentCategory
            End If
            ' ShowOrHideForm receives both the category and the flag, so it runs whether filtering
            ' was switched on or off.
            m_oForms.ShowOrHideForm(m_CurrentCategory, m_FilterByCategory)
        End If

    End Sub

    ''' <summary>
    '''     Enable or disable the MDI tab manager
    ''' </summary>
    ''' <param name="bHide">True to disable the tab manager</param>
    ''' <remarks></remarks>
    Public Sub ShowOrHideMDITAbManager(ByVal bHide As Boolean) Handles m_oForms.ShowHideMDIManager

        ' This runs when the windows manager raises ShowHideMDIManager. The tabbed MDI manager is
        ' disabled when bHide is True and enabled otherwise, the same switch DoOverviewScreen sets
        ' from the category's form count.
        Dim objMGR As UltraComponentControlManagerBase

        objMGR = UltraTabbedMdiManager1

        If bHide Then
            objMGR.Enabled = False
        Else
            objMGR.Enabled = True
        End If

    End Sub

    Public Sub OnSetMDIForm() Handles m_oForms.SetMDIForm

        ' Answers the windows manager's SetMDIForm event by giving it this form as its MDI parent.
        m_oForms.MDIParent = Me

    End Sub

    ''' <summary>
    ''' Shows the selected group's Overview, hosting pUserControl, and then shows every form in that
    ''' group's category. No return value is set.
    ''' </summary>
    Private Function DoOverviewScreen(ByVal pUserControl As System.Windows.Forms.Control, ByVal selGroup As UltraExplorerBarGroup)

        Dim tab As Infragistics.Win.UltraWinTabbedMdi.MdiTab
        Dim bAddedNewTab As Boolean

        Dim overview As Overview
        Dim newOverview As New Overview
        Dim group As UltraExplorerBarGroup
        Dim tabIndex As Integer
        Dim selGroupName As String
        Dim categoryForms As System.Collections.ArrayList
        Dim categoryForm As System.Windows.Forms.Form
        Dim mgr As UltraComponentControlManagerBase

        ' With overviews switched off, the Else branch below only closes the existing overviews
        ' and does not clear their Tags itself.
        If m_ShowOverviewScreens = True Then

            ' Every group's Overview is hidden first, so that only the selected group's one is
            ' visible at the end.
            For Each group In UltraExplorerBar1.Groups
                If Not group.Tag Is Nothing Then
                    overview = CType(group.Tag, Overview)
                    overview.Visible = False
                End If
            Next

            If Not selGroup Is Nothing Then
                selGroupName = selGroup.Key
                ' A group without an Overview gets a new one wrapping the supplied control. It
                ' fills the MDI client area, is tracked by the tabbed manager, and is remembered
                ' in the group's Tag.
                If selGroup.Tag Is Nothing Then
                    newOverview.UserControlForForm = pUserControl
                    If Not pUserControl Is Nothing Then
                        pUserControl.Dock = System.Windows.Forms.DockStyle.Fill
                    End If

                    newOverview.TabbedMdiManager = Me.UltraTabbedMdiManager1
                    newOverview.MdiParent = Me
                    newOverview.Dock = DockStyle.Fill
                    newOverview.Show()
                    selGroup.Tag = newOverview

                Else
                    ' For an existing Overview, pUserControl is not used; the Overview built on
                    ' the first visit is shown again.
                    overview = CType(selGroup.Tag, Overview)

                    ' The Overview's position is looked up in the first tab group. If there are no
                    ' tab groups but there are hidden tabs, its tab is taken from the hidden list
                    ' and moved back into a group. If neither holds tabs, tabIndex stays 0.
                    If Me.UltraTabbedMdiManager1.TabGroups.Count > 0 Then
                        tabIndex = Me.UltraTabbedMdiManager1.TabGroups(0).Tabs.IndexOf(overview)

                    ElseIf Me.UltraTabbedMdiManager1.HiddenTabs.Count > 0 Then
                        tabIndex = Me.UltraTabbedMdiManager1.HiddenTabs.IndexOf(overview)

                        ' An Overview that is not found among the hidden tabs falls back to the
                        ' first hidden tab, which the type check below then guards.
                        If tabIndex = -1 Then
                            tabIndex = 0
                        End If

                        tab = Me.UltraTabbedMdiManager1.HiddenTabs(tabIndex)

                        ' Only a tab whose form is an Overview is moved; any other form leaves
                        ' tabIndex at its hidden-list value.
                        If tab.Form.GetType Is overview.GetType Then

                            If Not tab Is Nothing Then
                                If Not tab.Form Is Nothing Then
                                    If Not tab.Form.Visible Then
                                        ' A hidden form is made visible only for the move, and
                                        ' bAddedNewTab records that so it can be hidden again
                                        ' afterwards.
                                        bAddedNewTab = True
                                        tab.Form.Visible = True
                                    End If
                                End If

                                ' The tab joins the first existing group, or a new group is
                                ' created at the first position when none exists.
                                If Me.UltraTabbedMdiManager1.TabGroups.Count > 0 Then
                                    tab.MoveToGroup(Infragistics.Win.UltraWinTabbedMdi.MdiTabGroupPosition.First)
                                Else
                                    tab.MoveToNewGroup(Infragistics.Win.UltraWinTabbedMdi.MdiTabGroupPosition.First)
                                End If
                            End If

                            ' The index is read again from TabGroups(0) because moving the tab
                            ' changed where it sits.
                            tabIndex = Me.UltraTabbedMdiManager1.TabGroups(0).Tabs.IndexOf(overview)

                            If bAddedNewTab Then
                                If Not tab Is Nothing Then
                                    If Not tab.Form Is Nothing Then
                                        tab.Form.Visible = False
                                    End If
                                End If
                            End If

                        End If
                    End If

                    ' For example, moving from Customers to Suppliers hides the Customers Overview
                    ' in the loop above and shows the Suppliers one here, before
                    ' DoOverviewSettings arranges the tabs.
                    overview.Visible = True
                    DoOverviewSettings(tabIndex)

                    ' MdiParent, docking and position are set again on the stored Overview so it
                    ' fills the client area from the top-left corner.
                    overview = CType(selGroup.Tag, Overview)
                    overview.MdiParent = Me
                    overview.Dock = DockStyle.Fill
                    overview.Top = 0
                    overview.Left = 0

                End If
            End If

            'Gets the forms in the current category
            categoryForms = m_oForms.GetFormsInCategory(selGroupName)

            'MDI Form Toolbar Buttons Enabled/Disabled depending on if there are
            'any forms in the current category.

            mgr = UltraTabbedMdiManager1

            ' With no forms in the category the tabbed MDI manager is disabled, and one or more
            ' forms enable it.
            If categoryForms.Count = 0 Then
                mgr.Enabled = False
            Else
                mgr.Enabled = True
            End If

            ' Every form in the category is shown, docked to fill and raised in list order, so
            ' with several forms the last one in the list ends up in front.
            For Each categoryForm In categoryForms
                categoryForm.Visible = True
                categoryForm.BringToFront()
                categoryForm.Dock = DockStyle.Fill
            Next
        Else
            ' These Overviews are closed but their Tags stay set here; OverviewFormClosed is the
            ' method that clears the Tag for a closed Overview.
            For Each group In UltraExplorerBar1.Groups
                If Not group.Tag Is Nothing Then
                    overview = CType(group.Tag, Overview)
                    overview.Close()
                End If
            Next

        End If

    End Function

    ''' <summary>
    '''     show the options dialog
    ''' </summary>
    ''' <remarks></remarks>
    Private Function OpenOptions()
        ' The dialog receives the licence, the engine and the windows manager. After it closes,
        ' whatever its result, the centre status panel is refreshed from the engine's opening
        ' balances mode.
        Dim dlgOptions As New dlgOptions
        dlgOptions.Licence = m_License
        dlgOptions.setAppEngine = appFinancials
        dlgOptions.WinManager = m_oForms

        dlgOptions.ShowDialog()

        ' Without a loaded company engine the status bar is left unchanged.
        If Not appFinancials Is Nothing Then
            If appFinancials.OpeningBalancesMode = True Then
                m_Events.FireUpdateStatusBar("Company in Opening Balance Mode", StatusBarPanels.m_centerpanel)
            Else
                m_Events.FireUpdateStatusBar("", StatusBarPanels.m_centerpanel)
            End If
        End If
    End Function

    ''' <summary>
    ''' Loads a License through GetLicence with the argument 1, then gives it and the engine to the
    ''' dialog's entry control before showing the dialog modally over this form.
    ''' </summary>
    Private Function OpenLicence()
        Dim EnterLic As New EnterLic
        Dim newLic As New License

        newLic.GetLicence(1)
        EnterLic.LicenceEntry1.Licence = newLic
        EnterLic.LicenceEntry1.AppEngin = appFinancials
        Dim x As System.Windows.Forms.DialogResult

        x = EnterLic.ShowDialog(Me)
        ' Only a Cancel result closes the dialog explicitly; any other result leaves it as
        ' ShowDialog returned it.
        If x = DialogResult.Cancel Then
            EnterLic.Close()
        End If

    End Function

    Private Sub UltraStatusBar1_PanelDoubleClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinStatusBar.PanelClickEventArgs) Handles UltraStatusBar1.PanelDoubleClick
        ' The count comes from the shared finWindowsManager.FormArray, so any open window blocks a
        ' run date change.
        Dim x As Int32 = finWindowsManager.FormArray.Count


        ' The open-window check runs before the panel key is tested, so double-clicking any status
        ' panel while windows are open shows this message.
        If x <> 0 Then
            MsgBox("The run date cannot be changed when existing windows are open" & ChrW(13) & ChrW(10) & "Please close all windows before changing the run date", MsgBoxStyle.Critical, "Run Date")
        Else
            ' Only the RunDate panel opens the run date dialog, and only when a company engine is
            ' loaded; otherwise a hint goes to the centre panel.
            If e.Panel.Key = "RunDate" Then
                Dim newrd As New RunDate
                If Not appFinancials Is Nothing Then
                    newrd.setAppEngine = appFinancials
                    newrd.Dock = DockStyle.Fill
                    newrd.ShowDialog()
                Else
                    m_Events.FireUpdateStatusBar("The Run date can only be changed once a company is loaded", StatusBarPanels.m_centerpanel)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks the first tab group, pinning the Overview's tab and showing or hiding the other tab
    ''' forms by category.
    ''' </summary>
    Private Sub DoOverviewSettings(ByVal oIndex As Integer)
        Dim overview As Overview
        Dim tab As Infragistics.Win.UltraWinTabbedMdi.MdiTab
        Dim tabIndex As Integer

        ' This Overview exists only so that its runtime type can be compared with each tab's form.
        overview = New Overview

        If oIndex = -1 Then
            oIndex = 0
        End If

        ' Nothing happens when the tabbed manager has no tab groups.
        If Me.UltraTabbedMdiManager1.TabGroups.Count > 0 Then
            While tabIndex < Me.UltraTabbedMdiManager1.TabGroups(0).Tabs.Count

                tab = Me.UltraTabbedMdiManager1.TabGroups(0).Tabs(tabIndex)
                If Not tab.Form Is Nothing Then
                    ' The Overview tab cannot be closed, has no text and a zero tab width, and is
                    ' moved to the first position, so it sits first with no visible caption.
                    If tab.Form.GetType Is overview.GetType Then
                        tab.Settings.AllowClose = DefaultableBoolean.False
                        Me.UltraTabbedMdiManager1.TabGroups(0).Settings.ShowCloseButton = DefaultableBoolean.Default
                        tab.Text = ""
                        tab.Settings.TabWidth = 0
                        tab.Settings.TabAppearance.BorderAlpha = Alpha.UseAlphaLevel
                        Me.UltraTabbedMdiManager1.TabGroups(0).TabSettings.TabWidth = 0
                        Me.UltraTabbedMdiManager1.TabGroups(0).TabSettings.TabAppearance.BorderAlpha = Alpha.UseAlphaLevel

                        If Me.UltraTabbedMdiManager1.TabGroups(0).Tabs.Count > 0 Then
                            tab.Reposition(Me.UltraTabbedMdiManager1.TabGroups(0).Tabs(0), Infragistics.Win.UltraWinTabbedMdi.MdiTabPosition.First)
                        End If

                        tabIndex = tabIndex + 1
                    Else
                        ' A form is kept when its Tag is the current category key or the Generic
                        ' key, or when filtering is off. For example, with m_FilterByCategory True
                        ' and m_CurrentCategory the Stock key, a form tagged with the Customers
                        ' key is hidden while one tagged Generic stays.
                        If tab.Form.Tag = m_CurrentCategory Or tab.Form.Tag = ExGroups.Generic Or Not m_FilterByCategory Then
                            tab.Form.Focus()
                            tab.Form.Dock = DockStyle.Fill
                            tab.Form.BringToFront()
                            tabIndex = tabIndex + 1
                        Else
                            ' tabIndex is not advanced after hiding, so the loop relies on the
                            ' hidden form's tab leaving TabGroups(0).Tabs and the next tab taking
                            ' this index.
                            tab.Form.Visible = False
                        End If
                    End If
                End If
            End While
        End If

    End Sub

    ''' <summary>
    ''' Maps a group key to its overview control, records the key as finWindowsManager's current
    ''' category and passes the control to DoOverviewScreen; bDoListViews also refills that group's
    ''' list. A key that matches none of the six groups only refreshes the explorer bar.
    ''' </summary>
    Private Function DoGroups(ByVal selgroup As UltraExplorerBarGroup, ByVal bDoListViews As Boolean)

        Dim sGroup As String

        If Not selgroup Is Nothing Then

            sGroup = selgroup.Key

            ' Each group has its own If on the same key rather than an ElseIf, so every test runs
            ' and each branch acts only when the key equals its ExGroups value.
            If sGroup = ExGroups.Companies Then
                ' Companies differ from the other groups because the company details control also
                ' receives the engine's connection broker through CompanyLoaded.
                Dim newAllCompanyDetails As New Contact.UI.Win.AllCompanyDetails
                finWindowsManager.m_CurrentCategory = sGroup
                ' Without a loaded engine the control is still created and shown, but it is not
                ' connected to the engine or the windows manager.
                If Not appFinancials Is Nothing Then
                    newAllCompanyDetails.AppEngine = appFinancials
                    newAllCompanyDetails.WindowsManager = m_oForms
                    newAllCompanyDetails.CompanyLoaded(appFinancials.ConnectionBroker)
                End If

                DoOverviewScreen(newAllCompanyDetails, selgroup)

                ' False, as passed from ShowOverviewScreens, skips PopulateCompanyList and shows
                ' only the overview.
                If bDoListViews = True Then
                    PopulateCompanyList(selgroup)
                End If
            End If

            If sGroup = ExGroups.Customers Then
                Dim newCustomerOverview As New Contact.UI.Win.CustomerOverview
                Dim newCustomer As New cCustomer
                finWindowsManager.m_CurrentCategory = sGroup

                If Not appFinancials Is Nothing Then
                    newCustomerOverview.AppEngine = appFinancials
                    newCustomerOverview.WindowsManager = m_oForms
                End If

                DoOverviewScreen(newCustomerOverview, selgroup)

                If bDoListViews = True Then
                    PopulateCustomerList(selgroup)
                End If


            End If

            If sGroup = ExGroups.Suppliers Then
                Dim newSupplierOverview As New Contact.UI.Win.SupplierOverview
                Dim newSupplier As New cSupplier
                finWindowsManager.m_CurrentCategory = sGroup

                If Not appFinancials Is Nothing Then
                    newSupplierOverview.AppEngine = appFinancials
                    newSupplierOverview.WindowsManager = m_oForms
                End If

                DoOverviewScreen(newSupplierOverview, selgroup)

                If bDoListViews = True Then
                    PopulateSupplierList(selgroup)
                End If

            End If

            If sGroup = ExGroups.Banks Then

                Dim newBankOverview As New Contact.UI.Win.BankOverview

                finWindowsManager.m_CurrentCategory = sGroup

                If Not appFinancials Is Nothing Then
                    newBankOverview.AppEngine = appFinancials
                    newBankOverview.WindowsManager = m_oForms
                End If

                DoOverviewScreen(newBankOverview, selgroup)

                If bDoListViews = True Then
                    PopulateBanksList(selgroup)
                End If
            End If

            If sGroup = ExGroups.Stock Then

                Dim newStockOverview As New StockOverview
                finWindowsManager.m_CurrentCategory = sGroup

                If Not appFinancials Is Nothing Then
                    newStockOverview.AppEngine = appFinancials
                    newStockOverview.WindowsManager = m_oForms
                End If

                DoOverviewScreen(newStockOverview, selgroup)

                If bDoListViews = True Then
                    PopulateStockGrid(selgroup)
                End If
            End If

            If sGroup = ExGroups.Nominal Then

                Dim newNomLedgerOverview As New LedgerOverview
                finWindowsManager.m_CurrentCategory = sGroup

                If Not appFinancials Is Nothing Then
                    newNomLedgerOverview.AppEngine = appFinancials
                    newNomLedgerOverview.WindowsManager = m_oForms
                End If


                DoOverviewScreen(newNomLedgerOverview, selgroup)

                If bDoListViews = True Then
                    PopulateNomLedgerGrid(selgroup)
                End If

            End If

        End If

        ' The explorer bar is refreshed on every call, including when the group is Nothing.
        UltraExplorerBar1.Refresh()

    End Function

    ''' <summary>
    '''     Respond to the  event from the overview
    '''     base class and clear the tag of the appropriate
    '''     group
    ''' </summary>
    ''' <param name="gForm"></param>
    ''' <remarks></remarks>
    Public Sub OverviewFormClosed(ByVal gForm As System.Windows.Forms.Form)
        ' DirectCast requires gForm to be an Overview. Each group whose Tag is that same instance,
        ' compared by reference, has its Tag cleared, so DoOverviewScreen builds a new Overview
        ' the next time the group is shown.
        Dim group As UltraExplorerBarGroup
        Dim Overview As New Overview

        Overview = DirectCast(gForm, Overview)

        For Each group In UltraExplorerBar1.Groups
            If Not group.Tag Is Nothing Then
                If group.Tag Is Overview Then
                    group.Tag = Nothing
                End If
            End If
        Next

    End Sub

#End Region

#Region "Synchronisation Mode Stuff"

    Public Sub SetClientSyncMode(ByVal Mode As EditingMode)

        ' This function manipulates the ribbon bar to take away functionality
        ' that should not be available to the user. FOR NOW IT IS IMPORTANT
        ' TO REMEMBER TO ADD BUTTONS TO THIS IN ADDITION TO THOSE DEFINED
        ' ON CREATION AS THIS IS THE ONLY WAY THAT THEY CAN BE TURNED OFF!

        Select Case Mode
            ' Review copies and client copies share the reduced command set from
            ' SetForReviewCopyMode, ForReview goes to SetForBeingReviewedMode, and any other mode
            ' changes nothing here.
            Case EditingMode.BeingReviewed, EditingMode.OnClient
                SetForReviewCopyMode()
            Case EditingMode.ForReview
                SetForBeingReviewedMode()
        End Select

    End Sub
    ''' <summary>
    ''' SetForReviewCopyMode disables the commands that are not
    ''' available in the viewer for the review copies.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetForReviewCopyMode()

        ' Each command is disabled through SharedProps, which in the toolbar manager applies to
        ' every instance of that tool; this method never turns them back on.
        Try

            CustomerMenuRaiseTradingInv.SharedProps.Enabled = False
            CustomerMenuRaiseServiceInv.SharedProps.Enabled = False
            StockMenuNewStock.SharedProps.Enabled = False
            BankMenuNewBank.SharedProps.Enabled = False
            BankMenuReconcile.SharedProps.Enabled = False
            NominalMenuNewFixedAsset.SharedProps.Enabled = False
            NominalMenuNewPartners.SharedProps.Enabled = False
            NominalMenuFixedAssetDepreciation.SharedProps.Enabled = False
            CustomerMenuNewCustomer.SharedProps.Enabled = False
            SupplierMenuNewSupplier.SharedProps.Enabled = False
            ToolsMenuEraseTransactions.SharedProps.Enabled = False

        Catch ex As Exception
            ' A failure is only written to the console, and any tools after the failing line stay
            ' enabled.
            Console.WriteLine(ex.Message)
        End Try

    End Sub

#End Region


End Class
