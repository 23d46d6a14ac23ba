' Shows the companies held by a licence as rows in a list view, and lets the user open, reload,
' rename, delete or create a company and open VAT report dialogs. The constructor subscribes the
' control's public command subs to shared events on the Events class, and the Disposed handler
' unsubscribes them, so commands raised elsewhere in the application reach this control. Rows come
' from the app engine's licence when an engine is set, and otherwise from the License property.
' Each row's Tag holds its Company object, which later actions read back through GetSelectedItem.
' m_AppEngine is shared state: the load methods and VerifyPassword replace or clear it, and the
' AppEngine property exposes whatever it holds at that moment.
Imports System.Windows.Forms
Imports System.IO
Imports BRAROZO.Core.DataAccess

Public Class CompanyListView

    ''' <summary>
    ''' The parent is taken untyped and converted to Form when assigned to m_MDIParent. It later
    ''' owns the password dialog and the windows manager that NewCompany creates.
    ''' </summary>
    Public Sub New(ByVal pMDIParent)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        m_MDIParent = pMDIParent
        ' The events are shared, so each instance adds its own delegates. Every live instance
        ' receives every command until its Disposed handler removes them.
        AddHandlers()
        ' The field is Shared, so this counts constructions across all instances of the control.
        m_InstancesOfMe = m_InstancesOfMe + 1
        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Raises the company selection, toolbar and rename events that other windows listen to.
    ''' </summary>
    Private WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events
    ''' <summary>
    ''' Set only in the Load handler from the engine's ConnectionBroker. The right-click menu uses
    ''' it to tell which company is the current one.
    ''' </summary>
    Private m_ConnectionString As String
    Private m_BObject As Object
    Private m_AppEngine As BRAROZO.SME.Financials.BusinessLogic.appEngine
    Private m_License As BRAROZO.SME.Licensing.License
    Private m_MDIParent As Form
    Private Shared m_InstancesOfMe As Integer
    ''' <summary>
    ''' Created on first use by NewCompany or the VAT report methods if it was not supplied through
    ''' WindowsManager.
    ''' </summary>
    Private m_oForms As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager


    ''' <summary>
    ''' The manager, toolbar and popup menu are cleared and rebuilt on every right-click in
    ''' lvCompanyList_MouseDown.
    ''' </summary>
    Private WithEvents uToolbarManager As New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Private WithEvents uToolbar As New Infragistics.Win.UltraWinToolbars.UltraToolbar("uToolbar")
    Private WithEvents uContextMenu As New Infragistics.Win.UltraWinToolbars.PopupMenuTool("uContextMenu")

#Region " Private Methods "
    Private Sub ucCompanyList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ResizeListView()
    End Sub

    ''' <summary>
    ''' Rows are taken from the engine's licence when an engine exists. The License property is used
    ''' only when there is no engine.
    ''' </summary>
    Private Sub ucCompanyList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ResizeListView()
        If Not (m_AppEngine Is Nothing) Then
            Dim oCompany As New BRAROZO.SME.Licensing.Company()
            ' Captured only here. A company loaded later through this control does not update it,
            ' so the right-click menu compares against the connection current at Load.
            m_ConnectionString = m_AppEngine.ConnectionBroker
            'Repopulate company list in case it was changed by the previous window
            If Not m_AppEngine.Licence.Companies Is Nothing Then
                RefreshList(m_AppEngine.Licence.Companies)
            End If
        ElseIf Not (m_License Is Nothing) Then
            m_BObject = m_License.Companies
            If Not (m_BObject Is Nothing) Then
                RefreshList(m_License.Companies)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the list view filling the control; the Resize and Load handlers both call this.
    ''' </summary>
    Private Sub ResizeListView()
        lvCompanyList.Width = Me.Width
        lvCompanyList.Height = Me.Height
    End Sub

    ''' <summary>
    ''' Rebuilds every row from Companies. The first two columns split the control width 30/70, and
    ''' the third column is hidden with width zero.
    ''' </summary>
    Public Function RefreshList(ByVal Companies As BRAROZO.SME.Licensing.Companies)
        If lvCompanyList.Items.Count > 0 Then
            ' The sorter is removed so the new rows stay in collection order until a header click
            ' sets a sorter again.
            lvCompanyList.ListViewItemSorter = Nothing
            lvCompanyList.Items.Clear()
        End If

        Dim dVal As Double
        Dim Width As Integer = Me.Width


        ' Example: a control 400 wide gives widths 120 and 280.
        lvCompanyList.Columns(0).Width = CInt((Width * 30) / 100)
        lvCompanyList.Columns(1).Width = CInt((Width * 70) / 100)
        lvCompanyList.Columns(2).Width = 0

        Dim iCount As Integer
        Dim lCounter As Long
        Dim oSpInfo As BRAROZO.SME.Licensing.Company
        Dim oResult As Object
        ' Each Company becomes one row: the name as text, the data file name as the first subitem,
        ' an empty hidden subitem, and the Company itself in Tag.
        For Each oSpInfo In Companies
            Dim lvItem As New ListViewItem()

            lvItem = lvCompanyList.Items.Add(oSpInfo.CompanyName)
            If Not (m_AppEngine Is Nothing) Then
                ' The company whose stamp equals the engine's CompanyGuid is shown in bold as the
                ' loaded one.
                If oSpInfo.CompanyStamp = m_AppEngine.CompanyGuid Then
                    lvItem.Font = New Font(lvItem.Font, FontStyle.Bold)
                End If
            End If
            ' Grey rows mark companies that LoadNewCompany refuses to open.
            If oSpInfo.PreventAccess = True Then
                lvItem.ForeColor = SystemColors.GrayText
            End If
            Dim item2 As New ListViewItem.ListViewSubItem()

            ' Shows only the text after the last backslash or slash. Example: "C:\Data\Shop.ACC" shows
            ' "Shop.ACC". A path with neither is shown whole, because LastIndexOfAny returns -1.
            item2.Text = oSpInfo.DataPath.Substring(oSpInfo.DataPath.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
            lvItem.SubItems.Add(item2)
            item2 = New ListViewItem.ListViewSubItem

            item2.Text = ""
            lvItem.SubItems.Add(item2)
            ' GetSelectedItem, the selection handler and the right-click menu all read the Company
            ' back from this Tag.
            lvItem.Tag = oSpInfo

            iCount = iCount + 1
            lCounter = lCounter + 1
            dVal = lCounter Mod 2
            If dVal = 0 Then

            End If
        Next
        ' Resizes the list view to the control again after the column widths are set.
        lvCompanyList.Size = Me.Size

        Return oResult

    End Function

    ''' <summary>
    ''' Loads the company in the selected row. The current connection's nominal password flag is
    ''' saved as False, the file is checked, upgraded, access is granted, the engine loads it, the
    ''' selection event fires and the path is stored as the last selection. A PreventAccess company
    ''' goes to the else branch instead.
    ''' </summary>
    Private Sub LoadNewCompany()
        Dim NewCompany As BRAROZO.SME.Licensing.Company = CType(GetSelectedItem, BRAROZO.SME.Licensing.Company)
        Dim NewConnectionString, CurrentConnection As String

        If Not NewCompany.PreventAccess Then
            If Not (m_AppEngine Is Nothing) Then
                CurrentConnection = m_AppEngine.ConnectionBroker
                ' The flag is saved against the outgoing connection before any switch is
                ' attempted.
                m_AppEngine.SaveNominalPasswordFlag(CurrentConnection, False)
            End If

            If System.IO.File.Exists(NewCompany.DataPath) Then
                ' The connection string is built only after File.Exists confirms the path; a
                ' missing file stops here with a message.
                NewConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & NewCompany.DataPath & ""
            Else
                MsgBox("This database does not exist or is invalid. Please verify that the file has not been moved or deleted and is a valid database.", MsgBoxStyle.Critical, "File Error")
                Exit Sub
            End If

            ' When the selected file is already the engine's connection, nothing is loaded, so
            ' double-clicking the open company does nothing.
            If NewConnectionString <> CurrentConnection Then
                ' An existing engine keeps its old connection here. The switch happens later in
                ' LoadCompany.
                If m_AppEngine Is Nothing Then
                    m_AppEngine = New BRAROZO.SME.Financials.BusinessLogic.appEngine(NewConnectionString, False)
                End If
                Dim bUpgradeSuccess As Boolean = False
                Try
                    ' Constructing UpgradeDatafile runs the upgrade check. Only UpgradeException
                    ' is caught here; other exceptions leave this method.
                    Dim myUpgrader As UpgradeDatafile = New UpgradeDatafile(NewConnectionString)
                    bUpgradeSuccess = True
                Catch UpgradeExcept As BRAROZO.SME.Financials.CustomExceptions.UpgradeException
                    ' In this overload a failed upgrade drops the engine altogether.
                    m_AppEngine = Nothing
                    MsgBox(UpgradeExcept.UserFriendlyErrorMessage, MsgBoxStyle.Exclamation, "Upgrade Error")
                    bUpgradeSuccess = False
                End Try

                If bUpgradeSuccess Then
                    Dim CommonContactFunctions As CommonContactFuncs = New CommonContactFuncs(m_AppEngine, Me.ParentForm)
                    ' The engine is given the new company's stamp before the access check, so it
                    ' already carries that stamp during GrantApplicationAccess and LoadCompany.
                    Dim StoredCompanyStamp As String = AppEngine.CompanyGuid
                    AppEngine.CompanyGuid = NewCompany.CompanyStamp
                    ' The load order matters: the engine loads the file before the selection event
                    ' fires, so listeners see the new company, and the path is written to the user
                    ' config only on success.
                    If CommonContactFunctions.GrantApplicationAccess(m_AppEngine, Me.ParentForm, NewConnectionString) Then
                        m_AppEngine.LoadCompany(NewConnectionString)
                        Dim NewCompanyObject As cCompany = New cCompany(NewConnectionString)
                        m_Events.FireCompanySelection(NewConnectionString)
                        Dim clsReaderWriter As New Functions.ConfigReaderWriter
                        ' The data path is stored under LastCompanySelected/LastSelection in the
                        ' user config file.
                        clsReaderWriter.WriteXMLData("LastCompanySelected", "LastSelection", BRAROZO.SME.Functions.ConfigReaderWriter.ConfigFileType.USER, NewCompany.DataPath)
                        CommonContactFunctions.Dispose()
                        CommonContactFunctions = Nothing
                    Else
                        ' When access is denied and another company was open, listeners are
                        ' pointed back at that company; with nothing open before, the engine is
                        ' dropped.
                        If Not CurrentConnection = "" AndAlso Not NewConnectionString = CurrentConnection Then
                            m_Events.FireCompanySelection(CurrentConnection)
                        Else
                            m_AppEngine = Nothing
                        End If
                    End If

                End If
            End If
        Else
            ' AccessDenied is the only case with a message. A company with PreventAccess but not
            ' AccessDenied is ignored silently.
            If NewCompany.AccessDenied Then
                MessageBox.Show("You do not have the necessary permissions to open this file. Please contact your system administrator.", "Open Company", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Non-forced load, so a company already open on the same file is left alone.
    ''' </summary>
    Private Sub LoadNewCompany(ByVal oCompany As BRAROZO.SME.Licensing.Company)
        LoadNewCompany(oCompany.DataPath, oCompany.CompanyStamp, False)
    End Sub

    ''' <summary>
    ''' Loads the file at theCompanyDataPath under theCompanyGuid. When forceLoad is True, the same
    ''' connection is loaded again. Unlike the parameterless overload, an existing engine is
    ''' repointed through ConnectionBroker and kept even if the upgrade fails.
    ''' </summary>
    Private Sub LoadNewCompany(ByVal theCompanyDataPath As String, ByVal theCompanyGuid As String, ByVal forceLoad As Boolean)
        Dim NewConnectionString, sCurrentConnection As String

        If Not m_AppEngine Is Nothing Then
            sCurrentConnection = m_AppEngine.ConnectionBroker
        End If

        If System.IO.File.Exists(theCompanyDataPath) Then
            NewConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & theCompanyDataPath & ""
        Else
            MsgBox("This database does not exist or is invalid. Please verify that the file has not been moved or deleted and is a valid database.", MsgBoxStyle.Critical, "File Error")
            Exit Sub
        End If

        If forceLoad OrElse NewConnectionString <> sCurrentConnection Then
            ' After this assignment the two strings are equal, so a denied access below always
            ' takes the else branch: the engine is cleared and an empty selection is fired.
            sCurrentConnection = NewConnectionString
            If m_AppEngine Is Nothing Then
                m_AppEngine = New BRAROZO.SME.Financials.BusinessLogic.appEngine(NewConnectionString, True)
            Else
                ' The engine is repointed before the upgrade, so after a failed upgrade it still
                ' refers to the new file.
                m_AppEngine.ConnectionBroker = NewConnectionString
            End If

            Dim bUpgradeSuccess As Boolean = False
            Try
                Dim myUpgrader As UpgradeDatafile = New UpgradeDatafile(NewConnectionString)
                bUpgradeSuccess = True
            Catch UpgradeExcept As BRAROZO.SME.Financials.CustomExceptions.UpgradeException
                ' The engine is not cleared here, and nothing further is loaded.
                MsgBox(UpgradeExcept.UserFriendlyErrorMessage, MsgBoxStyle.Exclamation, "Upgrade Error")
                bUpgradeSuccess = False
            End Try

            If bUpgradeSuccess Then
                Dim CommonContactFunctions As CommonContactFuncs = New CommonContactFuncs(m_AppEngine, Me.ParentForm)
                Dim StoredCompanyStamp As String = AppEngine.CompanyGuid
                AppEngine.CompanyGuid = theCompanyGuid
                If CommonContactFunctions.GrantApplicationAccess(m_AppEngine, Me.ParentForm, NewConnectionString) Then
                    m_AppEngine.LoadCompany(NewConnectionString)
                    Dim NewCompanyObject As cCompany = New cCompany(NewConnectionString)
                    m_Events.FireCompanySelection(NewConnectionString)
                    Dim clsReaderWriter As New Functions.ConfigReaderWriter
                    clsReaderWriter.WriteXMLData("LastCompanySelected", "LastSelection", BRAROZO.SME.Functions.ConfigReaderWriter.ConfigFileType.USER, theCompanyDataPath)
                    CommonContactFunctions.Dispose()
                    CommonContactFunctions = Nothing
                Else
                    If Not sCurrentConnection = "" AndAlso Not NewConnectionString = sCurrentConnection Then
                        m_Events.FireCompanySelection(sCurrentConnection)
                    Else
                        m_AppEngine = Nothing
                        ' An empty connection string tells listeners that no company is loaded.
                        m_Events.FireCompanySelection("")
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the popup as it was last built; lvCompanyList_MouseDown is what fills it.
    ''' </summary>
    Private Function CreateContextMenu()
        uContextMenu.ShowPopup()
    End Function
#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Double-click loads the selected row through the parameterless LoadNewCompany.
    ''' </summary>
    Private Sub lvCompanyList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvCompanyList.DoubleClick
        LoadNewCompany()
    End Sub

    ''' <summary>
    ''' Uses only the first selected item. When the selection is cleared, the enumerator is empty
    ''' and no events fire. Companies marked NotFound also produce no events.
    ''' </summary>
    Private Sub lvCompanyList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvCompanyList.SelectedIndexChanged
        Dim oCompany As New BRAROZO.SME.Licensing.Company
        Dim ItemEnum As IEnumerator = lvCompanyList.SelectedItems.GetEnumerator
        If ItemEnum.MoveNext Then
            Dim oListViewItem As ListViewItem = DirectCast(ItemEnum.Current, ListViewItem)
            oCompany = DirectCast(oListViewItem.Tag, BRAROZO.SME.Licensing.Company)
            'Disable non-logged in company functions
            If oCompany.NotFound = False Then
                If Not (AppEngine Is Nothing) Then
                    ' The current company is matched by name here, whereas RefreshList and
                    ' DeleteCompany match by stamp. A match sends an empty tool key, and any other
                    ' company sends OpenCompany.
                    If AppEngine.CurrentCompany.Name = oCompany.CompanyName Then
                        m_Events.LoadToolBarEvent("Companies", "")
                    Else
                        m_Events.LoadToolBarEvent("Companies", "OpenCompany")
                    End If
                Else
                    m_Events.LoadToolBarEvent("Companies", "OpenCompany")
                End If
                m_Events.FireCompanySelectionChanged(oCompany)
            End If
        End If
    End Sub

    ''' <summary>
    ''' At most one of these flags is True. Clicking a column flips its own direction and resets the
    ''' other, so switching columns always starts ascending. Example: column 0 gives ascending,
    ''' column 0 again gives descending, then column 1 gives ascending.
    ''' </summary>
    Private sortCodeAscending As Boolean
    Private sortDescAscending As Boolean

    Private Sub lvCompanyList_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvCompanyList.ColumnClick
        Dim ListItemComparer As New Functions.ListViewItemComparer(e.Column)

        ' Every column other than 0 shares sortDescAscending.
        If e.Column = 0 Then
            If sortCodeAscending = True Then
                ListItemComparer.sortAscending = False
                sortCodeAscending = False
                sortDescAscending = False
            Else
                ListItemComparer.sortAscending = True
                sortCodeAscending = True
                sortDescAscending = False
            End If
        Else
            If sortDescAscending = True Then
                ListItemComparer.sortAscending = False
                sortDescAscending = False
                sortCodeAscending = False
            Else
                ListItemComparer.sortAscending = True
                sortDescAscending = True
                sortCodeAscending = False
            End If
        End If

        ' Assigning the sorter and calling Sort applies the new order at once.
        Me.lvCompanyList.ListViewItemSorter = ListItemComparer
        lvCompanyList.Sort()
    End Sub

    ''' <summary>
    ''' Only the right button does anything. It rebuilds the toolbar manager, the toolbar and the
    ''' popup from scratch each time, then enables or disables Reload and Rename for the row under
    ''' the cursor.
    ''' </summary>
    Private Sub lvCompanyList_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvCompanyList.MouseDown
        Dim mp As New Point
        Dim CurrentPoint As Point = New Point(e.X, e.Y)

        Select Case e.Button
            Case MouseButtons.Left

            Case MouseButtons.Right
                Dim ButtonCollection As Collection
                Dim utbButton As Infragistics.Win.UltraWinToolbars.ButtonTool
                uContextMenu.Tools.Clear()
                uToolbar.Tools.Clear()
                uToolbarManager.Tools.Clear()
                uToolbarManager.Toolbars.Clear()
                ' AddToolbar returns a new toolbar, which replaces the field; the key from the old
                ' one is reused.
                uToolbar = uToolbarManager.Toolbars.AddToolbar(uToolbar.Key)
                uToolbarManager.DockWithinContainer = Me
                uContextMenu.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
                uContextMenu.Settings.PopupStyle = Infragistics.Win.UltraWinToolbars.PopupStyle.Menu
                uContextMenu.Settings.IsSideStripVisible = Infragistics.Win.DefaultableBoolean.False
                uToolbarManager.Tools.Add(uContextMenu)
                uToolbar.Tools.AddTool(uContextMenu.Key)

                Dim Tools As New BRAROZO.SME.Financials.Win.Tools.Tools(m_AppEngine)
                ' Nothing entries in the returned collection are skipped below.
                ButtonCollection = Tools.CreateCompanyButtons(True, "")
                Dim sKey As String
                Dim oListViewItem As ListViewItem
                Dim theCompany As BRAROZO.SME.Licensing.Company
                Dim sConnection As String
                For Each utbButton In ButtonCollection
                    If Not utbButton Is Nothing Then
                        sKey = utbButton.Key
                        Select Case sKey
                            ' Reload and Rename are enabled only when a row is under the cursor
                            ' and its DataPath differs from the file name extracted from
                            ' m_ConnectionString. Empty space disables them, and a row without a
                            ' Company leaves the button as created.
                            Case BRAROZO.SME.ToolbuttonKey.ReloadCompany.ToString
                                Dim BackupClass As New BRAROZO.SME.BackupRestore.Backup
                                oListViewItem = lvCompanyList.GetItemAt(e.X, e.Y)
                                If Not oListViewItem Is Nothing Then
                                    If Not m_ConnectionString = "" Then
                                        sConnection = BackupClass.ExtractFilename(m_ConnectionString)
                                    End If
                                    theCompany = CType(oListViewItem.Tag, BRAROZO.SME.Licensing.Company)
                                    If Not theCompany Is Nothing Then
                                        If theCompany.DataPath = sConnection Then
                                            utbButton.SharedProps.Enabled = False
                                        Else
                                            utbButton.SharedProps.Enabled = True
                                        End If
                                    End If
                                Else
                                    utbButton.SharedProps.Enabled = False
                                End If
                            Case BRAROZO.SME.ToolbuttonKey.RenameCompany.ToString
                                Dim BackupClass As New BRAROZO.SME.BackupRestore.Backup
                                oListViewItem = lvCompanyList.GetItemAt(e.X, e.Y)
                                If Not oListViewItem Is Nothing Then
                                    If Not m_ConnectionString = "" Then
                                        sConnection = BackupClass.ExtractFilename(m_ConnectionString)
                                    End If
                                    theCompany = CType(oListViewItem.Tag, BRAROZO.SME.Licensing.Company)
                                    If Not theCompany Is Nothing Then
                                        If theCompany.DataPath = sConnection Then
                                            utbButton.SharedProps.Enabled = False
                                        Else
                                            utbButton.SharedProps.Enabled = True
                                        End If
                                    End If
                                Else
                                    utbButton.SharedProps.Enabled = False
                                End If
                        End Select
                        ' The menu refers to tools by key, so each button is registered with the
                        ' manager before being added to the menu, whether or not it is enabled.
                        uToolbarManager.Tools.Add(utbButton)
                        uContextMenu.Tools.AddTool(utbButton.Key)
                    End If
                Next
                ' The popup opens only after every button has been added.
                uContextMenu.ShowPopup()

            Case MouseButtons.Middle

            Case MouseButtons.XButton1

            Case MouseButtons.XButton2

            Case MouseButtons.None

        End Select

    End Sub

    ''' <summary>
    ''' Returns the Tag of the last selected row whose text is not empty, or Nothing when no row
    ''' qualifies. The result is an untyped Object that callers cast to Company.
    ''' </summary>
    Public Function GetSelectedItem()
        Dim OReturn As Object
        Dim s As String
        Dim lvCurrentItem, lvSelectedItem As New ListViewItem
        Dim iCounter As Integer

        For iCounter = 0 To lvCompanyList.SelectedItems.Count - 1
            lvSelectedItem = lvCompanyList.SelectedItems(iCounter)
            If lvSelectedItem.Text <> "" Then
                s = lvSelectedItem.Text
                OReturn = lvSelectedItem.Tag
            End If
        Next
        Return OReturn
    End Function

    ''' <summary>
    ''' Writes DataPath into the hidden third column of each selected row. The Company in Tag is not
    ''' changed, and the next RefreshList resets the column to an empty string.
    ''' </summary>
    Public Sub SetNewDataPath(ByVal DataPath As String)
        Dim lvCurrentItem, lvSelectedItem As New ListViewItem
        Dim iCounter As Integer
        Dim s As String

        For iCounter = 0 To lvCompanyList.SelectedItems.Count - 1
            lvSelectedItem = lvCompanyList.SelectedItems(iCounter)
            If lvSelectedItem.Text <> "" Then
                s = lvSelectedItem.Text
                lvSelectedItem.SubItems(2).Text = DataPath
            End If
        Next
    End Sub

#End Region

#Region "  Public Properties "

    Public Property BusinessObject() As Object
        Get
            Return m_BObject
        End Get
        Set(ByVal Value As Object)
            m_BObject = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the same m_AppEngine that LoadNewCompany and VerifyPassword replace, so
    ''' callers see the engine current at that moment.
    ''' </summary>
    Public Property AppEngine() As BRAROZO.SME.Financials.BusinessLogic.appEngine
        Get
            Return m_AppEngine
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.BusinessLogic.appEngine)
            m_AppEngine = Value
        End Set
    End Property

    Public Property WindowsManager() As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    ''' <summary>
    ''' RenameCompany and DeleteCompany call UpdateCompany and GiveLicense on this object.
    ''' </summary>
    Public Property License() As BRAROZO.SME.Licensing.License
        Get
            Return m_License
        End Get
        Set(ByVal Value As BRAROZO.SME.Licensing.License)
            m_License = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Without this, the shared events would keep delegates to the disposed control and go on
    ''' calling into it.
    ''' </summary>
    Private Sub CompanyListView_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        RemoveHandlers()
    End Sub

    ''' <summary>
    ''' Reads licence 1 afresh and opens the creation wizard only while Limit1 is greater than the
    ''' company count. Example: limit 3 with 2 companies opens the wizard; limit 3 with 3 companies
    ''' shows the limit message. CloseOpenWindows must also return True.
    ''' </summary>
    Public Sub NewCompany()
        If m_oForms Is Nothing Then
            m_oForms = New BRAROZO.SME.Financials.Win.WinManager.finWindowsManager(m_MDIParent)
        End If

        Dim oLicense As New BRAROZO.SME.Licensing.License
        oLicense.GetLicence(1)
        oLicense.Companies.Populate(oLicense.LicenceID)
        If oLicense.Limit1 > oLicense.Companies.Count Then
            Dim CompCreateWiz As New BRAROZO.SME.Contact.UI.Win.CompCreationWiz
            Dim CommonContactFunctions As New BRAROZO.SME.Contact.UI.Win.CommonContactFuncs(m_AppEngine, ParentForm)
            CommonContactFunctions.WindowsManager = m_oForms
            If CommonContactFunctions.CloseOpenWindows Then
                CommonContactFunctions.Dispose()
                CommonContactFunctions = Nothing

                CompCreateWiz.WindowsManager = m_oForms
                CompCreateWiz.AppEngine = m_AppEngine
                m_oForms.CreateForm(CompCreateWiz, "Companies", "Create A New Company", _
                        BRAROZO.SME.Financials.Win.WinManager.GenericForm.genTabs.Introduction, _
                        BRAROZO.SME.Financials.Win.WinManager.GenericForm.genTabs.Advanced, _
                        "NO GUID", BRAROZO.SME.DuplicateFormTypes.None)
            End If
        Else
            ' A limit of exactly 1 only switches the message to the singular "company".
            If oLicense.Limit1 = 1 Then

                MsgBox("Your licence only allows the creation of " & oLicense.Limit1.ToString & " company" _
                & vbCr & "This limit has been reached, Please contact BRAROZO Sales" & vbCr & " on 01632 960000 to extend the licence limit", MsgBoxStyle.Critical, "Licence limit reached")
            Else
                MsgBox("Your licence only allows the creation of " & oLicense.Limit1.ToString & " companies" _
                & vbCr & "This limit has been reached, Please contact BRAROZO Sales" & vbCr & " on 01632 960000 to extend the licence limit", MsgBoxStyle.Critical, "Licence limit reached")
            End If
        End If
    End Sub

    ''' <summary>
    ''' With a selected row, the connection string is built from its data path and passed to
    ''' OpenSpecifiedCompany. On success the path is written to config and the selection event
    ''' fires. With no selection, the OpenExistingCompany window is shown non-modally with the
    ''' current engine.
    ''' </summary>
    Public Sub OpenCompany()
        Dim theDataPath As String
        Dim strConnection As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source="
        Dim theCompany As BRAROZO.SME.Licensing.Company
        Dim OpenCompWindow As New OpenExistingCompany

        theCompany = CType(GetSelectedItem, BRAROZO.SME.Licensing.Company)
        If Not theCompany Is Nothing Then
            theDataPath = theCompany.DataPath
            strConnection = strConnection & "" & theDataPath & ""
            Dim CommonContactFunctions As CommonContactFuncs = New CommonContactFuncs(m_AppEngine, Me.ParentForm)
            If CommonContactFunctions.OpenSpecifiedCompany(strConnection) Then
                CommonContactFunctions.WriteConfigVals(theDataPath)
                m_Events.FireCompanySelection(strConnection)
                CommonContactFunctions.Dispose()
                CommonContactFunctions = Nothing
            End If
        Else
            OpenCompWindow.AppEngine = Me.m_AppEngine
            OpenCompWindow.Show()
        End If
    End Sub

    ''' <summary>
    ''' Forces a load even when the engine is already on this file.
    ''' </summary>
    Public Sub ReloadCompany(ByVal dataPath As String, ByVal companyGuid As String)
        LoadNewCompany(dataPath, companyGuid, True)
    End Sub

    Public Sub RegisterOrMigrateCompany()
        Dim RegisterCompWindow As New RegisterCompany
        RegisterCompWindow.AppEngine = m_AppEngine
        RegisterCompWindow.Show()
    End Sub

    ''' <summary>
    ''' Renames by copying the selected file to a new path, recording the new path in the licence,
    ''' reloading if it is the current company, and only then deleting the old file. If the delete
    ''' fails, both files remain.
    ''' </summary>
    Public Sub RenameCompany()
        Dim OldDataPath As String
        Dim oCompany As BRAROZO.SME.Licensing.Company
        Dim Result As DialogResult
        oCompany = CType(GetSelectedItem, BRAROZO.SME.Licensing.Company)
        ' VerifyPassword may replace m_AppEngine with an engine for the selected file; the
        ' session's engine is put back, so that the reload below repoints the open session.
        Dim SessionEngine As BRAROZO.SME.Financials.BusinessLogic.appEngine = m_AppEngine
        ' The password is checked against the selected file before anything is copied.
        If VerifyPassword(oCompany) Then
            m_AppEngine = SessionEngine
            MsgBox("On the next screen choose the location and name for the data file", MsgBoxStyle.OkOnly, "Rename Data File")
            SaveFile.Filter = "BRAROZO Bookkeeping files (*.ACC)|*.ACC|All files (*.*)|*.*"
            SaveFile.DefaultExt = ".ACC"
            SaveFile.CheckFileExists = False
            SaveFile.OverwritePrompt = False

            ' The dialog reopens while the user picks an existing file with OK. It ends on Cancel,
            ' on Abort, or on a name that does not exist yet.
            Do
                Result = SaveFile.ShowDialog
                If File.Exists(SaveFile.FileName) And Result = DialogResult.OK Then
                    MsgBox("File already exists, please choose another file name", MsgBoxStyle.Critical, "Cannot Overwrite")
                End If
            Loop While Not (Result = DialogResult.Abort Or Result = DialogResult.Cancel Or Not File.Exists(SaveFile.FileName))
            If Result = DialogResult.OK Then
                ' Copy is used without overwrite; the loop above has already made sure the target
                ' does not exist.
                File.Copy(oCompany.DataPath, SaveFile.FileName)
                OldDataPath = oCompany.DataPath()
                oCompany.DataPath = SaveFile.FileName
                m_License.UpdateCompany(oCompany)

                m_Events.FireRenamedCompanyEvent(oCompany)

                If Not (m_AppEngine Is Nothing) Then
                    RefreshList(m_AppEngine.Licence.Companies)
                    ' Only the current company is reloaded. Its connection now differs because the
                    ' path changed, so the non-forced load goes ahead.
                    If m_AppEngine.CompanyGuid = oCompany.CompanyStamp Then
                        LoadNewCompany(oCompany)
                    End If
                ElseIf Not (m_License Is Nothing) Then
                    If Not (m_License.Companies Is Nothing) Then
                        RefreshList(m_License.Companies)
                    End If
                End If

                Try
                    ' The old file is deleted after the reload, so the engine is already on the
                    ' new path.
                    File.Delete(OldDataPath)
                Catch ex As Exception
                    MsgBox("Your company has been Renamed/Copied to the New Location, rather than moved." & vbCrLf & _
                    "The source company file was locked by the system and can be deleted manually.", MsgBoxStyle.Information, "Rename Completed With Warnings")

                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refuses the company whose stamp equals the loaded engine's CompanyGuid. Otherwise it asks
    ''' for confirmation before GiveLicense. The list is reloaded in every case, even when the user
    ''' declines.
    ''' </summary>
    Public Sub DeleteCompany()
        Dim oCompany As BRAROZO.SME.Licensing.Company
        Dim oLicense As New BRAROZO.SME.Licensing.License
        oCompany = CType(GetSelectedItem, BRAROZO.SME.Licensing.Company)
        Dim result As DialogResult
        If Not m_AppEngine Is Nothing Then
            If oCompany.CompanyStamp <> m_AppEngine.CompanyGuid Then
                result = MsgBox("Are you sure you want to delete this company?", MsgBoxStyle.YesNo, "Delete Company Warning")
            Else
                MsgBox("You cannot delete the currently loaded company", MsgBoxStyle.Critical, "Cannot Delete Company")
                result = DialogResult.No
            End If
        Else
            result = MsgBox("Are you sure you want to delete this company?", MsgBoxStyle.YesNo, "Delete Company Warning")
        End If
        If result <> DialogResult.No Then
            m_License.GiveLicense(oCompany)

        End If
        If Not (m_AppEngine Is Nothing) Then
            ' Clear then Populate re-reads the companies for the licence ID before the list is
            ' rebuilt.
            m_AppEngine.Licence.Companies.Clear()
            m_AppEngine.Licence.Companies.Populate(m_AppEngine.Licence.LicenceID)
            RefreshList(m_AppEngine.Licence.Companies)

        ElseIf Not (m_License Is Nothing) Then
            m_License.Companies.Clear()
            m_License.Companies.Populate(m_License.LicenceID)
            If Not (m_License.Companies Is Nothing) Then
                RefreshList(m_License.Companies)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns False for a NotFound company. When the file exists, m_AppEngine is replaced by a new
    ''' engine on that file, which is why RenameCompany restores it. An empty database password
    ''' returns True without a dialog. Otherwise a modal dialog owned by the MDI parent decides:
    ''' Abort or Cancel gives False, and any other result gives True.
    ''' </summary>
    Private Function VerifyPassword(ByVal oCompany As BRAROZO.SME.Licensing.Company) As Boolean
        Dim Password As New BRAROZO.SME.Ledger.UI.Win.Passwords
        Dim StringToCheck As String
        Dim Result As DialogResult
        Dim blnReturnValue As Boolean = False
        If oCompany.NotFound Then
            blnReturnValue = blnReturnValue
        Else
            If Not (m_AppEngine Is Nothing) Then
                StringToCheck = m_AppEngine.ConnectionBroker
            End If

            If System.IO.File.Exists(oCompany.DataPath) Then
                StringToCheck = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & oCompany.DataPath & ""
                m_AppEngine = New BRAROZO.SME.Financials.BusinessLogic.appEngine(StringToCheck, True)
            End If
            ' When the file does not exist, StringToCheck keeps the current engine's connection,
            ' so the password is checked for that file instead.
            If m_AppEngine.GetDatabasePassword(StringToCheck) = "" Then
                blnReturnValue = True
                blnReturnValue = blnReturnValue
            Else
                Dim tempFunction As New Functions.Functions
                Dim strFileName As String = tempFunction.ExtractFilenameFromConnectionString(StringToCheck)
                Password.Text = "Password Entry for: " & strFileName
                Password.NominalPasswords1.AppEngine = m_AppEngine
                Password.NominalPasswords1.ConnectionStringToCheck = StringToCheck
                Password.NominalPasswords1.PasswordType = BRAROZO.SME.PasswordType.NOMINAL
                Password.StartPosition = FormStartPosition.CenterScreen
                Result = Password.ShowDialog(m_MDIParent)
                If Result = DialogResult.Abort Or Result = DialogResult.Cancel Then
                    blnReturnValue = False
                Else
                    blnReturnValue = True
                End If
            End If
        End If
        Return blnReturnValue
    End Function

    ''' <summary>
    ''' Reloads the companies for the licence and rebuilds the list, preferring the engine's licence
    ''' over the License property.
    ''' </summary>
    Public Sub RefreshCompanyList()
        If Not (m_AppEngine Is Nothing) Then
            m_AppEngine.Licence.Companies.Clear()
            m_AppEngine.Licence.Companies.Populate(m_AppEngine.Licence.LicenceID)
            RefreshList(m_AppEngine.Licence.Companies)
        ElseIf Not (m_License Is Nothing) Then
            m_License.Companies.Clear()
            m_License.Companies.Populate(m_License.LicenceID)
            If Not (m_License.Companies Is Nothing) Then
                RefreshList(m_License.Companies)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The four VAT methods differ only in the formUse value. Each creates the windows manager with
    ''' ParentForm if it is missing and shows the range dialog modally.
    ''' </summary>
    Protected Sub DetailedVATReport()
        Dim VATReportRange As New BRAROZO.SME.Ledger.UI.Win.DateRangeVATReport
        If m_oForms Is Nothing Then
            m_oForms = New BRAROZO.SME.Financials.Win.WinManager.finWindowsManager(Me.ParentForm)
        End If
        VATReportRange.setFormType = Ledger.UI.Win.DateRangeVATReport.formUse.Detailed_VAT
        VATReportRange.setAppEngine = Me.m_AppEngine
        VATReportRange.WindowsManager = Me.m_oForms
        VATReportRange.Dock = DockStyle.Fill
        VATReportRange.ShowDialog()
    End Sub

    Protected Sub VAT100Report()
        Dim VATReportRange As New BRAROZO.SME.Ledger.UI.Win.DateRangeVATReport
        If m_oForms Is Nothing Then
            m_oForms = New BRAROZO.SME.Financials.Win.WinManager.finWindowsManager(Me.ParentForm)
        End If
        VATReportRange.setFormType = Ledger.UI.Win.DateRangeVATReport.formUse.VAT_100
        VATReportRange.setAppEngine = Me.m_AppEngine
        VATReportRange.WindowsManager = Me.m_oForms
        VATReportRange.Dock = DockStyle.Fill
        VATReportRange.ShowDialog()
    End Sub

    Protected Sub VAT101Report()
        Dim VATReportRange As New BRAROZO.SME.Ledger.UI.Win.DateRangeVATReport
        If m_oForms Is Nothing Then
            m_oForms = New BRAROZO.SME.Financials.Win.WinManager.finWindowsManager(Me.ParentForm)
        End If
        VATReportRange.setFormType = Ledger.UI.Win.DateRangeVATReport.formUse.VAT_101
        VATReportRange.setAppEngine = Me.m_AppEngine
        VATReportRange.WindowsManager = Me.m_oForms
        VATReportRange.Dock = DockStyle.Fill
        VATReportRange.ShowDialog()
    End Sub

    Protected Sub VATStatisticsReport()
        Dim VATReportRange As New BRAROZO.SME.Ledger.UI.Win.DateRangeVATReport
        If m_oForms Is Nothing Then
            m_oForms = New BRAROZO.SME.Financials.Win.WinManager.finWindowsManager(Me.ParentForm)
        End If
        VATReportRange.setFormType = Ledger.UI.Win.DateRangeVATReport.formUse.VAT_Statistics
        VATReportRange.setAppEngine = Me.m_AppEngine
        VATReportRange.WindowsManager = Me.m_oForms
        VATReportRange.Dock = DockStyle.Fill
        VATReportRange.ShowDialog()
    End Sub

    ''' <summary>
    ''' This list must match AddHandlers entry for entry, or the shared events keep delegates to
    ''' this instance after it is disposed.
    ''' </summary>
    Private Sub RemoveHandlers()
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNewCompanyEvent, AddressOf NewCompany
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnOpenCompanyEvent, AddressOf OpenCompany
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnReloadCompany, AddressOf ReloadCompany
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnRegisterMigrateCompanyEvent, AddressOf RegisterOrMigrateCompany
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnRenameCompanyEvent, AddressOf RenameCompany
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnDeleteCompanyEvent, AddressOf DeleteCompany
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnRefreshCompanyListEvent, AddressOf RefreshCompanyList
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnDetailedVATReportEvent, AddressOf DetailedVATReport
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnVAT100ReportEvent, AddressOf VAT100Report
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnVAT101ReportEvent, AddressOf VAT101Report
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnVATStatisticsReportEvent, AddressOf VATStatisticsReport
    End Sub

    ''' <summary>
    ''' Each handler's parameters must match its event's delegate; ReloadCompany, for example, takes
    ''' a data path and a company GUID.
    ''' </summary>
    Private Sub AddHandlers()
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNewCompanyEvent, AddressOf NewCompany
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnOpenCompanyEvent, AddressOf OpenCompany
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnReloadCompany, AddressOf ReloadCompany
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnRegisterMigrateCompanyEvent, AddressOf RegisterOrMigrateCompany
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnRenameCompanyEvent, AddressOf RenameCompany
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnDeleteCompanyEvent, AddressOf DeleteCompany
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnRefreshCompanyListEvent, AddressOf RefreshCompanyList
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnDetailedVATReportEvent, AddressOf DetailedVATReport
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnVAT100ReportEvent, AddressOf VAT100Report
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnVAT101ReportEvent, AddressOf VAT101Report
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnVATStatisticsReportEvent, AddressOf VATStatisticsReport
    End Sub

End Class
