/*
 * Wraps an Infragistics UltraCombo in a user control for picking a PS discount code from a list
 * with code, percentage and days columns. Assigning a non-null engine to setAppEngine is the step
 * that loads the list and configures the grid, so it must happen before the dropdown, F8 or Leave
 * handlers touch the CODE, PERCENTAGE and DAYS columns. Selecting a row stores its percentage, and
 * each text change or selection raises a selected event through an Events object shared by every
 * instance. On leaving the control, a non-blank code is checked through the engine, and a warning
 * is shown and the text cleared if it is not accepted.
 */
namespace BRAROZO.SME.Codes.UI.Win
{
	using System;
	using System.Drawing;
	using System.ComponentModel;
	using System.Windows.Forms;
	using Infragistics.Win.UltraWinGrid;

	/// <summary>
	/// Summary description for PSDiscCombo.
	/// </summary>
	public class PSDiscCombo : System.Windows.Forms.UserControl
	{
		#region Declarations

		/// <summary>
		/// These keys must match column keys of the bound discount list: the hiding loop compares
		/// them against upper-cased keys, but the later Columns[...] lookups use them exactly as
		/// written.
		/// </summary>
		private const string KEY_PSDISCLIST_CODE		= "CODE";
		private const string KEY_PSDISCLIST_PERCENT	= "PERCENTAGE";
		private const string KEY_PSDISCLIST_DAYS		= "DAYS";

		private string connectionString;
		private BRAROZO.SME.Financials.BusinessLogic.appEngine appBookkeeping;
		
		/// <summary>
		/// Static, so every PSDiscCombo on every form raises its events through this one object.
		/// </summary>
		public static BRAROZO.SME.Financials.Win.Events.Events m_Events = new BRAROZO.SME.Financials.Win.Events.Events();

		private cDiscountList DiscountList	= new cDiscountList();

		/// <summary>
		/// Left as set by the last IsInvalidCode call that saw non-blank text; a blank text leaves
		/// it unchanged.
		/// </summary>
		public bool PSDiscountError			= false;

		private System.ComponentModel.Container components = null;
		#endregion

		#region Properties

		public BRAROZO.SME.Financials.BusinessLogic.appEngine setAppEngine
		{
			get{return appBookkeeping;}
			set{
				
				// A null assignment is ignored and keeps any engine and list already loaded.
				if((value != null)) {
					appBookkeeping = value;
					// The connection string must be taken from the engine before Populate uses it,
					// and the list must be filled before ConfigurePSDiscCombo, which reads its
					// columns.
					connectionString = appBookkeeping.ConnectionBroker;
					DiscountList.Populate(connectionString);
					ConfigurePSDiscCombo();
				}
			}
		}

		/// <summary>
		/// Filled only from the PERCENTAGE cell of a selected row or through PSDiscPercent; it
		/// becomes empty when the selection is cleared.
		/// </summary>
		string percent;
		public string PSDiscPercent
		{
			get{return percent;}
			set{percent = value;}
		}

		#endregion
		
		public PSDiscCombo()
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
			this.cmbPSDisc = new Infragistics.Win.UltraWinGrid.UltraCombo();
			((System.ComponentModel.ISupportInitialize)(this.cmbPSDisc)).BeginInit();
			this.SuspendLayout();
			// 
			// cmbPSDisc
			// 
			this.cmbPSDisc.DisplayMember = "";
			this.cmbPSDisc.Dock = System.Windows.Forms.DockStyle.Fill;
			this.cmbPSDisc.Location = new System.Drawing.Point(0, 0);
			this.cmbPSDisc.Name = "cmbPSDisc";
			this.cmbPSDisc.Size = new System.Drawing.Size(112, 21);
			this.cmbPSDisc.TabIndex = 0;
			this.cmbPSDisc.ValueMember = "";
			this.cmbPSDisc.Leave += new System.EventHandler(this.cmbPSDisc_Leave);
			this.cmbPSDisc.TextChanged += new System.EventHandler(this.cmbTextChanged);
			this.cmbPSDisc.RowSelected += new Infragistics.Win.UltraWinGrid.RowSelectedEventHandler(this.cmbRowSelected);
			this.cmbPSDisc.BeforeDropDown += new System.ComponentModel.CancelEventHandler(this.cmbPSDisc_BeforeDropDown);
			this.cmbPSDisc.AfterCloseUp += new System.EventHandler(this.cmbPSDisc_AfterCloseUp);
			this.cmbPSDisc.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cmbPSDisc_KeyDown);
			// 
			// PSDiscCombo
			// 
			this.Controls.Add(this.cmbPSDisc);
			this.Name = "PSDiscCombo";
			this.Size = new System.Drawing.Size(112, 24);
			((System.ComponentModel.ISupportInitialize)(this.cmbPSDisc)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		public Infragistics.Win.UltraWinGrid.UltraCombo cmbPSDisc;

		/// <summary>
		/// TextChanged fires on each typed character, so listeners get the event before any code is
		/// chosen.
		/// </summary>
		private void cmbTextChanged (object sender, System.EventArgs e)
		{
			m_Events.FirePSDiscSelectedEvent();
		}

		private void cmbPSDisc_Leave(object sender, System.EventArgs e)
		{
			this.IsInvalidCode();
		}

		/// <summary>
		/// Returns true when the typed code has no matching list value. For example, " ab "
		/// matching row AB is uppercased and trimmed to "AB" and passed to GetDiscountCode.
		/// </summary>
		public bool IsInvalidCode()
		{
			if(cmbPSDisc.Text.Trim().Length > 0)
			{
				// Switching back to CODE first means Value is read from the code column, even if
				// F8 had switched the display to another column.
				this.SetDisplayMember(KEY_PSDISCLIST_CODE);
				cPSDisc PSDiscountCode = new cPSDisc(connectionString);
				
				if(cmbPSDisc.Value != null)
				{ 
					// The new cPSDisc above is replaced by whatever the engine returns, which may
					// be null.
					PSDiscountCode = appBookkeeping.GetDiscountCode(cmbPSDisc.Value.ToString().Trim().ToUpper());
					
					this.PSDiscountError = false;
				}
				else
				{
					this.PSDiscountError = true;
				}
				// A null lookup result shows the warning and clears the text, but the returned
				// flag is set only by whether Value was null.
				if(  (this.PSDiscountError == true) || (PSDiscountCode == null) )
				{
                    System.Windows.Forms.MessageBox.Show("This is not a valid PS Discount Code", "Invalid PS Discount Code", MessageBoxButtons.OK, MessageBoxIcon.Warning);
					this.cmbPSDisc.ResetText();
				}
			}
			return this.PSDiscountError;
		}
		/// <summary>
		/// The percentage is kept as the cell's display text, so callers get a string, not a
		/// number.
		/// </summary>
		private void cmbRowSelected(object sender, Infragistics.Win.UltraWinGrid.RowSelectedEventArgs e)
		{
			if(e.Row != null)
				percent = e.Row.Cells[KEY_PSDISCLIST_PERCENT].Text;
			else
				percent = "";
			m_Events.FirePSDiscSelectedEvent();
		}

		#region Methods
		private void ConfigurePSDiscCombo()
		{
			int i = 0;
			// Binding comes first so the band's columns exist for the hiding loop and the key
			// lookups below.
			this.cmbPSDisc.DataSource = this.DiscountList;
			this.cmbPSDisc.AutoEdit = true;
			
			// Hide all columns except CODE, PERCENTAGE and DAYS
			for(; i < this.cmbPSDisc.DisplayLayout.Bands[0].Columns.Count; i++)
				if( (this.cmbPSDisc.DisplayLayout.Bands[0].Columns[i].Key.ToUpper() != KEY_PSDISCLIST_CODE) &&
					(this.cmbPSDisc.DisplayLayout.Bands[0].Columns[i].Key.ToUpper() != KEY_PSDISCLIST_PERCENT)&&
					(this.cmbPSDisc.DisplayLayout.Bands[0].Columns[i].Key.ToUpper() != KEY_PSDISCLIST_DAYS) )
					this.cmbPSDisc.DisplayLayout.Bands[0].Columns[i].Hidden = true;

			// Set the display members
			if(this.cmbPSDisc.DisplayLayout.Bands[0].Columns.Count > 0)
			{
				// Value and display both start on CODE, which is the state the F8 cycle and
				// SetDisplayMember expect.
				this.cmbPSDisc.ValueMember				= PSDiscCombo.KEY_PSDISCLIST_CODE;
				this.cmbPSDisc.DisplayMember			= PSDiscCombo.KEY_PSDISCLIST_CODE;
				this.cmbPSDisc.DisplayLayout.Bands[0].Columns[PSDiscCombo.KEY_PSDISCLIST_CODE].Header.VisiblePosition	= 0;
				this.cmbPSDisc.DisplayLayout.Bands[0].Columns[PSDiscCombo.KEY_PSDISCLIST_PERCENT].Header.VisiblePosition= 1;
				this.cmbPSDisc.DisplayLayout.Bands[0].Columns[PSDiscCombo.KEY_PSDISCLIST_DAYS].Header.VisiblePosition	= 2;
	            
				// Set UltraCombo layout properties
				this.cmbPSDisc.DisplayLayout.Override.CellSpacing		= 0;
				this.cmbPSDisc.DisplayLayout.Override.CellPadding		= 0;
				this.cmbPSDisc.DisplayLayout.Override.BorderStyleCell	= Infragistics.Win.UIElementBorderStyle.None;
				this.cmbPSDisc.DisplayLayout.Override.BorderStyleRow	= Infragistics.Win.UIElementBorderStyle.None;
				this.cmbPSDisc.DropDownWidth							= -1;
			}
		}
		#endregion

		private void cmbPSDisc_AfterCloseUp(object sender, System.EventArgs e)
		{
			this.SetDisplayMember(KEY_PSDISCLIST_CODE);
		}

		private void cmbPSDisc_BeforeDropDown(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// Each dropdown opening resizes the three visible columns to fit the current row
			// contents.
			this.cmbPSDisc.DisplayLayout.Override.ColumnAutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand;

			this.cmbPSDisc.DisplayLayout.Bands[0].Columns[KEY_PSDISCLIST_CODE].PerformAutoResize(	PerformAutoSizeType.VisibleRows );
			this.cmbPSDisc.DisplayLayout.Bands[0].Columns[KEY_PSDISCLIST_PERCENT].PerformAutoResize(PerformAutoSizeType.VisibleRows );
			this.cmbPSDisc.DisplayLayout.Bands[0].Columns[KEY_PSDISCLIST_DAYS].PerformAutoResize(PerformAutoSizeType.VisibleRows );
			
			// Every opening resets the display to CODE, so an F8 choice does not carry over to the
			// next opening.
			this.SetDisplayMember(KEY_PSDISCLIST_CODE);
		}

		/// <summary>
		/// F8 cycles the displayed column CODE → PERCENTAGE → DAYS → CODE. Any other DisplayMember,
		/// such as the empty one set by the designer before configuration, leaves it unchanged.
		/// </summary>
		private void cmbPSDisc_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if(e.KeyCode == Keys.F8)
			{
				switch(this.cmbPSDisc.DisplayMember)
				{
					case PSDiscCombo.KEY_PSDISCLIST_CODE:
						this.SetDisplayMember(PSDiscCombo.KEY_PSDISCLIST_PERCENT);
						break;
					case PSDiscCombo.KEY_PSDISCLIST_PERCENT:
						this.SetDisplayMember(PSDiscCombo.KEY_PSDISCLIST_DAYS);
						break;
					case PSDiscCombo.KEY_PSDISCLIST_DAYS:
						this.SetDisplayMember(PSDiscCombo.KEY_PSDISCLIST_CODE);
						break;
				}
			}
		}
		/// <summary>
		/// Shows the given column in the edit portion, marks it ascending and clears the sort marks
		/// on the other two. Any other key does nothing.
		/// </summary>
		private void SetDisplayMember(string columnKey)
		{
			switch(columnKey)
			{
				case PSDiscCombo.KEY_PSDISCLIST_CODE:
					this.cmbPSDisc.DisplayMember	= PSDiscCombo.KEY_PSDISCLIST_CODE;
					this.cmbPSDisc.DisplayLayout.Bands[0].Columns[PSDiscCombo.KEY_PSDISCLIST_CODE].SortIndicator	= Infragistics.Win.UltraWinGrid.SortIndicator.Ascending;
					this.cmbPSDisc.DisplayLayout.Bands[0].Columns[PSDiscCombo.KEY_PSDISCLIST_PERCENT].SortIndicator= Infragistics.Win.UltraWinGrid.SortIndicator.None;
					this.cmbPSDisc.DisplayLayout.Bands[0].Columns[PSDiscCombo.KEY_PSDISCLIST_DAYS].SortIndicator	= Infragistics.Win.UltraWinGrid.SortIndicator.None;
					break;
				case PSDiscCombo.KEY_PSDISCLIST_PERCENT:
					this.cmbPSDisc.DisplayMember	= PSDiscCombo.KEY_PSDISCLIST_PERCENT;
					this.cmbPSDisc.DisplayLayout.Bands[0].Columns[PSDiscCombo.KEY_PSDISCLIST_PERCENT].SortIndicator	= Infragistics.Win.UltraWinGrid.SortIndicator.Ascending;
					this.cmbPSDisc.DisplayLayout.Bands[0].Columns[PSDiscCombo.KEY_PSDISCLIST_CODE].SortIndicator		= Infragistics.Win.UltraWinGrid.SortIndicator.None;
					this.cmbPSDisc.DisplayLayout.Bands[0].Columns[PSDiscCombo.KEY_PSDISCLIST_DAYS].SortIndicator		= Infragistics.Win.UltraWinGrid.SortIndicator.None;
					break;
				case PSDiscCombo.KEY_PSDISCLIST_DAYS:
					this.cmbPSDisc.DisplayMember	= PSDiscCombo.KEY_PSDISCLIST_DAYS;
					this.cmbPSDisc.DisplayLayout.Bands[0].Columns[PSDiscCombo.KEY_PSDISCLIST_DAYS].SortIndicator	= Infragistics.Win.UltraWinGrid.SortIndicator.Ascending;
					this.cmbPSDisc.DisplayLayout.Bands[0].Columns[PSDiscCombo.KEY_PSDISCLIST_PERCENT].SortIndicator= Infragistics.Win.UltraWinGrid.SortIndicator.None;
					this.cmbPSDisc.DisplayLayout.Bands[0].Columns[PSDiscCombo.KEY_PSDISCLIST_CODE].SortIndicator	= Infragistics.Win.UltraWinGrid.SortIndicator.None;					
					break;
			}
		}
	}
}
