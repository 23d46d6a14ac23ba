/*
 * Configures one group of the wizard's controls, mostly from localized resources.
 */
using System.Windows.Forms;
using System.Drawing;

using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinGrid.Design
{
	public partial class UltraGridInitializationWizard : System.Windows.Forms.Form
	{
        /// <summary>
        /// Looks up each value by "controlName.Property" in this form's resources.
        /// </summary>
        private void InitializeComponentPart5()
        {
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(UltraGridInitializationWizard));

			// 
			// comboBoxSelectTypeGroupByRow
			// 
			this.comboBoxSelectTypeGroupByRow.AccessibleName = ((string)(resources.GetObject("comboBoxSelectTypeGroupByRow.AccessibleName")));
			this.comboBoxSelectTypeGroupByRow.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("comboBoxSelectTypeGroupByRow.Anchor")));
			this.comboBoxSelectTypeGroupByRow.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("comboBoxSelectTypeGroupByRow.BackgroundImage")));
			this.comboBoxSelectTypeGroupByRow.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("comboBoxSelectTypeGroupByRow.Dock")));
			this.comboBoxSelectTypeGroupByRow.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxSelectTypeGroupByRow.Enabled = ((bool)(resources.GetObject("comboBoxSelectTypeGroupByRow.Enabled")));
			this.comboBoxSelectTypeGroupByRow.Font = ((System.Drawing.Font)(resources.GetObject("comboBoxSelectTypeGroupByRow.Font")));
			this.comboBoxSelectTypeGroupByRow.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("comboBoxSelectTypeGroupByRow.ImeMode")));
			this.comboBoxSelectTypeGroupByRow.IntegralHeight = ((bool)(resources.GetObject("comboBoxSelectTypeGroupByRow.IntegralHeight")));
			this.comboBoxSelectTypeGroupByRow.ItemHeight = ((int)(resources.GetObject("comboBoxSelectTypeGroupByRow.ItemHeight")));
			this.comboBoxSelectTypeGroupByRow.Location = ((System.Drawing.Point)(resources.GetObject("comboBoxSelectTypeGroupByRow.Location")));
			this.comboBoxSelectTypeGroupByRow.MaxDropDownItems = ((int)(resources.GetObject("comboBoxSelectTypeGroupByRow.MaxDropDownItems")));
			this.comboBoxSelectTypeGroupByRow.MaxLength = ((int)(resources.GetObject("comboBoxSelectTypeGroupByRow.MaxLength")));
			this.comboBoxSelectTypeGroupByRow.Name = "comboBoxSelectTypeGroupByRow";
			this.comboBoxSelectTypeGroupByRow.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("comboBoxSelectTypeGroupByRow.RightToLeft")));
			this.comboBoxSelectTypeGroupByRow.Size = ((System.Drawing.Size)(resources.GetObject("comboBoxSelectTypeGroupByRow.Size")));
			this.comboBoxSelectTypeGroupByRow.TabIndex = ((int)(resources.GetObject("comboBoxSelectTypeGroupByRow.TabIndex")));
			this.comboBoxSelectTypeGroupByRow.Text = resources.GetString("comboBoxSelectTypeGroupByRow.Text");
			this.comboBoxSelectTypeGroupByRow.Visible = ((bool)(resources.GetObject("comboBoxSelectTypeGroupByRow.Visible")));
			// 
			// labelSelectTypeGroupByRow
			// 
			this.labelSelectTypeGroupByRow.AccessibleDescription = ((string)(resources.GetObject("labelSelectTypeGroupByRow.AccessibleDescription")));
			this.labelSelectTypeGroupByRow.AccessibleName = ((string)(resources.GetObject("labelSelectTypeGroupByRow.AccessibleName")));
			this.labelSelectTypeGroupByRow.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelSelectTypeGroupByRow.Anchor")));
			this.labelSelectTypeGroupByRow.AutoSize = ((bool)(resources.GetObject("labelSelectTypeGroupByRow.AutoSize")));
			this.labelSelectTypeGroupByRow.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelSelectTypeGroupByRow.Dock")));
			this.labelSelectTypeGroupByRow.Enabled = ((bool)(resources.GetObject("labelSelectTypeGroupByRow.Enabled")));
			this.labelSelectTypeGroupByRow.Font = ((System.Drawing.Font)(resources.GetObject("labelSelectTypeGroupByRow.Font")));
			this.labelSelectTypeGroupByRow.Image = ((System.Drawing.Image)(resources.GetObject("labelSelectTypeGroupByRow.Image")));
			this.labelSelectTypeGroupByRow.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelSelectTypeGroupByRow.ImageAlign")));
			this.labelSelectTypeGroupByRow.ImageIndex = ((int)(resources.GetObject("labelSelectTypeGroupByRow.ImageIndex")));
			this.labelSelectTypeGroupByRow.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelSelectTypeGroupByRow.ImeMode")));
			this.labelSelectTypeGroupByRow.Location = ((System.Drawing.Point)(resources.GetObject("labelSelectTypeGroupByRow.Location")));
			this.labelSelectTypeGroupByRow.Name = "labelSelectTypeGroupByRow";
			this.labelSelectTypeGroupByRow.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelSelectTypeGroupByRow.RightToLeft")));
			this.labelSelectTypeGroupByRow.Size = ((System.Drawing.Size)(resources.GetObject("labelSelectTypeGroupByRow.Size")));
			this.labelSelectTypeGroupByRow.TabIndex = ((int)(resources.GetObject("labelSelectTypeGroupByRow.TabIndex")));
			this.labelSelectTypeGroupByRow.Text = resources.GetString("labelSelectTypeGroupByRow.Text");
			this.labelSelectTypeGroupByRow.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelSelectTypeGroupByRow.TextAlign")));
			this.labelSelectTypeGroupByRow.Visible = ((bool)(resources.GetObject("labelSelectTypeGroupByRow.Visible")));
			// 
			// comboBoxSelectTypeRow
			// 
			this.comboBoxSelectTypeRow.AccessibleDescription = ((string)(resources.GetObject("comboBoxSelectTypeRow.AccessibleDescription")));
			this.comboBoxSelectTypeRow.AccessibleName = ((string)(resources.GetObject("comboBoxSelectTypeRow.AccessibleName")));
			this.comboBoxSelectTypeRow.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("comboBoxSelectTypeRow.Anchor")));
			this.comboBoxSelectTypeRow.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("comboBoxSelectTypeRow.BackgroundImage")));
			this.comboBoxSelectTypeRow.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("comboBoxSelectTypeRow.Dock")));
			this.comboBoxSelectTypeRow.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxSelectTypeRow.Enabled = ((bool)(resources.GetObject("comboBoxSelectTypeRow.Enabled")));
			this.comboBoxSelectTypeRow.Font = ((System.Drawing.Font)(resources.GetObject("comboBoxSelectTypeRow.Font")));
			this.comboBoxSelectTypeRow.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("comboBoxSelectTypeRow.ImeMode")));
			this.comboBoxSelectTypeRow.IntegralHeight = ((bool)(resources.GetObject("comboBoxSelectTypeRow.IntegralHeight")));
			this.comboBoxSelectTypeRow.ItemHeight = ((int)(resources.GetObject("comboBoxSelectTypeRow.ItemHeight")));
			this.comboBoxSelectTypeRow.Location = ((System.Drawing.Point)(resources.GetObject("comboBoxSelectTypeRow.Location")));
			this.comboBoxSelectTypeRow.MaxDropDownItems = ((int)(resources.GetObject("comboBoxSelectTypeRow.MaxDropDownItems")));
			this.comboBoxSelectTypeRow.MaxLength = ((int)(resources.GetObject("comboBoxSelectTypeRow.MaxLength")));
			this.comboBoxSelectTypeRow.Name = "comboBoxSelectTypeRow";
			this.comboBoxSelectTypeRow.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("comboBoxSelectTypeRow.RightToLeft")));
			this.comboBoxSelectTypeRow.Size = ((System.Drawing.Size)(resources.GetObject("comboBoxSelectTypeRow.Size")));
			this.comboBoxSelectTypeRow.TabIndex = ((int)(resources.GetObject("comboBoxSelectTypeRow.TabIndex")));
			this.comboBoxSelectTypeRow.Text = resources.GetString("comboBoxSelectTypeRow.Text");
			this.comboBoxSelectTypeRow.Visible = ((bool)(resources.GetObject("comboBoxSelectTypeRow.Visible")));
			// 
			// labelSelectTypeRow
			// 
			this.labelSelectTypeRow.AccessibleDescription = ((string)(resources.GetObject("labelSelectTypeRow.AccessibleDescription")));
			this.labelSelectTypeRow.AccessibleName = ((string)(resources.GetObject("labelSelectTypeRow.AccessibleName")));
			this.labelSelectTypeRow.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelSelectTypeRow.Anchor")));
			this.labelSelectTypeRow.AutoSize = ((bool)(resources.GetObject("labelSelectTypeRow.AutoSize")));
			this.labelSelectTypeRow.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelSelectTypeRow.Dock")));
			this.labelSelectTypeRow.Enabled = ((bool)(resources.GetObject("labelSelectTypeRow.Enabled")));
			this.labelSelectTypeRow.Font = ((System.Drawing.Font)(resources.GetObject("labelSelectTypeRow.Font")));
			this.labelSelectTypeRow.Image = ((System.Drawing.Image)(resources.GetObject("labelSelectTypeRow.Image")));
			this.labelSelectTypeRow.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelSelectTypeRow.ImageAlign")));
			this.labelSelectTypeRow.ImageIndex = ((int)(resources.GetObject("labelSelectTypeRow.ImageIndex")));
			this.labelSelectTypeRow.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelSelectTypeRow.ImeMode")));
			this.labelSelectTypeRow.Location = ((System.Drawing.Point)(resources.GetObject("labelSelectTypeRow.Location")));
			this.labelSelectTypeRow.Name = "labelSelectTypeRow";
			this.labelSelectTypeRow.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelSelectTypeRow.RightToLeft")));
			this.labelSelectTypeRow.Size = ((System.Drawing.Size)(resources.GetObject("labelSelectTypeRow.Size")));
			this.labelSelectTypeRow.TabIndex = ((int)(resources.GetObject("labelSelectTypeRow.TabIndex")));
			this.labelSelectTypeRow.Text = resources.GetString("labelSelectTypeRow.Text");
			this.labelSelectTypeRow.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelSelectTypeRow.TextAlign")));
			this.labelSelectTypeRow.Visible = ((bool)(resources.GetObject("labelSelectTypeRow.Visible")));
			// 
			// comboBoxSelectTypeColumn
			// 
			this.comboBoxSelectTypeColumn.AccessibleDescription = ((string)(resources.GetObject("comboBoxSelectTypeColumn.AccessibleDescription")));
			this.comboBoxSelectTypeColumn.AccessibleName = ((string)(resources.GetObject("comboBoxSelectTypeColumn.AccessibleName")));
			this.comboBoxSelectTypeColumn.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("comboBoxSelectTypeColumn.Anchor")));
			this.comboBoxSelectTypeColumn.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("comboBoxSelectTypeColumn.BackgroundImage")));
			this.comboBoxSelectTypeColumn.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("comboBoxSelectTypeColumn.Dock")));
			this.comboBoxSelectTypeColumn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxSelectTypeColumn.Enabled = ((bool)(resources.GetObject("comboBoxSelectTypeColumn.Enabled")));
			this.comboBoxSelectTypeColumn.Font = ((System.Drawing.Font)(resources.GetObject("comboBoxSelectTypeColumn.Font")));
			this.comboBoxSelectTypeColumn.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("comboBoxSelectTypeColumn.ImeMode")));
			this.comboBoxSelectTypeColumn.IntegralHeight = ((bool)(resources.GetObject("comboBoxSelectTypeColumn.IntegralHeight")));
			this.comboBoxSelectTypeColumn.ItemHeight = ((int)(resources.GetObject("comboBoxSelectTypeColumn.ItemHeight")));
			this.comboBoxSelectTypeColumn.Location = ((System.Drawing.Point)(resources.GetObject("comboBoxSelectTypeColumn.Location")));
			this.comboBoxSelectTypeColumn.MaxDropDownItems = ((int)(resources.GetObject("comboBoxSelectTypeColumn.MaxDropDownItems")));
			this.comboBoxSelectTypeColumn.MaxLength = ((int)(resources.GetObject("comboBoxSelectTypeColumn.MaxLength")));
			this.comboBoxSelectTypeColumn.Name = "comboBoxSelectTypeColumn";
			this.comboBoxSelectTypeColumn.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("comboBoxSelectTypeColumn.RightToLeft")));
			this.comboBoxSelectTypeColumn.Size = ((System.Drawing.Size)(resources.GetObject("comboBoxSelectTypeColumn.Size")));
			this.comboBoxSelectTypeColumn.TabIndex = ((int)(resources.GetObject("comboBoxSelectTypeColumn.TabIndex")));
			this.comboBoxSelectTypeColumn.Text = resources.GetString("comboBoxSelectTypeColumn.Text");
			this.comboBoxSelectTypeColumn.Visible = ((bool)(resources.GetObject("comboBoxSelectTypeColumn.Visible")));
			// 
			// labelSelectTypeColumn
			// 
			this.labelSelectTypeColumn.AccessibleDescription = ((string)(resources.GetObject("labelSelectTypeColumn.AccessibleDescription")));
			this.labelSelectTypeColumn.AccessibleName = ((string)(resources.GetObject("labelSelectTypeColumn.AccessibleName")));
			this.labelSelectTypeColumn.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelSelectTypeColumn.Anchor")));
			this.labelSelectTypeColumn.AutoSize = ((bool)(resources.GetObject("labelSelectTypeColumn.AutoSize")));
			this.labelSelectTypeColumn.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelSelectTypeColumn.Dock")));
			this.labelSelectTypeColumn.Enabled = ((bool)(resources.GetObject("labelSelectTypeColumn.Enabled")));
			this.labelSelectTypeColumn.Font = ((System.Drawing.Font)(resources.GetObject("labelSelectTypeColumn.Font")));
			this.labelSelectTypeColumn.Image = ((System.Drawing.Image)(resources.GetObject("labelSelectTypeColumn.Image")));
			this.labelSelectTypeColumn.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelSelectTypeColumn.ImageAlign")));
			this.labelSelectTypeColumn.ImageIndex = ((int)(resources.GetObject("labelSelectTypeColumn.ImageIndex")));
			this.labelSelectTypeColumn.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelSelectTypeColumn.ImeMode")));
			this.labelSelectTypeColumn.Location = ((System.Drawing.Point)(resources.GetObject("labelSelectTypeColumn.Location")));
			this.labelSelectTypeColumn.Name = "labelSelectTypeColumn";
			this.labelSelectTypeColumn.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelSelectTypeColumn.RightToLeft")));
			this.labelSelectTypeColumn.Size = ((System.Drawing.Size)(resources.GetObject("labelSelectTypeColumn.Size")));
			this.labelSelectTypeColumn.TabIndex = ((int)(resources.GetObject("labelSelectTypeColumn.TabIndex")));
			this.labelSelectTypeColumn.Text = resources.GetString("labelSelectTypeColumn.Text");
			this.labelSelectTypeColumn.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelSelectTypeColumn.TextAlign")));
			this.labelSelectTypeColumn.Visible = ((bool)(resources.GetObject("labelSelectTypeColumn.Visible")));
			// 
			// comboBoxSelectTypeCell
			// 
			this.comboBoxSelectTypeCell.AccessibleDescription = ((string)(resources.GetObject("comboBoxSelectTypeCell.AccessibleDescription")));
			this.comboBoxSelectTypeCell.AccessibleName = ((string)(resources.GetObject("comboBoxSelectTypeCell.AccessibleName")));
			this.comboBoxSelectTypeCell.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("comboBoxSelectTypeCell.Anchor")));
			this.comboBoxSelectTypeCell.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("comboBoxSelectTypeCell.BackgroundImage")));
			this.comboBoxSelectTypeCell.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("comboBoxSelectTypeCell.Dock")));
			this.comboBoxSelectTypeCell.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxSelectTypeCell.Enabled = ((bool)(resources.GetObject("comboBoxSelectTypeCell.Enabled")));
			this.comboBoxSelectTypeCell.Font = ((System.Drawing.Font)(resources.GetObject("comboBoxSelectTypeCell.Font")));
			this.comboBoxSelectTypeCell.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("comboBoxSelectTypeCell.ImeMode")));
			this.comboBoxSelectTypeCell.IntegralHeight = ((bool)(resources.GetObject("comboBoxSelectTypeCell.IntegralHeight")));
			this.comboBoxSelectTypeCell.ItemHeight = ((int)(resources.GetObject("comboBoxSelectTypeCell.ItemHeight")));
			this.comboBoxSelectTypeCell.Location = ((System.Drawing.Point)(resources.GetObject("comboBoxSelectTypeCell.Location")));
			this.comboBoxSelectTypeCell.MaxDropDownItems = ((int)(resources.GetObject("comboBoxSelectTypeCell.MaxDropDownItems")));
			this.comboBoxSelectTypeCell.MaxLength = ((int)(resources.GetObject("comboBoxSelectTypeCell.MaxLength")));
			this.comboBoxSelectTypeCell.Name = "comboBoxSelectTypeCell";
			this.comboBoxSelectTypeCell.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("comboBoxSelectTypeCell.RightToLeft")));
			this.comboBoxSelectTypeCell.Size = ((System.Drawing.Size)(resources.GetObject("comboBoxSelectTypeCell.Size")));
			this.comboBoxSelectTypeCell.TabIndex = ((int)(resources.GetObject("comboBoxSelectTypeCell.TabIndex")));
			this.comboBoxSelectTypeCell.Text = resources.GetString("comboBoxSelectTypeCell.Text");
			this.comboBoxSelectTypeCell.Visible = ((bool)(resources.GetObject("comboBoxSelectTypeCell.Visible")));
			// 
			// labelSelectTypeCell
			// 
			this.labelSelectTypeCell.AccessibleDescription = ((string)(resources.GetObject("labelSelectTypeCell.AccessibleDescription")));
			this.labelSelectTypeCell.AccessibleName = ((string)(resources.GetObject("labelSelectTypeCell.AccessibleName")));
			this.labelSelectTypeCell.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelSelectTypeCell.Anchor")));
			this.labelSelectTypeCell.AutoSize = ((bool)(resources.GetObject("labelSelectTypeCell.AutoSize")));
			this.labelSelectTypeCell.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelSelectTypeCell.Dock")));
			this.labelSelectTypeCell.Enabled = ((bool)(resources.GetObject("labelSelectTypeCell.Enabled")));
			this.labelSelectTypeCell.Font = ((System.Drawing.Font)(resources.GetObject("labelSelectTypeCell.Font")));
			this.labelSelectTypeCell.Image = ((System.Drawing.Image)(resources.GetObject("labelSelectTypeCell.Image")));
			this.labelSelectTypeCell.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelSelectTypeCell.ImageAlign")));
			this.labelSelectTypeCell.ImageIndex = ((int)(resources.GetObject("labelSelectTypeCell.ImageIndex")));
			this.labelSelectTypeCell.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelSelectTypeCell.ImeMode")));
			this.labelSelectTypeCell.Location = ((System.Drawing.Point)(resources.GetObject("labelSelectTypeCell.Location")));
			this.labelSelectTypeCell.Name = "labelSelectTypeCell";
			this.labelSelectTypeCell.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelSelectTypeCell.RightToLeft")));
			this.labelSelectTypeCell.Size = ((System.Drawing.Size)(resources.GetObject("labelSelectTypeCell.Size")));
			this.labelSelectTypeCell.TabIndex = ((int)(resources.GetObject("labelSelectTypeCell.TabIndex")));
			this.labelSelectTypeCell.Text = resources.GetString("labelSelectTypeCell.Text");
			this.labelSelectTypeCell.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelSelectTypeCell.TextAlign")));
			this.labelSelectTypeCell.Visible = ((bool)(resources.GetObject("labelSelectTypeCell.Visible")));
			// 
			// checkBoxTipStyleRowConnector
			// 
			this.checkBoxTipStyleRowConnector.AccessibleDescription = ((string)(resources.GetObject("checkBoxTipStyleRowConnector.AccessibleDescription")));
			this.checkBoxTipStyleRowConnector.AccessibleName = ((string)(resources.GetObject("checkBoxTipStyleRowConnector.AccessibleName")));
			this.checkBoxTipStyleRowConnector.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("checkBoxTipStyleRowConnector.Anchor")));
			this.checkBoxTipStyleRowConnector.Appearance = ((System.Windows.Forms.Appearance)(resources.GetObject("checkBoxTipStyleRowConnector.Appearance")));
			this.checkBoxTipStyleRowConnector.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("checkBoxTipStyleRowConnector.BackgroundImage")));
			this.checkBoxTipStyleRowConnector.CheckAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("checkBoxTipStyleRowConnector.CheckAlign")));
			this.checkBoxTipStyleRowConnector.Checked = true;
			this.checkBoxTipStyleRowConnector.CheckState = System.Windows.Forms.CheckState.Checked;
			this.checkBoxTipStyleRowConnector.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("checkBoxTipStyleRowConnector.Dock")));
			this.checkBoxTipStyleRowConnector.Enabled = ((bool)(resources.GetObject("checkBoxTipStyleRowConnector.Enabled")));
			this.checkBoxTipStyleRowConnector.FlatStyle = ((System.Windows.Forms.FlatStyle)(resources.GetObject("checkBoxTipStyleRowConnector.FlatStyle")));
			this.checkBoxTipStyleRowConnector.Font = ((System.Drawing.Font)(resources.GetObject("checkBoxTipStyleRowConnector.Font")));
			this.checkBoxTipStyleRowConnector.Image = ((System.Drawing.Image)(resources.GetObject("checkBoxTipStyleRowConnector.Image")));
			this.checkBoxTipStyleRowConnector.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("checkBoxTipStyleRowConnector.ImageAlign")));
			this.checkBoxTipStyleRowConnector.ImageIndex = ((int)(resources.GetObject("checkBoxTipStyleRowConnector.ImageIndex")));
			this.checkBoxTipStyleRowConnector.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("checkBoxTipStyleRowConnector.ImeMode")));
			this.checkBoxTipStyleRowConnector.Location = ((System.Drawing.Point)(resources.GetObject("checkBoxTipStyleRowConnector.Location")));
			this.checkBoxTipStyleRowConnector.Name = "checkBoxTipStyleRowConnector";
			this.checkBoxTipStyleRowConnector.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("checkBoxTipStyleRowConnector.RightToLeft")));
			this.checkBoxTipStyleRowConnector.Size = ((System.Drawing.Size)(resources.GetObject("checkBoxTipStyleRowConnector.Size")));
			this.checkBoxTipStyleRowConnector.TabIndex = ((int)(resources.GetObject("checkBoxTipStyleRowConnector.TabIndex")));
			this.checkBoxTipStyleRowConnector.Text = resources.GetString("checkBoxTipStyleRowConnector.Text");
			this.checkBoxTipStyleRowConnector.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("checkBoxTipStyleRowConnector.TextAlign")));
			this.checkBoxTipStyleRowConnector.ThreeState = true;
			this.checkBoxTipStyleRowConnector.Visible = ((bool)(resources.GetObject("checkBoxTipStyleRowConnector.Visible")));
			// 
			// checkBoxTipStyleScroll
			// 
			this.checkBoxTipStyleScroll.AccessibleDescription = ((string)(resources.GetObject("checkBoxTipStyleScroll.AccessibleDescription")));
			this.checkBoxTipStyleScroll.AccessibleName = ((string)(resources.GetObject("checkBoxTipStyleScroll.AccessibleName")));
			this.checkBoxTipStyleScroll.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("checkBoxTipStyleScroll.Anchor")));
			this.checkBoxTipStyleScroll.Appearance = ((System.Windows.Forms.Appearance)(resources.GetObject("checkBoxTipStyleScroll.Appearance")));
			this.checkBoxTipStyleScroll.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("checkBoxTipStyleScroll.BackgroundImage")));
			this.checkBoxTipStyleScroll.CheckAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("checkBoxTipStyleScroll.CheckAlign")));
			this.checkBoxTipStyleScroll.Checked = true;
			this.checkBoxTipStyleScroll.CheckState = System.Windows.Forms.CheckState.Checked;
			this.checkBoxTipStyleScroll.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("checkBoxTipStyleScroll.Dock")));
			this.checkBoxTipStyleScroll.Enabled = ((bool)(resources.GetObject("checkBoxTipStyleScroll.Enabled")));
			this.checkBoxTipStyleScroll.FlatStyle = ((System.Windows.Forms.FlatStyle)(resources.GetObject("checkBoxTipStyleScroll.FlatStyle")));
			this.checkBoxTipStyleScroll.Font = ((System.Drawing.Font)(resources.GetObject("checkBoxTipStyleScroll.Font")));
			this.checkBoxTipStyleScroll.Image = ((System.Drawing.Image)(resources.GetObject("checkBoxTipStyleScroll.Image")));
			this.checkBoxTipStyleScroll.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("checkBoxTipStyleScroll.ImageAlign")));
			this.checkBoxTipStyleScroll.ImageIndex = ((int)(resources.GetObject("checkBoxTipStyleScroll.ImageIndex")));
			this.checkBoxTipStyleScroll.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("checkBoxTipStyleScroll.ImeMode")));
			this.checkBoxTipStyleScroll.Location = ((System.Drawing.Point)(resources.GetObject("checkBoxTipStyleScroll.Location")));
			this.checkBoxTipStyleScroll.Name = "checkBoxTipStyleScroll";
			this.checkBoxTipStyleScroll.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("checkBoxTipStyleScroll.RightToLeft")));
			this.checkBoxTipStyleScroll.Size = ((System.Drawing.Size)(resources.GetObject("checkBoxTipStyleScroll.Size")));
			this.checkBoxTipStyleScroll.TabIndex = ((int)(resources.GetObject("checkBoxTipStyleScroll.TabIndex")));
			this.checkBoxTipStyleScroll.Text = resources.GetString("checkBoxTipStyleScroll.Text");
			this.checkBoxTipStyleScroll.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("checkBoxTipStyleScroll.TextAlign")));
			this.checkBoxTipStyleScroll.ThreeState = true;
			this.checkBoxTipStyleScroll.Visible = ((bool)(resources.GetObject("checkBoxTipStyleScroll.Visible")));
			// 
			// checkBoxTipStyleCell
			// 
			this.checkBoxTipStyleCell.AccessibleDescription = ((string)(resources.GetObject("checkBoxTipStyleCell.AccessibleDescription")));
			this.checkBoxTipStyleCell.AccessibleName = ((string)(resources.GetObject("checkBoxTipStyleCell.AccessibleName")));
			this.checkBoxTipStyleCell.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("checkBoxTipStyleCell.Anchor")));
			this.checkBoxTipStyleCell.Appearance = ((System.Windows.Forms.Appearance)(resources.GetObject("checkBoxTipStyleCell.Appearance")));
			this.checkBoxTipStyleCell.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("checkBoxTipStyleCell.BackgroundImage")));
			this.checkBoxTipStyleCell.CheckAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("checkBoxTipStyleCell.CheckAlign")));
			this.checkBoxTipStyleCell.Checked = true;
			this.checkBoxTipStyleCell.CheckState = System.Windows.Forms.CheckState.Checked;
			this.checkBoxTipStyleCell.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("checkBoxTipStyleCell.Dock")));
			this.checkBoxTipStyleCell.Enabled = ((bool)(resources.GetObject("checkBoxTipStyleCell.Enabled")));
			this.checkBoxTipStyleCell.FlatStyle = ((System.Windows.Forms.FlatStyle)(resources.GetObject("checkBoxTipStyleCell.FlatStyle")));
			this.checkBoxTipStyleCell.Font = ((System.Drawing.Font)(resources.GetObject("checkBoxTipStyleCell.Font")));
			this.checkBoxTipStyleCell.Image = ((System.Drawing.Image)(resources.GetObject("checkBoxTipStyleCell.Image")));
			this.checkBoxTipStyleCell.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("checkBoxTipStyleCell.ImageAlign")));
			this.checkBoxTipStyleCell.ImageIndex = ((int)(resources.GetObject("checkBoxTipStyleCell.ImageIndex")));
			this.checkBoxTipStyleCell.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("checkBoxTipStyleCell.ImeMode")));
			this.checkBoxTipStyleCell.Location = ((System.Drawing.Point)(resources.GetObject("checkBoxTipStyleCell.Location")));
			this.checkBoxTipStyleCell.Name = "checkBoxTipStyleCell";
			this.checkBoxTipStyleCell.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("checkBoxTipStyleCell.RightToLeft")));
			this.checkBoxTipStyleCell.Size = ((System.Drawing.Size)(resources.GetObject("checkBoxTipStyleCell.Size")));
			this.checkBoxTipStyleCell.TabIndex = ((int)(resources.GetObject("checkBoxTipStyleCell.TabIndex")));
			this.checkBoxTipStyleCell.Text = resources.GetString("checkBoxTipStyleCell.Text");
			this.checkBoxTipStyleCell.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("checkBoxTipStyleCell.TextAlign")));
			this.checkBoxTipStyleCell.ThreeState = true;
			this.checkBoxTipStyleCell.Visible = ((bool)(resources.GetObject("checkBoxTipStyleCell.Visible")));
			// 
			// checkBoxAllowUpdate
			// 
			this.checkBoxAllowUpdate.AccessibleDescription = ((string)(resources.GetObject("checkBoxAllowUpdate.AccessibleDescription")));
			this.checkBoxAllowUpdate.AccessibleName = ((string)(resources.GetObject("checkBoxAllowUpdate.AccessibleName")));
			this.checkBoxAllowUpdate.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("checkBoxAllowUpdate.Anchor")));
			this.checkBoxAllowUpdate.Appearance = ((System.Windows.Forms.Appearance)(resources.GetObject("checkBoxAllowUpdate.Appearance")));
			this.checkBoxAllowUpdate.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("checkBoxAllowUpdate.BackgroundImage")));
			this.checkBoxAllowUpdate.CheckAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("checkBoxAllowUpdate.CheckAlign")));
			this.checkBoxAllowUpdate.Checked = true;
			this.checkBoxAllowUpdate.CheckState = System.Windows.Forms.CheckState.Checked;
			this.checkBoxAllowUpdate.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("checkBoxAllowUpdate.Dock")));
			this.checkBoxAllowUpdate.Enabled = ((bool)(resources.GetObject("checkBoxAllowUpdate.Enabled")));
			this.checkBoxAllowUpdate.FlatStyle = ((System.Windows.Forms.FlatStyle)(resources.GetObject("checkBoxAllowUpdate.FlatStyle")));
			this.checkBoxAllowUpdate.Font = ((System.Drawing.Font)(resources.GetObject("checkBoxAllowUpdate.Font")));
			this.checkBoxAllowUpdate.Image = ((System.Drawing.Image)(resources.GetObject("checkBoxAllowUpdate.Image")));
			this.checkBoxAllowUpdate.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("checkBoxAllowUpdate.ImageAlign")));
			this.checkBoxAllowUpdate.ImageIndex = ((int)(resources.GetObject("checkBoxAllowUpdate.ImageIndex")));
			this.checkBoxAllowUpdate.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("checkBoxAllowUpdate.ImeMode")));
			this.checkBoxAllowUpdate.Location = ((System.Drawing.Point)(resources.GetObject("checkBoxAllowUpdate.Location")));
			this.checkBoxAllowUpdate.Name = "checkBoxAllowUpdate";
			this.checkBoxAllowUpdate.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("checkBoxAllowUpdate.RightToLeft")));
			this.checkBoxAllowUpdate.Size = ((System.Drawing.Size)(resources.GetObject("checkBoxAllowUpdate.Size")));
			this.checkBoxAllowUpdate.TabIndex = ((int)(resources.GetObject("checkBoxAllowUpdate.TabIndex")));
			this.checkBoxAllowUpdate.Text = resources.GetString("checkBoxAllowUpdate.Text");
			this.checkBoxAllowUpdate.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("checkBoxAllowUpdate.TextAlign")));
			this.checkBoxAllowUpdate.ThreeState = true;
			this.checkBoxAllowUpdate.Visible = ((bool)(resources.GetObject("checkBoxAllowUpdate.Visible")));
			// 
			// checkBoxAllowDelete
			// 
			this.checkBoxAllowDelete.AccessibleDescription = ((string)(resources.GetObject("checkBoxAllowDelete.AccessibleDescription")));
			this.checkBoxAllowDelete.AccessibleName = ((string)(resources.GetObject("checkBoxAllowDelete.AccessibleName")));
			this.checkBoxAllowDelete.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("checkBoxAllowDelete.Anchor")));
			this.checkBoxAllowDelete.Appearance = ((System.Windows.Forms.Appearance)(resources.GetObject("checkBoxAllowDelete.Appearance")));
			this.checkBoxAllowDelete.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("checkBoxAllowDelete.BackgroundImage")));
			this.checkBoxAllowDelete.CheckAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("checkBoxAllowDelete.CheckAlign")));
			this.checkBoxAllowDelete.Checked = true;
			this.checkBoxAllowDelete.CheckState = System.Windows.Forms.CheckState.Checked;
			this.checkBoxAllowDelete.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("checkBoxAllowDelete.Dock")));
			this.checkBoxAllowDelete.Enabled = ((bool)(resources.GetObject("checkBoxAllowDelete.Enabled")));
			this.checkBoxAllowDelete.FlatStyle = ((System.Windows.Forms.FlatStyle)(resources.GetObject("checkBoxAllowDelete.FlatStyle")));
			this.checkBoxAllowDelete.Font = ((System.Drawing.Font)(resources.GetObject("checkBoxAllowDelete.Font")));
			this.checkBoxAllowDelete.Image = ((System.Drawing.Image)(resources.GetObject("checkBoxAllowDelete.Image")));
			this.checkBoxAllowDelete.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("checkBoxAllowDelete.ImageAlign")));
			this.checkBoxAllowDelete.ImageIndex = ((int)(resources.GetObject("checkBoxAllowDelete.ImageIndex")));
			this.checkBoxAllowDelete.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("checkBoxAllowDelete.ImeMode")));
			this.checkBoxAllowDelete.Location = ((System.Drawing.Point)(resources.GetObject("checkBoxAllowDelete.Location")));
			this.checkBoxAllowDelete.Name = "checkBoxAllowDelete";
			this.checkBoxAllowDelete.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("checkBoxAllowDelete.RightToLeft")));
			this.checkBoxAllowDelete.Size = ((System.Drawing.Size)(resources.GetObject("checkBoxAllowDelete.Size")));
			this.checkBoxAllowDelete.TabIndex = ((int)(resources.GetObject("checkBoxAllowDelete.TabIndex")));
			this.checkBoxAllowDelete.Text = resources.GetString("checkBoxAllowDelete.Text");
			this.checkBoxAllowDelete.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("checkBoxAllowDelete.TextAlign")));
			this.checkBoxAllowDelete.ThreeState = true;
			this.checkBoxAllowDelete.Visible = ((bool)(resources.GetObject("checkBoxAllowDelete.Visible")));
			// 
			// tabPage7
			// 
			this.tabPage7.AccessibleDescription = ((string)(resources.GetObject("tabPage7.AccessibleDescription")));
			this.tabPage7.AccessibleName = ((string)(resources.GetObject("tabPage7.AccessibleName")));
			this.tabPage7.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("tabPage7.Anchor")));
			this.tabPage7.AutoScroll = ((bool)(resources.GetObject("tabPage7.AutoScroll")));
			this.tabPage7.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("tabPage7.AutoScrollMargin")));
			this.tabPage7.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("tabPage7.AutoScrollMinSize")));
			this.tabPage7.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("tabPage7.BackgroundImage")));
			this.tabPage7.Controls.AddRange(new System.Windows.Forms.Control[] {
																				   this.checkBoxCellMultiline,
																				   this.comboBoxCellClickAction,
																				   this.labelCellClickAction,
																				   this.labelMaxSelectedCells,
																				   this.upDownMaxSelectedCells,
																				   this.labelCellSpacing,
																				   this.labelCellPadding,
																				   this.upDownCellSpacing,
																				   this.upDownCellPadding});
			this.tabPage7.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("tabPage7.Dock")));
			this.tabPage7.Enabled = ((bool)(resources.GetObject("tabPage7.Enabled")));
			this.tabPage7.Font = ((System.Drawing.Font)(resources.GetObject("tabPage7.Font")));
			this.tabPage7.ImageIndex = ((int)(resources.GetObject("tabPage7.ImageIndex")));
			this.tabPage7.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("tabPage7.ImeMode")));
			this.tabPage7.Location = ((System.Drawing.Point)(resources.GetObject("tabPage7.Location")));
			this.tabPage7.Name = "tabPage7";
			this.tabPage7.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("tabPage7.RightToLeft")));
			this.tabPage7.Size = ((System.Drawing.Size)(resources.GetObject("tabPage7.Size")));
			this.tabPage7.TabIndex = ((int)(resources.GetObject("tabPage7.TabIndex")));
			this.tabPage7.Text = resources.GetString("tabPage7.Text");
			this.tabPage7.ToolTipText = resources.GetString("tabPage7.ToolTipText");
			this.tabPage7.Visible = ((bool)(resources.GetObject("tabPage7.Visible")));
			// 
			// checkBoxCellMultiline
			// 
			this.checkBoxCellMultiline.AccessibleDescription = ((string)(resources.GetObject("checkBoxCellMultiline.AccessibleDescription")));
			this.checkBoxCellMultiline.AccessibleName = ((string)(resources.GetObject("checkBoxCellMultiline.AccessibleName")));
			this.checkBoxCellMultiline.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("checkBoxCellMultiline.Anchor")));
			this.checkBoxCellMultiline.Appearance = ((System.Windows.Forms.Appearance)(resources.GetObject("checkBoxCellMultiline.Appearance")));
			this.checkBoxCellMultiline.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("checkBoxCellMultiline.BackgroundImage")));
			this.checkBoxCellMultiline.CheckAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("checkBoxCellMultiline.CheckAlign")));
			this.checkBoxCellMultiline.Checked = true;
			this.checkBoxCellMultiline.CheckState = System.Windows.Forms.CheckState.Checked;
			this.checkBoxCellMultiline.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("checkBoxCellMultiline.Dock")));
			this.checkBoxCellMultiline.Enabled = ((bool)(resources.GetObject("checkBoxCellMultiline.Enabled")));
			this.checkBoxCellMultiline.FlatStyle = ((System.Windows.Forms.FlatStyle)(resources.GetObject("checkBoxCellMultiline.FlatStyle")));
			this.checkBoxCellMultiline.Font = ((System.Drawing.Font)(resources.GetObject("checkBoxCellMultiline.Font")));
			this.checkBoxCellMultiline.Image = ((System.Drawing.Image)(resources.GetObject("checkBoxCellMultiline.Image")));
			this.checkBoxCellMultiline.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("checkBoxCellMultiline.ImageAlign")));
			this.checkBoxCellMultiline.ImageIndex = ((int)(resources.GetObject("checkBoxCellMultiline.ImageIndex")));
			this.checkBoxCellMultiline.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("checkBoxCellMultiline.ImeMode")));
			this.checkBoxCellMultiline.Location = ((System.Drawing.Point)(resources.GetObject("checkBoxCellMultiline.Location")));
			this.checkBoxCellMultiline.Name = "checkBoxCellMultiline";
			this.checkBoxCellMultiline.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("checkBoxCellMultiline.RightToLeft")));
			this.checkBoxCellMultiline.Size = ((System.Drawing.Size)(resources.GetObject("checkBoxCellMultiline.Size")));
			this.checkBoxCellMultiline.TabIndex = ((int)(resources.GetObject("checkBoxCellMultiline.TabIndex")));
			this.checkBoxCellMultiline.Text = resources.GetString("checkBoxCellMultiline.Text");
			this.checkBoxCellMultiline.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("checkBoxCellMultiline.TextAlign")));
			this.checkBoxCellMultiline.ThreeState = true;
			this.checkBoxCellMultiline.Visible = ((bool)(resources.GetObject("checkBoxCellMultiline.Visible")));
			// 
			// comboBoxCellClickAction
			// 
			this.comboBoxCellClickAction.AccessibleDescription = ((string)(resources.GetObject("comboBoxCellClickAction.AccessibleDescription")));
			this.comboBoxCellClickAction.AccessibleName = ((string)(resources.GetObject("comboBoxCellClickAction.AccessibleName")));
			this.comboBoxCellClickAction.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("comboBoxCellClickAction.Anchor")));
			this.comboBoxCellClickAction.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("comboBoxCellClickAction.BackgroundImage")));
			this.comboBoxCellClickAction.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("comboBoxCellClickAction.Dock")));
			this.comboBoxCellClickAction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxCellClickAction.Enabled = ((bool)(resources.GetObject("comboBoxCellClickAction.Enabled")));
			this.comboBoxCellClickAction.Font = ((System.Drawing.Font)(resources.GetObject("comboBoxCellClickAction.Font")));
			this.comboBoxCellClickAction.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("comboBoxCellClickAction.ImeMode")));
			this.comboBoxCellClickAction.IntegralHeight = ((bool)(resources.GetObject("comboBoxCellClickAction.IntegralHeight")));
			this.comboBoxCellClickAction.ItemHeight = ((int)(resources.GetObject("comboBoxCellClickAction.ItemHeight")));
			this.comboBoxCellClickAction.Location = ((System.Drawing.Point)(resources.GetObject("comboBoxCellClickAction.Location")));
			this.comboBoxCellClickAction.MaxDropDownItems = ((int)(resources.GetObject("comboBoxCellClickAction.MaxDropDownItems")));
			this.comboBoxCellClickAction.MaxLength = ((int)(resources.GetObject("comboBoxCellClickAction.MaxLength")));
			this.comboBoxCellClickAction.Name = "comboBoxCellClickAction";
			this.comboBoxCellClickAction.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("comboBoxCellClickAction.RightToLeft")));
			this.comboBoxCellClickAction.Size = ((System.Drawing.Size)(resources.GetObject("comboBoxCellClickAction.Size")));
			this.comboBoxCellClickAction.TabIndex = ((int)(resources.GetObject("comboBoxCellClickAction.TabIndex")));
			this.comboBoxCellClickAction.Text = resources.GetString("comboBoxCellClickAction.Text");
			this.comboBoxCellClickAction.Visible = ((bool)(resources.GetObject("comboBoxCellClickAction.Visible")));
			// 
			// labelCellClickAction
			// 
			this.labelCellClickAction.AccessibleDescription = ((string)(resources.GetObject("labelCellClickAction.AccessibleDescription")));
			this.labelCellClickAction.AccessibleName = ((string)(resources.GetObject("labelCellClickAction.AccessibleName")));
			this.labelCellClickAction.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelCellClickAction.Anchor")));
			this.labelCellClickAction.AutoSize = ((bool)(resources.GetObject("labelCellClickAction.AutoSize")));
			this.labelCellClickAction.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelCellClickAction.Dock")));
			this.labelCellClickAction.Enabled = ((bool)(resources.GetObject("labelCellClickAction.Enabled")));
			this.labelCellClickAction.Font = ((System.Drawing.Font)(resources.GetObject("labelCellClickAction.Font")));
			this.labelCellClickAction.Image = ((System.Drawing.Image)(resources.GetObject("labelCellClickAction.Image")));
			this.labelCellClickAction.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelCellClickAction.ImageAlign")));
			this.labelCellClickAction.ImageIndex = ((int)(resources.GetObject("labelCellClickAction.ImageIndex")));
			this.labelCellClickAction.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelCellClickAction.ImeMode")));
			this.labelCellClickAction.Location = ((System.Drawing.Point)(resources.GetObject("labelCellClickAction.Location")));
			this.labelCellClickAction.Name = "labelCellClickAction";
			this.labelCellClickAction.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelCellClickAction.RightToLeft")));
			this.labelCellClickAction.Size = ((System.Drawing.Size)(resources.GetObject("labelCellClickAction.Size")));
			this.labelCellClickAction.TabIndex = ((int)(resources.GetObject("labelCellClickAction.TabIndex")));
			this.labelCellClickAction.Text = resources.GetString("labelCellClickAction.Text");
			this.labelCellClickAction.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelCellClickAction.TextAlign")));
			this.labelCellClickAction.Visible = ((bool)(resources.GetObject("labelCellClickAction.Visible")));
			// 
			// labelMaxSelectedCells
			// 
			this.labelMaxSelectedCells.AccessibleDescription = ((string)(resources.GetObject("labelMaxSelectedCells.AccessibleDescription")));
			this.labelMaxSelectedCells.AccessibleName = ((string)(resources.GetObject("labelMaxSelectedCells.AccessibleName")));
			this.labelMaxSelectedCells.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelMaxSelectedCells.Anchor")));
			this.labelMaxSelectedCells.AutoSize = ((bool)(resources.GetObject("labelMaxSelectedCells.AutoSize")));
			this.labelMaxSelectedCells.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelMaxSelectedCells.Dock")));
			this.labelMaxSelectedCells.Enabled = ((bool)(resources.GetObject("labelMaxSelectedCells.Enabled")));
			this.labelMaxSelectedCells.Font = ((System.Drawing.Font)(resources.GetObject("labelMaxSelectedCells.Font")));
			this.labelMaxSelectedCells.Image = ((System.Drawing.Image)(resources.GetObject("labelMaxSelectedCells.Image")));
			this.labelMaxSelectedCells.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelMaxSelectedCells.ImageAlign")));
			this.labelMaxSelectedCells.ImageIndex = ((int)(resources.GetObject("labelMaxSelectedCells.ImageIndex")));
			this.labelMaxSelectedCells.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelMaxSelectedCells.ImeMode")));
			this.labelMaxSelectedCells.Location = ((System.Drawing.Point)(resources.GetObject("labelMaxSelectedCells.Location")));
			this.labelMaxSelectedCells.Name = "labelMaxSelectedCells";
			this.labelMaxSelectedCells.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelMaxSelectedCells.RightToLeft")));
			this.labelMaxSelectedCells.Size = ((System.Drawing.Size)(resources.GetObject("labelMaxSelectedCells.Size")));
			this.labelMaxSelectedCells.TabIndex = ((int)(resources.GetObject("labelMaxSelectedCells.TabIndex")));
			this.labelMaxSelectedCells.Text = resources.GetString("labelMaxSelectedCells.Text");
			this.labelMaxSelectedCells.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelMaxSelectedCells.TextAlign")));
			this.labelMaxSelectedCells.Visible = ((bool)(resources.GetObject("labelMaxSelectedCells.Visible")));
			// 
			// upDownMaxSelectedCells
			// 
			this.upDownMaxSelectedCells.AccessibleDescription = ((string)(resources.GetObject("upDownMaxSelectedCells.AccessibleDescription")));
			this.upDownMaxSelectedCells.AccessibleName = ((string)(resources.GetObject("upDownMaxSelectedCells.AccessibleName")));
			this.upDownMaxSelectedCells.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("upDownMaxSelectedCells.Anchor")));
			this.upDownMaxSelectedCells.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("upDownMaxSelectedCells.Dock")));
			this.upDownMaxSelectedCells.Enabled = ((bool)(resources.GetObject("upDownMaxSelectedCells.Enabled")));
			this.upDownMaxSelectedCells.Font = ((System.Drawing.Font)(resources.GetObject("upDownMaxSelectedCells.Font")));
			this.upDownMaxSelectedCells.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("upDownMaxSelectedCells.ImeMode")));
			this.upDownMaxSelectedCells.Location = ((System.Drawing.Point)(resources.GetObject("upDownMaxSelectedCells.Location")));
			this.upDownMaxSelectedCells.Maximum = new decimal(new int[] {
																			10000,
																			0,
																			0,
																			0});
			this.upDownMaxSelectedCells.Minimum = new decimal(new int[] {
																			1,
																			0,
																			0,
																			-2147483648});
			this.upDownMaxSelectedCells.Name = "upDownMaxSelectedCells";
			this.upDownMaxSelectedCells.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("upDownMaxSelectedCells.RightToLeft")));
			this.upDownMaxSelectedCells.Size = ((System.Drawing.Size)(resources.GetObject("upDownMaxSelectedCells.Size")));
			this.upDownMaxSelectedCells.TabIndex = ((int)(resources.GetObject("upDownMaxSelectedCells.TabIndex")));
			this.upDownMaxSelectedCells.TextAlign = ((System.Windows.Forms.HorizontalAlignment)(resources.GetObject("upDownMaxSelectedCells.TextAlign")));
			this.upDownMaxSelectedCells.ThousandsSeparator = ((bool)(resources.GetObject("upDownMaxSelectedCells.ThousandsSeparator")));
			this.upDownMaxSelectedCells.UpDownAlign = ((System.Windows.Forms.LeftRightAlignment)(resources.GetObject("upDownMaxSelectedCells.UpDownAlign")));
			this.upDownMaxSelectedCells.Value = new decimal(new int[] {
																		  500,
																		  0,
																		  0,
																		  0});
			this.upDownMaxSelectedCells.Visible = ((bool)(resources.GetObject("upDownMaxSelectedCells.Visible")));
			// 
			// labelCellSpacing
			// 
			this.labelCellSpacing.AccessibleDescription = ((string)(resources.GetObject("labelCellSpacing.AccessibleDescription")));
			this.labelCellSpacing.AccessibleName = ((string)(resources.GetObject("labelCellSpacing.AccessibleName")));
			this.labelCellSpacing.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelCellSpacing.Anchor")));
			this.labelCellSpacing.AutoSize = ((bool)(resources.GetObject("labelCellSpacing.AutoSize")));
			this.labelCellSpacing.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelCellSpacing.Dock")));
			this.labelCellSpacing.Enabled = ((bool)(resources.GetObject("labelCellSpacing.Enabled")));
			this.labelCellSpacing.Font = ((System.Drawing.Font)(resources.GetObject("labelCellSpacing.Font")));
			this.labelCellSpacing.Image = ((System.Drawing.Image)(resources.GetObject("labelCellSpacing.Image")));
			this.labelCellSpacing.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelCellSpacing.ImageAlign")));
			this.labelCellSpacing.ImageIndex = ((int)(resources.GetObject("labelCellSpacing.ImageIndex")));
			this.labelCellSpacing.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelCellSpacing.ImeMode")));
			this.labelCellSpacing.Location = ((System.Drawing.Point)(resources.GetObject("labelCellSpacing.Location")));
			this.labelCellSpacing.Name = "labelCellSpacing";
			this.labelCellSpacing.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelCellSpacing.RightToLeft")));
			this.labelCellSpacing.Size = ((System.Drawing.Size)(resources.GetObject("labelCellSpacing.Size")));
			this.labelCellSpacing.TabIndex = ((int)(resources.GetObject("labelCellSpacing.TabIndex")));
			this.labelCellSpacing.Text = resources.GetString("labelCellSpacing.Text");
			this.labelCellSpacing.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelCellSpacing.TextAlign")));
			this.labelCellSpacing.Visible = ((bool)(resources.GetObject("labelCellSpacing.Visible")));
			// 
			// labelCellPadding
			// 
			this.labelCellPadding.AccessibleDescription = ((string)(resources.GetObject("labelCellPadding.AccessibleDescription")));
			this.labelCellPadding.AccessibleName = ((string)(resources.GetObject("labelCellPadding.AccessibleName")));
			this.labelCellPadding.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelCellPadding.Anchor")));
			this.labelCellPadding.AutoSize = ((bool)(resources.GetObject("labelCellPadding.AutoSize")));
			this.labelCellPadding.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelCellPadding.Dock")));
			this.labelCellPadding.Enabled = ((bool)(resources.GetObject("labelCellPadding.Enabled")));
			this.labelCellPadding.Font = ((System.Drawing.Font)(resources.GetObject("labelCellPadding.Font")));
			this.labelCellPadding.Image = ((System.Drawing.Image)(resources.GetObject("labelCellPadding.Image")));
			this.labelCellPadding.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelCellPadding.ImageAlign")));
			this.labelCellPadding.ImageIndex = ((int)(resources.GetObject("labelCellPadding.ImageIndex")));
			this.labelCellPadding.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelCellPadding.ImeMode")));
			this.labelCellPadding.Location = ((System.Drawing.Point)(resources.GetObject("labelCellPadding.Location")));
			this.labelCellPadding.Name = "labelCellPadding";
			this.labelCellPadding.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelCellPadding.RightToLeft")));
			this.labelCellPadding.Size = ((System.Drawing.Size)(resources.GetObject("labelCellPadding.Size")));
			this.labelCellPadding.TabIndex = ((int)(resources.GetObject("labelCellPadding.TabIndex")));
			this.labelCellPadding.Text = resources.GetString("labelCellPadding.Text");
			this.labelCellPadding.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelCellPadding.TextAlign")));
			this.labelCellPadding.Visible = ((bool)(resources.GetObject("labelCellPadding.Visible")));
			// 
			// upDownCellSpacing
			// 
			this.upDownCellSpacing.AccessibleDescription = ((string)(resources.GetObject("upDownCellSpacing.AccessibleDescription")));
			this.upDownCellSpacing.AccessibleName = ((string)(resources.GetObject("upDownCellSpacing.AccessibleName")));
			this.upDownCellSpacing.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("upDownCellSpacing.Anchor")));
			this.upDownCellSpacing.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("upDownCellSpacing.Dock")));
			this.upDownCellSpacing.Enabled = ((bool)(resources.GetObject("upDownCellSpacing.Enabled")));
		}
	}
}
