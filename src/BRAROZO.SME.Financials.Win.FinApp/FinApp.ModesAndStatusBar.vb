' Main-window code that sets which menu commands are available for the company's editing mode,
' loads the toolbar for the selected explorer group, updates the status bar panels and opens child
' windows. Most handlers pass work to the application engine appFinancials, then show its
' CurrentCompany.CurrentMode in the FormMode status panel through GetMode. Invoice and backup
' windows are built, given the engine, the standard toolbar and the windows manager m_oForms, and
' then registered with m_oForms.CreateForm after the matching explorer group is selected.
' Accountant import and export run in the engine and report back through its completion events,
' which refresh the mode display and save session settings. On dispose, the form detaches its
' handlers from the shared Win.Events.Events source and stops trace logging to file.
Partial Public Class FinApp
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Puts the menus into the state used while the database is being reviewed. The period tool and
    ''' the erase command are disabled first and then enabled again at the end, so both finish
    ''' enabled along with the create, reconcile and depreciation commands. Any exception is written
    ''' to the console and not raised to the caller.
    ''' </summary>
    Private Sub SetForBeingReviewedMode()
        Try

            MainMenuBar.Tools.Item("PeriodMenuTool").SharedProps.Enabled = False
            ToolsMenuEraseTransactions.SharedProps.Enabled = False

            CustomerMenuRaiseTradingInv.SharedProps.Enabled = True
            CustomerMenuRaiseServiceInv.SharedProps.Enabled = True
            StockMenuNewStock.SharedProps.Enabled = True
            BankMenuNewBank.SharedProps.Enabled = True
            BankMenuReconcile.SharedProps.Enabled = True
            NominalMenuNewFixedAsset.SharedProps.Enabled = True
            NominalMenuNewPartners.SharedProps.Enabled = True
            NominalMenuFixedAssetDepreciation.SharedProps.Enabled = True
            CustomerMenuNewCustomer.SharedProps.Enabled = True
            SupplierMenuNewSupplier.SharedProps.Enabled = True
            ToolsMenuEraseTransactions.SharedProps.Enabled = True
            MainMenuBar.Tools.Item("PeriodMenuTool").SharedProps.Enabled = True

        Catch ex As System.Exception
            Console.WriteLine(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Switches the menus in or out of opening-balance entry. With True, raising sales, trading,
    ''' service and purchase invoices is disabled and Enter Opening Balances is enabled. With False,
    ''' all five are set the other way.
    ''' </summary>
    Public Sub SetOpeningBalanceMode(ByVal bValue As Boolean)

        CustomerMenuRaiseSalesInv.SharedProps.Enabled = Not (bValue)
        CustomerMenuRaiseTradingInv.SharedProps.Enabled = Not (bValue)
        CustomerMenuRaiseServiceInv.SharedProps.Enabled = Not (bValue)
        SupplierMenuRaisePurchInv.SharedProps.Enabled = Not (bValue)
        ToolsMenuEnterOpeningBal.SharedProps.Enabled = (bValue)

    End Sub

    ''' <summary>
    ''' Opens the erase-transactions window only if three conditions hold in order: the company is
    ''' not in a review mode, no child windows are open, and the nominal password is entered
    ''' correctly.
    ''' </summary>
    Private Sub ToolsMenuEraseTransactions_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ToolsMenuEraseTransactions.ToolClick

        Dim pfPasswordForm As New EraseTransactionsForm
        Dim pcPasswordCheck As New Ledger.UI.Win.PasswordChecker(appFinancials, Me)

        Dim bCanErase As Boolean

        bCanErase = True


        ' Review copies and completed reviews cannot be erased. In those modes the click does
        ' nothing and shows no message.
        If (appFinancials.CurrentCompany.CurrentMode = SME.EditingMode.BeingReviewedCopy) Or (appFinancials.CurrentCompany.CurrentMode = SME.EditingMode.ReviewComplete) Then bCanErase = False


        If (bCanErase) Then

            ' The windows manager's FormArray must be empty, so that no open child window still
            ' holds data that erasing would remove. If any window is open, the user is told to
            ' close them all first.
            If (WinManager.finWindowsManager.FormArray.Count) = 0 Then

                ' The password is checked against the nominal password for the engine's
                ' ConnectionBroker. A failed or cancelled entry leaves the sub before any form is
                ' shown.
                pcPasswordCheck.PasswordType = SME.PasswordType.PasswordNominal
                pcPasswordCheck.ConnectionStringToCheck = appFinancials.ConnectionBroker

                If Not pcPasswordCheck.EnterNominalPassword Then
                    Exit Sub
                Else
                    ' The embedded erase control receives the engine, the windows manager and the
                    ' explorer bar groups, so it can act on the same database and layout as the
                    ' main window. The form is shown modeless in the centre of the screen.
                    If Not pfPasswordForm.EraseDatabase1 Is Nothing Then

                        pfPasswordForm.EraseDatabase1.AppEngine = appFinancials
                        pfPasswordForm.EraseDatabase1.Dock = DockStyle.Fill
                        pfPasswordForm.EraseDatabase1.WindowsManager = m_oForms
                        pfPasswordForm.EraseDatabase1.ExplorerBarGroups = UltraExplorerBar1.Groups
                        pfPasswordForm.StartPosition = FormStartPosition.CenterScreen
                        pfPasswordForm.Show()

                    End If

                End If
            Else
                MsgBox("Database transaction cannot be erased when existing windows are open" & vbCrLf & "Please close all windows before erasing transactions", MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "Erase Transactions")

            End If
        End If


    End Sub
 
    ''' <summary>
    ''' Handler for the shared refresh-application event. It passes the close-down flag through and
    ''' sets both other RefreshApplication arguments to False.
    ''' </summary>
    Private Sub RefreshMyself(ByVal bCloseDownCompany As Boolean)

        RefreshApplication(bCloseDownCompany, False, False)

    End Sub

    ''' <summary>
    ''' Fills tStandardMenuBar for an explorer group key. Customers, Suppliers, Banks and Companies
    ''' use a contact toolbar loader that is disposed right after loading. Stock and Nominal use
    ''' their ledger helpers in list-view form. A key that matches no case loads nothing, and
    ''' showButton is passed on only for Companies.
    ''' </summary>
    Private Function LoadToolbar(ByVal Category As String, Optional ByVal showButton As String = "")

        Select Case Category

            Case ExGroups.Companies
                Dim toolbarLoader As New SME.Contact.UI.Win.ToolbarMaster(appFinancials)
                toolbarLoader.AppEngine = appFinancials
                toolbarLoader.LoadCompanyToolbar(tStandardMenuBar, UltraToolbarsManager1, showButton)
                toolbarLoader.Dispose()
                Dim FormsToObjects As New Ledger.UI.Win.CommonLedgerFuncs(appFinancials)
                ' For the Companies toolbar, the main toolbar and its manager are also stored in
                ' CommonLedgerFuncs' shared fields, so ledger code can reach them later without a
                ' reference to this form.
                BRAROZO.SME.Ledger.UI.Win.CommonLedgerFuncs.m_Toolbar = tStandardMenuBar
                BRAROZO.SME.Ledger.UI.Win.CommonLedgerFuncs.m_ToolbarManager = UltraToolbarsManager1

            Case ExGroups.Customers
                Dim toolbarLoader As New SME.Contact.UI.Win.ToolbarMaster(appFinancials)
                toolbarLoader.AppEngine = appFinancials
                toolbarLoader.LoadCustomerToolbar(tStandardMenuBar, UltraToolbarsManager1)
                toolbarLoader.Dispose()

            Case ExGroups.Suppliers
                Dim toolbarLoader As New SME.Contact.UI.Win.ToolbarMaster(appFinancials)
                toolbarLoader.AppEngine = appFinancials
                toolbarLoader.LoadSupplierToolbar(tStandardMenuBar, UltraToolbarsManager1)
                toolbarLoader.Dispose()

            Case ExGroups.Banks
                Dim toolbarLoader As New SME.Contact.UI.Win.ToolbarMaster(appFinancials)
                toolbarLoader.AppEngine = appFinancials
                toolbarLoader.LoadBanksToolbar(tStandardMenuBar, UltraToolbarsManager1)
                toolbarLoader.Dispose()

            Case ExGroups.Stock
                Dim FormsToObjects As New Stock.UI.Win.CommonStockFuncs(appFinancials)
                FormsToObjects.AppEngine = appFinancials
                FormsToObjects.LoadStockToolbar(tStandardMenuBar, UltraToolbarsManager1, Stock.UI.Win.CommonStockFuncs.FormType.ListView)

            Case ExGroups.Nominal
                Dim FormsToObjects As New Ledger.UI.Win.CommonLedgerFuncs(appFinancials)
                FormsToObjects.AppEngine = appFinancials
                FormsToObjects.LoadNominalToolbar(tStandardMenuBar, UltraToolbarsManager1, Ledger.UI.Win.CommonLedgerFuncs.FormType.ListView)

        End Select

    End Function

    ''' <summary>
    ''' Handler for the no-windows-open event. It reloads the toolbar of the currently selected
    ''' explorer group, so the group's list toolbar returns once the last child window closes. If no
    ''' group is selected, nothing changes.
    ''' </summary>
    Private Sub FinAppIsEmpty()

        Dim sSelectedGroupKey As String
        Dim aForm As New WinManager.GenericForm

        Dim objGroup As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        objGroup = UltraExplorerBar1.SelectedGroup

        If Not objGroup Is Nothing Then

            sSelectedGroupKey = objGroup.Key

            LoadToolbar(sSelectedGroupKey)

        End If

    End Sub

#Region " File Menu Events "

    ''' <summary>
    ''' Opens the backup window as a generic child through m_oForms, with no record GUID and no
    ''' duplicate-form category.
    ''' </summary>
    Private Sub FileMenuBackupDatabase_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles FileMenuBackupDatabase.ToolClick

        Dim bkForm As New BackupRestore.UI.Win.Backup

        bkForm.AppEngine = appFinancials
        bkForm.pMDIParent = Me
        bkForm.WindowsManager = m_oForms
        m_oForms.CreateForm(bkForm, ExGroups.Generic, "Backup Database", WinManager.GenericForm.genTabs.Introduction, WinManager.GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.NoType)


    End Sub

    ''' <summary>
    ''' Opens the restore window the same way as backup: a generic child with no record GUID and no
    ''' duplicate category.
    ''' </summary>
    Private Sub FileMenuRestoreDatabase_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles FileMenuRestoreDatabase.ToolClick

        Dim rsForm As New BackupRestore.UI.Win.Restore

        rsForm.AppEngine = appFinancials
        rsForm.pMDIParent = Me
        rsForm.WindowsManager = m_oForms
        m_oForms.CreateForm(rsForm, ExGroups.Generic, "Restore Database", WinManager.GenericForm.genTabs.Introduction, WinManager.GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.NoType)

    End Sub

    ''' <summary>
    ''' Unlike backup and restore, the disaster-recovery form is shown directly as its own window
    ''' and not registered through m_oForms.CreateForm. It gets the engine through
    ''' SetApplicationEngine instead of an AppEngine property.
    ''' </summary>
    Private Sub FileMenuDisasterRecovery_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles FileMenuDisasterRecovery.ToolClick

        Dim rsForm As New BackupRestore.UI.Win.RestoreAfterDisaster

        rsForm.SetApplicationEngine(appFinancials)
        rsForm.pMDIParent = Me
        rsForm.WindowsManager = m_oForms
        rsForm.Show()

    End Sub

#End Region

    ''' <summary>
    ''' Writes text to the panel whose key matches the enum member's name. For example,
    ''' StatusBarPanels.FormMode looks up the panel keyed "FormMode". The Information panel is drawn
    ''' dark blue and bold at 330 pixels wide, and other panels are drawn black and regular.
    ''' </summary>
    Public Sub UpdateStatusBar(ByVal sTextToAdd As String, ByVal sbPanel As StatusBarPanels)

        Dim myPanel As New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel

        myPanel = UltraStatusBar1.Panels.Item(sbPanel.ToString)
        myPanel.Text = ""

        If sbPanel = StatusBarPanels.Information Then
            myPanel.Appearance.ForeColor = Color.DarkBlue
            myPanel.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
            myPanel.Width = 330
        Else
            myPanel.Appearance.ForeColor = Color.Black
            myPanel.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.False
        End If

        myPanel.Text = sTextToAdd
        ' Panel 1 is set to spring sizing on every call, so it takes up the width the other panels
        ' leave free after a width change.
        UltraStatusBar1.Panels(1).SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Spring
        UltraStatusBar1.Refresh()

    End Sub

    ''' <summary>
    ''' Sets a panel's text and image, or clears the image when Nothing is passed. It uses the same
    ''' enum-name key lookup as UpdateStatusBar but leaves the colours and width unchanged.
    ''' </summary>
    Public Sub UpdateStatusBarImage(ByVal sbImage As Image, ByVal sTextToAdd As String, ByVal sbPanel As StatusBarPanels)

        Dim myPanel As New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel

        myPanel = UltraStatusBar1.Panels.Item(sbPanel.ToString)
        myPanel.Text = ""
        myPanel.Text = sTextToAdd
        If Not sbImage Is Nothing Then
            myPanel.Appearance.Image = sbImage
        Else
            myPanel.Appearance.Image = Nothing
        End If
        UltraStatusBar1.Refresh()

    End Sub

    ''' <summary>
    ''' Only replaces the panel text and repaints the status bar. Its body is the same as
    ''' StopStatusBar's.
    ''' </summary>
    Public Sub StartStatusBarProgress(ByVal sTextToAdd As String, ByVal sbPanel As StatusBarPanels)

        Dim myPanel As New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel

        myPanel = UltraStatusBar1.Panels.Item(sbPanel.ToString)
        myPanel.Text = ""
        myPanel.Text = sTextToAdd
        UltraStatusBar1.Refresh()

    End Sub

    Public Sub StopStatusBar(ByVal sTextToAdd As String, ByVal sbPanel As StatusBarPanels)

        Dim myPanel As New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel

        myPanel = UltraStatusBar1.Panels.Item(sbPanel.ToString)
        myPanel.Text = ""
        myPanel.Text = sTextToAdd
        UltraStatusBar1.Refresh()

    End Sub


    ''' <summary>
    ''' Runs when m_oForms raises RefreshTabbedMDIManager and copies the form's Name into its
    ''' tabbed-MDI tab caption.
    ''' </summary>
    Public Sub RefreshTabbedMDIManager(ByVal aForm As WinManager.GenericForm) Handles m_oForms.RefreshTabbedMDIManager

        Dim mdiTab As Infragistics.Win.UltraWinTabbedMdi.MdiTab = UltraTabbedMdiManager1.TabFromForm(aForm)

        mdiTab.Text = aForm.Name

    End Sub

    ''' <summary>
    ''' Clears m_AlreadyRunning and detaches this form's handlers from the shared Win.Events.Events
    ''' source. A shared event holds a reference to each subscriber, so any handler added to these
    ''' events must also be removed here.
    ''' </summary>
    Private Sub FinApp_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        m_AlreadyRunning = False
        siSenor.Dispose(True)
        RemoveHandler Win.Events.Events.OnCompanySelectionEvent, AddressOf CompanySelected
        RemoveHandler Win.Events.Events.OnNewCompanyEvent, AddressOf NewCompany
        RemoveHandler Win.Events.Events.OnRegisterMigrateCompanyEvent, AddressOf RegisterMigrateCompany
        RemoveHandler Win.Events.Events.OnOpenCompanyEvent, AddressOf OpenCompany
        RemoveHandler Win.Events.Events.OnShowOverviews, AddressOf ShowOverviewScreens
        RemoveHandler Win.Events.Events.OnFilterFormsByCategory, AddressOf FilterFormsByCategory
        RemoveHandler Win.Events.Events.OnNominalNewAccountEvent, AddressOf LoadNewNominal
        RemoveHandler Win.Events.Events.OnCloseOverview, AddressOf OverviewFormClosed
        RemoveHandler Win.Events.Events.OnRefreshApplication, AddressOf RefreshMyself
        RemoveHandler Win.Events.Events.OnNoWindowsAreOpen, AddressOf FinAppIsEmpty
        RemoveHandler Win.Events.Events.OnUpdateStatusBar, AddressOf UpdateStatusBar
        RemoveHandler Win.Events.Events.OnUpdateStatusBarImage, AddressOf UpdateStatusBarImage
        RemoveHandler Win.Events.Events.OnSetOpeningBalanceModeEvent, AddressOf SetOpeningBalanceMode
        RemoveHandler Win.Events.Events.OnNewCompanyCreated, AddressOf NewCompanyCreated
        RemoveHandler Win.Events.Events.OnOpenNominalRatesEvent, AddressOf OpenNominalRates
        RemoveHandler Win.Events.Events.OnCreateRemoteContactEvent, AddressOf FinAppCreateNewRemoteContact
        RemoveHandler Win.Events.Events.OnCreateRemoteManualInvoice, AddressOf FinAppCreateRemoteManualInvoice
        RemoveHandler Win.Events.Events.OnCreateRemotePurchaseInvoice, AddressOf FinAppCreateRemotePurchaseInvoice
        RemoveHandler Win.Events.Events.OnCreateRemoteTradingInvoice, AddressOf FinAppCreateRemoteTradingInvoice
        RemoveHandler Win.Events.Events.OnCreateRemoteServiceInvoice, AddressOf FinAppCreateRemoteServiceInvoice
        RemoveHandler Win.Events.Events.OnCreateRemoteJournalEntry, AddressOf FinAppCreateRemoteJournalEntry
        RemoveHandler Win.Events.Events.OnNewAuditTrailsReport, AddressOf FinAppCreateRemoteAuditTrail
        RemoveHandler Win.Events.Events.OnLoadToolBarEvent, AddressOf LoadTb
        RemoveHandler Win.Events.Events.OnCentralHasMoved, AddressOf CentralHasMoved
        RemoveHandler Win.Events.Events.OnDisableApplication, AddressOf DisableApplication
        RemoveHandler Win.Events.Events.OnStockNewItemEvent, AddressOf FinAppCreateRemoteStockItem
        ' The shutdown message is logged before trace-to-file is stopped, so it still reaches the
        ' file. Shutdown is only called if file tracing was started.
        Torlator.Diagnostics.Logging.WriteLine("Shutting down trace to file", "Diagnostics", Torlator.Diagnostics.Logging.Configuration.Trace)
        If Torlator.Diagnostics.Logging.LoggingTraceToFileStarted Then
            Torlator.Diagnostics.Logging.ShutdownLoggingTraceToFile()
        End If
    End Sub


    ''' <summary>
    ''' Enables or disables the whole main form, including its menus and toolbars, from the shared
    ''' disable-application event.
    ''' </summary>
    Private Sub DisableApplication(ByVal disable As Boolean)
        If disable Then
            Me.Enabled = False
        Else
            Me.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' A newly created company starts with opening-balance mode turned off in the engine.
    ''' </summary>
    Private Sub NewCompanyCreated()

        appFinancials.OpeningBalancesMode = False

    End Sub

    ''' <summary>
    ''' Exports an accountant copy to a chosen folder. The database path is taken from the company
    ''' connection string by skipping the 12 characters of "Data Source=". For example, "Data
    ''' Source=C:\co.sdf" gives "C:\co.sdf", which assumes the key is present. Completion is
    ''' reported later through ClientSynchTaskCompleted.
    ''' </summary>
    Private Sub ToolsMenuClientSyncExport_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ToolsMenuClientSyncExport.ToolClick

        If appFinancials Is Nothing Then Exit Sub

        fldBrowse.Description = "Select export folder"
        If fldBrowse.ShowDialog() = Windows.Forms.DialogResult.OK Then
            appFinancials.ExportAccountantCopy(appFinancials.CurrentCompany.ConnectionBroker.Substring(appFinancials.CurrentCompany.ConnectionBroker.IndexOf("Data Source=") + 12), fldBrowse.SelectedPath)
        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Runs when the engine finishes a client sync. It shows the message for the new mode, with
    ''' none for BeingReviewedCopy, then redraws the mode panel, reapplies the mode to the menus
    ''' through RefreshMode and saves the session settings.
    ''' </summary>
    Private Sub ClientSynchTaskCompleted(ByVal sender As Object, ByVal e As System.EventArgs) Handles appFinancials.onClientSynchTaskCompleted
        UpdateStatusBar(GetMode(appFinancials.CurrentCompany.CurrentMode), StatusBarPanels.FormMode)
        Select Case appFinancials.CurrentCompany.CurrentMode
            Case SME.EditingMode.BeingReviewed
                MsgBox("The export to accountant has been completed. The database is now marked as 'Being Reviewed'.", MsgBoxStyle.Information, "Export To Accountant Complete")
            Case SME.EditingMode.BeingReviewedCopy
            Case SME.EditingMode.Normal
                MsgBox("The import from accountant has been completed.", MsgBoxStyle.Information, "Import From Accountant Complete")
            Case SME.EditingMode.ReviewComplete
                MsgBox("The export to client has been completed. The database is now being marked as 'Review Complete'", MsgBoxStyle.Information, "Export To Client Complete")
        End Select

        Dim sMode As String = GetMode(appFinancials.CurrentCompany.CurrentMode)
        UpdateStatusBar(sMode, StatusBarPanels.FormMode)
        RefreshMode()
        appFinancials.SaveSessionSettings()
    End Sub


    ''' <summary>
    ''' Imports accountant adjustments from a chosen folder for the current company. The report is
    ''' written to ClientSync.html in My Documents. The clicked button's key is stored in senderKey
    ''' before the import starts, and the mode panel is updated whether or not a folder was chosen.
    ''' </summary>
    Private Sub ToolsMenuClientSyncImport_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ToolsMenuClientSyncImport.ToolClick

        If appFinancials Is Nothing Then Exit Sub

        fldBrowse.Description = "Select import folder"
        If fldBrowse.ShowDialog() = Windows.Forms.DialogResult.OK Then
            appFinancials.senderKey = CType(sender, Infragistics.Win.UltraWinToolbars.ButtonTool).Key
            appFinancials.ImportAccountantAdjustments(fldBrowse.SelectedPath, appFinancials.CompanyGuid, Environment.GetFolderPath( _
           Environment.SpecialFolder.MyDocuments) & "\ClientSync.html")
        End If
        UpdateStatusBar(GetMode(appFinancials.CurrentCompany.CurrentMode), StatusBarPanels.FormMode)
    End Sub

    ''' <summary>
    ''' Follows the same flow as the client-sync import but calls ImportPAYEMasterAdjustments. It
    ''' writes to the same ClientSync.html report path.
    ''' </summary>
    Private Sub ToolsMenuPMWIntegration_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ToolsMenuPMWIntegration.ToolClick

        If appFinancials Is Nothing Then Exit Sub

        fldBrowse.Description = "Select import folder"
        If fldBrowse.ShowDialog() = Windows.Forms.DialogResult.OK Then
            appFinancials.senderKey = CType(sender, Infragistics.Win.UltraWinToolbars.ButtonTool).Key
            appFinancials.ImportPAYEMasterAdjustments(fldBrowse.SelectedPath, appFinancials.CompanyGuid, Environment.GetFolderPath( _
           Environment.SpecialFolder.MyDocuments) & "\ClientSync.html")
        End If
        UpdateStatusBar(GetMode(appFinancials.CurrentCompany.CurrentMode), StatusBarPanels.FormMode)
    End Sub

    ''' <summary>
    ''' The engine passes its result text as the sender. Empty text means nothing is shown.
    ''' Otherwise the text is displayed, then a completion notice, and the application is refreshed
    ''' without closing the company.
    ''' </summary>
    Private Sub ClientSynchImportComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles appFinancials.ImportCompleted
        If sender.ToString <> "" Then
            MessageBox.Show(sender.ToString, "Import adjustments", MessageBoxButtons.OK, MessageBoxIcon.Information)
            MsgBox("The import has been completed.", MsgBoxStyle.Information, "Import Complete")
            RefreshApplication(False, False, False)
        End If
    End Sub

    Private Sub ToolsMenuClientSyncView_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ToolsMenuClientSyncView.ToolClick

    End Sub

    ''' <summary>
    ''' Maps an editing mode to the FormMode status text. Normal and any unknown mode give an empty
    ''' string, which clears the panel.
    ''' </summary>
    Private Function GetMode(ByVal iMode As SME.EditingMode) As String

        Dim sReturn As String

        Select Case iMode
            Case SME.EditingMode.BeingReviewed
                sReturn = "Database Being Reviewed"
            Case SME.EditingMode.BeingReviewedCopy
                sReturn = "Database Review Copy"
            Case SME.EditingMode.Normal
                sReturn = ""
            Case SME.EditingMode.ReviewComplete
                sReturn = "Review Complete"
            Case Else

                sReturn = ""
        End Select
        Return sReturn

    End Function

    ''' <summary>
    ''' Before the Tools menu drops down, the opening-balance command is matched to the engine's
    ''' OpeningBalancesMode. If the tool does not exist or there is no engine, nothing happens.
    ''' </summary>
    Private Sub ToolsMenuTool_BeforeToolDropdown(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.BeforeToolDropdownEventArgs)

        If ToolsMenuEnterOpeningBal Is Nothing Then Exit Sub

        If Not appFinancials Is Nothing Then
            ToolsMenuEnterOpeningBal.SharedProps.Enabled = appFinancials.OpeningBalancesMode
        End If

    End Sub

    ''' <summary>
    ''' Public entry point for selecting an explorer group by name from outside this form.
    ''' </summary>
    Public Sub GoToGroup(ByVal sGroupName As String)
        SelectGroup(sGroupName)
    End Sub

    Private Sub ClearGroups()
        UltraExplorerBar1.Groups.Clear()
    End Sub

    ''' <summary>
    ''' The FinAppCreateRemote handlers below let shared events from other modules open invoice,
    ''' journal and audit windows in this main window.
    ''' </summary>
    Public Sub FinAppCreateRemoteManualInvoice()
        Me.SalesManualInvoice()
    End Sub

    Public Sub FinAppCreateRemotePurchaseInvoice()
        Me.PurchaseInvoice()
    End Sub

    Public Sub FinAppCreateRemoteTradingInvoice()
        Me.SalesTradingInvoice()
    End Sub

    Public Sub FinAppCreateRemoteServiceInvoice()
        Me.SalesServiceInvoice()
    End Sub

    ''' <summary>
    ''' The Nominal group key comes from a new ExplorerGroups instance. That group is selected
    ''' before the journal entry window opens, so the navigation matches the window.
    ''' </summary>
    Public Sub FinAppCreateRemoteJournalEntry()
        Dim exGrp As New ExplorerGroups
        SelectGroup(exGrp.Nominal)
        JournalEntry()
    End Sub

    Public Sub FinAppCreateRemoteAuditTrail()
        AuditTrail()
    End Sub

    ''' <summary>
    ''' Opens a manual purchase invoice under Suppliers. The ledger is given both to the constructor
    ''' and to InvoiceLedger. The window gets the standard toolbar and m_oForms, so it can drive the
    ''' main menu bar and register itself. DuplicateFormTypes.PurchInvoice is the category passed to
    ''' CreateForm.
    ''' </summary>
    Private Sub PurchaseInvoice()
        Dim miForm As New Invoice.UI.Win.ManualInvoice(appFinancials.ConnectionBroker, Invoice.UI.Win.eInvoiceLedger.invoicePurchase)

        miForm.InvoiceLedger = Invoice.UI.Win.eInvoiceLedger.invoicePurchase
        miForm.ConnectString = appFinancials.ConnectionBroker
        miForm.AppEngine = appFinancials
        miForm.Dock = DockStyle.Fill
        miForm.Toolbar = tStandardMenuBar
        miForm.ToolbarManager = UltraToolbarsManager1
        miForm.WindowsManager = m_oForms
        SelectGroup(ExGroups.Suppliers)
        m_oForms.CreateForm(miForm, ExGroups.Suppliers, "Purchase Invoicing", WinManager.GenericForm.genTabs.Introduction, WinManager.GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.PurchInvoice)
    End Sub

    ''' <summary>
    ''' Same setup as PurchaseInvoice but for the sales ledger: it runs under Customers with the
    ''' SalesInvoice duplicate category.
    ''' </summary>
    Private Sub SalesManualInvoice()

        Dim miForm As New Invoice.UI.Win.ManualInvoice(appFinancials.ConnectionBroker, Invoice.UI.Win.eInvoiceLedger.invoiceSales)

        miForm.InvoiceLedger = Invoice.UI.Win.eInvoiceLedger.invoiceSales
        miForm.ConnectString = appFinancials.ConnectionBroker
        miForm.AppEngine = appFinancials
        miForm.Dock = DockStyle.Fill
        miForm.Toolbar = tStandardMenuBar
        miForm.ToolbarManager = UltraToolbarsManager1
        miForm.WindowsManager = m_oForms
        SelectGroup(ExGroups.Customers)
        m_oForms.CreateForm(miForm, ExGroups.Customers, "Sales Manual Invoicing", WinManager.GenericForm.genTabs.Introduction, WinManager.GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.SalesInvoice)
    End Sub

    ''' <summary>
    ''' Opens a trading-format invoice under Customers. SalesServiceInvoice builds the same
    ''' TradingInvoice form and differs only in its InvoiceFormat, title and duplicate category.
    ''' </summary>
    Private Sub SalesTradingInvoice()
        Dim tiForm As New Invoice.UI.Win.TradingInvoice(appFinancials.ConnectionBroker)
        tiForm.WindowsManager = m_oForms
        tiForm.ConnectString = appFinancials.ConnectionBroker
        tiForm.AppEngine = appFinancials
        tiForm.InvoiceFormat = Invoice.UI.Win.eInvoiceFormat.invoiceTrading
        tiForm.Toolbar = tStandardMenuBar
        tiForm.ToolbarManager = UltraToolbarsManager1
        SelectGroup(ExGroups.Customers)

        m_oForms.CreateForm(tiForm, ExGroups.Customers, "Sales Trading Invoice", WinManager.GenericForm.genTabs.Introduction, WinManager.GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.TradingInvoice)

    End Sub

    ''' <summary>
    ''' Uses the TradingInvoice form in service format, registered with the ServiceInvoice duplicate
    ''' category.
    ''' </summary>
    Private Sub SalesServiceInvoice()
        Dim tiForm As New Invoice.UI.Win.TradingInvoice(appFinancials.ConnectionBroker)
        tiForm.WindowsManager = m_oForms
        tiForm.ConnectString = appFinancials.ConnectionBroker
        tiForm.AppEngine = appFinancials
        tiForm.InvoiceFormat = Invoice.UI.Win.eInvoiceFormat.invoiceService
        tiForm.Toolbar = tStandardMenuBar
        tiForm.ToolbarManager = UltraToolbarsManager1
        SelectGroup(ExGroups.Customers)

        m_oForms.CreateForm(tiForm, ExGroups.Customers, "Sales Service Invoice", WinManager.GenericForm.genTabs.Introduction, WinManager.GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.ServiceInvoice)

    End Sub

End Class
