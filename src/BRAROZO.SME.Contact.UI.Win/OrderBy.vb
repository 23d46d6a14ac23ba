Public Class OrderBy
    Inherits System.Windows.Forms.UserControl

    Dim invSort As New ArrayList

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub OrderBy_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Ascending comes first, matching the "Ascending" text the designer gives cmbSort.
        invSort.Add("Ascending")
        invSort.Add("Descending")

        Me.cmbSort.DataSource = invSort
    End Sub
End Class
