' A user control whose three read-only properties report whether the cbCategories, cbBins and
' cbUnits check boxes are ticked; the constructor runs InitializeComponent before those properties
' can read them.
Partial Public Class StockTables
    Inherits System.Windows.Forms.UserControl

    Public ReadOnly Property Categories() As Boolean
        Get
            Return cbCategories.Checked
        End Get
    End Property

    Public ReadOnly Property Bins() As Boolean
        Get
            Return cbBins.Checked
        End Get
    End Property

    Public ReadOnly Property Units() As Boolean
        Get
            Return cbUnits.Checked
        End Get
    End Property

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

End Class
