/*
 * Names for nominal rates: the columns Rate and RateDescription, four names starting with qry and
 * two parameters.
 */
namespace BRAROZO.SME.Codes.Resource
{
    public class NominalRate
    {
        #region Get

        public static string Rate
        {
            get { return "Rate"; }
        }

        public static string RateDescription
        {
            get { return "RateDescription"; }
        }
        public static string InsertNominalRate
        {
            get { return "qryInsertRefNominalRate"; }
        }
        public static string UpdateNominalRate
        {
            // The text says Rates (plural) while the property says Rate, and the two select texts
            // shorten Nominal to Nom.
            get { return "qryUpdateRefNominalRates"; }
        }
        public static string SelectNominalRate
        {
            get { return "qrySelectNomRate"; }
        }
        public static string SelectNominalRates
        {
            get { return "qrySelectNomRates"; }
        }
        #endregion

        #region Parameters
        public static string paramRate
        {
            get { return "pnRate"; }
        }

        /// <summary>
        /// Returns "psDesc", the same text as Ledger.paramDescription and
        /// Category.paramDescription; each class returns its own literal.
        /// </summary>
        public static string paramRateDesc
        {
            get { return "psDesc"; }
        }
        #endregion
    }
}
