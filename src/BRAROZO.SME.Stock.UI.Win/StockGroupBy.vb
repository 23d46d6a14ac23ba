Public Class StockGroupBy
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Starts as None to match the None button, which is checked by default.
    ''' </summary>
    Private Grouping As String = "None"

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Property GroupBy() As String
        Get
            Return Grouping
        End Get
        Set(ByVal Value As String)
            ' Setting this also moves the radio buttons to match.
            Grouping = Value
            rbNoGrouping.Checked = (Value = "None")
            rbCategory.Checked = (Value = "Category")
            rbBin.Checked = (Value = "Bin")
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
