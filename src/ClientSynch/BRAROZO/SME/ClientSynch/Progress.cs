#region Using directives

using System;
using System.Windows.Forms;

#endregion

namespace BRAROZO.SME.ClientSynch
{
	/// <summary>
	/// Progress dialog shown while a copy runs; the length of the work is not known, so the bar
	/// scrolls until the dialog is hidden.
	/// </summary>
	public class Progress : System.Windows.Forms.Form
	{
		private System.Windows.Forms.ProgressBar prgWorking;

		public Progress()
		{
			InitializeComponent();
		}

		private void InitializeComponent()
		{
			this.prgWorking = new System.Windows.Forms.ProgressBar();
			this.SuspendLayout();
			// 
			// prgWorking
			// 
			this.prgWorking.Location = new System.Drawing.Point(8, 8);
			this.prgWorking.Name = "prgWorking";
			this.prgWorking.Size = new System.Drawing.Size(280, 20);
			this.prgWorking.Style = System.Windows.Forms.ProgressBarStyle.Marquee;
			this.prgWorking.TabIndex = 0;
			// 
			// Progress
			// 
			this.ClientSize = new System.Drawing.Size(296, 36);
			this.ControlBox = false;
			this.Controls.Add(this.prgWorking);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Name = "Progress";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Please wait...";
			this.ResumeLayout(false);
		}
	}
}
