/*
 * Names for conversion rates between two currencies: four columns, an insert name and an update
 * name starting with qry, and four parameters.
 */
namespace BRAROZO.SME.Codes.Resource
{
    public class CurrConversion
    {
        #region Get
        public static string PrimaryCurrency
        {
            get { return "PrimaryCurrCode"; }
        }
        public static string SecondaryCurrency
        {
            get { return "SecondaryCurrCode"; }
        }
        public static string BuyRate
        {
            get { return "BuyRate"; }
        }
        public static string SellRate
        {
            get { return "SellRate"; }
        }
        public static string InsertRefCurrConversion
        {
            get { return "qryInsertRefCurrConversion"; }
        }
        public static string UpdateRefCurrConversion
        {
            get { return "qryUpdateRefCurrConversion"; }
        }
        #endregion
        #region Parameters
        /// <summary>
        /// The parameter texts number the currencies One and Two instead of saying Primary and
        /// Secondary. So the column PrimaryCurrCode pairs with psCurrCodeOne, and SecondaryCurrCode
        /// pairs with psCurrCodeTwo.
        /// </summary>
        public static string paramPrimaryCurrency
        {
            get { return "psCurrCodeOne"; }
        }
        public static string paramSecondaryCurrency
        {
            get { return "psCurrCodeTwo"; }
        }
        /// <summary>
        /// Both rate parameters start with pd, while the two currency parameters start with ps.
        /// </summary>
        public static string paramBuyRate
        {
            get { return "pdBuyRate"; }
        }
        public static string paramSellRate
        {
            get { return "pdSellRate"; }
        }
        #endregion
    }
}
