/*
 * Creates a company through appEngine.NewCompany with the standard limited-company chart and
 * imports the charts. It then compares the nominal combo's rows with the non-empty Code values
 * read straight from StandardLtd.xml. The combo is placed on a form that is shown before
 * setAppEngine is given an engine. Both code lists are sorted, so row order does not matter. The
 * visible grid columns are checked to be Code, then Description.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using BRAROZO.SME;
using BRAROZO.SME.Codes.UI.Win;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Financials.BusinessLogic;
using Infragistics.Win.UltraWinGrid;
using Xunit;

namespace FinApp.Tests
{
    /// <summary>
    /// Codes screens (BRAROZO.SME.Codes.UI.Win): the nominal code picker on a company made by appEngine.NewCompany with
    /// the Standard chart of a limited company.
    /// </summary>
    public class CodesUIWinTests
    {
        static readonly string Bin = Path.GetDirectoryName(typeof(CodesUIWinTests).Assembly.Location);

        [Fact]
        public void NominalCodeComboListsTheChartsCodes()
        {
            string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(dir);
            cCompany company = appEngine.NewCompany(new cCompany(), Path.Combine(dir, "Books.mdb"), "", "", true,
                ChartType.Standard, NominalFormat.Limited, null);
            // The charts are imported into the new company before the combo reads its codes from
            // it.
            appEngine.ImportCharts(company.ConnectionBroker);

            XmlDocument chart = new XmlDocument();
            chart.Load(Path.Combine(Bin, "StandardLtd.xml"));
            // Empty Code elements are dropped and the rest are sorted, so the comparison does not
            // depend on the order in the file.
            List<string> chartCodes = chart.GetElementsByTagName("Code").Cast<XmlNode>()
                .Select(n => n.InnerText).Where(c => c != "").OrderBy(c => c).ToList();

            NomCodeCombo combo = new NomCodeCombo();
            using (Form form = new Form())
            {
                form.Controls.Add(combo);
                form.Show();
                combo.setAppEngine = new appEngine(company.ConnectionBroker, false);

                // AnalysisCode is the grid column that holds each code; its cell text is sorted
                // the same way as the chart list.
                List<string> shown = combo.cmbNomCodes.Rows.Cast<UltraGridRow>()
                    .Select(r => r.Cells["AnalysisCode"].Text).OrderBy(c => c).ToList();
                Assert.NotEmpty(chartCodes);
                Assert.Equal(chartCodes, shown);
                // Only columns that are not hidden count, and their captions must be exactly Code,
                // then Description, in that order.
                Assert.Equal(new[] { "Code", "Description" }, combo.cmbNomCodes.DisplayLayout.Bands[0].Columns
                    .Cast<UltraGridColumn>().Where(c => !c.Hidden).Select(c => c.Header.Caption));
            }
        }
    }
}
