/*
 * Hosts a tabbed design-time form that edits an UltraExplorerBar directly: the settings handlers
 * write straight into the control, with no apply step. The Load handler restores window placement
 * from a current-user registry key, fills the style and margin pages, builds the group and item
 * tree, and scans the host form for list-bars; the Closed handler writes the placement back. The
 * tree mirrors the Groups and Items collections index for index, and each node's Tag is a
 * TreeEntry whose object the property grid edits. Add, remove and move operations change the
 * collection and the tree together, and the group combos are rebuilt after each group change. The
 * import page copies checked groups and items from a chosen list-bar into new groups, reading the
 * source only through UltraListbarTypeInfo.
 */
using System;
using System.Text;
using System.Drawing;
using System.Windows.Forms;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Resources;


using System.ComponentModel.Design.Serialization;
using System.Security.Permissions;
using Infragistics.Shared;
using Microsoft.Win32;

namespace Infragistics.Win.UltraWinExplorerBar
{
	/// <summary>
	/// Design-time dialog for configuring an UltraExplorerBar.
	/// </summary>
	public class DesignerDialog : System.Windows.Forms.Form
	{
		#region Private Members

		// we are using this in a lot of places, so just place the value in one constant
		internal static readonly string REG_KEY = UltraExplorerBar.REG_KEY + @"\DesignerDialog";

		/// <summary>
		/// Owns imageList1 and toolTip1, which InitializeComponent creates with it as their
		/// container, so Dispose releases both through this one object.
		/// </summary>
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.TabPage tabPage1;
		private System.Windows.Forms.Splitter splitter1;
		private System.Windows.Forms.TreeView tvObjects;
		private System.Windows.Forms.Panel panel2;
		private System.Windows.Forms.TabPage tabPage2;
		private System.Windows.Forms.Panel panel3;
		/// <summary>
		/// The control being designed. It is set once in the constructor, and the settings handlers
		/// write to it at once, so changes take effect while the dialog is open, with no apply or
		/// undo step.
		/// </summary>
		private UltraExplorerBar explorerBar = null;

		private Infragistics.Win.IGControls.IGButton cmdAddGroup;
		private Infragistics.Win.IGControls.IGButton cmdAddItem;
		private System.Windows.Forms.Panel pnlTitle;
		private System.Windows.Forms.Label lblTitle;
		private System.Windows.Forms.PictureBox pictureBox1;
		private Infragistics.Win.IGControls.IGButton cmdRemoveGroup;
		private Infragistics.Win.IGControls.IGButton cmdRemoveItem;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.TabControl tabMain;
		private System.Windows.Forms.ImageList imageList1;
		private Infragistics.Win.IGControls.IGButton cmdClose;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Splitter splitter2;
		/// <summary>
		/// Holds one ListbarControlWrapper per list-bar found on the host form; its selection
		/// decides which source the import tree and the Start button work on.
		/// </summary>
		private System.Windows.Forms.ListBox lstListbarControls;
		private System.Windows.Forms.Panel pnlImport;
		/// <summary>
		/// Check-box tree of the chosen list-bar's groups (top level) and items (children). Its
		/// TreeEntry tags hold the untyped source objects, and only checked nodes are copied by the
		/// import.
		/// </summary>
		private System.Windows.Forms.TreeView tvListbarObjects;
		private Infragistics.Win.IGControls.IGButton cmdStartImport;
		private Infragistics.Win.IGControls.IGRadioButton opRetainGroups;
		private Infragistics.Win.IGControls.IGRadioButton opClearGroups;
		/// <summary>
		/// Edits whichever object the selected tvObjects node's TreeEntry holds: the explorer bar
		/// for the root node, otherwise a group or an item.
		/// </summary>
		private Infragistics.Shared.UltraPropPagePropertyGrid propertyGrid1;
		private System.Windows.Forms.PictureBox pictureBox2;
		private System.Windows.Forms.TabPage tabPage3;
		private System.Windows.Forms.ComboBox coStyle;
		private Infragistics.Win.IGControls.IGCheckBox chSupportsThemes;
		private System.Windows.Forms.ComboBox coViewStyle;
		private System.Windows.Forms.ComboBox coGroupStyle;
		private System.Windows.Forms.TabPage tabPage4;
		/// <summary>
		/// Limited to 1 to 10 by InitializeComponent; its ValueChanged handler writes the value to
		/// ColumnCount.
		/// </summary>
		private System.Windows.Forms.NumericUpDown spinColumnCount;
		private System.Windows.Forms.TrackBar tbColumnSpacing;
		private System.Windows.Forms.NumericUpDown spinColumnsSpanned;
		/// <summary>
		/// Lists groups by position with no leading entry, so its SelectedIndex is used directly as
		/// an index into Groups.
		/// </summary>
		private System.Windows.Forms.ComboBox coGroups2;
		private System.Windows.Forms.TrackBar tbGroupSpacing;
		/// <summary>
		/// The four margin track bars run from -1 to 100, and each writes one side of the Margins
		/// object chosen through coMargins and coMarginGroups.
		/// </summary>
		private System.Windows.Forms.TrackBar tbLeftMargin;
		private Infragistics.Win.IGControls.IGButton cmdResetMarginsToDefaults;
		private System.Windows.Forms.Label lblMarginSizerInner;
		/// <summary>
		/// Holds three fixed entries added in InitializeSpacingAndMarginsPage: control margins,
		/// item-area outer margins and item-area inner margins, in that order.
		/// </summary>
		private System.Windows.Forms.ComboBox coMargins;
		private System.Windows.Forms.Label lblTopMargin;
		private System.Windows.Forms.Label lblBottomMargin;
		private System.Windows.Forms.Label lblLeftMargin;
		private System.Windows.Forms.Label lblRightMargin;
		private System.Windows.Forms.TrackBar tbBottomMargin;
		private System.Windows.Forms.TrackBar tbRightMargin;
		private System.Windows.Forms.TrackBar tbTopMargin;
		private System.Windows.Forms.GroupBox grpExplorerBarLayout;
		private System.Windows.Forms.GroupBox grpGroupStyle;
		private System.Windows.Forms.Label lblViewStyle;
		private System.Windows.Forms.Label lblControlStyle;
		private System.Windows.Forms.Label lblGroupStyle1;
		private System.Windows.Forms.Label lblGroupStyle2;
		private System.Windows.Forms.Label lblColumnSpacing;
		private System.Windows.Forms.Label lblColumnCount;
		private System.Windows.Forms.GroupBox grpColumnSpanning;
		private System.Windows.Forms.Label lblGroupLayout;
		private System.Windows.Forms.Label lblGroupSpacing;
		private System.Windows.Forms.GroupBox grpMargins;
		private System.Windows.Forms.Label lblColumnsSpanned;
		private System.Windows.Forms.Label lblImportStep3;
		private System.Windows.Forms.Label lblImportStep2;
		private System.Windows.Forms.Label lblImportStep1;
		private System.Windows.Forms.Label lblImportDesc2;
		private System.Windows.Forms.Label lblImportDesc1;
		private System.Windows.Forms.TabPage tabPage5;
		private System.Windows.Forms.Label lblLoadControlLayout;
		private Infragistics.Win.IGControls.IGButton cmdLoadLayout;
		private System.Windows.Forms.GroupBox grpLoadControlLayout;
		private System.Windows.Forms.GroupBox grpSaveControlLayout;
		private System.Windows.Forms.Label lblSaveControlLayout;
		private Infragistics.Win.IGControls.IGButton cmdSaveLayout;
		private System.Windows.Forms.ComboBox coAcceptsFocus;
		private System.Windows.Forms.Label lblAcceptsFocus;
		private System.Windows.Forms.Label label2;
		/// <summary>
		/// picMoveUp and picMoveDown act as buttons: their Click handlers move the selected group
		/// or item, and RefreshButtonsEnabledStatus swaps their image, cursor and tool tip to show
		/// whether a move is possible.
		/// </summary>
		private System.Windows.Forms.PictureBox picMoveUp;
		private System.Windows.Forms.PictureBox picMoveDown;
		private System.Windows.Forms.ToolTip toolTip1;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.Label lblMarginGroup;
		/// <summary>
		/// Starts disabled and is enabled only for the item-area margin choices; its first entry
		/// stands for all groups, so group N sits at position N + 1.
		/// </summary>
		private System.Windows.Forms.ComboBox coMarginGroups;

		#region TreeEntry Class

		/// <summary>
		/// Tag payload for the nodes of both trees. It pairs the edited object with its kind, so
		/// handlers can test EntryType before casting Entry. Neither value can change after
		/// construction.
		/// </summary>
		private class TreeEntry
		{
			private DesignerDialog.TreeEntryType treeEntryType = TreeEntryType.Group;
			private DesignerDialog customizer = null;
			private object entry = null;
			internal TreeEntry( DesignerDialog customizer, DesignerDialog.TreeEntryType treeEntryType, object entry)
			{
				this.customizer = customizer;
				this.treeEntryType = treeEntryType;
				this.entry = entry;
			}

			internal object Entry
			{
				get { return entry; }
			}

			internal DesignerDialog.TreeEntryType EntryType 
			{
				get { return treeEntryType; }
			}
		}

		#endregion //TreeEntry Class

		#region TreeEntryType enum	

		/// <summary>
		/// Control marks the root node of tvObjects, and Group and Item the nodes under it; the
		/// import tree uses only Group and Item.
		/// </summary>
		internal enum TreeEntryType
		{
			Control,
			Group,
			Item
		}

		#endregion //TreeEntryType enum

		/// <summary>
		/// Set by InitializeImportPage after its first run, so the host form is scanned for
		/// list-bars only once per dialog.
		/// </summary>
		private bool importPageInitialized = false;
		/// <summary>
		/// True while tvListbarObjects_AfterCheck is changing check marks, so the AfterCheck events
		/// raised by those changes return at once.
		/// </summary>
		private bool processingAfterCheckEvent = false;
		/// <summary>
		/// True only inside DesignerDialog_Load; tabMain_SelectedIndexChanged ignores tab changes
		/// while it is set.
		/// </summary>
		private bool loading = false;
		/// <summary>
		/// The tab requested by the caller. ApplySettingsFromRegistry selects it, or falls back to
		/// the stored tab when it is Default or out of range.
		/// </summary>
		private DesignerDialogTab initialTab = DesignerDialogTab.Default;
		/// <summary>
		/// Created lazily by SubObjectPropChangeHandler and then reused for every subscribe and
		/// unsubscribe.
		/// </summary>
		private SubObjectPropChangeEventHandler subObjectPropChangeHandler = null;

		#endregion //Private Members

		#region Constructor/Destructor

		/// <summary>
		/// InitializeComponent must run first, because InitializeDialogStrings overwrites texts on
		/// the controls it creates. The pages that read the explorer bar are filled later, in the
		/// Load handler, not here.
		/// </summary>
		internal DesignerDialog(UltraExplorerBar explorerBar, DesignerDialogTab initialTab) 
		{
			//
			// Required designer variable.
			//
			InitializeComponent();

			//
			// Set dialog strings
			//
			InitializeDialogStrings();

			// The fields are assigned before the property grid is initialized, because Initialize
			// receives explorerBar, which is still null before this point.
			this.explorerBar = explorerBar;
			this.initialTab = initialTab;

			//
			// Initialize the property grid
			//
			this.propertyGrid1.Initialize(this.explorerBar);
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Child components are released only on an explicit Dispose, not from a finalizer;
			// components covers the image list and the tool tip.
			if( disposing )
			{
				if(components != null)
					components.Dispose();
			}
			base.Dispose( disposing );
		}

		#endregion //Constructor/Destructor

		#region Windows Form Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(DesignerDialog));
			this.pnlTitle = new System.Windows.Forms.Panel();
			this.pictureBox2 = new System.Windows.Forms.PictureBox();
			this.pictureBox1 = new System.Windows.Forms.PictureBox();
			this.lblTitle = new System.Windows.Forms.Label();
			this.tabMain = new System.Windows.Forms.TabControl();
			this.tabPage3 = new System.Windows.Forms.TabPage();
			this.coAcceptsFocus = new System.Windows.Forms.ComboBox();
			this.lblAcceptsFocus = new System.Windows.Forms.Label();
			this.grpGroupStyle = new System.Windows.Forms.GroupBox();
			this.lblGroupStyle1 = new System.Windows.Forms.Label();
			this.coGroupStyle = new System.Windows.Forms.ComboBox();
			this.lblGroupStyle2 = new System.Windows.Forms.Label();
			this.coStyle = new System.Windows.Forms.ComboBox();
			this.lblViewStyle = new System.Windows.Forms.Label();
			this.chSupportsThemes = new Infragistics.Win.IGControls.IGCheckBox();
			this.lblControlStyle = new System.Windows.Forms.Label();
			this.coViewStyle = new System.Windows.Forms.ComboBox();
			this.tabPage1 = new System.Windows.Forms.TabPage();
			this.panel3 = new System.Windows.Forms.Panel();
			this.propertyGrid1 = new Infragistics.Shared.UltraPropPagePropertyGrid();
			this.splitter1 = new System.Windows.Forms.Splitter();
			this.tvObjects = new System.Windows.Forms.TreeView();
			this.imageList1 = new System.Windows.Forms.ImageList(this.components);
			this.panel2 = new System.Windows.Forms.Panel();
			this.picMoveUp = new System.Windows.Forms.PictureBox();
			this.label1 = new System.Windows.Forms.Label();
			this.cmdAddGroup = new Infragistics.Win.IGControls.IGButton();
			this.cmdAddItem = new Infragistics.Win.IGControls.IGButton();
			this.cmdRemoveGroup = new Infragistics.Win.IGControls.IGButton();
			this.cmdRemoveItem = new Infragistics.Win.IGControls.IGButton();
			this.label2 = new System.Windows.Forms.Label();
			this.picMoveDown = new System.Windows.Forms.PictureBox();
			this.tabPage4 = new System.Windows.Forms.TabPage();
			this.grpExplorerBarLayout = new System.Windows.Forms.GroupBox();
			this.lblColumnSpacing = new System.Windows.Forms.Label();
			this.spinColumnCount = new System.Windows.Forms.NumericUpDown();
			this.lblColumnCount = new System.Windows.Forms.Label();
			this.tbColumnSpacing = new System.Windows.Forms.TrackBar();
			this.grpColumnSpanning = new System.Windows.Forms.GroupBox();
			this.lblColumnsSpanned = new System.Windows.Forms.Label();
			this.spinColumnsSpanned = new System.Windows.Forms.NumericUpDown();
			this.lblGroupLayout = new System.Windows.Forms.Label();
			this.coGroups2 = new System.Windows.Forms.ComboBox();
			this.lblGroupSpacing = new System.Windows.Forms.Label();
			this.tbGroupSpacing = new System.Windows.Forms.TrackBar();
			this.grpMargins = new System.Windows.Forms.GroupBox();
			this.coMarginGroups = new System.Windows.Forms.ComboBox();
			this.lblMarginGroup = new System.Windows.Forms.Label();
			this.label4 = new System.Windows.Forms.Label();
			this.label3 = new System.Windows.Forms.Label();
			this.lblBottomMargin = new System.Windows.Forms.Label();
			this.tbLeftMargin = new System.Windows.Forms.TrackBar();
			this.cmdResetMarginsToDefaults = new Infragistics.Win.IGControls.IGButton();
			this.lblMarginSizerInner = new System.Windows.Forms.Label();
			this.coMargins = new System.Windows.Forms.ComboBox();
			this.lblTopMargin = new System.Windows.Forms.Label();
			this.lblLeftMargin = new System.Windows.Forms.Label();
			this.lblRightMargin = new System.Windows.Forms.Label();
			this.tbBottomMargin = new System.Windows.Forms.TrackBar();
			this.tbRightMargin = new System.Windows.Forms.TrackBar();
			this.tbTopMargin = new System.Windows.Forms.TrackBar();
			this.tabPage5 = new System.Windows.Forms.TabPage();
			this.grpLoadControlLayout = new System.Windows.Forms.GroupBox();
			this.lblLoadControlLayout = new System.Windows.Forms.Label();
			this.cmdLoadLayout = new Infragistics.Win.IGControls.IGButton();
			this.grpSaveControlLayout = new System.Windows.Forms.GroupBox();
			this.lblSaveControlLayout = new System.Windows.Forms.Label();
			this.cmdSaveLayout = new Infragistics.Win.IGControls.IGButton();
			this.tabPage2 = new System.Windows.Forms.TabPage();
			this.pnlImport = new System.Windows.Forms.Panel();
			this.cmdStartImport = new Infragistics.Win.IGControls.IGButton();
			this.lblImportStep3 = new System.Windows.Forms.Label();
			this.opRetainGroups = new Infragistics.Win.IGControls.IGRadioButton();
			this.opClearGroups = new Infragistics.Win.IGControls.IGRadioButton();
			this.lblImportStep2 = new System.Windows.Forms.Label();
			this.tvListbarObjects = new System.Windows.Forms.TreeView();
			this.lblImportStep1 = new System.Windows.Forms.Label();
			this.splitter2 = new System.Windows.Forms.Splitter();
			this.panel1 = new System.Windows.Forms.Panel();
			this.lblImportDesc2 = new System.Windows.Forms.Label();
			this.lstListbarControls = new System.Windows.Forms.ListBox();
			this.lblImportDesc1 = new System.Windows.Forms.Label();
			this.cmdClose = new Infragistics.Win.IGControls.IGButton();
			this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
			this.pnlTitle.SuspendLayout();
			this.tabMain.SuspendLayout();
			this.tabPage3.SuspendLayout();
			this.grpGroupStyle.SuspendLayout();
			this.tabPage1.SuspendLayout();
			this.panel3.SuspendLayout();
			this.panel2.SuspendLayout();
			this.tabPage4.SuspendLayout();
			this.grpExplorerBarLayout.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.spinColumnCount)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.tbColumnSpacing)).BeginInit();
			this.grpColumnSpanning.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.spinColumnsSpanned)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.tbGroupSpacing)).BeginInit();
			this.grpMargins.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.tbLeftMargin)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.tbBottomMargin)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.tbRightMargin)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.tbTopMargin)).BeginInit();
			this.tabPage5.SuspendLayout();
			this.grpLoadControlLayout.SuspendLayout();
			this.grpSaveControlLayout.SuspendLayout();
			this.tabPage2.SuspendLayout();
			this.pnlImport.SuspendLayout();
			this.panel1.SuspendLayout();
			this.SuspendLayout();
			// 
			// pnlTitle
			// 
			this.pnlTitle.BackColor = System.Drawing.Color.White;
			this.pnlTitle.Controls.AddRange(new System.Windows.Forms.Control[] {
																					this.pictureBox2,
																					this.pictureBox1,
																					this.lblTitle});
			this.pnlTitle.Dock = System.Windows.Forms.DockStyle.Top;
			this.pnlTitle.Name = "pnlTitle";
			this.pnlTitle.Size = new System.Drawing.Size(528, 48);
			this.pnlTitle.TabIndex = 0;
			// 
			// pictureBox2
			// 
			this.pictureBox2.Anchor = (System.Windows.Forms.AnchorStyles.Right | System.Windows.Forms.AnchorStyles.Top);
			this.pictureBox2.Image = ((System.Drawing.Bitmap)(resources.GetObject("pictureBox2.Image")));
			this.pictureBox2.Location = new System.Drawing.Point(408, 9);
			this.pictureBox2.Name = "pictureBox2";
			this.pictureBox2.Size = new System.Drawing.Size(120, 32);
			this.pictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
			this.pictureBox2.TabIndex = 2;
			this.pictureBox2.TabStop = false;
			// 
			// pictureBox1
			// 
			this.pictureBox1.BackColor = System.Drawing.Color.Transparent;
			this.pictureBox1.Image = ((System.Drawing.Bitmap)(resources.GetObject("pictureBox1.Image")));
			this.pictureBox1.Location = new System.Drawing.Point(8, 8);
			this.pictureBox1.Name = "pictureBox1";
			this.pictureBox1.Size = new System.Drawing.Size(32, 32);
			this.pictureBox1.TabIndex = 1;
			this.pictureBox1.TabStop = false;
			// 
			// lblTitle
			// 
			this.lblTitle.BackColor = System.Drawing.Color.Transparent;
			this.lblTitle.Font = new System.Drawing.Font("Microsoft Sans Serif", 16F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.lblTitle.ForeColor = System.Drawing.Color.FromArgb(((System.Byte)(0)), ((System.Byte)(0)), ((System.Byte)(192)));
			this.lblTitle.Location = new System.Drawing.Point(48, 6);
			this.lblTitle.Name = "lblTitle";
			this.lblTitle.Size = new System.Drawing.Size(323, 40);
			this.lblTitle.TabIndex = 0;
			this.lblTitle.Text = "UltraExplorerBar";
			this.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// tabMain
			// 
			this.tabMain.Anchor = (((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right);
			this.tabMain.Controls.AddRange(new System.Windows.Forms.Control[] {
																				  this.tabPage3,
																				  this.tabPage1,
																				  this.tabPage4,
																				  this.tabPage5,
																				  this.tabPage2});
			this.tabMain.Location = new System.Drawing.Point(8, 56);
			this.tabMain.Name = "tabMain";
			this.tabMain.SelectedIndex = 0;
			this.tabMain.Size = new System.Drawing.Size(512, 328);
			this.tabMain.TabIndex = 0;
			this.tabMain.SelectedIndexChanged += new System.EventHandler(this.tabMain_SelectedIndexChanged);
			// 
			// tabPage3
			// 
			this.tabPage3.Controls.AddRange(new System.Windows.Forms.Control[] {
																				   this.coAcceptsFocus,
																				   this.lblAcceptsFocus,
																				   this.grpGroupStyle,
																				   this.coStyle,
																				   this.lblViewStyle,
																				   this.chSupportsThemes,
																				   this.lblControlStyle,
																				   this.coViewStyle});
			this.tabPage3.Location = new System.Drawing.Point(4, 22);
			this.tabPage3.Name = "tabPage3";
			this.tabPage3.Size = new System.Drawing.Size(504, 302);
			this.tabPage3.TabIndex = 2;
			this.tabPage3.Text = "Control Style";
			// 
			// coAcceptsFocus
			// 
			this.coAcceptsFocus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.coAcceptsFocus.Location = new System.Drawing.Point(16, 144);
			this.coAcceptsFocus.Name = "coAcceptsFocus";
			this.coAcceptsFocus.Size = new System.Drawing.Size(216, 21);
			this.coAcceptsFocus.TabIndex = 5;
			this.coAcceptsFocus.SelectedIndexChanged += new System.EventHandler(this.coAcceptsFocus_SelectedIndexChanged);
			// 
			// lblAcceptsFocus
			// 
			this.lblAcceptsFocus.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.lblAcceptsFocus.Location = new System.Drawing.Point(16, 128);
			this.lblAcceptsFocus.Name = "lblAcceptsFocus";
			this.lblAcceptsFocus.Size = new System.Drawing.Size(208, 16);
			this.lblAcceptsFocus.TabIndex = 4;
			this.lblAcceptsFocus.Text = "&Accepts Focus";
			// 
			// grpGroupStyle
			// 
			this.grpGroupStyle.Controls.AddRange(new System.Windows.Forms.Control[] {
																						this.lblGroupStyle1,
																						this.coGroupStyle,
																						this.lblGroupStyle2});
			this.grpGroupStyle.Location = new System.Drawing.Point(256, 16);
			this.grpGroupStyle.Name = "grpGroupStyle";
			this.grpGroupStyle.Size = new System.Drawing.Size(232, 192);
			this.grpGroupStyle.TabIndex = 7;
			this.grpGroupStyle.TabStop = false;
			this.grpGroupStyle.Text = "Group Style";
			// 
			// lblGroupStyle1
			// 
			this.lblGroupStyle1.Location = new System.Drawing.Point(16, 32);
			this.lblGroupStyle1.Name = "lblGroupStyle1";
			this.lblGroupStyle1.Size = new System.Drawing.Size(200, 56);
			this.lblGroupStyle1.TabIndex = 8;
			this.lblGroupStyle1.Text = "This will set the default style (large icons, small icons etc.) for all groups.";
			// 
			// coGroupStyle
			// 
			this.coGroupStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.coGroupStyle.Location = new System.Drawing.Point(16, 152);
			this.coGroupStyle.Name = "coGroupStyle";
			this.coGroupStyle.Size = new System.Drawing.Size(200, 21);
			this.coGroupStyle.TabIndex = 10;
			this.coGroupStyle.SelectedIndexChanged += new System.EventHandler(this.coGroupStyle_SelectedIndexChanged);
			// 
			// lblGroupStyle2
			// 
			this.lblGroupStyle2.Location = new System.Drawing.Point(16, 88);
			this.lblGroupStyle2.Name = "lblGroupStyle2";
			this.lblGroupStyle2.Size = new System.Drawing.Size(200, 56);
			this.lblGroupStyle2.TabIndex = 9;
			this.lblGroupStyle2.Text = "It can be overridden for individual groups via the Group\'s Settings.Style propert" +
				"y.";
			// 
			// coStyle
			// 
			this.coStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.coStyle.Location = new System.Drawing.Point(16, 32);
			this.coStyle.Name = "coStyle";
			this.coStyle.Size = new System.Drawing.Size(216, 21);
			this.coStyle.TabIndex = 1;
			this.coStyle.SelectedIndexChanged += new System.EventHandler(this.coStyle_SelectedIndexChanged);
			// 
			// lblViewStyle
			// 
			this.lblViewStyle.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.lblViewStyle.Location = new System.Drawing.Point(16, 72);
			this.lblViewStyle.Name = "lblViewStyle";
			this.lblViewStyle.Size = new System.Drawing.Size(152, 16);
			this.lblViewStyle.TabIndex = 2;
			this.lblViewStyle.Text = "&View Style (look)";
			// 
			// chSupportsThemes
			// 
			this.chSupportsThemes.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.chSupportsThemes.Location = new System.Drawing.Point(16, 200);
			this.chSupportsThemes.Name = "chSupportsThemes";
			this.chSupportsThemes.Size = new System.Drawing.Size(208, 16);
			this.chSupportsThemes.TabIndex = 6;
			this.chSupportsThemes.Text = "&Use XP Themes";
			this.chSupportsThemes.CheckedChanged += new System.EventHandler(this.chSupportsThemes_CheckedChanged);
			// 
			// lblControlStyle
			// 
			this.lblControlStyle.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.lblControlStyle.Location = new System.Drawing.Point(16, 16);
			this.lblControlStyle.Name = "lblControlStyle";
			this.lblControlStyle.Size = new System.Drawing.Size(160, 16);
			this.lblControlStyle.TabIndex = 0;
			this.lblControlStyle.Text = "&Control Style (behavior)";
			// 
			// coViewStyle
			// 
			this.coViewStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.coViewStyle.Location = new System.Drawing.Point(16, 88);
			this.coViewStyle.Name = "coViewStyle";
			this.coViewStyle.Size = new System.Drawing.Size(216, 21);
			this.coViewStyle.TabIndex = 3;
			this.coViewStyle.SelectedIndexChanged += new System.EventHandler(this.coViewStyle_SelectedIndexChanged);
			// 
			// tabPage1
			// 
			this.tabPage1.Controls.AddRange(new System.Windows.Forms.Control[] {
																				   this.panel3,
																				   this.splitter1,
																				   this.tvObjects,
																				   this.panel2});
			this.tabPage1.Location = new System.Drawing.Point(4, 22);
			this.tabPage1.Name = "tabPage1";
			this.tabPage1.Size = new System.Drawing.Size(504, 302);
			this.tabPage1.TabIndex = 0;
			this.tabPage1.Text = "Groups and Items";
			// 
			// panel3
			// 
			this.panel3.Controls.AddRange(new System.Windows.Forms.Control[] {
																				 this.propertyGrid1});
			this.panel3.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panel3.Location = new System.Drawing.Point(157, 40);
			this.panel3.Name = "panel3";
			this.panel3.Size = new System.Drawing.Size(347, 262);
			this.panel3.TabIndex = 8;
			// 
			// propertyGrid1
			// 
			this.propertyGrid1.CommandsVisibleIfAvailable = true;
			this.propertyGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.propertyGrid1.HelpVisible = false;
			this.propertyGrid1.LargeButtons = false;
			this.propertyGrid1.LineColor = System.Drawing.SystemColors.ScrollBar;
			this.propertyGrid1.Name = "propertyGrid1";
			this.propertyGrid1.PropertySort = System.Windows.Forms.PropertySort.Alphabetical;
			this.propertyGrid1.Size = new System.Drawing.Size(347, 262);
			this.propertyGrid1.TabIndex = 6;
			this.propertyGrid1.Text = "propertyGrid1";
			this.propertyGrid1.ToolbarVisible = false;
			this.propertyGrid1.ViewBackColor = System.Drawing.SystemColors.Window;
			this.propertyGrid1.ViewForeColor = System.Drawing.SystemColors.WindowText;
			// 
			// splitter1
			// 
			this.splitter1.Location = new System.Drawing.Point(152, 40);
			this.splitter1.Name = "splitter1";
			this.splitter1.Size = new System.Drawing.Size(5, 262);
			this.splitter1.TabIndex = 7;
			this.splitter1.TabStop = false;
			// 
			// tvObjects
			// 
			this.tvObjects.Dock = System.Windows.Forms.DockStyle.Left;
			this.tvObjects.HideSelection = false;
			this.tvObjects.ImageList = this.imageList1;
			this.tvObjects.Location = new System.Drawing.Point(0, 40);
			this.tvObjects.Name = "tvObjects";
			this.tvObjects.Size = new System.Drawing.Size(152, 262);
			this.tvObjects.TabIndex = 5;
			this.tvObjects.KeyDown += new System.Windows.Forms.KeyEventHandler(this.tvObjects_KeyDown);
			this.tvObjects.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.tvObjects_AfterSelect);
			// 
			// imageList1
			// 
			this.imageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
			this.imageList1.ImageSize = new System.Drawing.Size(16, 16);
			this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
			this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
			// 
			// panel2
			// 
			this.panel2.BackColor = System.Drawing.SystemColors.Control;
			this.panel2.Controls.AddRange(new System.Windows.Forms.Control[] {
																				 this.picMoveUp,
																				 this.label1,
																				 this.cmdAddGroup,
																				 this.cmdAddItem,
																				 this.cmdRemoveGroup,
																				 this.cmdRemoveItem,
																				 this.label2,
																				 this.picMoveDown});
			this.panel2.Dock = System.Windows.Forms.DockStyle.Top;
			this.panel2.Name = "panel2";
			this.panel2.Size = new System.Drawing.Size(504, 40);
			this.panel2.TabIndex = 5;
			// 
			// picMoveUp
			// 
			this.picMoveUp.Cursor = System.Windows.Forms.Cursors.Hand;
			this.picMoveUp.Image = ((System.Drawing.Bitmap)(resources.GetObject("picMoveUp.Image")));
			this.picMoveUp.Location = new System.Drawing.Point(448, 12);
			this.picMoveUp.Name = "picMoveUp";
			this.picMoveUp.Size = new System.Drawing.Size(16, 16);
			this.picMoveUp.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
			this.picMoveUp.TabIndex = 7;
			this.picMoveUp.TabStop = false;
			this.picMoveUp.Click += new System.EventHandler(this.picMoveUp_Click);
			this.picMoveUp.DoubleClick += new System.EventHandler(this.picMoveUp_DoubleClick);
			// 
			// label1
			// 
			this.label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.label1.Location = new System.Drawing.Point(203, 8);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(1, 24);
			this.label1.TabIndex = 6;
			// 
			// cmdAddGroup
			// 
			this.cmdAddGroup.BackColor = System.Drawing.SystemColors.Control;
			this.cmdAddGroup.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
			this.cmdAddGroup.Image = ((System.Drawing.Bitmap)(resources.GetObject("cmdAddGroup.Image")));
			this.cmdAddGroup.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.cmdAddGroup.Location = new System.Drawing.Point(8, 8);
			this.cmdAddGroup.Name = "cmdAddGroup";
			this.cmdAddGroup.Size = new System.Drawing.Size(88, 23);
			this.cmdAddGroup.TabIndex = 0;
			this.cmdAddGroup.Text = "&Add Group";
			this.cmdAddGroup.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.cmdAddGroup.Click += new System.EventHandler(this.cmdAddGroup_Click);
			// 
			// cmdAddItem
			// 
			this.cmdAddItem.BackColor = System.Drawing.SystemColors.Control;
			this.cmdAddItem.Enabled = false;
			this.cmdAddItem.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
			this.cmdAddItem.Image = ((System.Drawing.Bitmap)(resources.GetObject("cmdAddItem.Image")));
			this.cmdAddItem.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.cmdAddItem.Location = new System.Drawing.Point(104, 8);
			this.cmdAddItem.Name = "cmdAddItem";
			this.cmdAddItem.Size = new System.Drawing.Size(88, 23);
			this.cmdAddItem.TabIndex = 1;
			this.cmdAddItem.Text = "A&dd Item";
			this.cmdAddItem.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.cmdAddItem.Click += new System.EventHandler(this.cmdAddItem_Click);
			// 
			// cmdRemoveGroup
			// 
			this.cmdRemoveGroup.BackColor = System.Drawing.SystemColors.Control;
			this.cmdRemoveGroup.Enabled = false;
			this.cmdRemoveGroup.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
			this.cmdRemoveGroup.Image = ((System.Drawing.Bitmap)(resources.GetObject("cmdRemoveGroup.Image")));
			this.cmdRemoveGroup.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.cmdRemoveGroup.Location = new System.Drawing.Point(214, 8);
			this.cmdRemoveGroup.Name = "cmdRemoveGroup";
			this.cmdRemoveGroup.Size = new System.Drawing.Size(104, 23);
			this.cmdRemoveGroup.TabIndex = 2;
			this.cmdRemoveGroup.Text = "&Remove Group";
			this.cmdRemoveGroup.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.cmdRemoveGroup.Click += new System.EventHandler(this.cmdRemoveGroup_Click);
			// 
			// cmdRemoveItem
			// 
			this.cmdRemoveItem.BackColor = System.Drawing.SystemColors.Control;
			this.cmdRemoveItem.Enabled = false;
			this.cmdRemoveItem.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
			this.cmdRemoveItem.Image = ((System.Drawing.Bitmap)(resources.GetObject("cmdRemoveItem.Image")));
			this.cmdRemoveItem.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.cmdRemoveItem.Location = new System.Drawing.Point(326, 8);
			this.cmdRemoveItem.Name = "cmdRemoveItem";
			this.cmdRemoveItem.Size = new System.Drawing.Size(104, 23);
			this.cmdRemoveItem.TabIndex = 3;
			this.cmdRemoveItem.Text = "R&emove Item";
			this.cmdRemoveItem.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.cmdRemoveItem.Click += new System.EventHandler(this.cmdRemoveItem_Click);
			// 
			// label2
			// 
			this.label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.label2.Location = new System.Drawing.Point(440, 8);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(1, 24);
			this.label2.TabIndex = 6;
			// 
			// picMoveDown
			// 
			this.picMoveDown.Cursor = System.Windows.Forms.Cursors.Hand;
			this.picMoveDown.Image = ((System.Drawing.Bitmap)(resources.GetObject("picMoveDown.Image")));
			this.picMoveDown.Location = new System.Drawing.Point(470, 12);
			this.picMoveDown.Name = "picMoveDown";
			this.picMoveDown.Size = new System.Drawing.Size(16, 16);
			this.picMoveDown.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
			this.picMoveDown.TabIndex = 7;
			this.picMoveDown.TabStop = false;
			this.picMoveDown.Click += new System.EventHandler(this.picMoveDown_Click);
			this.picMoveDown.DoubleClick += new System.EventHandler(this.picMoveDown_DoubleClick);
			// 
			// tabPage4
			// 
			this.tabPage4.Controls.AddRange(new System.Windows.Forms.Control[] {
																				   this.grpExplorerBarLayout,
																				   this.grpMargins});
			this.tabPage4.Location = new System.Drawing.Point(4, 22);
			this.tabPage4.Name = "tabPage4";
			this.tabPage4.Size = new System.Drawing.Size(504, 302);
			this.tabPage4.TabIndex = 3;
			this.tabPage4.Text = "Margins/Spacing";
			// 
			// grpExplorerBarLayout
			// 
			this.grpExplorerBarLayout.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left);
			this.grpExplorerBarLayout.Controls.AddRange(new System.Windows.Forms.Control[] {
																							   this.lblColumnSpacing,
																							   this.spinColumnCount,
																							   this.lblColumnCount,
																							   this.tbColumnSpacing,
																							   this.grpColumnSpanning,
																							   this.lblGroupSpacing,
																							   this.tbGroupSpacing});
			this.grpExplorerBarLayout.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.grpExplorerBarLayout.Location = new System.Drawing.Point(224, 8);
			this.grpExplorerBarLayout.Name = "grpExplorerBarLayout";
			this.grpExplorerBarLayout.Size = new System.Drawing.Size(272, 288);
			this.grpExplorerBarLayout.TabIndex = 11;
			this.grpExplorerBarLayout.TabStop = false;
			this.grpExplorerBarLayout.Text = "Column Layout (ExplorerBar Style only)";
			// 
			// lblColumnSpacing
			// 
			this.lblColumnSpacing.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.lblColumnSpacing.Location = new System.Drawing.Point(16, 157);
			this.lblColumnSpacing.Name = "lblColumnSpacing";
			this.lblColumnSpacing.Size = new System.Drawing.Size(240, 16);
			this.lblColumnSpacing.TabIndex = 19;
			this.lblColumnSpacing.Text = "&Spacing between columns";
			// 
			// spinColumnCount
			// 
			this.spinColumnCount.Location = new System.Drawing.Point(24, 40);
			this.spinColumnCount.Maximum = new System.Decimal(new int[] {
																			10,
																			0,
																			0,
																			0});
			this.spinColumnCount.Minimum = new System.Decimal(new int[] {
																			1,
																			0,
																			0,
																			0});
			this.spinColumnCount.Name = "spinColumnCount";
			this.spinColumnCount.Size = new System.Drawing.Size(40, 21);
			this.spinColumnCount.TabIndex = 13;
			this.spinColumnCount.Value = new System.Decimal(new int[] {
																		  1,
																		  0,
																		  0,
																		  0});
			this.spinColumnCount.ValueChanged += new System.EventHandler(this.spinColumnCount_ValueChanged);
			// 
			// lblColumnCount
			// 
			this.lblColumnCount.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.lblColumnCount.Location = new System.Drawing.Point(24, 24);
			this.lblColumnCount.Name = "lblColumnCount";
			this.lblColumnCount.Size = new System.Drawing.Size(224, 16);
			this.lblColumnCount.TabIndex = 12;
			this.lblColumnCount.Text = "&Number of columns for groups";
			// 
			// tbColumnSpacing
			// 
			this.tbColumnSpacing.AutoSize = false;
			this.tbColumnSpacing.Location = new System.Drawing.Point(16, 173);
			this.tbColumnSpacing.Maximum = 100;
			this.tbColumnSpacing.Name = "tbColumnSpacing";
			this.tbColumnSpacing.Size = new System.Drawing.Size(144, 45);
			this.tbColumnSpacing.TabIndex = 20;
			this.tbColumnSpacing.TickFrequency = 5;
			this.tbColumnSpacing.Scroll += new System.EventHandler(this.tbColumnSpacing_Scroll);
			// 
			// grpColumnSpanning
			// 
			this.grpColumnSpanning.Controls.AddRange(new System.Windows.Forms.Control[] {
																							this.lblColumnsSpanned,
																							this.spinColumnsSpanned,
																							this.lblGroupLayout,
																							this.coGroups2});
			this.grpColumnSpanning.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.grpColumnSpanning.Location = new System.Drawing.Point(16, 73);
			this.grpColumnSpanning.Name = "grpColumnSpanning";
			this.grpColumnSpanning.Size = new System.Drawing.Size(240, 74);
			this.grpColumnSpanning.TabIndex = 14;
			this.grpColumnSpanning.TabStop = false;
			this.grpColumnSpanning.Text = "Column Spanning";
			// 
			// lblColumnsSpanned
			// 
			this.lblColumnsSpanned.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.lblColumnsSpanned.Location = new System.Drawing.Point(120, 24);
			this.lblColumnsSpanned.Name = "lblColumnsSpanned";
			this.lblColumnsSpanned.Size = new System.Drawing.Size(112, 16);
			this.lblColumnsSpanned.TabIndex = 17;
			this.lblColumnsSpanned.Text = "&Columns spanned";
			// 
			// spinColumnsSpanned
			// 
			this.spinColumnsSpanned.Location = new System.Drawing.Point(120, 40);
			this.spinColumnsSpanned.Maximum = new System.Decimal(new int[] {
																			   10,
																			   0,
																			   0,
																			   0});
			this.spinColumnsSpanned.Minimum = new System.Decimal(new int[] {
																			   1,
																			   0,
																			   0,
																			   0});
			this.spinColumnsSpanned.Name = "spinColumnsSpanned";
			this.spinColumnsSpanned.Size = new System.Drawing.Size(40, 21);
			this.spinColumnsSpanned.TabIndex = 18;
			this.spinColumnsSpanned.Value = new System.Decimal(new int[] {
																			 1,
																			 0,
																			 0,
																			 0});
			this.spinColumnsSpanned.ValueChanged += new System.EventHandler(this.spinColumnsSpanned_ValueChanged);
			// 
			// lblGroupLayout
			// 
			this.lblGroupLayout.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.lblGroupLayout.Location = new System.Drawing.Point(8, 24);
			this.lblGroupLayout.Name = "lblGroupLayout";
			this.lblGroupLayout.Size = new System.Drawing.Size(96, 16);
			this.lblGroupLayout.TabIndex = 15;
			this.lblGroupLayout.Text = "&Group";
			// 
			// coGroups2
			// 
			this.coGroups2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.coGroups2.Location = new System.Drawing.Point(8, 40);
			this.coGroups2.Name = "coGroups2";
			this.coGroups2.Size = new System.Drawing.Size(96, 21);
			this.coGroups2.TabIndex = 16;
			this.coGroups2.SelectedIndexChanged += new System.EventHandler(this.coGroups2_SelectedIndexChanged);
			// 
			// lblGroupSpacing
			// 
			this.lblGroupSpacing.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.lblGroupSpacing.Location = new System.Drawing.Point(16, 221);
			this.lblGroupSpacing.Name = "lblGroupSpacing";
			this.lblGroupSpacing.Size = new System.Drawing.Size(240, 16);
			this.lblGroupSpacing.TabIndex = 21;
			this.lblGroupSpacing.Text = "S&pacing between groups";
			// 
			// tbGroupSpacing
			// 
			this.tbGroupSpacing.AutoSize = false;
			this.tbGroupSpacing.Location = new System.Drawing.Point(16, 237);
			this.tbGroupSpacing.Maximum = 100;
			this.tbGroupSpacing.Name = "tbGroupSpacing";
			this.tbGroupSpacing.Size = new System.Drawing.Size(144, 45);
			this.tbGroupSpacing.TabIndex = 22;
			this.tbGroupSpacing.TickFrequency = 5;
			this.tbGroupSpacing.Scroll += new System.EventHandler(this.tbGroupSpacing_Scroll);
			// 
			// grpMargins
			// 
			this.grpMargins.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left);
			this.grpMargins.Controls.AddRange(new System.Windows.Forms.Control[] {
																					 this.coMarginGroups,
																					 this.lblMarginGroup,
																					 this.label4,
																					 this.label3,
																					 this.lblBottomMargin,
																					 this.tbLeftMargin,
																					 this.cmdResetMarginsToDefaults,
																					 this.lblMarginSizerInner,
																					 this.coMargins,
																					 this.lblTopMargin,
																					 this.lblLeftMargin,
																					 this.lblRightMargin,
																					 this.tbBottomMargin,
																					 this.tbRightMargin,
																					 this.tbTopMargin});
			this.grpMargins.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.grpMargins.Location = new System.Drawing.Point(8, 8);
			this.grpMargins.Name = "grpMargins";
			this.grpMargins.Size = new System.Drawing.Size(192, 288);
			this.grpMargins.TabIndex = 0;
			this.grpMargins.TabStop = false;
			this.grpMargins.Text = "&Margins";
			// 
			// coMarginGroups
			// 
			this.coMarginGroups.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.coMarginGroups.Enabled = false;
			this.coMarginGroups.Location = new System.Drawing.Point(72, 53);
			this.coMarginGroups.Name = "coMarginGroups";
			this.coMarginGroups.Size = new System.Drawing.Size(112, 21);
			this.coMarginGroups.TabIndex = 14;
			this.coMarginGroups.SelectedIndexChanged += new System.EventHandler(this.coMarginGroups_SelectedIndexChanged);
			// 
			// lblMarginGroup
			// 
			this.lblMarginGroup.Enabled = false;
			this.lblMarginGroup.Location = new System.Drawing.Point(20, 56);
			this.lblMarginGroup.Name = "lblMarginGroup";
			this.lblMarginGroup.Size = new System.Drawing.Size(56, 16);
			this.lblMarginGroup.TabIndex = 13;
			this.lblMarginGroup.Text = "In Group:";
			// 
			// label4
			// 
			this.label4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.label4.Location = new System.Drawing.Point(8, 63);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(12, 1);
			this.label4.TabIndex = 12;
			// 
			// label3
			// 
			this.label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.label3.Location = new System.Drawing.Point(8, 45);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(1, 18);
			this.label3.TabIndex = 11;
			// 
			// lblBottomMargin
			// 
			this.lblBottomMargin.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.lblBottomMargin.Location = new System.Drawing.Point(48, 192);
			this.lblBottomMargin.Name = "lblBottomMargin";
			this.lblBottomMargin.Size = new System.Drawing.Size(80, 16);
			this.lblBottomMargin.TabIndex = 8;
			this.lblBottomMargin.Text = "&Bottom";
			this.lblBottomMargin.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// tbLeftMargin
			// 
			this.tbLeftMargin.AutoSize = false;
			this.tbLeftMargin.Location = new System.Drawing.Point(16, 160);
			this.tbLeftMargin.Maximum = 100;
			this.tbLeftMargin.Minimum = -1;
			this.tbLeftMargin.Name = "tbLeftMargin";
			this.tbLeftMargin.Size = new System.Drawing.Size(48, 45);
			this.tbLeftMargin.TabIndex = 5;
			this.tbLeftMargin.TickStyle = System.Windows.Forms.TickStyle.None;
			this.tbLeftMargin.Scroll += new System.EventHandler(this.tbLeftMargin_Scroll);
			// 
			// cmdResetMarginsToDefaults
			// 
			this.cmdResetMarginsToDefaults.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.cmdResetMarginsToDefaults.Location = new System.Drawing.Point(32, 256);
			this.cmdResetMarginsToDefaults.Name = "cmdResetMarginsToDefaults";
			this.cmdResetMarginsToDefaults.Size = new System.Drawing.Size(128, 24);
			this.cmdResetMarginsToDefaults.TabIndex = 10;
			this.cmdResetMarginsToDefaults.Text = "R&eset to defaults";
			this.cmdResetMarginsToDefaults.Click += new System.EventHandler(this.cmdResetMarginsToDefaults_Click);
			// 
			// lblMarginSizerInner
			// 
			this.lblMarginSizerInner.BackColor = System.Drawing.SystemColors.ControlDark;
			this.lblMarginSizerInner.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.lblMarginSizerInner.Location = new System.Drawing.Point(72, 144);
			this.lblMarginSizerInner.Name = "lblMarginSizerInner";
			this.lblMarginSizerInner.Size = new System.Drawing.Size(40, 40);
			this.lblMarginSizerInner.TabIndex = 3;
			// 
			// coMargins
			// 
			this.coMargins.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.coMargins.Location = new System.Drawing.Point(8, 24);
			this.coMargins.Name = "coMargins";
			this.coMargins.Size = new System.Drawing.Size(176, 21);
			this.coMargins.TabIndex = 1;
			this.coMargins.SelectedIndexChanged += new System.EventHandler(this.coMargins_SelectedIndexChanged);
			// 
			// lblTopMargin
			// 
			this.lblTopMargin.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.lblTopMargin.Location = new System.Drawing.Point(56, 96);
			this.lblTopMargin.Name = "lblTopMargin";
			this.lblTopMargin.Size = new System.Drawing.Size(72, 16);
			this.lblTopMargin.TabIndex = 2;
			this.lblTopMargin.Text = "&Top";
			this.lblTopMargin.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// lblLeftMargin
			// 
			this.lblLeftMargin.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.lblLeftMargin.Location = new System.Drawing.Point(8, 144);
			this.lblLeftMargin.Name = "lblLeftMargin";
			this.lblLeftMargin.Size = new System.Drawing.Size(56, 16);
			this.lblLeftMargin.TabIndex = 4;
			this.lblLeftMargin.Text = "&Left";
			this.lblLeftMargin.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// lblRightMargin
			// 
			this.lblRightMargin.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.lblRightMargin.Location = new System.Drawing.Point(112, 144);
			this.lblRightMargin.Name = "lblRightMargin";
			this.lblRightMargin.Size = new System.Drawing.Size(64, 16);
			this.lblRightMargin.TabIndex = 6;
			this.lblRightMargin.Text = "&Right";
			this.lblRightMargin.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// tbBottomMargin
			// 
			this.tbBottomMargin.AutoSize = false;
			this.tbBottomMargin.Location = new System.Drawing.Point(64, 208);
			this.tbBottomMargin.Maximum = 100;
			this.tbBottomMargin.Minimum = -1;
			this.tbBottomMargin.Name = "tbBottomMargin";
			this.tbBottomMargin.Size = new System.Drawing.Size(48, 45);
			this.tbBottomMargin.TabIndex = 9;
			this.tbBottomMargin.TickStyle = System.Windows.Forms.TickStyle.None;
			this.tbBottomMargin.Scroll += new System.EventHandler(this.tbBottomMargin_Scroll);
			// 
			// tbRightMargin
			// 
			this.tbRightMargin.AutoSize = false;
			this.tbRightMargin.Location = new System.Drawing.Point(120, 160);
			this.tbRightMargin.Maximum = 100;
			this.tbRightMargin.Minimum = -1;
			this.tbRightMargin.Name = "tbRightMargin";
			this.tbRightMargin.Size = new System.Drawing.Size(48, 45);
			this.tbRightMargin.TabIndex = 7;
			this.tbRightMargin.TickStyle = System.Windows.Forms.TickStyle.None;
			this.tbRightMargin.Scroll += new System.EventHandler(this.tbRightMargin_Scroll);
			// 
			// tbTopMargin
			// 
			this.tbTopMargin.AutoSize = false;
			this.tbTopMargin.Location = new System.Drawing.Point(64, 112);
			this.tbTopMargin.Maximum = 100;
			this.tbTopMargin.Minimum = -1;
			this.tbTopMargin.Name = "tbTopMargin";
			this.tbTopMargin.Size = new System.Drawing.Size(48, 45);
			this.tbTopMargin.TabIndex = 3;
			this.tbTopMargin.TickStyle = System.Windows.Forms.TickStyle.None;
			this.tbTopMargin.Scroll += new System.EventHandler(this.tbTopMargin_Scroll);
			// 
			// tabPage5
			// 
			this.tabPage5.Controls.AddRange(new System.Windows.Forms.Control[] {
																				   this.grpLoadControlLayout,
																				   this.grpSaveControlLayout});
			this.tabPage5.Location = new System.Drawing.Point(4, 22);
			this.tabPage5.Name = "tabPage5";
			this.tabPage5.Size = new System.Drawing.Size(504, 302);
			this.tabPage5.TabIndex = 4;
			this.tabPage5.Text = "Load/Save Layout";
			// 
			// grpLoadControlLayout
			// 
			this.grpLoadControlLayout.Controls.AddRange(new System.Windows.Forms.Control[] {
																							   this.lblLoadControlLayout,
																							   this.cmdLoadLayout});
			this.grpLoadControlLayout.Location = new System.Drawing.Point(24, 24);
			this.grpLoadControlLayout.Name = "grpLoadControlLayout";
			this.grpLoadControlLayout.Size = new System.Drawing.Size(360, 88);
			this.grpLoadControlLayout.TabIndex = 2;
			this.grpLoadControlLayout.TabStop = false;
			this.grpLoadControlLayout.Text = "Load a previously saved control layout";
			// 
			// lblLoadControlLayout
			// 
			this.lblLoadControlLayout.Location = new System.Drawing.Point(16, 32);
			this.lblLoadControlLayout.Name = "lblLoadControlLayout";
			this.lblLoadControlLayout.Size = new System.Drawing.Size(200, 48);
			this.lblLoadControlLayout.TabIndex = 0;
			this.lblLoadControlLayout.Text = "Includes all Groups, Items, Appearances, Margins etc.";
			// 
			// cmdLoadLayout
			// 
			this.cmdLoadLayout.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
			this.cmdLoadLayout.Location = new System.Drawing.Point(224, 32);
			this.cmdLoadLayout.Name = "cmdLoadLayout";
			this.cmdLoadLayout.Size = new System.Drawing.Size(112, 24);
			this.cmdLoadLayout.TabIndex = 1;
			this.cmdLoadLayout.Text = "&Load Layout";
			this.cmdLoadLayout.Click += new System.EventHandler(this.cmdLoadLayout_Click);
			// 
			// grpSaveControlLayout
			// 
			this.grpSaveControlLayout.Controls.AddRange(new System.Windows.Forms.Control[] {
																							   this.lblSaveControlLayout,
																							   this.cmdSaveLayout});
			this.grpSaveControlLayout.Location = new System.Drawing.Point(24, 136);
			this.grpSaveControlLayout.Name = "grpSaveControlLayout";
			this.grpSaveControlLayout.Size = new System.Drawing.Size(360, 88);
			this.grpSaveControlLayout.TabIndex = 2;
			this.grpSaveControlLayout.TabStop = false;
			this.grpSaveControlLayout.Text = "Save the current control layout";
			// 
			// lblSaveControlLayout
			// 
			this.lblSaveControlLayout.Location = new System.Drawing.Point(16, 32);
			this.lblSaveControlLayout.Name = "lblSaveControlLayout";
			this.lblSaveControlLayout.Size = new System.Drawing.Size(200, 48);
			this.lblSaveControlLayout.TabIndex = 0;
			this.lblSaveControlLayout.Text = "Includes all Groups, Items, Appearances, Margins etc.";
			// 
			// cmdSaveLayout
			// 
			this.cmdSaveLayout.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
			this.cmdSaveLayout.Location = new System.Drawing.Point(224, 32);
			this.cmdSaveLayout.Name = "cmdSaveLayout";
			this.cmdSaveLayout.Size = new System.Drawing.Size(112, 24);
			this.cmdSaveLayout.TabIndex = 1;
			this.cmdSaveLayout.Text = "&Save Layout";
			this.cmdSaveLayout.Click += new System.EventHandler(this.cmdSaveLayout_Click);
			// 
			// tabPage2
			// 
			this.tabPage2.Controls.AddRange(new System.Windows.Forms.Control[] {
																				   this.pnlImport,
																				   this.splitter2,
																				   this.panel1});
			this.tabPage2.Location = new System.Drawing.Point(4, 22);
			this.tabPage2.Name = "tabPage2";
			this.tabPage2.Size = new System.Drawing.Size(504, 302);
			this.tabPage2.TabIndex = 1;
			this.tabPage2.Text = "Import Groups/Items";
			// 
			// pnlImport
			// 
			this.pnlImport.Controls.AddRange(new System.Windows.Forms.Control[] {
																					this.cmdStartImport,
																					this.lblImportStep3,
																					this.opRetainGroups,
																					this.opClearGroups,
																					this.lblImportStep2,
																					this.tvListbarObjects,
																					this.lblImportStep1});
			this.pnlImport.Dock = System.Windows.Forms.DockStyle.Fill;
			this.pnlImport.Enabled = false;
			this.pnlImport.Location = new System.Drawing.Point(221, 0);
			this.pnlImport.Name = "pnlImport";
			this.pnlImport.Size = new System.Drawing.Size(283, 302);
			this.pnlImport.TabIndex = 4;
			// 
			// cmdStartImport
			// 
			this.cmdStartImport.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
			this.cmdStartImport.Location = new System.Drawing.Point(24, 272);
			this.cmdStartImport.Name = "cmdStartImport";
			this.cmdStartImport.Size = new System.Drawing.Size(96, 24);
			this.cmdStartImport.TabIndex = 9;
			this.cmdStartImport.Text = "&Start";
			this.cmdStartImport.Click += new System.EventHandler(this.cmdStartImport_Click);
			// 
			// lblImportStep3
			// 
			this.lblImportStep3.Anchor = ((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right);
			this.lblImportStep3.Location = new System.Drawing.Point(8, 248);
			this.lblImportStep3.Name = "lblImportStep3";
			this.lblImportStep3.Size = new System.Drawing.Size(264, 16);
			this.lblImportStep3.TabIndex = 8;
			this.lblImportStep3.Text = "3. Start the import";
			// 
			// opRetainGroups
			// 
			this.opRetainGroups.Anchor = ((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right);
			this.opRetainGroups.Checked = true;
			this.opRetainGroups.Location = new System.Drawing.Point(24, 216);
			this.opRetainGroups.Name = "opRetainGroups";
			this.opRetainGroups.Size = new System.Drawing.Size(248, 16);
			this.opRetainGroups.TabIndex = 7;
			this.opRetainGroups.TabStop = true;
			this.opRetainGroups.Text = "&Retain current Groups and Items";
			// 
			// opClearGroups
			// 
			this.opClearGroups.Anchor = ((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right);
			this.opClearGroups.Location = new System.Drawing.Point(24, 192);
			this.opClearGroups.Name = "opClearGroups";
			this.opClearGroups.Size = new System.Drawing.Size(248, 16);
			this.opClearGroups.TabIndex = 6;
			this.opClearGroups.Text = "&Clear Groups and Items before importing";
			// 
			// lblImportStep2
			// 
			this.lblImportStep2.Anchor = ((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right);
			this.lblImportStep2.Location = new System.Drawing.Point(8, 152);
			this.lblImportStep2.Name = "lblImportStep2";
			this.lblImportStep2.Size = new System.Drawing.Size(264, 40);
			this.lblImportStep2.TabIndex = 5;
			this.lblImportStep2.Text = "2. Indicate whether current Groups and Items should be cleared before importing";
			// 
			// tvListbarObjects
			// 
			this.tvListbarObjects.Anchor = (((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right);
			this.tvListbarObjects.CheckBoxes = true;
			this.tvListbarObjects.ImageIndex = -1;
			this.tvListbarObjects.Location = new System.Drawing.Point(24, 40);
			this.tvListbarObjects.Name = "tvListbarObjects";
			this.tvListbarObjects.SelectedImageIndex = -1;
			this.tvListbarObjects.Size = new System.Drawing.Size(240, 96);
			this.tvListbarObjects.TabIndex = 4;
			this.tvListbarObjects.AfterCheck += new System.Windows.Forms.TreeViewEventHandler(this.tvListbarObjects_AfterCheck);
			// 
			// lblImportStep1
			// 
			this.lblImportStep1.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right);
			this.lblImportStep1.Location = new System.Drawing.Point(8, 16);
			this.lblImportStep1.Name = "lblImportStep1";
			this.lblImportStep1.Size = new System.Drawing.Size(256, 24);
			this.lblImportStep1.TabIndex = 3;
			this.lblImportStep1.Text = "&1. Check each Group and Item you want to import";
			// 
			// splitter2
			// 
			this.splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.splitter2.Location = new System.Drawing.Point(216, 0);
			this.splitter2.Name = "splitter2";
			this.splitter2.Size = new System.Drawing.Size(5, 302);
			this.splitter2.TabIndex = 3;
			this.splitter2.TabStop = false;
			// 
			// panel1
			// 
			this.panel1.Controls.AddRange(new System.Windows.Forms.Control[] {
																				 this.lblImportDesc2,
																				 this.lstListbarControls,
																				 this.lblImportDesc1});
			this.panel1.Dock = System.Windows.Forms.DockStyle.Left;
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(216, 302);
			this.panel1.TabIndex = 2;
			// 
			// lblImportDesc2
			// 
			this.lblImportDesc2.Location = new System.Drawing.Point(8, 80);
			this.lblImportDesc2.Name = "lblImportDesc2";
			this.lblImportDesc2.Size = new System.Drawing.Size(200, 48);
			this.lblImportDesc2.TabIndex = 1;
			this.lblImportDesc2.Text = "Select the &Listbar control you would like to import and follow the steps listed " +
				"in the right-hand pane.";
			// 
			// lstListbarControls
			// 
			this.lstListbarControls.Anchor = (((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right);
			this.lstListbarControls.IntegralHeight = false;
			this.lstListbarControls.Location = new System.Drawing.Point(8, 144);
			this.lstListbarControls.Name = "lstListbarControls";
			this.lstListbarControls.Size = new System.Drawing.Size(200, 144);
			this.lstListbarControls.TabIndex = 2;
			this.lstListbarControls.SelectedIndexChanged += new System.EventHandler(this.lstListbarControls_SelectedIndexChanged);
			// 
			// lblImportDesc1
			// 
			this.lblImportDesc1.Location = new System.Drawing.Point(8, 16);
			this.lblImportDesc1.Name = "lblImportDesc1";
			this.lblImportDesc1.Size = new System.Drawing.Size(200, 48);
			this.lblImportDesc1.TabIndex = 0;
			this.lblImportDesc1.Text = "The following list contains all the listbar controls found on the current form.";
			// 
			// cmdClose
			// 
			this.cmdClose.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
			this.cmdClose.Location = new System.Drawing.Point(432, 392);
			this.cmdClose.Name = "cmdClose";
			this.cmdClose.Size = new System.Drawing.Size(88, 23);
			this.cmdClose.TabIndex = 2;
			this.cmdClose.TabStop = false;
			this.cmdClose.Text = "&Close";
			this.cmdClose.Click += new System.EventHandler(this.cmdClose_Click);
			// 
			// DesignerDialog
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 14);
			this.CancelButton = this.cmdClose;
			this.ClientSize = new System.Drawing.Size(528, 422);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.tabMain,
																		  this.pnlTitle,
																		  this.cmdClose});
			this.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
			this.MinimizeBox = false;
			this.Name = "DesignerDialog";
			this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "UltraExplorerBar Designer";
			this.Load += new System.EventHandler(this.DesignerDialog_Load);
			this.Closed += new System.EventHandler(this.DesignerDialog_Closed);
			this.pnlTitle.ResumeLayout(false);
			this.tabMain.ResumeLayout(false);
			this.tabPage3.ResumeLayout(false);
			this.grpGroupStyle.ResumeLayout(false);
			this.tabPage1.ResumeLayout(false);
			this.panel3.ResumeLayout(false);
			this.panel2.ResumeLayout(false);
			this.tabPage4.ResumeLayout(false);
			this.grpExplorerBarLayout.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.spinColumnCount)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.tbColumnSpacing)).EndInit();
			this.grpColumnSpanning.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.spinColumnsSpanned)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.tbGroupSpacing)).EndInit();
			this.grpMargins.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.tbLeftMargin)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.tbBottomMargin)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.tbRightMargin)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.tbTopMargin)).EndInit();
			this.tabPage5.ResumeLayout(false);
			this.grpLoadControlLayout.ResumeLayout(false);
			this.grpSaveControlLayout.ResumeLayout(false);
			this.tabPage2.ResumeLayout(false);
			this.pnlImport.ResumeLayout(false);
			this.panel1.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		#region Private Methods

		private System.Windows.Forms.TreeNode ControlNode
		{
			get
			{
				// The root node always exists after LoadTree. Reading it before the tree is loaded
				// throws instead of returning null.
				return this.tvObjects.Nodes[0];
			}
		}

		/// <summary>
		/// Inserts a node for a group already in Groups and selects it, which raises AfterSelect so
		/// the grid and buttons follow. Its item nodes are built fresh and the group combos are
		/// rebuilt. It is used both for new groups and for putting a moved group back.
		/// </summary>
		private void AddGroupToTree( UltraExplorerBarGroup group )
		{
			if ( group == null )
				return;

			System.Windows.Forms.TreeNode node					=	this.ControlNode;

			if ( node != null )
			{
				System.Windows.Forms.TreeNode treeNode	=	null;
				DesignerDialog.TreeEntry treeEntry		=	null;

				treeEntry								=	new DesignerDialog.TreeEntry( this, DesignerDialog.TreeEntryType.Group, group );
				treeNode								=	new System.Windows.Forms.TreeNode( this.FormatGroupNodeText( group ) );
				treeNode.Tag							=	treeEntry;

				// The node is inserted at the group's collection index so that tree order matches
				// Groups order; this relies on the ControlNode children matching the collection
				// one to one.
				node.Nodes.Insert( group.Index, treeNode );
				// Expanding the root keeps the new node visible even if the user had collapsed the
				// root.
				node.Expand( );
				this.tvObjects.SelectedNode				=	treeNode;

				// A group moved with the arrows already has items, and the fresh node needs child
				// nodes for them.
				this.LoadGroupItems( group, treeNode );

				// The group combos list groups by position, so they are rebuilt whenever groups
				// change.
				this.LoadLayoutGroups( );
			}
		}

		/// <summary>
		/// Inserts and selects a node for an item under its group's node. If the group has no node
		/// in the tree, GetGroupNode returns null and nothing is added.
		/// </summary>
		private void AddItemToTree( UltraExplorerBarItem item )
		{
			if ( item == null )
				return;

			System.Windows.Forms.TreeNode node					=	this.GetGroupNode( item.Group );

			if ( node != null )
			{
				System.Windows.Forms.TreeNode treeNode			=	null;
				DesignerDialog.TreeEntry treeEntry				=	null;

				treeEntry										=	new DesignerDialog.TreeEntry( this, DesignerDialog.TreeEntryType.Item, item );
				treeNode										=	new System.Windows.Forms.TreeNode( this.FormatItemNodeText( item ) );
				treeNode.Tag									=	treeEntry;
				// Image 2 in imageList1 is the item icon; 0 is the control and 1 a group.
				treeNode.ImageIndex								=	2;
				treeNode.SelectedImageIndex						=	2;

				// Item nodes are inserted at the item's index for the same reason as groups.
				node.Nodes.Insert( item.Index, treeNode );
				node.Expand( );
				this.tvObjects.SelectedNode						=	treeNode;
			}
		}

		/// <summary>
		/// Restores placement, splitter position, tab and grid sort from the current-user key that
		/// SaveSettingsToRegistry writes. Each value falls back to the current setting when absent.
		/// Called from the Load handler before the pages are filled.
		/// </summary>
		private void ApplySettingsFromRegistry( )
		{
			try
			{
				// Registry access is asserted so partial-trust callers can read the settings; a
				// SecurityException leaves the designer defaults in place.
				RegistryPermission registryPermission			=	new RegistryPermission( RegistryPermissionAccess.Read | RegistryPermissionAccess.Write,
																							Registry.CurrentUser.Name );
				registryPermission.Assert( );

				// CreateSubKey makes the key on first use, so a stored value exists only after a
				// close has saved one; each GetValue falls back to the current value.
				RegistryKey key									=	Registry.CurrentUser.CreateSubKey( DesignerDialog.REG_KEY );

				if ( key != null )
				{
					// Each stored value is converted with Convert.ToInt32. Only a
					// SecurityException is caught, so any other exception propagates to the Load
					// handler.
					this.Location								=	new System.Drawing.Point(
																		Convert.ToInt32( key.GetValue( "DialogX", this.Location.X ) ),
																		Convert.ToInt32( key.GetValue( "DialogY", this.Location.Y ) ) );
					this.Size									=	new System.Drawing.Size(
																		Convert.ToInt32( key.GetValue( "DialogWidth", this.Size.Width ) ),
																		Convert.ToInt32( key.GetValue( "DialogHeight", this.Size.Height ) ) );
					// SplitPosition sets the width of tvObjects, the control beside splitter1.
					this.splitter1.SplitPosition				=	Convert.ToInt32( key.GetValue( "MainSplitterPosition", this.splitter1.SplitPosition ) );

					// DesignerDialogTab values are one above the tab index, so Default and
					// out-of-range values fall back to the tab stored in the registry.
					int	tabIndex								=	(int)this.initialTab - 1;
					if ( this.initialTab != DesignerDialogTab.Default &&
						 tabIndex > -1 &&
						 tabIndex < this.tabMain.TabCount )
					{
						this.tabMain.SelectedIndex					=	tabIndex;
					}
					else
					{
						// The stored tab index is applied without a range check.
						this.tabMain.SelectedIndex					=	Convert.ToInt32( key.GetValue( "MainTabSelection", this.tabMain.SelectedIndex ) );
					}


					// The sort is stored as the enum's integer and cast back, so any stored
					// integer becomes a PropertySort value.
					this.propertyGrid1.PropertySort				=	(PropertySort)Convert.ToInt32( key.GetValue( "MainPropertyGridSort", (int)this.propertyGrid1.PropertySort ) );
				}
			}
			catch ( System.Security.SecurityException )
			{
			}
		}

		/// <summary>
		/// Label for the root node. It has no index, so reorders never change it.
		/// </summary>
		private string FormatControlNodeText( )
		{
			return SR.GetString( "DesignerDialog_tv_Root" );
		}

		/// <summary>
		/// For example, the group at index 2 with Text "Mail" gives "[2] -Mail". The same string
		/// fills coGroups2 and coMarginGroups, so the combos and the tree read alike.
		/// </summary>
		private string FormatGroupNodeText ( UltraExplorerBarGroup group )
		{
			// Group text is "[index] -text" and item text is "[index] - text"; both embed the
			// index, so they must be refreshed after any reorder.
			return "[" + group.Index.ToString( ) + "] -" + group.Text;
		}

		/// <summary>
		/// For example, the item at index 0 with Text "Inbox" gives "[0] - Inbox".
		/// </summary>
		private string FormatItemNodeText ( UltraExplorerBarItem item )
		{
			// Separators have no useful text, so a fixed label stands in for them.
			string text												= item.SettingsResolved.Style == ItemStyle.Separator
																		? SR.GetString( "DesignerDialog_Separator_Text" )
																		: item.Text;

			return "[" + item.Index.ToString( ) + "] - " + text;
		}

		/// <summary>
		/// Counts checked nodes depth first; the ref parameter lets every recursive call add to one
		/// total. For example, a checked group with two of its three items checked gives 3.
		/// </summary>
		private void GetCheckedNodeCount( System.Windows.Forms.TreeNodeCollection nodes, ref int totalChecked )
		{
			foreach ( System.Windows.Forms.TreeNode node in nodes )
			{
				if ( node.Checked )
					totalChecked++;

				if ( node.Nodes.Count > 0 )
					GetCheckedNodeCount( node.Nodes, ref totalChecked );
			}
		}

		/// <summary>
		/// Finds a group's node by reference among the root's children in a linear scan, and
		/// returns null when the group has no node.
		/// </summary>
		private System.Windows.Forms.TreeNode GetGroupNode( UltraExplorerBarGroup group )
		{
			System.Windows.Forms.TreeNode node					=	this.ControlNode;

			if ( node != null )
			{
				DesignerDialog.TreeEntry treeEntry;

				foreach ( System.Windows.Forms.TreeNode tn in node.Nodes )
				{
					treeEntry										=	tn.Tag as DesignerDialog.TreeEntry;
					if ( treeEntry != null && 
						 treeEntry.Entry == group )
					{
						return tn;
					}
				}
			}

			return null;
		}

		/// <summary>
		/// Looks up the item's group node first, then scans that node's children by reference;
		/// returns null if either level is missing.
		/// </summary>
		private System.Windows.Forms.TreeNode GetItemNode( UltraExplorerBarItem item )
		{
			System.Windows.Forms.TreeNode node					=	this.GetGroupNode( item.Group );

			if ( node != null )
			{
				DesignerDialog.TreeEntry treeEntry;

				foreach ( System.Windows.Forms.TreeNode tn in node.Nodes )
				{
					treeEntry										=	tn.Tag as DesignerDialog.TreeEntry;
					if ( treeEntry != null && 
						treeEntry.Entry == item )
					{
						return tn;
					}
				}
			}

			return null;
		}

		/// <summary>
		/// Walks the whole control tree under the host form depth first and adds a wrapper for each
		/// list-bar found, in visiting order.
		/// </summary>
		private void GetListbarControls( System.Windows.Forms.Control.ControlCollection controls )
		{
			foreach ( System.Windows.Forms.Control control in controls )
			{
				// The type is compared by full name, so the list-bar assembly does not have to be
				// referenced; nested containers are searched recursively.
				if ( control.GetType( ).FullName == "Infragistics.Win.UltraWinListBar.UltraListBar" )
					this.lstListbarControls.Items.Add( new DesignerDialog.ListbarControlWrapper( control ) );

				if ( control.Controls.Count > 0 )
					this.GetListbarControls( control.Controls );
			}
		}

		/// <summary>
		/// Returns the raw list-bar object behind the list box selection, or null when nothing is
		/// selected.
		/// </summary>
		private object GetSelectedListbar( )
		{
			DesignerDialog.ListbarControlWrapper wrapper		=	this.lstListbarControls.SelectedItem as DesignerDialog.ListbarControlWrapper;

			if ( wrapper != null )
				return wrapper.Listbar;

			return null;
		}

		/// <summary>
		/// Combo index 0 is the control's margins. Indexes 1 and 2 are the item area outer and
		/// inner margins, taken from the chosen group or, at entry 0 ("all groups"), from
		/// GroupSettings. Group entries are offset by one for that first entry.
		/// </summary>
		private Infragistics.Win.UltraWinExplorerBar.Margins GetSelectedMarginsObject( )
		{
			switch ( this.coMargins.SelectedIndex )
			{
				// UltraExplorerBar.Margins
				case 0:
					return this.explorerBar.Margins;
					// end case

				// Group.Settings.ItemAreaOuterMargins
				// GroupSettings.ItemAreaOuterMargins
				case 1:
					// The group combo has "all groups" at position 0, so group N is entry N + 1.
					if ( this.coMarginGroups.SelectedIndex > 0 )
						return this.explorerBar.Groups[this.coMarginGroups.SelectedIndex - 1].Settings.ItemAreaOuterMargins;

					return this.explorerBar.GroupSettings.ItemAreaOuterMargins;
					// end case

				// Group.Settings.ItemAreaInnerMargins
				// GroupSettings.ItemAreaInnerMargins
				case 2:
					if ( this.coMarginGroups.SelectedIndex > 0 )
						return this.explorerBar.Groups[this.coMarginGroups.SelectedIndex - 1].Settings.ItemAreaInnerMargins;
					
					return this.explorerBar.GroupSettings.ItemAreaInnerMargins;
					// end case

				default:
					// Callers dereference the result, so coMargins must have a selection before
					// the margin track bars are used.
					return null;
					// end case
			}
		}

		/// <summary>
		/// Returns the selected node's TreeEntry, or null when nothing is selected or the tag is
		/// not a TreeEntry.
		/// </summary>
		private DesignerDialog.TreeEntry GetSelectedTreeEntry( )
		{
			if ( this.tvObjects.SelectedNode != null )
				return this.tvObjects.SelectedNode.Tag as DesignerDialog.TreeEntry;

			return null;
		}

		/// <summary>
		/// Fills the list-bar list from the form that hosts the explorer bar. Called from the Load
		/// handler, and again when tab 4 (the import page) is shown, behind the same guard.
		/// </summary>
		private void InitializeImportPage( )
		{
			// The import page is built once; listbars added to the form later do not show until
			// the dialog reopens.
			if ( importPageInitialized )
				return;

			this.lstListbarControls.Items.Clear();

			// FindForm returns null when the control is not on a form; the list then stays empty
			// and pnlImport stays disabled.
			System.Windows.Forms.Form form						=	this.explorerBar.FindForm( );

			if ( form != null )
			{
				this.lstListbarControls.Items.Clear();
				this.GetListbarControls( form.Controls );
			}

			// Selecting the first entry raises lstListbarControls_SelectedIndexChanged, which
			// builds the import tree and enables pnlImport.
			if ( this.lstListbarControls.Items.Count > 0 )
				this.lstListbarControls.SelectedIndex			=	0;

			importPageInitialized								=	true;
		}

		/// <summary>
		/// Fills the margins and spacing page from the control. Selecting coMargins entry 0 raises
		/// its handler, which loads the track bars from the control's own Margins. That entry does
		/// not read coMarginGroups, so filling the group combos afterwards is harmless. Setting
		/// spinColumnCount raises ValueChanged only when the value changes, and its handler writes
		/// the same number back to ColumnCount.
		/// </summary>
		private void InitializeSpacingAndMarginsPage( )
		{
			this.coMargins.Items.Add( SR.GetString( "DesignerDialog_cbo_Margins_Groups" ) );
			this.coMargins.Items.Add( SR.GetString( "DesignerDialog_cbo_Margins_ItemAreaOuter" ) );
			this.coMargins.Items.Add( SR.GetString( "DesignerDialog_cbo_Margins_ItemAreaInner" ) );

			this.coMargins.SelectedIndex						=	0;

			this.LoadLayoutGroups( );

			// Setting a track bar's Value in code does not raise Scroll, so these lines only
			// display values and write nothing back.
			this.tbColumnSpacing.Value							=	this.explorerBar.ColumnSpacing;
			this.tbGroupSpacing.Value							=	this.explorerBar.GroupSpacing;

			// Values outside the spinner range (1 to 10) or the track bar range (0 to 100) make
			// these assignments throw.
			this.spinColumnCount.Value							=	 this.explorerBar.ColumnCount;
		}

		/// <summary>
		/// Each combo lists the enum's names and then selects the current value. Setting
		/// SelectedIndex raises the combo's handler, which writes the same value back; for coStyle,
		/// that handler also enables or disables grpExplorerBarLayout to match the style.
		/// </summary>
		private void InitializeControlStylesPage( )
		{
			this.LoadEnumsIntoCombo( this.coStyle,      typeof(UltraExplorerBarStyle) );
			// Selected indexes are cast directly from enum values, which assumes each enum runs 0,
			// 1, 2… in the order Enum.GetNames lists them.
			this.coStyle.SelectedIndex							=	(int)this.explorerBar.Style;

			this.LoadEnumsIntoCombo( this.coViewStyle,  typeof(UltraExplorerBarViewStyle) );
			this.coViewStyle.SelectedIndex						=	(int)this.explorerBar.ViewStyle;

			this.LoadEnumsIntoCombo( this.coGroupStyle, typeof(GroupStyle) );
			this.coGroupStyle.SelectedIndex						=	(int)this.explorerBar.GroupSettings.Style;

			this.LoadEnumsIntoCombo (this.coAcceptsFocus, typeof (DefaultableBoolean));
			this.coAcceptsFocus.SelectedIndex					=	(int)this.explorerBar.AcceptsFocus;

			// Checked raises CheckedChanged only if it changes, and that handler copies the value
			// back to SupportThemes.
			this.chSupportsThemes.Checked						=	this.explorerBar.SupportThemes;
		}

		private void InitializeDialogStrings( )
		{
			this.Text																=	SR.GetString("DesignerDialog_Title");

			this.cmdClose.Text														=	SR.GetString("DesignerDialog_cmd_Close");

			// TabPages follow the AddRange order in InitializeComponent: tabPage3, tabPage1,
			// tabPage4, tabPage5, tabPage2. That is why position 0 gets the control-styles text,
			// and why tabMain_SelectedIndexChanged treats 2 as margins and 4 as import.
			this.tabMain.TabPages[0].Text											=	SR.GetString("DesignerDialog_tab_ControlStyles");
			this.tabMain.TabPages[1].Text											=	SR.GetString("DesignerDialog_tab_GroupsAndItems");
			this.tabMain.TabPages[2].Text											=	SR.GetString("DesignerDialog_tab_MarginsAndSpacing");
			this.tabMain.TabPages[3].Text											=	SR.GetString("DesignerDialog_tab_LoadSaveLayout");
			this.tabMain.TabPages[4].Text											=	SR.GetString("DesignerDialog_tab_Import");

			
			this.lblControlStyle.Text												=	SR.GetString("DesignerDialog_lbl_ControlStyle");
			this.lblViewStyle.Text													=	SR.GetString("DesignerDialog_lbl_ViewStyle");
			this.lblAcceptsFocus.Text												=	SR.GetString("DesignerDialog_lbl_AcceptsFocus");

			this.grpGroupStyle.Text													=	SR.GetString("DesignerDialog_grp_GroupStyle");
			this.lblGroupStyle1.Text												=	SR.GetString("DesignerDialog_lbl_GroupStyle1");
			this.lblGroupStyle2.Text												=	SR.GetString("DesignerDialog_lbl_GroupStyle2");

			this.grpMargins.Text													=	SR.GetString("DesignerDialog_grp_Margins");
			this.lblTopMargin.Text													=	SR.GetString("DesignerDialog_lbl_TopMargin");
			this.lblLeftMargin.Text													=	SR.GetString("DesignerDialog_lbl_LeftMargin");
			this.lblBottomMargin.Text												=	SR.GetString("DesignerDialog_lbl_BottomMargin");
			this.lblRightMargin.Text												=	SR.GetString("DesignerDialog_lbl_RightMargin");
			this.cmdResetMarginsToDefaults.Text										=	SR.GetString("DesignerDialog_cmd_ResetMargins");

			this.grpExplorerBarLayout.Text											=	SR.GetString("DesignerDialog_grp_ExplorerBarLayout");
			this.lblColumnCount.Text												=	SR.GetString("DesignerDialog_lbl_ColumnCount");
			this.grpColumnSpanning.Text												=	SR.GetString("DesignerDialog_grp_ColumnSpanning");
			this.lblGroupLayout.Text												=	SR.GetString("DesignerDialog_lbl_GroupLayout");
			this.lblColumnsSpanned.Text												=	SR.GetString("DesignerDialog_lblColumnsSpanned");
			this.lblColumnSpacing.Text												=	SR.GetString("DesignerDialog_lblColumnSpacing");
			this.lblGroupSpacing.Text												=	SR.GetString("DesignerDialog_lblGroupSpacing");

			this.lblMarginGroup.Text												=	SR.GetString("DesignerDialog_lbl_MarginGroup");

			this.cmdAddGroup.Text													=	SR.GetString("DesignerDialog_cmd_AddGroup");
			this.cmdAddItem.Text													=	SR.GetString("DesignerDialog_cmd_AddItem");
			this.cmdRemoveGroup.Text												=	SR.GetString("DesignerDialog_cmd_RemoveGroup");
			this.cmdRemoveItem.Text													=	SR.GetString("DesignerDialog_cmd_RemoveItem");

			this.lblImportDesc1.Text												=	SR.GetString("DesignerDialog_lbl_ImportDesc1");
			this.lblImportDesc2.Text												=	SR.GetString("DesignerDialog_lbl_ImportDesc2");

			this.lblImportStep1.Text												=	SR.GetString("DesignerDialog_lbl_ImportStep1");
			this.lblImportStep2.Text												=	SR.GetString("DesignerDialog_lbl_ImportStep2");
			this.lblImportStep3.Text												=	SR.GetString("DesignerDialog_lbl_ImportStep3");

			this.opClearGroups.Text													=	SR.GetString("DesignerDialog_op_ClearGroups");
			this.opRetainGroups.Text												=	SR.GetString("DesignerDialog_op_RetainGroups");

			this.cmdStartImport.Text												=	SR.GetString("DesignerDialog_cmd_StartImport");

			this.grpLoadControlLayout.Text											=	SR.GetString("DesignerDialog_grp_LoadLayout");
			this.lblLoadControlLayout.Text											=	SR.GetString("DesignerDialog_lbl_LoadLayout");
			this.cmdLoadLayout.Text													=	SR.GetString("DesignerDialog_cmd_LoadLayout");

			this.grpSaveControlLayout.Text											=	SR.GetString("DesignerDialog_grp_SaveLayout");
			this.lblSaveControlLayout.Text											=	SR.GetString("DesignerDialog_lbl_SaveLayout");
			this.cmdSaveLayout.Text													=	SR.GetString("DesignerDialog_cmd_SaveLayout");

			this.chSupportsThemes.Text												=	SR.GetString("DesignerDialog_ch_SupportThemes");
		}

		/// <summary>
		/// Appends the names in Enum.GetNames order without clearing first, so each combo must be
		/// filled only once.
		/// </summary>
		private void LoadEnumsIntoCombo( System.Windows.Forms.ComboBox combo, System.Type type )
		{
			string[] enums														=	System.Enum.GetNames( type );

			foreach ( string enumName in enums )
				combo.Items.Add( enumName );
		}

		/// <summary>
		/// coGroups2 indexes match Groups indexes directly, while coMarginGroups is offset by one
		/// for the "all groups" entry.
		/// </summary>
		private void LoadLayoutGroups( )
		{
			// Both combos are rebuilt from scratch, which resets their selection. The coGroups2
			// handlers ignore index -1, and GetSelectedMarginsObject treats any coMarginGroups
			// index below 1 as all groups.
			this.coGroups2.Items.Clear( );
			this.coMarginGroups.Items.Clear( );

			this.coMarginGroups.Items.Add( SR.GetString("DesignerDialog_cbo_Margins_AllGroups") );

			UltraExplorerBarGroup group;

			UltraExplorerBarGroupsCollection.UltraExplorerBarGroupEnumerator enumerator	=	this.explorerBar.Groups.GetEnumerator( ); 

			while ( enumerator.MoveNext( ) )
			{
				group															=	enumerator.Current;
				this.coGroups2.Items.Add( this.FormatGroupNodeText( group ) );
				this.coMarginGroups.Items.Add( this.FormatGroupNodeText( group ) );
			}

			// Selecting index 0 raises coGroups2_SelectedIndexChanged, which loads
			// spinColumnsSpanned from group 0.
			if ( this.coGroups2.Items.Count > 0 )
				this.coGroups2.SelectedIndex													=	0;

			// Always true, because the all-groups entry was added above, so every rebuild returns
			// the margin page to all groups.
			if ( this.coMarginGroups.Items.Count > 0 )
				this.coMarginGroups.SelectedIndex												=	0;
		}

		/// <summary>
		/// Rebuilds the import tree from the list-bar selected in the list box; with no selection,
		/// the existing tree is left as it is.
		/// </summary>
		private void LoadListbarTree( )
		{
			DesignerDialog.TreeEntry treeEntry					=	null;
			System.Windows.Forms.TreeNode node					=	null;

			object listbar										=	this.GetSelectedListbar( );

			if ( listbar == null )
				return;

			System.Collections.ICollection groups				=	UltraListbarTypeInfo.GetGroups( listbar );

			// Cleared before filling, so choosing another list-bar replaces the tree.
			this.tvListbarObjects.Nodes.Clear( );

			foreach ( object group in groups )
			{
				// Listbar objects are kept untyped and read through UltraListbarTypeInfo. Every
				// node starts checked so that everything is imported by default.
				treeEntry										=	new DesignerDialog.TreeEntry( this, DesignerDialog.TreeEntryType.Group, group );
				node											=	this.tvListbarObjects.Nodes.Add( "[" + UltraListbarTypeInfo.GetGroupIndex( group ).ToString( ) + "] -" + UltraListbarTypeInfo.GetGroupText( group ) );
				node.Tag										=	treeEntry;
				node.ImageIndex									=	1;
				node.SelectedImageIndex							=	1;
				// Each assignment raises AfterCheck, whose handler recounts the checked nodes and
				// enables cmdStartImport.
				node.Checked									=	true;

				// Item nodes are added after the group node is checked, so each item's AfterCheck
				// finds its parent already checked.
				this.LoadListbarGroupItems( group, node );
			}
		}

		/// <summary>
		/// Adds one checked child per source item, labelled "[index] -text" like the group nodes.
		/// </summary>
		private void LoadListbarGroupItems( object group, System.Windows.Forms.TreeNode groupNode )
		{
			DesignerDialog.TreeEntry treeEntry					=	null;
			System.Windows.Forms.TreeNode node					=	null;

			System.Collections.ICollection items				=	UltraListbarTypeInfo.GetItems( group );

			foreach ( object item in items )
			{
				treeEntry										=	new DesignerDialog.TreeEntry( this, DesignerDialog.TreeEntryType.Item, item );
				node											=	groupNode.Nodes.Add( "[" + UltraListbarTypeInfo.GetItemIndex( item ).ToString( ) + "] -" + UltraListbarTypeInfo.GetItemText( item ) );
				node.Tag										=	treeEntry;
				node.ImageIndex									=	2;
				node.SelectedImageIndex							=	2;
				node.Checked									=	true;
			}
		}

		/// <summary>
		/// Rebuilds tvObjects from the explorer bar: a root node for the control, one node per
		/// group in collection order, and item nodes beneath. Called on load, after an import and
		/// after loading a layout.
		/// </summary>
		private void LoadTree( )
		{
			DesignerDialog.TreeEntry treeEntry					=	null;
			System.Windows.Forms.TreeNode node					=	null;
			System.Windows.Forms.TreeNode groupNode				=	null;

			this.tvObjects.Nodes.Clear( );

			// The root's entry is the explorer bar itself, so selecting the root shows the control
			// in the property grid.
			treeEntry											=	new DesignerDialog.TreeEntry( this, DesignerDialog.TreeEntryType.Control, this.explorerBar );
			node												=	this.tvObjects.Nodes.Add( this.FormatControlNodeText( ) );			
			node.Tag											=	treeEntry;
			node.ImageIndex										=	0;
			node.SelectedImageIndex								=	0;

			UltraExplorerBarGroup group;

			UltraExplorerBarGroupsCollection.UltraExplorerBarGroupEnumerator enumerator	=	this.explorerBar.Groups.GetEnumerator( ); 

			while ( enumerator.MoveNext( ) )
			{
				group											=	enumerator.Current;
				treeEntry										=	new DesignerDialog.TreeEntry( this, DesignerDialog.TreeEntryType.Group, group );
				groupNode										=	node.Nodes.Add( this.FormatGroupNodeText( group ) );
				groupNode.Tag									=	treeEntry;
				groupNode.ImageIndex							=	1;
				groupNode.SelectedImageIndex					=	1;

				this.LoadGroupItems( group, groupNode );
			}

			node.Expand( );
			// Selecting the root raises AfterSelect, which shows the control in the grid and
			// updates the buttons.
			this.tvObjects.SelectedNode							=	node;
		}

		/// <summary>
		/// Appends item nodes in collection order, so each node's position matches item.Index,
		/// which AddItemToTree and RemoveItemFromTree rely on.
		/// </summary>
		private void LoadGroupItems( UltraExplorerBarGroup group, System.Windows.Forms.TreeNode groupNode )
		{
			DesignerDialog.TreeEntry treeEntry					=	null;
			System.Windows.Forms.TreeNode node					=	null;

			UltraExplorerBarItem item;

			UltraExplorerBarItemsCollection.UltraExplorerBarItemEnumerator enumerator	=	group.Items.GetEnumerator( ); 

			while ( enumerator.MoveNext( ) )
			{
				item											=	enumerator.Current;
				treeEntry										=	new DesignerDialog.TreeEntry( this, DesignerDialog.TreeEntryType.Item, item );
				node											=	groupNode.Nodes.Add( this.FormatItemNodeText( item ) );
				node.Tag										=	treeEntry;
				node.ImageIndex									=	2;
				node.SelectedImageIndex							=	2;
			}
		}

		/// <summary>
		/// Only Text or Style changes update the node text, because those are the only properties
		/// shown in it. Group text also feeds the group combos.
		/// </summary>
		private void OnSubObjectPropChanged(PropChangeInfo propChange)
		{
			PropChangeInfo info;
			info													=	propChange.FindPropId( PropertyIds.Text );		
			if ( info == null )
				info												=	propChange.FindPropId( PropertyIds.Style );
			

			// A change to any other property leaves the tree text alone.
			if (null != info) 
			{
				DesignerDialog.TreeEntry treeEntry					=	this.GetSelectedTreeEntry( );
				if ( treeEntry != null )
				{
					switch ( treeEntry.EntryType )
					{
						case TreeEntryType.Group:
						
							// This assumes the changed object is the selected node, which holds
							// because the handler is attached only to the object currently
							// selected in the grid.
							this.tvObjects.SelectedNode.Text = this.FormatGroupNodeText( treeEntry.Entry as UltraExplorerBarGroup );

							// Group text also appears in both group combos, so they are rebuilt
							// too, which resets their selection.
							this.LoadLayoutGroups( );
							
							break;
						
						case TreeEntryType.Item:
						
							this.tvObjects.SelectedNode.Text = this.FormatItemNodeText( treeEntry.Entry as UltraExplorerBarItem );
							
							break;
					}
				}
			}
		}

		/// <summary>
		/// Enables Add Item, Remove Group, Remove Item and the move arrows from the kind and
		/// position of the selected entry. Add Group is not touched, so it stays enabled.
		/// </summary>
		private void RefreshButtonsEnabledStatus( )
		{
			DesignerDialog.TreeEntry treeEntry					=	this.GetSelectedTreeEntry( );
			bool moveUpEnabled									=	false;
			bool moveDownEnabled								=	false;

			if ( treeEntry != null )
			{
				switch ( treeEntry.EntryType )
				{
					case TreeEntryType.Group:
						this.cmdAddItem.Enabled						=	true;
						this.cmdRemoveGroup.Enabled					=	true;
						this.cmdRemoveItem.Enabled					=	false;

						UltraExplorerBarGroup group					=	treeEntry.Entry as UltraExplorerBarGroup;
						if ( group != null )
						{
							// For example, with three groups, index 0 turns up off and down on,
							// index 1 turns both on, and index 2 turns up on and down off.
							moveUpEnabled							=	group.Index > 0;
							moveDownEnabled							=	group.Index < this.explorerBar.Groups.Count - 1;
						}
						else
						{
							moveUpEnabled							=	false;
							moveDownEnabled							=	false;
						}

						break;

					case TreeEntryType.Item:
						this.cmdAddItem.Enabled						=	true;
						this.cmdRemoveGroup.Enabled					=	false;
						this.cmdRemoveItem.Enabled					=	true;

						UltraExplorerBarItem item					=	treeEntry.Entry as UltraExplorerBarItem;
						if ( item != null )
						{
							moveUpEnabled							=	item.Index > 0;
							// Items are bounded by their own group's count, not by a total across
							// groups.
							moveDownEnabled							=	item.Index < item.Group.Items.Count - 1;
						}
						else
						{
							moveUpEnabled							=	false;
							moveDownEnabled							=	false;
						}

						break;

					case TreeEntryType.Control:
						this.cmdAddItem.Enabled						=	false;
						this.cmdRemoveGroup.Enabled					=	false;
						this.cmdRemoveItem.Enabled					=	false;

						moveUpEnabled								=	false;
						moveDownEnabled								=	false;
						break;
				}
			}
			else
			{
				this.cmdAddItem.Enabled								=	false;
				this.cmdRemoveGroup.Enabled							=	false;
				this.cmdRemoveItem.Enabled							=	false;
				moveUpEnabled										=	false;
				moveDownEnabled										=	false;
			}

			if ( moveUpEnabled )
			{
				// imageList1 entries 5 and 6 are the enabled up and down arrows, and 7 and 8 the
				// disabled ones.
				this.picMoveUp.Image								=	this.imageList1.Images[5];
				this.picMoveUp.Cursor								=	Cursors.Hand;
			}
			else
			{
				this.picMoveUp.Image								=	this.imageList1.Images[7];
				this.picMoveUp.Cursor								=	Cursors.Default;
			}

			if ( moveDownEnabled )
			{
				this.picMoveDown.Image								=	this.imageList1.Images[6];
				this.picMoveDown.Cursor								=	Cursors.Hand;
			}
			else
			{
				this.picMoveDown.Image								=	this.imageList1.Images[8];
				this.picMoveDown.Cursor								=	Cursors.Default;
			}

			// treeEntry is read here without a null check, unlike above.
			if ( treeEntry.EntryType == TreeEntryType.Group )
			{
				// Tool tips name the kind and the direction; the root node gets the generic
				// cannot-move text for both arrows.
				if ( moveUpEnabled )
					this.toolTip1.SetToolTip( this.picMoveUp, SR.GetString("DesignerDialog_Tooltip_MoveGroupUp") );
				else
					this.toolTip1.SetToolTip( this.picMoveUp, SR.GetString("DesignerDialog_Tooltip_CantMoveGroupUp") );
			}
			else if ( treeEntry.EntryType == TreeEntryType.Item )
			{
				if ( moveUpEnabled )
					this.toolTip1.SetToolTip( this.picMoveUp, SR.GetString("DesignerDialog_Tooltip_MoveItemUp") );
				else
					this.toolTip1.SetToolTip( this.picMoveUp, SR.GetString("DesignerDialog_Tooltip_CantMoveItemUp") );
			}
			else
			{
				this.toolTip1.SetToolTip( this.picMoveUp, SR.GetString("DesignerDialog_Tooltip_CantMoveEntry") );
			}

			if ( treeEntry.EntryType == TreeEntryType.Group )
			{
				if ( moveDownEnabled )
					this.toolTip1.SetToolTip( this.picMoveDown, SR.GetString("DesignerDialog_Tooltip_MoveGroupDown") );
				else
					this.toolTip1.SetToolTip( this.picMoveDown, SR.GetString("DesignerDialog_Tooltip_CantMoveGroupDown") );
			}
			else if ( treeEntry.EntryType == TreeEntryType.Item )
			{
				if ( moveDownEnabled )
					this.toolTip1.SetToolTip( this.picMoveDown, SR.GetString("DesignerDialog_Tooltip_MoveItemDown") );
				else
					this.toolTip1.SetToolTip( this.picMoveDown, SR.GetString("DesignerDialog_Tooltip_CantMoveItemDown") );
			}
			else
			{
				this.toolTip1.SetToolTip( this.picMoveDown, SR.GetString("DesignerDialog_Tooltip_CantMoveEntry") );
			}
		}

		/// <summary>
		/// Each label shows its base text plus the track bar value in brackets; for example, a left
		/// track bar at -1 adds " [-1]". It must run after the track bars are updated.
		/// </summary>
		private void RefreshMarginLabelValues( )
		{
			this.lblLeftMargin.Text									=	SR.GetString("DesignerDialog_lbl_LeftMargin") + " [" + this.tbLeftMargin.Value.ToString( ) + "]";
			this.lblTopMargin.Text									=	SR.GetString("DesignerDialog_lbl_TopMargin") + " [" + this.tbTopMargin.Value.ToString( ) + "]";
			this.lblRightMargin.Text								=	SR.GetString("DesignerDialog_lbl_RightMargin") + " [" + this.tbRightMargin.Value.ToString( ) + "]";
			this.lblBottomMargin.Text								=	SR.GetString("DesignerDialog_lbl_BottomMargin") + " [" + this.tbBottomMargin.Value.ToString( ) + "]";
		}

		/// <summary>
		/// Loads the four track bars from the Margins object the combos select. Setting Value in
		/// code raises no Scroll, so nothing is written back; a side outside -1 to 100 makes the
		/// assignment throw.
		/// </summary>
		private void RefreshMarginTrackBarValues( )
		{
			Infragistics.Win.UltraWinExplorerBar.Margins margins	=	this.GetSelectedMarginsObject( );

			// Margin track bars run from -1 to 100; -1 is the value the reset button writes as the
			// default.
			this.tbLeftMargin.Value									=	margins.Left;
			this.tbTopMargin.Value									=	margins.Top;
			this.tbRightMargin.Value								=	margins.Right;
			this.tbBottomMargin.Value								=	margins.Bottom;
		}

		/// <summary>
		/// Entries 1 and 2 refer to per-group margins, so the group combo and its label are enabled
		/// only for them; entry 0, the control's own margins, disables both.
		/// </summary>
		private void RefreshMarginGroupsEnabledStatus( )
		{
			this.lblMarginGroup.Enabled								=	this.coMarginGroups.Enabled = 
																		( this.coMargins.SelectedIndex == 1 ||
																		  this.coMargins.SelectedIndex == 2 );
		}

		/// <summary>
		/// Removes a group's node and moves the selection, which raises AfterSelect. For example,
		/// with three groups, removing index 0 selects the node now at 0, and removing index 2
		/// selects Nodes[1]. When called from the remove handler, it runs while the group is still
		/// in Groups, so the LoadLayoutGroups call below still lists it.
		/// </summary>
		private void RemoveGroupFromTree( UltraExplorerBarGroup group )
		{
			if ( group == null )
				return;

			System.Windows.Forms.TreeNode node					=	this.GetGroupNode( group );

			if ( node != null )
			{
				System.Windows.Forms.TreeNode parentNode		=	node.Parent;
				// The index is read before Remove so the selection can move to the node now in the
				// removed node's place, to the previous one, or to the parent when it was the only
				// child.
				int groupIndex									=	group.Index;

				node.Remove( );

				// groupIndex 0 with no siblings left selects the parent; otherwise the previous
				// sibling is selected when the last node was removed.
				if ( groupIndex < parentNode.Nodes.Count )
					this.tvObjects.SelectedNode					=	parentNode.Nodes[groupIndex];
				else if ( groupIndex == 0 )
					this.tvObjects.SelectedNode					=	parentNode;
				else
					this.tvObjects.SelectedNode					=	parentNode.Nodes[groupIndex - 1];

				this.LoadLayoutGroups( );
			}
		}

		/// <summary>
		/// Removes an item's node in the same way. The parent is the group node, so removing a
		/// group's only item selects the group.
		/// </summary>
		private void RemoveItemFromTree( UltraExplorerBarItem item )
		{
			if ( item == null )
				return;

			System.Windows.Forms.TreeNode node					=	this.GetItemNode( item );

			if ( node != null )
			{
				System.Windows.Forms.TreeNode parentNode		=	node.Parent;
				int itemIndex										=	item.Index;

				node.Remove( );

				if ( itemIndex < parentNode.Nodes.Count )
					this.tvObjects.SelectedNode						=	parentNode.Nodes[itemIndex];
				else if ( itemIndex == 0 )
					this.tvObjects.SelectedNode						=	parentNode;
				else
					this.tvObjects.SelectedNode						=	parentNode.Nodes[itemIndex - 1];
			}
		}

		/// <summary>
		/// Rewrites every group label from its current Index after a reorder. For example, after
		/// group 2 moves up, the two groups that swapped show [1] and [2] in their new order.
		/// </summary>
		private void RefreshTreeGroupText( )
		{
			DesignerDialog.TreeEntry treeEntry;
			UltraExplorerBarGroup group;

			foreach ( System.Windows.Forms.TreeNode node in this.ControlNode.Nodes )
			{
				treeEntry										=	node.Tag as DesignerDialog.TreeEntry;

				group											=	treeEntry.Entry as UltraExplorerBarGroup;
				if ( group != null )
					node.Text									=	this.FormatGroupNodeText( group );
			}
		}

		/// <summary>
		/// Rewrites the labels of one group's items after an item moves within that group.
		/// </summary>
		private void RefreshTreeItemText( UltraExplorerBarGroup group )
		{
			DesignerDialog.TreeEntry treeEntry;
			UltraExplorerBarItem item;

			// This assumes the group has a node; GetGroupNode returns null otherwise.
			foreach ( System.Windows.Forms.TreeNode node in this.GetGroupNode( group ).Nodes )
			{
				treeEntry										=	node.Tag as DesignerDialog.TreeEntry;

				item											=	treeEntry.Entry as UltraExplorerBarItem;
				if ( item != null )
				node.Text										=	this.FormatItemNodeText( item );
			}
		}

		/// <summary>
		/// Writes the values that ApplySettingsFromRegistry reads back, under the same names.
		/// Called from the Closed handler.
		/// </summary>
		private void SaveSettingsToRegistry( )
		{
			try
			{
				RegistryPermission registryPermission			=	new RegistryPermission( RegistryPermissionAccess.AllAccess,
																							Registry.CurrentUser.Name );
				registryPermission.Assert( );

				// OpenSubKey returns null if the key was never created, and in that case nothing
				// is saved.
				RegistryKey key			=	Registry.CurrentUser.OpenSubKey( DesignerDialog.REG_KEY, true );

				if ( key != null )
				{
					key.SetValue( "DialogX",					this.Location.X );
					key.SetValue( "DialogY",					this.Location.Y );
					key.SetValue( "DialogWidth",				this.Size.Width );
					key.SetValue( "DialogHeight",				this.Size.Height );
					key.SetValue( "MainSplitterPosition",		this.splitter1.SplitPosition );
					// The tab that is open at close is stored, and it comes back next time only
					// when the dialog opens with the Default tab.
					key.SetValue( "MainTabSelection",			this.tabMain.SelectedIndex );
					key.SetValue( "MainPropertyGridSort",		Convert.ToInt32( this.propertyGrid1.PropertySort ) );
				}
			}
			catch ( System.Security.SecurityException )
			{
			}
		}

		/// <summary>
		/// Sets the check state of every descendant, depth first. Each assignment raises
		/// AfterCheck, which returns at once while processingAfterCheckEvent is set.
		/// </summary>
		private void SetChildNodesCheckedStatus( System.Windows.Forms.TreeNodeCollection nodes, bool setCheckOn )
		{
			foreach ( System.Windows.Forms.TreeNode node in nodes )
			{
				node.Checked											=	setCheckOn;

				if ( node.Nodes.Count > 0 )
					this.SetChildNodesCheckedStatus( node.Nodes, setCheckOn );
			}
		}


		#endregion //Private Methods

		#region Protected Methods

		/// <summary>
		/// The delegate is created once and cached, so the same instance can be removed later; a
		/// new delegate each time would never match on unsubscribe.
		/// </summary>
		protected SubObjectPropChangeEventHandler SubObjectPropChangeHandler
		{
			get
			{
				if (this.subObjectPropChangeHandler == null)
				{
					this.subObjectPropChangeHandler = new SubObjectPropChangeEventHandler(this.OnSubObjectPropChanged);
				}
				return this.subObjectPropChangeHandler;
			}
		}


		#endregion //Protected Methods

		#region EventHandlers

		/// <summary>
		/// Fills every page while loading is set; the finally block clears the flag even when a
		/// step throws.
		/// </summary>
		private void DesignerDialog_Load( object sender, System.EventArgs e )
		{
			// While loading is set, tab changes during initialization do not trigger page
			// refreshes or an import-page load.
			this.loading = true;

			try
			{
				// Registry settings are applied first, so the restored tab selection happens while
				// loading suppresses its handler.
				this.ApplySettingsFromRegistry( );

				// The style and margin pages are filled before the tree; the root selection made
				// by LoadTree then puts the control in the grid.
				this.InitializeControlStylesPage( );
				this.InitializeSpacingAndMarginsPage( );

				this.LoadTree( );

				// Runs last and scans the host form for list-bars.
				this.InitializeImportPage( );
			}
			finally
			{
				this.loading = false;
			}
		}

		/// <summary>
		/// Moves the property grid and the property-change handler to the newly selected object,
		/// then refreshes the buttons.
		/// </summary>
		private void tvObjects_AfterSelect(object sender, System.Windows.Forms.TreeViewEventArgs e)
		{
			// The handler is detached from the previously shown object so that property changes on
			// it stop renaming the newly selected node.
			if ( this.propertyGrid1.SelectedObject != null )
			{
				UltraExplorerBarGroup group							=	this.propertyGrid1.SelectedObject as UltraExplorerBarGroup;

				if ( group != null )
				{
					group.SubObjectPropChanged				       -=	this.SubObjectPropChangeHandler;
				}
				else
				{
					UltraExplorerBarItem item						=	this.propertyGrid1.SelectedObject as UltraExplorerBarItem;

					if ( item != null )
					{
						item.SubObjectPropChanged			       -=	this.SubObjectPropChangeHandler;
					}
				}
			}

			// Every node in tvObjects gets a TreeEntry tag in LoadTree, AddGroupToTree and
			// AddItemToTree.
			DesignerDialog.TreeEntry treeEntry						=	e.Node.Tag as DesignerDialog.TreeEntry;

			if ( treeEntry != null )
				this.propertyGrid1.SelectedObject					=	treeEntry.Entry;
			else
				this.propertyGrid1.SelectedObject					=	null;

			// Commands are hidden again each time the selected object changes.
			this.propertyGrid1.CommandsVisibleIfAvailable			=	false;

			switch ( treeEntry.EntryType )
			{
				case TreeEntryType.Group:
				{
					UltraExplorerBarGroup group						=	treeEntry.Entry as UltraExplorerBarGroup;

					if ( group != null)
					{
						// Subscribing to the selected group lets OnSubObjectPropChanged keep its
						// node text current.
						group.SubObjectPropChanged			       +=	this.SubObjectPropChangeHandler;
						// The group is scrolled into view on the control so the developer can see
						// what is being edited.
						group.EnsureGroupInView( );
					}
					break;
				}
				case TreeEntryType.Item:
				{
					UltraExplorerBarItem item						=	treeEntry.Entry as UltraExplorerBarItem;

					if ( item != null )
						item.SubObjectPropChanged			       +=	this.SubObjectPropChangeHandler;

					break;
				}
			}

			this.RefreshButtonsEnabledStatus( );
		}

		/// <summary>
		/// The new group returned by Groups.Add goes into the tree at its index and becomes the
		/// selection.
		/// </summary>
		private void cmdAddGroup_Click(object sender, System.EventArgs e)
		{
			this.AddGroupToTree( this.explorerBar.Groups.Add( ) );
		}

		/// <summary>
		/// With a group selected, the item goes into that group; with an item selected, it goes
		/// into that item's group; with the root selected, nothing is added.
		/// </summary>
		private void cmdAddItem_Click(object sender, System.EventArgs e)
		{
			DesignerDialog.TreeEntry treeEntry						=	this.GetSelectedTreeEntry( );
			UltraExplorerBarGroup group								=	null;

			if ( treeEntry != null )
			{
				switch ( treeEntry.EntryType )
				{
					case TreeEntryType.Group:
					{
						group											=	treeEntry.Entry as UltraExplorerBarGroup;
						break;
					}
					case TreeEntryType.Item:
					{
						UltraExplorerBarItem item						=	treeEntry.Entry as UltraExplorerBarItem;
						if ( item != null )
							group											=	item.Group;

						break;
					}
				}

				if ( group != null )
					this.AddItemToTree( group.Items.Add( ) );
			}
		}
		
		private void cmdRemoveGroup_Click(object sender, System.EventArgs e)
		{
			DesignerDialog.TreeEntry treeEntry						=	this.GetSelectedTreeEntry( );

			if ( treeEntry != null && treeEntry.EntryType == TreeEntryType.Group )
			{
				UltraExplorerBarGroup group							=	treeEntry.Entry as UltraExplorerBarGroup;

				if ( group != null )
				{
					// The tree node is removed while the group still reports its index, before it
					// leaves the collection; the reverse order would lose the selection target.
					this.RemoveGroupFromTree( group );
					this.explorerBar.Groups.Remove( group );
					// RemoveGroupFromTree rebuilt the combos while the group was still in Groups;
					// this second rebuild drops it from them.
					this.LoadLayoutGroups( );
				}
			}
		}

		private void cmdRemoveItem_Click(object sender, System.EventArgs e)
		{
			DesignerDialog.TreeEntry treeEntry						=	this.GetSelectedTreeEntry( );

			if ( treeEntry != null && treeEntry.EntryType == TreeEntryType.Item )
			{
				UltraExplorerBarItem item							=	treeEntry.Entry as UltraExplorerBarItem;

				if ( item != null )
				{
					// As with groups, the node is removed before the item leaves its collection so
					// that item.Index is still valid.
					this.RemoveItemFromTree( item );
					item.Group.Items.Remove( item );
				}
			}
		}

		/// <summary>
		/// Closed runs however the dialog closes, so placement is saved for the Close button, for
		/// Escape through CancelButton, and for the caption button alike.
		/// </summary>
		private void DesignerDialog_Closed(object sender, System.EventArgs e)
		{
			this.SaveSettingsToRegistry( );
		}

		/// <summary>
		/// This button is also the form's CancelButton with DialogResult Cancel. Changes already
		/// written to the control stay in place after the dialog closes.
		/// </summary>
		private void cmdClose_Click(object sender, System.EventArgs e)
		{
			this.Close( );
		}

		/// <summary>
		/// Refreshes a page when it is shown, except while loading.
		/// </summary>
		private void tabMain_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if ( loading )
				return;

			switch ( this.tabMain.SelectedIndex )
			{
				// Tab 2 is the margins page; its values are re-read each time in case the property
				// grid changed them.
				case 2:
					this.RefreshMarginLabelValues( );
					this.RefreshMarginTrackBarValues( );
					break;

				// InitializeImportPage has its own guard, so this check only saves a call.
				case 4:
				{
					if ( !this.importPageInitialized )
						this.InitializeImportPage( );
					break;
				}
			}
		}

		/// <summary>
		/// A selection builds that list-bar's import tree and enables the steps panel; with no
		/// selection, the panel is disabled and the old tree is kept.
		/// </summary>
		private void lstListbarControls_SelectedIndexChanged( object sender, System.EventArgs e )
		{
			if ( this.lstListbarControls.SelectedIndex > -1 )
			{
				this.LoadListbarTree( );
				this.pnlImport.Enabled = true;
			}
			else
			{
				this.pnlImport.Enabled = false;
			}
		}

		/// <summary>
		/// Keeps check states consistent and enables Start only when something is checked.
		/// Unchecking affects only descendants, so a group can stay checked with none of its items
		/// and is then imported empty. For example, checking one item under an unchecked group
		/// checks the group but not the item's siblings.
		/// </summary>
		private void tvListbarObjects_AfterCheck( object sender, System.Windows.Forms.TreeViewEventArgs e )
		{
			if ( this.processingAfterCheckEvent )
				return;

			try
			{
				// Setting Checked below raises AfterCheck again; the flag stops that recursion.
				this.processingAfterCheckEvent						=	true;

				if ( e.Node.Checked )
				{
					// Checking a node checks all of its ancestors, so an item is never imported
					// without its group; its children are checked too.
					for ( System.Windows.Forms.TreeNode parentNode = e.Node; parentNode.Parent != null; parentNode = parentNode.Parent )
					{
						if ( !parentNode.Parent.Checked )
							parentNode.Parent.Checked = true;
					}

					this.SetChildNodesCheckedStatus( e.Node.Nodes, true );
				}
				else
				{
					this.SetChildNodesCheckedStatus( e.Node.Nodes, false );
				}

				// The count covers the whole tree each time, so the button reflects the final
				// state after the cascade.
				int totalChecked									=	0;
				this.GetCheckedNodeCount( this.tvListbarObjects.Nodes, ref totalChecked );

				this.cmdStartImport.Enabled							=	totalChecked > 0;
			}
			finally
			{
				this.processingAfterCheckEvent						=	false;
			}
		}

		/// <summary>
		/// Clearing happens after the orientation prompt, so declining the prompt, or having no
		/// source listbar, leaves the groups as they were when the clear option is chosen.
		/// </summary>
		private void cmdStartImport_Click( object sender, System.EventArgs e )
		{
			object listbar						=	this.GetSelectedListbar();

			if ( listbar != null )
			{
				// orientation of source listbar can't be vertical (column)
				if ( UltraListbarTypeInfo.GetOrientation( listbar ) == 1 )
				{
					System.Windows.Forms.DialogResult result	=	MessageBox.Show( this, SR.GetString( "ListbarImportOrientationError" ), SR.GetString( "ListbarImportOrientationErrorTitle" ), MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1 );

					if ( result == System.Windows.Forms.DialogResult.No )
					{
						MessageBox.Show( this, SR.GetString( "ListbarImportCancelled" ), SR.GetString( "ListbarImportCancelledTitle" ), MessageBoxButtons.OK, MessageBoxIcon.Information );
						return;
					}
				}

				if ( this.opClearGroups.Checked == true )
					this.explorerBar.Groups.Clear();

				// Styles are counted over every source group, checked or not, so unchecked groups
				// still decide whether the styles are mixed.
				int numLargeGroups = 0;
				int numSmallGroups = 0;
				foreach ( object group in UltraListbarTypeInfo.GetGroups( listbar ) )
				{
					// Groups with a style other than 0 or 1 count toward neither total.
					switch ( UltraListbarTypeInfo.GetGroupStyle( group ) )
					{
						case 0:
							numSmallGroups++;
							break;
						case 1:
							numLargeGroups++;
							break;
					}
				}

				// For example, two style 0 groups and one style 1 group make the styles mixed;
				// three style 0 groups do not.
				bool mixedGroupStyles = numSmallGroups > 0 && numLargeGroups > 0;

				bool messageToUserAboutDuplicateKeys = false;
				bool errorInAddingGroupItems = false;
				string errMessage = string.Empty;

				// Only checked group nodes are copied, in tree order, and their checked items
				// follow under each new group.
				foreach ( System.Windows.Forms.TreeNode groupNode in this.tvListbarObjects.Nodes )
				{
					if ( groupNode.Checked )
					{
						object group					=	null;
						DesignerDialog.TreeEntry treeEntry	=	groupNode.Tag as DesignerDialog.TreeEntry;
						if ( treeEntry != null )
							group						=	treeEntry.Entry;

						// The group is built and given its key, text and style before it is added
						// to the collection.
						UltraExplorerBarGroup newGroup	=	new UltraExplorerBarGroup();
						string groupKey					= UltraListbarTypeInfo.GetGroupKey(group);
						string candidateKey				= groupKey;
						int keySuffix					= 1;
						// A duplicate key gets "_1", "_2" and so on until unused; for example
						// "Mail" becomes "Mail_1" when "Mail" exists, or "Mail_2" when both exist.
						// An empty key skips the loop and is assigned as is.
						while (candidateKey.Length > 0 && this.explorerBar.Groups.Exists(candidateKey))
						{
							candidateKey				= groupKey + "_" + keySuffix.ToString();
							keySuffix++;
							messageToUserAboutDuplicateKeys = true;
						}

						newGroup.Key					= candidateKey;
						newGroup.Text					= UltraListbarTypeInfo.GetGroupText(group);

						// Style is set per group only when the source mixes small and large
						// groups; otherwise the groups keep the default group style. A source
						// style of 0 maps to large images and any other value to small images.
						if ( mixedGroupStyles == true )
						{
							if ( UltraListbarTypeInfo.GetGroupStyle( group ) == 0 )
								newGroup.Settings.Style	=	GroupStyle.LargeImagesWithTextBelow;
							else
								newGroup.Settings.Style	=	GroupStyle.SmallImagesWithText;
						}

						// An exception while adding the group or its items is recorded, not
						// rethrown, so the remaining groups are still imported and a single
						// message reports the last error.
						try
						{
							// If this Add throws, the outer catch records the error and the
							// group's items are skipped.
							this.explorerBar.Groups.Add( newGroup );

							foreach ( System.Windows.Forms.TreeNode itemNode in groupNode.Nodes )
							{
								if ( itemNode.Checked )
								{
									object item					=	null;
									treeEntry					=	itemNode.Tag as DesignerDialog.TreeEntry;

									if ( treeEntry != null )
										item					=	treeEntry.Entry;

									// Item keys are copied as they are, without the renaming used
									// for groups; a failing Items.Add is caught below and
									// recorded.
									UltraExplorerBarItem newItem	=	new UltraExplorerBarItem( );
									newItem.Key					=	UltraListbarTypeInfo.GetItemKey( item );
									newItem.Text				=	UltraListbarTypeInfo.GetItemText( item );

									try
									{
										// An explicit appearance image wins over image-list
										// indexes. The style of the source group decides whether
										// it goes to the large or the small appearance.
										if ( UltraListbarTypeInfo.GetItemAppearance( item ).Image != null )
										{
											if ( UltraListbarTypeInfo.GetGroupStyle( group ) == 0 )
												newItem.Settings.AppearancesLarge.Appearance.Image	=	UltraListbarTypeInfo.GetItemAppearance( item ).Image;
											else
												newItem.Settings.AppearancesSmall.Appearance.Image	=	UltraListbarTypeInfo.GetItemAppearance( item ).Image;
										}
										else
										{
											int imageIndex;
											System.Windows.Forms.ImageList imageList;

											// Image-list indexes are used only when the item has
											// no explicit appearance image.
											imageIndex		=	UltraListbarTypeInfo.GetItemLargeImageIndex( item );
											imageList		=	UltraListbarTypeInfo.GetListbarLargeImageList( listbar );
											// An image is copied only when both image lists exist
											// and their sizes match exactly; on a mismatch the
											// item simply has no large image.
											if ( imageIndex > -1 &&	imageList != null && this.explorerBar.ImageListLarge != null )
											{
												if ( imageList.ImageSize.Width == this.explorerBar.ImageListLarge.ImageSize.Width )
												{
													if ( imageList.ImageSize.Height == this.explorerBar.ImageListLarge.ImageSize.Height )
													{
														int newImageIndex;

														// The copied image is appended to the explorer bar's
														// list, so each import adds new entries even when
														// the same image is already there.
														newImageIndex	=	this.explorerBar.ImageListLarge.Images.Add( imageList.Images[imageIndex], imageList.TransparentColor );
														// The appearance receives the new position in the
														// explorer bar's list, so it points at the copy just
														// appended.
														newItem.Settings.AppearancesLarge.Appearance.Image	=	newImageIndex;
													}
												}
											}
										

											imageIndex		=	UltraListbarTypeInfo.GetItemSmallImageIndex( item );
											imageList		=	UltraListbarTypeInfo.GetListbarSmallImageList( listbar );
											// The same rules apply to the small image list,
											// checked separately from the large one, so an item
											// can get both images.
											if ( imageIndex > -1 &&	imageList != null && this.explorerBar.ImageListSmall != null )
											{
												if ( imageList.ImageSize.Width == this.explorerBar.ImageListSmall.ImageSize.Width )
												{
													if ( imageList.ImageSize.Height == this.explorerBar.ImageListSmall.ImageSize.Height )
													{
														int newImageIndex;

														newImageIndex	=	this.explorerBar.ImageListSmall.Images.Add( imageList.Images[imageIndex], imageList.TransparentColor );
														newItem.Settings.AppearancesSmall.Appearance.Image	=	newImageIndex;
													}
												}
											}
										}
									}
										// don't let the designer crash if there's an error assigning the image
									catch ( System.Exception )
									{
									}


									try
									{
										// A failing add skips this item, and the import moves on
										// to the next one.
										newGroup.Items.Add( newItem );
									}
									catch ( System.Exception ex )
									{
										errorInAddingGroupItems = true;
										errMessage = ex.Message;
									}
								}
							}
						}
						catch ( System.Exception ex )
						{
							errorInAddingGroupItems = true;
							errMessage = ex.Message;
						}
					}
				}

				// The whole tree and the group combos are rebuilt because groups were added, and
				// possibly cleared, outside the tree helpers.
				this.LoadTree( );
				// LoadTree has already selected the root node, so the grid shows the control
				// again.
				this.LoadLayoutGroups();

				// After any recorded error, only the error message is shown and the success and
				// duplicate-key notes are skipped.
				if ( errorInAddingGroupItems == true )
				{
					// Only the message of the last recorded error is shown, and the method returns
					// before the success text.
					MessageBox.Show( this, SR.GetString("Import_Error", errMessage), SR.GetString("Import_CompletedTitle"), MessageBoxButtons.OK, MessageBoxIcon.Information );
					return;
				}

				// The success text, with the note when any key was renamed, is shown in a single
				// message box.
				System.Text.StringBuilder sb = new System.Text.StringBuilder(100);
				sb.Append( SR.GetString("Import_Successful") );

				// The duplicate-key note is added only when at least one group key was renamed.
				if ( messageToUserAboutDuplicateKeys == true )
				{
					sb.Append( "  " );
					sb.Append( SR.GetString("Import_Note") );
				}

				MessageBox.Show( this, sb.ToString(), SR.GetString("Import_CompletedTitle"), MessageBoxButtons.OK, MessageBoxIcon.Information );
			}
		}

		/// <summary>
		/// The index is cast back to the enum, the inverse of InitializeControlStylesPage, so the
		/// combo order must stay as Enum.GetNames gives it.
		/// </summary>
		private void coStyle_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if ( this.coStyle.SelectedIndex > -1 )
			{
				this.explorerBar.Style = (UltraExplorerBarStyle)this.coStyle.SelectedIndex;
				// Column layout settings apply only to the explorer bar style, so their group box
				// follows it.
				this.grpExplorerBarLayout.Enabled = this.explorerBar.IsExplorerBarStyle;
			}
		}

		private void coViewStyle_SelectedIndexChanged( object sender, System.EventArgs e )
		{
			if ( this.coViewStyle.SelectedIndex > -1 )
				this.explorerBar.ViewStyle = (UltraExplorerBarViewStyle)this.coViewStyle.SelectedIndex;
		}

		/// <summary>
		/// Writes straight through on every change, including the one raised while the page is
		/// filled.
		/// </summary>
		private void chSupportsThemes_CheckedChanged( object sender, System.EventArgs e )
		{
			this.explorerBar.SupportThemes = this.chSupportsThemes.Checked;
		}

		private void coGroupStyle_SelectedIndexChanged( object sender, System.EventArgs e )
		{
			if ( this.coGroupStyle.SelectedIndex > -1 )
				this.explorerBar.GroupSettings.Style = (GroupStyle)this.coGroupStyle.SelectedIndex;
		}

		/// <summary>
		/// The track bars are loaded before the labels because the labels read the track bar
		/// values; the group combo is then enabled or disabled for the new choice.
		/// </summary>
		private void coMargins_SelectedIndexChanged( object sender, System.EventArgs e )
		{
			this.RefreshMarginTrackBarValues( );
			this.RefreshMarginLabelValues( );
			this.RefreshMarginGroupsEnabledStatus( );
		}

		/// <summary>
		/// Shows the margins of the newly chosen group, or those of GroupSettings for the
		/// all-groups entry.
		/// </summary>
		private void coMarginGroups_SelectedIndexChanged( object sender, System.EventArgs e )
		{
			this.RefreshMarginTrackBarValues( );
			this.RefreshMarginLabelValues( );
		}

		/// <summary>
		/// Each Scroll writes one side into the Margins object that is selected at that moment,
		/// then updates the labels; the other three handlers differ only in the side.
		/// </summary>
		private void tbTopMargin_Scroll( object sender, System.EventArgs e )
		{
			this.GetSelectedMarginsObject( ).Top				=	this.tbTopMargin.Value;
			this.RefreshMarginLabelValues( );
		}

		private void tbLeftMargin_Scroll( object sender, System.EventArgs e )
		{
			this.GetSelectedMarginsObject( ).Left				=	this.tbLeftMargin.Value;
			this.RefreshMarginLabelValues( );
		}

		private void tbBottomMargin_Scroll( object sender, System.EventArgs e )
		{
			this.GetSelectedMarginsObject( ).Bottom				=	this.tbBottomMargin.Value;
			this.RefreshMarginLabelValues( );
		}

		private void tbRightMargin_Scroll( object sender, System.EventArgs e )
		{
			this.GetSelectedMarginsObject( ).Right				=	this.tbRightMargin.Value;
			this.RefreshMarginLabelValues( );
		}

		/// <summary>
		/// Resets all four sides of the selected Margins object, then reloads the track bars and
		/// labels from it.
		/// </summary>
		private void cmdResetMarginsToDefaults_Click( object sender, System.EventArgs e )
		{
			Infragistics.Win.UltraWinExplorerBar.Margins margins	=	this.GetSelectedMarginsObject( );

			// -1 is written to every side as the default value, which is also the track bars'
			// minimum.
			margins.Left											=	-1;
			margins.Top												=	-1;
			margins.Right											=	-1;
			margins.Bottom											=	-1;

			this.RefreshMarginTrackBarValues( );
			this.RefreshMarginLabelValues( );
		}

		/// <summary>
		/// The spinner's 1 to 10 range limits the ColumnCount values this page can set.
		/// </summary>
		private void spinColumnCount_ValueChanged( object sender, System.EventArgs e )
		{
			this.explorerBar.ColumnCount						=	Convert.ToInt32( this.spinColumnCount.Value );
		}

		/// <summary>
		/// Shows the chosen group's ColumnsSpanned. Setting the spinner raises its ValueChanged,
		/// which writes the same value back; a value outside 1 to 10 makes the assignment throw.
		/// </summary>
		private void coGroups2_SelectedIndexChanged( object sender, System.EventArgs e )
		{
			if ( this.coGroups2.SelectedIndex > -1 )
				this.spinColumnsSpanned.Value						=	this.explorerBar.Groups[this.coGroups2.SelectedIndex].ColumnsSpanned;
		}

		/// <summary>
		/// Writes the spinner value to the group chosen in coGroups2, whose index is used directly
		/// as a Groups index.
		/// </summary>
		private void spinColumnsSpanned_ValueChanged( object sender, System.EventArgs e )
		{
			if ( this.coGroups2.SelectedIndex > -1 )
				this.explorerBar.Groups[this.coGroups2.SelectedIndex].ColumnsSpanned = Convert.ToInt32( this.spinColumnsSpanned.Value );
		}

		/// <summary>
		/// Scroll fires only for moves by the user, so filling the page never reaches this line.
		/// </summary>
		private void tbColumnSpacing_Scroll( object sender, System.EventArgs e )
		{
			this.explorerBar.ColumnSpacing						=	this.tbColumnSpacing.Value;
		}

		private void tbGroupSpacing_Scroll( object sender, System.EventArgs e )
		{
			this.explorerBar.GroupSpacing						=	this.tbGroupSpacing.Value;
		}

		private void cmdLoadLayout_Click( object sender, System.EventArgs e )
		{
			this.explorerBar.LoadLayout( );
			// A loaded layout can replace every group and item, so the tree and combos are
			// rebuilt.
			this.LoadTree( );
			this.LoadLayoutGroups( );
		}

		private void cmdSaveLayout_Click( object sender, System.EventArgs e )
		{
			this.explorerBar.SaveLayout( );
		}

		/// <summary>
		/// The index is cast to DefaultableBoolean, matching the position used when the page was
		/// filled.
		/// </summary>
		private void coAcceptsFocus_SelectedIndexChanged( object sender, System.EventArgs e )
		{
			if ( this.coAcceptsFocus.SelectedIndex > -1 )
				this.explorerBar.AcceptsFocus = (DefaultableBoolean)this.coAcceptsFocus.SelectedIndex;
		}

		/// <summary>
		/// Moves the selected group or item one place up. The arrow still receives clicks when it
		/// looks disabled, so the Index check is what makes a click at the top do nothing. For
		/// example, when group 2 moves up, the collection is reordered, the node is removed and
		/// reinserted at the index the group then reports, the group is selected again, and all
		/// group labels are rewritten.
		/// </summary>
		private void picMoveUp_Click( object sender, System.EventArgs e )
		{
			DesignerDialog.TreeEntry treeEntry						=	this.GetSelectedTreeEntry( );

			if ( treeEntry != null )
			{
				switch ( treeEntry.EntryType )
				{
					case TreeEntryType.Group:
						UltraExplorerBarGroup group						=	treeEntry.Entry as UltraExplorerBarGroup;

						if ( group != null && group.Index > 0 )
						{
							// The collection is reordered first; the node is then removed and
							// re-added at the new index, and every group's text is refreshed
							// because two indexes changed.
							this.explorerBar.Groups.ChangeIndexOf( group, group.Index - 1 );

							this.RemoveGroupFromTree( group );
							this.AddGroupToTree( group );

							this.RefreshTreeGroupText( );
						}
						break;
					case TreeEntryType.Item:
						UltraExplorerBarItem item						=	treeEntry.Entry as UltraExplorerBarItem;

						if ( item != null && item.Index > 0 )
						{
							// Same sequence for items within their group.
							item.Group.Items.ChangeIndexOf( item, item.Index - 1 );
							
							this.RemoveItemFromTree( item );
							this.AddItemToTree( item );

							this.RefreshTreeItemText( item.Group );
						}
						break;
				}
			}
		}

		/// <summary>
		/// Mirrors picMoveUp_Click: the bound is the last index of the collection, and the group or
		/// item moves one place down.
		/// </summary>
		private void picMoveDown_Click( object sender, System.EventArgs e )
		{
			DesignerDialog.TreeEntry treeEntry						=	this.GetSelectedTreeEntry( );

			if ( treeEntry != null )
			{
				switch ( treeEntry.EntryType )
				{
					case TreeEntryType.Group:
						UltraExplorerBarGroup group						=	treeEntry.Entry as UltraExplorerBarGroup;

						if ( group != null && group.Index < this.explorerBar.Groups.Count - 1 )
						{
							this.explorerBar.Groups.ChangeIndexOf( group, group.Index + 1 );

							this.RemoveGroupFromTree( group );
							this.AddGroupToTree( group );

							this.RefreshTreeGroupText( );
						}
						break;
					case TreeEntryType.Item:
						UltraExplorerBarItem item						=	treeEntry.Entry as UltraExplorerBarItem;

						if ( item != null && item.Index < item.Group.Items.Count - 1 )
						{
							item.Group.Items.ChangeIndexOf( item, item.Index + 1 );
							
							this.RemoveItemFromTree( item );
							this.AddItemToTree( item );

							this.RefreshTreeItemText( item.Group );
						}
						break;
				}
			}
		}

		private void picMoveUp_DoubleClick(object sender, System.EventArgs e)
		{
			// A fast second click arrives as DoubleClick instead of Click, so it is forwarded to
			// keep repeated moves working.
			this.picMoveUp_Click( sender, e );
		}

		private void picMoveDown_DoubleClick(object sender, System.EventArgs e)
		{
			this.picMoveDown_Click( sender, e );
		}

		/// <summary>
		/// Delete on a group or item runs the same handler as its Remove button; on the root
		/// nothing happens, because the explorer bar is neither type.
		/// </summary>
		private void tvObjects_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if ( e.KeyData == Keys.Delete )
			{
				// SelectedNode is dereferenced without a null check.
				DesignerDialog.TreeEntry treeEntry					=	this.tvObjects.SelectedNode.Tag as DesignerDialog.TreeEntry;

				if ( treeEntry != null )
				{
					if ( treeEntry.Entry is UltraExplorerBarItem )
						this.cmdRemoveItem_Click( this, new System.EventArgs( ) );
					else if ( treeEntry.Entry is UltraExplorerBarGroup )
						this.cmdRemoveGroup_Click( this, new System.EventArgs( ) );
				}
			}
		}
		#endregion //EventHandlers

		#region ListbarControlWrapper Class

		/// <summary>
		/// Wraps an untyped list-bar so the list box can show its name while GetSelectedListbar
		/// still gets the object back.
		/// </summary>
		private class ListbarControlWrapper
		{
			private object listbar		=	null;

			internal ListbarControlWrapper( object listbar )
			{
				this.listbar			=	listbar;
			}

			internal object Listbar
			{
				get{ return this.listbar; }
			}

			public override string ToString( )
			{
				// The list box shows ToString, so each listbar appears under its own name.
				return UltraListbarTypeInfo.GetListbarName( this.listbar );
			}
		}

		#endregion //ListbarControlWrapper Class
	}
}
