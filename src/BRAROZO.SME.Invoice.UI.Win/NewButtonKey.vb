''' <summary>
''' Key of the New button in the popup tools that the audit trail toolbar takes over.
''' </summary>
Public Enum NewButtonKey
    tbNewButton
End Enum
