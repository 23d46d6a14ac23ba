Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Reports.UI.Win

Public Class TurnoverOptions

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private appBookkeeping As appEngine

#Region "Properties"
    Public Property setAppEngine() As appEngine
        Get
            Return appBookkeeping
        End Get
        Set(ByVal Value As appEngine)
            appBookkeeping = Value
            DateSelector1.setAppEngine = appBookkeeping
        End Set
    End Property
#End Region

    ' The date selector only applies to the Date Range choice.
    Private Sub rbDateRange_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbDateRange.CheckedChanged
        DateSelector1.Enabled = rbDateRange.Checked
    End Sub

End Class
