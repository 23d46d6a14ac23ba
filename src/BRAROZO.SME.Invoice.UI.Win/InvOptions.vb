Imports BRAROZO.SME.UI.Win
Imports BRAROZO.SME.Financials.Win.Events


''' <summary>
''' User control for the invoice print mode and the stock-level options. It loads its values
''' when setAppEngine is assigned and writes them back when the shared save-options event is
''' raised.
''' </summary>
Public Class InvOptions

    Private WithEvents m_Events As New Global.BRAROZO.SME.Financials.Win.Events.Events

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The event is Shared, so it keeps this instance reachable until the Disposed handler
        ' removes the same delegate.
        AddHandler Global.BRAROZO.SME.Financials.Win.Events.Events.OnSaveInvoiceOptionsEvent, AddressOf Save

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private appBookkeeping As Financials.BusinessLogic.appEngine

    Public Property setAppEngine() As Financials.BusinessLogic.appEngine
        Get
            Return appBookkeeping
        End Get
        Set(ByVal Value As Financials.BusinessLogic.appEngine)
            appBookkeeping = Value
            ' Individually is checked by the designer, so only the batch case needs to change
            ' the radio buttons.
            If Not appBookkeeping Is Nothing Then
                If appBookkeeping.PrintInvoicesBatch Then
                    rbIndividually.Checked = False
                    rbBatches.Checked = True
                End If
                chkAutoDecrement.Checked = appBookkeeping.DecrementStockLevels
                chkCheckLevels.Checked = appBookkeeping.CheckStockLevels
            End If
        End Set
    End Property

    ' this function removes any associated Events - if it is not taken care
    ' of, then a null pointer access is caused
    Private Sub InvOptions_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        RemoveHandler Global.BRAROZO.SME.Financials.Win.Events.Events.OnSaveInvoiceOptionsEvent, AddressOf Save
    End Sub

    ''' <summary>
    ''' setAppEngine must be assigned before the save event fires. Save does not check for
    ''' Nothing.
    ''' </summary>
    Protected Sub Save()
        If rbBatches.Checked Then
            appBookkeeping.PrintInvoicesBatch = True
        Else
            appBookkeeping.PrintInvoicesBatch = False
        End If

        appBookkeeping.DecrementStockLevels = chkAutoDecrement.Checked
        appBookkeeping.CheckStockLevels = chkCheckLevels.Checked

    End Sub

End Class
