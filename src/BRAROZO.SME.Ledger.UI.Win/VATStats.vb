' Shows VAT statistics for the default period. The host must set AppEngine and WindowsManager
' before calling RefreshValues. RefreshValues loads the VAT transaction list and has it work out
' its figures up to the default period's maximum date. It then fills the VAT code list view and
' writes the nine resulting figures into text boxes. Double-clicking a code opens an analysis grid
' that reuses the same loaded transaction list.
Option Explicit On 

Imports System.ComponentModel
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.WinManager

Public Class VATStats

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call

    End Sub

#Region "Class Variables"
    Private m_AppEngine As appEngine
    Private m_oForms As finWindowsManager
    Private m_BusinessObject As Object
    ''' <summary>
    ''' Created once with the form and shared by RefreshValues and the double-click handler, so the
    ''' grid sees whatever the last refresh loaded.
    ''' </summary>
    Dim VATTRansactions As New cVatList
#End Region

#Region "Properties"

    Public Property AppEngine() As appEngine
        Set(ByVal Value As appEngine)
            m_AppEngine = Value
        End Set
        Get
            Return m_AppEngine
        End Get
    End Property

    Public Property WindowsManager() As finWindowsManager
        Set(ByVal Value As finWindowsManager)
            m_oForms = Value
        End Set
        Get
            Return m_oForms
        End Get
    End Property

    Public Property BusinessObject() As Object
        Set(ByVal Value As Object)
            m_BusinessObject = Value
        End Set
        Get
            Return m_BusinessObject
        End Get
    End Property
    Public Sub RefreshValues()

        Dim MyList As New Codes.cVatCodeList
        VATTRansactions.ConnectionBroker = AppEngine.ConnectionBroker
        VATTRansactions.Populate(AppEngine.ConnectionBroker, False, True)
        ' Runs after Populate so the figures are taken from the freshly loaded transactions.
        VATTRansactions.GetVATStats(vatTransPeriod.DefaultPeriodMaxDate)
        MyList.Populate(False, AppEngine.ConnectionBroker)
        ' Leaves a 20-pixel margin inside the panel; the column widths below are fractions of this
        ' width.
        VATCodesLV.Width = Panel1.Width - 20
        VATCodesLV.Height = Panel1.Height - 20
        Me.VATCodesLV.ItemList = MyList
        Me.VATCodesLV.FullRowSelect = True
        ' The fractions add up to 0.99 of the width, e.g. a 500-pixel list gives columns of 40,
        ' 130 and five of 65, totalling 495.
        VATCodesLV.Columns(0).Width = VATCodesLV.Width * 0.08
        VATCodesLV.Columns(1).Width = VATCodesLV.Width * 0.26
        VATCodesLV.Columns(2).Width = VATCodesLV.Width * 0.13
        VATCodesLV.Columns(3).Width = VATCodesLV.Width * 0.13
        VATCodesLV.Columns(4).Width = VATCodesLV.Width * 0.13
        VATCodesLV.Columns(5).Width = VATCodesLV.Width * 0.13
        VATCodesLV.Columns(6).Width = VATCodesLV.Width * 0.13
        ' "#0.00" gives two decimals with no digit grouping, e.g. 0.5 shows as "0.50" and 1234.567
        ' as "1234.57".
        Me.Box1.Text = VATTRansactions.StatsBox1.ToString("#0.00")
        Me.Box2.Text = VATTRansactions.StatsBox2.ToString("#0.00")
        Me.Box3.Text = VATTRansactions.StatsBox3.ToString("#0.00")
        Me.Box4.Text = VATTRansactions.StatsBox4.ToString("#0.00")
        Me.Box5.Text = VATTRansactions.StatsBox5.ToString("#0.00")
        Me.Box6.Text = VATTRansactions.StatsBox6.ToString("#0.00")
        Me.Box7.Text = VATTRansactions.StatsBox7.ToString("#0.00")
        Me.Box8.Text = VATTRansactions.StatsBox8.ToString("#0.00")
        Me.Box9.Text = VATTRansactions.StatsBox9.ToString("#0.00")
    End Sub
#End Region

    Private Sub VATCodesLV_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles VATCodesLV.DoubleClick
        Dim MyForm As New VATCodeAnalysisGrid
        MyForm.VATTrans = VATTRansactions
        ' The first selected row's text is taken as the VAT code and also used in the window
        ' title.
        MyForm.VATCode = VATCodesLV.SelectedItems(0).Text
        m_oForms.CreateForm(MyForm, "Generic", "VAT code " & VATCodesLV.SelectedItems(0).Text & " Transactions ", GenericForm.genTabs.Introduction, GenericForm.genTabs.AllTabs, "NO GUID", BRAROZO.SME.DuplicateFormTypes.None)
    End Sub

    Private Sub VATStats_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The help file is looked up in the folder the application started from.
        HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"
        ' Me.Controls holds only the form's direct children, so controls nested inside panels get
        ' no keyword from this loop.
        For Each c As Control In Me.Controls
            HelpProvider1.SetHelpKeyword(c, "vat_statistics.htm")
            HelpProvider1.SetHelpNavigator(c, System.Windows.Forms.HelpNavigator.Topic)
        Next
        VATCodesLV.Focus()
    End Sub
End Class
