' A user control that shows a company's name, contact details, invoice address and VAT codes, plus
' chart type, VAT scheme and nominal format taken from an application engine. The constructor
' subscribes to a shared refresh event. Each raise calls SelChanged, which reads the connection
' from the engine and passes it to SelectionChanged. That method reloads the company and its
' default address from that connection and fills the text boxes. Disabled text box colours are set
' on load and again when the theme-change message arrives.
Imports System.Data.SqlClient
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.Win.WinManager

<CLSCompliant(False)> _
Public Class LoadedCompanyDetails
    Inherits System.Windows.Forms.UserControl

    Private m_Company As BRAROZO.SME.Licensing.Company

    Private m_Events As BRAROZO.SME.Financials.Win.Events.Events

    Public Sub New()

        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Beim Hinzufügen von Initialisierungen nach dem Aufruf InitializeComponent() hinzufügen
        m_Events = New BRAROZO.SME.Financials.Win.Events.Events

        ' The event is shared, so removing first stops this same instance being subscribed twice;
        ' handlers of other instances are not touched.
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnRefreshCompanyOverviewEvent, AddressOf SelChanged
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnRefreshCompanyOverviewEvent, AddressOf SelChanged

    End Sub
    ''' <summary>
    ''' AppEngine is read late-bound, so it must expose ConnectionBroker and be castable to
    ''' appEngine, or a runtime exception is thrown.
    ''' </summary>
    Public Sub SelChanged(ByVal AppEngine As Object)
        SelectionChanged(CStr(AppEngine.ConnectionBroker), CType(AppEngine, BRAROZO.SME.Financials.BusinessLogic.appEngine))
    End Sub

    Public Sub SelectionChanged(ByVal Connect As String, ByVal AppEngine As BRAROZO.SME.Financials.BusinessLogic.appEngine)

        ' Company and defaults are both loaded through the connection string, so each call
        ' reflects the current database state.
        Dim Company As New cCompany(Connect)
        Company.Refresh()

        For Each Add As cAddress In Company.Addresses
            Dim cfs As New CommonContactFuncs(AppEngine, Me.ParentForm)
            cfs.Dispose()
            cfs = Nothing

            Exit For
        Next

        CompName.Text = Company.Name
        PrimaryContact.Text = Company.PrimaryContact
        Web.Text = Company.Web
        Telephone.Text = Company.Telephone
        Fax.Text = Company.Fax
        Email.Text = Company.Email

        'Get address Details
        Dim defaultAddress As cAddress
        ' The default address ID is kept as a text value in the defaults record selected by this
        ' Type and SubType pair.
        Dim Dft As New cDefaults(Connect)
        Dft.Type = 5
        Dft.SubType = 17
        Dft.Refresh()
        Dim dftAdd As String = Dft.DefaultValue
        ' An empty default falls back to the first address. With no addresses, or a default that
        ' matches none, the address boxes keep their previous text.
        If dftAdd.Length > 0 Then
            For Each ca As cAddress In Company.Addresses
                ' The text is converted to Double before comparing, so "12" matches AddressID 12;
                ' a non-numeric value throws here. When several addresses match, the last one
                ' wins.
                If CType(dftAdd, Double) = ca.AddressID Then
                    defaultAddress = ca
                    defaultAddress.IsDefault = True

                    txtInvoiceAddress1.Text = ca.Address1
                    txtInvoiceAddress2.Text = ca.Address2
                    txtInvoiceAddress3.Text = ca.Address3
                    txtInvoiceTown.Text = ca.Town
                    txtInvoiceCounty.Text = ca.County
                    txtInvoicePostcode.Text = ca.Postcode
                    txtInvoiceCountry.Text = ca.Country
                End If
            Next
        Else
            If Company.Addresses.Count > 0 Then
                txtInvoiceAddress1.Text = Company.Addresses(0).address1
                txtInvoiceAddress2.Text = Company.Addresses(0).address2
                txtInvoiceAddress3.Text = Company.Addresses(0).address3
                txtInvoiceTown.Text = Company.Addresses(0).Town
                txtInvoiceCounty.Text = Company.Addresses(0).County
                txtInvoicePostcode.Text = Company.Addresses(0).PostCode
                txtInvoiceCountry.Text = Company.Addresses(0).country
            End If
        End If

        txtVatNumber.Text = Company.VATNumber
        ' EECCode must not be Nothing, or this line throws.
        txtVatEcCode.Text = Company.EECCode.Code

        'Get other interesting stuff, such as VAT scheme etc
        If AppEngine IsNot Nothing Then
            ' Without an engine, the chart, VAT scheme and format boxes keep whatever they showed
            ' before.
            txtChart.Text = CStr(BRAROZO.SME.Functions.Functions.GetChartTypeDescription(AppEngine.ChartType))

            ' The flags are tested in order and the first true one decides. If none is set,
            ' txtVATScheme is left unchanged.
            If AppEngine.StandardVatAccounting Then
                txtVATScheme.Text = "Standard VAT Accounting"
            ElseIf AppEngine.CashAccounting Then
                txtVATScheme.Text = "Cash Accounting"
            ElseIf AppEngine.NonVatRegistered Then
                txtVATScheme.Text = "Non Vat Registered"
            End If

            ' Any format other than Limited is shown as partnership or sole trader.
            If AppEngine.NominalFormat = BRAROZO.SME.NominalFormat.Limited Then
                txtNomFormat.Text = "Limited Company"
            Else
                txtNomFormat.Text = "Partnership / Soletrader"
            End If
        End If

    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        ' Base processing runs first, so the message is fully handled before the colours are
        ' reapplied.
        MyBase.WndProc(m)

        If m.Msg = &H31A Then
            ' visual styles have changed, so set the background colors of the text boxes
            SetTextBackColor()
        End If

    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        MyBase.OnLoad(e)

        ' set the background colors of the text boxes
        SetTextBackColor()

    End Sub

    ''' <summary>
    ''' Only the control's direct children are visited, so text editors inside nested containers are
    ''' not recoloured.
    ''' </summary>
    Private Sub SetTextBackColor()

        ' go through the controls and set background colors of text boxes

        Dim control As Windows.Forms.Control
        Dim type As String

        For Each control In Me.Controls

            type = control.GetType.ToString

            ' The type names must match exactly, so classes derived from UltraTextEditor are
            ' skipped.
            If type = GetType(Infragistics.Win.UltraWinEditors.UltraTextEditor).ToString Then

                CType(control, Infragistics.Win.UltraWinEditors.UltraTextEditor).Appearance.BackColorDisabled = VisualStyles.Colors.TextBackColorDisabled
                CType(control, Infragistics.Win.UltraWinEditors.UltraTextEditor).Appearance.BackColorDisabled2 = VisualStyles.Colors.TextBackColorDisabled

            End If

        Next

    End Sub

End Class
