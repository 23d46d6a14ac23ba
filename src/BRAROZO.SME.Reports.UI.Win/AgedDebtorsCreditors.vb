''' <summary>
''' Two serializable enumerations that classify aged balances, one by contact kind and one by age
''' bucket.
''' </summary>
<Serializable()> public enum AgedContactType
    Debtor
    Creditor
    Both
End Enum


<Serializable()> public enum AgedMonth
    Current
    ThisMonth
    MonthOne
    MonthTwo
    MonthThreePlus
    Unallocated

End Enum
