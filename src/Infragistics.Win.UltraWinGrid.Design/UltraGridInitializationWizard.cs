/*
 * Builds a Windows Forms dialog for choosing UltraGrid settings, arranged on tab pages of labels,
 * text boxes, combo boxes, check boxes, radio buttons and numeric up-downs, with a navigation
 * strip of Back, Next, Finish and Cancel buttons. Both constructors call InitializeComponent
 * first, so every control field exists before anything reads it. The constructor that takes a grid
 * then passes that grid to InitializeControls. Dispose releases the component container and the
 * two images the form shows, then hands off to the base Form.
 */
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;

namespace Infragistics.Win.UltraWinGrid.Design
{
	/// <summary>
	/// Summary description for UltraGridInitializationWizard.
	/// </summary>
	public partial class UltraGridInitializationWizard : System.Windows.Forms.Form
	{
		/// <summary>
		/// Navigation strip controls: the four wizard buttons plus two splitters and a spacer
		/// panel, which sit next to the buttons in this layout.
		/// </summary>
		private System.Windows.Forms.Panel panelNavigation;
		private System.Windows.Forms.Button buttonCancel;
		private System.Windows.Forms.Button buttonFinish;
		private System.Windows.Forms.Button buttonNext;
		private System.Windows.Forms.Button buttonBack;
		private System.Windows.Forms.Splitter splitterLineLight;
		private System.Windows.Forms.Splitter splitterLineDark;
		private System.Windows.Forms.Panel panelSpacer;
		/// <summary>
		/// Nested panels that hold the content area inside the form, separate from the navigation
		/// strip.
		/// </summary>
		private System.Windows.Forms.Panel panelOuter;
		private System.Windows.Forms.Panel panelMainInner;
		private System.Windows.Forms.Panel panelInner;
		/// <summary>
		/// The tab control and its pages, declared in a non-sequential order (tabPage2, tabPage5,
		/// tabPage1 and so on), so a page's number gives no hint of its position or contents.
		/// </summary>
		private System.Windows.Forms.TabControl tabControl1;
		private System.Windows.Forms.TabPage tabPage2;
		private System.Windows.Forms.Label labelMaxScrollRegions;
		private System.Windows.Forms.Label labelCaption;
		private System.Windows.Forms.TextBox textBoxCaption;
		private System.Windows.Forms.Label labelNullText;
		private System.Windows.Forms.TextBox textBoxNullText;
		private System.Windows.Forms.ComboBox comboBoxTabNavigation;
		private System.Windows.Forms.Label labelTabNavigation;
		private System.Windows.Forms.Label labelInterBandSpacing;
		private System.Windows.Forms.NumericUpDown upDownInterBandSpacing;
		private System.Windows.Forms.Label labelMaxRowScrollRegions;
		private System.Windows.Forms.Label labelMaxColScrollRegions;
		private System.Windows.Forms.NumericUpDown upDownMaxRowScrollRegions;
		private System.Windows.Forms.NumericUpDown upDownMaxColScrollRegions;
		private System.Windows.Forms.Label labelUpdateMode;
		private System.Windows.Forms.ComboBox comboBoxUpdateMode;
		private System.Windows.Forms.TabPage tabPage5;
		private System.Windows.Forms.Label labelRowSpacing;
		private System.Windows.Forms.Label labelMaxSelectedRows;
		private System.Windows.Forms.NumericUpDown upDownMaxSelectedRows;
		private System.Windows.Forms.Label labelDefaultRowHeight;
		private System.Windows.Forms.NumericUpDown upDownDefaultRowHeight;
		private System.Windows.Forms.Label labelRowSpacingAfter;
		private System.Windows.Forms.NumericUpDown upDownRowSpacingAfter;
		private System.Windows.Forms.Label labelRowSpacingBefore;
		private System.Windows.Forms.Label labelRowSizingAutoMaxLines;
		private System.Windows.Forms.NumericUpDown upDownRowSpacingBefore;
		private System.Windows.Forms.NumericUpDown upDownRowSizingAutoMaxLines;
		private System.Windows.Forms.ComboBox comboBoxRowSizingArea;
		private System.Windows.Forms.Label labelRowSizingArea;
		private System.Windows.Forms.ComboBox comboBoxRowSizing;
		private System.Windows.Forms.Label labelRowSizing;
		private System.Windows.Forms.CheckBox checkBoxRowSelectors;
		/// <summary>
		/// Controls for the first group of display options: the add-new box settings, flat mode,
		/// alpha blending and the two view-style choices below.
		/// </summary>
		private System.Windows.Forms.TabPage tabPage1;
		private System.Windows.Forms.Panel panelOptionArea;
		private System.Windows.Forms.Label labelAddNewBoxPrompt;
		private System.Windows.Forms.TextBox textBoxAddNewBoxPrompt;
		private System.Windows.Forms.ComboBox comboBoxAddNewBoxStyle;
		private System.Windows.Forms.Label labelAddNewBoxStyle;
		private System.Windows.Forms.Label label2OtherDisplaySettings;
		private System.Windows.Forms.CheckBox checkBoxAddNewBox;
		private System.Windows.Forms.CheckBox checkBoxFlatMode;
		private System.Windows.Forms.CheckBox checkBoxEnableAlphaBlending;
		/// <summary>
		/// Radio buttons for the band view style: vertical, horizontal or group-by.
		/// </summary>
		private System.Windows.Forms.Panel panelOptionViewStyleBand;
		private System.Windows.Forms.Label labelViewStyleBand;
		private System.Windows.Forms.RadioButton radioButtonVSBGroupBy;
		private System.Windows.Forms.RadioButton radioButtonVSBHorizontal;
		private System.Windows.Forms.RadioButton radioButtonVSBVertical;

		/// <summary>
		/// Radio buttons that choose between single-band and multi-band view styles.
		/// </summary>
		private System.Windows.Forms.Panel panelOptionViewStyle;
		private System.Windows.Forms.Label labelViewStyle;
		private System.Windows.Forms.RadioButton radioButtonViewStyleMulti;
		private System.Windows.Forms.RadioButton radioButtonViewStyleSingle;
		/// <summary>
		/// Selection and editing options: per-item select types for cells, columns, rows and
		/// group-by rows, tooltip styles, and the update and delete permissions.
		/// </summary>
		private System.Windows.Forms.TabPage tabPage3;
		private System.Windows.Forms.Label labelToolTips;
		private System.Windows.Forms.Label labelSelectionType;
		private System.Windows.Forms.Label labelModifications;
		private System.Windows.Forms.ComboBox comboBoxSelectTypeGroupByRow;
		private System.Windows.Forms.Label labelSelectTypeGroupByRow;
		private System.Windows.Forms.ComboBox comboBoxSelectTypeRow;
		private System.Windows.Forms.Label labelSelectTypeRow;
		private System.Windows.Forms.ComboBox comboBoxSelectTypeColumn;
		private System.Windows.Forms.Label labelSelectTypeColumn;
		private System.Windows.Forms.ComboBox comboBoxSelectTypeCell;
		private System.Windows.Forms.Label labelSelectTypeCell;
		private System.Windows.Forms.CheckBox checkBoxTipStyleRowConnector;
		private System.Windows.Forms.CheckBox checkBoxTipStyleScroll;
		private System.Windows.Forms.CheckBox checkBoxTipStyleCell;
		private System.Windows.Forms.CheckBox checkBoxAllowUpdate;
		private System.Windows.Forms.CheckBox checkBoxAllowDelete;
		/// <summary>
		/// Column and group header behaviour: moving, swapping and sizing permissions, the default
		/// column width and the header click action.
		/// </summary>
		private System.Windows.Forms.TabPage tabPage6;
		private System.Windows.Forms.ComboBox comboBoxAllowGroupSwapping;
		private System.Windows.Forms.Label labelGroupSwapping;
		private System.Windows.Forms.ComboBox comboBoxAllowGroupMoving;
		private System.Windows.Forms.Label labelGroupMoving;
		private System.Windows.Forms.Label labelDefaultColWidth;
		private System.Windows.Forms.NumericUpDown upDownDefaultColWidth;
		private System.Windows.Forms.ComboBox comboBoxAllowColSwapping;
		private System.Windows.Forms.Label labelAllowColSwapping;
		private System.Windows.Forms.ComboBox comboBoxAllowColSizing;
		private System.Windows.Forms.Label labelAllowColSizing;
		private System.Windows.Forms.ComboBox comboBoxAllowColumnMoving;
		private System.Windows.Forms.Label labelAllowColumnMoving;
		private System.Windows.Forms.ComboBox comboBoxHeaderClickAction;
		private System.Windows.Forms.Label labelHeaderClickAction;
		private System.Windows.Forms.TabPage tabPage7;
		private System.Windows.Forms.CheckBox checkBoxCellMultiline;
		private System.Windows.Forms.ComboBox comboBoxCellClickAction;
		private System.Windows.Forms.Label labelCellClickAction;
		private System.Windows.Forms.Label labelMaxSelectedCells;
		private System.Windows.Forms.NumericUpDown upDownMaxSelectedCells;
		private System.Windows.Forms.Label labelCellSpacing;
		private System.Windows.Forms.Label labelCellPadding;
		private System.Windows.Forms.NumericUpDown upDownCellSpacing;
		private System.Windows.Forms.NumericUpDown upDownCellPadding;
		/// <summary>
		/// Group-by options: the box prompt, band labels, the column description mask, hiding of
		/// grouped columns and row padding.
		/// </summary>
		private System.Windows.Forms.TabPage tabPage4;
		private System.Windows.Forms.Label labelGroupByRowPadding;
		private System.Windows.Forms.NumericUpDown upDownGroupByRowPadding;
		private System.Windows.Forms.CheckBox checkBoxGroupByColumnsHidden;
		private System.Windows.Forms.ComboBox comboBoxGroupByColumnsDescMask;
		private System.Windows.Forms.Label labelGroupByColumnsDescriptionMask;
		private System.Windows.Forms.ComboBox comboBoxShowGroupByBandLabels;
		private System.Windows.Forms.Label labelGroupByShowBandLabels;
		private System.Windows.Forms.Label labelGroupByBoxPrompt;
		private System.Windows.Forms.TextBox textBoxGroupByBoxPrompt;
		/// <summary>
		/// Title label, main panel and picture box. Dispose frees the main panel's background image
		/// and the picture box image itself.
		/// </summary>
		private System.Windows.Forms.Label labelTitle;
		private System.Windows.Forms.Panel panelMain;
		private System.Windows.Forms.PictureBox pictureBoxControlName;

		private System.Windows.Forms.ComboBox comboAddNew;
		private System.Windows.Forms.Label labelAddNew;

		/// <summary>
		/// Holds components that are tied to the form's lifetime. It starts as null, and Dispose
		/// disposes it only when it has been set.
		/// </summary>
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Starts as null. The grid given to the second constructor reaches InitializeControls as
		/// an argument; the constructor does not assign it to this field.
		/// </summary>
		private UltraGrid				grid = null;

		/// <summary>
		/// Internal, so only code in this assembly can create the form. This constructor builds the
		/// controls but never calls InitializeControls, so no grid's values are loaded into them.
		/// </summary>
		internal UltraGridInitializationWizard()
		{

			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}
		
		/// <summary>
		/// Main entry point: builds the form for a specific grid.
		/// </summary>
		internal UltraGridInitializationWizard(UltraGrid grid)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			// Must come after InitializeComponent, because the control fields it would use are
			// still null until that call creates them.
			InitializeControls(grid);
		}


		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// When disposing is false the call came from the finalizer path, so managed objects
			// are left alone and only base.Dispose runs.
			if( disposing )
			{
				// Guards against a container that was never created, which would otherwise throw a
				// NullReferenceException here.
				if (components != null) 
				{
					components.Dispose();
				}

				// Cleanup the custom image...
				//
				if (panelMain.BackgroundImage != null)
					panelMain.BackgroundImage.Dispose();

				// Each image is checked for null on its own, so a form with only one of the two
				// images set still disposes the other correctly.
				if (pictureBoxControlName.Image != null)
					pictureBoxControlName.Image.Dispose();
			}

			// Always runs, whatever the value of disposing, so the base Form releases its own
			// handle and child controls after the cleanup above.
			base.Dispose( disposing );
		}

	}

}
