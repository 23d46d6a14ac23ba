// Stand-in for CrystalDecisions.CrystalReports.Engine (Crystal Reports runtime). No layout is
// rendered: a report's .rpt is a placeholder text file that names the tables the report reads, one
// a line ('#' starts a comment, "[name]" starts the tables of the subreport of that name), the
// links between them ("table.column = table.column"; in a subreport, a link to a table of the main
// report keeps the rows that link to a row the main report shows) and the layout's own selection
// ("select:" and its formula). A document keeps what the code gives it: the file or resource it names, the
// parameter values, the record selection formula, the data source (as DataTables), the opened
// subreports, the log-on information and the print options; the rows shown are those the record
// selection and the layout's own selection keep. A table with no data source that ApplyLogOnInfo points at a
// file reads its rows from there when shown: from the company file the saved query (or table) of
// its name, run through the Jet stand-in, or from an XML data file the table of its name. The
// viewer shows these, and PrintToPrinter prints them as plain text through a PrintDocument.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.OleDb;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using CrystalDecisions.Shared;

namespace CrystalDecisions.CrystalReports.Engine
{
	public class ReportDocument : Component
	{
		private string filePath = "";
		private bool isLoaded;
		private string recordSelectionFormula = "";
		private readonly List<KeyValuePair<string, object>> parameterValues = new List<KeyValuePair<string, object>>();
		private readonly List<ReportDocument> subreports = new List<ReportDocument>();
		private string subreportName;
		private ReportDocument mainReport;
		private readonly Dictionary<string, List<string>> layout = new Dictionary<string, List<string>>(StringComparer.OrdinalIgnoreCase);
		private readonly List<string[]> links = new List<string[]>();
		private string layoutSelection = "";
		private Database database = new Database();
		private PrintOptions printOptions = new PrintOptions();
		private ReportDefinition reportDefinition = new ReportDefinition();
		private DataDefinition dataDefinition = new DataDefinition();

		/// <summary>
		/// Records the layout file and lists the tables it names. A missing file is no error: the
		/// report then has no tables until a data source is set.
		/// </summary>
		public void Load(string filename)
		{
			Clear();
			filePath = filename ?? "";
			isLoaded = true;
			ReadLayout(filePath);
		}

		/// <summary>Closes the loaded report: forgets it as Load's Clear does.</summary>
		public void Close()
		{
			Clear();
		}

		/// <summary>The lines of the report ("" in the placeholder) and of each subreport, by name.</summary>
		internal void ReadLayout(string path)
		{
			path = path.Replace('\\', Path.DirectorySeparatorChar);
			if (!File.Exists(path))
				return;
			List<string> lines = new List<string>();
			layout[""] = lines;
			foreach (string text in File.ReadAllLines(path))
			{
				string line = text.Trim();
				if (line.StartsWith("[") && line.EndsWith("]"))
					layout[line.Substring(1, line.Length - 2)] = lines = new List<string>();
				else if (line.Length > 0 && !line.StartsWith("#"))
					lines.Add(line);
			}
			UseLayout(layout[""]);
		}

		/// <summary>A layout's tables, its links (each as table, column, table, column) and its own selection.</summary>
		private void UseLayout(List<string> lines)
		{
			List<string> tables = new List<string>();
			foreach (string line in lines)
				if (line.StartsWith("select:", StringComparison.OrdinalIgnoreCase))
					layoutSelection = line.Substring("select:".Length).Trim();
				else if (line.Contains("="))
				{
					string[] sides = line.Split('=');
					int first = sides[0].IndexOf('.'), second = sides[1].IndexOf('.');
					links.Add(new string[] { sides[0].Substring(0, first).Trim(), sides[0].Substring(first + 1).Trim(),
						sides[1].Substring(0, second).Trim(), sides[1].Substring(second + 1).Trim() });
				}
				else
					tables.Add(line);
			database = new Database(tables);
		}

		public string FilePath
		{
			get { return filePath; }
		}

		public bool IsLoaded
		{
			get { return isLoaded; }
		}

		/// <summary>A layout saved with data is never read, so there is none.</summary>
		public bool HasSavedData
		{
			get { return false; }
		}

		public string RecordSelectionFormula
		{
			get { return recordSelectionFormula; }
			set { recordSelectionFormula = value ?? ""; }
		}

		public Database Database
		{
			get { return database; }
		}

		public PrintOptions PrintOptions
		{
			get { return printOptions; }
		}

		public ReportDefinition ReportDefinition
		{
			get { return reportDefinition; }
		}

		public DataDefinition DataDefinition
		{
			get { return dataDefinition; }
		}

		/// <summary>A value set again under the same name replaces the earlier one.</summary>
		public void SetParameterValue(string name, object val)
		{
			int index = parameterValues.FindIndex(p => string.Equals(p.Key, name, StringComparison.OrdinalIgnoreCase));
			if (index >= 0)
				parameterValues[index] = new KeyValuePair<string, object>(name, val);
			else
				parameterValues.Add(new KeyValuePair<string, object>(name, val));
			dataDefinition.ParameterFields.Named(name);
		}

		/// <summary>
		/// Takes a DataSet, a DataTable or DataView, or a list of objects (one column per public
		/// property); the rows are copied, as the report reads them at this point. The tables of a
		/// DataSet go to the report's tables of their names, else in order; any other source to its
		/// first table. A report with no tables takes the source's tables as they are.
		/// </summary>
		public void SetDataSource(object dataSource)
		{
			List<DataTable> tables = new List<DataTable>();
			if (dataSource is DataSet)
			{
				foreach (DataTable table in ((DataSet)dataSource).Tables)
					tables.Add(table.Copy());
			}
			else if (dataSource is DataTable)
				tables.Add(((DataTable)dataSource).Copy());
			else if (dataSource is DataView)
				tables.Add(((DataView)dataSource).ToTable());
			else if (dataSource is IEnumerable)
				tables.Add(TableFromList((IEnumerable)dataSource));
			else
				throw new ArgumentException("Unsupported data source: " + (dataSource == null ? "null" : dataSource.GetType().FullName));
			if (database.Tables.Count == 0)
			{
				database = new Database(tables);
				return;
			}
			for (int i = 0; i < tables.Count && i < database.Tables.Count; i++)
			{
				Table named = database.Tables.Find(tables[i].TableName);
				(dataSource is DataSet && named != null ? named : database.Tables[i]).Data = tables[i];
			}
		}

		private static DataTable TableFromList(IEnumerable list)
		{
			PropertyDescriptorCollection properties = ListBindingHelper.GetListItemProperties(list);
			DataTable table = new DataTable(ListBindingHelper.GetListItemType(list).Name);
			foreach (PropertyDescriptor property in properties)
			{
				Type type = Nullable.GetUnderlyingType(property.PropertyType) ?? property.PropertyType;
				table.Columns.Add(property.Name, type.IsEnum ? typeof(string) : type);
			}
			foreach (object item in list)
			{
				DataRow row = table.NewRow();
				foreach (PropertyDescriptor property in properties)
				{
					object value = property.GetValue(item);
					row[property.Name] = value == null ? DBNull.Value : (value is Enum ? value.ToString() : value);
				}
				table.Rows.Add(row);
			}
			return table;
		}

		/// <summary>The same name gives the same subreport document.</summary>
		public ReportDocument OpenSubreport(string subreportName)
		{
			foreach (ReportDocument open in subreports)
				if (string.Equals(open.subreportName, subreportName, StringComparison.OrdinalIgnoreCase))
					return open;
			ReportDocument subreport = new ReportDocument();
			subreport.subreportName = subreportName;
			subreport.mainReport = this;
			subreport.filePath = filePath;
			subreport.isLoaded = true;
			List<string> lines;
			if (layout.TryGetValue(subreportName, out lines))
				subreport.UseLayout(lines);
			subreports.Add(subreport);
			return subreport;
		}

		/// <summary>
		/// Prints the report's content as text; start and end page 0 print every page. With no
		/// printer installed the pages are drawn on A4-sized bitmaps and dropped.
		/// </summary>
		public void PrintToPrinter(int nCopies, bool collated, int startPageN, int endPageN)
		{
			string[] lines = ToText().Split('\n');
			int fromPage = Math.Max(1, startPageN);
			int toPage = endPageN > 0 ? endPageN : int.MaxValue;
			int next = 0;
			int page = 1;
			using (Font font = new Font(FontFamily.GenericMonospace, 8f))
			using (PrintDocument document = new PrintDocument())
			{
				PrintPageEventHandler printPage = (sender, e) =>
				{
					float lineHeight = font.GetHeight(e.Graphics);
					int perPage = Math.Max(1, (int)(e.MarginBounds.Height / lineHeight));
					for (; page < fromPage && next < lines.Length; page++)
						next += perPage;
					float y = e.MarginBounds.Top;
					for (int i = 0; i < perPage && next < lines.Length; i++, next++)
					{
						e.Graphics.DrawString(lines[next], font, Brushes.Black, e.MarginBounds.Left, y);
						y += lineHeight;
					}
					e.HasMorePages = next < lines.Length && page < toPage;
					page++;
				};
				if (document.PrinterSettings.IsValid)
				{
					document.DocumentName = DisplayName;
					document.PrinterSettings.Copies = (short)Math.Max(1, nCopies);
					document.PrinterSettings.Collate = collated;
					printOptions.ApplyTo(document);
					document.PrintPage += printPage;
					document.Print();
					return;
				}
				Rectangle pageBounds = new Rectangle(0, 0, 827, 1169);
				PageMargins margins = printOptions.PageMargins;
				Rectangle marginBounds = Rectangle.FromLTRB(margins.leftMargin * 100 / 1440, margins.topMargin * 100 / 1440,
					pageBounds.Width - margins.rightMargin * 100 / 1440, pageBounds.Height - margins.bottomMargin * 100 / 1440);
				PrintPageEventArgs args;
				do
				{
					using (Bitmap bitmap = new Bitmap(pageBounds.Width, pageBounds.Height))
					using (Graphics graphics = Graphics.FromImage(bitmap))
					{
						args = new PrintPageEventArgs(graphics, marginBounds, pageBounds, null);
						printPage(this, args);
					}
				} while (args.HasMorePages);
			}
		}

		/// <summary>Forgets the layout, values, data and subreports.</summary>
		private void Clear()
		{
			filePath = "";
			isLoaded = false;
			recordSelectionFormula = "";
			parameterValues.Clear();
			subreports.Clear();
			layout.Clear();
			links.Clear();
			layoutSelection = "";
			database = new Database();
			printOptions = new PrintOptions();
			reportDefinition = new ReportDefinition();
			dataDefinition = new DataDefinition();
		}

		internal virtual string DisplayName
		{
			get
			{
				if (subreportName != null)
					return subreportName;
				return filePath.Length > 0 ? Path.GetFileName(filePath.Replace('\\', '/')) : GetType().Name;
			}
		}

		internal IList<KeyValuePair<string, object>> ParameterValues
		{
			get { return parameterValues; }
		}

		/// <summary>The table's rows in the order of the report's groups and sort fields.</summary>
		internal DataView SortedView(DataTable table)
		{
			DataView view = new DataView(table);
			view.Sort = dataDefinition.SortExpression(table);
			return view;
		}

		internal IList<ReportDocument> Subreports
		{
			get { return subreports; }
		}

		/// <summary>
		/// The table's rows that the record selection formula and the layout's own selection keep,
		/// all its rows where there is neither. The report's records are its tables' rows joined on
		/// the layout's links, in the layout's order (a row with no row to link to keeps its record,
		/// the other table's fields empty; tables with no link are crossed); a row is kept when a
		/// record it is in is selected.
		/// </summary>
		internal DataTable Rows(Table table)
		{
			List<string> formulas = new List<string>();
			foreach (string formula in new string[] { recordSelectionFormula, layoutSelection })
				if (formula.Trim().Length > 0)
					formulas.Add("(" + formula + ")");
			if (formulas.Count == 0)
				return LinkedToMain(table);
			SelectionFormula selection = new SelectionFormula(string.Join(" AND ", formulas.ToArray()), Parameter);
			List<Table> tables = new List<Table>();
			List<DataTable> data = new List<DataTable>();
			foreach (Table each in database.Tables)
			{
				tables.Add(each);
				data.Add(LinkedToMain(each));
			}
			List<DataRow[]> records = new List<DataRow[]> { new DataRow[tables.Count] };
			for (int i = 0; i < tables.Count; i++)
			{
				// The rows by their value in the table's first link to a table before it, so that a
				// record finds at once the rows that may link to it.
				string[] first = links.Find(l => (Same(l[0], tables[i].Name) && Before(tables, l[2], i)) || (Same(l[2], tables[i].Name) && Before(tables, l[0], i)));
				int side = first != null && Same(first[0], tables[i].Name) ? 0 : 2;
				int other = first == null ? -1 : tables.FindIndex(t => Same(t.Name, first[2 - side]));
				Dictionary<string, List<DataRow>> byKey = new Dictionary<string, List<DataRow>>();
				foreach (DataRow row in data[i].Rows)
				{
					string key = first == null ? "" : Key(row[first[side + 1]]);
					if (!byKey.ContainsKey(key))
						byKey[key] = new List<DataRow>();
					byKey[key].Add(row);
				}
				List<DataRow[]> joined = new List<DataRow[]>();
				foreach (DataRow[] record in records)
				{
					int before = joined.Count;
					List<DataRow> candidates;
					string wanted = first == null ? "" : record[other] == null ? null : Key(record[other][first[3 - side]]);
					if (wanted != null && byKey.TryGetValue(wanted, out candidates))
						foreach (DataRow row in candidates)
							if (Linked(tables, record, i, row))
							{
								DataRow[] with = (DataRow[])record.Clone();
								with[i] = row;
								joined.Add(with);
							}
					if (joined.Count == before)
						joined.Add(record);
				}
				records = joined;
			}
			int index = tables.IndexOf(table);
			HashSet<DataRow> kept = new HashSet<DataRow>();
			foreach (DataRow[] record in records)
				if (record[index] != null && selection.Selects((name, column) => Field(tables, data, record, name, column)))
					kept.Add(record[index]);
			DataTable rows = data[index].Clone();
			foreach (DataRow row in data[index].Rows)
				if (kept.Contains(row))
					rows.ImportRow(row);
			return rows;
		}

		/// <summary>The table's rows; in a subreport, those that link to a row the main report shows on each link to a main report's table.</summary>
		private DataTable LinkedToMain(Table table)
		{
			DataTable rows = table.Read();
			foreach (string[] link in links)
				for (int side = 0; side < 4; side += 2)
				{
					Table main = mainReport == null || database.Tables.Find(link[2 - side]) != null ? null : mainReport.database.Tables.Find(link[2 - side]);
					if (main == null || !Same(table.Name, link[side]))
						continue;
					HashSet<string> shown = new HashSet<string>();
					foreach (DataRow row in mainReport.Rows(main).Rows)
						shown.Add(Key(row[link[3 - side]]));
					DataTable linked = rows.Clone();
					foreach (DataRow row in rows.Rows)
						if (shown.Contains(Key(row[link[side + 1]])))
							linked.ImportRow(row);
					rows = linked;
				}
			return rows;
		}

		private static bool Same(string name, string other)
		{
			return string.Equals(name, other, StringComparison.OrdinalIgnoreCase);
		}

		private static bool Before(List<Table> tables, string name, int i)
		{
			int index = tables.FindIndex(t => Same(t.Name, name));
			return index >= 0 && index < i;
		}

		/// <summary>A linked value as the link compares it: text ignoring case, numbers as written.</summary>
		private static string Key(object value)
		{
			return value is string ? ((string)value).ToUpperInvariant() : Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture);
		}

		/// <summary>Whether the row of table i matches the record's rows of the tables before it on each link between them.</summary>
		private bool Linked(List<Table> tables, DataRow[] record, int i, DataRow row)
		{
			foreach (string[] link in links)
				for (int side = 0; side < 4; side += 2)
				{
					int other = tables.FindIndex(t => Same(t.Name, link[2 - side]));
					if (!Same(tables[i].Name, link[side]) || other < 0 || other >= i)
						continue;
					if (record[other] == null || !SelectionFormula.Compares(row[link[side + 1]], "=", record[other][link[3 - side]]))
						return false;
				}
			return true;
		}

		/// <summary>A field of the record: empty where the record has no row of that table.</summary>
		private static object Field(List<Table> tables, List<DataTable> data, DataRow[] record, string name, string column)
		{
			int index = tables.FindIndex(t => Same(t.Name, name));
			if (index < 0 || !data[index].Columns.Contains(column))
				throw new ArgumentException("The record selection names the field {" + name + "." + column + "}, which the report's tables do not have.");
			return record[index] == null ? DBNull.Value : record[index][column];
		}

		/// <summary>The value set for a parameter, empty where none is.</summary>
		private object Parameter(string name)
		{
			int index = parameterValues.FindIndex(p => string.Equals(p.Key, name, StringComparison.OrdinalIgnoreCase));
			return index < 0 || parameterValues[index].Value == null ? DBNull.Value : parameterValues[index].Value;
		}

		/// <summary>The content as text: name, parameters, selection formula, then each table.</summary>
		internal string ToText()
		{
			StringBuilder text = new StringBuilder();
			AppendText(text);
			return text.ToString();
		}

		private void AppendText(StringBuilder text)
		{
			text.Append(DisplayName).Append('\n');
			foreach (KeyValuePair<string, object> parameter in parameterValues)
				text.Append(parameter.Key).Append(" = ").Append(Convert.ToString(parameter.Value)).Append('\n');
			if (recordSelectionFormula.Length > 0)
				text.Append("Record selection: ").Append(recordSelectionFormula).Append('\n');
			foreach (Table table in database.Tables)
			{
				DataTable data = Rows(table);
				if (data.Columns.Count == 0)
					continue;
				text.Append('\n').Append(table.Name).Append('\n');
				List<string> cells = new List<string>();
				foreach (DataColumn column in data.Columns)
					cells.Add(column.ColumnName);
				text.Append(string.Join("\t", cells.ToArray())).Append('\n');
				foreach (DataRowView row in SortedView(data))
				{
					cells.Clear();
					foreach (object value in row.Row.ItemArray)
						cells.Add(Convert.ToString(value));
					text.Append(string.Join("\t", cells.ToArray())).Append('\n');
				}
			}
			foreach (ReportDocument subreport in subreports)
			{
				text.Append('\n');
				subreport.AppendText(text);
			}
		}
	}

	/// <summary>
	/// Base of the compiled report classes; the layout is named by ResourceName. The compiled
	/// classes carry their layout with them: here the placeholder of that name beside the class's
	/// assembly.
	/// </summary>
	public abstract class ReportClass : ReportDocument
	{
		protected ReportClass()
		{
			ReadLayout(Path.Combine(Path.GetDirectoryName(GetType().Assembly.Location), ResourceName));
		}

		public abstract string ResourceName { get; set; }

		internal override string DisplayName
		{
			get { return FilePath.Length > 0 ? base.DisplayName : ResourceName; }
		}
	}

	public class Database
	{
		private readonly Tables tables;

		internal Database() : this(new List<DataTable>())
		{
		}

		internal Database(IList<DataTable> data)
		{
			tables = new Tables(data);
		}

		internal Database(IList<string> names)
		{
			tables = new Tables(new List<DataTable>());
			foreach (string name in names)
				tables.Find(name, true);
		}

		public Tables Tables
		{
			get { return tables; }
		}
	}

	/// <summary>The tables the layout names, or one per DataTable of a data source set on no layout.</summary>
	public class Tables : IEnumerable
	{
		private readonly List<Table> tables = new List<Table>();

		internal Tables(IList<DataTable> data)
		{
			foreach (DataTable table in data)
				tables.Add(new Table(table.TableName, table));
		}

		public int Count
		{
			get { return tables.Count; }
		}

		public Table this[int index]
		{
			get { return tables[index]; }
		}

		/// <summary>A table the layout or data source did not bring is made, empty, as it is named.</summary>
		public Table this[string tableName]
		{
			get { return Find(tableName, true); }
		}

		internal Table Find(string tableName, bool make = false)
		{
			Table table = tables.Find(t => string.Equals(t.Name, tableName, StringComparison.OrdinalIgnoreCase));
			if (table == null && make)
			{
				table = new Table(tableName, null);
				tables.Add(table);
			}
			return table;
		}

		public IEnumerator GetEnumerator()
		{
			return tables.GetEnumerator();
		}
	}

	public class Table
	{
		private readonly FieldDefinitions fields = new FieldDefinitions();
		private TableLogOnInfo logOnInfo = new TableLogOnInfo();

		internal Table(string name, DataTable data)
		{
			Name = name;
			Data = data;
		}

		public FieldDefinitions Fields
		{
			get { return fields; }
		}

		internal string Name { get; }

		/// <summary>The rows of the data source set, or null.</summary>
		internal DataTable Data { get; set; }

		/// <summary>
		/// The data source's rows; with none, those of the file the log-on information points
		/// at, read now; with neither, no rows.
		/// </summary>
		internal DataTable Read()
		{
			string server = logOnInfo.ConnectionInfo.ServerName;
			if (Data != null || server.Length == 0)
				return Data ?? new DataTable(Name);
			if (server.Trim().EndsWith(".xml", StringComparison.OrdinalIgnoreCase))
			{
				DataSet file = new DataSet();
				file.ReadXml(server.Trim().Replace('\\', Path.DirectorySeparatorChar));
				return file.Tables.Contains(Name) ? file.Tables[Name] : new DataTable(Name);
			}
			DataTable rows = new DataTable(Name);
			using (OleDbConnection connection = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + server))
				new OleDbDataAdapter(new OleDbCommand(Name, connection)).Fill(rows);
			return rows;
		}

		/// <summary>A copy: changes count once given to ApplyLogOnInfo.</summary>
		public TableLogOnInfo LogOnInfo
		{
			get
			{
				TableLogOnInfo copy = new TableLogOnInfo();
				copy.ConnectionInfo.ServerName = logOnInfo.ConnectionInfo.ServerName;
				return copy;
			}
		}

		public void ApplyLogOnInfo(TableLogOnInfo logonInfo)
		{
			TableLogOnInfo applied = new TableLogOnInfo();
			applied.ConnectionInfo.ServerName = logonInfo.ConnectionInfo.ServerName;
			logOnInfo = applied;
		}
	}

	public class PrintOptions
	{
		private PageMargins pageMargins;

		public Shared.PaperSize PaperSize { get; set; }

		public PageMargins PageMargins
		{
			get { return pageMargins; }
		}

		public void ApplyPageMargins(PageMargins margins)
		{
			if (margins.leftMargin < 0 || margins.topMargin < 0 || margins.rightMargin < 0 || margins.bottomMargin < 0)
				throw new ArgumentOutOfRangeException("margins", "Page margins cannot be negative.");
			pageMargins = margins;
		}

		/// <summary>Margins go from twips to hundredths of an inch.</summary>
		internal void ApplyTo(PrintDocument document)
		{
			PageSettings page = document.DefaultPageSettings;
			page.Margins = new Margins(pageMargins.leftMargin * 100 / 1440, pageMargins.rightMargin * 100 / 1440,
				pageMargins.topMargin * 100 / 1440, pageMargins.bottomMargin * 100 / 1440);
			if (PaperSize == Shared.PaperSize.PaperA4)
			{
				System.Drawing.Printing.PaperSize a4 = null;
				if (document.PrinterSettings.IsValid)
					foreach (System.Drawing.Printing.PaperSize size in document.PrinterSettings.PaperSizes)
						if (size.Kind == PaperKind.A4)
							a4 = size;
				page.PaperSize = a4 ?? new System.Drawing.Printing.PaperSize("A4", 827, 1169);
			}
		}
	}

	/// <summary>Sections are made as the code names them, since no layout lists them.</summary>
	public class ReportDefinition
	{
		private readonly Sections sections = new Sections();

		public Sections Sections
		{
			get { return sections; }
		}
	}

	public class Sections
	{
		private readonly List<Section> sections = new List<Section>();

		public Section this[int index]
		{
			get
			{
				while (sections.Count <= index)
					sections.Add(new Section(null));
				return sections[index];
			}
		}

		public Section this[string sectionName]
		{
			get
			{
				Section section = sections.Find(s => s.Name == sectionName);
				if (section == null)
				{
					section = new Section(sectionName);
					sections.Add(section);
				}
				return section;
			}
		}
	}

	public class Section
	{
		private readonly ReportObjects reportObjects = new ReportObjects();

		internal Section(string name)
		{
			Name = name;
		}

		internal string Name { get; }

		public ReportObjects ReportObjects
		{
			get { return reportObjects; }
		}
	}

	public class ReportObjects
	{
		private readonly Dictionary<string, ReportObject> objects = new Dictionary<string, ReportObject>();

		public ReportObject this[string name]
		{
			get
			{
				ReportObject reportObject;
				if (!objects.TryGetValue(name, out reportObject))
				{
					reportObject = new ReportObject();
					objects.Add(name, reportObject);
				}
				return reportObject;
			}
		}
	}

	public class ReportObject
	{
		public int Width { get; set; }
		public int Height { get; set; }
	}

	public class DataDefinition
	{
		private readonly ParameterFieldDefinitions parameterFields = new ParameterFieldDefinitions();
		private readonly SortFields sortFields = new SortFields();
		private readonly Groups groups = new Groups();

		public ParameterFieldDefinitions ParameterFields
		{
			get { return parameterFields; }
		}

		public SortFields SortFields
		{
			get { return sortFields; }
		}

		public Groups Groups
		{
			get { return groups; }
		}

		/// <summary>Group fields first, then sort fields, as a DataView sort over the columns present.</summary>
		internal string SortExpression(DataTable table)
		{
			List<string> keys = new List<string>();
			foreach (Group group in groups.All)
				if (group.ConditionField != null && table.Columns.Contains(group.ConditionField.Name))
					keys.Add("[" + group.ConditionField.Name + "]");
			foreach (SortField sortField in sortFields.All)
				if (sortField.Field != null && table.Columns.Contains(sortField.Field.Name))
					keys.Add("[" + sortField.Field.Name + "]" + (sortField.SortDirection == SortDirection.DescendingOrder ? " DESC" : ""));
			return string.Join(", ", keys.ToArray());
		}
	}

	/// <summary>The fields of a table, made as the code names them.</summary>
	public class FieldDefinitions
	{
		private readonly Dictionary<string, FieldDefinition> fields = new Dictionary<string, FieldDefinition>(StringComparer.OrdinalIgnoreCase);

		public FieldDefinition this[string fieldName]
		{
			get
			{
				FieldDefinition field;
				if (!fields.TryGetValue(fieldName, out field))
				{
					field = new FieldDefinition(fieldName);
					fields.Add(fieldName, field);
				}
				return field;
			}
		}
	}

	public class FieldDefinition
	{
		internal FieldDefinition(string name)
		{
			Name = name;
		}

		internal string Name { get; }
	}

	public class SortFields
	{
		private readonly List<SortField> sortFields = new List<SortField>();

		public SortField this[int index]
		{
			get
			{
				while (sortFields.Count <= index)
					sortFields.Add(new SortField());
				return sortFields[index];
			}
		}

		internal IList<SortField> All
		{
			get { return sortFields; }
		}
	}

	public class SortField
	{
		public FieldDefinition Field { get; set; }
		public SortDirection SortDirection { get; set; }
	}

	public class Groups
	{
		private readonly List<Group> groups = new List<Group>();

		public Group this[int index]
		{
			get
			{
				while (groups.Count <= index)
					groups.Add(new Group());
				return groups[index];
			}
		}

		internal IList<Group> All
		{
			get { return groups; }
		}
	}

	public class Group
	{
		public FieldDefinition ConditionField { get; set; }
	}

	/// <summary>Parameters as they are set; a position not yet set is made empty.</summary>
	public class ParameterFieldDefinitions
	{
		private readonly List<ParameterFieldDefinition> fields = new List<ParameterFieldDefinition>();

		public ParameterFieldDefinition this[int index]
		{
			get
			{
				while (fields.Count <= index)
					fields.Add(new ParameterFieldDefinition(null));
				return fields[index];
			}
		}

		internal void Named(string name)
		{
			if (!fields.Exists(f => string.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase)))
				fields.Add(new ParameterFieldDefinition(name));
		}
	}

	public class ParameterFieldDefinition : IParameterField
	{
		internal ParameterFieldDefinition(string name)
		{
			Name = name;
		}

		internal string Name { get; }
	}
}
