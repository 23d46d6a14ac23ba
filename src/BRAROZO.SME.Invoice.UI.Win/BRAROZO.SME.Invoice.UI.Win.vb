''' <summary>
''' Declares enums for invoice ledger, invoice format and entry mode, plus an audit-trail subclass
''' carrying a transaction type and total amount.
''' </summary>
Public Enum eInvoiceLedger
    invoiceSales = 0
    invoicePurchase = 1
End Enum

Public Class formattedAuditTrail
    Inherits BRAROZO.SME.Financials.BusinessLogic.auditTrail

    ''' <summary>
    ''' These public fields back the properties below, so direct field access and property access
    ''' read and write the same values.
    ''' </summary>
    Public m_sTransactionType As String
    Public m_TotalAmount As Double


#Region "Properties"
    '''<summary>Gets or sets the transaction type.</summary>
    Public Property sTransactionType() As String
        Get
            Return m_sTransactionType
        End Get
        Set(ByVal Value As String)
            m_sTransactionType = Value
        End Set
    End Property


    '''<summary>Gets or sets the total amount.</summary>
    Public Property TotalAmount() As Double
        Get
            Return m_TotalAmount
        End Get
        Set(ByVal Value As Double)
            m_TotalAmount = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Only forwards the connection string to the base constructor, so the transaction type starts
    ''' as Nothing and the total as 0.
    ''' </summary>
    Public Sub New(ByVal connectString As String)
        MyBase.New(connectString)

    End Sub

End Class

Public Enum eInvoiceFormat
    invoiceTrading = 0
    invoiceService = 1
End Enum

''' <summary>
''' Explicit values 0 to 2 keep the stored integers stable.
''' </summary>
Public Enum eMode
    Mode_Entry = 0
    Mode_Modify = 1
    Mode_Display = 2
End Enum
