' Shows four stock turnover figures (the AT, LY, TP and TY values) in labels on a user control and
' controls how many decimal places they show. A caller first assigns a stock level object, or a
' collection of them, through setStockLevelBO and then calls LoadStockTurnover, which always
' writes the values with two decimals. Assigning setDPPrice afterwards reformats the label text in
' place. Setting it before loading has no lasting effect, because the load writes two decimals
' again.
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Stock
Imports BRAROZO.SME.UI.Win
Imports Brarozo.SME.Financials.BusinessLogic

Public Class StockTOVAT
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub
#End Region

#Region "Members"
    ''' <summary>
    ''' Late-bound holder for either one cStockLevel or an indexable collection of them, so its
    ''' members are resolved at run time.
    ''' </summary>
    Dim mStockLevelBObject As Object
    Dim appFinancials As appEngine
    Dim connectionString As String
    ''' <summary>
    ''' Number of decimal places for the labels. Only 0 to 4 are handled, and any other value leaves
    ''' the labels untouched.
    ''' </summary>
    Dim dpPrice As Integer
#End Region

#Region " Properties "

    ''' <summary>
    ''' Only stores the object and does not refresh the labels, so LoadStockTurnover must be called
    ''' afterwards.
    ''' </summary>
    Public Property setStockLevelBO() As Object
        Get
            Return mStockLevelBObject
        End Get
        Set(ByVal value As Object)
            mStockLevelBObject = value
        End Set
    End Property

    ''' <summary>
    ''' Takes effect at once by reformatting whatever the labels currently show.
    ''' </summary>
    Public Property setDPPrice() As Integer
        Get
            Return dpPrice
        End Get
        Set(ByVal Value As Integer)
            dpPrice = Value
            formatPrices()
        End Set
    End Property

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Does nothing when no object has been assigned. An empty collection also leaves the labels as
    ''' they were.
    ''' </summary>
    Public Sub LoadStockTurnover()
        Dim i As Integer
        Dim iCount As Integer
        Dim oStockLevel As New cStockLevel(connectionString)

        If Not mStockLevelBObject Is Nothing Then
            ' Compares type names case-insensitively to tell a single stock level from a
            ' collection.
            If UCase(mStockLevelBObject.GetType().Name) = "CSTOCKLEVEL" Then
                lblValVATAT.Text = Format(mStockLevelBObject.ToAT, "#0.00")
                lblValVATLY.Text = Format(mStockLevelBObject.ToLY, "#0.00")
                lblValVATTP.Text = Format(mStockLevelBObject.ToTP, "#0.00")
                lblValVATTY.Text = Format(mStockLevelBObject.ToTY, "#0.00")
            Else
                ' Each pass overwrites the same four labels, so only the last item's values stay
                ' visible. With three items, the labels show item 2.
                iCount = mStockLevelBObject.Count
                For i = 0 To iCount - 1
                    oStockLevel = mStockLevelBObject.Item(i)
                    lblValVATAT.Text = Format(oStockLevel.ToAT, "#0.00")
                    lblValVATLY.Text = Format(oStockLevel.ToLY, "#0.00")
                    lblValVATTP.Text = Format(oStockLevel.ToTP, "#0.00")
                    lblValVATTY.Text = Format(oStockLevel.ToTY, "#0.00")
                Next i
            End If
        End If
    End Sub
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Works from the displayed text rather than the source values, so precision lost at one
    ''' setting is not recovered. For example, "3.14" becomes "3" at 0 decimals and then "3.00" at 2
    ''' decimals.
    ''' </summary>
    Private Sub formatPrices()
        Dim dValue As Double

        ' Each case applies the same steps to all four labels and differs only in the format mask,
        ' for example "3.14" at 1 decimal becomes "3.1".
        Select Case dpPrice
            Case 0
                ' Empty labels are skipped, because CDbl cannot convert an empty string. This is
                ' the case when the control has not been loaded yet.
                If lblValVATAT.Text.Length > 0 Then
                    dValue = CDbl(lblValVATAT.Text)
                    lblValVATAT.Text = Format(dValue, "#0")
                End If
                If lblValVATLY.Text.Length > 0 Then
                    dValue = CDbl(lblValVATLY.Text)
                    lblValVATLY.Text = Format(dValue, "#0")
                End If
                If lblValVATTP.Text.Length > 0 Then
                    dValue = CDbl(lblValVATTP.Text)
                    lblValVATTP.Text = Format(dValue, "#0")
                End If
                If lblValVATTY.Text.Length > 0 Then
                    dValue = CDbl(lblValVATTY.Text)
                    lblValVATTY.Text = Format(dValue, "#0")
                End If
            Case 1
                If lblValVATAT.Text.Length > 0 Then
                    dValue = CDbl(lblValVATAT.Text)
                    lblValVATAT.Text = Format(dValue, "#0.0")
                End If
                If lblValVATLY.Text.Length > 0 Then
                    dValue = CDbl(lblValVATLY.Text)
                    lblValVATLY.Text = Format(dValue, "#0.0")
                End If
                If lblValVATTP.Text.Length > 0 Then
                    dValue = CDbl(lblValVATTP.Text)
                    lblValVATTP.Text = Format(dValue, "#0.0")
                End If
                If lblValVATTY.Text.Length > 0 Then
                    dValue = CDbl(lblValVATTY.Text)
                    lblValVATTY.Text = Format(dValue, "#0.0")
                End If
            Case 2
                If lblValVATAT.Text.Length > 0 Then
                    dValue = CDbl(lblValVATAT.Text)
                    lblValVATAT.Text = Format(dValue, "#0.00")
                End If
                If lblValVATLY.Text.Length > 0 Then
                    dValue = CDbl(lblValVATLY.Text)
                    lblValVATLY.Text = Format(dValue, "#0.00")
                End If
                If lblValVATTP.Text.Length > 0 Then
                    dValue = CDbl(lblValVATTP.Text)
                    lblValVATTP.Text = Format(dValue, "#0.00")
                End If
                If lblValVATTY.Text.Length > 0 Then
                    dValue = CDbl(lblValVATTY.Text)
                    lblValVATTY.Text = Format(dValue, "#0.00")
                End If
            Case 3
                If lblValVATAT.Text.Length > 0 Then
                    dValue = CDbl(lblValVATAT.Text)
                    lblValVATAT.Text = Format(dValue, "#0.000")
                End If
                If lblValVATLY.Text.Length > 0 Then
                    dValue = CDbl(lblValVATLY.Text)
                    lblValVATLY.Text = Format(dValue, "#0.000")
                End If
                If lblValVATTP.Text.Length > 0 Then
                    dValue = CDbl(lblValVATTP.Text)
                    lblValVATTP.Text = Format(dValue, "#0.000")
                End If
                If lblValVATTY.Text.Length > 0 Then
                    dValue = CDbl(lblValVATTY.Text)
                    lblValVATTY.Text = Format(dValue, "#0.000")
                End If
            Case 4
                If lblValVATAT.Text.Length > 0 Then
                    dValue = CDbl(lblValVATAT.Text)
                    lblValVATAT.Text = Format(dValue, "#0.0000")
                End If
                If lblValVATLY.Text.Length > 0 Then
                    dValue = CDbl(lblValVATLY.Text)
                    lblValVATLY.Text = Format(dValue, "#0.0000")
                End If
                If lblValVATTP.Text.Length > 0 Then
                    dValue = CDbl(lblValVATTP.Text)
                    lblValVATTP.Text = Format(dValue, "#0.0000")
                End If
                If lblValVATTY.Text.Length > 0 Then
                    dValue = CDbl(lblValVATTY.Text)
                    lblValVATTY.Text = Format(dValue, "#0.0000")
                End If
        End Select
    End Sub

#End Region
End Class
