' Lets the user set how many decimal places (0 to 4) stock prices and quantities use, keeping two
' numeric up/down boxes and a late-bound stock object in step. Each box writes its value onto the
' object and raises a shared change event. LoadStockDP copies the object's values into the boxes
' and should be called after setStockBO.
Imports BRAROZO.SME.Financials.Win.Events
Public Class StockDP
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Because this is Shared, every StockDP instance raises its events through one Events object.
    ''' </summary>
    Public Shared WithEvents m_Events As New Events

    ''' <summary>
    ''' Held as Object, so DPPrices, DPQuantity and StockID are resolved at run time.
    ''' </summary>
    Private mStockBObject As Object
    ''' <summary>
    ''' Set during LoadStockDP so that filling the boxes does not report a user edit through
    ''' FireChangeMadeEvent.
    ''' </summary>
    Private formLoading As Boolean

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Property setStockBO() As Object
        Get
            Return mStockBObject
        End Get
        Set(ByVal Value As Object)
            mStockBObject = Value
        End Set
    End Property

    Private Sub nudPrices_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudPrices.ValueChanged
        If Not mStockBObject Is Nothing Then
            If Not formLoading Then m_Events.FireChangeMadeEvent()
            Dim temp As Integer
            If Len(Me.nudPrices.Text) > 0 Then
                temp = Convert.ToInt32(Me.nudPrices.Value)
                ' An out-of-range value reverts to the stored one. For example, typing 5 with
                ' DPPrices at 2 sets the box back to 2, which re-enters this handler and stores 2.
                If (temp < 0 Or temp > 4) Then
                    Me.nudPrices.Value = mStockBObject.DPPrices
                Else
                    mStockBObject.DPPrices = temp
                End If
            Else
                mStockBObject.DPPrices = 0
            End If
            m_Events.FireStockPriceDPChangeEvent()
        Else
            ' With no stock object bound, only a parent form named CompanyDefaults, in any letter
            ' case, is notified.
            If Me.ParentForm.Name.ToUpper = "COMPANYDEFAULTS" Then
                m_Events.FireStockPriceDPChangeEvent()
            End If
        End If
    End Sub
    Private Sub nudQty_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudQty.ValueChanged
        If Not mStockBObject Is Nothing Then
            If Not formLoading Then m_Events.FireChangeMadeEvent()
            Dim temp As Integer
            If Len(nudQty.Text) > 0 Then
                temp = Convert.ToInt32(Me.nudQty.Value)
                If (temp < 0 Or temp > 4) Then
                    nudQty.Value = mStockBObject.DPQuantity
                Else
                    mStockBObject.DPQuantity = temp
                End If
            Else
                mStockBObject.DPQuantity = 0
            End If
            m_Events.FireStockQtyDPChangeEvent()
        Else
            If Me.ParentForm.Name.ToUpper = "COMPANYDEFAULTS" Then
                m_Events.FireStockQtyDPChangeEvent()
            End If
        End If
    End Sub
    Public Sub LoadStockDP()
        formLoading = True
        If Not mStockBObject Is Nothing Then
            ' A StockID of 0 or less is treated as a new item, so both boxes start at zero.
            If mStockBObject.StockID > 0 Then
                nudPrices.Value = mStockBObject.DPPrices
                nudQty.Value = mStockBObject.DPQuantity
                m_Events.FireStockPriceDPChangeEvent()
                m_Events.FireStockQtyDPChangeEvent()
            Else
                nudPrices.Text = "0"
                nudQty.Text = "0"
            End If
        End If
        formLoading = False
    End Sub

    Private Sub nudQty_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudQty.Leave
        Dim temp As Integer = Convert.ToInt32(Me.nudQty.Value)
    End Sub

    Private Sub nudPrices_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudPrices.Leave
        Dim temp As Integer = Convert.ToInt32(Me.nudPrices.Value)
    End Sub

    Private Sub nudQty_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles nudQty.MouseUp
        Dim temp As Integer = Convert.ToInt32(Me.nudQty.Value)
    End Sub

    Private Sub nudPrices_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles nudPrices.MouseUp
        Dim temp As Integer = Convert.ToInt32(Me.nudPrices.Value)
    End Sub

End Class
