/*
 * Holds the names tied to counters as static string getters: one per counter column, three names
 * starting with qry and, under Parameters, one name per counter starting with pn or pdt. Each
 * getter returns a literal with no state, so the order of reads does not matter. Column and
 * parameter getters pair up by name, but a few pairs differ in spelling and must be kept exactly
 * as shown.
 */
namespace BRAROZO.SME.Codes.Resource
{
    public class Counters
    {
        #region Get
        public static string LedgerTransNo
        {
            get { return "LedgerTransNo"; }
        }
        public static string SalesCount
        {
            get { return "SalesCount"; }
        }
        public static string PurchCount
        {
            get { return "PurchCount"; }
        }
        public static string BankCount
        {
            get { return "BankCount"; }
        }
        public static string InvoiceNo
        {
            get { return "InvoiceNo"; }
        }

        public static string StockCount
        {
            get { return "StockCount"; }
        }

        public static string PinSlipNo
        {
            get { return "PinSlipNo"; }
        }

        public static string CurrentPeriod
        {
            get { return "CurrentPeriod"; }
        }

        public static string NominalCount
        {
            get { return "NominalCount"; }
        }
        /// <summary>
        /// The property is DEBMode but the text is "DBMode". Its parameter partner is paramDBMode,
        /// which returns "pnDBMode".
        /// </summary>
        public static string DEBMode
        {
            get { return "DBMode"; }
        }

        public static string RemittanceCount
        {
            get { return "RemittanceCount"; }
        }
        /// <summary>
        /// ReviewDate is the only counter whose parameter starts with pdt rather than pn. Its
        /// partner is paramReviewStart, which returns "pdtReviewDate".
        /// </summary>
        public static string ReviewDate
        {
            get { return "ReviewDate"; }
        }
        public static string UpdateRefCounters
        {
            get { return "qryUpdateRefCounters"; }
        }
        /// <summary>
        /// The text uses "InsertInto", while the update name uses plain "Update", so the two names
        /// do not follow one pattern.
        /// </summary>
        public static string InsertRefCounters
        {
            get { return "qryInsertIntoRefCounters"; }
        }
        public static string SelectCounters
        {
            get { return "qrySelectCounters"; }
        }
        #endregion
        #region Parameters
        public static string paramLedgerTransNo
        {
            get { return "pnLedgerTransNo"; }
        }
        public static string paramSalesCount
        {
            get { return "pnSalesCount"; }
        }
        public static string paramPurchCount
        {
            get { return "pnPurchCount"; }
        }
        public static string paramBankCount
        {
            get { return "pnBankCount"; }
        }
        public static string paramInvoiceNo
        {
            get { return "pnInvoiceNo"; }
        }

        public static string paramStockCount
        {
            get { return "pnStockCount"; }
        }

        public static string paramPinSlipNo
        {
            get { return "pnPinSlipNo"; }
        }

        public static string paramCurrentPeriod
        {
            get { return "pnCurrentPeriod"; }
        }

        public static string paramNominalCount
        {
            get { return "pnNominalCount"; }
        }
        public static string paramDBMode
        {
            get { return "pnDBMode"; }
        }
        public static string paramRemittanceCount
        {
            get { return "pnRemittanceCount"; }
        }
        public static string paramReviewStart
        {
            get { return "pdtReviewDate"; }
        }
        #endregion

    }
}
