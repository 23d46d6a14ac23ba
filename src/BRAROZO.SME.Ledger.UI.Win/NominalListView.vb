' Presents the chart of nominal accounts as a sortable list inside a user control, and handles the
' shared nominal and report events. The constructor subscribes methods to static events on the
' Events type, and the Disposed handler removes the same fifteen subscriptions. setAppEngine must
' be assigned before the control loads, because it caches the connection string that Load,
' RefreshListView and the delete checks pass to the business objects. Opening, deleting and
' selecting accounts all key windows by "N" plus the account ID, which the windows manager uses to
' find, activate or close the matching form. Several handlers create that manager from the parent
' form on first use when WindowsManager was not set.
#Region "IMPORTS"
Imports System
Imports System.Collections.Generic

Imports Brarozo.SME
Imports Brarozo.SME.Nominal
Imports Brarozo.SME.Universal
Imports Brarozo.SME.Misc
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Financials.Win.Events
Imports System.ComponentModel
Imports System.Windows.Forms

Imports BRAROZO.SME.Reports.UI.Win
Imports BRAROZO.SME.Financials.Win.Tools
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Codes.UI

#End Region

''' <summary>
''' Holds the list view and its context menu. Every subscription made in New is undone in
''' NominalListView_Disposed, so an added event must be handled in both places.
''' </summary>
Public Class NominalListView
    Inherits System.Windows.Forms.UserControl

#Region "MEMBER VARIABLES"

    ''' <summary>
    ''' Shared, so every instance of the control raises events through one Events object.
    ''' DeleteNominalAccount uses it to request a list refresh rather than calling RefreshListView
    ''' itself.
    ''' </summary>
    Public Shared WithEvents m_Events As New Events

    ''' <summary>
    ''' Set only through setAppEngine. connectionString is the engine's ConnectionBroker value read
    ''' at that moment, so later changes to the engine's broker are not seen here.
    ''' </summary>
    Private appBookkeeping As appEngine
    Private connectionString As String
    Private nominalLedger As New cLedger
    ''' <summary>
    ''' Backs lvwNomCodes. RefreshListView clears and repopulates this same object rather than
    ''' making a new one. DeleteNominalAccount declares a local of the same name, which hides this
    ''' field inside that method.
    ''' </summary>
    Private nomList As New Codes.cNominalList
    ''' <summary>
    ''' The key "NominalContext" is the one lvwNomCodes_MouseUp passes to ShowPopup, so the two must
    ''' stay equal.
    ''' </summary>
    Private mnuPopup As New Infragistics.Win.UltraWinToolbars.PopupMenuTool("NominalContext")
    Private toolsColl As Collection
    ''' <summary>
    ''' May stay Nothing until first use. Most handlers build one from ParentForm when it is
    ''' missing, but DeleteNominalAccount and LoadNominalLedger use it as it stands.
    ''' </summary>
    Private m_oForms As finWindowsManager
    Private m_Funcs As New Functions.Functions
    ''' <summary>
    ''' Direction flags for the two sort groups: column 0, and every other column. Each header click
    ''' sets the clicked group's flag to the direction just applied and resets the other to False,
    ''' so switching columns always starts ascending.
    ''' </summary>
    Private sortCodeAscending As Boolean
    Private sortDescAscending As Boolean

#End Region

#Region "constructor"
    ''' <summary>
    ''' Subscribes to static events declared on the Events type. A static event keeps a reference to
    ''' each subscriber, which is why the Disposed handler must remove every one of these.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        'register for events
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalNewAccountEvent, AddressOf NewNominalAccount
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalOpenAccountEvent, AddressOf OpenNominalAccount
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalDeleteAccountEvent, AddressOf DeleteNominalAccount
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalListViewRefresh, AddressOf RefreshListView
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportNominalTrialBalanceActiveEvent, AddressOf ReportNominalTrialBalanceActive
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportNominalTrialBalanceAllEvent, AddressOf ReportNominalTrialBalanceAll
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportNominalCodesListEvent, AddressOf ReportNominalCodesList
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf selectActiveNominalAcc
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalListAccountsEvent, AddressOf LoadNominalLedger
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportNominalLedgerEvent, AddressOf ReportNominalLedger
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalListViewShowAllEvent, AddressOf ShowAllAccounts
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalListRowChangeEvent, AddressOf SelectRow
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportControlAccountsEvent, AddressOf ReportNominalControlAccounts
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportQuickFiguresEvent, AddressOf ReportQuickFigures
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportFixedAssetsEvent, AddressOf ReportFixedAssets

    End Sub
#End Region

#Region "properties"

    ' property to set/get reference to form manager management
    Public Property WindowsManager() As Financials.Win.WinManager.finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As Financials.Win.WinManager.finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    ''' <summary>
    ''' A read/write property despite its name. The setter reads ConnectionBroker at once, so it
    ''' needs a non-Nothing engine, and it must run before Load because the load populates the list
    ''' with connectionString.
    ''' </summary>
    Public Property setAppEngine() As BRAROZO.SME.Financials.BusinessLogic.appEngine
        Get
            Return Me.appBookkeeping
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.BusinessLogic.appEngine)
            Me.appBookkeeping = Value
            Me.connectionString = appBookkeeping.ConnectionBroker
        End Set
    End Property

#End Region


#Region "form events"

    '****************************************************************************************************
    '*  NominalCodesListView_Load
    '*	Purpose	:	Initialize default object variables
    '*
    '*  Entry	:	sender object
    '*              event arguments
    '*	Exit	:	
    '*
    '*	Calls	:   createContextMenu,Cnomlist.Populate,
    '*              lvwNomCodes.Columns;lvwNomCodes.Sort
    '*
    '****************************************************************************************************
    Private Sub NominalListView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'initialize object variables 

        'Populate nomlist and set as itemlist of listview
        nomList.Populate(connectionString, True)
        ' The True argument above matches what RefreshListView passes when rbAll is not checked,
        ' so the first load shows that same set of accounts.
        Me.lvwNomCodes.ItemList = nomList

        'set column widths
        Me.lvwNomCodes.Columns(1).Width = 154

        'create new context menu 
        createContextMenu()

        ' No ListViewItemSorter has been set yet, so this first sort is the ListView's built-in
        ' ordering by item text. sortCodeAscending is set to match, so the first click on column 0
        ' reverses the order to descending.
        Me.lvwNomCodes.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwNomCodes.Sort()
        sortCodeAscending = True
    End Sub

    '****************************************************************************************************
    '*  createContextMenu
    '*	Purpose	:   Construct context menu with buttons created in Tools
    '*	Entry	:   
    '*	Exit	:	
    '*	Calls	:   
    '****************************************************************************************************
    Private Sub createContextMenu()
        ' The Tools helper receives the engine, so appBookkeeping must already be set when Load
        ' calls this.
        Dim oTool As New Financials.Win.Tools.Tools(appBookkeeping)
        Dim btnTool As Infragistics.Win.UltraWinToolbars.ButtonTool

        toolsColl = oTool.CreateNominalButtons(True)

        'Define popup menu
        Me.nominalToolbarManager.Tools.Add(mnuPopup)

        ' The popup is added to the toolbar manager before the loop. Each button then goes into
        ' the manager's tool collection and into the popup, so the right-click menu holds every
        ' button returned by CreateNominalButtons.
        For Each btnTool In toolsColl
            'add to toolbar manager's tool collection
            nominalToolbarManager.Tools.Add(btnTool)

            'add to pop up menu
            mnuPopup.Tools.Add(btnTool)

        Next
    End Sub

    '****************************************************************************************************
    '*  NominalListView_Disposed
    '*	Purpose	:   Dispose of object variables
    '*	Entry	:   
    '*	Exit	:	
    '*	Calls	:   
    '****************************************************************************************************
    Private Sub NominalListView_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        'dispose owned components
        Me.lvwNomCodes.Dispose()
        Me.rbAll.Dispose()
        Me.rbActive.Dispose()

        'remove handlers for events
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalNewAccountEvent, AddressOf NewNominalAccount
        ' Each line here mirrors an AddHandler in New. Leaving one out would keep the disposed
        ' control subscribed to that shared event and still running its handler.
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalOpenAccountEvent, AddressOf OpenNominalAccount
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalDeleteAccountEvent, AddressOf DeleteNominalAccount
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalListViewRefresh, AddressOf RefreshListView
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportNominalTrialBalanceActiveEvent, AddressOf ReportNominalTrialBalanceActive
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportNominalTrialBalanceAllEvent, AddressOf ReportNominalTrialBalanceAll
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportNominalCodesListEvent, AddressOf ReportNominalCodesList
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf selectActiveNominalAcc
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalListAccountsEvent, AddressOf LoadNominalLedger
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportNominalLedgerEvent, AddressOf ReportNominalLedger
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalListViewShowAllEvent, AddressOf ShowAllAccounts
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalListRowChangeEvent, AddressOf SelectRow
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportQuickFiguresEvent, AddressOf ReportQuickFigures
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportFixedAssetsEvent, AddressOf ReportFixedAssets
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportControlAccountsEvent, AddressOf ReportNominalControlAccounts
    End Sub

    Private Sub lvwNomCodes_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwNomCodes.DoubleClick
        ' A double-click opens every selected account by the same path the open-account event
        ' uses.
        OpenNominalAccount()
    End Sub

    '****************************************************************************************************
    '*  lvwNomCodes_MouseUp
    '*	Purpose	:	Capture mouse events for context menu. Only deal with
    '*              right mouse down event
    '*  Entry	:	sender object
    '*              event arguments
    '*	Exit	:	
    '*	Calls	:   
    '****************************************************************************************************
    Private Sub lvwNomCodes_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwNomCodes.MouseUp
        ' Releasing the right button shows the popup. Releasing the left button passes this
        ' control to m_Funcs.ConfigureTimer. Other buttons are ignored.
        Select Case e.Button
            Case MouseButtons.Right
                Me.nominalToolbarManager.ShowPopup("NominalContext")
            Case MouseButtons.Left
                If Not m_Funcs Is Nothing Then
                    m_Funcs.ConfigureTimer(Me)
                End If
        End Select
    End Sub

    '****************************************************************************************************
    '*  lvwNomCodes_ColumnClick
    '*	Purpose	:	Capture click event for column headings and sort accordingly
    '*
    '*  Entry	:	sender object
    '*              event arguments
    '*	Exit	:	
    '*
    '*	Calls	:   
    '****************************************************************************************************
    Private Sub lvwNomCodes_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwNomCodes.ColumnClick
        ' The comparer is built for the clicked column index; its sortAscending is set below
        ' before it is installed as the sorter.
        Dim oListViewSort As New Functions.ListViewItemComparer(e.Column)

        ' Example: after Load, sortCodeAscending is True, so clicking column 0 sorts descending
        ' and clears both flags. A following click on column 1 finds sortDescAscending False,
        ' sorts ascending and sets it True.
        If e.Column = 0 Then
            If sortCodeAscending = True Then
                'sort into descending order
                oListViewSort.sortAscending = False
                sortCodeAscending = False
                sortDescAscending = False
            Else
                oListViewSort.sortAscending = True
                sortCodeAscending = True
                sortDescAscending = False
            End If
        Else
            If sortDescAscending = True Then
                'sort into descending order
                oListViewSort.sortAscending = False
                sortDescAscending = False
                sortCodeAscending = False
            Else
                oListViewSort.sortAscending = True
                sortDescAscending = True
                sortCodeAscending = False
            End If
        End If

        'set listview's sorter to column sorter
        Me.lvwNomCodes.ListViewItemSorter = oListViewSort

        'perform the sort
        Me.lvwNomCodes.Sort()

    End Sub

#End Region

#Region "radio button events"
    ''' <summary>
    ''' Both radio handlers reload the whole list, so switching between all and active accounts
    ''' queries again through nomList.Populate.
    ''' </summary>
    Private Sub rbAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAll.CheckedChanged
        RefreshListView()
    End Sub

    Private Sub rbActive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbActive.CheckedChanged
        RefreshListView()
    End Sub
#End Region

#Region "EVENT CONSUMPTION FUNCTIONS"


    ''' <summary>
    ''' Does nothing until setAppEngine has supplied a connection string, so refresh events raised
    ''' before then are ignored. A checked rbAll selects the False argument to Populate; any other
    ''' state uses the True argument that Load uses.
    ''' </summary>
    Protected Sub RefreshListView()

        If Not connectionString Is Nothing Then

            ' The displayed items and the backing list are both cleared first, so no item from the
            ' earlier load remains before Populate runs.
            Me.lvwNomCodes.Items.Clear()
            Me.nomList.Clear()

            If Me.rbAll.Checked = True Then
                nomList.Populate(connectionString, False)
            Else
                nomList.Populate(connectionString, True)
            End If

            Me.lvwNomCodes.ItemList = nomList
            Me.lvwNomCodes.Refresh()

        End If
    End Sub

    ' loads details of a new nominal account
    Protected Sub NewNominalAccount()
        Dim nomAcc As Codes.cNominalAccount
        Dim AccObj As BRAROZO.SME.Ledger.UI.Win.NominalAccountNew
        Dim bAddMode As Boolean

        ' bAddMode starts False, so with no engine set the method falls through to the message
        ' below. Any editing mode other than emDatabaseView and emDatabaseSearch allows adding.
        If Not appBookkeeping Is Nothing Then
            If appBookkeeping.CurrentCompany.CurrentMode <> EditingMode.emDatabaseView And appBookkeeping.CurrentCompany.CurrentMode <> EditingMode.emDatabaseSearch Then
                bAddMode = True
            Else
                bAddMode = False
            End If
        End If

        'check user is in addable mode
        If bAddMode = True Then

            ' call account screen & create the account object
            AccObj = New NominalAccountNew
            ' The new account object gets only the connection string. The NominalAccountNew
            ' control receives it below, together with the engine and the windows manager.
            nomAcc = New BRAROZO.SME.Codes.cNominalAccount(Me.connectionString)

            ' create a m_oForms if one does not exist
            If m_oForms Is Nothing Then
                m_oForms = New finWindowsManager(ParentForm)
            End If

            With AccObj

                .WindowsManager = m_oForms
                .setAppEngine = Me.appBookkeeping
                .setNomAcc = nomAcc
                .Dock = DockStyle.Fill
            End With


            ' This window is keyed "NO GUID", not "N" plus an ID. When it is activated,
            ' selectActiveNominalAcc passes the first-character test, fails to convert "O GUID" to
            ' an Integer, and leaves the selection unchanged.
            m_oForms.CreateForm(AccObj, "Nominal", "New Nominal Account", GenericForm.genTabs.Introduction, GenericForm.genTabs.AllTabs, "NO GUID", DuplicateFormTypes.Duplicates_Deny)
        Else
            MsgBox("You are not allowed to enter new details while in this mode of database review", MsgBoxStyle.Critical, "New Data Entry Not Allowed")
        End If

    End Sub

    '****************************************************************************************************
    '*  OpenNominalAccount()
    '*	Purpose	:	Check items exist, check item is selected, 
    '*              open the nominal account
    '*	Entry	:   
    '*	Exit	:	nothing
    '*	Calls	:   lvwNomCodes.click event, display_cNominalAccount
    '****************************************************************************************************
    Protected Sub OpenNominalAccount()
        Dim i As Integer
        Dim nomAccForm As NominalActivity
        Dim lvItem As New ListViewItem
        Dim cNomAccount As Codes.cNominalAccount

        ' Shows a warning and returns when the list is empty or nothing is selected. Otherwise
        ' each selected row is opened in turn.
        With lvwNomCodes
            If .Items.Count > 0 Then
                If .SelectedItems.Count > 0 Then
                    With lvwNomCodes
                        ' One NominalActivity control is created here and configured again for
                        ' each selected row inside the loop.
                        nomAccForm = New NominalActivity
                        lvItem = New ListViewItem
                        cNomAccount = New Codes.cNominalAccount(connectionString)

                        If m_oForms Is Nothing Then
                            m_oForms = New finWindowsManager(Me.ParentForm)
                        End If

                        ' SelectedItems is zero-based, so the loop runs from 1 to Count and reads
                        ' index i - 1.
                        For i = 1 To .SelectedItems.Count
                            lvItem = .SelectedItems(i - 1)
                            nomAccForm.nomActivity = True

                            ' point object to location in dictionary being selected
                            nomAccForm.setAppEngine = Me.appBookkeeping
                            ' The account object is read from the item's Tag, as SelectRow,
                            ' selectActiveNominalAcc and DeleteNominalAccount also do.
                            cNomAccount = CType(lvItem.Tag, Codes.cNominalAccount)
                            nomAccForm.setNomAcc = cNomAccount
                            nomAccForm.Dock = DockStyle.Fill
                            nomAccForm.WindowsManager = m_oForms

                            'check form is not already open
                            If (m_oForms.OpenForm("N" & CStr(cNomAccount.AccountID), "", DuplicateFormTypes.Duplicates_Deny) = False) Then
                                ' The key is "N" followed by the account ID, for example "N42" for
                                ' ID 42. A new window is created only when OpenForm reports False
                                ' for that key, and it is titled with the text of the row's first
                                ' subitem.
                                m_oForms.CreateForm(nomAccForm, "Nominal", "Nominal Account: " & lvItem.SubItems(0).Text, GenericForm.genTabs.Introduction, GenericForm.genTabs.AllTabs, "N" & cNomAccount.AccountID.ToString, DuplicateFormTypes.Duplicates_Deny)
                            End If
                        Next

                        .Update()
                    End With
                Else
                    MessageBox.Show("A Nominal Account has not been selected to open.", "Open Nominal Account", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Else
                MessageBox.Show("There are no Nominal Accounts to open.", "Open Nominal Account", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End With

    End Sub


    '****************************************************************************************************
    '*  DeleteNominalAccount()
    '*	Purpose	:	 Delete nominal account required
    '*	Entry	:   
    '*	Exit	:	nothing
    '****************************************************************************************************
    Protected Sub DeleteNominalAccount()
        Dim i, AccountID As Integer
        Dim nomAccount As Codes.cNominalAccount
        Dim nomList As Codes.cNominalList
        Dim lvItem As ListViewItem
        Dim bank As Contact.cBankAccount
        Dim toDeleteMsg As String
        Dim Used As Boolean
        Dim genForm As GenericForm
        Dim bBankType As Boolean

        ' Checks run in this order. Control accounts are refused outright. An account with
        ' NominalSet 0 is handled alone. Any other account brings in every account of its set, and
        ' the set is deleted only if none of them has postings.
        With lvwNomCodes
            If .Items.Count > 0 Then

                If .SelectedItems.Count > 0 Then

                    nomAccount = New Codes.cNominalAccount(connectionString)
                    lvItem = New ListViewItem
                    bank = New Contact.cBankAccount(connectionString)

                    ' The loop leaves nomAccount and AccountID set from the last selected row, so
                    ' the checks and deletion below act on that one account even when several rows
                    ' are selected.
                    For i = 1 To .SelectedItems.Count

                        lvItem = .SelectedItems(i - 1)
                        nomAccount = CType(lvItem.Tag, Codes.cNominalAccount)
                        AccountID = nomAccount.AccountID

                    Next

                    'Check it is allowed to be deleted 
                    If nomAccount.ControlAccount = False Then
                        If nomAccount.NominalSet = 0 Then
                            ' The bank record is looked up by nominal account. A ContactID above 0
                            ' after Refresh marks the account as linked to a bank, which makes
                            ' CanDelete apply its bank rule.
                            bank.NominalAccount.AccountID = AccountID
                            bank.Refresh()
                            If bank.ContactID > 0 Then
                                bBankType = True
                            Else
                                bBankType = False
                            End If

                            ' check transaction does not exist
                            If Me.CanDelete(AccountID, bBankType) = True Then

                                'check nominal account is not default for an entity (primarily customers, suppliers and employees)
                                If nomAccount.IsNomCodeDefaultToAnEntity(nomAccount.AnalysisCode, 2) = True Then
                                    MessageBox.Show("This Nominal Account cannot be deleted as this Nominal Code is a default for a contact, like a Customer, Supplier or Bank", "Delete Nominal Account", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    Exit Sub

                                    'ask user if they want to continue before proceeding with delete
                                Else
                                    If MessageBox.Show("Are you sure you wish to delete the nominal account: " & nomAccount.AnalysisCode & " - " & nomAccount.Description.Trim & "?", "Confirm Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                                        ' The bank record is deleted before the nominal account it
                                        ' refers to. Both are the objects loaded above.
                                        bank.Delete()
                                        nomAccount.Delete()

                                        ' close form associated with deleted account
                                        genForm = m_oForms.GetFormByGuid("N" & AccountID, DuplicateFormTypes.Duplicates_Deny)
                                        ' The deleted account's window is found by its "N" key and
                                        ' closed, so no open form still shows the removed account.
                                        If Not genForm Is Nothing Then
                                            genForm.Close()
                                        End If

                                        'refresh lvwNomAccounts
                                        m_Events.FireNominalListViewRefresh()
                                        MessageBox.Show("The Nominal Account has been deleted.", "Delete Nominal Account", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End If
                                End If
                            Else
                                MessageBox.Show("This Nominal Account cannot be deleted as transactions have been posted against it.", "Delete Nominal Account", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            End If

                        Else
                            ' A local list, separate from the field behind the view, loaded with
                            ' the accounts that share this account's NominalSet.
                            nomList = New Codes.cNominalList
                            nomList.Populate(connectionString, nomAccount.NominalSet)

                            i = 0
                            ' Stops at the first account with postings and sets Used. Until then
                            ' each account adds an "analysis code - description" line to
                            ' toDeleteMsg, which starts as Nothing and counts as an empty string
                            ' in concatenation. An empty set skips the loop and goes straight to
                            ' the confirmation.
                            While Used = False And i <> nomList.Count
                                nomAccount = CType(nomList(i), Codes.cNominalAccount)

                                If Me.CanDelete(nomAccount.AccountID, False) = False Then
                                    Used = True
                                Else
                                    toDeleteMsg = toDeleteMsg & nomAccount.AnalysisCode & " - " & nomAccount.Description & vbCr
                                End If
                                i = i + 1

                            End While

                            ' A single used account blocks the whole set, so nothing is deleted
                            ' unless every account scanned passed CanDelete.
                            If Used = True Then
                                MessageBox.Show("There are transactions posted on this or related Nominal Accounts" & vbCrLf & "and therefore it cannot be deleted.", "Delete Nominal Account", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                Exit Sub
                            End If

                            If MessageBox.Show("This action will delete the following nominal accounts: " & vbCr & vbCr & toDeleteMsg & vbCr & "Do you wish to continue?", "Confirm Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                                i = 0
                                ' Each account's ID is read before Delete, so its window can be
                                ' closed afterwards by the "N" key.
                                While i <> nomList.Count
                                    nomAccount = CType(nomList(i), Codes.cNominalAccount)
                                    AccountID = nomAccount.AccountID
                                    nomAccount.Delete()
                                    i = i + 1

                                    ' close form associated with deleted account
                                    genForm = m_oForms.GetFormByGuid("N" & AccountID, DuplicateFormTypes.Duplicates_Deny)
                                    If Not genForm Is Nothing Then
                                        genForm.Close()
                                    End If
                                End While


                                'refresh lvwNomAccounts
                                m_Events.FireNominalListViewRefresh()
                                MessageBox.Show("The Nominal Accounts have been deleted.", "Delete Nominal Account", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If

                    Else
                        MessageBox.Show("This Nominal Account is required by the system and therefore cannot be deleted.", "Delete Nominal Account", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    End If

                Else
                    MessageBox.Show("A Nominal Account has not been selected to delete.", "Delete Nominal Account", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If


            Else
                MessageBox.Show("There are no Nominal Accounts to delete.", "Delete Nominal Account", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Builds the ledger control with four columns and keys its window "Nominal Ledger". That key
    ''' begins with "N", but the rest cannot be converted to an Integer, so activating this window
    ''' leaves the list selection alone.
    ''' </summary>
    Protected Sub LoadNominalLedger()
        Dim ledger As New nominalLedger

        ledger.WindowsManager = m_oForms
        ledger.setNoCols = 4
        ledger.setAppEngine = Me.appBookkeeping
        ledger.Dock = DockStyle.Fill
        m_oForms.CreateForm(ledger, "Nominal", "Nominal Ledger", GenericForm.genTabs.Introduction, GenericForm.genTabs.AllTabs, "Nominal Ledger", DuplicateFormTypes.Duplicates_Deny)
    End Sub

    'sets the reports options screen to active setting
    Protected Sub ReportNominalTrialBalanceActive()

        ' ReportSelectOptions is shown modally over the parent form, so this handler returns only
        ' after the dialog closes. TrialBalance preselects that option.
        Dim rep As New ReportSelectOptions

        If m_oForms Is Nothing Then
            m_oForms = New Financials.Win.WinManager.finWindowsManager(Me.ParentForm)
        End If


        ' set to trial balance by default
        rep.TrialBalance = True
        ' pass in application engine
        rep.setAppEngine = appBookkeeping
        ' pass in m_oForm reference
        rep.WindowsManager = m_oForms
        rep.Dock = DockStyle.Fill
        rep.ShowDialog(Me.ParentForm)

    End Sub

    'Loads fixed assets with transfer values
    Protected Sub ReportFixedAssets()
        ' The four ReportViewer handlers differ only in nReportType and window title. Each opens
        ' through CreateForm with the "Generic" type and the "NO GUID" key.
        Dim rep As New BRAROZO.SME.Reports.UI.Win.ReportViewer

        If m_oForms Is Nothing Then
            m_oForms = New Financials.Win.WinManager.finWindowsManager(Me.ParentForm)
        End If

        ' set report type flag
        rep.nReportType = BRAROZO.SME.Reports.UI.Win.ReportViewer.eReportType.FixedAssets
        ' pass in appplication refererence
        rep.setAppEngine = appBookkeeping
        rep.Dock = DockStyle.Fill

        ' call to form manager to load this report
        m_oForms.CreateForm(rep, "Generic", "Report: Fixed Assets", GenericForm.genTabs.Introduction, GenericForm.genTabs.AllTabs, "NO GUID", DuplicateFormTypes.Duplicates_Deny)

    End Sub
    'Loads Quick figures a Profit and Loss and Balance Sheet
    Protected Sub ReportQuickFigures()
        ' Unlike the report viewers, QuickFigures is shown by its own Show call rather than
        ' through CreateForm. The windows manager is handed to it, but this method does not use
        ' the manager to create its window.
        Dim QF As New BRAROZO.SME.Ledger.UI.Win.QuickFigures

        If m_oForms Is Nothing Then
            m_oForms = New Financials.Win.WinManager.finWindowsManager(Me.ParentForm)
        End If

        QF.ApplicationEngine = appBookkeeping
        QF.WindowsManager = m_oForms
        QF.Dock = DockStyle.Fill
        QF.Show()

    End Sub

    ''' <summary>
    ''' Scans the rows in order, comparing the AccountID held in each item's Tag. The first match is
    ''' selected and the scan stops. When no row matches, or the list is empty, nothing changes.
    ''' </summary>
    Protected Sub SelectRow(ByVal nomID As Integer)
        Dim i As Integer
        Dim Found As Boolean
        Dim lvItem As New ListViewItem
        Dim nomAcc As New Codes.cNominalAccount(connectionString)

        i = 0
        While Found = False And i <> lvwNomCodes.Items.Count

            lvItem = lvwNomCodes.Items.Item(i)
            nomAcc = CType(lvItem.Tag, Codes.cNominalAccount)

            If nomAcc.AccountID = nomID Then
                lvItem.Selected = True
                Found = True

            End If

            i = i + 1

        End While
    End Sub

    Protected Sub ShowAllAccounts()
        ' Checking rbAll raises its CheckedChanged, which reloads the list with all accounts. If
        ' rbAll is already checked, no event is raised and the list is not reloaded.
        rbAll.Checked = True
    End Sub

    ' sets the reports options screen to all triasl balance setting
    Protected Sub ReportNominalTrialBalanceAll()

        Dim rep As New BRAROZO.SME.Reports.UI.Win.ReportViewer

        If m_oForms Is Nothing Then
            m_oForms = New Financials.Win.WinManager.finWindowsManager(Me.ParentForm)
        End If

        ' set report type to nominal trial balance
        rep.nReportType = BRAROZO.SME.Reports.UI.Win.ReportViewer.eReportType.TrialBalanceAll
        ' pass in appplication refererence
        rep.setAppEngine = appBookkeeping
        rep.Dock = DockStyle.Fill

        ' call to form manager to load this report
        m_oForms.CreateForm(rep, "Generic", "Report: Nominal Trial Balance", GenericForm.genTabs.Introduction, GenericForm.genTabs.AllTabs, "NO GUID", DuplicateFormTypes.Duplicates_Deny)

    End Sub

    ' Loads report showing codes and description of active nominal ccount codes
    Protected Sub ReportNominalCodesList()
        Dim rep As New BRAROZO.SME.Reports.UI.Win.ReportViewer

        If m_oForms Is Nothing Then
            m_oForms = New Financials.Win.WinManager.finWindowsManager(Me.ParentForm)
        End If

        ' set report type to nominal codes list
        rep.nReportType = BRAROZO.SME.Reports.UI.Win.ReportViewer.eReportType.NominalCodesList
        ' pass in appplication refererence
        rep.setAppEngine = appBookkeeping
        rep.Dock = DockStyle.Fill

        ' call to form manager to load this report
        m_oForms.CreateForm(rep, "Generic", "Report: Nominal Codes List", GenericForm.genTabs.Introduction, GenericForm.genTabs.AllTabs, "NO GUID", DuplicateFormTypes.Duplicates_Deny)

    End Sub

    ' loads the nominal control accounts report
    Protected Sub ReportNominalControlAccounts()

        Dim rep As New BRAROZO.SME.Reports.UI.Win.ReportViewer

        If m_oForms Is Nothing Then
            m_oForms = New Financials.Win.WinManager.finWindowsManager(Me.ParentForm)
        End If

        ' set report type to nominal control accounts
        rep.nReportType = BRAROZO.SME.Reports.UI.Win.ReportViewer.eReportType.NominalControlAccounts
        ' pass in appplication refererence
        rep.setAppEngine = appBookkeeping
        rep.Dock = DockStyle.Fill

        ' call to form manager to load this report
        m_oForms.CreateForm(rep, "Generic", "Nominal Control Accounts", GenericForm.genTabs.Introduction, GenericForm.genTabs.AllTabs, "NO GUID", DuplicateFormTypes.Duplicates_Deny)

    End Sub

    ' loads the ledger screen with temporary ledger holding selected reporting codes
    Protected Sub ReportNominalLedger()

        ' The same options dialog as the active trial balance, shown modally but without
        ' presetting TrialBalance.
        Dim ledger As New ReportSelectOptions
        If m_oForms Is Nothing Then
            m_oForms = New Financials.Win.WinManager.finWindowsManager(Me.ParentForm)
        End If

        ledger.setAppEngine = appBookkeeping
        ledger.WindowsManager = m_oForms
        ledger.Dock = DockStyle.Fill
        ledger.ShowDialog(Me.ParentForm)
    End Sub

    ''' <summary>
    ''' Runs when a generic form is activated and selects that form's account row, which keeps the
    ''' list in step with the open account windows.
    ''' </summary>
    Protected Sub selectActiveNominalAcc(ByVal activeForm As System.Windows.Forms.Form)
        Dim i, accID As Integer
        Dim found As Boolean
        Dim nomAcc As New Codes.cNominalAccount(connectionString)
        Dim lvItem As New ListViewItem
        Dim genForm As GenericForm

        genForm = CType(activeForm, GenericForm)

        Try
            ' Only an active form whose GUID is "N" followed by an Integer can select a row. Any
            ' other GUID, and any other failure here, ends in the empty Catch and leaves the
            ' selection as it was.
            If Mid(genForm.GUID, 1, 1) <> "N" Then Exit Try
            ' Example: GUID "N42" gives "42" from position 2, so accID is 42.
            accID = CType(Mid(genForm.GUID, 2), Integer)

            i = 0
            ' The same scan as SelectRow, stopping at the first row whose account ID matches.
            While found = False And i <> lvwNomCodes.Items.Count

                lvItem = lvwNomCodes.Items.Item(i)
                nomAcc = CType(lvItem.Tag, Codes.cNominalAccount)

                If nomAcc.AccountID = accID Then
                    lvItem.Selected = True
                    found = True
                End If

                i = i + 1

            End While

        Catch ex As Exception

        End Try


    End Sub
#End Region

#Region "CLICK FUNCTIONS"

    ''' <summary>
    ''' Entry point for a single click on a row. If a window with the selected account's key is
    ''' open, it is activated. Otherwise, when the active generic form's Name starts with "NOMINAL
    ''' ACCOUNT:" (16 characters, compared in upper case), that form is told of the new selection.
    ''' In every other case the timer is stopped and the account is opened.
    ''' </summary>
    Public Sub PerformSingleClick()

        Dim genForm As GenericForm

        If Me.m_oForms Is Nothing Then
            ' Here the manager is built from the parent form's own ParentForm, one level higher
            ' than the other handlers use.
            m_oForms = New Financials.Win.WinManager.finWindowsManager(Me.ParentForm.ParentForm)
        End If

        genForm = m_oForms.GetFormByGuid("N" & CStr(GetSelectedItem(False).AccountID), DuplicateFormTypes.Duplicates_Deny)

        If Not genForm Is Nothing Then
            genForm.Activate()
        Else
            If Not m_oForms.ActiveGenericForm Is Nothing Then
                If Mid(m_oForms.ActiveGenericForm.Name.ToUpper, 1, 16) = "NOMINAL ACCOUNT:" Then
                    ' GetSelectedItem(True) also retitles the active window with the account's
                    ' analysis code before the event is raised.
                    m_Events.FireNomAccountSelectedChangeEvent(GetSelectedItem(True))
                Else
                    StopTimerOpenForm()
                End If
            Else
                StopTimerOpenForm()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Stops the timer that lvwNomCodes_MouseUp configured before opening the selected accounts.
    ''' </summary>
    Private Sub StopTimerOpenForm()

        If Not m_Funcs Is Nothing Then
            m_Funcs.StopTimer()
        End If

        OpenNominalAccount()

    End Sub

    ''' <summary>
    ''' Returns the account of the last selected row, because each pass overwrites the result. With
    ''' no selection the loop does not run and the function returns Nothing. With SingleClick True,
    ''' every selected row rewrites the active window's caption, so the last row's analysis code is
    ''' what remains.
    ''' </summary>
    Private Function GetSelectedItem(ByVal SingleClick As Boolean) As Codes.cNominalAccount
        Dim nomAcc As New Codes.cNominalAccount(connectionString)
        Dim lvItem As New ListViewItem
        Dim i As Integer

        For i = 1 To lvwNomCodes.SelectedItems.Count
            lvItem = lvwNomCodes.SelectedItems(i - 1)
            nomAcc = CType(lvItem.Tag, Codes.cNominalAccount)

            ' change the caption of the current window
            If SingleClick = True Then
                m_oForms.ActiveGenericForm.Text = "Nominal Account: " & nomAcc.AnalysisCode
            End If

            GetSelectedItem = nomAcc
        Next
    End Function
#End Region

#Region "DELETE A/C"

    ''' <summary>
    ''' Loads the account's ledger entries and decides from their count. A non-bank account can be
    ''' deleted only when it has no entries. A bank account can also be deleted with exactly one
    ''' entry whose BaseAmount is zero: one entry of 0.00 returns True, while one entry of 150.00,
    ''' or any two entries, return False.
    ''' </summary>
    Private Function CanDelete(ByVal AccountID As Integer, ByVal isBankAccount As Boolean) As Boolean
        Dim nomLedger As New cLedger

        ' first attempt to populate a ledger with that account
        nomLedger.Populate(Me.connectionString, AccountID, False)

        ' SPECIAL CONSITERATION FOR BANK ACCOUNTS WHICH ARE CREATED AT FRESH LOADING
        ' if this account is a bank account, allow deletion if only one transaction 
        ' is in the ledger and this transaction is the brought forward amount

        If isBankAccount = True Then
            If nomLedger.Count <= 0 Then
                ' no items found so OK
                Return True
            ElseIf nomLedger.Count = 1 Then
                ' one item found so check this is not a bank transaction
                If nomLedger(0).BaseAmount = 0.0# Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If

            ' END OF BANK CONSIDERATION
        Else
            ' account is not a bank or if it is, it hasn't just been added - check for transactions
            ' if the ledger contains no items, return true, otherwise return false
            If nomLedger.Count <= 0 Then
                Return True
            Else
                Return False
            End If

        End If
    End Function

#End Region

End Class
