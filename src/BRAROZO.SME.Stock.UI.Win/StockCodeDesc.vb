''' <summary>
''' Edits the Code and Description of a stock business object that is held as Object and reached
''' through late binding. setStockBO supplies the object, and LoadStockCode copies its values into
''' the two text boxes. After loading, each edit is trimmed, written back to the object and followed
''' by FireChangeMadeEvent on the shared m_Events. Leaving the code box checks the entered code
''' against the stock list read with connectString, but only for an object whose StockID is 0.
''' </summary>
Public Class StockCodeDesc
    Inherits System.Windows.Forms.UserControl

    Public Shared WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

    Private mStockBObject As Object
    ''' <summary>
    ''' mLoading is true while LoadStockCode fills the boxes, so the TextChanged handlers neither
    ''' write back to the object nor fire change events during the load.
    ''' </summary>
    Private mLoading As Boolean
    Public Property setStockBO() As Object
        Get
            Return mStockBObject
        End Get
        Set(ByVal Value As Object)
            mStockBObject = Value

        End Set
    End Property

    Private connectionString As String
    Public Property connectString() As String
        Get
            Return connectionString
        End Get
        Set(ByVal Value As String)
            connectionString = Value
        End Set
    End Property

    Private Sub txtDesc_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDesc.TextChanged
        If Not mStockBObject Is Nothing AndAlso Not mLoading Then
            mStockBObject.Description = Trim(txtDesc.Text)
            m_Events.FireChangeMadeEvent()
        End If
    End Sub

    Private Sub txtCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCode.TextChanged
        If Not mStockBObject Is Nothing AndAlso Not mLoading Then
            ' An empty box clears Code, and the change event fires.
            mStockBObject.Code = Trim(txtCode.Text)
            m_Events.FireChangeMadeEvent()
        End If
    End Sub

    Public Sub LoadStockCode()
        If Not mStockBObject Is Nothing Then
            mLoading = True
            ' The Finally block lowers mLoading even if reading a late-bound property fails, so
            ' later edits still reach the object.
            Try
                txtCode.Text = CType(mStockBObject.Code, String)
                txtDesc.Text = CType(mStockBObject.Description, String)
            Finally
                mLoading = False
            End Try
        End If
    End Sub

    Private Sub StockCodeDesc_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' These limits cap typed input at 30 characters for the code and 50 for the description.
        txtCode.MaxLength = 30
        txtDesc.MaxLength = 50
    End Sub

    Private Sub txtCode_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCode.Leave
        CheckForDuplicates()
    End Sub

    Public Function CheckForDuplicates() As Boolean
        Dim retVal As Boolean
        Dim i As Integer
        Dim oStockList As New cStockList
        Dim oStock As New cStock
        ' An object with a non-zero StockID is never checked, so the method returns False for it.
        If Not mStockBObject Is Nothing AndAlso mStockBObject.StockID = 0 Then
            oStockList.Populate(connectionString)

            ' The loop stops at the first duplicate or at the end of the list. The comparison
            ' trims the box and ignores case, so "abc " typed against a stored "ABC" counts as a
            ' duplicate.
            While Not (retVal Or i = oStockList.Count)
                oStock = CType(oStockList.Item(i), cStock)
                If oStock.Code.ToUpper = txtCode.Text.Trim.ToUpper Then
                    MessageBox.Show("This is a duplicate Stock Code.", "Duplicate Stock Code", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' Clearing the box raises TextChanged, which clears Code and signals a
                    ' change.
                    txtCode.Text = ""
                    txtCode.Focus()
                    retVal = True
                End If
                i += 1
            End While
        End If
        Return retVal
    End Function

End Class
