/*
 * Names for stock categories and stock units in one class: a code column and a text column for
 * each, insert, update and delete names for each, three select names, and four parameters.
 */
namespace BRAROZO.SME.Codes.Resource
{
    public class Stock
    {
        #region Get
        /// <summary>
        /// CategoryCode and UnitCode both return "Code", so reading either one gives identical
        /// text.
        /// </summary>
        public static string CategoryCode
        {
            get { return "Code"; }
        }
        public static string Category
        {
            get { return "Category"; }
        }
        public static string UnitCode
        {
            get { return "Code"; }
        }
        public static string Unit
        {
            get { return "Unit"; }
        }
        public static string InsertStockCat
        {
            get { return "qryInsertRefStockCat"; }
        }
        /// <summary>
        /// The update texts differ in number: "qryUpdateRefStockCats" for categories, but singular
        /// "qryUpdateRefStockUnit" for units.
        /// </summary>
        public static string UpdateStockCat
        {
            get { return "qryUpdateRefStockCats"; }
        }
        public static string DeleteCategory
        {
            get { return "qryDeleteRefStockCat"; }
        }
        public static string DeleteUnit
        {
            get { return "qryDeleteRefStockUnit"; }
        }
        public static string InsertStockUnit
        {
            get { return "qryInsertRefStockUnit"; }
        }
        public static string UpdateStockUnit
        {
            get { return "qryUpdateRefStockUnit"; }
        }
        public static string SelectStockCat
        {
            get { return "qrySelectStockCat"; }
        }
        public static string SelectStockUnit
        {
            get { return "qrySelectStockUnit"; }
        }

        /// <summary>
        /// SelectStockUnit and SelectStockUnits return singular and plural names that differ by one
        /// letter.
        /// </summary>
        public static string SelectStockUnits
        {
            get { return "qrySelectStockUnits"; }
        }
        #endregion
        #region Parameters
        public static string paramCategoryCode
        {
            get { return "psCode"; }
        }
        public static string paramCategory
        {
            get { return "psCategory"; }
        }
        /// <summary>
        /// The category code parameter is "psCode" but the unit code parameter is "pnCode"; they
        /// share the stem Code and differ only in prefix.
        /// </summary>
        public static string paramUnitCode
        {
            get { return "pnCode"; }
        }
        public static string paramUnit
        {
            get { return "psUnit"; }
        }
        #endregion
    }
}
