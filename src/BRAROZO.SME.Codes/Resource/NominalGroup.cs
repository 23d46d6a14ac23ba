/*
 * Names for nominal groups: the columns Group and Description and one select name. No parameter or
 * write names are defined here.
 */
namespace BRAROZO.SME.Codes.Resource
{
    public class NominalGroup
    {

        #region Get
        public static string Group
        {
            get { return "Group"; }
        }

        public static string Description
        {
            get { return "Description"; }
        }

        public static string SelectNominalGroups
        {
            get { return "qrySelectNominalGroups"; }
        }
        #endregion
    }
}
