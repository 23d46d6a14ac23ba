/*
 * Two user controls each wrap one grid-style UltraCombo bound to a list that is loaded from the
 * database using the connection string of an appEngine. Assigning setAppEngine is the step that
 * loads and configures the list, and it must happen before a user can leave either control holding
 * text, because both leave handlers call into that engine. StockUnitsCombo shows only the unit
 * column and clears typed text the engine does not recognise. VATCombo shows code and description,
 * lets F8 switch which one is displayed, remembers the chosen row's description and reloads when
 * its Events object signals a VAT-code update.
 */
using System;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using System.ComponentModel;
using Infragistics.Win;
using BRAROZO.SME.Financials.BusinessLogic ; 
using BRAROZO.SME.Financials.Win.Events; 
namespace BRAROZO.SME.Codes.UI.Win
{

	public class StockUnitsCombo : System.Windows.Forms.UserControl
	{

		private const string KEY_UNITLIST_UNIT = "UNIT";
	
		private string connectionString ;
		private appEngine appBookkeeping ;
		/// <summary>
		/// Static, so every StockUnitsCombo raises its selection event through this one object, and
		/// a listener cannot tell which instance fired it.
		/// </summary>
		static public Events m_Events = new Events();
	
		cStockUnitList UnitList = new cStockUnitList(); 
		/// <summary>
		/// A null value is ignored and the previous engine kept; each non-null assignment queries
		/// the database again through Populate.
		/// </summary>
		public appEngine setAppEngine
		{
			get
			{
				return appBookkeeping;
			}
			set
			{
				if ( value != null ) 
				{
					appBookkeeping = value;
					connectionString = appBookkeeping.ConnectionBroker;
					Populate(); 
				}
			}
		}
		public Infragistics.Win.UltraWinGrid.UltraCombo cmbUnits;
		private System.ComponentModel.Container components = null;

		public StockUnitsCombo()
		{
			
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

		

		private void InitializeComponent()
		{
			this.cmbUnits = new Infragistics.Win.UltraWinGrid.UltraCombo();
			((System.ComponentModel.ISupportInitialize)(this.cmbUnits)).BeginInit();
			this.SuspendLayout();
			// 
			// cmbUnits
			// 
			this.cmbUnits.DisplayMember = "";
			this.cmbUnits.Dock = System.Windows.Forms.DockStyle.Fill;
			this.cmbUnits.Location = new System.Drawing.Point(0, 0);
			this.cmbUnits.Name = "cmbUnits";
			this.cmbUnits.Size = new System.Drawing.Size(112, 21);
			this.cmbUnits.TabIndex = 0;
			this.cmbUnits.ValueMember = "";
			this.cmbUnits.Leave += new System.EventHandler(this.cmbUnits_Leave);
			this.cmbUnits.TextChanged += new System.EventHandler(this.cmbTextChanged);
			this.cmbUnits.BeforeDropDown += new System.ComponentModel.CancelEventHandler(this.cmbUnits_BeforeDropDown);
			// 
			// StockUnitsCombo
			// 
			this.Controls.Add(this.cmbUnits);
			this.Name = "StockUnitsCombo";
			this.Size = new System.Drawing.Size(112, 24);
			this.Leave += new System.EventHandler(this.cmbUnits_Leave);
			((System.ComponentModel.ISupportInitialize)(this.cmbUnits)).EndInit();
			this.ResumeLayout(false);

		}
		
		/// <summary>
		/// Runs on every text change, so a listener is notified once per typed character, not only
		/// on a final choice.
		/// </summary>
		private void cmbTextChanged(object sender, System.EventArgs e)
		{
			m_Events.FireStockUnitSelectedEvent();
		}
		
		private void ConfigureUnitCombo()
		{
			int i = 0; 
			cmbUnits.DataSource = UnitList; 

			// The key is uppercased before comparing, so only the unit column stays visible
			// whatever case its key uses.
			for ( i = 0; i < cmbUnits.DisplayLayout.Bands[0].Columns.Count; ++i) 
			{
				if (cmbUnits.DisplayLayout.Bands[0].Columns[i].Key.ToUpper() != KEY_UNITLIST_UNIT)
				{ cmbUnits.DisplayLayout.Bands[0].Columns[i].Hidden = true; } 
			}
			// The layout block runs only when binding produced at least one column.
			if ( cmbUnits.DisplayLayout.Bands[0].Columns.Count > 0 ) 
			{
				cmbUnits.ValueMember = KEY_UNITLIST_UNIT ; 
				cmbUnits.DisplayMember = KEY_UNITLIST_UNIT ; 
				cmbUnits.DisplayLayout.Grid.DisplayLayout.Bands[0].Columns[KEY_UNITLIST_UNIT].Header.VisiblePosition = 0 ;
				cmbUnits.DisplayLayout.Grid.DisplayLayout.Bands[0].Columns[KEY_UNITLIST_UNIT].FieldLen = 12;
				cmbUnits.DisplayLayout.Override.CellSpacing = 0;
				cmbUnits.DisplayLayout.Override.CellPadding = 0;
				cmbUnits.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None;
				cmbUnits.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.None;
				cmbUnits.DropDownWidth = -1; 
			}
		}

		/// <summary>
		/// Resizing just before opening makes the column fit whatever rows the last Populate
		/// loaded.
		/// </summary>
		private void cmbUnits_BeforeDropDown(object sender, System.ComponentModel.CancelEventArgs e)
		{
			cmbUnits.DisplayLayout.Grid.DisplayLayout.Override.ColumnAutoSizeMode = ColumnAutoSizeMode.AllRowsInBand;
			cmbUnits.DisplayLayout.Grid.DisplayLayout.Bands[0].Columns[KEY_UNITLIST_UNIT].PerformAutoResize(PerformAutoSizeType.VisibleRows); 
		}
		/// <summary>
		/// Clears first so a refresh replaces the rows, then reapplies column hiding and the layout
		/// on the refilled list.
		/// </summary>
		public void Populate() 
		{
			UnitList.Clear();
			UnitList.Populate(connectionString);
			ConfigureUnitCombo();
		}

		/// <summary>
		/// Hooked to both the inner combo's Leave and the control's Leave, so it can run twice on
		/// one exit; after a reset the second run sees empty text and does nothing. Blank text is
		/// accepted without a lookup.
		/// </summary>
		private void cmbUnits_Leave(object sender, System.EventArgs e)
		{
			if ( cmbUnits.Text.Trim().Length > 0 ) 
			{
				cStockUnit unit = new cStockUnit(connectionString);
				unit = appBookkeeping.GetStockUnit(cmbUnits.Text.Trim());
				// A null lookup result means the trimmed text matches no stock unit, so the entry
				// is rejected and cleared.
				if ( unit == null)
				{
					MessageBox.Show("This is not a valid Stock Unit", "Invalid Stock Unit", MessageBoxButtons.OK, MessageBoxIcon.Warning);
					cmbUnits.ResetText();
				}
			}
		}

		
	}
	public class VATCombo : System.Windows.Forms.UserControl
	{
		private const string KEY_VATLIST_CODE = "CODE";
		private const string KEY_VATLIST_DESC = "DESCRIPTION";
	
		private string connectionString ;
		private appEngine appBookkeeping ; 
		/// <summary>
		/// Per instance, unlike the static one in StockUnitsCombo; setMEvents can swap it so
		/// several controls share one Events object.
		/// </summary>
		private Events m_Events = new Events();
		cVatCodeList VATList = new cVatCodeList(); 
		public appEngine setAppEngine
		{
			get
			{
				return appBookkeeping;
			}
			set
			{
				if ( value != null ) 
				{
					appBookkeeping = value;
					connectionString = appBookkeeping.ConnectionBroker;
					// The list is filled before ConfigureVATCombo binds it, so its columns exist
					// when they are hidden and positioned.
					UpdateList(); 
					ConfigureVATCombo(); 
				}
			}
		}
		public Infragistics.Win.UltraWinGrid.UltraCombo cmbVAT; 
		/// <summary>
		/// Holds the description cell of the last selected row, or an empty string when the
		/// selection is cleared; typing a code and leaving does not update it.
		/// </summary>
		public string VATDescription
		{
			get { return desc; }
			set { desc = value ; }
		}
		private string desc ; 
		private System.ComponentModel.Container components = null;

		public VATCombo()
		{
			
			InitializeComponent();
			// Subscribes to this instance's Events; if setMEvents later replaces it, this handler
			// moves to the new object.
			m_Events.OnUpdateVATCodesEvent += new UpdateVATCodes(UpdateList) ; 

		}
		/// <summary>
		/// Unhooks UpdateList from the old object before hooking the new one; a fresh delegate
		/// removes the earlier one because delegates compare by target and method.
		/// </summary>
		public Events setMEvents
		{
			get { return m_Events; }
			set
			{
				if ( m_Events != null )
					m_Events.OnUpdateVATCodesEvent -= new UpdateVATCodes(UpdateList) ;
				m_Events = value;
				if ( m_Events != null )
					m_Events.OnUpdateVATCodesEvent += new UpdateVATCodes(UpdateList) ;
			}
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

		

		private void InitializeComponent()
		{
			this.cmbVAT = new Infragistics.Win.UltraWinGrid.UltraCombo();
			((System.ComponentModel.ISupportInitialize)(this.cmbVAT)).BeginInit();
			this.SuspendLayout();
			// 
			// cmbVAT
			// 
			this.cmbVAT.DisplayMember = "";
			this.cmbVAT.Dock = System.Windows.Forms.DockStyle.Fill;
			this.cmbVAT.DropDownStyle = Infragistics.Win.UltraWinGrid.UltraComboStyle.DropDownList;
			this.cmbVAT.Location = new System.Drawing.Point(0, 0);
			this.cmbVAT.Name = "cmbVAT";
			this.cmbVAT.Size = new System.Drawing.Size(112, 21);
			this.cmbVAT.TabIndex = 0;
			this.cmbVAT.ValueMember = "";
			this.cmbVAT.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cmbVAT_KeyDown);
			this.cmbVAT.AfterCloseUp += new System.EventHandler(this.cmbVAT_AfterCloseUp);
			this.cmbVAT.BeforeDropDown += new System.ComponentModel.CancelEventHandler(this.cmbVAT_BeforeDropDown);
			this.cmbVAT.TextChanged += new System.EventHandler(this.cmbTextChanged);
			this.cmbVAT.RowSelected += new Infragistics.Win.UltraWinGrid.RowSelectedEventHandler(this.cmbRowSelected);
			// 
			// VATCombo
			// 
			this.Controls.Add(this.cmbVAT);
			this.Name = "VATCombo";
			this.Size = new System.Drawing.Size(112, 24);
			this.Leave += new System.EventHandler(this.cmbVAT_Leave);
			((System.ComponentModel.ISupportInitialize)(this.cmbVAT)).EndInit();
			this.ResumeLayout(false);

		}
		
		private void cmbTextChanged(object sender, System.EventArgs e)
		{
			m_Events.FireVATCodeSelectedEvent();
		}

		/// <summary>
		/// Display is switched back to the code first so the text holds a code. Text that
		/// CSFunctions.IsInteger rejects leaves VAT null and is cleared: "abc" is rejected, while
		/// "5" is looked up as GetVatCode(5).
		/// </summary>
		private void cmbVAT_Leave(object sender, System.EventArgs e)
		{
			CSFunctions convert = new CSFunctions(); 
			if ( cmbVAT.Text.Trim().Length > 0 ) 
			{
				SetDisplayMember(KEY_VATLIST_CODE);
				cVATCode VAT = null ;
				if ( convert.IsInteger(cmbVAT.Text.ToString()) )
					VAT = appBookkeeping.GetVatCode(Convert.ToInt32(cmbVAT.Text.ToString().Trim()));
				if ( VAT == null )
				{
					cmbVAT.Text = "";
					MessageBox.Show("This is not a valid VAT Code", "Invalid VAT Code", MessageBoxButtons.OK, MessageBoxIcon.Warning);
				}
			}
		}
		/// <summary>
		/// The description is stored before the event fires, so listeners reading VATDescription
		/// see the new row's value.
		/// </summary>
		private void cmbRowSelected(object sender, Infragistics.Win.UltraWinGrid.RowSelectedEventArgs e)
		{
			if ( e.Row != null ) 
				desc = e.Row.Cells[KEY_VATLIST_DESC].Text ; 
			else 
				desc = "" ; 
			m_Events.FireVATCodeSelectedEvent();
		}

		// Update the list of VAT codes when a new code is added/updated/deleted in the master file. 
		protected void UpdateList() 
		{ 
			VATList.Clear();
			VATList.Populate(false, connectionString); 
		}
		private void ConfigureVATCombo()
		{
			int i = 0; 
			cmbVAT.DataSource = VATList; 
			cmbVAT.AutoEdit = true ; 
			for ( i = 0; i < cmbVAT.DisplayLayout.Bands[0].Columns.Count; ++i) 
			{
				// Keeps only the code and description columns visible.
				if ((cmbVAT.DisplayLayout.Bands[0].Columns[i].Key.ToUpper() != KEY_VATLIST_CODE) && (cmbVAT.DisplayLayout.Bands[0].Columns[i].Key.ToUpper() != KEY_VATLIST_DESC))
				{ cmbVAT.DisplayLayout.Bands[0].Columns[i].Hidden = true; } 
			}
			if ( cmbVAT.DisplayLayout.Bands[0].Columns.Count > 0 ) 
			{
				cmbVAT.ValueMember = KEY_VATLIST_CODE ; 
			cmbVAT.DisplayMember = KEY_VATLIST_CODE ; 
				cmbVAT.DisplayLayout.Grid.DisplayLayout.Bands[0].Columns[KEY_VATLIST_CODE].Header.VisiblePosition = 0 ;
				cmbVAT.DisplayLayout.Grid.DisplayLayout.Bands[0].Columns[KEY_VATLIST_CODE].AutoSizeMode = ColumnAutoSizeMode.AllRowsInBand; 
				cmbVAT.DisplayLayout.Grid.DisplayLayout.Bands[0].Columns[KEY_VATLIST_DESC].Header.VisiblePosition = 1 ;
				cmbVAT.DisplayLayout.Grid.DisplayLayout.Bands[0].Columns[KEY_VATLIST_DESC].AutoSizeMode = ColumnAutoSizeMode.AllRowsInBand; 
				cmbVAT.DisplayLayout.Grid.DisplayLayout.Bands[0].Columns[KEY_VATLIST_DESC].FieldLen = 50;
				cmbVAT.DisplayLayout.Override.CellSpacing = 0;
				cmbVAT.DisplayLayout.Override.CellPadding = 0;
				cmbVAT.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None;
				cmbVAT.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.None;
				cmbVAT.DropDownWidth = -1; 
				cmbVAT.DropDownStyle = Infragistics.Win.UltraWinGrid.UltraComboStyle.DropDownList;
			}
		}

		/// <summary>
		/// Returning to the code after the list closes means the text holds a code when the leave
		/// check parses it as an integer.
		/// </summary>
		private void cmbVAT_AfterCloseUp(object sender, System.EventArgs e)
		{
			SetDisplayMember(KEY_VATLIST_CODE);
		}

		private void cmbVAT_BeforeDropDown(object sender, System.ComponentModel.CancelEventArgs e)
		{
			cmbVAT.DisplayLayout.Grid.DisplayLayout.Bands[0].Columns[KEY_VATLIST_CODE].PerformAutoResize(PerformAutoSizeType.VisibleRows); 
			cmbVAT.DisplayLayout.Grid.DisplayLayout.Bands[0].Columns[KEY_VATLIST_DESC].PerformAutoResize(PerformAutoSizeType.VisibleRows); 
			SetDisplayMember(KEY_VATLIST_CODE);
		}

		/// <summary>
		/// F8 toggles the shown column: with CODE displayed it switches to DESCRIPTION, otherwise
		/// back to CODE; other keys are ignored.
		/// </summary>
		private void cmbVAT_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if ( e.KeyCode == Keys.F8 )
				if (((cmbVAT.DisplayMember) == KEY_VATLIST_CODE ) ) 
					SetDisplayMember(KEY_VATLIST_DESC);
				else
					SetDisplayMember(KEY_VATLIST_CODE);
		}
		/// <summary>
		/// Any key other than CODE selects the description. The displayed column gets the ascending
		/// sort indicator and the other column gets none.
		/// </summary>
		private void SetDisplayMember(string columnKey)
		{
			if ( columnKey == KEY_VATLIST_CODE ) 
			{ 
				cmbVAT.DisplayMember = KEY_VATLIST_CODE;
				cmbVAT.DisplayLayout.Bands[0].Columns[KEY_VATLIST_CODE].SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending;
				cmbVAT.DisplayLayout.Bands[0].Columns[KEY_VATLIST_DESC].SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.None;
			}
			else 
			{ 
				cmbVAT.DisplayMember = KEY_VATLIST_DESC;
				cmbVAT.DisplayLayout.Bands[0].Columns[KEY_VATLIST_DESC].SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending;
				cmbVAT.DisplayLayout.Bands[0].Columns[KEY_VATLIST_CODE].SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.None;
			}
		}

	}

}
