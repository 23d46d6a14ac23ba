/*
 * Names for EC country codes: the columns Code and Country, five names starting with qry for
 * insert, update, delete and two selects, and two parameters starting with ps.
 */
namespace BRAROZO.SME.Codes.Resource
{
    public class ECCodes
    {
        #region Get
        public static string Code
        {
            get { return "Code"; }
        }
        public static string Country
        {
            get { return "Country"; }
        }
        public static string InsertECCode
        {
            get { return "qryInsertRefECCode"; }
        }
        public static string UpdateECCode
        {
            get { return "qryUpdateRefECCode"; }
        }
        /// <summary>
        /// The delete text keeps Ref after the verb, as the insert and update texts do.
        /// </summary>
        public static string DeleteCode
        {
            get { return "qryDeleteRefECCode"; }
        }
        /// <summary>
        /// SelectECCode returns the name for selecting by code, while SelectECCodeAll returns the
        /// plural name for all rows.
        /// </summary>
        public static string SelectECCode
        {
            get { return "qrySelectECCodeByCode"; }
        }
        public static string SelectECCodeAll
        {
            get { return "qrySelectECCodesAll"; }
        }

        #endregion

        #region Parameters
        public static string paramCode
        {
            get { return "psCode"; }
        }
         
        public static string paramCountry
        {
            get { return "psCountry"; }
        }
        #endregion

    }
}
