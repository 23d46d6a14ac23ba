/*
 * Returns currency names as static strings: the columns CurrCode, CurrDesc and Country, four names
 * starting with qry, and parameters formed by putting ps before each column name.
 */
namespace BRAROZO.SME.Codes.Resource
{
    public class CurrCode
    {
        #region Get
        /// <summary>
        /// Code returns "CurrCode" here, whereas Category.Code and ECCodes.Code return plain
        /// "Code".
        /// </summary>
        public static string Code
        {
            get { return "CurrCode"; }
        }
        public static string Description
        {
            get { return "CurrDesc"; }
        }
        public static string Country
        {
            get { return "Country"; }
        }
        public static string InsertRefCurrCode
        {
            get { return "qryInsertRefCurrCode"; }
        }
        public static string UpdateRefCurrCode
        {
            get { return "qryUpdateRefCurrCode"; }
        }
        public static string DeleteCurrCode
        {
            get { return "qryDeleteRefCurrCode"; }
        }
        /// <summary>
        /// The text is singular, "qrySelectCurrencyCode", while the next getter's text is plural
        /// and ends in All; each text must match exactly.
        /// </summary>
        public static string SelectCurrencyCodes
        {
            get { return "qrySelectCurrencyCode"; }
        }
        public static string SelectCurrencyCodesAll
        {
            get { return "qrySelectCurrencyCodesAll"; }
        }
        #endregion
        #region Parameters
        public static string paramCode
        {
            get { return "psCurrCode"; }
        }
        public static string paramDescription
        {
            get { return "psCurrDesc"; }
        }
        public static string paramCountry
        {
            get { return "psCountry"; }
        }
        #endregion
    }
}
