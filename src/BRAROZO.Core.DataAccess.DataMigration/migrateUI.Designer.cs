using System;
using System.Drawing;
using System.Windows.Forms;

namespace BRAROZO.Core.DataAccess.DataMigration
{
	public class migrateUI : System.Windows.Forms.UserControl
	{
		private System.Windows.Forms.ProgressBar progressBar;
		private System.Windows.Forms.Label lblStatus;
		private System.Windows.Forms.TabControl tbPanel;
		private System.Windows.Forms.TabPage tbMsg;
		private System.Windows.Forms.TextBox txtMsg;
		private System.Windows.Forms.Button cmdState;
	
		Migration migrateTool = new Migration();
		const int simpleHeight = 155;
		const int advancedHeight = 425; 
		
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		private bool simple = true;

		public migrateUI(string connectString)
		{
			InitializeComponent();
			migrateTool = new Migration();
			migrateTool.Connection = connectString;
			migrateTool.TaskPerformed += new EventHandler(onTaskPerformed);
			if (!simple) 
			{
				this.Height = simpleHeight;
				this.cmdState.Text = "Advanced >";
			}
			else 
			{
				this.Height  = advancedHeight;
				this.cmdState.Text = "< Simple";
			}
			this.Visible = true;
			this.Show();
		}

		public int NumberOfTasks
		{
			get { return migrateTool.TotalTasks;}
		}
		
		public int ProgressMax
		{
			get {return progressBar.Maximum;}
			set {progressBar.Maximum = value;}
		}

		public int ProgressMin
		{
			get {return progressBar.Minimum;}
			set {progressBar.Minimum = value;}
		}
		
		public int Progress
		{
			get {return progressBar.Value;}
			set {progressBar.Value = value;}
		}

		public string MakeTableQueries
		{
			get{return this.migrateTool.MakeTableSource;}
			set{this.migrateTool.MakeTableSource = value;}
		}

		public string QueryDefQueries
		{
			get{return this.migrateTool.QueryDefSource;}
			set{this.migrateTool.QueryDefSource = value;}
		}

		public string MigrateQueryQueries
		{
			get{return this.migrateTool.MigrateQuerySource;}
			set{this.migrateTool.MigrateQuerySource = value;}
		}

		public string DropTableQueries
		{
			get{return this.migrateTool.DropTableSource;}
			set{this.migrateTool.DropTableSource = value;}
		}
		
		public string Connection
		{
			get{return migrateTool.Connection;}
			set{migrateTool.Connection = value;}
		}

		public void AddMessage(string message)
		{
			this.txtMsg.ReadOnly = false;
			this.txtMsg.Text = this.txtMsg.Text + message + "\n";
			this.txtMsg.ReadOnly = true;
		}
		
		public void Go()
		{
			ProgressMin = 0;
			ProgressMax = migrateTool.TotalTasks;
			if ((string)migrateTool.Connection == "") return;
			if (migrateTool.MakeTableSource != "") migrateTool.MakeTables();
			if (migrateTool.QueryDefSource != "") migrateTool.MakeQueries();
			if (migrateTool.MigrateQuerySource != "") migrateTool.MigrateData(); 
			if (migrateTool.DropTableSource != "") migrateTool.DropTables();
		}

		private void onTaskPerformed(object sender, EventArgs e)
		{
			this.progressBar.Value += 1;
			this.lblStatus.Text = "Processed " + sender.ToString() + "...";
			this.Refresh();
		}

		#region Auto generated methods 
		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.progressBar = new System.Windows.Forms.ProgressBar();
			this.lblStatus = new System.Windows.Forms.Label();
			this.tbPanel = new System.Windows.Forms.TabControl();
			this.tbMsg = new System.Windows.Forms.TabPage();
			this.txtMsg = new System.Windows.Forms.TextBox();
			this.cmdState = new System.Windows.Forms.Button();
			this.tbPanel.SuspendLayout();
			this.tbMsg.SuspendLayout();
			this.SuspendLayout();
			// 
			// progressBar
			// 
			this.progressBar.Location = new System.Drawing.Point(16, 96);
			this.progressBar.Name = "progressBar";
			this.progressBar.Size = new System.Drawing.Size(362, 23);
			this.progressBar.Step = 1;
			this.progressBar.TabIndex = 0;
			// 
			// lblStatus
			// 
			this.lblStatus.Location = new System.Drawing.Point(18, 78);
			this.lblStatus.Name = "lblStatus";
			this.lblStatus.Size = new System.Drawing.Size(360, 16);
			this.lblStatus.TabIndex = 1;
			this.lblStatus.Text = "Processing... please wait";
			// 
			// tbPanel
			// 
			this.tbPanel.Controls.Add(this.tbMsg);
			this.tbPanel.Location = new System.Drawing.Point(16, 164);
			this.tbPanel.Name = "tbPanel";
			this.tbPanel.SelectedIndex = 0;
			this.tbPanel.Size = new System.Drawing.Size(362, 252);
			this.tbPanel.TabIndex = 2;
			// 
			// tbMsg
			// 
			this.tbMsg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.tbMsg.Controls.Add(this.txtMsg);
			this.tbMsg.Location = new System.Drawing.Point(4, 22);
			this.tbMsg.Name = "tbMsg";
			this.tbMsg.Size = new System.Drawing.Size(354, 226);
			this.tbMsg.TabIndex = 0;
			this.tbMsg.Text = "Messages";
			// 
			// txtMsg
			// 
			this.txtMsg.BackColor = System.Drawing.Color.WhiteSmoke;
			this.txtMsg.Location = new System.Drawing.Point(1, 1);
			this.txtMsg.Multiline = true;
			this.txtMsg.Name = "txtMsg";
			this.txtMsg.ReadOnly = true;
			this.txtMsg.Size = new System.Drawing.Size(349, 221);
			this.txtMsg.TabIndex = 0;
			this.txtMsg.Text = "";
			// 
			// cmdState
			// 
			this.cmdState.Enabled = false;
			this.cmdState.Location = new System.Drawing.Point(304, 128);
			this.cmdState.Name = "cmdState";
			this.cmdState.TabIndex = 3;
			this.cmdState.Text = "Advanced >";
			this.cmdState.Click += new System.EventHandler(this.cmdState_Click);
			// 
			// migrateUI
			// 
			this.Controls.Add(this.cmdState);
			this.Controls.Add(this.tbPanel);
			this.Controls.Add(this.lblStatus);
			this.Controls.Add(this.progressBar);
			this.Name = "migrateUI";
			this.Size = new System.Drawing.Size(396, 158);
			this.tbPanel.ResumeLayout(false);
			this.tbMsg.ResumeLayout(false);
			this.ResumeLayout(true);

		}
		#endregion

		#endregion

		private void cmdState_Click(object sender, System.EventArgs e)
		{
			this.simple = !this.simple;
			if (!this.simple) 
			{
				this.Height = simpleHeight;
				this.cmdState.Text = "Advanced >";
			}
			else 
			{
				this.Height  = advancedHeight;
				this.cmdState.Text = "< Simple";
			}		
		}
	}
}
