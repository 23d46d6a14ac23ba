/*
 * Collects the names for the nominal ledger as static string getters with no stored state. These
 * are column names for account fields and balances, many names starting with qry for insert,
 * update, delete, lists and balance lookups, and parameter names starting with p. The balance
 * lookup names form a grid: plain or Draft, for one account or by group, sub-group and nominal
 * set, each with no period filter, a PeriodYearID filter or a PeriodID filter. Parameters named
 * after the two period IDs and two include flags sit with them.
 */
namespace BRAROZO.SME.Codes.Resource
{
    public class Nominal
    {
        #region Get
        public static string NominalID
        {
            get { return "NominalID"; }
        }
        public static string AnalysisCode1
        {
            get { return "AnalysisCode1"; }
        }

        public static string Description
        {
            get { return "Description"; }
        }

        public static string InUse
        {
            get { return "InUse"; }
        }

        public static string Group
        {
            get { return "Group"; }
        }

        public static string SubGroup
        {
            get { return "SubGroup"; }
        }

        /// <summary>
        /// Returns "Internal" rather than "InternalCode"; its parameter is "pnInternal".
        /// </summary>
        public static string InternalCode
        {
            get { return "Internal"; }
        }

        public static string NominalSet
        {
            get { return "NominalSet"; }
        }

        public static string ControlAccount
        {
            get { return "ControlAccount"; }
        }

        public static string Assigned
        {
            get { return "Assigned"; }
        }

        /// <summary>
        /// VATCode returns "DefaultVATCode", while paramDefaultVATCode returns "pnVATCode", so this
        /// column name and its parameter name do not line up.
        /// </summary>
        public static string VATCode
        {
            get { return "DefaultVATCode"; }
        }

        /// <summary>
        /// Returns "MaxNominalID", which shares its stem with the text of SelectMaxNominal.
        /// </summary>
        public static string MaxNominal
        {
            get { return "MaxNominalID"; }
        }

        public static string Balance
        {
            get { return "Balance"; }
        }

        public static string Rate
        {
            get { return "Rate"; }
        }

        public static string ReconciledBalance
        {
            get { return "ReconciledBalance"; }
        }

        public static string Created
        {
            get { return "Created"; }
        }


        /// <summary>
        /// Only the insert text uses "InsertInto". The delete text is "qryDeleteNominalList",
        /// although the property is called DeleteNominal.
        /// </summary>
        public static string InsertNominalList
        {
            get { return "qryInsertIntoNominalList"; }
        }

        public static string UpdateNominalList
        {
            get { return "qryUpdateNominalList"; }
        }

        public static string SelectMaxNominal
        {
            get { return "qrySelectMaxNominalID"; }
        }

        public static string SelectNominalList
        {
            get { return "qrySelectNominalListAll"; }
        }

        public static string SelectNominalListForCustomers
        {
            get { return "qrySelectNominalListForCustomers"; }
        }

        public static string SelectNominalListForSuppliers
        {
            get { return "qrySelectNominalListForSuppliers"; }
        }

        public static string SelectNominalAccountBalance
        {
            get { return "qrySelectNominalAccountBalance"; }
        }

        /// <summary>
        /// Only the non-draft account balance has a ByEndDate form. The Draft set has just the
        /// plain, PeriodYearID and PeriodID forms.
        /// </summary>
        public static string SelectNominalAccountBalanceByEndDate
        {
            get { return "qrySelectNominalAccountBalanceByEndDate"; }
        }

        public static string SelectNominalAccountBalanceByPeriodYearID
        {
            get { return "qrySelectNominalAccountBalanceByPeriodYearID"; }
        }

        public static string SelectNominalAccountBalanceByPeriodID
        {
            get { return "qrySelectNominalAccountBalanceByPeriodID"; }
        }

        /// <summary>
        /// The property names shorten NominalAccountBalance to NomAccBal and drop By, but the texts
        /// keep By. For example, SelectNomAccBalGroupSubGroupNomSet returns
        /// "qrySelectNomAccBalByGroupSubGroupNomSet".
        /// </summary>
        public static string SelectNomAccBalGroupSubGroupNomSet
        {
            get { return "qrySelectNomAccBalByGroupSubGroupNomSet"; }
        }

        public static string SelectNomAccBalGroupSubGroupNomSetPeriodYearID
        {
            get { return "qrySelectNomAccBalByGroupSubGroupNomSetPeriodYearID"; }
        }

        public static string SelectNomAccBalGroupSubGroupNomSetPeriodID
        {
            get { return "qrySelectNomAccBalByGroupSubGroupNomSetPeriodID"; }
        }

        /// <summary>
        /// Draft forms put Draft directly after qrySelect, as in
        /// "qrySelectDraftNominalAccountBalanceByPeriodID".
        /// </summary>
        public static string SelectDraftNominalAccountBalance
        {
            get { return "qrySelectDraftNominalAccountBalance"; }
        }

        public static string SelectDraftNominalAccountBalanceByPeriodYearID
        {
            get { return "qrySelectDraftNominalAccountBalanceByPeriodYearID"; }
        }

        public static string SelectDraftNominalAccountBalanceByPeriodID
        {
            get { return "qrySelectDraftNominalAccountBalanceByPeriodID"; }
        }

        public static string SelectDraftNomAccBalGroupSubGroupNomSet
        {
            get { return "qrySelectDraftNomAccBalByGroupSubGroupNomSet"; }
        }

        public static string SelectDraftNomAccBalGroupSubGroupNomSetPeriodYearID
        {
            get { return "qrySelectDraftNomAccBalByGroupSubGroupNomSetPeriodYearID"; }
        }

        public static string SelectDraftNomAccBalGroupSubGroupNomSetPeriodID
        {
            get { return "qrySelectDraftNomAccBalByGroupSubGroupNomSetPeriodID"; }
        }

        public static string SelectNominalListActive
        {
            get { return "qrySelectNominalListActive"; }
        }

        public static string SelectNominalListBankAccs
        {
            get { return "qrySelectNominalListBankAccs"; }
        }

        public static string DeleteNominal
        {
            get { return "qryDeleteNominalList"; }
        }

        public static string SelectNominalListByGroupAndBySubGroup
        {
            get { return "qrySelectNominalListByGroupAndBySubGroup"; }
        }

        /// <summary>
        /// Differs from the plain group and sub-group name only by the All suffix, in both the
        /// property and the text.
        /// </summary>
        public static string SelectNominalListByGroupAndBySubGroupAll
        {
            get { return "qrySelectNominalListByGroupAndBySubGroupAll"; }
        }

        public static string SelectNominalListByGroup
        {
            get { return "qrySelectNominalListByGroup"; }
        }

        /// <summary>
        /// The property says NomSet, while the text says NominalSet.
        /// </summary>
        public static string SelectNominalListByNomSet
        {
            get { return "qrySelectNominalListByNominalSet"; }
        }

        /// <summary>
        /// The property ends in ByCode, while the text ends in ByNominalCode.
        /// </summary>
        public static string SelectNominalAccountByCode
        {
            get { return "qrySelectNominalAccountByNominalCode"; }
        }

        public static string SelectDefaultByNominalCode
        {
            get { return "qrySelectDefaultByNominalCode"; }
        }
        #endregion


        #region Parameters
        public static string paramNominalID
        {
            get { return "pnNominalID"; }
        }

        /// <summary>
        /// An account has two key parameters: the ID one starts with pn and this code one starts
        /// with ps.
        /// </summary>
        public static string paramNominalCode
        {
            get { return "psNominalCode"; }
        }

        public static string paramAnalysisCode1
        {
            get { return "psAnalCode1"; }
        }

        public static string paramDescription
        {
            get { return "psDescription"; }
        }

        /// <summary>
        /// paramInUse starts with pbool, while paramAssigned below starts with pb; both prefixes
        /// must be kept as written.
        /// </summary>
        public static string paramInUse
        {
            get { return "pboolInUse"; }
        }

        public static string paramGroup
        {
            get { return "psGroup"; }
        }

        public static string paramSubGroup
        {
            get { return "psSubGroup"; }
        }

        public static string paramInternalCode
        {
            get { return "pnInternal"; }
        }

        public static string paramNominalSet
        {
            get { return "pnNominalSet"; }
        }

        public static string paramControlAccount
        {
            get { return "pnControlAccount"; }
        }

        public static string paramAssigned
        {
            get { return "pbAssigned"; }
        }

        public static string paramDefaultVATCode
        {
            get { return "pnVATCode"; }
        }

        public static string paramPeriodYearID
        {
            get { return "pnPeriodYearID"; }
        }

        public static string paramPeriodID
        {
            get { return "pnPeriodID"; }
        }

        /// <summary>
        /// Both flags use the pbool prefix, like paramInUse, and NominalSubGroup defines the same
        /// two names with identical text.
        /// </summary>
        public static string paramIncBalFwd
        {
            get { return "pboolIncBalFwd"; }
        }

        public static string paramIncYearEndJnls
        {
            get { return "pboolIncYearEndJnls"; }
        }

        public static string paramCreated
        {
            get { return "pdtCreated"; }
        }

        /// <summary>
        /// These two sit in the Parameters region but return names starting with qry, not parameter
        /// names.
        /// </summary>
        public static string SelectNominalRateByNominalID
        {
            get { return "qrySelectNominalRateByNominalID"; }
        }

        public static string SelectNominalRateList
        {
            get { return "qrySelectNominalRateList"; }
        }

        /// <summary>
        /// Returns "pdRate", whereas NominalRate.paramRate returns "pnRate" for a column that is
        /// also named Rate, so the two classes are not interchangeable.
        /// </summary>
        public static string paramRate
        {
            get { return "pdRate"; }
        }
        #endregion
    }
}
