/*
 * A user control that wraps an UltraCombo listing EC codes with their countries, loaded from the
 * database only after an engine is assigned through setAppEngine. That setter populates ECList
 * from the engine's connection string and then binds and lays out the combo, leaving only the CODE
 * and COUNTRY columns visible. When focus leaves with non-blank text, the value is looked up
 * through the engine, and an unknown code triggers a warning and clears the text. Row selection
 * stores the row's country for ECCountry, and both text changes and row selection raise the
 * EC-code-selected event on one static Events object. F8 toggles the displayed column between code
 * and country, and closing the drop-down returns it to code.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using System.Data.SqlClient;

using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Shared;

using BRAROZO.SME.Financials.BusinessLogic;
using BRAROZO.SME.Financials.Win;


namespace BRAROZO.SME.Codes.UI.Win
{
	public class ECCodeCombo : System.Windows.Forms.UserControl
	{
		public Infragistics.Win.UltraWinGrid.UltraCombo cmbECCodes;
		/// <summary>
		/// Static, so every instance of this control raises its events through the same object, and
		/// the fire call passes no sender or value.
		/// </summary>
		public static BRAROZO.SME.Financials.Win.Events.Events m_Events = new BRAROZO.SME.Financials.Win.Events.Events();

		private cECList ECList = new cECList();
		/// <summary>
		/// Country of the last selected row, or "" once the selection is cleared; typing alone does
		/// not change it.
		/// </summary>
		private string desc;

		private string connectionString;
		private appEngine appBookkeeping;
		private const string KEY_ECLIST_CODE = "CODE";
		private const string KEY_ECLIST_COUNTRY = "COUNTRY";

		/// <summary>
		/// A null assignment is ignored and the previous engine and list are kept; each non-null
		/// assignment calls Populate and ConfigureECCombo again.
		/// </summary>
		public appEngine setAppEngine
		{
			get { return appBookkeeping; }
			set
			{
				if (value != null)
				{
					appBookkeeping = value;
					connectionString = appBookkeeping.ConnectionBroker;
					// Populate must run before ConfigureECCombo, because that method reads the
					// bound list's columns and looks them up by key.
					ECList.Populate(connectionString);
                    ConfigureECCombo();
				}
			}
		}
		
		public string ECCountry
		{
			get { return desc; }
			set { desc = value; }
		}


		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public ECCodeCombo()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}

		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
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
            this.cmbECCodes = new Infragistics.Win.UltraWinGrid.UltraCombo();
            ((System.ComponentModel.ISupportInitialize)(this.cmbECCodes)).BeginInit();
            this.SuspendLayout();
            // 
            // cmbECCodes
            // 
            this.cmbECCodes.Dock = System.Windows.Forms.DockStyle.Top;
            this.cmbECCodes.DropDownStyle = Infragistics.Win.UltraWinGrid.UltraComboStyle.DropDownValidate;
            this.cmbECCodes.Location = new System.Drawing.Point(0, 0);
            this.cmbECCodes.Name = "cmbECCodes";
            this.cmbECCodes.Size = new System.Drawing.Size(112, 21);
            this.cmbECCodes.TabIndex = 0;
            this.cmbECCodes.DisplayMember = "";
            this.cmbECCodes.ValueMember = "";
            this.cmbECCodes.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cmbECCodes_KeyDown);
            this.cmbECCodes.Leave += new System.EventHandler(this.cmbECCodes_Leave);
            this.cmbECCodes.AfterCloseUp += new System.EventHandler(this.cmbECCodes_AfterCloseUp);
            this.cmbECCodes.BeforeDropDown += new System.ComponentModel.CancelEventHandler(this.cmbECCodes_BeforeDropDown);
            this.cmbECCodes.TextChanged += new System.EventHandler(this.cmbTextChanged);
            this.cmbECCodes.RowSelected += new Infragistics.Win.UltraWinGrid.RowSelectedEventHandler(this.cmbRowSelected);
            // 
            // ECCodeCombo
            // 
            this.Controls.Add(this.cmbECCodes);
            this.Name = "ECCodeCombo";
            this.Size = new System.Drawing.Size(112, 24);
            ((System.ComponentModel.ISupportInitialize)(this.cmbECCodes)).EndInit();
            this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// Fires on every text change, including each keystroke, so listeners are notified before
		/// the Leave validation has run.
		/// </summary>
		private void cmbTextChanged(object sender, System.EventArgs e)
		{
			m_Events.FireECCodeSelectedEvent();
		}

		/// <summary>
		/// Only non-blank text is checked, so an empty combo is accepted. Switching back to CODE
		/// first undoes any F8 switch to the country display.
		/// </summary>
		private void cmbECCodes_Leave(object sender, System.EventArgs e)
		{
			if (cmbECCodes.Text.Trim().Length > 0)
			{
				SetDisplayMember(KEY_ECLIST_CODE);
				cECCode eurocode = null;
				// The lookup is trimmed and upper-cased, so "de " and "DE" are treated alike.
				// A missing Value or engine leaves eurocode null, so the warning is shown.
				if (appBookkeeping != null && cmbECCodes.Value != null)
					eurocode = appBookkeeping.GetEuroCode(cmbECCodes.Value.ToString().Trim().ToUpper());
				if (eurocode == null)
				{
					MessageBox.Show("This is not a valid EC Code","Invalid EC Code",MessageBoxButtons.OK,MessageBoxIcon.Warning);
					cmbECCodes.ResetText();
				}
			}	
		}
	
		/// <summary>
		/// Row is null when the selection is cleared, which resets the stored country to "".
		/// </summary>
		private void cmbRowSelected(object sender, Infragistics.Win.UltraWinGrid.RowSelectedEventArgs e)
		{
			if(e.Row != null)
				desc = e.Row.Cells[KEY_ECLIST_COUNTRY].Text;
			else
				desc = "";

			m_Events.FireECCodeSelectedEvent();
		}
		
		/// <summary>
		/// Binds ECList, hides every column except CODE and COUNTRY, and makes CODE both the value
		/// and the displayed member. The layout block runs only when the band has columns, and it
		/// then expects both keyed columns to exist.
		/// </summary>
		private void ConfigureECCombo()
		{
			int i;

            cmbECCodes.DataSource = this.ECList;

            cmbECCodes.AutoEdit = true;

			// Keys are upper-cased before comparing, so a column keyed "Code" stays visible while
			// a column keyed "Id" is hidden.
			for (i=0; i<cmbECCodes.DisplayLayout.Bands[0].Columns.Count; i++)
				if ((cmbECCodes.DisplayLayout.Bands[0].Columns[i].Key.ToUpper() != KEY_ECLIST_CODE) &&
			(cmbECCodes.DisplayLayout.Bands[0].Columns[i].Key.ToUpper() != KEY_ECLIST_COUNTRY))
					cmbECCodes.DisplayLayout.Bands[0].Columns[i].Hidden = true;

			if (cmbECCodes.DisplayLayout.Bands[0].Columns.Count > 0) 
			{
				cmbECCodes.ValueMember = KEY_ECLIST_CODE;
				cmbECCodes.DisplayMember = KEY_ECLIST_CODE;
				cmbECCodes.DisplayLayout.Bands[0].Columns[KEY_ECLIST_CODE].Header.VisiblePosition = 0;
				cmbECCodes.DisplayLayout.Bands[0].Columns[KEY_ECLIST_COUNTRY].Header.VisiblePosition = 1;
				cmbECCodes.DisplayLayout.Override.CellSpacing = 0;
				cmbECCodes.DisplayLayout.Override.CellPadding = 0;
				cmbECCodes.DisplayLayout.Override.BorderStyleCell = UIElementBorderStyle.Solid;
				cmbECCodes.DisplayLayout.Override.BorderStyleRow = UIElementBorderStyle.Solid;
				cmbECCodes.DropDownWidth = -1;

			}
		}

		private void cmbECCodes_AfterCloseUp(object sender, System.EventArgs e)
		{
			SetDisplayMember(KEY_ECLIST_CODE);
		}
		
		/// <summary>
		/// Before each drop-down, both visible columns are resized to the rows currently shown, so
		/// their widths follow the loaded data.
		/// </summary>
		private void cmbECCodes_BeforeDropDown(object sender, System.ComponentModel.CancelEventArgs e)
		{
			cmbECCodes.DisplayLayout.Override.ColumnAutoSizeMode = ColumnAutoSizeMode.AllRows;
			cmbECCodes.DisplayLayout.Bands[0].Columns[KEY_ECLIST_CODE].PerformAutoResize(PerformAutoSizeType.VisibleRows);
			cmbECCodes.DisplayLayout.Bands[0].Columns[KEY_ECLIST_COUNTRY].PerformAutoResize(PerformAutoSizeType.VisibleRows);
		}

		/// <summary>
		/// F8 flips between the two columns; any display member other than CODE, such as COUNTRY,
		/// switches to CODE.
		/// </summary>
		private void cmbECCodes_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if ((e.KeyCode == Keys.F8)) 
			{
				if (cmbECCodes.DisplayMember == KEY_ECLIST_CODE) 
				{
					SetDisplayMember(KEY_ECLIST_COUNTRY);
				} 
				else 
				{
					SetDisplayMember(KEY_ECLIST_CODE);
				}
			}
		}

		/// <summary>
		/// Any key other than CODE selects COUNTRY. The shown column gets the ascending sort
		/// indicator and the other column's indicator is cleared.
		/// </summary>
		private void SetDisplayMember(string columnKey)
		{
			if (columnKey == KEY_ECLIST_CODE) 
			{
				cmbECCodes.DisplayMember = KEY_ECLIST_CODE;
				cmbECCodes.DisplayLayout.Bands[0].Columns[KEY_ECLIST_CODE].SortIndicator = SortIndicator.Ascending;
				cmbECCodes.DisplayLayout.Bands[0].Columns[KEY_ECLIST_COUNTRY].SortIndicator = SortIndicator.None;
			} 
			else 
			{
				cmbECCodes.DisplayMember = KEY_ECLIST_COUNTRY;
				cmbECCodes.DisplayLayout.Bands[0].Columns[KEY_ECLIST_COUNTRY].SortIndicator = SortIndicator.Ascending;
				cmbECCodes.DisplayLayout.Bands[0].Columns[KEY_ECLIST_CODE].SortIndicator = SortIndicator.None;
			}
		}
	}
}
