' Lets the user view and edit five message texts held by an appEngine: the invoice footer, the
' statement narrative and the one-, two- and three-month messages. The engine must be assigned
' through setAppEngine before the form loads, because Load reads the texts from it and Save writes
' them back and persists them.
Imports BRAROZO.SME.Financials.BusinessLogic
Public Class MessagesNarratives
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared by Load and Save; if it is still Nothing when the form loads, Load throws a
    ''' NullReferenceException.
    ''' </summary>
    Private appBookKeeping As appEngine
#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    Public Property setAppEngine() As appEngine
        Get
            Return appBookKeeping
        End Get
        Set(ByVal Value As appEngine)
            appBookKeeping = Value
        End Set
    End Property

    Private Sub MessagesNarratives_Load(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles MyBase.Load

        Dim objControl As Control

        HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"

        ' Me.Controls holds only direct children, so controls nested inside containers get no help
        ' keyword.
        For Each objControl In Me.Controls
            HelpProvider1.SetHelpKeyword(objControl, "options_narratives.htm")
            HelpProvider1.SetHelpNavigator(objControl, HelpNavigator.Topic)
        Next
        txtInvoice.Text = appBookKeeping.InvoiceFooter
        txtNarrative.Text = appBookKeeping.StatementNarrative
        txtOneMonth.Text = appBookKeeping.OneMonthMessage
        txtTwoMonth.Text = appBookKeeping.TwoMonthMessage
        txtThreeMonth.Text = appBookKeeping.ThreeMonthMessage
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles cmdSave.Click
        Dim strErrorMessage As String
        ' The engine is updated before the save is attempted, so after a failed save it still
        ' holds the edited texts in memory.
        appBookKeeping.InvoiceFooter = txtInvoice.Text
        appBookKeeping.StatementNarrative = txtNarrative.Text
        appBookKeeping.OneMonthMessage = txtOneMonth.Text
        appBookKeeping.TwoMonthMessage = txtTwoMonth.Text
        appBookKeeping.ThreeMonthMessage = txtThreeMonth.Text
        Try
            appBookKeeping.SaveSessionSettings()
        Catch ex As Exception
            strErrorMessage = "The save was not successfull."

            MessageBox.Show(strErrorMessage, _
                            "Save Narratives/Messages", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
        End Try
        ' Runs whether or not the save succeeded, so the dialog closes even after the error
        ' message.
        Me.Close()
    End Sub

End Class
