/*
 * Builds a Windows Forms wizard dialog for a grid. The constructor that takes an UltraGridBase
 * stores the grid first, then creates the designer controls with InitializeComponent, and then
 * calls InitializeControls, in that order. The parameterless constructor only creates the controls
 * and leaves the grid reference null. Dispose releases the component container and the two images
 * held by the banner panel and the picture box. The remaining fields hold the navigation buttons,
 * tab pages, file dialogs, and the source, destination and category controls that the wizard
 * shows.
 */
#region Using directives

using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid.Design;


#endregion


namespace Infragistics.Win.UltraWinGrid.Design
{
	/// <summary>
	/// Wizard for loading, saving and resetting grid layouts.
	/// </summary>
	public partial class UltraGridLayoutWizard : System.Windows.Forms.Form
	{
		#region Constructors

		/// <summary>
		/// Used when the wizard works on an actual grid; the grid is assigned before any control
		/// setup runs.
		/// </summary>
		public UltraGridLayoutWizard( UltraGridBase gridBase )
		{
			this.gridBase = gridBase;

			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			// Runs only after InitializeComponent has created the controls declared in the fields
			// below.
			this.InitializeControls();
		}

		/// <summary>
		/// Builds the controls only: gridBase stays null and InitializeControls is not called, so
		/// no grid-specific setup takes place.
		/// </summary>
		public UltraGridLayoutWizard( )
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

		}

		#endregion 

		#region Destructor

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Managed resources are released only on an explicit Dispose call, not when the
			// finalizer runs.
			if( disposing )
			{
				// The designer container may be null, so it is checked before disposal.
				if (components != null) 
				{
					components.Dispose();
				}
				// Disposing a control does not dispose the images assigned to it, so the banner
				// background and the picture box image are released explicitly here.
				if ( this.panelMain.BackgroundImage != null )
					this.panelMain.BackgroundImage.Dispose();

				if( this.pictureBoxControlName.Image != null )
					this.pictureBoxControlName.Image.Dispose();
			}
			// Called on both the disposing and finalizing paths, so the base Form always releases
			// its own handle and resources.
			base.Dispose( disposing );
		}

		#endregion Destructor

		#region Indirect

		private System.Windows.Forms.OpenFileDialog openFileDialog1;
		private System.Windows.Forms.SaveFileDialog saveFileDialog1;
		private System.Windows.Forms.Panel panelSpacer;
		private System.Windows.Forms.Panel panelNavigation;
		private System.Windows.Forms.Button buttonCancel;
		private System.Windows.Forms.Button buttonFinish;
		private System.Windows.Forms.Button buttonNext;
		private System.Windows.Forms.Button buttonBack;

		// added for the display of the side banner
		private System.Windows.Forms.Panel panelMain;
		private System.Windows.Forms.PictureBox pictureBoxControlName;
		private System.Windows.Forms.Panel panelInner;
		private System.Windows.Forms.TabControl tabControl1;

		// used for the option pane on the right
		//
		private System.Windows.Forms.Panel panelOptionArea;

		private System.Windows.Forms.Label labelTitle;


		private System.Windows.Forms.TextBox textBoxSummary;

		// components used for file-destination options
		private System.Windows.Forms.Panel panelDestinationFile;
		private System.Windows.Forms.TextBox textBoxDestFileName;
		private System.Windows.Forms.Button buttonDestFile;
		private System.Windows.Forms.ComboBox comboBoxDestCollection;

		// components used for save options
		private System.Windows.Forms.GroupBox groupBoxSaveOptions;
		private System.Windows.Forms.RadioButton radioButtonDestinationReset;
		private System.Windows.Forms.RadioButton radioButtonDestinationMerge;

		// components used to control the source for the get options
		private System.Windows.Forms.RadioButton radioButtonSourceFile;
		private System.Windows.Forms.RadioButton radioButtonSourceLayoutsCollection;
		private System.Windows.Forms.RadioButton radioButtonSourceDisplayLayout;

		// components used for file-source options
		private System.Windows.Forms.Panel panelSourceFile;
		private System.Windows.Forms.TextBox textBoxSrcFileName;
		private System.Windows.Forms.Button buttonSourceFile;
		private System.Windows.Forms.ComboBox comboBoxSourceCollection;

		private System.Windows.Forms.Button buttonUncheckAll;
		private System.Windows.Forms.Button buttonCheckAll;
		private System.Windows.Forms.Label labelCategories;
		private System.Windows.Forms.CheckBox checkBoxCategories;
		private System.Windows.Forms.CheckedListBox checkListCategories;

		private System.Windows.Forms.TextBox textBoxNotes;
		private System.Windows.Forms.RadioButton radioButtonLoadSave;
		private System.Windows.Forms.RadioButton radioButtonReset;

		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.RadioButton radioButtonDestFile;
		private System.Windows.Forms.RadioButton radioButtonDestLayoutCollection;
		private System.Windows.Forms.RadioButton radioButtonDestDisplayLayout;
		private bool checkListChanging = false;
		private System.Windows.Forms.TabPage tabPageCategories;
		private System.Windows.Forms.TabPage tabPageFinal;
		private System.Windows.Forms.TabPage tabPageStart;
		private System.Windows.Forms.Label labelPageSourceLayoutDesc;
		private System.Windows.Forms.Label labelPageGeneralPropertiesDesc;
		private System.Windows.Forms.Label labelPageSummaryDesc;
		private System.Windows.Forms.Label labelPageDestLayoutDesc;
		private System.Windows.Forms.TabPage tabPageSource;
		private System.Windows.Forms.TabPage tabPageDestination;
		private System.Windows.Forms.ToolTip toolTip1;
		/// <summary>
		/// Null unless the grid-taking constructor received a grid, and still null there if the
		/// caller passed null.
		/// </summary>
		private Infragistics.Win.UltraWinGrid.UltraGridBase gridBase = null;

		#endregion Indirect


	}
}
