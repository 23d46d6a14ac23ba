using System;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;

namespace BRAROZO.SME.Codes.UI.Win
{
	/// <summary>
	/// Grid of stock categories with a tick column, "Selected", for choosing the categories to
	/// print.
	/// </summary>
	public class cCategoryGrid : System.Windows.Forms.UserControl
	{
		public static BRAROZO.SME.Financials.Win.Events.Events m_Events = new BRAROZO.SME.Financials.Win.Events.Events();

		public Infragistics.Win.UltraWinGrid.UltraGrid grdCatList;
		private cStockCatList catCollection = new cStockCatList();

		public cCategoryGrid()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Setting a list binds the grid to it; null keeps the grid on the previous list.
		/// </summary>
		public cStockCatList CategoryList
		{
			get { return catCollection; }
			set
			{
				catCollection = value;
				if (catCollection != null)
					LoadCatGrid();
			}
		}

		private void InitializeComponent()
		{
			this.grdCatList = new Infragistics.Win.UltraWinGrid.UltraGrid();
			((System.ComponentModel.ISupportInitialize)(this.grdCatList)).BeginInit();
			this.SuspendLayout();
			// 
			// grdCatList
			// 
			this.grdCatList.Dock = System.Windows.Forms.DockStyle.Fill;
			this.grdCatList.Location = new System.Drawing.Point(0, 0);
			this.grdCatList.Name = "grdCatList";
			this.grdCatList.Size = new System.Drawing.Size(352, 280);
			this.grdCatList.TabIndex = 0;
			this.grdCatList.Text = "Stock Categories";
			this.grdCatList.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.grdCatList_InitializeLayout);
			this.grdCatList.CellChange += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.grdCatList_CellChange);
			// 
			// cCategoryGrid
			// 
			this.Controls.Add(this.grdCatList);
			this.Name = "cCategoryGrid";
			this.Size = new System.Drawing.Size(352, 280);
			((System.ComponentModel.ISupportInitialize)(this.grdCatList)).EndInit();
			this.ResumeLayout(false);
		}

		private void LoadCatGrid()
		{
			// Binding comes first, so that InitializeLayout has added the Selected column.
			grdCatList.DataSource = catCollection;

			UltraGridBand band = grdCatList.DisplayLayout.Bands[0];
			for (int i = 0; i < band.Columns.Count; i++)
			{
				// Only Code, Category and Selected stay visible, in that order.
				switch (band.Columns[i].Key.ToUpper())
				{
					case "CODE":
						band.Columns[i].Width = 75;
						band.Columns[i].Header.VisiblePosition = 0;
						break;
					case "CATEGORY":
						band.Columns[i].Width = 250;
						band.Columns[i].Header.VisiblePosition = 1;
						break;
					case "SELECTED":
						band.Columns[i].Width = 50;
						band.Columns[i].Header.VisiblePosition = 2;
						break;
					default:
						band.Columns[i].Hidden = true;
						break;
				}
			}
		}

		private void grdCatList_InitializeLayout(object sender, InitializeLayoutEventArgs e)
		{
			// Unbound column: the ticks are not written to the list. StockCategorySearchAndSelect
			// sets it by the key "Selected".
			ColumnsCollection columns = e.Layout.Bands[0].Columns;
			if (!columns.Exists("Selected"))
				columns.Insert(columns.Count, "Selected").DataType = typeof(bool);

			e.Layout.AutoFitColumns = true;
			e.Layout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
		}

		private void grdCatList_CellChange(object sender, CellEventArgs e)
		{
			// StockCategorySearchAndSelect handles "StockCat" by switching to Print Selected.
			if (e.Cell.Column.Key == "Selected")
				m_Events.FireReportSelectItemEvent("StockCat");
		}
	}
}
