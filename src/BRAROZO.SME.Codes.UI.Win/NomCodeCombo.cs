/*
 * A user control that wraps an UltraCombo of nominal analysis codes with their descriptions,
 * loaded only after an engine is assigned through setAppEngine. That setter fills NomList from the
 * engine's connection string and then binds the combo, hiding every column except ANALYSISCODE and
 * DESCRIPTION and captioning those two "Code" and "Description". When focus leaves with non-blank
 * text, the typed text is looked up as a nominal account through the engine, and a miss triggers a
 * warning and clears the text. Row selection stores the row's description for NomDescription, and
 * both text changes and row selection raise the nominal-account-selected event on one static
 * Events object. F8 toggles the displayed column, and opening or closing the drop-down returns it
 * to the code.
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
	public class NomCodeCombo : System.Windows.Forms.UserControl
	{
		public Infragistics.Win.UltraWinGrid.UltraCombo cmbNomCodes;
		/// <summary>
		/// Static and shared by all instances; the fire calls pass no sender, so listeners get no
		/// hint of which combo raised the event.
		/// </summary>
		public static BRAROZO.SME.Financials.Win.Events.Events m_Events = new BRAROZO.SME.Financials.Win.Events.Events();

		private cNominalList NomList = new cNominalList();
		/// <summary>
		/// Description of the last selected row, or "" after the selection is cleared.
		/// </summary>
		private string desc;

		private string connectionString;
		private appEngine appBookkeeping;
		private const string KEY_NOMLIST_CODE = "ANALYSISCODE";
		private const string KEY_NOMLIST_DESC = "DESCRIPTION";

		/// <summary>
		/// Null is ignored. Each non-null value reloads NomList and rebinds the combo, and the load
		/// must come first because configuration reads the bound columns.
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
                    NomList.Populate(connectionString,false);
					ConfigureNomCombo();
				}
			}
		}
		
		public string NomDescription
		{
			get { return desc; }
			set { desc = value; }
		}


		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public NomCodeCombo()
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
            this.cmbNomCodes = new Infragistics.Win.UltraWinGrid.UltraCombo();
            ((System.ComponentModel.ISupportInitialize)(this.cmbNomCodes)).BeginInit();
            this.SuspendLayout();
            // 
            // cmbNomCodes
            // 
            this.cmbNomCodes.Dock = System.Windows.Forms.DockStyle.Top;
            this.cmbNomCodes.Location = new System.Drawing.Point(0, 0);
            this.cmbNomCodes.Name = "cmbNomCodes";
            this.cmbNomCodes.Size = new System.Drawing.Size(112, 21);
            this.cmbNomCodes.TabIndex = 0;
            this.cmbNomCodes.DisplayMember = "";
            this.cmbNomCodes.ValueMember = "";
            this.cmbNomCodes.Leave += new System.EventHandler(this.cmbNomCodes_Leave);
            this.cmbNomCodes.TextChanged += new System.EventHandler(this.cmbTextChanged);
            this.cmbNomCodes.RowSelected += new Infragistics.Win.UltraWinGrid.RowSelectedEventHandler(this.cmbRowSelected);
            this.cmbNomCodes.BeforeDropDown += new System.ComponentModel.CancelEventHandler(this.cmbNomCodes_BeforeDropDown);
            this.cmbNomCodes.AfterCloseUp += new System.EventHandler(this.cmbNomCodes_AfterCloseUp);
            this.cmbNomCodes.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cmbNomCodes_KeyDown);
            // 
            // NomCodeCombo
            // 
            this.Controls.Add(this.cmbNomCodes);
            this.Name = "NomCodeCombo";
            this.Size = new System.Drawing.Size(112, 24);
            ((System.ComponentModel.ISupportInitialize)(this.cmbNomCodes)).EndInit();
            this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// Raised on each keystroke, before Leave has validated the entry.
		/// </summary>
		private void cmbTextChanged(object sender, System.EventArgs e)
		{
			m_Events.FireNomAccountSelectedEvent();
		}

		/// <summary>
		/// Blank text skips the lookup entirely. Unlike a selected row, the typed text itself is
		/// trimmed and upper-cased before the lookup.
		/// </summary>
		private void cmbNomCodes_Leave(object sender, System.EventArgs e)
		{
			if (cmbNomCodes.Text.Trim().Length > 0)
			{
				SetDisplayMember(KEY_NOMLIST_CODE);
				cNominalAccount selNomAccount = new cNominalAccount(connectionString);
				selNomAccount = appBookkeeping.GetNominalAccount(cmbNomCodes.Text.ToString().Trim().ToUpper());
                if (selNomAccount == null)
				{
					MessageBox.Show("This is not a valid Nominal Code","Invalid Nominal Code",MessageBoxButtons.OK,MessageBoxIcon.Warning);
					cmbNomCodes.ResetText();
				}
			}	
		}
	
		/// <summary>
		/// A null row, meaning the selection was cleared, resets the description to "".
		/// </summary>
		private void cmbRowSelected(object sender, Infragistics.Win.UltraWinGrid.RowSelectedEventArgs e)
		{
			if(e.Row != null)
				desc = e.Row.Cells[KEY_NOMLIST_DESC].Text;
			else
				desc = "";

			m_Events.FireNomAccountSelectedEvent();
		}
		
		/// <summary>
		/// Binds NomList, makes the grid four times the combo's width (112 wide gives 448), hides
		/// unneeded columns, and renames the two kept ones. Each key is upper-cased before
		/// comparing, so "Description" matches. The layout block runs only when columns exist and
		/// then expects both keys to be present.
		/// </summary>
		private void ConfigureNomCombo()
		{
			int i;
            cmbNomCodes.DataSource = this.NomList;
			cmbNomCodes.DisplayLayout.Grid.Width = cmbNomCodes.Width * 4;


			cmbNomCodes.AutoEdit = true;

			for (i=0; i<cmbNomCodes.DisplayLayout.Bands[0].Columns.Count; i++)
				if ((cmbNomCodes.DisplayLayout.Bands[0].Columns[i].Key.ToUpper() != KEY_NOMLIST_CODE) && 
					(cmbNomCodes.DisplayLayout.Bands[0].Columns[i].Key.ToUpper() != KEY_NOMLIST_DESC))
					cmbNomCodes.DisplayLayout.Bands[0].Columns[i].Hidden = true;
				else
					if (cmbNomCodes.DisplayLayout.Bands[0].Columns[i].Key.ToUpper() == KEY_NOMLIST_DESC)
					cmbNomCodes.DisplayLayout.Bands[0].Columns[i].Header.Caption = "Description";
				else
					if (cmbNomCodes.DisplayLayout.Bands[0].Columns[i].Key.ToUpper() == KEY_NOMLIST_CODE)
					cmbNomCodes.DisplayLayout.Bands[0].Columns[i].Header.Caption = "Code";

			if (cmbNomCodes.DisplayLayout.Bands[0].Columns.Count > 0) 
			{
				cmbNomCodes.ValueMember = KEY_NOMLIST_CODE;
				cmbNomCodes.DisplayMember = KEY_NOMLIST_CODE;
				cmbNomCodes.DisplayLayout.Grid.DisplayLayout.Bands[0].Columns[KEY_NOMLIST_CODE].Header.VisiblePosition = 0;
				cmbNomCodes.DisplayLayout.Grid.DisplayLayout.Bands[0].Columns[KEY_NOMLIST_DESC].Header.VisiblePosition = 1;
				// FieldLen limits the text length of these columns to 7 for codes and 50 for
				// descriptions.
				cmbNomCodes.DisplayLayout.Grid.DisplayLayout.Bands[0].Columns[KEY_NOMLIST_CODE].FieldLen = 7;
				cmbNomCodes.DisplayLayout.Grid.DisplayLayout.Bands[0].Columns[KEY_NOMLIST_DESC].FieldLen = 50;
				cmbNomCodes.DisplayLayout.Override.CellSpacing = 0;
				cmbNomCodes.DisplayLayout.Override.CellPadding = 0;
				cmbNomCodes.DisplayLayout.Override.BorderStyleCell = UIElementBorderStyle.Solid;
				cmbNomCodes.DisplayLayout.Override.BorderStyleRow = UIElementBorderStyle.Solid;
				cmbNomCodes.DropDownWidth = -1;
			}
		}

		private void cmbNomCodes_AfterCloseUp(object sender, System.EventArgs e)
		{
			SetDisplayMember(KEY_NOMLIST_CODE);
		}
		
		/// <summary>
		/// Recomputes the grid width from the current control width, because the control may have
		/// been resized since it was configured. It also resizes both columns to the visible rows
		/// and resets the display to the code before the list opens.
		/// </summary>
		private void cmbNomCodes_BeforeDropDown(object sender, System.ComponentModel.CancelEventArgs e)
		{
			cmbNomCodes.DisplayLayout.Grid.Width = cmbNomCodes.Width * 4;
			cmbNomCodes.DisplayLayout.Grid.Refresh();

			cmbNomCodes.DisplayLayout.Grid.DisplayLayout.Override.ColumnAutoSizeMode = ColumnAutoSizeMode.AllRows;
			cmbNomCodes.DisplayLayout.Grid.DisplayLayout.Bands[0].Columns[KEY_NOMLIST_CODE].PerformAutoResize(PerformAutoSizeType.VisibleRows);
			cmbNomCodes.DisplayLayout.Grid.DisplayLayout.Bands[0].Columns[KEY_NOMLIST_DESC].PerformAutoResize(PerformAutoSizeType.VisibleRows);

			SetDisplayMember(KEY_NOMLIST_CODE);
		}

		/// <summary>
		/// F8 flips between code and description; any other current display member switches to the
		/// code.
		/// </summary>
		private void cmbNomCodes_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if ((e.KeyCode == Keys.F8)) 
			{
				if (cmbNomCodes.DisplayMember == KEY_NOMLIST_CODE) 
				{
					SetDisplayMember(KEY_NOMLIST_DESC);
				} 
				else 
				{
					SetDisplayMember(KEY_NOMLIST_CODE);
				}
			}
		}

		/// <summary>
		/// Any key other than ANALYSISCODE selects DESCRIPTION, and only the displayed column shows
		/// the ascending sort indicator.
		/// </summary>
		private void SetDisplayMember(string columnKey)
		{
			if (columnKey == KEY_NOMLIST_CODE) 
			{
				cmbNomCodes.DisplayMember = KEY_NOMLIST_CODE;
				cmbNomCodes.DisplayLayout.Bands[0].Columns[KEY_NOMLIST_CODE].SortIndicator = SortIndicator.Ascending;
				cmbNomCodes.DisplayLayout.Bands[0].Columns[KEY_NOMLIST_DESC].SortIndicator = SortIndicator.None;
			} 
			else 
			{
				cmbNomCodes.DisplayMember = KEY_NOMLIST_DESC;
				cmbNomCodes.DisplayLayout.Bands[0].Columns[KEY_NOMLIST_DESC].SortIndicator = SortIndicator.Ascending;
				cmbNomCodes.DisplayLayout.Bands[0].Columns[KEY_NOMLIST_CODE].SortIndicator = SortIndicator.None;
			}
		}
	
	}
}
