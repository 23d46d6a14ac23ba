Partial Class FixedAssetsPartnerships

    ''' <summary>
    ''' VAT code the fixed asset and partner accounts are saved with: "Non VAT" (5) in the seeded
    ''' VAT codes.
    ''' </summary>
    Public Enum VATCode
        VAT_Ignored = 5
    End Enum

    ''' <summary>
    ''' Chart kinds the code numbering tests for. The chart list (BRAROZO.SME.ChartType, 1 to 12)
    ''' has neither kind, so these values sit outside it.
    ''' </summary>
    Public Enum ChartTypeEnum
        Industry = 101
        Housing_Association = 102
    End Enum

End Class
