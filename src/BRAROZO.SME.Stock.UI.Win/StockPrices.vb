''' <summary>
''' Edits the cost and sale prices of a stock object through late-bound calls, so that object must
''' expose Cost and SalePrice.
''' </summary>
Public Class StockPrices
    Inherits System.Windows.Forms.UserControl

    Public Shared WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events

    Private mStockBObject As Object
    Private dpPrice As Integer = 2
    Private formLoading As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Setting the stock object also shows its prices.
    ''' </summary>
    Public Property setStockBO() As Object
        Get
            Return mStockBObject
        End Get
        Set(ByVal Value As Object)
            mStockBObject = Value
            LoadStockPrices()
        End Set
    End Property

    ''' <summary>
    ''' Sets the decimal places of both price boxes.
    ''' </summary>
    Public Property setDPPrice() As Integer
        Get
            Return dpPrice
        End Get
        Set(ByVal Value As Integer)
            dpPrice = Value
            Me.txtCostPrice.DecimalPlaces = dpPrice
            Me.txtSalePrice.DecimalPlaces = dpPrice
            LoadStockPrices()
        End Set
    End Property

    Public Sub LoadStockPrices()
        ' Keeps the change-made event from firing while the boxes are filled.
        formLoading = True
        If Not mStockBObject Is Nothing Then
            txtCostPrice.Text = CType(mStockBObject.Cost, Double).ToString
            txtSalePrice.Text = CType(mStockBObject.SalePrice, Double).ToString
        End If
        formLoading = False
    End Sub

    Private Sub txtCostPrice_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCostPrice.TextChanged
        If Not mStockBObject Is Nothing And Not formLoading Then
            If IsNumeric(txtCostPrice.Text) Then
                mStockBObject.Cost = CDbl(txtCostPrice.Text)
            End If
            m_Events.FireChangeMadeEvent()
        End If
    End Sub

    Private Sub txtSalePrice_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSalePrice.TextChanged
        If Not mStockBObject Is Nothing And Not formLoading Then
            If IsNumeric(txtSalePrice.Text) Then
                mStockBObject.SalePrice = CDbl(txtSalePrice.Text)
            End If
            m_Events.FireChangeMadeEvent()
        End If
    End Sub

End Class
