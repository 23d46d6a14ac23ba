// Stand-in for CrystalDecisions.Windows.Forms (Crystal Reports WinForms viewer), over plain Windows
// Forms: no layout is rendered. The viewer lists the report's parameters and record selection
// formula (and those of its opened subreports) and shows the rows of each of its tables that the
// report's selection keeps in a grid.
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;

namespace CrystalDecisions.Windows.Forms
{
	public delegate void DrillEventHandler(object source, DrillEventArgs e);

	public class DrillEventArgs : EventArgs
	{
		public bool Handled { get; set; }
	}

	public class CrystalReportViewer : UserControl
	{
		private readonly ListView parameterList = new ListView();
		private readonly TabControl tableTabs = new TabControl();
		private object reportSource;

		/// <summary>No group tree is drawn, so there is nothing to drill into and this is not raised.</summary>
		public event DrillEventHandler Drill;

		public CrystalReportViewer()
		{
			parameterList.View = View.Details;
			parameterList.FullRowSelect = true;
			parameterList.HeaderStyle = ColumnHeaderStyle.Nonclickable;
			parameterList.Columns.Add("Report", 140);
			parameterList.Columns.Add("Parameter", 140);
			parameterList.Columns.Add("Value", 300);
			parameterList.Dock = DockStyle.Top;
			parameterList.Height = 140;
			tableTabs.Dock = DockStyle.Fill;
			Controls.Add(tableTabs);
			Controls.Add(parameterList);
		}

		public object ReportSource
		{
			get { return reportSource; }
			set
			{
				reportSource = value;
				ShowReport();
			}
		}

		public bool DisplayGroupTree { get; set; }
		public bool ShowCloseButton { get; set; }
		public bool ShowRefreshButton { get; set; }
		public bool ShowGroupTreeButton { get; set; }
		public int ActiveViewIndex { get; set; }

		/// <summary>There are no pages to fit: the grids fill the viewer at any zoom level.</summary>
		public void Zoom(int ZoomLevel)
		{
		}

		private void ShowReport()
		{
			parameterList.Items.Clear();
			foreach (TabPage page in tableTabs.TabPages)
				page.Dispose();
			tableTabs.TabPages.Clear();
			ReportDocument report = reportSource as ReportDocument;
			if (report != null)
				ShowDocument(report);
		}

		private void ShowDocument(ReportDocument report)
		{
			string name = report.DisplayName;
			foreach (KeyValuePair<string, object> parameter in report.ParameterValues)
				parameterList.Items.Add(new ListViewItem(new string[] { name, parameter.Key, Convert.ToString(parameter.Value) }));
			if (report.RecordSelectionFormula.Length > 0)
				parameterList.Items.Add(new ListViewItem(new string[] { name, "Record selection", report.RecordSelectionFormula }));
			IList<Group> groups = report.DataDefinition.Groups.All;
			for (int i = 0; i < groups.Count; i++)
				if (groups[i].ConditionField != null)
					parameterList.Items.Add(new ListViewItem(new string[] { name, "Group " + (i + 1), groups[i].ConditionField.Name }));
			IList<SortField> sortFields = report.DataDefinition.SortFields.All;
			for (int i = 0; i < sortFields.Count; i++)
				if (sortFields[i].Field != null)
					parameterList.Items.Add(new ListViewItem(new string[] { name, "Sort " + (i + 1), sortFields[i].Field.Name + " " + sortFields[i].SortDirection }));
			foreach (Table table in report.Database.Tables)
			{
				Control shown;
				try
				{
					DataTable data = report.Rows(table);
					if (data.Columns.Count == 0)
						continue;
					DataGridView grid = new DataGridView();
					grid.ReadOnly = true;
					grid.AllowUserToAddRows = false;
					grid.AllowUserToDeleteRows = false;
					grid.DataSource = report.SortedView(data);
					shown = grid;
				}
				catch (Exception e)
				{
					// A table that cannot be read shows why, where its rows would be.
					shown = new TextBox { Multiline = true, ReadOnly = true, Text = e.Message };
				}
				shown.Dock = DockStyle.Fill;
				TabPage page = new TabPage(name + ": " + table.Name);
				page.Controls.Add(shown);
				tableTabs.TabPages.Add(page);
			}
			foreach (ReportDocument subreport in report.Subreports)
				ShowDocument(subreport);
		}
	}
}
