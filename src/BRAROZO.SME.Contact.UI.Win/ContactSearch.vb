' Hosts a contact grid (ListContacts1) with a free-text filter above it. On load it fills a master
' contact list from the app engine's connection and hands it to the grid. Clicking FindNow builds
' a new filtered list of the contacts whose text contains the typed words and rebinds the grid to
' it, while clearing the box puts the master list back. The master list is loaded once, so each
' search filters the same in-memory contacts.
Option Strict Off
Option Explicit On 
Imports BRAROZO.SME.Financials.Win.WinManager
Imports Infragistics.Win
Public Class ContactSearch
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Held as Object and exposed through WindowsManager; it is passed on to ListContacts1 on load,
    ''' so it has to be set before the control loads.
    ''' </summary>
    Dim m_oForms As Object
    Private m_AppEngine As Financials.BusinessLogic.appEngine
    Dim MasterList As New cContactList
    Dim FilterList As cContactList

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub ucCustList_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        'Size the list contacts control to fill the screen
        ListContacts1.Width = Me.Width
        ListContacts1.Height = Me.Height
        'Center the filter buttons.
        LookFor.Left = (Me.Width / 2) - ((LookFor.Width / 2) + (FindNow.Width / 2))
        FindNow.Left = LookFor.Left + LookFor.Width
    End Sub


    Public Property WindowsManager() As finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As finWindowsManager)
            m_oForms = Value
        End Set
    End Property
    Public Property AppEngine() As Financials.BusinessLogic.appEngine
        Get
            Return m_AppEngine
        End Get
        Set(ByVal Value As Financials.BusinessLogic.appEngine)
            m_AppEngine = Value
        End Set
    End Property
    ''' <summary>
    ''' AppEngine must be assigned before Load fires, because Populate reads
    ''' m_AppEngine.ConnectionBroker and a Nothing engine would throw here.
    ''' </summary>
    Private Sub ContactSearch_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Contact As New cContact

        'Populate the list object and pass it on to the ListContacts User Control.
        ListContacts1.WindowsManager = m_oForms
        ListContacts1.AppEngine = m_AppEngine

        MasterList.Populate(m_AppEngine.ConnectionBroker)
        ListContacts1.BusinessObjectList = MasterList
        ListContacts1.BusinessObject = Contact
        'Set the gridcontact properties.
        ListContacts1.ConfigureContactGrid()
        'Ensure that only one row can be selected at a time.
        ListContacts1.grdContactList.DisplayLayout.Override.MaxSelectedRows = 1
    End Sub

    Private Sub FindNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindNow.Click

        Dim a As New cAddress
        Dim Al As IEnumerator
        Dim oc As cContact
        Dim s As String

        FilterList = Nothing
        FilterList = New cContactList

        ' For each contact, the listed address fields and contact fields are joined into one
        ' uppercase string, and the uppercased search text is looked for anywhere in it. For
        ' example, typing 'london' keeps any contact with LONDON in a town, name or e-mail.
        For Each oc In MasterList
            oc.GetAddresses()
            Al = oc.Addresses.GetEnumerator

            s = ""
            While Al.MoveNext()
                a = CType(Al.Current, cAddress)
                s = s & String.Format("{0} {1} {2} {3} {4} {5} {6} {7} {8} {9}", _
                    a.Address1, a.Address2, a.Address3, a.Country, _
                    a.County, a.Postcode, a.Town, a.AddressContact, _
                    a.EMail, a.Telephone)
            End While
            s = s & String.Format("{0} {1} {2} {3} {4} {5} {6}", oc.Code, _
                oc.Email, oc.Fax, oc.Name, oc.PrimaryContact, oc.Telephone, oc.Web)
            s = s.ToUpper
            If s.IndexOf(LookFor.Text.ToUpper) >= 0 Then
                FilterList.Add(oc)
            End If
        Next
        'Set the relevant block of contacts to the listcontacts control.
        ListContacts1.BusinessObjectList = FilterList
        ' Both the DataSource and BusinessObjectList are rebound, and the rows are refreshed with
        ' FireInitializeRow so the per-row setup runs again for the filtered rows.
        ListContacts1.grdContactList.DataSource = FilterList
        ListContacts1.grdContactList.Rows.Refresh(UltraWinGrid.RefreshRow.FireInitializeRow)
    End Sub

    Private Sub LookFor_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LookFor.TextChanged
        ' Setting the placeholder text fires TextChanged again, but the text is then not empty, so
        ' the handler goes only one level deep; the grid returns to the master list here rather
        ' than on the next search.
        If LookFor.Text = "" Then
            ListContacts1.BusinessObjectList = MasterList
            ListContacts1.ConfigureContactGrid()
            LookFor.Text = "Type search items here."
            LookFor.ForeColor = SystemColors.GrayText
            LookFor.SelectAll()
            LookFor.Refresh()
        End If
    End Sub
    Private Sub LookFor_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LookFor.Enter
        LookFor.ForeColor = SystemColors.ControlText
        LookFor.Refresh()
    End Sub
    Private Sub LookFor_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles LookFor.Click, LookFor.Enter, LookFor.GotFocus
        LookFor.SelectAll()
        LookFor.Refresh()

    End Sub
End Class
