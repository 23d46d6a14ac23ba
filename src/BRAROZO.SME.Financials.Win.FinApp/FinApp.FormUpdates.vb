' Opens the main form's working screens and records a move of the central location. Each opener
' builds a control, wires in the shared app engine (appFinancials), the windows manager m_oForms
' and the toolbar, and then hands it to m_oForms.CreateForm. CreateForm hosts the control under an
' explorer group with a title, "NO GUID" and NoDuplicates. Contact creation picks the explorer
' group from the business object's runtime type before opening the contact screen. Company
' creation first goes through CloseOpenWindows, so the wizard opens only once the other forms may
' be closed.
Option Strict On
Option Explicit On
Imports Microsoft.VisualBasic.ControlChars
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB

Partial Public Class FinApp
    Inherits System.Windows.Forms.Form


    ' Temporary declarations to cope with central repository moving

#Region " Form Updates "
    ''' <summary>
    ''' The object's runtime type is compared with new customer, supplier and bank objects. The
    ''' three checks are independent, and an object matching none of them does nothing.
    ''' </summary>
    Public Sub FinAppCreateNewRemoteContact(ByVal pBOBject As Object)
        'we need to get the remote object to break out...

        Dim custObj As New BRAROZO.SME.Contact.cCustomer(connectionstring)
        Dim suppObj As New BRAROZO.SME.Contact.cSupplier(connectionstring)
        Dim bankObj As New BRAROZO.SME.Contact.cBank(connectionstring)

        Dim eg As New BRAROZO.SME.ExplorerGroups

        Dim isCustomer As Boolean
        Dim isSupplier As Boolean
        Dim isBank As Boolean

        ' Is compares exact types, so a type derived from cCustomer would not count as a customer.
        If custObj.GetType Is pBOBject.GetType Then
            isCustomer = True
        End If

        If suppObj.GetType Is pBOBject.GetType Then
            isSupplier = True
        End If

        If bankObj.GetType Is pBOBject.GetType Then
            isBank = True
        End If

        ' For a customer, for example, the explorer switches to Customers only if another category
        ' is current, so the contact screen opens under the matching group.
        If isCustomer Then
            If m_CurrentCategory <> eg.Customers Then
                SelectGroup(eg.Customers)
            End If
            Call OpenContactScreen(pBOBject)
        End If
        If isSupplier Then
            If m_CurrentCategory <> eg.Suppliers Then
                SelectGroup(eg.Suppliers)
            End If
            Call OpenContactScreen(pBOBject)
        End If
        If isBank Then
            If m_CurrentCategory <> eg.Banks Then
                SelectGroup(eg.Banks)
            End If
            Call OpenContactScreen(pBOBject)
        End If


    End Sub

    ''' <summary>
    ''' The helper is disposed straight after CreateNewContact. The new screen itself is hosted
    ''' through the windows manager passed in here.
    ''' </summary>
    Private Sub OpenContactScreen(ByVal pBOBject As Object)
        Dim cc As Contact.UI.Win.CommonContactFuncs
        cc = New BRAROZO.SME.Contact.UI.win.CommonContactFuncs(appFinancials, Me)
        cc.WindowsManager = m_oForms
        cc.CreateNewContact(pBOBject)
        cc.Dispose()
        cc = Nothing
    End Sub

    ''' <summary>
    ''' Builds the journal entry control and hosts it under the Nominal group, but only when a
    ''' windows manager exists.
    ''' </summary>
    Private Sub JournalEntry()
        Dim jEntry As BRAROZO.SME.Ledger.UI.win.JournalEntries

        Dim strConsts As StringConstants

        jEntry = New BRAROZO.SME.Ledger.UI.win.JournalEntries
        jEntry.ConnectionString = Me.appFinancials.ConnectionBroker
        jEntry.AppEngine = appFinancials
        jEntry.Dock = DockStyle.Fill
        jEntry.Toolbar = tStandardMenuBar
        jEntry.ToolbarManager = UltraToolbarsManager1
        jEntry.WindowsManager = m_oForms

        strConsts = New StringConstants

        If Not m_oForms Is Nothing Then
            ' When OpenForm returns True for this control's name, the control just built is
            ' disposed instead of hosted. Otherwise CreateForm hosts it.
            If Not m_oForms.OpenForm(strConsts.NO_GUID, jEntry.Name, DuplicateFormTypes.NoDuplicates) Then
                m_oForms.CreateForm(jEntry, ExGroups.Nominal, "Journal Entries", WinManager.GenericForm.genTabs.Introduction, WinManager.GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.NoDuplicates)
            Else
                jEntry.Dispose()
                jEntry = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Calls m_oForms directly with no Nothing check or OpenForm lookup, so the windows manager
    ''' must already exist. Duplicate handling is left to CreateForm with NoDuplicates.
    ''' </summary>
    Private Sub AuditTrail()
        Dim auditGrid As BRAROZO.SME.Invoice.UI.win.AuditTrailGrid
        auditGrid = New BRAROZO.SME.Invoice.UI.win.AuditTrailGrid

        auditGrid.AppEngine = Me.appFinancials
        auditGrid.MDIParent = Me
        auditGrid.WindowsManager = m_oForms
        auditGrid.ToolbarManager = UltraToolbarsManager1
        auditGrid.Toolbar = tStandardMenuBar

        Me.m_oForms.CreateForm(auditGrid, ExGroups.Generic, "Audit Trails", WinManager.GenericForm.genTabs.Introduction, WinManager.GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.NoDuplicates)
    End Sub

    ''' <summary>
    ''' Works only when the explorer's selected group text is not already Stock. If the Stock group
    ''' is showing, nothing is created.
    ''' </summary>
    Private Sub FinAppCreateRemoteStockItem()
        Dim newstockitem As Stock.UI.win.StockDetailsNew
        Dim stkitem As Stock.cStock
        Dim stockLevelList As Stock.cStockLevelList

        If UltraExplorerBar1.SelectedGroup.Text <> ExGroups.Stock Then
            SelectGroup(ExGroups.Stock)

            newstockitem = New Stock.UI.win.StockDetailsNew
            stkitem = New Stock.cStock(connectionstring)
            stockLevelList = New Stock.cStockLevelList

            ' The windows manager is created on demand, owned by this form's ParentForm.
            If Me.m_oForms Is Nothing Then
                m_oForms = New WinManager.finWindowsManager(Me.ParentForm)
            End If

            newstockitem.WindowsManager = m_oForms
            newstockitem.setAppEngine = Me.appFinancials
            newstockitem.setStockBO = stkitem
            newstockitem.setStockLevelBO = stockLevelList
            newstockitem.Dock = DockStyle.Fill

            m_oForms.CreateForm(newstockitem, ExGroups.Stock, "Add New Stock Item", WinManager.GenericForm.genTabs.Introduction, WinManager.GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.NoDuplicates)
        End If
    End Sub

    ''' <summary>
    ''' The wizard is built before the check but is hosted only when CloseOpenWindows returns True.
    ''' </summary>
    Private Function CreateNewCompany() As Object
        Dim ccw As Contact.UI.Win.CompCreationWiz

        ccw = New BRAROZO.SME.Contact.UI.Win.CompCreationWiz

        If Me.CloseOpenWindows = True Then

            SelectGroup(ExGroups.Companies)
            ccw.WindowsManager = m_oForms
            ccw.AppEngine = Me.appFinancials

            m_oForms.CreateForm(ccw, ExGroups.Companies, "Create A New Company", WinManager.GenericForm.genTabs.Introduction, WinManager.GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.NoDuplicates)

        End If

    End Function

    ''' <summary>
    ''' Returns True when no forms are open, or when the user answers Yes, in which case all generic
    ''' forms are closed first. Returns False on No. If m_oForms is Nothing no branch assigns a
    ''' value, so the result is the default False.
    ''' </summary>
    Private Function CloseOpenWindows() As Boolean

        If Not Me.m_oForms Is Nothing Then
            ' The count comes from FormArray, which is read on the class rather than on the
            ' m_oForms instance.
            If WinManager.finWindowsManager.FormArray.Count > 0 Then

                Select Case MsgBox("There are other forms currently open. Would you like to create the company anyway? You will be prompted to save your data.", MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, "Other Windows Are Open")

                    Case MsgBoxResult.Yes
                        CloseOpenWindows = True
                        m_oForms.CloseAllGenericForms()

                    Case Else
                        CloseOpenWindows = False

                End Select
            Else
                CloseOpenWindows = True
            End If
        End If

    End Function
#End Region

    ''' <summary>
    ''' Only records the move in form fields. The old location gets "bk.dat" appended, so "X\"
    ''' becomes "X\bk.dat", while the new location is kept as given.
    ''' </summary>
    Private Sub CentralHasMoved(ByVal OldLocation As String, ByVal NewLocation As String)
        Me.CentralLocationChanged = True
        Me.oldCentralLocation = OldLocation & "bk.dat"
        Me.newCentralLocation = NewLocation
    End Sub


End Class
