/*
 * Supplies fixed names as static read-only string properties: three column names, five names
 * starting with qry and three parameter names starting with ps. Nothing is stored or shared, so
 * the getters can be read in any order and always give the same text.
 */
namespace BRAROZO.SME.Codes.Resource
{
    public class Category
    {
        #region Get
        public static string Code
        {
            get { return "Code"; }
        }
        public static string Description
        {
            get { return "Description"; }
        }
        /// <summary>
        /// Returns "Category", not the property's own name, so any text matched against it must use
        /// that spelling.
        /// </summary>
        public static string CategoryIndex
        {
            get { return "Category"; }
        }
        public static string InsertCatCode
        {
            get { return "qryInsertRefCatCode"; }
        }
        public static string UpdateCatCode
        {
            get { return "qryUpdateRefCatCode"; }
        }
        public static string DeleteCatCode
        {
            get { return "qryDeleteRefCatCode"; }
        }
        public static string SelectCategoryCodesAll
        {
            get { return "qrySelectCategoryCodesAll"; }
        }
        public static string SelectCategoryCodesByCat
        {
            get { return "qrySelectCategoryCodesByCategory"; }
        }
        #endregion

        #region Parameters
        public static string paramCode
        {
            get { return "psCode"; }
        }
        public static string paramDescription
        {
            get { return "psDesc"; }
        }
        public static string paramCategoryIndex
        {
            get { return "psCategory"; }
        }
        #endregion
    }
}
