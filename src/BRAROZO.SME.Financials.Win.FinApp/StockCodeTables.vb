' Hosts the stock code table editor as a dialog. The caller sets setAppEngine first, which hands
' the engine to the embedded StockCodes1 control. Save lets that control save before the form
' closes, while Cancel closes without saving.
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Stock.UI.Win

Partial Public Class StockCodeTables
    Inherits System.Windows.Forms.Form

    Private WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    Private appBookKeeping As appEngine
    Public Property setAppEngine() As appEngine
        Get
            Return appBookKeeping
        End Get
        Set(ByVal Value As appEngine)
            appBookKeeping = Value
            ' A Nothing engine is stored but not forwarded, so StockCodes1 keeps whatever engine
            ' it already had.
            If Not (appBookKeeping Is Nothing) Then
                Me.StockCodes1.setAppEngine = appBookKeeping
            End If
        End Set
    End Property

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        ' Saving is left to StockCodes1, and the form closes as soon as that call returns.
        StockCodes1.SaveAndClose()
        Me.Close()
    End Sub

End Class
