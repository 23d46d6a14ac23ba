/*
 * Applies localized resource values to the cell and group-by up-downs, the fourth tab page, the
 * title and header panels, and the form, then resumes layout and ends initialization.
 */
#region Using directives

using System;
using System.Text;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Design;
using System.Drawing;
using System.Drawing.Design;
using System.Data;
using System.Resources;
using System.Windows.Forms;
using System.Windows.Forms.Design;

using Infragistics.Shared;
using Infragistics.Win.UltraWinGrid;
using FrameStyle = Infragistics.Win.UIElementBorderStyle;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid.Design;
using Infragistics.Win.Layout;

using TextAlignment = System.Drawing.ContentAlignment;

#endregion // Using directives

namespace Infragistics.Win.UltraWinGrid.Design
{
    #region UltraGridInitializationWizard

    public partial class UltraGridInitializationWizard : System.Windows.Forms.Form
    {
        /// <summary>
        /// Each array {1,0,0,-2147483648} sets only the sign bit with scale 0, giving -1, so these
        /// up-downs span -1 to 10000 and start at -1.
        /// </summary>
        private void InitializeComponentPart6()
        {
	        System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(UltraGridInitializationWizard));
	        // 
	        // upDownCellSpacing
	        // 
	        this.upDownCellSpacing.Font = ((System.Drawing.Font)(resources.GetObject("upDownCellSpacing.Font")));
	        this.upDownCellSpacing.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("upDownCellSpacing.ImeMode")));
	        this.upDownCellSpacing.Location = ((System.Drawing.Point)(resources.GetObject("upDownCellSpacing.Location")));
	        this.upDownCellSpacing.Maximum = new System.Decimal(new int[] {
	        																  10000,
	        																  0,
	        																  0,
	        																  0});
	        this.upDownCellSpacing.Minimum = new System.Decimal(new int[] {
	        																  1,
	        																  0,
	        																  0,
	        																  -2147483648});
	        this.upDownCellSpacing.Name = "upDownCellSpacing";
	        this.upDownCellSpacing.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("upDownCellSpacing.RightToLeft")));
	        this.upDownCellSpacing.Size = ((System.Drawing.Size)(resources.GetObject("upDownCellSpacing.Size")));
	        this.upDownCellSpacing.TabIndex = ((int)(resources.GetObject("upDownCellSpacing.TabIndex")));
	        this.upDownCellSpacing.TextAlign = ((System.Windows.Forms.HorizontalAlignment)(resources.GetObject("upDownCellSpacing.TextAlign")));
	        this.upDownCellSpacing.ThousandsSeparator = ((bool)(resources.GetObject("upDownCellSpacing.ThousandsSeparator")));
	        this.upDownCellSpacing.UpDownAlign = ((System.Windows.Forms.LeftRightAlignment)(resources.GetObject("upDownCellSpacing.UpDownAlign")));
	        this.upDownCellSpacing.Value = new System.Decimal(new int[] {
	        																1,
	        																0,
	        																0,
	        																-2147483648});
	        this.upDownCellSpacing.Visible = ((bool)(resources.GetObject("upDownCellSpacing.Visible")));
	        // 
	        // upDownCellPadding
	        // 
	        this.upDownCellPadding.AccessibleDescription = ((string)(resources.GetObject("upDownCellPadding.AccessibleDescription")));
	        this.upDownCellPadding.AccessibleName = ((string)(resources.GetObject("upDownCellPadding.AccessibleName")));
	        this.upDownCellPadding.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("upDownCellPadding.Anchor")));
	        this.upDownCellPadding.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("upDownCellPadding.Dock")));
	        this.upDownCellPadding.Enabled = ((bool)(resources.GetObject("upDownCellPadding.Enabled")));
	        this.upDownCellPadding.Font = ((System.Drawing.Font)(resources.GetObject("upDownCellPadding.Font")));
	        this.upDownCellPadding.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("upDownCellPadding.ImeMode")));
	        this.upDownCellPadding.Location = ((System.Drawing.Point)(resources.GetObject("upDownCellPadding.Location")));
	        this.upDownCellPadding.Maximum = new System.Decimal(new int[] {
	        																  10000,
	        																  0,
	        																  0,
	        																  0});
	        this.upDownCellPadding.Minimum = new System.Decimal(new int[] {
	        																  1,
	        																  0,
	        																  0,
	        																  -2147483648});
	        this.upDownCellPadding.Name = "upDownCellPadding";
	        this.upDownCellPadding.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("upDownCellPadding.RightToLeft")));
	        this.upDownCellPadding.Size = ((System.Drawing.Size)(resources.GetObject("upDownCellPadding.Size")));
	        this.upDownCellPadding.TabIndex = ((int)(resources.GetObject("upDownCellPadding.TabIndex")));
	        this.upDownCellPadding.TextAlign = ((System.Windows.Forms.HorizontalAlignment)(resources.GetObject("upDownCellPadding.TextAlign")));
	        this.upDownCellPadding.ThousandsSeparator = ((bool)(resources.GetObject("upDownCellPadding.ThousandsSeparator")));
	        this.upDownCellPadding.UpDownAlign = ((System.Windows.Forms.LeftRightAlignment)(resources.GetObject("upDownCellPadding.UpDownAlign")));
	        this.upDownCellPadding.Value = new System.Decimal(new int[] {
	        																1,
	        																0,
	        																0,
	        																-2147483648});
	        this.upDownCellPadding.Visible = ((bool)(resources.GetObject("upDownCellPadding.Visible")));
	        // 
	        // tabPage4
	        // 
	        this.tabPage4.AccessibleDescription = ((string)(resources.GetObject("tabPage4.AccessibleDescription")));
	        this.tabPage4.AccessibleName = ((string)(resources.GetObject("tabPage4.AccessibleName")));
	        this.tabPage4.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("tabPage4.Anchor")));
	        this.tabPage4.AutoScroll = ((bool)(resources.GetObject("tabPage4.AutoScroll")));
	        this.tabPage4.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("tabPage4.AutoScrollMargin")));
	        this.tabPage4.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("tabPage4.AutoScrollMinSize")));
	        this.tabPage4.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("tabPage4.BackgroundImage")));
	        this.tabPage4.Controls.AddRange(new System.Windows.Forms.Control[] {
	        																	   this.labelGroupByRowPadding,
	        																	   this.upDownGroupByRowPadding,
	        																	   this.checkBoxGroupByColumnsHidden,
	        																	   this.comboBoxGroupByColumnsDescMask,
	        																	   this.labelGroupByColumnsDescriptionMask,
	        																	   this.comboBoxShowGroupByBandLabels,
	        																	   this.labelGroupByShowBandLabels,
	        																	   this.labelGroupByBoxPrompt,
	        																	   this.textBoxGroupByBoxPrompt});
	        this.tabPage4.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("tabPage4.Dock")));
	        this.tabPage4.Enabled = ((bool)(resources.GetObject("tabPage4.Enabled")));
	        this.tabPage4.Font = ((System.Drawing.Font)(resources.GetObject("tabPage4.Font")));
	        this.tabPage4.ImageIndex = ((int)(resources.GetObject("tabPage4.ImageIndex")));
	        this.tabPage4.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("tabPage4.ImeMode")));
	        this.tabPage4.Location = ((System.Drawing.Point)(resources.GetObject("tabPage4.Location")));
	        this.tabPage4.Name = "tabPage4";
	        this.tabPage4.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("tabPage4.RightToLeft")));
	        this.tabPage4.Size = ((System.Drawing.Size)(resources.GetObject("tabPage4.Size")));
	        this.tabPage4.TabIndex = ((int)(resources.GetObject("tabPage4.TabIndex")));
	        this.tabPage4.Text = resources.GetString("tabPage4.Text");
	        this.tabPage4.ToolTipText = resources.GetString("tabPage4.ToolTipText");
	        this.tabPage4.Visible = ((bool)(resources.GetObject("tabPage4.Visible")));
	        // 
	        // labelGroupByRowPadding
	        // 
	        this.labelGroupByRowPadding.AccessibleDescription = ((string)(resources.GetObject("labelGroupByRowPadding.AccessibleDescription")));
	        this.labelGroupByRowPadding.AccessibleName = ((string)(resources.GetObject("labelGroupByRowPadding.AccessibleName")));
	        this.labelGroupByRowPadding.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelGroupByRowPadding.Anchor")));
	        this.labelGroupByRowPadding.AutoSize = ((bool)(resources.GetObject("labelGroupByRowPadding.AutoSize")));
	        this.labelGroupByRowPadding.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelGroupByRowPadding.Dock")));
	        this.labelGroupByRowPadding.Enabled = ((bool)(resources.GetObject("labelGroupByRowPadding.Enabled")));
	        this.labelGroupByRowPadding.Font = ((System.Drawing.Font)(resources.GetObject("labelGroupByRowPadding.Font")));
	        this.labelGroupByRowPadding.Image = ((System.Drawing.Image)(resources.GetObject("labelGroupByRowPadding.Image")));
	        this.labelGroupByRowPadding.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelGroupByRowPadding.ImageAlign")));
	        this.labelGroupByRowPadding.ImageIndex = ((int)(resources.GetObject("labelGroupByRowPadding.ImageIndex")));
	        this.labelGroupByRowPadding.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelGroupByRowPadding.ImeMode")));
	        this.labelGroupByRowPadding.Location = ((System.Drawing.Point)(resources.GetObject("labelGroupByRowPadding.Location")));
	        this.labelGroupByRowPadding.Name = "labelGroupByRowPadding";
	        this.labelGroupByRowPadding.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelGroupByRowPadding.RightToLeft")));
	        this.labelGroupByRowPadding.Size = ((System.Drawing.Size)(resources.GetObject("labelGroupByRowPadding.Size")));
	        this.labelGroupByRowPadding.TabIndex = ((int)(resources.GetObject("labelGroupByRowPadding.TabIndex")));
	        this.labelGroupByRowPadding.Text = resources.GetString("labelGroupByRowPadding.Text");
	        this.labelGroupByRowPadding.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelGroupByRowPadding.TextAlign")));
	        this.labelGroupByRowPadding.Visible = ((bool)(resources.GetObject("labelGroupByRowPadding.Visible")));
	        // 
	        // upDownGroupByRowPadding
	        // 
	        this.upDownGroupByRowPadding.AccessibleDescription = ((string)(resources.GetObject("upDownGroupByRowPadding.AccessibleDescription")));
	        this.upDownGroupByRowPadding.AccessibleName = ((string)(resources.GetObject("upDownGroupByRowPadding.AccessibleName")));
	        this.upDownGroupByRowPadding.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("upDownGroupByRowPadding.Anchor")));
	        this.upDownGroupByRowPadding.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("upDownGroupByRowPadding.Dock")));
	        this.upDownGroupByRowPadding.Enabled = ((bool)(resources.GetObject("upDownGroupByRowPadding.Enabled")));
	        this.upDownGroupByRowPadding.Font = ((System.Drawing.Font)(resources.GetObject("upDownGroupByRowPadding.Font")));
	        this.upDownGroupByRowPadding.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("upDownGroupByRowPadding.ImeMode")));
	        this.upDownGroupByRowPadding.Location = ((System.Drawing.Point)(resources.GetObject("upDownGroupByRowPadding.Location")));
	        this.upDownGroupByRowPadding.Maximum = new System.Decimal(new int[] {
	        																		10000,
	        																		0,
	        																		0,
	        																		0});
	        this.upDownGroupByRowPadding.Minimum = new System.Decimal(new int[] {
	        																		1,
	        																		0,
	        																		0,
	        																		-2147483648});
	        this.upDownGroupByRowPadding.Name = "upDownGroupByRowPadding";
	        this.upDownGroupByRowPadding.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("upDownGroupByRowPadding.RightToLeft")));
	        this.upDownGroupByRowPadding.Size = ((System.Drawing.Size)(resources.GetObject("upDownGroupByRowPadding.Size")));
	        this.upDownGroupByRowPadding.TabIndex = ((int)(resources.GetObject("upDownGroupByRowPadding.TabIndex")));
	        this.upDownGroupByRowPadding.TextAlign = ((System.Windows.Forms.HorizontalAlignment)(resources.GetObject("upDownGroupByRowPadding.TextAlign")));
	        this.upDownGroupByRowPadding.ThousandsSeparator = ((bool)(resources.GetObject("upDownGroupByRowPadding.ThousandsSeparator")));
	        this.upDownGroupByRowPadding.UpDownAlign = ((System.Windows.Forms.LeftRightAlignment)(resources.GetObject("upDownGroupByRowPadding.UpDownAlign")));
	        this.upDownGroupByRowPadding.Value = new System.Decimal(new int[] {
	        																	  1,
	        																	  0,
	        																	  0,
	        																	  -2147483648});
	        this.upDownGroupByRowPadding.Visible = ((bool)(resources.GetObject("upDownGroupByRowPadding.Visible")));
	        // 
	        // checkBoxGroupByColumnsHidden
	        // 
	        this.checkBoxGroupByColumnsHidden.AccessibleDescription = ((string)(resources.GetObject("checkBoxGroupByColumnsHidden.AccessibleDescription")));
	        this.checkBoxGroupByColumnsHidden.AccessibleName = ((string)(resources.GetObject("checkBoxGroupByColumnsHidden.AccessibleName")));
	        this.checkBoxGroupByColumnsHidden.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("checkBoxGroupByColumnsHidden.Anchor")));
	        this.checkBoxGroupByColumnsHidden.Appearance = ((System.Windows.Forms.Appearance)(resources.GetObject("checkBoxGroupByColumnsHidden.Appearance")));
	        this.checkBoxGroupByColumnsHidden.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("checkBoxGroupByColumnsHidden.BackgroundImage")));
	        this.checkBoxGroupByColumnsHidden.CheckAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("checkBoxGroupByColumnsHidden.CheckAlign")));
	        this.checkBoxGroupByColumnsHidden.Checked = true;
	        this.checkBoxGroupByColumnsHidden.CheckState = System.Windows.Forms.CheckState.Indeterminate;
	        this.checkBoxGroupByColumnsHidden.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("checkBoxGroupByColumnsHidden.Dock")));
	        this.checkBoxGroupByColumnsHidden.Enabled = ((bool)(resources.GetObject("checkBoxGroupByColumnsHidden.Enabled")));
	        this.checkBoxGroupByColumnsHidden.FlatStyle = ((System.Windows.Forms.FlatStyle)(resources.GetObject("checkBoxGroupByColumnsHidden.FlatStyle")));
	        this.checkBoxGroupByColumnsHidden.Font = ((System.Drawing.Font)(resources.GetObject("checkBoxGroupByColumnsHidden.Font")));
	        this.checkBoxGroupByColumnsHidden.Image = ((System.Drawing.Image)(resources.GetObject("checkBoxGroupByColumnsHidden.Image")));
	        this.checkBoxGroupByColumnsHidden.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("checkBoxGroupByColumnsHidden.ImageAlign")));
	        this.checkBoxGroupByColumnsHidden.ImageIndex = ((int)(resources.GetObject("checkBoxGroupByColumnsHidden.ImageIndex")));
	        this.checkBoxGroupByColumnsHidden.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("checkBoxGroupByColumnsHidden.ImeMode")));
	        this.checkBoxGroupByColumnsHidden.Location = ((System.Drawing.Point)(resources.GetObject("checkBoxGroupByColumnsHidden.Location")));
	        this.checkBoxGroupByColumnsHidden.Name = "checkBoxGroupByColumnsHidden";
	        this.checkBoxGroupByColumnsHidden.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("checkBoxGroupByColumnsHidden.RightToLeft")));
	        this.checkBoxGroupByColumnsHidden.Size = ((System.Drawing.Size)(resources.GetObject("checkBoxGroupByColumnsHidden.Size")));
	        this.checkBoxGroupByColumnsHidden.TabIndex = ((int)(resources.GetObject("checkBoxGroupByColumnsHidden.TabIndex")));
	        this.checkBoxGroupByColumnsHidden.Text = resources.GetString("checkBoxGroupByColumnsHidden.Text");
	        this.checkBoxGroupByColumnsHidden.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("checkBoxGroupByColumnsHidden.TextAlign")));
	        this.checkBoxGroupByColumnsHidden.ThreeState = true;
	        this.checkBoxGroupByColumnsHidden.Visible = ((bool)(resources.GetObject("checkBoxGroupByColumnsHidden.Visible")));
	        // 
	        // comboBoxGroupByColumnsDescMask
	        // 
	        this.comboBoxGroupByColumnsDescMask.AccessibleDescription = ((string)(resources.GetObject("comboBoxGroupByColumnsDescMask.AccessibleDescription")));
	        this.comboBoxGroupByColumnsDescMask.AccessibleName = ((string)(resources.GetObject("comboBoxGroupByColumnsDescMask.AccessibleName")));
	        this.comboBoxGroupByColumnsDescMask.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("comboBoxGroupByColumnsDescMask.Anchor")));
	        this.comboBoxGroupByColumnsDescMask.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("comboBoxGroupByColumnsDescMask.BackgroundImage")));
	        this.comboBoxGroupByColumnsDescMask.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("comboBoxGroupByColumnsDescMask.Dock")));
	        this.comboBoxGroupByColumnsDescMask.Enabled = ((bool)(resources.GetObject("comboBoxGroupByColumnsDescMask.Enabled")));
	        this.comboBoxGroupByColumnsDescMask.Font = ((System.Drawing.Font)(resources.GetObject("comboBoxGroupByColumnsDescMask.Font")));
	        this.comboBoxGroupByColumnsDescMask.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("comboBoxGroupByColumnsDescMask.ImeMode")));
	        this.comboBoxGroupByColumnsDescMask.IntegralHeight = ((bool)(resources.GetObject("comboBoxGroupByColumnsDescMask.IntegralHeight")));
	        this.comboBoxGroupByColumnsDescMask.ItemHeight = ((int)(resources.GetObject("comboBoxGroupByColumnsDescMask.ItemHeight")));
	        this.comboBoxGroupByColumnsDescMask.Items.AddRange(new object[] {
	        																	resources.GetString("comboBoxGroupByColumnsDescMask.Items.Items"),
	        																	resources.GetString("comboBoxGroupByColumnsDescMask.Items.Items1"),
	        																	resources.GetString("comboBoxGroupByColumnsDescMask.Items.Items2"),
	        																	resources.GetString("comboBoxGroupByColumnsDescMask.Items.Items3"),
	        																	resources.GetString("comboBoxGroupByColumnsDescMask.Items.Items4")});
	        this.comboBoxGroupByColumnsDescMask.Location = ((System.Drawing.Point)(resources.GetObject("comboBoxGroupByColumnsDescMask.Location")));
	        this.comboBoxGroupByColumnsDescMask.MaxDropDownItems = ((int)(resources.GetObject("comboBoxGroupByColumnsDescMask.MaxDropDownItems")));
	        this.comboBoxGroupByColumnsDescMask.MaxLength = ((int)(resources.GetObject("comboBoxGroupByColumnsDescMask.MaxLength")));
	        this.comboBoxGroupByColumnsDescMask.Name = "comboBoxGroupByColumnsDescMask";
	        this.comboBoxGroupByColumnsDescMask.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("comboBoxGroupByColumnsDescMask.RightToLeft")));
	        this.comboBoxGroupByColumnsDescMask.Size = ((System.Drawing.Size)(resources.GetObject("comboBoxGroupByColumnsDescMask.Size")));
	        this.comboBoxGroupByColumnsDescMask.TabIndex = ((int)(resources.GetObject("comboBoxGroupByColumnsDescMask.TabIndex")));
	        this.comboBoxGroupByColumnsDescMask.Text = resources.GetString("comboBoxGroupByColumnsDescMask.Text");
	        this.comboBoxGroupByColumnsDescMask.Visible = ((bool)(resources.GetObject("comboBoxGroupByColumnsDescMask.Visible")));
	        // 
	        // labelGroupByColumnsDescriptionMask
	        // 
	        this.labelGroupByColumnsDescriptionMask.AccessibleDescription = ((string)(resources.GetObject("labelGroupByColumnsDescriptionMask.AccessibleDescription")));
	        this.labelGroupByColumnsDescriptionMask.AccessibleName = ((string)(resources.GetObject("labelGroupByColumnsDescriptionMask.AccessibleName")));
	        this.labelGroupByColumnsDescriptionMask.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelGroupByColumnsDescriptionMask.Anchor")));
	        this.labelGroupByColumnsDescriptionMask.AutoSize = ((bool)(resources.GetObject("labelGroupByColumnsDescriptionMask.AutoSize")));
	        this.labelGroupByColumnsDescriptionMask.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelGroupByColumnsDescriptionMask.Dock")));
	        this.labelGroupByColumnsDescriptionMask.Enabled = ((bool)(resources.GetObject("labelGroupByColumnsDescriptionMask.Enabled")));
	        this.labelGroupByColumnsDescriptionMask.Font = ((System.Drawing.Font)(resources.GetObject("labelGroupByColumnsDescriptionMask.Font")));
	        this.labelGroupByColumnsDescriptionMask.Image = ((System.Drawing.Image)(resources.GetObject("labelGroupByColumnsDescriptionMask.Image")));
	        this.labelGroupByColumnsDescriptionMask.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelGroupByColumnsDescriptionMask.ImageAlign")));
	        this.labelGroupByColumnsDescriptionMask.ImageIndex = ((int)(resources.GetObject("labelGroupByColumnsDescriptionMask.ImageIndex")));
	        this.labelGroupByColumnsDescriptionMask.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelGroupByColumnsDescriptionMask.ImeMode")));
	        this.labelGroupByColumnsDescriptionMask.Location = ((System.Drawing.Point)(resources.GetObject("labelGroupByColumnsDescriptionMask.Location")));
	        this.labelGroupByColumnsDescriptionMask.Name = "labelGroupByColumnsDescriptionMask";
	        this.labelGroupByColumnsDescriptionMask.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelGroupByColumnsDescriptionMask.RightToLeft")));
	        this.labelGroupByColumnsDescriptionMask.Size = ((System.Drawing.Size)(resources.GetObject("labelGroupByColumnsDescriptionMask.Size")));
	        this.labelGroupByColumnsDescriptionMask.TabIndex = ((int)(resources.GetObject("labelGroupByColumnsDescriptionMask.TabIndex")));
	        this.labelGroupByColumnsDescriptionMask.Text = resources.GetString("labelGroupByColumnsDescriptionMask.Text");
	        this.labelGroupByColumnsDescriptionMask.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelGroupByColumnsDescriptionMask.TextAlign")));
	        this.labelGroupByColumnsDescriptionMask.Visible = ((bool)(resources.GetObject("labelGroupByColumnsDescriptionMask.Visible")));
	        // 
	        // comboBoxShowGroupByBandLabels
	        // 
	        this.comboBoxShowGroupByBandLabels.AccessibleDescription = ((string)(resources.GetObject("comboBoxShowGroupByBandLabels.AccessibleDescription")));
	        this.comboBoxShowGroupByBandLabels.AccessibleName = ((string)(resources.GetObject("comboBoxShowGroupByBandLabels.AccessibleName")));
	        this.comboBoxShowGroupByBandLabels.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("comboBoxShowGroupByBandLabels.Anchor")));
	        this.comboBoxShowGroupByBandLabels.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("comboBoxShowGroupByBandLabels.BackgroundImage")));
	        this.comboBoxShowGroupByBandLabels.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("comboBoxShowGroupByBandLabels.Dock")));
	        this.comboBoxShowGroupByBandLabels.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
	        this.comboBoxShowGroupByBandLabels.Enabled = ((bool)(resources.GetObject("comboBoxShowGroupByBandLabels.Enabled")));
	        this.comboBoxShowGroupByBandLabels.Font = ((System.Drawing.Font)(resources.GetObject("comboBoxShowGroupByBandLabels.Font")));
	        this.comboBoxShowGroupByBandLabels.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("comboBoxShowGroupByBandLabels.ImeMode")));
	        this.comboBoxShowGroupByBandLabels.IntegralHeight = ((bool)(resources.GetObject("comboBoxShowGroupByBandLabels.IntegralHeight")));
	        this.comboBoxShowGroupByBandLabels.ItemHeight = ((int)(resources.GetObject("comboBoxShowGroupByBandLabels.ItemHeight")));
	        this.comboBoxShowGroupByBandLabels.Location = ((System.Drawing.Point)(resources.GetObject("comboBoxShowGroupByBandLabels.Location")));
	        this.comboBoxShowGroupByBandLabels.MaxDropDownItems = ((int)(resources.GetObject("comboBoxShowGroupByBandLabels.MaxDropDownItems")));
	        this.comboBoxShowGroupByBandLabels.MaxLength = ((int)(resources.GetObject("comboBoxShowGroupByBandLabels.MaxLength")));
	        this.comboBoxShowGroupByBandLabels.Name = "comboBoxShowGroupByBandLabels";
	        this.comboBoxShowGroupByBandLabels.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("comboBoxShowGroupByBandLabels.RightToLeft")));
	        this.comboBoxShowGroupByBandLabels.Size = ((System.Drawing.Size)(resources.GetObject("comboBoxShowGroupByBandLabels.Size")));
	        this.comboBoxShowGroupByBandLabels.TabIndex = ((int)(resources.GetObject("comboBoxShowGroupByBandLabels.TabIndex")));
	        this.comboBoxShowGroupByBandLabels.Text = resources.GetString("comboBoxShowGroupByBandLabels.Text");
	        this.comboBoxShowGroupByBandLabels.Visible = ((bool)(resources.GetObject("comboBoxShowGroupByBandLabels.Visible")));
	        // 
	        // labelGroupByShowBandLabels
	        // 
	        this.labelGroupByShowBandLabels.AccessibleDescription = ((string)(resources.GetObject("labelGroupByShowBandLabels.AccessibleDescription")));
	        this.labelGroupByShowBandLabels.AccessibleName = ((string)(resources.GetObject("labelGroupByShowBandLabels.AccessibleName")));
	        this.labelGroupByShowBandLabels.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelGroupByShowBandLabels.Anchor")));
	        this.labelGroupByShowBandLabels.AutoSize = ((bool)(resources.GetObject("labelGroupByShowBandLabels.AutoSize")));
	        this.labelGroupByShowBandLabels.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelGroupByShowBandLabels.Dock")));
	        this.labelGroupByShowBandLabels.Enabled = ((bool)(resources.GetObject("labelGroupByShowBandLabels.Enabled")));
	        this.labelGroupByShowBandLabels.Font = ((System.Drawing.Font)(resources.GetObject("labelGroupByShowBandLabels.Font")));
	        this.labelGroupByShowBandLabels.Image = ((System.Drawing.Image)(resources.GetObject("labelGroupByShowBandLabels.Image")));
	        this.labelGroupByShowBandLabels.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelGroupByShowBandLabels.ImageAlign")));
	        this.labelGroupByShowBandLabels.ImageIndex = ((int)(resources.GetObject("labelGroupByShowBandLabels.ImageIndex")));
	        this.labelGroupByShowBandLabels.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelGroupByShowBandLabels.ImeMode")));
	        this.labelGroupByShowBandLabels.Location = ((System.Drawing.Point)(resources.GetObject("labelGroupByShowBandLabels.Location")));
	        this.labelGroupByShowBandLabels.Name = "labelGroupByShowBandLabels";
	        this.labelGroupByShowBandLabels.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelGroupByShowBandLabels.RightToLeft")));
	        this.labelGroupByShowBandLabels.Size = ((System.Drawing.Size)(resources.GetObject("labelGroupByShowBandLabels.Size")));
	        this.labelGroupByShowBandLabels.TabIndex = ((int)(resources.GetObject("labelGroupByShowBandLabels.TabIndex")));
	        this.labelGroupByShowBandLabels.Text = resources.GetString("labelGroupByShowBandLabels.Text");
	        this.labelGroupByShowBandLabels.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelGroupByShowBandLabels.TextAlign")));
	        this.labelGroupByShowBandLabels.Visible = ((bool)(resources.GetObject("labelGroupByShowBandLabels.Visible")));
	        // 
	        // labelGroupByBoxPrompt
	        // 
	        this.labelGroupByBoxPrompt.AccessibleDescription = ((string)(resources.GetObject("labelGroupByBoxPrompt.AccessibleDescription")));
	        this.labelGroupByBoxPrompt.AccessibleName = ((string)(resources.GetObject("labelGroupByBoxPrompt.AccessibleName")));
	        this.labelGroupByBoxPrompt.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelGroupByBoxPrompt.Anchor")));
	        this.labelGroupByBoxPrompt.AutoSize = ((bool)(resources.GetObject("labelGroupByBoxPrompt.AutoSize")));
	        this.labelGroupByBoxPrompt.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelGroupByBoxPrompt.Dock")));
	        this.labelGroupByBoxPrompt.Enabled = ((bool)(resources.GetObject("labelGroupByBoxPrompt.Enabled")));
	        this.labelGroupByBoxPrompt.Font = ((System.Drawing.Font)(resources.GetObject("labelGroupByBoxPrompt.Font")));
	        this.labelGroupByBoxPrompt.Image = ((System.Drawing.Image)(resources.GetObject("labelGroupByBoxPrompt.Image")));
	        this.labelGroupByBoxPrompt.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelGroupByBoxPrompt.ImageAlign")));
	        this.labelGroupByBoxPrompt.ImageIndex = ((int)(resources.GetObject("labelGroupByBoxPrompt.ImageIndex")));
	        this.labelGroupByBoxPrompt.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelGroupByBoxPrompt.ImeMode")));
	        this.labelGroupByBoxPrompt.Location = ((System.Drawing.Point)(resources.GetObject("labelGroupByBoxPrompt.Location")));
	        this.labelGroupByBoxPrompt.Name = "labelGroupByBoxPrompt";
	        this.labelGroupByBoxPrompt.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelGroupByBoxPrompt.RightToLeft")));
	        this.labelGroupByBoxPrompt.Size = ((System.Drawing.Size)(resources.GetObject("labelGroupByBoxPrompt.Size")));
	        this.labelGroupByBoxPrompt.TabIndex = ((int)(resources.GetObject("labelGroupByBoxPrompt.TabIndex")));
	        this.labelGroupByBoxPrompt.Text = resources.GetString("labelGroupByBoxPrompt.Text");
	        this.labelGroupByBoxPrompt.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelGroupByBoxPrompt.TextAlign")));
	        this.labelGroupByBoxPrompt.Visible = ((bool)(resources.GetObject("labelGroupByBoxPrompt.Visible")));
	        // 
	        // textBoxGroupByBoxPrompt
	        // 
	        this.textBoxGroupByBoxPrompt.AccessibleDescription = ((string)(resources.GetObject("textBoxGroupByBoxPrompt.AccessibleDescription")));
	        this.textBoxGroupByBoxPrompt.AccessibleName = ((string)(resources.GetObject("textBoxGroupByBoxPrompt.AccessibleName")));
	        this.textBoxGroupByBoxPrompt.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("textBoxGroupByBoxPrompt.Anchor")));
	        this.textBoxGroupByBoxPrompt.AutoSize = ((bool)(resources.GetObject("textBoxGroupByBoxPrompt.AutoSize")));
	        this.textBoxGroupByBoxPrompt.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("textBoxGroupByBoxPrompt.BackgroundImage")));
	        this.textBoxGroupByBoxPrompt.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("textBoxGroupByBoxPrompt.Dock")));
	        this.textBoxGroupByBoxPrompt.Enabled = ((bool)(resources.GetObject("textBoxGroupByBoxPrompt.Enabled")));
	        this.textBoxGroupByBoxPrompt.Font = ((System.Drawing.Font)(resources.GetObject("textBoxGroupByBoxPrompt.Font")));
	        this.textBoxGroupByBoxPrompt.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("textBoxGroupByBoxPrompt.ImeMode")));
	        this.textBoxGroupByBoxPrompt.Location = ((System.Drawing.Point)(resources.GetObject("textBoxGroupByBoxPrompt.Location")));
	        this.textBoxGroupByBoxPrompt.MaxLength = ((int)(resources.GetObject("textBoxGroupByBoxPrompt.MaxLength")));
	        this.textBoxGroupByBoxPrompt.Multiline = ((bool)(resources.GetObject("textBoxGroupByBoxPrompt.Multiline")));
	        this.textBoxGroupByBoxPrompt.Name = "textBoxGroupByBoxPrompt";
	        this.textBoxGroupByBoxPrompt.PasswordChar = ((char)(resources.GetObject("textBoxGroupByBoxPrompt.PasswordChar")));
	        this.textBoxGroupByBoxPrompt.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("textBoxGroupByBoxPrompt.RightToLeft")));
	        this.textBoxGroupByBoxPrompt.ScrollBars = ((System.Windows.Forms.ScrollBars)(resources.GetObject("textBoxGroupByBoxPrompt.ScrollBars")));
	        this.textBoxGroupByBoxPrompt.Size = ((System.Drawing.Size)(resources.GetObject("textBoxGroupByBoxPrompt.Size")));
	        this.textBoxGroupByBoxPrompt.TabIndex = ((int)(resources.GetObject("textBoxGroupByBoxPrompt.TabIndex")));
	        this.textBoxGroupByBoxPrompt.Text = resources.GetString("textBoxGroupByBoxPrompt.Text");
	        this.textBoxGroupByBoxPrompt.TextAlign = ((System.Windows.Forms.HorizontalAlignment)(resources.GetObject("textBoxGroupByBoxPrompt.TextAlign")));
	        this.textBoxGroupByBoxPrompt.Visible = ((bool)(resources.GetObject("textBoxGroupByBoxPrompt.Visible")));
	        this.textBoxGroupByBoxPrompt.WordWrap = ((bool)(resources.GetObject("textBoxGroupByBoxPrompt.WordWrap")));
	        // 
	        // labelTitle
	        // 
	        this.labelTitle.AccessibleDescription = ((string)(resources.GetObject("labelTitle.AccessibleDescription")));
	        this.labelTitle.AccessibleName = ((string)(resources.GetObject("labelTitle.AccessibleName")));
	        this.labelTitle.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelTitle.Anchor")));
	        this.labelTitle.AutoSize = ((bool)(resources.GetObject("labelTitle.AutoSize")));
	        this.labelTitle.BackColor = System.Drawing.SystemColors.ControlDark;
	        this.labelTitle.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelTitle.Dock")));
	        this.labelTitle.Enabled = ((bool)(resources.GetObject("labelTitle.Enabled")));
	        this.labelTitle.Font = ((System.Drawing.Font)(resources.GetObject("labelTitle.Font")));
	        this.labelTitle.ForeColor = System.Drawing.SystemColors.ControlLightLight;
	        this.labelTitle.Image = ((System.Drawing.Image)(resources.GetObject("labelTitle.Image")));
	        this.labelTitle.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelTitle.ImageAlign")));
	        this.labelTitle.ImageIndex = ((int)(resources.GetObject("labelTitle.ImageIndex")));
	        this.labelTitle.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelTitle.ImeMode")));
	        this.labelTitle.Location = ((System.Drawing.Point)(resources.GetObject("labelTitle.Location")));
	        this.labelTitle.Name = "labelTitle";
	        this.labelTitle.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelTitle.RightToLeft")));
	        this.labelTitle.Size = ((System.Drawing.Size)(resources.GetObject("labelTitle.Size")));
	        this.labelTitle.TabIndex = ((int)(resources.GetObject("labelTitle.TabIndex")));
	        this.labelTitle.Text = resources.GetString("labelTitle.Text");
	        this.labelTitle.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelTitle.TextAlign")));
	        this.labelTitle.Visible = ((bool)(resources.GetObject("labelTitle.Visible")));
	        // 
	        // panelMain
	        // 
	        this.panelMain.AccessibleDescription = ((string)(resources.GetObject("panelMain.AccessibleDescription")));
	        this.panelMain.AccessibleName = ((string)(resources.GetObject("panelMain.AccessibleName")));
	        this.panelMain.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("panelMain.Anchor")));
	        this.panelMain.AutoScroll = ((bool)(resources.GetObject("panelMain.AutoScroll")));
	        this.panelMain.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("panelMain.AutoScrollMargin")));
	        this.panelMain.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("panelMain.AutoScrollMinSize")));
	        this.panelMain.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("panelMain.BackgroundImage")));
	        this.panelMain.Controls.AddRange(new System.Windows.Forms.Control[] {
	        																		this.pictureBoxControlName});
	        this.panelMain.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("panelMain.Dock")));
	        this.panelMain.Enabled = ((bool)(resources.GetObject("panelMain.Enabled")));
	        this.panelMain.Font = ((System.Drawing.Font)(resources.GetObject("panelMain.Font")));
	        this.panelMain.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("panelMain.ImeMode")));
	        this.panelMain.Location = ((System.Drawing.Point)(resources.GetObject("panelMain.Location")));
	        this.panelMain.Name = "panelMain";
	        this.panelMain.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("panelMain.RightToLeft")));
	        this.panelMain.Size = ((System.Drawing.Size)(resources.GetObject("panelMain.Size")));
	        this.panelMain.TabIndex = ((int)(resources.GetObject("panelMain.TabIndex")));
	        this.panelMain.Text = resources.GetString("panelMain.Text");
	        this.panelMain.Visible = ((bool)(resources.GetObject("panelMain.Visible")));
	        // 
	        // pictureBoxControlName
	        // 
	        this.pictureBoxControlName.AccessibleDescription = ((string)(resources.GetObject("pictureBoxControlName.AccessibleDescription")));
	        this.pictureBoxControlName.AccessibleName = ((string)(resources.GetObject("pictureBoxControlName.AccessibleName")));
	        this.pictureBoxControlName.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("pictureBoxControlName.Anchor")));
	        this.pictureBoxControlName.BackColor = System.Drawing.Color.Transparent;
	        this.pictureBoxControlName.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("pictureBoxControlName.BackgroundImage")));
	        this.pictureBoxControlName.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("pictureBoxControlName.Dock")));
	        this.pictureBoxControlName.Enabled = ((bool)(resources.GetObject("pictureBoxControlName.Enabled")));
	        this.pictureBoxControlName.Font = ((System.Drawing.Font)(resources.GetObject("pictureBoxControlName.Font")));
	        this.pictureBoxControlName.Image = ((System.Drawing.Image)(resources.GetObject("pictureBoxControlName.Image")));
	        this.pictureBoxControlName.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("pictureBoxControlName.ImeMode")));
	        this.pictureBoxControlName.Location = ((System.Drawing.Point)(resources.GetObject("pictureBoxControlName.Location")));
	        this.pictureBoxControlName.Name = "pictureBoxControlName";
	        this.pictureBoxControlName.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("pictureBoxControlName.RightToLeft")));
	        this.pictureBoxControlName.Size = ((System.Drawing.Size)(resources.GetObject("pictureBoxControlName.Size")));
	        this.pictureBoxControlName.SizeMode = ((System.Windows.Forms.PictureBoxSizeMode)(resources.GetObject("pictureBoxControlName.SizeMode")));
	        this.pictureBoxControlName.TabIndex = ((int)(resources.GetObject("pictureBoxControlName.TabIndex")));
	        this.pictureBoxControlName.TabStop = false;
	        this.pictureBoxControlName.Text = resources.GetString("pictureBoxControlName.Text");
	        this.pictureBoxControlName.Visible = ((bool)(resources.GetObject("pictureBoxControlName.Visible")));
	        // 
	        // UltraGridInitializationWizard
	        // 
	        this.AccessibleDescription = ((string)(resources.GetObject("$this.AccessibleDescription")));
	        this.AccessibleName = ((string)(resources.GetObject("$this.AccessibleName")));
	        this.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("$this.Anchor")));
	        this.AutoScaleBaseSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScaleBaseSize")));
	        this.AutoScroll = ((bool)(resources.GetObject("$this.AutoScroll")));
	        this.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMargin")));
	        this.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMinSize")));
	        this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
	        this.CancelButton = this.buttonCancel;
	        this.ClientSize = ((System.Drawing.Size)(resources.GetObject("$this.ClientSize")));
	        this.ControlBox = false;
	        this.Controls.AddRange(new System.Windows.Forms.Control[] {
	        															  this.panelOuter,
	        															  this.panelSpacer,
	        															  this.splitterLineDark,
	        															  this.splitterLineLight,
	        															  this.panelNavigation});
	        this.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("$this.Dock")));
	        this.Enabled = ((bool)(resources.GetObject("$this.Enabled")));
	        this.Font = ((System.Drawing.Font)(resources.GetObject("$this.Font")));
	        this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
	        this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
	        this.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("$this.ImeMode")));
	        this.Location = ((System.Drawing.Point)(resources.GetObject("$this.Location")));
	        this.MaximumSize = ((System.Drawing.Size)(resources.GetObject("$this.MaximumSize")));
	        this.MinimumSize = ((System.Drawing.Size)(resources.GetObject("$this.MinimumSize")));
	        this.Name = "UltraGridInitializationWizard";
	        this.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("$this.RightToLeft")));
	        this.ShowInTaskbar = false;
	        this.StartPosition = ((System.Windows.Forms.FormStartPosition)(resources.GetObject("$this.StartPosition")));
	        this.Text = resources.GetString("$this.Text");
	        this.Visible = ((bool)(resources.GetObject("$this.Visible")));
	        this.Load += new System.EventHandler(this.UltraGridInitializationWizard_Load);
	        this.panelNavigation.ResumeLayout(false);
	        this.panelOuter.ResumeLayout(false);
	        this.panelMainInner.ResumeLayout(false);
	        this.panelInner.ResumeLayout(false);
	        this.tabControl1.ResumeLayout(false);
	        this.tabPage2.ResumeLayout(false);
	        ((System.ComponentModel.ISupportInitialize)(this.upDownInterBandSpacing)).EndInit();
	        ((System.ComponentModel.ISupportInitialize)(this.upDownMaxRowScrollRegions)).EndInit();
	        ((System.ComponentModel.ISupportInitialize)(this.upDownMaxColScrollRegions)).EndInit();
	        this.tabPage5.ResumeLayout(false);
	        ((System.ComponentModel.ISupportInitialize)(this.upDownMaxSelectedRows)).EndInit();
	        ((System.ComponentModel.ISupportInitialize)(this.upDownDefaultRowHeight)).EndInit();
	        ((System.ComponentModel.ISupportInitialize)(this.upDownRowSpacingAfter)).EndInit();
	        ((System.ComponentModel.ISupportInitialize)(this.upDownRowSpacingBefore)).EndInit();
	        ((System.ComponentModel.ISupportInitialize)(this.upDownRowSizingAutoMaxLines)).EndInit();
	        this.tabPage1.ResumeLayout(false);
	        this.panelOptionArea.ResumeLayout(false);
	        this.panelOptionViewStyleBand.ResumeLayout(false);
	        this.panelOptionViewStyle.ResumeLayout(false);
	        this.tabPage6.ResumeLayout(false);
	        ((System.ComponentModel.ISupportInitialize)(this.upDownDefaultColWidth)).EndInit();
	        this.tabPage3.ResumeLayout(false);
	        this.tabPage7.ResumeLayout(false);
	        ((System.ComponentModel.ISupportInitialize)(this.upDownMaxSelectedCells)).EndInit();
	        ((System.ComponentModel.ISupportInitialize)(this.upDownCellSpacing)).EndInit();
	        ((System.ComponentModel.ISupportInitialize)(this.upDownCellPadding)).EndInit();
	        this.tabPage4.ResumeLayout(false);
	        ((System.ComponentModel.ISupportInitialize)(this.upDownGroupByRowPadding)).EndInit();
	        this.panelMain.ResumeLayout(false);
	        this.ResumeLayout(false);

        }
    }

    #endregion // UltraGridInitializationWizard
}
