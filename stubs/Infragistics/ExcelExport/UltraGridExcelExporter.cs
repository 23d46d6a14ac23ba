// Stand-in for Infragistics.Win.UltraWinGrid.ExcelExport.UltraGridExcelExporter (Infragistics WinForms grid): writes the
// grid's shown columns and rows to a file as an Excel 2003 XML workbook (SpreadsheetML), which Excel opens as a sheet.
using System;
using System.ComponentModel;
using System.Globalization;
using System.Linq;
using System.Xml;

namespace Infragistics.Win.UltraWinGrid.ExcelExport
{
    public enum FileLimitBehaviour { ThrowException = 0, TruncateData = 1 }

    public class UltraGridExcelExporter : Component
    {
        private const string Ss = "urn:schemas-microsoft-com:office:spreadsheet";

        public UltraGridExcelExporter() { }

        public FileLimitBehaviour FileLimitBehaviour { get; set; }

        // One row of column captions, then one row per row of band 0 that is not hidden or filtered out.
        public void Export(UltraGrid grid, string fileName)
        {
            UltraGridBand band = grid.DisplayLayout.Bands[0];
            UltraGridColumn[] columns = band.Columns.Cast<UltraGridColumn>().Where(c => !c.Hidden)
                .OrderBy(c => c.Header.VisiblePosition).ThenBy(c => c.Index).ToArray();
            // Only the top-level rows go out in this stub, with no child-band rows under them,
            // unlike the Infragistics exporter, which also writes the rows of child bands.
            UltraGridRow[] rows = grid.Rows.Cast<UltraGridRow>().Where(r => r.IsShown).ToArray();
            if (rows.Length + 1 > 65536 && FileLimitBehaviour == FileLimitBehaviour.ThrowException)
                throw new InvalidOperationException("The grid has more rows than a worksheet holds.");
            var settings = new XmlWriterSettings { Indent = true };
            // This stub writes SpreadsheetML XML whatever the file name's extension, unlike the
            // Infragistics exporter, which builds a workbook and saves it in a binary Excel
            // format.
            using (XmlWriter w = XmlWriter.Create(fileName, settings))
            {
                w.WriteStartDocument();
                w.WriteProcessingInstruction("mso-application", "progid=\"Excel.Sheet\"");
                w.WriteStartElement("Workbook", Ss);
                w.WriteAttributeString("xmlns", "ss", null, Ss);
                w.WriteStartElement("Worksheet", Ss);
                w.WriteAttributeString("Name", Ss, "Sheet1");
                w.WriteStartElement("Table", Ss);
                WriteRow(w, columns.Select(c => (object)c.Header.Caption));
                foreach (UltraGridRow r in rows.Take(65535))
                    WriteRow(w, columns.Select(c => Cell(r.Cells[c])));
                w.WriteEndElement();
                w.WriteEndElement();
                w.WriteEndElement();
                w.WriteEndDocument();
            }
        }

        // Numbers go as numbers; everything else as the text the grid shows.
        private static object Cell(UltraGridCell cell)
        {
            object v = cell.Value;
            if (cell.Column.ValueList == null && (v is decimal || v is double || v is float || v is int || v is long || v is short)) return v;
            return cell.Text;
        }

        private static void WriteRow(XmlWriter w, System.Collections.Generic.IEnumerable<object> values)
        {
            w.WriteStartElement("Row", Ss);
            foreach (object v in values)
            {
                w.WriteStartElement("Cell", Ss);
                w.WriteStartElement("Data", Ss);
                bool number = v is IConvertible && !(v is string);
                w.WriteAttributeString("Type", Ss, number ? "Number" : "String");
                w.WriteString(number ? Convert.ToString(v, CultureInfo.InvariantCulture) : Convert.ToString(v, CultureInfo.CurrentCulture));
                w.WriteEndElement();
                w.WriteEndElement();
            }
            w.WriteEndElement();
        }
    }
}
