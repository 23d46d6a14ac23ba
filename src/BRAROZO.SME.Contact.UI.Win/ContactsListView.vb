' Lists the customers, suppliers or banks held in the application engine's master lists in a
' ListView, and opens, creates, deletes and reports on them through a windows manager. The runtime
' type of the business object assigned to the control decides which kind is shown, and nearly
' every handler compares against that type before it acts. The constructors subscribe to shared
' events on the Events type and the Disposed handler unsubscribes, so actions raised elsewhere
' reach every live instance and each one filters them by type. A hidden third column links each
' row to the detail form opened for it: double-click writes the form's GUID there, selection reads
' it back, and the form-closed handler clears it. Left clicks go through a timer kept by the
' Functions helper to separate single from double clicks, while right clicks build a context menu
' instead.
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.Win.Tools

Public Class ContactsListView

	Public Event ViewContact(ByVal p_sContactCode As String, ByVal p_BObject As Object)
	Public Event DeleteContact(ByVal p_sContactCode As String, ByVal p_BObject As Object)
	Public Event AddNewContact()

    ''' <summary>
    ''' Instance of the Events type, used here only to fire save and selection-change notifications.
    ''' The handlers this control listens to are the shared events on the same type, which
    ''' AddHandlers wires up without going through this field.
    ''' </summary>
    Private WithEvents m_Events As New Events

    ''' <summary>
    ''' Filled from the engine's ConnectionBroker in the Load handler and passed to the contact
    ''' objects this control constructs with a connection string.
    ''' </summary>
    Private m_ConnectionString As String
    ''' <summary>
    ''' Blank customer, supplier or bank object whose runtime type chooses the master list
    ''' RefreshList loads, the buttons the context menu offers and which shared events this control
    ''' acts on. RefreshMyself may replace it with the object carried by an event of the same type.
    ''' </summary>
    Private m_BObject As Object
    Private m_ContactType As String

    Private m_AppEngine As BRAROZO.SME.Financials.BusinessLogic.appEngine
    Private m_MDIParent As Windows.Forms.Form
    ''' <summary>
    ''' Windows manager used to open, find and close detail forms. When the host does not supply
    ''' one, most methods below create one on demand, from the MDI parent or from the parent form,
    ''' before using it.
    ''' </summary>
    Private m_oForms As finWindowsManager
    ''' <summary>
    ''' Index of the hidden third ListView column. RefreshList fills it with the contact ID, or
    ''' leaves it blank for banks. PerformDoubleClick overwrites it with the GUID of the form it
    ''' creates, GetSelectedItem reads it and FormClosed clears it.
    ''' </summary>
    Private iGuidCol As Object = 2
    ''' <summary>
    ''' Hidden-column text of the row last read by GetSelectedItem. It is reset on every call, so it
    ''' is empty when nothing is selected. The delete and view paths read it straight after calling
    ''' GetSelectedItem.
    ''' </summary>
    Private m_CurrentGuidSelected As String
    Private m_Funcs As New BRAROZO.SME.Functions.Functions

    ''' <summary>
    ''' Toolbar and manager handed on to the bank and category views this control opens. They are
    ''' separate from the private toolbar objects declared below, which host only the right-click
    ''' menu.
    ''' </summary>
    Private m_Toolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar
    Private m_ToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager

    'Holds the number of instances of this form instantiated so that we can
    Private m_InstancesOfMe As Int32

    'Variables to hold Ascending or Descending Sort State
    Private sortCodeAscending As Boolean
    ''' <summary>
    ''' SortList never leaves both flags True, so switching to a different column always starts that
    ''' column in ascending order.
    ''' </summary>
    Private sortDescAscending As Boolean

    'Flag to see if the RightMouseButton has been clicked
    'This will allow us to set the Timer surrounding the
    'PerformDoubleClick Sub if it has not been.
    Private m_RightClick As Boolean

    ''' <summary>
    ''' Private manager, toolbar and popup that serve only the context menu. lvCustList_MouseDown
    ''' empties and rebuilds all three on every right click.
    ''' </summary>
    Private WithEvents uToolbarManager As New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Private WithEvents uToolbar As New Infragistics.Win.UltraWinToolbars.UltraToolbar("uToolbar")
    Private WithEvents uContextMenu As New Infragistics.Win.UltraWinToolbars.PopupMenuTool("uContextMenu")

    ''' <summary>
    ''' Only the right button does anything here. It rebuilds the popup from the buttons the Tools
    ''' factory supplies for the current contact type and then shows it. MouseDown is raised before
    ''' Click for the same press, so the m_RightClick flag set here is the value lvCustList_Click
    ''' reads.
    ''' </summary>
    Private Sub lvCustList_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvCustList.MouseDown

        Dim p_AmendedPoint As New Drawing.Point
        Dim p_OriginalPoint As New Drawing.Point

        p_OriginalPoint = New Drawing.Point(e.X, e.Y)

        ' These instances exist only so that their type names can be compared with the business
        ' object's type below.
        Dim oCustomer As New BRAROZO.SME.Contact.cCustomer(m_ConnectionString)
        Dim oSupplier As New BRAROZO.SME.Contact.cSupplier(m_ConnectionString)
        Dim oBank As New BRAROZO.SME.Contact.cBank(m_ConnectionString)

        ' The flag is cleared for every button, so only a right press suppresses the click timer.
        m_RightClick = False

        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                Exit Sub

            Case Windows.Forms.MouseButtons.Middle
                Exit Sub

            Case Windows.Forms.MouseButtons.Right

                m_RightClick = True

                ' Tools, toolbars and the menu's own tool list are cleared first so that buttons
                ' from an earlier right click are not added a second time. The manager's toolbar
                ' is then recreated under the same key.
                uContextMenu.Tools.Clear()
                uToolbar.Tools.Clear()
                uToolbarManager.Tools.Clear()
                uToolbarManager.Toolbars.Clear()

                uToolbar = uToolbarManager.Toolbars.AddToolbar(uToolbar.Key)

                uToolbarManager.DockWithinContainer = Me

                uContextMenu.SharedProps.DisplayStyle = CType(4, Infragistics.Win.UltraWinToolbars.ToolDisplayStyle)
                uContextMenu.Settings.PopupStyle = CType(1, Infragistics.Win.UltraWinToolbars.PopupStyle)
                uContextMenu.Settings.IsSideStripVisible = Infragistics.Win.DefaultableBoolean.False
                ' The popup goes into the manager's tool collection first, because the toolbar and
                ' the menu then refer to tools only by key.
                uToolbarManager.Tools.Add(uContextMenu)

                uToolbar.Tools.AddTool(uContextMenu.Key)

                Dim oToolsFactory As New BRAROZO.SME.Financials.Win.Tools.Tools(m_AppEngine)
                Dim oModuleCol As Collection
                Dim oButton As Infragistics.Win.UltraWinToolbars.ButtonTool

                ' Types are matched by their full name strings. The same pair of flags is passed
                ' to the factory for all three kinds of contact.
                Dim strBoType As String = m_BObject.GetType().ToString()
                If strBoType = oCustomer.GetType().ToString() Then
                    oModuleCol = oToolsFactory.CreateCustomerButtons(False, True)
                Else
                    If strBoType = oSupplier.GetType().ToString() Then
                        oModuleCol = oToolsFactory.CreateSupplierButtons(False, True)
                    Else
                        If strBoType = oBank.GetType().ToString() Then
                            oModuleCol = oToolsFactory.CreateBankButtons(False, True)
                        End If
                    End If
                End If

                ' Each button that is not Nothing is registered with the manager and then added to
                ' the menu by key, in the order the factory returned them.
                For Each oButton In oModuleCol
                    If Not oButton Is Nothing Then

                        uToolbarManager.Tools.Add(oButton)

                        uContextMenu.Tools.AddTool(oButton.Key)
                    End If

                Next

                uContextMenu.ShowPopup()

            Case Windows.Forms.MouseButtons.XButton1
                Exit Sub

            Case Windows.Forms.MouseButtons.XButton2
                Exit Sub

            Case Windows.Forms.MouseButtons.None
        End Select


    End Sub

    'This new constructor is supplied so that the AppEngine could be passed to this control rather than raising
    'a list command in this control that would lock the other forms calling this control while it executes, delaying
    'their loading and resulting in terrible performance

    Public Sub New(ByVal pMDIParent As System.Windows.Forms.Form, ByVal appEngine As appEngine)
        ' Setting the engine here, before Load runs, lets the Load handler read the connection
        ' string and fill the list straight away, provided BusinessObject has also been assigned
        ' by then. Handlers on the shared events are attached here and removed only when the
        ' control is disposed.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_MDIParent = pMDIParent

        AddHandlers()

        m_InstancesOfMe = m_InstancesOfMe + 1

        Me.AppEngine = appEngine
    End Sub

    ''' <summary>
    ''' Leaves AppEngine unset. The caller must assign it, together with BusinessObject, before the
    ''' control loads, or the Load handler skips filling the list.
    ''' </summary>
    Public Sub New(ByVal pMDIParent As System.Windows.Forms.Form)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_MDIParent = pMDIParent

        AddHandlers()

        m_InstancesOfMe = m_InstancesOfMe + 1
    End Sub

    ''' <summary>
    ''' Keeps the ListView covering the whole control whenever the control is resized.
    ''' </summary>
    Private Sub ucCustList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        Me.ResizeListView()

    End Sub

    Private Sub ResizeListView()
        lvCustList.Width = Me.Width
        lvCustList.Height = Me.Height
    End Sub

    ''' <summary>
    ''' Number of rows currently shown, returned as an Object.
    ''' </summary>
    Public ReadOnly Property ListCount() As Object
        Get
            Return lvCustList.Items.Count()
        End Get
    End Property

    ''' <summary>
    ''' Reads the connection string from the engine and fills the list when a business object is
    ''' set. It then turns multi-select off, so GetSelectedItem's loop sees at most one row, and
    ''' sorts by code. Setting sortCodeAscending to False just before SortList(0) makes this first
    ''' sort ascending.
    ''' </summary>
    Private Sub ucCustList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.ResizeListView()

        If Not (m_AppEngine Is Nothing) Then
            m_ConnectionString = m_AppEngine.ConnectionBroker
            If Not (m_BObject Is Nothing) Then
                RefreshList()
            End If
        End If

        lvCustList.MultiSelect = False

        sortCodeAscending = False

        SortList(0)

    End Sub

    ''' <summary>
    ''' Clears the list and reloads every row from the engine master list that matches the business
    ''' object's type. Each row shows the code as its text, then the name, then the hidden third
    ''' column, and keeps the contact object in Tag for later lookups. When the business object is
    ''' Nothing or of another type, no rows are loaded, but the column widths and the sorter are
    ''' still reset.
    ''' </summary>
    Public Function RefreshList()

        Dim ctr As Integer
        Dim dblDiv As Double
        Dim lvItem As ListViewItem

        Dim colOldSorter As BRAROZO.SME.Functions.ListViewItemComparer
        Dim oCustomer As Object
        Dim oSupplier As New cSupplier(m_ConnectionString)
        Dim oBank As New cBank(m_ConnectionString)

        Dim nCounter As Long

        If lvCustList.Items.Count > 0 Then
            lvCustList.Items.Clear()
        End If

        Dim lWidth As Integer
        lWidth = Me.Width

        ' The visible columns split the control's width 30/70 and the GUID column is hidden at
        ' zero width. For a width of 333, the code column gets 333*30/100 = 99.9, stored as 100,
        ' and the name column gets 233.1, stored as 233.
        lvCustList.Columns(0).Width = (lWidth * 30 / 100)
        lvCustList.Columns(1).Width = (lWidth * 70 / 100)
        lvCustList.Columns(iGuidCol).Width = 0

        lvCustList.Size() = Me.Size()

        ' The current comparer is detached while rows are added and assigned back at the end.
        ' Assigning it back re-sorts the reloaded rows in the previous order without comparing on
        ' every insert.
        colOldSorter = lvCustList.ListViewItemSorter
        lvCustList.ListViewItemSorter = Nothing

        If Not (m_BObject Is Nothing) Then
            Select Case m_BObject.GetType

                ' For customer rows, the contact's nominal account is first replaced by the
                ' engine's account with the same AccountID, so the object kept in Tag carries the
                ' engine's account instance.
                Case GetType(cCustomer)

                    'Read Customer List Into Listview
                    If m_AppEngine.CustomerMasterList.Count > 0 Then
                        ' ctr walks the master list by zero-based index until it reaches Count.
                        While ctr < m_AppEngine.CustomerMasterList.Count
                            oCustomer = m_AppEngine.CustomerMasterList.Item(ctr)
                            'Get the Nominal Account for the contact comparing the ID against Nominal Accounts
                            'Setting the Nominal Account of the contact only when the are equal
                            If Not (m_AppEngine Is Nothing) Then
                                If Not (oCustomer Is Nothing) Then
                                    If Not oCustomer.NominalAccount Is Nothing Then

                                        oCustomer.NominalAccount = m_AppEngine.GetNominalAccount(oCustomer.NominalAccount.AccountID)
                                    End If
                                End If
                            End If
                            Dim cuCustomer As New cCustomer(m_ConnectionString)
                            Dim lvsubitem As ListViewItem.ListViewSubItem
                            lvItem = New ListViewItem()
                            lvsubitem = New ListViewItem.ListViewSubItem()

                            ' Items.Add returns the row it created, with the code as its text. The
                            ' name and the contact ID are then appended as sub-items 1 and 2,
                            ' matching the column order set above.
                            lvItem = lvCustList.Items.Add(oCustomer.Code())

                            lvsubitem.Text = oCustomer.Name()
                            lvItem.SubItems.Add(lvsubitem)

                            lvsubitem = New ListViewItem.ListViewSubItem()
                            lvsubitem.Text = oCustomer.ContactID
                            lvItem.SubItems.Add(lvsubitem)

                            ' The Tag holds the master list's own object, which GetSelectedItem
                            ' and PerformDoubleClick return and hand to detail forms.
                            lvItem.Tag = oCustomer

                            ctr = ctr + 1

                            nCounter = nCounter + 1
                            dblDiv = nCounter Mod 2

                            If dblDiv = 0 Then

                            Else

                            End If
                        End While
                    End If

                ' Supplier rows follow the same steps as customer rows, including the refresh of
                ' the nominal account.
                Case oSupplier.GetType

                    'Read Supplier List Into Listview

                    If m_AppEngine.SupplierMasterList.Count > 0 Then
                        While ctr < m_AppEngine.SupplierMasterList.Count
                            oSupplier = m_AppEngine.SupplierMasterList.Item(ctr)
                            'Get the Nominal Account for the contact comparing the ID against Nominal Accounts
                            'Setting the Nominal Account of the contact only when the are equal
                            If Not (m_AppEngine Is Nothing) Then
                                If Not (oSupplier Is Nothing) Then
                                    If Not oSupplier.NominalAccount Is Nothing Then
                                        oSupplier.NominalAccount = m_AppEngine.GetNominalAccount(oSupplier.NominalAccount.AccountID)
                                    End If
                                End If
                            End If
                            Dim lvsubitem As ListViewItem.ListViewSubItem
                            lvItem = New ListViewItem()
                            lvsubitem = New ListViewItem.ListViewSubItem()

                            lvItem = lvCustList.Items.Add(oSupplier.Code())

                            lvsubitem.Text = oSupplier.Name()
                            lvItem.SubItems.Add(lvsubitem)

                            lvsubitem = New ListViewItem.ListViewSubItem()
                            lvsubitem.Text = oSupplier.ContactID
                            lvItem.SubItems.Add(lvsubitem)

                            lvItem.Tag = oSupplier

                            ctr = ctr + 1

                            nCounter = nCounter + 1
                            dblDiv = nCounter Mod 2

                            If dblDiv = 0 Then

                            Else

                            End If
                        End While
                    End If

                ' Bank rows skip the nominal account step and leave the hidden column blank, so a
                ' bank row only gets a value there once PerformDoubleClick stores a form GUID in
                ' it.
                Case oBank.GetType
                    Dim oBankList As New cBankList
                    'Read Bank List Into Listview

                    ctr = 0
                    If m_AppEngine.BankMasterList.Count > 0 Then
                        While ctr < m_AppEngine.BankMasterList.Count


                            oBank = m_AppEngine.BankMasterList.Item(ctr)
                            Dim lvsubitem As ListViewItem.ListViewSubItem
                            lvItem = New ListViewItem()
                            lvsubitem = New ListViewItem.ListViewSubItem()

                            lvItem = lvCustList.Items.Add(oBank.Code())

                            lvsubitem.Text = oBank.Name()
                            lvItem.SubItems.Add(lvsubitem)

                            lvsubitem = New ListViewItem.ListViewSubItem()
                            lvsubitem.Text = ""
                            lvItem.SubItems.Add(lvsubitem)

                            lvItem.Tag = oBank

                            ctr = ctr + 1

                            nCounter = nCounter + 1
                            dblDiv = nCounter Mod 2

                            If dblDiv = 0 Then

                            Else

                            End If
                        End While
                    End If

            End Select
        End If

        lvCustList.ListViewItemSorter = colOldSorter

        lvCustList.Refresh()

    End Function

    ''' <summary>
    ''' A double-click goes straight to PerformDoubleClick, which also stops the single-click timer
    ''' that the preceding Click armed.
    ''' </summary>
    Private Sub lvCustList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvCustList.DoubleClick

        PerformDoubleClick()

    End Sub

    ''' <summary>
    ''' Shows the popup as the last right click built it; this method does not rebuild the tools
    ''' itself.
    ''' </summary>
    Private Function CreateContextMenu()

        uContextMenu.ShowPopup()

    End Function

    ''' <summary>
    ''' Returns the business object kept in the selected row's Tag, after calling Refresh on it, and
    ''' records that row's hidden-column text in m_CurrentGuidSelected. With no selection it returns
    ''' Nothing and leaves that field empty. A row whose code text is empty updates only the field.
    ''' </summary>
    Public Function GetSelectedItem()

        Dim oListViewItem As New ListViewItem
        Dim ctr As Integer

        Dim lvItem As New ListViewItem
        Dim lvSubItem As ListViewItem.ListViewSubItem

        Dim lvData As Object
        Dim lvCaption As String

        m_CurrentGuidSelected = ""

        For ctr = 0 To lvCustList.SelectedItems.Count - 1
            lvItem = lvCustList.SelectedItems(ctr)
            lvSubItem = lvItem.SubItems(iGuidCol)
            m_CurrentGuidSelected = lvSubItem.Text

            If Not lvItem.Text = "" Then
                lvCaption = lvItem.Text()
                lvData = lvItem.Tag()

                ' Refresh is late-bound on the Tag object, so each kind of contact reloads itself
                ' before the caller uses it.
                lvData.Refresh()

            End If
        Next

        Return lvData

    End Function

    ''' <summary>
    ''' Lets the host supply a shared windows manager. When it is left unset, the methods below
    ''' create their own.
    ''' </summary>
    Public Property WindowsManager() As finWindowsManager
        Get
            Return (m_oForms)
        End Get
        Set(ByVal Value As finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this only stores the object. The list is reloaded by the Load handler, RefreshList
    ''' or RefreshMyself, not by the setter.
    ''' </summary>
    Public Property BusinessObject() As Object
        Get
            Return (m_BObject)
        End Get
        Set(ByVal Value As Object)
            m_BObject = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting the engine after Load does not fill the list by itself, and it does not update the
    ''' connection string that Load read.
    ''' </summary>
    Public Property AppEngine() As appEngine
        Get
            Return (m_AppEngine)
        End Get
        Set(ByVal Value As appEngine)
            m_AppEngine = Value
        End Set
    End Property

    Public Property Toolbar() As Infragistics.Win.UltraWinToolbars.UltraToolbar
        Get
            Return (m_Toolbar)
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinToolbars.UltraToolbar)
            m_Toolbar = Value
        End Set
    End Property

    Public Property ToolbarManager() As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
        Get
            Return (m_ToolbarManager)
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager)
            m_ToolbarManager = Value
        End Set
    End Property

    ''' <summary>
    ''' Handler for the shared after-save event. Any saved contact, of whatever type, reloads this
    ''' list in full.
    ''' </summary>
    Protected Sub SaveContact(ByVal m_contact As Object)
        Me.RefreshList()
    End Sub

    Protected Sub SelectionChanged(ByVal m_contact As Object)
    End Sub

    ''' <summary>
    ''' Handler for the shared create-contact event. It opens a detail form in new-contact mode on a
    ''' fresh, empty object of the same type as the one passed in, under the matching category and
    ''' with the fixed key "NO GUID". Nothing opens when the engine or the passed object is Nothing,
    ''' or when the type is not one of the three contact kinds.
    ''' </summary>
    Protected Sub CreateNewContactLocal(ByVal pBObject As Object)

        Dim oCustomer As New cCustomer(m_ConnectionString)
        Dim oSupplier As New cSupplier(m_ConnectionString)
        Dim oBank As New cBank(m_ConnectionString)

        Dim pContactDetails As New pContactDetails()

        ' The windows manager is created from the MDI parent the first time a form is needed.
        If m_oForms Is Nothing Then
            m_oForms = New finWindowsManager(m_MDIParent)
        End If

        pContactDetails.WindowsManager = m_oForms
        pContactDetails.AppEngine = m_AppEngine
        pContactDetails.NewContact = True

        If Not (m_AppEngine Is Nothing) Then

            If Not pBObject Is Nothing Then


                If pBObject.GetType() Is oCustomer.GetType() Then
                    pContactDetails.BusinessObject = oCustomer
                    m_oForms.CreateForm(pContactDetails, "Customers", "Customer", GenericForm.genTabs.Introduction, GenericForm.genTabs.Advanced, "NO GUID", BRAROZO.SME.DuplicateFormTypes.None)
                End If

                If pBObject.GetType() Is oSupplier.GetType() Then
                    pContactDetails.BusinessObject = oSupplier
                    m_oForms.CreateForm(pContactDetails, "Suppliers", "Supplier", GenericForm.genTabs.Introduction, GenericForm.genTabs.Advanced, "NO GUID", BRAROZO.SME.DuplicateFormTypes.None)
                End If

                If pBObject.GetType() Is oBank.GetType() Then
                    pContactDetails.BusinessObject = oBank
                    m_oForms.CreateForm(pContactDetails, "Banks", "Bank", GenericForm.genTabs.Introduction, GenericForm.genTabs.Advanced, "NO GUID", BRAROZO.SME.DuplicateFormTypes.None)
                End If


            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected contact, but only after checking it has no activity and asking the user
    ''' to confirm. For banks, activity means CommonContactFuncs.AllowDelete refuses an account's
    ''' nominal account, and the check stops at the first refusal. For customers and suppliers,
    ''' activity means LastInvoiceDate differs from the never-invoiced date. The hidden-column text
    ''' is captured straight after GetSelectedItem because it identifies the open detail form to
    ''' close afterwards.
    ''' </summary>
    Protected Sub DeleteExistingContact()

        Dim oCustomer As New cCustomer(m_ConnectionString)
        Dim oSupplier As New cSupplier(m_ConnectionString)
        Dim oBank As New cBank(m_ConnectionString)

        Dim oContact As Object = GetSelectedItem()
        Dim sGuid As String = m_CurrentGuidSelected

        If Not oContact Is Nothing Then

            Dim bActivity As Boolean
            Dim lNominalAccount As Integer
            Dim bankAccounts As cBankAccount
            Dim bank As cBank
            Dim comContact As New CommonContactFuncs(m_AppEngine, Me.ParentForm)

            'If cBank get all bank accounts test for activity

            If oContact.GetType Is oBank.GetType Then
                bank = oContact
                ' The bank is refreshed so that its Accounts collection is current before each
                ' account is checked.
                bank.Refresh()
                For Each bankAccounts In bank.Accounts
                    If Not bankAccounts Is Nothing Then
                        If Not bankAccounts.NominalAccount Is Nothing Then
                            lNominalAccount = bankAccounts.NominalAccount.AccountID
                            bActivity = (Not comContact.AllowDelete(lNominalAccount, Nothing))
                            If bActivity Then
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If
            ' The helper is disposed once the activity check is done; the delete itself does not
            ' use it.
            comContact.Dispose()
            comContact = Nothing


            If (oContact.GetType Is oCustomer.GetType) Or (oContact.GetType Is oSupplier.GetType) Then

                ' A customer or supplier counts as active when its last invoice date is anything
                ' other than the sentinel built here, which stands for never invoiced.
                Dim dtNeverInvoiced As New Date(1899, 1, 1)
                If oContact.LastInvoiceDate <> dtNeverInvoiced Then
                    bActivity = True
                End If

            End If

            If bActivity Then
                MsgBox("Cannot delete contact with activity.", MsgBoxStyle.Exclamation, "Contact with Activity")
            Else

                ' Nothing is deleted unless the user answers Yes. Any other answer leaves the
                ' contact and the list untouched.
                If MsgBox("Are you sure you want to permanently delete this contact?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, "Delete?") = MsgBoxResult.Yes Then

                    Dim [cType] As Object

                    If oContact.GetType Is oCustomer.GetType Then
                        ' The stored record is deleted through the master list entry looked up by
                        ' code. The object is then removed from the list itself, so later reloads
                        ' no longer include it.
                        m_AppEngine.CustomerMasterList.Item(oContact.Code()).Delete()
                        m_AppEngine.CustomerMasterList.Remove(oContact)
                        ' [cType] keeps a blank object of the deleted kind, to be sent with the
                        ' save notification below.
                        [cType] = oCustomer
                    End If

                    If oContact.GetType Is oSupplier.GetType Then
                        m_AppEngine.SupplierMasterList.Item(oContact.Code()).Delete()
                        m_AppEngine.SupplierMasterList.Remove(oContact)
                        [cType] = oSupplier
                    End If

                    If oContact.GetType Is oBank.GetType Then
                        bank = oContact
                        ' Each bank account is deleted first. Its nominal account, fetched fresh
                        ' from the engine, is then marked as not assigned and saved. The bank
                        ' itself is deleted after all of its accounts.
                        For Each bankAccounts In bank.Accounts
                            If Not bankAccounts Is Nothing Then
                                bankAccounts.Delete()
                                If Not bankAccounts.NominalAccount Is Nothing Then
                                    Dim nominalAccount As BRAROZO.SME.Codes.cNominalAccount
                                    nominalAccount = m_AppEngine.GetNominalAccount(bankAccounts.NominalAccount.AccountID)
                                    nominalAccount.Assigned = False
                                    nominalAccount.Save()
                                End If
                            End If
                        Next
                        m_AppEngine.BankMasterList.Item(oContact.Code()).Delete()

                        m_AppEngine.BankMasterList.Remove(oContact)
                        [cType] = oBank
                    End If

                    If oContact.GetType Is oCustomer.GetType Or oContact.GetType Is oSupplier.GetType Or oContact.GetType Is oBank.GetType Then
                        'MDI Form responsible for removal
                        'For windows that are deleted, the Business Object's ID is set to zero, this to denote the empty record.
                        oContact = Nothing

                        If Not m_oForms Is Nothing Then
                            ' DoNotSave is set on the manager before the contact's detail form,
                            ' found by the GUID captured at the start, is closed.
                            m_oForms.DoNotSave = True
                            Dim pForm As GenericForm
                            pForm = m_oForms.GetFormByGuid(sGuid, BRAROZO.SME.DuplicateFormTypes.None)
                            If Not pForm Is Nothing Then
                                pForm.Close()
                            Else
                            End If
                        Else
                        End If
                        ' Fired only when the contact was a customer, supplier or bank, and only
                        ' after any open form for it has been closed.
                        m_Events.FireSaveContact([cType])
                    End If

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handler for the shared view-contact event. It brings forward the form whose key matches the
    ''' selected row's hidden-column text. When OpenForm reports no such form, it creates a detail
    ''' form for the selected contact, keyed by its ContactID. Unlike PerformDoubleClick, it does
    ''' not write the new form's GUID back into the row.
    ''' </summary>
    Protected Sub ViewExistingContact()

        Dim oContact As Object = GetSelectedItem()

        If Not oContact Is Nothing Then


            Dim pContactDetails As New pContactDetails()
            Dim oCustomer As New cCustomer(m_ConnectionString)
            Dim oSupplier As New cSupplier(m_ConnectionString)
            Dim oBank As New cBank(m_ConnectionString)

            If m_oForms Is Nothing Then
                m_oForms = New finWindowsManager(m_MDIParent)
            End If

            pContactDetails.WindowsManager = m_oForms
            pContactDetails.AppEngine = m_AppEngine
            pContactDetails.BusinessObject = oContact

            If m_oForms Is Nothing Then
                m_oForms = New finWindowsManager(m_MDIParent)
            End If

            ' OpenForm returns False when no form is open under that key. For a bank row the key
            ' text is blank until a double-click has opened a form for it.
            If m_oForms.OpenForm(m_CurrentGuidSelected, "", BRAROZO.SME.DuplicateFormTypes.None) = False Then

                If Not oContact Is Nothing Then
                    If (oContact.GetType Is oCustomer.GetType) Then

                        m_oForms.CreateForm(pContactDetails, "Customers", "Customer: " & oContact.Name, GenericForm.genTabs.Introduction, GenericForm.genTabs.Advanced, oContact.ContactID, BRAROZO.SME.DuplicateFormTypes.None)

                    End If

                    If (oContact.GetType Is oSupplier.GetType) Then

                        m_oForms.CreateForm(pContactDetails, "Suppliers", "Supplier: " & oContact.Name, GenericForm.genTabs.Introduction, GenericForm.genTabs.Advanced, oContact.ContactID, BRAROZO.SME.DuplicateFormTypes.None)

                    End If

                    If (oContact.GetType Is oBank.GetType) Then
                        m_oForms.CreateForm(pContactDetails, "Banks", "Bank: " & oContact.Name, GenericForm.genTabs.Introduction, GenericForm.genTabs.Advanced, oContact.ContactID, BRAROZO.SME.DuplicateFormTypes.None)
                    End If

                End If

            Else


            End If
        Else

        End If

    End Sub

    ''' <summary>
    ''' Handler for the shared bank-reconcile event, acting only when this list shows banks. The
    ''' reconciliation view receives the engine, this control's toolbar and manager and the windows
    ''' manager before CreateForm hosts it in the Banks category.
    ''' </summary>
    Protected Sub LoadBankRec()
        If Me.BusinessObject.GetType Is GetType(cBank) Then

            Dim bankReconillation As New BankReconciliation

            If m_oForms Is Nothing Then
                m_oForms = New finWindowsManager(Me.ParentForm)
            End If

            bankReconillation.setAppEngine = m_AppEngine
            bankReconillation.Dock = DockStyle.Fill
            bankReconillation.Toolbar = m_Toolbar
            bankReconillation.ToolbarManager = m_ToolbarManager
            bankReconillation.WindowsManager = m_oForms

            m_oForms.CreateForm(bankReconillation, "Banks", "Bank Reconciliation", GenericForm.genTabs.Introduction, GenericForm.genTabs.Advanced, "NO GUID", BRAROZO.SME.DuplicateFormTypes.None)
        End If
    End Sub

    ''' <summary>
    ''' Works like LoadBankRec, but for the transfer view, and creates the form under the fixed key
    ''' "Bank Transfer" instead of "NO GUID".
    ''' </summary>
    Protected Sub LoadBankTransfer()
        If Me.BusinessObject.GetType Is GetType(cBank) Then
            Dim BankTransfer As New BankTransfer
            If m_oForms Is Nothing Then
                m_oForms = New finWindowsManager(Me.ParentForm)
            End If

            BankTransfer.setAppEngine = m_AppEngine
            BankTransfer.Dock = DockStyle.Fill
            BankTransfer.WindowsManager = m_oForms
            BankTransfer.Toolbar = m_Toolbar
            BankTransfer.ToolbarManager = m_ToolbarManager
            m_oForms.CreateForm(BankTransfer, "Banks", "Bank Transfer", GenericForm.genTabs.Introduction, GenericForm.genTabs.Advanced, "Bank Transfer", BRAROZO.SME.DuplicateFormTypes.None)
        End If
    End Sub

    ''' <summary>
    ''' The report handlers share one pattern. Each acts only when this list shows the matching
    ''' contact type, configures a ReportSelectOptions with the engine, the windows manager and the
    ''' report type, and shows it directly rather than through CreateForm. Only customer lists
    ''' respond to this one.
    ''' </summary>
    Protected Sub CustLedgerReport()

        If Me.BusinessObject.GetType Is GetType(cCustomer) Then
            Dim p_SelectOptions As New ReportSelectOptions

            If m_oForms Is Nothing Then
                m_oForms = New finWindowsManager(Me.ParentForm)
            End If

            p_SelectOptions.setAppEngine = m_AppEngine
            p_SelectOptions.WindowsManager = m_oForms
            p_SelectOptions.setFormType = ReportType.Cust_Ledger
            p_SelectOptions.Dock = DockStyle.Fill
            p_SelectOptions.Show()
        End If

    End Sub

    ''' <summary>
    ''' Same pattern, for the customer statement report; supplier and bank lists ignore the event.
    ''' </summary>
    Protected Sub CustStatementReport()
        If Me.BusinessObject.GetType Is GetType(cCustomer) Then
            Dim p_SelectOptions As New ReportSelectOptions

            If m_oForms Is Nothing Then
                m_oForms = New finWindowsManager(Me.ParentForm)
            End If

            p_SelectOptions.setAppEngine = m_AppEngine
            p_SelectOptions.WindowsManager = m_oForms
            p_SelectOptions.setFormType = ReportType.Cust_Statement
            p_SelectOptions.Dock = DockStyle.Fill
            p_SelectOptions.Show()
        End If
    End Sub

    ''' <summary>
    ''' Supplier-only counterpart of the customer ledger handler, choosing the supplier ledger
    ''' report.
    ''' </summary>
    Protected Sub SupplierLedgerReport()
        If Me.BusinessObject.GetType Is GetType(cSupplier) Then
            Dim p_SelectOptions As New ReportSelectOptions

            If m_oForms Is Nothing Then
                m_oForms = New finWindowsManager(Me.ParentForm)
            End If

            p_SelectOptions.setAppEngine = m_AppEngine
            p_SelectOptions.WindowsManager = m_oForms
            p_SelectOptions.setFormType = ReportType.Supp_Ledger
            p_SelectOptions.Dock = DockStyle.Fill
            p_SelectOptions.Show()
        End If
    End Sub
    ''' <summary>
    ''' Supplier-only as well, choosing the remittance report type.
    ''' </summary>
    Protected Sub SupplierRemittanceReport()
        If Me.BusinessObject.GetType Is GetType(cSupplier) Then
            Dim p_SelectOptions As New ReportSelectOptions

            If m_oForms Is Nothing Then
                m_oForms = New finWindowsManager(Me.ParentForm)
            End If

            p_SelectOptions.setAppEngine = m_AppEngine
            p_SelectOptions.WindowsManager = m_oForms
            p_SelectOptions.setFormType = ReportType.Supp_Remiitance
            p_SelectOptions.Dock = DockStyle.Fill
            p_SelectOptions.Show()
        End If
    End Sub

    ''' <summary>
    ''' The flag chooses both the type to compare and the report: True for customers, False for
    ''' suppliers. A throwaway object built with the parameterless constructor supplies the type. As
    ''' a result, a bank list never responds, and a customer list ignores a call made with False.
    ''' </summary>
    Protected Sub ContactHistoryReport(ByVal Customer As Boolean)
        Dim contact As Object

        If Customer Then
            contact = New cCustomer
        Else
            contact = New cSupplier
        End If

        If Me.BusinessObject.GetType Is contact.GetType Then

            Dim p_SelectOptions As New ReportSelectOptions
            If m_oForms Is Nothing Then
                m_oForms = New finWindowsManager(Me.ParentForm)
            End If

            p_SelectOptions.setAppEngine = m_AppEngine
            p_SelectOptions.WindowsManager = m_oForms

            If Customer Then
                p_SelectOptions.setFormType = ReportType.Cust_History
            Else
                p_SelectOptions.setFormType = ReportType.Supp_History
            End If

            p_SelectOptions.Dock = DockStyle.Fill
            p_SelectOptions.Show()
        End If
    End Sub

    ''' <summary>
    ''' Same flag handling as ContactHistoryReport, choosing the plain contact list report.
    ''' </summary>
    Protected Sub ContactListReport(ByVal Customer As Boolean)
        Dim contact As Object

        If Customer Then
            contact = New cCustomer
        Else
            contact = New cSupplier
        End If

        If Me.BusinessObject.GetType Is contact.GetType Then

            Dim p_SelectOptions As New ReportSelectOptions
            If m_oForms Is Nothing Then
                m_oForms = New finWindowsManager(Me.ParentForm)
            End If

            p_SelectOptions.setAppEngine = m_AppEngine
            p_SelectOptions.WindowsManager = m_oForms

            If Customer Then
                p_SelectOptions.setFormType = ReportType.Cust_List
            Else
                p_SelectOptions.setFormType = ReportType.Supp_List
            End If

            p_SelectOptions.Dock = DockStyle.Fill
            p_SelectOptions.Show()
        End If
    End Sub


    ''' <summary>
    ''' Same flag handling again, choosing the detailed contact list report.
    ''' </summary>
    Protected Sub ContactListDetailedReport(ByVal Customer As Boolean)
        Dim contact As Object

        If Customer Then
            contact = New cCustomer
        Else
            contact = New cSupplier
        End If

        If Me.BusinessObject.GetType Is contact.GetType Then

            Dim p_SelectOptions As New ReportSelectOptions
            If m_oForms Is Nothing Then
                m_oForms = New finWindowsManager(Me.ParentForm)
            End If

            p_SelectOptions.setAppEngine = m_AppEngine
            p_SelectOptions.WindowsManager = m_oForms

            If Customer Then
                p_SelectOptions.setFormType = ReportType.Cust_List_Detailed
            Else
                p_SelectOptions.setFormType = ReportType.Supp_List_Detailed
            End If

            p_SelectOptions.Dock = DockStyle.Fill
            p_SelectOptions.Show()
        End If
    End Sub


    ''' <summary>
    ''' Customer lists get the sales turnover report and supplier lists the purchase turnover
    ''' report, again chosen by the flag.
    ''' </summary>
    Protected Sub ContactTurnoverReport(ByVal Customer As Boolean)
        Dim contact As Object

        If Customer Then
            contact = New cCustomer
        Else
            contact = New cSupplier
        End If

        If Me.BusinessObject.GetType Is contact.GetType Then

            Dim p_SelectOptions As New ReportSelectOptions
            If m_oForms Is Nothing Then
                m_oForms = New finWindowsManager(Me.ParentForm)
            End If

            p_SelectOptions.setAppEngine = m_AppEngine
            p_SelectOptions.WindowsManager = m_oForms

            If Customer Then
                p_SelectOptions.setFormType = ReportType.Sales_Turnover
            Else
                p_SelectOptions.setFormType = ReportType.Purchase_Turnover
            End If

            p_SelectOptions.Dock = DockStyle.Fill
            p_SelectOptions.Show()
        End If
    End Sub

    ''' <summary>
    ''' Aged debtors for customers, aged creditors for suppliers. After the same type test as the
    ''' other report handlers, acceptContact repeats the comparison against connection-string
    ''' instances of each type, and the report opens only when both tests agree.
    ''' </summary>
    Protected Sub AgedDebtorsCreditorsReport(ByVal Customer As Boolean)
        Dim contact As Object
        Dim acceptContact As Boolean

        If Customer Then
            contact = New cCustomer
        Else
            contact = New cSupplier
        End If

        If Me.BusinessObject.GetType Is contact.GetType Then

            Dim oCustomer As New cCustomer(m_ConnectionString)
            Dim oSupplier As New cSupplier(m_ConnectionString)

            If Customer Then
                If Me.m_BObject.GetType Is oCustomer.GetType Then
                    acceptContact = True
                Else
                    acceptContact = False
                End If
            Else
                If m_BObject.GetType Is oSupplier.GetType Then
                    acceptContact = True
                Else
                    acceptContact = False
                End If
            End If


            If acceptContact Then
                Dim p_SelectOptions As New ReportSelectOptions
                If m_oForms Is Nothing Then
                    m_oForms = New finWindowsManager(Me.ParentForm)
                End If

                p_SelectOptions.setAppEngine = Me.m_AppEngine
                p_SelectOptions.WindowsManager = Me.m_oForms

                If Customer Then
                    p_SelectOptions.setFormType = ReportType.Aged_Debtors
                Else
                    p_SelectOptions.setFormType = ReportType.Aged_Creditors
                End If

                p_SelectOptions.Dock = DockStyle.Fill
                p_SelectOptions.Show()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the contact categories view for customers or suppliers, as the flag says, in the
    ''' Customers or Suppliers category under the fixed key "Contact Categories". It does not check
    ''' this list's business object.
    ''' </summary>
    Protected Sub ViewCategories(ByVal Customer As Boolean)

        Dim contactCat As New ContactCategories

        If m_oForms Is Nothing Then
            m_oForms = New finWindowsManager(Me.ParentForm)
        End If

        contactCat.WindowsManager = m_oForms
        contactCat.setAppEngine = m_AppEngine
        contactCat.Toolbar = Me.m_Toolbar
        contactCat.ToolbarManager = Me.m_ToolbarManager
        contactCat.ReportUse = False

        contactCat.Dock = DockStyle.Fill

        If Customer Then
            contactCat.setContactType = ContactCategories.ContactType.Customer
            m_oForms.CreateForm(contactCat, "Customers", "Contact Categories", GenericForm.genTabs.Introduction, GenericForm.genTabs.Advanced, "Contact Categories", BRAROZO.SME.DuplicateFormTypes.None)
        Else
            contactCat.setContactType = ContactCategories.ContactType.Supplier
            m_oForms.CreateForm(contactCat, "Suppliers", "Contact Categories", GenericForm.genTabs.Introduction, GenericForm.genTabs.Advanced, "Contact Categories", BRAROZO.SME.DuplicateFormTypes.None)
        End If

    End Sub

    ''' <summary>
    ''' Detaches the shared-event handlers on disposal. Otherwise the shared events would keep
    ''' holding delegates to the disposed control and would keep calling it.
    ''' </summary>
    Private Sub ContactsListView_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed

        RemoveHandlers()

    End Sub

    ''' <summary>
    ''' Must list exactly the same event and method pairs as AddHandlers. Any pair left out here
    ''' stays attached after disposal.
    ''' </summary>
    Private Function RemoveHandlers()

        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnViewContactEvent, AddressOf ViewExistingContact
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnAfterSaveContactEvent, AddressOf SaveContact
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSelectionChangedEvent, AddressOf SelectionChanged
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnCreateContactEvent, AddressOf CreateNewContactLocal
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnDeleteContactEvent, AddressOf DeleteExistingContact
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnBankReconcileEvent, AddressOf LoadBankRec
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnBankTransferEvent, AddressOf LoadBankTransfer
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormClosedEvent, AddressOf FormClosed
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnCompanySelectionChangedEvent, AddressOf RefreshMyself
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnRefreshContactsListView, AddressOf RefreshMyself

        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportCustLedgerEvent, AddressOf CustLedgerReport
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportCustStatementEvent, AddressOf CustStatementReport
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportSupplierLedgerEvent, AddressOf SupplierLedgerReport
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportSupplierRemittanceEvent, AddressOf SupplierRemittanceReport
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportContactHistoryEvent, AddressOf ContactHistoryReport
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportContactListEvent, AddressOf ContactListReport
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportContactListDetailedEvent, AddressOf ContactListDetailedReport
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportContactTurnover, AddressOf ContactTurnoverReport
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportAgedDebtorsCreditorsEvent, AddressOf AgedDebtorsCreditorsReport
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnContactCategoriesEvent, AddressOf ViewCategories
    End Function

    ''' <summary>
    ''' Subscribes to the shared events on the Events type and is called once from each constructor.
    ''' Both company-selection changes and explicit list refresh requests go to RefreshMyself.
    ''' </summary>
    Private Function AddHandlers()

        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnViewContactEvent, AddressOf ViewExistingContact
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnAfterSaveContactEvent, AddressOf SaveContact
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnSelectionChangedEvent, AddressOf SelectionChanged
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnCreateContactEvent, AddressOf CreateNewContactLocal
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnDeleteContactEvent, AddressOf DeleteExistingContact
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnBankReconcileEvent, AddressOf LoadBankRec
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnBankTransferEvent, AddressOf LoadBankTransfer
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormClosedEvent, AddressOf FormClosed
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnCompanySelectionChangedEvent, AddressOf RefreshMyself
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnRefreshContactsListView, AddressOf RefreshMyself

        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportCustLedgerEvent, AddressOf CustLedgerReport
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportCustStatementEvent, AddressOf CustStatementReport
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportSupplierLedgerEvent, AddressOf SupplierLedgerReport
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportSupplierRemittanceEvent, AddressOf SupplierRemittanceReport
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportContactHistoryEvent, AddressOf ContactHistoryReport
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportContactListEvent, AddressOf ContactListReport
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportContactListDetailedEvent, AddressOf ContactListDetailedReport
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportContactTurnover, AddressOf ContactTurnoverReport
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportAgedDebtorsCreditorsEvent, AddressOf AgedDebtorsCreditorsReport
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnContactCategoriesEvent, AddressOf ViewCategories

    End Function


    ''' <summary>
    ''' Handler for the shared form-closed event. It finds the first row whose hidden column holds
    ''' the closed form's GUID and clears that text, so a later double-click on the row creates a
    ''' new form instead of trying to open the closed one. The search stops at the first match.
    ''' </summary>
    Protected Sub FormClosed(ByVal pForm As Form)
        Dim found As Boolean
        Dim genForm As GenericForm

        ' The closed form is converted to GenericForm so that its GUID can be read.
        genForm = pForm
        Dim ctr As Integer
        Dim nCurrentGuid As String
        Dim lvItem As ListViewItem

        If Not genForm Is Nothing Then
            nCurrentGuid = genForm.GUID
        End If


        If Not lvCustList Is Nothing Then

            While Not found And ctr < lvCustList.Items.Count

                lvItem = lvCustList.Items.Item(ctr)

                If lvItem.SubItems(iGuidCol).Text() = nCurrentGuid Then
                    lvItem.SubItems(iGuidCol).Text = ""

                    found = True
                End If

                ctr = ctr + 1

            End While

        End If


    End Sub

    ''' <summary>
    ''' A left click arms the click timer held by m_Funcs; a click that follows a right press does
    ''' not. The flag is reset either way, so the next click starts clean.
    ''' </summary>
    Private Sub lvCustList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvCustList.Click
        If m_RightClick = False Then
            If Not m_Funcs Is Nothing Then
                m_Funcs.ConfigureTimer(Me)
            End If
        End If
        m_RightClick = False

    End Sub

    ''' <summary>
    ''' Decides whether the selected contact needs a new form rather than reusing the active one. It
    ''' returns True for a non-numeric ID. For a numeric ID it returns True only when the manager is
    ''' not filtering by category and the ID is found in a master list whose group differs from the
    ''' current category. Example: ID 12 found only among customers while the customer group is
    ''' current gives False; with the supplier group current it gives True. With no windows manager,
    ''' a numeric ID gives False.
    ''' </summary>
    Private Function OpenNewForm(ByVal cID As String) As Boolean
        Dim Customer As cCustomer
        Dim Supplier As cSupplier
        Dim Bank As cBank
        Customer = New cCustomer(m_ConnectionString)
        Supplier = New cSupplier(m_ConnectionString)
        Bank = New cBank(m_ConnectionString)
        Dim oGroups As New BRAROZO.SME.ExplorerGroups

        Dim KnownCust As Boolean
        Dim KnownSupp As Boolean
        Dim KnownBank As Boolean
        If IsNumeric(cID) Then
            Customer = m_AppEngine.CustomerMasterList.Items(cID)
            If (Not Customer Is Nothing) Then
                KnownCust = True
            End If
            Supplier = m_AppEngine.SupplierMasterList.Items(cID)
            If Not Supplier Is Nothing Then
                KnownSupp = True
            End If
            Bank = m_AppEngine.BankMasterList.Items(cID)
            If Not Bank Is Nothing Then
                KnownBank = True
            End If

            If Not m_oForms Is Nothing Then

                If Not m_oForms.FilterByCategory Then
                    If KnownCust Then
                        If finWindowsManager.m_CurrentCategory <> oGroups.Customers Then
                            OpenNewForm = True
                        End If
                    End If
                    If KnownSupp Then
                        If finWindowsManager.m_CurrentCategory <> oGroups.Suppliers Then
                            OpenNewForm = True
                        End If
                    End If
                    If KnownBank Then
                        If finWindowsManager.m_CurrentCategory <> oGroups.Banks Then
                            OpenNewForm = True
                        End If
                    End If
                End If
            End If
        Else
            OpenNewForm = True
        End If

        Return OpenNewForm


    End Function


    ''' <summary>
    ''' Runs after a single click. If a form is already keyed by the selected contact's ID, that
    ''' form is activated. Otherwise, if the active form is a contact edit form whose Tag equals the
    ''' current category and OpenNewForm returns False, that form is renamed for the new contact and
    ''' a selection-changed notification is fired. If the active form is not a contact edit form, an
    ''' open customer edit form is reused in the same way. Every other path falls back to
    ''' PerformDoubleClick.
    ''' </summary>
    Public Sub PerformSingleClick()
        Dim oContact As Object
        Dim nContactID As Int32

        Dim oGenericForm As GenericForm
        Dim sContactId As String

        oContact = GetSelectedItem()
        If Not (oContact Is Nothing) Then
            ' The ID is converted to an integer for the form lookup; with nothing selected it
            ' stays zero.
            nContactID = oContact.ContactID
        End If

        oGenericForm = Me.m_oForms.GetFormByGuid(nContactID, BRAROZO.SME.DuplicateFormTypes.None)
        If Not oGenericForm Is Nothing Then
            'Form already open, just make it active
            oGenericForm.Activate()

        Else
            'Open new form
            'Check if the form that is currently active is open for the selected contact

            Dim pContact As Object
            Dim paddNewForm As Boolean
            Dim pGenericForm As GenericForm
            'First check to see if the active form matches the contact selected in the list view
            'If thhis is the case then we just change the focus to that form.
            'If not then proceed to check if the contact selected in the list view is a new contact,
            'that is, not in any open form.
            pContact = GetSelectedItem()


            'Get the active form
            If Not Me.m_oForms.ActiveGenericForm Is Nothing Then
                pGenericForm = New GenericForm
                pGenericForm = Me.m_oForms.ActiveGenericForm

                sContactId = pGenericForm.GUID
                ' sContactId ends up holding the selected contact's ID, which is the value
                ' OpenNewForm checks.
                sContactId = pContact.ContactID

                If Not OpenNewForm(sContactId) Then
                    If IsContactEditForm(Me.m_oForms.ActiveGenericForm) Then
                        ' The active form is reused only when its Tag matches the manager's
                        ' current category; otherwise a new form is opened.
                        If finWindowsManager.m_CurrentCategory = Me.m_oForms.ActiveGenericForm.Tag Then
                            paddNewForm = True
                        End If
                        If paddNewForm Then
                            ChangeFormName(Me.m_oForms.ActiveGenericForm, pContact)
                            m_Events.FireContactSelectionChanged(pContact)
                        Else
                            PerformDoubleClick()
                        End If
                    Else

                        Dim oPopupEdit As GenericForm

                        ' Looks for any open customer edit form to reuse before opening a new one.
                        oPopupEdit = EditScreenIsOpen()
                        If oPopupEdit Is Nothing Then
                            PerformDoubleClick()
                        Else
                            oPopupEdit.Activate()
                            ChangeFormName(oPopupEdit, pContact)
                            m_Events.FireContactSelectionChanged(pContact)
                        End If
                    End If
                Else
                    PerformDoubleClick()
                End If
            Else
                PerformDoubleClick()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Stops the single-click timer, then opens or creates the detail form for the selected row. If
    ''' the row's hidden-column text names an open form, OpenForm brings it forward. Otherwise a
    ''' form keyed by the contact's ContactID is created in the category for its type, and the GUID
    ''' that CreateForm returns is written into the hidden column, where GetSelectedItem and
    ''' FormClosed later find it.
    ''' </summary>
    Public Function PerformDoubleClick()

        If Not m_Funcs Is Nothing Then
            m_Funcs.StopTimer()
        End If


        Dim lvItem As ListViewItem
        Dim lvData As Object
        Dim ctr As Integer
        Dim lvSubItem As ListViewItem.ListViewSubItem

        Dim oBank As cBank
        Dim oCustomer As cCustomer
        Dim pContactDetails As pContactDetails
        Dim oSupplier As cSupplier

        Dim lvCaption As String
        Dim oListViewItem As New ListViewItem

        ' This placeholder stands in when nothing is selected. It has fewer sub-items than the
        ' hidden-column index, so the count check further down skips opening anything.
        lvItem = New ListViewItem

        For ctr = 0 To lvCustList.SelectedItems.Count - 1
            lvItem = lvCustList.SelectedItems(ctr)

            If Not lvItem.Text = "" Then
                lvCaption = lvItem.Text()
                lvData = lvItem.Tag()

                lvData.Refresh()

            End If
        Next

        pContactDetails = New pContactDetails()

        oCustomer = New cCustomer(m_ConnectionString)
        oSupplier = New cSupplier(m_ConnectionString)
        oBank = New cBank(m_ConnectionString)

        If m_oForms Is Nothing Then
            m_oForms = New finWindowsManager(m_MDIParent)
        End If

        pContactDetails.WindowsManager = m_oForms
        pContactDetails.AppEngine = m_AppEngine
        pContactDetails.BusinessObject = lvData

        Dim sGuid As String

        If lvItem.SubItems.Count > iGuidCol Then
            lvSubItem = lvItem.SubItems(iGuidCol)
            If m_oForms.OpenForm(lvSubItem.Text, "", BRAROZO.SME.DuplicateFormTypes.None) = False Then

                If Not lvData Is Nothing Then
                    If (lvData.GetType Is oCustomer.GetType) Then

                        sGuid = m_oForms.CreateForm(pContactDetails, "Customers", "Customer: " & lvData.Name, GenericForm.genTabs.Introduction, GenericForm.genTabs.Advanced, lvData.ContactID, BRAROZO.SME.DuplicateFormTypes.None)

                    End If

                    If (lvData.GetType Is oSupplier.GetType) Then

                        sGuid = m_oForms.CreateForm(pContactDetails, "Suppliers", "Supplier: " & lvData.Name, GenericForm.genTabs.Introduction, GenericForm.genTabs.Advanced, lvData.ContactID, BRAROZO.SME.DuplicateFormTypes.None)

                    End If

                    If (lvData.GetType Is oBank.GetType) Then

                        sGuid = m_oForms.CreateForm(pContactDetails, "Banks", "Bank: " & lvData.Name, GenericForm.genTabs.Introduction, GenericForm.genTabs.Advanced, lvData.ContactID, BRAROZO.SME.DuplicateFormTypes.None)

                    End If

                    ' Storing the GUID links the row to its form, so the next double-click reopens
                    ' that form through OpenForm instead of creating another one.
                    lvSubItem.Text = sGuid
                End If
            End If
        End If


    End Function

    Public Sub EventHandler(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Returns True only when the form hosts a pContactDetails control. Nothing, or any other
    ''' hosted control, gives the default False.
    ''' </summary>
    Private Function IsContactEditForm(ByVal aForm As GenericForm) As Boolean

        If Not aForm Is Nothing Then
            If aForm.UserControl.GetType Is GetType(pContactDetails) Then
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' Handler for company-change and refresh-list events. Given Nothing, it reloads the list for
    ''' the current type. Given a customer, supplier or bank, it adopts that object as the business
    ''' object and reloads, but only when this list already shows that type, so lists of other types
    ''' ignore it.
    ''' </summary>
    Public Sub RefreshMyself(ByVal pObject As Object)


        If pObject Is Nothing Then
            If Not m_BObject Is Nothing Then
                RefreshList()

                'clear business object after delete
                If m_BObject.GetType Is GetType(cBank) Then

                    If Me.BusinessObject.GetType Is GetType(cBank) Then
                        RefreshList()

                    End If

                ElseIf m_BObject.GetType Is GetType(cCustomer) Then
                    If Me.BusinessObject.GetType Is GetType(cCustomer) Then
                        RefreshList()

                    End If

                ElseIf m_BObject.GetType Is GetType(cSupplier) Then
                    If Me.BusinessObject.GetType Is GetType(cSupplier) Then
                        RefreshList()
                    End If


                End If
            End If
        Else

            If pObject.GetType Is GetType(cBank) Then
                If Me.BusinessObject.GetType Is GetType(cBank) Then
                    m_BObject = pObject
                    RefreshList()
                End If
            ElseIf pObject.GetType Is GetType(cCustomer) Then
                If Me.BusinessObject.GetType Is GetType(cCustomer) Then
                    'clear business object after delete
                    'refresh listview
                    m_BObject = pObject
                    RefreshList()


                End If
            ElseIf pObject.GetType Is GetType(cSupplier) Then
                If Me.BusinessObject.GetType Is GetType(cSupplier) Then
                    m_BObject = pObject
                    RefreshList()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the first form in the Customers category that is tagged Customers and hosts a
    ''' contact detail control. It returns Nothing when there is no such form or no windows manager.
    ''' Supplier and bank forms are never returned.
    ''' </summary>
    Private Function EditScreenIsOpen() As GenericForm
        Dim pFormColl As ArrayList
        Dim pform As GenericForm

        If Not m_oForms Is Nothing Then
            pFormColl = Me.m_oForms.GetFormsInCategory("Customers")
            For Each pform In pFormColl
                If pform.Tag = "Customers" And IsContactEditForm(pform) Then
                    Return pform

                End If

            Next
        Else

        End If

    End Function

    ''' <summary>
    ''' Retargets an open detail form to another contact. The name prefix follows the form's Tag,
    ''' the manager re-keys the form under the contact's ContactID so later lookups by ID find it,
    ''' and the form is redrawn. A Tag outside the three categories leaves the name unchanged, but
    ''' the form is still re-keyed.
    ''' </summary>
    Private Function ChangeFormName(ByVal aform As GenericForm, ByVal bobj As Object)

        If Not aform Is Nothing Then
            Select Case aform.Tag


                Case "Customers" : aform.Name = "Customer: " & bobj.Name
                Case "Suppliers" : aform.Name = "Supplier: " & bobj.Name
                Case "Banks" : aform.Name = "Bank: " & bobj.Name

            End Select


            If Not m_oForms Is Nothing Then
                Me.m_oForms.ChangeCompanyGuid(aform, bobj.ContactID)
            End If
            aform.Refresh()
        End If

    End Function

    'Events to Sort The Listview Data

    Private Sub lvCustList_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvCustList.ColumnClick
        ' Clicking a header sorts by that column, and clicking a column of the same kind again
        ' reverses the direction.
        SortList(e.Column)
    End Sub

    ''' <summary>
    ''' Builds a comparer for the column and sets its direction from the two flags: column 0 uses
    ''' sortCodeAscending and every other column shares sortDescAscending. Example after Load: code
    ''' is ascending. Clicking code again gives descending. Clicking name then gives ascending
    ''' because sortDescAscending was False. Clicking code afterwards gives ascending again, since
    ''' the name branch cleared sortCodeAscending.
    ''' </summary>
    Private Sub SortList(ByVal Column As Integer)

        'Reset the Listview if a contat is selected
        If lvCustList.SelectedItems.Count > 0 Then
            ' When a row is selected, the selection is dropped and the rows are reloaded from the
            ' engine before the new comparer is applied.
            lvCustList.SelectedItems.Clear()
            RefreshList()
        End If

        'Instantiate custom ListViewItemComparer object with current column as
        'parameter and assign to ListViewItemSorter
        Dim Comparison As New BRAROZO.SME.Functions.ListViewItemComparer(Column)
        'Determine if clicked column is already the column that is being sorted
        If Column = 0 Then
            If sortCodeAscending = True Then
                Comparison.sortAscending = False
                sortCodeAscending = False
                sortDescAscending = False
            Else
                Comparison.sortAscending = True
                sortCodeAscending = True
                sortDescAscending = False
            End If
        Else
            If sortDescAscending = True Then
                Comparison.sortAscending = False
                sortDescAscending = False
                sortCodeAscending = False
            Else
                Comparison.sortAscending = True
                sortDescAscending = True
                sortCodeAscending = False
            End If
        End If

        lvCustList.ListViewItemSorter = Comparison
        lvCustList.Sort()
    End Sub

End Class
