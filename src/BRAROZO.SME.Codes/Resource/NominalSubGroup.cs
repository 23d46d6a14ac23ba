/*
 * Names for nominal sub-groups: columns that include a Balance, names starting with qry for
 * sub-group lookups and sub-group balances, and parameters for group, sub-group, period year and
 * two flags. The balance names follow the same plain-or-Draft, PeriodYearID-or-PeriodID pattern as
 * in Nominal, and the flag parameters return the same texts as they do there.
 */
namespace BRAROZO.SME.Codes.Resource
{
    public class NominalSubGroup
    {

        #region Get
        public static string SubGroup
        {
            get { return "SubGroup"; }
        }

        public static string Group
        {
            get { return "Group"; }
        }

        public static string Description
        {
            get { return "Description"; }
        }

        public static string Balance
        {
            get { return "Balance"; }
        }
        public static string SelectNominalSubGroupBalanceByPeriodID
        {
            get { return "qrySelectNominalSubGroupBalanceByPeriodID"; }
        }
        public static string SelectDraftNominalSubGroupBalanceByPeriodID
        {
            get { return "qrySelectDraftNominalSubGroupBalanceByPeriodID"; }
        }
        public static string SelectNominalSubGroupBalanceByPeriodYearID
        {
            get { return "qrySelectNominalSubGroupBalanceByPeriodYearID"; }
        }
        public static string SelectDraftNominalSubGroupBalanceByPeriodYearID
        {
            get { return "qrySelectDraftNominalSubGroupBalanceByPeriodYearID"; }
        }
        public static string SelectNominalSubGroupBalance
        {
            get { return "qrySelectNominalSubGroupBalance"; }
        }

        /// <summary>
        /// The plural SelectNominalSubGroups returns the ByGroup name, while the singular
        /// SelectNominalSubGroup returns the name with no filter suffix.
        /// </summary>
        public static string SelectNominalSubGroups
        {
            get { return "qrySelectNominalSubGroupsByGroup"; }
        }

        public static string SelectNominalSubGroup
        {
            get { return "qrySelectNominalSubGroup"; }
        }

        /// <summary>
        /// The property says Balances, but the text ends in ByGroupAndPeriodYearID and contains no
        /// Balance.
        /// </summary>
        public static string SelectNominalSubGroupsBalances
        {
            get { return "qrySelectNominalSubGroupsByGroupAndPeriodYearID"; }
        }
        #endregion


        #region Parameters
        public static string paramGroup
        {
            get { return "psGroup"; }
        }

        public static string paramSubGroup
        {
            get { return "psSubGroup"; }
        }

        /// <summary>
        /// There are two group parameters: paramGroup returns "psGroup" and this one returns
        /// "psGroupCode".
        /// </summary>
        public static string paramNominalGroup
        {
            get { return "psGroupCode"; }
        }

        public static string paramPeriodYearID
        {
            get { return "pnPeriodYearID"; }
        }

        public static string paramIncBalFwd
        {
            get { return "pboolIncBalFwd"; }
        }

        public static string paramIncYearEndJnls
        {
            get { return "pboolIncYearEndJnls"; }
        }
        #endregion
    }
}
