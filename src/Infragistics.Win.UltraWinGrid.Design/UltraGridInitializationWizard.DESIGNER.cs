#pragma warning disable 1591

namespace Infragistics.Win.UltraWinGrid.Design
{
	using System;
	using System.ComponentModel;
	using System.Drawing;
	using System.Data;
	using System.Text;
	using System.Windows.Forms;

	public partial class UltraGridInitializationWizard : System.Windows.Forms.Form
	{
		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(UltraGridInitializationWizard));
            this.panelNavigation = new System.Windows.Forms.Panel();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.buttonFinish = new System.Windows.Forms.Button();
            this.buttonNext = new System.Windows.Forms.Button();
            this.buttonBack = new System.Windows.Forms.Button();
            this.splitterLineLight = new System.Windows.Forms.Splitter();
            this.splitterLineDark = new System.Windows.Forms.Splitter();
            this.panelSpacer = new System.Windows.Forms.Panel();
            this.panelOuter = new System.Windows.Forms.Panel();
            this.panelMainInner = new System.Windows.Forms.Panel();
            this.panelInner = new System.Windows.Forms.Panel();
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tabPage2 = new System.Windows.Forms.TabPage();
            this.labelMaxScrollRegions = new System.Windows.Forms.Label();
            this.labelCaption = new System.Windows.Forms.Label();
            this.textBoxCaption = new System.Windows.Forms.TextBox();
            this.labelNullText = new System.Windows.Forms.Label();
            this.textBoxNullText = new System.Windows.Forms.TextBox();
            this.comboBoxTabNavigation = new System.Windows.Forms.ComboBox();
            this.labelTabNavigation = new System.Windows.Forms.Label();
            this.labelInterBandSpacing = new System.Windows.Forms.Label();
            this.upDownInterBandSpacing = new System.Windows.Forms.NumericUpDown();
            this.labelMaxRowScrollRegions = new System.Windows.Forms.Label();
            this.labelMaxColScrollRegions = new System.Windows.Forms.Label();
            this.upDownMaxRowScrollRegions = new System.Windows.Forms.NumericUpDown();
            this.upDownMaxColScrollRegions = new System.Windows.Forms.NumericUpDown();
            this.labelUpdateMode = new System.Windows.Forms.Label();
            this.comboBoxUpdateMode = new System.Windows.Forms.ComboBox();
            this.tabPage5 = new System.Windows.Forms.TabPage();
            this.labelRowSpacing = new System.Windows.Forms.Label();
            this.labelMaxSelectedRows = new System.Windows.Forms.Label();
            this.upDownMaxSelectedRows = new System.Windows.Forms.NumericUpDown();
            this.labelDefaultRowHeight = new System.Windows.Forms.Label();
            this.upDownDefaultRowHeight = new System.Windows.Forms.NumericUpDown();
            this.labelRowSpacingAfter = new System.Windows.Forms.Label();
            this.upDownRowSpacingAfter = new System.Windows.Forms.NumericUpDown();
            this.labelRowSpacingBefore = new System.Windows.Forms.Label();
            this.labelRowSizingAutoMaxLines = new System.Windows.Forms.Label();
            this.upDownRowSpacingBefore = new System.Windows.Forms.NumericUpDown();
            this.upDownRowSizingAutoMaxLines = new System.Windows.Forms.NumericUpDown();
            this.comboBoxRowSizingArea = new System.Windows.Forms.ComboBox();
            this.labelRowSizingArea = new System.Windows.Forms.Label();
            this.comboBoxRowSizing = new System.Windows.Forms.ComboBox();
            this.labelRowSizing = new System.Windows.Forms.Label();
            this.checkBoxRowSelectors = new System.Windows.Forms.CheckBox();
            this.tabPage1 = new System.Windows.Forms.TabPage();
            this.panelOptionArea = new System.Windows.Forms.Panel();
            this.labelAddNewBoxPrompt = new System.Windows.Forms.Label();
            this.textBoxAddNewBoxPrompt = new System.Windows.Forms.TextBox();
            this.comboBoxAddNewBoxStyle = new System.Windows.Forms.ComboBox();
            this.labelAddNewBoxStyle = new System.Windows.Forms.Label();
            this.label2OtherDisplaySettings = new System.Windows.Forms.Label();
            this.checkBoxAddNewBox = new System.Windows.Forms.CheckBox();
            this.checkBoxFlatMode = new System.Windows.Forms.CheckBox();
            this.checkBoxEnableAlphaBlending = new System.Windows.Forms.CheckBox();
            this.panelOptionViewStyleBand = new System.Windows.Forms.Panel();
            this.labelViewStyleBand = new System.Windows.Forms.Label();
            this.radioButtonVSBGroupBy = new System.Windows.Forms.RadioButton();
            this.radioButtonVSBHorizontal = new System.Windows.Forms.RadioButton();
            this.radioButtonVSBVertical = new System.Windows.Forms.RadioButton();
            this.panelOptionViewStyle = new System.Windows.Forms.Panel();
            this.labelViewStyle = new System.Windows.Forms.Label();
            this.radioButtonViewStyleMulti = new System.Windows.Forms.RadioButton();
            this.radioButtonViewStyleSingle = new System.Windows.Forms.RadioButton();
            this.tabPage6 = new System.Windows.Forms.TabPage();
            this.comboBoxAllowGroupSwapping = new System.Windows.Forms.ComboBox();
            this.labelGroupSwapping = new System.Windows.Forms.Label();
            this.comboBoxAllowGroupMoving = new System.Windows.Forms.ComboBox();
            this.labelGroupMoving = new System.Windows.Forms.Label();
            this.labelDefaultColWidth = new System.Windows.Forms.Label();
            this.upDownDefaultColWidth = new System.Windows.Forms.NumericUpDown();
            this.comboBoxAllowColSwapping = new System.Windows.Forms.ComboBox();
            this.labelAllowColSwapping = new System.Windows.Forms.Label();
            this.comboBoxAllowColSizing = new System.Windows.Forms.ComboBox();
            this.labelAllowColSizing = new System.Windows.Forms.Label();
            this.comboBoxAllowColumnMoving = new System.Windows.Forms.ComboBox();
            this.labelAllowColumnMoving = new System.Windows.Forms.Label();
            this.comboBoxHeaderClickAction = new System.Windows.Forms.ComboBox();
            this.labelHeaderClickAction = new System.Windows.Forms.Label();
            this.tabPage3 = new System.Windows.Forms.TabPage();
            this.comboAddNew = new System.Windows.Forms.ComboBox();
            this.labelAddNew = new System.Windows.Forms.Label();
            this.labelToolTips = new System.Windows.Forms.Label();
            this.labelSelectionType = new System.Windows.Forms.Label();
            this.labelModifications = new System.Windows.Forms.Label();
            this.comboBoxSelectTypeGroupByRow = new System.Windows.Forms.ComboBox();
            this.labelSelectTypeGroupByRow = new System.Windows.Forms.Label();
            this.comboBoxSelectTypeRow = new System.Windows.Forms.ComboBox();
            this.labelSelectTypeRow = new System.Windows.Forms.Label();
            this.comboBoxSelectTypeColumn = new System.Windows.Forms.ComboBox();
            this.labelSelectTypeColumn = new System.Windows.Forms.Label();
            this.comboBoxSelectTypeCell = new System.Windows.Forms.ComboBox();
            this.labelSelectTypeCell = new System.Windows.Forms.Label();
            this.checkBoxTipStyleRowConnector = new System.Windows.Forms.CheckBox();
            this.checkBoxTipStyleScroll = new System.Windows.Forms.CheckBox();
            this.checkBoxTipStyleCell = new System.Windows.Forms.CheckBox();
            this.checkBoxAllowUpdate = new System.Windows.Forms.CheckBox();
            this.checkBoxAllowDelete = new System.Windows.Forms.CheckBox();
            this.tabPage7 = new System.Windows.Forms.TabPage();
            this.checkBoxCellMultiline = new System.Windows.Forms.CheckBox();
            this.comboBoxCellClickAction = new System.Windows.Forms.ComboBox();
            this.labelCellClickAction = new System.Windows.Forms.Label();
            this.labelMaxSelectedCells = new System.Windows.Forms.Label();
            this.upDownMaxSelectedCells = new System.Windows.Forms.NumericUpDown();
            this.labelCellSpacing = new System.Windows.Forms.Label();
            this.labelCellPadding = new System.Windows.Forms.Label();
            this.upDownCellSpacing = new System.Windows.Forms.NumericUpDown();
            this.upDownCellPadding = new System.Windows.Forms.NumericUpDown();
            this.tabPage4 = new System.Windows.Forms.TabPage();
            this.labelGroupByRowPadding = new System.Windows.Forms.Label();
            this.upDownGroupByRowPadding = new System.Windows.Forms.NumericUpDown();
            this.checkBoxGroupByColumnsHidden = new System.Windows.Forms.CheckBox();
            this.comboBoxGroupByColumnsDescMask = new System.Windows.Forms.ComboBox();
            this.labelGroupByColumnsDescriptionMask = new System.Windows.Forms.Label();
            this.comboBoxShowGroupByBandLabels = new System.Windows.Forms.ComboBox();
            this.labelGroupByShowBandLabels = new System.Windows.Forms.Label();
            this.labelGroupByBoxPrompt = new System.Windows.Forms.Label();
            this.textBoxGroupByBoxPrompt = new System.Windows.Forms.TextBox();
            this.labelTitle = new System.Windows.Forms.Label();
            this.panelMain = new System.Windows.Forms.Panel();
            this.pictureBoxControlName = new System.Windows.Forms.PictureBox();
            this.panelNavigation.SuspendLayout();
            this.panelOuter.SuspendLayout();
            this.panelMainInner.SuspendLayout();
            this.panelInner.SuspendLayout();
            this.tabControl1.SuspendLayout();
            this.tabPage2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.upDownInterBandSpacing)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.upDownMaxRowScrollRegions)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.upDownMaxColScrollRegions)).BeginInit();
            this.tabPage5.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.upDownMaxSelectedRows)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.upDownDefaultRowHeight)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.upDownRowSpacingAfter)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.upDownRowSpacingBefore)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.upDownRowSizingAutoMaxLines)).BeginInit();
            this.tabPage1.SuspendLayout();
            this.panelOptionArea.SuspendLayout();
            this.panelOptionViewStyleBand.SuspendLayout();
            this.panelOptionViewStyle.SuspendLayout();
            this.tabPage6.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.upDownDefaultColWidth)).BeginInit();
            this.tabPage3.SuspendLayout();
            this.tabPage7.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.upDownMaxSelectedCells)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.upDownCellSpacing)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.upDownCellPadding)).BeginInit();
            this.tabPage4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.upDownGroupByRowPadding)).BeginInit();
            this.panelMain.SuspendLayout();
            this.SuspendLayout();
			// 
			// panelNavigation
			// 
            this.panelNavigation.AccessibleDescription = ((string)(resources.GetObject("panelNavigation.AccessibleDescription")));
            this.panelNavigation.AccessibleName = ((string)(resources.GetObject("panelNavigation.AccessibleName")));
            this.panelNavigation.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("panelNavigation.Anchor")));
            this.panelNavigation.AutoScroll = ((bool)(resources.GetObject("panelNavigation.AutoScroll")));
            this.panelNavigation.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("panelNavigation.AutoScrollMargin")));
            this.panelNavigation.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("panelNavigation.AutoScrollMinSize")));
            this.panelNavigation.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("panelNavigation.BackgroundImage")));
            this.panelNavigation.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                                           this.buttonCancel,
                                                                                           this.buttonFinish,
                                                                                           this.buttonNext,
                                                                                           this.buttonBack});
            this.panelNavigation.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("panelNavigation.Dock")));
            this.panelNavigation.Enabled = ((bool)(resources.GetObject("panelNavigation.Enabled")));
            this.panelNavigation.Font = ((System.Drawing.Font)(resources.GetObject("panelNavigation.Font")));
            this.panelNavigation.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("panelNavigation.ImeMode")));
            this.panelNavigation.Location = ((System.Drawing.Point)(resources.GetObject("panelNavigation.Location")));
            this.panelNavigation.Name = "panelNavigation";
            this.panelNavigation.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("panelNavigation.RightToLeft")));
            this.panelNavigation.Size = ((System.Drawing.Size)(resources.GetObject("panelNavigation.Size")));
            this.panelNavigation.TabIndex = ((int)(resources.GetObject("panelNavigation.TabIndex")));
            this.panelNavigation.Text = resources.GetString("panelNavigation.Text");
            this.panelNavigation.Visible = ((bool)(resources.GetObject("panelNavigation.Visible")));
			// 
			// buttonCancel
			// 
            this.buttonCancel.AccessibleDescription = ((string)(resources.GetObject("buttonCancel.AccessibleDescription")));
            this.buttonCancel.AccessibleName = ((string)(resources.GetObject("buttonCancel.AccessibleName")));
            this.buttonCancel.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("buttonCancel.Anchor")));
            this.buttonCancel.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("buttonCancel.BackgroundImage")));
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("buttonCancel.Dock")));
            this.buttonCancel.Enabled = ((bool)(resources.GetObject("buttonCancel.Enabled")));
            this.buttonCancel.FlatStyle = ((System.Windows.Forms.FlatStyle)(resources.GetObject("buttonCancel.FlatStyle")));
            this.buttonCancel.Font = ((System.Drawing.Font)(resources.GetObject("buttonCancel.Font")));
            this.buttonCancel.Image = ((System.Drawing.Image)(resources.GetObject("buttonCancel.Image")));
            this.buttonCancel.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("buttonCancel.ImageAlign")));
            this.buttonCancel.ImageIndex = ((int)(resources.GetObject("buttonCancel.ImageIndex")));
            this.buttonCancel.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("buttonCancel.ImeMode")));
            this.buttonCancel.Location = ((System.Drawing.Point)(resources.GetObject("buttonCancel.Location")));
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("buttonCancel.RightToLeft")));
            this.buttonCancel.Size = ((System.Drawing.Size)(resources.GetObject("buttonCancel.Size")));
            this.buttonCancel.TabIndex = ((int)(resources.GetObject("buttonCancel.TabIndex")));
            this.buttonCancel.Text = resources.GetString("buttonCancel.Text");
            this.buttonCancel.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("buttonCancel.TextAlign")));
            this.buttonCancel.Visible = ((bool)(resources.GetObject("buttonCancel.Visible")));
            this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
			// 
			// buttonFinish
			// 
            this.buttonFinish.AccessibleDescription = ((string)(resources.GetObject("buttonFinish.AccessibleDescription")));
            this.buttonFinish.AccessibleName = ((string)(resources.GetObject("buttonFinish.AccessibleName")));
            this.buttonFinish.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("buttonFinish.Anchor")));
            this.buttonFinish.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("buttonFinish.BackgroundImage")));
            this.buttonFinish.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("buttonFinish.Dock")));
            this.buttonFinish.Enabled = ((bool)(resources.GetObject("buttonFinish.Enabled")));
            this.buttonFinish.FlatStyle = ((System.Windows.Forms.FlatStyle)(resources.GetObject("buttonFinish.FlatStyle")));
            this.buttonFinish.Font = ((System.Drawing.Font)(resources.GetObject("buttonFinish.Font")));
            this.buttonFinish.Image = ((System.Drawing.Image)(resources.GetObject("buttonFinish.Image")));
            this.buttonFinish.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("buttonFinish.ImageAlign")));
            this.buttonFinish.ImageIndex = ((int)(resources.GetObject("buttonFinish.ImageIndex")));
            this.buttonFinish.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("buttonFinish.ImeMode")));
            this.buttonFinish.Location = ((System.Drawing.Point)(resources.GetObject("buttonFinish.Location")));
            this.buttonFinish.Name = "buttonFinish";
            this.buttonFinish.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("buttonFinish.RightToLeft")));
            this.buttonFinish.Size = ((System.Drawing.Size)(resources.GetObject("buttonFinish.Size")));
            this.buttonFinish.TabIndex = ((int)(resources.GetObject("buttonFinish.TabIndex")));
            this.buttonFinish.Text = resources.GetString("buttonFinish.Text");
            this.buttonFinish.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("buttonFinish.TextAlign")));
            this.buttonFinish.Visible = ((bool)(resources.GetObject("buttonFinish.Visible")));
            this.buttonFinish.Click += new System.EventHandler(this.buttonFinish_Click);
			// 
			// buttonNext
			// 
            this.buttonNext.AccessibleDescription = ((string)(resources.GetObject("buttonNext.AccessibleDescription")));
            this.buttonNext.AccessibleName = ((string)(resources.GetObject("buttonNext.AccessibleName")));
            this.buttonNext.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("buttonNext.Anchor")));
            this.buttonNext.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("buttonNext.BackgroundImage")));
            this.buttonNext.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("buttonNext.Dock")));
            this.buttonNext.Enabled = ((bool)(resources.GetObject("buttonNext.Enabled")));
            this.buttonNext.FlatStyle = ((System.Windows.Forms.FlatStyle)(resources.GetObject("buttonNext.FlatStyle")));
            this.buttonNext.Font = ((System.Drawing.Font)(resources.GetObject("buttonNext.Font")));
            this.buttonNext.Image = ((System.Drawing.Image)(resources.GetObject("buttonNext.Image")));
            this.buttonNext.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("buttonNext.ImageAlign")));
            this.buttonNext.ImageIndex = ((int)(resources.GetObject("buttonNext.ImageIndex")));
            this.buttonNext.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("buttonNext.ImeMode")));
            this.buttonNext.Location = ((System.Drawing.Point)(resources.GetObject("buttonNext.Location")));
            this.buttonNext.Name = "buttonNext";
            this.buttonNext.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("buttonNext.RightToLeft")));
            this.buttonNext.Size = ((System.Drawing.Size)(resources.GetObject("buttonNext.Size")));
            this.buttonNext.TabIndex = ((int)(resources.GetObject("buttonNext.TabIndex")));
            this.buttonNext.Text = resources.GetString("buttonNext.Text");
            this.buttonNext.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("buttonNext.TextAlign")));
            this.buttonNext.Visible = ((bool)(resources.GetObject("buttonNext.Visible")));
            this.buttonNext.Click += new System.EventHandler(this.buttonNext_Click);
			// 
			// buttonBack
			// 
            this.buttonBack.AccessibleDescription = ((string)(resources.GetObject("buttonBack.AccessibleDescription")));
            this.buttonBack.AccessibleName = ((string)(resources.GetObject("buttonBack.AccessibleName")));
            this.buttonBack.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("buttonBack.Anchor")));
            this.buttonBack.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("buttonBack.BackgroundImage")));
            this.buttonBack.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("buttonBack.Dock")));
            this.buttonBack.Enabled = ((bool)(resources.GetObject("buttonBack.Enabled")));
            this.buttonBack.FlatStyle = ((System.Windows.Forms.FlatStyle)(resources.GetObject("buttonBack.FlatStyle")));
            this.buttonBack.Font = ((System.Drawing.Font)(resources.GetObject("buttonBack.Font")));
            this.buttonBack.Image = ((System.Drawing.Image)(resources.GetObject("buttonBack.Image")));
            this.buttonBack.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("buttonBack.ImageAlign")));
            this.buttonBack.ImageIndex = ((int)(resources.GetObject("buttonBack.ImageIndex")));
            this.buttonBack.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("buttonBack.ImeMode")));
            this.buttonBack.Location = ((System.Drawing.Point)(resources.GetObject("buttonBack.Location")));
            this.buttonBack.Name = "buttonBack";
            this.buttonBack.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("buttonBack.RightToLeft")));
            this.buttonBack.Size = ((System.Drawing.Size)(resources.GetObject("buttonBack.Size")));
            this.buttonBack.TabIndex = ((int)(resources.GetObject("buttonBack.TabIndex")));
            this.buttonBack.Text = resources.GetString("buttonBack.Text");
            this.buttonBack.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("buttonBack.TextAlign")));
            this.buttonBack.Visible = ((bool)(resources.GetObject("buttonBack.Visible")));
            this.buttonBack.Click += new System.EventHandler(this.buttonBack_Click);
			// 
			// splitterLineLight
			// 
            this.splitterLineLight.AccessibleDescription = ((string)(resources.GetObject("splitterLineLight.AccessibleDescription")));
            this.splitterLineLight.AccessibleName = ((string)(resources.GetObject("splitterLineLight.AccessibleName")));
            this.splitterLineLight.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("splitterLineLight.Anchor")));
            this.splitterLineLight.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.splitterLineLight.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("splitterLineLight.BackgroundImage")));
            this.splitterLineLight.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("splitterLineLight.Dock")));
            this.splitterLineLight.Enabled = ((bool)(resources.GetObject("splitterLineLight.Enabled")));
            this.splitterLineLight.Font = ((System.Drawing.Font)(resources.GetObject("splitterLineLight.Font")));
            this.splitterLineLight.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("splitterLineLight.ImeMode")));
            this.splitterLineLight.Location = ((System.Drawing.Point)(resources.GetObject("splitterLineLight.Location")));
            this.splitterLineLight.MinExtra = ((int)(resources.GetObject("splitterLineLight.MinExtra")));
            this.splitterLineLight.MinSize = ((int)(resources.GetObject("splitterLineLight.MinSize")));
            this.splitterLineLight.Name = "splitterLineLight";
            this.splitterLineLight.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("splitterLineLight.RightToLeft")));
            this.splitterLineLight.Size = ((System.Drawing.Size)(resources.GetObject("splitterLineLight.Size")));
            this.splitterLineLight.TabIndex = ((int)(resources.GetObject("splitterLineLight.TabIndex")));
            this.splitterLineLight.TabStop = false;
            this.splitterLineLight.Visible = ((bool)(resources.GetObject("splitterLineLight.Visible")));
			// 
			// splitterLineDark
			// 
            this.splitterLineDark.AccessibleDescription = ((string)(resources.GetObject("splitterLineDark.AccessibleDescription")));
            this.splitterLineDark.AccessibleName = ((string)(resources.GetObject("splitterLineDark.AccessibleName")));
            this.splitterLineDark.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("splitterLineDark.Anchor")));
            this.splitterLineDark.BackColor = System.Drawing.SystemColors.ControlDark;
            this.splitterLineDark.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("splitterLineDark.BackgroundImage")));
            this.splitterLineDark.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("splitterLineDark.Dock")));
            this.splitterLineDark.Enabled = ((bool)(resources.GetObject("splitterLineDark.Enabled")));
            this.splitterLineDark.Font = ((System.Drawing.Font)(resources.GetObject("splitterLineDark.Font")));
            this.splitterLineDark.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("splitterLineDark.ImeMode")));
            this.splitterLineDark.Location = ((System.Drawing.Point)(resources.GetObject("splitterLineDark.Location")));
            this.splitterLineDark.MinExtra = ((int)(resources.GetObject("splitterLineDark.MinExtra")));
            this.splitterLineDark.MinSize = ((int)(resources.GetObject("splitterLineDark.MinSize")));
            this.splitterLineDark.Name = "splitterLineDark";
            this.splitterLineDark.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("splitterLineDark.RightToLeft")));
            this.splitterLineDark.Size = ((System.Drawing.Size)(resources.GetObject("splitterLineDark.Size")));
            this.splitterLineDark.TabIndex = ((int)(resources.GetObject("splitterLineDark.TabIndex")));
            this.splitterLineDark.TabStop = false;
            this.splitterLineDark.Visible = ((bool)(resources.GetObject("splitterLineDark.Visible")));
			// 
			// panelSpacer
			// 
            this.panelSpacer.AccessibleDescription = ((string)(resources.GetObject("panelSpacer.AccessibleDescription")));
            this.panelSpacer.AccessibleName = ((string)(resources.GetObject("panelSpacer.AccessibleName")));
            this.panelSpacer.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("panelSpacer.Anchor")));
            this.panelSpacer.AutoScroll = ((bool)(resources.GetObject("panelSpacer.AutoScroll")));
            this.panelSpacer.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("panelSpacer.AutoScrollMargin")));
            this.panelSpacer.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("panelSpacer.AutoScrollMinSize")));
            this.panelSpacer.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("panelSpacer.BackgroundImage")));
            this.panelSpacer.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("panelSpacer.Dock")));
            this.panelSpacer.Enabled = ((bool)(resources.GetObject("panelSpacer.Enabled")));
            this.panelSpacer.Font = ((System.Drawing.Font)(resources.GetObject("panelSpacer.Font")));
            this.panelSpacer.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("panelSpacer.ImeMode")));
            this.panelSpacer.Location = ((System.Drawing.Point)(resources.GetObject("panelSpacer.Location")));
            this.panelSpacer.Name = "panelSpacer";
            this.panelSpacer.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("panelSpacer.RightToLeft")));
            this.panelSpacer.Size = ((System.Drawing.Size)(resources.GetObject("panelSpacer.Size")));
            this.panelSpacer.TabIndex = ((int)(resources.GetObject("panelSpacer.TabIndex")));
            this.panelSpacer.Text = resources.GetString("panelSpacer.Text");
            this.panelSpacer.Visible = ((bool)(resources.GetObject("panelSpacer.Visible")));
			// 
			// panelOuter
			// 
            this.panelOuter.AccessibleDescription = ((string)(resources.GetObject("panelOuter.AccessibleDescription")));
            this.panelOuter.AccessibleName = ((string)(resources.GetObject("panelOuter.AccessibleName")));
            this.panelOuter.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("panelOuter.Anchor")));
            this.panelOuter.AutoScroll = ((bool)(resources.GetObject("panelOuter.AutoScroll")));
            this.panelOuter.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("panelOuter.AutoScrollMargin")));
            this.panelOuter.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("panelOuter.AutoScrollMinSize")));
            this.panelOuter.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("panelOuter.BackgroundImage")));
            this.panelOuter.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                                      this.panelMainInner});
            this.panelOuter.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("panelOuter.Dock")));
            this.panelOuter.Enabled = ((bool)(resources.GetObject("panelOuter.Enabled")));
            this.panelOuter.Font = ((System.Drawing.Font)(resources.GetObject("panelOuter.Font")));
            this.panelOuter.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("panelOuter.ImeMode")));
            this.panelOuter.Location = ((System.Drawing.Point)(resources.GetObject("panelOuter.Location")));
            this.panelOuter.Name = "panelOuter";
            this.panelOuter.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("panelOuter.RightToLeft")));
            this.panelOuter.Size = ((System.Drawing.Size)(resources.GetObject("panelOuter.Size")));
            this.panelOuter.TabIndex = ((int)(resources.GetObject("panelOuter.TabIndex")));
            this.panelOuter.Text = resources.GetString("panelOuter.Text");
            this.panelOuter.Visible = ((bool)(resources.GetObject("panelOuter.Visible")));
			// 
			// panelMainInner
			// 
            this.panelMainInner.AccessibleDescription = ((string)(resources.GetObject("panelMainInner.AccessibleDescription")));
            this.panelMainInner.AccessibleName = ((string)(resources.GetObject("panelMainInner.AccessibleName")));
            this.panelMainInner.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("panelMainInner.Anchor")));
            this.panelMainInner.AutoScroll = ((bool)(resources.GetObject("panelMainInner.AutoScroll")));
            this.panelMainInner.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("panelMainInner.AutoScrollMargin")));
            this.panelMainInner.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("panelMainInner.AutoScrollMinSize")));
            this.panelMainInner.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("panelMainInner.BackgroundImage")));
            this.panelMainInner.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                                          this.panelInner,
                                                                                          this.panelMain});
            this.panelMainInner.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("panelMainInner.Dock")));
            this.panelMainInner.Enabled = ((bool)(resources.GetObject("panelMainInner.Enabled")));
            this.panelMainInner.Font = ((System.Drawing.Font)(resources.GetObject("panelMainInner.Font")));
            this.panelMainInner.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("panelMainInner.ImeMode")));
            this.panelMainInner.Location = ((System.Drawing.Point)(resources.GetObject("panelMainInner.Location")));
            this.panelMainInner.Name = "panelMainInner";
            this.panelMainInner.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("panelMainInner.RightToLeft")));
            this.panelMainInner.Size = ((System.Drawing.Size)(resources.GetObject("panelMainInner.Size")));
            this.panelMainInner.TabIndex = ((int)(resources.GetObject("panelMainInner.TabIndex")));
            this.panelMainInner.Text = resources.GetString("panelMainInner.Text");
            this.panelMainInner.Visible = ((bool)(resources.GetObject("panelMainInner.Visible")));
			// 
			// panelInner
			// 
            this.panelInner.AccessibleDescription = ((string)(resources.GetObject("panelInner.AccessibleDescription")));
            this.panelInner.AccessibleName = ((string)(resources.GetObject("panelInner.AccessibleName")));
            this.panelInner.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("panelInner.Anchor")));
            this.panelInner.AutoScroll = ((bool)(resources.GetObject("panelInner.AutoScroll")));
            this.panelInner.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("panelInner.AutoScrollMargin")));
            this.panelInner.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("panelInner.AutoScrollMinSize")));
            this.panelInner.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("panelInner.BackgroundImage")));
            this.panelInner.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                                     this.tabControl1,
                                                                                     this.labelTitle});
            this.panelInner.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("panelInner.Dock")));
            this.panelInner.Enabled = ((bool)(resources.GetObject("panelInner.Enabled")));
            this.panelInner.Font = ((System.Drawing.Font)(resources.GetObject("panelInner.Font")));
            this.panelInner.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("panelInner.ImeMode")));
            this.panelInner.Location = ((System.Drawing.Point)(resources.GetObject("panelInner.Location")));
            this.panelInner.Name = "panelInner";
            this.panelInner.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("panelInner.RightToLeft")));
            this.panelInner.Size = ((System.Drawing.Size)(resources.GetObject("panelInner.Size")));
            this.panelInner.TabIndex = ((int)(resources.GetObject("panelInner.TabIndex")));
            this.panelInner.Text = resources.GetString("panelInner.Text");
            this.panelInner.Visible = ((bool)(resources.GetObject("panelInner.Visible")));
			// 
			// tabControl1
			// 
            this.tabControl1.AccessibleDescription = ((string)(resources.GetObject("tabControl1.AccessibleDescription")));
            this.tabControl1.AccessibleName = ((string)(resources.GetObject("tabControl1.AccessibleName")));
            this.tabControl1.Alignment = ((System.Windows.Forms.TabAlignment)(resources.GetObject("tabControl1.Alignment")));
            this.tabControl1.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("tabControl1.Anchor")));
            this.tabControl1.Appearance = ((System.Windows.Forms.TabAppearance)(resources.GetObject("tabControl1.Appearance")));
            this.tabControl1.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("tabControl1.BackgroundImage")));
            this.tabControl1.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                                      this.tabPage2,
                                                                                      this.tabPage5,
                                                                                      this.tabPage1,
                                                                                      this.tabPage6,
                                                                                      this.tabPage3,
                                                                                      this.tabPage7,
                                                                                      this.tabPage4});
            this.tabControl1.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("tabControl1.Dock")));
            this.tabControl1.Enabled = ((bool)(resources.GetObject("tabControl1.Enabled")));
            this.tabControl1.Font = ((System.Drawing.Font)(resources.GetObject("tabControl1.Font")));
            this.tabControl1.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("tabControl1.ImeMode")));
            this.tabControl1.ItemSize = ((System.Drawing.Size)(resources.GetObject("tabControl1.ItemSize")));
            this.tabControl1.Location = ((System.Drawing.Point)(resources.GetObject("tabControl1.Location")));
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.Padding = ((System.Drawing.Point)(resources.GetObject("tabControl1.Padding")));
            this.tabControl1.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("tabControl1.RightToLeft")));
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.ShowToolTips = ((bool)(resources.GetObject("tabControl1.ShowToolTips")));
            this.tabControl1.Size = ((System.Drawing.Size)(resources.GetObject("tabControl1.Size")));
            this.tabControl1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed;
            this.tabControl1.TabIndex = ((int)(resources.GetObject("tabControl1.TabIndex")));
            this.tabControl1.Text = resources.GetString("tabControl1.Text");
            this.tabControl1.Visible = ((bool)(resources.GetObject("tabControl1.Visible")));
			// 
			// tabPage2
			// 
            this.tabPage2.AccessibleDescription = ((string)(resources.GetObject("tabPage2.AccessibleDescription")));
            this.tabPage2.AccessibleName = ((string)(resources.GetObject("tabPage2.AccessibleName")));
            this.tabPage2.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("tabPage2.Anchor")));
            this.tabPage2.AutoScroll = ((bool)(resources.GetObject("tabPage2.AutoScroll")));
            this.tabPage2.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("tabPage2.AutoScrollMargin")));
            this.tabPage2.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("tabPage2.AutoScrollMinSize")));
            this.tabPage2.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("tabPage2.BackgroundImage")));
            this.tabPage2.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                                    this.labelMaxScrollRegions,
                                                                                    this.labelCaption,
                                                                                    this.textBoxCaption,
                                                                                    this.labelNullText,
                                                                                    this.textBoxNullText,
                                                                                    this.comboBoxTabNavigation,
                                                                                    this.labelTabNavigation,
                                                                                    this.labelInterBandSpacing,
                                                                                    this.upDownInterBandSpacing,
                                                                                    this.labelMaxRowScrollRegions,
                                                                                    this.labelMaxColScrollRegions,
                                                                                    this.upDownMaxRowScrollRegions,
                                                                                    this.upDownMaxColScrollRegions,
                                                                                    this.labelUpdateMode,
                                                                                    this.comboBoxUpdateMode});
            this.tabPage2.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("tabPage2.Dock")));
            this.tabPage2.Enabled = ((bool)(resources.GetObject("tabPage2.Enabled")));
            this.tabPage2.Font = ((System.Drawing.Font)(resources.GetObject("tabPage2.Font")));
            this.tabPage2.ImageIndex = ((int)(resources.GetObject("tabPage2.ImageIndex")));
            this.tabPage2.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("tabPage2.ImeMode")));
            this.tabPage2.Location = ((System.Drawing.Point)(resources.GetObject("tabPage2.Location")));
            this.tabPage2.Name = "tabPage2";
            this.tabPage2.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("tabPage2.RightToLeft")));
            this.tabPage2.Size = ((System.Drawing.Size)(resources.GetObject("tabPage2.Size")));
            this.tabPage2.TabIndex = ((int)(resources.GetObject("tabPage2.TabIndex")));
            this.tabPage2.Text = resources.GetString("tabPage2.Text");
            this.tabPage2.ToolTipText = resources.GetString("tabPage2.ToolTipText");
            this.tabPage2.Visible = ((bool)(resources.GetObject("tabPage2.Visible")));
			// 
			// labelMaxScrollRegions
			// 
            this.labelMaxScrollRegions.AccessibleDescription = ((string)(resources.GetObject("labelMaxScrollRegions.AccessibleDescription")));
            this.labelMaxScrollRegions.AccessibleName = ((string)(resources.GetObject("labelMaxScrollRegions.AccessibleName")));
            this.labelMaxScrollRegions.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelMaxScrollRegions.Anchor")));
            this.labelMaxScrollRegions.AutoSize = ((bool)(resources.GetObject("labelMaxScrollRegions.AutoSize")));
            this.labelMaxScrollRegions.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelMaxScrollRegions.Dock")));
            this.labelMaxScrollRegions.Enabled = ((bool)(resources.GetObject("labelMaxScrollRegions.Enabled")));
            this.labelMaxScrollRegions.Font = ((System.Drawing.Font)(resources.GetObject("labelMaxScrollRegions.Font")));
            this.labelMaxScrollRegions.Image = ((System.Drawing.Image)(resources.GetObject("labelMaxScrollRegions.Image")));
            this.labelMaxScrollRegions.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelMaxScrollRegions.ImageAlign")));
            this.labelMaxScrollRegions.ImageIndex = ((int)(resources.GetObject("labelMaxScrollRegions.ImageIndex")));
            this.labelMaxScrollRegions.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelMaxScrollRegions.ImeMode")));
            this.labelMaxScrollRegions.Location = ((System.Drawing.Point)(resources.GetObject("labelMaxScrollRegions.Location")));
            this.labelMaxScrollRegions.Name = "labelMaxScrollRegions";
            this.labelMaxScrollRegions.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelMaxScrollRegions.RightToLeft")));
            this.labelMaxScrollRegions.Size = ((System.Drawing.Size)(resources.GetObject("labelMaxScrollRegions.Size")));
            this.labelMaxScrollRegions.TabIndex = ((int)(resources.GetObject("labelMaxScrollRegions.TabIndex")));
            this.labelMaxScrollRegions.Text = resources.GetString("labelMaxScrollRegions.Text");
            this.labelMaxScrollRegions.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelMaxScrollRegions.TextAlign")));
            this.labelMaxScrollRegions.Visible = ((bool)(resources.GetObject("labelMaxScrollRegions.Visible")));
			// 
			// labelCaption
			// 
            this.labelCaption.AccessibleDescription = ((string)(resources.GetObject("labelCaption.AccessibleDescription")));
            this.labelCaption.AccessibleName = ((string)(resources.GetObject("labelCaption.AccessibleName")));
            this.labelCaption.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelCaption.Anchor")));
            this.labelCaption.AutoSize = ((bool)(resources.GetObject("labelCaption.AutoSize")));
            this.labelCaption.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelCaption.Dock")));
            this.labelCaption.Enabled = ((bool)(resources.GetObject("labelCaption.Enabled")));
            this.labelCaption.Font = ((System.Drawing.Font)(resources.GetObject("labelCaption.Font")));
            this.labelCaption.Image = ((System.Drawing.Image)(resources.GetObject("labelCaption.Image")));
            this.labelCaption.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelCaption.ImageAlign")));
            this.labelCaption.ImageIndex = ((int)(resources.GetObject("labelCaption.ImageIndex")));
            this.labelCaption.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelCaption.ImeMode")));
            this.labelCaption.Location = ((System.Drawing.Point)(resources.GetObject("labelCaption.Location")));
            this.labelCaption.Name = "labelCaption";
            this.labelCaption.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelCaption.RightToLeft")));
            this.labelCaption.Size = ((System.Drawing.Size)(resources.GetObject("labelCaption.Size")));
            this.labelCaption.TabIndex = ((int)(resources.GetObject("labelCaption.TabIndex")));
            this.labelCaption.Text = resources.GetString("labelCaption.Text");
            this.labelCaption.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelCaption.TextAlign")));
            this.labelCaption.Visible = ((bool)(resources.GetObject("labelCaption.Visible")));
			// 
			// textBoxCaption
			// 
            this.textBoxCaption.AccessibleDescription = ((string)(resources.GetObject("textBoxCaption.AccessibleDescription")));
            this.textBoxCaption.AccessibleName = ((string)(resources.GetObject("textBoxCaption.AccessibleName")));
            this.textBoxCaption.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("textBoxCaption.Anchor")));
            this.textBoxCaption.AutoSize = ((bool)(resources.GetObject("textBoxCaption.AutoSize")));
            this.textBoxCaption.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("textBoxCaption.BackgroundImage")));
            this.textBoxCaption.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("textBoxCaption.Dock")));
            this.textBoxCaption.Enabled = ((bool)(resources.GetObject("textBoxCaption.Enabled")));
            this.textBoxCaption.Font = ((System.Drawing.Font)(resources.GetObject("textBoxCaption.Font")));
            this.textBoxCaption.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("textBoxCaption.ImeMode")));
            this.textBoxCaption.Location = ((System.Drawing.Point)(resources.GetObject("textBoxCaption.Location")));
            this.textBoxCaption.MaxLength = ((int)(resources.GetObject("textBoxCaption.MaxLength")));
            this.textBoxCaption.Multiline = ((bool)(resources.GetObject("textBoxCaption.Multiline")));
            this.textBoxCaption.Name = "textBoxCaption";
            this.textBoxCaption.PasswordChar = ((char)(resources.GetObject("textBoxCaption.PasswordChar")));
            this.textBoxCaption.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("textBoxCaption.RightToLeft")));
            this.textBoxCaption.ScrollBars = ((System.Windows.Forms.ScrollBars)(resources.GetObject("textBoxCaption.ScrollBars")));
            this.textBoxCaption.Size = ((System.Drawing.Size)(resources.GetObject("textBoxCaption.Size")));
            this.textBoxCaption.TabIndex = ((int)(resources.GetObject("textBoxCaption.TabIndex")));
            this.textBoxCaption.Text = resources.GetString("textBoxCaption.Text");
            this.textBoxCaption.TextAlign = ((System.Windows.Forms.HorizontalAlignment)(resources.GetObject("textBoxCaption.TextAlign")));
            this.textBoxCaption.Visible = ((bool)(resources.GetObject("textBoxCaption.Visible")));
            this.textBoxCaption.WordWrap = ((bool)(resources.GetObject("textBoxCaption.WordWrap")));
			// 
			// labelNullText
			// 
            this.labelNullText.AccessibleDescription = ((string)(resources.GetObject("labelNullText.AccessibleDescription")));
            this.labelNullText.AccessibleName = ((string)(resources.GetObject("labelNullText.AccessibleName")));
            this.labelNullText.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelNullText.Anchor")));
            this.labelNullText.AutoSize = ((bool)(resources.GetObject("labelNullText.AutoSize")));
            this.labelNullText.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelNullText.Dock")));
            this.labelNullText.Enabled = ((bool)(resources.GetObject("labelNullText.Enabled")));
            this.labelNullText.Font = ((System.Drawing.Font)(resources.GetObject("labelNullText.Font")));
            this.labelNullText.Image = ((System.Drawing.Image)(resources.GetObject("labelNullText.Image")));
            this.labelNullText.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelNullText.ImageAlign")));
            this.labelNullText.ImageIndex = ((int)(resources.GetObject("labelNullText.ImageIndex")));
            this.labelNullText.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelNullText.ImeMode")));
            this.labelNullText.Location = ((System.Drawing.Point)(resources.GetObject("labelNullText.Location")));
            this.labelNullText.Name = "labelNullText";
            this.labelNullText.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelNullText.RightToLeft")));
            this.labelNullText.Size = ((System.Drawing.Size)(resources.GetObject("labelNullText.Size")));
            this.labelNullText.TabIndex = ((int)(resources.GetObject("labelNullText.TabIndex")));
            this.labelNullText.Text = resources.GetString("labelNullText.Text");
            this.labelNullText.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelNullText.TextAlign")));
            this.labelNullText.Visible = ((bool)(resources.GetObject("labelNullText.Visible")));
			// 
			// textBoxNullText
			// 
            this.textBoxNullText.AccessibleDescription = ((string)(resources.GetObject("textBoxNullText.AccessibleDescription")));
            this.textBoxNullText.AccessibleName = ((string)(resources.GetObject("textBoxNullText.AccessibleName")));
            this.textBoxNullText.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("textBoxNullText.Anchor")));
            this.textBoxNullText.AutoSize = ((bool)(resources.GetObject("textBoxNullText.AutoSize")));
            this.textBoxNullText.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("textBoxNullText.BackgroundImage")));
            this.textBoxNullText.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("textBoxNullText.Dock")));
            this.textBoxNullText.Enabled = ((bool)(resources.GetObject("textBoxNullText.Enabled")));
            this.textBoxNullText.Font = ((System.Drawing.Font)(resources.GetObject("textBoxNullText.Font")));
            this.textBoxNullText.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("textBoxNullText.ImeMode")));
            this.textBoxNullText.Location = ((System.Drawing.Point)(resources.GetObject("textBoxNullText.Location")));
            this.textBoxNullText.MaxLength = ((int)(resources.GetObject("textBoxNullText.MaxLength")));
            this.textBoxNullText.Multiline = ((bool)(resources.GetObject("textBoxNullText.Multiline")));
            this.textBoxNullText.Name = "textBoxNullText";
            this.textBoxNullText.PasswordChar = ((char)(resources.GetObject("textBoxNullText.PasswordChar")));
            this.textBoxNullText.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("textBoxNullText.RightToLeft")));
            this.textBoxNullText.ScrollBars = ((System.Windows.Forms.ScrollBars)(resources.GetObject("textBoxNullText.ScrollBars")));
            this.textBoxNullText.Size = ((System.Drawing.Size)(resources.GetObject("textBoxNullText.Size")));
            this.textBoxNullText.TabIndex = ((int)(resources.GetObject("textBoxNullText.TabIndex")));
            this.textBoxNullText.Text = resources.GetString("textBoxNullText.Text");
            this.textBoxNullText.TextAlign = ((System.Windows.Forms.HorizontalAlignment)(resources.GetObject("textBoxNullText.TextAlign")));
            this.textBoxNullText.Visible = ((bool)(resources.GetObject("textBoxNullText.Visible")));
            this.textBoxNullText.WordWrap = ((bool)(resources.GetObject("textBoxNullText.WordWrap")));
			// 
			// comboBoxTabNavigation
			// 
            this.comboBoxTabNavigation.AccessibleDescription = ((string)(resources.GetObject("comboBoxTabNavigation.AccessibleDescription")));
            this.comboBoxTabNavigation.AccessibleName = ((string)(resources.GetObject("comboBoxTabNavigation.AccessibleName")));
            this.comboBoxTabNavigation.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("comboBoxTabNavigation.Anchor")));
            this.comboBoxTabNavigation.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("comboBoxTabNavigation.BackgroundImage")));
            this.comboBoxTabNavigation.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("comboBoxTabNavigation.Dock")));
            this.comboBoxTabNavigation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxTabNavigation.Enabled = ((bool)(resources.GetObject("comboBoxTabNavigation.Enabled")));
            this.comboBoxTabNavigation.Font = ((System.Drawing.Font)(resources.GetObject("comboBoxTabNavigation.Font")));
            this.comboBoxTabNavigation.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("comboBoxTabNavigation.ImeMode")));
            this.comboBoxTabNavigation.IntegralHeight = ((bool)(resources.GetObject("comboBoxTabNavigation.IntegralHeight")));
            this.comboBoxTabNavigation.ItemHeight = ((int)(resources.GetObject("comboBoxTabNavigation.ItemHeight")));
            this.comboBoxTabNavigation.Location = ((System.Drawing.Point)(resources.GetObject("comboBoxTabNavigation.Location")));
            this.comboBoxTabNavigation.MaxDropDownItems = ((int)(resources.GetObject("comboBoxTabNavigation.MaxDropDownItems")));
            this.comboBoxTabNavigation.MaxLength = ((int)(resources.GetObject("comboBoxTabNavigation.MaxLength")));
            this.comboBoxTabNavigation.Name = "comboBoxTabNavigation";
            this.comboBoxTabNavigation.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("comboBoxTabNavigation.RightToLeft")));
            this.comboBoxTabNavigation.Size = ((System.Drawing.Size)(resources.GetObject("comboBoxTabNavigation.Size")));
            this.comboBoxTabNavigation.TabIndex = ((int)(resources.GetObject("comboBoxTabNavigation.TabIndex")));
            this.comboBoxTabNavigation.Text = resources.GetString("comboBoxTabNavigation.Text");
            this.comboBoxTabNavigation.Visible = ((bool)(resources.GetObject("comboBoxTabNavigation.Visible")));
			// 
			// labelTabNavigation
			// 
            this.labelTabNavigation.AccessibleDescription = ((string)(resources.GetObject("labelTabNavigation.AccessibleDescription")));
            this.labelTabNavigation.AccessibleName = ((string)(resources.GetObject("labelTabNavigation.AccessibleName")));
			this.InitializeComponentPart2();
			this.InitializeComponentPart3();
			this.InitializeComponentPart4();
			this.InitializeComponentPart5();
			this.InitializeComponentPart6();
		}
	}
}
