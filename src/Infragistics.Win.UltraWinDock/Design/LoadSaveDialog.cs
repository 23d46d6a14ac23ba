/*
 * A modal Windows Forms dialog that loads or saves an UltraDockManager layout from or to a file,
 * in XML or binary form. The user picks an action, which enables the "..." button. That button
 * opens the matching file dialog, whose FileOk handler copies the chosen path into the read-only
 * name box. UpdateEnabledState enables OK only once an action, a format and a file name are all
 * present. OK then opens a FileStream and hands it to the manager's load or save method, and keeps
 * the dialog open if that fails.
 */
using System;
using System.IO;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinDock.Design
{
	/// <summary>
	/// A dialog for specifying a file name and choose load or save when interacting with XML config files.
	/// </summary>
	public class LoadSaveDialog : System.Windows.Forms.Form
	{
		private System.Windows.Forms.RadioButton radioActionLoad;
		private System.Windows.Forms.RadioButton radioActionSave;
		private System.Windows.Forms.TextBox textBoxFileName;
		private System.Windows.Forms.Button buttonFileName;
		private System.Windows.Forms.Button buttonCancel;
		private System.Windows.Forms.Button buttonOk;
		private System.Windows.Forms.Label labelSummary;
		private System.Windows.Forms.GroupBox groupBoxFormat;
		private System.Windows.Forms.RadioButton radioFormatXML;
		private System.Windows.Forms.RadioButton radioFormatBinary;
		private System.Windows.Forms.SaveFileDialog saveFileDockManager;
		private System.Windows.Forms.OpenFileDialog openFileDockManager;
		private System.Windows.Forms.Label labelFileName;
		private System.Windows.Forms.Label labelAction;
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Set by the constructor and read only when OK is clicked.
		/// </summary>
		private UltraDockManager manager = null;

		/// <summary>
		/// Default constructor.
		/// </summary>
		/// <param name="manager">Reference to the UltraDockManager</param>
		public LoadSaveDialog( UltraDockManager manager )
		{
			// Must run first: InitializeDialogStrings writes into controls that
			// InitializeComponent creates, and calling it earlier would throw on null fields.
			InitializeComponent();

			// Define display text via string table.
			InitializeDialogStrings();

			this.manager = manager;

			// Position the buttons so they don't draw outside their area on 120dpi systems.
			Utilities.PositionDialogButtons( "LoadSaveDialogButtonSize", new Button[] { this.buttonCancel, this.buttonOk } );
		}

		private void InitializeDialogStrings()
		{
			// GroupBox: groupBoxAction
			this.radioActionLoad.Text = SR.GetString( "LoadSaveDlgLoad" );
			this.radioActionSave.Text = SR.GetString( "LoadSaveDlgSave" );

			// Button: buttonCancel
			this.buttonCancel.Text = SR.GetString( "LoadSaveDlgCancel" );

			// Button: buttonOK
			this.buttonOk.Text = SR.GetString( "LoadSaveDlgOK" );

			// Label: Summary
			this.labelSummary.Text = SR.GetString( "LoadSaveDlgSummary" );

			// GroupBox: groupBoxFormat
			this.groupBoxFormat.Text = SR.GetString( "LoadSaveDlgFormat" );
			this.radioFormatBinary.Text = SR.GetString( "LoadSaveDlgBinary" );
			this.radioFormatXML.Text = SR.GetString( "LoadSaveDlgXML" );

			// Strings for Dialog Components.
			this.saveFileDockManager.Title = SR.GetString( "LoadSaveDlgSaveLayout" );
			this.openFileDockManager.Title = SR.GetString( "LoadSaveDlgLoadLayout" );

			// Strings for Labels.
			this.labelFileName.Text = SR.GetString( "LoadSaveDlgFilename" );
			this.labelAction.Text = SR.GetString( "LoadSaveDlgAction" );

			// Set the caption for the dialog.
			this.Text = SR.GetString( "LoadSaveDlgTitle" );

			// Set the default file extension for dialogs.
			this.openFileDockManager.DefaultExt =
				this.saveFileDockManager.DefaultExt = SR.GetString( "LoadSaveDlgFileDialogDefaultExt" );

			// Set the file/filter combo for dialogs.
			this.openFileDockManager.Filter =
				this.saveFileDockManager.Filter = SR.GetString( "LoadSaveDlgFileDialogFilter" );

			// Set dialog titles.
			this.saveFileDockManager.Title = SR.GetString( "LoadSaveDlgFileDialogSaveTitle" );
			// These replace the titles assigned a few lines above, so these two keys decide the
			// file dialogs' captions.
			this.openFileDockManager.Title = SR.GetString( "LoadSaveDlgFileDialogLoadTitle" );
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Only the explicit Dispose path releases the component container; the finalizer path
			// leaves managed objects alone.
			if( disposing )
			{
				if( components != null )
					components.Dispose();
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.radioActionLoad = new System.Windows.Forms.RadioButton();
			this.radioActionSave = new System.Windows.Forms.RadioButton();
			this.textBoxFileName = new System.Windows.Forms.TextBox();
			this.buttonFileName = new System.Windows.Forms.Button();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.buttonOk = new System.Windows.Forms.Button();
			this.labelSummary = new System.Windows.Forms.Label();
			this.groupBoxFormat = new System.Windows.Forms.GroupBox();
			this.radioFormatBinary = new System.Windows.Forms.RadioButton();
			this.radioFormatXML = new System.Windows.Forms.RadioButton();
			this.saveFileDockManager = new System.Windows.Forms.SaveFileDialog();
			this.openFileDockManager = new System.Windows.Forms.OpenFileDialog();
			this.labelFileName = new System.Windows.Forms.Label();
			this.labelAction = new System.Windows.Forms.Label();
			this.groupBoxFormat.SuspendLayout();
			this.SuspendLayout();
			// 
			// radioActionLoad
			// 
			this.radioActionLoad.Location = new System.Drawing.Point( 72, 48 );
			this.radioActionLoad.Name = "radioActionLoad";
			this.radioActionLoad.Size = new System.Drawing.Size( 72, 16 );
			this.radioActionLoad.TabIndex = 2;
			this.radioActionLoad.Text = "&Load";
			this.radioActionLoad.CheckedChanged += new System.EventHandler( this.ActionChanged );
			// 
			// radioActionSave
			// 
			this.radioActionSave.Location = new System.Drawing.Point( 160, 48 );
			this.radioActionSave.Name = "radioActionSave";
			this.radioActionSave.Size = new System.Drawing.Size( 72, 16 );
			this.radioActionSave.TabIndex = 3;
			this.radioActionSave.Text = "&Save";
			this.radioActionSave.CheckedChanged += new System.EventHandler( this.ActionChanged );
			// 
			// textBoxFileName
			// 
			this.textBoxFileName.Anchor = ( ( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left ) 
				| System.Windows.Forms.AnchorStyles.Right );
			this.textBoxFileName.BackColor = System.Drawing.SystemColors.Window;
			this.textBoxFileName.Location = new System.Drawing.Point( 72, 72 );
			this.textBoxFileName.Name = "textBoxFileName";
			this.textBoxFileName.ReadOnly = true;
			this.textBoxFileName.Size = new System.Drawing.Size( 280, 20 );
			this.textBoxFileName.TabIndex = 5;
			this.textBoxFileName.Text = "";
			// 
			// buttonFileName
			// 
			this.buttonFileName.Anchor = ( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right );
			this.buttonFileName.Enabled = false;
			this.buttonFileName.Location = new System.Drawing.Point( 352, 72 );
			this.buttonFileName.Name = "buttonFileName";
			this.buttonFileName.Size = new System.Drawing.Size( 24, 20 );
			this.buttonFileName.TabIndex = 6;
			this.buttonFileName.Text = "...";
			this.buttonFileName.Click += new System.EventHandler( this.buttonFileName_Click );
			// 
			// buttonCancel
			// 
			this.buttonCancel.Anchor = ( System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right );
			this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonCancel.Location = new System.Drawing.Point( 296, 138 );
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.Size = new System.Drawing.Size( 80, 24 );
			this.buttonCancel.TabIndex = 9;
			this.buttonCancel.Text = "&Cancel";
			// 
			// buttonOk
			// 
			this.buttonOk.Anchor = ( System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right );
			this.buttonOk.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.buttonOk.Enabled = false;
			this.buttonOk.Location = new System.Drawing.Point( 216, 138 );
			this.buttonOk.Name = "buttonOk";
			this.buttonOk.Size = new System.Drawing.Size( 80, 24 );
			this.buttonOk.TabIndex = 8;
			this.buttonOk.Text = "&OK";
			this.buttonOk.Click += new System.EventHandler( this.buttonOk_Click );
			// 
			// labelSummary
			// 
			this.labelSummary.BackColor = System.Drawing.SystemColors.ControlDarkDark;
			this.labelSummary.ForeColor = System.Drawing.SystemColors.ControlLightLight;
			this.labelSummary.Location = new System.Drawing.Point( 8, 8 );
			this.labelSummary.Name = "labelSummary";
			this.labelSummary.Size = new System.Drawing.Size( 368, 32 );
			this.labelSummary.TabIndex = 0;
			this.labelSummary.Text = "Use this dialog to save or load the UltraDockManager settings. The information can" +
				" be saved as Binary or XML (SOAP).";
			// 
			// groupBoxFormat
			// 
			this.groupBoxFormat.Anchor = ( ( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left ) 
				| System.Windows.Forms.AnchorStyles.Right );
			this.groupBoxFormat.Controls.AddRange( new System.Windows.Forms.Control[] {
																						  this.radioFormatBinary,
																						  this.radioFormatXML} );
			this.groupBoxFormat.Location = new System.Drawing.Point( 8, 96 );
			this.groupBoxFormat.Name = "groupBoxFormat";
			this.groupBoxFormat.Size = new System.Drawing.Size( 368, 40 );
			this.groupBoxFormat.TabIndex = 7;
			this.groupBoxFormat.TabStop = false;
			this.groupBoxFormat.Text = "F&ormat";
			// 
			// radioFormatBinary
			// 
			this.radioFormatBinary.Location = new System.Drawing.Point( 120, 16 );
			this.radioFormatBinary.Name = "radioFormatBinary";
			this.radioFormatBinary.Size = new System.Drawing.Size( 88, 16 );
			this.radioFormatBinary.TabIndex = 1;
			this.radioFormatBinary.Text = "&Binary";
			this.radioFormatBinary.CheckedChanged += new System.EventHandler( this.FormatChanged );
			// 
			// radioFormatXML
			// 
			this.radioFormatXML.Location = new System.Drawing.Point( 16, 16 );
			this.radioFormatXML.Name = "radioFormatXML";
			this.radioFormatXML.Size = new System.Drawing.Size( 88, 16 );
			this.radioFormatXML.TabIndex = 0;
			this.radioFormatXML.Text = "&XML";
			this.radioFormatXML.CheckedChanged += new System.EventHandler( this.FormatChanged );
			// 
			// saveFileDockManager
			// 
			this.saveFileDockManager.DefaultExt = "udm";
			this.saveFileDockManager.Filter = "UltraDockManager Files (*.udm)|*.udm|All Files (*.*)|*.*";
			this.saveFileDockManager.Title = "Save UltraDockManager Layout";
			this.saveFileDockManager.FileOk += new System.ComponentModel.CancelEventHandler( this.saveFileDockManager_FileOk );
			// 
			// openFileDockManager
			// 
			this.openFileDockManager.DefaultExt = "udm";
			this.openFileDockManager.Filter = "UltraDockManager Files (*.udm)|*.udm|All Files (*.*)|*.*";
			this.openFileDockManager.Title = "Load UltraDockManager Layout";
			this.openFileDockManager.FileOk += new System.ComponentModel.CancelEventHandler( this.openFileDockManager_FileOk );
			// 
			// labelFileName
			// 
			this.labelFileName.AutoSize = true;
			this.labelFileName.Location = new System.Drawing.Point( 8, 75 );
			this.labelFileName.Name = "labelFileName";
			this.labelFileName.Size = new System.Drawing.Size( 56, 13 );
			this.labelFileName.TabIndex = 4;
			this.labelFileName.Text = "&FileName:";
			// 
			// labelAction
			// 
			this.labelAction.AutoSize = true;
			this.labelAction.Location = new System.Drawing.Point( 8, 48 );
			this.labelAction.Name = "labelAction";
			this.labelAction.Size = new System.Drawing.Size( 39, 13 );
			this.labelAction.TabIndex = 1;
			this.labelAction.Text = "&Action:";
			// 
			// LoadSaveDialog
			// 
			this.AcceptButton = this.buttonOk;
			this.AutoScaleBaseSize = new System.Drawing.Size( 5, 13 );
			this.CancelButton = this.buttonCancel;
			this.ClientSize = new System.Drawing.Size( 384, 168 );
			this.Controls.AddRange( new System.Windows.Forms.Control[] {
																		   this.labelAction,
																		   this.labelFileName,
																		   this.groupBoxFormat,
																		   this.labelSummary,
																		   this.buttonCancel,
																		   this.buttonOk,
																		   this.buttonFileName,
																		   this.textBoxFileName,
																		   this.radioActionSave,
																		   this.radioActionLoad} );
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "LoadSaveDialog";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Load/Save UltraDockManager Layout";
			this.Load += new System.EventHandler( this.LoadSaveDialog_Load );
			this.groupBoxFormat.ResumeLayout( false );
			this.ResumeLayout( false );

		}

		private void ActionChanged( object sender, System.EventArgs e )
		{
			UpdateEnabledState();
		}

		/// <summary>
		/// The button is enabled only while an action is checked, so reaching the else branch means
		/// Save is selected.
		/// </summary>
		private void buttonFileName_Click( object sender, System.EventArgs e )
		{
			if ( radioActionLoad.Checked )
				openFileDockManager.ShowDialog( this );
			else
				saveFileDockManager.ShowDialog( this );
		}

		private void UpdateEnabledState()
		{
			// The designer checks no radio button, so both flags start false and OK stays disabled
			// until each group has a choice.
			bool actionChecked = radioActionLoad.Checked || radioActionSave.Checked;
			bool formatChecked = radioFormatBinary.Checked || radioFormatXML.Checked;

			// Enable the "..." button if the action has been selected.
			buttonFileName.Enabled = actionChecked;

			// Enable OK button only if an action and a format have been
			// selected and a file name has been entered.
			buttonOk.Enabled = actionChecked && formatChecked && textBoxFileName.Text.Length > 0;
		}

		private void LoadSaveDialog_Load( object sender, System.EventArgs e )
		{
			// A read-only TextBox would otherwise be painted in the control colour, so this keeps
			// it looking like a normal input field.
			textBoxFileName.BackColor = System.Drawing.SystemColors.Window;
		}

		private void FormatChanged( object sender, System.EventArgs e )
		{
			UpdateEnabledState();
		}

		private void saveFileDockManager_FileOk( object sender, System.ComponentModel.CancelEventArgs e )
		{
			// FileOk fires only after the user confirms a file, so cancelling the file dialog
			// leaves the previous name unchanged.
			textBoxFileName.Text = saveFileDockManager.FileName;
			UpdateEnabledState();
		}

		private void openFileDockManager_FileOk( object sender, System.ComponentModel.CancelEventArgs e )
		{
			textBoxFileName.Text = openFileDockManager.FileName;
			UpdateEnabledState();
		}

		private void buttonOk_Click( object sender, System.EventArgs e )
		{
			// If they selected OK attempt to save and close the dialog
			// if successful.
			bool		bXml;
			// Declared outside the try block so the catch block can choose between the load and
			// save error messages.
			bool		bLoad;
			string		sFileName;
			// Starts as null so the finally block can tell whether the stream was ever opened.
			FileStream	fileStream = null;

			sFileName = textBoxFileName.Text;
			bLoad = radioActionLoad.Checked;

			try
			{
				bXml = radioFormatXML.Checked;

				if ( bLoad )
				{
					// FileShare.Read lets other readers open the file while the layout is being
					// loaded.
					fileStream = new FileStream(
						sFileName,				// string path
						FileMode.Open,			// FileMode mode
						FileAccess.Read,		// FileAccess access
						FileShare.Read );		// FileShare share

					if ( bXml )
						manager.LoadFromXML( fileStream );
					else
						manager.LoadFromBinary( fileStream );
				}
				else
				{
					// FileMode.Create truncates an existing file or makes a new one, and
					// FileShare.None blocks other access while writing.
					fileStream = new FileStream(
						sFileName,				// string path
						FileMode.Create,		// FileMode mode
						FileAccess.Write,		// FileAccess access
						FileShare.None );		// FileShare share
					
					if ( bXml )
						manager.SaveAsXML( fileStream );
					else
						manager.SaveAsBinary( fileStream );
				}
			}
			catch ( Exception ex )
			{
				// buttonOk carries DialogResult.OK, which would close the form after this handler
				// returns. Resetting it to None keeps the dialog open so the user can try again.
				this.DialogResult = DialogResult.None;

				string message;
				string caption;

				// Build an error string.
				if( bLoad == true )
				{
					message = string.Format( "An error occured while attempting to load the layout file ({0}). Exception Details:\n{1}", sFileName, ex.Message );
					caption = SR.GetString( "MsgLoadLayout" );
				}
				else
				{
					message = string.Format( "An error occured while attempting to save the UltraDockManager layout to the specified file ({0}). Exception Details:\n{1}", sFileName, ex.Message );
					caption = SR.GetString( "MsgSaveLayout" );
				}

				// Show the message box with the error.
				System.Windows.Forms.MessageBox.Show(
					this,
					message,
					caption,
					System.Windows.Forms.MessageBoxButtons.OK, 
					System.Windows.Forms.MessageBoxIcon.Error );
			}
			finally
			{
				// Runs whether or not the load or save succeeded, so the file handle is released
				// before the dialog closes or stays open.
				if ( fileStream != null )
					fileStream.Close();
			}
		}
	}
}
