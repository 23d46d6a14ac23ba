/*
 * Applies each wizard control's layout, text and accessibility settings from the form's resources,
 * and sets fixed ranges on the numeric up-downs.
 */
#region Using directives

using System;
using System.Resources;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Design;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;

#endregion // Using directives

namespace Infragistics.Win.UltraWinGrid.Design
{
	#region Class UltraGridInitializationWizard

	public partial class UltraGridInitializationWizard : System.Windows.Forms.Form
	{
		/// <summary>
		/// A decimal array ending in -2147483648 has its sign bit set, so {1,0,0,-2147483648} gives
		/// a Minimum or Value of -1.
		/// </summary>
		private void InitializeComponentPart2()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(UltraGridInitializationWizard));
			// 
			// labelTabNavigation
			// 
			this.labelTabNavigation.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelTabNavigation.Anchor")));
			this.labelTabNavigation.AutoSize = ((bool)(resources.GetObject("labelTabNavigation.AutoSize")));
			this.labelTabNavigation.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelTabNavigation.Dock")));
			this.labelTabNavigation.Enabled = ((bool)(resources.GetObject("labelTabNavigation.Enabled")));
			this.labelTabNavigation.Font = ((System.Drawing.Font)(resources.GetObject("labelTabNavigation.Font")));
			this.labelTabNavigation.Image = ((System.Drawing.Image)(resources.GetObject("labelTabNavigation.Image")));
			this.labelTabNavigation.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelTabNavigation.ImageAlign")));
			this.labelTabNavigation.ImageIndex = ((int)(resources.GetObject("labelTabNavigation.ImageIndex")));
			this.labelTabNavigation.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelTabNavigation.ImeMode")));
			this.labelTabNavigation.Location = ((System.Drawing.Point)(resources.GetObject("labelTabNavigation.Location")));
			this.labelTabNavigation.Name = "labelTabNavigation";
			this.labelTabNavigation.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelTabNavigation.RightToLeft")));
			this.labelTabNavigation.Size = ((System.Drawing.Size)(resources.GetObject("labelTabNavigation.Size")));
			this.labelTabNavigation.TabIndex = ((int)(resources.GetObject("labelTabNavigation.TabIndex")));
			this.labelTabNavigation.Text = resources.GetString("labelTabNavigation.Text");
			this.labelTabNavigation.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelTabNavigation.TextAlign")));
			this.labelTabNavigation.Visible = ((bool)(resources.GetObject("labelTabNavigation.Visible")));
			// 
			// labelInterBandSpacing
			// 
			this.labelInterBandSpacing.AccessibleDescription = ((string)(resources.GetObject("labelInterBandSpacing.AccessibleDescription")));
			this.labelInterBandSpacing.AccessibleName = ((string)(resources.GetObject("labelInterBandSpacing.AccessibleName")));
			this.labelInterBandSpacing.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelInterBandSpacing.Anchor")));
			this.labelInterBandSpacing.AutoSize = ((bool)(resources.GetObject("labelInterBandSpacing.AutoSize")));
			this.labelInterBandSpacing.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelInterBandSpacing.Dock")));
			this.labelInterBandSpacing.Enabled = ((bool)(resources.GetObject("labelInterBandSpacing.Enabled")));
			this.labelInterBandSpacing.Font = ((System.Drawing.Font)(resources.GetObject("labelInterBandSpacing.Font")));
			this.labelInterBandSpacing.Image = ((System.Drawing.Image)(resources.GetObject("labelInterBandSpacing.Image")));
			this.labelInterBandSpacing.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelInterBandSpacing.ImageAlign")));
			this.labelInterBandSpacing.ImageIndex = ((int)(resources.GetObject("labelInterBandSpacing.ImageIndex")));
			this.labelInterBandSpacing.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelInterBandSpacing.ImeMode")));
			this.labelInterBandSpacing.Location = ((System.Drawing.Point)(resources.GetObject("labelInterBandSpacing.Location")));
			this.labelInterBandSpacing.Name = "labelInterBandSpacing";
			this.labelInterBandSpacing.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelInterBandSpacing.RightToLeft")));
			this.labelInterBandSpacing.Size = ((System.Drawing.Size)(resources.GetObject("labelInterBandSpacing.Size")));
			this.labelInterBandSpacing.TabIndex = ((int)(resources.GetObject("labelInterBandSpacing.TabIndex")));
			this.labelInterBandSpacing.Text = resources.GetString("labelInterBandSpacing.Text");
			this.labelInterBandSpacing.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelInterBandSpacing.TextAlign")));
			this.labelInterBandSpacing.Visible = ((bool)(resources.GetObject("labelInterBandSpacing.Visible")));
			// 
			// upDownInterBandSpacing
			// 
			this.upDownInterBandSpacing.AccessibleDescription = ((string)(resources.GetObject("upDownInterBandSpacing.AccessibleDescription")));
			this.upDownInterBandSpacing.AccessibleName = ((string)(resources.GetObject("upDownInterBandSpacing.AccessibleName")));
			this.upDownInterBandSpacing.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("upDownInterBandSpacing.Anchor")));
			this.upDownInterBandSpacing.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("upDownInterBandSpacing.Dock")));
			this.upDownInterBandSpacing.Enabled = ((bool)(resources.GetObject("upDownInterBandSpacing.Enabled")));
			this.upDownInterBandSpacing.Font = ((System.Drawing.Font)(resources.GetObject("upDownInterBandSpacing.Font")));
			this.upDownInterBandSpacing.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("upDownInterBandSpacing.ImeMode")));
			this.upDownInterBandSpacing.Location = ((System.Drawing.Point)(resources.GetObject("upDownInterBandSpacing.Location")));
			this.upDownInterBandSpacing.Maximum = new decimal(new int[] {
																			10000,
																			0,
																			0,
																			0});
			this.upDownInterBandSpacing.Name = "upDownInterBandSpacing";
			this.upDownInterBandSpacing.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("upDownInterBandSpacing.RightToLeft")));
			this.upDownInterBandSpacing.Size = ((System.Drawing.Size)(resources.GetObject("upDownInterBandSpacing.Size")));
			this.upDownInterBandSpacing.TabIndex = ((int)(resources.GetObject("upDownInterBandSpacing.TabIndex")));
			this.upDownInterBandSpacing.TextAlign = ((System.Windows.Forms.HorizontalAlignment)(resources.GetObject("upDownInterBandSpacing.TextAlign")));
			this.upDownInterBandSpacing.ThousandsSeparator = ((bool)(resources.GetObject("upDownInterBandSpacing.ThousandsSeparator")));
			this.upDownInterBandSpacing.UpDownAlign = ((System.Windows.Forms.LeftRightAlignment)(resources.GetObject("upDownInterBandSpacing.UpDownAlign")));
			this.upDownInterBandSpacing.Visible = ((bool)(resources.GetObject("upDownInterBandSpacing.Visible")));
			// 
			// labelMaxRowScrollRegions
			// 
			this.labelMaxRowScrollRegions.AccessibleDescription = ((string)(resources.GetObject("labelMaxRowScrollRegions.AccessibleDescription")));
			this.labelMaxRowScrollRegions.AccessibleName = ((string)(resources.GetObject("labelMaxRowScrollRegions.AccessibleName")));
			this.labelMaxRowScrollRegions.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelMaxRowScrollRegions.Anchor")));
			this.labelMaxRowScrollRegions.AutoSize = ((bool)(resources.GetObject("labelMaxRowScrollRegions.AutoSize")));
			this.labelMaxRowScrollRegions.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelMaxRowScrollRegions.Dock")));
			this.labelMaxRowScrollRegions.Enabled = ((bool)(resources.GetObject("labelMaxRowScrollRegions.Enabled")));
			this.labelMaxRowScrollRegions.Font = ((System.Drawing.Font)(resources.GetObject("labelMaxRowScrollRegions.Font")));
			this.labelMaxRowScrollRegions.Image = ((System.Drawing.Image)(resources.GetObject("labelMaxRowScrollRegions.Image")));
			this.labelMaxRowScrollRegions.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelMaxRowScrollRegions.ImageAlign")));
			this.labelMaxRowScrollRegions.ImageIndex = ((int)(resources.GetObject("labelMaxRowScrollRegions.ImageIndex")));
			this.labelMaxRowScrollRegions.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelMaxRowScrollRegions.ImeMode")));
			this.labelMaxRowScrollRegions.Location = ((System.Drawing.Point)(resources.GetObject("labelMaxRowScrollRegions.Location")));
			this.labelMaxRowScrollRegions.Name = "labelMaxRowScrollRegions";
			this.labelMaxRowScrollRegions.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelMaxRowScrollRegions.RightToLeft")));
			this.labelMaxRowScrollRegions.Size = ((System.Drawing.Size)(resources.GetObject("labelMaxRowScrollRegions.Size")));
			this.labelMaxRowScrollRegions.TabIndex = ((int)(resources.GetObject("labelMaxRowScrollRegions.TabIndex")));
			this.labelMaxRowScrollRegions.Text = resources.GetString("labelMaxRowScrollRegions.Text");
			this.labelMaxRowScrollRegions.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelMaxRowScrollRegions.TextAlign")));
			this.labelMaxRowScrollRegions.Visible = ((bool)(resources.GetObject("labelMaxRowScrollRegions.Visible")));
			// 
			// labelMaxColScrollRegions
			// 
			this.labelMaxColScrollRegions.AccessibleDescription = ((string)(resources.GetObject("labelMaxColScrollRegions.AccessibleDescription")));
			this.labelMaxColScrollRegions.AccessibleName = ((string)(resources.GetObject("labelMaxColScrollRegions.AccessibleName")));
			this.labelMaxColScrollRegions.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelMaxColScrollRegions.Anchor")));
			this.labelMaxColScrollRegions.AutoSize = ((bool)(resources.GetObject("labelMaxColScrollRegions.AutoSize")));
			this.labelMaxColScrollRegions.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelMaxColScrollRegions.Dock")));
			this.labelMaxColScrollRegions.Enabled = ((bool)(resources.GetObject("labelMaxColScrollRegions.Enabled")));
			this.labelMaxColScrollRegions.Font = ((System.Drawing.Font)(resources.GetObject("labelMaxColScrollRegions.Font")));
			this.labelMaxColScrollRegions.Image = ((System.Drawing.Image)(resources.GetObject("labelMaxColScrollRegions.Image")));
			this.labelMaxColScrollRegions.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelMaxColScrollRegions.ImageAlign")));
			this.labelMaxColScrollRegions.ImageIndex = ((int)(resources.GetObject("labelMaxColScrollRegions.ImageIndex")));
			this.labelMaxColScrollRegions.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelMaxColScrollRegions.ImeMode")));
			this.labelMaxColScrollRegions.Location = ((System.Drawing.Point)(resources.GetObject("labelMaxColScrollRegions.Location")));
			this.labelMaxColScrollRegions.Name = "labelMaxColScrollRegions";
			this.labelMaxColScrollRegions.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelMaxColScrollRegions.RightToLeft")));
			this.labelMaxColScrollRegions.Size = ((System.Drawing.Size)(resources.GetObject("labelMaxColScrollRegions.Size")));
			this.labelMaxColScrollRegions.TabIndex = ((int)(resources.GetObject("labelMaxColScrollRegions.TabIndex")));
			this.labelMaxColScrollRegions.Text = resources.GetString("labelMaxColScrollRegions.Text");
			this.labelMaxColScrollRegions.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelMaxColScrollRegions.TextAlign")));
			this.labelMaxColScrollRegions.Visible = ((bool)(resources.GetObject("labelMaxColScrollRegions.Visible")));
			// 
			// upDownMaxRowScrollRegions
			// 
			this.upDownMaxRowScrollRegions.AccessibleDescription = ((string)(resources.GetObject("upDownMaxRowScrollRegions.AccessibleDescription")));
			this.upDownMaxRowScrollRegions.AccessibleName = ((string)(resources.GetObject("upDownMaxRowScrollRegions.AccessibleName")));
			this.upDownMaxRowScrollRegions.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("upDownMaxRowScrollRegions.Anchor")));
			this.upDownMaxRowScrollRegions.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("upDownMaxRowScrollRegions.Dock")));
			this.upDownMaxRowScrollRegions.Enabled = ((bool)(resources.GetObject("upDownMaxRowScrollRegions.Enabled")));
			this.upDownMaxRowScrollRegions.Font = ((System.Drawing.Font)(resources.GetObject("upDownMaxRowScrollRegions.Font")));
			this.upDownMaxRowScrollRegions.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("upDownMaxRowScrollRegions.ImeMode")));
			this.upDownMaxRowScrollRegions.Location = ((System.Drawing.Point)(resources.GetObject("upDownMaxRowScrollRegions.Location")));
			this.upDownMaxRowScrollRegions.Maximum = new decimal(new int[] {
																			   50,
																			   0,
																			   0,
																			   0});
			this.upDownMaxRowScrollRegions.Minimum = new decimal(new int[] {
																			   1,
																			   0,
																			   0,
																			   0});
			this.upDownMaxRowScrollRegions.Name = "upDownMaxRowScrollRegions";
			this.upDownMaxRowScrollRegions.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("upDownMaxRowScrollRegions.RightToLeft")));
			this.upDownMaxRowScrollRegions.Size = ((System.Drawing.Size)(resources.GetObject("upDownMaxRowScrollRegions.Size")));
			this.upDownMaxRowScrollRegions.TabIndex = ((int)(resources.GetObject("upDownMaxRowScrollRegions.TabIndex")));
			this.upDownMaxRowScrollRegions.TextAlign = ((System.Windows.Forms.HorizontalAlignment)(resources.GetObject("upDownMaxRowScrollRegions.TextAlign")));
			this.upDownMaxRowScrollRegions.ThousandsSeparator = ((bool)(resources.GetObject("upDownMaxRowScrollRegions.ThousandsSeparator")));
			this.upDownMaxRowScrollRegions.UpDownAlign = ((System.Windows.Forms.LeftRightAlignment)(resources.GetObject("upDownMaxRowScrollRegions.UpDownAlign")));
			this.upDownMaxRowScrollRegions.Value = new decimal(new int[] {
																			 1,
																			 0,
																			 0,
																			 0});
			this.upDownMaxRowScrollRegions.Visible = ((bool)(resources.GetObject("upDownMaxRowScrollRegions.Visible")));
			// 
			// upDownMaxColScrollRegions
			// 
			this.upDownMaxColScrollRegions.AccessibleDescription = ((string)(resources.GetObject("upDownMaxColScrollRegions.AccessibleDescription")));
			this.upDownMaxColScrollRegions.AccessibleName = ((string)(resources.GetObject("upDownMaxColScrollRegions.AccessibleName")));
			this.upDownMaxColScrollRegions.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("upDownMaxColScrollRegions.Anchor")));
			this.upDownMaxColScrollRegions.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("upDownMaxColScrollRegions.Dock")));
			this.upDownMaxColScrollRegions.Enabled = ((bool)(resources.GetObject("upDownMaxColScrollRegions.Enabled")));
			this.upDownMaxColScrollRegions.Font = ((System.Drawing.Font)(resources.GetObject("upDownMaxColScrollRegions.Font")));
			this.upDownMaxColScrollRegions.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("upDownMaxColScrollRegions.ImeMode")));
			this.upDownMaxColScrollRegions.Location = ((System.Drawing.Point)(resources.GetObject("upDownMaxColScrollRegions.Location")));
			this.upDownMaxColScrollRegions.Maximum = new decimal(new int[] {
																			   50,
																			   0,
																			   0,
																			   0});
			this.upDownMaxColScrollRegions.Minimum = new decimal(new int[] {
																			   1,
																			   0,
																			   0,
																			   0});
			this.upDownMaxColScrollRegions.Name = "upDownMaxColScrollRegions";
			this.upDownMaxColScrollRegions.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("upDownMaxColScrollRegions.RightToLeft")));
			this.upDownMaxColScrollRegions.Size = ((System.Drawing.Size)(resources.GetObject("upDownMaxColScrollRegions.Size")));
			this.upDownMaxColScrollRegions.TabIndex = ((int)(resources.GetObject("upDownMaxColScrollRegions.TabIndex")));
			this.upDownMaxColScrollRegions.TextAlign = ((System.Windows.Forms.HorizontalAlignment)(resources.GetObject("upDownMaxColScrollRegions.TextAlign")));
			this.upDownMaxColScrollRegions.ThousandsSeparator = ((bool)(resources.GetObject("upDownMaxColScrollRegions.ThousandsSeparator")));
			this.upDownMaxColScrollRegions.UpDownAlign = ((System.Windows.Forms.LeftRightAlignment)(resources.GetObject("upDownMaxColScrollRegions.UpDownAlign")));
			this.upDownMaxColScrollRegions.Value = new decimal(new int[] {
																			 1,
																			 0,
																			 0,
																			 0});
			this.upDownMaxColScrollRegions.Visible = ((bool)(resources.GetObject("upDownMaxColScrollRegions.Visible")));
			this.upDownMaxColScrollRegions.ValueChanged += new System.EventHandler(this.upDownMaxColScrollRegions_ValueChanged);
			// 
			// labelUpdateMode
			// 
			this.labelUpdateMode.AccessibleDescription = ((string)(resources.GetObject("labelUpdateMode.AccessibleDescription")));
			this.labelUpdateMode.AccessibleName = ((string)(resources.GetObject("labelUpdateMode.AccessibleName")));
			this.labelUpdateMode.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelUpdateMode.Anchor")));
			this.labelUpdateMode.AutoSize = ((bool)(resources.GetObject("labelUpdateMode.AutoSize")));
			this.labelUpdateMode.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelUpdateMode.Dock")));
			this.labelUpdateMode.Enabled = ((bool)(resources.GetObject("labelUpdateMode.Enabled")));
			this.labelUpdateMode.Font = ((System.Drawing.Font)(resources.GetObject("labelUpdateMode.Font")));
			this.labelUpdateMode.Image = ((System.Drawing.Image)(resources.GetObject("labelUpdateMode.Image")));
			this.labelUpdateMode.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelUpdateMode.ImageAlign")));
			this.labelUpdateMode.ImageIndex = ((int)(resources.GetObject("labelUpdateMode.ImageIndex")));
			this.labelUpdateMode.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelUpdateMode.ImeMode")));
			this.labelUpdateMode.Location = ((System.Drawing.Point)(resources.GetObject("labelUpdateMode.Location")));
			this.labelUpdateMode.Name = "labelUpdateMode";
			this.labelUpdateMode.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelUpdateMode.RightToLeft")));
			this.labelUpdateMode.Size = ((System.Drawing.Size)(resources.GetObject("labelUpdateMode.Size")));
			this.labelUpdateMode.TabIndex = ((int)(resources.GetObject("labelUpdateMode.TabIndex")));
			this.labelUpdateMode.Text = resources.GetString("labelUpdateMode.Text");
			this.labelUpdateMode.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelUpdateMode.TextAlign")));
			this.labelUpdateMode.Visible = ((bool)(resources.GetObject("labelUpdateMode.Visible")));
			// 
			// comboBoxUpdateMode
			// 
			this.comboBoxUpdateMode.AccessibleDescription = ((string)(resources.GetObject("comboBoxUpdateMode.AccessibleDescription")));
			this.comboBoxUpdateMode.AccessibleName = ((string)(resources.GetObject("comboBoxUpdateMode.AccessibleName")));
			this.comboBoxUpdateMode.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("comboBoxUpdateMode.Anchor")));
			this.comboBoxUpdateMode.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("comboBoxUpdateMode.BackgroundImage")));
			this.comboBoxUpdateMode.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("comboBoxUpdateMode.Dock")));
			this.comboBoxUpdateMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxUpdateMode.Enabled = ((bool)(resources.GetObject("comboBoxUpdateMode.Enabled")));
			this.comboBoxUpdateMode.Font = ((System.Drawing.Font)(resources.GetObject("comboBoxUpdateMode.Font")));
			this.comboBoxUpdateMode.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("comboBoxUpdateMode.ImeMode")));
			this.comboBoxUpdateMode.IntegralHeight = ((bool)(resources.GetObject("comboBoxUpdateMode.IntegralHeight")));
			this.comboBoxUpdateMode.ItemHeight = ((int)(resources.GetObject("comboBoxUpdateMode.ItemHeight")));
			this.comboBoxUpdateMode.Location = ((System.Drawing.Point)(resources.GetObject("comboBoxUpdateMode.Location")));
			this.comboBoxUpdateMode.MaxDropDownItems = ((int)(resources.GetObject("comboBoxUpdateMode.MaxDropDownItems")));
			this.comboBoxUpdateMode.MaxLength = ((int)(resources.GetObject("comboBoxUpdateMode.MaxLength")));
			this.comboBoxUpdateMode.Name = "comboBoxUpdateMode";
			this.comboBoxUpdateMode.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("comboBoxUpdateMode.RightToLeft")));
			this.comboBoxUpdateMode.Size = ((System.Drawing.Size)(resources.GetObject("comboBoxUpdateMode.Size")));
			this.comboBoxUpdateMode.TabIndex = ((int)(resources.GetObject("comboBoxUpdateMode.TabIndex")));
			this.comboBoxUpdateMode.Text = resources.GetString("comboBoxUpdateMode.Text");
			this.comboBoxUpdateMode.Visible = ((bool)(resources.GetObject("comboBoxUpdateMode.Visible")));
			// 
			// tabPage5
			// 
			this.tabPage5.AccessibleDescription = ((string)(resources.GetObject("tabPage5.AccessibleDescription")));
			this.tabPage5.AccessibleName = ((string)(resources.GetObject("tabPage5.AccessibleName")));
			this.tabPage5.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("tabPage5.Anchor")));
			this.tabPage5.AutoScroll = ((bool)(resources.GetObject("tabPage5.AutoScroll")));
			this.tabPage5.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("tabPage5.AutoScrollMargin")));
			this.tabPage5.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("tabPage5.AutoScrollMinSize")));
			this.tabPage5.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("tabPage5.BackgroundImage")));
			this.tabPage5.Controls.AddRange(new System.Windows.Forms.Control[] {
																				   this.labelRowSpacing,
																				   this.labelMaxSelectedRows,
																				   this.upDownMaxSelectedRows,
																				   this.labelDefaultRowHeight,
																				   this.upDownDefaultRowHeight,
																				   this.labelRowSpacingAfter,
																				   this.upDownRowSpacingAfter,
																				   this.labelRowSpacingBefore,
																				   this.labelRowSizingAutoMaxLines,
																				   this.upDownRowSpacingBefore,
																				   this.upDownRowSizingAutoMaxLines,
																				   this.comboBoxRowSizingArea,
																				   this.labelRowSizingArea,
																				   this.comboBoxRowSizing,
																				   this.labelRowSizing,
																				   this.checkBoxRowSelectors});
			this.tabPage5.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("tabPage5.Dock")));
			this.tabPage5.Enabled = ((bool)(resources.GetObject("tabPage5.Enabled")));
			this.tabPage5.Font = ((System.Drawing.Font)(resources.GetObject("tabPage5.Font")));
			this.tabPage5.ImageIndex = ((int)(resources.GetObject("tabPage5.ImageIndex")));
			this.tabPage5.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("tabPage5.ImeMode")));
			this.tabPage5.Location = ((System.Drawing.Point)(resources.GetObject("tabPage5.Location")));
			this.tabPage5.Name = "tabPage5";
			this.tabPage5.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("tabPage5.RightToLeft")));
			this.tabPage5.Size = ((System.Drawing.Size)(resources.GetObject("tabPage5.Size")));
			this.tabPage5.TabIndex = ((int)(resources.GetObject("tabPage5.TabIndex")));
			this.tabPage5.Text = resources.GetString("tabPage5.Text");
			this.tabPage5.ToolTipText = resources.GetString("tabPage5.ToolTipText");
			this.tabPage5.Visible = ((bool)(resources.GetObject("tabPage5.Visible")));
			// 
			// labelRowSpacing
			// 
			this.labelRowSpacing.AccessibleDescription = ((string)(resources.GetObject("labelRowSpacing.AccessibleDescription")));
			this.labelRowSpacing.AccessibleName = ((string)(resources.GetObject("labelRowSpacing.AccessibleName")));
			this.labelRowSpacing.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelRowSpacing.Anchor")));
			this.labelRowSpacing.AutoSize = ((bool)(resources.GetObject("labelRowSpacing.AutoSize")));
			this.labelRowSpacing.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelRowSpacing.Dock")));
			this.labelRowSpacing.Enabled = ((bool)(resources.GetObject("labelRowSpacing.Enabled")));
			this.labelRowSpacing.Font = ((System.Drawing.Font)(resources.GetObject("labelRowSpacing.Font")));
			this.labelRowSpacing.Image = ((System.Drawing.Image)(resources.GetObject("labelRowSpacing.Image")));
			this.labelRowSpacing.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelRowSpacing.ImageAlign")));
			this.labelRowSpacing.ImageIndex = ((int)(resources.GetObject("labelRowSpacing.ImageIndex")));
			this.labelRowSpacing.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelRowSpacing.ImeMode")));
			this.labelRowSpacing.Location = ((System.Drawing.Point)(resources.GetObject("labelRowSpacing.Location")));
			this.labelRowSpacing.Name = "labelRowSpacing";
			this.labelRowSpacing.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelRowSpacing.RightToLeft")));
			this.labelRowSpacing.Size = ((System.Drawing.Size)(resources.GetObject("labelRowSpacing.Size")));
			this.labelRowSpacing.TabIndex = ((int)(resources.GetObject("labelRowSpacing.TabIndex")));
			this.labelRowSpacing.Text = resources.GetString("labelRowSpacing.Text");
			this.labelRowSpacing.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelRowSpacing.TextAlign")));
			this.labelRowSpacing.Visible = ((bool)(resources.GetObject("labelRowSpacing.Visible")));
			// 
			// labelMaxSelectedRows
			// 
			this.labelMaxSelectedRows.AccessibleDescription = ((string)(resources.GetObject("labelMaxSelectedRows.AccessibleDescription")));
			this.labelMaxSelectedRows.AccessibleName = ((string)(resources.GetObject("labelMaxSelectedRows.AccessibleName")));
			this.labelMaxSelectedRows.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelMaxSelectedRows.Anchor")));
			this.labelMaxSelectedRows.AutoSize = ((bool)(resources.GetObject("labelMaxSelectedRows.AutoSize")));
			this.labelMaxSelectedRows.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelMaxSelectedRows.Dock")));
			this.labelMaxSelectedRows.Enabled = ((bool)(resources.GetObject("labelMaxSelectedRows.Enabled")));
			this.labelMaxSelectedRows.Font = ((System.Drawing.Font)(resources.GetObject("labelMaxSelectedRows.Font")));
			this.labelMaxSelectedRows.Image = ((System.Drawing.Image)(resources.GetObject("labelMaxSelectedRows.Image")));
			this.labelMaxSelectedRows.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelMaxSelectedRows.ImageAlign")));
			this.labelMaxSelectedRows.ImageIndex = ((int)(resources.GetObject("labelMaxSelectedRows.ImageIndex")));
			this.labelMaxSelectedRows.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelMaxSelectedRows.ImeMode")));
			this.labelMaxSelectedRows.Location = ((System.Drawing.Point)(resources.GetObject("labelMaxSelectedRows.Location")));
			this.labelMaxSelectedRows.Name = "labelMaxSelectedRows";
			this.labelMaxSelectedRows.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelMaxSelectedRows.RightToLeft")));
			this.labelMaxSelectedRows.Size = ((System.Drawing.Size)(resources.GetObject("labelMaxSelectedRows.Size")));
			this.labelMaxSelectedRows.TabIndex = ((int)(resources.GetObject("labelMaxSelectedRows.TabIndex")));
			this.labelMaxSelectedRows.Text = resources.GetString("labelMaxSelectedRows.Text");
			this.labelMaxSelectedRows.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelMaxSelectedRows.TextAlign")));
			this.labelMaxSelectedRows.Visible = ((bool)(resources.GetObject("labelMaxSelectedRows.Visible")));
			// 
			// upDownMaxSelectedRows
			// 
			this.upDownMaxSelectedRows.AccessibleDescription = ((string)(resources.GetObject("upDownMaxSelectedRows.AccessibleDescription")));
			this.upDownMaxSelectedRows.AccessibleName = ((string)(resources.GetObject("upDownMaxSelectedRows.AccessibleName")));
			this.upDownMaxSelectedRows.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("upDownMaxSelectedRows.Anchor")));
			this.upDownMaxSelectedRows.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("upDownMaxSelectedRows.Dock")));
			this.upDownMaxSelectedRows.Enabled = ((bool)(resources.GetObject("upDownMaxSelectedRows.Enabled")));
			this.upDownMaxSelectedRows.Font = ((System.Drawing.Font)(resources.GetObject("upDownMaxSelectedRows.Font")));
			this.upDownMaxSelectedRows.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("upDownMaxSelectedRows.ImeMode")));
			this.upDownMaxSelectedRows.Location = ((System.Drawing.Point)(resources.GetObject("upDownMaxSelectedRows.Location")));
			this.upDownMaxSelectedRows.Maximum = new decimal(new int[] {
																		   10000,
																		   0,
																		   0,
																		   0});
			this.upDownMaxSelectedRows.Minimum = new decimal(new int[] {
																		   1,
																		   0,
																		   0,
																		   -2147483648});
			this.upDownMaxSelectedRows.Name = "upDownMaxSelectedRows";
			this.upDownMaxSelectedRows.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("upDownMaxSelectedRows.RightToLeft")));
			this.upDownMaxSelectedRows.Size = ((System.Drawing.Size)(resources.GetObject("upDownMaxSelectedRows.Size")));
			this.upDownMaxSelectedRows.TabIndex = ((int)(resources.GetObject("upDownMaxSelectedRows.TabIndex")));
			this.upDownMaxSelectedRows.TextAlign = ((System.Windows.Forms.HorizontalAlignment)(resources.GetObject("upDownMaxSelectedRows.TextAlign")));
			this.upDownMaxSelectedRows.ThousandsSeparator = ((bool)(resources.GetObject("upDownMaxSelectedRows.ThousandsSeparator")));
			this.upDownMaxSelectedRows.UpDownAlign = ((System.Windows.Forms.LeftRightAlignment)(resources.GetObject("upDownMaxSelectedRows.UpDownAlign")));
			this.upDownMaxSelectedRows.Value = new decimal(new int[] {
																		 500,
																		 0,
																		 0,
																		 0});
			this.upDownMaxSelectedRows.Visible = ((bool)(resources.GetObject("upDownMaxSelectedRows.Visible")));
			// 
			// labelDefaultRowHeight
			// 
			this.labelDefaultRowHeight.AccessibleDescription = ((string)(resources.GetObject("labelDefaultRowHeight.AccessibleDescription")));
			this.labelDefaultRowHeight.AccessibleName = ((string)(resources.GetObject("labelDefaultRowHeight.AccessibleName")));
			this.labelDefaultRowHeight.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelDefaultRowHeight.Anchor")));
			this.labelDefaultRowHeight.AutoSize = ((bool)(resources.GetObject("labelDefaultRowHeight.AutoSize")));
			this.labelDefaultRowHeight.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelDefaultRowHeight.Dock")));
			this.labelDefaultRowHeight.Enabled = ((bool)(resources.GetObject("labelDefaultRowHeight.Enabled")));
			this.labelDefaultRowHeight.Font = ((System.Drawing.Font)(resources.GetObject("labelDefaultRowHeight.Font")));
			this.labelDefaultRowHeight.Image = ((System.Drawing.Image)(resources.GetObject("labelDefaultRowHeight.Image")));
			this.labelDefaultRowHeight.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelDefaultRowHeight.ImageAlign")));
			this.labelDefaultRowHeight.ImageIndex = ((int)(resources.GetObject("labelDefaultRowHeight.ImageIndex")));
			this.labelDefaultRowHeight.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelDefaultRowHeight.ImeMode")));
			this.labelDefaultRowHeight.Location = ((System.Drawing.Point)(resources.GetObject("labelDefaultRowHeight.Location")));
			this.labelDefaultRowHeight.Name = "labelDefaultRowHeight";
			this.labelDefaultRowHeight.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelDefaultRowHeight.RightToLeft")));
			this.labelDefaultRowHeight.Size = ((System.Drawing.Size)(resources.GetObject("labelDefaultRowHeight.Size")));
			this.labelDefaultRowHeight.TabIndex = ((int)(resources.GetObject("labelDefaultRowHeight.TabIndex")));
			this.labelDefaultRowHeight.Text = resources.GetString("labelDefaultRowHeight.Text");
			this.labelDefaultRowHeight.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelDefaultRowHeight.TextAlign")));
			this.labelDefaultRowHeight.Visible = ((bool)(resources.GetObject("labelDefaultRowHeight.Visible")));
			// 
			// upDownDefaultRowHeight
			// 
			this.upDownDefaultRowHeight.AccessibleDescription = ((string)(resources.GetObject("upDownDefaultRowHeight.AccessibleDescription")));
			this.upDownDefaultRowHeight.AccessibleName = ((string)(resources.GetObject("upDownDefaultRowHeight.AccessibleName")));
			this.upDownDefaultRowHeight.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("upDownDefaultRowHeight.Anchor")));
			this.upDownDefaultRowHeight.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("upDownDefaultRowHeight.Dock")));
			this.upDownDefaultRowHeight.Enabled = ((bool)(resources.GetObject("upDownDefaultRowHeight.Enabled")));
			this.upDownDefaultRowHeight.Font = ((System.Drawing.Font)(resources.GetObject("upDownDefaultRowHeight.Font")));
			this.upDownDefaultRowHeight.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("upDownDefaultRowHeight.ImeMode")));
			this.upDownDefaultRowHeight.Increment = new decimal(new int[] {
																			  10,
																			  0,
																			  0,
																			  0});
			this.upDownDefaultRowHeight.Location = ((System.Drawing.Point)(resources.GetObject("upDownDefaultRowHeight.Location")));
			this.upDownDefaultRowHeight.Maximum = new decimal(new int[] {
																			10000,
																			0,
																			0,
																			0});
			this.upDownDefaultRowHeight.Minimum = new decimal(new int[] {
																			1,
																			0,
																			0,
																			-2147483648});
			this.upDownDefaultRowHeight.Name = "upDownDefaultRowHeight";
			this.upDownDefaultRowHeight.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("upDownDefaultRowHeight.RightToLeft")));
			this.upDownDefaultRowHeight.Size = ((System.Drawing.Size)(resources.GetObject("upDownDefaultRowHeight.Size")));
			this.upDownDefaultRowHeight.TabIndex = ((int)(resources.GetObject("upDownDefaultRowHeight.TabIndex")));
			this.upDownDefaultRowHeight.TextAlign = ((System.Windows.Forms.HorizontalAlignment)(resources.GetObject("upDownDefaultRowHeight.TextAlign")));
			this.upDownDefaultRowHeight.ThousandsSeparator = ((bool)(resources.GetObject("upDownDefaultRowHeight.ThousandsSeparator")));
			this.upDownDefaultRowHeight.UpDownAlign = ((System.Windows.Forms.LeftRightAlignment)(resources.GetObject("upDownDefaultRowHeight.UpDownAlign")));
			this.upDownDefaultRowHeight.Value = new decimal(new int[] {
																		  1,
																		  0,
																		  0,
																		  -2147483648});
			this.upDownDefaultRowHeight.Visible = ((bool)(resources.GetObject("upDownDefaultRowHeight.Visible")));
			// 
			// labelRowSpacingAfter
			// 
			this.labelRowSpacingAfter.AccessibleDescription = ((string)(resources.GetObject("labelRowSpacingAfter.AccessibleDescription")));
			this.labelRowSpacingAfter.AccessibleName = ((string)(resources.GetObject("labelRowSpacingAfter.AccessibleName")));
			this.labelRowSpacingAfter.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelRowSpacingAfter.Anchor")));
			this.labelRowSpacingAfter.AutoSize = ((bool)(resources.GetObject("labelRowSpacingAfter.AutoSize")));
			this.labelRowSpacingAfter.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelRowSpacingAfter.Dock")));
			this.labelRowSpacingAfter.Enabled = ((bool)(resources.GetObject("labelRowSpacingAfter.Enabled")));
			this.labelRowSpacingAfter.Font = ((System.Drawing.Font)(resources.GetObject("labelRowSpacingAfter.Font")));
			this.labelRowSpacingAfter.Image = ((System.Drawing.Image)(resources.GetObject("labelRowSpacingAfter.Image")));
			this.labelRowSpacingAfter.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelRowSpacingAfter.ImageAlign")));
			this.labelRowSpacingAfter.ImageIndex = ((int)(resources.GetObject("labelRowSpacingAfter.ImageIndex")));
			this.labelRowSpacingAfter.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelRowSpacingAfter.ImeMode")));
			this.labelRowSpacingAfter.Location = ((System.Drawing.Point)(resources.GetObject("labelRowSpacingAfter.Location")));
			this.labelRowSpacingAfter.Name = "labelRowSpacingAfter";
			this.labelRowSpacingAfter.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelRowSpacingAfter.RightToLeft")));
			this.labelRowSpacingAfter.Size = ((System.Drawing.Size)(resources.GetObject("labelRowSpacingAfter.Size")));
			this.labelRowSpacingAfter.TabIndex = ((int)(resources.GetObject("labelRowSpacingAfter.TabIndex")));
			this.labelRowSpacingAfter.Text = resources.GetString("labelRowSpacingAfter.Text");
			this.labelRowSpacingAfter.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelRowSpacingAfter.TextAlign")));
			this.labelRowSpacingAfter.Visible = ((bool)(resources.GetObject("labelRowSpacingAfter.Visible")));
			// 
			// upDownRowSpacingAfter
			// 
			this.upDownRowSpacingAfter.AccessibleDescription = ((string)(resources.GetObject("upDownRowSpacingAfter.AccessibleDescription")));
			this.upDownRowSpacingAfter.AccessibleName = ((string)(resources.GetObject("upDownRowSpacingAfter.AccessibleName")));
			this.upDownRowSpacingAfter.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("upDownRowSpacingAfter.Anchor")));
			this.upDownRowSpacingAfter.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("upDownRowSpacingAfter.Dock")));
			this.upDownRowSpacingAfter.Enabled = ((bool)(resources.GetObject("upDownRowSpacingAfter.Enabled")));
			this.upDownRowSpacingAfter.Font = ((System.Drawing.Font)(resources.GetObject("upDownRowSpacingAfter.Font")));
			this.upDownRowSpacingAfter.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("upDownRowSpacingAfter.ImeMode")));
			this.upDownRowSpacingAfter.Increment = new decimal(new int[] {
																			 20,
																			 0,
																			 0,
																			 0});
			this.upDownRowSpacingAfter.Location = ((System.Drawing.Point)(resources.GetObject("upDownRowSpacingAfter.Location")));
			this.upDownRowSpacingAfter.Maximum = new decimal(new int[] {
																		   10000,
																		   0,
																		   0,
																		   0});
			this.upDownRowSpacingAfter.Minimum = new decimal(new int[] {
																		   1,
																		   0,
																		   0,
																		   -2147483648});
			this.upDownRowSpacingAfter.Name = "upDownRowSpacingAfter";
			this.upDownRowSpacingAfter.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("upDownRowSpacingAfter.RightToLeft")));
			this.upDownRowSpacingAfter.Size = ((System.Drawing.Size)(resources.GetObject("upDownRowSpacingAfter.Size")));
			this.upDownRowSpacingAfter.TabIndex = ((int)(resources.GetObject("upDownRowSpacingAfter.TabIndex")));
			this.upDownRowSpacingAfter.TextAlign = ((System.Windows.Forms.HorizontalAlignment)(resources.GetObject("upDownRowSpacingAfter.TextAlign")));
			this.upDownRowSpacingAfter.ThousandsSeparator = ((bool)(resources.GetObject("upDownRowSpacingAfter.ThousandsSeparator")));
			this.upDownRowSpacingAfter.UpDownAlign = ((System.Windows.Forms.LeftRightAlignment)(resources.GetObject("upDownRowSpacingAfter.UpDownAlign")));
			this.upDownRowSpacingAfter.Value = new decimal(new int[] {
																		 1,
																		 0,
																		 0,
																		 -2147483648});
			this.upDownRowSpacingAfter.Visible = ((bool)(resources.GetObject("upDownRowSpacingAfter.Visible")));
			// 
			// labelRowSpacingBefore
			// 
			this.labelRowSpacingBefore.AccessibleDescription = ((string)(resources.GetObject("labelRowSpacingBefore.AccessibleDescription")));
			this.labelRowSpacingBefore.AccessibleName = ((string)(resources.GetObject("labelRowSpacingBefore.AccessibleName")));
			this.labelRowSpacingBefore.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelRowSpacingBefore.Anchor")));
			this.labelRowSpacingBefore.AutoSize = ((bool)(resources.GetObject("labelRowSpacingBefore.AutoSize")));
			this.labelRowSpacingBefore.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelRowSpacingBefore.Dock")));
			this.labelRowSpacingBefore.Enabled = ((bool)(resources.GetObject("labelRowSpacingBefore.Enabled")));
			this.labelRowSpacingBefore.Font = ((System.Drawing.Font)(resources.GetObject("labelRowSpacingBefore.Font")));
			this.labelRowSpacingBefore.Image = ((System.Drawing.Image)(resources.GetObject("labelRowSpacingBefore.Image")));
			this.labelRowSpacingBefore.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelRowSpacingBefore.ImageAlign")));
			this.labelRowSpacingBefore.ImageIndex = ((int)(resources.GetObject("labelRowSpacingBefore.ImageIndex")));
			this.labelRowSpacingBefore.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelRowSpacingBefore.ImeMode")));
			this.labelRowSpacingBefore.Location = ((System.Drawing.Point)(resources.GetObject("labelRowSpacingBefore.Location")));
			this.labelRowSpacingBefore.Name = "labelRowSpacingBefore";
			this.labelRowSpacingBefore.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelRowSpacingBefore.RightToLeft")));
			this.labelRowSpacingBefore.Size = ((System.Drawing.Size)(resources.GetObject("labelRowSpacingBefore.Size")));
			this.labelRowSpacingBefore.TabIndex = ((int)(resources.GetObject("labelRowSpacingBefore.TabIndex")));
			this.labelRowSpacingBefore.Text = resources.GetString("labelRowSpacingBefore.Text");
			this.labelRowSpacingBefore.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelRowSpacingBefore.TextAlign")));
			this.labelRowSpacingBefore.Visible = ((bool)(resources.GetObject("labelRowSpacingBefore.Visible")));
			// 
			// labelRowSizingAutoMaxLines
			// 
			this.labelRowSizingAutoMaxLines.AccessibleDescription = ((string)(resources.GetObject("labelRowSizingAutoMaxLines.AccessibleDescription")));
			this.labelRowSizingAutoMaxLines.AccessibleName = ((string)(resources.GetObject("labelRowSizingAutoMaxLines.AccessibleName")));
			this.labelRowSizingAutoMaxLines.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelRowSizingAutoMaxLines.Anchor")));
			this.labelRowSizingAutoMaxLines.AutoSize = ((bool)(resources.GetObject("labelRowSizingAutoMaxLines.AutoSize")));
			this.labelRowSizingAutoMaxLines.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelRowSizingAutoMaxLines.Dock")));
			this.labelRowSizingAutoMaxLines.Enabled = ((bool)(resources.GetObject("labelRowSizingAutoMaxLines.Enabled")));
			this.labelRowSizingAutoMaxLines.Font = ((System.Drawing.Font)(resources.GetObject("labelRowSizingAutoMaxLines.Font")));
			this.labelRowSizingAutoMaxLines.Image = ((System.Drawing.Image)(resources.GetObject("labelRowSizingAutoMaxLines.Image")));
			this.labelRowSizingAutoMaxLines.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelRowSizingAutoMaxLines.ImageAlign")));
			this.labelRowSizingAutoMaxLines.ImageIndex = ((int)(resources.GetObject("labelRowSizingAutoMaxLines.ImageIndex")));
			this.labelRowSizingAutoMaxLines.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelRowSizingAutoMaxLines.ImeMode")));
			this.labelRowSizingAutoMaxLines.Location = ((System.Drawing.Point)(resources.GetObject("labelRowSizingAutoMaxLines.Location")));
			this.labelRowSizingAutoMaxLines.Name = "labelRowSizingAutoMaxLines";
			this.labelRowSizingAutoMaxLines.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelRowSizingAutoMaxLines.RightToLeft")));
			this.labelRowSizingAutoMaxLines.Size = ((System.Drawing.Size)(resources.GetObject("labelRowSizingAutoMaxLines.Size")));
			this.labelRowSizingAutoMaxLines.TabIndex = ((int)(resources.GetObject("labelRowSizingAutoMaxLines.TabIndex")));
			this.labelRowSizingAutoMaxLines.Text = resources.GetString("labelRowSizingAutoMaxLines.Text");
			this.labelRowSizingAutoMaxLines.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelRowSizingAutoMaxLines.TextAlign")));
			this.labelRowSizingAutoMaxLines.Visible = ((bool)(resources.GetObject("labelRowSizingAutoMaxLines.Visible")));
			// 
			// upDownRowSpacingBefore
			// 
			this.upDownRowSpacingBefore.AccessibleDescription = ((string)(resources.GetObject("upDownRowSpacingBefore.AccessibleDescription")));
			this.upDownRowSpacingBefore.AccessibleName = ((string)(resources.GetObject("upDownRowSpacingBefore.AccessibleName")));
			this.upDownRowSpacingBefore.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("upDownRowSpacingBefore.Anchor")));
			this.upDownRowSpacingBefore.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("upDownRowSpacingBefore.Dock")));
			this.upDownRowSpacingBefore.Enabled = ((bool)(resources.GetObject("upDownRowSpacingBefore.Enabled")));
			this.upDownRowSpacingBefore.Font = ((System.Drawing.Font)(resources.GetObject("upDownRowSpacingBefore.Font")));
			this.upDownRowSpacingBefore.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("upDownRowSpacingBefore.ImeMode")));
			this.upDownRowSpacingBefore.Location = ((System.Drawing.Point)(resources.GetObject("upDownRowSpacingBefore.Location")));
			this.upDownRowSpacingBefore.Maximum = new decimal(new int[] {
																			10000,
																			0,
																			0,
																			0});
			this.upDownRowSpacingBefore.Minimum = new decimal(new int[] {
																			1,
																			0,
																			0,
																			-2147483648});
			this.upDownRowSpacingBefore.Name = "upDownRowSpacingBefore";
			this.upDownRowSpacingBefore.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("upDownRowSpacingBefore.RightToLeft")));
			this.upDownRowSpacingBefore.Size = ((System.Drawing.Size)(resources.GetObject("upDownRowSpacingBefore.Size")));
			this.upDownRowSpacingBefore.TabIndex = ((int)(resources.GetObject("upDownRowSpacingBefore.TabIndex")));
			this.upDownRowSpacingBefore.TextAlign = ((System.Windows.Forms.HorizontalAlignment)(resources.GetObject("upDownRowSpacingBefore.TextAlign")));
			this.upDownRowSpacingBefore.ThousandsSeparator = ((bool)(resources.GetObject("upDownRowSpacingBefore.ThousandsSeparator")));
			this.upDownRowSpacingBefore.UpDownAlign = ((System.Windows.Forms.LeftRightAlignment)(resources.GetObject("upDownRowSpacingBefore.UpDownAlign")));
			this.upDownRowSpacingBefore.Value = new decimal(new int[] {
																		  1,
																		  0,
																		  0,
																		  -2147483648});
			this.upDownRowSpacingBefore.Visible = ((bool)(resources.GetObject("upDownRowSpacingBefore.Visible")));
			// 
			// upDownRowSizingAutoMaxLines
			// 
			this.upDownRowSizingAutoMaxLines.AccessibleDescription = ((string)(resources.GetObject("upDownRowSizingAutoMaxLines.AccessibleDescription")));
			this.upDownRowSizingAutoMaxLines.AccessibleName = ((string)(resources.GetObject("upDownRowSizingAutoMaxLines.AccessibleName")));
			this.upDownRowSizingAutoMaxLines.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("upDownRowSizingAutoMaxLines.Anchor")));
			this.upDownRowSizingAutoMaxLines.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("upDownRowSizingAutoMaxLines.Dock")));
			this.upDownRowSizingAutoMaxLines.Enabled = ((bool)(resources.GetObject("upDownRowSizingAutoMaxLines.Enabled")));
			this.upDownRowSizingAutoMaxLines.Font = ((System.Drawing.Font)(resources.GetObject("upDownRowSizingAutoMaxLines.Font")));
			this.upDownRowSizingAutoMaxLines.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("upDownRowSizingAutoMaxLines.ImeMode")));
			this.upDownRowSizingAutoMaxLines.Location = ((System.Drawing.Point)(resources.GetObject("upDownRowSizingAutoMaxLines.Location")));
			this.upDownRowSizingAutoMaxLines.Maximum = new decimal(new int[] {
																				 10000,
																				 0,
																				 0,
																				 0});
			this.upDownRowSizingAutoMaxLines.Minimum = new decimal(new int[] {
																				 1,
																				 0,
																				 0,
																				 -2147483648});
			this.upDownRowSizingAutoMaxLines.Name = "upDownRowSizingAutoMaxLines";
			this.upDownRowSizingAutoMaxLines.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("upDownRowSizingAutoMaxLines.RightToLeft")));
			this.upDownRowSizingAutoMaxLines.Size = ((System.Drawing.Size)(resources.GetObject("upDownRowSizingAutoMaxLines.Size")));
			this.upDownRowSizingAutoMaxLines.TabIndex = ((int)(resources.GetObject("upDownRowSizingAutoMaxLines.TabIndex")));
			this.upDownRowSizingAutoMaxLines.TextAlign = ((System.Windows.Forms.HorizontalAlignment)(resources.GetObject("upDownRowSizingAutoMaxLines.TextAlign")));
			this.upDownRowSizingAutoMaxLines.ThousandsSeparator = ((bool)(resources.GetObject("upDownRowSizingAutoMaxLines.ThousandsSeparator")));
			this.upDownRowSizingAutoMaxLines.UpDownAlign = ((System.Windows.Forms.LeftRightAlignment)(resources.GetObject("upDownRowSizingAutoMaxLines.UpDownAlign")));
			this.upDownRowSizingAutoMaxLines.Value = new decimal(new int[] {
																			   1,
																			   0,
																			   0,
																			   -2147483648});
			this.upDownRowSizingAutoMaxLines.Visible = ((bool)(resources.GetObject("upDownRowSizingAutoMaxLines.Visible")));
			// 
			// comboBoxRowSizingArea
			// 
			this.comboBoxRowSizingArea.AccessibleDescription = ((string)(resources.GetObject("comboBoxRowSizingArea.AccessibleDescription")));
			this.comboBoxRowSizingArea.AccessibleName = ((string)(resources.GetObject("comboBoxRowSizingArea.AccessibleName")));
			this.comboBoxRowSizingArea.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("comboBoxRowSizingArea.Anchor")));
			this.comboBoxRowSizingArea.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("comboBoxRowSizingArea.BackgroundImage")));
			this.comboBoxRowSizingArea.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("comboBoxRowSizingArea.Dock")));
			this.comboBoxRowSizingArea.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxRowSizingArea.Enabled = ((bool)(resources.GetObject("comboBoxRowSizingArea.Enabled")));
			this.comboBoxRowSizingArea.Font = ((System.Drawing.Font)(resources.GetObject("comboBoxRowSizingArea.Font")));
			this.comboBoxRowSizingArea.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("comboBoxRowSizingArea.ImeMode")));
			this.comboBoxRowSizingArea.IntegralHeight = ((bool)(resources.GetObject("comboBoxRowSizingArea.IntegralHeight")));
			this.comboBoxRowSizingArea.ItemHeight = ((int)(resources.GetObject("comboBoxRowSizingArea.ItemHeight")));
			this.comboBoxRowSizingArea.Location = ((System.Drawing.Point)(resources.GetObject("comboBoxRowSizingArea.Location")));
			this.comboBoxRowSizingArea.MaxDropDownItems = ((int)(resources.GetObject("comboBoxRowSizingArea.MaxDropDownItems")));
			this.comboBoxRowSizingArea.MaxLength = ((int)(resources.GetObject("comboBoxRowSizingArea.MaxLength")));
			this.comboBoxRowSizingArea.Name = "comboBoxRowSizingArea";
			this.comboBoxRowSizingArea.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("comboBoxRowSizingArea.RightToLeft")));
			this.comboBoxRowSizingArea.Size = ((System.Drawing.Size)(resources.GetObject("comboBoxRowSizingArea.Size")));
			this.comboBoxRowSizingArea.TabIndex = ((int)(resources.GetObject("comboBoxRowSizingArea.TabIndex")));
			this.comboBoxRowSizingArea.Text = resources.GetString("comboBoxRowSizingArea.Text");
			this.comboBoxRowSizingArea.Visible = ((bool)(resources.GetObject("comboBoxRowSizingArea.Visible")));
			// 
			// labelRowSizingArea
			// 
			this.labelRowSizingArea.AccessibleDescription = ((string)(resources.GetObject("labelRowSizingArea.AccessibleDescription")));
			this.labelRowSizingArea.AccessibleName = ((string)(resources.GetObject("labelRowSizingArea.AccessibleName")));
			this.labelRowSizingArea.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelRowSizingArea.Anchor")));
			this.labelRowSizingArea.AutoSize = ((bool)(resources.GetObject("labelRowSizingArea.AutoSize")));
			this.labelRowSizingArea.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelRowSizingArea.Dock")));
			this.labelRowSizingArea.Enabled = ((bool)(resources.GetObject("labelRowSizingArea.Enabled")));
			this.labelRowSizingArea.Font = ((System.Drawing.Font)(resources.GetObject("labelRowSizingArea.Font")));
		}	
	}

	#endregion
}
