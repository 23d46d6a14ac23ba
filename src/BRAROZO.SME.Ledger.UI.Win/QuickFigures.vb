' Collects two numeric entries and opens the quick figures report with them. Both text boxes share
' one key filter. On OK, the two texts become the parameters of a ReportViewer set to the
' QuickFigures report type and the current application engine, and the windows manager then hosts
' it in a generic form. If no manager was assigned, one is created for the parent form at that
' point.
Imports System.Windows.Forms
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Ledger.UI.Win.Controls.General

Imports BRAROZO.SME.Reports.UI.Win

Public Class QuickFigures

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private mForms As finWindowsManager
    Private connectionString As String
    Private mApplicationEngine As appEngine



#Region " Properties "

    Public Property WindowsManager() As finWindowsManager
        Get
            Return mForms
        End Get
        Set(ByVal Value As finWindowsManager)
            mForms = Value
        End Set
    End Property

    Public Property ApplicationEngine() As appEngine
        Get
            Return mApplicationEngine
        End Get
        Set(ByVal Value As appEngine)
            mApplicationEngine = Value
            If mApplicationEngine IsNot Nothing Then
                ' connectionString is copied from the engine's ConnectionBroker only when an
                ' engine is given, so assigning Nothing keeps the previous string.
                connectionString = mApplicationEngine.ConnectionBroker
            End If
        End Set
    End Property

#End Region

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        Dim digit As Boolean = Char.IsDigit(e.KeyChar)
        Dim point As Boolean = (e.KeyChar = ".")
        point = point AndAlso CType(sender, TextBox).Text.IndexOf("."c) < 0 'Do not add more than one point.

        ' Setting Handled drops the key. Char.IsControl lets keys like Backspace through, so in
        ' "12.5" Backspace works while "a" or a second "." is rejected.
        If Not (digit Or point Or Char.IsControl(e.KeyChar)) Then e.Handled = True
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Dim report As ReportViewer = New ReportViewer
        Dim reportParams As Collection = New Collection
        If mForms Is Nothing Then
            mForms = New finWindowsManager(ParentForm)
        End If
        ' The parameters go in this order, TextBox1 then TextBox2, as raw text, so empty boxes
        ' pass empty strings.
        reportParams.Add(TextBox1.Text)
        reportParams.Add(TextBox2.Text)

        report.reportParameters = reportParams
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

        report.nReportType = ReportViewer.eReportType.QuickFigures
        report.setAppEngine = mApplicationEngine
        report.Dock = DockStyle.Fill

        mForms.CreateForm(report, _
             "Generic", _
             "Report: Quick Figures", _
             GenericForm.genTabs.Introduction, _
             GenericForm.genTabs.AllTabs, _
             "NO GUID", _
             DuplicateFormTypes.AllowDuplicateForms)


    End Sub
End Class
