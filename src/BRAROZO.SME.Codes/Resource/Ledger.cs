/*
 * Names for VAT codes: columns for the code, rate and description and four sums, six names
 * starting with qry, and a parameter for each column. Each value is a literal returned by a static
 * getter with no state.
 */
namespace BRAROZO.SME.Codes.Resource
{
    public class Ledger
    {

        #region Get
        public static string VatCode
        {
            get { return "VATCode"; }
        }

        public static string Rate
        {
            get { return "Rate"; }
        }

        /// <summary>
        /// Returns the short "Desc", and paramDescription returns "psDesc"; Nominal.Description
        /// returns "Description" instead.
        /// </summary>
        public static string Description
        {
            get { return "Desc"; }
        }

        /// <summary>
        /// The sums come in out and in pairs, and each has a net form that puts Net in front of the
        /// same stem.
        /// </summary>
        public static string SumOut
        {
            get { return "SumOut"; }
        }

        public static string SumIn
        {
            get { return "SumIn"; }
        }


        public static string NetSumOut
        {
            get { return "NetSumOut"; }
        }

        public static string NetSumIn
        {
            get { return "NetSumIn"; }
        }


        public static string InsertVatCode
        {
            get { return "qryInsertRefVATCode"; }
        }

        public static string UpdateVatCode
        {
            get { return "qryUpdateRefVATCode"; }
        }

        public static string SelectVatCodesAll
        {
            get { return "qrySelectVatCodesAll"; }
        }
        
        public static string SelectVatCodesByCode
        {
            get { return "qrySelectVatCodesByCode"; }
        }

        public static string SelectActiveVatCodes
        {
            get { return "qrySelectActiveVatCodes"; }
        }

        /// <summary>
        /// "qryDeleteRefVatCode" writes Vat in mixed case, while the insert and update texts use
        /// VAT, so any case-sensitive match must keep each spelling.
        /// </summary>
        public static string DeleteVatCode
        {
            get { return "qryDeleteRefVatCode"; }
        }
        #endregion

        #region Parameter

        public static string paramVatCode
        {
            get { return "psVATCode"; }
        }

        public static string paramRate
        {
            get { return "pnRate"; }
        }

        public static string paramDescription
        {
            get { return "psDesc"; }
        }

        public static string paramSumOut
        {
            get { return "pcuSumOut"; }
        }

        /// <summary>
        /// The in-side parameters start with pcur and the out-side ones with pcu: SumIn pairs with
        /// "pcurSumIn" and SumOut with "pcuSumOut". Copy each prefix as shown.
        /// </summary>
        public static string paramSumIn
        {
            get { return "pcurSumIn"; }
        }


        public static string paramNetSumOut
        {
            get { return "pcuNetSumOut"; }
        }

        public static string paramNetSumIn
        {
            get { return "pcurNetSumIn"; }
        }

        #endregion
    }
}
