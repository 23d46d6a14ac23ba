/*
 * Names for discount codes: the columns Code, Percent and Days, four names starting with qry, and
 * one parameter for each column.
 */
namespace BRAROZO.SME.Codes.Resource
{
    public class PSDiscount
    {
        #region Get
        public static string Code
        {
            get { return "Code"; }
        }
        /// <summary>
        /// Percentage returns the shorter "Percent", and its parameter is "pdPercent".
        /// </summary>
        public static string Percentage
        {
            get { return "Percent"; }
        }
        public static string Days
        {
            get { return "Days"; }
        }
        public static string InsertDiscount
        {
            get { return "qryInsertRefPSDiscount"; }
        }
        /// <summary>
        /// The text "qryUpdateRefpsDiscount" has a lower-case ps in the middle, while the insert
        /// text has PS; keep each spelling.
        /// </summary>
        public static string UpdateDiscount
        {
            get { return "qryUpdateRefpsDiscount"; }
        }
        public static string SelectDiscounts
        {
            get { return "qrySelectDiscountCodes"; }
        }
        /// <summary>
        /// DeleteCode returns a delete name ending in DiscountCode, and SelectDiscounts returns
        /// "qrySelectDiscountCodes".
        /// </summary>
        public static string DeleteCode
        {
            get { return "qryDeleteRefDiscountCode"; }
        }

        #endregion

        #region Parameters

        public static string paramCode
        {
            get { return "psCode"; }
        }

        public static string paramPercentage
        {
            get { return "pdPercent"; }
        }

        public static string paramDays
        {
            get { return "pnDays"; }
        }

        #endregion


    }
}
