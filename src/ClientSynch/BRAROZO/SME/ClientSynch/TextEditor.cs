/*
 * A dialog for editing a cover letter. Content loads plain text and reads back rich text. Save and
 * Cancel only raise onSave or onCancel, with the form as sender, and the form does not close
 * itself, so subscribers must read Content and close it.
 */
#region Using directives

using System;
using System.Windows.Forms;

#endregion

namespace BRAROZO.SME.ClientSynch
{
	/// <summary>
	/// Cover letter editor: shows the standard letter for editing; Save hands the edited letter
	/// back as rich text, Cancel drops it.
	/// </summary>
	public class TextEditor : System.Windows.Forms.Form
	{
		private System.Windows.Forms.RichTextBox rtbLetter;
		private System.Windows.Forms.Button cmdSave;
		private System.Windows.Forms.Button cmdCancel;
		public event System.EventHandler onSave;
		public event System.EventHandler onCancel;

		public TextEditor()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Set with the letter's plain text; read back as rich text, the form the letter file is
		/// written in.
		/// </summary>
		public string Content
		{
			set{rtbLetter.Text = value;}
			// Reading right after setting gives the same text wrapped in RTF markup, not the plain
			// string that was set.
			get{return rtbLetter.Rtf;}
		}

		private void InitializeComponent()
		{
			this.rtbLetter = new System.Windows.Forms.RichTextBox();
			this.cmdSave = new System.Windows.Forms.Button();
			this.cmdCancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// rtbLetter
			// 
			this.rtbLetter.Location = new System.Drawing.Point(8, 8);
			this.rtbLetter.Name = "rtbLetter";
			this.rtbLetter.Size = new System.Drawing.Size(482, 280);
			this.rtbLetter.TabIndex = 0;
			this.rtbLetter.Text = "";
			// 
			// cmdSave
			// 
			this.cmdSave.Location = new System.Drawing.Point(334, 296);
			this.cmdSave.Name = "cmdSave";
			this.cmdSave.Size = new System.Drawing.Size(75, 23);
			this.cmdSave.TabIndex = 1;
			this.cmdSave.Text = "Save";
			this.cmdSave.Click += new System.EventHandler(this.cmdSave_Click);
			// 
			// cmdCancel
			// 
			this.cmdCancel.Location = new System.Drawing.Point(415, 296);
			this.cmdCancel.Name = "cmdCancel";
			this.cmdCancel.Size = new System.Drawing.Size(75, 23);
			this.cmdCancel.TabIndex = 2;
			this.cmdCancel.Text = "Cancel";
			this.cmdCancel.Click += new System.EventHandler(this.cmdCancel_Click);
			// 
			// TextEditor
			// 
			this.ClientSize = new System.Drawing.Size(498, 326);
			this.Controls.Add(this.rtbLetter);
			this.Controls.Add(this.cmdSave);
			this.Controls.Add(this.cmdCancel);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "TextEditor";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Cover letter";
			this.ResumeLayout(false);
		}

		private void cmdSave_Click(object sender, System.EventArgs e)
		{
			// With no subscriber, the click does nothing.
			if (onSave != null)
				onSave(this, e);
		}

		private void cmdCancel_Click(object sender, System.EventArgs e)
		{
			if (onCancel != null)
				onCancel(this, e);
		}
	}
}
