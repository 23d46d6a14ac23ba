' Shows balances and related contacts for one customer or supplier by passing the app engine and
' business object down to a balance summary grid and a contact list. AppEngine must be set before
' BusinessObject, because BusinessObject loads the full customer or supplier list using the
' connection string captured when the engine is assigned. RefreshValues, also called by Button1,
' reloads both child controls.
Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB

Partial Public Class CustomerStats
    Inherits System.Windows.Forms.UserControl

    Private WithEvents m_Events As BRAROZO.SME.Financials.Win.Events.Events = New BRAROZO.SME.Financials.Win.Events.Events
    Private m_AppEngine As appEngine
    Private m_oForms As finWindowsManager
    Private m_BusinessObject As Object
    Private m_BalThisPeriod As Double
    Private m_BalYTD As Double
    Private m_TOThisPeriod As Double
    Private m_TOYTD As Double
    Private m_TOLastYear As Double
    Private m_ConnectionString As String

#Region "Properties"
    Property AppEngine() As appEngine
        Get
            AppEngine = m_AppEngine
        End Get

        Set(ByVal Value As appEngine)
            m_AppEngine = Value
            ' A Nothing engine is stored but not passed on, and the previous connection string is
            ' kept.
            If m_AppEngine IsNot Nothing Then
                BalanceSummaryGrid1.AppEngine = m_AppEngine
                ListContacts1.AppEngine = m_AppEngine
                ' ConnectionBroker is cached here for the list population in BusinessObject.
                m_ConnectionString = m_AppEngine.ConnectionBroker
            End If
        End Set

    End Property


    Property WindowsManager() As finWindowsManager
        Get
            WindowsManager = m_oForms
        End Get
        Set(ByVal Value As finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    Public Property BusinessObject() As Object
        Get
            BusinessObject = m_BusinessObject
        End Get
        Set(ByVal NewValue As Object)
            m_BusinessObject = NewValue
            ' Assigning Nothing clears the stored object but leaves the child controls showing
            ' their previous data.
            If m_BusinessObject IsNot Nothing Then
                BalanceSummaryGrid1.BusinessObject = m_BusinessObject
                ListContacts1.BusinessObject = m_BusinessObject
                Dim oCustomer As New cCustomer
                ' Exact type comparison: only an object whose type is exactly cCustomer gets the
                ' customer list, and any other type, including a subclass of cCustomer, goes to
                ' the supplier branch.
                If m_BusinessObject.GetType Is oCustomer.GetType Then
                    Dim oCustomers As New cCustomerList
                    oCustomers.Populate(m_ConnectionString)
                    ListContacts1.CustomerList = oCustomers
                Else
                    Dim oSuppliers As New cSupplierList
                    oSuppliers.Populate(m_ConnectionString)
                    ListContacts1.SupplierList = oSuppliers
                End If
            End If
        End Set
    End Property
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' The grid refreshes from its own stored object, while the contact list is given the current
    ''' business object explicitly.
    ''' </summary>
    Public Sub RefreshValues()
        BalanceSummaryGrid1.RefreshValues()
        ListContacts1.RefreshList(m_BusinessObject)
    End Sub

#End Region

#Region "Private Methods"

#End Region 'End Of Private Methods Region

#Region "Private Event Handlers"

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        RefreshValues()
    End Sub

#End Region 'End Of Private Event Handlers Region

End Class
