/*
 * Shows a one-page dialog that collects a destination folder and three export options. It passes
 * the wizard's Finish and Cancel clicks on to its own onFinished and onCancelled events. Callers
 * read ExportFolder and the option properties after Finish. Finish stays disabled until the folder
 * text names an existing directory.
 */
#region Using directives

using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.IO;

#endregion

namespace BRAROZO.SME.ClientSynch
{
	/// <summary>
	/// Export Wizard
	/// </summary>
	public class ExportWizard : System.Windows.Forms.Form
	{
		private Crownwood.Magic.Controls.WizardControl wizExport;
		private System.Windows.Forms.TextBox txtExportDir;
		private System.Windows.Forms.Button cmdBrowse;
		private System.Windows.Forms.FolderBrowserDialog fldBrowse;
		private Crownwood.Magic.Controls.WizardPage wizFolder;
		private System.Windows.Forms.CheckBox chStandardLetter;
		private System.Windows.Forms.CheckBox chkCompress;
		private System.Windows.Forms.CheckBox chkAmend;
		private System.Windows.Forms.HelpProvider helpProvider1;
		public event System.EventHandler onFinished;
		public event System.EventHandler onCancelled;

		private System.ComponentModel.Container components = null;

		public ExportWizard()
		{
			InitializeComponent();

			wizExport.FinishClick += new System.EventHandler(Finished);
			wizExport.CancelClick += new System.EventHandler(Cancelled);

			// The folder box starts empty, so Finish starts disabled. txtExportDir_TextChanged
			// turns it back on once the text names an existing directory.
			wizExport.FinishButton.Enabled = false;

			helpProvider1.HelpNamespace = Application.StartupPath + @"\bkhelp.chm";
			// This loop covers only the form's top-level controls, which here is just the wizard
			// control.
			foreach(Control o in this.Controls)
			{
				helpProvider1.SetHelpKeyword(o, @"export_to_accountant.htm");
				helpProvider1.SetHelpNavigator(o, System.Windows.Forms.HelpNavigator.Topic);
			}
		}

		/// <summary>
		///  Clean up any resources being used.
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

		public string ExportFolder
		{
			// Setting this raises TextChanged, so a caller that supplies an existing folder also
			// enables Finish.
			set{txtExportDir.Text = value;}
			get{return txtExportDir.Text;}
		}
		public bool IncludeLetter
		{
			get{return chStandardLetter.Checked;}
		}

		public bool Compress
		{
			get{return chkCompress.Checked;}
		}

		/// <summary>
		/// chkAmend is hidden, so the user cannot change this value on this dialog.
		/// </summary>
		public bool NoAmendments
		{
			get{return chkAmend.Checked;}
		}

		private void InitializeComponent()
		{
			this.wizExport = new Crownwood.Magic.Controls.WizardControl();
			this.wizFolder = new Crownwood.Magic.Controls.WizardPage();
			this.chkAmend = new System.Windows.Forms.CheckBox();
			this.chkCompress = new System.Windows.Forms.CheckBox();
			this.chStandardLetter = new System.Windows.Forms.CheckBox();
			this.cmdBrowse = new System.Windows.Forms.Button();
			this.txtExportDir = new System.Windows.Forms.TextBox();
			this.fldBrowse = new System.Windows.Forms.FolderBrowserDialog();
			this.helpProvider1 = new System.Windows.Forms.HelpProvider();
			this.wizFolder.SuspendLayout();
			this.SuspendLayout();
			// 
			// wizExport
			// 
			this.wizExport.Location = new System.Drawing.Point(2, 2);
			this.wizExport.Name = "wizExport";
			this.wizExport.SelectedIndex = 0;
			this.wizExport.Size = new System.Drawing.Size(496, 324);
			this.wizExport.TabIndex = 0;
			this.wizExport.Title = "Create review copy";
			this.wizExport.WizardPages.AddRange(new Crownwood.Magic.Controls.WizardPage[] {
																							   this.wizFolder});
			// 
			// wizFolder
			// 
			this.wizFolder.CaptionTitle = "Create a review copy for your accountant";
			this.wizFolder.Controls.Add(this.chkAmend);
			this.wizFolder.Controls.Add(this.chkCompress);
			this.wizFolder.Controls.Add(this.chStandardLetter);
			this.wizFolder.Controls.Add(this.cmdBrowse);
			this.wizFolder.Controls.Add(this.txtExportDir);
			this.wizFolder.FullPage = false;
			this.wizFolder.Location = new System.Drawing.Point(0, 0);
			this.wizFolder.Name = "wizFolder";
			this.wizFolder.Size = new System.Drawing.Size(496, 195);
			this.wizFolder.SubTitle = "Select the destination folder:";
			this.wizFolder.TabIndex = 3;
			this.wizFolder.Title = "Client copy";
			// 
			// chkAmend
			// 
			this.chkAmend.Location = new System.Drawing.Point(2, 178);
			this.chkAmend.Name = "chkAmend";
			this.chkAmend.Size = new System.Drawing.Size(246, 16);
			this.chkAmend.TabIndex = 4;
			this.chkAmend.Text = "Review copy only (no amendments due)";
			this.chkAmend.Visible = false;
			// 
			// chkCompress
			// 
			this.chkCompress.Checked = true;
			this.chkCompress.CheckState = System.Windows.Forms.CheckState.Checked;
			this.chkCompress.Location = new System.Drawing.Point(100, 110);
			this.chkCompress.Name = "chkCompress";
			this.chkCompress.Size = new System.Drawing.Size(206, 16);
			this.chkCompress.TabIndex = 3;
			this.chkCompress.Text = "Compress file";
			// 
			// chStandardLetter
			// 
			this.chStandardLetter.Location = new System.Drawing.Point(100, 86);
			this.chStandardLetter.Name = "chStandardLetter";
			this.chStandardLetter.Size = new System.Drawing.Size(206, 16);
			this.chStandardLetter.TabIndex = 2;
			this.chStandardLetter.Text = "Include a standard letter";
			// 
			// cmdBrowse
			// 
			this.cmdBrowse.Location = new System.Drawing.Point(408, 54);
			this.cmdBrowse.Name = "cmdBrowse";
			this.cmdBrowse.Size = new System.Drawing.Size(64, 23);
			this.cmdBrowse.TabIndex = 1;
			this.cmdBrowse.Text = "Browse";
			this.cmdBrowse.Click += new System.EventHandler(this.cmdBrowse_Click);
			// 
			// txtExportDir
			// 
			this.txtExportDir.Location = new System.Drawing.Point(98, 54);
			this.txtExportDir.Name = "txtExportDir";
			this.txtExportDir.Size = new System.Drawing.Size(304, 21);
			this.txtExportDir.TabIndex = 0;
			this.txtExportDir.Text = "";
			this.txtExportDir.TextChanged += new System.EventHandler(this.txtExportDir_TextChanged);
			// 
			// ExportWizard
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.BackColor = System.Drawing.Color.GhostWhite;
			this.ClientSize = new System.Drawing.Size(498, 326);
			this.Controls.Add(this.wizExport);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "ExportWizard";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Create client review copy";
			this.TopMost = true;
			this.wizFolder.ResumeLayout(false);
			this.ResumeLayout(false);

		}

		private void cmdBrowse_Click(object sender, System.EventArgs e)
		{
			fldBrowse.ShowDialog();
			// SelectedPath is copied even if the dialog is cancelled, so the box gets whatever
			// path the browser last held.
			txtExportDir.Text = fldBrowse.SelectedPath;
		}

		private void Finished(object sender, System.EventArgs e)
		{
			if (onFinished != null)
				onFinished(sender, e);
		}

		private void Cancelled(object sender, System.EventArgs e)
		{
			if (onCancelled != null)
				onCancelled(sender, e);
		}

		private void txtExportDir_TextChanged(object sender, System.EventArgs e)
		{
			// Both checks must pass: an empty box or a path to a missing directory leaves Finish
			// disabled.
			if(txtExportDir.Text != "" && Directory.Exists(txtExportDir.Text))
				wizExport.FinishButton.Enabled = true;
			else wizExport.FinishButton.Enabled = false;
		}
	}
}
