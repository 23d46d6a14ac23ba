Public Class StockGroupBy
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Starts as Nothing even though None is checked by default, so GroupBy returns Nothing until a
    ''' button is clicked or a value is set.
    ''' </summary>
    Private Grouping As String

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Property GroupBy() As String
        Get
            Return Grouping
        End Get
        Set(ByVal Value As String)
            ' Setting this does not move the radio buttons.
            Grouping = Value
        End Set
    End Property

    Private Sub rbNoGrouping_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbNoGrouping.Click
        Grouping = "None"
    End Sub

    Private Sub rbCategory_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbCategory.Click
        Grouping = "Category"
    End Sub

    Private Sub rbBin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbBin.Click
        Grouping = "Bin"
    End Sub
End Class
