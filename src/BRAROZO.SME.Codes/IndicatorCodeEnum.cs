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
        SalesSupplyOfServices = 3,

        // The names the callers use for the same codes.
        icPurchaseService = PurchaseService,
        icPurchaseGoods = PurchaseGoods,
        icNone = Unassigned,
        icSalesGoods = SalesSupplyOfGoods,
        icSalesTriGoods = SalesTriangulatedSupplyOfGoods,
        icSalesService = SalesSupplyOfServices,
        PURCHASESERVICE = PurchaseService,
        PURCHASEGOODS = PurchaseGoods,
        NOTDEFINED = Unassigned,
        ecsGOODS = SalesSupplyOfGoods,
        ecsTRIANGULATION = SalesTriangulatedSupplyOfGoods,
        ecsSERVICE = SalesSupplyOfServices,
        None = Unassigned,
        Goods = SalesSupplyOfGoods,
        TriangularGoods = SalesTriangulatedSupplyOfGoods,
        TriangulationGoods = SalesTriangulatedSupplyOfGoods,
        Serv = SalesSupplyOfServices,
        Service = SalesSupplyOfServices,

        // Codes of their own, tested by the invoice lines: a purchase from the EU with no VAT
        // (posted to VAT ledger 10), and lines outside VAT.
        EUPurchaseNoVAT = -3,
        NotTaxable = 4,
        Exempt = 5
    }

}
