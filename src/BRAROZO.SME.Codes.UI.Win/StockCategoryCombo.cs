/*
 * Wraps an Infragistics UltraCombo in a user control for choosing a stock category by code, with a
 * category column shown alongside. Setting a non-null engine through setAppEngine calls Populate,
 * which clears, reloads and rebinds the list. Only after that are the CODE and CATEGORY columns
 * that the other handlers use in place. Selecting a row stores its category text, and each text
 * change or selection raises an event on an Events object shared by all instances. Leaving the
 * control checks the typed text against the engine and clears it with a warning if no category
 * comes back.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using BRAROZO.SME.Codes;
using Infragistics.Win.UltraWinGrid;
using BRAROZO.SME.Financials.BusinessLogic;

namespace BRAROZO.SME.Codes.UI.Win
{
	/// <summary>
	/// Summary description for StockCategoryCombo.
	/// </summary>
	public class StockCategoryCombo : System.Windows.Forms.UserControl
	{
		#region Declarations

		/// <summary>
		/// Must match column keys of the bound list; column lookups by these keys fail if the list
		/// lacks them.
		/// </summary>
		private const string KEY_STOCKCATLIST_CODE		= "CODE";
		private const string KEY_STOCKCATLIST_CAT		= "CATEGORY";

		private string connectionString;
		private BRAROZO.SME.Financials.BusinessLogic.appEngine appBookkeeping;
		
		/// <summary>
		/// Static, so every StockCategoryCombo raises its events through this single object.
		/// </summary>
		public static BRAROZO.SME.Financials.Win.Events.Events m_Events = new BRAROZO.SME.Financials.Win.Events.Events();
		
		private cStockCatList StockCatList	= new cStockCatList();

		private System.ComponentModel.Container components = null;

		#endregion
		
		#region Properties

		public BRAROZO.SME.Financials.BusinessLogic.appEngine setAppEngine
		{
			get{return appBookkeeping;}
			set{
				
				// Null is ignored and keeps the earlier engine; the connection string must be set
				// before Populate runs.
				if((value != null)) {
					appBookkeeping = value;
					connectionString = appBookkeeping.ConnectionBroker;
					this.Populate();
				}
			}
		}

		/// <summary>
		/// Holds the CATEGORY cell text of the selected row, or empty once the selection is
		/// cleared.
		/// </summary>
		string desc;
		public string StockCatDescription
		{
			get{return desc;}
			set{desc = value;}
		}

		#endregion

		public StockCategoryCombo()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.cmbStockCats = new Infragistics.Win.UltraWinGrid.UltraCombo();
			((System.ComponentModel.ISupportInitialize)(this.cmbStockCats)).BeginInit();
			this.SuspendLayout();
			// 
			// cmbStockCats
			// 
			this.cmbStockCats.DisplayMember = "";
			this.cmbStockCats.Dock = System.Windows.Forms.DockStyle.Fill;
			this.cmbStockCats.Location = new System.Drawing.Point(0, 0);
			this.cmbStockCats.Name = "cmbStockCats";
			this.cmbStockCats.Size = new System.Drawing.Size(112, 21);
			this.cmbStockCats.TabIndex = 0;
			this.cmbStockCats.ValueMember = "";
			this.cmbStockCats.Leave += new System.EventHandler(this.cmbStockCats_Leave);
			this.cmbStockCats.TextChanged += new System.EventHandler(this.cmbTextChanged);
			this.cmbStockCats.RowSelected += new Infragistics.Win.UltraWinGrid.RowSelectedEventHandler(this.cmbRowSelected);
			this.cmbStockCats.BeforeDropDown += new System.ComponentModel.CancelEventHandler(this.cmbStockCats_BeforeDropDown);
			this.cmbStockCats.AfterCloseUp += new System.EventHandler(this.cmbStockCats_AfterCloseUp);
			this.cmbStockCats.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cmbStockCats_KeyDown);
			// 
			// StockCategoryCombo
			// 
			this.Controls.Add(this.cmbStockCats);
			this.Name = "StockCategoryCombo";
			this.Size = new System.Drawing.Size(112, 24);
			((System.ComponentModel.ISupportInitialize)(this.cmbStockCats)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// Fires on every text change, including each typed character and the ResetText after a
		/// failed check.
		/// </summary>
		private void cmbTextChanged (object sender, System.EventArgs e)
		{
			m_Events.FireStockCategorySelectedEvent();
		}

		public Infragistics.Win.UltraWinGrid.UltraCombo cmbStockCats;
		private void cmbStockCats_Leave(object sender, System.EventArgs e)
		{
			// Blank text is not checked. Otherwise the display is switched to CODE, and the text,
			// trimmed and uppercased (e.g. " fd1" becomes "FD1"), is looked up through the engine.
			// A null result warns and clears the box.
			if(cmbStockCats.Text.Trim().Length > 0)
			{
				this.SetDisplayMember(KEY_STOCKCATLIST_CODE);
				cStockCategory StockCategory = new cStockCategory(connectionString);
				// The text is looked up rather than Value, so what is typed is treated as a code.
				StockCategory = appBookkeeping.GetStockCategory(cmbStockCats.Text.ToString().Trim().ToUpper());
				if(StockCategory == null)
				{
                    System.Windows.Forms.MessageBox.Show("This is not a valid Stock Category", "Invalid Stock Category", MessageBoxButtons.OK, MessageBoxIcon.Warning);
					this.cmbStockCats.ResetText();
				}
			}
		}
		private void cmbRowSelected(object sender, Infragistics.Win.UltraWinGrid.RowSelectedEventArgs e)
		{
			if(e.Row != null)
				desc = e.Row.Cells[KEY_STOCKCATLIST_CAT].Text;
			else
				desc = "";
			m_Events.FireStockCategorySelectedEvent();
		}

		#region Methods
		/// <summary>
		/// Runs only from Populate, after the list has been filled, so the bound columns exist when
		/// hidden columns and positions are set.
		/// </summary>
		private void ConfigureStockCatCombo()
		{
			int i = 0;
			this.cmbStockCats.DataSource = this.StockCatList;
			this.cmbStockCats.AutoEdit = true;
			
			// Hide all columns except CODE and CATEGORY
			for(; i < this.cmbStockCats.DisplayLayout.Bands[0].Columns.Count; i++)
				if( (this.cmbStockCats.DisplayLayout.Bands[0].Columns[i].Key.ToUpper() != KEY_STOCKCATLIST_CODE) &&
					(this.cmbStockCats.DisplayLayout.Bands[0].Columns[i].Key.ToUpper() != KEY_STOCKCATLIST_CAT)	)
					this.cmbStockCats.DisplayLayout.Bands[0].Columns[i].Hidden = true;

			// Set the display members
			if(this.cmbStockCats.DisplayLayout.Bands[0].Columns.Count > 0)
			{
				// Both members start on CODE, which is the state the F8 toggle tests against.
				this.cmbStockCats.ValueMember				= StockCategoryCombo.KEY_STOCKCATLIST_CODE;
				this.cmbStockCats.DisplayMember				= StockCategoryCombo.KEY_STOCKCATLIST_CODE;
				this.cmbStockCats.DisplayLayout.Bands[0].Columns[StockCategoryCombo.KEY_STOCKCATLIST_CODE].Header.VisiblePosition	= 0;
				this.cmbStockCats.DisplayLayout.Bands[0].Columns[StockCategoryCombo.KEY_STOCKCATLIST_CAT].Header.VisiblePosition		= 1;
	            
				// Set UltraCombo layout properties
				this.cmbStockCats.DisplayLayout.Override.CellSpacing		= 0;
				this.cmbStockCats.DisplayLayout.Override.CellPadding		= 0;
				this.cmbStockCats.DisplayLayout.Override.BorderStyleCell	= Infragistics.Win.UIElementBorderStyle.None;
				this.cmbStockCats.DisplayLayout.Override.BorderStyleRow		= Infragistics.Win.UIElementBorderStyle.None;
				this.cmbStockCats.DropDownWidth								= -1;
			}
		}
		#endregion

		private void cmbStockCats_AfterCloseUp(object sender, System.EventArgs e)
		{
			this.SetDisplayMember(KEY_STOCKCATLIST_CODE);
		}

		private void cmbStockCats_BeforeDropDown(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// Adjust column width to adjust to its content
			this.cmbStockCats.DisplayLayout.Override.ColumnAutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand;
			

			// Each dropdown opening sizes both columns to their current contents and then resets
			// the display to CODE.
			this.cmbStockCats.DisplayLayout.Bands[0].Columns[KEY_STOCKCATLIST_CAT].PerformAutoResize(		PerformAutoSizeType.VisibleRows );
			this.cmbStockCats.DisplayLayout.Bands[0].Columns[KEY_STOCKCATLIST_CODE].PerformAutoResize(		PerformAutoSizeType.VisibleRows );
			
			
			this.SetDisplayMember(KEY_STOCKCATLIST_CODE);
		}

		/// <summary>
		/// F8 switches to CATEGORY when CODE is shown, and back to CODE from any other display
		/// member.
		/// </summary>
		private void cmbStockCats_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if(e.KeyCode == Keys.F8)
				if(this.cmbStockCats.DisplayMember == KEY_STOCKCATLIST_CODE)
					this.SetDisplayMember(KEY_STOCKCATLIST_CAT);
				else
					this.SetDisplayMember(KEY_STOCKCATLIST_CODE);
		}
		/// <summary>
		/// Any key other than CODE is treated as CATEGORY; the chosen column is marked ascending
		/// and the other is cleared.
		/// </summary>
		private void SetDisplayMember(string columnKey)
		{
			if(columnKey == KEY_STOCKCATLIST_CODE)
			{
				this.cmbStockCats.DisplayMember = KEY_STOCKCATLIST_CODE;
				this.cmbStockCats.DisplayLayout.Bands[0].Columns[KEY_STOCKCATLIST_CODE].SortIndicator	= Infragistics.Win.UltraWinGrid.SortIndicator.Ascending;
				this.cmbStockCats.DisplayLayout.Bands[0].Columns[KEY_STOCKCATLIST_CAT].SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.None;
			}
			else
			{
				this.cmbStockCats.DisplayMember = KEY_STOCKCATLIST_CAT;
				this.cmbStockCats.DisplayLayout.Bands[0].Columns[KEY_STOCKCATLIST_CAT].SortIndicator	= Infragistics.Win.UltraWinGrid.SortIndicator.Ascending;
				this.cmbStockCats.DisplayLayout.Bands[0].Columns[KEY_STOCKCATLIST_CODE].SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.None;
			}
		}

		#region Public Methods

		/// <summary>
		/// Clearing before Populate stops a repeated call from adding rows on top of the old ones.
		/// Reconfiguring afterwards rebinds the grid and reapplies the layout to the refreshed
		/// list.
		/// </summary>
		public void Populate()
		{
			StockCatList.Clear();
			
			StockCatList.Populate(connectionString);

			ConfigureStockCatCombo();
		}

		#endregion

	}
}
