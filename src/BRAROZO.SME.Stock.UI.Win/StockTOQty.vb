' A Windows Forms user control that shows four stock quantities (AT, LY, TP, TY) in labels and
' lets the host choose how many decimal places they show. The host assigns a stock level object
' through setStockLevelBO and then calls LoadStockTurnover, which fills the labels with two
' decimals. Setting setDPQuantity afterwards reads the label text back and rewrites it with 0 to 4
' decimals. The result depends on call order: loading again after setting the decimals puts the
' labels back to two places. The formatted values are kept only in the label text.
Partial Public Class StockTOQty
    Inherits System.Windows.Forms.UserControl

#Region "Private Variables..."

    ''' <summary>
    ''' Held as Object so it can be either a single cStockLevel or a collection exposing Count() and
    ''' Item(index). Its members are resolved at run time by late binding.
    ''' </summary>
    Private mStockLevelBObject As Object
    Private appFinancials As BRAROZO.SME.Financials.BusinessLogic.appEngine
    Private connectionString As String
    ''' <summary>
    ''' Number of decimal places for the quantity labels. Only 0 to 4 change the display; other
    ''' values leave the labels untouched.
    ''' </summary>
    Private dpQty As Integer

#End Region

#Region "Constructors..."

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region "Properties..."

    Public Property setStockLevelBO() As Object
        Get
            Return mStockLevelBObject
        End Get
        Set(ByVal Value As Object)
            mStockLevelBObject = Value
        End Set
    End Property

    Public Property setDPQuantity() As Integer
        Get
            Return dpQty
        End Get
        Set(ByVal Value As Integer)
            dpQty = Value
            ' Runs after the field is assigned because formatQuantity reads dpQty to choose the
            ' format.
            formatQuantity()
        End Set
    End Property

#End Region

#Region "Methods..."

    Public Sub LoadStockTurnover()
        Dim tempStockLevel As New cStockLevel(connectionString)
        Dim intLoop As Integer, levelCount As Integer

        ' With nothing assigned, the labels keep whatever text they already had.
        If Not mStockLevelBObject Is Nothing Then
            ' Compares the runtime type name without regard to case, so a single cStockLevel is
            ' read directly and anything else is treated as an indexed collection.
            If UCase(mStockLevelBObject.GetType().Name) = "CSTOCKLEVEL" Then

                lblValQtyAT.Text = Format$(mStockLevelBObject.QtyAT, "#0.00")
                lblValQtyLY.Text = Format$(mStockLevelBObject.QtyLY, "#0.00")
                lblValQtyTP.Text = Format$(mStockLevelBObject.QtyTP, "#0.00")
                lblValQtyTY.Text = Format$(mStockLevelBObject.QtyTY, "#0.00")

            Else
                levelCount = mStockLevelBObject.Count()
                ' Each pass overwrites the same four labels, so only the last item's quantities
                ' stay visible. An empty collection gives levelCount 0 and leaves the labels
                ' unchanged.
                For intLoop = 0 To (levelCount - 1)
                    ' Replaces the instance created above with the collection's item at this
                    ' index.
                    tempStockLevel = mStockLevelBObject.Item(intLoop)
                    lblValQtyAT.Text = Format$(tempStockLevel.QtyAT, "#0.00")
                    lblValQtyLY.Text = Format$(tempStockLevel.QtyLY, "#0.00")
                    lblValQtyTP.Text = Format$(tempStockLevel.QtyTP, "#0.00")
                    lblValQtyTY.Text = Format$(tempStockLevel.QtyTY, "#0.00")
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works from the label text rather than the stock object, so decimals dropped by a lower
    ''' setting are not restored. For example, 12.35 set to 0 places becomes 12, and then set to 2
    ''' places becomes 12.00.
    ''' </summary>
    Private Sub formatQuantity()

        Dim dblValue As Double

        Select Case dpQty

            Case 0
                ' 0 decimal places
                If lblValQtyAT.Text.Length > 0 Then
                    ' Empty labels are skipped because converting an empty string to Double raises
                    ' an exception. Non-empty text is converted implicitly, so it must parse as a
                    ' number in the current culture.
                    dblValue = lblValQtyAT.Text
                    ' "#0" rounds to a whole number and keeps at least one digit before the point,
                    ' so 0.4 shows as 0.
                    lblValQtyAT.Text = Format$(dblValue, "#0")
                End If
                If lblValQtyLY.Text.Length > 0 Then
                    dblValue = lblValQtyLY.Text
                    lblValQtyLY.Text = Format$(dblValue, "#0")
                End If
                If lblValQtyTP.Text.Length > 0 Then
                    dblValue = lblValQtyTP.Text
                    lblValQtyTP.Text = Format$(dblValue, "#0")
                End If
                If lblValQtyTY.Text.Length > 0 Then
                    dblValue = lblValQtyTY.Text
                    lblValQtyTY.Text = Format$(dblValue, "#0")
                End If

            Case 1
                ' 1 decimal places
                If lblValQtyAT.Text.Length > 0 Then
                    dblValue = lblValQtyAT.Text
                    lblValQtyAT.Text = Format$(dblValue, "#0.0")
                End If
                If lblValQtyLY.Text.Length > 0 Then
                    dblValue = lblValQtyLY.Text
                    lblValQtyLY.Text = Format$(dblValue, "#0.0")
                End If
                If lblValQtyTP.Text.Length > 0 Then
                    dblValue = lblValQtyTP.Text
                    lblValQtyTP.Text = Format$(dblValue, "#0.0")
                End If
                If lblValQtyTY.Text.Length > 0 Then
                    dblValue = lblValQtyTY.Text
                    lblValQtyTY.Text = Format$(dblValue, "#0.0")
                End If

            Case 2
                ' 2 decimal places
                If lblValQtyAT.Text.Length > 0 Then
                    dblValue = lblValQtyAT.Text
                    lblValQtyAT.Text = Format$(dblValue, "#0.00")
                End If
                If lblValQtyLY.Text.Length > 0 Then
                    dblValue = lblValQtyLY.Text
                    lblValQtyLY.Text = Format$(dblValue, "#0.00")
                End If
                If lblValQtyTP.Text.Length > 0 Then
                    dblValue = lblValQtyTP.Text
                    lblValQtyTP.Text = Format$(dblValue, "#0.00")
                End If
                If lblValQtyTY.Text.Length > 0 Then
                    dblValue = lblValQtyTY.Text
                    lblValQtyTY.Text = Format$(dblValue, "#0.00")
                End If

            Case 3
                ' 3 decimal places
                If lblValQtyAT.Text.Length > 0 Then
                    dblValue = lblValQtyAT.Text
                    lblValQtyAT.Text = Format$(dblValue, "#0.000")
                End If
                If lblValQtyLY.Text.Length > 0 Then
                    dblValue = lblValQtyLY.Text
                    lblValQtyLY.Text = Format$(dblValue, "#0.000")
                End If
                If lblValQtyTP.Text.Length > 0 Then
                    dblValue = lblValQtyTP.Text
                    lblValQtyTP.Text = Format$(dblValue, "#0.000")
                End If
                If lblValQtyTY.Text.Length > 0 Then
                    dblValue = lblValQtyTY.Text
                    lblValQtyTY.Text = Format$(dblValue, "#0.000")
                End If

            ' This is the highest precision handled. A dpQty above 4 or below 0 matches no Case,
            ' so the labels keep their current text.
            Case 4

                ' 4 decimal places
                If lblValQtyAT.Text.Length > 0 Then
                    dblValue = lblValQtyAT.Text
                    lblValQtyAT.Text = Format$(dblValue, "#0.0000")
                End If
                If lblValQtyLY.Text.Length > 0 Then
                    dblValue = lblValQtyLY.Text
                    lblValQtyLY.Text = Format$(dblValue, "#0.0000")
                End If
                If lblValQtyTP.Text.Length > 0 Then
                    dblValue = lblValQtyTP.Text
                    lblValQtyTP.Text = Format$(dblValue, "#0.0000")
                End If
                If lblValQtyTY.Text.Length > 0 Then
                    dblValue = lblValQtyTY.Text
                    lblValQtyTY.Text = Format$(dblValue, "#0.0000")
                End If

        End Select
    End Sub

#End Region

End Class
