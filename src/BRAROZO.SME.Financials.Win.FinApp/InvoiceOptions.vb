Option Strict On
Option Explicit On

''' <summary>
''' Tools > Options > Invoices: the invoice print mode and stock-level options (BRAROZO.SME.Invoice.UI.Win InvOptions) in
''' a dialog of their own, as Categories shows the contact categories.
''' </summary>
Public Class InvoiceOptions

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private appBookKeeping As BRAROZO.SME.Financials.BusinessLogic.appEngine
    Public Property setAppEngine() As BRAROZO.SME.Financials.BusinessLogic.appEngine
        Get
            Return appBookKeeping
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.BusinessLogic.appEngine)
            appBookKeeping = Value
            If Not appBookKeeping Is Nothing Then
                InvOptions1.setAppEngine = appBookKeeping
            End If
        End Set
    End Property

    Private m_Events As New BRAROZO.SME.Financials.Win.Events.Events

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        ' InvOptions writes its values to the engine when the shared save event is raised; the
        ' engine then stores them in the company file.
        m_Events.FireSaveInvoiceOptionsEvent()
        Try
            appBookKeeping.SaveSessionSettings()
        Catch ex As Exception
            MessageBox.Show("The Invoice Options were not saved.", "Save Invoice Options", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Me.Close()
    End Sub

    Private Sub InvoiceOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.HelpProvider1.HelpNamespace = System.Windows.Forms.Application.StartupPath & "\bkhelp.chm"
        Dim ctrl As System.Windows.Forms.Control
        For Each ctrl In Me.Controls
            Me.HelpProvider1.SetHelpKeyword(ctrl, "invoice_options.htm")
            Me.HelpProvider1.SetHelpNavigator(ctrl, HelpNavigator.Topic)
        Next
    End Sub
End Class
