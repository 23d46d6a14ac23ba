' Lets the user choose customers or suppliers for a report. Setting the report type and then the
' app engine does three things: it picks which detail options are shown, builds a customer or
' supplier business object from the engine's connection string, and binds that object to the
' embedded contact picker. setObject reads formType, so setFormType must be assigned before
' setAppEngine. A shared report-select event is subscribed in the constructor and removed on
' Disposed, and it switches printing to selected contacts.
Imports BRAROZO.SME.Financials.BusinessLogic

Public Class SelectContacts

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportSelectItemEvent, AddressOf PrintSelected
    End Sub

    Public Shared WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events
    Private m_oForms As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager
    Private appBookkeeping As appEngine
    Private connectionstring As String
    Private formType As ReportType

#Region "Properties"
    Public Property setFormType() As ReportType
        Get
            Return formType

        End Get
        Set(ByVal Value As ReportType)
            formType = Value

        End Set
    End Property
    Public Property setAppEngine() As appEngine
        Get
            Return appBookkeeping
        End Get
        Set(ByVal Value As appEngine)
            appBookkeeping = Value
            ' Assigning Nothing only stores it, so the connection string, control visibility and
            ' picker binding keep their earlier values.
            If Not appBookkeeping Is Nothing Then
                connectionstring = appBookkeeping.ConnectionBroker
                setObject()
                ContactSearchAndSelect1.AppEngine = appBookkeeping
            End If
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

    Private Sub setObject()
        ' History reports offer detailed or summary without the address option. Ledger reports
        ' show only the address checkbox. Every other type hides the whole group box.
        If Me.formType = ReportType.Cust_History Or Me.formType = ReportType.Supp_History Then
            gbReportDetail.Visible = True
            rbDetailed.Visible = True
            rbSummary.Visible = True
            chkAddress.Visible = False
        ElseIf Me.formType = ReportType.Cust_Ledger Or Me.formType = ReportType.Supp_Ledger Then
            gbReportDetail.Visible = True
            rbDetailed.Visible = False
            rbSummary.Visible = False
            chkAddress.Visible = True
        Else
            gbReportDetail.Visible = False
        End If
        ' Any type outside these four customer types falls to the supplier branch. For example,
        ' Cust_Statement gets a cCustomer and Supp_Ledger gets a cSupplier.
        If (Me.formType = ReportType.Cust_Ledger) Or (Me.formType = ReportType.Cust_Statement) Or (Me.formType = ReportType.Cust_History) Or (Me.formType = ReportType.Cust_List) Then
            Dim obj As New cCustomer(connectionstring)
            ContactSearchAndSelect1.ListContacts1.BusinessObject = obj

            Me.ContactSearchAndSelect1.setFormType = Win.ContactSearchAndSelect.formUse.Customer
        Else
            Dim obj As New cSupplier(connectionstring)
            ContactSearchAndSelect1.ListContacts1.BusinessObject = obj

            Me.ContactSearchAndSelect1.setFormType = Win.ContactSearchAndSelect.formUse.Supplier
        End If
        ContactSearchAndSelect1.ListContacts1.Report = True

    End Sub
#End Region

#Region ":: CheckBox Select All"
    Private Sub chkSelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged
        ' Marks only the rows in the grid at this moment, so rows loaded afterwards keep their own
        ' Selected value.
        If chkSelectAll.Checked = True Then
            Dim row As Infragistics.Win.UltraWinGrid.UltraGridRow
            For Each row In ContactSearchAndSelect1.ListContacts1.grdContactList.Rows
                row.Cells("Selected").Value = True
            Next
        Else
            Dim row As Infragistics.Win.UltraWinGrid.UltraGridRow
            For Each row In ContactSearchAndSelect1.ListContacts1.grdContactList.Rows
                row.Cells("Selected").Value = False
            Next
        End If
        ' Both branches reset the choice to print all, even after every selection has been
        ' cleared.
        rbPrintAll.Checked = True
        rbPrintSelected.Checked = False
    End Sub
#End Region

#Region "Select Report setting"
    Protected Sub PrintSelected(ByVal itemType As String)
        ' Only the "Contact" item type switches printing to selected contacts; any other value is
        ' ignored.
        If itemType = "Contact" Then
            rbPrintSelected.Checked = True
            rbPrintAll.Checked = False
        End If
    End Sub
#End Region

#Region "Member Disposed"
    Private Sub SelectContacts_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Matches the constructor's AddHandler so the shared event no longer calls into this
        ' disposed form.
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportSelectItemEvent, AddressOf PrintSelected
    End Sub


#End Region
End Class
