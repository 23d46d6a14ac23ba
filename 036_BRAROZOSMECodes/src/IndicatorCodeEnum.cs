namespace BRAROZO.SME.Codes
{
    /// <summary>
    /// VAT indicator codes. Negative values are purchases, zero is unassigned and positive values
    /// are sales; code may test the sign, so keep that split.
    /// </summary>
    public enum IndicatorCodeEnum
    {
        PurchaseService = -2,
        PurchaseGoods = -1,
        Unassigned = 0,
        SalesSupplyOfGoods = 1,
        SalesTriangulatedSupplyOfGoods = 2,
        SalesSupplyOfServices = 3
    }

}
