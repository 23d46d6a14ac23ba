using BRAROZO.SME.Codes;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME.Ledger;
using BRAROZO.SME.Functions;
using System.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Shared;

namespace BRAROZO.SME.Period
{
    /// <summary>
    /// Used to indicate how a report should be output ie, is it a draft or final copy
    /// </summary>
    public enum ReportMode
    {
        /// <summary>
        /// Not a final report
        /// </summary>
        Draft = 1,
        /// <summary>
        /// The final output
        /// </summary>
        Final = 2,
        /// <summary>
        /// Copy of an output
        /// </summary>
        Copy = 3

    }
}
