' Shows a contact's balance summary in an embedded grid, along with the date the contact was last
' invoiced. The AppEngine and BusinessObject setters pass their values on to that grid, and the
' AppEngine setter also writes the run date into the group box caption, so both should be set
' before RefreshValues is called. RefreshValues refreshes the grid and then fills the
' last-invoiced label, but only for customer and supplier objects.
#Region " Option Statements "

Option Compare Binary
Option Explicit On

#End Region

#Region " Project Imports "

Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Financials.BusinessLogic

#End Region

Public Class ContactBalanceSummary

#Region " Constructor "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#End Region

#Region " Class Variables "

    Private m_AppEngine As appEngine
    Private m_oForms As finWindowsManager
    Private m_BusinessObject As Object
    Private m_TransactionDataSet As DataSet

#End Region

#Region " Parameters "

    Public Property AppEngine() As appEngine
        Get
            Return m_AppEngine
        End Get
        Set(ByVal Value As appEngine)
            m_AppEngine = Value
            ' A null engine leaves the grid's engine as it was and shows a caption with no date.
            If m_AppEngine Is Nothing Then
                Me.GroupBox1.Text = "Summary"
            Else
                Me.GroupBox1.Text = "Summary at Run Date (" & AppEngine.RunDate.ToShortDateString & ")"
                Me.BalanceSummaryGrid1.AppEngine = m_AppEngine
            End If
        End Set
    End Property

    Public Property WindowsManager() As finWindowsManager
        Get
            Return Me.m_oForms
        End Get
        Set(ByVal Value As finWindowsManager)
            Me.m_oForms = Value
        End Set
    End Property

    Public Property BusinessObject() As Object
        Get
            Return m_BusinessObject
        End Get
        Set(ByVal Value As Object)
            m_BusinessObject = Value
            Me.BalanceSummaryGrid1.BusinessObject = m_BusinessObject
        End Set
    End Property

#End Region

#Region " Public Methods "

    Public Sub RefreshValues()
        '--------------------------------------
        ' Updates the data
        '--------------------------------------

        Dim oCustomer As New cCustomer
        Dim oSupplier As New cSupplier
        ' Dates on or before 1 Jan 2001 count as unset, so they show as Not Available.
        Dim dtNULL As New Date(2001, 1, 1)

        Me.BalanceSummaryGrid1.RefreshValues()

        'Need to check whether xData or yData selected as IPROP.Selecteditem does not return this in correct form
        If Not BusinessObject Is Nothing Then
            ' The types must match exactly, so subclasses of cCustomer or cSupplier, and any other
            ' type, leave the label untouched. LastInvoiceDate is read late-bound from the Object.
            If BusinessObject.GetType() Is oCustomer.GetType() Or BusinessObject.GetType() Is oSupplier.GetType() Then
                If BusinessObject.LastInvoiceDate > dtNULL Then
                    LastInvoiced.Text = BusinessObject.LastInvoiceDate.ToLongDateString
                Else
                    LastInvoiced.Text = "Not Available"
                End If
            End If
        End If

    End Sub

#End Region

End Class
