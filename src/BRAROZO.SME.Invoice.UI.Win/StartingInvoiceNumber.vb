' A small dialog that keeps the starting invoice number typed into its text box, exposes it
' through StartingInvNumber, and closes on OK or Enter.
Imports BRAROZO.SME.Controls.Extended
Partial Public Class StartingInvoiceNumber
    Inherits System.Windows.Forms.Form

	Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private startInvNumber As Integer
    Property StartingInvNumber() As Integer
        Get
            Return startInvNumber
        End Get
        Set(ByVal Number As Integer)
            startInvNumber = Number
        End Set
    End Property

    Private Sub StartInvoiceNumber_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartInvoiceNumber.TextChanged
        Try
            ' Text that CInt cannot convert is ignored, so the field keeps the last number that
            ' did convert, or its earlier value.
            startInvNumber = CInt(StartInvoiceNumber.Text)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    Private Sub StartingInvoiceNumber_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.AcceptButton = btnOK
    End Sub
End Class
