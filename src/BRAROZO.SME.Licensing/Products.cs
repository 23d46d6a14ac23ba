using System.Collections.Generic;

namespace BRAROZO.SME.Licensing
{
    /// <summary>
    /// List of products available
    /// </summary>
    public enum Products : int
    {
        /// <summary>Financials</summary>
        Financials = 1,
        /// <summary>PAYE Master</summary>
        PAYEMaster = 2,
        /// <summary>Human Resources</summary>
        HumanResources = 3,
        /// <summary>P11D</summary>
        P11D = 4,
        /// <summary>Fixed Assets</summary>
        FixedAssets = 5
    }
}
