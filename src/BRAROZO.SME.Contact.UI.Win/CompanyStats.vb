' Displays customer, supplier and stock counts and balances in text editors. Callers set
' ConnectionBroker and call RefreshValues, which fetches the figures through GetDatabaseStats and
' writes them to the editors. Setting AppEngine copies its ConnectionBroker into a private field
' that RefreshValues does not read. Disabled editor back colours are reset on load and on each
' system colour change.
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB

Public Class CompanyStats

#Region " Properties "

    Private m_ConnectionBroker As String
    Public Property ConnectionBroker() As String
        Get
            Return m_ConnectionBroker
        End Get
        Set(ByVal Value As String)
            m_ConnectionBroker = Value
        End Set
    End Property

    Private m_AppEngine As appEngine
    Public Property AppEngine() As BRAROZO.SME.Financials.BusinessLogic.appEngine

        Get
            Return m_AppEngine
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.BusinessLogic.appEngine)
            m_AppEngine = Value
            ' The guard lets AppEngine be set to Nothing while keeping the connection string
            ' copied earlier.
            If Not m_AppEngine Is Nothing Then
                m_connectionString = m_AppEngine.ConnectionBroker
            End If
        End Set

    End Property

#End Region

#Region " Methods "

    Public Sub RefreshValues()


        Dim dCustomerBalances As Double
        Dim iCustomers As Integer
        Dim iStock As Integer
        Dim iSuppliers As Integer
        Dim dStockValue As Double
        Dim dSuppliersBalances As Double

        ' The locals start at zero, and whatever they hold after this call is what gets shown,
        ' with ConnectionBroker as the source.
        BRAROZO.SME.Functions.Functions.GetDatabaseStats(ConnectionBroker, iCustomers, iSuppliers, iStock, _
            dCustomerBalances, dSuppliersBalances, dStockValue)

        'populate controls
        txtCustomers.Text = iCustomers.ToString
        txtSuppliers.Text = iSuppliers.ToString
        txtStock.Text = iStock.ToString
        ' "#0.00" gives two decimals and at least one integer digit, so 1234.5 shows "1234.50" and
        ' 0 shows "0.00".
        txtSuppliersBalance.Text = dSuppliersBalances.ToString("#0.00")
        txtCustomersBalance.Text = dCustomerBalances.ToString("#0.00")
        txtStockValue.Text = dStockValue.ToString("#0.00")


    End Sub

#End Region

    Private m_connectionString As String

#Region " Overrided Methods for Colours "

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' The base class handles the message first, then the colours are reapplied.
        MyBase.WndProc(m)
        If m.Msg = VisualStyles.WM_SYSCOLORCHANGE Then
            Me.SetTextBackColor()
        End If
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        Me.SetTextBackColor()
    End Sub

    Private Sub SetTextBackColor()
        Dim c As Control
        Dim sType As String
        Dim cTxt As Infragistics.Win.UltraWinEditors.UltraTextEditor
        For Each c In Me.Controls
            sType = c.GetType.ToString
            ' This is an exact type-name match on direct children only, so subclasses and editors
            ' inside containers are skipped.
            If sType = GetType(Infragistics.Win.UltraWinEditors.UltraTextEditor).ToString Then
                cTxt = c
                cTxt.Appearance.BackColorDisabled = VisualStyles.Colors.TextBackColorDisabled
                cTxt.Appearance.BackColorDisabled2 = VisualStyles.Colors.TextBackColorDisabled
            End If
        Next
    End Sub

#End Region

End Class
