''' <summary>
''' Kinds of day-book report, numbered from 0 in the listed order.
''' </summary>
Public Enum ReportType
    SalesDayBook = 0
    PurchaseDayBook
    ReceiptsDayBook
    PaymentsDayBook
End Enum
