namespace BRAROZO.SME.Invoice
{
    /// <summary>
    /// ECPurchaseValidationResult enumeration. This represents the result of the validation of purchase analysis indicators.
    /// </summary>
    public enum ECPurchaseValidationResult
    {
        /// <summary>
        /// Unassigned is last, so the default value zero is GoodsFlagSet, not Unassigned.
        /// </summary>
        GoodsFlagSet, ServiceFlagSet, Invalid, Unassigned
    }
}
