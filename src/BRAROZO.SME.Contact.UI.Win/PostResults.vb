''' <summary>
''' What appEngine.PostBankTransfer returns: 1 when a transfer's date falls in a closed period.
''' </summary>
Public Enum PostResults
    PeriodIsClosed = 1
End Enum
